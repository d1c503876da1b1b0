' Builds the formatted help text for a category E documentation key and returns it as a string.
' When imDocLoop is 1, the text starts with the header from HE and a feed. Every call then
' increments imDocLoop, so later calls add no header unless something resets that counter. Keys
' E20, E21 and E50 assign sMsg instead of appending, so they discard that header. An unknown key
' returns the header alone, or a not-found message if there is no header.
Partial Module ModDocVALREREL
    Friend Function PfunModVALRERELDocE(ByVal sNumber As String) As String

        Dim sReturn As String
        Dim sMsg As String = ""

        If imDocLoop = 1 Then
            sMsg = HE()
            sMsg = sMsg & smFeed
        End If
        imDocLoop += 1

        Select Case sNumber

            Case "E00"
                sMsg = sMsg & smFeed


            Case "E01"
                sMsg = sMsg & smFeed

            Case "E20"
                ' Assigning rather than appending drops any header built above, leaving only a
                ' feed.
                sMsg = smFeed

            Case "E21"
                sMsg = smFeed

            Case "E22"
                sMsg = sMsg & cmGreen & cmBold & "Tip:" & smFeed
                sMsg = sMsg & "Graph data can easily be sent to Excel." & smFeed
                sMsg = sMsg & "     On the Graph screen, click ""Copy  F7""" & smFeed
                sMsg = sMsg & "     Open Excel and paste to cell A1" & smFeed
                sMsg = sMsg & "     At the top of the Excel screen," & smFeed
                sMsg = sMsg & "         Click ""Insert""" & smFeed
                sMsg = sMsg & "              Select a ""Chart"" " & smFeed
                sMsg = sMsg & smFeed


            Case "E50"
                ' Assigning starts the listing afresh, so E50 never carries the header.
                sMsg = cmGreen & cmBold & cmFont10 & "Reports Listing" & smFeed
                sMsg = sMsg & smFeed
                If bmNoBondReports = True Then
                    sMsg = sMsg & cmBold & cmFont10 & "NOTE about reports:" & smFeed
                    sMsg = sMsg & "     Only the first report is available for a Bond Software license which does not include Reports." & smFeed
                    sMsg = sMsg & smFeed
                    sMsg = sMsg & smFeed
                End If

                ' A business version with omnibus gives 11 whatever the quotes flag is, because
                ' the omnibus check runs last; any non-business license starts from 7.
                Dim iRptMax As Integer = 7
                If bmVALREREL72BusinessVersion = True Then
                    iRptMax = 9
                    If bmVALREREL72BondMarketQuotesAllowed = True Then
                        iRptMax = 10
                    End If
                    If bmVALREREL72IsOmnibus = True Then
                        iRptMax = 11
                    End If
                End If

                Dim iCnt As Integer
                For iCnt = 1 To iRptMax
                    sMsg = sMsg & cmBold & pfunModReportingVALREREL72ReportTitles(iCnt)
                    sMsg = sMsg & "     " & pfunModReportingVALREREL72ReportDescriptions(iCnt)
                    sMsg = sMsg & smFeed
                Next
                ' For a non-business license with quotes allowed, report 10 follows reports 1 to 7
                ' and iRptMax becomes 8.
                If bmVALREREL72BondMarketQuotesAllowed = True And bmVALREREL72BusinessVersion = False Then
                    iRptMax += 1
                    sMsg = sMsg & cmBold & pfunModReportingVALREREL72ReportTitles(10)
                    sMsg = sMsg & "     " & pfunModReportingVALREREL72ReportDescriptions(10)
                    sMsg = sMsg & smFeed
                End If

                ' The reconciliation entry is numbered one past the last listed report, for
                ' example 9 in the case above, or 12 when 11 reports are listed.
                sMsg = sMsg & cmBold & iRptMax + 1 & ") Reconciliation Report - Beginning balances plus activity for the period." & smFeed
                sMsg = sMsg & "     Balances at the beginning of the period, plus additions for new records during the period, minus activity equals ending balances." & smFeed
                sMsg = sMsg & "     Primarily used for reconciling changes to Balance Sheet accounts." & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & smFeed

        End Select

        ' sMsg stays empty only for an unknown key when no header text was added.
        If sMsg <> "" Then
            sReturn = sMsg
        Else
            sReturn = "Documentation VALREREL E not found"
        End If

        Return sReturn

    End Function

End Module
