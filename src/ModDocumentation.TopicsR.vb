Partial Module ModDocumentation
    ''' <summary>
    ''' Returns the help text for one report-options topic chosen by sNumber: R01, R03, R04, R06,
    ''' R10, R20, R21, R30, R40 through R44, R50, R51 or R60, with R02 served as R01. The text
    ''' depends on module state read at call time, including smYear, smAPPU, imReportNumber, bEOM,
    ''' bShortFile, imMaxSubtotals, saFName and the bm option flags. Every call also increments
    ''' imDocLoop, so a call changes what the next call returns.
    ''' </summary>
    Friend Function PfunModDocR(ByVal sNumber As String) As String

        ' Starts empty so every topic can append with &=, and so the final test can tell whether
        ' anything was produced.
        Dim buildstring = ""

        ' The rule and feed are added only when imDocLoop is exactly 1 on entry. This function
        ' only ever increments the counter and never resets it. After the first call, no later
        ' call adds the rule until imDocLoop is set back to 1 elsewhere.
        If imDocLoop = 1 Then
            ' Assigning rather than appending loses nothing, because buildstring is still empty
            ' here. Whatever HR() returns becomes the opening of the text for every topic that
            ' appends with &=. The topics that start with a plain assignment overwrite it, so in
            ' those topics it never reaches the caller.
            buildstring = HR()
            ' smFeed ends every line of text built in this function, so placing it straight after
            ' the rule makes the topic's own first line start on a line of its own rather than
            ' running on from the rule.
            buildstring &= smFeed
        End If

        ' Incremented on every call, whatever the topic, including a code that matches no Case.
        ' The count therefore tracks calls made, not topics found.
        imDocLoop += 1

        ' Computed for every topic, although only R04 uses it. CInt throws when smYear is empty or
        ' not numeric, so every topic would fail, not just R04. With smYear holding N, smNextYear
        ' holds N+1 as a string, which fills the "From: Jan ... Through: Dec ..." examples.
        Dim smNextYear = CStr(CInt(smYear) + 1)

        ' R02 has no text of its own. It is rewritten to R01 before the topic is selected, so both
        ' codes return identical text.
        If sNumber = "R02" Then
            ' sNumber is passed ByVal, so this rewrite changes only the local copy. The caller's
            ' variable still holds R02 after the call, and only the Select below sees R01.
            sNumber = "R01"
        End If

        ' The value carries its own leading and trailing spaces because it is spliced between
        ' "all" and "records" with nothing else between them. The sentence reads "all records", or
        ' "all non-disposed records" when smAPPU is "FXQ". An empty string here would run the two
        ' words together.
        Dim smDisposed = " "
        ' The same FXQ test recurs in R04, for the disposed-records note, and in R40, for the GONE
        ' or NEW note on field 21. The wording about disposed records stays consistent across
        ' topics only while all three tests name the same smAPPU value.
        If smAPPU = "FXQ" Then
            smDisposed = " non-disposed "
        End If

        ' Most topics append with &=, which keeps the first-call rule. R30, R40, R41, R42, R43,
        ' R44 and R50 open with a plain assignment instead, so they never begin with that rule.
        ' Changing one of those to &=, or the reverse, changes how the first topic shown in a run
        ' is laid out.
        Select Case sNumber
            ' R01, which also serves R02, builds the full filter guide in this order: a Filters
            ' introduction, Date Filters with smYear examples, Field Filters with the ?, -, >, <
            ' and # entry forms, optional Allocations, Calculated Fields, and finally the S01
            ' text. It indexes saFName(26) several times, so saFName must hold at least 27 entries
            ' or the call throws IndexOutOfRangeException.
            Case "R01"
                ' SR() output follows any first-call prefix and comes before the first paragraph.
                ' R10, R20, R21 and R60 also append SR() near their top, and R03 appends it after
                ' its heading. R04 never calls it itself.
                buildstring &= SR()

                ' Doubled quotes inside a Visual Basic string literal produce one quote character,
                ' so the output shows the word report wrapped in plain quotes.
                buildstring &= "In the following, the word ""report"" includes other output such as Exporting, and the content is applicable for both " &
                               "display types, Records and Totals Only." & smFeed
                ' A second smFeed directly after a line that already ends in smFeed leaves an
                ' empty line. Paragraphs are separated this way throughout the function, so
                ' removing one of these merges two paragraphs visually.
                buildstring &= smFeed

                ' Section headings are single lines that begin with cmBold. The larger headings in
                ' this topic add cmFont12, as Date Filters, Field Filters and Calculated Fields do
                ' below.
                buildstring &= cmBold & "Filters" & smFeed
                buildstring &= "A report selected from the System Menu determines the order in which " &
                               "records and subtotals will appear, not necessarily the content.  For instance, " &
                               "the General Ledger Trial Balance sorts and subtotals by general ledger account.  " &
                               "By default, all" & smDisposed &
                               "records are included.  However, there may be times when the Trial Balance format " &
                               "is desired, but only for records meeting specific criteria, which is the purpose " &
                               "of Filters." & smFeed

                buildstring &= smFeed

                ' Monthly Posting is named here as the one report type that does not use Filters.
                ' R30 also describes filtering only for non Monthly Posting reports, so a change
                ' to which reports accept Filters means editing both texts.
                buildstring &= "With the exception of Monthly Posting (see note at bottom), all reports can use one " &
                               "or more Filters to determine which records will comprise the report and subtotals." & smFeed

                ' Sub-points are shown by indenting with literal spaces and a dash, not by any
                ' marker. The five-space indent places this line under the preceding paragraph.
                buildstring &= "     - If Filters are used, they will be listed at the end of the report as a reminder " &
                               "that the display, and subtotals, may not contain all records." & smFeed
                buildstring &= smFeed

                ' cmBold and cmFont12 are both prefixed here, giving the larger heading style that
                ' Field Filters and Calculated Fields reuse later in this topic.
                buildstring &= cmBold & cmFont12 & "Date Filters" & smFeed

                ' cmSplit sits between the bold label Any Date: and the rest of the line. The same
                ' pattern of label, cmSplit and explanation is used for the ?, -, > and < examples
                ' and the #5, #1.7 and #4.9 entries further down, so the label part is the only
                ' part carrying cmBold.
                buildstring &= cmBold & "Any Date:  " & cmSplit & "If all dates are   " &
                               "From: Any Date   " &
                               "Through: Any Date" & smFeed

                buildstring &= "     then any date is acceptable." & smFeed

                ' The parenthetical ties the two filter kinds together. With From and Through both
                ' set to Any Date, the Date Filter admits every record, so whether a record is
                ' included depends only on any Field Filters in use.
                buildstring &= "     All records will be included (assuming no Field Filters are in use)." & smFeed

                buildstring &= smFeed

                ' smYear is inserted as text in the examples that follow, with no conversion. The
                ' CInt on smYear ran before the Select, so a non-numeric year has already thrown
                ' before any of this text is built.
                buildstring &= "Example of using a Date Filter:" & smFeed
                buildstring &= "To only include records added since the first of the year, set" & smFeed
                ' The date examples follow smYear. 1/1 through 3/31 is the first quarter of that
                ' year, and an open Through date means no upper limit.
                buildstring &= "     BeginDate From: 1/1/" & smYear & smFeed
                buildstring &= "     BeginDate Through: Any Date" & smFeed
                buildstring &= "To only include records added during the first quarter, set" & smFeed
                buildstring &= "     BeginDate From: 1/1/" & smYear & smFeed
                buildstring &= "     BeginDate Through: 3/31/" & smYear & smFeed

                buildstring &= smFeed

                buildstring &= cmBold & cmFont12 & "Field Filters" & smFeed
                buildstring &= "Field Filters can be used in conjunction with Date Filters or on their own." & smFeed

                buildstring &= smFeed

                ' In this example the date test and the field test must both hold, while the two
                ' account values keyed under the same field are alternatives, so a record with
                ' either account passes. The two MyValue lines below are those two alternatives.
                buildstring &= "Suppose you want a report to only include records meeting a date test " &
                               "AND only if they have either of two General Ledger to Debit account numbers:" & smFeed
                buildstring &= "   Set From-Through Date Filter accordingly." & smFeed
                ' Fields are referred to by two-digit quoted labels such as '09 General Ledger to
                ' Debit'. Later examples cite fields 26, 10 and 30 by number, so renumbering
                ' fields means editing those literal strings as well as the saFName entries.
                buildstring &= "   Click Field '09 General Ledger to Debit'." & smFeed
                buildstring &= "   Keyin the account numbers desired: "
                ' Both branches end the line with smFeed. The copy/paste hint is added to the same
                ' line only when bmAdditionalReporting is set.
                If bmAdditionalReporting Then
                    buildstring &= cmSplit & cmItalic & "(or copy/paste them from the Description file)" & smFeed
                Else
                    buildstring &= smFeed
                End If
                ' MyValue1 and MyValue2 are literal placeholders in the help text. They are shown
                ' bold and indented, one sample entry per line, under the prompt that the If above
                ' completed.
                buildstring &= cmBold & "     MyValue1" & smFeed
                buildstring &= cmBold & "     MyValue2" & smFeed
                buildstring &= smFeed

                ' The ? prefix includes values that contain the base number anywhere, and the -
                ' prefix below excludes values that contain the branch anywhere. Neither test is
                ' tied to a position within the value. The # forms further down add positions.
                buildstring &= "If your chart of accounts has a base number plus branch/department/etc. all as one long number, keyin:" & smFeed
                buildstring &= cmBold & "     ? " & cmSplit & "followed by the base number to obtain all that contain the same base number." & smFeed
                ' Every listed value contains 1500, which is what ? tests for. The exclusion
                ' examples two lines down all contain 001 somewhere, including 1555001888, and
                ' must keep doing so.
                buildstring &= cmBold & "          ?" & cmSplit & "1500 will include 1500, 001-1500, 221500999." & smFeed
                buildstring &= cmBold & "     - " & cmSplit & "followed by a branch number to exclude those containing the branch." & smFeed
                buildstring &= cmBold & "          -" & cmSplit & "001 will exclude 001-1500, 1500001, 1555001888" & smFeed

                ' Several tests can sit on one field. The text's example adds ?002 or -002 beside
                ' ?1500 and -001, and all of them apply to the same account field.
                buildstring &= "       Multiple tests can be performed on the same field." & smFeed
                buildstring &= "          To the above, you could add ?002 or -002 ...." & smFeed
                ' The tip points forward to the # section. The separators it lists, a dash, a
                ' space or a dot, are the same ones the #1, #2 and #3 sample accepts below, so
                ' edit the two lists together.
                buildstring &= "Tip:  If cost center and base number are hyphenated (separated " &
                               "by a dash '-', ' ', or . ), see # below." & smFeed

                buildstring &= smFeed

                ' saFName(26) is spliced in with a trailing s to make a plural, and the same field
                ' is named again in the following lines and in Calculated Fields. Each use indexes
                ' the array directly, so an array shorter than 27 entries throws here.
                buildstring &= "To only include records having certain Debit accounts AND, of those selected, " &
                               "only those having zero " & saFName(26) & "s," & smFeed
                ' The quoted label joins the literal number 26 to saFName(26), so the number shown
                ' to the user and the array index used must stay equal. The italic pointer after
                ' cmSplit refers to the Calculated Fields section built later in this topic.
                buildstring &= "     Click Field '26 " & saFName(26) & " (Calculated)' " & cmSplit & cmItalic & "(see 'Calculated Fields' below)." & smFeed
                ' Keying a plain 0 is the exact-value form. The range examples that follow use >
                ' and < prefixes instead, each as a bold label split from its number by cmSplit.
                buildstring &= "         Keyin:  0" & smFeed
                buildstring &= "     To instead find " & saFName(26) & "s ranging from 500.00 through 2000.00, keyin:" & smFeed
                ' Each bound is offset by one cent so that > and < together describe an inclusive
                ' range of 500.00 through 2000.00. > 499.99 admits 500.00, and < 2,000.01 admits
                ' 2000.00. Keep that offset if the example range changes.
                buildstring &= cmBold & "         >" & cmSplit & "499.99" & smFeed
                ' The upper bound is written with a thousands separator, 2,000.01, while the next
                ' example uses 10000 without one. The help text shows both forms as entries.
                buildstring &= cmBold & "         <" & cmSplit & "2,000.01" & smFeed
                ' A single < bounds the value on one side only. Unlike the > and < pair above, no
                ' lower limit is set.
                buildstring &= "     Or just " & saFName(26) & "s less than 10,000.00, keyin:" & smFeed
                buildstring &= cmBold & "         <" & cmSplit & "10000" & smFeed

                buildstring &= smFeed

                ' Positions and lengths in these examples are 1-based. In the #6.3 example,
                ' 9999900088 has "000" at positions 6 to 8, 9999900188 has "001", and 34567002 has
                ' "002". That is why the first and third values are included and the middle one is
                ' not. Changing any sample value means rechecking those three characters against
                ' the filter values 000 and 002.
                buildstring &= cmBold & "#5  " & cmSplit & "Apply above Filters starting at position 5 in a field value." & smFeed
                ' With #1.7, positions 1 through 7 are tested. For a field value of 1500001888,
                ' that window is 1500001.
                buildstring &= cmBold & "#1.7  " & cmSplit & "Start at position 1 for a length of 7 characters." & smFeed
                ' #4.9 spans positions 4 through 12, because the starting position counts as the
                ' first of the nine characters.
                buildstring &= cmBold & "#4.9  " & cmSplit & "Start at position 4 for a length of 9 characters." & smFeed
                buildstring &= "Example:" & smFeed
                buildstring &= "     #6.3 = Filter partial field value, position 6 for a length of 3" & smFeed
                buildstring &= "     000 = Filter value" & smFeed
                buildstring &= "     002 = Filter value" & smFeed
                ' The sample values differ in length, ten characters for 9999900088 and eight for
                ' 34567002. This shows that the position window is counted from the left whatever
                ' the value's length.
                buildstring &= "     will include field value 9999900088  Position 6.3 = Filter 000" & smFeed
                buildstring &= "     exclude field value 9999900188  Position 6.3 = 001 (not a Filter)" & smFeed
                buildstring &= "     include field value 34567002  Position 6.3 = Filter 002" & smFeed

                ' This heading introduces the segment form of #, where a single digit picks a
                ' separator-delimited piece rather than a character position. The text below
                ' limits this form to cases where every field value contains a dash, space or dot.
                buildstring &= cmBold & "#1 and #2 and #3 ..." & smFeed

                buildstring &= "Single digits can used when ALL field values contain dash, space or dot.  " &
                               "The digit signifies which hyphenated value is desired." & smFeed

                ' The #1, #2 and #3 examples below depend on this sample splitting into 123, 45
                ' and 6789 at each separator, so edit the sample and those filter values together.
                buildstring &= "Sample field value: 123-45-6789 (or 123 45 6789 or 123.45.6789)" & smFeed

                buildstring &= "     #1 Apply Filters to first hyphenated value." & smFeed
                buildstring &= "        If Filter value was 123, the above would be included." & smFeed
                buildstring &= "     #2 Apply Filters to second hyphenated value." & smFeed
                buildstring &= "        If Filter value was 45, the above would be included." & smFeed
                buildstring &= "     #3 Apply Filters to third hyphenated value." & smFeed
                buildstring &= "        If Filter value was 6789, the above would be included." & smFeed

                buildstring &= "# is typically used with general ledger account numbers so as to only include " &
                               "certain cost centers or account numbers when separated by a hyphen." & smFeed

                buildstring &= smFeed

                buildstring &= "You can Search as many fields as required." & smFeed

                buildstring &= smFeed

                ' Allocation text is taken from topic A21 only when bmAllocate is set, and R04
                ' makes the same check. A change to how allocations are described belongs in A21
                ' rather than in either topic.
                If bmAllocate Then

                    ' The heading ends with a colon here, while R04 writes Allocations without one
                    ' before the same A21 text. Apart from that heading, the allocation wording in
                    ' the two topics is identical.
                    buildstring &= cmBold & "Allocations:" & smFeed

                    buildstring &= PfunModDoc("A21")

                End If

                ' cmBold and cmFont12 are appended on their own, with no smFeed, so they apply to
                ' the heading text added by the next statement. Splitting the heading across two
                ' statements gives the same string as writing it in one.
                buildstring &= cmBold & cmFont12

                buildstring &= "Calculated Fields" & smFeed

                ' modAmoType is spliced in mid-sentence here and in many later lines and headings.
                ' Its value appears verbatim, so whatever it holds must read naturally in both
                ' positions.
                buildstring &= "For fields labeled ""Calculated"", values are as of the Calculate " & modAmoType & " Through Date." & smFeed
                buildstring &= "   Thus, to only include records that will have a zero " & saFName(26) & " as of end-of-year:" & smFeed
                ' The end-of-year example uses the current smYear, not smNextYear, because it asks
                ' for a zero balance as of this year's December.
                buildstring &= "      Set Calculate Through Date to Dec " & smYear & smFeed
                buildstring &= "      Click Field '26 " & saFName(26) & " (Calculated)'" & smFeed
                buildstring &= "      Keyin: 0" & smFeed

                ' Two smFeeds here leave an empty line between the Calculated Fields section and
                ' the S01 text that closes the topic.
                buildstring &= smFeed & smFeed

                ' R01 ends with the S01 text. R04 does the same at its end, unless it returned
                ' early for reports 97 or 99.
                buildstring &= PfunModDoc("S01")

            ' Here the heading comes before SR(). R01 starts with SR(), and R20 puts SR() and a
            ' blank line before its heading. R10, R21 and R60 also place their heading first, so
            ' heading order varies by topic.
            Case "R03"

                buildstring &= cmBold & cmFont12 & "Overview" & smFeed

                buildstring &= SR()

                ' Most parenthetical notes in this function open with cmItalic and cmFont08, in
                ' one order or the other. Some italic hints use cmItalic alone, such as the
                ' copy/paste hint in R01.
                buildstring &= cmItalic & cmFont08 & "(for reports and output such as exporting)" & smFeed

                buildstring &= smFeed

                buildstring &= "The Report Options screen allows for calculation dates to be set " &
                               "and, for most reports, determine which records will be included " &
                               "through the use of filters.  " &
                               "The following appears in the Help box along the right side " &
                               "of the Report Options screen:" & smFeed
                buildstring &= smFeed

                ' R03 is an overview heading followed by the whole R04 text. Whatever R04 produces
                ' for the current imReportNumber and bEOM appears here too.
                buildstring &= PfunModDoc("R04")

            ' R04 takes one of three paths. For example, imReportNumber 5 with bEOM False gives
            ' the R06 text, the general filter section, optional export and allocation paragraphs,
            ' the Calculate date text and S01. Report 97 with bEOM False gives only its own
            ' calculation and filter paragraphs and returns. Report 97 with bEOM True gives S01
            ' alone, because both the R06 call and the non-month-end block are skipped.
            Case "R04"

                ' Reports 97 and 99 receive no run instructions from R06. Every other report
                ' number, including zero, gets the R06 text first.
                Select Case imReportNumber
                    ' An empty Case body does nothing and leaves the Select, so a match on 97 or
                    ' 99 adds no text and control moves straight on to the bEOM test.
                    Case 97
                    Case 99
                    Case Else
                        buildstring &= PfunModDoc("R06")
                End Select

                ' When bEOM is true, everything up to the matching End If is skipped. The
                ' month-end R04 text is then only the R06 run instructions, for reports other than
                ' 97 and 99, followed by S01.
                If Not bEOM Then

                    ' Reports 97 and 99 leave through the Return below, after their own short
                    ' calculation-date and filter paragraphs. They never receive the general
                    ' filter section, the Export, Allocations and Calculate date paragraphs, or
                    ' the S01 text appended at the end of this topic. Text meant for every report
                    ' has to be placed in both paths.
                    Select Case imReportNumber
                        ' The outer Case groups 97 and 99 so that they share the Field and Date
                        ' Filters section and the early Return. The inner Select picks the
                        ' calculation-date paragraphs, which differ between the two numbers.
                        Case 97, 99

                            Select Case imReportNumber
                                ' Report 97 gets a Calculate Future heading and is told the dates
                                ' persist between sessions. It receives no date-range example.
                                Case 97

                                    buildstring &= cmBold & "Calculate Future " & modAmoType & " dates" & smFeed

                                    buildstring &= "Set the dates to a future period." & smFeed

                                    buildstring &= "The system will retain them from one session to another." & smFeed

                                    buildstring &= smFeed

                                ' Report 99's wording speaks of exporting calculated values. It
                                ' adds the next-year range and the calculated-field filter advice,
                                ' which report 97 does not get.
                                Case 99

                                    buildstring &= cmBold & "Calculate " & modAmoType & " dates" & smFeed

                                    buildstring &= "Changing the Calculation dates to a future month will export " &
                                                   "calculated field values as of that month." & smFeed
                                    buildstring &= smFeed

                                    buildstring &= "Also, a date range can be used to calculate " & modAmoType & " for more than one month." & smFeed
                                    ' Uses the following year, so the example covers one whole
                                    ' future year. With smYear N it reads From: Jan N+1 Through:
                                    ' Dec N+1.
                                    buildstring &= "     From: Jan " & smNextYear & " Through: Dec " & smNextYear & smFeed
                                    ' saFName(24) is the field said to cover the whole From to
                                    ' Through period. The other calculated fields are described as
                                    ' values at the end of that period.
                                    buildstring &= "     sets " & saFName(24) & " to the entire period and " &
                                                   "other calculated fields to the value at the end of the future period." & smFeed

                                    buildstring &= smFeed

                                    ' The two sentences are joined with an explicit two-space
                                    ' literal, matching the double spacing after full stops used
                                    ' inside the other strings.
                                    buildstring &= "If filters are used, the filter test value to test for calculated fields " &
                                                   "should be as of the Calculate Through Date." & "  " &
                                                   "This allows you to use a future Calculate Through Date and only export " &
                                                   "records with a zero " & saFName(26) & " as of that date." & smFeed

                                    buildstring &= smFeed
                            End Select

                            ' Reports 97 and 99 share this filter section. It is worded separately
                            ' from the general section after the End Select, so editing one copy
                            ' does not change the other.
                            buildstring &= cmBold & "Field and Date Filters" & smFeed

                            buildstring &= "One or more filters can be employed as field test values so as " &
                                           "to only include certain records." & smFeed

                            buildstring &= smFeed

                            buildstring &= "For instance, use a general ledger Field Filter to only include " &
                                           "records with a specific account number(s)." & smFeed
                            ' The two italic hints, one pointing to the side panel and one to F1
                            ' for Date Filters, appear again word for word in the general section
                            ' below. Both copies need editing together.
                            buildstring &= cmItalic & cmFont08 & "     (click a general ledger field name " &
                                           "in the panel to the left to view Filter types)" & smFeed
                            buildstring &= smFeed

                            buildstring &= "Use a Date Filter to only include records having a date " &
                                           "that falls within a specific range." & smFeed
                            buildstring &= cmItalic & cmFont08 & "     (click a date field, then F1 to view Date Filters)" &
                                           smFeed
                            buildstring &= smFeed

                            ' Leaves R04 here for reports 97 and 99, so the S01 text at the end of
                            ' this topic is not appended for them.
                            Return buildstring

                    End Select

                    ' Reached only when bEOM is False and imReportNumber is neither 97 nor 99,
                    ' because the inner Select returns for those two numbers.
                    buildstring &= cmBold & "Field and Date Filters" & smFeed

                    buildstring &= "Most reports are comprised of all records." & smFeed
                    buildstring &= "However, filters can be established to test field values so as " &
                                   "to only include certain records." & smFeed

                    buildstring &= smFeed
                    buildstring &= "For instance, to rectify an out-of-balance situation:" & smFeed
                    buildstring &= "     Use a general ledger Field Filter to only include " &
                                   "records that have a specific account number(s)." & smFeed
                    buildstring &= cmItalic & cmFont08 & "     (click a general ledger field name " &
                                   "in the panel to the left to view Filter types)" & smFeed
                    buildstring &= smFeed
                    buildstring &= "     Use a Date Filter to only include " & "records falling within " &
                                   "a recent BeginDate range." & smFeed
                    buildstring &= cmItalic & cmFont08 & "     (click a date field, then F1 to view Date Filters)" &
                                   smFeed
                    buildstring &= smFeed
                    ' This sentence names reports that insert their own date Filter tests. It is
                    ' shown for every report number that reaches this point, not only for those
                    ' reports.
                    buildstring &= "The New Records and the Review/Maturity report insert date Filter tests which " &
                                   "can be modified to suit your purpose." & smFeed
                    ' The exclusion of disposed records is described only when smAPPU is "FXQ",
                    ' matching the non-disposed wording used in R01.
                    If smAPPU = "FXQ" Then
                        buildstring &= "     Disposed records will be excluded." & smFeed
                        buildstring &= cmItalic & cmFont08 & "     (except for the Disposal Report)" &
                                       smFeed
                    End If

                    buildstring &= smFeed

                    ' The export paragraph appears only when bmAdditionalReporting is set and
                    ' bmUseReportView is not. With bmUseReportView, the copy-to-spreadsheet route
                    ' is described under R10 instead.
                    If bmAdditionalReporting AndAlso Not bmUseReportView Then
                        buildstring &= cmBold & "Export Report = Yes/No" & smFeed
                        buildstring &= cmItalic & cmFont08 & "(not displayed for reports already exporting data)" & smFeed
                        buildstring &= "Click the box to Yes in order to copy paste " &
                                       "report monetary columns to a spreadsheet." & smFeed
                        buildstring &= smFeed
                    End If

                    If bmAllocate Then

                        buildstring &= cmBold & "Allocations" & smFeed

                        buildstring &= PfunModDoc("A21")

                    End If

                    ' cmBold is appended alone, and the heading text follows in the next
                    ' statement. This is the same split used for Calculated Fields in R01.
                    buildstring &= cmBold

                    buildstring &= "Calculate " & modAmoType & " date" & smFeed

                    ' The underscore line continuation and the implicit continuation after & both
                    ' join into one expression, so either form builds the same string.
                    buildstring &= "Setting the Calculation dates to a future month " & _
                                   "will display calculation results as of that month." & smFeed
                    buildstring &= smFeed

                    ' Monthly Posting is excluded from date ranges here. R21 likewise describes
                    ' Monthly Posting as running as of a single month and points to non-monthly
                    ' reports for ranges.
                    buildstring &= "Other than Monthly Posting, " & _
                                   "a date range can be used to calculate " & modAmoType &
                                   " for more than one month." & smFeed
                    ' Same next-year example as for reports 99, built from smNextYear, so both
                    ' stay one year ahead of smYear.
                    buildstring &= "     From: Jan " & smNextYear & " Through: Dec " & smNextYear & smFeed
                    buildstring &= "     calculates " & _
                                   saFName(24) & " for the year and " &
                                   "other calculated results as of their value " &
                                   "at the end of the period." & smFeed
                    buildstring &= smFeed

                    ' These two numbered options match the list in R20, which also says they
                    ' appear after clicking a Display preference. R20's first option adds
                    ' modAmoType after the field name, so keep the two lists aligned when either
                    ' changes.
                    buildstring &= "     When spanning months, " &
                                   "an option will be furnished after clicking a Display preference:" &
                                   smFeed
                    buildstring &= "          1) " & saFName(24) & " to represent the sum of all months spanned." & smFeed
                    buildstring &= "          2) " & saFName(24) &
                                   " to be viewed on a month by month basis, " &
                                   "a handy forecasting and budgeting tool." & smFeed

                    buildstring &= "             More information will be provided at that time." & smFeed
                    buildstring &= smFeed

                    ' The zero-balance example repeats the idea in R01's Calculated Fields and
                    ' R20's Calculated Field Filters, and each of them names saFName(26).
                    buildstring &= "If filters are used, the filter test value for calculated fields " &
                                   "should be as of the Calculate Through Date." & "  " &
                                   "This allows, for example, a report to be created using a " &
                                   "future Calculate Through Date comprised " &
                                   "of records with a zero " & saFName(26) & " as of that date." & smFeed

                    ' This follows the month-by-month option above. R20 words the same question as
                    ' applying filters as of the Through Date or prior to the From Date.
                    buildstring &= "     When spanning months and viewing individual months, the system will ask " &
                                   "whether calculated field values should be as of the end of the range or " &
                                   "the beginning." & smFeed

                    buildstring &= smFeed
                End If
                ' Placed after the End If, so month-end calls still end with S01. Only the 97 and
                ' 99 Return inside the block avoids it.
                buildstring &= PfunModDoc("S01")

            ' R06 builds the run instructions in this order: a green heading, a click instruction
            ' whose wording depends on bEOM, four bold display choices, an optional note, an
            ' optional Demo Tip and, optionally, the R51 text. Its output is also embedded in R04
            ' and, through R04, in R03.
            Case "R06"

                ' Reached directly and also from R04 for reports other than 97 and 99, so changes
                ' here show in both places.
                buildstring &= cmBold & cmFont10 & cmGreen & "To run the report:" & smFeed

                ' At month-end the instruction first asks the user to check the calculation month.
                ' Each branch repeats the cmBold, cmFont10 and cmGreen prefix because each starts
                ' a new line after the heading.
                If bEOM Then
                    buildstring &= cmBold & cmFont10 & cmGreen &
                                   "Verify calculation month in upper left section is correct.  " &
                                   "In upper right section, click  "
                Else
                    buildstring &= cmBold & cmFont10 & cmGreen & "In upper right section, click  "
                End If
                ' Neither branch above ends its line with smFeed. This statement completes that
                ' line, so the hint lands on the same line as the instruction in both cases.
                buildstring &= cmSplit & cmBold & "(typical choice is ""Records and Totals, Screen icon"")" & smFeed

                ' smsquare is placed between two spaces before each choice label, so all four
                ' choices share the same bullet and indent. cmSplit then separates the bold label
                ' from its plain description.
                buildstring &= cmBold & "  " & smsquare & "  Records & Totals:  " & cmSplit &
                               "Display records, subtotals and report total." & smFeed

                buildstring &= cmBold & "  " & smsquare & "  Totals Only:  " & cmSplit &
                               "A shorter report consisting of subtotals and report total." &
                               smFeed
                buildstring &= "              Often used for quick balancing because records are " &
                               "not included in the display." & smFeed

                buildstring &= cmBold & "  " & smsquare & "  Printer icons:  " & cmSplit &
                               "Send to printer or" & smFeed
                buildstring &= cmBold & "  " & smsquare & "  Screen icons:  " & cmSplit &
                               "View on screen, option to print." & smFeed

                ' Substring(0, 1) needs smAPPU to hold at least one character. An empty string
                ' throws ArgumentOutOfRangeException and Nothing throws NullReferenceException.
                ' The note is left out only when smAPPU begins with "U".
                If smAPPU.Substring(0, 1) <> "U" Then
                    buildstring &= cmItalic & cmFont08 & "(some reports do not offer all choices)" & smFeed
                End If

                buildstring &= smFeed

                ' The Demo Tip appears only outside month-end, with bEOM false, and only when
                ' bShortFile is set.
                If Not bEOM And bShortFile Then

                    buildstring &= cmGreen & cmBold & "Demo Tip!" & smFeed

                    ' The tip suggests a From to Through span such as a whole fiscal year. That
                    ' leads into the month-spanning options described in R04 and R20.
                    buildstring &= "     To view future " & modAmoType & ", set the Calculate From and " &
                                   "Through dates to a range of dates, such as your next fiscal year.  " &
                                   "Then click one of the Screen icons." & smFeed
                    buildstring &= smFeed
                End If

                ' Without bmMySubtotals the topic ends here and R51 is not appended. Returning
                ' directly skips the final not-found test, which is harmless because the text is
                ' already non-empty at this point.
                If Not bmMySubtotals Then Return buildstring

                ' The MySubtotals text comes from topic R51, appended after the run instructions
                ' only when bmMySubtotals is set.
                buildstring &= PfunModDoc("R51")

            ' R10 builds a heading, the SR() text and a blank line, then one of two bodies chosen
            ' by bmUseReportView. It reads no other option flag.
            Case "R10"

                buildstring &= cmBold & cmFont12 & "Export Report" & smFeed
                buildstring &= SR()

                buildstring &= smFeed

                ' With bmUseReportView, the topic explains the Clipboard copy and the tab
                ' delimited file. Otherwise it carries only the italic note listing where the
                ' option is not offered.
                If bmUseReportView Then

                    buildstring &= "While being viewed, a report can be copied to the Clipboard for " &
                                   "pasting elsewhere, such as to a spreadsheet." & smFeed

                    buildstring &= "     During that same process, a Tab Delimited export disk file is created." & smFeed

                    buildstring &= "     The name of the file is provided at the same time." & smFeed

                    buildstring &= smFeed

                Else

                    ' The exclusions listed here, Monthly Posting, Journal Voucher and other
                    ' functions already exporting, echo R04's Export Report note, which says the
                    ' option is not shown for reports already exporting data.
                    buildstring &= cmItalic & cmFont08 &
                                   "(not displayed for Monthly Posting, Journal Voucher or other functions " &
                                   "already exporting)" & smFeed

                    buildstring &= smFeed

                End If

            ' R20 explains the calculation From and Through dates. It has an optional History
            ' Audit note, then guidance on single-month and spanning periods, calculated-field
            ' filters, a next-fiscal-year recipe, and a caution about Alternate Begin Dates.
            Case "R20"
                buildstring &= SR()

                buildstring &= smFeed

                buildstring &= cmBold & cmFont12 & cmGreen & "From - Through Dates" & smFeed

                ' History audit guidance is shown only when bmCreateHistory is set. The
                ' non-Monthly Posting part below is always included.
                If bmCreateHistory Then

                    buildstring &= cmBold & "History Audit Reports" & smFeed

                    buildstring &= "Set both dates to a month or a range of months to report." & smFeed
                    buildstring &= smFeed
                End If

                buildstring &= cmBold & "Non-Monthly Posting reports" & smFeed

                buildstring &= "Calculate " & modAmoType & " From and Through Dates define the " &
                               modAmoType & " period." & smFeed
                buildstring &= smFeed

                buildstring &= "Calculate From and Through Dates define the period " &
                               saFName(24) & "." & smFeed
                buildstring &= smFeed

                ' smdot opens each of the two bullet points here, and the continuation lines below
                ' each bullet are indented with plain spaces.
                buildstring &= smdot & "  If From and Through Dates are the same month/year, " &
                               saFName(24) & " equals one month." & smFeed
                buildstring &= "     If both are the same future month/year, " &
                               saFName(24) & " is for that month/year." & smFeed
                buildstring &= smFeed

                buildstring &= smdot & "  From and Through Dates can span months." & smFeed
                buildstring &= "    " & modAmoType & " can be calculated for virtually any time frame." & smFeed
                buildstring &= "    When spanning months, an option will be furnished after clicking a Display preference:" &
                               smFeed
                ' The first option places modAmoType after saFName(24), separated by a single
                ' space literal, so the two values read as one phrase.
                buildstring &= "       1) " & saFName(24) & " " & modAmoType &
                               " to represent the sum of all months spanned." & smFeed
                buildstring &= "       2) " & saFName(24) &
                               " to be viewed on a month by month basis, " &
                               "a handy forecasting and budgeting tool." & smFeed
                ' The parenthetical explains the month-by-month option. Records are grouped in
                ' memory once per month, so the count on the progress bar grows with the number of
                ' months spanned.
                buildstring &= cmItalic & cmFont08 & "         (To accomplish the latter, the system creates multiple groups " &
                               "of records in memory, one group for each month, and then calculates and " &
                               "Subtotals records within each group accordingly.  This is why the record " &
                               "count increases on the progress display bar.)" & smFeed

                buildstring &= smFeed

                buildstring &= "Calculated Field Filters:" & smFeed
                buildstring &= "     Calculated fields such as " & saFName(26) &
                               " and Accumulated are generally AS OF the Calculate Through Date." & smFeed
                buildstring &= "          If using Calculated fields as a filter, this can be a beneficial feature because " &
                               "it allows you to create a report using future results, such as only including " &
                               "records which will have a zero " & saFName(26) & " as of the Through date." & smFeed

                buildstring &= smFeed

                buildstring &= "          When spanning months and viewing on a month by month basis, the " &
                               "system will ask if Calculated Field Filters should be applied as of the " &
                               "Through Date or prior to the From Date." & smFeed

                buildstring &= smFeed

                ' This recipe gives no concrete dates, unlike R04, which prints a Jan to Dec
                ' example from smNextYear. R20 itself reads neither smYear nor smNextYear.
                buildstring &= "As a budgeting aid or to merely view " &
                               modAmoType & " for the entire next fiscal year:" & smFeed
                buildstring &= "      Set From Date to next fiscal beginning month" & smFeed
                buildstring &= "      Set Through Date to next fiscal year end." & smFeed
                buildstring &= smFeed

                ' A second blank line here sets the Alternate Begin Date note further apart from
                ' the recipe above.
                buildstring &= smFeed

                ' The caution applies only when a record both has an Alternate Begin Date within
                ' the period and carries saFName(19) values. The sentence after it gives the
                ' reason: earlier months cannot be recalculated accurately for such records.
                buildstring &= "     Note:  Using a previous month as a From Date is discouraged " &
                               "if the report or output is comprised of one or more records " &
                               "having an Alternate Begin Date within the period " &
                               "if they ALSO contain " & saFName(19) & "s." & smFeed

                buildstring &= "          If so, " & modAmoType & " can not be accurately recalculated " &
                               "for months prior to the Alternate Begin Date." & smFeed

                buildstring &= "     If a History file exists for the From Date requested, " &
                               "it is recommended that the History file be used instead." & smFeed

                buildstring &= smFeed

            ' R21 covers Monthly Posting reports only. It explains which month they can run as of,
            ' the rule on repeated runs, and a pointer to date ranges for other reports. It reads
            ' no option flags.
            Case "R21"

                buildstring &= cmBold & cmFont12 & "Calculate " & modAmoType & " For" & smFeed

                buildstring &= cmBold & "Monthly Posting reports" & smFeed

                buildstring &= SR()

                buildstring &= smFeed

                buildstring &= "Monthly Posting can be run ""as of"":" & smFeed
                buildstring &= "     Current month" & smFeed
                buildstring &= "     Last month (or longer ago)" & smFeed
                buildstring &= "     Next month (which would be very unusual)" & smFeed
                buildstring &= "         If next month and you have Histories, a History file will not be created, " &
                               "the assumption being that the date was entered in error." & smFeed

                buildstring &= smFeed

                buildstring &= "Monthly Posting can be run for the same month as many times as necessary " &
                               "although the general ledger should only be updated following the FINAL " &
                               "Monthly Posting report." & smFeed

                buildstring &= smFeed

                ' Points the user to the date ranges of non-monthly reports. R04 states the
                ' matching exclusion of Monthly Posting from ranges.
                buildstring &= "Tip:  Non-monthly reports allow a date range to be entered." & smFeed
                buildstring &= smFeed


            Case "R30"

                ' Starts the text fresh, so this demo note never carries the first-call rule.
                ' Nothing in this function limits how often the note is returned.
                buildstring = "Demo note " & cmSplit & cmItalic & cmFont08 &
                              "(this message will appear only once per demo session)" & smFeed

                buildstring &= smFeed

                ' Filtering is again described as applying to non Monthly Posting reports, in line
                ' with the exception named in R01's Filters section.
                buildstring &= "The Report Options screen is about to open, allowing you to temporarily modify " &
                               "what would normally be produced by the system.  Options are typically used " &
                               "to meet a specific need such as viewing calculation results for a period other " &
                               "than the current month or filtering a non Monthly Posting report to only include " &
                               "one or more specific records." & smFeed

                buildstring &= smFeed

                buildstring &= "You do not have to make any modifications to display a report.  Merely " &
                               "click one of the display options, printer or screen, located in upper right corner." & smFeed

                buildstring &= smFeed

                buildstring &= "Font size, Portrait/Landscape and other default settings for output to " &
                               "screen or printer can be edited using Print Preferences." & smFeed

                buildstring &= smFeed

                buildstring &= "After clicking ""OK"", you may notice the cursor being repositioned.  This " &
                               "is done to prevent a double click from unintentionally activating a choice " &
                               "on the next screen." & smFeed

                buildstring &= smFeed

            ' Case Is = "R40" matches exactly as Case "R40" would. R40 documents the Changes audit
            ' report: which two files are compared, how From and Through select them, typical,
            ' non-typical and annual use, filters, GONE and NEW records, and anomalies.
            Case Is = "R40"   'Changes

                ' Starts the text fresh, so this topic never begins with the first-call rule.
                buildstring = cmBold & cmfont14 & cmGreen & "Audit Report: Changes" & smFeed
                buildstring &= cmItalic & cmFont08 & "(System Menu Reports: History Audit Report: Changes. " &
                               "History option required.)" & smFeed

                buildstring &= smFeed

                buildstring &= "This report is generally used to reconcile an out-of-balance situation but can be " &
                               "run for a range of any months, including a fiscal year, to display all non-" &
                               modAmoType & " activity that has occurred to your general ledger, such as " &
                               "records added, deleted and changed.  " &
                               "Normal Display output is Records & Totals." & smFeed

                buildstring &= smFeed

                ' Names fields 4 and 26 through saFName as the values whose changes are isolated.
                ' The earlier and later files described here are the ones later labelled #1 and
                ' #2.
                buildstring &= "A monthly History File is maintained for each Monthly Posting session.  " &
                               "This report compares records " &
                               "in an earlier History File to those in a later file.  If changes are " &
                               "detected, it displays records from both files (before/after field values), " &
                               "identifying all activity and isolating those affecting " &
                               saFName(4) & ", " & saFName(26) & ", the Trial Balance and other reports." & smFeed

                buildstring &= smFeed

                buildstring &= cmBold & "From date:" & smFeed
                buildstring &= "The earlier file to compare is always a History File." & smFeed
                buildstring &= cmItalic & cmFont08 & "(see Annual Reporting, below, to do a fiscal year)" &
                               smFeed
                buildstring &= "   The From date should be set to any month/year " & "containing a History File." & smFeed

                buildstring &= smFeed

                buildstring &= cmBold & "Through date:" & smFeed

                buildstring &= "This date defines which will be the later file." & smFeed
                ' For example, From and Through both set to March compare March History with the
                ' current Master File. From March and Through June compare March History with June
                ' History.
                buildstring &= "   - If Through and From are identical, the later will be the " &
                               "current Master File." & smFeed
                buildstring &= "   - If dates differ, the later file will be the History File " &
                               "created during Monthly Posting for the Calculate Through date." & smFeed

                buildstring &= smFeed

                buildstring &= cmBold & "Typical Reporting" & smFeed

                buildstring &= "To determine what changes have occurred to the Master File since last " &
                               "month, merely set the Calculate From date to the prior month.  " &
                               "Then click an Output display to begin." & smFeed
                buildstring &= "   If Monthly Posting has been run for the current month and you " &
                               "want to display changes to the Master File since then, leave Calculate From " &
                               "as the current month and merely click an Output display to begin." & smFeed

                buildstring &= smFeed

                buildstring &= "Use Filters to focus on a problem." & smFeed
                ' Field 10 is named through saFName(10), while the click instruction says field 10
                ' literally. R41 and R44 use the same pairing, so renumbering the field means
                ' editing all three.
                buildstring &= "   Example: If only interested in activity to a specific " &
                               saFName(10) & ", click field 10 in the Field Filter area " &
                               "and enter the account number in question.  " &
                               "Filters are applied to both files." & smFeed

                buildstring &= smFeed

                buildstring &= cmBold & "Non-Typical Reporting" & smFeed
                buildstring &= "The From month can be set to ANY prior date having a History File." & smFeed
                buildstring &= "   Leave Through as the same date to compare Calculate From " &
                               "History records to those in the current Master File." & smFeed
                buildstring &= "   Advance Through month to compare From History records to those " &
                               "in a subsequent History File month." & smFeed
                buildstring &= "   Thus, records in any two files can be compared." & smFeed
                buildstring &= cmItalic & cmFont08 &
                               "   (to limit which records are compared, such as those with " &
                               "a specific general ledger account, see Date and Field Filters, below)" & smFeed

                buildstring &= smFeed

                buildstring &= cmBold & "Annual Reporting" & smFeed
                buildstring &= "To create this report for an entire fiscal year:" & smFeed
                ' For a fiscal year ending in December, From is December of the prior year and
                ' Through is December of the year being reported. The report then compares the
                ' prior year-end History File with this year's.
                buildstring &= "   1) Set From to the ending month of the previous " &
                               "fiscal year." & smFeed
                buildstring &= "   2) Set Through to ending month of fiscal year desired " &
                               "(assuming Monthly Posting has been run for that month)." & smFeed
                buildstring &= "In order for an annual report to accurately reflect activity and agree " &
                               "with an end-of-year general ledger:" & smFeed
                buildstring &= "   - Records should only be deleted AFTER the end of a fiscal year." & smFeed
                buildstring &= "   - During the ending fiscal month only, no changes of any kind " &
                               "should be made after Monthly Posting has been run.  " &
                               "If changes do occur during this period, a second (additional) " &
                               "Audit Report will need to be run comparing ending fiscal month " &
                               "History to the current Master File." & smFeed

                buildstring &= smFeed

                ' The Allocating note is included only when bmAllocate is set. It explains why
                ' this report does not expand allocated records per Recipient.
                If bmAllocate Then

                    buildstring &= cmBold & "Allocating" & smFeed

                    buildstring &= "This report does not provide for expanding Allocating records." &
                                   "  If it did, each record that had a change would be reported " &
                                   "multiple times for all changes, for all Recipients, " &
                                   "making the report, at best, utterly confusing.  " &
                                   "Nevertheless, the report is still accurate." & smFeed

                    buildstring &= smFeed
                End If

                buildstring &= cmBold & "Date and Field Filters" & smFeed

                buildstring &= "As exemplified under Typical Reporting (above), Filters can be used " &
                               "to focus on a specific problem area." & smFeed
                buildstring &= "   - Establish any From and To Date Filters." & smFeed
                buildstring &= "   - Any field or multiple fields can have one or more Filter values." & smFeed
                buildstring &= "   - Filters are applied to records in both files." & smFeed

                buildstring &= smFeed

                buildstring &= cmBold & "More documentation" & smFeed
                buildstring &= "When the report is displayed, additional documentation on " &
                               "how to utilize the results will be furnished.  " &
                               "The earlier file will be labeled #1, the later #2." & smFeed
                buildstring &= "   If field changes could lead to an out-of-balance situation, the system " &
                               "will afterward display a Trial Balance in general ledger account number " &
                               "order that will contain records from both files having changes that might " &
                               "cause the situation." & smFeed

                buildstring &= smFeed

                ' Net activity is defined per balance sheet account for field 4. The italic note
                ' that follows restricts activity to non-modAmoType postings.
                buildstring &= "   Net activity for " & saFName(4) & " for each balance sheet account " &
                               "should represent net debit and credit activity posted to " &
                               "those accounts for the period." & smFeed
                buildstring &= cmItalic & cmFont08 &
                               "   (activity refers to non-" & modAmoType &
                               " postings with which this system would not have been involved)" & smFeed

                buildstring &= smFeed

                buildstring &= cmBold & "Deleted and Added Records" & smFeed
                buildstring &= "The report will include records deleted from and added to each " &
                               "file, labeled GONE and NEW, respectively." & smFeed

                ' The GONE/NEW note for field 21 appears only when smAPPU is "FXQ"; other values
                ' skip it.
                If smAPPU = "FXQ" Then
                    buildstring &= "   GONE or NEW can also apply if a record's " &
                                   saFName(21) & " field was activate during the period." & smFeed

                End If

                buildstring &= "   A record added AND deleted between the two file dates will not be " &
                               "reported because it will not be in either file, hence " &
                               "the system can't detect same." & smFeed
                ' The string starts on the line after &= through implicit line continuation. The
                ' next two statements use the same layout.
                buildstring &=
                    "      Nevertheless, when comparing two History Files to one another, audit " &
                    "integrity will be maintained because a record not reported for this reason " &
                    "had no impact on Monthly Posting (i.e., general ledger update and balancing) " &
                    "for either month." &
                    smFeed
                ' The example traced: one record exists at January posting, and 500 are added and
                ' then deleted in February. February posting therefore covers one record, and
                ' neither History file contains the 500.
                buildstring &=
                    "        Example: The Master File contains one record when January monthly " &
                    "posting is run.  On February 1st, 500 records are added.  On February 10th, " &
                    "those same 500 records are deleted.  February Monthly Posting for the Master File " &
                    "will encompass the January record only.  A report for the January and February " &
                    "History files will therefore provide a clear audit trail, despite not showing the " &
                    "addition and deletion of the 500 records because the general ledger was not " &
                    "impacted through or as a result of this system." &
                    smFeed

                buildstring &= smFeed

                buildstring &= "   From a procedural point of view, we recommend not " &
                               "deleting a record that has gone through Monthly Posting until after the end " &
                               "of the fiscal year or other auditing period." & smFeed

                buildstring &= smFeed


                buildstring &= cmBold & "Anomalies" & smFeed

                buildstring &= "While unlikely to happen when using this system as designed " &
                               "and heeding the warnings provided when an existing History File " &
                               "is about to be replaced, it is possible, following Monthly Posting " &
                               "(along with the automatic creation of its associated History File) " &
                               "and general ledger updating, that the Master File could be changed " &
                               "and another Monthly Posting performed (replacing the previous " &
                               "History File) WITHOUT updating the general ledger (the latter of " &
                               "which is beyond control of the system)." & smFeed

                buildstring &= "   Under this circumstance, the History File for that month would be circumspect." & smFeed
                buildstring &= "      Should this scenario possibly exist:" & smFeed
                buildstring &= "      A)  Changes that occurred to the Master File after the first Monthly Posting " &
                               "and before the second (or latest) Monthly Posting can not be revealed " &
                               "by comparing the current Master File to the first History File because the " &
                               "first History File no longer exists." & smFeed

                buildstring &= "          However, you can always ""go back"" in time, meaning that the missing changes " &
                               "can still be reported by comparing the previous month's History File to the " &
                               "History File in question." & smFeed

                buildstring &= smFeed

                buildstring &= "      B)  If tampering is suspected:" & smFeed

                buildstring &= "          Print the non-Monthly Posting Journal Voucher report for the " &
                               "History File month in question.  The resulting Journal Voucher should " &
                               "agree with the Journal Voucher supporting that month's general ledger " &
                               "updating.  If they do not agree:" & smFeed

                buildstring &= "            1) Tampering of some sort occurred to the Master File " &
                               "and this system.  Most likely, the current Master File is not in balance with " &
                               "the general ledger due to proper procedures not being followed." & smFeed

                buildstring &= "            2) Print the Trial Balance for the History File.  Subtotals that do not agree " &
                               "with respective Journal Voucher amounts contain the record(s) that were " &
                               "tampered with and represent the area(s) which should be scrutinized for " &
                               "unauthorized changes." & smFeed

                buildstring &= smFeed

            ' Case Is = "R41" behaves as a plain match. R41 documents the Postings report
            ' reconciled for the whole period: From and Through pick the first and last History
            ' Files, followed by display options, filters, anomalies, an optional Expand
            ' Allocation section, and then the R42 text.
            Case Is = "R41" 'Postings

                ' Starts the text fresh, so this topic never begins with the first-call rule. R42
                ' is appended at the end of this topic.
                buildstring = cmBold & cmfont14 & cmGreen & "Audit Report:  Posting activity for a range of months.  Reconciliation for the period. " &
                              smFeed
                buildstring &= cmItalic & cmFont08 & "(System Menu Reports: History Audit Report: Postings. " &
                               "History option required.)" & smFeed

                buildstring &= smFeed

                buildstring &= "This report is typically used to review Monthly Postings over a period of time, " &
                               "such as a calendar quarter or fiscal year.  The report encompasses records " &
                               "from monthly History Files for the date range selected." & smFeed

                buildstring &= smFeed

                buildstring &= cmBold & "From date:" & smFeed
                buildstring &= "Determines the first History File to be read.  For a calendar year recap, " &
                               "set this to January." & smFeed

                buildstring &= smFeed

                ' Current or future months are described as using Master File records with
                ' calculated values. A mid-year range therefore mixes History-based months with
                ' projected ones. The italic note below adds the condition for the current month.
                buildstring &= "Tip:  Generally, the From date and Through dates will be prior months.  " &
                               "However, either can be set to the current or a future month and the system " &
                               "will incorporate calculated " & modAmoType & " for those months using " &
                               "records in the Master File.  Thus, in the middle of a year, actual and " &
                               "projected can be viewed." & smFeed
                buildstring &= cmFont08 & cmItalic &
                               "     (when the current month is involved, History records are used if Monthly " &
                               "Posting has already been run, otherwise records are those in the Master File)" &
                               smFeed

                buildstring &= smFeed

                buildstring &= cmBold & "Through date:" & smFeed
                buildstring &= "Determines the last History File to be read.  For a calendar year recap, " &
                               "set this to December." & smFeed
                ' With From set to October, Through can be October or any later month, including
                ' months in the following calendar year.
                buildstring &= "   - Any month that is equal to or greater than the From date can be used." & smFeed
                buildstring &= "   - The period can span calendar years." & smFeed

                buildstring &= smFeed

                buildstring &= "If From and Through dates are the same month, " &
                               "the system will prepare a report for that month, providing a history file exists." & smFeed

                buildstring &= smFeed

                buildstring &= "Upon clicking a Display option, the system will first verify " &
                               "that a History File exists for each prior month requested.  " &
                               "If a file is missing, the report will cancel, notify you what " &
                               "is missing and you can run interim reports for the History Files that are available." & smFeed

                buildstring &= "   To view where History Files are physically located, click " &
                               "Help Topics, File Names." & smFeed

                buildstring &= smFeed

                buildstring &= cmBold & "Display Options" & smFeed

                buildstring &= "Records & Totals:" & smFeed
                ' At account level, field 24 is summed across months, while other columns such as
                ' field 4 take the last month's value. For January through March, field 24 is the
                ' January, February and March amounts added together, and field 4 is the March
                ' value.
                buildstring &= "   Each Monthly Posting status will be listed within " &
                               "general ledger account number." & smFeed
                buildstring &= "     At the general ledger account number level, " &
                               saFName(24) & " is the sum total of each monthly " & saFName(24) &
                               ".  Other columns, such as " & saFName(4) &
                               ", are as of the ending month of the date range selected." & smFeed

                buildstring &= "Totals only:" & smFeed
                buildstring &= "   Monthly posting status is suppressed." & smFeed
                buildstring &= "     Produces a snapshot recap." & smFeed

                buildstring &= smFeed

                buildstring &= cmBold & "Filters" & smFeed
                buildstring &= "Use Filters to limit the Recap" & smFeed
                buildstring &= cmItalic & cmFont08 & "(when using Filters, see ""Anomalies"", below)" & smFeed

                buildstring &= "   Examples:" & smFeed
                buildstring &= "      1) If only interested in activity to a specific " & saFName(10) &
                               ", click field 10 in the Field Filter area " &
                               "and enter the account number in question.  Filters are applied to all History Files." & smFeed
                ' Field 30 is cited literally as the ID number field, with no saFName lookup, so
                ' this label stays fixed whatever saFName holds.
                buildstring &= "      2) To view historical activity for a single record, " &
                               "click Field 30, ID number and enter the ID number desired." & smFeed

                buildstring &= smFeed

                buildstring &= cmBold & "Anomalies" & smFeed

                ' These three anomalies are repeated word for word in R44, so edit both topics
                ' together when changing them.
                buildstring &= "1) If a record was deleted during the period, its " &
                               "contribution to the Monthly Recap will disappear following " &
                               "the time it was deleted." & smFeed
                buildstring &= "2) Likewise, new records added during the period will " &
                               "begin contributing as of the respective Monthly Recap." & smFeed
                buildstring &= "3) If a record's general ledger number(s) was changed during " &
                               "the period, a ""shift"" will occur with respect to ""where"" " &
                               "the record next appears." & smFeed
                buildstring &= "   When using a Filter, the ""shift"" might cause the record's " &
                               "contribution to appear or disappear," & smFeed
                buildstring &= "       This could happen if using a filter for a general ledger " &
                               "number that one or more records used for only part of the period." & smFeed
                buildstring &= "         Similarly, if using a Record ID number as a Filter value, " &
                               "multiple general ledger accounts might appear." & smFeed

                buildstring &= smFeed

                ' The Expand Allocation Records choice is described only when bmAllocate is set,
                ' matching the other allocation paragraphs.
                If bmAllocate Then

                    buildstring &= cmBold & "Expand Allocation Records" & smFeed

                    buildstring &= "   No = display by general ledger account without allocating, " &
                                   "which means the account numbers will contain an Allocation Method." & smFeed

                    buildstring &= smFeed

                    ' saFName(24) names the amount shown against each account and Recipient when
                    ' History Files are expanded.
                    buildstring &=
                        "   Yes = expand each History File and display account numbers with applicable " &
                        saFName(24) &
                        " and Recipients." &
                        smFeed

                    buildstring &= smFeed

                End If

                ' R41 finishes with the Reconciliation Columns text from topic R42, so the [R]
                ' column descriptions apply to this report as well.
                buildstring &= PfunModDoc("R42")

            ' R42 lists the nine [R] reconciliation columns in order. It reads only smAPPU,
            ' saFName and modAmoType. It is reached directly, or appended at the end of R41.
            Case Is = "R42" 'Reconciliation()

                ' Starts the text fresh, so this topic never begins with the first-call rule,
                ' whether requested directly or appended after R41.
                buildstring = cmBold & cmFont12 & cmGreen & "[R] Reconciliation Columns" & smFeed

                ' States a minimum of 2 months. R44 also requires at least 2 months, while R41
                ' accepts a single month when a History file exists.
                buildstring &= "When running a Postings Audit Report, several of the report selections will " &
                               "include the following Reconciliation Columns which are intended to assist a " &
                               "client and/or auditor in reconciling changes to general ledger accounts " &
                               "during the period selected.  The selection period can be 2 months or more " &
                               "but would typically consist of a 12 month calendar or fiscal year." & smFeed

                buildstring &= smFeed

                ' A pasted heading that begins with +, - or = is read by spreadsheets as a
                ' formula. Prefixing [R] makes each heading paste as plain text.
                buildstring &= "     Reconciliation Column headings begin with ""[R]"" to designate them " &
                               "as same and to allow the ""+,-,="" signs to be copied and pasted to a worksheet " &
                               "without appearing to be formula instructions." & smFeed

                buildstring &= smFeed

                ' This line ends without smFeed. The field name chosen below and the description
                ' after it complete the same line.
                buildstring &= "     [R1]"
                ' When smAPPU is "DEQ", field 9 names the balance sheet account; otherwise field
                ' 10 does. R44 chooses between the same two fields, so change both topics
                ' together.
                If smAPPU = "DEQ" Then
                    buildstring &= saFName(9)
                Else
                    buildstring &= saFName(10)
                End If
                buildstring &= ":  The balance sheet account number." & smFeed

                buildstring &= smFeed

                ' Field 3 decides whether a record counts at the start of the period or as new
                ' during it. NewRecords then supplies the field 4 amount of the records that are
                ' new.
                buildstring &= "     [R2]BeginBalance:  The balance of a record at the beginning " &
                               "of the period (as determined using Field 3, " & saFName(3) & ")." & smFeed

                buildstring &= smFeed

                buildstring &= "     [R3]+NewRecords:  Plus the " & saFName(4) & " of records added " &
                               "during the period (as determined using Field 3, " & saFName(3) & ")." & smFeed

                buildstring &= smFeed

                ' Reductions appear as negative numbers in this column, so they subtract when
                ' NetChange adds the columns together.
                buildstring &= "     [R4]+Adjustments:  Plus partial refunds and additions made during the period " &
                               "when such adjustments were made using ""F8 Adjustments"" on the record editing " &
                               "screen or otherwise performed correctly through field changes.  Reductions to " &
                               saFName(4) & " will be negative and subtracted." & smFeed

                buildstring &= smFeed

                buildstring &= "     [R5]-" & modAmoType & ":  Minus total recognition for the period." & smFeed

                buildstring &= smFeed

                ' BeginBalance plus NetChange gives ReconBalance. For example, BeginBalance
                ' 1,000.00, NewRecords 500.00, Adjustments -100.00 and recognition of 300.00 give
                ' NetChange 100.00 and ReconBalance 1,100.00. An ActualBalance of 1,100.00 then
                ' leaves a Variance of 0.00.
                buildstring &= "     [R6]=NetChange:  Equals the sum of +NewRecords +Adjustments " &
                               "-" & modAmoType & " for the period.  This column reflects the " &
                               "net change and can be used for reconciling balance sheet accounts." & smFeed

                buildstring &= smFeed

                buildstring &= "     [R7]ReconBalance:  The ending balance using the above figures " &
                               "which were obtained from records in the History Files.  ReconBalance " &
                               "is what the system believes the balance should be." & smFeed

                buildstring &= smFeed

                ' ActualBalance is taken from the final month's records. It is the only column
                ' here not built from the period's History arithmetic, which is why it can differ
                ' from ReconBalance.
                buildstring &= "     [R8]-ActualBalance:  Minus the ending balance for records as they " &
                               "appear in the final month of the reporting period." & smFeed

                buildstring &= smFeed

                ' Variance is ReconBalance minus ActualBalance. Any nonzero amount means the
                ' History-based figures and the final month's records disagree for that row.
                buildstring &= "     [R9]=Variance:  Equals the difference between ReconBalance " &
                               "-ActualBalance.  Typically means ""someone was messin' with the record.""  " &
                               "Perhaps a field value was changed, such as a date, general ledger account " &
                               "number (which would cause the record to ""shift"" on the report and even be " &
                               "reported twice) or other fields or combinations thereof." & smFeed

                buildstring &= "     Variance column should be 0.00 except for records with Method 4 and " &
                               "Method 5 which generally fall into unique general ledger groupings." & smFeed

                buildstring &= "          For other variances, open the record editing screen and view the " &
                               "record's History.  The history will contain all field changes which occurred " &
                               "for the life of the record (or since the software or the History option was obtained).  " &
                               "A Monthly History file is created for the selected calculation month " &
                               "when the Monthly Posting reports are run." & smFeed

                buildstring &= smFeed

            ' R43 describes the Waterfall report: monthly columns for field 24, field 26 or both,
            ' and how to produce it from Report Options. It reads only saFName and modAmoType.
            Case "R43"

                ' Starts the text fresh, so this topic never begins with the first-call rule.
                buildstring = cmBold & cmfont14 & cmGreen & "Waterfall Report" & smFeed

                buildstring &= smFeed

                buildstring &= "A Waterfall Report displays " & modAmoType & " over a period of multiple " &
                               "months, typically future months.  Inasmuch as earlier records reach " &
                               "the end of their term the further into the future the report goes, " &
                               "the resulting effect is that of cascading numbers when all the ""0.00"" " &
                               "balances first appear at the top and then work their way down to new " &
                               "records." & smFeed

                buildstring &= smFeed

                ' The combinations listed match the choice the system offers after Records and
                ' Totals is clicked for a multi-month range.
                buildstring &= "The Waterfall can be created with monthly columns for:" & smFeed
                buildstring &= "     " & saFName(24) & " or" & smFeed
                buildstring &= "     " & saFName(26) & smFeed
                buildstring &= "     " & saFName(24) & " and " & saFName(26) & smFeed
                buildstring &= "     For records only" & smFeed
                buildstring &= "     For records and subtotals, typically general ledger accounts" & smFeed
                buildstring &= "     Using filters on the Report Options screen to include filtered records only" &
                               smFeed

                buildstring &= smFeed

                buildstring &= "To create a Waterfall Report, select just about any of the non Monthly " &
                               "Posting reports.  On the Report Options menu, set the desired date range " &
                               "in the upper left corner from a beginning month to an ending month.  In " &
                               "the upper right hand corner, click the Monitor icon for Records and Totals.  " &
                               "The sytem will then ask how you want multiple columns to be listed.  Double " &
                               "click a choice to continue." & smFeed

                buildstring &= smFeed

            ' R44 shares most paragraphs with R41. It differs in the smAPPU-dependent subtotal
            ' sentence, the 3- and 12-month recaps, the current processing month note, the
            ' two-month minimum, the monthly reconciliation recipe, and the Totals only wording.
            Case "R44" 'Postings

                ' Starts the text fresh. Unlike R41, this topic reconciles each month and asks for
                ' a range of at least two months.
                buildstring = cmBold & cmfont14 & cmGreen & "Audit Report:  Posting activity for a range of months.  Reconciliation for each month. " & smFeed
                buildstring &= cmItalic & cmFont08 & "(System Menu Reports: History Audit Report: Postings. History option required.)" & smFeed
                buildstring &= smFeed
                buildstring &= "This report is typically used to review Monthly Postings over a period of time, such as a calendar quarter or fiscal year.  The report encompasses records from monthly History Files for the date range selected." & smFeed

                ' Only "PPQ", "FXQ" and "DEQ" get a subtotal-row sentence. Any other smAPPU value
                ' adds nothing here and raises no error.
                Select Case smAPPU
                    ' Unlike R42, which uses field 10 for every smAPPU other than DEQ, this Select
                    ' names PPQ and FXQ explicitly, so other values get no subtotal sentence here.
                    Case "PPQ", "FXQ"
                        buildstring &= "Subtotal Rows are provided for each or filtered " & saFName(10) & " account." & smFeed
                    Case "DEQ"
                        buildstring &= "Subtotal Rows are provided for each or filtered " & saFName(9) & " account." & smFeed
                End Select

                buildstring &= "Monthly column activity is recapped:" & smFeed
                buildstring &= "     Every 3 months and" & smFeed
                buildstring &= "     Every 12 months" & smFeed
                buildstring &= smFeed

                buildstring &= cmBold & "Display:" & smFeed
                buildstring &= "After the report is produced, the report is best viewed in Excel.  To do so at that time, click icon ""Populate Excel""." & smFeed
                buildstring &= smFeed

                buildstring &= cmBold & "From date:" & smFeed
                buildstring &= "Determines the first History File to be read.  For a calendar year recap, set this to January." & smFeed
                buildstring &= smFeed

                buildstring &= "Tip:  Generally, the From date and Through dates will be prior months.  However, either can be set to the current or a future month and the system will incorporate calculated " & modAmoType & " for those months using records in the Master File.  Thus, in the middle of a year, actual and projected can be viewed." & smFeed
                buildstring &= smFeed

                buildstring &= cmBold & "Through date:" & smFeed
                buildstring &= "Determines the last History File to be read.  For a calendar year recap, set this to December." & smFeed
                buildstring &= "   - Any month that is equal to or greater than the From date can be used." & smFeed
                buildstring &= "   - The period can span calendar years." & smFeed

                ' For example, if Monthly Posting has been run for June and no July History file
                ' exists, June counts as the current processing month. The system then asks
                ' whether June's records come from June's History File or from the Master File.
                buildstring &= "If the Through Date is set to a month for which a Monthly Posting has been run but " &
                               "no History file exists for the subsequent month, the system considers the Through " &
                               "Date to be a ""current processing month"" (i.e., the most recent month for " &
                               "which Monthly Posting has been run).  " &
                               "In such a case the system will ask if, for the Through Month, " &
                               "records should consist of those in that month's History File or instead " &
                               "the Master File." & smFeed
                buildstring &= cmItalic & cmFont08 &
                               "(the ability to use the Master File allows a Reconciliation to be " &
                               "performed for ALL records (perhaps more records were added) as " &
                               "opposed to only those which were included in a Monthly Posting " &
                               "which may have been run in error or not actually posted to the " &
                               "general ledger)." & smFeed

                buildstring &= smFeed

                ' This is the one explicit range rule in R44. A From month of March needs a
                ' Through month of April or later.
                buildstring &= "From and Through dates must span at least 2 months." & smFeed
                buildstring &= smFeed

                buildstring &= cmBold & "Monthly Reconciliation for New record and changes" & smFeed
                buildstring &= "The system can prepare a report listing potential reconciling " &
                               "issues between the current processing month and the prior " &
                               "month's History File." & smFeed
                buildstring &= "     Set From Month to the Prior Month." & smFeed
                buildstring &= "     Set Through Month to the current processing month for " &
                               "which a finalized Monthly Posting has not yet been created." & smFeed
                buildstring &= "     When asked about subtotal fields, always select:" & smFeed
                ' The recommended subtotal order swaps 09 and 10 for "DEQ". In both lists, the
                ' balance sheet field named in [R1] therefore comes second and 11 comes third.
                ' Other smAPPU values get no field list, so the next line follows the "always
                ' select" prompt directly.
                Select Case smAPPU
                    Case "PPQ", "FXQ"
                        buildstring &= "          09,10,11 in order to reconcile ALL general ledger accounts." & smFeed
                    Case "DEQ"
                        buildstring &= "          10,09,11 in order to reconcile ALL general ledger accounts." & smFeed
                End Select
                ' Master File is the recommended answer to the current processing month question
                ' described above.
                buildstring &= "     Select ""Master File"" if asked." & smFeed

                buildstring &= smFeed

                buildstring &= cmBold & "Display Options" & smFeed

                buildstring &= "Upon clicking a Display option, the system will first verify " &
                               "that a History File exists for each prior month requested.  " &
                               "If a file is missing, the report will cancel, notify you what " &
                               "is missing and you can run interim reports for the History Files that are available." & smFeed

                buildstring &= "   To view where History Files are physically located, click " &
                               "Help Topics, File Names." & smFeed

                buildstring &= smFeed

                ' Records & Totals here lists within the selected subtotals rather than fixed
                ' general ledger accounts as in R41, because R44 asks for subtotal fields.
                buildstring &= "Records & Totals:" & smFeed
                buildstring &= "   Each Monthly Posting status will be listed within " &
                               "selected subtotals, such as general ledger account numbers." & smFeed

                buildstring &= "Totals only:" & smFeed
                buildstring &= "   Monthly posting status containing detail records is suppressed." & smFeed
                buildstring &= "     Totals for each selected subtotal are provided." & smFeed

                buildstring &= smFeed

                buildstring &= cmBold & "Filters" & smFeed
                buildstring &= "Use Filters to limit the Recap" & smFeed
                buildstring &= cmItalic & cmFont08 & "(when using Filters, see ""Anomalies"", below)" & smFeed

                buildstring &= "   Examples:" & smFeed
                buildstring &= "      1) If only interested in activity to a specific " & saFName(10) &
                               ", click field 10 in the Field Filter area " &
                               "and enter the account number in question.  Filters are applied to all History Files." & smFeed
                buildstring &= "      2) To view historical activity for a single record, click " &
                               "Field 30, ID number and enter the ID number desired." & smFeed

                buildstring &= smFeed

                buildstring &= cmBold & "Anomalies" & smFeed

                buildstring &= "1) If a record was deleted during the period, its " &
                               "contribution to the Monthly Recap will disappear following " &
                               "the time it was deleted." & smFeed
                buildstring &= "2) Likewise, new records added during the period will " &
                               "begin contributing as of the respective Monthly Recap." & smFeed
                buildstring &= "3) If a record's general ledger number(s) was changed during " &
                               "the period, a ""shift"" will occur with respect to ""where"" " &
                               "the record next appears." & smFeed
                buildstring &= "   When using a Filter, the ""shift"" might cause the record's " &
                               "contribution to appear or disappear," & smFeed
                buildstring &= "       This could happen if using a filter for a general ledger " &
                               "number that one or more records used for only part of the period." & smFeed
                buildstring &= "         Similarly, if using a Record ID number as a Filter value, " &
                               "multiple general ledger accounts might appear." & smFeed

                buildstring &= smFeed

            ' R50 describes report content: the two display options, the fields on the first line
            ' and the optional second line, a link to the field listing, and the totals. It reads
            ' saFName and modAmoType.
            Case "R50"
                ' Starts the text fresh, so this topic never begins with the first-call rule.
                buildstring = cmBold & cmfont14 & cmGreen & "Report Content" & smFeed

                buildstring &= smFeed

                buildstring &= "After selecting a report from the System Menu, the Report Options screen " &
                               "is used to select an available Display option (all reports do not support " &
                               "all Display options)." & smFeed

                ' smdot bullets are indented by three spaces here, whereas in R20 smdot starts the
                ' line.
                buildstring &= "   " & smdot & " Records and Totals" & smFeed
                buildstring &= "        Record field values plus Totals will be displayed." & smFeed
                buildstring &= "   " & smdot & " Totals Only" & smFeed
                buildstring &= "        Record field values will not be displayed." & smFeed
                buildstring &= smFeed
                buildstring &= cmBold & cmFont12 & "Record field values" & smFeed
                buildstring &= "Field values displayed on a report consist of:" & smFeed
                buildstring &= "First line:" & smFeed
                buildstring &= "     ID: Record ID number" & smFeed
                buildstring &= "     Description" & smFeed
                buildstring &= "         and \Alternate Description if room permits" & smFeed
                buildstring &= "     BeginDate" & smFeed
                buildstring &= "     M for Calculation Method" & smFeed
                ' Field names for 6, 24, 26 and 19 come from saFName, while the other first-line
                ' entries are literal text, so only those four follow changes to saFName.
                buildstring &= "     " & saFName(6) & smFeed
                buildstring &= "     " & saFName(24) & smFeed
                buildstring &= "        How much " & modAmoType &
                               " was recognized for the Report Option screen Calculation Dates period" & smFeed
                buildstring &= "     Accumulated (as of end of Calculation period)" & smFeed
                buildstring &= "     " & saFName(26) & " (as of end of Calculation period)" & smFeed
                buildstring &= "     Term" & smFeed
                buildstring &= "     ToGo, months to go or 0 if Term is completed" & smFeed
                buildstring &= "     Review/Maturity Date" & smFeed

                buildstring &= "Second line if Alternate Date exists:" & smFeed
                buildstring &= "     Alternate BeginDate (beneath BeginDate" & smFeed
                buildstring &= "     " & saFName(19) & " (beneath " & saFName(19) & ")" & smFeed
                buildstring &= "     Alternate Term (beneath Term)" & smFeed
                buildstring &= "(the Alternate fields line can be suppressed from the Report Options screen " &
                               "by clicking the File Menu and selecting ""Display Alternates?"")" & smFeed
                buildstring &= smFeed

                ' The link is written as cmSplit, then cmLink, then the link text with its leading
                ' code kept as it stands. R51 builds its MyReports link the same way.
                buildstring &= "For more about field values, see " & _
                               cmSplit & cmLink & "F98Field Listing" & smFeed
                buildstring &= smFeed

                buildstring &= cmBold & cmFont12 & "Totals" & smFeed
                buildstring &= "Totals are provided each time a Subtotal field value changes." & smFeed
                buildstring &= "Totals consist of:" & smFeed
                buildstring &= "     Record count" & smFeed
                buildstring &= "     " & saFName(24) & smFeed
                buildstring &= "     " & saFName(26) & smFeed
                buildstring &= "        (" & saFName(19) & " is not included because it would prove confusing.  " &
                               "While " & saFName(24) & " is calculated using any existing " &
                               saFName(19) & ", it represents nothing more than a beginning " &
                               "point for a partial " & saFName(4) & ")" & smFeed
                buildstring &= "     Accumulated" & smFeed
                buildstring &= "     " & saFName(26) & smFeed

                buildstring &= smFeed

            ' R51 explains MySubtotals: the field-number limit from imMaxSubtotals, repeating a
            ' date field, the backslash parts of saFName(2), the no-subtotal case, and then an
            ' ending that depends on smAPPU. It is reached directly or appended by R06 when
            ' bmMySubtotals is set.
            Case "R51"

                buildstring &= cmBold & "MySubtotals" & smFeed
                buildstring &= cmItalic & cmFont08 & "(System Menu report choice: MySubtotals)" & smFeed

                ' The limit printed here is whatever imMaxSubtotals holds at call time, so the
                ' text follows that value rather than a fixed number.
                buildstring &= "Up to " & imMaxSubtotals & " field numbers on which to sort " &
                               "and subtotal can be entered.  " &
                               "Multiple field numbers are separated using a comma (,)." & smFeed

                buildstring &= "     Subtotals can include a date field number." & smFeed
                buildstring &= "          Date fields subtotal at the Year/Month level." & smFeed
                ' A date field entered once subtotals by year and month. Entering it twice, as in
                ' 12,12, adds the day level.
                buildstring &= "          To obtain subtotals by Year and Month and Day for, say, " &
                               saFName(12) & ", enter the field number twice as 12,12." & smFeed
                ' Field 2 can hold a first value plus up to three more after backslashes, which is
                ' the four values the next line refers to.
                buildstring &= "     Subtotals can also consist of " & saFName(2) &
                               " with up to three more values if separated by ""\""." & smFeed
                buildstring &= "          Enter ""2\"" as the Subtotal field to generate a " &
                               "subtotal for all or the 4 values within ""\""." & smFeed
                buildstring &= "          Enter ""2\1"" to generate a subtotal for the only " &
                               "first value within the ""\""." & smFeed
                buildstring &= "          Enter ""2\42"" to generate subtotals for both the " &
                               "the 4th ""\"" value within the 2nd ""\"" value." & smFeed

                buildstring &= smFeed

                buildstring &= "If there are no Subtotal field numbers, only Report totals will be provided." & smFeed

                buildstring &= smFeed

                ' Only the "JKLIOFREJUNK" value adds the MyReports paragraph. "LSQ" and every
                ' value not listed end R51 after the paragraph above.
                Select Case smAPPU

                    Case "LSQ"

                    Case "JKLIOFREJUNK"

                        ' No smFeed is added until MyReports., so the chosen phrase and the
                        ' optional link marker all land on this one line.
                        buildstring &= "To retain Subtotal field numbers and Report Title" & _
                                       " or to sort and subtotal on partial field values,"
                        ' bmAdditionalReporting decides whether the user is sent to the System
                        ' Menu icon or told to ask about the option.
                        If bmAdditionalReporting Then
                            buildstring &= " select the System Menu icon for "

                        Else
                            buildstring &= " inquire about our Option called "
                        End If
                        ' The link marker and M01 are inserted only when bmHelpFileisOpen is set.
                        ' Otherwise MyReports. follows the phrase as plain text.
                        If bmHelpFileisOpen Then
                            buildstring &= cmSplit & cmLink & "M01"
                        End If

                        buildstring &= "MyReports." & smFeed
                        If smAPPU <> "FXQ" Then Return buildstring

                        buildstring &= smFeed

                        buildstring &= "When changing the Disposal Through Date filter has been set to other " &
                                       "than ""1/1/1901"", MySubtotals will ask whether the report should use the " &
                                       "Trial Balance format or the Disposal Report format." & smFeed

                        Return buildstring
                End Select

            ' R60 describes the Journal Voucher, its three posting layouts, and where to change
            ' the setting. It reads no option flags.
            Case "R60"

                buildstring &= cmBold & cmFont12 & "Journal Voucher" & smFeed

                buildstring &= SR()

                buildstring &= smFeed

                buildstring &= "The Journal Voucher lists debit and credit postings and serves as a source document " &
                               "for general ledger updating, whether updating is performed manually or the system creates " &
                               "an upload posting file." & smFeed

                buildstring &= smFeed

                buildstring &= "The Journal Voucher, along with any upload posting file, can display " &
                               "debits and credits three different ways:" & smFeed

                ' The three layouts run from most summarised to most detailed. The third creates
                ' two postings per active record, so 100 active records give 200 posting
                ' transactions.
                buildstring &= "  - All postings are at a general ledger number subtotal level." & smFeed
                buildstring &= smFeed

                buildstring &= "  - Individual postings are created for each record but offset postings are at the " &
                               "subtotal level." & smFeed

                buildstring &= smFeed
                buildstring &= "  - Individual postings are created for each record and its offset, " &
                               "which basically creates two posting transactions for every record " &
                               "active during the period." & smFeed
                buildstring &= smFeed

                buildstring &= "To set the Journal Voucher display:" & smFeed
                buildstring &= "  From the System Menu, click any Report." & smFeed
                buildstring &= "  From the Report Options Menu top row:" & smFeed
                buildstring &= "    click File, Set Journal Voucher Display." & smFeed

                buildstring &= smFeed

        End Select

        ' The fallback message is returned only when nothing was appended. That happens only for a
        ' code matching no Case on a call where imDocLoop was not 1. On the first call, such a
        ' code returns the rule prefix instead of the message, provided HR() returns text. Every
        ' listed topic appends something, so none of them reaches the message.
        Return If(buildstring <> "", buildstring, "Documentation R not found")

    End Function

End Module
