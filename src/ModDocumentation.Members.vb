Partial Module ModDocumentation

    ''' <summary>
    ''' PPQ field help: entry 0 is the heading (e.g. a date and "PPQ Calculated field"), entry n the
    ''' note for field n. Empty unless the PPQ setup fills it.
    ''' </summary>
    Friend alPPQHelp As New ArrayList

#Region " Help headers and screen lines "
    ' A header opens a page of help (imDocLoop = 1); a screen line tells where the screen that
    ' a topic is about is opened.

    Private Function pfunHelpHeader(ByVal sTopic As String) As String
        ' The topic line is bold, green and size 14 from the codes placed before it. The second
        ' line, in italic size 8, is column 4 of the first row of samCompanies, so every help
        ' header shows that same value under its topic. Callers add one more smFeed after the
        ' header.
        Return cmBold & cmGreen & cmfont14 & sTopic & smFeed & cmItalic & cmFont08 & samCompanies(0, 4) & smFeed
    End Function

    Private Function pfunScreenLine(ByVal sWhere As String) As String
        ' A screen line is one italic size 8 line that starts with "Screen: " and ends with a
        ' single feed. Topic builders add another smFeed after it, or follow it with AndAnd and a
        ' second screen line, as C50 does.
        Return cmItalic & cmFont08 & "Screen: " & sWhere & smFeed
    End Function

    Friend Function HApplication() As String
        ' The topic is samCompanies(0, 2) trimmed, plus " Help". For example, a stored value of "
        ' XYZ " gives "XYZ Help". SCF and PfunModDocC read the same value for the record listing
        ' name.
        Return pfunHelpHeader(Trim(samCompanies(0, 2)) & " Help")
    End Function

    Friend Function HA() As String
        Return pfunHelpHeader("Allocations Help")
    End Function

    ''' <summary>
    ''' HB, HC, HI, HT and HU are the headers that PfunModDocB, PfunModDocC, PfunModDocI,
    ''' PfunModDocT and PfunModDocU place first on a page. The rest differ only in their topic text.
    ''' </summary>
    Friend Function HB() As String
        Return pfunHelpHeader("Processing Help")
    End Function

    Friend Function HC() As String
        Return pfunHelpHeader("Records Help")
    End Function

    Friend Function HE() As String
        Return pfunHelpHeader("Export Help")
    End Function

    Friend Function HF() As String
        Return pfunHelpHeader("Fields Help")
    End Function

    Friend Function HH() As String
        Return pfunHelpHeader("History Help")
    End Function

    Friend Function HI() As String
        Return pfunHelpHeader("Import Help")
    End Function

    Friend Function HO() As String
        Return pfunHelpHeader("Options Help")
    End Function

    Friend Function HP() As String
        Return pfunHelpHeader("Future Projections Help")
    End Function

    Friend Function HR() As String
        Return pfunHelpHeader("Reports Help")
    End Function

    Friend Function HS() As String
        Return pfunHelpHeader("System Menu Help")
    End Function

    Friend Function HT() As String
        Return pfunHelpHeader("Tips")
    End Function

    Friend Function HU() As String
        Return pfunHelpHeader("Uploading Help")
    End Function

    Friend Function MR() As String
        Return pfunHelpHeader("MyReports Help")
    End Function

    Friend Function SMenu() As String
        ' SMenu is the screen line for B04 and B40. SR serves B20, B21, B22 and U01, and SCF
        ' serves most of the C topics.
        Return pfunScreenLine("System Menu")
    End Function

    Friend Function SMenuReport() As String
        Return pfunScreenLine("System Menu, select a report in the Reports list")
    End Function

    Friend Function SR() As String
        Return pfunScreenLine("System Menu, Reports, Report Options")
    End Function

    Friend Function SRE() As String
        Return pfunScreenLine("System Menu, Reports, Report Options, Export Options")
    End Function

    Friend Function SMR() As String
        Return pfunScreenLine("System Menu, MyReports")
    End Function

    Friend Function SCF() As String
        ' The value is read on every call, so a change to samCompanies(0, 2) shows in the next
        ' topic built without any other setup.
        Return pfunScreenLine("System Menu, " & Trim(samCompanies(0, 2)) & " Record Listing, Fields")
    End Function

    Friend Function SI() As String
        Return pfunScreenLine("System Menu, Import")
    End Function

    Friend Function SD() As String
        Return pfunScreenLine("System Menu, Descriptions")
    End Function

    Friend Function SAM() As String
        Return pfunScreenLine("System Menu, Allocations, Method Names")
    End Function

    Friend Function SF() As String
        Return pfunScreenLine("System Menu, Future Projections")
    End Function

    Friend Function SFR() As String
        Return pfunScreenLine("System Menu, Future Projections, Renewals")
    End Function

    ''' <summary>
    ''' Joins two screen lines: the topic is on both screens.
    ''' </summary>
    Friend Function AndAnd() As String
        ' The indented "and" uses the same italic size 8 as a screen line but has no "Screen: "
        ' prefix. In C50 it reads as the SCF line, then "and", then the SI line.
        Return cmItalic & cmFont08 & "     and" & smFeed
    End Function

#End Region

#Region " Topics B, C, I, T, U "
    ' Same rule as the other topic builders: the header only on the first lookup of a page
    ' (imDocLoop = 1), the counter raised on every call, and an unknown code answered with the
    ' header alone or a not-found line.

    Private Function pfunTopicEnd(ByVal sDoc As String, ByVal sNumber As String, ByVal sBuilder As String) As String
        ' Any text counts as found, even the header alone from the first lookup. sDoc is empty
        ' only when imDocLoop was not 1 and no Case matched the code.
        If sDoc <> "" Then Return sDoc
        ' sBuilder names the builder in the message. For example, "B99" sent to PfunModDocB
        ' returns "Documentation B99 for DocB not found".
        Return "Documentation " & sNumber & " for " & sBuilder & " not found"
    End Function

    Friend Function PfunModDocB(ByVal sNumber As String) As String
        Dim sDoc As String = ""
        ' The header is added only when imDocLoop is 1, which marks the first lookup of a page. A
        ' later lookup on the same page adds topic text with no header.
        If imDocLoop = 1 Then sDoc = HB() & smFeed
        ' The counter rises on every call, whether or not the code matches. Nothing in these
        ' builders sets it back to 1, so a new page needs imDocLoop reset before the next call.
        imDocLoop += 1
        Select Case sNumber
            Case "B04"
                sDoc &= cmBold & cmFont12 & "Processing" & smFeed & SMenu() & smFeed
                sDoc &= "Records are calculated through the Calculation Date and reported from the System Menu." & smFeed
                ' Each link's text begins with a topic code that has its own Case in this builder,
                ' such as B20 here and B21 below. The title follows the code.
                sDoc &= "     " & cmSplit & cmLink & "B20Monthly Posting" & cmSplit & " calculates the month, saves the History file and creates the upload file." & smFeed
                sDoc &= "     " & cmSplit & cmLink & "B21Reports between postings" & cmSplit & " leave the records unchanged." & smFeed
            Case "B20"
                sDoc &= cmBold & cmFont12 & "Monthly Posting" & smFeed & SR() & smFeed
                sDoc &= "The Calculation Date is the last day of the month being posted." & smFeed
                sDoc &= "Every record is calculated through that date, the History file of the month is saved, and the general ledger upload entries are created." & smFeed
                sDoc &= "Post a month once, after all of its records have been added or changed." & smFeed
            Case "B21"
                sDoc &= cmBold & cmFont12 & "Calculation Date" & smFeed & SR() & smFeed
                sDoc &= "Reports can be created for any month.  The Calculation Date decides the month the amounts are calculated for." & smFeed
                sDoc &= "A report that is not a Monthly Posting does not change the records or the History files." & smFeed
            Case "B22"
                sDoc &= cmBold & cmFont12 & "History" & smFeed & SR() & smFeed
                sDoc &= "Each Monthly Posting saves the month's records in a History file." & smFeed
                sDoc &= "Select a History month to report the records as they were posted for that month." & smFeed
            Case "B30"
                sDoc &= cmBold & cmFont12 & "Deleting records" & smFeed
                sDoc &= "A deleted record is removed from the Master File.  History files of months already posted keep it." & smFeed
            Case "B40"
                sDoc &= cmBold & cmFont12 & "Reports" & smFeed & SMenu() & smFeed
                sDoc &= "Select a report from the Reports list and click it to open Report Options." & smFeed
                sDoc &= "     Report Options set the Calculation Date, the filters and the output: screen, printer or file." & smFeed
                sDoc &= "     For the monthly entries, see " & cmSplit & cmLink & "B20Monthly Posting" & smFeed
            ' B50 and B51 return the same text. B30, B90, B91 and B92 have no screen line, only
            ' the size 12 title.
            Case "B50", "B51"
                sDoc &= cmBold & cmFont12 & "General Ledger Table" & smFeed & SD() & smFeed
                sDoc &= "Each record is assigned a general ledger debit and credit account number." & smFeed
                sDoc &= "The General Ledger Names description file lists the account numbers with their names; reports show the names beside the numbers." & smFeed
            Case "B90"
                sDoc &= cmBold & cmFont12 & "Import Exception and Error Codes" & smFeed
                sDoc &= "Rows that cannot be imported are listed with the reason.  Correct the rows in the file and import it again." & smFeed
            Case "B91"
                sDoc &= cmBold & cmFont12 & "Finalized" & smFeed
                sDoc &= "A finalized month has been posted.  Its amounts are no longer recalculated." & smFeed
            Case "B92"
                sDoc &= cmBold & cmFont12 & "Exception list report" & smFeed
                sDoc &= "Lists the records that need attention before the month is posted." & smFeed
        End Select
        Return pfunTopicEnd(sDoc, sNumber, "DocB")
    End Function

    Friend Function PfunModDocC(ByVal sNumber As String) As String
        Dim sDoc As String = ""
        ' sRecords is read once and used only in the C00 and C01 text. SCF reads the same value
        ' again for its screen line.
        Dim sRecords As String = Trim(samCompanies(0, 2))
        ' Same header rule as PfunModDocB: the Records header appears only while imDocLoop is 1,
        ' and the counter then rises on every call.
        If imDocLoop = 1 Then sDoc = HC() & smFeed
        imDocLoop += 1
        Select Case sNumber
            Case "C00", "C01"
                sDoc &= cmBold & cmFont12 & "Add/create new, edit and delete records" & smFeed & SCF() & smFeed
                sDoc &= "In the System Menu's left panel, click " & sRecords & " Record Listing." & smFeed
                ' The link codes C33, C34 and C35 each have their own Case below, whose titles
                ' repeat the function keys shown here.
                sDoc &= "     " & cmSplit & cmLink & "C33Add a new record  F5  F6" & smFeed
                sDoc &= "     " & cmSplit & cmLink & "C34Edit an existing record  F7" & smFeed
                sDoc &= "     " & cmSplit & cmLink & "C35Delete a record  F9" & smFeed
            Case "C03"
                sDoc &= cmBold & cmFont12 & "Record Listing columns" & smFeed
                sDoc &= "Click a column heading to sort the listing by that column." & smFeed
                sDoc &= "Tip: To display newest records first, click ID column to sort by ID, high to low." & smFeed
            Case "C04"
                sDoc &= cmBold & cmFont12 & "Sorting" & smFeed
                sDoc &= "Pick the fields to sort by, first field first.  Records with the same value of the first field are ordered by the next one." & smFeed
            Case "C05"
                sDoc &= cmBold & cmFont12 & "Record Listing" & smFeed & SCF() & smFeed
                sDoc &= "Every record of the Master File is listed; the first line is the Default record, whose values start each new record." & smFeed
                sDoc &= "Double click a record to edit it.  The function keys add, edit, copy and delete records." & smFeed
            Case "C08", "C09"
                sDoc &= cmBold & cmFont12 & "Remittance Posting screen" & smFeed
                sDoc &= "Remittances paid on a record are posted with their date and amount; the balance is recalculated from them." & smFeed
            Case "C10"
                sDoc &= cmBold & cmFont12 & "Copy a record" & smFeed & SCF() & smFeed
                sDoc &= "A copy starts as a new record with the values of the selected one; change what differs and save it." & smFeed
            Case "C20"
                sDoc &= cmBold & cmFont12 & "Edit several records" & smFeed & SCF() & smFeed
                sDoc &= "Select the records, then the field to change.  The value entered replaces that field in every selected record." & smFeed
            Case "C31", "C32"
                sDoc &= cmBold & cmFont12 & "Field values" & smFeed & SCF() & smFeed
                sDoc &= "Each field is checked as it is entered: dates as MM/DD/YYYY, amounts as numbers, codes against their description files." & smFeed
            Case "C33"
                sDoc &= cmBold & cmFont12 & "Add a new record  F5  F6" & smFeed & SCF() & smFeed
                sDoc &= "F5 adds a record starting from the Default record's values; F6 adds one starting from the selected record." & smFeed
            Case "C34"
                sDoc &= cmBold & cmFont12 & "Edit an existing record  F7" & smFeed & SCF() & smFeed
                sDoc &= "Select a record and press F7, or double click it.  Finished F4 saves the changes; Escape leaves the record as it was." & smFeed
            Case "C35"
                sDoc &= cmBold & cmFont12 & "Delete a record  F9" & smFeed & SCF() & smFeed
                sDoc &= "Select a record and press F9.  The record is removed after you confirm." & smFeed
            Case "C36"
                sDoc &= cmBold & cmFont12 & "Record ID" & smFeed
                sDoc &= "Each record has a unique ID number, assigned when it is added." & smFeed
            Case "C50", "C51", "C52"
                ' C50, C51 and C52 list two screens, the Record Listing and Import, joined by
                ' AndAnd's line. The paste steps from modDocfunHowToPaste follow.
                sDoc &= cmBold & cmFont12 & "Paste records" & smFeed & SCF() & AndAnd() & SI() & smFeed
                sDoc &= modDocfunHowToPaste()
            Case "C99"
                sDoc &= cmBold & cmFont12 & "Field listing" & smFeed
                ' C99 passes False, so the listing has no help text. It is built from the field
                ' arrays as they are sized when it is called.
                sDoc &= modFunFieldDocumentation(False)
        End Select
        Return pfunTopicEnd(sDoc, sNumber, "DocC")
    End Function

    Friend Function PfunModDocI(ByVal sNumber As String) As String
        Dim sDoc As String = ""
        If imDocLoop = 1 Then sDoc = HI() & smFeed
        imDocLoop += 1
        Select Case sNumber
            Case "I01"
                sDoc &= cmBold & cmFont12 & "Import records" & smFeed & SI() & smFeed
                sDoc &= "Records are imported from an Excel file or a TAB delimited text file, one record a row, one field a column." & smFeed
                ' The text returned by ModForm.qfunOkayToShowPasteText is appended directly after
                ' the import description.
                sDoc &= ModForm.qfunOkayToShowPasteText()
            Case "I02"
                sDoc &= cmBold & cmFont12 & "Import columns" & smFeed & SI() & smFeed
                sDoc &= "Assign each column of the file to a field.  Columns left unassigned are not imported." & smFeed
            ' I90, I98 and I99 share one error text.
            Case "I90", "I98", "I99"
                sDoc &= cmBold & cmFont12 & "Import errors" & smFeed
                sDoc &= "A row with a value its field does not accept is not imported; the row and the reason are listed.  Correct the file and import it again." & smFeed
        End Select
        Return pfunTopicEnd(sDoc, sNumber, "DocI")
    End Function

    Friend Function PfunModDocT(ByVal sNumber As String) As String
        Dim sDoc As String = ""
        If imDocLoop = 1 Then sDoc = HT() & smFeed
        imDocLoop += 1
        Select Case sNumber
            Case "T01"
                ' Tips use only a bold label and one indented line. They have no size 12 title or
                ' screen line, unlike the topics of the other builders.
                sDoc &= cmBold & "Add:" & smFeed & "     F5 adds a new record from the Default record; F6 adds one from the selected record." & smFeed
            Case "T02"
                sDoc &= cmBold & "Edit:" & smFeed & "     Double click a record, or select it and press F7." & smFeed
            Case "T03"
                sDoc &= cmBold & "Delete:" & smFeed & "     Select a record and press F9." & smFeed
            Case "T04"
                ' smMouseRightClick supplies the action word at the start of the sentence.
                sDoc &= cmBold & "Options:" & smFeed & "     " & smMouseRightClick & " the screen for the options of the screen." & smFeed
        End Select
        Return pfunTopicEnd(sDoc, sNumber, "DocT")
    End Function

    Friend Function PfunModDocU(ByVal sNumber As String) As String
        Dim sDoc As String = ""
        If imDocLoop = 1 Then sDoc = HU() & smFeed
        imDocLoop += 1
        Select Case sNumber
            Case "U01"
                sDoc &= cmBold & cmFont12 & "Uploading" & smFeed & SR() & smFeed
                sDoc &= "A Monthly Posting creates the general ledger upload file:" & smFeed
                ' samCompanies(0, 17) is printed on its own indented line as the name of the
                ' upload file.
                sDoc &= "     " & samCompanies(0, 17) & smFeed
                sDoc &= "It holds the month's entries by general ledger account, for import by the general ledger software." & smFeed
        End Select
        Return pfunTopicEnd(sDoc, sNumber, "DocU")
    End Function

#End Region

    ''' <summary>
    ''' How records copied elsewhere are pasted into a screen.
    ''' </summary>
    Friend Function modDocfunHowToPaste() As String
        ' Only the first line is bold. Each step is an indented plain line ended by smFeed, and
        ' callers append the whole block after their own heading.
        Dim s As String = cmBold & "To paste records:" & smFeed
        s &= "     1) Highlight the records (for Excel, click the worksheet's upper left corner)." & smFeed
        s &= "     2) Copy them (as if copying from one worksheet to another)." & smFeed
        s &= "     3) Return to this screen and click the Paste icon." & smFeed
        s &= "     Columns must be in the order of the screen's columns." & smFeed
        Return s
    End Function

    ''' <summary>
    ''' The fields of the records: number, name, value type and length; bWithHelp adds each
    ''' field's help text.
    ''' </summary>
    Friend Function modFunFieldDocumentation(ByVal bWithHelp As Boolean) As String
        ' The title is followed by two feeds, which leave a blank line before the first field.
        Dim s As String = cmBold & cmFont12 & cmGreen & "Field Listing" & smFeed & smFeed
        ' Fields are numbered from 1, so index 0 of the arrays never appears in the listing. The
        ' upper bound is the current imMaxFields, which the record setup changes for each code.
        For i As Integer = 1 To imMaxFields
            ' The loop stops early when saFName is Nothing or has fewer slots than imMaxFields. An
            ' imMaxFields raised without a matching ReDim of the names therefore ends the listing
            ' at the last name instead of reading past it.
            If saFName Is Nothing OrElse i > UBound(saFName) Then Exit For
            s &= cmBold & i & "  " & saFName(i) & smFeed
            ' ModsFieldType holds one type character per field, at position i + 1 because Mid
            ' counts from 1, so field 3 reads character 4. Val turns a non-digit character, or the
            ' empty result past the end of the string, into 0, and 0 is then passed to
            ' moddataType.
            s &= moddataType(CInt(Val(Mid(ModsFieldType, i + 1, 1))))
            ' The length comes from iaFLen at the same index as the name.
            s &= "Length: " & iaFLen(i) & smFeed
            ' With bWithHelp, ModCustomerFunFIeldHelp is called for field i with an empty second
            ' argument, and its text is added on a line of its own.
            If bWithHelp Then s &= ModCustomerFunFIeldHelp(i, "") & smFeed
        Next
        Return s
    End Function

End Module
