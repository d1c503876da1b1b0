' Builds the help and reminder texts shown to users as plain strings. Each function starts from an
' empty string, smFeed or a heading, appends one text line at a time ending in smFeed, and returns
' the whole block. Style markers such as cmBold, cmItalic, cmRed, cmGreen, cmBlue and cmFont10 are
' placed in front of a line's text. Wording depends on module-level values: bmVALREREL574,
' bmVALREREL53IsActive, smUSCchoice, sDebt, smDate and smVALREREL310ExcelMasterFilesFolder. The
' functions assign only their own locals, so the order of calls does not matter, but those module
' values must be set before a call.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.IO

Imports System.Data.OleDb
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Globalization

Imports System.Text 'for ascii
Imports System.Reflection


Partial Module ModDocVALREREL

    ''' <summary>
    ''' Returns a single help line about how a two-digit year entry is expanded. It ends in smFeed,
    ''' so a caller can append it straight after another block without adding its own separator.
    ''' </summary>
    Function pfunModDocUSCYY() As String
        Dim sfeed As String

        sfeed = ""
        ' The doubled quotes inside the literal put real quote characters around /yy and /20yy in
        ' the output.
        sfeed = sfeed & "     A year entry of ""/yy"" (no century) becomes ""/20yy""." & smFeed
        Return sfeed
    End Function

    ''' <summary>
    ''' Static help on how Discount and Premium recognition post against the Column H account, plus
    ''' the separate treatment of Column O Costs. It reads no flags, so for a given smFeed every
    ''' call returns the same text.
    ''' </summary>
    Function pfunModDocFASBDiscount() As String
        Dim sfeed As String

        sfeed = ""
        sfeed = sfeed & "Primarily designed to differentiate between purchased and issued records." & smFeed

        sfeed = sfeed & "    Income: If checked, the Journal Voucher will treat Discount recognition as income and credit the Column H DeferralP&LGL account. " & smFeed
        sfeed = sfeed & "    Expense: If checked, Discount recognition will be a debit to the Column H account. " & smFeed
        ' The text states the sign rule: Premium recognition always takes the opposite side of
        ' Discount recognition, so a Discount credit to Column H pairs with a Premium debit.
        sfeed = sfeed & "Premium recognition will be the opposite of Discount recognition.  If Discount recognition is a credit to Column H account, Premium recognition will be a debit to the Column H account." & smFeed
        ' A bare smFeed adds an empty line that separates the paragraphs; the same pattern is used
        ' in every function here.
        sfeed = sfeed & smFeed
        sfeed = sfeed & "Typically," & smFeed
        sfeed = sfeed & "     Discount recognition to Income indicates the records were purchased." & smFeed
        sfeed = sfeed & "     Discount recognition to Expense indicates the records were issued." & smFeed
        sfeed = sfeed & smFeed
        sfeed = sfeed & "The above applies for Premiums and Discounts only." & smFeed
        sfeed = sfeed & "     For Column O Costs:" & smFeed
        ' The positive and negative Cost lines describe opposite debit and credit roles for
        ' Columns P and Q, mirroring the Par + Cost and Par - Cost treatment.
        sfeed = sfeed & "     Positive Cost is typically an acquisition fee for a purchased bond and is treated as a premium (Par + Cost).  The general ledger number in Column P is typically an Expense account to be debited with the account number in Column Q receiving the offsetting credit." & smFeed
        sfeed = sfeed & "     Negative Cost is typically an issuance cost for an issued bond and is treated as a discount (Par - Cost).  The general ledger number in Column Q is typically an Expense account to be debited with the account number in Column P receiving the offsetting credit." & smFeed
        sfeed = sfeed & "     Note:  During the paste process, if Column O Costs is selected for reporting, the ""Discounts are"" Income or Expense setting is ignored and the selection box is hidden to indicate same." & smFeed
        sfeed = sfeed & smFeed

        Return sfeed
    End Function

    ''' <summary>
    ''' Builds the Include/Exclude help for future Begin Dates. bmVALREREL574 switches each paragraph
    ''' between two wordings. False describes exclusion against the calculation period and says a
    ''' change takes effect on the next import or period change. True describes exclusion fixed at
    ''' import time, also covering UNKNOWN changes, and adds the month-end file tip and the session
    ''' default of Include.
    ''' </summary>
    Function pfunModDocFASBIncludeFutureBegin() As String

        'Primarily to account for records having BEGIN dates greater than 1) calendar month and other dates or 2) initial paste month TO CALCULATE.

        Dim sfeed As String
        ' Holds the noun inserted into step 2 of the Exclude example further down. It is only read
        ' there.
        Dim sPermitDesc As String

        ' Starting from smFeed rather than "" puts an empty line ahead of the bold heading. The
        ' other functions start directly with their first line.
        sfeed = smFeed
        ' "Par" is the default wording. Choices "80", "81" and "84" switch the example to "Face
        ' Value", and when bmVALREREL574 is True, sDebt replaces either one.
        sPermitDesc = "Par"
        Select Case smUSCchoice
            Case "80", "81", "84"
                sPermitDesc = "Face Value"
        End Select

        ' cmBold is put only in front of the heading text; the lines that follow carry no marker
        ' of their own.
        sfeed = sfeed & cmBold & "Future Begin Dates" & smFeed
        ' bmVALREREL574 is tested separately in four places below. The two wordings stay
        ' consistent only because each test reads the same flag.
        If bmVALREREL574 = False Then
            ' The False wording names sDebt and Cost records and also refers to Months to
            ' Calculate. The True wording at the next branch drops both.
            sfeed = sfeed & "Buttons ""Include"" and ""Exclude"" determine if " & sDebt & " and Cost records with a future Begin Date, as it relates to the dropdown Calendar month and Months to Calculate, should appear on the listing and other reports." & smFeed
        Else
            ' This overrides the wording chosen from smUSCchoice, so when bmVALREREL574 is True the
            ' choice codes have no effect on the example text.
            sPermitDesc = sDebt
            sfeed = sfeed & "Buttons ""Include"" and ""Exclude"" determine if records with a future Begin Date, as it relates to the dropdown Calendar month, should appear on the listing and other reports." & smFeed
        End If
        sfeed = sfeed & smFeed
        ' INCLUDE has a single line shared by both flag settings. Only the EXCLUDE paragraph
        ' varies.
        sfeed = sfeed & cmBold & "INCLUDE:" & smFeed
        sfeed = sfeed & "All imported records will appear regardless of a record's Begin Date." & smFeed
        sfeed = sfeed & smFeed
        sfeed = sfeed & cmBold & "EXCLUDE:" & smFeed
        If bmVALREREL574 = False Then
            ' With the flag False, the EXCLUDE paragraph is this one sentence, and the TIP block
            ' is not produced.
            sfeed = sfeed & "Records with a Begin or Action Date greater than the ending Calculation date or period will not be imported." & smFeed
        Else
            ' With the flag True, this sentence, the UNKNOWN line, an empty line and the green TIP
            ' paragraph are appended in that order.
            sfeed = sfeed & sDebt & " And Cost records With a Begin Date greater than the dropdown Calendar beginning month will Not be imported and therefore excluded regardless of changes to the dropdown Calendar month Or ""Months to Calculate""." & smFeed
            sfeed = sfeed & "     Additionally, UNKNOWN changes will be excluded." & smFeed
            sfeed = sfeed & smFeed
            ' Markers combine by plain concatenation, so this heading carries both cmBold and
            ' cmGreen in front of "TIP!".
            sfeed = sfeed & cmBold & cmGreen & "TIP!" & smFeed
            sfeed = sfeed & "The best way to preserve files ""as of"" any month is to save your file each month as a separate file, ideally assigning a file name containing Month and Year, such as ""YYYYMM-File name.xlsx""." & smFeed
            sfeed = sfeed & "     Doing so allows you to set the Dropdown calendar to the desired month and import the corresponding Excel dated file." & smFeed
        End If
        sfeed = sfeed & smFeed
        sfeed = sfeed & cmBold & "When to utilize ""Exclude"":" & smFeed
        sfeed = sfeed & "When calculating ""as of"" a prior month, your current file may include records added subsequent to the desired prior month date.  In order to obtain calculations ""as of"" the prior date, records which were added after that date can be excluded by choosing the ""Exclude"" button." & smFeed
        sfeed = sfeed & "Example:" & smFeed
        sfeed = sfeed & "     1) This is June,  Your file includes records added during the current year." & smFeed
        ' Traced case: smUSCchoice "81" with the flag False gives "Face Value". Choice "10" with
        ' the flag False gives "Par". Any choice with the flag True gives the current sDebt value.
        sfeed = sfeed & "     2) You want to see what your file, including " & sPermitDesc & " and other totals, looked like as of last December." & smFeed
        sfeed = sfeed & "     3) Click the ""Exclude"" button." & smFeed
        sfeed = sfeed & "     4) Set the dropdown Calendar month to December of last year." & smFeed
        sfeed = sfeed & "     5) The new listing will exclude records added during the current year (since December)." & smFeed
        ' cmItalic styles only this closing sentence of the example.
        sfeed = sfeed & cmItalic & "             Except for other changes you may have made, your file will look exactly as it did in December." & smFeed

        ' The timing sentence differs by flag. With True it also gets cmRed ahead of the text,
        ' along with cmBold.
        If bmVALREREL574 = False Then
            sfeed = sfeed & cmBold & "A Button change does not take affect until another import or a different Calendar month or period is selected." & smFeed
        Else
            sfeed = sfeed & cmBold & cmRed & "A Button change does not take affect until a file is imported." & smFeed
        End If
        ' With the flag True, two lines are appended here. The bold paragraph repeats sDebt and
        ' explains that UNKNOWN exclusions persist until the next import. The note adds that the
        ' session starts on Include.
        If bmVALREREL574 = False Then
            sfeed = sfeed & "Note:  A button change will remain permanent until the other button is selected." & smFeed
        Else
            sfeed = sfeed & cmBold & "     When a file is imported using ""Exclude"", the system ALSO excludes future ""UNKNOWN"" changes, such as reductions to " & sDebt & ", rate and others, regardless of subsequent changes to the button selection, dropdown Calendar Calculate Month or Number of Months to calculate.  Excluded records will REMAIN excluded until another file import which will then use the selected button ""as of"" the dropdown Calculate Month." & smFeed
            sfeed = sfeed & "Note:  A button change will remain permanent until the other button is selected or the session ends (the system defaults to ""Include"" upon entering the software)." & smFeed
        End If

        ' The trailing empty line lets this block be followed by other text without running
        ' together.
        sfeed = sfeed & smFeed

        Return sfeed

    End Function

    ''' <summary>
    ''' Builds the one-time reminder about excluded records. Its wording follows the same
    ''' bmVALREREL574 split as the Future Begin Dates help.
    ''' </summary>
    Function pfunModDocBondRecordsWereExcluded() As String

        'shown first time after starting software to notify when ending period is less than the beginning period resulting in no records available

        Dim sfeed As String

        sfeed = "Reminder ...." & smFeed
        sfeed = sfeed & smFeed
        ' True says the records were not imported and mentions UNKNOWN future changes. False says
        ' they were imported but do not appear on the display.
        If bmVALREREL574 = True Then
            sfeed = sfeed & "Future Begin Dates button is set to ""Exclude"" records having a Begin Date greater than the end of the Calculation period.  One or more records meet that condition and were not imported." & smFeed
            sfeed = sfeed & "     Exclusions might also or instead include ""UNKNOWN"" future changes for records which were imported." & smFeed
        Else
            sfeed = sfeed & "Future Begin Dates button is set to ""Exclude"" records having a Begin Date greater than the end of the Calculation period.  One or more records meet that condition and do not appear on the display." & smFeed
        End If
        sfeed = sfeed & smFeed
        ' This line only states that the message is shown once per session. Nothing in this
        ' function tracks or limits how often it is built.
        sfeed = sfeed & "This message is shown only once during a session, primarily to remind you as to ""why"" records may appear to be missing." & smFeed
        ' The italic line points the user to the Include and Exclude help built by
        ' pfunModDocFASBIncludeFutureBegin.
        sfeed = sfeed & cmItalic & "(click either ""Include"" button or ""Exclude"" button for more information on what they do.)" & smFeed
        sfeed = sfeed & ""


        Return sfeed

    End Function

    ''' <summary>
    ''' Builds the paste prompt text for Column O Costs. It is static apart from smFeed.
    ''' </summary>
    Function pfunModDocFASBPasteCost() As String
        'set first paste column O value to 'O' and +1=P and +2=Q
        Dim sfeed As String

        ' The text assumes a value was found in the first row of Column O. The function itself
        ' does no check, so the caller decides when to show it.
        sfeed = "A value was detected in the first row in Column O along with other Column O cell values." & smFeed
        sfeed = sfeed & "This means other Costs may be present." & smFeed
        sfeed = sfeed & "     Other Costs might consist of issuance fees for Issuers or acquisition charges for Purchasers which need to be amortized separately from premium and discount recognition." & smFeed
        sfeed = sfeed & "     The system provides a means to maintain and amortize other Costs in Column O and uses general ledger accounts in Columns P and Q for reporting and posting." & smFeed
        sfeed = sfeed & "     Note:  A postive value in Column O generally represents a Purchase acquisition fee, whereas a negative amount generally represents an Issued issuance cost." & smFeed
        sfeed = sfeed & smFeed
        sfeed = sfeed & "The system needs to know which you want to amortize:" & smFeed
        sfeed = sfeed & "     Premiums and Discounts or other Costs in Column O." & smFeed
        sfeed = sfeed & smFeed
        sfeed = sfeed & "Note:" & smFeed
        sfeed = sfeed & "If you never have ""other Costs"", this Paste question can be avoided by deleting the Column O cell value." & smFeed
        ' According to the text, the dialogue is skipped when the first Column O cell is blank.
        ' That is why the note suggests deleting the header cell when a whole worksheet is pasted.
        sfeed = sfeed & "     The system does not display this dialogue box when the first Column O cell value is blank." & smFeed
        sfeed = sfeed & "          (to accomplish this when pasting an entire worksheet, delete the Column O Header description)" & smFeed
        sfeed = sfeed & smFeed
        sfeed = sfeed & "Amortize:" & smFeed
        ' The two answers are offered as single letters, P for Premiums and Discounts and O for
        ' other Costs. These match the Amortize heading above them.
        sfeed = sfeed & "P = Premiums and Discounts" & smFeed
        sfeed = sfeed & "O = Other Costs" & smFeed
        sfeed = sfeed & smFeed

        Return sfeed

    End Function


    ''' <summary>
    ''' Builds the help on matured and otherwise finalized records. It begins with the bold heading
    ''' and has no leading empty line.
    ''' </summary>
    Function pfunModDocFASBBondHasMatured() As String
        Dim sfeed As String

        sfeed = cmBold & "About Matured and other finalized records" & smFeed
        sfeed = sfeed & "     To indicate a sale or early call/redemption, set the effective date in spreadsheet ""Column H:  Sale/Early Redeem Date""." & smFeed
        sfeed = sfeed & smFeed

        ' The text describes the "*" suffix added to the ID/Description of finalized records. This
        ' function only reports that rule and does not apply it.
        sfeed = sfeed & "The system will append an ""*"" to the ID/Description when a record becomes Finalized due to reaching Maturity or being Called, Sold or Paid off." & smFeed
        sfeed = sfeed & "          A premium or discount will be recognized in full unless the setting in Print Preferences informs the system to retain the remaining premium or discount as part of the Cost Basis/Book Value." & smFeed
        ' The interest accrual sentence is left out entirely when bmVALREREL53IsActive is True. The
        ' other finalized-record rules are shown in both cases.
        If bmVALREREL53IsActive = False Then
            sfeed = sfeed & "          Interest accruals will be ""TO"" the Finalized date and thereafter cease." & smFeed
        End If
        ' The $Weighted rate line is shown whether or not bmVALREREL53IsActive is set.
        sfeed = sfeed & "          Finalized records are excluded from $Weighted rate calculations." & smFeed
        sfeed = sfeed & smFeed
        sfeed = sfeed & "A ""Finalized records report"" will list all finalized records." & smFeed
        sfeed = sfeed & smFeed
        ' The second bold section gives a year-end routine. The earlier finalized-record lines do
        ' not depend on it.
        sfeed = sfeed & cmBold & "Deleting Finalized records from the spreadsheet" & smFeed
        sfeed = sfeed & "Periodically, you may want to rid your spreadsheet file of Finalized records." & smFeed
        sfeed = sfeed & "We recommend the following:" & smFeed
        sfeed = sfeed & "     Maintain all Finalized records in the spreadsheet until end of year." & smFeed
        sfeed = sfeed & "     When your year is finished:" & smFeed
        sfeed = sfeed & "          Save the spreadsheet using a descriptive name, such as ""MyBondsAsOf:YYYY""" & smFeed
        sfeed = sfeed & "               Whenever you need to report for a prior year, import ""MyBondsAsOf:YYYY""." & smFeed
        sfeed = sfeed & "     Delete Finalized records from the active worksheet." & smFeed
        sfeed = sfeed & smFeed

        Return sfeed
    End Function

    ''' <summary>
    ''' Builds a short worked example for keeping a prior-month copy of a file. It reads no flags
    ''' and ends after step 1 with no trailing empty line.
    ''' </summary>
    Function pfunModDocMyRecords() As String

        Dim sfeed As String
        sfeed = "Assume a current file is named ""MyRecords"" (either a disk file or worksheet name)" & smFeed
        sfeed = sfeed & "Current month is June" & smFeed
        sfeed = sfeed & "Current year is YYYY  (substitute YYYY with 4 digit actual year)" & smFeed
        ' "05" is the month before June in this example, matching the "as of" end of the prior
        ' month described on the next line.
        sfeed = sfeed & "     1) Save Current file as ""MyRecordsYYYY-05"" (05 designates May)" & smFeed
        sfeed = sfeed & "           Doing so will create a file as it existed at the end of the PRIOR month." & smFeed
        sfeed = sfeed & "           If the ""MyRecordsYYYY-05"" file contains new records which were added in June, they should likely be removed." & smFeed
        Return sfeed

    End Function

    ''' <summary>
    ''' Builds the full Loan File and Master File overview. It derives two date-based name fragments
    ''' and places them in the example file names. sfiledateOrblank may be blank, in which case
    ''' smDate is used.
    ''' </summary>
    Function pfunVALREREL310Overview(ByVal sfiledateOrblank As String) As String

        Dim sFiledate As String
        Dim sPriorDate As System.DateTime
        Dim sPriorMonthYear As String
        Dim sfeed As String
        ' sFn1 is the YYYYMM prefix of the example Loan File name. sFn2 is the example suffix,
        ' which is reused in the Master File name so both examples show the same Description.
        Dim sFn1, sFn2 As String

        'General information - VALREREL310 system overview

        sFiledate = sfiledateOrblank
        ' Trim turns a whitespace-only argument into "", so a whitespace-only argument also falls
        ' back to smDate. Microsoft.VisualBasic Trim returns "" for Nothing, so a Nothing argument
        ' falls back too.
        If Trim(sFiledate) = "" Then
            sFiledate = smDate
        End If

        ' modGetDate converts the text date into the DateTime that the month step below works on.
        sPriorDate = modGetDate(sFiledate, True)

        sPriorDate = modAddTime(sPriorDate, -1, 1) '-1 month
        ' The month is zero-padded with Format "00", so a prior month of 3 gives "03". A
        ' four-digit year followed by it yields a six-character YYYYMM value such as "YYYY03".
        sPriorMonthYear = sPriorDate.Year.ToString & Format(sPriorDate.Month, "00")

        sfeed = smFeed
        ' The heading combines cmGreen, cmBold and cmFont10 by concatenation ahead of the indented
        ' title.
        sfeed = sfeed & cmGreen & cmBold & cmFont10 & "                    System Overview  -  Loan Files and Master Files" & smFeed
        sfeed = sfeed & smFeed
        sfeed = sfeed & cmBlue & cmBold & "Loan Files" & smFeed
        sfeed = sfeed & "The system imports a Loan File created by an external source, typically a service bureau or mainframe core computer." & smFeed
        sfeed = sfeed & "Loan File naming convention must be:" & smFeed
        sfeed = sfeed & "     YYYYMM-AnyConstantImportFileName.extension, where YYYY is the file contents ""as of"" year and MM is ""as of"" month." & smFeed
        sfeed = sfeed & "     Example:" & smFeed
        ' smDate is used here, not sFiledate, so the example prefix ignores the argument.
        ' Substring(6, 4) and Substring(0, 2) take characters 7 to 10 and 1 to 2. An smDate laid
        ' out as MM?DD?YYYY gives "YYYYMM". Substring throws ArgumentOutOfRangeException if smDate
        ' is shorter than 10 characters.
        sFn1 = smDate.Substring(6, 4) & smDate.Substring(0, 2)
        ' Only the ".txt" part forms the file-name example. The words after it are printed as part
        ' of the same example line.
        sFn2 = "-AnyConstantImportFileName.txt as a Description"
        sfeed = sfeed & "     " & sFn1 & sFn2 & smFeed
        sfeed = sfeed & "YYYYDD will change each month." & smFeed
        sfeed = sfeed & "But the rest of the Loan File name, the Description, must remain constant between imports.  If, say, the Description is ""Mortgages"", then every month's Loan File Description must be ""Mortgages"" in order for the system to match and compare a current Loan File import with a prior month's file." & smFeed
        sfeed = sfeed & "     More than one Description can be used for Loan File names to signify different contents.  For example, you might be importing two completely different Loan Files each month, one consisting of ""Mortgages"" and another for ""ConsumerLoans"".  You may choose any valid Description so long as the Loan File name begins with the required YYYYMD and the Description remains constant." & smFeed
        ' The two-character minimum for a Description appears only in this help text; no check on
        ' it runs here.
        sfeed = sfeed & "     Descriptions must be at least two characters in length with no maximum restriction on the number of characters or selection of characters." & smFeed
        sfeed = sfeed & smFeed

        sfeed = sfeed & "The system imports a Loan File and, if necessary, modifies loan values where need be.  Examples might be changing an interest rate from "".00375"" to ""3.75"" or a payment frequency code or other loan servicing values to make them compatible with this system." & smFeed
        sfeed = sfeed & smFeed

        ' The change list that follows describes how the current import is compared with last
        ' month's Master File. Each bullet is followed by an empty line.
        sfeed = sfeed & "The system then determines what changes might have occurred to the Loan File currently file being imported and the Loan File which was imported last month which was saved as the Master File (see below) for last month." & smFeed
        sfeed = sfeed & "Changes might consist of:" & smFeed
        sfeed = sfeed & "     - Different interest rate.  The system will calculate a new effective interest rate and, for amortizing loans, a new P&I payment using the current balance, current rate and remaining term." & smFeed
        sfeed = sfeed & smFeed

        ' Worked number from the text: a principal reduction of 4% of the balance recognizes 4% of
        ' the deferral balance.
        sfeed = sfeed & "     - Reduced principal balance other than through normal P&I amortization  The system will accelerate deferral recognition by a proportionate amount.  If, say, principal reduction = 4% of the principal balance, then 4% of the deferral balance will be recognized." & smFeed
        sfeed = sfeed & smFeed

        sfeed = sfeed & "     - New loans during the current month.  An effective interest rate will be calculated and the loans will be added to the Master File (see below)." & smFeed
        sfeed = sfeed & smFeed

        sfeed = sfeed & "     - Loans which paid off.  The system will recognize any deferral balance in full." & smFeed
        sfeed = sfeed & smFeed

        sfeed = sfeed & "     - Loans which may have just ""gone away"".  Many times, paid off loans are purged from the file only at year end.  The system will exclude these loans when creating the current month's Master File (see below)." & smFeed
        sfeed = sfeed & smFeed

        sfeed = sfeed & "     - Administrative changes, such as general ledger account numbers." & smFeed
        sfeed = sfeed & smFeed


        ' The deferral-preserving steps must run in the order listed. The warnings at the end say
        ' that saving straight from Excel or reimporting the first Loan File undoes the edit.
        sfeed = sfeed & cmBlue & cmBold & "How to preserve current Deferral Balances" & smFeed
        sfeed = sfeed & "Current Deferral Balances can be preserved by editing the first Master File(.txt) (see below) which will be created the first time a Loan File is imported." & smFeed
        sfeed = sfeed & "It is recommended you contact BELTERA for assistance." & smFeed
        sfeed = sfeed & "     Basically, open the first Master File that was created using Notepad.  Select all records, copy all records." & smFeed
        sfeed = sfeed & "     Open Excel.  Paste records to Excel cell A1." & smFeed
        sfeed = sfeed & "     Edit fee columns D (fee income) and E (fee expense) by setting original fees to Current Deferral balances." & smFeed
        sfeed = sfeed & "     Set column B, First Payment Date, to the next payment due date, generally the first day of the following month (interest is in arrears).  Column B dates, when all the same, can be accomplished using Excel's ""Fill down""." & smFeed
        sfeed = sfeed & "     Highlight and copy all records in Excel." & smFeed
        sfeed = sfeed & "     Return to Notepad.  Delete all existing records.  Paste Excel records.  Save the Notepad file using the Master File name." & smFeed
        sfeed = sfeed & "     From within the software, open the Master File.  View totals.  Double click and view a few loans to verify correctness." & smFeed
        sfeed = sfeed & cmRed & "     Warning:" & smFeed
        sfeed = sfeed & "     DO NOT save the Master File directly from Excel because Excel has a tendency to append unnecessary characters." & smFeed
        sfeed = sfeed & "     DO NOT import the first Loan File again or your editing efforts will be overwritten." & smFeed
        sfeed = sfeed & smFeed

        sfeed = sfeed & cmBlue & cmBold & "Master Files" & smFeed
        sfeed = sfeed & "In order to compare loans in the current Loan File to last month's file, the system saves a copy of last month's Loan File as a monthly Master File.  Each Master File contains loans already formatted for processing along with any changes affecting each loan:" & smFeed
        ' The folder path from smVALREREL310ExcelMasterFilesFolder is inserted verbatim, so this
        ' line shows wherever that value currently points.
        sfeed = sfeed & "     Folder: " & smVALREREL310ExcelMasterFilesFolder & smFeed
        ' The name is "Master", then the prior month's YYYYMM from sPriorMonthYear, then sFn2. The
        ' prefix therefore comes from the argument date or smDate stepped back a month, while sFn1
        ' above came from smDate unchanged.
        sfeed = sfeed & "     Last month's Master File name: Master" & sPriorMonthYear & sFn2 & smFeed

        ' The text states the chain rule: each month's Master File is the starting point for the
        ' next, which is why reimporting an earlier month affects the ones after it.
        sfeed = sfeed & "Each prior month's Master File serves as the beginning point for the subsequent.  After processing, the current month Loan File will be saved as a Master File with the contents also reflecting any changes which may have occurred between the two months." & smFeed
        sfeed = sfeed & "     By having a Master File for each month, you are able to retrieve a file from any month.  This allows you to create accounting and auditing reports ""as of"" any prior month and year consisting only of loans which existed and as they existed at that point." & smFeed
        sfeed = sfeed & smFeed

        sfeed = sfeed & cmBlue & cmBold & "Importing a Master File" & smFeed
        sfeed = sfeed & "You can import a Master File at any time for viewing and recreating reports as of the Master File month and year, an important feature for meeting audit and examination requirements." & smFeed
        sfeed = sfeed & smFeed

        sfeed = sfeed & cmBlue & cmBold & "Editing a Master File" & smFeed
        sfeed = sfeed & "In the event a record in a Master Files requires a change:" & smFeed
        sfeed = sfeed & "     Open the Master File using Notepad.  Select all records, copy all records." & smFeed
        sfeed = sfeed & "     Open Excel.  Paste records to Excel cell A1." & smFeed
        sfeed = sfeed & "     Edit the applicable record(s)." & smFeed
        sfeed = sfeed & "     Highlight and copy all records in Excel." & smFeed
        sfeed = sfeed & "     Return to Notepad.  Delete all existing records.  Paste Excel records.  Save the Notepad file using the existing Master File name." & smFeed
        ' Reimporting a Loan File for the same month would overwrite the hand edits, so the
        ' verification step uses the Master File import instead.
        sfeed = sfeed & "     Import the edited Master File to verify changes were done correctly (and do not import a Loan File again for that month or edited changes in the Master File will be overwritten)." & smFeed
        sfeed = sfeed & "If a Master File for a subsequent month(s) exists, the records just edited most likely need to be edited in the subsequent month Master Files, too." & smFeed
        sfeed = sfeed & smFeed

        sfeed = sfeed & cmBlue & cmBold & "Deleting Master Files" & smFeed
        sfeed = sfeed & "Master Files can be deleted at any time, recognizing you will no longer be able to recreate reports for each month and year deleted." & smFeed
        sfeed = sfeed & "     We recommend maintaining Master Files for a minimum of two (2) fiscal years in order to meet audit and examination requests.  Maintaining Master Files for longer periods will not affect the performance of the system so there is no compelling or required reason to delete them." & smFeed
        sfeed = sfeed & smFeed

        sfeed = sfeed & cmBlue & cmBold & "Importing a Loan File (again) for a previous month" & smFeed
        sfeed = sfeed & "You can import a Loan File for a previous month.  Perhaps the original Loan File was incomplete, contained errors or needs to be imported again for other reasons." & smFeed
        sfeed = sfeed & "     Every time a Loan File is imported, the system creates a new Master File for that month and year.  Doing so for a previously imported Loan File allows loan file errors and omissions to be corrected for a prior month when not detected until now." & smFeed
        ' The CAUTION heading uses cmBold and cmRed together. The March example that follows
        ' applies the chain rule: fixing March requires reimporting April, May and June as well.
        sfeed = sfeed & cmBold & cmRed & "CAUTION" & smFeed
        sfeed = sfeed & "If a Loan File is imported with a prior month date AND Loan File values or contents differ from loans in the Master File which was created for that month, then you must also import a replacement Loan File for subsequent months in order for each subsequent Master File to reflect the changes." & smFeed
        sfeed = sfeed & "     Example:  This is June." & smFeed
        sfeed = sfeed & "               You've already imported Loan Files for January through June." & smFeed
        sfeed = sfeed & "               You now discover the March Loan File did not include all loans." & smFeed
        sfeed = sfeed & "               Therefore, you need to import a new Loan File for March." & smFeed
        sfeed = sfeed & "               During the import, the system will create a new Master File for March." & smFeed
        sfeed = sfeed & "               YOU MUST ALSO IMPORT the April, May and June Loan Files again in order to create new Master Files for each of those months." & smFeed
        sfeed = sfeed & smFeed

        ' The block ends with the empty line from the previous step, so it can be followed by
        ' other text without extra separators.
        Return sfeed

    End Function

End Module
