' Builds delimited report lines and export files for the form, using class-level state instead of
' return values. Lines are gathered in salLines, copied into salPage, and salPage is what
' psubSaveExportFile writes to disk and may copy to the clipboard. Rows are joined with cmChar.
' psubEWMETABROW01 builds amortization rows (section 3) or saves the finished page (section 10).
' Export rows are added one at a time through psubExportReportFormat into alReportExport, and
' psubExportTheReport later saves them and replaces salPage with an explanation page that can be
' printed.
Partial Public Class FormReport
    Inherits MasterForm

    'Member variables

    'Members for subs as parameters.
#Region "Line Item Subs"

    ''' <summary>
    ''' The section number is also kept in iSection, which psubExportReportFormat reads later to
    ''' decide whether to blank its numeric fields.
    ''' </summary>
    Private Sub psubEWMETABROW01(iAmSection As Integer)
        iSection = iAmSection 'Assign the passed value to the form scoped member variable.

        Dim sHeading As String = Nothing

        Select Case iSection

            Case 3 'Amortization Table.

                '5/29/22 
                'Added an identity field "ID #" at the beginning
                'of amortization sections.
                '5/3/21
                'Amortization Table.
                Dim scm As Char = cmChar

                'Create the Column Headers.
                If daWorker(0) = 0 Then     '5/29/22 daWorker(0) from caller sub.
                    ' Setting the flag makes the two header rows appear once, before the first
                    ' detail row; they appear again only if the caller resets daWorker(0) to 0.
                    daWorker(0) = 1        '5/29/22
                    ' sLine and sHeading are two stacked header rows built column by column, so
                    ' every append to one is paired with an append to the other; both end with 14
                    ' cells, matching the 14 cells of each detail row.
                    sLine = "PPD" & scm
                    sHeading = "ID #" & scm
                    sLine &= " " & scm
                    sHeading &= "Prepaid Line Item Description" & scm
                    sLine &= " " & scm
                    sHeading &= "RC" & scm
                    sLine &= "Begin" & scm
                    sHeading &= "Date" & scm
                    sLine &= "Total" & scm
                    sHeading &= saFName(4) & scm
                    sLine &= "Term" & scm
                    sHeading &= "in Mo" & scm
                    sLine &= " " & scm
                    sHeading &= "Category" & scm
                    sLine &= " " & scm
                    sHeading &= "Exp Account" & scm
                    sLine &= " " & scm
                    sHeading &= "B/S Acct" & scm
                    Dim sONEMONTH As String = modFunGetAlphaMonth(saDatesPrint(1, 2))
                    ' The month count includes both ends, so the number of months between the
                    ' start and end print dates is increased by one. For example, if modCalcTime
                    ' returns 2, iamonths is 3 and the header reads "3 months Exp".
                    Dim iamonths As Long = modCalcTime(modGetDate(saDatesPrint(1, 1), True),
                                                       modGetDate(saDatesPrint(1, 2), True), 1) + 1 '3/20/22 True to next date.
                    ' A single-month period shows only the month name taken from the end date,
                    ' while a longer period shows the full date range.
                    If iamonths = 1 Then
                        sLine &= sONEMONTH & scm
                        sHeading &= "Exp" & scm
                    Else
                        sLine &= saDatesPrint(1, 1) & " thru " & saDatesPrint(1, 2) & scm
                        sHeading &= iamonths & " months Exp" & scm
                    End If

                    sLine &= "Remaining" & scm
                    sHeading &= "Exp" & scm
                    sLine &= "Mo" & scm      '5/28/22  Was "Term" for sHeading name.
                    sHeading &= "Taken" & scm
                    sLine &= "Mo" & scm
                    sHeading &= "Remain" & scm
                    sLine &= "End"
                    sHeading &= "Date"

                    salLines.Add(sLine)
                    salLines.Add(sHeading)
                End If  '5/29/22

                'Detail Lines.  
                sLine = samRecord(30) & scm                      'Rownum
                ' Detail cells are taken from fixed samRecord positions, and their order must stay
                ' in step with the header columns above.
                sLine &= samRecord(1) & scm
                sLine &= samRecord(13) & scm
                sLine &= samRecord(3) & scm
                sLine &= samRecord(4) & scm
                sLine &= samRecord(7) & scm
                sLine &= samRecord(11) & scm
                ' Values of six or more characters are cut to their first six characters. Shorter
                ' values, and Nothing (which Len treats as length 0), are written unchanged.
                If Len(samRecord(9)) > 5 Then
                    sLine &= samRecord(9).Substring(0, 6) & scm
                Else
                    sLine &= samRecord(9) & scm
                End If
                If Len(samRecord(10)) > 5 Then
                    sLine &= samRecord(10).Substring(0, 6) & scm
                Else
                    sLine &= samRecord(10) & scm
                End If
                sLine &= samRecord(24) & scm
                sLine &= samRecord(26) & scm
                sLine &= samRecord(27) & scm
                sLine &= samRecord(28) & scm
                sLine &= samRecord(12)

                salLines.Add(sLine)

            Case 10 'All other Print file Reports

                '2/3/21
                'Export the Report contents to a Report Format file.
                psubSaveExportFile(samCompanies(0, 15))
                salPage = New ArrayList                 'Reset the Print Page Array
                salLines = New ArrayList                'Reset the Print arraylist.
                ' The summary page is built only when imError is still 0 after the save.
                If imError = 0 Then

                    ' psubTitle adds its lines to the new empty salLines, so imTitleLines ends up
                    ' counting only the title lines copied into salPage.
                    psubTitle(1)  'One line.  Sub writes to the redefined salLines array.
                    imTitleLines = 0                    'Reinitialize
                    For i As Integer = 0 To salLines.Count - 1
                        salPage.Add(CStr(salLines(i)))
                        imTitleLines += 1               '10/11/18 count lines.
                    Next
                    salPage.Add(" ")
                    ' alWork.Count supplies the record count and sqFullFileName the file path
                    ' shown to the user.
                    salPage.Add(alWork.Count & " Records exported to file: " & sqFullFileName)
                    salPage.Add("Records are sorted by ID number.")
                    salPage.Add(" ")

                    salLines = New ArrayList
                    ' salLines is cleared before and after psubReportFormat, so only its output is
                    ' added after the summary lines and nothing is left over for the next caller.
                    psubReportFormat()
                    For i As Integer = 0 To salLines.Count - 1
                        salPage.Add(CStr(salLines(i)))
                    Next
                    salLines = New ArrayList
                End If

        End Select
        Return
    End Sub
    Private Sub psubSaveExportFile(ByVal sExportFileName As String)
        'Save the export file to disk.
        imError = 0
        modDatasubSaveAnyFileNew(sExportFileName, "Export File", salPage, True)
        ' The clipboard copy is skipped when the progress bar was cancelled or there is nothing on
        ' the page.
        If bmCancelPBar = False Then
            If salPage.Count > 0 Then
                'Copy the report to the clipboard for instant pasting into a spreadsheet.
                qsubCopyToClipboard(salPage, True, sExportFileName)
            End If
        End If
    End Sub
    Private Sub psubExportReportFormat(
                                        ByVal sD As String,
                                        ByVal sAMT As String,
                                        ByVal sTP As String,
                                        ByVal sACC As String,
                                        ByVal sBAL As String,
                                        ByVal sRecords As String,
                                        ByVal sRowType As String,
                                        ByVal scdate As String)
        Dim sExtraField As String = "Row 00001"

        ' Row labels continue from the current list size, so the fifth row added gets "Row " plus
        ' the zero-filled 5. The first row keeps "Row 00001", and its date cell becomes the
        ' literal heading "CalcDate".
        If alReportExport.Count > 0 Then
            sExtraField = "Row " & modZeroFill(alReportExport.Count + 1, 5)
        Else
            scdate = "CalcDate"
        End If

        '10/20/19
        'Reset var values.
        If bCreateMultipleExportRecords = True Then
            ' When several export records are being created, sections above 204 keep only the
            ' description, sTP, row type, row label and date. The amount, account, balance and
            ' record count cells are left empty.
            If iSection > 204 Then
                sAMT = ""
                sACC = ""
                sBAL = ""
                sRecords = ""
            End If
        End If

        alReportExport.Add(sD & cmChar & sAMT & cmChar & sTP & cmChar & sACC & cmChar & sBAL & cmChar &
                           sRecords & cmChar & sRowType & cmChar & sExtraField & cmChar & scdate)
    End Sub
    Private Sub psubExportTheReport()
        'Exports the Report already stored in the alReportExport arraylist array object to a spreadsheet format file, and prints the exported list.

        salPage = New ArrayList
        ' When no rows were collected, nothing is saved, printed or reset.
        If alReportExport.Count > 0 Then
            salPage.AddRange(alReportExport)
            ' The collected rows are saved while salPage still holds them, and they go to the
            ' clipboard if the save was not cancelled. salPage is rebuilt afterwards, so this
            ' order must be kept.
            psubSaveExportFile(samCompanies(0, 15))
            'Save the export file to disk.
            'Reset the export arraylist after save.
            alReportExport = New ArrayList

            ' The suffix is appended each time this runs, and it is what makes the Substring(0, 5)
            ' test below always safe: the string is at least 14 characters long after the append.
            sReportFormat &= "-Export Report"                    '1/25/17
            If bmMyReportsIsActive = True Then
                sReportFormat &= ", MyReport"                   '7/12/19
            End If
            salPage = New ArrayList
            ' "<Line1>" is the single title line counted by imTitleLines, and that count is passed
            ' to qsubPrintDocument.
            salPage.Add("<Line1>")
            imTitleLines = 1
            salPage.Add(" ")
            salPage.Add("<UNDERLINE>")
            salPage.Add("Calculations through and " & pfunGetThisPeriodDescription(1))
            salPage.Add("")
            salPage.Add("The next screen will display export columns and allow the report to be copy/pasted to a spreadsheet.")
            ' The column list is shown only for report formats whose name starts with "TBPPQ". Its
            ' nine letters match the nine fields written by psubExportReportFormat.
            If sReportFormat.Substring(0, 5) = "TBPPQ" Then
                salPage.Add("Columns consist of:")
                salPage.Add("A:Description   B:" & saFName(4) & "   C:" & saFName(24) & "   D:Accumulated   E:" & saShortFName(26) & "   F:RecordCount   G:RowType   H:Row  I:Calc'dDate")
            End If
            salPage.Add("Columns C thru E are as of/represent Column I.")
            salPage.Add(" ")
            ' These lines only explain how the exported rows should be sorted in a spreadsheet.
            ' They do not change the exported data.
            salPage.Add("If calculations spanned multiple months and the option to view " & saFName(24) & "month by month was selected:")
            salPage.Add("     In the spreadsheet, sorting Column I within Column A will group Subtotal values within the spanned period.")
            salPage.Add("")
            salPage.Add("After pasting the report to a spreadsheet, sort Columns G or H accordingly:")
            salPage.Add("     Column G sorts/groups rows by RowType: C=ColumnHeading, R=Record, ST1=Subtotal1, ST2 .... and T=TotalReport.")
            salPage.Add("          For instance, if ST1 is Expense Accounts, sorting by Column G groups all Expense Accounts together.")
            salPage.Add("     Column H sorts rows by original export order, allowing the report to be put into its original order after other sorting.")

            salPage.Add("")
            salPage.Add("ST1 Subtotals represent the total for Records within each ST1 value and")
            salPage.Add("     ST2 Subtotals INCLUDE ST1 subtotals.  ST3 INCLUDES ST1 AND ST2 subtotals ...")
            '7/14/19
            salPage.Add("     Therefore, creating a column total that includes multiple RowTypes (Records, ST1, ST2 ....) will produce inflated totals.")
            salPage.Add("          Sort by Column G to group rows by RowType.")
            salPage.Add("")
            salPage.Add("If results aren't exactly what you're seeking:")
            salPage.Add("     1) Use MyReports to Subtotal on one field only.")
            salPage.Add("          Or, if spanning multiple Calculation months, exclude Subtotal fields to obtain pure month by month results.")
            salPage.Add("          MyReports can also Subtotal on partial field values, such as general ledger cost centers or account numbers.")
            salPage.Add("     2) Use Report Options page Field filters to restrict output to a specific cost center, general ledger account or other.")
            salPage.Add("     3) Use combinations of the above.  Export multiple smaller reports.  Add (paste) each to the bottom of a spreadsheet.")
            ' The tip about a Totals Only report and the note about columns that are left out
            ' appear only when detail records are included.
            If bmReportDetail = True Then
                salPage.Add("     4) Run a Totals Only report to exclude Records.")   '3/12/17
            End If
            salPage.Add("")
            If bmReportDetail = True Then       '3/12/17
                salPage.Add("All report columns are not exported because many Record values aren't applicable and would only complicate the layout.")
                salPage.Add("     To work with selected Record field values of your choice, use Export Records (available from the System Menu if you have that option).")
                salPage.Add(" ")
            End If
            ' sqFullFileName is expected to hold the path used by the save above.
            salPage.Add("This report was also saved to disk.  File path\name: " & sqFullFileName)  '7/9/17 -was below salPage.Add(" ").
            salPage.Add(" ")            '5/27/17  additional space between title and first row.

            salLines = New ArrayList
            ' psubOmitSearchFields writes into a fresh salLines, and its lines go between the
            ' explanation and the report format lines.
            psubOmitSearchFields(False)
            If salLines.Count > 0 Then
                For i As Integer = 0 To salLines.Count - 1
                    salPage.Add(salLines(i))
                Next
            End If
            salLines = New ArrayList
            psubReportFormat()
            For i As Integer = 0 To salLines.Count - 1
                salPage.Add(salLines(i))
            Next
            salLines = New ArrayList
            ' Printing happens only when the printer option is set. Either way, the page is
            ' already saved to disk and may already be on the clipboard.
            If bmReportPrinter = True Then
                qsubPrintDocument(imTitleLines, sReportFormat, bmReportPrinter)
            End If
        End If
    End Sub
#End Region

End Class
