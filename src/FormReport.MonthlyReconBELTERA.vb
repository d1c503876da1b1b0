' Builds the monthly reconciliation report one section per call: section 1 starts the report,
' section 3 handles each record, sections 4 to 9 write subtotal rows and section 10 writes the
' report totals and notes. Each call first runs psubTBPPQOLD. The work below it runs only when
' section 1 chose the new format (export unchecked, not an audit report, not multiple rows).
' Per-record passes fill dMonthlyRecon with new, dQid and dQix amounts per month and compare each
' record with the one before it for the same ID. Change and error notes build up in shared lists
' until section 10 prints and clears them.
Imports System.IO
Imports Microsoft.Office.Interop
Imports PdfSharp.Pdf
Imports PdfSharp
Imports PdfSharp.Drawing
Imports System.Drawing.Drawing2D

Partial Public Class FormReport
    Inherits MasterForm

    ''' <summary>
    ''' iAmSection picks the stage: 1 initializes, 3 is one record, 4 to 9 are subtotal levels, 10
    ''' is the report total. Section 2 does nothing here. State set in section 1 (the format flag,
    ''' the note lists, sHRC, the duplicate list) must survive across the later calls, so section 1
    ''' has to run before any record call.
    ''' </summary>
    Private Sub psubMonthlyReconBELTERA(ByVal iAmSection As Integer)
        ' Reset on every call, whatever the section or format.
        imSameColumnWidthCount = 0 'AUDIT RECON
        ' bUseNewTBFormat is decided only in section 1, so every later section of the same report
        ' follows that choice.
        If iAmSection = 1 Then
            bmGraphDidNegativeAmountsExist = False 'beltera
            imSameColumnWidthCount = 0
            bNewTBAddExtraLine = False
            bUseNewTBFormat = False
            If Me.CBExportReport.Checked = False AndAlso bAuditReport = False AndAlso bCreateMultipleRows = False Then
                bUseNewTBFormat = True
            End If
        End If
        ' Runs for every section, before and regardless of the new-format branch below.
        Call psubTBPPQOLD(iAmSection)
        If bUseNewTBFormat Then
            iSection = iAmSection
            Dim i As Integer = 0
            bSaveGrapher = False
            Dim sHeaders As New ArrayList
            ' The header layout is rebuilt at the start of a report or on a reformat. The monthly
            ' array, however, is cleared only in section 1, so a reformat keeps the amounts
            ' already stored.
            If iSection = 1 Or RDReformat = True Then
                iFirstSTReducer = 0
                ' dMonthlyRecon holds three columns per month: new amount, dQid and dQix. Month n
                ' uses columns 3n-2, 3n-1 and 3n, so the last month ends at column 3 times
                ' iExportCalculateMonths.
                If iSection = 1 Then
                    '//Reset Monthly Recon Array
                    ReDim dMonthlyRecon(10, (iExportCalculateMonths * 3))
                End If
                iTriggerGraph = 0

                ' Subtotal levels at or below iFirstSTReducer get no description or graph row in
                ' sections 4 to 9. The value is 0 unless the output is a matrix. For a matrix it
                ' is 2 when subtotal level 2 is field 30, and 1 otherwise.
                If bIsOutputMatrix Then
                    iFirstSTReducer = 2
                    If iSubs(2) <> 30 Then
                        iFirstSTReducer = 1
                    End If
                End If
                imRVWidthReportNumber = 34
                ' Six fixed leading columns come first. Then each month adds three columns. After
                ' Mar, Jun, Sep and Dec it adds three quarterly columns when
                ' bDoQuarterlyReconColumns is set. After Dec it adds three more. The last month
                ' always counts as both a quarter end and a year end.
                With sHeaders
                    .Add("L30")
                    .Add("L30")
                    .Add("L3")
                    .Add("L8")
                    .Add("R13")
                    .Add("R13")
                    imGraphMultipleMonths = 0
                    ' The date is stepped back once so that the increment at the top of the loop
                    ' lands the first pass on the month of amCF(2).
                    Dim dBeginCurveMonth As Date = modGetDate(amCF(2), True)
                    Dim dIdate As Date
                    dBeginCurveMonth = modAddTime(dBeginCurveMonth, -1, 1)
                    Dim Climit As String = ChangeDateToMDY(dBeginCurveMonth)
                    ' Example with four months starting in Nov and quarterly columns on: Nov gets
                    ' 3 columns. Dec gets 3 + 3 + 3. Jan gets 3. Feb, being last, gets 3 + 3 + 3.
                    ' That makes 24 month columns after the six fixed ones.
                    For i = 1 To iExportCalculateMonths
                        dBeginCurveMonth = modAddTime(dBeginCurveMonth, 1, 1)
                        dIdate = dBeginCurveMonth
                        Climit = ChangeDateToMDY(dIdate)
                        .Add("R13")
                        .Add("R13")
                        .Add("R13")
                        Dim bQ As Boolean = False
                        Dim bR As Boolean = False
                        Dim SMonth As String = modFunGetAlphaMonth(Climit)
                        If SMonth = "Mar" OrElse SMonth = "Jun" OrElse SMonth = "Sep" OrElse SMonth = "Dec" Then
                            bQ = True
                            If SMonth = "Dec" Then
                                bR = True
                            End If
                        End If
                        If i = iExportCalculateMonths Then
                            bQ = True
                            bR = True
                        End If
                        If bQ And bDoQuarterlyReconColumns Then
                            .Add("R13") 'quarterly
                            .Add("R13") 'quarterly
                            .Add("R13") 'quarterly
                        End If
                        If bR Then
                            .Add("R13")
                            .Add("R13")
                            .Add("R13")
                        End If
                    Next i
                    Dim j As Integer = 0
                    ' Eighteen trailing columns follow the month columns.
                    For j = 1 To 15 + 3
                        .Add("R10") 'amortization report
                    Next j
                End With
                ' The header row is emitted as "I". sHeaders is then replaced, so the row lists
                ' built in the cases below start empty.
                smFormReportViewSortStuff = ""
                Call ModListView.psubmodListViewCreateICorD(sHeaders, "I")
                sHeaders = New ArrayList
            End If
            Select Case iSection
                Case 1

                    ' Per-report reset. The change list and the error list each start with a
                    ' heading line. Section 10 prints them only when Count exceeds 1, that is,
                    ' when at least one real note was added after the heading.
                    bDuplicateID = False
                    alHistoryReconDuplicateRecords = New ArrayList
                    alHistoryReconDuplicateRecords.Add("JUNK")
                    ' sHRC keeps fields 0 to 20 of the last record seen. While field 3 is empty
                    ' the next record is treated as the first of its ID.
                    ReDim sHRC(20)
                    moddata.sAlvoniaAllIntercompanyNames = New ArrayList
                    moddata.sAlvoniaAllIntercompanyNames.Add("CHANGES to field values during report period which might impact " & modAmoType & ":")
                    moddata.sAlvoniaIntercompanyReruns = New ArrayList
                    moddata.sAlvoniaIntercompanyReruns = New ArrayList
                    bHistoryReconRecordAlreadyHasNewAmount = False
                    bHistoryReconRecordAlreadyHasBeginDateTest = False
                    alFASBErrors = New ArrayList
                    alFASBErrors.Add("Possible errors:")
                    smReportViewBigTitle = Me.tboxReportName.Text
                    bmOkayToEditAReportRecord = False
                    ' Called with the still-empty sHeaders list created at the top of this call.
                    psubHeadersAuditReconColumnsBELTERA(iSection, sHeaders)
                    ReDim sIDColumn(35)
                Case 2
                ' Runs once per record. samRecord holds that record's fields, and iMatrixCounter
                ' is recomputed from field 23.
                Case 3
                    bSaveGrapher = False
                    ' The pending blank line is written at most once; the flag is cleared after
                    ' use.
                    If bNewTBAddExtraLine Then
                        MLV.Add(" ")
                        bNewTBAddExtraLine = False
                    End If
                    psubFillIDColumnDataAuditReconBELTERA()
                    sSaveIDName = samRecord(1)
                    ' dIdate and smMonthYearDate use iMatrixCounter as it stands on entry, because
                    ' the counter is recomputed only after them. The month named in the change
                    ' notes therefore follows the counter from the previous call.
                    Dim dIdate As Date = modGetDate(amCF(2), True)
                    dIdate = modAddTime(dIdate, iMatrixCounter - 1, 1)
                    Dim smMonthYearDate As String = modfunMonthYearDate(ChangeDateToString(dIdate, True))
                    'test for change of mm/dd/yyyy date to number for matrix
                    iMatrixCounter = ((CInt(samRecord(23).Substring(6, 4)) - 2000) * 12) + CInt(samRecord(23).Substring(0, 2))
                    ' Together with the line above, this turns mm/dd/yyyy text into a 1-based
                    ' month index relative to amCF(2), using year × 12 + month. Example: field 23
                    ' "03/15/2024" and amCF(2) "01/01/2024" give (24×12+3) − (24×12+1) + 1 = 3.
                    ' Text shorter than ten characters makes Substring throw.
                    iMatrixCounter -= ((CInt(amCF(2).Substring(6, 4)) - 2000) * 12) + CInt(amCF(2).Substring(0, 2))
                    iMatrixCounter += 1

                    Dim i1 As Integer = 0
                    ' The first of this month's three columns. For month 3 it is 7; dQid goes to 8
                    ' and dQix to 9.
                    Dim dReconNewAmountBalanceColumn As Integer = (iMatrixCounter - 1) * 3 + 1
                    ' These are implicit string-to-Double conversions, so a field that is empty or
                    ' not a number throws here.
                    Dim dDaCF As Double = samRecord(4)
                    Dim dQid As Double = samRecord(24)
                    Dim dQix As Double = samRecord(26)
                    Dim bFirstAmount As Boolean = False
                    Dim sTest As String = ""
                    ' When the record's begin month (field 3) is after the month in dIdate, its
                    ' amounts count as zero for this pass. Column 4 of daTotals rows 3 to 10 is
                    ' also cleared.
                    If modDateYYMM(samRecord(3)) > modDateYYMM(ChangeDateToString(dIdate, True)) Then
                        dDaCF = 0
                        dQid = 0
                        dQix = 0
                        For i1 = 3 To 10
                            daTotals(i1, 4) = 0
                        Next
                        ' The IDs already noted are kept in sAlvoniaIntercompanyReruns, so each
                        ' ID gets this note once per report.
                        If moddata.sAlvoniaIntercompanyReruns.IndexOf(samRecord(30)) < 0 Then
                            sTest = "     This record has a Begin Date later than the month it was set up, which should typically never occur because the record hadn't been funded yet."
                            moddata.sAlvoniaAllIntercompanyNames.Add("ID: " & samRecord(30) & "  " & sIDColumn(1) & "    " & saFName(3) & ": " & ShowAnyDate(samRecord(3)))
                            moddata.sAlvoniaAllIntercompanyNames.Add(sTest)
                            ' The advice to use an Alternate Begin Date is added only when
                            ' bSwitchedToMaster is set.
                            If bSwitchedToMaster Then
                                moddata.sAlvoniaAllIntercompanyNames.Add("     Set Begin Date to current month and use Alternate Begin Date to start amortization in a following month.")
                            End If
                            moddata.sAlvoniaIntercompanyReruns.Add(samRecord(30))
                        End If
                    End If
                    ' An empty field 3 in sHRC means no record has been stored since section 1.
                    ' The first record, and the first of each other ID, is copied without
                    ' comparison, starting at index 1.
                    If sHRC(3) = "" OrElse smHRCRecordID <> samRecord(30) Then
                        smHRCRecordID = samRecord(30)
                        Dim i2 As Integer = 0
                        For i2 = 1 To UBound(sHRC)
                            sHRC(i2) = samRecord(i2)
                        Next i2
                    Else
                        sTest = ""
                        Dim i2 As Integer = 0
                        ' Compares against the fields of the record processed just before this
                        ' one, which has the same ID. Every field 0 to
                        ' 20 is overwritten at the end of the pass, including fields that are
                        ' never reported.
                        For i2 = 0 To UBound(sHRC)
                            ' Fields 3, 8, 12 and 18 are dates and are compared only by year and
                            ' month, so a change of day alone is not reported. Fields 4, 6, 7, 9,
                            ' 10, 11, 19 and 20 are compared as text. Field 5 is compared only
                            ' when smAPPU is "FXQ". All other fields are copied without
                            ' comparison.
                            Select Case i2
                                Case 3, 8, 12, 18
                                    If modDateYYMM(sHRC(i2)) <> modDateYYMM(samRecord(i2)) Then
                                        Dim S1 As String = ShowAnyDate(sHRC(i2))
                                        ' An empty date is shown as "Nothing" rather than passed
                                        ' to ShowAnyDate's output.
                                        If sHRC(i2) = "" Then
                                            S1 = "Nothing"
                                        End If
                                        Dim S2 As String = ShowAnyDate(samRecord(i2))
                                        If samRecord(i2) = "" Then
                                            S2 = "Nothing"
                                        End If
                                        ' Every change for the record is appended to one line,
                                        ' separated by a period and spaces.
                                        sTest &= saFName(i2) & " changed from " & S1 & " to " & S2 & ".   "
                                    End If
                                Case 4
                                    If sHRC(i2) <> samRecord(i2) Then
                                        sTest &= saFName(i2) & " changed from " & sHRC(i2) & " to " & samRecord(i2) & ".   "
                                    End If
                                Case 5
                                    If smAPPU = "FXQ" Then
                                        If sHRC(i2) <> samRecord(i2) Then
                                            sTest &= saFName(i2) & " changed from " & sHRC(i2) & " to " & samRecord(i2) & ".   "
                                        End If
                                    End If
                                Case 6, 7, 9, 10, 11
                                    If sHRC(i2) <> samRecord(i2) Then
                                        sTest &= saFName(i2) & " changed from " & sHRC(i2) & " to " & samRecord(i2) & ".   "
                                    End If
                                Case 19, 20
                                    If sHRC(i2) <> samRecord(i2) Then
                                        sTest &= saFName(i2) & " changed from " & sHRC(i2) & " to " & samRecord(i2) & ".   "
                                    End If
                            End Select
                            sHRC(i2) = samRecord(i2)
                        Next i2

                        ' A record that changed produces two lines: a heading with ID, name and
                        ' month, then the indented list of changes.
                        If sTest <> "" Then
                            moddata.sAlvoniaAllIntercompanyNames.Add("ID: " & samRecord(30) & "  " & sIDColumn(1) & " was changed in " & smMonthYearDate)
                            moddata.sAlvoniaAllIntercompanyNames.Add("     " & sTest)
                        End If

                    End If


                    Dim dNewInAMonth As Double = 0
                    ' The whole of field 6 is compared, not only its first character.
                    Dim sFirstLetter As String = samRecord(6)
                    ' For "A5" records the balances are stored every month. The new amount is
                    ' stored only in the month where the begin month equals field 23's month. No
                    ' variance check follows, because bFirstAmount stays False.
                    If sFirstLetter = "A5" Then
                        dMonthlyRecon(4, dReconNewAmountBalanceColumn + 1) = dQid
                        dMonthlyRecon(4, dReconNewAmountBalanceColumn + 2) = dQix
                        If modDateYYMM(samRecord(3)) = modDateYYMM(samRecord(23)) Then
                            'NEW amount
                            dMonthlyRecon(4, dReconNewAmountBalanceColumn) = dDaCF
                        End If
                        bFirstAmount = False
                    Else
                        '//Q
                        If modDateYYMM(samRecord(23)) = modDateYYMM(amCF(2)) Then
                            ' The record's month is the report's first month, so there is no
                            ' earlier month column to read. The prior amount comes from
                            ' dAuditReconTotals row 2 (iSection − 1 with iSection = 3). That
                            ' amount is also added into column 1 of rows 3 to 7.
                            dNewInAMonth = dAuditReconTotals(iSection - 1, 1)
                            For i1 = 3 To 7
                                dAuditReconTotals(i1, 1) += dAuditReconTotals(iSection - 1, 1)
                            Next i1
                            bFirstAmount = True
                        Else
                            ' Column − 1 is the previous month's dQix slot. For month 3, column 7
                            ' − 1 = 6 = (3−2)×3 + 1 + 2. So dNewInAMonth is last month's dQix for
                            ' the same matrix row.
                            dNewInAMonth = dMonthlyRecon(4, dReconNewAmountBalanceColumn - 1)
                            bFirstAmount = True
                        End If
                        ' When the begin month equals field 23's month the record is new: its full
                        ' dDaCF is the new amount and no variance is computed.
                        If modDateYYMM(samRecord(3)) = modDateYYMM(samRecord(23)) Then
                            'NEW amount
                            dNewInAMonth = 0
                            dMonthlyRecon(4, dReconNewAmountBalanceColumn) = dDaCF
                            bHistoryReconRecordAlreadyHasNewAmount = True
                            bFirstAmount = False
                        End If

                        Try
                            Dim iTest As Integer = alHistoryReconDuplicateRecords.IndexOf(samRecord(30))
                            If iTest >= 0 Then
                                For i1 = 3 To 10
                                    daTotals(i1, 1) = 0
                                Next
                                Dim sPotentialReportEndingIDproblem As String = "[Duplicate record] " & sIDColumn(1)
                                sIDColumn(1) = sPotentialReportEndingIDproblem
                                ' The full explanation goes into the error list only for the first
                                ' duplicate of the report. bDuplicateID is cleared again only in
                                ' section 1; later duplicates just get the prefixed name.
                                If bDuplicateID = False Then
                                    alFASBErrors.Add(sPotentialReportEndingIDproblem & " ID=" & samRecord(30) & "  (to isolate this record, run the report again with Field Filter ""30 ID Number"" set to " & samRecord(30) & ")")
                                    alFASBErrors.Add("     A subtotal value for this record changed in " & smMonthYearDate & " from what it had been.  The record is appearing more than once in a different subtotal value.")
                                    Dim i12 As Integer = 0
                                    Dim sST As String = "     Duplication occurred in subtotal field(s): "
                                    ' Only subtotal levels 3 to 6 that are in use (iSubs not 0)
                                    ' are listed, each with its current break value.
                                    For i12 = 3 To 6
                                        If iSubs(i12) <> 0 Then
                                            sST &= saFName(iSubs(i12)) & ": " & sTotalBreak(i12) & "      "
                                        End If
                                    Next i12
                                    alFASBErrors.Add(sST)
                                    alFASBErrors.Add("     Unable to determine if $Amounts and other field values may also have changed from prior month to " & smMonthYearDate & ".")
                                End If
                                bDuplicateID = True
                                bHistoryReconRecordAlreadyHasNewAmount = True
                                bFirstAmount = False
                                'TRY TO REPAIR THIS DUPLICATE
                                If samRecord(6) = "DONOTDO" Then
                                    Dim sSavepackHistory As String = modPack()
                                    Dim sMonthRecon As String = ChangeDateToMDY(modAddTime(modGetDate(amCF(2), True), iMatrixCounter - 2, 1))
                                    Dim sTempAMCF1 As String = amCF(1)
                                    Dim sTempAMCF2 As String = amCF(2)
                                    amCF(1) = sMonthRecon
                                    amCF(2) = sMonthRecon
                                    Call qsubCalcOneRecord(1)
                                    qsubUpdateSamRecord()
                                    dNewInAMonth = CDbl(samRecord(26))
                                    bFirstAmount = True
                                    Call modUnpack(sSavepackHistory)
                                    amCF(1) = sTempAMCF1
                                    amCF(2) = sTempAMCF2
                                End If
                            End If
                        Catch ex As Exception

                        End Try

                        ' A begin month before field 23's month with field 6 not "5" means the
                        ' record started before it was added. This is examined only while
                        ' dAuditReconTotals(2,1) is zero.
                        If modDateYYMM(samRecord(3)) < modDateYYMM(samRecord(23)) Then
                            If samRecord(6) <> "5" Then
                                'SHOULD NOT BE AMORTIZING
                                If dAuditReconTotals(iSection - 1, 1) = 0 Then
                                    If bHistoryReconRecordAlreadyHasNewAmount Then
                                    Else
                                        ' If the ID's recorded first date is in an earlier month
                                        ' than dIdate, the record is treated as already having its
                                        ' new amount, so it is not posted again.
                                        Dim itest5 As Integer = alHistoryFirstDateIDs.IndexOf(samRecord(30))
                                        If itest5 >= 0 Then
                                            Dim sBeginDate As String = alHistoryFirstDateDates(itest5)
                                            Dim sSTCurrentMonth As String = ChangeDateToMDY(dIdate)
                                            If modDateYYMM(sBeginDate) < modDateYYMM(sSTCurrentMonth) Then
                                                bHistoryReconRecordAlreadyHasNewAmount = True
                                            End If
                                        End If
                                    End If
                                    If bHistoryReconRecordAlreadyHasNewAmount = False Then
                                        ' CInt rounds field 26 to a whole number first, so values
                                        ' below 0.5 count as zero and post no new amount.
                                        If CInt(samRecord(26)) > 0 Then
                                            dMonthlyRecon(4, dReconNewAmountBalanceColumn) = dDaCF
                                            bHistoryReconRecordAlreadyHasNewAmount = True
                                            If modDateYYMM(samRecord(3)) < modDateYYMM(samRecord(23)) Then
                                                Dim sWhy As String = ""
                                                ' The reason comes from field 8 when it is set and
                                                ' otherwise from field 18. If field 8 is set but not
                                                ' earlier than field 23's month, no message is
                                                ' written, even when field 18 is earlier.
                                                If samRecord(8) = "" And samRecord(18) = "" Then
                                                    sWhy = "The record has no Take Prior Through Date or Alternate Begin Date.  Prior month(s) " & modAmoType & " has not been posted by the software."
                                                ElseIf samRecord(8) <> "" Then
                                                    If modDateYYMM(samRecord(8)) < modDateYYMM(samRecord(23)) Then
                                                        sWhy = "Take Prior Through Date " & ShowAnyDate(samRecord(8)) & " is < " & modfunMonthYearDate(samRecord(23)) & ".  Prior month(s) " & modAmoType & " has not been posted by the software."
                                                    End If
                                                ElseIf samRecord(18) <> "" Then
                                                    If modDateYYMM(samRecord(18)) < modDateYYMM(samRecord(23)) Then
                                                        sWhy = "Alternate Begin Date " & ShowAnyDate(samRecord(18)) & " is < " & modfunMonthYearDate(samRecord(23)) & ".  Prior month(s) " & modAmoType & " has not been posted by the software."
                                                    End If
                                                End If
                                                If sWhy <> "" Then
                                                    alFASBErrors.Add("ID: " & samRecord(30) & " " & sSaveIDName & " has a Begin Date prior to the month it was added to the software in " & modfunMonthYearDate(samRecord(23)) & ".")
                                                    alFASBErrors.Add("      " & sWhy)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' Both branches store the same balances. Only a begin month later than
                        ' field 23's month also cancels the variance check.
                        If modDateYYMM(samRecord(3)) <= modDateYYMM(samRecord(23)) Then
                            '//Calculated in Daily with Partial Refund or Request Amort Change
                            dMonthlyRecon(4, dReconNewAmountBalanceColumn + 1) = dQid
                            dMonthlyRecon(4, dReconNewAmountBalanceColumn + 2) = dQix
                        Else
                            'Amortization prior ot dRe=ceipt Date??
                            dMonthlyRecon(4, dReconNewAmountBalanceColumn + 1) = dQid
                            dMonthlyRecon(4, dReconNewAmountBalanceColumn + 2) = dQix
                            bFirstAmount = False
                        End If

                        ' No variance is computed when the prior amount equals this month's dQix
                        ' or is zero.
                        If dNewInAMonth = dQix Then
                            'Was checking analysis with whole dollar amounts
                            bFirstAmount = False
                        ElseIf dNewInAMonth = 0 Then
                            bFirstAmount = False
                        End If
                    End If
                    If bFirstAmount Then
                        ' Variance reconciles last month's balance with this month's. Example:
                        ' prior 1000, dQix 900. If dQid is 100, then 1000 − 900 = 100 matches and
                        ' nothing is added. If dQid is 80, then 900 + 80 − 1000 = −20 is added to
                        ' this month's new column. Format rounds each figure to two decimals
                        ' before the comparison.
                        Dim dVarianceRecon As Double = dNewInAMonth - dQix
                        dVarianceRecon = Format(dVarianceRecon, "##0.00")
                        If dVarianceRecon <> dQid Then
                            dVarianceRecon = dQix + dQid - dNewInAMonth
                            dVarianceRecon = Format(dVarianceRecon, "##0.00")
                            dMonthlyRecon(4, dReconNewAmountBalanceColumn) += dVarianceRecon
                            bHistoryReconRecordAlreadyHasNewAmount = True
                        End If
                    End If
                ' One subtotal level per section. A level whose iSubs entry is 0 or less is marked
                ' skipped through sDo, and that mark also blocks the ACR line below.
                Case 4 To 9
                    If iSubs(iSubTotal) > 0 Then
                        ' For a multiple export, a section-4 break on field 23 is never graphed.
                        If bCreateMultipleExportRecords And iSection = 4 And iSubs(iSubTotal) = 23 Then
                            bSaveGrapher = False
                        ElseIf sDo(iSection) = "0" Then
                            bSaveGrapher = False
                        Else
                            bSaveGrapher = True
                            If bShortFile And iSection = 6 And iSubs(iSubTotal) = 11 Then
                                '//Short Prior Through Date file -- so don't include BLANK Catg Code 
                                '//subtotal total break for the Prior Through group which is ALL to be added 
                                '//via underlying Post Begin records, but is in examples ids so programmer 
                                '//could see this
                                If iaIDCount(iSection) = alWork.Count Then   'is first time was done
                                    '//Here only ids from Prior Through post, so potential partial amortization with
                                    '//funded amount set to 0 -- on 12/31/99 in Daily??
                                    If UCase(Trim(sTotalBreak(iSubTotal))) = "<BLANK VALUE>" Then
                                        ' Exit Select leaves the whole section case, so no
                                        ' subtotal row is written for this blank group in the
                                        ' first pass.
                                        Exit Select  '//Don't want to see -- mucks up the data in Cat Code BLANKS group
                                    End If
                                End If
                            End If
                            If daTotals(iSection, 1) < 0 Then
                                'beltera
                                bmGraphDidNegativeAmountsExist = True
                            End If
                            Dim iSTFieldNumber As Integer = iSubs(iSubTotal)
                            ' Field numbers above imMaxFields are mapped. Field imMaxFields + 1
                            ' reads entry 0 of imMyReportSubtotals, the next one entry 1, and so
                            ' on. If the lookup fails, the number is kept as it was.
                            If iSTFieldNumber > imMaxFields Then
                                '//Mapped fields pick up actual field number from imyreportsubtotals()
                                Try
                                    iSTFieldNumber = imMyReportSubtotals(iSTFieldNumber - (imMaxFields + 1))
                                Catch
                                End Try
                            End If

                            sXAPPDescription = ""
                            Dim bMy42isOkay As Boolean = True
                            ' Only levels above iFirstSTReducer get a description row and take
                            ' part in the graph. The first such level raises iTriggerGraph, and
                            ' section 10 drops the graph when fewer than two groups were counted.
                            If iSubTotal > iFirstSTReducer Then
                                '//1-29-23
                                '//need ST1 & ST2... to be in Marketing Rpt so Marketing
                                '//can assign EC's to records.
                                '//bSaveGrapher for STs < iFirstSTReducer occur in Reconcilers and out of whack records
                                bSaveGrapher = True
                                bMy42isOkay = True
                                If iSubTotal = iFirstSTReducer + 1 Then
                                    'put a marker at beginning of a group of B-I..J-Q .. R-Y for NPV Graph grouping
                                    iTriggerGraph += 1
                                End If
                            Else
                                bSaveGrapher = False
                                bMy42isOkay = False
                            End If
                            Try
                                Select Case smAPPU
                                    Case "DEQ"
                                        If iSTFieldNumber = 9 Or iSTFieldNumber = 10 Then
                                            qfunXApp(iSTFieldNumber, sTotalBreak(iSubTotal))
                                        End If
                                    Case "PPQ", "FXQ"
                                        If iSTFieldNumber = 10 Or iSTFieldNumber = 9 Then
                                            qfunXApp(iSTFieldNumber, sTotalBreak(iSubTotal))
                                        End If
                                End Select
                            Catch
                            End Try
                            If bMy42isOkay Then
                                ReDim sIDColumn(35)
                                sXAPPDescription &= qfunXApp(iSTFieldNumber, sTotalBreak(iSubTotal))
                                sIDColumn(1) = sXAPPDescription
                                sIDColumn(8) = ""
                                sIDColumn(9) = ""
                                sIDColumn(2) = saFName(iSubs(iSubTotal))
                                sIDColumn(3) = ""
                                sIDColumn(3) = Format(iaIDCount(iSection), "#,##0") & modfunPlural(iaIDCount(iSection), " record", " records")
                                ' The row label is a level number, then cmfullRow, then the
                                ' description. The numbering depends on the mode. Example: a
                                ' non-matrix detail report that is not an audit report labels
                                ' section 6 as 3.
                                Dim sNumberReportSubtotals As String = "LLL"
                                If bIsOutputMatrix Then
                                    If iSection > 5 Then
                                        sNumberReportSubtotals = (iSection - 5) & cmfullRow & sXAPPDescription
                                    Else
                                        sNumberReportSubtotals = sXAPPDescription
                                    End If
                                Else
                                    If bCreateMultipleExportRecords Or (bmReportDetail And Not bAuditReport) Then
                                        sNumberReportSubtotals = (iSection - 3) & cmfullRow & sXAPPDescription
                                    ElseIf iSection = 4 Or (bAuditReport And iSection = 5 And Not bmReportDetail) Then
                                        sNumberReportSubtotals = sXAPPDescription
                                    Else
                                        If bAuditReport And Not bmReportDetail Then
                                            sNumberReportSubtotals = (iSection - 5) & cmfullRow & sXAPPDescription
                                        Else
                                            sNumberReportSubtotals = (iSection - 4) & cmfullRow & sXAPPDescription
                                        End If
                                    End If
                                End If
                                sIDColumn(1) = sNumberReportSubtotals
                            End If
                            ' The row holds description, field name, sIDColumn(30) and record
                            ' count. It then takes either the matrix columns or the single
                            ' column-5 total, which is also appended to sGrapher.
                            With sHeaders
                                .Add(sIDColumn(1))
                                .Add(sIDColumn(2))
                                .Add(sIDColumn(30))
                                .Add(sIDColumn(3))
                                If bIsOutputMatrix Then
                                    Call psubFillAuditReconColumnsBELTERA(iSection, sHeaders)
                                Else
                                    .Add(Format(daTotals(iSection, 5), "#,##0.00"))
                                    sGrapher &= cmChar & CStr(sHeaders(sHeaders.Count - 1))
                                    '//For RDISummary first time ending balance is the fake EO MO though Beg Date - 1 from last time $Ratio used for SummaryHistoricalRecon
                                    If bAuditRecapWasTrue Then
                                        ' In recap mode, section 5's column-5 total is kept in
                                        ' dAuditReconTotals(2,4).
                                        If iSection = 5 Then
                                            dAuditReconTotals(2, 4) = daTotals(iSection, 5)
                                        End If
                                    End If
                                End If
                            End With
                        End If
                        If sDo(iSection) <> "0" Then
                            ' ACR only, on a field-10 break. Funded equals column 1 minus columns
                            ' 6 and 7, written when positive. Example: 1000 − (300 + 200) = 500.
                            If smAPPU = "ACR" Then
                                If iSubs(iSubTotal) = 10 Then
                                    Dim dQ10 As Decimal = daTotals(iSection, 1) - (daTotals(iSection, 6) + daTotals(iSection, 7))
                                    If dQ10 > 0 Then
                                        MLV.Add("Funded " & saShortFName(25) & "=" & Format(dQ10, "#,##0.00"))
                                    End If
                                End If
                            End If
                        End If
                        ' After its row is written, this level's matrix totals (row iSection − 3,
                        ' that is, 1 to 6) are cleared for the next group at the same level.
                        If bIsOutputMatrix Then
                            For i = 1 To iExportCalculateMonths
                                dMatrixTotals(iSection - 3, i) = 0
                                dMatrixTotalsAccum(iSection - 3, i) = 0
                                dmatrixTotalsBal(iSection - 3, i) = 0
                                dMatrixTotalsCost(iSection - 3, i) = 0
                            Next i
                        End If
                        ' A non-detail report writes no rows for levels 4 and 5. Levels 6 to 9 are
                        ' written in every mode and followed by a blank line.
                        If Not (bIWasbmReportDetail = False And iSection < 6) Then
                            Call ModListView.psubmodListViewCreateICorD(sHeaders, "D")
                            If iSection > 5 Then
                                If bIWasbmReportDetail Then
                                    MLV.Add("")
                                Else
                                    MLV.Add("")
                                End If
                            End If
                        End If
                        ' Section-5 break values are collected for the duplicate check in later
                        ' record passes.
                        If iSection = 5 Then
                            alHistoryReconDuplicateRecords.Add(sTotalBreak(iSubTotal))
                        End If
                    Else
                        sDo(iSection) = "0"
                    End If

                ' Report totals, then the error list and the change list, then the fixed
                ' footnotes.
                Case 10
                    sReportFormat = "MonthlyAuditRecon"
                    alHistoryReconDuplicateRecords = New ArrayList
                    bSaveGrapher = True
                    sGrapher = "T" & cmChar & "Report Totals"
                    sGrapher &= cmChar & " "
                    sGrapher &= cmChar & Format(iaIDCount(iSection), "#,##0")
                    With sHeaders
                        ' The total is labelled level 5 (10 − 5). A timestamp is added unless the
                        ' report is for marketing.
                        Dim smCatCode As String = (iSection - 5) & cmfullRow & "Report Total"
                        If Not bmMarketing Then smCatCode &= "      " & modfunTodayTime()
                        .Add(smCatCode)
                        .Add("")
                        .Add("")
                        .Add(Format(iaIDCount(iSection), "#,##0") & modfunPlural(iaIDCount(iSection), " record", " records"))
                        If bIsOutputMatrix Then
                            Call psubFillAuditReconColumnsBELTERA(iSection, sHeaders)
                        End If
                    End With
                    Call ModListView.psubmodListViewCreateICorD(sHeaders, "D")
                    ' Printed only when something beyond the heading was added. The list is then
                    ' replaced, so its heading comes back only when section 1 runs again.
                    If alFASBErrors.Count > 1 Then
                        MLV.Add("")
                        For i = 0 To alFASBErrors.Count - 1
                            MLV.Add(CStr(alFASBErrors(i)))
                        Next
                        alFASBErrors = New ArrayList
                        MLV.Add("")
                    End If
                    If moddata.sAlvoniaAllIntercompanyNames.Count > 1 Then
                        MLV.Add("")
                        For i = 0 To moddata.sAlvoniaAllIntercompanyNames.Count - 1
                            MLV.Add(CStr(moddata.sAlvoniaAllIntercompanyNames(i)))
                        Next
                        ' The reruns list is cleared with the change list, so the once-per-ID
                        ' notes can appear again in the next report.
                        moddata.sAlvoniaAllIntercompanyNames = New ArrayList
                        moddata.sAlvoniaIntercompanyReruns = New ArrayList
                        'only seems to happen for a single ID when something else in Section 1 causes a halt
                        MLV.Add("")
                    End If
                    MLV.Add("")
                    MLV.Add("""New"" columns represent new records plus")
                    MLV.Add("adjustments due to partial refunds and")
                    MLV.Add("additional receipts during term.")
                    If bHistoryReconRecordsWithFutureBeginDatesWereExcluded Then
                        MLV.Add("")
                        MLV.Add("Records with a Begin Date > " & modfunMonthYearDateShort(amCF(1)))
                        MLV.Add("were excluded from the report.")
                    End If
                    imPopulateExcelWithThisManyHeaderRows = 2
                    ' The array is shrunk after the totals. Section 1 must re-create it before any
                    ' record pass of the next report writes month columns.
                    ReDim dMonthlyRecon(1, 1)
                    bmFormReportViewCanPrint = False
                    If sDo(iSection) <> "0" Then
                        If smAPPU = "ACR" Then
                            Dim dQ10 As Decimal = daTotals(iSection, 1) - (daTotals(iSection, 6) + daTotals(iSection, 7))
                            If dQ10 > 0 Then
                                MLV.Add("Total Funded " & saShortFName(25) & "=" & Format(dQ10, "#,##0.00"))
                            End If
                        End If
                    End If
                    If bSaveGrapher Then
                        ' The graph is kept only when at least two groups above iFirstSTReducer
                        ' were triggered; otherwise its collected rows are discarded.
                        If iTriggerGraph < 2 Then
                            bSaveGrapher = False
                            alGraph = New ArrayList
                        End If
                    End If
            End Select

            ' In recap matrix mode, sections 5 to 10 clear columns 1 to 6 of dAuditReconTotals row
            ' iSection − 3. Section 5 thus clears row 2, the row section 3 reads and section 5
            ' wrote above.
            If bAuditRecapWasTrue And bIsOutputMatrix Then
                If iSection > 4 Then
                    For i = 1 To 6
                        'reset value to 0 for next time
                        dAuditReconTotals(iSection - 3, i) = 0
                    Next i
                End If
            End If
            ' Every new-format call ends with graph output off and sGrapher empty, so the values
            ' set above take effect only for calls made during this pass.
            bSaveGrapher = False
            sGrapher = ""
            bmFormReportViewShowOkayToGraphMessage = False
            sGrapher = ""
        End If '//If bUseNewTBFormat Then :

    End Sub
End Class
