' Opens a schedule or report for the record behind a double-clicked list row, and re-runs the
' screen's schedule after a date change or a second-pass request. On a double-click, the row is
' mapped through alindex to a packed record in almRecords, which is unpacked into samRecord. For
' scheduled records (field 56 = "Y"), the user picks a month from a generated list, later entries
' are cleared, and a rebuilt record goes through modfunFASBLoanPaymentStream501 before Excel
' opens. Other records open the VALREREL form. Shared globals such as smUSCchoice, alGraph, the
' multiple-fee flag and the retro-view values are saved and restored around each run, and
' FARFORWARD resets them on every exit path. The date-picker and second-pass handlers move queued
' redo rows into alPastedArray and call btnf6_Click.
Option Strict Off
Option Explicit On

Partial Public Class FormVALREREL501Retro
    Inherits MasterForm


    ''' <summary>
    ''' Opens the schedule or form for the double-clicked row. The retro-view globals are reset
    ''' first so a previous run's selection cannot carry over. Each row index is looked up in
    ''' alindex, which holds either a position in almRecords or the text "NO" for rows that are not
    ''' records.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        iRetroViewWhichSchedule = 0
        iRetroViewScheduleShowMaxPaydownsRow = 9999
        If ListView1.Items.Count = 0 Then Exit Sub
        ' In totals-only mode, only row 0 carrying the sample-record caption may be opened; any
        ' other row exits here without action.
        If bAlwaysDoTotalsOnly = True Then
            qsubGetListViewIndex(ListView1)
            If Not (qIndex = 0 And ListView1.Items.Item(0).SubItems(0).Text = "SubTotals Only:  First record is shown as a sample") Then Exit Sub
        End If
        Dim itotalrows As Integer = 0
        ' ibShortCount is saved here and put back at FARFORWARD, so changes made during the run do
        ' not outlast it.
        Dim ibShortCountSave As Integer = ibShortCount
        Dim j As Integer = 0
        qsubGetListViewIndex(ListView1)
        j = qIndex
        Dim tempindex As String = ""
        ' Any failure reading alindex, such as a position past its end or a non-numeric entry, is
        ' treated as nothing to open.
        Try
            tempindex = alindex.Item(j)
            If UCase(tempindex) = "NO" Then Exit Sub
            j = CInt(tempindex)
        Catch ex As Exception
            Exit Sub
        End Try
        ' A negative or too-large position exits before any shared state is touched.
        If j < 0 Then Exit Sub
        If j >= almRecords.Count Then Exit Sub
        ' These three values are what the Catch block restores if building the schedule fails part
        ' way.
        Dim sChoiceBefore As String = smUSCchoice
        Dim bFeesBefore As Boolean = bmVALREREL10CreateMultipleRecordsForMultipleFees
        Dim alGraphBefore As ArrayList = alGraph
        Try

            ' modUnpack fills samRecord from the packed record. Every later step reads and
            ' rewrites samRecord by field index, so these fields are a working copy for this run.
            modUnpack(CStr(almRecords.Item(j)))
            samRecord(30) = Trim(modfunRemoveDiamondsFromID(samRecord(30), False))
            ' Field 56 equal to "Y" selects the scheduled path, which asks the user which month to
            ' view through; any other value goes straight to opening the VALREREL form.
            If samRecord(56) = "Y" Then
                alFormOptionArray = New ArrayList
                ' Each per-month array defaults to two empty slots when its field is blank;
                ' otherwise the field is split on smDOT. For example, "0" & smDOT & "500" gives
                ' UBound 1, with slot 1 holding "500".
                Dim sSchedPaydownArray(0 To 1) As String
                If samRecord(57) <> "" Then
                    sSchedPaydownArray = Split(samRecord(57), smDOT, -1, CompareMethod.Text)
                End If

                Dim sSchedNewBalanceArray(0 To 1) As String
                If samRecord(58) <> "" Then
                    sSchedNewBalanceArray = Split(samRecord(58), smDOT, -1, CompareMethod.Text)
                End If

                Dim sSchedNewRateArray(0 To 1) As String
                If samRecord(59) <> "" Then
                    sSchedNewRateArray = Split(samRecord(59), smDOT, -1, CompareMethod.Text)
                End If
                ' Entries are caption and description joined by cmChar. Their order matters
                ' because the chosen index maps back to them: 0 is scheduled-only, 1 is the
                ' current month, and 2 onward is one entry per schedule month.
                alFormOptionArray.Add("Scheduled payments" & cmChar & "No Balance changes")

                Dim sMonth As String = modFunGetAlphaFullMonth(sCalcDateRetain) & ", " & sCalcDateRetain.Substring(6, 4)
                Dim sThruMonth As String = "Current month" & cmChar & "All activity thru period ending " & sMonth
                ' When the record's start month (field 3) is later than the calculation month, the
                ' current-month option instead describes a schedule of future months only.
                If modDateYYMM(samRecord(3)) > modDateYYMM(sCalcDateRetain) Then
                    sThruMonth = "Current month" & cmChar & "Record has not begun amortizing. Shedule will be for all future months."
                End If
                alFormOptionArray.Add(sThruMonth)

                Dim iPadMonths As Integer = 0
                ' A positive field 60 adds one padding month at the front of the list. As a
                ' result, option month numbers run one ahead of the per-month array slots.
                If CInt(samRecord(60)) > 0 Then
                    iPadMonths = 1
                End If

                Dim counter As Integer = 0

                ' The row count comes from field 7, unless field 17 is non-zero, in which case
                ' field 17 is used.
                itotalrows = CInt(samRecord(7))
                If CDbl(samRecord(17)) <> 0 Then
                    itotalrows = CInt(samRecord(17))
                End If

                Dim sFirstPaidToDate As String = modfunFASBCreateFirstPaidToDate(samRecord(3), samRecord(44))
                ' For accrual records, the first paid-to date is recomputed with field 56 briefly
                ' blanked, then field 56 is set back to "Y" so the scheduled path continues.
                If iPadMonths <> 0 Then 'then this is an accrual loan

                    samRecord(56) = ""
                    sFirstPaidToDate = modfunFASBCreateFirstPaidToDate(samRecord(3), samRecord(44))
                    samRecord(56) = "Y"
                End If
                Dim dDateToUse As Date = modGetDate(sFirstPaidToDate, True)

                ' Builds one option line per month, starting at the first paid-to date and
                ' advancing one month per pass. Each line starts as "Scheduled" and gains paydown,
                ' new-balance and rate-change text. Each value comes from the record's own array
                ' when that slot is non-zero or non-blank; otherwise it comes from the FASB array
                ' lookup for this record ID and month.
                For counter = 1 To itotalrows + iPadMonths
                    Dim sNewCalcDate As String = ChangeDateToString(dDateToUse, True)
                    Dim sMonthOfThought As String = modFunGetAlphaMonth(sNewCalcDate)
                    Dim sComboString As String = "Scheduled"
                    Dim sFourthAmount As String = ""
                    If counter <= UBound(sSchedPaydownArray) Then
                        sFourthAmount = ""
                        If CDbl(sSchedPaydownArray(counter - iPadMonths)) <> 0 Then
                            sFourthAmount = sSchedPaydownArray(counter - iPadMonths)
                        Else
                            sFourthAmount = modfunGetRetroPaydownAmountFromFASBarray(samRecord(30), sNewCalcDate)
                        End If
                        If sFourthAmount <> "" Then
                            ' Negative amounts are shown through modbrackets.
                            If CDbl(sFourthAmount) < 0 Then sFourthAmount = modbrackets(CDbl(sFourthAmount))
                            sComboString = sComboString & " plus a Paydown: " & sFourthAmount
                        End If
                    Else
                        sFourthAmount = ""
                        sFourthAmount = modfunGetRetroPaydownAmountFromFASBarray(samRecord(30), sNewCalcDate)
                        If sFourthAmount <> "" Then
                            If CDbl(sFourthAmount) < 0 Then sFourthAmount = modbrackets(CDbl(sFourthAmount))
                            sComboString = sComboString & " plus a Paydown: " & sFourthAmount
                        End If
                    End If
                    ' The balance bound allows for iPadMonths, but the paydown and rate bounds do
                    ' not.
                    If counter - iPadMonths <= UBound(sSchedNewBalanceArray) Then
                        If CDbl(sSchedNewBalanceArray(counter - iPadMonths)) <> 0 Then
                            sComboString = sComboString & " with a new Balance: " & sSchedNewBalanceArray(counter - iPadMonths) & " (the system will calculate the +/- Paydown amount)"
                        Else
                            sFourthAmount = modfunGetRetroBalanceAmountFromFASBarray(samRecord(30), sNewCalcDate)
                            If sFourthAmount <> "" Then
                                If CDbl(sFourthAmount) < 0 Then sFourthAmount = modbrackets(CDbl(sFourthAmount))
                                sComboString = sComboString & " with a new Balance: " & sFourthAmount & " (the system will calculate the +/- Paydown amount)"
                            End If
                        End If
                    Else
                        sFourthAmount = ""
                        sFourthAmount = modfunGetRetroBalanceAmountFromFASBarray(samRecord(30), sNewCalcDate)
                        If sFourthAmount <> "" Then
                            If CDbl(sFourthAmount) < 0 Then sFourthAmount = modbrackets(CDbl(sFourthAmount))
                            sComboString = sComboString & " with a new Balance: " & sFourthAmount & " (the system will calculate the +/- Paydown amount)"
                        End If
                    End If
                    ' With a padding month, the first line is always labelled "Accrual", which
                    ' replaces the paydown and balance text; a rate change is still appended after
                    ' it.
                    If counter = 1 And iPadMonths <> 0 Then sComboString = "Accrual"
                    Dim sFifthAmount As String = ""
                    If counter <= UBound(sSchedNewRateArray) Then
                        sFifthAmount = ""
                        If sSchedNewRateArray(counter - iPadMonths) <> "" Then
                            sFifthAmount = sSchedNewRateArray(counter - iPadMonths)
                        Else
                            sFifthAmount = modfunGetRetroRateChangeFromFASBarray(samRecord(30), sNewCalcDate)
                        End If
                        If sFifthAmount <> "" Then
                            sComboString = sComboString & "  plus rate change to: " & Format(CDbl(sFifthAmount), "#0.00000")
                        End If
                    Else
                        sFifthAmount = ""
                        sFifthAmount = modfunGetRetroRateChangeFromFASBarray(samRecord(30), sNewCalcDate)
                        If sFifthAmount <> "" Then
                            sComboString = sComboString & "  plus rate change to: " & Format(CDbl(sFifthAmount), "#0.00000")
                        End If
                    End If

                    Dim bIWasPayoffDate As Boolean = False

                    ' A non-blank field 36 marks an early payoff. The first month at or after it
                    ' is relabelled "Early Payoff Date" and ends the list, so no later months are
                    ' offered.
                    If Trim(samRecord(36)) <> "" Then
                        Dim sFirstDAYsCurrentDate As String = sNewCalcDate
                        If modDateYYMM(sFirstDAYsCurrentDate) >= modDateYYMM(samRecord(36)) Then
                            bIWasPayoffDate = True
                            sComboString = "Early Payoff Date"
                        End If
                    End If
                    ' The counter is formatted to three digits, so month 7 becomes "007", followed
                    ' by the year and month name.
                    alFormOptionArray.Add(Format(counter, "000") & " - " & sNewCalcDate.Substring(6, 4) & "-" & sMonthOfThought & cmChar & sComboString)
                    If bIWasPayoffDate = True Then
                        Exit For
                    End If
                    dDateToUse = modAddTime(dDateToUse, 1, 1)
                Next counter

                ' Help text shown in the option box. The cmChar-separated values appended after
                ' the final blank line are passed to qfunOptionBox as they stand.
                Dim sInfo As String = ""
                sInfo = smFeed
                sInfo = sInfo & "If Balance entries exist," & smFeed
                sInfo = sInfo & "     First run the schedule using ""SCHEDULED payments - No Balance changes""." & smFeed
                sInfo = sInfo & "     Then run it again selecting the first Balance change month." & smFeed
                sInfo = sInfo & "          Doing so helps understand what happens when a change occurs." & smFeed
                sInfo = sInfo & smFeed
                sInfo = sInfo & "Auditing:  Select the appropriate month, such as the final month of your fiscal year so that the schedule does not ""muddy up"" what happened through that month with adjustments resulting from subsequent month Balance changes.  You might also want to set the Calendar to the same month and year in order for the import screen amounts to agree with the schedule." & smFeed
                sInfo = sInfo & smFeed
                sInfo = sInfo & cmBold & "PROSPECTIVE AND RETROSPECTIVE calculations" & smFeed
                sInfo = sInfo & "SCHEDULED payments are estimated or initially contracted repayment amounts of " & sParOrPrincipal & "." & smFeed
                sInfo = sInfo & "     If no Balance changes are encountered, deferral recognition is based on the SCHEDULED payment." & smFeed
                sInfo = sInfo & "SCHEDULED payments represent PROSPECTIVE calculations." & smFeed
                sInfo = sInfo & smFeed
                sInfo = sInfo & "Every month having a Balance change instructs the schedule to recalculate an Effective Interest Rate based on a revised cash flow." & smFeed
                sInfo = sInfo & cmItalic & cmFont08 & "     (if repayment is P&I, the system also assigns a new P&I based on " & sParOrPrincipal & " balance and remaining Term for subsequent months)" & smFeed
                sInfo = sInfo & "     Monthly deferral recognition is recalculated for ALL rows, including prior rows." & smFeed
                sInfo = sInfo & "This recalculation represents RETROSPECTIVE calculations, i.e., redoing every month whenever actual " & sParOrPrincipal & " reduction becomes known.  Additional or less recognition needs to be taken when compared to that which was originally booked in a prior period(s).  The additional or less recognition will be added to normal deferral recognition for the month containing the Balance change which has not already been booked." & smFeed
                sInfo = sInfo & smFeed
                sInfo = sInfo & cmChar
                sInfo = sInfo & "Thru Month" & cmChar
                sInfo = sInfo & "140" & cmChar
                sInfo = sInfo & "View choices" & cmChar
                sInfo = sInfo & "10"
                Dim ianswer As Integer
                ' An answer of "C" jumps to FARFORWARD and skips the report; otherwise the
                ' selected row index is read from smHelpDescription.
                Dim sAnswer As String = CStr(ModForm.qfunOptionBox(Me, sInfo, "Report Selection", "C", "C", "", True))
                If sAnswer = "C" Then GoTo FARFORWARD
                ianswer = CInt(smHelpDescription)
                ' Answer 0 sets 9999. Answer 1 takes the periods from the start date to the
                ' calculation date, capped at the row count, then adds one plus any padding month;
                ' for example, 4 periods on a 12-row accrual record gives 6. A negative period
                ' count gives 0. Answers 2 and up map to answer - 1.
                Select Case ianswer
                    Case 0    'show all scheduled payments
                        iRetroViewWhichSchedule = 9999
                    Case 1
                        iRetroViewWhichSchedule = 0
                        Dim dFirstDate As Date = modGetDate(samRecord(3), True)
                        Dim dCurrentThroughDate As Date = modGetDate(sCalcDateRetain, True)
                        Dim ib As Long = modCalcPeriod(dFirstDate, dCurrentThroughDate, 1)
                        If ib < 0 Then
                            iRetroViewWhichSchedule = 0
                        Else
                            If CInt(ib) > itotalrows Then ib = itotalrows
                            iRetroViewWhichSchedule = CInt(ib) + 1
                            iRetroViewWhichSchedule = iRetroViewWhichSchedule + iPadMonths
                        End If
                    Case Is > 1   'show catch-up schedule
                        iRetroViewWhichSchedule = ianswer - 1
                End Select
                ' For a chosen month short of the last, every paydown, balance and rate entry
                ' after that month is cleared and joined back into fields 57 to 59. The report
                ' then reflects only changes through that month. For example, month 3 with no
                ' padding zeroes slots 4 onward.
                If iRetroViewWhichSchedule > 0 And iRetroViewWhichSchedule < 9999 Then
                    If iRetroViewWhichSchedule < itotalrows + iPadMonths Then
                        If samRecord(57) <> "" Then
                            If UBound(sSchedPaydownArray) > iRetroViewWhichSchedule Then
                                For counter = iRetroViewWhichSchedule + 1 - iPadMonths To UBound(sSchedPaydownArray)
                                    sSchedPaydownArray(counter) = "0"
                                Next counter
                                samRecord(57) = Join(sSchedPaydownArray, smDOT)
                            End If
                        End If
                        If samRecord(58) <> "" Then
                            If UBound(sSchedNewBalanceArray) > iRetroViewWhichSchedule Then
                                For counter = iRetroViewWhichSchedule + 1 - iPadMonths To UBound(sSchedNewBalanceArray)
                                    sSchedNewBalanceArray(counter) = "0"
                                Next counter
                                samRecord(58) = Join(sSchedNewBalanceArray, smDOT)
                            End If
                        End If
                        If samRecord(59) <> "" Then
                            If UBound(sSchedNewRateArray) > iRetroViewWhichSchedule Then
                                For counter = iRetroViewWhichSchedule + 1 - iPadMonths To UBound(sSchedNewRateArray)
                                    sSchedNewRateArray(counter) = ""
                                Next counter
                                samRecord(59) = Join(sSchedNewRateArray, smDOT)
                            End If
                        End If
                        ' The chosen month is kept as the last row whose paydowns are shown, and
                        ' the view is set past the final row.
                        iRetroViewScheduleShowMaxPaydownsRow = iRetroViewWhichSchedule
                        iRetroViewWhichSchedule = CInt(itotalrows) + 1
                    Else
                    End If
                End If
                'call for the report
            End If
            ' For choices 9, 10 and 11, field 15 is blanked and field 19 takes field 23's value
            ' before the choice is remapped.
            Select Case smUSCchoice
                Case "9", "10", "11"
                    samRecord(15) = ""
                    samRecord(19) = samRecord(23)
            End Select
            ' The caller's choice is saved for restoring later. For this run it is remapped: 13
            ' and 40 become 5, 10 and 11 become 2, and every other value becomes 1.
            Dim sSaveVALRERELChoice As String = smUSCchoice
            Select Case smUSCchoice
                Case "13", "40"
                    smUSCchoice = "5"
                Case "10"
                    smUSCchoice = "2"
                Case "11"
                    smUSCchoice = "2"
                Case Else
                    smUSCchoice = "1"
            End Select
            ' Records whose field 53 is "SL" are rewritten into a fixed layout before use: the ID
            ' gets a "Loan ID: " prefix and the working choice is forced to 7.
            If samRecord(53) <> "" Then
                If UCase(samRecord(53)) = "SL" Then
                    samRecord(3) = modfunFASBCreateFirstPaidToDate(samRecord(3), samRecord(44))
                    samRecord(4) = samRecord(8)     'principal balance equals loan amount
                    samRecord(5) = "0.00"  'interest equals zero
                    samRecord(6) = "1"     'IST-617
                    samRecord(7) = samRecord(7)     'IST-617
                    samRecord(8) = ""      'amount financed (none)
                    samRecord(12) = "12/31/2199" 'maturity date
                    samRecord(18) = "" 'accrual date
                    samRecord(19) = "0.00"  'escrow is zero
                    samRecord(20) = "0"   'P&I is irrelevant
                    samRecord(21) = ""    'repayment is none
                    samRecord(14) = "" 'FBO is none
                    Dim sTemp10 As String = samRecord(30)
                    samRecord(30) = "Loan ID: " & sTemp10
                    smUSCchoice = "7"
                End If
            End If
            ' Working file names must match the final choice; they are set back to the saved
            ' choice after the run.
            modsetVALRERELWorkingFileNames(smUSCchoice)
            ' bmUSCcrossapp is raised only while the schedule or form is produced; FARFORWARD
            ' clears it.
            bmUSCcrossapp = True
            Dim alTempGraphArray As New ArrayList
            ' Existing graph entries are set aside and alGraph is emptied so this run starts from
            ' a fresh graph; the saved entries are put back afterwards.
            If alGraph.Count > 0 Then
                alTempGraphArray.AddRange(alGraph)
                alGraph = New ArrayList
            End If
            ' The scheduled path builds a fresh cmChar-delimited record and runs it through the
            ' FASB payment stream instead of opening the VALREREL form.
            If samRecord(56) = "Y" Then
                'create a new record from this one replacing a few
                samRecord(20) = samRecord(44)    'copy terminology
                samRecord(1) = samRecord(35)     'copy GL
                ' Field 20 takes field 44, with field 51 appended unless field 51 is "360" and
                ' field 52 is zero. "-C" is added when field 52 is positive, and in that case
                ' field 2 also takes field 52's value.
                If samRecord(51) = "360" And samRecord(52) = 0 Then
                Else
                    samRecord(20) = samRecord(20) & "-" & samRecord(51)  'combine term with terminology
                End If
                If CDbl(samRecord(52)) > 0 Then
                    samRecord(20) = samRecord(20) & "-C"  'is combined first pay int
                    samRecord(2) = samRecord(52)
                End If

                Dim sNewRetroID As String
                Dim sTemp As String
                sNewRetroID = samRecord(30)
                sTemp = sNewRetroID
                ' A single trailing asterisk is stripped from the ID; IDs of one character or less
                ' are kept as they are.
                If Len(sTemp) > 1 Then
                    Try
                        If sTemp.Substring(CInt(Len(sTemp) - 1), 1) = "*" Then sNewRetroID = Trim(sTemp.Substring(0, CInt(Len(sTemp) - 1)))
                    Catch
                        sNewRetroID = samRecord(30)
                    End Try
                End If

                'create a new record with original data in first screen along with schedule number
                'then unpack it and perform asbegin, fasb, and finally eomcalc from within this new record
                'then repack this new record in VALRERELReportDate file and call C index record number
                'athe first line should already exist in the VALRERELReportDate array.  If not, go to B index record itnumber and work down adding those.
                sNewRetroID = sNewRetroID & cmChar
                sNewRetroID = sNewRetroID & samRecord(3) & cmChar
                sNewRetroID = sNewRetroID & samRecord(7) & cmChar
                sNewRetroID = sNewRetroID & samRecord(4) & cmChar
                sNewRetroID = sNewRetroID & samRecord(5) & cmChar
                sNewRetroID = sNewRetroID & samRecord(23) & cmChar
                sNewRetroID = sNewRetroID & samRecord(1) & cmChar
                sNewRetroID = sNewRetroID & samRecord(2) & cmChar
                sNewRetroID = sNewRetroID & samRecord(20) & cmChar
                sNewRetroID = sNewRetroID & samRecord(17) & cmChar
                sNewRetroID = sNewRetroID & " " & cmChar
                sNewRetroID = sNewRetroID & " " & cmChar
                sNewRetroID = sNewRetroID & samRecord(31) & cmChar
                sNewRetroID = sNewRetroID & samRecord(32) & cmChar
                sNewRetroID = sNewRetroID & samRecord(36) & cmChar
                Dim smsg As String = "Generating schedule for Term of " & Format$(itotalrows, "#0") & " months"
                qsubDoing(True, smsg)
                Dim alTemp As New ArrayList
                alTemp.Add(sNewRetroID)
                Dim bSAVE As Boolean
                ' The multiple-fee flag is forced off for the payment-stream call, then restored
                ' to whatever it was before.
                bSAVE = bmVALREREL10CreateMultipleRecordsForMultipleFees
                bmVALREREL10CreateMultipleRecordsForMultipleFees = False
                alTemp = modfunFASBLoanPaymentStream501("12/31/2199", False, alTemp, 0)
                bmVALREREL10CreateMultipleRecordsForMultipleFees = bSAVE

                ' With fewer than two entries in alFASBErrors, Excel is populated on a background
                ' thread with a progress bar. With two or more, all entries are shown together in
                ' one message.
                If alFASBErrors.Count < 2 Then
                    qsubDoing(False, "")
                    oThread = New Threading.Thread(AddressOf psubOpenExcelThreadStart)
                    qsubPBarStartoThread(Me, "Populate Excel")
                Else
                    Dim sMsgInsert As String = smFeed
                    Dim ie As Integer
                    For ie = 0 To alFASBErrors.Count - 1
                        sMsgInsert = sMsgInsert & CStr(alFASBErrors.Item(ie)) & smFeed
                    Next ie
                    qsubOK(sMsgInsert, "Error")
                End If
                ' The error and ID lists are emptied after each run so the next double-click
                ' starts clean.
                qsubDoing(False, "")
                alFASBErrors = New ArrayList
                alVALREREL501IDs = New ArrayList
            Else
                ' Non-scheduled records open the VALREREL form directly, again with the
                ' multiple-fee flag off during the call.
                Dim bIsSave As Boolean
                bIsSave = bmVALREREL10CreateMultipleRecordsForMultipleFees
                bmVALREREL10CreateMultipleRecordsForMultipleFees = False
                qfunOpenAForm(Me, "VALREREL")
                bmVALREREL10CreateMultipleRecordsForMultipleFees = bIsSave

            End If
            ' Puts back the graph entries saved before the run; when none were saved, alGraph is
            ' left as a new empty list.
            If alTempGraphArray.Count > 0 Then
                alGraph = New ArrayList
                alGraph.AddRange(alTempGraphArray)
            Else
                alGraph = New ArrayList
            End If
            ' Restores the caller's choice and its working file names, then reapplies font sizes
            ' to ListView1.
            smUSCchoice = sSaveVALRERELChoice
            modsetVALRERELWorkingFileNames(smUSCchoice)
            imRVWidthReportNumber = 1   'reset to help a Report
            alModColorChangeFontsForTheseForms = New ArrayList
            alModColorChangeFontsForTheseForms.Add(ListView1)
            psubModColorSetFontSizes()
            ModForm.qsubMoveCursor(alMoveCursorArray)
            Cursor = Cursors.Default
        Catch ex As Exception
            ' Any exception ends the work with an error message. Control still falls through to
            ' FARFORWARD.
            ex.ToString()
            ' Restores the three values captured before the Try so the list screen keeps its own
            ' choice, files and graph.
            alGraph = alGraphBefore
            bmVALREREL10CreateMultipleRecordsForMultipleFees = bFeesBefore
            smUSCchoice = sChoiceBefore
            modsetVALRERELWorkingFileNames(smUSCchoice)
            qsubDoing(False, "")
            qsubOK(ex.Message, "Error")
        End Try
' Shared exit for success, cancel and error. It clears the progress display and lists, restores
' ibShortCount, and returns the cross-app flag and retro-view globals to their starting values.
FARFORWARD:
        qsubDoing(False, "")
        alFASBErrors = New ArrayList
        alVALREREL501IDs = New ArrayList
        ibShortCount = ibShortCountSave
        bmUSCcrossapp = False
        iRetroViewWhichSchedule = 0
        iRetroViewScheduleShowMaxPaydownsRow = 9999
        Exit Sub
    End Sub

    ''' <summary>
    ''' DP1_CloseUp sets this to a new empty list when the date moves to another month.
    ''' </summary>
    Dim alPass1Interest As ArrayList





    ''' <summary>
    ''' Re-runs the schedule only when a previous date exists, redo rows are queued, and the new
    ''' date is in a different month; a change within the same month does nothing.
    ''' </summary>
    Private Sub DP1_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles DP1.CloseUp
        'if they changed the date, look fo an array in which to redo
        Refresh()
        'load up alReDoArray and dont do the following if it is empty
        If sWasDate = "" Then Exit Sub
        If alReDoArray.Count <= 0 Then Exit Sub

        'make the date the right format to compare
        Dim sMDY As String
        sMDY = ChangeToMDY(DP1.Value.ToShortDateString())
        If modDateYYMM(sWasDate) = modDateYYMM(sMDY) Then Exit Sub

        ' bIAmLoaded is lowered while the font size, period count and interest list are reset,
        ' then raised again before the re-run.
        bIAmLoaded = False
        CBFontSize.Text = "1"
        iSecondPeriodMonths = 0
        alPass1Interest = New ArrayList
        bIAmLoaded = True

        ' Queued redo rows become the pasted rows for the re-run, and alReDoArray is emptied so
        ' the same rows are not queued twice.
        alPastedArray = New ArrayList
        alPastedArray.AddRange(alReDoArray)
        alReDoArray = New ArrayList

        ' bTheyPasted is False only for the duration of the F6 call and is set True once it
        ' returns.
        bTheyPasted = False
        Dim es As New System.EventArgs
        btnf6_Click(sender, es)   'call F6 to change the date and re-run the schedule
        bTheyPasted = True
    End Sub
    ''' <summary>
    ''' Performs the same re-run as a date change, but without the month check. bThisIsSecondPass is
    ''' raised only for the F6 call, and graph data is discarded afterwards.
    ''' </summary>
    Private Sub btnSecondPass_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        bThisIsSecondPass = True
        alPastedArray = New ArrayList
        alPastedArray.AddRange(alReDoArray)
        alReDoArray = New ArrayList

        bTheyPasted = False
        Dim es As New System.EventArgs
        btnf6_Click(sender, es)   'call F6 to change the date and re-run the schedule
        bTheyPasted = True
        bThisIsSecondPass = False
        alGraph = New ArrayList

    End Sub

    ''' <summary>
    ''' Keeps the F8, F2, report and copy menu items enabled exactly while LabelF8 is visible.
    ''' </summary>
    Private Sub LabelF8_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF8.VisibleChanged
        mmenuF8.Enabled = LabelF8.Visible
        mMenuF2.Enabled = LabelF8.Visible

        menuReportsThisScreen.Enabled = LabelF8.Visible
        menuReportsReportList.Enabled = LabelF8.Visible
        menuFileCopy.Enabled = LabelF8.Visible
    End Sub
    ''' <summary>
    ''' mmenuF11's enabled state follows LabelF11's visibility.
    ''' </summary>
    Private Sub LabelF11_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        mmenuF11.Enabled = LabelF11.Visible
    End Sub
End Class
