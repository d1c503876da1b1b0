Module ModJVCustomUpload
    ' Loop index shared by the custom journal upload layouts.
    Friend igo As Integer

    ''' <summary>
    ''' The posting (upload) file of the calculators' journal voucher: one line a journal line of
    ''' alJV (packed by modfunAllocatePackJVArray), each ending in smFeed, in the customer's upload
    ''' layout sLayout (smSSJournalCustomUploadCreate). SYS is the fixed-width system layout of the
    ''' monthly posting (A, line number, GL account, D or C, amount in cents, date, description);
    ''' any other layout (EXC, the default) is tab-delimited with a heading line. Lines with a zero
    ''' amount are left out.
    ''' </summary>
    Friend Function modfunJVCreateUploadFile(ByVal sLayout As String, ByVal alJV As ArrayList) As ArrayList
        Dim alUpload As New ArrayList
        If alJV Is Nothing OrElse alJV.Count = 0 Then Return alUpload
        Dim sFormat As String = UCase(Trim(sLayout))
        If sFormat.StartsWith("UW") Then sFormat = sFormat.Substring(2)
        Dim iLine As Integer = 0
        Dim sLine As String

        If sFormat <> "SYS" Then
            alUpload.Add("GL Account" & vbTab & "GL Name" & vbTab & "Description" & vbTab & "Debit" & vbTab & "Credit" & smFeed)
        End If

        For igo = 0 To alJV.Count - 1
            modsubAllocateUnpackJVArray(CStr(alJV(igo)))
            If dmJournalAmount = 0 Then Continue For
            iLine += 1
            Select Case sFormat
                Case "SYS"
                    sLine = "A"
                    sLine &= modZeroFill(CStr(iLine), 5)
                    sLine &= modFormatLeft(smJVGLNumber, 15)
                    sLine &= smJournalDorC
                    sLine &= modZeroFill(CStr(Convert.ToInt64(dmJournalAmount * 100)), 11)
                    sLine &= smShortDate
                    sLine &= " "
                    sLine &= modFormatLeft(samCompanies(0, 2) & " " & smJournalDescription, 35)
                    sLine &= "   "
                Case Else
                    sLine = smJVGLNumber & vbTab & smJVGLName & vbTab & smJournalDescription & vbTab
                    If smJournalDorC = "D" Then
                        sLine &= Format(dmJournalAmount, "0.00") & vbTab
                    Else
                        sLine &= vbTab & Format(dmJournalAmount, "0.00")
                    End If
            End Select
            alUpload.Add(sLine & smFeed)
        Next igo

        ' A heading alone is no posting file.
        If iLine = 0 Then alUpload = New ArrayList
        Return alUpload
    End Function
End Module
