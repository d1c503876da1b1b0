Module ModLSBO
    Friend saFNameDetail() As String
    Friend saShortFNameDetail() As String
    Friend imLSBOdetailcolumns() As Integer
    ''' <summary>
    ''' Dim in a module makes this private to ModLSBO.
    ''' </summary>
    Dim iDescField As Integer = 0
    ''' <summary>
    ''' Both lists are Nothing until created with New.
    ''' </summary>
    Friend alLSBODescriptionsPH As ArrayList
    Friend alLSBOHistoryPH As ArrayList
    Friend smLSBODetailLoansFileName As String = "LSBODetailLoans"
    Friend smLSBOoffsetGLAccount As String = "OffsetGL"

    ''' <summary>
    ''' Screen line of the LS-BO record help: where the Record Listing is opened.
    ''' </summary>
    Friend Function SC() As String
        Return cmItalic & cmFont08 & "Screen: System Menu, " & Trim(samCompanies(0, 2)) & " Record Listing" & smFeed
    End Function
End Module
