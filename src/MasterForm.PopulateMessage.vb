' Shows, at most once per session, a message explaining that populated data goes to a
' system-reserved file the next population replaces, and that Excel may open slowly when other
' workbooks are open.
Partial Public Class MasterForm
    Inherits Form

#Region " Tab: Tools "

    Friend Sub psubShowPopulateMessage()
        Try
            If bmPDFmessageWasDisplayed = False Then
                ' The flag is set before the message is built, so if building or showing it
                ' throws, the empty Catch swallows the error and the message is still not retried.
                bmPDFmessageWasDisplayed = True
                Dim sm As String = ""
                sm &= smFeed & cmBold & "Saving data:" & smFeed
                sm &= "When populating a file, data is exported and saved in a file name reserved by the system." & smFeed
                sm &= "     Data in the reserved file will be REPLACED by the next population." & smFeed
                sm &= "To permanently retain the data, do a ""File, save as"" when the next screen opens." & smFeed
                sm &= smFeed
                sm &= smFeed
                sm &= cmBold & "About populating Excel in Windows 10 and 11:" & smFeed
                sm &= "When one or more Excel files are already open, there may be a delay prior to Excel opening." & smFeed
                sm &= smFeed
                sm &= cmItalic & cmFont08 & "(this message will be displayed only once during a session)" & smFeed
                sm &= smFeed
                qsubOK(sm & qfunPadForBiggerMsgBox(400), "Populating a file")
            End If
        Catch
        End Try
    End Sub

#End Region

End Class
