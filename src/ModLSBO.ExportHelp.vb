' Builds formatted help text for the export screens as one string, picking the topic by its code
' ("E00" for the export overview, "E01" for export options). The text interleaves plain wording
' with shared formatting markers such as cmBold, cmFont12, cmGreen and cmSplit, and with smFeed
' line breaks. Live values such as the export file name in samCompanies(0, 15), field names from
' saFName and the sample date smDate are inserted, so the help matches the current setup. The
' shared counter imDocLoop decides whether the HE() header is put in front, and each call
' increments it.
Option Strict Off
Option Explicit On

Partial Module ModLSBO
    ''' <summary>
    ''' Returns the help text for topic code sNumber, or a not-found message naming the code; it
    ''' reads and updates the module-level counter imDocLoop.
    ''' </summary>
    Friend Function PfunModLSQDocE(ByVal sNumber As String) As String

        ' Starts empty so the final check can tell whether any text was built.
        Dim sTemp As String = ""

        ' The HE() header is added only when imDocLoop is exactly 1, so once the counter has been
        ' incremented, later calls return only the topic body.
        If imDocLoop = 1 Then
            sTemp = HE()
            sTemp = sTemp & smFeed
        End If

        ' Incremented on every call, including calls for unknown codes, so any call after the
        ' first leaves out the header.
        imDocLoop = imDocLoop + 1

        Select Case sNumber
            Case "E00"
                ' Each topic opens with a bold 12-point title line, then a block from SMenu() here
                ' or SRE() under E01.
                sTemp = sTemp & cmBold & cmFont12 & "Export Overview" & smFeed
                sTemp = sTemp & SMenu()
                sTemp = sTemp & smFeed
                sTemp = sTemp & "Records can be exported for whatever purpose, typically to facilitate external reporting needs." & smFeed
                sTemp = sTemp & smFeed

                sTemp = sTemp & "Export records can consist of:" & smFeed
                sTemp = sTemp & "     All or selected records" & smFeed
                sTemp = sTemp & "        containing all or selected field values." & smFeed
                sTemp = sTemp & "        A value within a field can be separated to create multiple columns or to export a portion of the field value as a column." & smFeed
                sTemp = sTemp & "        Examples:" & smFeed
                sTemp = sTemp & "          Break apart a general ledger number to both a cost center column and base account column." & smFeed
                sTemp = sTemp & "          Break apart a date and export only the YYYY Year as a column." & smFeed
                sTemp = sTemp & smFeed

                sTemp = sTemp & "Exported records are:" & smFeed
                sTemp = sTemp & "     Available for copy/pasting elsewhere, typically as spreadsheet rows and columns (paste to Row 1, Column A)." & smFeed
                sTemp = sTemp & "     Saved in a disk file for reading by third-party software and spreadsheet programs." & smFeed
                ' Row 0, column 15 of samCompanies supplies the export disk file name shown to the
                ' user; the same cell is read again in the F4 text under E01.
                sTemp = sTemp & "        Disk file name: " & samCompanies(0, 15) & smFeed
                sTemp = sTemp & smFeed

                sTemp = sTemp & "By default, all records will be exported." & smFeed
                sTemp = sTemp & "     The Report Options screen can limit which records will be exported by using:" & smFeed
                ' The text after cmSplit & cmLink begins with a topic code (R01 here, E01 below,
                ' which matches a case in this function) followed by the visible link wording.
                sTemp = sTemp & "     " & cmSplit & cmLink & "R01Date and Field Filters." & smFeed
                sTemp = sTemp & smFeed

                sTemp = sTemp & "The " & cmSplit & cmLink & "E01Export Options screen " & cmSplit & "determines:" & smFeed
                sTemp = sTemp & "     Which fields to export." & smFeed
                sTemp = sTemp & "     The Column order of those fields." & smFeed
                sTemp = sTemp & "     Whether the first row is to consist of Column heading field names." & smFeed
                sTemp = sTemp & "     The ability to retain these preferences for future Export File creation." & smFeed
                sTemp = sTemp & smFeed
                sTemp = sTemp & smFeed

            ' Export Options topic, which explains the field list syntax "field",
            ' "field.start.length" and the F2/F3/F4/Esc keys.
            Case "E01"
                sTemp = sTemp & cmBold & cmFont12 & "Export Options" & smFeed
                sTemp = sTemp & SRE()
                sTemp = sTemp & smFeed
                sTemp = sTemp & "The Report Options screen determined which records are to be exported.  This screen determines:" & smFeed
                sTemp = sTemp & "     " & smdot & " Which fields will be exported." & smFeed
                sTemp = sTemp & "     " & smdot & " Whether field Short Names should be included as column headings." & smFeed
                sTemp = sTemp & smFeed
                sTemp = sTemp & cmBold & smdot & "  Export Fields:" & smFeed
                sTemp = sTemp & "The first (leftmost) field number in the Fields to export box will export as Column A." & smFeed
                sTemp = sTemp & "     The next will export as Column B and so on." & smFeed
                sTemp = sTemp & smFeed

                ' The first text segment before cmSplit carries the bold and green markers; in
                ' each example, the field number order decides the column order.
                sTemp = sTemp & cmBold & cmGreen & "    30,1,4  " & cmSplit & "will export fields in this order:" & smFeed
                sTemp = sTemp & "Column A           Column B              Column C" & smFeed
                ' saFName(4) puts in the configured name of field 4, so the example column heading
                ' follows the user's field naming.
                sTemp = sTemp & cmGreen & "ID                        Servicer            " & saFName(4) & smFeed
                sTemp = sTemp & cmGreen & "ID                        Servicer            " & saFName(4) & smFeed
                sTemp = sTemp & smFeed

                sTemp = sTemp & cmBold & cmGreen & "    4,30,1  " & cmSplit & "will export fields in this order:" & smFeed
                sTemp = sTemp & "Column A          Column B              Column C" & smFeed
                sTemp = sTemp & cmGreen & saFName(4) & "              ID                           Servicer" & smFeed
                sTemp = sTemp & cmGreen & saFName(4) & "              ID                           Servicer" & smFeed
                sTemp = sTemp & smFeed

                ' The trailing & continues the statement onto the next line; the italic 8-point
                ' marker sets this note apart as a side remark.
                sTemp = sTemp & cmItalic & cmFont08 &
                    "(the above examples show a field name for clarity, but it is the field value that will be exported)" & smFeed
                sTemp = sTemp & smFeed

                sTemp = sTemp & "To add field numbers to the Fields to export box:" & smFeed
                sTemp = sTemp & "   " & smdot & " Enter field numbers and commas manually" & smFeed
                sTemp = sTemp & "       or" & smFeed
                sTemp = sTemp & "   " & smdot & " Click a field number in the field listing panel." & smFeed
                sTemp = sTemp & smFeed

                sTemp = sTemp & cmBold & "Partial field values" & smFeed
                sTemp = sTemp & "Partial field values can be exported using String and Length." &
                    "  A good time to use these are for general ledger account numbers that contain a revenue center and an account when you want to export one or the other or both as separate columns." & smFeed
                ' The worked example uses saFName(10) so the general ledger illustration names
                ' whatever field 10 is called. The numbers 10.1.3 and 10.5.6 split "001-487007"
                ' into characters 1–3 and 5–10.
                sTemp = sTemp & "Assume a field 10 " & saFName(10) & " is:" & smFeed
                sTemp = sTemp & "     001-487007 where" & smFeed
                sTemp = sTemp & "     001 = revenue center" & smFeed
                sTemp = sTemp & "     487007 = account number" & smFeed
                sTemp = sTemp & "  The following could be entered for field 10:" & smFeed
                sTemp = sTemp & "     10 = export entire value of 001-487007" & smFeed
                sTemp = sTemp & "     10.1.3 = starting at String position 1 of the value, export a Length of 3 characters:" & smFeed
                sTemp = sTemp & "         001 would be exported" & smFeed
                sTemp = sTemp & "     10.5.6 = starting at String position 5 of the value, export a Length of 6 characters:" & smFeed
                sTemp = sTemp & "         487007 would be exported" & smFeed
                sTemp = sTemp & "     10.5.3 would export 487" & smFeed
                sTemp = sTemp & "     10.99 would export all characters starting at String position 5." & smFeed

                sTemp = sTemp & cmItalic & cmFont08 & "       (helpful when remaining length varies)" & smFeed
                sTemp = sTemp & smFeed

                ' Embeds the output of PfunModDoc for topic "M03" directly into this topic's text.
                sTemp = sTemp & PfunModDoc("M03")
                sTemp = sTemp & smFeed

                sTemp = sTemp & cmBold & "Entering multiple fields" & smFeed
                sTemp = sTemp & "Sample entry for multiple fields and a String, Length:" & smFeed
                ' Each comma-separated entry becomes one column, so the two partial entries for
                ' field 10 yield columns D and E after the three whole fields in A to C.
                sTemp = sTemp & "30,1,4,10.1.3,10.5.6    would export:" & smFeed
                sTemp = sTemp & "Col    Value" & smFeed
                sTemp = sTemp & "   A      ID Number (field 30)" & smFeed
                sTemp = sTemp & "   B      Servicer (field 1)" & smFeed
                sTemp = sTemp & "   C      " & saFName(4) & " (field 4)" & smFeed
                sTemp = sTemp & "   D      Revenue center (in our above example, 001)" & smFeed
                sTemp = sTemp & "   E      Account number (487007)" & smFeed

                sTemp = sTemp & cmItalic & cmFont08 &
                     "   (a single " & saFName(10) & " exports as two columns, in this example, D and E." &
                     "  If your account number also contained a third distinction you wanted to segregate, such as division, enter another 10.S.L accordingly)" & smFeed
                sTemp = sTemp & smFeed

                sTemp = sTemp & "Date fields 12, 19, 24, 34, 37, 58:" & smFeed
                sTemp = sTemp & cmItalic & cmFont08 & "(dates are evaluated in MM/DD/YYYY format)" & smFeed
                sTemp = sTemp & cmItalic & cmFont08 & "(a blank date first becomes 00/00/0000)" & smFeed
                ' smDate is shown as the sample value in each line below, so every example
                ' reflects the same date.
                sTemp = sTemp & "     Sample Maturity Date: " & smDate & smFeed
                sTemp = sTemp & "     12 exports " & smDate & " (in regional date format)" & smFeed
                ' Assumes smDate is laid out as MM/DD/YYYY: characters 0–1 give the month, 3–4 the
                ' day, and everything from index 8 gives the last two year digits, which yields
                ' MMDDYY. A string shorter than 8 characters would make Substring throw.
                sTemp = sTemp & "     12.1.6 exports " & smDate.Substring(0, 2) & smDate.Substring(3, 2) & smDate.Substring(8) & " (MMDDYY)" & smFeed
                ' modDateYYMM and modDateYYYY produce the YYYYMM and YYYYMMDD sample values from
                ' smDate.
                sTemp = sTemp & "     12.1.7 exports " & modDateYYMM(smDate) & " (YYYYMM)" & smFeed
                sTemp = sTemp & "     12.1.8 exports " & modDateYYYY(smDate) & " (YYYYMMDD)" & smFeed
                sTemp = sTemp & "     12.1.9 exports " & smDate & " (MM/DD/YYYY)" & smFeed
                sTemp = sTemp & smFeed

                sTemp = sTemp & "Additionally, 10..6 results in the same as entering 10.1.6" & smFeed
                sTemp = sTemp & smFeed

                sTemp = sTemp & cmBold & smdot & "  Include/exclude field name column headings" & smFeed
                sTemp = sTemp & "To include or exclude field names," & smFeed
                sTemp = sTemp & "click 'Yes or  No' accordingly." & smFeed
                sTemp = sTemp & "     Yes = Include field names." & smFeed
                sTemp = sTemp & "        Field names will constitute the export file's first row." & smFeed
                sTemp = sTemp & smFeed

                ' Each function key line is a bold key name, cmSplit, and then plain descriptive
                ' text.
                sTemp = sTemp & cmBold & "F2 " & cmSplit &
                    "Save selections for the next export file creation.  A save is permanent until a new save is performed." & smFeed
                sTemp = sTemp & smFeed

                sTemp = sTemp & cmBold & "F3 " & cmSplit &
                    "Set selections to all field numbers." & smFeed
                sTemp = sTemp & smFeed

                sTemp = sTemp & cmBold & "F4 " & cmSplit &
                    "Continue with the export process but do NOT save any selection changes which were made after a F2 Save." & smFeed
                sTemp = sTemp & "Records will be:" & smFeed
                ' Repeats the samCompanies(0, 15) file name so the F4 description names the actual
                ' output file.
                sTemp = sTemp & "     Saved in disk file: " & samCompanies(0, 15) & smFeed
                sTemp = sTemp & "     Copied to the Clipboard for pasting to a spreadsheet." & smFeed
                sTemp = sTemp & smFeed
                sTemp = sTemp & cmBold & "Esc " & cmSplit &
                    "Exit to the Report Options menu and NOT save any new selection changes which were made after a F2 Save." & smFeed
                sTemp = sTemp & smFeed

        End Select

        ' The not-found message is used only when sTemp is still empty, which means no header was
        ' added and sNumber matched no case.
        If sTemp <> "" Then
            PfunModLSQDocE = sTemp
        Else
            PfunModLSQDocE = "Documentation " & sNumber & " for LSBODocE not found"
        End If

    End Function


End Module
