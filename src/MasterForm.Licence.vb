Partial Public Class MasterForm

    ''' <summary>
    ''' True for a demonstration or evaluation copy: a demo file (bShortFile) or a copy whose
    ''' licence runs out on a date (any expiration date but the permanent 12/31/2199).
    ''' </summary>
    Friend Function qfunTrialDemo() As Boolean
        Return bShortFile Or smExpirationDate <> "12/31/2199"
    End Function

    ''' <summary>
    ''' Run at the start and before each screen: once the system date has reached the expiration
    ''' date the software does not operate. The user is told where to renew, and the program ends.
    ''' </summary>
    Friend Sub qsubTestSystemDate()
        If Not ModCustomer.pfunLicenseHasExpired() Then Exit Sub

        Dim sMsg As String = smFeed
        sMsg &= cmBold & cmRed & "Software expired" & smFeed
        sMsg &= "This software expired (will not operate) on " & smExpirationDate & "." & smFeed
        sMsg &= smFeed
        If smRenewalPricePage <> "" Then
            sMsg &= "License renewal page: " & smRenewalPricePage & smFeed
        ElseIf smAnnualLicenseRenewalPricePage <> "" Then
            sMsg &= "Payment page: " & smAnnualLicenseRenewalPricePage & smFeed
        End If
        sMsg &= "See ""Help, About this software"" to contact us." & smFeed
        qsubOK(sMsg, "Software has expired")
        End
    End Sub

End Class
