Partial Module ModDocVALREREL

    ''' <summary>
    ''' Resets every field from 1 to imMaxFields by its type code; saFType and samRecord must both
    ''' reach index imMaxFields.
    ''' </summary>
    Friend Sub psubModDocUSCzeroSam()
        moddata.samRecord(0) = " " 'note that 0 index is not used for samrecord, always set to " "
        For i As Integer = 1 To moddata.imMaxFields
            Select Case moddata.saFType(i)
                Case "A"
                    moddata.samRecord(i) = ""
                Case "N"
                    moddata.samRecord(i) = "0"
                Case "D"
                    moddata.samRecord(i) = ""
                Case "R"
                    moddata.samRecord(i) = "0.00000"
                Case "M"
                    moddata.samRecord(i) = "0.00"
                Case Else
                    moddata.samRecord(i) = ""
            End Select
        Next
        ' Runs after the loop, so field 30 always ends blank whatever its type.
        moddata.samRecord(30) = ""
    End Sub

    Friend Function pfunModdocVALREREL(sName As String) As String

        'reduce text to one letter to return with same code for E01 or E20 or other similar
        'prior coding only checks the documentation category not number
        Dim sUSCchoice As String = smUSCchoice

        ' An empty sName makes Substring throw, and a null one fails too.
        Dim sLetter As String = sName.Substring(0, 1)

        ' Matching is case-sensitive, so a lowercase letter falls to the not-found message.
        Select Case sLetter
            Case "A"
                Return PfunModVALRERELDocA(sName)
            Case "E"
                Return PfunModVALRERELDocE(sName)
            Case "F"
                Return PfunModVALRERELDocF(sName)
            Case "S"
                Return PfunModVALRERELDocS(sName)
            Case "D"
                Return PfunModVALRERELDocD(sName)
            Case Else
                Dim sResponse As String = "Documentation Category " & sLetter & " for VALREREL not found"
                Return sResponse
        End Select

    End Function

End Module
