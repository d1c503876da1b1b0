' Stand-in for Microsoft Excel's automation library (Microsoft.Office.Interop.Excel), which these machines
' lack and no registry serves. This file: the Workbook, held as a ClosedXML workbook; SaveAs writes it as a
' real .xlsx, with the values of its formulas.
Imports System.Runtime.InteropServices
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

Namespace Global.Microsoft.Office.Interop.Excel

    Public Class Workbook
        Private ReadOnly mApp As Application
        Private ReadOnly mBooks As Workbooks
        Private mName As String
        Private mFullName As String = ""
        Private mClosed As Boolean = False
        Friend ReadOnly XL As ClosedXML.Excel.XLWorkbook
        Friend ReadOnly ActiveSheet As Worksheet
        Friend ReadOnly Window As Window

        Friend Sub New(ByVal app As Application, ByVal books As Workbooks, ByVal sName As String)
            mApp = app
            mBooks = books
            mName = sName
            XL = New ClosedXML.Excel.XLWorkbook()
            ActiveSheet = New Worksheet(Me, XL.AddWorksheet("Sheet1"))
            Window = New Window(Me)
        End Sub

        ''' <summary>Book1, Book2 ... until saved, then the file's name.</summary>
        Public ReadOnly Property Name As String
            Get
                CheckOpen()
                Return mName
            End Get
        End Property

        ''' <summary>A sheet by its name (any case) or 1-based number. A new workbook has only Sheet1.</summary>
        Public ReadOnly Property Sheets(ByVal Index As Object) As Object
            Get
                CheckOpen()
                If TypeOf Index Is String Then
                    If String.Equals(CStr(Index), ActiveSheet.XL.Name, StringComparison.OrdinalIgnoreCase) Then Return ActiveSheet
                ElseIf IsNumeric(Index) AndAlso CInt(Index) = 1 Then
                    Return ActiveSheet
                End If
                Throw New COMException("Invalid index.", &H8002000B)
            End Get
        End Property

        ''' <summary>
        ''' Writes the workbook to Filename as an Excel workbook (.xlsx), the only format asked for. Every
        ''' formula is stored with the value it computes. The workbook then takes the file's name.
        ''' </summary>
        Public Sub SaveAs(Optional ByVal Filename As Object = Nothing, Optional ByVal FileFormat As Object = Nothing,
                          Optional ByVal Password As Object = Nothing, Optional ByVal WriteResPassword As Object = Nothing,
                          Optional ByVal ReadOnlyRecommended As Object = Nothing, Optional ByVal CreateBackup As Object = Nothing,
                          Optional ByVal AccessMode As Object = Nothing, Optional ByVal ConflictResolution As Object = Nothing,
                          Optional ByVal AddToMru As Object = Nothing, Optional ByVal TextCodepage As Object = Nothing,
                          Optional ByVal TextVisualLayout As Object = Nothing, Optional ByVal Local As Object = Nothing)
            CheckOpen()
            If Given(FileFormat) AndAlso CInt(FileFormat) <> XlFileFormat.xlOpenXMLWorkbook Then
                Throw New COMException("Only the Excel workbook format (.xlsx) is written.", &H800A03EC)
            End If
            If Given(Password) OrElse Given(WriteResPassword) Then
                Throw New COMException("Password-protected workbooks are not written.", &H800A03EC)
            End If
            Dim sPath As String = If(Given(Filename), CStr(Filename), mFullName)
            If sPath = "" Then Throw New COMException("SaveAs needs a file name.", &H800A03EC)
            ' The cells whose formulas the calculation engine lacks hold their computed values while the
            ' other formulas are evaluated and written; their formulas are written into the file after.
            Dim alOwn As List(Of KeyValuePair(Of String, String)) = ActiveSheet.PrepareOwnFormulasForSave()
            XL.SaveAs(sPath, New ClosedXML.Excel.SaveOptions() With {.EvaluateFormulasBeforeSaving = True})
            If alOwn.Count > 0 Then WriteFormulas(sPath, ActiveSheet.XL.Name, alOwn)
            mFullName = sPath
            mName = sPath.Substring(Math.Max(sPath.LastIndexOf("/"c), sPath.LastIndexOf("\"c)) + 1)
        End Sub

        ''' <summary>Closes the workbook, first saving it when SaveChanges is True.</summary>
        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing, Optional ByVal Filename As Object = Nothing,
                         Optional ByVal RouteWorkbook As Object = Nothing)
            CheckOpen()
            If Given(SaveChanges) AndAlso CBool(SaveChanges) Then SaveAs(Filename)
            mClosed = True
            mBooks.All.Remove(Me)
            XL.Dispose()
        End Sub

        ''' <summary>A closed workbook and its sheets and ranges can no longer be used.</summary>
        Friend Sub CheckOpen()
            mApp.CheckRunning()
            If mClosed Then Throw New COMException("Object required: the workbook is closed.", &H800A01A8)
        End Sub

        Friend Shared Function Given(ByVal o As Object) As Boolean
            Return o IsNot Nothing AndAlso Not TypeOf o Is System.Reflection.Missing
        End Function

        ''' <summary>
        ''' Puts each (cell reference, formula) into the saved sheet beside the value already written there.
        ''' </summary>
        Private Shared Sub WriteFormulas(ByVal sPath As String, ByVal sSheet As String, ByVal alOwn As List(Of KeyValuePair(Of String, String)))
            Using doc As SpreadsheetDocument = SpreadsheetDocument.Open(sPath, True)
                Dim wbPart As WorkbookPart = doc.WorkbookPart
                Dim sheetId As String = wbPart.Workbook.Descendants(Of Sheet)().First(Function(s) s.Name.Value = sSheet).Id.Value
                Dim wsPart As WorksheetPart = CType(wbPart.GetPartById(sheetId), WorksheetPart)
                Dim cells As Dictionary(Of String, Cell) = wsPart.Worksheet.Descendants(Of Cell)().ToDictionary(Function(c) c.CellReference.Value)
                For Each kv As KeyValuePair(Of String, String) In alOwn
                    Dim c As Cell = Nothing
                    If cells.TryGetValue(kv.Key, c) Then
                        c.InsertAt(New CellFormula(kv.Value), 0)
                    End If
                Next
                wsPart.Worksheet.Save()
            End Using
        End Sub
    End Class

End Namespace
