' Stand-in for Microsoft Excel's automation library (Microsoft.Office.Interop.Excel), which these machines
' lack and no registry serves. This file: the Worksheet. Its cells live in a ClosedXML worksheet; what is
' assigned to a cell is taken as Excel takes typed input (numbers, percents, dates, formulas, 'text), and a
' formula's value is what ClosedXML computes, or, for the functions ClosedXML lacks (RATE, NPV, IRR), what
' XlCalc computes here.
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports ClosedXML.Excel

Namespace Global.Microsoft.Office.Interop.Excel

    Public Class Worksheet
        Friend Const MaxRow As Integer = 1048576
        Friend Const MaxColumn As Integer = 16384

        Friend ReadOnly Book As Workbook
        Private ReadOnly mXL As IXLWorksheet

        ' Bounds of the cells given a value or a format, Excel's used range; mTop = 0 while there is none.
        Private mTop As Integer = 0, mLeft As Integer = 0, mBottom As Integer = 0, mRight As Integer = 0

        ' Formulas using a function ClosedXML lacks, by cell key. Such a cell holds the formula's value,
        ' worked out again when it is read after a change.
        Private ReadOnly mOwn As New Dictionary(Of Long, String)
        ' Every formula cell, for AutoFit.
        Private ReadOnly mFormulaCells As New HashSet(Of Long)
        ' Bumped on every value the program writes; cells checked since the last bump.
        Private mGeneration As Long = 0
        Private mCheckedGeneration As Long = -1
        Private ReadOnly mChecked As New HashSet(Of Long)

        ' AutoFit: text width in pixels by column and row, cells whose width may have changed since.
        Private ReadOnly mPixels As New Dictionary(Of Integer, Dictionary(Of Integer, Double))
        Private ReadOnly mWidthChanged As New HashSet(Of Long)
        Private mFitGeneration As Long = -1

        Private Shared ReadOnly rxCell As New Regex("^\$?([A-Za-z]{1,3})\$?([0-9]{1,7})$")
        Private Shared ReadOnly rxReference As New Regex("(?<![A-Z0-9_.$])\$?([A-Z]{1,3})\$?([0-9]{1,7})(?::\$?([A-Z]{1,3})\$?([0-9]{1,7}))?(?![A-Z0-9_(!])")

        Friend Sub New(ByVal book As Workbook, ByVal xl As IXLWorksheet)
            Me.Book = book
            mXL = xl
        End Sub

        Friend ReadOnly Property XL As IXLWorksheet
            Get
                Book.CheckOpen()
                Return mXL
            End Get
        End Property

        ''' <summary>All the cells of the sheet; Cells(row, column) is one cell.</summary>
        Public ReadOnly Property Cells As Range
            Get
                Book.CheckOpen()
                Return New Range(Me, 1, 1, MaxRow, MaxColumn)
            End Get
        End Property

        ''' <summary>All the columns of the sheet.</summary>
        Public ReadOnly Property Columns As Range
            Get
                Book.CheckOpen()
                Return New Range(Me, 1, 1, MaxRow, MaxColumn)
            End Get
        End Property

        ''' <summary>Range("A1"), Range("A1:C4") or Range("A1", "C4"): the rectangle spanning both.</summary>
        Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Get
                Book.CheckOpen()
                Dim r1 As Range = ToRange(Cell1)
                If Not Workbook.Given(Cell2) Then Return r1
                Dim r2 As Range = ToRange(Cell2)
                Return New Range(Me, Math.Min(r1.Row1, r2.Row1), Math.Min(r1.Col1, r2.Col1),
                                 Math.Max(r1.Row2, r2.Row2), Math.Max(r1.Col2, r2.Col2))
            End Get
        End Property

        ''' <summary>The rectangle of every cell given a value or a format; A1 on an unused sheet.</summary>
        Public ReadOnly Property UsedRange As Range
            Get
                Book.CheckOpen()
                If mTop = 0 Then Return New Range(Me, 1, 1, 1, 1)
                Return New Range(Me, mTop, mLeft, mBottom, mRight)
            End Get
        End Property

        Private Function ToRange(ByVal o As Object) As Range
            If TypeOf o Is Range Then Return DirectCast(o, Range)
            If TypeOf o Is String Then
                Dim parts() As String = CStr(o).Trim().Split(":"c)
                If parts.Length = 1 OrElse parts.Length = 2 Then
                    Dim r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer
                    If ParseCell(parts(0), r1, c1) Then
                        If parts.Length = 1 Then Return New Range(Me, r1, c1, r1, c1)
                        If ParseCell(parts(1), r2, c2) Then
                            Return New Range(Me, Math.Min(r1, r2), Math.Min(c1, c2), Math.Max(r1, r2), Math.Max(c1, c2))
                        End If
                    End If
                End If
            End If
            Throw New COMException("Exception from HRESULT: 0x800A03EC (no such range: " & CStr(o) & ")", &H800A03EC)
        End Function

        Friend Shared Function ParseCell(ByVal s As String, ByRef row As Integer, ByRef col As Integer) As Boolean
            Dim m As Match = rxCell.Match(s.Trim())
            If Not m.Success Then Return False
            col = ColumnNumber(m.Groups(1).Value)
            row = CInt(m.Groups(2).Value)
            Return row >= 1 AndAlso row <= MaxRow AndAlso col >= 1 AndAlso col <= MaxColumn
        End Function

        Friend Shared Function ColumnNumber(ByVal letters As String) As Integer
            Dim n As Integer = 0
            For Each ch As Char In letters.ToUpperInvariant()
                n = n * 26 + (AscW(ch) - AscW("A"c) + 1)
            Next
            Return n
        End Function

        Private Shared Function Key(ByVal r As Integer, ByVal c As Integer) As Long
            Return CLng(r) * (MaxColumn + 1) + c
        End Function

        Private Shared Sub FromKey(ByVal k As Long, ByRef r As Integer, ByRef c As Integer)
            r = CInt(k \ (MaxColumn + 1))
            c = CInt(k Mod (MaxColumn + 1))
        End Sub

        ''' <summary>Widens the used range by a rectangle; whole rows or columns do not count.</summary>
        Friend Sub Touch(ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer)
            If r2 - r1 + 1 = MaxRow OrElse c2 - c1 + 1 = MaxColumn Then Exit Sub
            If mTop = 0 Then
                mTop = r1 : mLeft = c1 : mBottom = r2 : mRight = c2
            Else
                mTop = Math.Min(mTop, r1) : mLeft = Math.Min(mLeft, c1)
                mBottom = Math.Max(mBottom, r2) : mRight = Math.Max(mRight, c2)
            End If
        End Sub

        ''' <summary>A format that changes how wide the cells' text is (number format, bold) was set.</summary>
        Friend Sub WidthChanged(ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer)
            If mTop = 0 Then Exit Sub
            For r As Integer = Math.Max(r1, mTop) To Math.Min(r2, mBottom)
                For c As Integer = Math.Max(c1, mLeft) To Math.Min(c2, mRight)
                    mWidthChanged.Add(Key(r, c))
                Next
            Next
        End Sub

        '================ values ================

        ''' <summary>What Excel gives for the cell's Value: Nothing, Double, String, Boolean, Date or an error code.</summary>
        Friend Function GetValue(ByVal r As Integer, ByVal c As Integer) As Object
            Book.CheckOpen()
            If mOwn.Count > 0 Then Refresh(r, c)
            Dim v As XLCellValue = mXL.Cell(r, c).Value
            Select Case v.Type
                Case XLDataType.Blank
                    Return Nothing
                Case XLDataType.Boolean
                    Return v.GetBoolean()
                Case XLDataType.Number
                    Return v.GetNumber()
                Case XLDataType.Text
                    Return v.GetText()
                Case XLDataType.DateTime
                    Return v.GetDateTime()
                Case XLDataType.TimeSpan
                    Return v.GetUnifiedNumber()
                Case Else
                    Return XlCalc.ErrorCode(v.GetError())
            End Select
        End Function

        ''' <summary>Sets a cell as Excel does when a value is assigned to it.</summary>
        Friend Sub SetValue(ByVal r As Integer, ByVal c As Integer, ByVal value As Object)
            Book.CheckOpen()
            If TypeOf value Is Range Then value = DirectCast(value, Range).Value
            Dim cell As IXLCell = mXL.Cell(r, c)
            Dim k As Long = Key(r, c)
            mOwn.Remove(k)
            mFormulaCells.Remove(k)
            mGeneration += 1
            mWidthChanged.Add(k)
            Touch(r, c, r, c)
            If cell.Style.IncludeQuotePrefix Then cell.Style.IncludeQuotePrefix = False
            If value Is Nothing OrElse TypeOf value Is DBNull OrElse TypeOf value Is System.Reflection.Missing Then
                cell.Clear(XLClearOptions.Contents)
                Exit Sub
            End If
            If TypeOf value Is XLError Then
                cell.Value = DirectCast(value, XLError)
                Exit Sub
            End If
            Select Case Type.GetTypeCode(value.GetType())
                Case TypeCode.String, TypeCode.Char
                    SetTyped(cell, k, CStr(value))
                Case TypeCode.Boolean
                    cell.Value = CBool(value)
                Case TypeCode.DateTime
                    cell.Value = CDate(value)
                    If IsGeneral(cell) Then cell.Style.NumberFormat.NumberFormatId = 14
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                     TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    cell.Value = CDbl(value)
                Case Else
                    Throw New COMException("Type mismatch.", &H80020005)
            End Select
        End Sub

        Private Shared Function IsGeneral(ByVal cell As IXLCell) As Boolean
            Return cell.Style.NumberFormat.NumberFormatId = 0 AndAlso String.IsNullOrEmpty(cell.Style.NumberFormat.Format)
        End Function

        ''' <summary>
        ''' Text is read as Excel reads typed input: "=..." is a formula, a leading apostrophe keeps the
        ''' rest as text, numbers (with grouping, currency, percent, parentheses) and dates become numbers
        ''' and give a General cell their format, TRUE/FALSE become logical values.
        ''' </summary>
        Private Sub SetTyped(ByVal cell As IXLCell, ByVal k As Long, ByVal s As String)
            If s = "" Then
                cell.Clear(XLClearOptions.Contents)
                Exit Sub
            End If
            If s.Length > 1 AndAlso s.StartsWith("=") Then
                SetFormula(cell, k, s.Substring(1))
                Exit Sub
            End If
            If s.StartsWith("'") Then
                cell.Value = s.Substring(1)
                cell.Style.IncludeQuotePrefix = True
                Exit Sub
            End If
            Dim d As Double, sFormat As String = Nothing, dt As Date
            If XlCalc.TypedNumber(s, d, sFormat) Then
                cell.Value = d
                If sFormat IsNot Nothing AndAlso IsGeneral(cell) Then cell.Style.NumberFormat.Format = sFormat
            ElseIf XlCalc.TypedDate(s, dt, sFormat) Then
                cell.Value = dt
                If IsGeneral(cell) Then cell.Style.NumberFormat.Format = sFormat
            ElseIf String.Equals(s.Trim(), "TRUE", StringComparison.OrdinalIgnoreCase) Then
                cell.Value = True
            ElseIf String.Equals(s.Trim(), "FALSE", StringComparison.OrdinalIgnoreCase) Then
                cell.Value = False
            Else
                cell.Value = s
            End If
        End Sub

        ''' <summary>Stores a formula as Excel shows it: names and references in capitals.</summary>
        Private Sub SetFormula(ByVal cell As IXLCell, ByVal k As Long, ByVal sFormula As String)
            Dim sb As New System.Text.StringBuilder()
            Dim bInString As Boolean = False
            For Each ch As Char In sFormula
                If ch = """"c Then bInString = Not bInString
                sb.Append(If(bInString, ch, Char.ToUpperInvariant(ch)))
            Next
            sFormula = sb.ToString()
            mFormulaCells.Add(k)
            If XlCalc.FindLastOwnCall(sFormula) IsNot Nothing Then
                mOwn(k) = sFormula
                cell.Value = Blank.Value
            Else
                cell.FormulaA1 = sFormula
            End If
        End Sub

        '================ formulas ClosedXML lacks ================

        ''' <summary>Brings every own-function cell that the cell depends on up to date.</summary>
        Private Sub Refresh(ByVal r As Integer, ByVal c As Integer)
            If mCheckedGeneration <> mGeneration Then
                mChecked.Clear()
                mCheckedGeneration = mGeneration
            End If
            Check(r, c)
        End Sub

        Private Sub Check(ByVal r As Integer, ByVal c As Integer)
            Dim k As Long = Key(r, c)
            If Not mChecked.Add(k) Then Exit Sub
            Dim sFormula As String = Nothing
            Dim bOwn As Boolean = mOwn.TryGetValue(k, sFormula)
            If Not bOwn Then
                If Not mFormulaCells.Contains(k) Then Exit Sub
                sFormula = mXL.Cell(r, c).FormulaA1
            End If
            If mTop > 0 Then
                For Each m As Match In rxReference.Matches(XlCalc.BlankStrings(sFormula))
                    Dim r1 As Integer = CInt(m.Groups(2).Value), c1 As Integer = ColumnNumber(m.Groups(1).Value)
                    Dim r2 As Integer = r1, c2 As Integer = c1
                    If m.Groups(3).Success Then
                        r2 = CInt(m.Groups(4).Value) : c2 = ColumnNumber(m.Groups(3).Value)
                    End If
                    For rr As Integer = Math.Max(Math.Min(r1, r2), mTop) To Math.Min(Math.Max(r1, r2), mBottom)
                        For cc As Integer = Math.Max(Math.Min(c1, c2), mLeft) To Math.Min(Math.Max(c1, c2), mRight)
                            Check(rr, cc)
                        Next
                    Next
                Next
            End If
            If bOwn Then mXL.Cell(r, c).Value = EvaluateOwn(sFormula, r, c)
        End Sub

        ''' <summary>
        ''' Replaces each call of a function ClosedXML lacks, innermost first, by its value, then lets
        ''' ClosedXML evaluate what is left.
        ''' </summary>
        Private Function EvaluateOwn(ByVal sFormula As String, ByVal r As Integer, ByVal c As Integer) As XLCellValue
            Dim sAddress As String = mXL.Cell(r, c).Address.ToString(XLReferenceStyle.A1)
            Dim sExpr As String = sFormula
            Do
                Dim oCall As XlCalc.OwnCall = XlCalc.FindLastOwnCall(sExpr)
                If oCall Is Nothing Then Exit Do
                Dim result As XLCellValue = CallOwn(oCall.Name, oCall.Arguments, sAddress)
                sExpr = sExpr.Substring(0, oCall.Start) & XlCalc.Literal(result) & sExpr.Substring(oCall.Finish + 1)
            Loop
            Return mXL.Evaluate(sExpr, sAddress)
        End Function

        Private Function CallOwn(ByVal sName As String, ByVal args As List(Of String), ByVal sAddress As String) As XLCellValue
            Dim e As XLError? = Nothing
            Select Case sName
                Case "EFFECT" ' EFFECT(nominal_rate, npery): the annual rate of a nominal rate compounded npery times
                    If args.Count < 2 Then Return XLError.IncompatibleValue
                    Dim dNominal, dPeriods As Double
                    e = Scalar(args(0), sAddress, dNominal)
                    If e.HasValue Then Return e.Value
                    e = Scalar(args(1), sAddress, dPeriods)
                    If e.HasValue Then Return e.Value
                    dPeriods = Math.Floor(dPeriods)
                    If dNominal <= 0 OrElse dPeriods < 1 Then Return XLError.NumberInvalid
                    Return (1 + dNominal / dPeriods) ^ dPeriods - 1
                Case "NPV"
                    If args.Count < 2 Then Return XLError.IncompatibleValue
                    Dim dRate As Double
                    e = Scalar(args(0), sAddress, dRate)
                    If e.HasValue Then Return e.Value
                    Dim values As New List(Of Double)
                    For i As Integer = 1 To args.Count - 1
                        e = CollectNumbers(args(i), sAddress, values)
                        If e.HasValue Then Return e.Value
                    Next
                    Return XlCalc.Npv(dRate, values)
                Case "IRR"
                    If args.Count < 1 OrElse Not XlCalc.IsReference(args(0)) Then Return XLError.IncompatibleValue
                    Dim values As New List(Of Double)
                    e = CollectNumbers(args(0), sAddress, values)
                    If e.HasValue Then Return e.Value
                    Dim dGuess As Double = 0.1
                    If args.Count > 1 AndAlso args(1).Trim() <> "" Then
                        e = Scalar(args(1), sAddress, dGuess)
                        If e.HasValue Then Return e.Value
                    End If
                    Return XlCalc.Irr(values, dGuess)
                Case Else ' RATE(nper, pmt, pv, [fv], [type], [guess])
                    If args.Count < 3 Then Return XLError.IncompatibleValue
                    Dim d() As Double = {0, 0, 0, 0, 0, 0.1}
                    For i As Integer = 0 To Math.Min(args.Count, 6) - 1
                        If i >= 3 AndAlso args(i).Trim() = "" Then Continue For
                        e = Scalar(args(i), sAddress, d(i))
                        If e.HasValue Then Return e.Value
                    Next
                    Return XlCalc.Rate(d(0), d(1), d(2), d(3), d(4), d(5))
            End Select
        End Function

        ''' <summary>One number argument: a number, a blank (0), a logical value or text that reads as a number.</summary>
        Private Function Scalar(ByVal sArg As String, ByVal sAddress As String, ByRef d As Double) As XLError?
            Dim v As XLCellValue = mXL.Evaluate(sArg, sAddress)
            Select Case v.Type
                Case XLDataType.Number, XLDataType.DateTime, XLDataType.TimeSpan
                    d = v.GetUnifiedNumber()
                Case XLDataType.Blank
                    d = 0
                Case XLDataType.Boolean
                    d = If(v.GetBoolean(), 1, 0)
                Case XLDataType.Text
                    Dim sFormat As String = Nothing
                    If Not XlCalc.TypedNumber(v.GetText(), d, sFormat) Then Return XLError.IncompatibleValue
                Case Else
                    Return v.GetError()
            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' The numbers of a values argument. In a reference only numbers count (blanks, text and logical
        ''' values are skipped); a value typed as an argument counts when it reads as a number.
        ''' </summary>
        Private Function CollectNumbers(ByVal sArg As String, ByVal sAddress As String, ByVal values As List(Of Double)) As XLError?
            If XlCalc.IsReference(sArg) Then
                Dim rg As Range = ToRange(sArg.Replace("$", ""))
                For r As Integer = rg.Row1 To Math.Min(rg.Row2, mBottom)
                    For c As Integer = rg.Col1 To Math.Min(rg.Col2, mRight)
                        Dim v As XLCellValue = mXL.Cell(r, c).Value
                        Select Case v.Type
                            Case XLDataType.Number, XLDataType.DateTime, XLDataType.TimeSpan
                                values.Add(v.GetUnifiedNumber())
                            Case XLDataType.Error
                                Return v.GetError()
                        End Select
                    Next
                Next
                Return Nothing
            End If
            If sArg.Trim() = "" Then Return Nothing
            Dim d As Double
            Dim e As XLError? = Scalar(sArg, sAddress, d)
            If Not e.HasValue Then values.Add(d)
            Return e
        End Function

        ''' <summary>
        ''' Cell keys and formulas of the own-function cells, each brought up to date, for SaveAs.
        ''' </summary>
        Friend Function PrepareOwnFormulasForSave() As List(Of KeyValuePair(Of String, String))
            Dim al As New List(Of KeyValuePair(Of String, String))
            For Each kv As KeyValuePair(Of Long, String) In mOwn.ToArray()
                Dim r As Integer, c As Integer
                FromKey(kv.Key, r, c)
                Refresh(r, c)
                al.Add(New KeyValuePair(Of String, String)(mXL.Cell(r, c).Address.ToString(XLReferenceStyle.A1), kv.Value))
            Next
            Return al
        End Function

        '================ AutoFit ================

        ''' <summary>
        ''' Sets each column from c1 to c2 that holds text to the width of its widest displayed value, as
        ''' it is now. Only cells changed since the last fit are measured again.
        ''' </summary>
        Friend Sub AutoFitColumns(ByVal c1 As Integer, ByVal c2 As Integer)
            Book.CheckOpen()
            If mTop = 0 Then Exit Sub
            If mFitGeneration <> mGeneration Then
                ' Formula values may have changed with any write.
                mWidthChanged.UnionWith(mFormulaCells)
                mFitGeneration = mGeneration
            End If
            Dim engine As ClosedXML.Graphics.IXLGraphicEngine = ClosedXML.Graphics.DefaultGraphicEngine.Instance.Value
            Dim changedColumns As New HashSet(Of Integer)
            Dim measured As New List(Of Long)
            For Each k As Long In mWidthChanged
                Dim r As Integer, c As Integer
                FromKey(k, r, c)
                If c < c1 OrElse c > c2 Then Continue For
                measured.Add(k)
                If mOwn.Count > 0 Then Refresh(r, c)
                Dim cell As IXLCell = mXL.Cell(r, c)
                Dim px As Double = 0
                Dim sText As String = cell.GetFormattedString(CultureInfo.CurrentCulture)
                If sText <> "" Then
                    For Each sLine As String In sText.Split(ControlChars.Lf)
                        px = Math.Max(px, engine.GetTextWidth(sLine.TrimEnd(ControlChars.Cr), cell.Style.Font, 96))
                    Next
                End If
                If Not mPixels.ContainsKey(c) Then mPixels(c) = New Dictionary(Of Integer, Double)
                If px > 0 Then mPixels(c)(r) = px Else mPixels(c).Remove(r)
                changedColumns.Add(c)
            Next
            For Each k As Long In measured
                mWidthChanged.Remove(k)
            Next
            Dim dDigit As Double = engine.GetMaxDigitWidth(mXL.Style.Font, 96)
            For Each c As Integer In changedColumns
                If mPixels(c).Count = 0 Then Continue For
                Dim dMax As Double = mPixels(c).Values.Max()
                mXL.Column(c).Width = Math.Truncate((dMax + 5) / dDigit * 256) / 256
            Next
        End Sub

    End Class

End Namespace
