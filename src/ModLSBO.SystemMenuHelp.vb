' Builds formatted help text for system-menu topics identified by codes such as "S00" or "S81",
' and returns it as one string. The string is made of literal sentences joined with the module's
' formatting markers (cmBold, cmGreen, cmFont12, cmSplit, cmLink, cmItalic) and smFeed line
' breaks. Some codes are written out here, others are passed to PfunModDocS, and a few call back
' into this same function to reuse another topic. Two module variables steer the output: imDocLoop
' decides whether a header from HS() is placed first, and iDescField picks the field name the
' shared descriptions topic uses.
Imports System.Data.OleDb
Imports System.IO
Partial Module ModLSBO
    ''' <summary>
    ''' Returns the text for sNumber, or a not-found message when nothing was built. The header test
    ''' and the counter update run before the topic is chosen, so they happen on every call,
    ''' including nested ones.
    ''' </summary>
    Friend Function PfunModLSQDocS(ByVal sNumber As String) As String
        Dim sDoc As String = ""
        ' The header is prefixed only when the counter equals 1. Every call increments it, so a
        ' nested call made while building another topic sees 2 or more and adds no second header.
        If imDocLoop = 1 Then
            sDoc = HS()
            sDoc = sDoc & smFeed
        End If
        imDocLoop += 1
        ' Cases that append with sDoc & keep any header built above. Cases that assign sDoc
        ' directly (S00, S10, S11, S79, S80 and S81 to S84) start from their own text, so any
        ' header from this call is replaced.
        Select Case sNumber
            Case "S00"
                ' Builds the main menu page in this order: shared S00 text, the S11 overview
                ' through a recursive call, the Topics, Tips and Records guidance, and finally the
                ' shared R99 block from PfunModLSQDocR.
                sDoc = PfunModDocS("S00")
                sDoc = sDoc & PfunModLSQDocS("S11")
                sDoc = sDoc & smFeed
                sDoc = sDoc & cmBold & cmGreen & "Topics" & smFeed
                sDoc = sDoc & "For more information about a topic, click" & smFeed
                sDoc = sDoc & "   " & smdot & " Help, Help Topics " & cmSplit & cmItalic & cmFont08 & "(top row on this screen)." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & cmBold & cmGreen & "Tips" & smFeed
                sDoc = sDoc & "For Tips about the System Menu and available choices, click" & smFeed
                sDoc = sDoc & "   " & smdot & " System Menu Tips " & cmSplit & cmItalic & cmFont08 & "(located in the right panel)" & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & cmBold & cmGreen & "Records" & smFeed
                ' samCompanies(0, 2) supplies the record-type wording, so the sentence follows
                ' whatever that array holds at run time.
                sDoc = sDoc & "To add, edit or delete " & samCompanies(0, 2) & " records, click" & smFeed
                sDoc = sDoc & "   " & smdot & " LSBO record listing  " & cmSplit & cmItalic & cmFont08 & "(located in the left panel)" & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & PfunModLSQDocR("R99")
            Case "S01"
                sDoc = sDoc & cmBold & cmFont12 & "Monthly Posting" & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "Monthly Posting includes all records." & smFeed
                sDoc = sDoc & "Due to auditing considerations, there are no Date or Field Filter options." & smFeed
                sDoc = sDoc & "The For Month can be set to the applicable Month/Year." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "Monthly Posting may be run as frequently and as often as required." & smFeed
                sDoc = sDoc & "     Furthermore, records can be added, edited or deleted between report runs." & smFeed
                ' The text is indented with literal spaces rather than markers, so its layout
                ' depends on how the viewer renders leading spaces.
                sDoc = sDoc & "        (actually, the system performs a fresh set of calculations using then current field values each time ANY report is run unless noted differently on the report)" & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & cmBold & "Reversal Box" & smFeed
                sDoc = sDoc & "In the event a general ledger upload file is accidentally posted twice, the Reversal Box can be checked and another posting file created." & smFeed
                sDoc = sDoc & "If checked:" & smFeed
                sDoc = sDoc & "     The Trial Balance will appear normal, with the exception of a Reversal message." & smFeed
                sDoc = sDoc & "     The Journal Voucher and postings in the upload file will be reversed:" & smFeed
                sDoc = sDoc & "         Debits will be credits." & smFeed
                sDoc = sDoc & "         Credits will be debits." & smFeed
                sDoc = sDoc & smFeed

                sDoc = sDoc & cmBold & "Should Monthly Posting be run?" & smFeed
                sDoc = sDoc & "Yes.  Monthly Posting should be run each month in order to update the general ledger with accrued interest and create a History file with record field values as they existed at that time in order to:" & smFeed
                sDoc = sDoc & "     Create a report at a future date." & smFeed
                sDoc = sDoc & "     Create reports that require information as of that End Of Month period." & smFeed
                sDoc = sDoc & smFeed

            Case "S02"
                sDoc = sDoc & cmBold & cmFont12 & "Reports" & smFeed
                sDoc = sDoc & "Click a report in the System Menu's top panel to open the Report Options Screen." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "Monthly Posting:" & smFeed
                sDoc = sDoc & "Either of the first two reports labeled Monthly Posting signify that general ledger posting (updating) has or will be done for the selected month." & smFeed
                sDoc = sDoc & "   1)There is no permanent monthly close-out or closing.  Monthly Posting can be run again, if required, such as noticing field value errors." & smFeed
                sDoc = sDoc & smFeed
                ' modAmoType is inserted into the sentence, so the wording of what is calculated
                ' comes from that module value.
                sDoc = sDoc & "   2) Reports consist of current field values to calculate new " & modAmoType & " as of the For/Through calculation date selected on the Report Options screen." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "Tip: Using the Printer to display Monthly Posting will print all reports in an unattended mode, without interruption, if Print Preferences for Default Printer are set accordingly." & smFeed
                sDoc = sDoc & smFeed

                sDoc = sDoc & cmBold & cmFont12 & "Record Listing Screen" & smFeed
                ' A cmSplit followed by cmLink marks the next text, here starting with the code
                ' C00, as a link segment. The H01 and U01 lines below use the same pattern.
                sDoc = sDoc & "In the System Menu's left panel, click " & samCompanies(0, 2) & " " & cmSplit & cmLink & "C00 Record Listing " & cmSplit & "to Create new, Edit or Delete records." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "Tip: Records on the listing screen can be sorted by values in any field." & smFeed
                sDoc = sDoc & smFeed

                ' The Description Files section appears only when bmAdditionalReporting is True.
                ' The blank line after End If is added either way.
                If bmAdditionalReporting Then
                    sDoc = sDoc & cmBold & cmFont12 & "Description Files" & smFeed
                    sDoc = sDoc & "Click a Description file to add, edit or delete user defined field value descriptions." & smFeed
                    sDoc = sDoc & "     Descriptions make report subtotals more meaningful." & smFeed
                    sDoc = sDoc & "        Example: A Trial Balance subtotal will display a general ledger account number and, if a description exists, its name." & smFeed
                    sDoc = sDoc & "     Description files also maintain field consistency because a value in the Description File can be copied to a new record." & smFeed
                End If
                sDoc = sDoc & smFeed

                sDoc = sDoc & cmBold & cmFont12 & "Import Detail Loans" & smFeed
                sDoc = sDoc & "Provides for an Excel file worksheet to be opened, Detail Loan records copied from the worksheet and pasted to the software." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & smFeed
                ' The S21 and S22 shared texts are embedded inside this page, and they are also
                ' available as their own codes further down.
                sDoc = sDoc & PfunModDocS("S21")
                sDoc = sDoc & smFeed
                sDoc = sDoc & smFeed

                sDoc = sDoc & cmBold & cmFont12 & "Other items of interest:" & smFeed
                sDoc = sDoc & "Click here regarding " & cmSplit & cmLink & "H01Histories" & smFeed
                sDoc = sDoc & smFeed

                sDoc = sDoc & "Click here regarding " & cmSplit & cmLink & "U01General Ledger uploading" & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & PfunModDocS("S22")
                sDoc = sDoc & smFeed
            ' These codes carry no text of their own here. Each appends the PfunModDocS entry with
            ' the same code after any header.
            Case "S04"
                sDoc = sDoc & PfunModDocS("S04")
            Case "S05"
                sDoc = sDoc & PfunModDocS("S05")
            Case "S10"
                ' The heading is set first so that the S11 text returned by the nested call
                ' follows it.
                sDoc = cmBold & cmGreen & cmFont12 & "LSBO Overview" & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & PfunModLSQDocS("S11")
            Case "S11"
                sDoc = "The LSBO (Loans Serviced by Others) software provides a mechanism to handle the accounting needs for purchased participation and whole loan packages." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "The software consists of multiple modules:" & smFeed
                sDoc = sDoc & smdot & "  LSBO Master Records" & smFeed
                sDoc = sDoc & "     Typically, a LSBO record is a Pool, or package of loans purchased from a servicer.  A single record represents multiple loans." & smFeed
                sDoc = sDoc & smFeed

                sDoc = sDoc & smdot & "  Detail Loans" & smFeed
                sDoc = sDoc & "     Detail loans are maintained in an Excel file and serve to update LSBO records." & smFeed
                sDoc = sDoc & smFeed

                sDoc = sDoc & smdot & "  Reporting" & smFeed
                sDoc = sDoc & "     The System Menu displays a list of available reports.  Report choices containing ""(Both)"" are available for both LSBO records and Detail Loan records - clicking one of these reports will prompt a question for which set of records to use." & smFeed
                sDoc = sDoc & smFeed

                sDoc = sDoc & smdot & "  Remittance Posting" & smFeed
                sDoc = sDoc & "     A module for recording monthly servicer remittances that helps verify whether the remittance is of a correct amount and also create a general ledger posting file." & smFeed
                sDoc = sDoc & smFeed
            Case "S20"
                sDoc = sDoc & PfunModDocS("S20")
            Case "S21"
                sDoc = sDoc & PfunModDocS("S21")
            Case "S22"
                sDoc = sDoc & PfunModDocS("S22")
            Case "S30"
                sDoc = sDoc & PfunModDocS("S30")
            Case "S35"
                sDoc = sDoc & PfunModDocS("S35")
            Case "S36"
                sDoc = sDoc & PfunModDocS("S36")
            Case "S40"
                sDoc = sDoc & PfunModDocS("S40")
            Case "S50"
                sDoc = sDoc & PfunModDocS("S50")
            Case "S51"
                sDoc = sDoc & PfunModDocS("S51")
            Case "S60"
                sDoc = sDoc & PfunModDocS("S60")
            Case "S61"
                sDoc = sDoc & PfunModDocS("S61")
            Case "S79"
                ' The field name comes from saFName at index iDescField, so this topic reflects
                ' whichever index was stored last. When S79 is requested directly, it uses the
                ' current value of iDescField.
                sDoc = cmBold & cmGreen & cmFont12 & saFName(iDescField) & " Descriptions" & smFeed
                sDoc = sDoc & SD()
                sDoc = sDoc & smFeed
                sDoc = sDoc & "Alphanumeric codes allow you to group records by " & saFName(iDescField) & "." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "Descriptions are not required by the system and may be entered at any time." & smFeed
                sDoc = sDoc & smFeed

                sDoc = sDoc & "If entered or copy/pasted from a worksheet:" & smFeed
                sDoc = sDoc & "    Descriptions will appear on reports at each " & saFName(iDescField) & " subtotal break." & smFeed
                sDoc = sDoc & smFeed

                ' The closing shared block comes from PfunModDoc with code S85.
                sDoc = sDoc & PfunModDoc("S85")

            Case "S80"
                sDoc = cmBold & cmGreen & cmFont12 & "General Ledger Descriptions" & smFeed
                sDoc = sDoc & SD()
                sDoc = sDoc & smFeed

                ' The account field names come from saFName indexes 9, 10 and 11, while the
                ' subtotal break below uses index 17.
                sDoc = sDoc & "A General Ledger Description is the name of the account number in fields " & saFName(9) & ", " & saFName(10) & " and " & saFName(11) & "." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "Descriptions are not required by the system and may be entered at any time." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "    Descriptions will appear on reports at each " & saFName(17) & " subtotal break." & smFeed
                sDoc = sDoc & smFeed

                sDoc = sDoc & PfunModDoc("S85")

            Case "S81"
                ' Each of S81 to S84 stores a field index in iDescField before reusing S79. The
                ' order matters because S79 reads that variable. For example, S82 sets 14, so the
                ' page title becomes saFName(14) followed by " Descriptions".
                iDescField = 13
                ' The nested call's result replaces sDoc entirely. Because the counter is already
                ' above 1, that call adds no header.
                sDoc = PfunModLSQDocS("S79")
            Case "S82"
                iDescField = 14
                sDoc = PfunModLSQDocS("S79")
            Case "S83"
                iDescField = 15
                sDoc = PfunModLSQDocS("S79")
            Case "S84"
                iDescField = 17
                sDoc = PfunModLSQDocS("S79")
            Case "S85"
                sDoc = sDoc & PfunModDocS("S85")
            Case "S86"
                sDoc = sDoc & PfunModDocS("S86")
            Case "S99"
                sDoc = sDoc & PfunModDocS("S99")
        End Select
        ' An empty result means no case produced text, for example an unlisted code such as "S03".
        ' If the header was added on this call, the string is not empty, so such a code returns
        ' only the header rather than the not-found message.
        If sDoc <> "" Then
            Return sDoc
        Else
            ' The message names the requested code, so an unknown request such as "S03" yields
            ' "Documentation S03 for LSBODocS not found".
            Return "Documentation " & sNumber & " for LSBODocS not found"
        End If
    End Function
End Module
