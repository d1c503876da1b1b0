Partial Module ModDocumentation

    'All strings beginning with "Pfun" will reside in this document
    ' as "P" procedures are not to be altered and redistributed to customer

    Friend Function PfunModDocF(ByVal sNumber As String) As String

        ' This builds one help page for topic code sNumber by appending text and formatting
        ' markers held in module-level fields such as cmBold, cmFont12 and smFeed. Field titles
        ' come from saFName by field number, so the pages follow any renamed field. The not-found
        ' message is returned only when nothing at all was appended.
        Dim sReply As String = ""
        ' The HF() header is added only while imDocLoop is 1. Every call raises the counter on the
        ' next step, so a page requested from inside another page sees a higher value and does not
        ' repeat the header. Setting imDocLoop back to 1 happens outside this function.
        If imDocLoop = 1 Then
            ' The header is written with plain assignment, but sReply is still empty here, so
            ' appending would give the same result. It survives only in pages built with &=: F00,
            ' F02, F60, F70, F80, F96, F98 and F99. F10, F15, F20, F21, F22 and F97 start with
            ' plain assignment and drop it. On a first call with an unmatched code such as "F01",
            ' the reply is HF() followed by smFeed rather than the not-found message, unless both
            ' of those are empty.
            sReply = HF()
            ' The feed after the header keeps the header apart from the page title that the
            ' matched Case appends next.
            sReply &= smFeed
        End If

        ' This is incremented before the Select so that the nested PfunModDoc calls made while
        ' building a page already see the higher count.
        imDocLoop += 1
        ' Each Case label is a topic code. A code with no matching label adds no text.
        Select Case sNumber
            ' The F00 page is the general overview. It gives a title, the field-count note, the
            ' function-key list and conditional links to F60, F80 and A01. It then covers the
            ' notable fields and ends with the T01 to T03 tip pages from nested calls. It is also
            ' where the F60, F70 and F80 pages are linked from, so those codes must keep matching
            ' their Case labels further down.
            Case "F00"
                ' Headings follow one pattern: the markers come first, then the text, then smFeed
                ' to end the line. Each heading in this function keeps that order, so new headings
                ' should too.
                sReply &= cmBold & cmFont12 & "Overview" & smFeed
                ' SCF() is appended straight after the title and before the first blank line. F02,
                ' F60, F70, F80 and F96 use the same place, so all these pages open the same way.
                sReply &= SCF()
                sReply &= smFeed
                ' The count of seven required fields is literal text. It is not worked out from
                ' saFName, iaFLen or any other field table, so a change to which fields are
                ' required needs this sentence edited by hand.
                sReply &= "Only 7 fields require values (field name followed by 'r')." & smFeed
                sReply &= "     Entering data into other fields is optional." & smFeed
                sReply &= smFeed
                sReply &= cmBold & cmFont12 & "Choices" & smFeed
                sReply &= "Click or press:" & smFeed
                sReply &= smFeed
                ' In every key line the bold key label comes first and cmSplit sits between the
                ' label and its description. The F3 to F9 lines below copy this layout exactly.
                sReply &= cmBold & "F1 " & cmSplit & "Help regarding data value entry for the field being edited." & smFeed
                sReply &= smFeed
                ' F2 is described as opening Notes only when bmAdditionalReporting is set.
                ' Otherwise it is described as placing the cursor at the end of the field value.
                If bmAdditionalReporting Then
                    ' This wording must stay in line with the F10 Notes page, which describes the
                    ' same Notes feature reached from the Field Editing screen.
                    sReply &= cmBold & "F2 " & cmSplit & "Edit, view Notes for the record." & smFeed
                Else
                    ' In this branch F2 is described as a plain edit action, so no Notes page is
                    ' linked from the overview.
                    sReply &= cmBold & "F2 " & cmSplit & "Edit and place cursor at end of existing field value." & smFeed
                End If
                sReply &= smFeed
                ' The F3 line has no condition and appears on every F00 page.
                sReply &= cmBold & "F3 " & cmSplit & "Restore a value to what it was upon entering the field." & smFeed
                sReply &= smFeed
                ' With bmCreateHistory, the F5 view is described as including history and field
                ' changes. Without it, only the current and future months are mentioned.
                If bmCreateHistory Then
                    ' modAmoType is placed in the middle of a sentence here and in many lines
                    ' below, so it must read as a noun phrase for the text to make sense.
                    sReply &= cmBold & "F5 " & cmSplit & "View historical and future " & modAmoType & " plus any field changes." & smFeed
                Else
                    ' This branch names only the current and future months because without
                    ' bmCreateHistory there is no historical view to describe.
                    sReply &= cmBold & "F5 " & cmSplit & "View " & modAmoType & " for this month and future months." & smFeed
                End If
                sReply &= smFeed
                ' The F7 description mentions Description Files. The F96 page explains those files
                ' in detail.
                sReply &= cmBold & "F7 " & cmSplit & "Automatically import a field value from other records or, if applicable, a value from the field's Description File." & smFeed
                sReply &= smFeed
                ' F8 is the Adjustment screen. Its full page is the F70 case, which is linked
                ' again further down this page.
                sReply &= cmBold & "F8 " & cmSplit & "Adjust an existing record due to a refund, new disbursement or term change/write-off." & smFeed
                sReply &= smFeed
                ' The F9 line repeats the source-document use that the F20 demo note also
                ' describes.
                sReply &= cmBold & "F9 " & cmSplit & "View/print field values as source document for permanent storage." & smFeed
                sReply &= smFeed
                ' The link text begins with the target topic code, here F60, which matches a Case
                ' label below. Renaming a Case label needs the same change in every cmLink string
                ' pointing to it: F60, F70, F80 and A01.
                sReply &= "Click here for two different approaches to " & cmSplit & cmLink & "F60Convert existing records." & smFeed
                ' The blank line after the link keeps it apart from the optional Accrual and
                ' Allocation paragraphs that follow.
                sReply &= smFeed
                ' The Accrual link is left out when smAPPU is "FXQ". The F80 page can still be
                ' reached by its code.
                If smAPPU <> "FXQ" Then
                    ' The link target is the F80 case of this same function.
                    sReply &= "Click here for information about " & cmSplit & cmLink & "F80Accrual records." & smFeed
                    sReply &= smFeed
                End If
                ' Allocation guidance appears only when bmAllocate is set.
                If bmAllocate Then
                    ' This line points the user to the F1 help of the two General Ledger fields.
                    ' The A01 link on the next line leads to a page outside this Select.
                    sReply &= "To create an Allocation record, click the field box for General Ledger to Debit or General Ledger to Credit (depending upon which you want to allocate), and then click/press F1 for documentation." & smFeed
                    sReply &= "     For a complete review on the topic, " & cmSplit & cmLink & "A01Allocating Overview." & smFeed
                    sReply &= smFeed
                End If
                ' Each optional block above already ends with a feed. This extra one always runs,
                ' so the next heading has at least one blank line above it whichever blocks were
                ' added.
                sReply &= smFeed
                ' The bold and 12-point markers are appended on their own line, then the heading
                ' text on the next. Because both go through the same concatenation, the result
                ' equals appending them in a single expression.
                sReply &= cmBold & cmFont12
                sReply &= "Fields of notable interest" & smFeed
                sReply &= smFeed
                ' Here only the bold marker is used, without the font size, so this sub-heading is
                ' styled below the section heading above it.
                sReply &= cmBold
                sReply &= "Review/Maturity Date." & smFeed
                ' The method numbers 3, 4 and 5 are literal text and must be updated by hand if
                ' the date calculation rules change.
                sReply &= "     A Review/Maturity date is automatically calculated for all Methods other than 3, 4 and 5." & smFeed
                sReply &= smFeed
                ' "per the above" refers to the method exclusion in the previous sentence, so
                ' these two lines must stay in this order.
                sReply &= "     Changing a Term, Alternate Term or using F8 Adjustment will, per the above, calculate a new Review/Maturity date." & smFeed
                sReply &= smFeed
                sReply &= cmBold & "Begin Date Field" & smFeed
                ' These lines set up the two green date fields that follow. Both are explained as
                ' exceptions to Begin Date.
                sReply &= "Begin Date is normally the date the record was funded - its historical acquisition date.  However, there are times when calculations should not commence 'as of' Begin Date month:" & smFeed
                sReply &= "     - The 'in-service' date is different." & smFeed
                sReply &= "     - Entering the record was delayed." & smFeed
                sReply &= "The following 2 date fields in green address these circumstance." & smFeed
                sReply &= smFeed
                ' The green marker ties this heading to the "in green" wording a few lines up.
                ' Changing the colour marker makes that sentence wrong unless it is edited too.
                sReply &= cmBold & cmGreen & "Take Prior Thru Date" & smFeed
                sReply &= "This field captures/books " & modAmoType & " for prior months." & smFeed
                sReply &= "     Assume this is June.  General ledger posting has not been done yet." & smFeed
                sReply &= "     A new record being entered was acquired on April 12." & smFeed
                ' Worked example: a Begin Date of 04/12 and a Take Prior Thru Date of 06/01 cover
                ' April, May and June. That is where the "3 months" on the next line comes from.
                ' These dates are literal month/day text joined to smYear and are not passed
                ' through ShowAnyDate.
                sReply &= "     Set Begin Date to 04/12/" & smYear & ".  Set Take Prior Thru Date to 06/01/" & smYear & "." & smFeed
                ' The month count must agree with the dates above. Moving either date changes it.
                sReply &= "     June's Monthly Posting Trial Balance calculates " & saFName(24) & " of 3 months." & smFeed
                ' This sentence reuses smYear for the July date, so all dates in the example stay
                ' in the same year as the Begin Date.
                sReply &= "        If general ledger posting had been done for June, set Take Prior Thru Date to 07/01/" & smYear & "." & smFeed
                ' saFName(24) names the monthly recognized amount here. F02 and F70 use the same
                ' index, so renaming field 24 changes the wording on all three pages.
                sReply &= "        If Take Prior Thru Date is a future month, " & modAmoType & " will be deferred until then, at which time prior " & saFName(24) & " since Begin Date is captured." & smFeed
                sReply &= smFeed
                sReply &= cmBold & cmGreen & "Alternate Begin Date" & smFeed
                ' Alternate Begin Date is set against Take Prior Thru Date: that field catches up
                ' earlier months, while this one delays the start.
                sReply &= "This field defers " & modAmoType & " until a future month." & smFeed
                sReply &= "     Current month is June.  " & modAmoType & " for a new record should not commence until August." & smFeed
                ' With the current month June and an Alternate Begin Date of 08/01, June and July
                ' recognize nothing and August is the first month of recognition. That matches the
                ' sentence before this line.
                sReply &= "     Set Begin Date to the June acquisition date.  Set Alternate Begin Date to 08/01/" & smYear & "." & smFeed
                ' The F70 page repeats this by stating that the Adjustment screen sets the
                ' alternate date to the first of the current month.
                sReply &= "        (Alternate Begin Date is also used, and automatically set by F8, Adjustment Posting)" & smFeed
                sReply &= smFeed
                sReply &= "Tip:  When in doubt regarding field values or changes, select F5 and view " & modAmoType & "." & smFeed
                sReply &= smFeed
                sReply &= cmBold & "Calculated Fields" & smFeed
                sReply &= "These fields are grouped in the upper right corner of the screen." & smFeed
                sReply &= "They are updated during Monthly Posting or an F8 Adjustment." & smFeed
                ' Method 5 is named here as the exception because its calculated fields are forced
                ' rather than recalculated. The text states this itself, in parentheses.
                sReply &= "     For all records with a Method other than Method 5 (a forced balancing method), changes you make to calculated fields are temporary because Monthly Posting will update them." & smFeed
                sReply &= smFeed
                sReply &= "To change Calculated field values, the Alternate fields must be used." & smFeed
                ' This link leads to the F70 case, the same page that the F8 key line above
                ' describes.
                sReply &= "     see " & cmSplit & cmLink & "F70Adjustment Posting F8" & smFeed
                sReply &= smFeed
                sReply &= cmBold & "Add/create new, Edit and Delete Tips" & smFeed
                sReply &= smFeed
                ' The pages for tip codes T01, T02 and T03 are appended in that order after the
                ' Tips heading.
                sReply &= PfunModDoc("T01")
                sReply &= PfunModDoc("T02")
                sReply &= PfunModDoc("T03")
                ' This closing feed follows the last tip page, so the F00 page ends with a blank
                ' line.
                sReply &= smFeed
            ' The F02 page explains how a negative amount for field 4 is marked through a trailing
            ' minus on the field 9 account number. It also explains what that marker does in
            ' reports and uploads.
            Case "F02"
                ' The title is built from saFName(4), so renaming field 4 renames the page heading
                ' and every sentence below that uses the same index.
                sReply &= cmBold & cmFont12 & "Negative " & saFName(4) & smFeed
                sReply &= SCF()
                sReply &= smFeed
                ' This sentence states the rule that field 4 is never negative. The rest of the
                ' page describes the single way around it.
                sReply &= "The " & saFName(4) & " field in a record must be zero or a positive number." & smFeed
                sReply &= "     At best, negative amounts and their resulting calculations are confusing, particularly when using the Adjustment Screen and attempting to increase or decrease a negative amount." & smFeed
                sReply &= smFeed
                ' The Method 4 exception here matches the F80 page. There, Method 4 records are
                ' the ones that already appear as negative Accumulated.
                sReply &= "However, for Methods other than Method 4, a record's " & saFName(4) & " can be flagged as being negative." & smFeed
                ' The lines below depend on 123456 and 123456- being treated as different account
                ' numbers.
                sReply &= "In order to do so, the " & saFName(9) & " account number must have a trailing ""-"" sign." & smFeed
                ' The account 123456 is a literal example number. It is reused in the bullets and
                ' the Upload paragraph, so all of them must change together.
                sReply &= "     Example: " & saFName(9) & " = 123456" & smFeed
                sReply &= "     To denote " & saFName(4) & " as negative, set to 123456-" & smFeed
                ' The detailed effects of a trailing minus sign are listed only when
                ' bmRemoveTrailingGLminussign is False. The Upload paragraph after End If appears
                ' either way.
                If bmRemoveTrailingGLminussign = False Then
                    sReply &= smFeed
                    sReply &= "If both of the above conditions have been met:" & smFeed
                    sReply &= smFeed
                    ' Bullets are built as two spaces, smdot and a space before the text. The F70
                    ' bullet list uses the same form.
                    sReply &= "  " & smdot & " The projection will display negative results." & smFeed
                    sReply &= smFeed
                    ' Adding "s" to saFName(4) forms the plural, which reads correctly only if the
                    ' field name takes a plain "s" plural.
                    sReply &= "  " & smdot & " On the Trial Balance, positive " & saFName(4) & "s (and calculated columns) will be segregated from negative " & saFName(4) & "s because their general ledger account numbers differ: 123456 and 123456- are not the same." & smFeed
                    sReply &= "          If account 123456 has a Description, the same Description will display for 123456-" & smFeed
                    sReply &= "             And, Description will be followed by:  'for Negative " & saFName(4) & "." & smFeed
                    sReply &= smFeed
                    sReply &= "  " & smdot & " The net of positive and negative columns will be reflected in subtotals for the offsetting General Ledger account." & smFeed
                    sReply &= smFeed
                    ' saFName(24) names the amount whose debits and credits switch columns, the
                    ' same field index used for monthly recognition on the F00 and F70 pages.
                    sReply &= "  " & smdot & " When creating the Journal Voucher, negative " & saFName(24) & " Debits will instead be listed as positive amounts in the Credit column and vice versa for negative credits." & smFeed
                    sReply &= "          If the subtotal for the offsetting general ledger account is negative, it's posting will be shifted to the column opposite its normal column." & smFeed
                End If
                sReply &= smFeed
                ' This bullet is written even when the preceding bullets were left out, so in that
                ' case it becomes the only bullet on the page.
                sReply &= "  " & smdot & " When the Upload posting file is created:" & smFeed
                ' The stripping is described on its own, apart from bmRemoveTrailingGLminussign,
                ' and this wording is the same in both branches.
                sReply &= "        123456- will be stripped of the '-' sign." & smFeed
                sReply &= "        The amount will be posted as a credit to 123456." & smFeed
                sReply &= smFeed

            Case "F10"
                ' This is plain assignment, not append, so any header added above is discarded and
                ' this page starts with its own title. Changing it to &= would put the header in
                ' front of the title.
                sReply = cmBold & cmFont12 & cmGreen & "Notes" & smFeed
                ' Italic 8-point text marks a side note under a heading. The same marker pair is
                ' used for the other small notes on this page.
                sReply &= cmItalic & cmFont08 & "(accessed from Field Editing screen)" & smFeed
                sReply &= smFeed
                sReply &= "Maintain individual notes about a record." & smFeed
                sReply &= smFeed
                sReply &= cmGreen & cmBold & "Tip:" & smFeed
                ' Inside a VB string a doubled quote produces one literal quote character, so the
                ' page shows the word top in quotes.
                sReply &= "Place most recent or important Notes at the ""top.""" & smFeed
                sReply &= "     The first few lines of Notes are most readily visible on Reports and other views." & smFeed
                sReply &= smFeed
                sReply &= cmGreen & cmBold & "Tip:" & smFeed
                sReply &= "Entering a new Note:  Including the date of entry may prove beneficial when viewed in the future." & smFeed
                sReply &= smFeed
                sReply &= cmGreen & cmBold & "Tip:" & smFeed
                sReply &= "During a Print Preview of reports (such as the Trial Balance) when Notes are included, bear this in mind about the final Notes line:" & smFeed
                sReply &= "     Press Enter to conclude the final Notes line." & smFeed
                sReply &= "          The report skips an extra line (vertical space) after printing Notes." & smFeed
                sReply &= "     Do not press Enter after the final Notes line." & smFeed
                sReply &= "          No skipping, minimum number of lines on report." & smFeed
                ' The figure of about 1,000 characters is literal text. Nothing in this function
                ' limits Notes length.
                sReply &= cmItalic & cmFont08 & "(When Viewing a report on the screen or copying to a spreadsheet, maximum Notes character count displayed for each record will be approximately 1,000.  Print Preview and sending to the printer include all characters.)" & smFeed
                sReply &= smFeed
                sReply &= cmBold & "Copying Notes" & smFeed
                ' This paragraph and the next cover copying in one line and in several lines, each
                ' on its own.
                sReply &= "When copying the Record Listing screen or copying a report when either displays Notes on a single row, an option will appear allowing Notes to be copied as a single cell or as multiple cells, one for each Note that is separated by a carriage return and line feed (the Enter key)." & smFeed
                sReply &= smFeed
                sReply &= "Copying Notes being displayed on multiple lines (rows) will copy as same." & smFeed
                sReply &= smFeed
                sReply &= cmBold & "Saving Notes" & smFeed
                ' These lines state that Notes and the Master File are saved together, which is
                ' why an unsaved record also loses its Notes.
                sReply &= "Notes are maintained by ID number in a separate file." & smFeed
                sReply &= "     Notes are not maintained in the Master File where records are stored." & smFeed
                sReply &= "     The Notes File is updated independent of the Master File and is done so at the same time the Master File is updated." & smFeed
                sReply &= "     Clicking ""Finished"" on the Notes editing screen after a change has been made will ""trigger"" the need to save changes for the record and the Master File." & smFeed
                sReply &= "          If the record is not saved or the Master File is not saved, Notes will not be saved." & smFeed
                ' The History paragraphs appear only with bmCreateHistory, matching the F5 wording
                ' on the F00 page.
                If bmCreateHistory Then
                    sReply &= smFeed
                    sReply &= cmBold & "History" & smFeed
                    ' This paragraph links the History Option to Monthly Posting. It appears only
                    ' in the branch that also has the History wording for F5 on the F00 page.
                    sReply &= "The History Option saves a copy of the Notes File (along with a copy of the Master File) whenever Monthly Posting is run." & smFeed
                    sReply &= "     When running a report from a History file that also includes the Display Notes option, the corresponding Notes File for the selected History month will be displayed." & smFeed
                    sReply &= "          When spanning more than one month, the Notes File from the beginning History month will be the file that is displayed." & smFeed
                    sReply &= "Notes were made available subsequent to History, so it is not unlikely a History File could be selected for reporting and the Display Notes option unable to find a Notes File for the corresponding month.  In such cases, the current Notes File will be displayed along with a notation on the report indicating same." & smFeed
                End If
                sReply &= smFeed
                sReply &= cmBold & "ID Number changes" & smFeed
                sReply &= "Should an ID number be changed, current Notes will be retained and assigned to the new ID number." & smFeed
                ' This line is outside the bmCreateHistory block, so it mentions the History
                ' Option even on installations where the History section above was left out.
                sReply &= "     If you have the History Option, ID numbered Notes will not be reassigned for History Files." & smFeed
                ' The italic small note tells where ID numbers are changed, which is the Record
                ' Listing screen, not the Notes screen.
                sReply &= cmItalic & cmFont08 & "     (an ID number can be changed while viewing records on the Record Listing screen)" & smFeed
                sReply &= smFeed

            Case "F15" 'funding
                ' This replaces any header, as the F10 page does. The funding text therefore
                ' starts the page, and the Notes page is appended at the end.
                sReply = cmBold & cmFont12 & cmGreen & "Funding an Accrued Expense" & smFeed
                sReply &= smFeed
                ' saFName(25) names the accumulated payable amount. Every sentence on this page
                ' that names it uses index 25, so they all follow a rename together.
                sReply &= "As the system amortizes an Accrued Expense, the accumulated portion is reflected in " & saFName(25) & ".  This is the amount which will be payable at the end of the amortization term." & smFeed
                sReply &= smFeed
                sReply &= "Many times, though, " & saFName(25) & " must be funded during the amortization term." & smFeed
                sReply &= "To do so, utilize ""Notes"" on the Field Editing screen." & smFeed
                sReply &= "A Funding entry into Notes should be in this format:" & smFeed
                ' The two dollar signs are the marker the page tells users to type. The four
                ' example lines show the order of the Funding entry: marker, description, date and
                ' amount.
                sReply &= "          $$  (two dollar signs notifies the system of a Funding" & smFeed
                sReply &= "          Your Description  (describing the Funding)" & smFeed
                ' The date example comes from modfunGetDatePattern(), so it shows the date pattern
                ' currently in use rather than a fixed one.
                sReply &= "          " & modfunGetDatePattern() & "  (Funding date)" & smFeed
                ' The 500.00 amount is a fixed example and does not depend on any setting.
                sReply &= "          500.00  (an example of a Funded amount)" & smFeed
                sReply &= smFeed
                ' Example: a payable of 1,200.00 with one Funding of 500.00 shows 700.00 as the
                ' net remaining amount to fund.
                sReply &= "When one or more Fundings exist, the system will reduce " & saFName(25) & " by the Funding amount(s).  Thus, " & saFName(25) & " becomes the net remaining amount to Fund." & smFeed
                ' The italic note says where monthly Fundings are recorded. It is descriptive text
                ' only and is not computed here.
                sReply &= cmItalic & "(although Funding entries are entered into the Notes file, the system keeps track of monthly Fundings by appending monthly dollar amounts to the General Ledger credit account)" & smFeed
                sReply &= smFeed
                ' Two feeds are used here to leave a wider gap before the appended Notes page.
                sReply &= smFeed
                ' Fundings are entered as Notes, so the page for code F10 is appended after the
                ' funding text.
                sReply &= PfunModDoc("F10")
            Case "F20"
                ' This replaces any header, so the demo note is returned on its own.
                sReply = "Demo note " & cmSplit & cmItalic & cmFont08 & "(this message will appear only once per demo session)" & smFeed
                sReply &= smFeed
                ' The note lists the keys Tab, Enter and the Up and Down arrows for moving between
                ' fields on the editing screen.
                sReply &= "The Field Editing screen is about to open, allowing field values for the selected record to be entered/edited.  Use the Tab key, Enter key or Up and Down arrows to move to another field." & smFeed
                sReply &= smFeed
                sReply &= "Select F1 Help at any time to obtain specific information about the field being edited." & smFeed
                sReply &= smFeed
                ' modAmoType appears twice in this sentence, so it must fit both "view ..." and
                ' "... will occur".
                sReply &= "After creating or editing a record, it's always a good idea to select F5 and view " & modAmoType & ".  Doing so can verify that " & modAmoType & " will occur as expected." & smFeed
                sReply &= smFeed
                sReply &= "A hard copy reference can be created by selecting F9, Display/print field values." & smFeed
                sReply &= smFeed
                ' The demo note mentions F8 in the same way as the F00 key list, where F8 is
                ' described as adjusting an existing record.
                sReply &= "After a record has begun " & modAmoType & ", an increase or decrease can easily be accomplished using Adjustment *F8." & smFeed
                sReply &= smFeed
            Case "F21"
                ' Plain assignment drops any header, so the page starts with its green title.
                sReply = cmBold & cmFont12 & cmGreen & "Defer recognition for a new record to a future month" & smFeed
                sReply &= smFeed
                ' The heading uses saFName(18), so it follows any rename of field 18.
                sReply &= cmBold & saFName(18) & smFeed
                ' The body for field 18 comes from ModCustomerFunFIeldHelp, and the heading comes
                ' from saFName(18).
                sReply &= ModCustomerFunFIeldHelp(18, "A")
                ' The closing feed is added after the field help text, whatever that text ends
                ' with.
                sReply &= smFeed
            Case "F22"
                ' This page also starts with plain assignment, so any header is discarded.
                sReply = cmBold & cmFont12 & cmGreen & "Catching up prior monthly recognition for a new record" & smFeed
                sReply &= smFeed
                ' The bold heading comes from saFName(8), and the field help body follows it.
                sReply &= cmBold & saFName(8) & smFeed
                ' This follows the same pattern as the F21 page, but for field 8.
                sReply &= ModCustomerFunFIeldHelp(8, "A")
                ' The closing feed matches the F21 layout, so both pages end the same way.
                sReply &= smFeed
            ' The F46 page explains Method 6, which recognizes field 4 in proportion to Monthly
            ' Units over Total Units. It covers unit types, signs, blank months, non-monthly
            ' patterns and extending the term.
            Case "F46"
                sReply = cmBold & cmFont12 & cmGreen & "Method 6:  Alternative Recognition" & smFeed
                sReply &= smFeed
                ' When bmPPQMethod6 is False, the prefix "If you order this option," is added, so
                ' the next line must read as a continuation of it.
                If bmPPQMethod6 = False Then
                    sReply &= "If you order this option," & smFeed
                End If
                ' The sentence starts in lower case after "If you order this option,", but it also
                ' appears alone when bmPPQMethod6 is True.
                sReply &= "The system can recognize " & saFName(4) & " based upon a count of Total Units reduced by Monthly units which are used or consumed in a given month." & smFeed
                sReply &= smFeed
                sReply &= cmBold & "Total Units - A positive number" & smFeed
                sReply &= "Total Units might represent:" & smFeed
                ' The bullets list Total Units kinds: percent, hours, inventory count, dollars and
                ' any other kind. Each is followed by a deeper-indented line that explains its
                ' Monthly Units.
                sReply &= "   " & smdot & "  Percent, where Total Units = 100" & smFeed
                sReply &= "          Monthly Units are the percent of " & saFName(4) & " to recognize in each month." & smFeed
                sReply &= "   " & smdot & "  Prepaid service, where Total Units might = Hours (such as 650 prepaid professional services)" & smFeed
                sReply &= "          Monthly Units are the number of hours utilized or consumed." & smFeed
                ' Example text: 650 prepaid hours with Month1 Units entered as 0 until the hours
                ' used are known.
                sReply &= "          When the record is first entered to the system, ""hours utilized"" are likely to be unknown.  Simply enter zero for Month1 Units.  As ""hours utilized"" become known, enter the hours into the appropriate Monthly Units category." & smFeed
                sReply &= "   " & smdot & "  Inventory, where Total Units = Inventory Count (such as 2,950 widgets)" & smFeed
                sReply &= "          Monthly Units are the count of items removed from inventory and entered each month." & smFeed
                sReply &= "          Inventory can refer to any physical count, including office supplies, such as prepaid ink cartridges and other expensive items retaining a value." & smFeed
                sReply &= "   " & smdot & "  Dollar amounts, where Total Units might = " & saFName(4) & smFeed
                sReply &= "          Monthly Units are specific dollar amounts to recognize each month." & smFeed
                sReply &= "   " & smdot & "  Virtually any other type of Units." & smFeed
                sReply &= smFeed
                ' The heading for this section is modAmoType itself, so its wording comes from
                ' that field rather than from a literal here.
                sReply &= cmBold & modAmoType & smFeed
                ' Worked example: with Total Units of 100 and Monthly Units of 25, one quarter of
                ' the saFName(4) amount is recognized that month.
                sReply &= "The system recognizes monthly " & modAmoType & " by multiplying " & saFName(4) & " times (Monthly Units / Total Units) where the ""/"" means ""divided by""." & smFeed
                sReply &= "     (Monthly Units / Total Units) derives a percentage.  In effect, all " & modAmoType & " utilizing Method 6 is a reduction by percentage." & smFeed
                ' saFName(26) names the remaining amount. The F60 and F70 pages use the same index
                ' for the current balance.
                sReply &= "     When the sum of Monthly Units is less than Total Units, the system recognizes remaining " & saFName(26) & " in the final month." & smFeed
                sReply &= "     And, as discussed below under ""Extend the Term"", if Monthly Units are not entirely consumed during the initial Term, you can extend the Term which will also extend " & saFName(26) & " " & modAmoType & "." & smFeed
                sReply &= smFeed
                sReply &= cmBold & "Monthly Units - Positive, negative or zero" & smFeed
                sReply &= "     Positive, to reduce Total Units remaining." & smFeed
                sReply &= "     Negative, to increase Total Units remaining (typically to correct an error or return)." & smFeed
                sReply &= "          When Monthly Units are negative:" & smFeed
                sReply &= "                Remaining Units will be increased." & smFeed
                ' Example: if earlier months recognized 300 of a 1,000 amount, a negative month
                ' can reverse at most those 300, so the remaining amount can go back up to 1,000
                ' but no higher.
                sReply &= "               " & modAmoType & " for the month will be negative.  However, it will not exceed the prior month's Accumulated " & modAmoType & ".  In other words, " & saFName(26) & " will increase but not exceed original " & saFName(4) & "." & smFeed
                sReply &= "     0, meaning zero units were used in a month.  No " & modAmoType & " will be recognized." & smFeed
                ' This sentence is the reason the quarterly example below works: months set to
                ' zero add nothing.
                sReply &= "          Zero Monthly Units also allow " & modAmoType & " to be recognized other than monthly.  Use zero Monthly Units to ""skip"" months, thus accommodating Quarterly, Bi-Monthly and other " & modAmoType & " frequencies." & smFeed
                sReply &= smFeed
                sReply &= cmBold & "Monthly Units - Unknown" & smFeed
                ' Blank and 0 are described as the same, since both mean the units are not yet
                ' known.
                sReply &= "Current and future Monthly Units can be blank (nothing - no entry or 0), meaning Monthly Units have not yet been determined." & smFeed
                sReply &= "          Example:" & smFeed
                ' Example: with Total Units of 960 and every month left at 0, nothing is
                ' recognized until the final month, which takes all 960 units.
                sReply &= "          Total Units = 960 based upon future reductions at an unknown rate." & smFeed
                sReply &= "          Set Monthly Units to 0 or leave them blank (nothing)." & smFeed
                sReply &= "          At the end of each month, enter that month's Monthly Units including 0 if none were used." & smFeed
                sReply &= "          When Monthly Units are blank or 0, the system does not recognize any " & saFName(4) & ".  The system waits until the final month to recognize any/all unentered Units, thus allowing you enter Monthly Units on a monthly basis." & smFeed
                ' The caution is about timing: once Monthly Posting has used a month, changing
                ' that month's units needs another posting run for the same month.
                sReply &= "                Caution:  Once Monthly Posting has been run for a month, it is too late to change Monthly Units from blank or 0 unless you run another Monthly Posting (for the same month)." & smFeed
                sReply &= smFeed
                sReply &= cmBold & "Non-Monthly recognition - Quarterly, bi-monthly, annually ...." & smFeed
                sReply &= "     " & modAmoType & " can occur on an other than monthly basis." & smFeed
                sReply &= "     To accomplish this, enter Total Units of 100, representing Percent.  Enter Monthly Units in the months you want recognition to occur and zero in the Months you don't want to recognize anything." & smFeed
                sReply &= "        Example:" & smFeed
                sReply &= "          Quarterly recognition" & smFeed
                sReply &= "          Total Units = 100" & smFeed
                ' Four months of 25 add up to the Total Units of 100, so the whole amount is
                ' recognized across those four months. The months left at 0 recognize nothing.
                sReply &= "          Set 25 into 4 of the months, leaving other months at 0." & smFeed
                ' Each of the four months recognizes 25 divided by 100, which is one quarter of
                ' the amount.
                sReply &= "          Each month with 25 will recognize 25/100 or 25%" & smFeed
                sReply &= "     You can enter Monthly Units (including 0) into any month to create a recognition pattern of any kind and frequency." & smFeed
                sReply &= smFeed
                sReply &= cmBold & "Extend the Term:" & smFeed
                sReply &= "If Units remain at the end of the Term, you can:" & smFeed
                sReply &= "     1) Do nothing.  The system will recognize remaining " & saFName(26) & " in full." & smFeed
                ' Extending the term is limited to the case where the final month has not yet been
                ' booked, and it is done through the F8 Adjustment on the F70 page.
                sReply &= "     2) Extend the Term (only if the final month " & modAmoType & " has not been booked to the general ledger)." & smFeed
                sReply &= "        On the Field Editing screen, select ""Adjustment F8"" and extend the Term, then modify/enter Units for the additional remaining Term." & smFeed
                sReply &= "     You can Extend the original Term or remaining Term at any time for any purpose utilizing ""Adjustment F8""." & smFeed
                sReply &= smFeed
                ' Two feeds leave extra space before the closing "How it works" section.
                sReply &= smFeed
                sReply &= cmBold & "How it works" & smFeed
                ' Example: Total Units of 650 hours and 65 hours used in a month give 65 / 650 =
                ' 10 percent of saFName(4) for that month.
                sReply &= "Each month, the system divides Monthly Units  by Total Units to derive a percentage.  This percentage is multiplied by " & saFName(4) & " to determine how much " & saFName(4) & " to recognize in the given month." & smFeed
                sReply &= "     If the total of Monthly Units is less than Total Units, the system recognizes the remaining " & saFName(4) & " in the final month." & smFeed
                ' The storage of unit values inside field 6 is described here as text for the
                ' user. This function only shows it.
                sReply &= "     The system keeps track of Total Units and Monthly Units by appending the values to Method in Field 6." & smFeed
                sReply &= smFeed
                sReply &= "The easiest way to comprehend is to enter Total Units followed by a few Monthly Units." & smFeed
                sReply &= "     Each time you enter or change Monthly Units, the system will redisplay the " & modAmoType & " schedule." & smFeed
                sReply &= smFeed

            Case "F60"
                ' The F60 page is reached from the first cmLink on the F00 page. It shows two ways
                ' to bring in existing records: recalculate from day one, or keep the current
                ' balance through the Alternate fields.
                sReply &= cmBold & cmFont12 & "Convert existing records" & smFeed
                ' The title is followed by SCF(), AndAnd() and SI() in that order. The F80 page
                ' appends the same three calls in the same order.
                sReply &= SCF()
                sReply &= AndAnd()
                sReply &= SI()
                sReply &= smFeed
                sReply &= "When adding an existing record to this system," & smFeed
                ' The two numbered options here match the two numbered headings further down, so
                ' their wording and numbers must stay in step.
                sReply &= "     1) Current " & saFName(26) & " can be recalculated from day one" & smFeed
                sReply &= "        and/or" & smFeed
                sReply &= "     2) Current " & saFName(26) & " can be preserved.  The following shows how to do both." & smFeed
                sReply &= smFeed
                sReply &= smFeed
                sReply &= cmBold & cmFont12 & "1)  Recalculate Current " & saFName(26) & smFeed
                sReply &= modAmoType & " from day one, along with current " & saFName(26) & " will be calculated by this system using values in these fields:" & smFeed
                sReply &= smFeed
                sReply &= "     The initial/original" & smFeed
                sReply &= cmBold & "     " & saFName(4) & smFeed
                ' BeginDate and Term are literal words, unlike the saFName(4) line above them, so
                ' a rename of those fields does not reach these lines.
                sReply &= cmBold & "     BeginDate" & smFeed
                sReply &= cmBold & "     Term" & smFeed
                sReply &= smFeed
                ' The Trial Balance check suggested here comes back in the page's closing
                ' paragraph, which mentions the month end again.
                sReply &= "After adding a few records, run the Trial Balance report.  Set the calculation date to your most recent month end to obtain an idea of what differences  might exist for Current " & saFName(26) & " and Accumulated." & smFeed
                sReply &= "     You can always revert to the next option if the difference warrants the effort." & smFeed
                sReply &= smFeed
                sReply &= "It is not unusual for clients to discover that due to having had ""several hands in the pie"" over the years, previous calculations had been incorrect and, as a result, booked a significant recovery." & smFeed
                sReply &= smFeed
                sReply &= "Tip:  More than likely, journal adjustments to your general ledger will need to be made.  If adjustments are sizeable then, instead of posting an adjustment, create a record representing the adjustment amount and write off the adjustment over a period of time." & smFeed
                sReply &= smFeed
                sReply &= cmBold & cmFont12 & "2)  Preserve Current " & saFName(26) & smFeed
                sReply &= "To preserve existing current " & saFName(26) & ", the system still requires these field values:" & smFeed
                sReply &= smFeed
                sReply &= "     The initial/original" & smFeed
                sReply &= cmBold & "     " & saFName(4) & smFeed
                sReply &= cmBold & "     BeginDate" & smFeed
                sReply &= cmBold & "     Term" & smFeed
                sReply &= smFeed
                sReply &= "Additionally, enter the following into these three Alternate fields:" & smFeed
                ' The whole option 2 example assumes September as the current month and August as
                ' the last month end, and the dates below follow from that.
                sReply &= "(assume this is September.  Values are as of August, your most recent month end)" & smFeed
                sReply &= cmBold & "     Alternate BeginDate:" & smFeed
                ' The example dates are built from smYear and passed through ShowAnyDate. The
                ' Alternate BeginDate of 09/01 is the month after the 08/31 month end used on the
                ' following lines.
                sReply &= "        " & ShowAnyDate("09/01/" & smYear) & " (the date to commence a new calculation)" & smFeed
                ' saFName(19) is the Alternate amount field. The F70 page uses the same index for
                ' the amount that Alternate calculations run on.
                sReply &= cmBold & "     " & saFName(19) & ":" & smFeed
                sReply &= "        " & saFName(26) & " as of " & ShowAnyDate("08/31/" & smYear) & " (the new amount to calculate)" & smFeed
                sReply &= cmBold & "     Alternate Term:" & smFeed
                ' The remaining term is taken as of the same 08/31 month end as the amount on the
                ' line before it, so both describe the same point in time.
                sReply &= "        Remaining term in months as of " & ShowAnyDate("08/31/" & smYear) & " (beginning the Alternate BeginDate)" & smFeed
                sReply &= smFeed
                ' September is the first month after the August month end, matching the 09/01
                ' Alternate BeginDate above.
                sReply &= "September's " & modAmoType & " will be calculated using " & saFName(19) & " and Alternate Term." & smFeed
                sReply &= smFeed
                sReply &= "Accumulated will be calculated as:" & smFeed
                sReply &= "     September's " & modAmoType & smFeed
                sReply &= cmBold & "     plus" & smFeed
                ' Worked example: a saFName(4) value of 1,000 and a saFName(19) value of 600 give
                ' 400 as the Accumulated before the Alternate BeginDate.
                sReply &= "     the mathematical result of (" & saFName(4) & " MINUS " & saFName(19) & ")." & smFeed
                sReply &= smFeed
                ' This line restates the subtraction from the line before it in terms of the
                ' original and current remaining balance.
                sReply &= "     '" & saFName(4) & " MINUS " & saFName(19) & "' could otherwise be stated as Original " & saFName(26) & " minus Current " & saFName(26) & ".  Any difference between the two represents Accumulated " & modAmoType & " prior to the Alternate BeginDate." & smFeed
                sReply &= smFeed
                ' August is named here as the month end of the example, so this line must change
                ' along with the example dates.
                sReply &= "Again, it is suggested that several records be created and a Trial Balance report run using a Calculation Date as of your most recent month end (August in the example)." & smFeed
                sReply &= smFeed

            Case "F70"
                ' The F70 page is reached from the F00 link and the F8 key line. It shows the
                ' difference between new and existing records and how the Alternate fields carry
                ' an adjustment.
                sReply &= cmBold & cmFont12 & "F8 Adjustment" & smFeed
                sReply &= SCF()
                sReply &= smFeed
                sReply &= "Quite often, something will affect a record after it has been entered onto the system, thereby requiring an adjustment to the record." & smFeed
                sReply &= "For an existing record, the system can automatically perform the following changes:" & smFeed
                sReply &= smFeed
                ' Each bullet here is bold and uses the two-space smdot prefix, listing the four
                ' kinds of adjustment.
                sReply &= cmBold & "  " & smdot & " Partial refund/credit" & smFeed
                sReply &= cmBold & "  " & smdot & " Additional funding/disbursement/debit" & smFeed
                sReply &= cmBold & "  " & smdot & " Term change or a need to write-off the record" & smFeed
                sReply &= cmBold & "  " & smdot & " Change the Method" & smFeed
                sReply &= smFeed
                sReply &= "When funds are involved, the system assumes that general ledger posting of those funds has occurred outside this system." & smFeed
                sReply &= smFeed
                sReply &= "Adjusting a record depends upon it's status as a New record or an Existing record, regardless of whether it was created on this system, imported or converted." & smFeed
                sReply &= smFeed
                sReply &= cmBold & cmFont12 & "Adjusting a New Record" & smFeed
                sReply &= "A new record is defined as:" & smFeed
                sReply &= "  " & smdot & " A record that has just been created" & smFeed
                sReply &= "      or" & smFeed
                sReply &= "  " & smdot & " A record that has not gone through Monthly Posting yet or" & smFeed
                sReply &= "      or" & smFeed
                sReply &= "  " & smdot & " A record that has gone through Monthly Posting but its " & modAmoType & " HAS NOT been posted to the general ledger." & smFeed
                sReply &= smFeed
                ' This paragraph is the reason new records need no F8 Adjustment: each Monthly
                ' Posting recalculates from the current field values.
                sReply &= "If the above applies, any field value can be edited at will because the next time, as well as every time Monthly Posting is run, new calculations will be performed using field values as they then exist." & smFeed
                sReply &= smFeed
                sReply &= cmBold & cmFont12 & "Adjusting an Existing Record" & smFeed
                sReply &= "An existing record is defined as a record that" & smFeed
                sReply &= "     has been included in a Monthly Posting report" & smFeed
                sReply &= "      and" & smFeed
                sReply &= "     calculation results HAVE BEEN posted to the general ledger." & smFeed
                sReply &= smFeed
                ' The text names saFName(4) and saFName(26) through the field table, but Term as
                ' literal text.
                sReply &= "A change to " & saFName(4) & ", " & saFName(26) & ", Term and related fields for an existing record is a little more involved in order to keep the system in agreement with the general ledger.  The F8 Adjustment screen will automatically address all required fields." & smFeed
                sReply &= smFeed
                sReply &= cmBold & cmFont12 & cmGreen & "F8 Adjustment screen" & smFeed
                sReply &= "This screen is accessible on the Field Editing screen and will automatically adjust a record.  You will be asked a few questions regarding general ledger status, as well as the type of adjustment being requested." & smFeed
                sReply &= smFeed
                sReply &= "To accommodate an adjustment, the system uses the Alternate fields:" & smFeed
                sReply &= smFeed
                sReply &= cmBold & "     Alternate BeginDate" & smFeed
                sReply &= "         instructs the system to begin calculations as of this date instead of the BeginDate." & smFeed
                sReply &= smFeed
                sReply &= cmBold & "     " & saFName(19) & smFeed
                ' When saFName(19) is not zero, field 4 is used only for the prior Accumulated
                ' subtraction explained a few lines below.
                sReply &= "         if other than zero, is the ONLY amount upon which " & modAmoType & " will be calculated.  The " & saFName(4) & " field is no longer used, except for determining prior Accumulation, discussed below." & smFeed
                sReply &= smFeed
                sReply &= cmBold & "     Alternate Term" & smFeed
                sReply &= "         is the remaining term for an " & saFName(19) & smFeed
                sReply &= "            which is often the value in Calculated field 'MonthsToGo'." & smFeed
                ' Methods 3 and 7 are named literally as the date-to-date case, where the
                ' Review/Maturity date takes the place of the remaining term.
                sReply &= "               (for Method 3 or 7, Date to Date, Review/Maturity date is instead used)" & smFeed
                sReply &= smFeed
                sReply &= "When Alternate fields are in use, the system keeps track of prior Accumulated by subtracting " & saFName(19) & " from " & saFName(4) & "." & smFeed
                ' Example: a field 4 value of 990 and a field 19 value of 590 give a Prior
                ' Accumulated of 400.
                sReply &= "     Prior Accumulated equals " & saFName(4) & " minus " & saFName(19) & smFeed
                sReply &= cmItalic & "       (whether calculations by this system were ever performed or not)" & smFeed
                sReply &= "     Think of it as: Original " & saFName(26) & " minus Current " & saFName(26) & " equals prior Accumulation." & smFeed
                sReply &= smFeed
                sReply &= cmBold & cmFont12 & "To increase or decrease " & saFName(26) & smFeed
                sReply &= "When making an Adjustment, such as for a refund, we typically think about changing the " & saFName(26) & "." & smFeed
                sReply &= smFeed
                sReply &= "However, in this system, " & saFName(26) & " is ALWAYS a calculation result." & smFeed
                sReply &= "     Therefore, while the " & saFName(26) & " field can be edited, any value entered into a Calculated field will be replaced during a Monthly Posting report." & smFeed
                sReply &= smFeed
                sReply &= "To adjust " & saFName(26) & ":" & smFeed
                sReply &= "     " & saFName(4) & " field must also be addressed, which makes sense because, when a refund/credit for an asset is processed, for example, the amount actually paid for the item has decreased." & smFeed
                sReply &= smFeed
                sReply &= cmBold & "Example:" & smFeed
                sReply &= "Using a refund/credit as an example, the following is what the Adjustment program does:" & smFeed
                sReply &= "     1) Assume the general ledger has not been updated using Monthly Posting yet." & smFeed
                sReply &= smFeed
                sReply &= "     2) A credit in the amount of $10.00 has been received and credited to the appropriate general ledger asset account." & smFeed
                sReply &= smFeed
                sReply &= "     3) On the Adjustment screen, you have instructed the program to Decrease " & saFName(4) & " by 10.00." & smFeed
                sReply &= smFeed
                sReply &= "The Adjustment screen will then display the following:" & smFeed
                ' The field name is bolded and cmSplit separates it from the explanation, the same
                ' label layout as the F00 key list.
                sReply &= cmBold & "     " & saFName(4) & " " & cmSplit & "field, reduced by the 10.00 (which makes it 10.00 less than " & saFName(4) & " on last month's Trial Balance)." & smFeed
                sReply &= smFeed
                sReply &= cmBold & "     Alternate Date  " & cmSplit & "became the 1st of this, the current month." & smFeed
                sReply &= smFeed
                sReply &= cmBold & "     " & saFName(10) & "  " & cmSplit & "became the " & saFName(26) & " from last month's trial, minus the 10.00." & smFeed
                sReply &= "        (both " & saFName(4) & " AND " & saFName(26) & " were decreased by 10.00)" & smFeed
                sReply &= smFeed
                ' MonthsToGo is the calculated field named earlier on this page as the usual
                ' source of the Alternate Term.
                sReply &= cmBold & "     Alternate Term  " & cmSplit & "became last month's Trial Balance MonthsToGo (remaining term)." & smFeed
                sReply &= smFeed
                ' In the example, the 10.00 credit lowers both saFName(4) and saFName(19). Their
                ' difference, which is the Prior Accumulated, is therefore unchanged.
                sReply &= cmBold & "     Prior Accumulated  " & cmSplit & "still equals last month's Trial Balance Accumulated which, as discussed above, is now calculated by subtracting " & saFName(19) & " from " & saFName(4) & " (remember: both were reduced by the 10.00)." & smFeed
                sReply &= smFeed
                sReply &= "Additionally, the system displays what will be calculated this month:" & smFeed
                ' The monthly amount is calculated from the Alternate amount and the Alternate
                ' Term, not from field 4.
                sReply &= cmBold & "     " & saFName(24) & "  " & cmSplit & "reflects one month " & saFName(24) & " calculated by using " & saFName(19) & " and Alternate Term." & smFeed
                sReply &= smFeed
                ' Example: an Alternate amount of 590 and a monthly amount of 59 leave an Ending
                ' balance of 531.
                sReply &= cmBold & "     Ending " & saFName(26) & " " & cmSplit & "equals " & saFName(19) & " minus " & saFName(24) & "." & smFeed
                sReply &= smFeed
                ' Continuing the example: a Prior Accumulated of 400 plus 59 gives a Total
                ' Accumulated of 459.
                sReply &= cmBold & "     Total Accumulated  " & cmSplit & "equals Prior Accumulated plus the newly calculated " & saFName(24) & "." & smFeed
                sReply &= smFeed
                sReply &= cmBold & cmFont12 & "Adjusting Term/Remaining Term" & smFeed
                sReply &= "     1) Select the Term option on the Adjustment screen." & smFeed
                sReply &= smFeed
                sReply &= "     2) Enter a new Term/Remaining Term." & smFeed
                sReply &= "        The system will do the same as in the above example, except:" & smFeed
                ' For a term change the amounts stay as they are and only the Alternate Term is
                ' new, unlike the refund example above.
                sReply &= "            " & saFName(4) & " and " & saFName(26) & " will not be reduced." & smFeed
                sReply &= "            Alternate Term will be set to the value you entered." & smFeed
                ' With a Term of 1, the whole remaining amount is recognized in a single month.
                sReply &= cmItalic & "              (to write off a record, set the new Term to 1 month)" & smFeed
                sReply &= smFeed
                sReply &= cmBold & cmFont12 & "Saving the Adjustment" & smFeed
                sReply &= "Upon saving the Adjustment, you'll be returned to the Field Editing screen, where the First Year " & modAmoType & " automatically displays a projection to illustrate the result of this and future month calculations." & smFeed
                sReply &= smFeed
                sReply &= "Calculated field values:" & smFeed
                ' saFName(23) and saFName(24) are the calculated fields that an adjustment resets,
                ' and both names come from the field table.
                sReply &= "     " & saFName(23) & " is set equal to the last day of the calculated ""as of"" month." & smFeed
                sReply &= "     " & saFName(24) & " is set to 0.00 to indicate an adjustment." & smFeed
                sReply &= "     Other calculated fields are set to values reflecting the Adjustment amount." & smFeed
                sReply &= smFeed
            Case "F80"
                ' The F80 page is linked from F00 only when smAPPU is not "FXQ". It covers setting
                ' up an Accrual record, balancing against the Accumulated column, disbursement
                ' records and reconciling them.
                sReply &= cmBold & cmFont12 & "Accrual records" & smFeed
                sReply &= SCF()
                sReply &= AndAnd()
                ' The same three calls as on the F60 page follow the title, in the same order.
                sReply &= SI()
                sReply &= smFeed
                sReply &= "The System can Accrue monthly expense for an item which will be funded in the future." & smFeed
                sReply &= "Items such as:" & smFeed
                sReply &= "     Taxes" & smFeed
                sReply &= "     Audit fees" & smFeed
                sReply &= "     Other anticipated future fundings" & smFeed
                sReply &= smFeed
                sReply &= "If more than a few Accrual records are to be maintained, they are more easily managed if in their own separate Company/File (contact us regarding a separate file)." & smFeed
                sReply &= smFeed
                sReply &= cmBold & "Create a record" & smFeed
                sReply &= smFeed
                sReply &= "To establish an Accrual, simply create a new record." & smFeed
                sReply &= "Set the following field values accordingly:" & smFeed
                sReply &= "     " & saFName(4) & ": The total cost amount to accrue" & smFeed
                sReply &= "        the estimated or actual amount to eventually be funded." & smFeed
                sReply &= "     Begin Date: When to commence accruing, generally the current month." & smFeed
                ' The 12 months is an example for an annual accrual, written as text. The Term
                ' itself comes from the record.
                sReply &= "     Term: The period over which the accrued expense is to be recognized, generally 12 for an annual accrual." & smFeed
                sReply &= "     General Ledger to Debit: An expense account number." & smFeed
                sReply &= "     General Ledger to Credit: A liability/reserve/payable account number." & smFeed
                sReply &= "        The credit balance in this account will increase each month." & smFeed
                sReply &= smFeed
                sReply &= cmBold & "Balancing Accruals" & smFeed
                ' For accruals the Accumulated column is the one to compare, because the liability
                ' grows each month instead of shrinking.
                sReply &= "The value of an accrual item increases over time.  Therefore, on the Trial Balance, the column to compare with the General Ledger number(s) to Credit is the Accumulated Column (not the " & saFName(26) & " column as is done with Prepaids and Fixed Assets)." & smFeed
                sReply &= smFeed
                sReply &= cmBold & "Accrual disbursements" & smFeed
                sReply &= smFeed
                sReply &= "If an Accrual record is likely to experience disbursements during its term, then also use the following field:" & smFeed
                sReply &= "     Record Link field: Enter its System assigned ID number into this field." & smFeed
                sReply &= smFeed
                sReply &= "As interim funding occurs, create a new record for each disbursement.  Set Disbursement record field values as follows:" & smFeed
                sReply &= "     " & saFName(4) & ": The amount of the disbursement/interim payment, as a positive number." & smFeed
                sReply &= "     Begin Date: The disbursement date." & smFeed
                ' Method 4 here ties to the F02 page, which excludes Method 4 from the
                ' negative-flag rule, and to the negative Accumulated described in the next
                ' numbered points.
                sReply &= "     Method: 4  (instructs the System this is an Accrual Disbursement record):" & smFeed
                sReply &= "        1) A Disbursement record " & saFName(4) & " will never be included within the Journal Voucher or upload processing." & smFeed
                sReply &= "           Your Accounts Payable would have posted it against the Accrual record's liability/reserve/payable account." & smFeed
                sReply &= "        2) A Disbursement record " & saFName(4) & " will appear as negative Accumulated on the Trial Balance, due to being Method 4." & smFeed
                sReply &= "           This will reduce the Accumulated value at the subtotal level for the General Ledger to Credit account number." & smFeed
                ' A Term of 1 means the whole disbursement is handled in a single month.
                sReply &= "     Term: 1 month." & smFeed
                sReply &= "     General Ledger to Debit: The word 'Paid' or 'Funded' or even leave blank - any consistent value." & smFeed
                sReply &= "     General Ledger to Credit: The liability/reserve/payable account number of the Accrual record." & smFeed
                ' The link points from each disbursement to its Accrual record's ID, which is what
                ' the Link Report groups by.
                sReply &= "     Record Link field: The ID number of the Accrual record for/from which the disbursement is being recorded." & smFeed
                sReply &= smFeed
                sReply &= cmBold & "Reconciling Accruals with disbursements" & smFeed
                sReply &= smFeed
                sReply &= "To determine individual Accrual record values based upon their Disbursements to date, run:" & smFeed
                sReply &= "     Link Report: Records grouped by Record Link Key" & smFeed
                ' Example: an Accrual record with 600 Accumulated and a linked disbursement of 250
                ' gives a subtotal of 350 for that ID.
                sReply &= "        A subtotal will be provided for each Accrual record ID number, wherein Disbursement record negative " & saFName(4) & "s, due to their Method of 4, will be subtracted from each Accrual record's Accumulated." & smFeed
                sReply &= smFeed
            Case "F96"
                ' iThru is the last field number listed by the loop below. It defaults to 15 and
                ' is 17 when smAPPU is "FXQ" or "LSQ".
                Dim iThru As Integer = 15
                ' The two tests are separate If statements. Any smAPPU value other than "FXQ" or
                ' "LSQ" leaves iThru at 15.
                If smAPPU = "FXQ" Then iThru = 17
                If smAPPU = "LSQ" Then iThru = 17
                ' This heading uses cmfont14 and is larger than the 12-point field headings the
                ' loop below adds.
                sReply &= cmBold & cmfont14 & cmGreen & "Additional Reporting Fields" & smFeed
                sReply &= SCF()
                sReply &= AndAnd()
                ' This page appends SD() where F60 and F80 append SI(), after the same first two
                ' calls.
                sReply &= SD()
                sReply &= smFeed
                sReply &= "Most additional reporting fields have their own Description File." & smFeed
                sReply &= smFeed
                sReply &= "Description Files provide text description for code values plus names for general ledger accounts." & smFeed
                ' Doubled quotes put literal quotation marks around the sample report text.
                sReply &= "   For instance, instead of viewing a report displaying ""Totals for Code: 001""." & smFeed
                sReply &= "       Code ""001"" could have an entry in a Description File to clarify its value:" & smFeed
                sReply &= "           Totals for Code: 001 MyCode001Description." & smFeed
                sReply &= smFeed
                sReply &= "Description Files are accessed and maintained from the System Menu." & smFeed
                sReply &= smFeed
                sReply &= "When editing a record, a field code value can be be copy/pasted from its Description File." & smFeed
                sReply &= smFeed
                ' This paragraph closes the general part. Everything after it comes from the field
                ' loop.
                sReply &= "Description File entries are not required.  That is, a field value can be entered regardless of whether a Description exists." & smFeed
                ' The loop covers fields 13 through iThru. That is three fields (13 to 15) by
                ' default and five (13 to 17) for FXQ or LSQ. Each gets its heading from saFName
                ' and its text from ModCustomerFunFIeldHelp.
                For i As Integer = 13 To iThru
                    sReply &= smFeed
                    ' Each field heading is bold, 12-point and green, and the text for that field
                    ' follows it directly.
                    sReply &= cmBold & cmFont12 & cmGreen & saFName(i) & smFeed
                    ' The "A" argument is the same one F21 and F22 pass for their field help.
                    sReply &= ModCustomerFunFIeldHelp(i, "A")
                Next
                ' One feed closes the page after the last field in the loop.
                sReply &= smFeed
            Case "F97"
                ' Plain assignment drops any header, so the listing starts with its own title.
                sReply = cmFont12 & cmGreen & cmBold & "Field Name Listing" & smFeed
                sReply &= smFeed
                ' The italic note explains why a short name is listed next to each full name.
                sReply &= cmItalic & cmFont08 & "Short names are used mainly for column headers." & smFeed
                ' Field numbers run from 1 to imMaxFields inclusive, so saFName, saShortFName and
                ' iaFLen must all accept index imMaxFields.
                For i As Integer = 1 To imMaxFields
                    ' Fields whose iaFLen entry is zero are left out of the listing.
                    If iaFLen(i) <> 0 Then
                        ' The Integer i is converted to text by the & operator.
                        sReply &= cmBold & i & "  " & saFName(i) & "     " & cmSplit & "Short name: " & saShortFName(i) & smFeed
                        ' A blank line follows each listed field, so entries are spaced evenly.
                        sReply &= smFeed
                    End If
                Next
                sReply &= smFeed
            Case "F98"
                ' F98 and F99 produce the same output, since both call modFunFieldDocumentation
                ' with False.
                sReply &= modFunFieldDocumentation(False)
                ' The trailing feed is added after the whole returned field documentation.
                sReply &= smFeed
            Case "F99"
                sReply &= modFunFieldDocumentation(False)
                sReply &= smFeed
        End Select

        'documentation
        If sReply <> "" Then
            ' Assigning to the function name sets the return value.
            PfunModDocF = sReply
        Else
            ' In a nested call, where imDocLoop is above 1 and no header is added, an unmatched
            ' code returns this message. The calling page then receives this text as the result of
            ' its call.
            PfunModDocF = "Documentation F not found"
        End If

    End Function


End Module
