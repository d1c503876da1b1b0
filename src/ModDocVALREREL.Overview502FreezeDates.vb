' Builds two help texts for screen tooltips and returns them as strings; nothing is written to
' disk. Each text is built by appending plain sentences and module-level marker strings (cmBold,
' cmBlue, cmRed, smFeed and similar) to one growing string. The first function describes import
' files and monthly Master Files. It works a date into an example Master File name and uses the
' current smDate for an example import name. The second function explains Freeze Dates, and two
' module-level flags decide which of its paragraphs appear. The two functions share no state apart
' from the module values they read, so they can be called in any order.
Partial Module ModDocVALREREL

    ''' <summary>
    ''' Returns the Import File and Master File description. The passed date, or smDate when it is
    ''' blank, is parsed and adjusted, and its year and month become the YYYYMM part of the Master
    ''' File name shown below. All other text is fixed, apart from the example prefix taken from
    ''' smDate and the folder name taken from smVALREREL310ExcelMasterFilesFolder.
    ''' </summary>
    Friend Function pfunVALREREL502Overview(ByVal sfiledateOrblank As String) As String
        'Returns screen tooltip description documenting System Concept

        'passed parameter defaults to the current date when blank
        Dim sFileDate As String = ""

        ' Trim makes a whitespace-only argument count as blank, and VB's Trim returns an empty
        ' string for Nothing, so a null argument also falls back to smDate.
        If Trim(sfiledateOrblank) = "" Then sFileDate = smDate Else sFileDate = sfiledateOrblank

        ' The parsed date is used only for the year and month that make up the Master File name
        ' prefix.
        Dim ddate As Date = modGetDate(sFileDate, True)
        ' The result of modAddTime(ddate, -1, 1) replaces the parsed date, and its year and month
        ' are what the text later labels as last month's Master File name.
        ddate = modAddTime(ddate, -1, 1)

        ' The month is zero-padded to two digits, so month 7 becomes "07" and month 11 stays "11".
        ' The prefix is always four year digits followed by two month digits, matching the YYYYMM
        ' naming rule in the text.
        Dim sExcelImportFilename As String = ddate.Year.ToString _
            & Format(ddate.Month, "00")

        ' The description starts with a line break, so the green title does not sit on the
        ' tooltip's first line.
        Dim sdescription As String = smFeed

        ' Colour and bold markers go before the text they affect. Each later section heading sets
        ' its own markers (cmBlue, cmBold) again rather than relying on what came before.
        sdescription = sdescription & cmGreen & cmBold & cmFont10 _
            & "                    System Overview" _
            & "  -  Import Files and Master Files" _
            & smFeed


        sdescription = sdescription & smFeed
        sdescription = sdescription & cmBlue & cmBold & "Import Files" & smFeed

        sdescription = sdescription & "The system imports a File maintained externally." _
            & smFeed
        sdescription = sdescription & "Import File naming convention must be:" & smFeed
        sdescription = sdescription & "     YYYYMM-AnyConstantImportFileName.extension, where" _
            & " YYYY is the file contents ""as of"" year and MM is ""as of"" month." _
            & smFeed
        sdescription = sdescription & "     Example:" & smFeed

        ' The example year and month are cut straight out of smDate and do not use the passed
        ' date. Year comes from characters 6 to 9 and month from characters 0 to 1, which assumes
        ' an MM?DD?YYYY layout at least ten characters long. A shorter smDate makes Substring
        ' throw ArgumentOutOfRangeException.
        Dim sExampleYearMo As String = smDate.Substring(6, 4) _
            & smDate.Substring(0, 2)

        ' The same suffix is used both for the example Import File name here and for the Master
        ' File name further down, so both examples show the same Description text after the date
        ' prefix.
        Dim sExampleDescription As String = "-AnyConstantImportFileName.txt as a Description"

        ' The example line is the indent, then the YYYYMM cut from smDate, then the fixed suffix,
        ' e.g. an smDate month of "07" gives a four-digit year followed by
        ' "07-AnyConstantImportFileName.txt as a Description".
        sdescription = sdescription & "     " & sExampleYearMo _
            & sExampleDescription & smFeed

        sdescription = sdescription & "YYYYDD will change each month." & smFeed
        sdescription = sdescription & "But the rest of the Import File name, the" _
            & " Description, must remain constant between imports.  If, say, the" _
            & " Description is ""MyRecords"", then every month's Import File" _
            & " Description must be ""MyRecords"" in order for the system to" _
            & " match and compare a current Import File import with a prior month's file." _
            & smFeed


        sdescription = sdescription & "     More than one Description can be used for" _
            & " Import File names to signify different contents.  You may choose any" _
            & " valid Description so long as the Import File name begins with the" _
            & " required YYYYMD and the Description remains constant." & smFeed

        sdescription = sdescription & "     Descriptions must be at least two" _
            & " characters in length with no maximum restriction" _
            & " on the number of characters or selection of" _
            & " characters." & smFeed

        sdescription = sdescription & smFeed

        sdescription = sdescription & "The system imports a File and, if necessary," _
            & " modifies values where need be.  Examples might" _
            & " be changing an interest rate from "".00375"" to " _
            & """3.75"" or other values to make them compatible with this" _
            & " system." & smFeed

        sdescription = sdescription & smFeed

        sdescription = sdescription & "The system then determines what changes might have occurred to the" _
            & " File currently file being imported and the File which was imported" _
            & " last month which was saved as the Master File (see below) for" _
            & " last month." & smFeed

        sdescription = sdescription & "Changes might consist of:" & smFeed

        sdescription = sdescription & "     - Reduced par/principal balance other than" _
            & " through normal P&I amortization." _
            & smFeed

        sdescription = sdescription & smFeed

        sdescription = sdescription & "     - New records during the current month.  An" _
            & " effective interest rate will be calculated and they will be added to" _
            & " the Master File (see below)." & smFeed

        sdescription = sdescription & smFeed

        sdescription = sdescription & "     - Records which paid off.  The system will" _
            & " recognize any deferral balance in full." & smFeed

        sdescription = sdescription & smFeed

        sdescription = sdescription & "     - Records which may have just ""gone away"".  The" _
            & " system will exclude these records when creating the current month's Master" _
            & " File (see below)." & smFeed

        sdescription = sdescription & smFeed

        sdescription = sdescription & "     - Administrative changes, such as general ledger" _
            & " account numbers." & smFeed

        sdescription = sdescription & smFeed

        ' One long expression appends this whole section. The cmRed marker is placed just before
        ' the warning so that only the closing warning lines differ from the instructions above
        ' them.
        sdescription = sdescription & cmBlue & cmBold _
            & "How to preserve" _
            & " current Deferral Balances" & smFeed _
            & "Current Deferral Balances can be preserved by" _
            & " editing the first Master File(.txt) (see below)" _
            & " which will be created the first time a File is imported." _
            & smFeed _
            & "It is recommended you contact BELTERA" _
            & " for assistance." _
            & smFeed _
            & "     Basically, open the first Master File that was" _
            & " created using Notepad.  Select all records, copy all records." _
            & smFeed _
            & "     Open Excel.  Paste records to Excel cell A1." _
            & smFeed _
            & "     Edit fee columns D (fee income) and E (fee expense)" _
            & " by setting original fees to Current Deferral balances." _
            & smFeed _
            & "     Set column B, Begin Date, to the beginning" _
            & " month.  Column B dates, when all the same, can be accomplished" _
            & " using Excel's ""Fill down""." _
            & smFeed _
            & "     Highlight and copy all records in Excel." _
            & smFeed _
            & "     Return to Notepad.  Delete all existing records.  Paste" _
            & " Excel records.  Save the Notepad file using the" _
            & " Master File name." _
            & smFeed _
            & "     From within the software, open the Master File." _
            & "  View totals." _
            & "  Double click and view a few" _
            & " records to verify correctness." _
            & smFeed _
            & cmRed & "     Warning:" & smFeed _
            & "     DO NOT save the Master File directly from" _
            & " Excel because Excel has a tendency to append unnecessary" _
            & " characters." & smFeed _
            & "     DO NOT import the first File again or" _
            & " your editing efforts will be overwritten." & smFeed

        sdescription = sdescription & smFeed
        sdescription = sdescription & cmBlue & cmBold & "Master Files" _
            & smFeed


        'Monthly Master Files

        sdescription = sdescription & "In order to compare records in a current" _
            & " Import File to last month's file, the system" _
            & " saves a copy of last month's Import File as a monthly" _
            & " Master File.  Each" _
            & " Master File contains records already formatted for" _
            & " processing along with any changes affecting each record:" _
            & smFeed

        ' The folder path is inserted exactly as stored in the module-level value, with no check
        ' that it exists or is non-empty.
        sdescription = sdescription & "     Folder: " & smVALREREL310ExcelMasterFilesFolder _
            & smFeed

        ' The name is "Master", then the YYYYMM worked out from the adjusted date, then the shared
        ' example suffix. With an adjusted month of 3 this reads "Master" + year +
        ' "03-AnyConstantImportFileName.txt as a Description". Unlike the Import File example,
        ' this prefix follows the passed date, not smDate.
        sdescription = sdescription & "     Last month's Master File name: " _
            & "Master" _
            & sExcelImportFilename _
            & sExampleDescription _
            & smFeed

        sdescription = sdescription & "Each prior month's Master File serves as the" _
            & " beginning point for the subsequent month.  After processing, the" _
            & " current month Loan File will be saved as a Master File with the" _
            & " contents also reflecting any changes which may have occurred" _
            & " between the two months." _
            & smFeed

        sdescription = sdescription & "     By having a Master File for each month, you are" _
            & " able to retrieve a file from any month.  This allows you to create" _
            & " accounting and auditing reports ""as of"" any prior month and year" _
            & " consisting only of loans which existed and as they existed at that" _
            & " point." & smFeed

        sdescription = sdescription & smFeed

        sdescription = sdescription & cmBlue & cmBold & "Importing a Master File" _
            & smFeed


        sdescription = sdescription & "You can import a Master File at any time for" _
            & " viewing and recreating reports as of the Master File month and year," _
            & " an important feature for meeting audit and examination" _
            & " requirements." & smFeed

        sdescription = sdescription & smFeed


        sdescription = sdescription & cmBlue & cmBold & "Editing a Master File" _
            & smFeed

        sdescription = sdescription & "In the event a record in a Master Files requires" _
            & " a change:" & smFeed

        sdescription = sdescription & "     Open the Master File using Notepad.  Select" _
            & " all records, copy all records." & smFeed

        sdescription = sdescription & "     Open Excel.  Paste records to Excel cell A1." _
            & smFeed

        sdescription = sdescription & "     Edit the applicable record(s)." _
            & smFeed

        sdescription = sdescription & "     Highlight and copy all records in Excel." _
            & smFeed

        sdescription = sdescription & "     Return to Notepad.  Delete all existing records." _
            & "  Paste Excel records.  Save the Notepad file using the existing" _
            & " Master File name." & smFeed

        sdescription = sdescription & "     Import the edited Master File to verify changes" _
            & " were done correctly (and do not import a Loan File again for that month" _
            & " or edited changes in the Master File will be overwritten)." _
            & smFeed

        sdescription = sdescription & "If a Master File for a subsequent month(s)" _
            & " exists, the records just edited most likely need to be edited" _
            & " in the subsequent month Master Files, too." & smFeed

        sdescription = sdescription & smFeed

        sdescription = sdescription & cmBlue & cmBold & "Deleting Master Files" _
            & smFeed

        sdescription = sdescription & "Master Files can be deleted at any time," _
            & " recognizing you will no longer be able to recreate reports for each" _
            & " month and year deleted." & smFeed

        sdescription = sdescription & "     We recommend maintaining Master Files for a" _
            & " minimum of two (2) fiscal years in order to meet audit and examination" _
            & " requests.  Maintaining Master Files for longer periods will not affect" _
            & " the performance of the system so there is no compelling or required" _
            & " reason to delete them." & smFeed

        sdescription = sdescription & smFeed


        sdescription = sdescription & cmBlue & cmBold & "Importing" _
            & " an Import File (again) for a previous month" _
            & smFeed

        sdescription = sdescription & "You can import an Import File for" _
            & " a previous month." _
            & "  Perhaps the original File was incomplete, contained" _
            & " errors or needs to be imported again for other reasons." _
            & smFeed

        sdescription = sdescription & "     Every time a File" _
            & " is imported, the system creates a" _
            & " new Master File for that month and year.  Doing so" _
            & " for a previously imported File allows errors and" _
            & " omissions to be corrected for a prior month" _
            & " when not detected until now." _
            & smFeed

        ' The CAUTION heading is bold red, and the paragraph after it ends without smFeed. The
        ' line break is added by the next statement instead.
        sdescription = sdescription & cmBold & cmRed & "CAUTION" _
            & smFeed _
            & "If an Import File is imported with a prior month" _
            & " date AND values differ from records in the Master File which was" _
            & " created for that month, then you must also import a replacement" _
            & " Import File for subsequent months in order for each subsequent" _
            & " Master File to reflect the changes."

        ' Supplies the line break the CAUTION paragraph leaves out, so the worked example starts
        ' on its own line.
        sdescription = sdescription & smFeed
        sdescription = sdescription & "     Example:  This is June." & smFeed

        sdescription = sdescription & "               You've already imported Files" _
            & " for January through June." & smFeed

        sdescription = sdescription & "               You now discover the March" _
            & " File did not include all records." & smFeed

        sdescription = sdescription & "               Therefore, you need to" _
            & " import a new File for March." & smFeed

        sdescription = sdescription & "               During the import, the system" _
            & " will create a new Master File for March." & smFeed

        sdescription = sdescription & "               YOU MUST ALSO IMPORT the April," _
            & " May and June Import Files again in order to create new" _
            & " Master Files for each of those months." _
            & smFeed

        sdescription = sdescription & smFeed

        ' The finished text is returned for the caller to display and is not cached, so each call
        ' rebuilds it from the current module values.
        Return sdescription

    End Function

    ''' <summary>
    ''' Returns the Freeze Date explanation. baddcolor only controls whether a bold red CAUTION
    ''' heading comes first; the remaining text is the same either way, apart from the flag-driven
    ''' paragraphs below.
    ''' </summary>
    Friend Function modfunExplainFreezeDates(ByVal baddcolor As Boolean) As String
        modfunExplainFreezeDates = ""
        Dim sdescription As String = ""
        ' With baddcolor False the text starts directly with "About Freeze Dates:" and no colour
        ' or bold marker, so any formatting comes from whatever the caller has placed before it.
        If baddcolor = True Then
            sdescription = sdescription & cmBold & cmRed & "CAUTION" & smFeed
        End If
        sdescription = sdescription _
            & "About Freeze Dates:" _
            & smFeed _
            & "A Freeze Date effectively converts recognition up to" _
            & " (not including the Freeze Date) to a ""Cash Basis""." _
            & smFeed _
            & "     A Freeze Date is typically used to signify a Deal has" _
            & " ceased making payments and become a bad Deal." _
            & smFeed _
            & "     More than likely, remaining Face Value including any unearned Deferral" _
            & " will be written off." & smFeed

        ' Or is VB's non-short-circuit operator, so both flags are always read, which has no side
        ' effect here. Either flag being True adds the back-dated Freeze Date example. With both
        ' False, only the general paragraphs above are returned.
        If bmMCAallowPayments = True Or bmVALREREL584UseHistoryFiles Then

            ' This example walks through a Freeze Date entered in a later month's file but dated
            ' earlier. Recognition booked for the months in between has to be reversed, and the
            ' reversal is the booked amount minus the Freeze Date schedule's column M total.
            sdescription = sdescription _
                & "If any deals had a Freeze Date entered into THIS month's" _
                & " file AND the Freeze Date is a PREVIOUS month," _
                & smFeed _
                & "there may have been deferral recognition for months through and" _
                & " subsequent to the Freeze Date month." _
                & smFeed _
                & "These amounts need to be adjusted when inserting a Freeze Date" _
                & " effective for a PREVIOUS month." _
                & smFeed _
                & smFeed _
                & "Example for a deal closed in November:" _
                & smFeed _
                & "Current file month is March" _
                & smFeed _
                & "A deal's Freeze Date of January was entered into the March file." _
                & smFeed _
                & "Deferral recognition likely occurred and was posted for each" _
                & " month from November through February." _
                & smFeed _
                & "If you don't know whether any recognition occurred or what" _
                & " the amounts may have been:" _
                & smFeed _
                & "     Continue the import.  View the Freeze Date schedule for" _
                & " each applicable" _
                & " deal by double clicking the deal's row." _
                & smFeed _
                & "          Schedule column M Total represents a new amount which" _
                & " should be recognized due to a Freeze Date." _
                & smFeed _
                & "     View the schedule without the Freeze Date to provide a" _
                & " Deal history." _
                & smFeed _
                & "          Determine how much recognition has actually been booked." _
                & smFeed _
                & "     ""Actually booked amount"" minus "" Freeze Date schedule" _
                & " column M Total"" represents a reversal amount." _
                & smFeed

            ' The manual-booking note depends on the history-file flag alone. With only
            ' bmMCAallowPayments True, the example is shown but this note is not.
            If bmVALREREL584UseHistoryFiles Then
                ' This sentence has no trailing smFeed, so when it is included the returned text
                ' ends without a line break. Callers that append more text after it need to add
                ' their own.
                sdescription = sdescription _
                    & "          A reversal amount must be booked manually because" _
                    & " the software does not know if all" _
                    & " journals it created were actually posted."
            End If

        End If

        ' The result is either the general section alone, or the general section plus the example,
        ' or all three parts, depending on the two flags checked above.
        Return sdescription

    End Function

End Module
