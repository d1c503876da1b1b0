' Builds formatted help text for the export and graph topics, picked by a topic code string such
' as "E01". PfunModDocE adds a header only when the shared counter imDocLoop is 1, bumps that
' counter, then appends the text for the matching code. Styling comes from marker strings such as
' cmBold, cmFont12, cmGreen and cmSplit, joined with smFeed line feeds. Live values are filled in,
' such as field names from saFName, the export file name from samCompanies and the sample date
' smDate. Some topics embed other topics through PfunModDoc, so one request can return several
' sections in a row.
Partial Module ModDocumentation
    Friend Function PfunModDocE(sNumber As String) As String 'Reports
        ' Accumulator for the returned text; it stays empty only when no header is added and no
        ' case matches, which drives the fallback at the end.
        Dim sDoc As String = ""
        ' The header is added only when the counter is exactly 1. Because every call then raises
        ' the counter, later calls made before something sets it back to 1, including nested
        ' PfunModDoc calls, get no second header.
        If imDocLoop = 1 Then sDoc = HE() & smFeed
        ' Incremented on every call, matched or not, so the header check above is one-shot per
        ' counter value.
        imDocLoop += 1
        ' Codes are matched as whole strings, so "E1" or "e01" fall through to the not-found
        ' result unless a header was already added.
        Select Case sNumber
            Case "E00" 'Reports Die=E00
                ' The export file name is read from samCompanies(0, 15) when the text is built, so
                ' the help shows the current company's file name. The cmSplit and cmLink markers
                ' placed before "R01" and "E01" tag those phrases with topic codes in the same
                ' form this function takes.
                sDoc &= cmBold & cmFont12 & "Export Overview" & smFeed & SMenu() & smFeed &
               "Records can be exported for whatever purpose, typically to facilitate external reporting needs." & smFeed & smFeed &
               "Export records can consist of:" & smFeed &
               "     All or selected records" & smFeed &
               "        containing all or selected field values." & smFeed &
               "        A value within a field can be separated to create multiple columns or to export a portion of the field value as a column." & smFeed &
               "        Examples:" & smFeed &
               "          Break apart a general ledger number to both a cost center column and base account column." & smFeed &
               "          Break apart a date and export only the YYYY Year as a column." & smFeed & smFeed &
               "Exported records are:" & smFeed &
               "     Available for copy/pasting elsewhere, typically as spreadsheet rows and columns (paste to Row 1, Column A)." & smFeed &
               "     Saved in a disk file for reading by third-party software and spreadsheet programs." & smFeed &
               "        Disk file name: " & samCompanies(0, 15) & smFeed & smFeed &
               "By default, all records will be exported." & smFeed &
               "     The Report Options screen can limit which records will be exported by using:" & smFeed &
               "     " & cmSplit & cmLink & "R01Date and Field Filters." & smFeed & smFeed &
               "The " & cmSplit & cmLink & "E01Export Options screen " & cmSplit & "determines:" & smFeed &
               "     Which fields to export." & smFeed &
               "     The Column order of those fields." & smFeed &
               "     Whether the first row is to consist of Column heading field names." & smFeed &
               "     The ability to retain these preferences for future Export File creation." & smFeed & smFeed & smFeed

            Case "E01"
                ' The column examples use saFName(4) and saFName(9), so the help shows the field
                ' names currently set up rather than fixed labels. The text "M03" returned by
                ' PfunModDoc is embedded in the middle of this topic.
                sDoc &= cmBold & cmFont12 & "Export Options" & smFeed & SRE() & smFeed &
               "The Report Options screen determined which records are to be exported.  This screen determines:" & smFeed &
               "     " & smdot & " Which fields will be exported." & smFeed &
               "     " & smdot & " Whether field Short Names should be included as column headings." & smFeed & smFeed &
               "Tip:  If primarily interested in monetary information, cancel Export, run the Alpha Report and copy the results." & smFeed & smFeed &
               cmBold & smdot & "  Export Fields:" & smFeed &
               "The first (leftmost) field number in the Fields to export box will export as Column A." & smFeed &
               "     The next will export as Column B and so on." & smFeed & smFeed &
               cmBold & cmGreen & "    30,1,4  " & cmSplit & "will export fields in this order:" & smFeed &
               "Column A           Column B              Column C" & smFeed &
               cmGreen & "ID                        Description            " & saFName(4) & smFeed &
               cmGreen & "ID                        Description            " & saFName(4) & smFeed & smFeed &
               cmBold & cmGreen & "    4,30,1  " & cmSplit & "will export fields in this order:" & smFeed &
               "Column A          Column B              Column C" & smFeed &
               cmGreen & saFName(4) & "              ID                           Description" & smFeed &
               cmGreen & saFName(4) & "              ID                           Description" & smFeed & smFeed &
               cmItalic & cmFont08 & "(the above examples show a field name for clarity, but it is the field value that will be exported)" & smFeed & smFeed &
               "To add field numbers to the Fields to export box:" & smFeed &
               "   " & smdot & " Enter field numbers and commas manually" & smFeed &
               "       or" & smFeed &
               "   " & smdot & " Click a field number in the field listing panel." & smFeed & smFeed &
               cmBold & "Partial field values" & smFeed &
               "Partial field values can be exported using String and Length.  A good time to use these are for general ledger account numbers that contain a cost center and an account when you want to export one or the other or both as separate columns." & smFeed &
               "Assume a field 9 " & saFName(9) & " is:" & smFeed &
               "     001-487007 where" & smFeed &
               "     001 = cost center" & smFeed &
               "     487007 = account number" & smFeed &
               "  The following could be entered for field 9:" & smFeed &
               "     9 = export entire value of 001-487007" & smFeed &
               "     9.1.3 = starting at String position 1 of the value, export a Length of 3 characters:" & smFeed &
               "         001 would be exported" & smFeed &
               "     9.5.6 = starting at String position 5 of the value, export a Length of 6 characters:" & smFeed &
               "         487007 would be exported" & smFeed &
               "     9.5.3 would export 487" & smFeed &
               "     9.99 would export all characters starting at String position 5." & smFeed &
               cmItalic & cmFont08 & "       (helpful when remaining length varies)" & smFeed & smFeed &
               PfunModDoc("M03") & smFeed &
               cmBold & "Entering multiple fields" & smFeed &
               "Sample entry for multiple fields and a String, Length:" & smFeed &
               "30,1,4,9.1.3,9.5.6    would export:" & smFeed &
               "Col    Value" & smFeed &
               "   A      ID Number (field 30)" & smFeed &
               "   B      Description (field 1)" & smFeed &
               "   C      " & saFName(4) & " (field 4)" & smFeed &
               "   D      Cost center (in our above example, 001)" & smFeed &
               "   E      Account number (487007)" & smFeed &
               cmItalic & cmFont08 & "   (a single " & saFName(9) & " exports as two columns, in this example, D and E.  If your account number also contained a third distinction you wanted to segregate, such as division, enter another 9.S.L accordingly)" & smFeed & smFeed &
               "String and Length partial values can be applied to any field.  The following String and Length values are reserved by the system for your use." & smFeed

                ' The reserved monetary field list depends on smAPPU: with "FXQ" it lists 4, 5,
                ' 19, 22, 24, 25, 26, and otherwise it leaves out 5 and 22.
                If smAPPU = "FXQ" Then
                    sDoc &= "Monetary fields 4, 5, 19, 22, 24, 25, 26:" & smFeed
                Else
                    sDoc &= "Monetary fields 4, 19, 24, 25, 26:" & smFeed
                End If
                ' Worked rounding example from the help itself: 12,345.67 with .1.30 gives 12,346,
                ' while 12,345.47 gives 12,345, so it rounds to the nearest whole dollar rather
                ' than cutting off the cents.
                sDoc &= ".1.30 rounds an amount to the nearest dollar." & smFeed &
                "     if field 4 " & saFName(4) & " equals 12,345.67" & smFeed &
                "     4 exports 12,345.67" & smFeed &
                "     4.1.30 exports 12,346" & smFeed &
                cmItalic & cmFont08 & "        12,345.47 would export as 12,345" & smFeed & smFeed

                ' Same smAPPU test as the monetary list; only "FXQ" adds date field 21.
                If smAPPU = "FXQ" Then
                    sDoc &= "Date fields 3, 8, 12, 18, 21, 23:" & smFeed
                Else
                    sDoc &= "Date fields 3, 8, 12, 18, 23:" & smFeed
                End If
                ' The MMDDYY sample takes characters 0–1, 3–4 and everything from index 8 of
                ' smDate. A 10-character MM/DD/YYYY value therefore gives month, day and the last
                ' two year digits, six characters in all. smDate must be at least 8 characters
                ' long, or Substring throws ArgumentOutOfRangeException while the help is being
                ' built. The YYYYMM and YYYYMMDD samples come from modDateYYMM and modDateYYYY.
                sDoc &= cmItalic & cmFont08 & "(dates are evaluated in MM/DD/YYYY format)" & smFeed &
                cmItalic & cmFont08 & "(a blank date first becomes 00/00/0000)" & smFeed &
                "     Sample Begin Date: " & smDate & smFeed &
                "     3 exports " & smDate & " (in regional date format)" & smFeed &
                "     3.1.6 exports " & smDate.Substring(0, 2) & smDate.Substring(3, 2) & smDate.Substring(8) & " (MMDDYY)" & smFeed &
                "     3.1.7 exports " & modDateYYMM(smDate) & " (YYYYMM)" & smFeed &
                "     3.1.8 exports " & modDateYYYY(smDate) & " (YYYYMMDD)" & smFeed &
                "     3.1.9 exports " & smDate & " (MM/DD/YYYY)" & smFeed & smFeed

                ' An empty String part, as in 9..6, is described as the same as position 1. The
                ' F2, F4 and Esc lines describe how saved selections persist, and the disk file
                ' name is repeated from samCompanies(0, 15).
                sDoc &= "Additionally, 9..6 results in the same as entering 9.1.6" & smFeed & smFeed &
                cmBold & smdot & "  Include/exclude field name column headings" & smFeed &
                "To include or exclude field names," & smFeed &
                "click 'Yes or  No' accordingly." & smFeed &
                "     Yes = Include field names." & smFeed &
                "        Field names will constitute the export file's first row." & smFeed & smFeed &
                cmBold & "F2 " & cmSplit & "Save selections for the next export file creation.  A save is permanent until a new save is performed." & smFeed & smFeed &
                cmBold & "F3 " & cmSplit & "Set selections to all field numbers." & smFeed & smFeed &
                cmBold & "F4 " & cmSplit & "Continue with the export process but do NOT save any selection changes which were made after a F2 Save." & smFeed &
                "Records will be:" & smFeed &
                "     Saved in disk file: " & samCompanies(0, 15) & smFeed &
                "     Copied to the Clipboard for pasting to a spreadsheet." & smFeed & smFeed &
                cmBold & "Esc " & cmSplit & "Exit to the Report Options menu and NOT save any new selection changes which were made after a F2 Save." & smFeed & smFeed

            Case "E20"
                ' The title is assigned here rather than appended.
                sDoc = cmBold & cmFont12 & "Graphs" & smFeed
                ' Not binds tighter than Or, so the note appears when the Additional Reporting
                ' option is off, or whenever bShortFile is true even with the option on.
                If Not bmAdditionalReporting Or bShortFile Then 'graphing requires Additional Reporting Software
                    sDoc &= cmItalic & cmFont08 & "(Requires Additional Reporting software option)" & smFeed
                End If
                ' Ends by appending the "E21" text from PfunModDoc, so a request for "E20" also
                ' carries the graph tips that follow.
                sDoc &= smFeed &
                "Some reports can be viewed in graph format." & smFeed &
                "     If the Graph icon appears along the top row of the screen, clicking the icon will open the Graph Input screen." & smFeed &
                "          The Graph Input screen allows you to establish the exact data to be graphed." & smFeed & smFeed &
                PfunModDoc("E21")
            Case "E21"
                ' The first way to make a graph subtotals a single field, using saFName(9) as the
                ' example. The section then chains to "E22" through PfunModDoc, so "E20" → "E21" →
                ' "E22" can run as one sequence.
                sDoc = cmGreen & cmBold & "Tip:" & smFeed &
                "Ways to create a graph:" & smFeed &
                "1)  From the System Menu screen:" & smFeed &
                "     Click the Graph Records icon" & smFeed &
                "     or" & smFeed &
                "     Click MySubtotals report:" & smFeed &
                "     On the Report Options screen:" & smFeed &
                "          Subtotal one field only, such as Field 9, " & saFName(9) & smFeed &
                "          Use field filters to limit which records are graphed" & smFeed &
                "              Filters include and exclude desired field values" & smFeed &
                "          Click ""Totals only"" to create the report" & smFeed &
                "     While viewing the report, click ""Graph"" " & smFeed &
                cmItalic & cmFont08 & "      (the Graph icon is made available for other reports, such as the Trial Balance.  Graph Historical and future calculation periods, too.)" & smFeed & smFeed &
                "2)  From the System Menu and Record Listing screens:" & smFeed &
                "     Click ""Quick Totals"" and select a field number" & smFeed &
                "          On the report view screen, click ""Graph""" & smFeed & smFeed &
                PfunModDoc("E22")
            Case "E22"
                ' Appends rather than assigns, so this tip keeps the header when "E22" is the
                ' first topic requested, and it adds no further topics.
                sDoc &= cmGreen & cmBold & "Tip:" & smFeed &
                "Graph data can easily be sent to Excel." & smFeed &
                "     On the Graph screen, click ""Copy  F7""" & smFeed &
                "     Open Excel and paste to cell A1" & smFeed &
                "     At the top of the Excel screen," & smFeed &
                "         Click ""Insert""" & smFeed &
                "              Select a ""Chart"" " & smFeed & smFeed
        End Select
        ' The fallback message only appears when sDoc is still empty. If the header was added on
        ' this call, an unknown code returns just the header and a line feed instead of
        ' "Documentation E not found".
        If sDoc <> "" Then Return sDoc Else Return "Documentation " & "E" & " not found"
    End Function 'Export
End Module
