' Builds the display text for the report-selection screens: per-report titles and long
' descriptions, plus "question" functions that return a header string and fill the module-level
' alFormOptionArray with one row per selectable report. Each question function replaces
' alFormOptionArray with a new ArrayList and adds rows shaped as label & cmChar & title, so the
' list must be read after a call and before any other question function runs. Every header these
' functions return ends with four cmChar-led fields appended after the body text. The title and
' description lookups take a 1-based report number and return an empty string for numbers they do
' not handle, and their wording shifts with module flags such as bmVALREREL72BusinessVersion,
' bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly, bmAllocate and smUSCchoice.
' ModCouponPayFreq is a separate string-to-string mapping.
Partial Module ModReporting

    ''' <summary>
    ''' Returns the long description for reports 1 to 11 of the main list; any other number falls
    ''' through the Select and yields an empty string. Every piece ends in smFeed, and continuation
    ''' paragraphs are indented with runs of spaces, so the result can be shown as it is. Formatting
    ''' markers such as cmGreen, cmBold, cmItalic and cmFont08 are concatenated in front of single
    ''' lines rather than wrapping blocks.
    ''' </summary>
    Friend Function pfunModReportingVALREREL72ReportDescriptions(iReportNumber As Integer) As String

        Dim stReportDescription As String = ""

        ' Outside the business version, a request for report 8 is answered with the case 10 text.
        ' For example, non-business with iReportNumber 8 returns text that begins "Requires values
        ' in spreadsheet column V". The parameter is ByVal, so the caller's variable keeps 8.
        If bmVALREREL72BusinessVersion = False Then
            If iReportNumber = 8 Then
                iReportNumber = 10
            End If
        End If

        Select Case iReportNumber
            Case 1

                stReportDescription = "Another view of the Import screen, primarily so you can sort records by desired values, such as Coupon rate, Maturity date and more.  Results can be exported to a spreadsheet, such as Excel." & smFeed
            Case 2

                stReportDescription = "Typically for business (running this report is optional and not required for the system to operate)." & smFeed
                stReportDescription = stReportDescription & "     " & "Premium amortization and discount accretion will be recognized for the selected calendar calculation month.  Records will be sorted by the values in spreadsheet column U general ledger accounts.  Totals will be provided for each account.  Totals will be grouped within Discount and Premium categories." & smFeed
                ' The journal voucher sentence and the column U subtotal note are added only in
                ' the business version; otherwise report 2 ends after the Discount and Premium
                ' grouping paragraph.
                If bmVALREREL72BusinessVersion = True Then
                    stReportDescription = stReportDescription & "     " & "A Journal Voucher and General Ledger posting file will also be created." & smFeed
                    stReportDescription = stReportDescription & "     " & "For non-business purposes, spreadsheet column U values can be used to generate subtotals for other purposes dealing with premiums and discounts." & smFeed
                End If

            Case 3
                stReportDescription = "Cash coupon interest received during the report period (the calendar month or number of months) plus Discount recognition and minus Premium recognition.  The result is NET earnings for the period based on coupon cash receipts." & smFeed

                ' Two bare feeds leave blank lines after the summary; report 3 has no further
                ' text.
                stReportDescription = stReportDescription & smFeed
                stReportDescription = stReportDescription & smFeed


            Case 4
                stReportDescription = "All records which have reached Maturity date, Call date, have been Sold, Paid Down to zero, Redeemed in full or otherwise finished their term." & smFeed
                stReportDescription = stReportDescription & "     " & "Report consists of Net Gain or Loss based on spreadsheet column M, Gain/Loss on sale and/or column O, Sale Proceeds." & smFeed
                stReportDescription = stReportDescription & "     " & "This report can also be used as a purge list when beginning a new year.  Create a new spreadheet with a file name dated for the new year.  Delete records appearing on this report through the prior year end." & smFeed
                stReportDescription = stReportDescription & "          Records will appear in the order they appear in the spreadsheet in order to facilitate the above." & smFeed

                stReportDescription = stReportDescription & smFeed
                stReportDescription = stReportDescription & smFeed

                ' The cash versus earned explanation pairs green bold headings with smaller italic
                ' body lines, and each line carries its own markers and its own smFeed.
                stReportDescription = stReportDescription & cmGreen & cmBold & "ABOUT COUPON INTEREST:  CASH vs. EARNED ...." & smFeed
                stReportDescription = stReportDescription & cmGreen & cmBold & "CASH:" & smFeed
                stReportDescription = stReportDescription & cmItalic & cmFont08 & "     CASH and coupon interest due represent interest from one coupon payment date to the next." & smFeed
                stReportDescription = stReportDescription & cmItalic & cmFont08 & "     Actual cash activity and dates need not be logged (see the following regarding differences between calculated earned and cash interest receipts).  The system ""moves"" spreadsheet column R Payment Due date, along with a prior due/accrue from date, forward and backward based on the calendar calculation month." & smFeed
                stReportDescription = stReportDescription & cmGreen & cmBold & "EARNED:" & smFeed
                stReportDescription = stReportDescription & cmItalic & cmFont08 & "     EARNED interest is the amount to which you are entitled, typically representing full month periods but also spanning the entire life of the record.  Interest is always being earned regardless of whether or not interest is received as cash (whether it be cash, check, direct deposit and otherwise).  Think of Earned Interest as having a job where you get paid on Friday.  Come Thursday evening, you have earned 4 days worth of your pay even though you won't get the cash until Friday." & smFeed
                stReportDescription = stReportDescription & cmItalic & cmFont08 & "     This system calculates all interest based on spreadsheet values as they exist when imported.  No calculations, report values or other results are ever saved from one import to another." & smFeed
                stReportDescription = stReportDescription & cmItalic & cmFont08 & "          Penny differences will likely arise between actual cash received and what is calculated by the system.  Substantial differences may need to be investigated." & smFeed
                stReportDescription = stReportDescription & cmItalic & cmFont08 & "          Furthermore, coupon interest calculations in this software should never be used for tax or other reporting purposes.  Instead, obtain and use the figures provided by the entity responsible for coupon payment disbursements." & smFeed
            Case 5
                stReportDescription = "Earned interest for the report period (the calendar month or number of months) plus Discount recognition and minus Premium recognition.  The result is NET earnings for the period." & smFeed

                stReportDescription = stReportDescription & smFeed
                stReportDescription = stReportDescription & smFeed

                ' Report 5 reuses a shorter form of the cash interest note from report 4, with the
                ' same heading and body markers.
                stReportDescription = stReportDescription & cmGreen & cmBold & "CASH INTEREST ...." & smFeed
                stReportDescription = stReportDescription & cmItalic & cmFont08 & "The system ""moves"" spreadsheet column R Payment Due date, along with Accrue From date, forward and backward based on the calendar calculation month.  Actual cash activity and dates need not be logged." & smFeed

            Case 6
                stReportDescription = "Requires values in spreadsheet columns R and S (if columns R and S are blank, records will be flagged as missing required values)." & smFeed
                stReportDescription = stReportDescription & "The system determines the amount of coupon interest earned through this month including cash interest due.  This furnishes everything earned and due since prior coupon payment dates.  Records will be sorted by the values in spreadsheet column T general ledger accounts.  Totals will be provided for each value in spreadsheet column T." & smFeed
                stReportDescription = stReportDescription & "     " & "The report consists of records with a Begin Date equal to or earlier than the calendar month." & smFeed
            Case 7
                stReportDescription = "Requires values in spreadsheet columns R and S (otherwise, records will be flagged as missing required values) ." & smFeed
                stReportDescription = stReportDescription & "The report includes records having a coupon payment due date matching the selected calendar calculation month.  The report will also include interest plus Par for records with a Maturity date, Sale date or other finalized reason date falling within the calendar month.  Also included are any Net gain for sold bonds as well as Par for reductions to Par for the month." & smFeed
                stReportDescription = stReportDescription & "     " & "Subtotals are provided based on values in spreadsheet column T." & smFeed
                stReportDescription = stReportDescription & "     " & "The report can be printed and/or exported to Excel or another spreadsheet, enabling you to ""tick off"" cash receivables as they come in (it is not necessary to update the system with cash receipts)." & smFeed
                stReportDescription = stReportDescription & "     " & "Records with a Begin Date later than the calendar month will be excluded.  Records which have finalized, such as matured or called, in months PRIOR to the calendar month will be excluded." & smFeed
                stReportDescription = stReportDescription & smFeed
            ' Reached only in the business version, because the remap at the top turns 8 into 10
            ' everywhere else.
            Case 8
                stReportDescription = "Requires values in spreadsheet columns R, S and T (if columns R and S are blank, records will be flagged as missing required values)." & smFeed
                stReportDescription = stReportDescription & "Typically for business (running this report is optional and not required for the system to operate)." & smFeed
                stReportDescription = stReportDescription & "     " & "The system determines the amount of coupon interest to accrue for the selected calendar calculation month.  Also provides a ""Total Accrued"" which includes applicable Purchased Interest for balancing to receivable accounts.  Records will be sorted by the values in spreadsheet column T general ledger accounts.  Totals will be provided for each account.  A Journal Voucher and General Ledger posting file will also be created." & smFeed
                stReportDescription = stReportDescription & "     " & "The report consists of records with a Begin Date equal to or earlier than the calendar month.  Records which have finalized, such as matured or called, in or prior to the calendar month will be excluded." & smFeed
                stReportDescription = stReportDescription & "RECONCILING RECEIVABLE ACCOUNTS:  The Accrued Interest Report provides a subsidiary listing for general ledger receivable accounts." & smFeed
                stReportDescription = stReportDescription & "CASH INTEREST RECEIVED:  Interest receipts can be posted directly to income." & smFeed
                stReportDescription = stReportDescription & "     " & "The Accrued Interest report and Accrued Interest Reversal report (below) eliminate the need to reconcile cash receipts to receivable accounts each month." & smFeed
            Case 9
                stReportDescription = "Requires values in spreadsheet columns R, S and T (if columns R and S are blank, records will not appear on this report)." & smFeed
                stReportDescription = stReportDescription & "Typically for business (running this report is optional and not required for the system to operate)." & smFeed
                stReportDescription = stReportDescription & "     " & "The system determines the amount of accrued interest to reverse for the selected calendar calculation month." & smFeed
                stReportDescription = stReportDescription & "     " & "Subtotals are provided based on values in spreadsheet column T." & smFeed
                stReportDescription = stReportDescription & "     " & "Prior month accruals are NOT being reversed." & smFeed
                stReportDescription = stReportDescription & "         " & "Reversals are created ONLY for records having a coupon payment due plus Matured, Called, Sold and records which Paid off in the selected reversal month." & smFeed
                stReportDescription = stReportDescription & "         " & "Reversal amount consists of accrued interest previously posted by the system for these records for ALL months, including Purchased Interest posted by you." & smFeed
                stReportDescription = stReportDescription & "                 " & "The system calculates running accrual for bonds through the preceding month to determine the amount to reverse (bonds with accrued interest should not be deleted from the spreadsheet until reversals have been done)." & smFeed
                stReportDescription = stReportDescription & "         " & "Records will be sorted by the values in spreadsheet column T general ledger accounts.  Totals will be provided for each account.  A Journal Voucher and General Ledger posting file will also be created." & smFeed
                stReportDescription = stReportDescription & "     " & "The report consists of records with a Begin Date equal to or earlier than the calendar month.  Records must also have a Coupon Due date in spreadsheet column R and a column S code greater than 0.  Records which have finalized, such as matured or called, in months PRIOR to the calendar month will be excluded." & smFeed


                ' Report 9's text gets two blank lines and a bold "Administrative Reporting"
                ' heading only when bmVALREREL72BondMarketQuotesAllowed is set.
                If bmVALREREL72BondMarketQuotesAllowed = True Then
                    stReportDescription = stReportDescription & smFeed
                    stReportDescription = stReportDescription & smFeed
                    stReportDescription = stReportDescription & cmBold & "Administrative Reporting" & smFeed
                End If
            ' Reached directly for 10, and also for 8 in the non-business version.
            Case 10

                stReportDescription = "Requires values in spreadsheet column V and also uses optional values in columns W and X" & smFeed
                stReportDescription = stReportDescription & "The system will compare a Market Quote for a bond to the Cost Basis calculated as of (TO) the 'dd' date portion of the calendar date.  Premiums and discounts are not recognized for the 'dd' date." & smFeed
                stReportDescription = stReportDescription & "     " & "Determine your portfolio position for each bond, with a total for all bonds." & smFeed
                stReportDescription = stReportDescription & "The report excludes these bonds:" & smFeed
                stReportDescription = stReportDescription & "     " & "Blank column V value" & smFeed
                stReportDescription = stReportDescription & "     " & "Matured or otherwise finalized" & smFeed
                stReportDescription = stReportDescription & "NOTE:  Mark to Market:  If doing End of Month Mark to Market, set calendar date to the 1st of next month." & smFeed


            ' Report 11's text has no trailing blank lines; each of its lines still ends in
            ' smFeed.
            Case 11
                stReportDescription = "You will be asked for a projection term in months and a CPR rate if applicable." & smFeed
                stReportDescription = stReportDescription & "P&I reduction:" & smFeed
                stReportDescription = stReportDescription & "The system will calculate a P&I payment as follows:" & smFeed
                stReportDescription = stReportDescription & "  Different between Calendar Calculation Month and a record's Maturity Date will be the Term." & smFeed
                stReportDescription = stReportDescription & "  P&I will be calculated using Par, Coupon Rate, Term and 360/360 basis." & smFeed
                stReportDescription = stReportDescription & "CPR:" & smFeed
                stReportDescription = stReportDescription & "  The system can instead utilize an entered CPR rate to calculate monthly par/principal reductions." & smFeed

        End Select

        Return stReportDescription

    End Function

    ''' <summary>
    ''' Builds the header text and the option list for the six reports titled by
    ''' pfunModReportTitlesCyleVia. The options go into the module-level alFormOptionArray, not into
    ''' the returned string.
    ''' </summary>
    Friend Function pfunModReportSetBondReportQuestionsCyleVia(bOtherCosts As Boolean) As String

        Dim stAnswer As String = ""

        'Special for Other
        Dim stCalendarTitle As String = ""
        Dim stCostsTitle As String = ""

        ' A new list drops any rows left by an earlier question function. stReportMaster is filled
        ' below but never read back within this function.
        alFormOptionArray = New ArrayList
        Dim stReportMaster(6) As String

        ' The header opens with a feed before the prompt.
        stAnswer = smFeed

        stAnswer = stAnswer & "Please select a report by double clicking a row." & smFeed
        stAnswer = stAnswer & smFeed


        Dim stStartCalendar As String = "Records"
        Dim i As Integer
        ' One option row for each of reports 1 to 6. The label before cmChar is the period text,
        ' and the part after it is the title from pfunModReportTitlesCyleVia, which already ends
        ' in smFeed.
        For i = 1 To 6
            ' i runs only from 1 to 6 here, so this test is never true and every row receives the
            ' "1 to 60 months" label.
            If i = 99999 Then
                stStartCalendar = "All"
            Else
                stStartCalendar = "1 to 60 months"
            End If
            alFormOptionArray.Add(stStartCalendar & cmChar & pfunModReportTitlesCyleVia(i))

            stReportMaster(i - 1) = pfunModReportingVALREREL72ReportTitlesIssueCosts(i)

            ' Only a feed is added for each report, so the header body is the prompt plus six
            ' blank lines; the titles reach the screen only through alFormOptionArray.
            stAnswer = stAnswer & smFeed
        Next

        ' The trailer is four cmChar-led fields. "Calculation periods" and "140" match the issue
        ' costs builder, while the two bond builders use "Display" and "200" in these places.
        stAnswer = stAnswer & cmChar
        stAnswer = stAnswer & "Calculation periods" & cmChar
        stAnswer = stAnswer & "140" & cmChar
        stAnswer = stAnswer & "Report" & cmChar
        stAnswer = stAnswer & "10"

        Return stAnswer

    End Function
    ''' <summary>
    ''' Titles for reports 1 to 6 of this list, each numbered and ending in smFeed; other numbers
    ''' reach Case Else and return an empty string.
    ''' </summary>
    Friend Function pfunModReportTitlesCyleVia(iReportNumber As Integer) As String

        Dim stReportTitle As String = ""

        Select Case iReportNumber

            Case 1
                stReportTitle = "1) Enlarged view of the Import screen list.  Sort by column values.  Print.  Copy elsewhere." & smFeed
            Case 2
                stReportTitle = "2) Subtotals by QC code values calculated for calendar month or date range period." & smFeed

            Case 3
                stReportTitle = "3) New records during calendar month or selected date range period." & smFeed

            Case 4
                stReportTitle = "4) Finalized records during calendar month or selected date range period." & smFeed

            Case 5
                stReportTitle = "5) Subtotals by Group calculated for calendar month or date range period." & smFeed

            Case 6
                stReportTitle = "6) Subtotals by Maturity Month." & smFeed


            Case Else

        End Select


        Return stReportTitle

    End Function

    ''' <summary>
    ''' Builds the header and five option rows for the issue costs report list. Unlike the CyleVia
    ''' builder, the header also lists each report's bold title followed by its description, so the
    ''' full list appears in the text as well as in alFormOptionArray.
    ''' </summary>
    Friend Function pfunModReportSetBondReportQuestionsVALREREL72IssueCosts(bOtherCosts As Boolean) As String

        Dim stAnswer As String = ""

        'Special for Other
        Dim stCalendarTitle As String = ""
        Dim stCostsTitle As String = ""

        alFormOptionArray = New ArrayList
        Dim stReportMaster(4) As String

        stAnswer = smFeed

        ' This prompt and the italic right-click hint are the only lines before the per-report
        ' text.
        stAnswer = stAnswer & "Please select a report" & smFeed
        stAnswer = stAnswer & cmItalic & cmFont08 & "Right click to view this entire display on the larger Help screen." & smFeed
        stAnswer = stAnswer & smFeed

        Dim stStartCalendar As String = "Records"
        Dim i As Integer
        For i = 1 To 5
            ' Period label: report 4 is always "All". Reports 2 and 3 become "1 month" in the
            ' business version; otherwise they share "1 to 60 months" with reports 1 and 5. For
            ' example, in the business version i = 3 adds "1 month" & cmChar & the report 3 title.
            If i = 4 Then
                stStartCalendar = "All"
            Else
                stStartCalendar = "1 to 60 months"
                If i = 2 Or i = 3 Then
                    If bmVALREREL72BusinessVersion = True Then
                        stStartCalendar = "1 month"
                    End If
                End If

            End If

            ' The option row and the header below call the same title function, so the
            ' flag-dependent wording for slots 2 and 3 is identical in both places.
            alFormOptionArray.Add(stStartCalendar & cmChar & pfunModReportingVALREREL72ReportTitlesIssueCosts(i))

            stReportMaster(i - 1) = pfunModReportingVALREREL72ReportTitlesIssueCosts(i)


            ' The title, prefixed with cmBold, and the description each end in smFeed, and one
            ' more feed separates consecutive reports in the header.
            stAnswer = stAnswer & cmBold & pfunModReportingVALREREL72ReportTitlesIssueCosts(i)
            stAnswer = stAnswer & pfunModReportingVALREREL72ReportDescriptionsIssueCosts(i)

            stAnswer = stAnswer & smFeed

        Next

        stAnswer = stAnswer & cmChar
        stAnswer = stAnswer & "Calculation periods" & cmChar
        stAnswer = stAnswer & "140" & cmChar
        stAnswer = stAnswer & "Report" & cmChar
        stAnswer = stAnswer & "10"

        Return stAnswer

    End Function
    ''' <summary>
    ''' Titles for the five issue costs reports. When
    ''' bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly is set, the issue costs trial balance
    ''' moves from slot 3 to slot 2 and slot 3 reads N/A. Other numbers return an empty string.
    ''' </summary>
    Friend Function pfunModReportingVALREREL72ReportTitlesIssueCosts(iReportNumber As Integer) As String

        Dim stReportTitle As String = ""

        Select Case iReportNumber
            Case 1

                stReportTitle = "1) Enlarged view of the Import screen list.  Sort by column values.  Print.  Copy elsewhere." & smFeed
            Case 2
                stReportTitle = "2) Trial Balance report:  Premium, Discount recognition.  Includes Journal Voucher and General Ledger Posting file." & smFeed
                ' The default premium/discount title is assigned first and then overwritten when
                ' the flag is set, so the flag always wins.
                If bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly = True Then
                    stReportTitle = "2) Trial Balance report:  Issue costs.  Includes Journal Voucher and General Ledger Posting file." & smFeed
                End If
            Case 3
                stReportTitle = "3) Trial Balance report:  Issue costs.  Includes Journal Voucher and General Ledger Posting file." & smFeed
                If bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly = True Then
                    stReportTitle = "3) N/A.  Only applicable when importing Issue Costs plus Premiums and Discounts." & smFeed
                End If
            Case 4
                stReportTitle = "4) Finalized records report:  Net Gain or Loss for All records which have matured or otherwise ended their term." & smFeed
            Case 5
                stReportTitle = "5) Reconciliation Report - Beginning balances plus activity for the period." & smFeed
            Case Else

        End Select

        Return stReportTitle

    End Function

    ''' <summary>
    ''' The descriptions follow the same switch as the titles, so the slot 2 and slot 3 text must
    ''' change together with pfunModReportingVALREREL72ReportTitlesIssueCosts.
    ''' </summary>
    Friend Function pfunModReportingVALREREL72ReportDescriptionsIssueCosts(iReportNumber As Integer) As String

        Dim stReportDescription As String = ""

        Select Case iReportNumber
            Case 1

                stReportDescription = "Another view of the Import screen, primarily so you can sort records by desired values, such as Coupon rate, Maturity date and more.  Results can be exported to a spreadsheet, such as Excel." & smFeed
            Case 2
                ' Slot 2 follows the same flag as its title. It gives the column U
                ' premium/discount text normally and the column R issue cost text when only issue
                ' costs are imported.
                If bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly = False Then
                    stReportDescription = "Premium amortization and discount accretion will be recognized for the selected calendar calculation month.  Records will be sorted by the values in spreadsheet column U general ledger accounts.  Totals will be provided for each account.  Totals will be grouped within Discount and Premium categories." & smFeed
                Else
                    stReportDescription = "Issue cost amortization will be recognized for the selected calendar calculation month.  Records will be sorted by the values in spreadsheet column R general ledger accounts.  Totals will be provided for each account.  Totals will be grouped within Discount and Premium categories." & smFeed
                End If
                ' Appended in both branches, so slot 2 always mentions the journal voucher.
                stReportDescription = stReportDescription & "     " & "A Journal Voucher and General Ledger posting file will also be created." & smFeed
            Case 3
                ' When only issue costs are imported, slot 3 gives the not-available sentence
                ' instead of the issue cost text. The journal voucher line below is still appended
                ' after it.
                If bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly = False Then
                    stReportDescription = "Issue cost amortization will be recognized for the selected calendar calculation month.  Records will be sorted by the values in spreadsheet column R general ledger accounts.  Totals will be provided for each account.  Totals will be grouped within Discount and Premium categories." & smFeed
                Else
                    stReportDescription = "This report is only available when import Premiums, Discounts AND Issue costs" & smFeed
                End If
                stReportDescription = stReportDescription & "     " & "A Journal Voucher and General Ledger posting file will also be created." & smFeed
            Case 4
                ' Unlike report 4 of the main description list, this text has no Sold wording, no
                ' Gain/Loss column note and no cash versus earned section.
                stReportDescription = "All records which have reached Maturity date, Call date, Paid Down to zero, Redeemed in full or otherwise finished their term." & smFeed
                stReportDescription = stReportDescription & "     " & "This report can also be used as a purge list when beginning a new year.  Create a new spreadheet with a file name dated for the new year.  Delete records appearing on this report through the prior year end." & smFeed
                stReportDescription = stReportDescription & "          Records will appear in the order they appear in the spreadsheet in order to facilitate the above." & smFeed
                stReportDescription = stReportDescription & smFeed
            Case 5
                stReportDescription = "Balances at the beginning of the period, plus additions for new records during the period, minus activity equals ending balances." & smFeed
                stReportDescription = stReportDescription & "Primarily used for reconciling changes to Balance Sheet accounts." & smFeed
                stReportDescription = stReportDescription & smFeed

        End Select

        Return stReportDescription

    End Function

    ''' <summary>
    ''' Maps a coupon frequency string. Each nonzero value in the table goes to 12 divided by that
    ''' value, so the mapping is its own inverse: "4" gives "3" and "3" gives "4". "0" maps to
    ''' itself.
    ''' </summary>
    Friend Function ModCouponPayFreq(sfreq As String) As String

        Dim stPayFreq As String = ""
        ' Trim lets padded input such as " 6 " match "6". Numbers not in the table, such as "5" or
        ' "24", fall to Case Else.
        Select Case Trim(sfreq)
            Case "0"
                stPayFreq = "0"
            Case "12"
                stPayFreq = "1"
            Case "6"
                stPayFreq = "2"
            Case "4"
                stPayFreq = "3"
            Case "3"
                stPayFreq = "4"
            Case "2"
                stPayFreq = "6"
            Case "1"
                stPayFreq = "12"
            Case Else
                ' "?" marks an unmapped value in the returned text rather than raising an error.
                stPayFreq = "?"
        End Select

        Return stPayFreq

    End Function

    ''' <summary>
    ''' Builds the header and 17 option rows for the premium and discount (or other costs) report
    ''' list. Slot n of stReportMaster holds report n+1. Slot 0 is never set, because report 1, the
    ''' enlarged view, is added to the option list as a separate row. bOtherCosts affects only the
    ''' wording of report 2.
    ''' </summary>
    Friend Function pfunModReportSetBondReportQuestions(bOtherCosts As Boolean) As String

        Dim stAnswer As String = ""

        'Special for Other
        Dim stCalendarTitle As String = ""
        Dim stCostsTitle As String = ""

        alFormOptionArray = New ArrayList
        Dim stReportMaster(8) As String


        ' With bOtherCosts set, report 2 reads "2) Other Costs Monthly report stream: Trial
        ' Balance, ..."; otherwise it reads "2) Premium and Discount Monthly report stream: ...".
        stCostsTitle = "2) "
        If bOtherCosts = True Then
            stCostsTitle = stCostsTitle & "Other Costs"
        Else
            stCostsTitle = stCostsTitle & "Premium and Discount"
        End If


        stReportMaster(1) = stCostsTitle & " Monthly report stream: Trial Balance, "
        ' With bmAllocate set, "Allocation Report, " is inserted between Trial Balance and Journal
        ' Voucher in the report 2 title.
        If bmAllocate Then stReportMaster(1) = stReportMaster(1) & "Allocation Report, "
        stReportMaster(1) = stReportMaster(1) & "Journal Voucher, General Ledger Posting file"
        stReportMaster(2) = "3) New records report: Column C Begin Date = Calculation month"
        stReportMaster(3) = "4) Zero Deferral Balance report: Records with Deferral Balance = 0 as of Calculation month"
        stReportMaster(4) = "5) Disposed report: Recognition = Deferral Balance as of Calculation month"
        stReportMaster(5) = "6) Accrued Interest report: Accrual = Calculation month (a single month or range of months)"
        stReportMaster(6) = "7) Accrued Interest report: Accrual = From Column J AccrueFrom date"
        stReportMaster(7) = "8) Par Amortization report to Call or Maturity date: Par Amortization = Calculation month"
        stReportMaster(8) = "9) RH- Row Header report: Subtotals by each Row Header description"

        stAnswer = stAnswer & "Please select a report." & smFeed
        stAnswer = stAnswer & "     SubTotals only option does not display records (a shorter report)." & smFeed
        stAnswer = stAnswer & smFeed
        ' For smUSCchoice "40", "44" and "49" the header skips the report 5 note. Any other value
        ' adds the report 5 title and its three lines of explanation.
        Select Case smUSCchoice
            Case "40", "44", "49"

            Case Else
                stAnswer = stAnswer & stReportMaster(4) & smFeed
                stAnswer = stAnswer & "This report was part of the original system.  With the introduction of Column R, Early Maturity date, this report became obsolete.  It is made available for special circumstances but need not be considered a normal report selection." & smFeed
                stAnswer = stAnswer & "For more information, refer to Help Topic ""1) Report 5) Disposed Report""." & smFeed
                stAnswer = stAnswer & smFeed


        End Select

        ' The trailer closes the returned header. The option rows added below go only into
        ' alFormOptionArray and do not change the string.
        stAnswer = stAnswer & cmChar
        stAnswer = stAnswer & "Display" & cmChar
        stAnswer = stAnswer & "200" & cmChar
        stAnswer = stAnswer & "Report" & cmChar
        stAnswer = stAnswer & "10"


        Dim stPeriod As String = "Records and SubTotals"
        Dim stSummaryOnly As String = "SubTotals only"
        Dim i As Integer

        ' Row order is fixed. Index 0 is the enlarged view, indexes 1 to 8 are reports 2 to 9 with
        ' records and subtotals, and indexes 9 to 16 are the same reports with subtotals only.
        ' Report 1 has no subtotals-only row.
        alFormOptionArray.Add(stPeriod & cmChar & "Enlarged view of Import schedule.  Sort by column values.  Print.  Copy elsewhere")
        For i = 1 To 8
            alFormOptionArray.Add(stPeriod & cmChar & stReportMaster(i))
        Next

        For i = 1 To 8
            alFormOptionArray.Add(stSummaryOnly & cmChar & stReportMaster(i))
        Next

        Return stAnswer

    End Function

    ''' <summary>
    ''' Builds the same header layout and the same 17-row option order as
    ''' pfunModReportSetBondReportQuestions, with different report wording. Report 5 is the NET
    ''' report, reports 4, 6 and 7 name premium/discount balances and posting accruals, and the
    ''' first option row carries the "1) " prefix.
    ''' </summary>
    Friend Function pfunModReportSetBondReportQuestionsSL(bOtherCosts As Boolean) As String

        Dim stAnswer As String = ""

        'Special for Other
        Dim stCalendarTitle As String = ""
        Dim stCostsTitle As String = ""

        alFormOptionArray = New ArrayList
        Dim stReportMaster(8) As String


        stCostsTitle = "2) "
        If bOtherCosts = True Then
            stCostsTitle = stCostsTitle & "Other Costs"
        Else
            stCostsTitle = stCostsTitle & "Premium and Discount"
        End If


        stReportMaster(1) = stCostsTitle & " Monthly report stream: Trial Balance, "
        If bmAllocate Then stReportMaster(1) = stReportMaster(1) & "Allocation Report, "
        stReportMaster(1) = stReportMaster(1) & "Journal Voucher, General Ledger Posting file"
        stReportMaster(2) = "3) New records report: Column C Begin Date = Calculation month"
        stReportMaster(3) = "4) Zero Deferral Balance report: Records with Premium/Discount Balance = 0 as of Calculation month"
        stReportMaster(4) = "5) NET report:  Interest +/- discount/premium recognition + GainOnSale"
        stReportMaster(5) = "6) Accrued Interest report: Posting Accrual = Calculation month (a single month or range of months)"
        stReportMaster(6) = "7) Accrued Interest report: Posting Accrual = From Column J AccrueFrom date (accrue and reverse operations)"
        stReportMaster(7) = "8) Par Amortization report to Call or Maturity date: Par Amortization = Calculation month"
        stReportMaster(8) = "9) RH- Row Header report: Subtotals by each Row Header description"

        ' For smUSCchoice "44" or "49", report 9's title adds Group subtotals. This is set before
        ' the rows are built, so both report 9 option rows use it.
        Select Case smUSCchoice
            Case "44", "49"
                stReportMaster(8) = "9) Group, RH- Row Header report: Subtotals by each Group within Row Header description"
        End Select

        stAnswer = stAnswer & "Please select a report." & smFeed
        stAnswer = stAnswer & "     SubTotals only option does not display records (a shorter report)." & smFeed
        stAnswer = stAnswer & smFeed
        ' Only smUSCchoice "40" omits the report 5 note here, whereas the other builder omits it
        ' for "40", "44" and "49".
        Select Case smUSCchoice
            Case "40"

            Case Else
                ' The "Report " prefix gives a line such as "Report 5) NET report: ...". The lines
                ' that follow explain running it for a single month or a range of up to 12 months.
                stAnswer = stAnswer & "Report " & stReportMaster(4) & smFeed
                stAnswer = stAnswer & "This report can be run for a single month or a period ranging up to 12 months." & smFeed
                stAnswer = stAnswer & "To calculate a Period:" & smFeed
                stAnswer = stAnswer & "     Set calendar to beginning month.  Set dropdown ""Number of months to calculate"" to desired number of months." & smFeed
                stAnswer = stAnswer & "     Example:  For the 1st calendar quarter, set calendar to January.  Set ""Number of month"" to 3." & smFeed
                stAnswer = stAnswer & smFeed


        End Select

        ' Same four trailer fields as the other bond builder.
        stAnswer = stAnswer & cmChar
        stAnswer = stAnswer & "Display" & cmChar
        stAnswer = stAnswer & "200" & cmChar
        stAnswer = stAnswer & "Report" & cmChar
        stAnswer = stAnswer & "10"


        Dim stPeriod As String = "Records and SubTotals"
        Dim stSummaryOnly As String = "SubTotals only"
        Dim i As Integer

        ' Index 0 again holds the enlarged view, followed by eight records-and-subtotals rows and
        ' eight subtotals-only rows for reports 2 to 9.
        alFormOptionArray.Add(stPeriod & cmChar & "1) Enlarged view of Import schedule.  Sort by column values.  Print.  Copy elsewhere")
        For i = 1 To 8
            alFormOptionArray.Add(stPeriod & cmChar & stReportMaster(i))
        Next

        For i = 1 To 8
            alFormOptionArray.Add(stSummaryOnly & cmChar & stReportMaster(i))
        Next

        Return stAnswer

    End Function

End Module
