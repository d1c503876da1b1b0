' Stand-in for Microsoft Excel's automation library (Microsoft.Office.Interop.Excel), which these machines
' lack and no registry serves. This file: Range (a rectangle of cells of a Worksheet) with its Interior,
' Borders and Font; what is set on them goes into the cells' ClosedXML styles.
Imports System.Runtime.InteropServices
Imports ClosedXML.Excel

Namespace Global.Microsoft.Office.Interop.Excel

    Public Class Range
        Friend ReadOnly Sheet As Worksheet
        Friend ReadOnly Row1 As Integer, Col1 As Integer, Row2 As Integer, Col2 As Integer

        Friend Sub New(ByVal sheet As Worksheet, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer)
            Me.Sheet = sheet
            Row1 = r1 : Col1 = c1 : Row2 = r2 : Col2 = c2
        End Sub

        ''' <summary>
        ''' The cell at (RowIndex, ColumnIndex) counted from this range's top-left cell; assigning to it
        ''' sets that cell's value.
        ''' </summary>
        Default Public Property Item(ByVal RowIndex As Object, ByVal ColumnIndex As Object) As Object
            Get
                Return CellAt(RowIndex, ColumnIndex)
            End Get
            Set(ByVal value As Object)
                CellAt(RowIndex, ColumnIndex).Value = value
            End Set
        End Property

        Private Function CellAt(ByVal RowIndex As Object, ByVal ColumnIndex As Object) As Range
            Sheet.Book.CheckOpen()
            Dim r As Integer = Row1 + CInt(RowIndex) - 1
            Dim c As Integer = Col1 + CInt(ColumnIndex) - 1
            If r < 1 OrElse r > Worksheet.MaxRow OrElse c < 1 OrElse c > Worksheet.MaxColumn Then
                Throw New COMException("Exception from HRESULT: 0x800A03EC", &H800A03EC)
            End If
            Return New Range(Sheet, r, c, r, c)
        End Function

        Public ReadOnly Property Cells As Range
            Get
                Sheet.Book.CheckOpen()
                Return Me
            End Get
        End Property

        Private ReadOnly Property IsOneCell As Boolean
            Get
                Return Row1 = Row2 AndAlso Col1 = Col2
            End Get
        End Property

        ''' <summary>
        ''' One cell's value; for several cells a 2-D array (1-based). Setting a single value fills every
        ''' cell; a 1-D array fills each row left to right, a 2-D array row by row; cells past the array
        ''' get #N/A, as in Excel.
        ''' </summary>
        Public Property Value As Object
            Get
                Sheet.Book.CheckOpen()
                If IsOneCell Then Return Sheet.GetValue(Row1, Col1)
                Dim arr As Array = Array.CreateInstance(GetType(Object), New Integer() {Row2 - Row1 + 1, Col2 - Col1 + 1}, New Integer() {1, 1})
                For r As Integer = Row1 To Row2
                    For c As Integer = Col1 To Col2
                        arr.SetValue(Sheet.GetValue(r, c), r - Row1 + 1, c - Col1 + 1)
                    Next
                Next
                Return arr
            End Get
            Set(ByVal value As Object)
                Sheet.Book.CheckOpen()
                If TypeOf value Is Range Then value = DirectCast(value, Range).Value
                Dim arr As Array = TryCast(value, Array)
                For r As Integer = Row1 To Row2
                    For c As Integer = Col1 To Col2
                        Dim v As Object = value
                        If arr IsNot Nothing AndAlso arr.Rank = 1 Then
                            Dim i As Integer = arr.GetLowerBound(0) + c - Col1
                            v = If(i <= arr.GetUpperBound(0), arr.GetValue(i), CObj(XLError.NoValueAvailable))
                        ElseIf arr IsNot Nothing AndAlso arr.Rank = 2 Then
                            Dim i As Integer = arr.GetLowerBound(0) + r - Row1
                            Dim j As Integer = arr.GetLowerBound(1) + c - Col1
                            v = If(i <= arr.GetUpperBound(0) AndAlso j <= arr.GetUpperBound(1), arr.GetValue(i, j), CObj(XLError.NoValueAvailable))
                        End If
                        Sheet.SetValue(r, c, v)
                    Next
                Next
            End Set
        End Property

        Friend Function Style() As IXLStyle
            Sheet.Touch(Row1, Col1, Row2, Col2)
            Return Sheet.XL.Range(Row1, Col1, Row2, Col2).Style
        End Function

        ''' <summary>
        ''' Getters that read this style see only the top-left cell, so a range whose cells differ
        ''' reports that cell's setting, while Excel returns Null for a mixed alignment, number
        ''' format, bold or colour.
        ''' </summary>
        Friend Function TopLeftStyle() As IXLStyle
            Return Sheet.XL.Cell(Row1, Col1).Style
        End Function

        Public Property HorizontalAlignment As Object
            Get
                Sheet.Book.CheckOpen()
                Select Case TopLeftStyle().Alignment.Horizontal
                    Case XLAlignmentHorizontalValues.Left : Return XlHAlign.xlHAlignLeft
                    Case XLAlignmentHorizontalValues.Center : Return XlHAlign.xlHAlignCenter
                    Case XLAlignmentHorizontalValues.Right : Return XlHAlign.xlHAlignRight
                    Case Else : Return 1 ' xlGeneral
                End Select
            End Get
            Set(ByVal value As Object)
                Sheet.Book.CheckOpen()
                Dim h As XLAlignmentHorizontalValues
                Select Case CInt(value)
                    Case XlHAlign.xlHAlignLeft : h = XLAlignmentHorizontalValues.Left
                    Case XlHAlign.xlHAlignCenter : h = XLAlignmentHorizontalValues.Center
                    Case XlHAlign.xlHAlignRight : h = XLAlignmentHorizontalValues.Right
                    ' Only left, centre and right are taken here; Excel also accepts its other
                    ' horizontal alignments, such as general (1) and justify.
                    Case Else : Throw New COMException("Unable to set the HorizontalAlignment property.", &H800A03EC)
                End Select
                Style().Alignment.Horizontal = h
            End Set
        End Property

        ''' <summary>The number format code, "General" for none.</summary>
        Public Property NumberFormat As Object
            Get
                Sheet.Book.CheckOpen()
                Dim nf As IXLNumberFormat = TopLeftStyle().NumberFormat
                If nf.NumberFormatId = 0 AndAlso String.IsNullOrEmpty(nf.Format) Then Return "General"
                Return nf.Format
            End Get
            Set(ByVal value As Object)
                Sheet.Book.CheckOpen()
                Dim s As String = CStr(value)
                If String.Equals(s, "General", StringComparison.OrdinalIgnoreCase) Then
                    Style().NumberFormat.NumberFormatId = 0
                Else
                    Style().NumberFormat.Format = s
                End If
                Sheet.WidthChanged(Row1, Col1, Row2, Col2)
            End Set
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                Sheet.Book.CheckOpen()
                Return New Interior(Me)
            End Get
        End Property

        Public ReadOnly Property Borders As Borders
            Get
                Sheet.Book.CheckOpen()
                Return New Borders(Me)
            End Get
        End Property

        Public ReadOnly Property Font As Font
            Get
                Sheet.Book.CheckOpen()
                Return New Font(Me)
            End Get
        End Property

        ''' <summary>Fits the widths of whole columns (Columns.AutoFit) to their contents.</summary>
        Public Sub AutoFit()
            Sheet.Book.CheckOpen()
            ' Only whole columns can be fitted here. Excel also fits whole rows (Rows.AutoFit) by
            ' their height, but here they throw like any other range.
            If Row1 <> 1 OrElse Row2 <> Worksheet.MaxRow Then
                Throw New COMException("AutoFit method of Range class failed", &H800A03EC)
            End If
            Sheet.AutoFitColumns(Col1, Col2)
        End Sub

        ''' <summary>An OLE colour (&amp;HBBGGRR, as RGB() gives) or a System.Drawing.Color.</summary>
        Friend Shared Function ToXLColor(ByVal value As Object) As XLColor
            If TypeOf value Is System.Drawing.Color Then
                Dim col As System.Drawing.Color = DirectCast(value, System.Drawing.Color)
                Return XLColor.FromArgb(col.R, col.G, col.B)
            End If
            Dim n As Long = CLng(value)
            Return XLColor.FromArgb(CInt(n And &HFF), CInt((n >> 8) And &HFF), CInt((n >> 16) And &HFF))
        End Function

        ''' <summary>The OLE colour (&amp;HBBGGRR) Excel reports for a colour.</summary>
        Friend Shared Function ToOle(ByVal xc As XLColor) As Object
            If xc Is Nothing OrElse xc.ColorType <> XLColorType.Color Then Return CDbl(&HFFFFFF)
            Dim col As System.Drawing.Color = xc.Color
            Return CDbl(col.R + col.G * 256 + col.B * 65536)
        End Function
    End Class

    Public Class Interior
        Private ReadOnly mRange As Range

        Friend Sub New(ByVal rg As Range)
            mRange = rg
        End Sub

        ''' <summary>The cells' fill colour.</summary>
        Public Property Color As Object
            Get
                Return Range.ToOle(mRange.TopLeftStyle().Fill.BackgroundColor)
            End Get
            Set(ByVal value As Object)
                mRange.Style().Fill.BackgroundColor = Range.ToXLColor(value)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' All the borders of the cells, edges and inside lines. Setting the line style, weight or colour
    ''' draws them continuous and thin (the only style and weight the program sets).
    ''' </summary>
    Public Class Borders
        Private ReadOnly mRange As Range

        Friend Sub New(ByVal rg As Range)
            mRange = rg
        End Sub

        Public Property LineStyle As Object
            Get
                Return If(mRange.TopLeftStyle().Border.TopBorder = XLBorderStyleValues.None, -4142, CObj(XlLineStyle.xlContinuous))
            End Get
            Set(ByVal value As Object)
                ' Only xlContinuous is accepted here, whereas Excel also takes other line styles,
                ' such as xlLineStyleNone to remove the lines.
                If CInt(value) <> XlLineStyle.xlContinuous Then Throw New COMException("Unable to set the LineStyle property.", &H800A03EC)
                SetLines()
            End Set
        End Property

        Public Property Weight As Object
            Get
                Return XlBorderWeight.xlThin
            End Get
            Set(ByVal value As Object)
                ' Only xlThin is accepted here, whereas Excel also takes its hairline, medium and
                ' thick weights.
                If CInt(value) <> XlBorderWeight.xlThin Then Throw New COMException("Unable to set the Weight property.", &H800A03EC)
                SetLines()
            End Set
        End Property

        Public Property Color As Object
            Get
                Return Range.ToOle(mRange.TopLeftStyle().Border.TopBorderColor)
            End Get
            Set(ByVal value As Object)
                SetLines()
                Dim b As IXLBorder = mRange.Style().Border
                b.OutsideBorderColor = Range.ToXLColor(value)
                b.InsideBorderColor = Range.ToXLColor(value)
            End Set
        End Property

        Private Sub SetLines()
            Dim b As IXLBorder = mRange.Style().Border
            b.OutsideBorder = XLBorderStyleValues.Thin
            b.InsideBorder = XLBorderStyleValues.Thin
        End Sub
    End Class

    Public Class Font
        Private ReadOnly mRange As Range

        Friend Sub New(ByVal rg As Range)
            mRange = rg
        End Sub

        Public Property Bold As Object
            Get
                Return mRange.TopLeftStyle().Font.Bold
            End Get
            Set(ByVal value As Object)
                mRange.Style().Font.Bold = CBool(value)
                mRange.Sheet.WidthChanged(mRange.Row1, mRange.Col1, mRange.Row2, mRange.Col2)
            End Set
        End Property

        Public Property Color As Object
            Get
                Return Range.ToOle(mRange.TopLeftStyle().Font.FontColor)
            End Get
            Set(ByVal value As Object)
                mRange.Style().Font.FontColor = Range.ToXLColor(value)
            End Set
        End Property
    End Class

End Namespace
