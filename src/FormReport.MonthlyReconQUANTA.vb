' Builds a monthly reconciliation report in list-view rows, one call per report section, using the
' value of iAmSection. Section 1 chooses the layout, and the body below runs only in the new
' layout. In that layout, section 1 (or a reformat) builds the column header and resets the shared
' lists. Section 3 places each detail row's three amounts into the three-column slot of its month
' in dMonthlyRecon, and compares the row with the previous row of the same ID held in sHRC.
' Sections 4 to 9 emit subtotal rows. Section 10 emits the report total, followed by the collected
' error and field-change notes. Section 1 must run before 3 to 10, because it sizes dMonthlyRecon
' and sHRC and seeds the lists that later sections add to.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports PdfSharp.Drawing

Imports System.Data.Common

Partial Public Class FormReport
    Inherits MasterForm

    ''' <summary>
    ''' ID (record field 30) of the row currently held in sHRC; when the next row has a different
    ''' ID, the change comparison is restarted instead of reporting differences between two
    ''' unrelated records.
    ''' </summary>
    Private smHRCRecordID As String = ""

#Region "QUANTA REPORTS"

    Private Sub psubMonthlyReconQUANTA(iAmSection As Integer)
        ' Reset on every call, whatever the section, before the section-1 flags are set.
        imSameColumnWidthCount = 0
        ' The new layout is chosen only in section 1, and only when the report is not exported, is
        ' not an audit report and does not create multiple rows; later sections reuse the flag as
        ' it stands.
        If iAmSection = 1 Then
            bmGraphDidNegativeAmountsExist = False
            imSameColumnWidthCount = 0
            bNewTBAddExtraLine = False
            bUseNewTBFormat = False
            If Not CBExportReport.Checked Then
                If Not bAuditReport Then
                    If Not bCreateMultipleRows Then
                        bUseNewTBFormat = True
                    End If
                End If
            End If
        End If
        ' Runs for every section in either layout; everything after it depends on bUseNewTBFormat,
        ' so in the old layout this method adds nothing more.
        psubTBPPQOLD(iAmSection)
        If bUseNewTBFormat Then

            iSection = iAmSection
            Dim i, j As Integer
            Dim sChar As String
            bSaveGrapher = False
            Dim alHead As New ArrayList
            Dim modDateR As String

            ' Header work happens on the first section and again whenever a reformat is requested,
            ' but the month grid is sized only in section 1, so a reformat keeps the amounts
            ' already accumulated.
            If iSection = 1 Or RDReformat Then
                iFirstSTReducer = 0
                If iSection = 1 Then
                    ' Rows 0 to 10 by columns 0 to months*3: each month owns three consecutive
                    ' columns starting at (month-1)*3+1, as computed for iCol in section 3.
                    ReDim dMonthlyRecon(10, iExportCalculateMonths * 3)
                End If
                iTriggerGraph = 0
                ' For matrix output the first one or two subtotal levels (two when subtotal slot 2
                ' is field 30, otherwise one) are treated as reduced levels: sections 4 to 9 give
                ' them no label and leave them out of the graph count.
                If bIsOutputMatrix Then
                    iFirstSTReducer = 2
                    If iSubs(2) <> 30 Then
                        iFirstSTReducer = 1
                    End If
                End If
                imRVWidthReportNumber = 34
                ' Seven fixed leading column specs; the loop below then adds the month columns.
                With alHead
                    .Add("L30")
                    .Add("L5")
                    .Add("R2")
                    .Add("L12")
                    .Add("L30")
                    .Add("R09")
                    .Add("R13")
                End With
                imGraphMultipleMonths = 0
                ' The date is stepped back by one before the loop, which steps it forward once per
                ' pass, so the first pass lands on the start date in amCF(2).
                Dim dCurrentRBucketDate As Date = modGetDate(amCF(2), True)
                dCurrentRBucketDate = modAddTime(dCurrentRBucketDate, -1, 1)
                modDateR = ChangeDateToMDY(dCurrentRBucketDate)
                For i = 1 To iExportCalculateMonths
                    dCurrentRBucketDate = modAddTime(dCurrentRBucketDate, 1, 1)
                    modDateR = ChangeDateToMDY(dCurrentRBucketDate)
                    ' Each month gets three columns; March, June, September and December get three
                    ' more, and December a further three; the final month always gets both extra
                    ' groups. Example: four months Nov, Dec, Jan, Feb give 3+9+3+9 = 24 month
                    ' columns, 31 in all.
                    With alHead
                        .Add("R13")
                        .Add("R13")
                        .Add("R13")
                        Dim bAddQuarter As Boolean = False
                        Dim bAddYear As Boolean = False
                        Dim sAlphaMonth As String = modFunGetAlphaMonth(modDateR)
                        If sAlphaMonth = "Mar" OrElse sAlphaMonth = "Jun" OrElse sAlphaMonth = "Sep" OrElse sAlphaMonth = "Dec" Then
                            bAddQuarter = True
                            If sAlphaMonth = "Dec" Then
                                bAddYear = True
                            End If
                        End If
                        If i = iExportCalculateMonths Then
                            bAddQuarter = True
                            bAddYear = True
                        End If
                        If bAddQuarter Then
                            .Add("R13")
                            .Add("R13")
                            .Add("R13")
                        End If
                        If bAddYear Then
                            .Add("R13")
                            .Add("R13")
                            .Add("R13")
                        End If
                    End With
                Next

                ' The header is created with mode "I"; alHead is then replaced so the section code
                ' below starts from an empty row list.
                smFormReportViewSortStuff = ""
                psubmodListViewCreateICorD(alHead, "I")
                alHead = New ArrayList

            End If
            Select Case iSection
                Case 1
                    bDuplicateID = False
                    ' The duplicate list is seeded with one placeholder entry and later extended
                    ' with each section-5 subtotal break value; section 3 looks up each record's
                    ' field 30 in it.
                    alHistoryReconDuplicateRecords = New ArrayList()
                    alHistoryReconDuplicateRecords.Add("JUNK")

                    ' Resizing empties every held field; an empty field 3 makes the first
                    ' section-3 row seed the comparison.
                    ReDim sHRC(20)
                    sAlvoniaAllIntercompanyNames = New ArrayList()
                    ' Each note list starts with its heading line, so section 10 prints a list
                    ' only when its Count is above 1, that is, when at least one real entry was
                    ' added.
                    sAlvoniaAllIntercompanyNames.Add("CHANGES to field values during report period which might impact " + modAmoType + ":")
                    sAlvoniaIntercompanyReruns = New ArrayList()
                    sAlvoniaIntercompanyReruns = New ArrayList()
                    bHistoryReconRecordAlreadyHasNewAmount = False
                    bHistoryReconRecordAlreadyHasBeginDateTest = False
                    alFASBErrors = New ArrayList()
                    alFASBErrors.Add("Possible errors:")

                    smReportViewBigTitle = tboxReportName.Text
                    bmOkayToEditAReportRecord = False

                    ' Receives the section number and the freshly emptied alHead for the section-1
                    ' header rows.
                    psubHeadersAuditReconColumnsQUANTA(iSection, alHead)
                Case 2
                Case 3
                    bSaveGrapher = False
                    ' A pending blank separator line is written once, before the next detail row,
                    ' and the flag is then cleared.
                    If bNewTBAddExtraLine Then
                        MLV.Add(" ")
                        bNewTBAddExtraLine = False
                    End If

                    psubFillIDColumnDataAuditReconQUANTA()
                    ' Field 1 is saved here because sIDColumn(1) can be rewritten below with a
                    ' duplicate marker, while the begin-date message later needs the name as it
                    ' was.
                    sSaveIDName = samRecord(1)

                    ' Dates are read as month in characters 0-1 and year in characters 6-9. The
                    ' offset is the month distance from amCF(2), plus 1. Example: row "03/15/2024"
                    ' and start "01/01/2024" give (24*12+3) - (24*12+1) + 1 = 3. Then iCol =
                    ' (3-1)*3 + 1 = 7, so this row fills dMonthlyRecon(4, 7 to 9).
                    iMatrixCounter = (CInt(samRecord(23).Substring(6, 4)) - 2000) * 12 + CInt(samRecord(23).Substring(0, 2))
                    iMatrixCounter -= (CInt(amCF(2).Substring(6, 4)) - 2000) * 12 + CInt(amCF(2).Substring(0, 2))
                    iMatrixCounter += 1
                    Dim dCurrentRBucketDate As Date = modGetDate(amCF(2), True)
                    dCurrentRBucketDate = modAddTime(dCurrentRBucketDate, iMatrixCounter - 1, 1)
                    modDateR = ChangeDateToString(dCurrentRBucketDate, True)
                    Dim sHeaderMonthYear As String = modfunMonthYearDate(modDateR)
                    Dim iCol As Integer = (iMatrixCounter - 1) * 3 + 1
                    Dim db0Amount As Double = samRecord(4)
                    Dim db1Amount As Double = samRecord(24)
                    Dim db2Amount As Double = samRecord(26)

                    Dim bSaveAmount As Boolean = False
                    Dim sExtraRecordComment As String = ""
                    ' A Begin Date (field 3) whose month is after this row's bucket month zeroes
                    ' the row's amounts and the daTotals column-4 totals. The warning is logged
                    ' only once per ID, because the ID is then recorded in
                    ' sAlvoniaIntercompanyReruns.
                    If modDateYYMM(samRecord(3)) > modDateYYMM(ChangeDateToString(dCurrentRBucketDate, True)) Then
                        db0Amount = 0
                        db1Amount = 0
                        db2Amount = 0
                        For j = 3 To 10
                            daTotals(j, 4) = 0
                        Next
                        If sAlvoniaIntercompanyReruns.IndexOf(samRecord(30)) < 0 Then
                            sExtraRecordComment = "     This record has a Begin Date later than the month it was set up, which should typically never occur because the record hadn't been funded yet."
                            sAlvoniaAllIntercompanyNames.Add("ID: " + samRecord(30) + "  " + sIDColumn(1) + "    " + saFName(3) + ": " + ShowAnyDate(samRecord(3)))
                            sAlvoniaAllIntercompanyNames.Add(sExtraRecordComment)
                            If bSwitchedToMaster Then sAlvoniaAllIntercompanyNames.Add("     Set Begin Date to current month and use Alternate Begin Date to start amortization in a following month.")
                            sAlvoniaIntercompanyReruns.Add(samRecord(30))
                        End If
                    End If
                    Dim iField As Integer
                    ' An empty field 3 means no previous row is held yet. The first row, and the
                    ' first row of each other ID, only seeds sHRC and reports no changes.
                    If sHRC(3) = "" OrElse smHRCRecordID <> samRecord(30) Then
                        smHRCRecordID = samRecord(30)
                        For iField = 1 To UBound(sHRC)
                            sHRC(iField) = samRecord(iField)
                        Next
                    Else
                        sExtraRecordComment = ""
                        ' Fields 3, 8, 12 and 18 are compared by year-month only, so a day change
                        ' alone is not reported; an empty value is shown as "Nothing". Field 5 is
                        ' compared only for FXQ. Every field is copied into sHRC afterwards, so
                        ' the next row is compared with this one.
                        For iField = 0 To UBound(sHRC)
                            Select Case iField
                                Case 3, 8, 12, 18
                                    If modDateYYMM(sHRC(iField)) <> modDateYYMM(samRecord(iField)) Then
                                        Dim sLastDate As String, sNewDate As String
                                        sLastDate = ShowAnyDate(sHRC(iField))
                                        If sHRC(iField) = "" Then sLastDate = "Nothing"
                                        sNewDate = ShowAnyDate(samRecord(iField))
                                        If samRecord(iField) = "" Then sNewDate = "Nothing"
                                        sExtraRecordComment += saFName(iField) + " changed from " + sLastDate + " to " + sNewDate + ".   "
                                    End If
                                Case 4
                                    If sHRC(iField) <> samRecord(iField) Then
                                        sExtraRecordComment += saFName(iField) + " changed from " + sHRC(iField) + " to " + samRecord(iField) + ".   "
                                    End If
                                Case 5
                                    If smAPPU = "FXQ" Then
                                        If sHRC(iField) <> samRecord(iField) Then
                                            sExtraRecordComment += saFName(iField) + " changed from " + sHRC(iField) + " to " + samRecord(iField) + ".   "
                                        End If
                                    End If
                                Case 6, 7, 9, 10, 11
                                    If sHRC(iField) <> samRecord(iField) Then
                                        sExtraRecordComment += saFName(iField) + " changed from " + sHRC(iField) + " to " + samRecord(iField) + ".   "
                                    End If
                                Case 19, 20
                                    If sHRC(iField) <> samRecord(iField) Then
                                        sExtraRecordComment += saFName(iField) + " changed from " + sHRC(iField) + " to " + samRecord(iField) + ".   "
                                    End If
                            End Select
                            sHRC(iField) = samRecord(iField)
                        Next
                        ' One heading line and one detail line are added per changed row, naming
                        ' the month from the row's bucket date.
                        If sExtraRecordComment <> "" Then
                            sAlvoniaAllIntercompanyNames.Add("ID: " + samRecord(30) + "  " + sIDColumn(1) + " was changed in " + sHeaderMonthYear)
                            sAlvoniaAllIntercompanyNames.Add("     " + sExtraRecordComment)
                        End If
                    End If

                    Dim dCalculatedLastMonthAmount As Double = 0
                    ' Field 6 chooses the path. For "A5" the ending columns are stored, and the
                    ' New column only when the Begin month equals the row month; no adjustment is
                    ' ever added for "A5".
                    Select Case samRecord(6)
                        Case "A5"
                            dMonthlyRecon(4, iCol + 1) = db1Amount
                            dMonthlyRecon(4, iCol + 2) = db2Amount
                            If modDateYYMM(samRecord(3)) = modDateYYMM(samRecord(23)) Then
                                dMonthlyRecon(4, iCol) = db0Amount
                            End If

                            bSaveAmount = False
                        Case Else
                            ' For a row in the first report month, the prior amount comes from
                            ' dAuditReconTotals row 2 column 1, which is also added to rows 3 to
                            ' 7. For later months it is column iCol-1, which is the third column
                            ' (ending value) of the previous month's slot.
                            If modDateYYMM(samRecord(23)) = modDateYYMM(amCF(2)) Then
                                'this is most recent tbpp record or first month tbpp record
                                dCalculatedLastMonthAmount = CDbl(dAuditReconTotals(iSection - 1, 1))

                                Dim iii As Integer
                                For iii = 3 To 7
                                    dAuditReconTotals(iii, 1) += dAuditReconTotals(iSection - 1, 1)
                                Next
                                bSaveAmount = True
                            Else
                                dCalculatedLastMonthAmount = dMonthlyRecon(4, iCol - 1)
                                bSaveAmount = True
                            End If
                            ' The Begin month equals the row month, so the record is new in this
                            ' month: its amount goes straight into the New column and no
                            ' carry-forward adjustment is made.
                            If modDateYYMM(samRecord(3)) = modDateYYMM(samRecord(23)) Then 'new columnn
                                dCalculatedLastMonthAmount = 0
                                dMonthlyRecon(4, iCol) = db0Amount
                                bHistoryReconRecordAlreadyHasNewAmount = True
                                bSaveAmount = False
                            End If
                            Dim ii As Integer
                            Try

                                ' A record whose field 30 is found in the duplicate list has its
                                ' daTotals column-1 totals zeroed and its label prefixed. The
                                ' detailed error text is written only while bDuplicateID is still
                                ' False, and that flag is cleared only in section 1, so only the
                                ' first duplicate of a run is described.
                                If alHistoryReconDuplicateRecords.IndexOf(samRecord(30)) >= 0 Then

                                    For ii = 3 To 10
                                        daTotals(ii, 1) = 0

                                    Next
                                    sExtraRecordComment = "[Duplicate record] " + sIDColumn(1)
                                    sIDColumn(1) = sExtraRecordComment
                                    If Not bDuplicateID Then
                                        alFASBErrors.Add(sExtraRecordComment + " ID=" + samRecord(30) +
                                                         "  (to isolate this record, run the report again with Field Filter ""30 ID Number"" set to " + samRecord(30) + ")")
                                        alFASBErrors.Add("     A subtotal value for this record changed in " + sHeaderMonthYear + " from what it had been.  The record is appearing more than once in a different subtotal value.")
                                        Dim jj As Integer
                                        Dim sSubTotals As String = "     Duplication occurred in subtotal field(s): "
                                        For jj = 3 To 6
                                            If iSubs(jj) <> 0 Then sSubTotals += saFName(iSubs(jj)) + ": " + sTotalBreak(jj) + "      "
                                        Next
                                        alFASBErrors.Add(sSubTotals)
                                        alFASBErrors.Add("     Unable to determine if $Amounts and other field values may also have changed from prior month to " + sHeaderMonthYear + ".")

                                    End If
                                    bDuplicateID = True

                                    bHistoryReconRecordAlreadyHasNewAmount = True
                                    bSaveAmount = False


                                    ' This path recalculates the record as of the month before
                                    ' this row. Both amCF dates are temporarily set to that month,
                                    ' and record state is packed and unpacked around the
                                    ' calculation. The recalculated field 26 becomes the prior
                                    ' amount, and amCF is then restored.
                                    If samRecord(6) = "DONOTDO" Then
                                        Dim sPack As String = modPack() 'packup
                                        Dim dayprioramortdatethrough As String = ChangeDateToMDY(modAddTime(modGetDate(amCF(2), True), iMatrixCounter - 2, 1))
                                        Dim dayprioramortdatethrough1 As String = amCF(1)
                                        Dim dayprioramortdatethrough2 As String = amCF(2)
                                        amCF(1) = dayprioramortdatethrough
                                        amCF(2) = dayprioramortdatethrough
                                        qsubCalcOneRecord(1)
                                        qsubUpdateSamRecord()
                                        dCalculatedLastMonthAmount = CDbl(samRecord(26))
                                        bSaveAmount = True
                                        modUnpack(sPack)
                                        amCF(1) = dayprioramortdatethrough1
                                        amCF(2) = dayprioramortdatethrough2
                                    End If
                                End If
                            Catch ex As Exception

                            End Try

                            ' A record begun before the month it was added gets its amount placed
                            ' in the New column once. This needs field 6 other than "5", a zero
                            ' opening total, a positive integer field 26, and no New amount yet.
                            ' The flag is cleared only in section 1, so once any row sets it, this
                            ' path is skipped for the rest of the run.
                            If modDateYYMM(samRecord(3)) < modDateYYMM(samRecord(23)) Then
                                If samRecord(6) <> "5" Then
                                    If dAuditReconTotals(iSection - 1, 1) = 0 Then
                                        If Not bHistoryReconRecordAlreadyHasNewAmount Then
                                            If CInt(samRecord(26)) > 0 Then
                                                dMonthlyRecon(4, iCol) = db0Amount
                                                bHistoryReconRecordAlreadyHasNewAmount = True
                                                If modDateYYMM(samRecord(3)) < modDateYYMM(samRecord(23)) Then
                                                    Dim sBeginDateMemo As String = ""
                                                    ' The memo is chosen in this order: both Take Prior
                                                    ' Through Date (8) and Alternate Begin Date (18)
                                                    ' empty; otherwise field 8 when present, with field
                                                    ' 18 ignored; otherwise field 18. Each is reported
                                                    ' only when its month precedes the row month.
                                                    If samRecord(8) = "" And samRecord(18) = "" Then
                                                        sBeginDateMemo = "The record has no Take Prior Through Date or Alternate Begin Date.  Prior month(s) " + modAmoType + " has not been posted by the software."
                                                    Else
                                                        If samRecord(8) <> "" Then
                                                            If modDateYYMM(samRecord(8)) < modDateYYMM(samRecord(23)) Then sBeginDateMemo = "Take Prior Through Date " + ShowAnyDate(samRecord(8)) + " is < " +
                                                                                                      modfunMonthYearDate(samRecord(23)) + ".  Prior month(s) " + modAmoType + " has not been posted by the software."
                                                        Else
                                                            If samRecord(18) <> "" Then
                                                                If modDateYYMM(samRecord(18)) < modDateYYMM(samRecord(23)) Then
                                                                    sBeginDateMemo = "Alternate Begin Date " + ShowAnyDate(samRecord(18)) + " is < " + modfunMonthYearDate(samRecord(23)) + ".  Prior month(s) " + modAmoType + " has not been posted by the software."
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                    If sBeginDateMemo <> "" Then
                                                        alFASBErrors.Add("ID: " + samRecord(30) + " " + sSaveIDName + " has a Begin Date prior to the month it was added to the software in " + modfunMonthYearDate(samRecord(23)) + ".")
                                                        alFASBErrors.Add("      " + sBeginDateMemo)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            ' The ending columns are stored either way; a Begin month later than
                            ' the row month also rules out an adjustment.
                            If modDateYYMM(samRecord(3)) <= modDateYYMM(samRecord(23)) Then
                                dMonthlyRecon(4, iCol + 1) = db1Amount
                                dMonthlyRecon(4, iCol + 2) = db2Amount
                            Else
                                dMonthlyRecon(4, iCol + 1) = db1Amount
                                dMonthlyRecon(4, iCol + 2) = db2Amount
                                bSaveAmount = False
                            End If
                            ' No adjustment is made when the prior amount is zero or already
                            ' equals this month's ending value.
                            If dCalculatedLastMonthAmount = db2Amount Or dCalculatedLastMonthAmount = 0 Then
                                bSaveAmount = False
                            End If
                    End Select
                    ' An adjustment is made when prior minus ending, rounded to cents, differs
                    ' from the middle amount. Example: prior 1000, middle 100, ending 950 gives
                    ' 50, which is not 100, so 950+100-1000 = 50 is added to this month's New
                    ' column.
                    If bSaveAmount Then
                        Dim dAdjustingAmount As Double = (dCalculatedLastMonthAmount - db2Amount)
                        dAdjustingAmount = Format(dAdjustingAmount, "##0.00")
                        If dAdjustingAmount <> db1Amount Then
                            dAdjustingAmount = db2Amount + db1Amount - dCalculatedLastMonthAmount
                            dAdjustingAmount = Format(dAdjustingAmount, "##0.00")
                            dMonthlyRecon(4, iCol) += dAdjustingAmount
                            bHistoryReconRecordAlreadyHasNewAmount = True
                        End If
                    End If

                Case 4 To 9
                    'here is where it gets cumulative total Fiscal Year 1
                    If iSubs(iSubTotal) > 0 Then
                        Select Case True
                            ' With multiple export records, a section-4 subtotal on field 23 emits
                            ' no row; a section marked "0" emits none either.
                            Case (bCreateMultipleExportRecords And iSection = 4) And (iSubs(iSubTotal) = 23)
                                bSaveGrapher = False
                            Case sDo(iSection) = "0"
                                bSaveGrapher = False
                            Case Else
                                bSaveGrapher = True

                                ' In a short file, a section-6 subtotal on field 11 whose break
                                ' value is blank and whose count equals all of alWork jumps to the
                                ' common cleanup at TheEnd, skipping the row.
                                If bShortFile AndAlso iSection = 6 And iSubs(iSubTotal) = 11 _
                                        AndAlso iaIDCount(iSection) = alWork.Count _
                                        AndAlso UCase(Trim(sTotalBreak(iSubTotal))) = "<BLANK VALUE>" Then
                                    GoTo TheEnd
                                End If
                                If daTotals(iSection, 1) < 0 Then
                                    bmGraphDidNegativeAmountsExist = True
                                End If
                                j = iSubs(iSubTotal)
                                ' Subtotal field numbers above imMaxFields refer to report-defined
                                ' subtotals and are mapped through imMyReportSubtotals at offset
                                ' imMaxFields+1; if the lookup fails, j keeps the unmapped number.
                                If j > imMaxFields Then
                                    Try
                                        j = imMyReportSubtotals(j - (imMaxFields + 1))
                                    Catch
                                    End Try
                                End If
                                sXAPPDescription = ""
                                Dim bLeaveAlone As Boolean = True
                                ' Levels above iFirstSTReducer get a label and count toward the
                                ' graph; iTriggerGraph counts only the first such level, and
                                ' section 10 drops the graph when that count is under 2.
                                If iSubTotal > iFirstSTReducer Then
                                    bSaveGrapher = True
                                    bLeaveAlone = True
                                    If iSubTotal = iFirstSTReducer + 1 Then iTriggerGraph += 1
                                Else
                                    bSaveGrapher = False
                                    bLeaveAlone = False
                                End If
                                Try
                                    Select Case smAPPU
                                        Case "DEQ"
                                            If j = 9 Or j = 10 Then
                                                qfunXApp(j, sTotalBreak(iSubTotal))
                                            End If
                                        Case "PPQ", "FXQ"
                                            If j = 10 Or j = 9 Then
                                                qfunXApp(j, sTotalBreak(iSubTotal))
                                            End If
                                    End Select
                                Catch
                                End Try


                                If bLeaveAlone Then

                                    ReDim sIDColumn(23)
                                    sXAPPDescription += qfunXApp(j, sTotalBreak(iSubTotal))
                                    sIDColumn(1) = sXAPPDescription
                                    sIDColumn(8) = ""
                                    sIDColumn(9) = ""
                                    sIDColumn(2) = saFName(iSubs(iSubTotal))
                                    ' Weighted term and weighted to-go values are computed for the
                                    ' subtotal label columns 10 and 11.
                                    sIDColumn(10) = pfunWeightedTerm()
                                    sIDColumn(11) = pfunWeightedToGo()

                                    sIDColumn(3) = ""
                                    sIDColumn(4) = Format(iaIDCount(iSection), "#,##0") + modfunPlural(iaIDCount(iSection), " record", " records")

                                    ' The label is prefixed with a level digit and CMfullRow. In
                                    ' the matrix layout, sections 6 to 9 give 1 to 4 and sections
                                    ' 4 and 5 are plain. Otherwise, with multiple export records
                                    ' or a detail non-audit report, the digit is section minus 3;
                                    ' the plain layout uses section minus 4, with section 4 plain.
                                    If bIsOutputMatrix Then
                                        If iSection > 5 Then
                                            sChar = CStr(iSection - 5) + CMfullRow + sXAPPDescription
                                        Else
                                            sChar = sXAPPDescription
                                        End If
                                    Else
                                        ' VB's And binds tighter than Or, so this reads as
                                        ' multiple export records, or detail without audit.
                                        If bCreateMultipleExportRecords Or bmReportDetail And Not bAuditReport Then
                                            sChar = CStr(iSection - 3) + CMfullRow + sXAPPDescription
                                        Else
                                            If iSection = 4 Or (bAuditReport And iSection = 5 And Not bmReportDetail) Then
                                                sChar = sXAPPDescription
                                            Else
                                                If bAuditReport And Not bmReportDetail Then
                                                    sChar = CStr(iSection - 5) + CMfullRow + sXAPPDescription
                                                Else
                                                    sChar = CStr(iSection - 4) + CMfullRow + sXAPPDescription
                                                End If
                                            End If
                                        End If
                                    End If
                                    sIDColumn(1) = sChar
                                End If
                                With alHead
                                    ' Applications whose code starts with "U" get the label and
                                    ' field name merged into one column instead of four.
                                    If smAPPU.Substring(0, 1) <> "U" Then
                                        .Add(sIDColumn(1))
                                        .Add(sIDColumn(8))
                                        .Add(sIDColumn(9))
                                        .Add(sIDColumn(2))
                                    Else
                                        .Add(sIDColumn(1) + " " + sIDColumn(2))
                                    End If
                                    ' Sections above 5 show the record count; sections 4 and 5
                                    ' leave that column blank.
                                    If iSection > 5 Then
                                        .Add(sIDColumn(4))
                                    Else
                                        .Add(sIDColumn(3))
                                    End If

                                    If bIsOutputMatrix Then
                                        psubFillAuditReconColumnsQUANTA(iSection, alHead)
                                    Else
                                        ' Outside the matrix layout a single total from daTotals
                                        ' column 5 is shown, and the same formatted text is
                                        ' appended to sGrapher; in an audit recap, section 5's
                                        ' total is also kept in dAuditReconTotals(2, 4).
                                        .Add(Format(daTotals(iSection, 5), "#,##0.00"))
                                        sGrapher += cmChar + CStr(alHead(alHead.Count - 1))
                                        If bAuditRecapWasTrue Then
                                            If iSection = 5 Then
                                                dAuditReconTotals(2, 4) = daTotals(iSection, 5)
                                            End If
                                        End If
                                    End If

                                End With

                        End Select
                        'daTotals here has the Acq costs before QUANTA hard transfer deducts, which were also recorded as Additional costs

                        If sDo(iSection) <> "0" AndAlso smAPPU = "ACR" AndAlso iSubs(iSubTotal) = 10 Then

                            ' Funded cost is column 1 less columns 6 and 7, and it is shown only
                            ' when positive. Example: 10,000 - (2,000 + 500) gives "Funded
                            ' …=7,500.00".
                            Dim zTBFundedCost As Decimal = daTotals(iSection, 1) - (daTotals(iSection, 6) + daTotals(iSection, 7))
                            If zTBFundedCost > 0 Then
                                MLV.Add("Funded " + saShortFName(25) + "=" + Format(zTBFundedCost, "#,##0.00"))
                            End If

                        End If
                        ' The matrix totals for this level (row iSection-3) are cleared after the
                        ' row is written, so the next group at this level starts from zero.
                        If bIsOutputMatrix Then
                            For j = 1 To iExportCalculateMonths
                                dMatrixTotals(iSection - 3, j) = 0
                                dMatrixTotalsAccum(iSection - 3, j) = 0
                                dmatrixTotalsBal(iSection - 3, j) = 0
                                dMatrixTotalsCost(iSection - 3, j) = 0
                            Next
                        End If
                        ' Sections 4 and 5 produce a row only in detail mode. Sections 6 to 9
                        ' always do, followed by two blank lines in detail mode and one otherwise.
                        If bIWasbmReportDetail Or iSection >= 6 Then
                            psubmodListViewCreateICorD(alHead, "D")

                            If iSection > 5 Then
                                If bIWasbmReportDetail Then
                                    MLV.Add("")
                                    MLV.Add("")
                                Else
                                    MLV.Add("")
                                End If
                            End If
                        End If
                        ' Each section-5 break value joins the duplicate list checked against
                        ' record IDs in section 3.
                        If iSection = 5 Then
                            alHistoryReconDuplicateRecords.Add(sTotalBreak(iSubTotal))
                        End If

                    Else
                        sDo(iSection) = "0"
                    End If

                Case 10
                    'here is last bottom line TB report total
                    sReportFormat = "MonthlyAuditRecon"
                    ' The duplicate list is cleared at the report total.
                    alHistoryReconDuplicateRecords = New ArrayList()

                    bSaveGrapher = True
                    sGrapher = "T" + CMChar + "Report Totals"
                    sGrapher += cmChar + " "
                    sGrapher += cmChar + Format(iaIDCount(iSection), "#,##0")

                    With alHead
                        ' The total row's level digit is section minus 5, so section 10 gives 5;
                        ' the time stamp column is added only for non-"U" codes, with a blank in
                        ' its place in marketing mode.
                        .Add(CStr(iSection - 5) + CMfullRow + "Report Total")
                        .Add("")
                        .Add("")
                        If smAPPU.Substring(0, 1) <> "U" Then
                            If Not bmMarketing Then
                                .Add(modfunTodayTime())
                            Else
                                .Add(" ")
                            End If
                        End If
                        .Add(Format(iaIDCount(iSection), "#,##0") + modfunPlural(iaIDCount(iSection), " record", " records"))

                        If bIsOutputMatrix Then
                            psubFillAuditReconColumnsQUANTA(iSection, alHead)
                        End If

                    End With

                    psubmodListViewCreateICorD(alHead, "D")

                    ' Each note list is printed only when it holds more than its heading, and is
                    ' replaced with an empty list after printing.
                    If alFASBErrors.Count > 1 Then
                        MLV.Add("")
                        For i = 0 To alFASBErrors.Count - 1
                            MLV.Add(CStr(alFASBErrors(i)))
                        Next
                        alFASBErrors = New ArrayList
                        MLV.Add("")
                    End If
                    If sAlvoniaAllIntercompanyNames.Count > 1 Then
                        MLV.Add("")
                        For i = 0 To sAlvoniaAllIntercompanyNames.Count - 1
                            MLV.Add(CStr(sAlvoniaAllIntercompanyNames(i)))
                        Next
                        sAlvoniaAllIntercompanyNames = New ArrayList
                        sAlvoniaIntercompanyReruns = New ArrayList
                        MLV.Add("")
                    End If

                    MLV.Add("")
                    MLV.Add("""New"" columns represent new records plus")
                    MLV.Add("adjustments due to partial refunds and")
                    MLV.Add("additional receipts during term.")

                    ' This note about excluded records with a later Begin Date depends on a flag
                    ' that is not set in this method.
                    If bHistoryReconRecordsWithFutureBeginDatesWereExcluded Then
                        MLV.Add("")
                        MLV.Add("Records with a Begin Date > " + modfunMonthYearDateShort(amCF(1)))
                        MLV.Add("were excluded from the report.")
                    End If
                    imPopulateExcelWithThisManyHeaderRows = 2

                    ' The month grid is shrunk at the end of the report; the next run's section 1
                    ' sizes it again.
                    ReDim dMonthlyRecon(1, 1)
                    bmFormReportViewCanPrint = False

                    ' Select Case True takes the first true case, so a section marked "0" skips
                    ' the ACR funded-cost total.
                    Select Case True
                        Case sDo(iSection) = "0"
                        Case smAPPU = "ACR"
                            Dim zTBFundedCost As Decimal = daTotals(iSection, 1) - (daTotals(iSection, 6) + daTotals(iSection, 7))
                            If zTBFundedCost > 0 Then
                                MLV.Add("Total Funded " + saShortFName(25) + "=" + Format(zTBFundedCost, "#,##0.00"))
                            End If
                    End Select

                    ' The graph data is discarded when fewer than two first-level subtotal groups
                    ' were counted.
                    If bSaveGrapher Then
                        If iTriggerGraph < 2 Then
                            bSaveGrapher = False
                            alGraph = New ArrayList
                        End If
                    End If
            End Select
TheEnd:
            ' In an audit recap with matrix output, sections 5 to 10 clear their dAuditReconTotals
            ' row (iSection-3) columns 1 to 6; the early jump from sections 4 to 9 also lands
            ' here.
            If bAuditRecapWasTrue And bIsOutputMatrix Then
                If iSection > 4 Then
                    For i = 1 To 6

                        dAuditReconTotals(iSection - 3, i) = 0
                    Next
                End If
            End If


            ' Graph state is cleared after every section in the new layout, so each section starts
            ' with no graph text pending.
            bSaveGrapher = False
            sGrapher = ""
            bmFormReportViewShowOkayToGraphMessage = False
            sGrapher = ""

        End If

    End Sub

#End Region

End Class
