' Builds the help text for the Detail Loans feature as one formatted string, chosen by a section
' key such as "D00" or "D0A". Each Case appends its own paragraphs, with moddata formatting
' markers before headings and moddata.smFeed ending each line. Several sections pull in others by
' calling the function recursively, so "D30" expands through "D00", "D10" and "D01" into all
' eighteen column sections. The counter ModDocumentation.imDocLoop is shared across these calls:
' only a call that finds it at 1 adds the top heading, and every call raises it. Field names come
' from the arrays saFNameDetail and moddata.saFName at call time, so the text shows whatever names
' those arrays hold then.
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Partial Module ModLSBO
    ''' <summary>
    ''' Returns the assembled text for the key in sNumber, or a not-found message. Keys are matched
    ''' by Select Case against the literal strings below, and any key without a Case adds nothing
    ''' beyond the optional heading.
    ''' </summary>
    Friend Function PfunModLSQDocD(sNumber As String) As String
        '*  Documentation for Detail Loans
        Dim sResult As String = ""
        ' The heading is added only when the shared counter is exactly 1, which a caller sets
        ' before asking for a top-level section. Nested calls from the Cases below see a larger
        ' value and so never repeat the heading.
        If ModDocumentation.imDocLoop = 1 Then
            ' The font, bold and green markers are concatenated ahead of the heading text and
            ' smFeed after it; the headings further down follow the same marker pattern.
            sResult = moddata.cmFont12 & moddata.cmBold & moddata.cmGreen &
                "Detail Loans" & moddata.smFeed
            ' A second smFeed leaves an empty line between the heading and the first section.
            sResult = sResult & moddata.smFeed
        End If
        ' Incremented on every call, recursive ones included, and never reset here. Example:
        ' starting at 1, a request for "D30" runs D30, D00, D10, D01 and the eighteen column
        ' sections, 22 calls in all, and leaves the counter at 23; a second request made without
        ' resetting it gets no heading.
        ModDocumentation.imDocLoop += 1

        ' Keys fall into three groups: D30, D00, D10 and D01 add prose and then delegate to other
        ' keys; D0A through D0R each describe one worksheet column; any other key matches no Case.
        Select Case sNumber

            ' Overview section. Its text ends by appending D10, so asking for D00 also yields the
            ' record description and every column section.
            Case "D00"
                '*  Documentation for Detail Loans upload overview
                sResult = sResult &
                 "Detail Loans can be maintained in an Excel file to support and even update LSBO records (a LSBO record represents a Pool of loans).  Detail Loans are not required by the system.  Nor is it required that all Detail Loans representing a Pool be maintained.  A Detail Loan can be a single loan.  Or it can represent the sum or net average total of multiple loans within the Pool." & moddata.smFeed &
                 "     For example:  If a LSBO Pool record represents 100 loans of which 30 have a note rate of 5.5% and 70 a note rate of 6.0%, you could:" & moddata.smFeed &
                 "     1) Not maintain any Detail Loans." & moddata.smFeed &
                 "     2) Maintain 100 Detail Loans." & moddata.smFeed &
                 "     3) Maintain 2 Detail Loans, one with a loan count of 30 at 5.5% with a balance equal to their sum and another with a loan count of 70 at 6.0% and the sum of their balances." & moddata.smFeed &
                 "     4) Maintain other combinations meaningful to your needs." & moddata.smFeed &
                 "     5) Maintain data in some columns but not others." & moddata.smFeed
                ' Subheadings inside D00 use only the bold marker, while section titles such as
                ' those of D01 and D10 add the green and 12 size markers.
                sResult = sResult & moddata.smFeed
                sResult = sResult & moddata.cmBold & "Detail Loans File" & moddata.smFeed
                ' smLSBODetailLoansFileName is read when this text is built, so the help shows
                ' whatever file name the module holds at that moment.
                sResult = sResult &
                    "After importing Detail Loans successfully and ""Finished F4"", the system will:" & moddata.smFeed &
                    moddata.smdot & "   Save Detail Loans in file:" & moddata.smFeed &
                    "          " & smLSBODetailLoansFileName & " (additionally, when Monthly Posting for LSBO records is performed, the system saves current Detail Loan records in a History File in order for Detail Loans to be retrieved and reported ""as of"" a previous month)." & moddata.smFeed &
                    moddata.smdot & "   Update LSBO records flagged to do so by Detail Loans." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & moddata.cmBold & "UPDATING LSBO Records" & moddata.smFeed
                ' The update rules stated here, the Y or y flags and Column D above 0, are plain
                ' text. Nothing in this function checks or computes them, so any change to those
                ' rules has to be made by hand in these strings.
                sResult = sResult &
                "During the file save process, the system will also update LSBO records using Detail Loan values based on Column E and/or Column J flags." & moddata.smFeed &
                "In order to be updated, Column E and/or J must contain ""Y or y""." & moddata.smFeed &
                "AND" & moddata.smFeed &
                "at least one Detail Loan record must contain appropriate values." & moddata.smFeed &
                "     Column E = ""Y or y"":" & moddata.smFeed &
                "     Loan count:  If at least one Loan Detail record Column D contains a number greater than 0 (zero), the sum of all Column D values meeting the same criteria will update Field 35, Loan Count, in the LSBO ID number in Column A.  Otherwise, the LSBO record will not be changed." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                ' Field numbers 21 and 66 are written literally into this text rather than taken
                ' from the name arrays, unlike the column sections below, which build their field
                ' names from the arrays.
                sResult = sResult &
                "     Column J = ""Y or y"":" & moddata.smFeed &
                "     Pool Rate:  If at least one Loan Detail record Column H, Current Balance, is greater than 0.00 and Column I, Current Rate, is greater than 0.00000, a dollar weighted average rate consisting of all Detail Loans meeting the same criteria will be calculated and update the Pool Rate and Accrual Rate (adjusted by Service Fee) Fields 21 and 66 in the LSBO ID number in Column A.  Otherwise, the LSBO record will not be changed." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                ' The Tip heading combines the bold and green markers without the 12 size marker.
                sResult = sResult & moddata.cmBold & moddata.cmGreen & "     Tip!" & moddata.smFeed &
                "      LSBO records can be updated with a single Detail Loan row in the Excel file." & moddata.smFeed &
                "          Example:  If the Excel file contains 12 Detail Loans supporting a LSBO record, each Detail Loan could have ""1"" in Column D, Loan count" & moddata.smFeed &
                "           or" & moddata.smFeed &
                "          a single Detail Loan could have ""12"" in Column D and the remaining Detail Loans a Column D value of blank." & moddata.smFeed &
                "          The same methodology holds true regarding Balance and Rate (which could be a dollar weighted rate of multiple loans comprising the Balance)." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                ' Recursion into D10 nests the record introduction and the column list inside the
                ' overview. D10 never calls back into D00, so the chain ends.
                sResult = sResult & PfunModLSQDocD("D10")
                sResult = sResult & moddata.smFeed
            ' Column list. Calls the column sections one by one in letter order; this order is the
            ' order in which they appear in the help, and a new column needs both a new Case below
            ' and a line in this list.
            Case "D01"
                '*  Worksheet column values
                sResult = sResult & moddata.cmBold & moddata.cmGreen & moddata.cmFont12 & "Worksheet column values" & moddata.smFeed
                sResult = sResult & PfunModLSQDocD("D0A")
                sResult = sResult & PfunModLSQDocD("D0B")
                sResult = sResult & PfunModLSQDocD("D0C")
                sResult = sResult & PfunModLSQDocD("D0D")
                sResult = sResult & PfunModLSQDocD("D0E")
                sResult = sResult & PfunModLSQDocD("D0F")
                sResult = sResult & PfunModLSQDocD("D0G")
                sResult = sResult & PfunModLSQDocD("D0H")
                sResult = sResult & PfunModLSQDocD("D0I")
                sResult = sResult & PfunModLSQDocD("D0J")
                sResult = sResult & PfunModLSQDocD("D0K")
                sResult = sResult & PfunModLSQDocD("D0L")
                sResult = sResult & PfunModLSQDocD("D0M")
                sResult = sResult & PfunModLSQDocD("D0N")
                sResult = sResult & PfunModLSQDocD("D0O")
                sResult = sResult & PfunModLSQDocD("D0P")
                sResult = sResult & PfunModLSQDocD("D0Q")
                ' D0R, Column R, is the last entry, making eighteen column sections in all,
                ' counting from A.
                sResult = sResult & PfunModLSQDocD("D0R")
            ' Explains that imported rows start as copies of their LSBO record, then appends D01
            ' for the per-column details.
            Case "D10"
                '*  Detail Loan record field import, abbreviations and names
                sResult = sResult & moddata.cmBold & moddata.cmGreen & moddata.cmFont12 & "Detail Loan Records" & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & "When imported, each Detail Loan is initialized as a copy of its Column A LSBO record ID number.  In other words, each Detail Loan begins as the LSBO record.  All field values in both are at first identical." & moddata.smFeed
                sResult = sResult & "     Because the Detail Loan starts out as a copy, the Detail Loan record contains ""default"" values.  Therefore, for some worksheet columns, a ""blank"" cell value will be ignored.  For instance, if Column B, Servicer Short Name, is blank, the Detail Loan will retain the LSBO record Servicer Name." & moddata.smFeed
                sResult = sResult & "     Some initialized field values, however, need to be set to blank or zero if the worksheet cell is blank." & moddata.smFeed
                sResult = sResult & "     And some of the LSBO donor field values are not made available for reporting because their values wouldn't make sense in included in each Detail Loan, such as accrual, delinquency, unpaid interest and such." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & "The following explains which Column value is imported to which LSBO database Field number, any changes to the Field name and what happens if the Column cell value is blank." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                ' Appending D01 here places the full column list after the introduction. D01 only
                ' calls column sections, so a request for D30 nests at most five calls deep.
                sResult = sResult & PfunModLSQDocD("D01")
            Case "D0A"
                '*  concerns Column A of D.L. worksheet: LSBO Record ID number 
                sResult = sResult & moddata.cmBold & "Column A" & moddata.smFeed
                ' Unlike every other column section, the label here is fixed text rather than an
                ' entry of saFNameDetail.
                sResult = sResult & "LSBO-ID" & moddata.smFeed
                sResult = sResult & "The ID number of the LSBO record to which the Detail Loan points." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & "If cell is blank, the row will not be imported.  A blank cell in column A allows you to use other row cells for other purposes, such as interim column totals or personal notes." & moddata.smFeed
                sResult = sResult & moddata.smFeed
            Case "D0B"
                '*  concerns Column B of D.L. worksheet: LSBO Servicer Short Name (no more than 5 characters)  
                sResult = sResult & moddata.cmBold & "Column B" & moddata.smFeed
                ' saFNameDetail is indexed by LSBO field number, the same index used for
                ' moddata.saFName. Index 1 gives the detail-report name and moddata.saFName(1) the
                ' ordinary name of Field 1. Both arrays must be filled, up to index 35, before
                ' this function runs.
                sResult = sResult & saFNameDetail(1) & moddata.smFeed
                sResult = sResult & "A description to identify the servicer." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                ' Sections where the report name differs show both names side by side. If both
                ' arrays held the same entry, the sentence would read "changed from X to X".
                sResult = sResult & "Imported to Field 1 and, for Detail Loan reporting, the field name is changed from " & moddata.saFName(1) & " to " & saFNameDetail(1) & "." & moddata.smFeed
                ' Columns B, L, N and O say the field keeps the LSBO value when the cell is blank.
                ' The other columns say the field becomes blank, 0, 0.00, 0.00000 or N. Each
                ' statement stands alone per column, so changing blank handling means editing the
                ' matching Case.
                sResult = sResult & "If cell value is blank, the field retains the LSBO " & moddata.saFName(1) & " record value." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & "If you want all Detail Loans to use the LSBO Servicer Name, leave the column values blank.  In order to still identify them on the worksheet, insert a ""blank"" row above the grouping.  Place a description of the group in column B (by leaving column A blank on an identifier row, the import program will skip the identifier row)." & moddata.smFeed
                sResult = sResult & moddata.smFeed
            Case "D0C"
                '*  concerns Column C of D.L. worksheet: LSBO Loan Number
                sResult = sResult & moddata.cmBold & "Column C" & moddata.smFeed
                ' Column C maps to Field 8; the text says a blank cell clears the field rather
                ' than keeping the LSBO value.
                sResult = sResult & saFNameDetail(8) & moddata.smFeed
                sResult = sResult & "The loan number for this Detail Loan." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & "Or, if this Detail Loan represents multiple individual loans, a meaningful group description." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & "Imported to Field 8 and, for Detail Loan reporting, the field name is changed from " & moddata.saFName(8) & " to " & saFNameDetail(8) & "." & moddata.smFeed
                sResult = sResult & "If cell value is blank, field value is blank." & moddata.smFeed
                sResult = sResult & moddata.smFeed
            Case "D0D"
                '*  concerns Column D of D.L. worksheet: Count of loans this detail loan represents
                sResult = sResult & moddata.cmBold & "Column D" & moddata.smFeed
                ' Column D maps to Field 35, the highest index read from either name array in this
                ' function.
                sResult = sResult & saFNameDetail(35) & moddata.smFeed
                sResult = sResult & "Count of loans." & moddata.smFeed
                sResult = sResult & "1 if a single loan." & moddata.smFeed
                sResult = sResult & "47 if this is a group of 47 loans." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & "If Column E is Y or y, the value in this column will be added to other Detail Loans and update Field 35, Loan Count, for the LSBO record." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                ' Only moddata.saFName(35) is shown here, without the "name is changed" sentence
                ' used for Columns B, C, E, G, J, L, M, P, Q and R.
                sResult = sResult & "Imported to Field 35, " & moddata.saFName(35) & moddata.smFeed
                sResult = sResult & "If cell value is blank, field value is 0." & moddata.smFeed
                sResult = sResult & moddata.smFeed
            Case "D0E"
                '*  concerns Column E of D.L. worksheet: Flag to update LSBO record total loan count from detail loan count values
                sResult = sResult & moddata.cmBold & "Column E" & moddata.smFeed
                ' Column E maps to Field 26 and is the flag that the D00 text ties to the Loan
                ' Count update.
                sResult = sResult & saFNameDetail(26) & moddata.smFeed
                sResult = sResult & "Y or y to signify the LSBO record should be updated with the count of loans in Column D." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & "Imported to Field 26 and, for Detail Loan reporting, the field name is changed from " & moddata.saFName(26) & " to " & saFNameDetail(26) & "." & moddata.smFeed
                sResult = sResult & "If cell value is blank, field value N." & moddata.smFeed
                sResult = sResult & moddata.smFeed
            Case "D0F"
                '*  concerns Column F of D.L. worksheet: Original loan balance (only used for reporting)
                sResult = sResult & moddata.cmBold & "Column F" & moddata.smFeed
                ' Column F maps to Field 20 and is described as statistical only, with no part in
                ' either LSBO update.
                sResult = sResult & saFNameDetail(20) & moddata.smFeed
                sResult = sResult & "The original balance, statistical purposes only." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & "Imported to Field 20, " & moddata.saFName(20) & moddata.smFeed
                sResult = sResult & "If cell value is blank, field value is 0.00." & moddata.smFeed
                sResult = sResult & moddata.smFeed
            Case "D0G"
                '*  concerns Column G of D.L. worksheet: Original loan rate (only used for reporting)
                sResult = sResult & moddata.cmBold & "Column G" & moddata.smFeed
                ' Column G maps to Field 11; its blank value is written with five decimals, the
                ' same as Column I's rate.
                sResult = sResult & saFNameDetail(11) & moddata.smFeed
                sResult = sResult & "The original loan rate, statistical purposes only." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & "Imported to Field 11 and, for Detail Loan reporting, the field name is changed from " & moddata.saFName(11) & " to " & saFNameDetail(11) & "." & moddata.smFeed
                sResult = sResult & "If cell value is blank, field value is 0.00000." & moddata.smFeed
                sResult = sResult & moddata.smFeed
            Case "D0H"
                '*  concerns Column H of D.L. worksheet: Current loan balance
                sResult = sResult & moddata.cmBold & "Column H" & moddata.smFeed
                sResult = sResult & saFNameDetail(25) & moddata.smFeed
                sResult = sResult & "The current loan balance." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & "If Column J is Y or y, the balance in this column plus Column I rate will be used to calculate a dollar weighted Pool rate." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & "Imported to Field 25, " & moddata.saFName(25) & moddata.smFeed
                sResult = sResult & "If cell value is blank, field value is 0.00." & moddata.smFeed
                sResult = sResult & moddata.smFeed
            Case "D0I"
                '*  concerns Column I of D.L. worksheet: Current loan rate 
                sResult = sResult & moddata.cmBold & "Column I" & moddata.smFeed
                sResult = sResult & saFNameDetail(21) & moddata.smFeed
                sResult = sResult & "The current rate." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & "If Column J is Y or y, the rate in this column plus Column H balance will be used to calculate a dollar weighted Pool rate." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & "Imported to Field 21, " & moddata.saFName(21) & moddata.smFeed
                sResult = sResult & "If cell value is blank, field value is 0.00000." & moddata.smFeed
                sResult = sResult & moddata.smFeed
            Case "D0J"
                '*  concerns Column J of D.L. worksheet: Flag to update LSBO record Pool rate from loan balance and current loan rates
                sResult = sResult & moddata.cmBold & "Column J" & moddata.smFeed
                ' Column J maps to Field 31; like Column E, a blank cell is stated to become N.
                sResult = sResult & saFNameDetail(31) & moddata.smFeed
                sResult = sResult & "Y or y to signify the LSBO record should be updated with a dollar weighted rate using columns H and I." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & "Imported to Field 31 and, for Detail Loan reporting, the field name is changed from " & moddata.saFName(31) & " to " & saFNameDetail(31) & "." & moddata.smFeed
                sResult = sResult & "If cell value is blank, field value is N." & moddata.smFeed
                sResult = sResult & moddata.smFeed
            Case "D0K"
                '*  concerns Column K of D.L. worksheet: State code 
                sResult = sResult & moddata.cmBold & "Column K" & moddata.smFeed
                ' Column K maps to Field 16; the state examples are literal text with doubled
                ' quotes, so they print inside quotation marks.
                sResult = sResult & saFNameDetail(16) & moddata.smFeed
                sResult = sResult & "A state in which the loan is located, such as ""OH"" for Ohio or ""FL"" for Florida." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & "Imported to Field 16, " & moddata.saFName(16) & moddata.smFeed
                sResult = sResult & "If cell value is blank, field value is blank." & moddata.smFeed
                sResult = sResult & moddata.smFeed
            Case "D0L"
                '*  concerns Column L of D.L. worksheet: Review date
                sResult = sResult & moddata.cmBold & "Column L" & moddata.smFeed
                ' Column L maps to Field 12 and is one of the four columns that keep the LSBO
                ' value when the cell is blank.
                sResult = sResult & saFNameDetail(12) & moddata.smFeed
                sResult = sResult & "Any date by which this loan record should be reviewed." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & "The system provides a report of Detail Loans having a Review Date falling within a requesed range." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & "Imported to Field 12 and, for Detail Loan reporting, the field name is changed from " & moddata.saFName(12) & " to " & saFNameDetail(12) & "." & moddata.smFeed
                sResult = sResult & "If cell value is blank, the field retains the LSBO " & moddata.saFName(12) & " record value." & moddata.smFeed
                sResult = sResult & moddata.smFeed
            Case "D0M"
                '*  concerns Column M of D.L. worksheet:  ReviewCode
                sResult = sResult & moddata.cmBold & "Column M" & moddata.smFeed
                ' Column M maps to Field 10 and is tied to Column L through the Review report
                ' mentioned in the Column L text.
                sResult = sResult & saFNameDetail(10) & moddata.smFeed
                sResult = sResult & "A reason for why a date was entered in Column L.  The reason appears on the Detail Loan Review report." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & "Imported to Field 10 and, for Detail Loan reporting, the field name is changed from " & moddata.saFName(10) & " to " & saFNameDetail(10) & "." & moddata.smFeed
                sResult = sResult & "If cell value is blank, field value is blank." & moddata.smFeed
                sResult = sResult & moddata.smFeed
            Case "D0N"
                '*  concerns Column N of D.L. worksheet:  Type Code 
                sResult = sResult & moddata.cmBold & "Column N" & moddata.smFeed
                ' Column N maps to Field 13; no rename sentence is given, so only
                ' moddata.saFName(13) appears.
                sResult = sResult & saFNameDetail(13) & moddata.smFeed
                sResult = sResult & "A user defined Type Code." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & "A report can be created that groups Detail Loans within each Type Code." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & "Imported to Field 13, " & moddata.saFName(13) & moddata.smFeed
                sResult = sResult & "If cell value is blank, the field retains the LSBO " & moddata.saFName(13) & " record value." & moddata.smFeed
                sResult = sResult & moddata.smFeed
            Case "D0O"
                '*  concerns Column O of D.L. worksheet:  SubType Code
                sResult = sResult & moddata.cmBold & "Column O" & moddata.smFeed
                ' Column O maps to Field 14 and is worded in the same way as Column N, apart from
                ' SubType.
                sResult = sResult & saFNameDetail(14) & moddata.smFeed
                sResult = sResult & "A user defined SubType Code." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & "A report can be created that groups Detail Loans within each SubType Code." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & "Imported to Field 14, " & moddata.saFName(14) & moddata.smFeed
                sResult = sResult & "If cell value is blank, the field retains the LSBO " & moddata.saFName(14) & " record value." & moddata.smFeed
                sResult = sResult & moddata.smFeed
            Case "D0P"
                '*  concerns Column P of D.L. worksheet:  PrivateMortgageInsurance (PMI) Code
                sResult = sResult & moddata.cmBold & "Column P" & moddata.smFeed
                ' Column P maps to Field 9, with both names shown.
                sResult = sResult & saFNameDetail(9) & moddata.smFeed
                sResult = sResult & "A user defined Private Mortgage Insurance company Code." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & "A report can be created that groups Detail Loans within each PMI Code." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & "Imported to Field 9 and, for Detail Loan reporting, the field name is changed from " & moddata.saFName(9) & " to " & saFNameDetail(9) & "." & moddata.smFeed
                sResult = sResult & "If cell value is blank, the field value is blank." & moddata.smFeed
                sResult = sResult & moddata.smFeed
            Case "D0Q"
                '*  concerns Column Q of D.L. worksheet:  Description1
                sResult = sResult & moddata.cmBold & "Column Q" & moddata.smFeed
                ' Column Q maps to Field 2; Columns Q and R share their description text and
                ' differ only in field number.
                sResult = sResult & saFNameDetail(2) & moddata.smFeed
                sResult = sResult & "Additional user defined descriptive data that will appear on Detail Loan reports." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & "Imported to Field 2 and, for Detail Loan reporting, the field name is changed from " & moddata.saFName(2) & " to " & saFNameDetail(2) & "." & moddata.smFeed
                sResult = sResult & "If cell value is blank, field value is blank." & moddata.smFeed
                sResult = sResult & moddata.smFeed
            Case "D0R"
                '*  concerns Column R of D.L. worksheet:  Description2
                sResult = sResult & moddata.cmBold & "Column R" & moddata.smFeed
                ' Column R maps to Field 3 and is the last section called from D01.
                sResult = sResult & saFNameDetail(3) & moddata.smFeed
                sResult = sResult & "Additional user defined descriptive data that will appear on Detail Loan reports." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & "Imported to Field 3 and, for Detail Loan reporting, the field name is changed from " & moddata.saFName(3) & " to " & saFNameDetail(3) & "." & moddata.smFeed
                sResult = sResult & "If cell value is blank, field value is blank." & moddata.smFeed
                sResult = sResult & moddata.smFeed
            ' Help for the menu screen. It adds the screen description and then the whole D00
            ' chain, which makes it the largest section.
            Case "D30"
                '*  concerns selecting Detail Loans on the menu
                sResult = sResult & moddata.cmBold & "Import Detail Loans" & moddata.smFeed
                ' The italic and 08 size markers are used only in this section.
                sResult = sResult & moddata.cmItalic & moddata.cmFont08 & "(selected from the System Menu)" & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & "This screen allows an Excel file worksheet to be opened, Detail Loan records copied from the worksheet and pasted to the software." & moddata.smFeed
                sResult = sResult & moddata.smFeed
                sResult = sResult & moddata.cmBold & "Overview" & moddata.smFeed
                sResult = sResult & PfunModLSQDocD("D00")
        End Select
        ' An empty result means no Case matched and no heading was added. When the counter was 1
        ' on entry, an unknown key still returns just the heading text instead of the not-found
        ' message.
        If sResult <> "" Then
            ' Assigning to the function name sets the return value; execution then continues to
            ' End Function.
            PfunModLSQDocD = sResult
        Else
            ' The caller receives this message as ordinary text, so no exception signals the
            ' unknown key; a parent section that asked for such a key would embed the message in
            ' its own text.
            PfunModLSQDocD = "Documentation " & sNumber & " for LSBODocD not found"
        End If
    End Function
End Module
