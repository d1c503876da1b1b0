' Builds the help text for the LS-BO record screens as one formatted string, chosen by a section
' key such as C00 or C36. Each call may first add a header, then a Select Case appends bold, font,
' colour, link and image markers plus literal lines for the requested section, most of them ended
' by smFeed. Several sections are put together by calling this same function or
' ModDocumentation.PfunModDocC with other keys, so the module-level counter imDocLoop is shared
' across those nested calls. A key that adds nothing gives a not-found message instead of an empty
' result.
Partial Module ModLSBO
    Friend Function PfunModLSQDocC(ByVal sNumber As String) As String
        'LS-BO record documentation
        Dim sDoc As String = "" : If imDocLoop = 1 Then sDoc = HC() : sDoc = sDoc + smFeed
        ' The counter goes up on every call, including the nested calls below for C08, C03 and
        ' C36. Once it is past 1, those nested calls skip the header. So a composed section
        ' started with the counter at 1 gets the header from this function only once.
        imDocLoop = imDocLoop + 1
        ' A key with no matching case leaves sDoc as it is, holding either the header or nothing.
        Select Case sNumber
            ' The main Record Listing page is built from local lines, two shared sections from
            ' ModDocumentation, and the remittance text from this function's own C08 case.
            Case "C00"
                sDoc = sDoc + cmBold + cmFont12 + "Add/create new, edit and delete records" + smFeed
                sDoc = sDoc + SC() : sDoc = sDoc + smFeed
                sDoc = sDoc + "The Record Listing screen displays all Master File records for the Company/File in use." + smFeed
                sDoc = sDoc + "     The order in which records are listed is based upon:" + smFeed
                sDoc = sDoc + "        The most recent sort, afterwhich the Master File was saved on disk." + smFeed
                sDoc = sDoc + "        Records added since that time are at the end of the list." + smFeed
                sDoc = sDoc + "     Column width changes will be retained for the next session." + smFeed
                sDoc = sDoc + smFeed
                sDoc = sDoc + cmBold + "Screen choices" + smFeed
                ' The text after cmSplit and cmLink starts with a three-character section key (C33
                ' here, and C34, C35 and F00 below), the same kind of key this function takes,
                ' followed by the label the reader sees.
                sDoc = sDoc + "     " + cmSplit + cmLink + "C33Add a new record  F5  F6" + smFeed
                sDoc = sDoc + "     " + cmSplit + cmLink + "C34Edit an existing record  F7" + smFeed
                sDoc = sDoc + "         (also edit a record by double clicking its row)" + smFeed
                sDoc = sDoc + "         Edit Several allows for editing multiple records in sequential order." + smFeed
                sDoc = sDoc + "         The system ""walks you through"" the next or prior record." + smFeed
                sDoc = sDoc + "     " + cmSplit + cmLink + "C35Delete a record  F9" + smFeed
                sDoc = sDoc + "         Flag Several at once allows multiple records to be flagged for Deletion at the same time or, if their Action column is already flagged to Delete, flag removal.  Further instructions are displayed during the process." + smFeed
                sDoc = sDoc + "When to Delete:" + smFeed
                sDoc = sDoc + "We recommend that records not be deleted until after the end of your fiscal year.  If you have the History/Archive option, its Audit Report feature will include deleted records." + smFeed
                sDoc = sDoc + smFeed

                sDoc = sDoc + "F5 thru F9 may be clicked on the screen or pressed on the keyboard." + smFeed
                sDoc = sDoc + "     All of them open the " + cmSplit + cmLink + "F00Field Editing screen" + smFeed
                sDoc = sDoc + smFeed
                ' C31 and C32 are fetched from ModDocumentation directly rather than through this
                ' function's pass-through cases for them, so the counter here is not touched.
                sDoc = sDoc + ModDocumentation.PfunModDocC("C31")
                sDoc = sDoc + ModDocumentation.PfunModDocC("C32")
                sDoc = sDoc + smFeed
                sDoc = sDoc + cmBold + cmFont12 + "Other screen choices" + smFeed
                ' A recursive call keeps the F3 Remittances text in one place, shared with any
                ' direct request for C08. Because the counter is already past 1, no second header
                ' is added.
                sDoc = sDoc + PfunModLSQDocC("C08")
                sDoc = sDoc + cmBold + "Quick Totals" + smFeed
                sDoc = sDoc + "Provides summary totals by values in a selected field." + smFeed
                sDoc = sDoc + "     Instructions are provided." + smFeed
                sDoc = sDoc + smFeed
                sDoc = sDoc + cmBold + "Update (save) Master File" + smFeed
                ' cmImage is followed by a two-character code and then the caption text, the same
                ' prefix-then-text layout used by the link lines.
                sDoc = sDoc + cmImage + "02This image will appear after a change has occurred.  Clicking the image will update the Master File by saving it on disk, as will clicking or pressing F4 (which also closes the screen)." + smFeed
                sDoc = sDoc + "     There is no reason to click the diskette image each time it appears." + smFeed
                sDoc = sDoc + "     Normally, it is clicked after many changes have been made to ensure Master File updating prior to an unusual event such as a power loss." + smFeed
                sDoc = sDoc + "     The Master File needs to be saved before the Trial Balance can be run." + smFeed
                sDoc = sDoc + smFeed
                sDoc = sDoc + smFeed
                ' The shared C50 and C51 sections close the page, each followed by a blank line.
                sDoc = sDoc + ModDocumentation.PfunModDocC("C50")
                sDoc = sDoc + smFeed
                sDoc = sDoc + ModDocumentation.PfunModDocC("C51")
                sDoc = sDoc + smFeed

            Case "C01"
                ' C01 is not written here; the whole section comes from ModDocumentation under the
                ' same key.
                sDoc = sDoc + ModDocumentation.PfunModDocC(sNumber)
            Case "C03"
                sDoc = sDoc + "Tip: To display newest records first, click column ID to sort by ID, high to low." + smFeed
                sDoc = sDoc + smFeed
                sDoc = sDoc + "Tip: To isolate records falling within a specific general ledger account, click a column and sort by account." + smFeed
                sDoc = sDoc + smFeed
                ' The field name at index 25 is read from saShortFName at run time, so the tip
                ' shows whatever short name that field currently has.
                sDoc = sDoc + "Tip: To isolate 'old' records which have outlived their usefulness and are eligible for deletion, sort by " + saShortFName(25) + "." + smFeed
                sDoc = sDoc + cmItalic + cmFont08 + "     (the Report Options screen can also isolate records by using 'Only Include' filters)" + smFeed
                sDoc = sDoc + smFeed
            Case "C04"
                ' C04 joins the generic C00 page from ModDocumentation, not this function's own
                ' C00 case, with the sorting tips from this function's C03 case.
                sDoc = sDoc + ModDocumentation.PfunModDocC("C00")
                sDoc = sDoc + smFeed
                sDoc = sDoc + PfunModLSQDocC("C03")
            Case "C05"
                sDoc = sDoc + ModDocumentation.PfunModDocC(sNumber)
            ' Requested directly and also embedded in the C00 page, so changes here show up in
            ' both places.
            Case "C08"  'remittance calculator
                sDoc = sDoc + cmBold + "F3 Remittances" + smFeed
                sDoc = sDoc + "Allows servicer report remittances to be entered." + smFeed
                sDoc = sDoc + smFeed

                sDoc = sDoc + "Also select this Record Listing screen choice to create a journal voucher posting file for uploading to the general ledger." + smFeed
                sDoc = sDoc + smFeed

                sDoc = sDoc + "Note:  In order to gain entry to the Remittance Posting screen:" + smFeed
                sDoc = sDoc + "     A record row must be selected (highlighted)" + smFeed
                sDoc = sDoc + "     Any other editing changes to the Master File must first be saved." + smFeed
                sDoc = sDoc + smFeed
            ' C09 describes the Remittance Posting screen entirely with local text and calls no
            ' other section.
            Case "C09"
                sDoc = cmBold + cmFont12 + cmGreen + "Remittance Posting screen" + smFeed
                sDoc = sDoc + cmItalic + cmFont08 + "(called from the Record Listing screen)" + smFeed
                sDoc = sDoc + smFeed
                sDoc = sDoc + "Enter servicer report remittances for a LSBO record.  The system walks through a series of remittance field entry boxes for the record which had been selected on the Record Listing screen." + smFeed
                sDoc = sDoc + smFeed
                sDoc = sDoc + cmBold + "Session Postings" + smFeed
                sDoc = sDoc + "The system maintains a running total of remittance entry amounts for interest and principal." + smFeed
                sDoc = sDoc + "     Session Postings are provided for your benefit only." + smFeed
                sDoc = sDoc + "     The running total can be set to zero or another amount by clicking the Session Totals label (located above the white documentation section)." + smFeed
                sDoc = sDoc + smFeed
                sDoc = sDoc + cmBold + "F2 Calculate" + smFeed
                sDoc = sDoc + cmItalic + cmFont08 + "(icon does not appear until a change has been entered)" + smFeed
                sDoc = sDoc + "The system calculates and provides a reconciliation display showing the effect of remittance entry.  If the LSBO record is flagged accordingly, a new Maturity Date and P&I Payment will be calculated." + smFeed
                sDoc = sDoc + smFeed
                sDoc = sDoc + "If the reconciliation information is acceptable, the system will, upon ""Finished F4"", save the remittance in the record's Remittance Posting History file for later retrieval." + smFeed
                sDoc = sDoc + smFeed
                sDoc = sDoc + cmBold + "F5 Upload Postings" + smFeed
                sDoc = sDoc + "Requests a posting ""From/To"" date range, reads Remittance Posting Histories for all LSBO records and selects Remittance Histories falling within the date range.  Selected Remittance Histories are then placed into a Journal Voucher file which is displayed for printing and available for uploading to the general ledger." + smFeed
                sDoc = sDoc + smFeed

                sDoc = sDoc + "The final step in this procedure allows you to copy the selected Histories and paste them elsewhere for general ledger uploading." + smFeed
                sDoc = sDoc + "     The copy process allows you to select certain Remittances for posting in the event all are not to be included." + smFeed
                sDoc = sDoc + smFeed
                sDoc = sDoc + cmBold + "F8 Remittance History" + smFeed
                sDoc = sDoc + "Displays the Remittance History for the selected record." + smFeed
                sDoc = sDoc + "     View, send to printer and copy for pasting elsewhere, such as Excel." + smFeed
                sDoc = sDoc + smFeed
            ' C10, C20 and C31 through C34 are pass-throughs: the key is forwarded unchanged and
            ' whatever ModDocumentation returns is appended.
            Case "C10"
                sDoc = sDoc + ModDocumentation.PfunModDocC(sNumber)
            Case "C20"
                sDoc = sDoc + ModDocumentation.PfunModDocC(sNumber)
            Case "C31"
                sDoc = sDoc + ModDocumentation.PfunModDocC(sNumber)
            Case "C32"
                sDoc = sDoc + ModDocumentation.PfunModDocC(sNumber)
            Case "C33"
                sDoc = sDoc + ModDocumentation.PfunModDocC(sNumber)
            Case "C34"
                sDoc = sDoc + ModDocumentation.PfunModDocC(sNumber)
            ' Deleting a record shows the shared delete text and then, after a blank line, the
            ' local C36 tips gained through a recursive call.
            Case "C35"
                sDoc = sDoc + ModDocumentation.PfunModDocC(sNumber)
                sDoc = sDoc + smFeed
                sDoc = sDoc + PfunModLSQDocC("C36")
            Case "C36"
                ' Uses the full field name from saFName at index 25, the same field index the C03
                ' tip takes from saShortFName.
                sDoc = sDoc + "Tip: First sort records on the Record Listing screen using field " + saFName(25) + "." + smFeed
                sDoc = sDoc + "     Doing so will place all zero balance records at the top." + smFeed
                sDoc = sDoc + smFeed
                sDoc = sDoc + "Tip: To quickly delete a lot of consecutive records, use Flag Several at once." + smFeed
                sDoc = sDoc + "     Flag Several at once can also be used to remove the Delete flag from multiple records." + smFeed
                sDoc = sDoc + smFeed
                sDoc = sDoc + "Tip: To undo a record already flagged for deletion:" + smFeed
                sDoc = sDoc + "     Select the record" + smFeed
                sDoc = sDoc + "     Click/press F9." + smFeed
                sDoc = sDoc + "     To undo many flagged records, use Flag Several at once." + smFeed
                sDoc = sDoc + "        Selected flagged records will have the flags removed." + smFeed
                sDoc = sDoc + smFeed
            Case "C50"
                sDoc = sDoc + ModDocumentation.PfunModDocC(sNumber)
            Case "C51"
                sDoc = sDoc + ModDocumentation.PfunModDocC(sNumber)
            Case "C52"
                sDoc = sDoc + ModDocumentation.PfunModDocC(sNumber)
            ' C99 adds only a line feed, after the header if this was the first call.
            Case "C99"
                sDoc = sDoc + smFeed
        End Select
        ' Any text built so far, header included, counts as a found section.
        If sDoc <> "" Then Return sDoc

        ' This line is reached only when no case added text and no header was added. The message
        ' names the missing key so the gap can be found.
        Return ("Documentation " + sNumber + " for LSBODocC not found")

    End Function

End Module
