' Builds help text for the spreadsheet import screen: a note on hyphenated field values, a list of
' the defaults inserted into blank required fields, and short code strings returned for the
' customer help sections. Formatting markers and smFeed line breaks from the module shape the
' text. The defaults list reads field names from saFName and the current LmHighestIDNumber.
Partial Module ModDocumentation

    '--------------------------------------------------------------------------------
    Friend Function pfunHyphen() As String

        Return " A field value containing a hyphen (-) can have multiple entries in " & _
          "its Description File, one for each value on either side of the hyphen." + smFeed

    End Function

    '--------------------------------------------------------------------------------
    Friend Function ModSSFunCertainFields(ByVal ilines As Integer) As String

        Dim sDate As String
        Dim sFeed As String

        ' When ilines equals 2, each field name sits on its own line with its default on the next
        ' line; any other value keeps the name and its default on one line.
        Const icLiteral As Integer = 2  '2 lines per field


        ' Copying smDate lets the same date feed both the new-record text built by modGetDate and
        ' the today's-date line.
        sDate = smDate
        sFeed = smFeed
        Dim sMsg As String = ""

        sMsg += cmBold & "The following fields require a non-blank value." & sFeed
        sMsg += "If the imported spreadsheet cell contains a blank," & sFeed
        sMsg += "     the system will insert a default value from the Default Record." + sFeed + sFeed

        sMsg += "If the Default Record field is also blank, the following will be inserted:" & sFeed

        sMsg += saFName(1) & ":    "
        If ilines = icLiteral Then sMsg += sFeed
        sMsg += "New record: " & modGetDate(sDate, True) & sFeed

        sMsg += saFName(3) & ":    "
        If ilines = icLiteral Then sMsg += sFeed
        sMsg += sDate & "   (today's date)" & sFeed

        sMsg += saFName(6) & ":    "
        If ilines = icLiteral Then sMsg += sFeed
        sMsg += "1  (straight line monthly basis - 1,200.00 over 12 months = 100.00 per month)" & sFeed

        sMsg += saFName(7) & ":    "
        If ilines = icLiteral Then sMsg += sFeed
        sMsg += "12  (12 months)" & sFeed

        sMsg += saFName(9) & ":    "
        If ilines = icLiteral Then sMsg += sFeed
        sMsg += "Debit Account" & sFeed

        sMsg += saFName(10) & ":    "
        If ilines = icLiteral Then sMsg += sFeed
        sMsg += "Credit Account" & sFeed


        sMsg += saFName(30) & ":    "
        If ilines = icLiteral Then sMsg += sFeed

        ' The sequence default is one above LmHighestIDNumber; the addition happens before the
        ' string joins, so a highest ID of 250 prints 251.
        sMsg += "The next sequential number, starting with " & LmHighestIDNumber + 1 & "  (" & saFName(30) & _
          " is not a field in the Default Record)." & sFeed + sFeed


        Return sMsg
    End Function

    '--------------------------------------------------------------------------------
    Friend Function ModCustomerSSFun1() As String

        Return "I90"

    End Function

    '--------------------------------------------------------------------------------
    Friend Function ModCustomerSSFun2() As String

        Return "I99"

    End Function

    '--------------------------------------------------------------------------------
    Friend Function ModCustomerSSOverview(ByVal sWhich As String) As String
        If sWhich = "A" Then Return "I01"
        ' For "E", the two codes are joined by cmChar; any value other than "A" or "E" returns an
        ' empty string.
        If sWhich = "E" Then Return "I02" & cmChar & "I98"

        Return ""
    End Function

    '--------------------------------------------------------------------------------
    Friend Function ModCustomerSSFunDataSafety() As String

        Return "I98"

    End Function

    Friend Function ModDocFunViewThis() As String

        ' Italic and font markers come before the hint, which tells the user that
        ' smMouseRightClick in this area opens the text on the Help screen.
        Return cmItalic & cmFont08 & "(" & smMouseRightClick & " in this area to View on Help screen with print option)"

    End Function

End Module
