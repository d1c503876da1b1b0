' Builds the printed lines of the journal voucher report and of the allocation audit report, and
' adds allocation records to the working record list. psubJVSYS is called once per report section:
' section 1 writes the heading and resets the journal accumulators, section 3 captures each
' record's GL numbers and upload fields, sections 4 and 5 write one debit or credit posting for
' each subtotal break, and section 10 writes the totals and footers. Every posting row goes
' through pfunJVSYSFormat, which pads the columns and also feeds MLV or MLVColumns depending on
' the current iSection. psubALLOCATE hands the postings collected in almJVArray to
' modfunAllocateAllocate. psubExpandSamRecords runs allocation passes over almRecords for GL
' fields 9 and 10.
Option Strict Off
Option Explicit On

Partial Public Class FormReport
	Inherits MasterForm
	
	
	''' <summary>
	''' Writes footnotes that explain an audit report, and writes nothing at all when
	''' bHistoryReconIsMonthly is set. A non-audit report gets recap or detail notes and then
	''' psubEndOfTrial; an audit report gets a legend for its two compared files.
	''' </summary>
	Private Sub psubR105()
        If bHistoryReconIsMonthly = False Then
            If bAuditReport = False Then
                ' The notes appear only when a recap or recap detail was produced, but
                ' psubEndOfTrial below runs either way.
                If bAuditRecapWasTrue = True Or bAuditRecapDetail = True Then
                    Dim sl As String = ""
                    ' The multi-month notes need more than one month: with iExportCalculateMonths
                    ' = 1, a recap gets no "missing month" text.
                    If bAuditRecapWasTrue = True And iExportCalculateMonths > 1 Then
                        sl = "About this Audit Report:"
                        salLines.Add(sl)
                        sl = "    A ""missing month"" indicates no records existed during the month."
                        salLines.Add(sl)
                        ' The notes about deletions and GL changes are dropped when the recap
                        ' covers records only.
                        If bAuditRecapRecordsOnly = False Then
                            sl = "    Records deleted during the period will distort " & saFName(25) & " and " & saFName(26) & "."
                            salLines.Add(sl)
                            sl = "    Records with general ledger number changes may appear multiple times."
                            salLines.Add(sl)
                            sl = "        " & saFName(4) & ", " & saFName(25) & " and " & saFName(26) & " reflect the record in the latest file."
                            salLines.Add(sl)
                        End If
                    End If
                    If bAuditRecapDetail = True Then
                        sl = "    " & saFName(4) & " is for records in latest file.  If zero, changes occurred during report period and record may be reported twice."
                        salLines.Add(sl)
                    End If
                End If
                psubEndOfTrial()
            Else
                salLines.Add("Report Format: " & sReportFormat & " - Audit Report")
                salLines.Add("Files: " & sAuditFile1 & "(#1)     " & sAuditFile2 & "(#2)")
                salLines.Add("(-#File) and (+#File) indicates whether amounts were subtracted or added to subtotals.")
                salLines.Add("(-Gone) means the record was in File #1 but not in File #2 due to having been deleted OR the use of Filters.")
                ' Only the FXQ sub-application gets the extra reason for "(-Gone)", which refers
                ' to the field named by saFName(21).
                If smAPPSubU = "FXQ" Then
                    salLines.Add("    Or, a date exists in the record's " & saFName(21) & " field.")
                End If
                salLines.Add("(+New) means the record was in File #2 but not in File #1 due to having been added OR the use of Filters.")
                If bmEditUsing = True Or bmEditUsing = True Then
                    salLines.Add("    (-Gone) and (+New) will also appear if ID Record numbers changed between the two file dates.")
                    salLines.Add("         (ID numbers can only change if records are edited in, or imported from a spreadsheet)")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the journal voucher report one section at a time. iAmSection is copied into the
    ''' form-level iSection, which pfunJVSYSFormat reads to pick the amount columns and the MLV
    ''' target, so it must be set before any formatting call.
    ''' </summary>
    Private Sub psubJVSYS(ByVal iAmSection As Integer)
		Dim i As Integer
		Dim s As String
		Dim s2 As String
		Dim SaveTotalBreakGL As String
		Dim s3 As String
		Dim s4 As String
		Dim s5 As String
		Dim sCheck As String
		Dim iSL As Integer
		Dim iVB6_StopFlag As Short
		
		iSection = iAmSection 'journalvouchersystemx is calling
		Select Case iSection
			Case 1
				imRVWidthReportNumber = 4
                psubTitle(2)
				salLines.Add("<Underline>")
				' With bmCheapo the GL Name header is blank, although the column keeps its width.
				If bmCheapo Then
					sLine = pfunJVSYSFormat("Text", "Tx#", "GL Account", "", "Posting Description", "Debit", "Credit")
				Else 
					sLine = pfunJVSYSFormat("Text", "Tx#", "GL Account", "GL Name", "Posting Description", "Debit", "Credit")
				End If
				salLines.Add(sLine)
				' Starting a new journal clears the posting list, the per-posting amount strings
				' and dJournalSwitches, so nothing carries over from an earlier run.
				almJVArray = New System.Collections.ArrayList 'journalvouchersystemx
				smJVLineDebits = "" 'journalvouchersystemx
				smjvlineCredits = "" 'journalvouchersystemx
				almJVLineAmounts = New System.Collections.ArrayList 'journalvouchersystemx
				dJournalSwitches = 0
			Case 2
				'before first record
			Case 9
			Case 3
                i = 25
				If bmAllocate Then
                    ' During allocation each record's nonzero field 24 is appended, with an smdot
                    ' terminator, to both the debit and the credit strings. For example, amounts
                    ' 12 and 7 give "12" & smdot & "7" & smdot. The strings are flushed per
                    ' posting in sections 4 and 5.
                    If CDec(samRecord(24)) <> 0 Then
						smJVLineDebits = smJVLineDebits & samRecord(24) & smdot
						smjvlineCredits = smjvlineCredits & samRecord(24) & smdot
					End If
				End If
				
                'journalvouchersystemx
                sEachRecordGL(0) = samRecord(9)
                ' Keeps the latest record's debit GL (field 9), credit GL (field 10) and a
                ' description of field 30, field 1 and field 2. Sections 4 and 5 use these when
                ' the subtotal break is on field 30.
                sEachRecordGL(1) = samRecord(10)
                sEachRecordGL(2) = samRecord(30) & ") " & samRecord(1) & " " & samRecord(2)

                ' The custom upload format chooses which record fields are stored in
                ' sSaveUploadField for the upload's misc column. An unmatched format leaves the
                ' previous value in place.
                Select Case smSSJournalCustomUploadCreate
                    Case "NORVOTO20220909"
                        sSaveUploadField = samRecord(11)
                    Case "RENVAVEX20211216"
                        sSaveUploadField = samRecord(14) & smdot & samRecord(2) & smdot & samRecord(30)
                        sSaveUploadField = sSaveUploadField & smdot & samRecord(1)
                    Case "ALVONIA2"
                        sSaveUploadField = samRecord(14)
                    Case "QUANTA"
                        sSaveUploadField = Trim(samRecord(13)) & smdot
                        sSaveUploadField = sSaveUploadField & Trim(samRecord(14)) & smdot
                        sSaveUploadField = sSaveUploadField & Trim(samRecord(2)) & smdot
                        sSaveUploadField = sSaveUploadField & Trim(samRecord(17)) & smdot
                        sSaveUploadField = sSaveUploadField & Trim(samRecord(15)) & smdot
                        sCheck = Trim(samRecord(12))
                        If sCheck = "" Then
                            sCheck = "00/00/0000"
                        End If
                        ' Takes characters 0-1 and 8-9 of field 3 and of field 12, so both need at
                        ' least ten characters. A blank field 12 becomes "00/00/0000" and adds
                        ' "0000".
                        sSaveUploadField = sSaveUploadField & samRecord(3).Substring(0, 2) & samRecord(3).Substring(8, 2) & sCheck.Substring(0, 2) & sCheck.Substring(8, 2)
                        sSaveQuantaRemarks = Trim(samRecord(2))
                End Select
            Case 4 To 5
				' Sections 4 (debits) and 5 (credits) run at a subtotal break. A posting is
				' written only when a subtotal field is set and the section total is nonzero. With
				' no subtotal field, the section is switched off through sDo.
				If iSubs(iSubTotal) > 0 Then
                    If daTotals(iSection, 5) <> 0 Then
                        Dim bUndo As Boolean = False
                        Dim iSaveiSubs As Integer = iSubs(iSubTotal)
                        Dim sSaveTotalBreak As String = sTotalBreak(iSubTotal)
                        If iSection = 4 Or iSection = 5 Then
                            ' When the subtotal is per record (field 30), the break is switched
                            ' for the moment to the record's own GL field and value, so the
                            ' posting hits that account. DEQ swaps fields 9 and 10. bUndo restores
                            ' the original values after the posting.
                            If iSubs(iSubTotal) = 30 Then
                                bUndo = True
                                If iSection = 4 Then 'debits
                                    If smAPPSubU = "DEQ" Then 'DEQ wants debits & credits reversed
                                        iSubs(iSubTotal) = 10
                                        sTotalBreak(iSubTotal) = sEachRecordGL(1)
                                    Else
                                        iSubs(iSubTotal) = 9
                                        sTotalBreak(iSubTotal) = sEachRecordGL(0)
                                    End If
                                ElseIf iSection = 5 Then 'credits
                                    If smAPPSubU = "DEQ" Then
                                        iSubs(iSubTotal) = 9
                                        sTotalBreak(iSubTotal) = sEachRecordGL(0)
                                    Else
                                        iSubs(iSubTotal) = 10
                                        sTotalBreak(iSubTotal) = sEachRecordGL(1)
                                    End If
                                End If
                            End If
                        End If
                        ' daWorker(1) counts the postings and is printed as the Tx# column.
                        daWorker(1) = daWorker(1) + 1
                        'this routine handles the GL number change
                        SaveTotalBreakGL = sTotalBreak(iSubTotal)
                        ' qfunXApp returns the GL value, possibly followed by a name. The name is
                        ' whatever follows the GL's length, trimmed. For example, "5000" giving
                        ' "5000  Rent" yields "Rent". When nothing follows, a single space is used
                        ' so the column is not empty.
                        s = qfunXApp(iSubs(iSubTotal), SaveTotalBreakGL)
                        i = Len(SaveTotalBreakGL)
                        If Len(SaveTotalBreakGL) = Len(s) Then
                            s = Space(1)
                        Else
                            iSL = Len(SaveTotalBreakGL)
                            If iSL > 0 Then
                                s = Trim(s.Substring(iSL))
                                If s = vbNullString Then
                                    s = Space(1)
                                End If
                            End If
                        End If
                        'Is it debit or credit? 
                        psubDebitOrCredit()
                        ' The section total is replaced by dmJournalAmount because pfunJVSYSFormat
                        ' prints daTotals(iSection, 5) in the column chosen by smJournalDorC.
                        daTotals(iSection, 5) = dmJournalAmount
                        ' The default posting description is the company field followed by the
                        ' journal description. The custom formats below may replace it.
                        s2 = ModCustomer.samCompanies(0, 2) & " " & smJournalDescription
                        s5 = sTotalBreak(0) & "  " & sTotalBreak(1) & " " & sTotalBreak(2) & " " & sTotalBreak(3)
                        ' Each upload format fills smJournalMisc: debit lines usually carry
                        ' sSaveUploadField, and credit lines carry offset text or nothing.
                        Select Case UCase(smSSJournalCustomUploadCreate)
                            Case "NORVOTO20220909"
                                If iSection = 4 Then
                                    smJournalMisc = sSaveUploadField
                                ElseIf iSection = 5 Then
                                    smJournalMisc = ""
                                End If
                            Case "RENVAVEX20211216"
                                smJournalMisc = ""
                                If iSection = 4 Then
                                    smJournalMisc = sSaveUploadField
                                ElseIf iSection = 5 Then
                                    smJournalMisc = smdot & smdot & "Credit Offset" & smdot
                                End If
                            Case "QUANTA"
                                smJournalMisc = ""
                                If iSection = 4 Or iSection = 5 Then
                                    If iSection = 4 Then
                                    smJournalMisc = sSaveUploadField
                                    End If
                                    If iSection = 5 Then
                                        smJournalMisc = smdot & smdot & Trim(sSaveQuantaRemarks) & smdot & smdot & smdot
                                    End If
                                End If
                            Case "GP1"
                                smJournalMisc = Trim(sTotalBreak(3))
                                ' The description becomes the month name from amCF(1), then the
                                ' name part of the level-2 subtotal (its GL text removed), then
                                ' "Amortization".
                                s2 = modFunGetAlphaFullMonth(amCF(1)) '2021 10 05
                                'debit
                                s2 = s2 & " " & Trim(qfunXApp(iSubs(2), sTotalBreak(2)).Replace(sTotalBreak(2), "")) & " Amortization" '2021 11 08
                            Case "GP2"
                                smJournalMisc = Trim(sTotalBreak(3))
                                ' debit
                                Dim iMonthForMM As Integer = CInt(amCF(1).Substring(0, 2)) '2021 10 05
                                s2 = "P" & iMonthForMM & "Amort-"
                                s2 = s2 & Trim(qfunXApp(iSubs(2), sTotalBreak(2)).Replace(sTotalBreak(2), "")) '2021 11 08
                            Case "ALVONIA"
                                'GL ACCOUNT FOR DR IS THE EMPLOYEE
                                Select Case iSection
                                    Case 4 'debits
                                        smJournalMisc = Trim(sTotalBreak(2))
                                    Case 5 'credits
                                        ' ALVONIA credit postings are marked in both the misc
                                        ' column and the GL text for removal after allocation.
                                        smJournalMisc = "DELETE ME"
                                        SaveTotalBreakGL = SaveTotalBreakGL & " (to be deleted following Allocation)"
                                End Select
                            Case "ALVONIA2" '2022-02-11
                                smJournalDescription = sSaveUploadField
                                Dim MyPostingDescriptionField As String = samRecord(1)
                                s2 = smJournalDescription
                        End Select
                        ' Per-record postings (bUndo) show the record's own description from
                        ' sEachRecordGL(2).
                        If bUndo = True Then
                            ' Per-record lines show the record's own description, except for the
                            ' ALVONIA uploads, which already use the upload field.
                            sCheck = smSSJournalCustomUploadCreate
                            If sCheck = "ALVONIA" Or sCheck = "ALVONIA2" Then
                                'Posting Description referred to sSaveUploadField / smJournalDescription 2022 02 03
                            Else
                                s2 = sEachRecordGL(2)
                            End If
                        End If
                        ' The amounts are not passed here: "$" tells pfunJVSYSFormat to take them
                        ' from the section total, with smJournalDorC choosing debit or credit.
                        sLine = pfunJVSYSFormat("$", daWorker(1), SaveTotalBreakGL, s, s2 & "", smJournalDorC, " ")
                        salLines.Add(sLine)
                        ' When a fourth subtotal level exists, its break value is appended to the
                        ' stored description, except for GP1 and GP2, which already put it in the
                        ' misc column. "<BLANK VALUE>" is stored as empty.
                        If iSubs(3) = 0 Then
                        Else
                            sCheck = UCase(smSSJournalCustomUploadCreate)
                            If sCheck <> "GP1" And sCheck <> "GP2" Then
                                s3 = sTotalBreak(3)
                                If UCase(s3) = "<BLANK VALUE>" Then
                                    s3 = ""
                                End If
                                s2 = s2 & smdot & s3
                            End If
                        End If
                        almJVArray.Add(modfunAllocatePackJVArray(pfunGetGLNameNegative(), s, s2, smJournalDorC, dmJournalAmount, smJournalMisc))
                        ' While bmAllocate is on, each posting also stores its record-amount
                        ' string and then restarts it. This keeps almJVLineAmounts(n) paired with
                        ' almJVArray(n).
                        If bmAllocate = True Then
                            If iSection = 4 Then
                                almJVLineAmounts.Add(smJVLineDebits)
                                smJVLineDebits = ""
                            Else
                                almJVLineAmounts.Add(smjvlineCredits)
                                smjvlineCredits = ""
                            End If
                        End If
                        If bUndo = True Then
                            iSubs(iSubTotal) = iSaveiSubs
                            sTotalBreak(iSubTotal) = sSaveTotalBreak
                        End If
                    End If
                Else
                    sDo(iSection) = "0"
                End If
            Case 10
                'report end
                iSL = salLines.Count
                If daWorker(1) > 0 Then
                    salLines.Add(Space(1))
                    sLine = pfunJVSYSFormat("$", Space(1), Space(1), Space(1), "Journal Totals:", Space(1), Space(1))
                    salLines.Add(sLine)
                    ' The short-file demo note goes both to the printed lines and to MLV, with two
                    ' cmChar marks so it starts in the third column.
                    If bShortFile Then
                        s2 = "Journal Voucher and Upload"
                        salLines.Add(s2)
                        MLV.Add(CStr(cmChar) & cmChar & "Demo note:")
                        MLV.Add(CStr(cmChar) & cmChar & s2)
                        s2 = "Postings can consist of Trial"
                        salLines.Add(s2)
                        MLV.Add(CStr(cmChar) & cmChar & s2)
                        s2 = "Balance Subtotals or single"
                        salLines.Add(s2)
                        MLV.Add(CStr(cmChar) & cmChar & s2)
                        s2 = "Postings for each record along"
                        salLines.Add(s2)
                        MLV.Add(CStr(cmChar) & cmChar & s2)
                        s2 = "with each record's Description."
                        salLines.Add(s2)
                        MLV.Add(CStr(cmChar) & cmChar & s2)
                    End If
                    ' iSL is moved past the totals and demo note, so only the lines after this
                    ' point are copied into MLVText.
                    iSL = salLines.Count
                    salLines.Add(Space(1))
                    psubJournalNegativeThisPeriod()
                    qsubFullFileName(samCompanies(0, 17))
                    If bEOM = True And bmUpload = True Then
                        salLines.Add("General Ledger posting records are in Upload File:")
                        salLines.Add(sqFullFileName)
                    End If
                    ' One Excel column format for each of the six report columns.
                    smPopulateExcelWithColorColumnFormats = "A,GL,A,A,M,M"
                Else
                    salLines.Add("Nothing for Journal Voucher")
                End If
                psubOmitSearchFields(bEOM)
                salLines.Add(Space(1))
                psubReportFormat()
                psubAllocationTrail()
                Dim v As Integer
                ' Copies the trailing report lines into MLVText, each ended by smFeed.
                If salLines.Count > iSL Then
                    For v = iSL To salLines.Count - 1
                        MLVText = MLVText & CStr(salLines(v)) & smFeed
                    Next
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Returns one report row as alternating alignment codes and padded text, separated by LB. The
    ''' GL name is cut or padded to 31 characters and the description padded to 35. As a side
    ''' effect, the row is also written to MLVColumns (section 1) or MLV (other sections except 3).
    ''' </summary>
    Private Function pfunJVSYSFormat(ByVal iFormat As String, ByVal sTx As String, ByVal sGLAccount As String, ByVal sGLName As String,
     ByVal sDescription As String, ByVal sDebit As String, ByVal sCredit As String) As String
        Dim sGL3 As String
        Dim sMain As String
        Const iTxMargin = 5
        Const id As Integer = 2
        Const iGLNumberMargin As Integer = 20
        Const iGLNameMargin As Integer = 31
        Const iDescriptionMargin As Integer = 35
        sTx = modFormatLeft(sTx, iTxMargin)
        sGLAccount = modFormatLeft(sGLAccount, iGLNumberMargin)
        If Len(sGLName) > iGLNameMargin Then
            sGLName = sGLName.Substring(0, iGLNameMargin)
        Else
            sGLName = modFormatLeft(sGLName, iGLNameMargin)
        End If
        sDescription = modFormatLeft(sDescription, iDescriptionMargin)
        ' Heading rows keep their text right-aligned in 14 characters. For amount rows, sections 4
        ' and 5 put the section total under debit when sDebit is "D" or under credit when it is
        ' "C". Other sections, such as the totals row, print daWorker(2) and daWorker(3).
        If iFormat <> "$" Then
            sDebit = modFormatRight(sDebit, 14)
            sCredit = modFormatRight(sCredit, 14)
        Else
            If iSection = 4 Or iSection = 5 Then
                If sDebit = "D" Then
                    sDebit = modFieldRight(daTotals(iSection, 5), 14)
                    sCredit = modFormatRight(Space(1), 14)
                ElseIf sDebit = "C" Then
                    sCredit = modFieldRight(daTotals(iSection, 5), 14)
                    sDebit = modFormatRight(Space(1), 14)
                End If
            Else
                sDebit = modFieldRight(daWorker(2), 14)
                sCredit = modFieldRight(daWorker(3), 14)
            End If
        End If
        ' Reversing the journal swaps the columns only on amount rows, so the headings stay
        ' "Debit", "Credit".
        If bmReverseJournal = True And iFormat = "$" Then
            Dim sTemp As String = sDebit
            sDebit = sCredit
            sCredit = sTemp
        End If
        Dim sTempGL As String = sGLAccount
        ' A GL account of 26 characters or more is merged with its name into one 53-wide column,
        ' and the name column shrinks to an empty L2 cell.
        If Len(sGLAccount) < 26 Then
            pfunJVSYSFormat = "L9" & LB & sTx & Space(1) & LB & "L25" & LB & sTempGL & Space(1) & LB & "L30" & LB & sGLName & Space(1) & LB & "L30" & LB & sDescription & Space(1) & LB & "R18" & LB & sDebit & LB & "R18" & LB & sCredit
        Else
            sTempGL = sGLAccount & Space(1) & sGLName
            sGLName = vbNullString
            pfunJVSYSFormat = "L9" & LB & sTx & Space(1) & LB & "L53" & LB & sTempGL & Space(1) & LB & "L2" & LB & sGLName & LB & "L30" & LB & sDescription & Space(1) & LB & "R18" & LB & sDebit & LB & "R18" & LB & sCredit
        End If
        ' The heading row defines the MLV column layout. Section 3 adds nothing to MLV, and every
        ' other section adds the row split by cmChar.
        If iSection = 1 Then
            MLVColumns.Add("L6" & LB & sTx & LB & "L18" & LB & sTempGL & LB & "L23" & LB & sGLName & LB & "L25" & LB & sDescription & LB & "R13" & LB & sDebit & LB & "R13" & LB & sCredit)
        Else
            If iSection = 10 Then
                sGL3 = CStr(cmfullRow) & sTx
            End If
            If iSection <> 3 Then
                MLV.Add(sTx & cmChar & sTempGL & cmChar & sGLName & cmChar & sDescription & cmChar & sDebit & cmChar & sCredit)
            End If
        End If
    End Function
    Private Sub psubJournalNegativeThisPeriod()
        Const iJournalNegativeSwitch As Integer = 16
        Const iJournalNegativeForCashBasis As Integer = 2
        Const iJournalNegativeForAccrualBasis As Integer = 8
        If dJournalSwitches > 0 Then 'Journal is negative
        End If
    End Sub

    ''' <summary>
    ''' Builds and prints the allocation audit page. The title and a legend go into salPage, and
    ''' imTitleLines records how many lines the header takes. The cost centers are loaded, and the
    ''' collected postings are replaced by modfunAllocateAllocate's result. The format and trail
    ''' lines are added, and the page is printed only when an allocation occurred.
    ''' </summary>
    Private Sub psubALLOCATE()
        salPage = New System.Collections.ArrayList
        salLines = New System.Collections.ArrayList
        smReportTitle = "Allocation Report"
        If bEOM Then
            smReportTitle = "Monthly Posting - Allocation Report"
        End If
        sShortReportName = "Audit trail for allocated Journal records"
        psubTitle(0)
        Dim i As Integer
        For i = 0 To salLines.Count - 1
            salPage.Add(salLines(i))
        Next i
        salPage.Add("    Tx#=Journal Voucher Transaction Numbers.  In=the first Journal.  Out=the second Journal, after Allocations.")
        imTitleLines = salPage.Count
        sReportError = ModFunGetCostCentersToUse(sHistoryMethodsFileName, sHistoryCostCenterFileName)
        If imError > 0 Then
        Else
            sReportError = ""
            ' The line-amount strings matched the postings sent in, so they are cleared once the
            ' postings are replaced.
            almJVArray = modfunAllocateAllocate(almJVArray, True, True) 'Sends allocation report; returns GL records
            almJVLineAmounts = New System.Collections.ArrayList
            smJVLineDebits = ""
            smjvlineCredits = ""
            ' On an allocation error, the first element of the returned list is used as the error
            ' text.
            If imError > 0 Then
                If almJVArray.Count > 0 Then
                    sReportError = almJVArray(0)
                    'always 1 element
                End If
            Else
                sReportError = ""
            End If
        End If
        ' Nothing more is added when an error occurred or the progress bar was cancelled.
        If imError > 0 Or bmCancelPBar Then
        Else
            salLines = New System.Collections.ArrayList
            sReportFormat = "ALLOCATE"
            psubReportFormat()
            psubAllocationTrail()
            For i = 0 To salLines.Count - 1
                salPage.Add(salLines(i))
            Next i
            salLines = New System.Collections.ArrayList
            ' When no allocation occurred, salPage is discarded so that an empty report is not
            ' printed.
            If bmDidAnyAllocationsOccur = True Then
                smPopulateExcelWithColorColumnFormats = "AAAAAN"
                psubPrintit()
                smPopulateExcelWithColorColumnFormats = ""
            Else
                salPage = New System.Collections.ArrayList
            End If
        End If
    End Sub
    ''' <summary>
    ''' Adds allocation records for GL fields 9 and 10 when the pending choice is B, D or C. The
    ''' choice is read and reset to "N", so a second call does nothing unless it is set again.
    ''' </summary>
    Private Sub psubExpandSamRecords()
        bmDidAnyAllocationsOccur = False
        iExpandedRecords = 0
        Dim s As String = sWhichGLtoAllocateAndExpand
        sWhichGLtoAllocateAndExpand = "N"
        Select Case UCase(s)
            Case "B", "D", "C"
                'Part I Export the existing records
                If bCreateMultipleExportRecords = True Then
                    almRecords = New System.Collections.ArrayList
                    almRecords.AddRange(alWork)
                End If
                If almRecords.Count < 1 Then
                ElseIf bmAllocate = False Then
                Else
                    'Part II Create allocation records
                    ModFunGetCostCentersToUse(sHistoryMethodsFileName, sHistoryCostCenterFileName)
                    If imError > 0 Then
                    Else
                        Dim iLastRecord As Integer
                        Dim iPass As Integer
                        sReportError = ""
                        iLastRecord = almRecords.Count
                        'Part III Loop through the new credit records until no more allocation records
                        iPass = 1
                        modsubAllocateSamRecords(9, iPass, bCreateMultipleExportRecords)
                        iPass = iPass + 1
                        If bmDidAnyAllocationsOccur = True Then
                            bWasFileExpanded = True
                        End If
                        modsubAllocateSamRecords(10, iPass, bCreateMultipleExportRecords)
                        If bmDidAnyAllocationsOccur = True Then
                            bWasFileExpanded = True
                            ' The extended list either replaces alWork with a new iWorkCount, or
                            ' is left in place with only the added count recorded. For example, 40
                            ' records growing to 46 gives iExpandedRecords = 6.
                            If bCreateMultipleExportRecords = True Then
                                alWork = New System.Collections.ArrayList
                                alWork.AddRange(almRecords)
                                almRecords = New System.Collections.ArrayList
                                iWorkCount = alWork.Count
                            Else
                                iExpandedRecords = almRecords.Count - iLastRecord
                            End If
                        End If
                    End If
                End If
        End Select
    End Sub
End Class
