Partial Module ModDocumentation

    ''' <summary>
    ''' Builds the help text for one topic code in sNumber, tailored by settings read from
    ''' ModCustomer and moddata. Every call advances the module-level counter imDocLoop, and A31 to
    ''' A33 change ModCustomer.smSSWhich while they run. Topics A20 and A21 return from inside the
    ''' Select. A code with no matching Case returns the "not found" notice, unless the header below
    ''' has already made the text non-empty.
    ''' </summary>
    Friend Function PfunModDocA(ByVal sNumber As String) As String

        '   ALLOCATE CODE RANGES IN INCREMENTS OF 05 (i.e., A00, A05), A10/A15, A20/A25, A30/A35 and so on

        Dim smInfo As String = ""

        ' The header is added only on the call where imDocLoop equals 1. Because the counter rises
        ' on every call, later calls in the same sequence never repeat it.
        If imDocLoop = 1 Then                                             ' continuing Page that follows a page break,
            ' On entry smInfo is still "", so assigning here rather than appending makes the
            ' return of HA the first text in the result.
            smInfo = HA()                                                   '    display header before scrolling down proceeds
            ' The feed after the header puts it on its own line, apart from the topic text
            ' appended next.
            smInfo = smInfo & moddata.smFeed
        End If
        ' The counter rises before the topic text is built, so any topic requested from inside a
        ' Case below already sees the higher value.
        imDocLoop = imDocLoop + 1


        ' There is no Case Else. An unknown code leaves smInfo as it was, so the fallback at the
        ' end decides what is returned.
        Select Case sNumber

            ' A00 is the short introduction. It has no conditions of its own and ends by pointing
            ' the reader to A01 for the full process.
            Case "A00"

                ' ModCustomer.modAmoType is joined into the sentence as it stands, so its exact
                ' wording and case appear in the help. Many sentences below reuse the same value,
                ' so changing it changes all of them at once.
                smInfo = smInfo & "Allocating means to distribute monthly " & ModCustomer.modAmoType & " for one record to multiple general ledger accounts." & moddata.smFeed

                ' A feed on its own makes an empty line. Paragraph breaks in these topics are
                ' built this way, so removing one joins two paragraphs.
                smInfo = smInfo & moddata.smFeed
                ' The list below is indented with literal spaces. No list marker is used for
                ' indentation anywhere in these topics.
                smInfo = smInfo & "Distribution can be accomplished using one or more Methods, all of which are established by you:" & moddata.smFeed
                smInfo = smInfo & "For example:" & moddata.smFeed
                smInfo = smInfo & "     Assigned percentages" & moddata.smFeed
                smInfo = smInfo & "     Employee count" & moddata.smFeed
                smInfo = smInfo & "     Square feet" & moddata.smFeed
                smInfo = smInfo & "     Others" & moddata.smFeed

                ' This blank line separates the example list from the closing link sentence.
                smInfo = smInfo & moddata.smFeed

                ' The text after cmLink begins with "A01", the code of the overview topic handled
                ' below, followed by the words shown to the reader.
                smInfo = smInfo & "For information regarding how the Allocation process works, see: " & moddata.cmSplit & moddata.cmLink & "A01Allocation Overview." & moddata.smFeed

            ' A01 is the full overview. It has four numbered sections (Methods, Allocating a
            ' record, chart of accounts, When), two flag-dependent notes, and an optional
            ' History/Archive append chosen by moddata.smAPPU.
            Case "A01"

                ' The three markers are joined in front of the heading text on the same line,
                ' before its feed. The order here is bold, green, size 12, while the Chaining
                ' heading in A35 uses bold, size 14, green.
                smInfo = smInfo & moddata.cmBold & moddata.cmGreen & moddata.cmFont12 & "Overview" & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' When there is no master file, the wording about amortization or depreciation is
                ' explained as meaning the Amount to be allocated.
                If ModCustomer.bHasMasterFile = False Then
                    ' Doubled quotes inside a Visual Basic string literal each produce one quote
                    ' character, so the reader sees the phrase in quotation marks.
                    smInfo = smInfo & "Note: References to ""Amortization or Depreciation"" represent the Amount to be allocated." & moddata.smFeed
                    smInfo = smInfo & moddata.smFeed
                End If

                ' The count "Four" has to agree with the four numbered lines that follow and with
                ' the four section headings, 1) to 4), appended further down in this Case.
                smInfo = smInfo & "Our software makes it simple to allocate monthly " & ModCustomer.modAmoType & " to multiple general ledger accounts or cost centers.  Four topics cover the entire process." & moddata.smFeed
                smInfo = smInfo & "     1) Methods - the How.  Method Names, Recipients and Units." & moddata.smFeed
                smInfo = smInfo & "     2) Allocating a record - the What." & moddata.smFeed
                smInfo = smInfo & "     3) Your chart of accounts - the Where." & moddata.smFeed
                smInfo = smInfo & "     4) When allocation occurs - the When." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' The demo note needs both flags. A short file without a master file gets no demo
                ' text.
                If ModCustomer.bShortFile And ModCustomer.bHasMasterFile Then
                    ' When both flags are set, this note sits between the four-item list and
                    ' section 1. Otherwise section 1 follows the list's blank line directly.
                    smInfo = smInfo & "     Demo note: Select Allocations as a Software Option and modify this Demo system to suit your requirements.  Create an Allocation Method applicable to your general ledger chart of accounts.  Add or edit a few " & ModCustomer.modAmoType & " records (or delete our entire Demo file), using your general ledger account numbers and the Method Name chosen.  Then run a few reports.  To view Allocation results, select any report containing Journal Vouchers." & moddata.smFeed
                    smInfo = smInfo & moddata.smFeed
                End If

                ' The markers are appended alone with no feed, so they land at the start of the
                ' "1) Methods" line on the next statement. Sections 2, 3 and 4 repeat this
                ' two-statement pattern.
                smInfo = smInfo & moddata.cmBold & moddata.cmFont12

                smInfo = smInfo & "1) Methods" & moddata.smFeed

                ' Section 1 has a blank line under its heading. Sections 2 and 3 go straight into
                ' their first sentence, and section 4 goes straight into the return of SR.
                smInfo = smInfo & moddata.smFeed

                ' The question in quotes is the "How" that the item 1) line in the list above
                ' refers to.
                smInfo = smInfo & "The first question is, ""How do you want to allocate?""" & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' This sentence introduces the two placement rules, inside the account or
                ' replacing it, that section 3 sets out as rules A and B.
                smInfo = smInfo & "In our system, each ""how"" is called a Method.  You assign each Method a name that's appropriate for your circumstances.  A Method Name must be present somewhere in the general ledger account number for a record which is to be allocated or replace it entirely (discussed further, below)." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' Sub-headings inside a section use cmBold alone, without the size marker used on
                ' the numbered section headings.
                smInfo = smInfo & moddata.cmBold & "Method Name" & moddata.smFeed
                smInfo = smInfo & "A Method Name could be a null cost center, such as:" & moddata.smFeed
                ' These numeric names have different lengths, three and four digits, which matches
                ' the Tip in section 3 about matching the cost center length.
                smInfo = smInfo & "     999 or 8888" & moddata.smFeed
                smInfo = smInfo & "We suggest using an alpha name that simultaneously describes the Method.  For example, to allocate evenly, where each is to receive an equal share, a Method Name might be:" & moddata.smFeed
                smInfo = smInfo & "     EVENLY.  Or evenly  Or EQUAL.  Or Equal  Or SAME." & moddata.smFeed
                ' These examples show that a name need not describe anything. Mixed case and
                ' punctuation such as dashes are offered as valid names.
                smInfo = smInfo & "     But the name could also be:  BOB, Alice or a number with dashes: -000-00." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' This order, choose a name and then enter Recipients and Units, is the order the
                ' next two sub-headings follow.
                smInfo = smInfo & "After deciding upon a Method Name, the next step is to enter those Recipients and their Units which will comprise that Method." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' This is the first of two bold sub-headings, Recipients and Units, that describe
                ' what a Method holds.
                smInfo = smInfo & moddata.cmBold & "Recipients" & moddata.smFeed

                smInfo = smInfo & moddata.smFeed
                ' The nested levels below are built from literal leading spaces, five, eight and
                ' eleven, so the hierarchy depends only on that spacing.
                smInfo = smInfo & "Recipients can be:" & moddata.smFeed
                smInfo = smInfo & "     Complete general ledger numbers" & moddata.smFeed
                smInfo = smInfo & "      or" & moddata.smFeed
                smInfo = smInfo & "     a portion that represents" & moddata.smFeed
                smInfo = smInfo & "        a branch, cost center, department, division, revenue center, etc." & moddata.smFeed
                smInfo = smInfo & "           or combinations thereof." & moddata.smFeed
                smInfo = smInfo & moddata.smFeed
                ' This line and the next state the two things a Recipient does: it takes a share
                ' of the Amount, and it takes the Method Name's place in the account.
                smInfo = smInfo & "     Recipients are allocated a percentage of the Amount." & moddata.smFeed
                ' This replacement rule is worked through with 8555EVENLY in section 2 and with
                ' the EMP table in section 3.
                smInfo = smInfo & "     Recipients replace Method Name in a general ledger account number during the allocation process." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' This is the second bold sub-heading, following Recipients.
                smInfo = smInfo & moddata.cmBold & "Units" & moddata.smFeed

                smInfo = smInfo & moddata.smFeed
                ' A Unit on its own is a count. It only becomes a share after the total is taken,
                ' as the paragraph further down explains.
                smInfo = smInfo & "Units represent each Recipient's portion of whatever the Method represents." & moddata.smFeed
                smInfo = smInfo & moddata.smFeed
                ' This is the simplest case: equal Units make equal shares whatever the number of
                ' Recipients.
                smInfo = smInfo & "If allocating EVENLY," & moddata.smFeed
                smInfo = smInfo & "     each Recipient need only contain one (1) Unit." & moddata.smFeed
                smInfo = smInfo & moddata.smFeed
                ' In these tables the Recipient and Unit columns are lined up with literal spaces.
                ' Changing the digits in a row can move the Units column out of line.
                smInfo = smInfo & "For a chart of accounts employing 3 digit cost centers, Method EVENLY might look something like this:" & moddata.smFeed
                ' The header row is bold and the data rows are blue. Each row starts with its own
                ' marker because every row is a separate appended line.
                smInfo = smInfo & moddata.cmBold & "     Recipients     Units" & moddata.smFeed
                ' Each of these five rows carries 1 Unit. That gives a total of 5 and makes each
                ' share 1/5, which is the case worked in the percentage paragraph below.
                smInfo = smInfo & moddata.cmBlue & "     001                   1" & moddata.smFeed
                smInfo = smInfo & moddata.cmBlue & "     002                   1" & moddata.smFeed
                smInfo = smInfo & moddata.cmBlue & "     003                   1" & moddata.smFeed
                smInfo = smInfo & moddata.cmBlue & "     004                   1" & moddata.smFeed
                smInfo = smInfo & moddata.cmBlue & "     005                   1" & moddata.smFeed

                smInfo = smInfo & moddata.smFeed
                ' The parenthetical names other possible Method Names for the same idea, following
                ' the earlier advice that a name can describe its Method.
                smInfo = smInfo & "If SQUAREFEET (or SQ or AREA ...) was a Method, Units might consist of square feet occupied by each Recipient which probably represent departments:" & moddata.smFeed
                smInfo = smInfo & moddata.cmBold & "     Recipients     Units" & moddata.smFeed
                ' By the total-then-percentage rule given below, if these three were the only rows
                ' they would total 1,200 + 800 + 985 = 2,985 Units. That gives 001 about 40.20%,
                ' 002 about 26.80% and 003 about 33.00%, which add up to 100.00%.
                smInfo = smInfo & moddata.cmBlue & "     001                1,200" & moddata.smFeed
                smInfo = smInfo & moddata.cmBlue & "     002                   800" & moddata.smFeed
                smInfo = smInfo & moddata.cmBlue & "     003                   985" & moddata.smFeed
                ' This trailing line has no cmBlue, unlike the rows above it, and it keeps the
                ' five-space indent.
                smInfo = smInfo & "     and so on ..." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' This short sentence separates what the user enters from what the system then
                ' derives.
                smInfo = smInfo & "You enter Recipients and their Units." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' Worked example behind the text below: five Recipients of 1 Unit give 1/5 =
                ' 20.00% each. Six give 1/6 = 16.67% each. Five of those total 83.35%, so the last
                ' Recipient gets 16.65% and the total stays at 100.00%.
                smInfo = smInfo & "The system derives a total of all Units and calculates a percentage for each Recipient." & moddata.smFeed
                ' modAmoType closes the sentence here, followed by a period, so a value ending in
                ' a period would show two of them.
                smInfo = smInfo & "     Each Recipient then receives their percentage of monthly " & ModCustomer.modAmoType & "." & moddata.smFeed
                smInfo = smInfo & "     For the five Recipients allocating EVENLY:" & moddata.smFeed
                smInfo = smInfo & "        Total Units is five (5)." & moddata.smFeed
                smInfo = smInfo & "        Each Recipient is allocated 1/5, which is 20%." & moddata.smFeed
                ' The added-Recipient case shows that percentages are worked out again from the
                ' new total, not kept from the old one.
                smInfo = smInfo & "        If a Recipient were added in the future," & moddata.smFeed
                smInfo = smInfo & "           Total Units become six (6)." & moddata.smFeed
                smInfo = smInfo & "           Each then receives 1/6, which is 16.67%." & moddata.smFeed
                smInfo = smInfo & "             (the last Recipient's portion is 16.65 in order for total percentage to equal 100.00%)" & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' Any measure listed here becomes Units in the same way. Only its relative size
                ' between Recipients matters to the resulting percentages.
                smInfo = smInfo & "Units can represent various methodologies:" & moddata.smFeed
                smInfo = smInfo & "     - Employees per office" & moddata.smFeed
                smInfo = smInfo & "     - Computer terminals" & moddata.smFeed
                ' Percentages are entered multiplied by 100 so they can be Units like any other
                ' count. For example, 12.5% is entered as 1250.
                smInfo = smInfo & "     - Your assigned percentages (enter as Percent X 100)" & moddata.smFeed
                ' Branch revenue and division assets are amounts, not counts, so Units can be
                ' large figures with thousands separators, as in the square-feet table.
                smInfo = smInfo & "     - Branch revenue" & moddata.smFeed
                smInfo = smInfo & "     - Division assets" & moddata.smFeed
                smInfo = smInfo & "     - Anything else that can be expressed as a number." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed
                ' There is no limit on Methods or Recipients to document here. The text makes no
                ' promise about a maximum.
                smInfo = smInfo & "The system supports a virtually unlimited number of Methods and Recipients, although it's not unusual for a client to use only one Method." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' These are the same bold and size-12 markers as before heading 1, set ahead of
                ' heading 2 with no feed.
                smInfo = smInfo & moddata.cmBold & moddata.cmFont12
                smInfo = smInfo & "2) Allocating a record" & moddata.smFeed

                ' This is the whole user action for allocating a record: edit the account, and put
                ' a Method Name in place of the part Recipients will fill.
                smInfo = smInfo & "To allocate, modify the general ledger account number.  Substitute that portion which is to be replaced by Recipients with a Method Name." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                smInfo = smInfo & "For example:" & moddata.smFeed

                ' The example splits the seven-character account 8555001 into base 8555 and cost
                ' center 001. The lines below depend on that split.
                smInfo = smInfo & "Assume Debit account number 8555001 is a direct expense in a record where" & moddata.smFeed
                smInfo = smInfo & "     001 is the cost center" & moddata.smFeed
                smInfo = smInfo & "     8555 is the account's base number." & moddata.smFeed

                smInfo = smInfo & "You've created Method Name ""EVENLY""." & moddata.smFeed

                smInfo = smInfo & "     To allocate the record," & moddata.smFeed
                ' Swapping three characters for six makes the account ten characters long: 8555
                ' followed by EVENLY.
                smInfo = smInfo & "        Replace cost center ""001"" with ""EVENLY""" & moddata.smFeed
                smInfo = smInfo & "        8555EVENLY would be the record's new account number." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' "Multiple" here means one transaction for each Recipient of the Method named in
                ' the account.
                smInfo = smInfo & "During the allocation process, multiple general ledger posting transactions will be created." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' With the five EVENLY Recipients from the earlier table, joining the base to each
                ' one gives 8555001 through 8555005.
                smInfo = smInfo & "Each new transaction will contain base number 8555 followed by a Recipient found within Method Name EVENLY." & moddata.smFeed
                ' This sentence and the 8555EVENLY example depend on each other. Changing the
                ' account or Method name in one means changing the other.
                smInfo = smInfo & "     Each Recipient will replace EVENLY beginning at the position where EVENLY is found which, in this example, is at the end of base number 8555." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' Worked case: at 20% each for five Recipients, a record with a monthly amount of
                ' 100.00 gives five transactions of 20.00.
                smInfo = smInfo & "     Each new transaction will contain a posting amount equal to the Recipient's percentage of that record's monthly " & ModCustomer.modAmoType & "." & moddata.smFeed
                ' The parenthetical qualifies the sentence above. Amounts are summed by account
                ' before they are split, not one record at a time.
                smInfo = smInfo & "        (actually, the system allocates Trial Balance account summaries to minimize the number of transactions created)" & moddata.smFeed

                smInfo = smInfo & moddata.smFeed
                ' Many records can share one allocating account. Their amounts are then handled
                ' together, as the summary note above describes.
                smInfo = smInfo & "Other records can be assigned account number 8555EVENLY." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed
                smInfo = smInfo & "Other general ledger numbers can also use ""EVENLY"":" & moddata.smFeed
                ' The same Method on a different base: with the five Recipients above, 7622EVENLY
                ' would become 7622001 through 7622005.
                smInfo = smInfo & "    7622EVENLY." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' The link from a record to a Method is only the name inside its account, so
                ' editing the Method changes the result for every record that carries it.
                smInfo = smInfo & "If Recipients and or Units for Method EVENLY should change, all " & ModCustomer.modAmoType & " records using EVENLY are automatically affected." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                smInfo = smInfo & "If you had another Method named REVENUE:" & moddata.smFeed
                smInfo = smInfo & "    its Recipients and Units could be assigned to other " & ModCustomer.modAmoType & " records using the same base number:" & moddata.smFeed
                ' One base number can carry different Methods on different records. The Method in
                ' the account decides which Recipients and Units apply.
                smInfo = smInfo & "       8555REVENUE." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' Same two-marker setup as the earlier section headings, this time for heading 3.
                smInfo = smInfo & moddata.cmBold & moddata.cmFont12
                smInfo = smInfo & "3) Your chart of accounts" & moddata.smFeed

                ' The three conditions listed below are the layouts that rules A and B, and the
                ' EMP table, then show.
                smInfo = smInfo & "The Where.  How the system handles allocating your chart of accounts if" & moddata.smFeed
                smInfo = smInfo & "     You don't use branch or cost centers." & moddata.smFeed
                smInfo = smInfo & "     Your cost center is in the middle or the beginning of the general ledger number." & moddata.smFeed
                smInfo = smInfo & "     You use a combination of cost centers and divisions, etc." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed
                smInfo = smInfo & "The answer is, it doesn't matter.  Recipients will:" & moddata.smFeed
                ' Rule A covers the table rows where EMP sits at the end, in the middle or at the
                ' start. Rule B covers the row where EMP is the whole account.
                smInfo = smInfo & "     A) Be inserted anywhere within a general ledger Debit or Credit account number where a Method Name is found." & moddata.smFeed
                smInfo = smInfo & "     B) Replace the Method Name entirely if the record's Debit or Credit account contains only a Method Name." & moddata.smFeed
                ' Under rule B the Recipient becomes the entire output account, as the EMP row
                ' with 8800001 shows.
                smInfo = smInfo & "        (in which case, each Recipient must be an entire account number)" & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' Each row shows a record account, a Recipient value and the output account. They
                ' must stay consistent with one another: for example, 88EMP88 with 22-440 gives
                ' 8822-44088, because the Recipient takes the place of EMP.
                smInfo = smInfo & "Perhaps this table will help.  Assume a Method exists." & moddata.smFeed
                ' EMP is the Method used in every row of the table below, so the first column
                ' always contains it.
                smInfo = smInfo & "     EMP = Method Name, for Employee count." & moddata.smFeed
                ' The table follows directly, with no blank line.
                smInfo = smInfo & "The following will occur for entries such as these:" & moddata.smFeed
                ' The column headings are lined up with the rows below using literal spaces, and
                ' ModCustomer.modAmoType varies in length. Long values push the first heading to
                ' the right.
                smInfo = smInfo & moddata.cmBold & "   " & ModCustomer.modAmoType & "                 Method EMP" & moddata.smFeed
                ' This second heading row uses single-word column names, so only the spacing
                ' separates them.
                smInfo = smInfo & moddata.cmBold & "   RecordDebitAccount     RecipientValue     AllocatedOutput" & moddata.smFeed
                ' Trace: in 8888EMP, Recipient 001 takes the place of EMP at the end, giving
                ' 8888001.
                smInfo = smInfo & moddata.cmBlue & "   8888EMP                         001                      8888001 (cost center at the end)" & moddata.smFeed
                smInfo = smInfo & moddata.cmBlue & "   88EMP88                         22-440                  8822-44088 (division-department embedded)" & moddata.smFeed
                ' Trace: in EMP-8800, Recipient 99 takes the place of EMP at the start, giving
                ' 99-8800. The dash stays because it is not part of the Method Name.
                smInfo = smInfo & moddata.cmBlue & "   EMP-8800                        99                        99-8800 (revenue center at the beginning)" & moddata.smFeed
                ' Trace: the account is EMP alone, so the Recipient 8800001 becomes the whole
                ' output. This is rule B above.
                smInfo = smInfo & moddata.cmBlue & "   EMP                                8800001                8800001 (replace entirely)" & moddata.smFeed
                smInfo = smInfo & moddata.cmBlue & "   EMP8800                         77*999                  7788000999 (asterick means wrap two values)" & moddata.smFeed
                ' This blank line ends the table before the Tip.
                smInfo = smInfo & moddata.smFeed

                smInfo = smInfo & "Tip:  If your general ledger chart of accounts contains cost centers, branch numbers, etc. then," & moddata.smFeed
                ' With three-character cost centers such as 001, a three-character name like EMP
                ' keeps the account length unchanged: 8888001 becomes 8888EMP.
                smInfo = smInfo & "        it might be best to use Method Names having the same length (number of characters) as your cost center." & moddata.smFeed
                smInfo = smInfo & "        Doing so makes it simpler because all that need be remembered is to replace the general ledger cost center with the Method Name.  Reports look tidier, too." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed
                ' This is the last section heading in A01, built with the same marker pair as the
                ' others.
                smInfo = smInfo & moddata.cmBold & moddata.cmFont12
                smInfo = smInfo & "4) When allocation occurs" & moddata.smFeed

                ' The return of SR is appended between the heading and the blank line. It sits in
                ' the same place under the A02 and A20 headings.
                smInfo = smInfo & SR()

                smInfo = smInfo & moddata.smFeed

                ' The four steps below describe two Journal Vouchers: the first holds the original
                ' amounts, and the second adds the allocation results.
                smInfo = smInfo & "The allocation process occurs during the Journal Voucher phase." & moddata.smFeed
                smInfo = smInfo & "     1) The system creates a Journal Voucher of posting Amounts." & moddata.smFeed
                smInfo = smInfo & moddata.smFeed
                smInfo = smInfo & "     2) These Amounts are then allocated.  A report is provided as an audit support of the allocation process." & moddata.smFeed
                smInfo = smInfo & moddata.smFeed
                smInfo = smInfo & "     3) A second Journal Voucher is then created which contains additional transactions reflecting allocation results." & moddata.smFeed
                smInfo = smInfo & moddata.smFeed
                ' After this line and one blank line, A01 either ends or takes the A02 text,
                ' depending on moddata.smAPPU.
                smInfo = smInfo & "     4) The second Journal Voucher lists all transactions which are to be posted to the general ledger." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' For these application codes only, the History/Archive topic is appended after
                ' the overview. Other values of moddata.smAPPU end the overview at the Journal
                ' Voucher steps.
                Select Case moddata.smAPPU

                    ' smAPPU is compared with these four exact codes. Any other value, including
                    ' "", skips the append.
                    Case "PPQ", "DEQ", "FXQ", "ACR"

                        ' The returned A02 text is appended to this overview, not substituted for
                        ' it.
                        smInfo = smInfo & PfunModDoc("A02")

                End Select


            ' A02 is a topic in its own right. It is also appended at the end of A03 and, for the
            ' codes listed above, at the end of A01. It has no conditions.
            Case "A02"

                smInfo = smInfo & moddata.cmBold & moddata.cmFont12
                ' Because A02 is appended to other topics, this heading is what separates it from
                ' the text of the topic it follows.
                smInfo = smInfo & "History/Archive files" & moddata.smFeed

                smInfo = smInfo & SR()

                smInfo = smInfo & moddata.smFeed

                ' This is the general rule, that current Methods are used. The red Exception below
                ' states the one case where older Methods are used.
                smInfo = smInfo & "The allocation process uses current Method Names and their Recipients and Units." & moddata.smFeed
                ' The bold and red markers are appended with no text of their own. The Exception
                ' line that follows carries them, with cmSplit between the label and the rest of
                ' the sentence.
                smInfo = smInfo & moddata.cmBold & moddata.cmRed
                ' All three conditions on this line and the next two have to hold for the
                ' exception to apply, as the AND on each continuation line shows.
                smInfo = smInfo & "     Exception:  " & moddata.cmSplit & "If you have our History/Archiving module" & moddata.smFeed
                smInfo = smInfo & "          AND you request a Journal Voucher with Allocations" & moddata.smFeed
                smInfo = smInfo & "          AND you request it to be created from a History File." & moddata.smFeed
                smInfo = smInfo & moddata.smFeed
                ' In the exception case, Methods come from the History File rather than the
                ' current settings, so later edits do not change a past posting.
                smInfo = smInfo & "     In such a case, Allocation Method Names, Recipients and Units will consist of those in use at the time the History File was created." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed
                ' This gives the purpose of the exception: the allocation matches what was posted
                ' as of the History date.
                smInfo = smInfo & "     This is done in order to provide the underlying support for the general ledger posting that took place as of the History date." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' Worked case from the text: a Monthly Posting run for a month several months back
                ' still uses current Methods, because the records come from the current Master
                ' File.
                smInfo = smInfo & "     When a History file is created during Monthly Posting, the current Master File and current Allocation Methods are used, regardless of the Calculation Month selected (meaning, if you run a Monthly Posting as of a prior month, even several months ago, the allocation process will still use current Methods because Monthly Posting will consist of current records in the Master File)." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

            ' A03 covers the Method Name field. It adds one sentence when there are several
            ' companies and ends with the A02 History/Archive text.
            Case "A03"

                smInfo = smInfo & moddata.cmBold & moddata.cmFont12
                smInfo = smInfo & "Method Name" & moddata.smFeed

                ' The return of SAM follows the heading, as in A04, so both Method field topics
                ' share this layout.
                smInfo = smInfo & SAM()

                smInfo = smInfo & moddata.smFeed

                smInfo = smInfo & "A Name for this Method." & moddata.smFeed
                ' The italic note states a precondition: a name must be entered before Recipients
                ' and Units can be edited.
                smInfo = smInfo & moddata.cmItalic & "     (a name is required in order to edit Recipients and Units)" & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' The help says matching is case-insensitive and can match anywhere in the account
                ' number. The SQ/Square warning below depends on this.
                smInfo = smInfo & "Name can be alphanumeric, upper/lower case (not case sensitive)." & moddata.smFeed
                ' No spaces is what lets a name sit inside an account number as one unbroken run
                ' of characters.
                smInfo = smInfo & "Characters must be contiguous (no spaces)." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed
                smInfo = smInfo & moddata.cmBold & "Alpha Name" & moddata.smFeed
                ' Worked case: Name Emp would match accounts such as 7500EMP or 88emp88, because
                ' case is ignored and position does not matter.
                smInfo = smInfo & "     Name: Emp" & moddata.smFeed
                smInfo = smInfo & "will Allocate a record if either or both the General Ledger to Debit or General Ledger to Credit account number contains:" & moddata.smFeed
                smInfo = smInfo & "     Emp, emp, EMP, emP ...." & moddata.smFeed
                smInfo = smInfo & "     anywhere within the account number." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed
                smInfo = smInfo & moddata.cmBold & "Numeric Name" & moddata.smFeed
                ' A numeric name is matched the same way as an alpha name, which is why the Tip
                ' below warns about it.
                smInfo = smInfo & "Name can be numeric, perhaps a null Recipient." & moddata.smFeed
                smInfo = smInfo & "     Name: 9999" & moddata.smFeed
                smInfo = smInfo & "     Name: 000-00" & moddata.smFeed

                smInfo = smInfo & moddata.smFeed
                ' cmSplit sits on both sides of the bold word, bracketing "anywhere " inside the
                ' sentence. Worked case: a name of 999 would also be found in an account such as
                ' 8999001.
                smInfo = smInfo & "Tip:  Be careful when using numbers as a Method Name because a record will be allocated if Name is found " & moddata.cmSplit & moddata.cmBold & "anywhere " & moddata.cmSplit & " within the record's Debit or Credit account number." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' The SQ and Square pair shows the clash: every account containing Square also
                ' contains SQ.
                smInfo = smInfo & "Avoid using the same combination of characters." & moddata.smFeed
                smInfo = smInfo & "     SQ" & moddata.smFeed
                smInfo = smInfo & "     Square" & moddata.smFeed
                ' The rule in the text is that a shorter Name contained in a longer one is found
                ' in both. In that case the shorter Method is applied to records that were meant
                ' for the longer one.
                smInfo = smInfo & "     If the above were two Method Names, Method SQ would be used for both SQ and Square." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' Renaming keeps the Recipients and Units, but account numbers in records still
                ' hold whatever name they held before.
                smInfo = smInfo & "If the Name of a Method is changed, the system will link its Recipients and Units to the new Name.  Account numbers in " & ModCustomer.modAmoType & " records, however, are not changed." & moddata.smFeed

                ' The sentence about sharing Methods is shown only when more than one Company/File
                ' exists.
                If ModCustomer.imCompanyCount > 1 Then
                    ' This blank line is added only together with the sentence, so a
                    ' single-company setup gets no extra gap.
                    smInfo = smInfo & moddata.smFeed
                    smInfo = smInfo & "All Methods are available to all Company/Files." & moddata.smFeed
                End If


                smInfo = smInfo & moddata.smFeed

                ' This bold sub-heading leads into the paragraph that hands over to the A02 text
                ' at the end of this Case.
                smInfo = smInfo & moddata.cmBold & "Recipients and Units" & moddata.smFeed
                ' The parenthetical "subject to the following about Histories" refers to the A02
                ' text appended right after this paragraph.
                smInfo = smInfo & "Recipients and their Units can be added, deleted and edited at will.  Changes will be reflected the next time allocation occurs (subject to the following about Histories)." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed
                ' A03 ends with the same History/Archive text that the overview appends for some
                ' application codes. Both places depend on the A02 wording.
                smInfo = smInfo & PfunModDoc("A02")

            ' A04 covers the Method Description field. It has no conditions and no nested topics.
            Case "A04"

                smInfo = smInfo & moddata.cmBold & moddata.cmFont12
                smInfo = smInfo & "Method Description" & moddata.smFeed

                ' SAM is called here in the same place as in A03, right after the heading.
                smInfo = smInfo & SAM()

                smInfo = smInfo & moddata.smFeed

                smInfo = smInfo & "A meaningful description of this Method." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                smInfo = smInfo & "Descriptions are displayed on the:" & moddata.smFeed
                ' smdot is the bullet, after two spaces. The two bullet lines share this form.
                smInfo = smInfo & "  " & moddata.smdot & " Allocation Methods listing screen" & moddata.smFeed
                smInfo = smInfo & "  " & moddata.smdot & " Allocation Report" & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' The Description is free text. Its usual content is the kind of Units, as the two
                ' examples below show.
                smInfo = smInfo & "Description normally identifies the type of Units comprising the Method." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                smInfo = smInfo & "Examples:" & moddata.smFeed
                smInfo = smInfo & "     Allocate by Employee Count" & moddata.smFeed
                smInfo = smInfo & "      or" & moddata.smFeed
                smInfo = smInfo & "     All Recipients use the same percentage." & moddata.smFeed

                ' A04 ends with a blank line and then reaches the final empty check, which it
                ' always passes because the heading is non-empty.
                smInfo = smInfo & moddata.smFeed

            ' A20 explains the Yes/No choice to expand allocation records. It works through one
            ' record in full and then appends the A21 filter text.
            Case "A20"

                smInfo = smInfo & moddata.cmBold & moddata.cmFont12
                smInfo = smInfo & "Expand Allocation Records" & moddata.smFeed

                ' SR follows the heading, as in A01 section 4 and A02.
                smInfo = smInfo & SR()

                smInfo = smInfo & moddata.smFeed

                ' modAmoType is used here, while the next sentence names the monthly field through
                ' moddata.saFName(24).
                smInfo = smInfo & "If monthly " & ModCustomer.modAmoType & " is being allocated, general ledger account numbers as they exist may not suit your objective." & moddata.smFeed
                ' moddata.saFName(24) supplies the name of the monthly field shown to the user.
                ' The worked example below treats it as the monthly figure: 2,400.00 over 12
                ' months gives 200.00.
                smInfo = smInfo & "     To indicate allocation, a record's General Ledger to Debit or Credit account number will contain an Allocation Method which determines how " & moddata.saFName(24) & " is to be distributed to different general ledger accounts.  During the allocation process, multiple account numbers are 'created' by replacing Method with all Recipients belonging to the Method." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' The No path is short: records stay as they are and nothing below applies.
                smInfo = smInfo & "To work with record account numbers as they exist:" & moddata.smFeed
                smInfo = smInfo & "     Select 'No' (records will remain unchanged)." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' The Yes path is the subject of everything below the optional History tip.
                smInfo = smInfo & "To work with records as if multiple general ledger account numbers existed for each allocating record:" & moddata.smFeed
                smInfo = smInfo & "     Select 'Yes' and view the following discussion." & moddata.smFeed

                ' The History tip is shown only when moddata.bmCreateHistory is set.
                If moddata.bmCreateHistory Then

                    smInfo = smInfo & moddata.smFeed

                    ' This tip repeats, for this screen, the History File rule set out in A02.
                    smInfo = smInfo & "Tip:  If records are coming from a History File, the Allocation Methods discussed below will be 'as of' the History File creation date." & moddata.smFeed

                End If

                smInfo = smInfo & moddata.smFeed

                ' This bold label starts the worked example, which runs to the filter heading.
                smInfo = smInfo & moddata.cmBold & "Selection = Yes" & moddata.smFeed

                smInfo = smInfo & "The following illustrates what happens when 'Yes' is selected:" & moddata.smFeed

                smInfo = smInfo & "Assume a record exists with" & moddata.smFeed
                ' The field indexes 4, 9, 10, 19, 24 and 26 used through A20 to A21 decide which
                ' field names appear in the example. The numbers in the sentences assume index 4
                ' is the total amount and index 24 the monthly amount.
                smInfo = smInfo & "     " & moddata.saFName(4) & " = 2,400.00" & moddata.smFeed
                ' Term links the two amounts: 2,400.00 over 12 months is 200.00, the figure on the
                ' next line.
                smInfo = smInfo & "     Term = 12 months." & moddata.smFeed
                smInfo = smInfo & "     " & moddata.saFName(24) & " equals 200.00." & moddata.smFeed
                ' The Debit account 7500-EMP puts the Method after the dash, so the Recipients
                ' take its place there.
                smInfo = smInfo & "     " & moddata.saFName(9) & " to Debit is: 7500-EMP" & moddata.smFeed
                smInfo = smInfo & "        where EMP is an Allocation Method." & moddata.smFeed
                smInfo = smInfo & "     Method EMP allocates to four Recipients: 001, 002, 003 and 004." & moddata.smFeed
                ' Four Recipients with equal Units give 1/4 = 25% each. That is the percentage
                ' used for every expanded record below.
                smInfo = smInfo & "     Each EMP Recipient receives an equal percentage, 25%." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                smInfo = smInfo & "If 'Yes' is selected, the system will:" & moddata.smFeed
                ' Only fields named by saFName(9) are mentioned as searched here. The Credit
                ' account is handled in the paragraph near the end of this Case.
                smInfo = smInfo & "  Scan all records, searching " & moddata.saFName(9) & " accounts for valid Allocation Methods." & moddata.smFeed
                smInfo = smInfo & "  Upon finding the above record, the system will:" & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' Remove, then expand: the original record is dropped and its Recipient records
                ' take its place.
                smInfo = smInfo & "    1) Remove the original record." & moddata.smFeed
                smInfo = smInfo & "    2) Expand total records:" & moddata.smFeed
                ' With one Method of four Recipients, one record becomes four. The parenthetical
                ' limits this to memory.
                smInfo = smInfo & "        Four (4) Recipient records will be added (remove and expand is done in memory only - the Master File on disk is not changed)." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                smInfo = smInfo & moddata.cmBold & "Expanded records" & moddata.smFeed
                ' Only the monthly amount, the account and monetary fields change. Every other
                ' field is copied from the replaced record.
                smInfo = smInfo & "    Field values in expanded records will be identical to the record they replace, except:" & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' Worked numbers: the monthly 200.00 split four ways at 25% gives 50.00 per
                ' Recipient.
                smInfo = smInfo & "        " & moddata.saFName(24) & " will be equal to a Recipient's allocation percentage, which for all of these is 200.00 X 25% = 50.00" & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' The account example changes only the part after the dash: EMP becomes each
                ' Recipient in turn.
                smInfo = smInfo & "        " & moddata.saFName(9) & "will contain each Recipient:" & moddata.smFeed
                ' The four expanded Debit accounts are 7500-001, 7500-002, 7500-003 and 7500-004.
                smInfo = smInfo & "           The first will contain: 7500-001." & moddata.smFeed
                smInfo = smInfo & "           The second: 7500-002 and so forth." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' The field from saFName(4) is named twice in one sentence, once as the field that
                ' changes and once as the source amount.
                smInfo = smInfo & "        " & moddata.saFName(4) & " field will be similarly changed.  Each expanded record will contain its percentage of the replaced record's " & moddata.saFName(4) & ":" & moddata.smFeed

                ' The total 2,400.00 at 25% gives 600.00 per expanded record. The four records add
                ' back to 2,400.00.
                smInfo = smInfo & "           For 7500-001, " & moddata.saFName(4) & " will be 2,400.00 X 25% = 600.00." & moddata.smFeed
                smInfo = smInfo & "           The second, " & moddata.saFName(4) & " will also be 600.00 and so forth." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' saFName(19) is named as one more monetary field that is split, but only when it
                ' holds a value.
                smInfo = smInfo & "    All monetary fields will be acted upon in the same manner as " & moddata.saFName(4) & ", including " & moddata.saFName(19) & " if a value exists." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' The end state: the four records look as if they had been entered one by one,
                ' with amounts that add up to the originals.
                smInfo = smInfo & "    In effect, it will be as if four individual records had originally been created." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' saFName(10) is used where the second account is named, the one the next sentence
                ' calls the Credit account.
                smInfo = smInfo & "If the replaced record also had an Allocation Method in its " & moddata.saFName(10) & " account:" & moddata.smFeed
                ' Debit expansion and Credit expansion multiply: 4 Debit Recipients, each expanded
                ' by 4 Credit Recipients, give 4 x 4 = 16 records.
                smInfo = smInfo & "     Each of the four expanded records would be expanded in the same manner using the Credit account and its Method.  If the Method happened to be 'EMP', the above four (4) newly expanded records would be replaced by sixteen (16) records." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' This bold heading is the last line before the A21 paragraph, which supplies the
                ' text under it.
                smInfo = smInfo & moddata.cmBold & "Report Option Filters:" & moddata.smFeed

                ' The filter text is appended, and then A20 returns at once, without the final
                ' empty-text check.
                smInfo = smInfo & PfunModDoc("A21")

                ' smInfo cannot be empty here, so returning early gives the same result the final
                ' check would.
                Return smInfo

            ' A21 is reached on its own or from the end of A20. Either way its first paragraph is
            ' the general rule that filters come after expansion.
            Case "A21"

                ' This assignment drops anything already in smInfo, including the header added
                ' when imDocLoop was 1. A21 text always starts with this paragraph.
                smInfo = "In most instances, field Filters are applied after the file has been expanded.  This allows Filters to select General Ledger Debit and Credit cost centers and account numbers because expanding the file replaces Allocation Methods with Recipients." & moddata.smFeed

                ' These markers are appended alone, ahead of the Exception line, in the same
                ' pattern as A02.
                smInfo = smInfo & moddata.cmBold & moddata.cmRed
                ' The Exception line gets its bold and red markers from the line above, and its
                ' zero-value example names the field from moddata.saFName(26).
                smInfo = smInfo & "     Exception: " & moddata.cmSplit & "If Report Option Calculation dates are for multiple months AND the option to display future " & ModCustomer.modAmoType & " on a month to month basis is chosen, Filters are applied BEFORE expanding the file in order to Filter calculated field results, such as exclude records having a zero " & moddata.saFName(26) & " at the end of the date period." & moddata.smFeed

                ' This single blank line is the last text of A21 before the direct return.
                smInfo = smInfo & moddata.smFeed

                ' A21 returns directly, like A20.
                Return smInfo

            ' A30 trace by mode. "U": general ledger column, Backdate, "to format for uploading",
            ' Description section, upload lines. "A": Allocation Method and Override columns,
            ' allocation steps, recap line, second-level tip, Methods section. "AU": general
            ' ledger column with Method lines and link, Backdate, three amount lines, Description,
            ' allocation steps, upload lines, Methods section. "": Allocation Method column and
            ' recap line only.
            Case "A30"

                ' The heading suffix depends on ModCustomer.smSSWhich. A31, A32 and A33 set it to
                ' "A", "U" or "AU" before requesting this topic.
                Dim smSSWhich1 As String = ""

                ' These are exact comparisons. Any other value, including "", leaves smSSWhich1
                ' empty, and the heading then reads "Importing a file" with no purpose.
                If ModCustomer.smSSWhich = "A" Then
                    ' Each suffix starts with a space and is placed straight after "Importing a
                    ' file " in the heading.
                    smSSWhich1 = " to Allocate, including a file already formatted for uploading to a general ledger system"
                ElseIf ModCustomer.smSSWhich = "U" Then
                    ' Upload-only wording. It gives no purpose about allocating.
                    smSSWhich1 = " to Format for uploading to a general ledger system"
                ElseIf ModCustomer.smSSWhich = "AU" Then
                    ' The combined wording joins the two purposes, to allocate and to format.
                    smSSWhich1 = " to Allocate and Format for uploading to a general ledger system"
                End If

                ' This assignment starts A30 fresh and drops any header added when imDocLoop was
                ' 1.
                smInfo = moddata.cmFont12 & moddata.cmBold & moddata.cmGreen & "Importing a file " & smSSWhich1 & moddata.smFeed
                ' The small italic note sits right under the green heading. It has its own feed,
                ' so it stands alone on its line.
                smInfo = smInfo & moddata.cmItalic & moddata.cmFont08 & "(System Menu screen selection)" & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                smInfo = smInfo & moddata.cmBold & moddata.cmFont12 & "Importing" & moddata.smFeed
                ' The two methods that follow are Paste and Read. Each starts with a bold label.
                smInfo = smInfo & "Perform one of the following to import and view column data:" & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' The bold label and the instruction share one line, with cmSplit placed between
                ' them.
                smInfo = smInfo & moddata.cmBold & "Paste: " & moddata.cmSplit & "Highlight/copy data in a spreadsheet.  Then" & moddata.smFeed
                smInfo = smInfo & "     click Paste Records F2." & moddata.smFeed
                smInfo = smInfo & moddata.cmItalic & moddata.cmFont08
                ' The italic small markers are appended alone just before this line, as the
                ' separate statement above shows.
                smInfo = smInfo & "    (copy and paste data at any time, as often as needed)" & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' Two cmSplit markers divide this line into three parts: the bold label, the plain
                ' phrase, and the small italic list of formats.
                smInfo = smInfo & moddata.cmBold & "Read: " & moddata.cmSplit & "Spreadsheet and other disk files, " & moddata.cmSplit & moddata.cmFont08 & moddata.cmItalic & "(Excel, Tab-Delimited and CSV)" & moddata.smFeed
                ' This line has no smFeed, so the italic small note on the next line continues the
                ' same line as "click File, then select".
                smInfo = smInfo & "   click File, then select " & moddata.cmSplit & moddata.cmItalic & moddata.cmFont08
                ' The feed here ends the line begun on the previous statement. The note points to
                ' the Chaining text, which is appended at the end of this Case.
                smInfo = smInfo & "(to import multiple files simultaneously, scroll down to Chaining)" & moddata.smFeed

                ' Open and Previously opened are the two choices under File.
                smInfo = smInfo & "     Open: Browse directories for a file or" & moddata.smFeed

                smInfo = smInfo & "     Previously opened: Select from a list of previously opened files." & moddata.smFeed

                ' The multiple-sheets option applies to both ways of choosing a file, and combines
                ' the sheets into one imported file.
                smInfo = smInfo & moddata.cmItalic & moddata.cmFont08 & "     File, select if multiple sheets: For either of the above, choosing the multiple sheets option will request which sheet(s) or dataset(s) should be imported if multiples exist.  For instance, Sheet1 and Sheet2 and Sheet3 in the same spreadsheet file can be imported simultaneously as one combined file." & moddata.smFeed

                ' The header-row rule is the same one A35 relies on when it describes Chain file
                ' row numbering.
                smInfo = smInfo & moddata.cmItalic & moddata.cmFont08 & "     The first row of a spreadsheet file is imported as column headers." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                smInfo = smInfo & moddata.cmFont12 & moddata.cmBold & "Columns" & moddata.smFeed

                ' Column Letters map imported columns to the values the process needs. The
                ' sections below describe one Column Letter each.
                smInfo = smInfo & "After importing data, set Column Letters to instruct this system which columns in the imported data contain the required values." & moddata.smFeed


                ' This note separates the new output file from the imported data, which is left
                ' unchanged.
                smInfo = smInfo & moddata.cmFont08 & moddata.cmItalic & "   (the following references to changing values apply stricty to a new file that will be created.  No changes will occur to data values in the imported file.)" & moddata.smFeed

                smInfo = smInfo & moddata.smFeed


                ' InStr is true for both "U" and "AU", so the general ledger column text covers
                ' both upload modes. The Else branch covers "A" and any other value, including "".
                If InStr(ModCustomer.smSSWhich, "U") > 0 Then

                    ' Reached for "U" and "AU". This heading takes the place of the Allocation
                    ' Method heading used in the Else branch.
                    smInfo = smInfo & moddata.cmBold & "General ledger number Column Letter" & moddata.smFeed

                    smInfo = smInfo & "Cell values in this column should contain:" & moddata.smFeed

                    ' For "U" this is the only content line in the section, because the Method
                    ' lines that follow need "A" as well.
                    smInfo = smInfo & "- A general ledger account number" & moddata.smFeed

                    ' Nested inside the "U" test, this text appears only for "AU": upload plus
                    ' allocation.
                    If InStr(ModCustomer.smSSWhich, "A") > 0 Then

                        ' The two Method forms match rules B and A in the A01 overview: the Method
                        ' alone, or the Method inside the account.
                        smInfo = smInfo & "- Method only, when Recipients are entire account numbers." & moddata.smFeed
                        smInfo = smInfo & "     A Column may contain different Methods." & moddata.smFeed

                        smInfo = smInfo & "- An account number containing a Method which is located in the position of the account number where Recipients are to be inserted." & moddata.smFeed
                        ' The parenthetical ties this to the cost-center example used in A01 and
                        ' A90.
                        smInfo = smInfo & "   (Typically, the Cost Center portion of an account number is replaced with a Method)" & moddata.smFeed

                        smInfo = smInfo & moddata.smFeed

                        ' The link text begins with the overview topic code "A01". The same link
                        ' and note are repeated in the Methods section below for the "A" and "AU"
                        ' modes.
                        smInfo = smInfo & "For more information about Methods, click " & moddata.cmSplit & moddata.cmLink & "A01Allocating" & moddata.smFeed

                        ' The line starts with cmSplit and carries the italic and small markers
                        ' for the note.
                        smInfo = smInfo & moddata.cmSplit & moddata.cmItalic & moddata.cmFont08 & "   Note:  Allocation documentation may refer to general ledger, amortization and depreciation fields in our Prepaid Expenses, Fixed Assets, Deferred Income, Recurring Items and other data base handling software products.  Where it refers to such, merely substitute Column Letter values." & moddata.smFeed

                    End If

                Else

                    ' Reached for "A" and for any value without "U", including "". Either way the
                    ' Method column is described without a general ledger column.
                    smInfo = smInfo & moddata.cmBold & "Allocation Method Column Letter" & moddata.smFeed

                    smInfo = smInfo & "Allows any row to be allocated using any Method." & moddata.smFeed

                    smInfo = smInfo & "Cell values in this column might contain:" & moddata.smFeed
                    smInfo = smInfo & "- Method only, when Recipients represent a complete output value." & moddata.smFeed
                    smInfo = smInfo & "- A value containing a Method located in the position of the value where Recipients are to be inserted." & moddata.smFeed
                    ' The third case is the pass-through rule that the allocation steps under
                    ' Begin Processing repeat.
                    smInfo = smInfo & "- Neither of the above, signifying the row's amount is not to be allocated." & moddata.smFeed

                    smInfo = smInfo & moddata.smFeed

                    ' The Override is a single Method applied to all rows, as opposed to the
                    ' per-row Method column above.
                    smInfo = smInfo & moddata.cmBold & "Override Column Method" & moddata.smFeed
                    smInfo = smInfo & "Click the dropdown arrow to select a Method and allocate all rows using that Method." & moddata.smFeed
                    smInfo = smInfo & "An Override is applicable when:" & moddata.smFeed
                    ' The two bullet lines give the cases where an Override is needed or wanted.
                    smInfo = smInfo & "- No column contains a Method or imported data is an Amount column only." & moddata.smFeed
                    smInfo = smInfo & "- You want to override column Methods and/or allocate all rows." & moddata.smFeed
                    ' With an Override in use, the Method column either is blank or holds
                    ' Recipient values instead of Methods.
                    smInfo = smInfo & "     When used, the Method Column Letter can be:" & moddata.smFeed
                    smInfo = smInfo & "        blank, indicating no column is involved." & moddata.smFeed
                    smInfo = smInfo & "        A Column Letter wherein cells are assigned Recipient values." & moddata.smFeed

                    ' Small italic note. The "see Methods, below" points to the Methods section
                    ' added later in this Case for "A" and "AU".
                    smInfo = smInfo & moddata.cmFont08 & moddata.cmItalic & "          (Recipients are entities of some type to which amounts are allocated, such as Cost Centers, Departments, Regions or even people.  For more about Methods and Recipients, see Methods, below)" & moddata.smFeed

                End If

                smInfo = smInfo & moddata.smFeed

                ' The Backdate option is described only for modes containing "U".
                If InStr(ModCustomer.smSSWhich, "U") > 0 Then

                    ' Reached for "U" and "AU". The allocation-only help gets no Backdate section.
                    smInfo = smInfo & moddata.cmBold & "Backdate?" & moddata.smFeed
                    smInfo = smInfo & "Click circles to activate and deactivate." & moddata.smFeed
                    smInfo = smInfo & "   If No, any effective date in the upload file will be today's date." & moddata.smFeed
                    ' The Yes effect has two conditions: the option is set, and the upload format
                    ' supports an effective date.
                    smInfo = smInfo & "   If Yes, AND your upload format provides for same, the upload file effective posting date will be set to the last day of the preceding month." & moddata.smFeed

                    smInfo = smInfo & moddata.smFeed

                End If


                ' The Amount section appears in every mode, while the purpose lines under it
                ' depend on the mode.
                smInfo = smInfo & moddata.cmBold & "Amount Column Letter" & moddata.smFeed
                ' This line has a feed, so the mode-specific purpose lines each start on a line of
                ' their own.
                smInfo = smInfo & "Cell values in this column should contain an Amount" & moddata.smFeed
                ' These are exact comparisons. An unknown mode gets no purpose line, and goes
                ' straight to the negative-amount examples.
                If ModCustomer.smSSWhich = "U" Then
                    ' For "U" the Amount is only formatted, never split.
                    smInfo = smInfo & "   to format for uploading." & moddata.smFeed
                ElseIf ModCustomer.smSSWhich = "A" Then
                    smInfo = smInfo & "   to allocate." & moddata.smFeed
                    smInfo = smInfo & "   (or ignore if no Method exists)" & moddata.smFeed
                ElseIf ModCustomer.smSSWhich = "AU" Then
                    ' The "AU" branch repeats the two "A" lines and adds a third line about
                    ' formatting both kinds of amount.
                    smInfo = smInfo & "   to allocate." & moddata.smFeed
                    smInfo = smInfo & "   (or ignore if no Method exists)" & moddata.smFeed
                    smInfo = smInfo & "        Both allocated and non-allocated amounts will be formatted for uploading." & moddata.smFeed
                End If
                ' The negative forms appear in every mode, after any mode-specific purpose lines.
                smInfo = smInfo & "   Amount can be negative, evidenced as either:" & moddata.smFeed
                smInfo = smInfo & "      -1,000.00" & moddata.smFeed
                ' The two examples show a minus sign and parentheses for the same value.
                smInfo = smInfo & "      (1,000.00)" & moddata.smFeed

                ' The posting description and the @L/@U placeholders are described only for modes
                ' containing "U".
                If InStr(ModCustomer.smSSWhich, "U") > 0 Then

                    ' This blank line is added only together with the Description section, so
                    ' modes without "U" go straight to the blank line before Begin Processing.
                    smInfo = smInfo & moddata.smFeed

                    smInfo = smInfo & moddata.cmBold & "Description, a posting description" & moddata.smFeed

                    ' The Description is optional and needed only for custom upload files that
                    ' require one.
                    smInfo = smInfo & "Optional use.  Displays on Journal Voucher and is only necessary if software is creating a custom upload file requiring a description." & moddata.smFeed

                    smInfo = smInfo & moddata.smFeed

                    smInfo = smInfo & "Enter a Column Letter containing a posting description." & moddata.smFeed

                    ' Worked case from the text: a negative amount with "Monthly @L Posting" gives
                    ' "Monthly Credit Posting", and a positive amount gives "Monthly Debit
                    ' Posting".
                    smInfo = smInfo & "Or, keyin a description.  To also have the system insert Debit or Credit (if amount is negative) when each is applicable, include within your typed description:" & moddata.smFeed
                    ' @L gives lower case after a capital, as on the next lines, and @U gives all
                    ' capitals.
                    smInfo = smInfo & "        @L or @U where Debit or Credit should be placed." & moddata.smFeed
                    smInfo = smInfo & "           ""Monthly @L Posting"" produces lower case:" & moddata.smFeed
                    smInfo = smInfo & "              Monthly Debit Posting or" & moddata.smFeed
                    smInfo = smInfo & "              Monthly Credit Posting" & moddata.smFeed
                    ' The parenthetical says the surrounding words can be in either case. Only the
                    ' inserted word follows the @U rule.
                    smInfo = smInfo & "           ""Daily Transfer @U"" produces upper case (your portion can be either):" & moddata.smFeed
                    smInfo = smInfo & "              Daily Transfer DEBIT or" & moddata.smFeed
                    smInfo = smInfo & "              Daily Transfer CREDIT" & moddata.smFeed

                End If

                smInfo = smInfo & moddata.smFeed

                smInfo = smInfo & moddata.cmBold & moddata.cmFont12
                ' This heading introduces row selection and then the results for each mode.
                smInfo = smInfo & "Begin Processing" & moddata.smFeed

                ' The default is all rows. Highlighting any rows limits processing to those rows.
                smInfo = smInfo & "All rows will be processed unless one or more rows are highlighted." & moddata.smFeed
                ' Control and Shift follow the usual list-selection conventions, as described.
                smInfo = smInfo & "     To process some rows only, hold Control Key down and click rows or hold Shift Key down to click a range.  Hold both down for multiples." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' The allocation steps appear for "A" and "AU".
                If InStr(ModCustomer.smSSWhich, "A") > 0 Then
                    ' These three lines describe what allocation does to each row: more rows,
                    ' Recipients in place of the Method, and pass-through rows.
                    smInfo = smInfo & "- During allocation, multiple rows will be created, each containing an allocated (smaller) amount." & moddata.smFeed
                    smInfo = smInfo & "- Method will be replaced by Recipient." & moddata.smFeed
                    ' This matches the "Neither of the above" case given for the Method column.
                    smInfo = smInfo & "- When no Method is detected, column values will pass through as they are." & moddata.smFeed
                End If

                ' InStr returns 0 when "U" is absent, which includes "A" and "". Those modes get
                ' the recap line, and upload modes get the formatting lines instead.
                If InStr(ModCustomer.smSSWhich, "U") = 0 Then
                    ' The recap groups net Amounts by the value in the Method column.
                    smInfo = smInfo & "- A recap of net Amounts by Method Column value will be added." & moddata.smFeed
                Else
                    ' Upload modes get this line whether or not bShortFile is set. Only the lines
                    ' nested below depend on it.
                    smInfo = smInfo & "- Output results will be formatted for upload posting to the general ledger." & moddata.smFeed
                    ' The upload-format and journal-voucher lines appear only for a short file.
                    ' The consolidation lines also need ModCustomer.bmConsolidateJournal.
                    If ModCustomer.bShortFile Then
                        smInfo = smInfo & "   (we can create an upload format for virtually any general ledger system)" & moddata.smFeed
                        ' The journal voucher line appears together with the upload-format note,
                        ' both only when bShortFile is set.
                        smInfo = smInfo & "- A journal voucher in debit/credit column format will be produced which can be printed as a hard copy source document." & moddata.smFeed
                        If ModCustomer.bmConsolidateJournal Then
                            ' Consolidation combines duplicate postings to the same account
                            ' numbers, and only if the user answers Yes.
                            smInfo = smInfo & "- If duplicate postings to the same account numbers are detected:" & moddata.smFeed
                            smInfo = smInfo & "   You'll be asked if you want to consolidate those transactions." & moddata.smFeed
                            ' Answering Yes creates a second journal voucher, as in the
                            ' two-voucher steps described in A01.
                            smInfo = smInfo & "      Yes will consolidate and create a second journal voucher." & moddata.smFeed
                        End If
                    End If
                End If


                smInfo = smInfo & moddata.smFeed

                ' The export screen comes after processing in every mode, so this paragraph has no
                ' mode test.
                smInfo = smInfo & "When processing is concluded, an export screen will open.  Results" & moddata.smFeed
                smInfo = smInfo & "   1) will have been saved in a disk file, the name of which will be displayed." & moddata.smFeed
                ' This second result, the Clipboard copy, is what the "A" tip below builds on by
                ' pasting results back in.
                smInfo = smInfo & "   2) can also be copied to the Clipboard for immediate pasting elsewhere." & moddata.smFeed

                ' This is an exact match. The second-level allocation tip is shown for
                ' allocation-only mode, not for "AU".
                If ModCustomer.smSSWhich = "A" Then
                    ' A second level works because pasted results can contain Recipients that are
                    ' themselves Methods, which are then allocated again.
                    smInfo = smInfo & "      If Recipients consist of Allocation Methods, results can be pasted to this screen for a second level of allocation." & moddata.smFeed
                End If

                ' InStr finds "A" in both "A" and "AU", so both get the Methods section. For "AU"
                ' its link repeats the one in the column section.
                If InStr(ModCustomer.smSSWhich, "A") > 0 Then

                    smInfo = smInfo & moddata.smFeed

                    ' The Methods heading is bold and size 12, the same as Columns and Begin
                    ' Processing.
                    smInfo = smInfo & moddata.cmBold & moddata.cmFont12 & "Methods" & moddata.smFeed
                    ' The link text starts with the code "A01", as in the column section above.
                    smInfo = smInfo & "For more information about Methods, click " & moddata.cmSplit & moddata.cmLink & "A01Allocating" & moddata.smFeed
                    smInfo = smInfo & moddata.cmSplit & moddata.cmItalic & moddata.cmFont08 & "   Note:  Allocation documentation may refer to general ledger, amortization and depreciation fields in our Prepaid Expenses, Fixed Assets, Deferred Income, Recurring Items and other data base handling software products.  Where it refers to such, merely substitute Column Letter values." & moddata.smFeed

                End If

                ' The two feeds here, with the one before them, set a wider gap before the
                ' Chaining text appended next.
                smInfo = smInfo & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' Every import topic ends with the Chaining text, whatever the mode.
                smInfo = smInfo & PfunModDoc("A35")

            ' A31, A32 and A33 each set one mode, request A30 and clear the mode. A31 gives the
            ' allocation-only help.
            Case "A31"

                ' The A30 text shown here branches on ModCustomer.smSSWhich, so the mode is set
                ' before A30 is requested.
                ModCustomer.smSSWhich = "A"

                ' Assigning, rather than appending, replaces anything built earlier in this call,
                ' including the header.
                smInfo = PfunModDoc("A30")

                ' The mode is cleared to "" on the way out. Whatever ModCustomer.smSSWhich held
                ' before this call is not restored.
                ModCustomer.smSSWhich = ""

            ' A32 gives the upload-only help through the same wrapper steps.
            Case "A32"

                ' As in A31, the mode is set before A30 is requested. "U" selects the upload-only
                ' wording.
                ModCustomer.smSSWhich = "U"

                ' As in A31, the A30 result replaces smInfo rather than being added to it.
                smInfo = PfunModDoc("A30")

                ' The mode is cleared to "", as in A31.
                ModCustomer.smSSWhich = ""

            ' A33 gives the combined allocate-and-upload help.
            Case "A33"

                ' "AU" turns on both the allocation branches and the upload branches in A30.
                ModCustomer.smSSWhich = "AU"

                ' The A30 text requested here is the longest of the three modes, because both "A"
                ' and "U" tests pass.
                smInfo = PfunModDoc("A30")

                ' The mode is cleared to "", as in A31.
                ModCustomer.smSSWhich = ""

            ' A35 explains Chain files. It is requested at the end of every A30 and can also be
            ' requested on its own.
            Case "A35"

                ' This assignment starts the Chaining text fresh and drops any header added when
                ' imDocLoop was 1.
                smInfo = moddata.cmBold & moddata.cmfont14 & moddata.cmGreen & "Chaining Import Files" & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' This paragraph defines "sheet", the term used in Column B further down.
                smInfo = smInfo & "The system can import records or data from multiple disk files and can select specific sheets from within a file." & moddata.smFeed
                smInfo = smInfo & "   The term ""sheet"" is used when a spreadsheet file contains more than one layout sheet, often labeled ""Sheet1"", ""Sheet2"" and so forth." & moddata.smFeed
                ' The text allows different column layouts across files, as long as the requested
                ' columns hold suitable data.
                smInfo = smInfo & "   Logically, when importing multiples, all files and sheets will contain the same column layout, but it's not a system requirement.  One file could have 30 columns while another has only 8 columns.  They will import okay if both have appropriate data in the requested columns." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' This is the definition the rest of A35 uses: a Chain file is a list of import
                ' file names.
                smInfo = smInfo & "To import multiples, create a file containing a list of import file names.  The file containing the list is called a Chain file." & moddata.smFeed
                ' These three indented lines give the rules for Chain files: there can be several,
                ' they can be in any folder, and the name must carry the marker.
                smInfo = smInfo & "   Multiple Chain files can be created." & moddata.smFeed
                smInfo = smInfo & "   Chain files can reside in any folders." & moddata.smFeed
                ' The help tells users that the marker in the file name is matched without regard
                ' to case. The File2ChainThrifty.csv example relies on that.
                smInfo = smInfo & "   Each Chain file's disk name must include ""ChainTHRIFTY""." & moddata.smFeed
                smInfo = smInfo & "      Examples:" & moddata.smFeed
                ' The three examples cover Excel, tab-delimited text and CSV, the same formats
                ' listed in A30.
                smInfo = smInfo & "         ChainTHRIFTYmychain.xls  (Excel)" & moddata.smFeed
                smInfo = smInfo & "         ChainTHRIFTY ImportAllocate.txt  (Notepad.  Columns must be Tabbed)" & moddata.smFeed
                smInfo = smInfo & "         File2ChainThrifty.csv (Comma separated)" & moddata.smFeed

                smInfo = smInfo & moddata.smFeed
                ' This is the core behavior described: the name is checked on every file read, and
                ' a match turns one open into a loop over the listed files.
                smInfo = smInfo & "When importing, you open the Chain file.  During any import process that involves reading a file, the system examines the name of the requested import file.  If the name contains ""ChainTHRIFTY"" (case insensitive), the system reads the contents of the file and, using file paths and sheet names from each row, creates a loop of multiple files which it will read for data import.  A report of files and import row count will also be displayed." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' Because the Chain file is read each time, editing it is the only change needed
                ' when paths or sheet names change.
                smInfo = smInfo & "Should the name of an import file path or sheet name change, merely update your Chain file without concern for notifying this system because it will be reading your Chain file." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' The Column Headings paragraph is shown only when ModCustomer.bmSSAddNew is
                ' False.
                If ModCustomer.bmSSAddNew = False Then

                    ' Reached only when bmSSAddNew is False. The other state skips straight to the
                    ' column description.
                    smInfo = smInfo & moddata.cmBold & "Column Headings" & moddata.smFeed
                    ' Only the first set of headings is kept, so the row order in the Chain file
                    ' decides which headings are used.
                    smInfo = smInfo & "Column Headings, if they exist, will be comprised of the first set detected.  Therefore, if Column Headings vary, the first Chain file row entry should be the file containing desired Headings." & moddata.smFeed

                    smInfo = smInfo & moddata.smFeed

                End If

                ' The column description is bold and size 12, the same as "Chain file rows" below.
                smInfo = smInfo & moddata.cmBold & moddata.cmFont12 & "Chain file columns" & moddata.smFeed
                ' "Two or three" because Column C is optional, while A and B are listed for every
                ' row, B possibly blank.
                smInfo = smInfo & "A Chain file consists of two or three columns:" & moddata.smFeed
                smInfo = smInfo & "   Column A) Complete path and file name to read." & moddata.smFeed
                ' The example path shows that Column A holds a full path, including drive letter
                ' and file extension.
                smInfo = smInfo & "      Example: N:\Accounting\MONTHLYFILES\MYDATA\YTDActivity.xls" & moddata.smFeed
                ' The markers are appended alone, so they come before the partial line that
                ' follows.
                smInfo = smInfo & moddata.cmItalic & moddata.cmFont08
                ' This line has no smFeed. The next literal finishes the sentence, including the
                ' closing parenthesis.
                smInfo = smInfo & "       If a .txt file, enter Tab after file path which makes the Chain file a Tab-Delimited file("
                ' This literal finishes the sentence started on the line with no feed, then ends
                ' the line.
                smInfo = smInfo & "such as can be created using Notepad)." & moddata.smFeed
                ' A blank Column B falls back to the default sheet, as the next note explains.
                smInfo = smInfo & "   Column B) blank or which sheet name within the file to import." & moddata.smFeed
                ' Same two-marker setup as before the Column A note.
                smInfo = smInfo & moddata.cmItalic & moddata.cmFont08
                ' This line also has no smFeed, so the recommendation on the next line joins the
                ' same sentence.
                smInfo = smInfo & "       If blank, and multiple sheets exist, the system will select the default sheet name which is typically ""Sheet1"".  "
                ' This sentence ends the line begun without a feed just above it.
                smInfo = smInfo & "However, this is not always the case, so it is recommended that sheet names be entered." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' Column C is the only optional column.
                smInfo = smInfo & "   Column C) Row Restrictions (optonal)" & moddata.smFeed
                ' Worked case: with no headings, reading starts at row 1. With headings, it starts
                ' at row 2.
                smInfo = smInfo & "     If this column is blank or non-existent, the system will read all import file rows, beginning with Row 1 if no column headings or Row 2 if column headings exist." & moddata.smFeed
                smInfo = smInfo & "     Resricting which rows to import," & moddata.smFeed
                smInfo = smInfo & "        Examples of Column C entries:" & moddata.smFeed
                ' Worked rows: "8" imports row 8 to the end, and "8,25" imports rows 8 through 25.
                ' With headings, row 1 is still counted, so "8" means row 8 as numbered in the
                ' spreadsheet.
                smInfo = smInfo & "           8 will import row 8 and all subsequent rows." & moddata.smFeed
                ' The comma form sets both ends of the range. A single number leaves the end open.
                smInfo = smInfo & "           8,25 will import rows 8 through 25." & moddata.smFeed
                ' This note is why the worked row numbers above count the heading row.
                smInfo = smInfo & "           Note: Enter the row number displayed in the spreadsheet.  If column headings exist, even though row 1 will not be imported, it is still counted when searching for the requested row." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed
                smInfo = smInfo & moddata.cmBold & moddata.cmFont12 & "Chain file rows" & moddata.smFeed
                ' The rows are processed in order, starting at the first row, which is why the
                ' Column Headings note above depends on row order.
                smInfo = smInfo & "Upon importing a Chain file, the system will, beginning with the first row in the Chain file, import data from as many file paths and sheets as there are rows." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

            ' A90 is a two-part overview, a SHORT and a LONG discussion. It has no conditions and
            ' calls no other topic.
            Case "A90"

                ' A90 appends to smInfo, so unlike A21, A30 and A35 it keeps the header added when
                ' imDocLoop was 1.
                smInfo = smInfo & "- Allocation Software Overview -" & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' This opening sentence comes straight after the title line and its blank line.
                smInfo = smInfo & "The subject of allocating means many things to different people, most of which our software can handle." & moddata.smFeed
                ' The SHORT and LONG labels below are plain lines with no markers.
                smInfo = smInfo & "To keep this overview simple, it's divided into a SHORT discussion and a LONG discussion." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                smInfo = smInfo & "SHORT discussion:" & moddata.smFeed

                ' modAmoType is used here, while the LONG part names fields through saFName(4).
                smInfo = smInfo & "Each record in our " & ModCustomer.modAmoType & " software contains a general ledger account to debit and another to credit." & moddata.smFeed

                smInfo = smInfo & "If your chart of accounts embraces cost centers (branch numbers, departments, RCs, etc.) then," & moddata.smFeed
                smInfo = smInfo & "To allocate a record's monthly " & ModCustomer.modAmoType & ":" & moddata.smFeed
                ' Either account, or both, can carry a Method. A20 describes this double expansion
                ' as multiplying the records.
                smInfo = smInfo & "     Replace the cost center portion of either account number with a Method.  Or both accounts." & moddata.smFeed
                smInfo = smInfo & "     Example:" & moddata.smFeed
                ' This is the same split as in A01: base 8555 plus cost center 001.
                smInfo = smInfo & "         Debit account number 8555001 is a direct expense to three digit cost center 001." & moddata.smFeed
                smInfo = smInfo & "         You've created a Method in our Allocation Software called 'PCT'." & moddata.smFeed
                ' Worked replacement: 001 becomes PCT, so 8555001 becomes 8555PCT, with the same
                ' length since both parts are three characters.
                smInfo = smInfo & "         Replace '001' with 'PCT', making the record's debit account: 8555PCT." & moddata.smFeed
                smInfo = smInfo & "         Method 'PCT' can represent any type of allocation desired.  Let's say it is percentages you've calculated." & moddata.smFeed
                ' The same Method on a different base: 7622001 becomes 7622PCT.
                smInfo = smInfo & "         Other records and even other account numbers (7622001) can use 'PCT' (7622PCT)." & moddata.smFeed
                smInfo = smInfo & "              If the assigned percentages for Method 'PCT' change, all records are affected." & moddata.smFeed
                ' Summing the amounts for 8555PCT before splitting is the same idea as the Trial
                ' Balance summary note in A01.
                smInfo = smInfo & "         A summary " & ModCustomer.modAmoType & " total for all records using 8555PCT is placed in the Upload posting file for Allocation." & moddata.smFeed
                smInfo = smInfo & "              (which can dramatically minimize the number of allocated posting transactions to your general ledger)" & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                smInfo = smInfo & "That's all there is to it!" & moddata.smFeed
                smInfo = smInfo & "The Allocation Software takes care of the rest, which is where you also maintain 'PCT' units (your assigned percentages)." & moddata.smFeed
                ' The examples show cost centers of different lengths in different positions,
                ' which is the point of rule A in A01.
                smInfo = smInfo & "    It supports different length cost centers ('01', '00001') located anywhere in an account number ('0000137777-6642', '4800-16-01-999')." & moddata.smFeed
                smInfo = smInfo & "    In addition to 'PCT', employ other Methods, perhaps 'SQR' to allocate based on a department's square feet." & moddata.smFeed
                smInfo = smInfo & "         Methods can even represent fluctuating asset balances, revenue streams.  Anything capable of numeric expression." & moddata.smFeed
                ' The user keeps the Method values and Recipients. The two lines below list what
                ' the software works out from them.
                smInfo = smInfo & "         You maintain Method values and the cost centers to which allocation occurs." & moddata.smFeed
                smInfo = smInfo & "         The Allocation Software:" & moddata.smFeed
                smInfo = smInfo & "             calculates cost center percentages (even for your assigned percentages) and" & moddata.smFeed
                smInfo = smInfo & "             distributes monthly " & ModCustomer.modAmoType & " accordingly." & moddata.smFeed

                ' This is rule B from A01: with no cost centers, the Method is the entire account.
                smInfo = smInfo & "Finally, if you don't use cost centers, the system can assign an entire account number." & moddata.smFeed
                smInfo = smInfo & "    Enter Method 'PERCENT' as the " & ModCustomer.modAmoType & " record account number to debit." & moddata.smFeed
                ' These Recipient accounts are whole account numbers, as rule B requires.
                smInfo = smInfo & "    Have amounts allocated to 8555001, 8555002, 8555012 .... " & moddata.smFeed

                ' Four feeds in a row make a wider gap between the two discussions than the single
                ' blank lines used elsewhere.
                smInfo = smInfo & moddata.smFeed
                smInfo = smInfo & moddata.smFeed
                smInfo = smInfo & moddata.smFeed
                smInfo = smInfo & moddata.smFeed

                smInfo = smInfo & "LONG discussion:" & moddata.smFeed

                smInfo = smInfo & "Our Allocation Software:" & moddata.smFeed
                ' The three steps, import, allocate and export, describe an Upload file rather
                ' than records in a master file.
                smInfo = smInfo & "1) Imports posting records from the Upload file." & moddata.smFeed
                smInfo = smInfo & "2) Allocates " & moddata.saFName(4) & " for selected records into smaller " & moddata.saFName(4) & "s which are distributed to Recipients." & moddata.smFeed
                smInfo = smInfo & "     Most often, a Recipient is an accounting designation for branch, department, cost center, RC unit, division, etc." & moddata.smFeed
                ' Non-allocated and Recipient records go to the same output, so the file grows by
                ' the added Recipient rows.
                smInfo = smInfo & "3) Exports non-allocated records plus Recipient records to the same file, which is expanded during the process." & moddata.smFeed
                smInfo = smInfo & "       Exported records are also copied to the Clipboard, available for Pasting by external software." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                smInfo = smInfo & "Since each line or row in the Upload constitutes a record, it is referred to as a Row record." & moddata.smFeed

                smInfo = smInfo & "To be Allocated, a Row record needs to contain:" & moddata.smFeed
                ' saFName(4) with an "s" added is the plural used for the smaller split amounts.
                smInfo = smInfo & "1) " & moddata.saFName(4) & ", which will be divided into smaller " & moddata.saFName(4) & "s." & moddata.smFeed
                smInfo = smInfo & "2) A Method" & moddata.smFeed
                smInfo = smInfo & "   Methods are maintained in the Allocation Software and consist of:" & moddata.smFeed
                smInfo = smInfo & "     Units, which represent 'how' to calculate smaller " & moddata.saFName(4) & "s." & moddata.smFeed
                smInfo = smInfo & "     Recipients, which replace Methods with a Recipient number and its smaller " & moddata.saFName(4) & "." & moddata.smFeed
                smInfo = smInfo & "        A Recipient is generally a cost center number (but not necessarily, depending upon your chart of accounts)." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                smInfo = smInfo & "All Row records in the Upload file do not have to be Allocated." & moddata.smFeed
                ' A match on a Method decides whether a row is allocated. A row with no match
                ' passes through unchanged.
                smInfo = smInfo & "If a Row record's Recipient value matches a Method, its " & moddata.saFName(4) & " will be Allocated." & moddata.smFeed
                smInfo = smInfo & "Otherwise, the Row record remains unchanged and saved 'as is' in the expanded Upload file." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                smInfo = smInfo & "Methods are maintained in the Allocation Software.  Each Method is assigned a unique alphanumeric name:" & moddata.smFeed
                ' The 1-to-10 range applies to spreadsheet uploads. The next paragraph sets a
                ' different rule for ASCII text.
                smInfo = smInfo & "     For spreadsheet posting Upload files, the length of a Method name can vary from one to ten characters." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' The rule in the help text is that ASCII text uploads need a Method name of the
                ' same length as the Recipients, while spreadsheet uploads allow 1 to 10
                ' characters.
                smInfo = smInfo & "     For ASCII text Upload files, a Method's name length has to be the same length of Recipients (cost center numbers)." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed
                smInfo = smInfo & "Recipients:" & moddata.smFeed
                ' Recipients 001 to 999 have length 3, so under the ASCII rule a Method Name must
                ' also be three characters, like EMP or 999.
                smInfo = smInfo & "If Recipients range from 001 thru 999, a length of 3, then:" & moddata.smFeed
                smInfo = smInfo & "     a logical name for a Method that Allocates based on employee count would be: 'EMP'" & moddata.smFeed
                smInfo = smInfo & "Or, Method name could be a null Recipient that designates records to Allocate, such as '999'." & moddata.smFeed
                ' The two- and four-character examples suit two- and four-character Recipients
                ' under the same length rule.
                smInfo = smInfo & "A two digit Method name might be 'EM' or '99'.  Four digits: 'EMPL' or even '8888'" & moddata.smFeed
                smInfo = smInfo & "A Method, such as '999' or 'EMP', replaces the Recipient in the amortization or depreciation record." & moddata.smFeed
                smInfo = smInfo & "     Example: A network server Fixed Assets record needs to be allocated to Recipients connected to it." & moddata.smFeed
                ' Worked split: 752500188 is base 7525, Recipient 001 and a trailing 88.
                smInfo = smInfo & "     Its General Ledger to Debit expense account number is: 752500188" & moddata.smFeed
                smInfo = smInfo & "     In that general ledger number, '001' represents Recipient 1, normally a direct expense." & moddata.smFeed
                ' Worked replacement: in 752500188, "001" is replaced by EMP, giving 7525EMP88.
                ' The base 7525 and the trailing 88 stay in place.
                smInfo = smInfo & "     To Allocate that record using Method EMP, the account number would be changed to: 7525EMP88" & moddata.smFeed
                ' Using 001 itself as a Method allocates every record whose debit cost center is
                ' 001, with no edit to the accounts.
                smInfo = smInfo & "     Alternatively, Method 001 could be created, which would Allocate ALL Fixed Assets with debit account cost center '001'" & moddata.smFeed
                smInfo = smInfo & "     (our Fixed Assets software will group these records on the Trial Balance accordingly)" & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                smInfo = smInfo & "A Method consists of:" & moddata.smFeed
                ' This plain two-word line names the two parts of a Method. It has no markers,
                ' unlike the bold header rows in A01.
                smInfo = smInfo & "Recipients    Units" & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                smInfo = smInfo & "Recipients and numerical Units relating to like items comprise a Method." & moddata.smFeed
                smInfo = smInfo & "     Units can be:" & moddata.smFeed
                smInfo = smInfo & "           A derived percentage" & moddata.smFeed
                smInfo = smInfo & "           Employee count, square feet, number of PCs, telephones, ...." & moddata.smFeed
                smInfo = smInfo & "           Any value that can be expressed as a number, including capital balances and revenue." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                ' The same total-then-percentage rule as in A01, so adding, editing or deleting a
                ' Recipient changes every share.
                smInfo = smInfo & "The system calculates total Units, then percentages for each Recipient in the Method." & moddata.smFeed
                smInfo = smInfo & "     Should a Recipient be added, edited or deleted, a new total and percentages are calculated." & moddata.smFeed
                smInfo = smInfo & "     To Allocate equally, each Recipient should be assigned '1' Unit." & moddata.smFeed
                ' Worked numbers: 4 Recipients of 1 Unit give 1/4 = 25.00%, and adding one more
                ' gives 1/5 = 20.00%.
                smInfo = smInfo & "          Four Recipients having '1' Unit each: Total = 4.  Recipient percentage = 1/4 = 25.00%" & moddata.smFeed
                smInfo = smInfo & "                       Upon adding a Recipient: Total = 5.  Recipient percentage = 1/5 = 20.00%" & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                smInfo = smInfo & "For many clients, a single Method is sufficient." & moddata.smFeed
                smInfo = smInfo & "Multiple Methods are required if:" & moddata.smFeed
                ' Worked reason for several Methods: employee count and square feet are different
                ' kinds of Units, so they cannot share one total.
                smInfo = smInfo & "     More than one type of Units is involved.  For example, Allocation is done by employee count AND square feet." & moddata.smFeed
                ' The second reason: a Method also fixes which Recipients take part, so different
                ' groups need different Methods.
                smInfo = smInfo & "     Unique groups of participating Recipients is required, such as Allocating regional advertising expense." & moddata.smFeed
                smInfo = smInfo & "The number of Methods supported by the system is virtually unlimited." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed

                smInfo = smInfo & "When Allocating posting records in an Upload file:" & moddata.smFeed
                smInfo = smInfo & "Using parameters established on your behalf by us based on your general ledger structure," & moddata.smFeed
                ' The "specific area" is set up for each general ledger layout, as the line above
                ' says.
                smInfo = smInfo & "the system examines a specific area within each Row record." & moddata.smFeed
                smInfo = smInfo & "     If a match for a Method name is found, the system:" & moddata.smFeed
                smInfo = smInfo & "     Applies Recipient percentages to the Row record " & moddata.saFName(4) & "." & moddata.smFeed
                smInfo = smInfo & "     Saves multiple records in the Export file and Clipboard: one record for each Recipient and its calculated " & moddata.saFName(4) & "." & moddata.smFeed
                ' The original row is dropped because its Recipient rows replace it, the same
                ' remove-then-expand order as in A20.
                smInfo = smInfo & "     Discards the Import file Row record because it has been replaced by Recipient Row records." & moddata.smFeed

                smInfo = smInfo & moddata.smFeed


        End Select


        ' The notice is returned only when nothing was built. If imDocLoop was 1 on entry, an
        ' unknown code still returns the header alone.
        If smInfo <> "" Then

            Return smInfo

        Else

            ' With imDocLoop not 1 on entry, any code with no Case, such as "A05", which the range
            ' note reserves, ends here.
            Return "Documentation A not found"

        End If

    End Function

End Module
