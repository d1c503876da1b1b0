' Stand-in for the Excel part of the Jet 4.0 / ACE 12.0 OLE DB providers ("Extended Properties=Excel ..."),
' a Windows component that Mono lacks. OleDbConnection, OleDbDataAdapter and OleDbSchemaGuid of this
' namespace read an .xls or .xlsx workbook through ExcelDataReader into the DataSet the provider would
' give: each sheet is a table "Name$", HDR (Yes unless HDR=NO) takes the first row of the used range as
' column names (F1, F2 ... where blank, "." read as "#"), each column gets the type of its first 8 values
' and IMEX=1 reads a column of mixed types as text. A connection string without "Excel" (an Access .mdb)
' goes on to System.Data.OleDb as before.
Imports System.Data
Imports System.Data.Common
Imports System.IO
Imports System.Text.RegularExpressions
Imports ExcelDataReader

Namespace Global.JetExcel

    Public NotInheritable Class OleDbSchemaGuid
        Private Sub New()
        End Sub

        Public Shared ReadOnly Tables As Guid = System.Data.OleDb.OleDbSchemaGuid.Tables
    End Class

    Public Class OleDbConnection
        Implements IDisposable

        Friend ReadOnly Inner As System.Data.OleDb.OleDbConnection
        Friend ReadOnly IsExcel As Boolean = False
        Private ReadOnly msFile As String = ""
        Private ReadOnly msPassword As String = ""
        Friend ReadOnly Header As Boolean = True
        Friend ReadOnly MixedAsText As Boolean = False
        Private mState As ConnectionState = ConnectionState.Closed
        Friend Sheets As List(Of ExcelSheet)

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Dim b As New DbConnectionStringBuilder()
            b.ConnectionString = connectionString
            Dim sExtended As String = If(b.ContainsKey("Extended Properties"), CStr(b("Extended Properties")), "")
            If sExtended.IndexOf("Excel", StringComparison.OrdinalIgnoreCase) >= 0 Then
                IsExcel = True
                msFile = If(b.ContainsKey("Data Source"), CStr(b("Data Source")), "")
                msPassword = If(b.ContainsKey("Password"), CStr(b("Password")), "")
                For Each sPart As String In sExtended.Split(";"c)
                    Dim kv() As String = sPart.Split("="c)
                    If kv.Length <> 2 Then Continue For
                    Select Case kv(0).Trim().ToUpperInvariant()
                        Case "HDR" : Header = Not kv(1).Trim().Equals("NO", StringComparison.OrdinalIgnoreCase)
                        Case "IMEX" : MixedAsText = kv(1).Trim() = "1"
                    End Select
                Next
            Else
                Inner = New System.Data.OleDb.OleDbConnection(connectionString)
            End If
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                If Inner IsNot Nothing Then Return Inner.State
                Return mState
            End Get
        End Property

        ''' <summary>Reads every sheet of the workbook; a file that cannot be read throws.</summary>
        Public Sub Open()
            If Inner IsNot Nothing Then
                Inner.Open()
                Exit Sub
            End If
            If Not IsExcel Then Throw New InvalidOperationException("The ConnectionString property has not been initialized.")
            If mState = ConnectionState.Open Then Throw New InvalidOperationException("The connection is already open.")
            Sheets = ExcelSheet.ReadWorkbook(msFile, msPassword)
            mState = ConnectionState.Open
        End Sub

        Public Sub Close()
            If Inner IsNot Nothing Then
                Inner.Close()
            Else
                mState = ConnectionState.Closed
                Sheets = Nothing
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Inner IsNot Nothing Then
                Inner.Dispose()
            Else
                Close()
            End If
        End Sub

        ''' <summary>For Tables: one row per sheet, TABLE_NAME "Name$" ('Name$' when quoted), in name order.</summary>
        Public Function GetOleDbSchemaTable(ByVal schema As Guid, ByVal restrictions As Object()) As DataTable
            If Inner IsNot Nothing Then Return Inner.GetOleDbSchemaTable(schema, restrictions)
            If mState <> ConnectionState.Open Then Throw New InvalidOperationException("The connection is closed.")
            If schema <> OleDbSchemaGuid.Tables Then Throw New NotSupportedException("Only the Tables schema of an Excel workbook is read.")
            Dim dt As New DataTable("Tables")
            For Each sColumn As String In {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "TABLE_TYPE", "DESCRIPTION"}
                dt.Columns.Add(sColumn, GetType(String))
            Next
            For Each sName As String In Sheets.Select(Function(s) s.TableName).OrderBy(Function(s) s, StringComparer.OrdinalIgnoreCase)
                dt.Rows.Add(DBNull.Value, DBNull.Value, sName, "TABLE", DBNull.Value)
            Next
            Return dt
        End Function
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable

        Private ReadOnly Inner As System.Data.OleDb.OleDbDataAdapter
        Private ReadOnly mConnection As OleDbConnection
        Private ReadOnly msSelect As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            mConnection = selectConnection
            msSelect = selectCommandText
            If Not selectConnection.IsExcel Then Inner = New System.Data.OleDb.OleDbDataAdapter(selectCommandText, selectConnection.Inner)
        End Sub

        ''' <summary>
        ''' "select * from [Sheet$]": the sheet as a table named srcTable in dataSet, opening and closing
        ''' the connection when it is closed. Returns the number of rows.
        ''' </summary>
        Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            If Inner IsNot Nothing Then Return Inner.Fill(dataSet, srcTable)
            Dim m As Match = Regex.Match(msSelect, "^\s*select\s+\*\s+from\s+\[(.+)\]\s*$", RegexOptions.IgnoreCase)
            If Not m.Success Then Throw New NotSupportedException("Only ""select * from [sheet]"" is read from an Excel workbook: " & msSelect)
            Dim bOpened As Boolean = False
            If mConnection.State <> ConnectionState.Open Then
                mConnection.Open()
                bOpened = True
            End If
            Try
                Dim sWanted As String = ExcelSheet.Bare(m.Groups(1).Value)
                Dim sheet As ExcelSheet = mConnection.Sheets.FirstOrDefault(Function(s) String.Equals(ExcelSheet.Bare(s.TableName), sWanted, StringComparison.OrdinalIgnoreCase))
                If sheet Is Nothing Then Throw New InvalidOperationException("The Microsoft Jet database engine could not find the object '" & m.Groups(1).Value & "'.")
                Dim dt As DataTable = sheet.ToTable(srcTable, mConnection.Header, mConnection.MixedAsText)
                dataSet.Tables.Add(dt)
                Return dt.Rows.Count
            Finally
                If bOpened Then mConnection.Close()
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If Inner IsNot Nothing Then Inner.Dispose()
        End Sub
    End Class

    ''' <summary>One sheet's cell values as ExcelDataReader gives them, row by row.</summary>
    Friend Class ExcelSheet
        Friend Name As String
        Friend ReadOnly Rows As New List(Of Object())

        ' Rows whose cells decide a column's type, as the providers' TypeGuessRows (8).
        Private Const TypeGuessRows As Integer = 8

        Friend Shared Function ReadWorkbook(ByVal sFile As String, ByVal sPassword As String) As List(Of ExcelSheet)
            Dim al As New List(Of ExcelSheet)
            Using fs As FileStream = File.Open(sFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Dim cfg As New ExcelReaderConfiguration()
                If sPassword <> "" Then cfg.Password = sPassword
                Using rd As IExcelDataReader = ExcelReaderFactory.CreateReader(fs, cfg)
                    Do
                        Dim sheet As New ExcelSheet With {.Name = rd.Name}
                        While rd.Read()
                            Dim row(rd.FieldCount - 1) As Object
                            For i As Integer = 0 To rd.FieldCount - 1
                                row(i) = rd.GetValue(i)
                            Next
                            sheet.Rows.Add(row)
                        End While
                        al.Add(sheet)
                    Loop While rd.NextResult()
                End Using
            End Using
            Return al
        End Function

        ''' <summary>The provider's table name: Name$, quoted when the name is not a plain identifier.</summary>
        Friend ReadOnly Property TableName As String
            Get
                If Regex.IsMatch(Name, "^[A-Za-z_][A-Za-z0-9_]*$") Then Return Name & "$"
                Return "'" & Name.Replace("'", "''") & "$'"
            End Get
        End Property

        ''' <summary>A table name without quotes and the trailing "$".</summary>
        Friend Shared Function Bare(ByVal s As String) As String
            s = s.Trim()
            If s.Length > 1 AndAlso s.StartsWith("'") AndAlso s.EndsWith("'") Then s = s.Substring(1, s.Length - 2).Replace("''", "'")
            Return s.TrimEnd("$"c)
        End Function

        Private Shared Function IsEmpty(ByVal o As Object) As Boolean
            Return o Is Nothing OrElse TypeOf o Is DBNull OrElse (TypeOf o Is String AndAlso CStr(o) = "")
        End Function

        Private Shared Function Kind(ByVal o As Object) As Type
            If TypeOf o Is String Then Return GetType(String)
            If TypeOf o Is Boolean Then Return GetType(Boolean)
            If TypeOf o Is Date Then Return GetType(Date)
            If TypeOf o Is TimeSpan Then Return GetType(Date)
            Return GetType(Double)
        End Function

        ''' <summary>
        ''' The used range (from the first to the last non-empty row and column) as a table: the header
        ''' row gives the names, the first TypeGuessRows values of a column its type, and a value that does
        ''' not fit that type is read as null.
        ''' </summary>
        Friend Function ToTable(ByVal sTable As String, ByVal bHeader As Boolean, ByVal bMixedAsText As Boolean) As DataTable
            Dim r1 As Integer = -1, r2 As Integer = -1, c1 As Integer = Integer.MaxValue, c2 As Integer = -1
            For r As Integer = 0 To Rows.Count - 1
                For c As Integer = 0 To Rows(r).Length - 1
                    If Not IsEmpty(Rows(r)(c)) Then
                        If r1 < 0 Then r1 = r
                        r2 = r
                        c1 = Math.Min(c1, c)
                        c2 = Math.Max(c2, c)
                    End If
                Next
            Next
            Dim dt As New DataTable(sTable)
            If r1 < 0 Then
                dt.Columns.Add("F1", GetType(String))
                Return dt
            End If
            Dim iFirstData As Integer = If(bHeader, r1 + 1, r1)
            For c As Integer = c1 To c2
                Dim sName As String = "F" & (c - c1 + 1)
                If bHeader AndAlso Not IsEmpty(Cell(r1, c)) Then sName = CStr(Cell(r1, c)).Trim().Replace(".", "#")
                Dim sUnique As String = sName
                Dim n As Integer = 0
                While dt.Columns.Contains(sUnique)
                    n += 1
                    sUnique = sName & n
                End While
                ' The column's type: the kind most of its first values have; text when they differ and IMEX=1.
                Dim counts As New Dictionary(Of Type, Integer)
                For r As Integer = iFirstData To Math.Min(r2, iFirstData + TypeGuessRows - 1)
                    If IsEmpty(Cell(r, c)) Then Continue For
                    Dim k As Type = Kind(Cell(r, c))
                    counts(k) = If(counts.ContainsKey(k), counts(k), 0) + 1
                Next
                Dim t As Type = GetType(String)
                If counts.Count = 1 OrElse (counts.Count > 1 AndAlso Not bMixedAsText) Then
                    t = counts.OrderByDescending(Function(kv) kv.Value).ThenBy(Function(kv) If(kv.Key Is GetType(Double), 0, 1)).First().Key
                End If
                dt.Columns.Add(sUnique, t)
            Next
            For r As Integer = iFirstData To r2
                Dim values(c2 - c1) As Object
                For c As Integer = c1 To c2
                    values(c - c1) = Convert(Cell(r, c), dt.Columns(c - c1).DataType)
                Next
                dt.Rows.Add(values)
            Next
            Return dt
        End Function

        Private Function Cell(ByVal r As Integer, ByVal c As Integer) As Object
            If c < Rows(r).Length Then Return Rows(r)(c)
            Return Nothing
        End Function

        Private Shared Function Convert(ByVal o As Object, ByVal t As Type) As Object
            If IsEmpty(o) Then Return DBNull.Value
            If TypeOf o Is TimeSpan Then o = Date.FromOADate(DirectCast(o, TimeSpan).TotalDays)
            Dim k As Type = Kind(o)
            If t Is GetType(String) Then Return CStr(o)
            If t Is k Then Return If(k Is GetType(Double), CObj(CDbl(o)), o)
            If t Is GetType(Double) AndAlso k Is GetType(Date) Then Return CDate(o).ToOADate()
            If t Is GetType(Date) AndAlso k Is GetType(Double) Then Return Date.FromOADate(CDbl(o))
            Return DBNull.Value
        End Function
    End Class

End Namespace
