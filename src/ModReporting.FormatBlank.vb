Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports System.Data.OleDb

Partial Module ModReporting
    ''' <summary>
    ''' Turns a decimal amount into display text with two decimals and group separators.
    ''' </summary>
    Friend Function pfunFormatBlank(ByVal ddec As Decimal) As String
        ' This empty default is returned for zero and whenever formatting throws.
        pfunFormatBlank = ""
        ' Any exception is caught, so callers get a string rather than an error.
        Try
            ' Zero stays blank; otherwise 1234.5 becomes "1,234.50", using the current culture's
            ' separators.
            If ddec <> 0 Then pfunFormatBlank = Format(ddec, "#,##0.00")
        Catch ex As Exception
            ex.ToString()
        End Try
    End Function


End Module
