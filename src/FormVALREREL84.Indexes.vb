Partial Public Class FormVALREREL84

    ''' <summary>
    ''' Reads the worksheet names of the Index file (sIndexFileName, VALREREL82 only) into
    ''' alLiborNamesActualCase: each worksheet is one index whose rates the file holds. With no
    ''' index file there is nothing to read. Returns False, with the reason shown, when the file
    ''' cannot be read.
    ''' </summary>
    Private Function psubGetIndexesAndRates() As Boolean
        alLiborNamesActualCase = New ArrayList
        If Trim(sIndexFileName) = "" Then Return True
        Dim sError As String = ""
        Dim alSheets As ArrayList = pfunModVALREREL84ReadIndexSheets(sIndexFileName, sError)
        If alSheets Is Nothing Then
            qsubOK(sError, "Index file")
            Return False
        End If
        alLiborNamesActualCase.AddRange(alSheets)
        Return True
    End Function

End Class
