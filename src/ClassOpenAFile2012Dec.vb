''' <summary>
''' The December 2012 form of ClassOpenAFile, under which import screens call it: the same browse
''' filters and reader, and a reader that also keeps only the first iColumns columns of each row
''' (0 = all) and, with bFirstRowIsColumns, drops the column-name row.
''' </summary>
Public Class ClassOpenAFile2012Dec
    Inherits ClassOpenAFile

    Public Overloads Function ClassOpenAFileReadAFile(ByVal fCallingForm As Form, ByVal sFileToRead As String, ByVal sPassword As String, ByVal sSheetWanted As String, ByVal bReadMultipleSheets As Boolean, ByVal bErrorOkayToSayPaste As Boolean, ByVal iColumns As Integer, ByVal bFirstRowIsColumns As Boolean) As ArrayList
        Dim alRows As ArrayList = ClassOpenAFileReadAFile(fCallingForm, sFileToRead, sPassword, sSheetWanted, bReadMultipleSheets, bErrorOkayToSayPaste)
        ' On an error the rows hold the message, which is handed back whole.
        If imError <> 0 Or alRows Is Nothing Then Return alRows
        If bFirstRowIsColumns And alRows.Count > 0 Then alRows.RemoveAt(0)
        If iColumns > 0 Then
            For i As Integer = 0 To alRows.Count - 1
                Dim a() As String = Split(CStr(alRows(i)), cmChar)
                If UBound(a) >= iColumns Then
                    ReDim Preserve a(iColumns - 1)
                    alRows(i) = Join(a, cmChar)
                End If
            Next
        End If
        Return alRows
    End Function

End Class
