' Builds the text lines of two printable reports in the shared salLines list: an expanded journal
' voucher from the packed entries in almJVArray, and a layered report whose heading, ID detail,
' subtotal and grand total lines come from psubTBTAG depending on the section number passed in.
' Both paths keep running debit and credit sums in daWorker(2) and daWorker(3) and read section
' totals from daTotals(section, column), where column 2 feeds the salvage lines and column 5 holds
' a journal amount. psubDebitOrCredit turns a section's net amount into a positive value with a D
' or C code, swapping sides when the total is negative. psubTBTAGTotals formats the totals line
' for whichever section psubTBTAG has set in iSection. Graph rows built in sGrapher are copied to
' alGraph at the end of each psubTBTAG call, and the buffer is then cleared.
Partial Public Class FormReport
    Inherits MasterForm

#Region " JOURNAL VOUCHER"
    ''' <summary>
    ''' Unpacks every journal entry into one numbered voucher line, sums debits and credits, adds a
    ''' totals trailer, copies the trailer text into MLVText, then moves all lines to salPage and
    ''' prints them.
    ''' </summary>
    Private Sub psubJVPRINTARRAY()
        Dim iLine As Integer
        Dim sAmGLNumber As String = Nothing
        ' Page and line lists start empty, and the debit and credit sums start at zero, so the
        ' totals cover only this voucher.
        salPage = New System.Collections.ArrayList
        salLines = New ArrayList
        daWorker(2) = 0     'debit  
        daWorker(3) = 0     'credit
        sShortReportName = "Expanded Journal Voucher"
        smReportTitle = ""
        If bEOM Then smReportTitle = "Monthly Posting - "
        ' With bEOM the title reads "Monthly Posting - After the Allocation process", otherwise
        ' just "After the Allocation process".
        smReportTitle &= "After the Allocation process"
        psubTitle(2)
        'remove breaks lines and titles for detail reports.
        salLines.Add("<Underline>")
        iSection = 1
        '"Expanded Journal Voucher
        '1         2         3         4         5         6         7         8         9         1         1         1         1         1         1         1         1         1         1         2
        '1234 1234 1234567890 12345678901234567890 12345678901234567890123456 12345678 12345678901234567 12345678901234567
        sLine = pfunJVSYSFormat("Text",
                                "Tx#",
                                "GL Account",
                                "GL Name",
                                "Posting Description",
                                "Debit",
                                "Credit")
        salLines.Add(sLine)
        imTitleLines = salLines.Count          'do not remove title lines after a page break.
        imRVWidthReportNumber = 4
        ' With iSection at 4, each entry's amount lands in daTotals(4, 5), the slot
        ' psubDebitOrCredit reads for the posting side.
        iSection = 4        'D/C
        Dim sAmGLName As String

        Dim sDescription As String
        ' daWorker(1) is the running entry count, printed as the Tx# and used as the progress bar
        ' position.
        daWorker(1) = 0
        If almJVArray.Count > 0 Then
            qsubPBar(-1, almJVArray.Count, "Creating Journal Voucher")
            For iLine = 0 To almJVArray.Count - 1
                daWorker(1) += 1
                ' The progress bar is only refreshed every qfunBumpPbar steps. A cancel exits at
                ' once, so nothing is printed and salLines is left partly built.
                If CDbl(daWorker(1)) Mod ModForm.qfunBumpPbar(almJVArray.Count) = 0 Then
                    qsubPBar(CInt(daWorker(1)), 0, "")
                    If bmCancelPBar Then Exit Sub
                End If
                ' Unpacking fills the shared fields smJVGLNumber, smJVGLName,
                ' smJournalDescription, smJournalDorC, dmJournalAmount and smJournalMisc that the
                ' rest of the loop reads.
                modsubAllocateUnpackJVArray(CStr(almJVArray(iLine)))
                sAmGLName = smJVGLName
                sAmGLNumber = smJVGLNumber
                'any voucher record without a name is handled here so this section can stay, however voucher lines are never without names.
                If bmAdditionalReporting AndAlso Trim(sAmGLName) = "" Then
                    ' The lookup result is expected to start with the GL number and be followed by
                    ' the name text.
                    sAmGLName = qfunXApp(9, smJVGLNumber)
                    ' An equal length means no name text follows the number, so a single space
                    ' stands in for the name.
                    If Len(sAmGLNumber) = Len(sAmGLName) Then
                        sAmGLName = " "
                        'The next few lines (TWO HERE) bounce a demo reporting journal voucher for earlier-journal-record backwards-compatibility in the Allocation
                        If bShortFile Then
                            ' In short-file mode the "(Allocated)" tag is removed from the number
                            ' and the stored entry is repacked with the cleaned number. The repack
                            ' uses the unpacked smJVGLName, so "Allocated by Demo" appears only on
                            ' this printed line.
                            If InStr(smJVGLNumber, "(Allocated)") > 0 Then
                                smJVGLNumber = Trim(smJVGLNumber.Replace("(Allocated)", " "))
                                sAmGLNumber = smJVGLNumber
                                sAmGLName = "Allocated by Demo"
                                almJVArray(iLine) =                        'secondline 2
                                    modfunAllocatePackJVArray(smJVGLNumber,
                                                              smJVGLName,
                                                              smJournalDescription,
                                                              smJournalDorC,
                                                              dmJournalAmount,
                                                              smJournalMisc)
                            End If
                        End If
                    Else
                        ' The number's length is cut off the front of the lookup text. For
                        ' example, number "1000" and lookup "1000 Cash" give Substring(4) = "
                        ' Cash", which trims to "Cash".
                        Dim iSave As Integer = Len(sAmGLNumber)
                        If iSave > 0 Then
                            sAmGLName = Trim(sAmGLName.Substring(iSave))
                            ' Comparing with Nothing also matches an empty string, so a name that
                            ' trims to nothing becomes one space.
                            If sAmGLName = Nothing Then
                                sAmGLName = " "
                            End If
                        End If
                    End If
                End If


                sDescription = smJournalDescription
                ' Each entry overwrites this slot, so after the loop it holds the last entry's
                ' amount.
                daTotals(iSection, 5) = dmJournalAmount
                ' Any code other than "D" is counted as a credit.
                If smJournalDorC = "D" Then
                    daWorker(2) += dmJournalAmount          'debit  
                Else
                    daWorker(3) += dmJournalAmount          'credit
                End If

                ' The D/C code goes in the debit slot and the credit slot is a space. The "$" mode
                ' of pfunJVSYSFormat decides how the line is laid out.
                salLines.Add(       'Secondline
                    pfunJVSYSFormat("$",
                                    CStr(daWorker(1)),
                                    sAmGLNumber,
                                    sAmGLName,
                                    sDescription,
                                    smJournalDorC,
                                    " "))
            Next iLine
            ' Moving one past the entry count takes the bar to its end.
            qsubPBar(almJVArray.Count + 1, 0, "")
        End If          'close almJVArray
        iSection = 10
        ' This index marks where the copy into MLVText starts. It is moved past the "Journal
        ' Totals:" line when entries exist, and it stays in front of the "Nothing for Journal
        ' Voucher" message when none do, so that message is copied.
        Dim iSaveJVeLine As Integer = salLines.Count
        If daWorker(1) > 0 Then
            salLines.Add(" ")
            sLine =
                pfunJVSYSFormat("$",
                                " ",
                                    " ",
                                    " ",
                                    "Journal Totals:",
                                    " ",
                                    " ")
            salLines.Add(sLine)
            iSaveJVeLine = salLines.Count
            salLines.Add(" ")
            psubJournalNegativeThisPeriod()
            ' The upload file name is always resolved from the company table, but it is only
            ' printed for month-end runs.
            qsubFullFileName(samCompanies(0, 17))
            If bEOM Then
                salLines.Add("General Ledger posting records are in Upload File:")
                salLines.Add(sqFullFileName)
            End If
        Else
            salLines.Add("Nothing for Journal Voucher")
        End If

        psubOmitSearchFields(bEOM)

        salLines.Add(" ")        'psubReportFormat already adds a blank line.

        sReportFormat = "JVPRINTARRAY"
        ' psubReportFormat picks its layout from sReportFormat, so the name must be set first.
        psubReportFormat()

        psubAllocationTrail()

        ' The trailer lines added after the marker are appended to MLVText, each followed by
        ' smFeed.
        If salLines.Count > iSaveJVeLine Then
            For iLine = iSaveJVeLine To salLines.Count - 1
                MLVText &= CStr(salLines.Item(iLine)) & smFeed
            Next
        End If

        ' Every line is moved to salPage and salLines is replaced, so the next report starts with
        ' an empty list.
        For iLine = 0 To salLines.Count - 1
            salPage.Add(salLines.Item(iLine))
        Next
        salLines = New ArrayList

        ' One format code per column for the Excel export. It is cleared after printing so it does
        ' not carry over to another report.
        smPopulateExcelWithColorColumnFormats = "A,GL,A,A,M,M"
        psubPrintit()

        smPopulateExcelWithColorColumnFormats = ""

        Exit Sub
    End Sub
#End Region

#Region " TBTAG DOLLAR TB or TAG"

    ''' <summary>
    ''' Sets smJournalDorC, dmJournalAmount and smJournalDescription for section 4 (posting) or
    ''' section 5 (offset) from daTotals(iSection, 5), then adds the amount to the debit or credit
    ''' sum.
    ''' </summary>
    Private Sub psubDebitOrCredit()

        ' The description starts with the upper-cased month name of saDatesPrint(1, 1), followed
        ' by a space.
        smJournalDescription = UCase(modFunGetAlphaMonth(saDatesPrint(1, 1))) & " "

        ' A posting is a debit and its offset a credit, except when smAPPSubU is "DEQ", which
        ' reverses both. Any other section leaves smJournalDorC as the previous call set it.
        If iSection = 4 Then                                             'we just want to know if they are doing $ debits or credits
            If smAPPSubU <> "DEQ" Then
                smJournalDorC = "D"
                smJournalDescription &= "Debit Posting"
            Else
                smJournalDorC = "C"
                smJournalDescription &= "Credit Posting"
            End If
        ElseIf iSection = 5 Then
            If smAPPSubU <> "DEQ" Then
                smJournalDorC = "C"
                smJournalDescription &= "Credit Offset"
            Else
                smJournalDorC = "D"
                smJournalDescription &= "Debit Offset"
            End If
        End If

        dmJournalAmount = daTotals(iSection, 5)

        ' A negative total becomes positive and switches side. For example, section 4 without DEQ
        ' and a total of -250 gives amount 250, code "C", dJournalSwitches up by 250 and
        ' daWorker(3) up by 250.
        If dmJournalAmount < 0 Then           'after sorting revenue date order, we can reduce everything to a number first, a net journal, and workout debits and credits later.
            dmJournalAmount *= -1
            dJournalSwitches += dmJournalAmount
            If smJournalDorC = "D" Then
                smJournalDorC = "C"
            Else
                smJournalDorC = "D"
            End If
        End If

        If smJournalDorC = "D" Then
            daWorker(2) += dmJournalAmount           'debits
        Else
            daWorker(3) += dmJournalAmount           'credits
        End If

        Exit Sub
    End Sub
    ''' <summary>
    ''' Writes one part of the layered report depending on the section: 1 is the column heading and
    ''' optional graph header, 3 is one ID's detail lines, 4 to 8 are subtotal levels, and 10 is the
    ''' grand total. Sections 2 and 9 add nothing.
    ''' </summary>
    Private Sub psubTBTAG(iAmSection As Integer)

        iSection = iAmSection
        ' This is an abstraction of many different reports
        Dim iSave As Integer

        Dim i As Integer
        Dim sWork As String
        'these vary by type and is defined here
        Select Case iSection


            Case 1
                bSaveGrapher = False                           'The first value will be suppressed so that the first value must be a category, though it really means don't save this one.
                ' PrintListView prints two lines so one single column can print a total description

                'SubTotaled and non-sub totaled one line reports need a title

                imRVWidthReportNumber = 9
                psubTitle(0)
                ' These heading labels line up with the detail columns that section 3 passes to
                ' pfunTBTAGFormat.
                Dim iFillIDIfTBTotal As String = "ID)          " & saFName(1)
                Dim iFirstNameIfTBTotal As String = saShortFName(3)
                Dim imMIfTBTotal As String = "M"
                Dim iTermIfTBTotal As String = "Term"
                Dim iToGoIfTBTotal As String = "ToGo"
                Dim iNotesHeadingIfTBTotal As String = "    " & saShortFName(12)
                ' When several export records are created, the Term and ToGo headings are left
                ' empty, matching the blank weighted totals in psubTBTAGTotals.
                If bCreateMultipleExportRecords Then
                    iTermIfTBTotal = ""
                    iToGoIfTBTotal = ""
                End If
                If sDo(3) = "0" Then       'do not drill down into details
                    iFillIDIfTBTotal = " "
                    iFirstNameIfTBTotal = " "
                    imMIfTBTotal = " "        'spaces are place holders. Nulls cause all kinds of confusion later
                    iNotesHeadingIfTBTotal = " Totals Only"
                End If
                If bmReportDetail Then salLines.Add("<Underline>")
                Dim sDoctor As String = saShortFName(16)         'Insurance Agent
                ' For this renewal code the agent column heading shows field 2 instead, and
                ' section 3 fills it from samRecord(2).
                Select Case smRenewalCode
                    Case "RWCGROUP20211216"
                        sDoctor = saFName(2)            'Review Person Replaces entry clerk
                End Select
                sLine =
                    pfunTBTAGFormat("Text",
                                    iFillIDIfTBTotal,
                                    iFirstNameIfTBTotal,
                                    imMIfTBTotal,
                                    saFName(4),
                                    sDoctor,
                                    saShortFName(17),
                                    saShortFName(26),
                                    iTermIfTBTotal,
                                    iToGoIfTBTotal,
                                    iNotesHeadingIfTBTotal)
                salLines.Add(sLine)
                ' A graph header row is only built when a first sort field exists. It starts with
                ' "C", then the first field's name.
                If iSubs(1) = 0 Then
                    bSaveGrapher = False
                Else
                    bSaveGrapher = True
                    sGrapher &= "C" & cmChar & saFName(iSubs(1))
                    ' The other sort field names are joined with "\", skipping zero entries. For
                    ' example, with iFirstSTReducer 0, iSubs(2)=5 and iSubs(3)=0, only saFName(5)
                    ' is added after a backslash.
                    For i = 2 + iFirstSTReducer To 5           'first column is already the first sort variable
                        If iSubs(i) <> 0 Then
                            sGrapher &= "\" & saFName(iSubs(i))
                        End If
                    Next i
                    sGrapher &= cmChar & "More Desc"
                    sGrapher &= cmChar & "Count "
                    sGrapher &= cmChar & saFName(4)
                End If

                smPopulateExcelWithColorColumnFormats = "A,D,A,M,A,A,M,N,N,D"

            Case 2, 9

            Case 3


                ' And binds tighter than Or, so the last test reads (sDo(3) <> "0" And iSubs(1) <>
                ' 0) Or iSubs(2) <> 0. The block's only effect is a blank line, because both
                ' Select branches are empty.
                If iaIDCount(4) = 1 AndAlso iaIDCount(10) > 1 AndAlso (sDo(3) <> "0" And iSubs(1) <> 0 Or iSubs(2) <> 0) Then
                    Dim iSub As Integer
                    Dim sWork2 As String = "Start " & saFName(iSubs(1)) & " "
                    iSub = iSubs(1)
                    Select Case iSub
                        Case 3, 8, 12
                        Case 18, 21
                    End Select
                    salLines.Add(" ")
                End If


                '        ' Begin ID ///////////////////////////////////////////////////////////////////////////////////////
                sWork = samRecord(30) & ") " & samRecord(1)
                ' The ID text is field 30, ") " and field 1, followed by field 2 only when it is
                ' not blank.
                If Trim(samRecord(2)) <> "" Then
                    sWork &= " " & samRecord(2)
                End If
                Dim iTermInMonths As String = samRecord(7)
                ' Comparing with Nothing also matches an empty string, so a missing, empty or
                ' single-space term prints as "0". The ToGo value below follows the same rule.
                If iTermInMonths = Nothing Or iTermInMonths = " " Then
                    iTermInMonths = "0"
                End If
                Dim iToGo As String = samRecord(28)
                If iToGo = Nothing Or iToGo = " " Then
                    iToGo = "0"
                End If
                Dim iDoctor As String = samRecord(16)
                If iDoctor = Nothing Then
                    iDoctor = " "
                End If

                Dim sDCName As String = saShortFName(16)         'Insurance Agent
                Select Case smRenewalCode
                    Case "RWCGROUP20211216"
                        iDoctor = samRecord(2)                       'Review Person Replaces entry clerk
                End Select

                Dim sFIType As String = samRecord(17)              'Family Insurance Type New
                If sFIType = Nothing Then
                    sFIType = " "
                End If

                ' The note is fetched before the ID line is formatted. It is printed after the
                ' amount lines and then cleared, so it cannot carry over to the next ID.
                If bDisplayNotes Then
                    smmodIDNotesForOneId = modIDfunNotesGetANote(samRecord(30))
                End If
                'The ID Line
                sLine =
                    pfunTBTAGFormat("$",
                                    sWork,
                                    ShowAnyDate(samRecord(3)),         'no conversion because this is stored not raw but is alphanumeric
                                    modGetSam6(),
                                    " ",        'sex
                                    iDoctor,
                                    sFIType,
                                    " ",
                                    iTermInMonths,
                                    iToGo,
                                    ShowAnyDate(samRecord(12))                         ' revue date for upline reporting
                                    )
                salLines.Add(sLine)
                Dim dFIFVal As Decimal
                ' A second "^^Alt" line is written only when field 18 holds a date. Without a
                ' date, only a nonzero salvage total is printed.
                If Trim(samRecord(18)) <> "" Then              'bypass an unlikely event to have a date but no amount
                    'if we are simply print a date and a dollar amount, then add a subtotal record and print them.
                    Dim sTalt As String = "^^Alt"
                    ' Field 19 is converted implicitly, and a value that cannot convert counts as
                    ' 0.
                    Try
                        dFIFVal = samRecord(19)
                    Catch
                        dFIFVal = 0
                    End Try
                    Dim sAmAmount As String = modFieldRight(dFIFVal, 13)
                    Dim sResult As String = samRecord(20)
                    ' When column 3 of the section total is zero, the amount and result columns
                    ' are printed blank.
                    If daTotals(iSection, 3) = 0 Then
                        sAmAmount = " "
                        sResult = " "
                    End If
                    ' With no salvage total the line has just the date, amount and result.
                    ' Otherwise the "ID Salvage:" label and the right-aligned salvage total fill
                    ' columns 6 and 7.
                    If daTotals(iSection, 2) = 0 Then
                        'this has two columns
                        '          1 2 3 4 5 6 7 8 9
                        '          Dt. Blanks Amount
                        sLine =
                            pfunTBTAGFormat("Text",
                                            sTalt,
                                            ShowAnyDate(samRecord(18)),         'no conversion because this is stored not raw but is alphanumeric
                                            " ",
                                            sAmAmount,
                                            " ",
                                            " ",
                                            " ",
                                            sResult,
                                            " ",
                                            " ")
                        salLines.Add(sLine)
                    Else
                        'this is subtotaled so pass it to 
                        sWork = modFieldRight(daTotals(iSection, 2), 13)
                        sLine =
                            pfunTBTAGFormat("Text",
                                            sTalt,
                                            ShowAnyDate(samRecord(18)),         'no conversion because this is stored not raw but is alphanumeric
                                            " ",
                                            sAmAmount,
                                            " ",
                                            "ID Salvage:",
                                            sWork,
                                            sResult,
                                            " ",
                                            " ")
                        salLines.Add(sLine)
                    End If
                Else
                    If daTotals(iSection, 2) <> 0 Then
                        sWork = modFieldRight(daTotals(iSection, 2), 13)
                        sLine =
                            pfunTBTAGFormat("Text",
                                            " ",
                                            " ",
                                            " ",
                                            " ",
                                            " ",
                                            "ID Salvage:",
                                            sWork,
                                            " ",
                                            " ",
                                            " ")
                        salLines.Add(sLine)               'only total salvage for each ID for now...
                    End If
                End If
                Dim lSam6 As Integer
                Try
                    ' A value from modGetSam6 that cannot convert counts as 0 and is ignored. Only
                    ' 1 to 7 increment daWorker at that index, and only 1 to 3 also add weighted
                    ' dollars.
                    lSam6 = CInt(modGetSam6())
                Catch
                    lSam6 = 0
                End Try
                If lSam6 > 0 And lSam6 < 8 Then
                    daWorker(lSam6) += 1
                    If lSam6 < 4 Then
                        psubAddDollarWeighted()
                    End If
                End If
                If bDisplayNotes Then
                    If Trim(smmodIDNotesForOneId) <> "" Then
                        salLines.AddRange(modIDfunNotesPrintArray(smmodIDNotesForOneId))
                    End If
                    smmodIDNotesForOneId = ""
                End If
                If CBExportReport.Checked Then
                    ' A 10-character value is read as MM/DD/YYYY, so characters 7–10, a hyphen and
                    ' characters 1–2 give YYYY-MM. Any other length clears the export date.
                    If Len(samRecord(23)) = 10 Then
                        sExportCalcDate = samRecord(23).Substring(6, 4) & "-" & samRecord(23).Substring(0, 2)
                    Else
                        sExportCalcDate = ""
                    End If
                End If
                'End ID ///////////////////////////////////////////////////////////////////////////////////////

            Case 4 To 8         'subtotals
                '    ' Begin sub total //////////////////////////////////////////////////////////////////////////////////////////////////////////
                If iSubs(iSubTotal) > 0 Then         'bypass advanced reporting breaks if unwanted. BUT we want the heading because it is used above.
                    ' For short files, a level-6 break whose value is "<BLANK VALUE>" and whose
                    ' count equals alWork.Count, meaning every record has that blank value, prints
                    ' nothing.
                    If bShortFile AndAlso
                       iSection = 6 AndAlso
                       iaIDCount(iSection) = alWork.Count AndAlso
                       UCase(Trim(sTotalBreak(iSubTotal))) = "<BLANK VALUE>" Then
                        'eliminate blank searches for this client.
                    Else
                        iSave = iSubs(iSubTotal)
                        ' Field numbers above imMaxFields refer to report-defined subtotals. For
                        ' example, with imMaxFields 30 a value of 32 reads imMyReportSubtotals(1).
                        ' If that index fails, the raw number is kept.
                        If iSave > imMaxFields Then
                            Try
                                iSave = imMyReportSubtotals(iSave - (imMaxFields + 1))
                            Catch
                            End Try
                        End If
                        ' qfunXApp turns the break value into display text. The graph row holds
                        ' the level, that text, the raw value, the record count and the section's
                        ' column-1 total.
                        Dim sSaveSub As String = qfunXApp(iSave, sTotalBreak(iSubTotal))
                        sXAPPDescription = saFName(iSubs(iSubTotal)) & " " & sSaveSub
                        If sDo(iSection) = "0" Then
                            bSaveGrapher = False
                        Else
                            bSaveGrapher = True
                            sGrapher = iSubTotal & cmChar & sSaveSub & cmChar & sTotalBreak(iSubTotal) & cmChar & Format(iaIDCount(iSection), "#,##0")
                            sGrapher &= cmChar & Format(daTotals(iSection, 1), "#,##0.00")
                        End If
                        Dim sAmDashes As String = Nothing
                        ' The prefix repeats smdiamond once per level. For example, level 2 gives
                        ' two diamonds followed by "Subtotal2:  ".
                        For i = 1 To iSubTotal
                            sAmDashes &= smdiamond
                        Next i
                        sAmDashes &= "Subtotal" & iSubTotal & ":  "
                        ' The totals line is written before the break description line, which is
                        ' also added to MLV under level iSection - 3 (section 4 is level 1).
                        psubTBTAGTotals(sAmDashes)
                        salLines.Add(sXAPPDescription)
                        MLV.Add(CStr(iSection - 3) & cmfullRow & sXAPPDescription)           'header
                    End If
                Else
                    ' An unused break level is turned off in sDo. For section 4 this also blocks
                    ' the grand total graph row.
                    sDo(iSection) = "0"
                End If          'If iSubs(iSubTotal) > 0 Then
                '    ' End subtotals //////////////////////////////////////////////////////////////////////////////////////////////////////////

            Case 10          'GrandTotal
                '    ' Begin Grand Total //////////////////////////////////////////////////////////////////////////////////////////////////////////
                salLines.Add(" ")
                ' The grand total uses the same formatter as subtotals. The end-of-trial lines it
                ' adds afterwards are also copied into MLVText.
                psubTBTAGTotals("GrandTotal:  ")
                Dim iEndOfReport As Integer
                iEndOfReport = salLines.Count
                psubEndOfTrial()
                If salLines.Count > iEndOfReport Then
                    For i = iEndOfReport To salLines.Count - 1
                        MLVText &= CStr(salLines.Item(i)) & smFeed
                    Next i
                End If
                If bColumnsShifted Then
                    salLines.Add(" ")
                    salLines.Add("Note:  Some column totals have shifted position to the left due to size.")
                    salLines.Add(" ")
                End If
                ' The totals graph row depends on sDo(4), the first subtotal level, not on a flag
                ' of its own.
                If sDo(4) = "0" Then
                    bSaveGrapher = False
                Else
                    bSaveGrapher = True
                    sGrapher = "T" & cmChar & "Totals" & cmChar & "Totals" & cmChar & Format(iaIDCount(iSection), "#,##0")
                    sGrapher &= cmChar & Format(daTotals(iSection, 1), "#,##0.00")
                End If

        End Select

        ' The blank check on sGrapher keeps a bSaveGrapher value left over from an earlier call
        ' from adding an empty row in sections that build none.
        If bSaveGrapher AndAlso
                (bmAdditionalReporting And bEOM = False) AndAlso
                iSubs(1) <> 0 AndAlso
                smAPPU.Substring(0, 1) <> "U" AndAlso
                Trim(sGrapher) <> "" Then
            alGraph.Add(sGrapher)
        End If
        ' Clearing the buffer lets the section 1 header start fresh with &=.
        sGrapher = ""

        Exit Sub
    End Sub
    ''' <summary>
    ''' Writes a section's totals line with the record count, a format prefix and a trailing cell
    ''' count. A salvage line follows when the section has salvage.
    ''' </summary>
    Private Sub psubTBTAGTotals(ByVal sDescription As String)
        Dim s6 As String
        Dim sFormatTotals As String

        ' Record count wording: 1 gives "1 record for", and 3 gives "3 records for".
        sDescription &= CStr(iaIDCount(iSection)) & " record"
        If iaIDCount(iSection) <> 1 Then sDescription &= "s"
        sDescription &= " for"
        ' The prefix "2" becomes "3" when the section has salvage, marking the totals line for the
        ' formatter that reads salLines.
        sFormatTotals = "2" & cmBox
        If daTotals(iSection, 2) <> 0 Then            'with salvage
            sFormatTotals = "3" & cmBox
        End If
        s6 = " "
        If iSection = 10 Then
            sDescription &= " Report"
            s6 = " "
        End If
        ' Weighted term and to-go totals are blanked when multiple export records are created,
        ' matching the heading.
        Dim sTermTotal As String = pfunWeightedTerm()
        Dim sToGoTotal As String = pfunWeightedToGo()
        If bCreateMultipleExportRecords Then
            sTermTotal = ""
            sToGoTotal = ""
        End If

        '                      data line to total up the ID lines
        Dim sSave As String = ""
        ' With salvage, the description moves from the totals line to the salvage line below.
        If daTotals(iSection, 2) <> 0 Then            'with salvage
            'this tricks up the find if we scan through MLV
            sSave = sDescription
            sDescription = ""
        End If
        sLine =
            pfunTBTAGFormat("$",
                              sDescription,
                              s6,
                              " ",
                              " ",                  'sex
                              " ",         'doctor  DCode
                              " ",         'Agent   AgeR
                              " ",    'Double In
                              sTermTotal,    'term
                              sToGoTotal,        'togo
                              " ")
        ' The trailing cell count shrinks by three per level: section 4 gives 8, 5 gives 5, 6
        ' gives 2, and 7, 8 and 10 go negative and are held at 0.
        Dim iSections As Integer = 8 - ((iSection - 4) * 3)
        If iSections < 0 Then iSections = 0           'the big ones do not get the last cells.
        salLines.Add(sFormatTotals & sLine & cmBox & iSections)      'state totals
        If daTotals(iSection, 2) <> 0 Then          'with salvage
            'if we are simply print a date and a dollar amount, then add a subtotal record and print them.
            Dim sAmount As String
            sAmount = modFieldRight(daTotals(iSection, 2), 13)
            Dim sResult As String = "Salvage:"
            sLine =
             pfunTBTAGFormat("Text",
                              sSave,
                              " ",         'no conversion because this is stored not raw but is alphanumeric
                              " ",
                              " ",
                              " ",
                              sResult,
                              sAmount,
                              " ",
                              " ",
                              " ")
            salLines.Add(sLine)                 'only total salvage for each ID for now...
        End If
        ' Only the grand total is followed by a blank line.
        If iSection = 10 Then salLines.Add(" ")          'print only blanks when asked
        Exit Sub
    End Sub
#End Region

End Class
