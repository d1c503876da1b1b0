Partial Public Class FormVALREREL84ELTALIO

    ''' <summary>
    ''' Reads the worksheet names of the Index file (sIndexFileName, VALREREL82 only) into
    ''' alLiborNamesActualCase and, upper-cased for the column M check, alLiborNames: each worksheet
    ''' is one index whose rates the file holds. With no index file there is nothing to read.
    ''' Returns False, with the reason shown, when the file cannot be read.
    ''' </summary>
    Private Function psubGetIndexesAndRates() As Boolean
        alLiborNames = New ArrayList
        alLiborNamesActualCase = New ArrayList
        If Trim(sIndexFileName) = "" Then Return True
        Dim sError As String = ""
        Dim alSheets As ArrayList = pfunModVALREREL84ReadIndexSheets(sIndexFileName, sError)
        If alSheets Is Nothing Then
            qsubOK(sError, "Index file")
            Return False
        End If
        alLiborNamesActualCase.AddRange(alSheets)
        For Each sSheet As String In alSheets
            alLiborNames.Add(UCase(sSheet))
        Next
        Return True
    End Function

End Class
