' Builds the help text for the report screens as one formatted string, chosen by a topic key such
' as "R01" or "R36". PfunModLSQDocR makes each topic from literal lines joined with moddata
' formatting codes and feeds. Larger topics are built by calling the function itself for smaller
' ones, and by pulling in topics from PfunModDoc and PfunModLSQDocF. The shared counter imDocLoop
' decides whether the HR() header goes in front. Several branches also read shared flags, report
' numbers and saFName field names to change the wording.
Partial Module ModLSBO

#Region "Class"
    '/////////////////////////////////////////////////////////////////// Class
#End Region

#Region "Documentation"
    '//////////////////////////////////////////////////////////// Documentation

    Friend Function PfunModLSQDocR(ByVal sNumber As String) As String

        ' Collects the topic text. It can only still be empty at the end if no header was added
        ' and no Case matched, and that is what triggers the not-found message.
        Dim sPage As String = ""

        ' Only a call that finds imDocLoop at exactly 1 gets the header. For example, a top-level
        ' "R31" call with the counter at 1 adds the header. Its nested "R06" and "R34" calls then
        ' find 2 and 3 and add none.
        If imDocLoop = 1 Then
            ' The header and its feed open the text. Every later branch appends to them, except
            ' R40 and R50, which assign to sPage and so throw them away.
            sPage = HR()
            sPage += moddata.smFeed
        End If

        ' Every call raises the counter, including the recursive ones below. As a result, a later
        ' top-level call gets no header unless the counter has been set back to 1 first.
        imDocLoop += 1
        ' CInt throws when smYear is not numeric. Because this line runs before the Select, such a
        ' year stops every topic, not only R99, which prints the year.
        Dim iNextYear As String = CStr(CInt(moddata.smYear) + 1)

        ' Each Case adds its text after whatever is already in sPage. Compound topics are built
        ' from recursive calls, and each nested result is appended in the order of the calls.
        Select Case sNumber
            ' Filter syntax help. It starts with the separator and the whole R99 overview, then
            ' adds the position (#) forms, the hyphen-segment forms and, if enabled, allocations.
            Case "R01"
                sPage += SR()
                ' This is a recursive call. imDocLoop is already above 1 at this point, so R99
                ' comes back without a second header.
                sPage += PfunModLSQDocR("R99")
                sPage += moddata.smFeed

                ' #n gives only a start position, while #n.m adds a length after the dot, so #1.7
                ' and #4.9 read 7 and 9 characters.
                sPage += moddata.cmBold & "#5  " & moddata.cmSplit & "Apply above Filters starting at position 5 in a field value." & moddata.smFeed
                sPage += moddata.cmBold & "#1.7  " & moddata.cmSplit & "Start at position 1 for a length of 7 characters." & moddata.smFeed
                sPage += moddata.cmBold & "#4.9  " & moddata.cmSplit & "Start at position 4 for a length of 9 characters." & moddata.smFeed
                sPage += "Example:" & moddata.smFeed
                ' Worked example: #6.3 reads characters 6 to 8. So 9999900088 gives 000 and is
                ' kept, 9999900188 gives 001 and is left out, and 34567002 gives 002 and is kept.
                sPage += "     #6.3 = Filter partial field value, position 6 for a length of 3" & moddata.smFeed
                sPage += "     000 = Filter value" & moddata.smFeed
                sPage += "     002 = Filter value" & moddata.smFeed
                sPage += "     will include field value 9999900088  Position 6.3 = Filter 000" & moddata.smFeed
                sPage += "     exclude field value 9999900188  Position 6.3 = 001 (not a Filter)" & moddata.smFeed
                sPage += "     include field value 34567002  Position 6.3 = Filter 002" & moddata.smFeed

                ' A single digit picks a hyphen-separated part instead of a position. For
                ' 123-45-6789, #1 tests 123, #2 tests 45 and #3 tests 6789.
                sPage += moddata.cmBold & "#1 and #2 and #3 ..." & moddata.smFeed
                sPage += "Single digits can used when ALL field values contain hyphens.  The digit signifies which hyphenated value is desired." & moddata.smFeed
                sPage += "Sample field value: 123-45-6789" & moddata.smFeed
                sPage += "     #1 Apply Filters to first hyphenated value." & moddata.smFeed
                sPage += "        If Filter value was 123, the above would be included." & moddata.smFeed
                sPage += "     #2 Apply Filters to second hyphenated value." & moddata.smFeed
                sPage += "        If Filter value was 45, the above would be included." & moddata.smFeed
                sPage += "     #3 Apply Filters to third hyphenated value." & moddata.smFeed
                sPage += "        If Filter value was 6789, the above would be included." & moddata.smFeed
                sPage += "# is typically used with general ledger account numbers so as to only include certain cost centers or account numbers when separated by a hyphen." & moddata.smFeed

                sPage += moddata.smFeed

                ' The allocation section comes from PfunModDoc topic A21 and is added only when
                ' bmAllocate is set. The blank line after it is added either way.
                If moddata.bmAllocate Then
                    sPage += moddata.cmBold & "Allocations:" & moddata.smFeed
                    sPage += PfunModDoc("A21")
                End If

                sPage += moddata.smFeed

            ' Overview heading and separator. The R04 part that follows is taken from PfunModDoc,
            ' not from the R04 branch of this function.
            Case "R03"
                sPage += moddata.cmBold & moddata.cmFont12 & "Overview" & moddata.smFeed
                sPage += SR()
                sPage += moddata.smFeed
                sPage += "The Report Options screen allows you to set From/Through accrual calculation dates to be set and, for most reports, determine which records will be included through the use of filters.  The following appears in the Help box along the right side of the Report Options screen:" & moddata.smFeed
                sPage += moddata.smFeed
                sPage += PfunModDoc("R04")

            ' Report Options help whose content depends on imReportNumber and bEOM. Reports 97 and
            ' 99 skip the printer and screen instructions. When bEOM is set, nothing beyond those
            ' instructions and a closing feed is added.
            Case "R04"
                Select Case imReportNumber
                    Case 97
                    Case 99

                    Case Else
                        ' Every report other than 97 and 99 first gets the R06 printer and screen
                        ' instructions, taken from PfunModDoc.
                        sPage += PfunModDoc("R06")
                End Select

                ' When bEOM is True this whole block is skipped, so the filter text, allocations
                ' and From/Through month help are all left out.
                If Not bEOM Then
                    Select Case imReportNumber
                        ' Reports 97 and 99 get a shorter Field and Date Filter explanation and
                        ' return straight away from inside this branch.
                        Case 97, 99
                            Select Case imReportNumber
                                Case 97
                            End Select

                            sPage += moddata.cmBold & "Field and Date Filters" & moddata.smFeed
                            sPage += "One or more filters can be employed as field test values so as to only include certain records." & moddata.smFeed

                            sPage += moddata.smFeed

                            sPage += "For instance, use a general ledger Field Filter to only include records with a specific account number(s)." & moddata.smFeed
                            sPage += moddata.cmItalic & moddata.cmFont08 & "     (click a general ledger field name in the panel to the left to view Filter types)" & moddata.smFeed

                            sPage += moddata.smFeed

                            sPage += "Use a Date Filter to only include records having a date that falls within a specific range." & moddata.smFeed
                            sPage += moddata.cmItalic & moddata.cmFont08 & "     (click a date field, then F1 to view Date Filters)" & moddata.smFeed

                            sPage += moddata.smFeed

                            ' Returning here skips the closing feed and the not-found test at the
                            ' end. The text is never empty at this point, so skipping the test
                            ' does not change the result.
                            PfunModLSQDocR = sPage
                            Exit Function

                        Case Else
                            ' Other reports get the R08 filter text, a note on the date tests that
                            ' some reports insert, optional allocations, and then the R36 month
                            ' help.
                            sPage += PfunModLSQDocR("R08")

                            sPage += "The New Records and Maturity report insert date Filter tests which can be modified to suit your purpose." & moddata.smFeed
                            sPage += moddata.smFeed

                            If moddata.bmAllocate Then
                                sPage += moddata.cmBold & "Allocations" & moddata.smFeed
                                sPage += PfunModDoc("A21")
                            End If

                            ' R36 ends with PfunModLSQDocF("F34"), so that topic is also reached
                            ' through this call.
                            sPage += PfunModLSQDocR("R36")

                    End Select
                End If

                ' A single closing feed. With bEOM True and report 97 or 99, this feed is the only
                ' text the branch adds, so the result is the feed plus the header when imDocLoop
                ' was 1.
                sPage += moddata.smFeed

            ' Printer and screen instructions. R31, R32, R45 and R70 reuse this branch as their
            ' first part.
            Case "R06"
                sPage += moddata.cmBold & "When ready to begin, click" & moddata.smFeed
                sPage += " " & moddata.smsquare & " Printer icon: Send to printer." & moddata.smFeed
                sPage += " " & moddata.smsquare & " Screen icon: View on screen, option to print." & moddata.smFeed

                sPage += moddata.smFeed

                sPage += "  - Records & Totals display all data." & moddata.smFeed
                sPage += "  - Totals Only is a shorter report." & moddata.smFeed
                sPage += "    Often used for quick balancing because record values comprising the totals are not displayed." & moddata.smFeed

                ' Substring(0, 1) throws when smAPPU is empty or Nothing, so this branch needs at
                ' least one character there. The note that some reports offer fewer choices is
                ' shown unless that first character is "U".
                If smAPPU.Substring(0, 1) <> "U" Then
                    sPage += moddata.cmItalic & moddata.cmFont08 & "    (some reports do not offer all choices)" & moddata.smFeed
                End If

                sPage += moddata.smFeed

                ' The MySubtotals help is added only when bmMySubtotals is set. R51 shows
                ' imMaxSubtotals and the saFName(12) field name.
                If bmMySubtotals Then
                    sPage += PfunModLSQDocR("R51")
                End If

            ' General Field and Date Filter text. It is used by the R04 branch for ordinary
            ' reports and by R70.
            Case "R08"
                sPage += moddata.cmBold & "Field and Date Filters" & moddata.smFeed
                sPage += "Most reports are comprised of all records." & moddata.smFeed
                sPage += "However, filters can be established to test field values so as to only include certain records.  Click the ""?"" Help icon above the Field Number listing for more information." & moddata.smFeed

                sPage += moddata.smFeed

                sPage += "Use a Date Filter to only include records falling within a recent BeginDate range." & moddata.smFeed
                sPage += moddata.cmItalic & moddata.cmFont08 & "     (click a date field, then F1 to view Date Filters)" & moddata.smFeed

                sPage += moddata.smFeed

            ' The wording depends on bmUseReportView. When it is set, the text describes copying
            ' to the clipboard and the tab-delimited file. Otherwise it only says that export
            ' ignores the chosen Display option.
            Case "R10"
                sPage += moddata.cmBold & moddata.cmFont12 & "Export Report" & moddata.smFeed
                sPage += SR()
                sPage += moddata.smFeed

                If bmUseReportView Then
                    sPage += "While being viewed, a report can be copied to the Clipboard for pasting elsewhere, such as to a spreadsheet." & moddata.smFeed
                    sPage += "     During that same process, a Tab Delimited export disk file is created." & moddata.smFeed
                    sPage += "     The name of the file is provided at the same time." & moddata.smFeed
                    sPage += moddata.smFeed

                Else
                    ' Only this branch starts with an extra feed, which places a blank line after
                    ' the separator before its single sentence.
                    sPage += moddata.smFeed
                    sPage += "Report contents will be exported regardless of the Display option chosen." & moddata.smFeed
                    sPage += moddata.smFeed
                End If

            ' Compound topic built only from nested calls. The nested calls never get the header,
            ' so only this outer call can have one.
            Case "R31"
                sPage += PfunModLSQDocR("R06")
                sPage += PfunModLSQDocR("R34")

            ' Same pattern as R31: the printer and screen instructions followed by the reversal
            ' help in R35.
            Case "R32"
                sPage += PfunModLSQDocR("R06")
                sPage += PfunModLSQDocR("R35")

            ' Monthly posting help for the accrual month and the History File. It ends with the
            ' F34 topic from PfunModLSQDocF.
            Case "R34"
                sPage += moddata.cmBold & "Monthly Posting Reports" & moddata.smFeed
                sPage += moddata.cmBold & "Calculate Accrual For/Through Month" & moddata.smFeed

                sPage += moddata.smFeed

                sPage += "The For/Through Month is the through and including month for which Accrued interest should be calculated and posted to the general ledger." & moddata.smFeed
                sPage += moddata.smFeed

                sPage += moddata.cmBold & "History File" & moddata.smFeed
                sPage += "The system will calculate accruals and create a general ledger posting file.  It will also save LSBO Master Records in a History File for the selected Through Month in order that their current field values can be retrieved at a later date.  The system will also save a copy of current Detail Loans in a History File for the same reason." & moddata.smFeed
                sPage += moddata.smFeed

                sPage += PfunModLSQDocF("F34")

            ' Accrual reversal help. It separates the normal reversal process from the Reversal
            ' Box, which undoes a posting, and uses a three-run example.
            Case "R35"
                sPage += moddata.cmBold & "Monthly Posting Reports" & moddata.smFeed
                sPage += moddata.cmBold & "Reverse Accruals For month" & moddata.smFeed

                sPage += moddata.smFeed

                sPage += "The Reverse Accruals For Month determines the month for which previously posted Accruals should be reversed." & moddata.smFeed

                sPage += moddata.smFeed

                sPage += "The system will read the LSBO History file which was created during Monthly Posting for the selected month, print the Trial Balance showing the Accrual amount for that month and then create a Journal Voucher and general ledger upload posting file for the Accrual amounts." & moddata.smFeed
                sPage += "     However, the Accrual amounts will be reversed." & moddata.smFeed
                sPage += "          Credits will become debits." & moddata.smFeed
                sPage += "          Debits will become credits." & moddata.smFeed

                sPage += moddata.smFeed

                sPage += "Caution:" & moddata.smFeed
                sPage += "The Report Options screen has a ""Reversal Box"" that can be checked to indicate whether postings should be reversed.  Normally, DO NOT check that box.  The system knows to reverse accrual journal entries for the select Month." & moddata.smFeed
                sPage += "     What's the difference?" & moddata.smFeed
                sPage += "     - Accrual Reversal is a process.  The system knows that previously posted debit and credit accruals are supposed to be switched." & moddata.smFeed
                sPage += "     - The ""Reversal Box"" is an ""undo"" function, to undo something that shouldn't have been done." & moddata.smFeed
                sPage += "        Assume you had run the Accrual Reversal program TWICE and accidentally posted to your general ledger TWICE.  Oops!  Now you want to undo one of those, right?  To do so, run the Accrual Reversal a THIRD time and CHECK the ""Reversal Box""." & moddata.smFeed

                sPage += moddata.smFeed

            ' Explains the From and Through months. saFName(24) puts in the name held for field 24
            ' each time it is mentioned, so all four sentences name that field the same way.
            Case "R36"
                sPage += moddata.cmBold & "From and Through Months" & moddata.smFeed
                sPage += moddata.smFeed

                sPage += "Normally, From and Through Months are set to the same month, typically the current month or perhaps the recently elapsed previous month, which causes the system to calculate an accrual for each LSBO record in the Master File from the record's Field 24, " & saFName(24) & ", through and including the Through Month (TO the 1st of the subsequent month).  Accrual calculations are not saved anywhere and merely used for reporting purposes." & moddata.smFeed
                sPage += moddata.smFeed

                sPage += "These Months can be manipulated for the following purposes:" & moddata.smFeed

                sPage += moddata.cmBold & "From Month" & moddata.smFeed
                sPage += "1)  If a History File exists for the selected From Month, the report can consist of either set of these records depending upon which button is selected:" & moddata.smFeed
                sPage += "     LSBO current Master File records or" & moddata.smFeed
                sPage += "     LSBO History File records which were saved when Monthly Posting was run for that Month." & moddata.smFeed
                sPage += "          History records preserve all field values - they contain the values as they existed when Monthly Processing was run.  If you select a History File using a From Month of two years ago, balances and other values will be as of two years ago.  It's as if you were pulling old paper records out of an old folder." & moddata.smFeed

                sPage += moddata.smFeed

                sPage += "The From Month is typically used only for determining which set of records is to appear on the report.  When selecting Master File records, the From Month can be set back and forward in time but does not affect accrual calculations because it is overridden by each record's Field 24, " & saFName(24) & ", value." & moddata.smFeed

                sPage += moddata.smFeed

                sPage += moddata.cmBold & "Through Month" & moddata.smFeed
                sPage += "Determines the month through (and including) which the interest accrual should be calculated." & moddata.smFeed
                sPage += "     The calculation spans the period from a record's Field 24, " & saFName(24) & ", through and including the Through Month." & moddata.smFeed
                ' In the text, a Through Month later than field 24 gives a positive, amortized
                ' accrual, and an earlier one gives a negative, straight-line amount.
                sPage += "          If the Through Month is greater than Field 24, the accrual will be a positive amount and, if necessary, the system will amortize Current Balance using the P&I payment and Pool rate." & moddata.smFeed
                sPage += "          If earlier than Field 24, the accrual will be a negative amount, determined using a straight line (non amortized) basis between the two dates." & moddata.smFeed

                sPage += moddata.smFeed

                sPage += "It is important to note that the Through Month can be set to a future month, even a year end period, and the system will calculate the accrual accordingly.  And, accruals are calculated from " & saFName(24) & " as they exist in the chosen Master or History file." & moddata.smFeed
                sPage += moddata.smFeed
                sPage += moddata.smFeed

                ' Ends with the same F34 topic as R34. A report reaching both R34 and R36 would
                ' therefore contain F34 twice.
                sPage += PfunModLSQDocF("F34")

            ' R40 assigns to sPage instead of appending, so any HR() header added above is
            ' replaced by HS() and the SMenu() text.
            Case "R40"
                sPage = HS()
                sPage += SMenu()

                sPage += moddata.smFeed

                sPage += "The system menu contains a list of available reports.  Click any report to initiate." & moddata.smFeed
                sPage += moddata.smFeed

                sPage += "Some listed reports contain ""(Both)"", designating the report can be comprised of LSBO records or Detail Loan records." & moddata.smFeed
                sPage += "     Clicking one of these reports will prompt for which set of records is to comprise the report." & moddata.smFeed

                sPage += moddata.smFeed

            ' Compound topic: the printer and screen instructions followed by the For Month and
            ' filter help in R46.
            Case "R45"
                sPage += PfunModLSQDocR("R06")
                sPage += PfunModLSQDocR("R46")

            ' History-month report help. It explains that the For Month chooses both the records
            ' and the as-of month, and that filters are optional.
            Case "R46"
                sPage += moddata.cmBold & "For Month" & moddata.smFeed
                sPage += "Select a month which has a History File containing LSBO records for which this report should be created." & moddata.smFeed

                sPage += moddata.smFeed

                sPage += "The For Month determines which records and field values will be reported, as well as the ""as of"" month from which remaining terms and other report values will be derived." & moddata.smFeed

                sPage += moddata.smFeed

                sPage += moddata.cmBold & "Filters" & moddata.smFeed
                sPage += "Filters are normally not used for this report which reports on all records in the History File month selected." & moddata.smFeed
                sPage += "     Filters can be employed, though, possibly for testing purposes, such as creating the report for records having a single field value.  Or, using Field 30 as the filter, a single record." & moddata.smFeed

                sPage += moddata.smFeed

            ' Like R40, this assigns to sPage, so an HR() header is discarded. The text starts
            ' with its own heading codes instead.
            Case "R50"
                sPage = moddata.cmBold & moddata.cmfont14 & moddata.cmGreen & "Report Content" & moddata.smFeed
                sPage += moddata.smFeed

                sPage += "After selecting a report from the System Menu, the Report Options screen is used to select an available Display option (all reports do not support all Display options)." & moddata.smFeed
                sPage += "   " & moddata.smdot & " Records and Totals" & moddata.smFeed
                sPage += "        Record field values plus Totals will be displayed." & moddata.smFeed
                sPage += "   " & moddata.smdot & " Totals Only" & moddata.smFeed
                sPage += "        Record field values will not be displayed." & moddata.smFeed
                sPage += moddata.smFeed

            Case "R51"
                sPage += moddata.cmBold & "MySubtotals" & moddata.smFeed
                ' These italic and font codes are added with no feed after them, so they come
                ' directly before the next line of text.
                sPage += moddata.cmItalic & moddata.cmFont08

                sPage += "(System Menu report choice: MySubtotals)" & moddata.smFeed
                ' imMaxSubtotals is only shown here as the limit; this function does not check or
                ' enforce it.
                sPage += "Up to " & imMaxSubtotals & " field numbers on which to sort and subtotal can be entered.  Multiple field numbers are separated using a comma (,)." & moddata.smFeed

                sPage += "     Subtotals can include a date field number." & moddata.smFeed
                sPage += "          Date fields subtotal at the Year/Month level." & moddata.smFeed
                ' Entering a date field twice, as in 12,12, is described as adding a day-level
                ' subtotal below the year/month level.
                sPage += "          To obtain subtotals by Year and Month and Day for, say, " & saFName(12) & ", enter the field number twice as 12,12." & moddata.smFeed
                sPage += moddata.smFeed

                sPage += "If there are no Subtotal field numbers, only Report totals will be provided." & moddata.smFeed
                sPage += moddata.smFeed

            ' Compound topic: printer and screen instructions, general filter text, then the
            ' Detail Loan From Date help in R71.
            Case "R70"
                sPage += PfunModLSQDocR("R06")
                sPage += PfunModLSQDocR("R08")
                sPage += PfunModLSQDocR("R71")

            ' Explains the From Date for Detail Loans: the current Detail Loan file or a History
            ' file as of the From month.
            Case "R71"
                sPage += moddata.cmBold & "From Date" & moddata.smFeed

                sPage += "For Detail Loans, the From month date helps determine which set of Detail Loan records will be reported." & moddata.smFeed
                sPage += moddata.smFeed

                sPage += "When Monthly Posting is run for LSBO records, the system creates a separate History for both LSBO Master File records AND Detail Loan records.  The records in either History file are available for reporting at a later date." & moddata.smFeed
                sPage += moddata.smFeed

                sPage += "When running Detail Loan reports, you can select records from the current Detail Loans file, which was created during the most recent Excel import session, or from a History file containing Detail Loan records as they existed at the time the History file was created." & moddata.smFeed
                sPage += moddata.smFeed

                sPage += "Selecting the History File will create a report of Detail Loan records and field values as they existed ""as of"" the From month." & moddata.smFeed
                sPage += "     Otherwise, the report will be comprised of Detail Loans in the current file regardless of the From month date." & moddata.smFeed
                sPage += moddata.smFeed

            ' The full filter overview, reused by R01. It covers sorting versus content, the Date
            ' Filter examples and the Field Filter syntax.
            Case "R99"
                sPage += moddata.cmBold & moddata.cmGreen & "Reports Overview" & moddata.smFeed
                sPage += "A report selected from the System Menu determines the order in which records and subtotals will appear, not necessarily the content.  For instance, the General Ledger Trial Balance sorts and subtotals by general ledger account.  By default, all records are included.  However, there may be times when the Trial Balance format is desired, but only for records meeting specific criteria, which is the purpose of Filters." & moddata.smFeed

                sPage += moddata.smFeed

                sPage += "With few exceptions, most reports can use one or more Filters to determine which records will comprise the report and subtotals." & moddata.smFeed
                sPage += moddata.smFeed

                sPage += "     - Reporting flexibility is dramatically increased because any report can be comprised of any records." & moddata.smFeed
                sPage += moddata.smFeed

                sPage += "     - A report listed on the System Menu indicates the order in which records will appear on the report (sorting) and the field upon which subtotal breaks will be provided." & moddata.smFeed
                sPage += moddata.smFeed

                ' Field names come from saFName(13) and saFName(9), so the example follows
                ' whatever names those entries hold.
                sPage += "     - There is no reason why the Trial Balance report can't be used to display all records that have a specific " & saFName(13) & " value.  Nor is there any reason why the " & saFName(13) & " report can't display all records having a specific " & saFName(9) & ".  And were acquired more than two years ago." & moddata.smFeed
                sPage += moddata.smFeed

                sPage += "If Filters are in use, they will be listed at the end of the report as a reminder that the display, and subtotals, may not contain all records." & moddata.smFeed
                sPage += moddata.smFeed

                sPage += moddata.cmBold & "Date Filters  " & moddata.cmSplit & moddata.cmItalic & moddata.cmFont08 & "(accessible from the Report Options screen)" & moddata.smFeed

                sPage += moddata.cmBold & "Any Date:  " & moddata.cmSplit & "If all dates are   From: Any Date   Through: Any Date" & moddata.smFeed
                sPage += "     then any date is acceptable." & moddata.smFeed
                sPage += "     All records will be included (assuming no Field Filters are in use)." & moddata.smFeed

                sPage += moddata.smFeed

                sPage += "Example of using a Date Filter:" & moddata.smFeed
                sPage += "To only include records added since the first of the year, set" & moddata.smFeed
                ' The examples are built from smYear, so they always show 01/01 and 03/31 of the
                ' year held in moddata, not a fixed year.
                sPage += "     " & saFName(19) & " From: 01/01/" & moddata.smYear & moddata.smFeed
                sPage += "     " & saFName(19) & " Through: Any Date" & moddata.smFeed

                sPage += "To only include records added during the first quarter, set" & moddata.smFeed
                sPage += "     " & saFName(19) & " From: 01/01/" & moddata.smYear & moddata.smFeed
                sPage += "     " & saFName(19) & " Through: 03/31/" & moddata.smYear & moddata.smFeed

                sPage += moddata.smFeed

                sPage += moddata.cmBold & "Field Filters  " & moddata.cmSplit & moddata.cmItalic & moddata.cmFont08 & "(accessible from the Report Options screen)" & moddata.smFeed
                sPage += "Field Filters can be used in conjunction with Date Filters or on their own." & moddata.smFeed
                sPage += moddata.smFeed

                sPage += "Suppose you want a report to only include records meeting a date test AND only if they have either of two " & saFName(9) & " values." & moddata.smFeed
                sPage += "   Set From-Through Date Filter accordingly." & moddata.smFeed
                ' Quotes are doubled inside the literals, so this line reads: Click Field "09"
                ' "name", with the name taken from saFName(9).
                sPage += "   Click Field """ & "09"" """ & saFName(9) & """." & moddata.smFeed
                ' No feed is added here. One of the two branches below finishes this line.
                sPage += "   Keyin the account numbers desired: "

                ' The With block only shortens the cmSplit and cmItalic references; other moddata
                ' members below are still written in full.
                    ' The copy/paste hint is added only when bmAdditionalReporting is set. Either
                    ' way, the line started above is ended with a feed.
                    If bmAdditionalReporting Then
                        ' When bmAdditionalReporting is set, the same line continues with the
                        ' copy/paste hint. Otherwise only the feed ends it.
                        sPage += moddata.cmSplit & moddata.cmItalic & "(or copy/paste them from the Description file)" & moddata.smFeed

                    Else
                        sPage += moddata.smFeed
                    End If

                    ' Two sample filter values, one per line, show that several values in one
                    ' field each count as a match.
                    sPage += "     MyValue1 (the first filter)" & moddata.smFeed
                    sPage += "     MyVlaue2 (a second filter)" & moddata.smFeed
                    sPage += moddata.smFeed

                sPage += "Tip:  For general ledger accounts:" & moddata.smFeed
                sPage += "      If your chart of accounts has a base number plus branch/department/etc., keyin:" & moddata.smFeed
                ' In the text, a leading ? means "contains" and a leading - means "exclude if it
                ' contains". For example, ?1500 keeps 221500999 and -001 drops 1500001.
                sPage += "     ? followed by the base number to obtain all that contain the same base number." & moddata.smFeed
                sPage += "          ?1500 will include 1500, 001-1500, 221500999." & moddata.smFeed
                sPage += "     - followed by a branch number to exclude those containing the branch." & moddata.smFeed
                sPage += "          -001 will exclude 001-1500, 1500001, 1555001888" & moddata.smFeed
                sPage += "       (tests can be performed multiple times on the same field)" & moddata.smFeed

                sPage += moddata.smFeed

                ' Numeric filter examples for field 25: 0 for an exact zero, a > and < pair for a
                ' range, or a single < bound.
                sPage += "To only include records having certain Debit accounts AND, of those selected, only those having zero " & saFName(25) & "," & moddata.smFeed
                sPage += "     Click Field 25 " & saFName(25) & moddata.smFeed
                sPage += "         Keyin:  0" & moddata.smFeed
                sPage += "     To instead find " & saFName(25) & "s ranging from 50,0000.00 through 200,000.00, keyin:" & moddata.smFeed
                sPage += "         >49999.99" & moddata.smFeed
                sPage += "         <200,000.00" & moddata.smFeed
                sPage += "     Or just " & saFName(25) & "s less than 1,000,000.00, keyin:" & moddata.smFeed
                sPage += "         <1000000" & moddata.smFeed

                sPage += moddata.smFeed

                ' Last line of R99. Like every other branch, it leaves the result to the
                ' empty-text check below.
                sPage += "You can Search as many fields as required." & moddata.smFeed
                sPage += moddata.smFeed

        End Select

        ' An unmatched key still returns non-empty text when the header was added. So the
        ' not-found message appears only for an unknown key when imDocLoop was not 1 on entry, and
        ' if that happened in a nested call the message would be appended to the outer topic.
        If sPage <> "" Then
            PfunModLSQDocR = sPage

        Else
            ' The message names the requested key so that a missing topic can be seen directly in
            ' the help text.
            PfunModLSQDocR = "Documentation " & sNumber & " for LSBODocR not found"
        End If

    End Function

#End Region

End Module
