Partial Class FormVALREREL65

    ''' <summary>
    ''' Returns the journal with duplicate postings joined: lines with the same GL account number
    ''' and the same debit/credit side become one line (in the place of the first one) holding the
    ''' sum of their amounts and the first line's name, description and misc columns.
    ''' </summary>
    Private Function modfunConsolidateJournal(ByVal alJV As ArrayList) As ArrayList
        Dim alOut As New ArrayList
        Dim alKeys As New ArrayList
        Dim alAmounts As New ArrayList
        For Each sLine As String In alJV
            modsubAllocateUnpackJVArray(sLine)
            Dim sKey As String = UCase(Trim(smJVGLNumber)) & cmChar & UCase(Trim(smJournalDorC))
            Dim iAt As Integer = alKeys.IndexOf(sKey)
            If iAt < 0 Then
                alKeys.Add(sKey)
                alAmounts.Add(dmJournalAmount)
                alOut.Add(sLine)
            Else
                alAmounts(iAt) = CDec(alAmounts(iAt)) + dmJournalAmount
            End If
        Next
        For i As Integer = 0 To alOut.Count - 1
            modsubAllocateUnpackJVArray(CStr(alOut(i)))
            dmJournalAmount = CDec(alAmounts(i))
            alOut(i) = modfunAllocateReturnNormalPackedStuff()
        Next
        Return alOut
    End Function

End Class
