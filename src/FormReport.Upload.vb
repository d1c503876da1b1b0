Option Strict Off
Option Explicit On

Partial Public Class FormReport
    Inherits MasterForm

    ''' <summary>
    ''' Tasks UC (custom upload, in the layout smSSJournalCustomUploadCreate names) and UN (the
    ''' system upload layout of format UWSYS: A, posting number, account, D or C, the amount in
    ''' cents, the date and the description): the journal postings of the report run (almJVArray,
    ''' after any allocation) saved to the upload file samCompanies(0, 17). sFileID is the task's
    ''' suffix.
    ''' </summary>
    Private Sub psubUCUNCustomUploadFile(ByVal sFileID As String, ByVal bCustom As Boolean)
        imError = 0
        If almJVArray Is Nothing OrElse almJVArray.Count = 0 Then Exit Sub
        salPage = New ArrayList
        If bCustom Then
            salPage = modfunJVCreateUploadFile(smSSJournalCustomUploadCreate, almJVArray)
        Else
            Dim iPosting As Integer = 0
            For Each sPosting As String In almJVArray
                modsubAllocateUnpackJVArray(sPosting)
                iPosting += 1
                salPage.Add("A" & modZeroFill(iPosting, 5) & modFormatLeft(smJVGLNumber, 15) & smJournalDorC &
                            modZeroFill(Convert.ToInt32(dmJournalAmount * 100), 11) & smShortDate & " " &
                            modFormatLeft(samCompanies(0, 2) & " " & smJournalDescription, 35) & "   " & smFeed)
            Next
        End If
        If bmCancelPBar Then Exit Sub
        psubSaveUpLoadFile()
    End Sub

End Class
