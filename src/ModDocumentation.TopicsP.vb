' Builds the help text for the Projection Report's topics by joining fixed wording with field
' captions and formatting markers taken from moddata. The function picks a topic by its code
' string and appends that topic's lines to an accumulator. The accumulator may already hold a
' shared header, which is added only on a call where the module-level counter imDocLoop equals 1.
' Wording adapts to the installation through modAmoType, smAPPU and the saFName caption array, so
' one body of text serves differently named fields. The counter goes up on every call, so the
' header appears once until something else sets imDocLoop back to 1.
Partial Module ModDocumentation
    ''' <summary>
    ''' Returns the text for topic sNumber, one of P00, P01 or P02. The result is one concatenated
    ''' string with the formatting markers embedded inline rather than applied here. Any other code
    ''' yields either the header alone or the not-found message, depending on the counter.
    ''' </summary>
    Friend Function PfunModDocP(ByVal sNumber As String) As String
        'Documentation used by Projection Report
        Dim smText As String = ""
        ' The header is added only while the shared counter is exactly 1. For example, the first
        ' call after the counter is set to 1 gets HP() plus a feed, and the next call (counter 2)
        ' gets only its topic body.
        If imDocLoop = 1 Then
            smText = HP()
            smText = smText & moddata.smFeed
        End If
        ' Incremented unconditionally, even when sNumber matches no topic, so an unknown code
        ' still uses up the one call that would have carried the header.
        imDocLoop += 1

        ' sNumber must equal one of the Case strings. Anything else appends nothing, and control
        ' goes straight to the result check.
        Select Case sNumber
            ' Each topic opens with a heading prefixed by the cmBold and cmFont12 markers, then a
            ' helper's output, then a blank line. Every body line ends in moddata.smFeed so lines
            ' stay separate when the string is shown.
            Case "P00"
                smText = smText & moddata.cmBold & moddata.cmFont12 & "Report Options: Future Date Period and Subtotals" &
                    moddata.smFeed
                ' SFR() is also appended at the top of topic P02, so any change to its output
                ' shows up in both topics.
                smText = smText & SFR()
                smText = smText & moddata.smFeed

                smText = smText & moddata.cmBold & "Future Date Period" & moddata.smFeed
                smText = smText & moddata.smFeed
                ' modAmoType is spliced into the middle of sentences here and in later topics, so
                ' whatever it holds must read naturally as a noun phrase.
                smText = smText & "Other reports calculate " & modAmoType &
                    " as of the current or a future date or future time period.  Results are as of a requested Through Date." & moddata.smFeed
                smText = smText & moddata.smFeed
                ' Captions come from saFName at indices 24, 26 and 4. Each index must exist in the
                ' array, or the indexer throws IndexOutOfRangeException and no text is returned.
                smText = smText & "The Future Projections Report, however, calculates " & modAmoType &
                    " for a future range of months, such as but not limited to your next fiscal year, and provides month-by-month " &
                    moddata.saFName(24) & ", Accumulated, " & moddata.saFName(26) & " and Term Completions " &
                    "(original " & moddata.saFName(4) & " for records having reached end of term)." & moddata.smFeed
                smText = smText & moddata.smFeed
                smText = smText & "From Date is typically set to the beginning of the next fiscal year and Through Date to the fiscal year's ending month." & moddata.smFeed
                ' The limits of 36 months and 1 month are only stated in the text; this function
                ' does not check any dates.
                smText = smText & "  " & moddata.smdot & " Dates can be set to any future period, spanning up to 36 months or " &
                    "as few as 1 month if both dates are the same." & moddata.smFeed
                smText = smText & "  " & moddata.smdot & " The report will first calculate and display " &
                    modAmoType & " through the month preceding the From Date." & moddata.smFeed
                smText = smText & moddata.smFeed

                smText = smText & moddata.cmBold & "Summary Page only vs. Subtotal pages:" & moddata.smFeed
                smText = smText & moddata.smFeed
                smText = smText & "Projections can be produced as a Summary Page only or provide the above information at one or more " &
                    "Subtotal levels, such as by general ledger account numbers.  A page is created for each Subtotal value " &
                    "in the event general ledger numbers contain a branch or department, thereby allowing pages to be " &
                    "distributed accordingly to assist with the budgeting function." & moddata.smFeed
                smText = smText & moddata.smFeed
                smText = smText & "     For Summary Page only:" & moddata.smFeed
                ' In this text, subtotal entries are concatenated two-digit field numbers, with 00
                ' meaning none. For example, 0715 reads as field 07, then field 15.
                smText = smText & "     Set Subtotal field number= 00" & moddata.smFeed
                smText = smText & moddata.smFeed
                smText = smText & "     For one, two or three Subtotals (one page for each Subtotal value), enter two-digit field numbers in the preferred sort order." & moddata.smFeed
                smText = smText & "        As a reference, the General Ledger Trial Balance uses these Subtotals in this sort order:" & moddata.smFeed
                ' smEnd holds one example line whose digits and caption order depend on the
                ' application code in smAPPU.
                Dim smEnd As String
                ' For "DEQ" the example sort string is 100911, read as fields 10, 09, 11, and the
                ' captions follow that order: saFName(10) within 9 within 11. Otherwise 091011
                ' pairs with 9 within 10 within 11. The digit string and the caption indices must
                ' be edited together or the example contradicts itself.
                If smAPPU = "DEQ" Then
                    smEnd = "          100911  = " & moddata.saFName(10) & " within " & moddata.saFName(9) &
                        " within " & moddata.saFName(11) & "." & moddata.smFeed
                Else
                    smEnd = "          091011  = " & moddata.saFName(9) & " within " & moddata.saFName(10) &
                        " within " & moddata.saFName(11) & "." & moddata.smFeed
                End If
                smText = smText & smEnd
                smText = smText & moddata.smFeed
                smText = smText & "Any two-digit field number(s) can be used as a Subtotal." & moddata.smFeed
                ' The field numbers quoted in these examples match the saFName indices used beside
                ' them, 07 with saFName(7) and 15 with saFName(15). Keep the two in step if either
                ' changes.
                smText = smText & "     07 produces a Subtotal page for each " & moddata.saFName(7) & " value." & moddata.smFeed
                smText = smText & "     0715 produces a Subtotal page for each " & moddata.saFName(7) &
                    " followed by each " & moddata.saFName(15) & " Subtotal recap page within which they fall." & moddata.smFeed
                smText = smText & moddata.smFeed
                smText = smText & "A Summary Page providing a total of all Subtotal pages will also be produced." & moddata.smFeed
                smText = smText & moddata.smFeed

                smText = smText & "Projection results can be limited to records meeting field value filters, " &
                    "such as one or several general ledger accounts." & moddata.smFeed
                smText = smText & moddata.smFeed

                smText = smText & moddata.cmBold & "Pasting results to a spreadsheet" & moddata.smFeed

                ' Only a description; the clipboard copy and the two layouts it mentions are not
                ' produced by this function.
                smText = smText & "Projection results will also be copied to the Clipboard for pasting to a " &
                    "spreadsheet." & moddata.smFeed

                smText = smText & "     Two different output formats are available:" & moddata.smFeed
                smText = smText & "        Future month results are rows or" & moddata.smFeed
                smText = smText & "        Future month results are columns." & moddata.smFeed
                smText = smText & "It is recommended you try each of the above to determine which is more suitable." & moddata.smFeed
                ' The lowercase z is part of the described output. Nothing here places it.
                smText = smText & "Each includes a lower case letter z which is positioned at a point on the results which " &
                    "should assist when sorting spreadsheet results." & moddata.smFeed
                smText = smText & moddata.smFeed

                smText = smText & moddata.cmBold & "Report choices" & moddata.smFeed
                ' Keeping choices between runs is stated in the text only; no options are read or
                ' stored here.
                smText = smText & "The Report Options screen will maintain choices from one Projection Report to the next." & moddata.smFeed
                smText = smText & moddata.smFeed

            ' The overview topic uses SF() after its heading, while P00 and P02 both use SFR().
            Case "P01"       'SF
                smText = smText & moddata.cmBold & moddata.cmFont12 & "Overview" & moddata.smFeed
                smText = smText & SF()
                smText = smText & moddata.smFeed

                smText = smText & "Using virtually any future date range, our Future Projections software module provides," & moddata.smFeed
                smText = smText & "     Month-by-month calculation results for:" & moddata.smFeed
                smText = smText & moddata.smFeed

                ' Bullet lines are built from literal leading spaces plus moddata.smdot, so
                ' indentation depends on those exact space counts.
                smText = smText & "      " & moddata.smdot & " Depreciation expense or amortization expense/income (depending on the software application)." &
                    moddata.smFeed
                smText = smText & moddata.smFeed
                smText = smText & "      " & moddata.smdot & " Accumulated and resulting " & moddata.saFName(26) & "." & moddata.smFeed
                smText = smText & moddata.smFeed
                smText = smText & "      " & moddata.smdot & " Original " & moddata.saFName(4) & " for records " &
                    "completing their term that month." & moddata.smFeed
                smText = smText & moddata.smFeed

                smText = smText & "Results are:" & moddata.smFeed
                smText = smText & "     Displayed on the screen with ability to send all or a range of pages to a printer." & moddata.smFeed
                smText = smText & moddata.smFeed

                smText = smText & moddata.cmBold & "Results" & moddata.smFeed
                smText = smText & "Results can be obtained as:" & moddata.smFeed
                smText = smText & "     Individual pages for each general ledger account and/or" & moddata.smFeed
                smText = smText & "     A Summary Totals page of all accounts." & moddata.smFeed
                smText = smText & "        Includes dollar-weighted average remaining terms." & moddata.smFeed
                smText = smText & moddata.smFeed

                smText = smText & moddata.cmBold & "Export" & moddata.smFeed
                smText = smText & "Either of two selectable export formats is also created:" & moddata.smFeed
                ' saFName(26) appears in both export descriptions so that the row and column
                ' variants read in parallel.
                smText = smText & "     Future months constitute Rows.  Columns contain " & moddata.saFName(26) & ", Expense, Accumulated ..." &
                    moddata.smFeed
                smText = smText & "      or" & moddata.smFeed
                smText = smText & "     Future months constitute Columns.  Rows contain " & moddata.saFName(26) & ", Expense, Accumulated ...." & moddata.smFeed
                smText = smText & moddata.smFeed

                smText = smText & "The selected export format can be processed externally by:" & moddata.smFeed
                smText = smText & "     Pasting formatted results to a spreadsheet" & moddata.smFeed
                smText = smText & "      or" & moddata.smFeed
                smText = smText & "     Reading formatted results which were saved in a disk file" & moddata.smFeed
                smText = smText & moddata.smFeed

                smText = smText & moddata.cmBold & "Planned Acquisitions" & moddata.smFeed
                smText = smText & "If you have our Import software option, Future Projection reporting can also include " &
                    "Planned Acquisitions (both known and estimated) for the upcoming budget year." & moddata.smFeed
                ' The numbered procedure steps are hard-coded in the text, so inserting a step
                ' means renumbering the ones after it by hand.
                smText = smText & "     1) Create a spreadsheet of anticipated budget expenditures for the upcoming year." & moddata.smFeed
                smText = smText & "          Rows should consist of future acquisition date (our BeginDate), actual/estimated " &
                    moddata.saFName(4) & " and actual/average Term." & moddata.smFeed
                smText = smText & "          General ledger accounts can also be included if reporting at that level." & moddata.smFeed
                smText = smText & "     2) Import these spreadsheet records.  Add them to the end of existing records in the Master File." & moddata.smFeed
                smText = smText & "     3) Run the Future Projections software." & moddata.smFeed
                smText = smText & "          Reports display which month Planned Acquisitions 'kick in', and include their " &
                    modAmoType & " for the balance of the future period." & moddata.smFeed
                smText = smText & "     4) When done with reporting, delete Planned Acquisition records from the Master File." & moddata.smFeed
                smText = smText & moddata.smFeed

            Case "P02"        'SFR
                smText = smText & moddata.cmBold & moddata.cmFont12 & "Renew Maturing Records" & moddata.smFeed
                ' Same helper output as at the top of P00, placed under this topic's own heading.
                smText = smText & SFR()
                smText = smText & moddata.smFeed

                smText = smText & moddata.cmBold & "N" & moddata.smFeed
                smText = smText & "Default value, meaning 'N' for no, do not Renew maturing records." & moddata.smFeed
                smText = smText & "     When a record reaches the end of its term, " & modAmoType &
                    " for that item ceases." & moddata.smFeed
                smText = smText & moddata.smFeed

                ' The R, R1 and R2.6 syntax is only described here; parsing the entry happens
                ' elsewhere.
                smText = smText & moddata.cmBold & "R   (or R1 or R2.6, discussed below)" & moddata.smFeed
                smText = smText & "R means Renew." & moddata.smFeed
                smText = smText & "The assumption is that all (or most) records are of a type that will be renewed.  " &
                    "That is, when a record reaches the end of its term, another item will be obtained to replace it.  " &
                    "If so, the system can create a renewal record, which is an additional record just as would be done " &
                    "at the time of maturity.  " & modAmoType & " for the renewal record will then be included within the " &
                    "Projection Period, commencing on its BeginDate." & moddata.smFeed
                smText = smText & moddata.smFeed

                ' Month names in the scenario that follows are fixed text, not derived from
                ' today's date.
                smText = smText & "It should be noted that if 'R' is chosen, the system will renew ALL records included " &
                    "for reporting, even those that have matured prior to today, whenever that may have been, " &
                    "and those that will mature prior to the Projection Period." & moddata.smFeed
                smText = smText & moddata.smFeed

                smText = smText & moddata.cmBold & "Records matured/maturing prior to the Projection Period" & moddata.smFeed
                smText = smText & "Assume this is September." & moddata.smFeed
                smText = smText & "     You are creating a Projection Report for January through December of next year." & moddata.smFeed
                smText = smText & "     If a record matured last month, August, an additional record to renew it will be " &
                    "created with one of these BeginDates:" & moddata.smFeed

                smText = smText & "          For month to month Calculation Methods:" & moddata.smFeed
                smText = smText & "             BeginDate will be set to September 1." & moddata.smFeed
                smText = smText & "          For date to date Calculation Methods 3 and 7:" & moddata.smFeed
                smText = smText & "              BeginDate will be set to the maturing record's Review/Maturity date." & moddata.smFeed
                smText = smText & "          For either of the above Calculation Method renewals:" & moddata.smFeed
                smText = smText & "              Term will be the same original term (not alternate term, if present)." & moddata.smFeed
                smText = smText & "              Alternate fields and Take Prior Thru Date values will be ignored." & moddata.smFeed
                smText = smText & moddata.smFeed

                smText = smText & "As stated, if the maturing record had a term of 12 months, the additional record will " &
                    "also." & moddata.smFeed
                smText = smText & moddata.smFeed

                ' The chain in this scenario works as follows. A record maturing in August renews
                ' on September 1, and its 12-month term matures next August, inside the
                ' January–December period. That triggers a renewal beginning next September, whose
                ' maturity falls past December, so creation stops.
                smText = smText & "If the additional record begins its term this month, September, a 12 month term will " &
                    "mature next August." & moddata.smFeed
                smText = smText & "     Next August falls within the Projection Period." & moddata.smFeed
                smText = smText & "     Therefore, another additional record will be created with a BeginDate of next September." & moddata.smFeed
                smText = smText & moddata.smFeed

                smText = smText & "The system will continue to create additional records until creating one having a maturity " &
                    "date past the end of the Projection Period." & moddata.smFeed
                smText = smText & moddata.smFeed

                ' A 3-month term renews four times a year, which is how one record can yield
                ' several additional records across the gap and the projection year.
                smText = smText & "A record with a short term, say three (3) months, could spawn 5 or 6 additional records." & moddata.smFeed
                smText = smText & moddata.smFeed

                smText = smText & "Had a record matured even five years ago, the system will proceed in the same manner." & moddata.smFeed
                smText = smText & "The same will happen for records maturing this September Through December (between now and the Projection Period)." & moddata.smFeed

                smText = smText & "Again, the assumption is that ALL records included for reporting will be renewed." & moddata.smFeed
                smText = smText & "     (you may be able to eliminate unwanted records by using the Report Option screen's " &
                    "'Only Include' field filters)" & moddata.smFeed
                smText = smText & moddata.smFeed

                smText = smText & moddata.cmBold & "Records maturing during the Projection Period" & moddata.smFeed
                smText = smText & "Original and additionally created records will be reported within the appropriate " &
                    "month" & moddata.smFeed
                ' saFName(4) supplies the caption in both column descriptions, Term Completions
                ' and BeginDate Acquisitions.
                smText = smText & "     If a record matures within the Projection Period, " &
                    moddata.saFName(4) & " will add to" & moddata.smFeed
                smText = smText & "        Report column: Term Completions." & moddata.smFeed
                smText = smText & "     If " & modAmoType & " commences within the Projection Period, " &
                    moddata.saFName(4) & " will add to" & moddata.smFeed
                smText = smText & "        Report column: BeginDate Acquisitions." & moddata.smFeed
                smText = smText & "           Thus, BeginDate Acquistions becomes a cash flow column." & moddata.smFeed
                smText = smText & moddata.smFeed

                ' The four items listed next are one caption or word per line, indented by five
                ' literal spaces.
                smText = smText & "As of their BeginDate Month, renewal records will also be included within the " &
                    "Report's" & moddata.smFeed
                smText = smText & "     " & moddata.saFName(4) & moddata.smFeed
                smText = smText & "     " & moddata.saFName(24) & moddata.smFeed
                smText = smText & "     Accumulated" & moddata.smFeed
                smText = smText & "     " & moddata.saFName(26) & moddata.smFeed
                smText = smText & moddata.smFeed

                smText = smText & moddata.cmBold & "R1, R2.6 ...." & moddata.smFeed
                smText = smText & "If 'R' for Renewal is selected, a rate can be entered by which to adjust " &
                    moddata.saFName(4) & " when a renewal record is created, thus incorporating " &
                    "anticipated adjustments due to:" & moddata.smFeed
                smText = smText & "        Inflation" & moddata.smFeed
                smText = smText & "        Other increases (perceived costs of doing business)" & moddata.smFeed
                smText = smText & "        Expansion (a targeted growth level)" & moddata.smFeed
                smText = smText & "        Decreases, if negative (upcoming bulk discounts)" & moddata.smFeed
                smText = smText & moddata.smFeed

                ' The rate follows the letter R directly, with an optional minus sign and decimal
                ' part, as in the three examples below.
                smText = smText & "To set a rate, enter the 'R', followed by a percentage amount:" & moddata.smFeed
                smText = smText & moddata.smFeed

                smText = smText & "     R1 = Renew records.  For each additional record created, increase its " &
                    moddata.saFName(4) & " by 1%." & moddata.smFeed
                ' The entry is divided by 100, so R2.5 gives 0.025, and an amount of 1,000.00
                ' would become 1,025.00.
                smText = smText & "        (the system divides your entry by 100 to derive a percentage)" & moddata.smFeed
                smText = smText & moddata.smFeed

                smText = smText & "     R2.5 = Same as above, but the increase is for 2.5%." & moddata.smFeed
                smText = smText & moddata.smFeed

                ' A negative entry gives a multiplier below 1. For example, R-1.75 gives 1 -
                ' 0.0175 = 0.9825, so 1,000.00 becomes 982.50.
                smText = smText & "     R-1.75 = Same, except the increase is negative, therefore a decrease.  " &
                    moddata.saFName(4) & "s will be decreased by 1.75%." & moddata.smFeed
                smText = smText & moddata.smFeed

                ' The example compounds because each renewal applies the rate to the amount it
                ' replaces, not to the original.
                smText = smText & "A rate is applied to the " & moddata.saFName(4) & " it is replacing:" & moddata.smFeed
                smText = smText & "     Assume a record spawns two additional records." & moddata.smFeed
                smText = smText & "     Assume the original record's " & moddata.saFName(4) & " is 1,000.00." & moddata.smFeed
                smText = smText & "     R1 has been entered, a 1% Renewal increase." & moddata.smFeed
                smText = smText & moddata.smFeed

                smText = smText & "        The original record's " & moddata.saFName(4) & " remains at 1,000.00." & moddata.smFeed
                smText = smText & moddata.smFeed

                ' 1,000.00 × 1.01 = 1,010.00. The figure is fixed text; nothing here calculates
                ' it.
                smText = smText & "        The " & moddata.saFName(4) & " for the first renewal record is increased by 1% to: 1,010.00." & moddata.smFeed
                smText = smText & moddata.smFeed

                ' 1,010.00 × 1.01 = 1,020.10, which is why the second renewal does not simply add
                ' another 10.00.
                smText = smText & "        The rate for the second renewal record is applied against 1,010.00." & moddata.smFeed
                smText = smText & "          Its " & moddata.saFName(4) & " becomes: 1020.10." & moddata.smFeed
                smText = smText & moddata.smFeed

                smText = smText & "     If many records contain terms of less than a year, this fact could affect the rate used." & moddata.smFeed
                smText = smText & moddata.smFeed

        End Select
        ' Text is non-empty if a topic matched or if the header was added. So the fallback below
        ' appears only for an unmatched code on a call where the counter was not 1.
        If smText <> "" Then
            PfunModDocP = smText
        Else
            ' Assigning to the function name sets the return value, so a caller can detect an
            ' unknown topic only by comparing against this exact string.
            PfunModDocP = "Documentation P not found"
        End If
    End Function
End Module
