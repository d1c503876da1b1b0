Partial Module ModReporting

    ''' <summary>
    ''' Builds the bond report menu: the header repeats each title in bold with its description
    ''' below, and alFormOptionArray gets one option per report, then the Reconciliation Report as
    ''' the last option. The report count follows the help listing: 7, 9 in the business edition,
    ''' 10 with market quotes, 11 for omnibus. A non-business edition with market quotes offers the
    ''' market quote report as its 8th option.
    ''' </summary>
    Friend Function pfunModReportSetBondReportQuestionsVALREREL72(bOtherCosts As Boolean) As String

        Dim stAnswer As String = ""

        alFormOptionArray = New ArrayList

        Dim iRptMax As Integer = 7
        If bmVALREREL72BusinessVersion = True Then
            iRptMax = 9
            If bmVALREREL72BondMarketQuotesAllowed = True Then
                iRptMax = 10
            End If
            If bmVALREREL72IsOmnibus = True Then
                iRptMax = 11
            End If
        Else
            ' Slot 8 then carries the market quote title and text (see the 8 to 10 mapping).
            If bmVALREREL72BondMarketQuotesAllowed = True Then
                iRptMax = 8
            End If
        End If

        stAnswer = smFeed

        stAnswer = stAnswer & "Please select a report" & smFeed
        stAnswer = stAnswer & cmItalic & cmFont08 & "Right click to view this entire display on the larger Help screen." & smFeed
        stAnswer = stAnswer & smFeed

        Dim stStartCalendar As String = ""
        Dim i As Integer
        For i = 1 To iRptMax
            Select Case i
                ' The finalized records report covers all records, so it is not limited to a period.
                Case 4
                    stStartCalendar = "All"
                ' Reports run through the journal voucher stream need a single calculation month.
                Case 6, 7, 8, 9
                    stStartCalendar = "1 month"
                    If i = 8 And bmVALREREL72BusinessVersion = False Then
                        stStartCalendar = "Calendar date"
                    End If
                Case 10
                    stStartCalendar = "Calendar date"
                Case 11
                    stStartCalendar = "1 to 120 months"
                Case Else
                    stStartCalendar = "1 to 60 months"
                    If i = 2 And bmVALREREL72BusinessVersion = True Then
                        stStartCalendar = "1 month"
                    End If
            End Select

            alFormOptionArray.Add(stStartCalendar & cmChar & pfunModReportingVALREREL72ReportTitles(i))

            stAnswer = stAnswer & cmBold & pfunModReportingVALREREL72ReportTitles(i)
            stAnswer = stAnswer & pfunModReportingVALREREL72ReportDescriptions(i)

            stAnswer = stAnswer & smFeed

        Next

        ' The last option is the Reconciliation Report. The calling form runs it as report 12,
        ' whatever its position in the list.
        Dim stReconciliationTitle As String = iRptMax + 1 & ") Reconciliation Report - Beginning balances plus activity for the period." & smFeed
        alFormOptionArray.Add("1 to 60 months" & cmChar & stReconciliationTitle)
        stAnswer = stAnswer & cmBold & stReconciliationTitle
        stAnswer = stAnswer & "Balances at the beginning of the period, plus additions for new records during the period, minus activity equals ending balances." & smFeed
        stAnswer = stAnswer & "Primarily used for reconciling changes to Balance Sheet accounts." & smFeed
        stAnswer = stAnswer & smFeed

        stAnswer = stAnswer & cmChar
        stAnswer = stAnswer & "Calculation periods" & cmChar
        stAnswer = stAnswer & "140" & cmChar
        stAnswer = stAnswer & "Report" & cmChar
        stAnswer = stAnswer & "10"

        Return stAnswer

    End Function

    ''' <summary>
    ''' Titles for the bond report menu and the help listing, reports 1 to 11. Without the
    ''' business edition, report 8 is not offered and slot 8 takes the market quote title, numbered
    ''' 8, as pfunModReportingVALREREL72ReportDescriptions does with its text. Other numbers return
    ''' an empty string.
    ''' </summary>
    Friend Function pfunModReportingVALREREL72ReportTitles(iReportNumber As Integer) As String

        Dim stReportTitle As String = ""

        If bmVALREREL72BusinessVersion = False Then
            If iReportNumber = 8 Then
                iReportNumber = 10
            End If
        End If

        Select Case iReportNumber
            Case 1
                stReportTitle = "1) Enlarged view of the Import screen list.  Sort by column values.  Print.  Copy elsewhere." & smFeed
            Case 2
                ' Only the business edition creates the journal voucher and posting file.
                stReportTitle = "2) Trial Balance report:  Premium, Discount recognition."
                If bmVALREREL72BusinessVersion = True Then
                    stReportTitle = stReportTitle & "  Includes Journal Voucher and General Ledger Posting file."
                End If
                stReportTitle = stReportTitle & smFeed
            Case 3
                stReportTitle = "3) NET Cash Interest report:  Coupon cash interest received plus Discount, minus Premium recognition." & smFeed
            Case 4
                stReportTitle = "4) Finalized records report:  Net Gain or Loss for All records which have matured or otherwise ended their term." & smFeed
            Case 5
                stReportTitle = "5) NET Earned Interest report:  Earned interest plus Discount, minus Premium recognition." & smFeed
            Case 6
                stReportTitle = "6) Coupon Interest Status report:  Interest earned and due through the calendar month." & smFeed
            Case 7
                stReportTitle = "7) Cash Due report:  Coupon payments, Par and Net gain due in the calendar month." & smFeed
            Case 8
                stReportTitle = "8) Accrued Interest report:  Coupon interest accrual for the calendar month.  Includes Journal Voucher and General Ledger Posting file." & smFeed
            Case 9
                stReportTitle = "9) Accrued Interest Reversal report:  Includes Journal Voucher and General Ledger Posting file." & smFeed
            Case 10
                ' Outside the business edition this report is listed 8th.
                If bmVALREREL72BusinessVersion = True Then
                    stReportTitle = "10) "
                Else
                    stReportTitle = "8) "
                End If
                stReportTitle = stReportTitle & "Market Position report:  Market Quote compared to Cost Basis as of the calendar date." & smFeed
            Case 11
                stReportTitle = "11) Omni Cash Projection report:  Monthly interest and principal projected for a term of months." & smFeed
            Case Else

        End Select

        Return stReportTitle

    End Function

End Module
