' Opens a schedule for the record behind a double-clicked ListView1 row, and sets the date picker
' DP1 from a restriction month. The double-click handler maps the clicked row to a record and
' unpacks it into samRecord. For AutoConvert records (field 56 = "Y") it offers a month-by-month
' choice list, blanks paydown, balance and rate entries after the chosen month, and builds a
' delimited line for modfunFASBLoanPaymentStream501, which then feeds Excel on a worker thread;
' other records open the VALREREL form. Around this work it swaps shared module values
' (smUSCchoice and its working file names, alGraph, the multiple-fees flag, bmUSCcrossapp,
' ibShortCount, the retro view settings). It puts them back on the normal, cancel and error paths.
Partial Public Class FormVALREREL502Retro
    Inherits MasterForm

    ''' <summary>
    ''' Calculation date held as a string whose characters from index 6 are read as the four-digit
    ''' year. Its month drives the "Current month" option and the months-elapsed count for that
    ''' choice.
    ''' </summary>
    Private sCalcDateRetain As String

    Private Sub ListView1_DoubleClick(sender As Object, e As EventArgs) Handles ListView1.DoubleClick

        ' Start from the defaults: no particular schedule row and no paydown cut-off. The same
        ' values are set again at skipout6, so nothing else sees a leftover selection.
        ModFASBUSCLoans501.iRetroViewWhichSchedule = 0
        ModFASBUSCLoans501.iRetroViewScheduleShowMaxPaydownsRow = 9999

        If ListView1.Items.Count = 0 Then
            Exit Sub
        End If

        ' In totals-only mode the list holds subtotals. Only the sample first row, recognised by
        ' its exact caption, may open a schedule.
        If bAlwaysDoTotalsOnly = True Then
            qsubGetListViewIndex(ListView1)
            If Not (qIndex = 0 And ListView1.Items(0).SubItems(0).Text = "SubTotals Only:  First record is shown as a sample") Then
                Exit Sub
            End If
        End If


        Dim iNumRec As Integer = 0
        Dim iRVIbShortCountSave As Integer

        ' Saved so the value can be put back at skipout6, whatever the schedule or form opened
        ' below does with it.
        iRVIbShortCountSave = ibShortCount

        qsubGetListViewIndex(ListView1)

        Dim iThisIndex As Integer = qIndex
        Dim sThisIndex As String = ""

        ' alindex maps each list row to a position in almRecords, and "NO" marks a row with no
        ' record behind it. A missing or non-numeric entry throws and ends the handler quietly.
        Try
            sThisIndex = alindex.Item(iThisIndex)
            If UCase(sThisIndex) = "NO" Then Exit Sub
            iThisIndex = CInt(sThisIndex)
        Catch ex As Exception
            Exit Sub
        End Try

        ' Reject an index outside almRecords before unpacking.
        If iThisIndex < 0 Then Exit Sub
        If iThisIndex >= almRecords.Count Then Exit Sub

        Dim sUSCchoiceSave As String = Nothing
        Dim alGraph226 As ArrayList = Nothing
        Dim bSaveFASB315CreateMultiple As Boolean = bmVALREREL10CreateMultipleRecordsForMultipleFees

        Try

            ' modUnpack fills samRecord from the packed record. Field 30, the ID, is passed
            ' through modfunRemoveDiamondsFromID and trimmed before it is shown or passed on.
            modUnpack(almRecords.Item(iThisIndex))
            samRecord(30) = Trim(modfunRemoveDiamondsFromID(samRecord(30), False))
            'AutoConvert
            If samRecord(56) = "Y" Then
                ' Each option is a label and a description joined by cmChar. Option 0 is the plain
                ' schedule, option 1 the current month, and options 2 onward one per schedule
                ' month; the chosen number is decoded on that basis after the box closes.
                alFormOptionArray = New ArrayList

                ' Fields 57, 58 and 59 hold per-month paydowns, balances and rate changes
                ' separated by smdot. With an empty field the two-slot default stays, and its
                ' blank slots count as zero or empty, so the lookup functions supply every month.
                Dim arrFASB(1) As String
                If samRecord(57) <> "" Then
                    arrFASB = Split(samRecord(57), smdot, -1, CompareMethod.Text)
                End If
                Dim arrFASBBal(1) As String
                If samRecord(58) <> "" Then
                    arrFASBBal = Split(samRecord(58), smdot, -1, CompareMethod.Text)
                End If
                Dim arrFASBPOfee(1) As String
                If samRecord(59) <> "" Then
                    arrFASBPOfee = Split(samRecord(59), smdot, -1, CompareMethod.Text)
                End If

                alFormOptionArray.Add("Scheduled payments" & cmChar & "No Balance changes")

                Dim sDetlRow As String
                ' The year comes from characters 7 to 10 of the calculation date; "06/30/2024"
                ' gives "2024" after the full month name.
                Dim sCalcDat As String = modFunGetAlphaFullMonth(sCalcDateRetain) & ", " & sCalcDateRetain.Substring(6, 4)
                sDetlRow = "Current month" & cmChar & "All activity thru period ending " & sCalcDat
                ' A record whose start month (field 3) is after the calculation month has no
                ' elapsed months yet, so the option text is changed.
                If modDateYYMM(samRecord(3)) > modDateYYMM(sCalcDateRetain) Then
                    sDetlRow = "Current month" & cmChar & "Record has not begun amortizing. Shedule will be for all future months."
                End If

                alFormOptionArray.Add(sDetlRow)

                ' A positive field 60 adds one leading month to the list. Array slots are then
                ' read at i - dSingleMonth so stored entries still line up with scheduled months.
                Dim dSingleMonth As Integer = 0
                If CInt(samRecord(60)) > 0 Then
                    dSingleMonth = 1
                End If

                ' Term is field 7 unless field 17 is non-zero. For example, field 7 = 60 and field
                ' 17 = 48 gives 48 rows, or 49 with the extra month.
                iNumRec = CInt(samRecord(7))
                If samRecord(17) <> 0 Then iNumRec = CInt(samRecord(17))
                Dim sFirstDatePaidTo As String = modfunFASBCreateFirstPaidToDate(samRecord(3), samRecord(44))

                ' With the extra month, the first paid-to date is recomputed while field 56 is
                ' blank, so that call sees the record without the AutoConvert flag. The flag is
                ' restored at once because later steps test it.
                If dSingleMonth <> 0 Then
                    samRecord(56) = ""
                    sFirstDatePaidTo = modfunFASBCreateFirstPaidToDate(samRecord(3), samRecord(44))
                    samRecord(56) = "Y"
                End If
                Dim dtRunningDate As Date = modGetDate(sFirstDatePaidTo, True)

                ' One option row per month, dated from dtRunningDate. Each row describes the
                ' scheduled payment plus any paydown, balance and rate change for that month.
                For i = 1 To (iNumRec + dSingleMonth)
                    Dim sFirstDatePaidToPlusOne As String = ChangeDateToString(dtRunningDate, True)
                    Dim sMonth As String = modFunGetAlphaMonth(sFirstDatePaidToPlusOne)
                    Dim sDetlRowZZ As String = "Scheduled"
                    Dim sPaydown As String = ""
                    ' Within the array, a non-zero stored paydown wins. Otherwise, and past the
                    ' array, modfunGetRetroPaydownAmountFromFASBarray is asked for the month by
                    ' loan ID. Negative amounts go through modbrackets for display.
                    If i <= UBound(arrFASB) Then
                        sPaydown = ""
                        If arrFASB(i - dSingleMonth) <> 0 Then
                            sPaydown = arrFASB(i - dSingleMonth)
                        Else
                            sPaydown = modfunGetRetroPaydownAmountFromFASBarray(samRecord(30), sFirstDatePaidToPlusOne)
                        End If
                        If sPaydown <> "" Then
                            If CDbl(sPaydown) < 0 Then
                                sPaydown = modbrackets(CDbl(sPaydown))
                            End If
                            sDetlRowZZ = sDetlRowZZ & " plus a Balance change of: " & sPaydown
                        End If
                    Else
                        sPaydown = ""
                        sPaydown = modfunGetRetroPaydownAmountFromFASBarray(samRecord(30), sFirstDatePaidToPlusOne)
                        If sPaydown <> "" Then
                            If CDbl(sPaydown) < 0 Then
                                sPaydown = modbrackets(CDbl(sPaydown))
                            End If
                            sDetlRowZZ = sDetlRowZZ & " plus a Balance change of: " & sPaydown
                        End If
                    End If
                    ' Balances follow the same precedence. A stored non-zero balance is shown as a
                    ' new balance from which the paydown is derived; otherwise the balance lookup
                    ' supplies the text.
                    If i - dSingleMonth <= UBound(arrFASBBal) Then
                        If arrFASBBal(i - dSingleMonth) <> 0 Then
                            sDetlRowZZ = sDetlRowZZ & " with a new Balance: " & arrFASBBal(i - dSingleMonth) & " (the system will calculate the +/- Paydown amount)"
                        Else
                            sPaydown = modfunGetRetroBalanceAmountFromFASBarray(samRecord(30), sFirstDatePaidToPlusOne)
                            If sPaydown <> "" Then
                                If CDbl(sPaydown) < 0 Then
                                    sPaydown = modbrackets(CDbl(sPaydown))
                                End If
                                sDetlRowZZ = sDetlRowZZ & " with a Balance reduction of: " & sPaydown
                            End If
                        End If
                    Else
                        sPaydown = ""
                        sPaydown = modfunGetRetroBalanceAmountFromFASBarray(samRecord(30), sFirstDatePaidToPlusOne)
                        If sPaydown <> "" Then
                            If CDbl(sPaydown) < 0 Then
                                sPaydown = modbrackets(CDbl(sPaydown))
                            End If
                            sDetlRowZZ = sDetlRowZZ & " with a new Balance: " & sPaydown & " (the system will calculate the +/- Paydown amount)"
                        End If
                    End If

                    ' The extra leading month replaces whatever text was built with the single
                    ' word Accrual.
                    If i = 1 And dSingleMonth <> 0 Then
                        sDetlRowZZ = "Accrual"
                    End If

                    ' Rate changes use the same order, but an empty slot rather than zero means
                    ' none. They are shown to five decimals, so 4.25 becomes 4.25000.
                    Dim sFASBPOfee As String = ""
                    If i <= UBound(arrFASBPOfee) Then
                        sFASBPOfee = ""
                        If arrFASBPOfee(i - dSingleMonth) <> "" Then
                            sFASBPOfee = arrFASBPOfee(i - dSingleMonth)
                        Else
                            sFASBPOfee = modfunGetRetroRateChangeFromFASBarray(samRecord(30), sFirstDatePaidToPlusOne)
                        End If
                        If sFASBPOfee <> "" Then
                            sDetlRowZZ = sDetlRowZZ & "  plus rate change to: " & Format(CDbl(sFASBPOfee), "#0.00000")
                        End If
                    Else
                        sFASBPOfee = ""
                        sFASBPOfee = modfunGetRetroRateChangeFromFASBarray(samRecord(30), sFirstDatePaidToPlusOne)
                        If sFASBPOfee <> "" Then
                            sDetlRowZZ = sDetlRowZZ & "  plus rate change to: " & Format(CDbl(sFASBPOfee), "#0.00000")
                        End If
                    End If

                    ' From the month of the payoff date in field 36 onward, the row reads Early
                    ' Payoff Date. The list stops after that row, so no month past payoff can be
                    ' chosen.
                    Dim bXPayoff As Boolean = False
                    If Trim(samRecord(36)) <> "" Then
                        If modDateYYMM(sFirstDatePaidToPlusOne) >= modDateYYMM(samRecord(36)) Then
                            bXPayoff = True
                            sDetlRowZZ = "Early Payoff Date"
                        End If
                    End If
                    ' Label example: row 3 in 2024 gives "003 - 2024-" followed by the month text
                    ' from modFunGetAlphaMonth.
                    alFormOptionArray.Add(Format(i, "000") & " - " & sFirstDatePaidToPlusOne.Substring(6, 4) & "-" & sMonth & cmChar & sDetlRowZZ)

                    If bXPayoff = True Then
                        Exit For
                    End If

                    dtRunningDate = modAddTime(dtRunningDate, 1, 1)
                Next

                ' Help text for the option box. The part after the last blank line passes the Thru
                ' Month and View choices headings, each followed by a number, to qfunOptionBox.
                Dim sFmsg As String = smFeed
                sFmsg = sFmsg & "If Balance entries exist," & smFeed
                sFmsg = sFmsg & "     First run the schedule using ""SCHEDULED payments - No Balance changes""." & smFeed
                sFmsg = sFmsg & "     Then run it again selecting the first Balance change month." & smFeed
                sFmsg = sFmsg & "          Doing so helps understand what happens when a change occurs." & smFeed
                sFmsg = sFmsg & smFeed
                sFmsg = sFmsg & "Auditing:  Select the appropriate month, such as the final month of your fiscal year so that the schedule does not ""muddy up"" what happened through that month with adjustments resulting from subsequent month Balance changes.  You might also want to set the Calendar to the same month and year in order for the import screen amounts to agree with the schedule." & smFeed
                sFmsg = sFmsg & smFeed
                sFmsg = sFmsg & cmBold & "PROSPECTIVE AND RETROSPECTIVE calculations" & smFeed
                sFmsg = sFmsg & "SCHEDULED payments are estimated or initially contracted repayment amounts of " & sParOrPrincipal & "." & smFeed
                sFmsg = sFmsg & "     If no Balance changes are encountered, deferral recognition is based on the SCHEDULED payment." & smFeed
                sFmsg = sFmsg & "SCHEDULED payments represent PROSPECTIVE calculations." & smFeed
                sFmsg = sFmsg & smFeed
                sFmsg = sFmsg & "Every month having a Balance change instructs the schedule to recalculate an Effective Interest Rate based on a revised cash flow." & smFeed
                sFmsg = sFmsg & cmItalic & cmFont08 & "     (if repayment is P&I, the system also assigns a new P&I based on " & sParOrPrincipal & " balance and remaining Term for subsequent months)" & smFeed
                sFmsg = sFmsg & "     Monthly deferral recognition is recalculated for ALL rows, including prior rows." & smFeed
                sFmsg = sFmsg & "This recalculation represents RETROSPECTIVE calculations, i.e., redoing every month whenever actual " & sParOrPrincipal & " reduction becomes known.  Additional or less recognition needs to be taken when compared to that which was originally booked in a prior period(s).  The additional or less recognition will be added to normal deferral recognition for the month containing the Balance change which has not already been booked." & smFeed
                sFmsg = sFmsg & smFeed
                sFmsg = sFmsg & cmChar
                sFmsg = sFmsg & "Thru Month" & cmChar
                sFmsg = sFmsg & "140" & cmChar
                sFmsg = sFmsg & "View choices" & cmChar
                sFmsg = sFmsg & "10"
                ' A response of "C" cancels and jumps to skipout6. No module setting has been
                ' swapped at that point, so resetting the shared lists is enough.
                Dim pFmsgResponse As String = ModForm.qfunOptionBox(Me, sFmsg, "Report Selection", "C", "C", "", True)
                If pFmsgResponse = "C" Then
                    GoTo skipout6
                End If
                ' smHelpDescription carries the chosen option's position. Option 0 gives 9999,
                ' which the block below leaves alone, so nothing is trimmed. Option 1 counts
                ' months from the start date to the calculation date. Option n of 2 or more is
                ' schedule row n - 1.
                Select Case CInt(smHelpDescription)
                    Case 0
                        iRetroViewWhichSchedule = 9999
                    Case 1
                        iRetroViewWhichSchedule = 0
                        Dim dtFirstCalcDate As Date = modGetDate(samRecord(3), True)
                        Dim dtSecondCalcDate As Date = modGetDate(sCalcDateRetain, True)
                        ' If modCalcPeriod returns 3, the chosen row is 4, or 5 with the extra
                        ' month. A gap longer than the term is capped at the term, and a start
                        ' after the calculation date gives 0.
                        Dim lLongNu As Long = modCalcPeriod(dtFirstCalcDate, dtSecondCalcDate, 1)
                        If lLongNu >= 0 Then
                            If lLongNu > iNumRec Then lLongNu = iNumRec
                            iRetroViewWhichSchedule = lLongNu + 1
                            iRetroViewWhichSchedule = iRetroViewWhichSchedule + dSingleMonth
                        Else
                            iRetroViewWhichSchedule = 0
                        End If
                    Case Is > 1
                        iRetroViewWhichSchedule = CInt(smHelpDescription) - 1
                End Select

                ' For a chosen row before the last, every stored entry after that month is blanked
                ' and written back to fields 57 to 59, so later changes stay out of the schedule.
                ' The whole term is then requested, with the chosen row as the paydown cut-off.
                ' For example, row 4 with UBound 10 and no extra month blanks slots 5 to 10.
                If iRetroViewWhichSchedule > 0 And iRetroViewWhichSchedule < 9999 Then
                    If iRetroViewWhichSchedule < (iNumRec + dSingleMonth) Then
                        If samRecord(57) <> "" Then
                            If UBound(arrFASB) > iRetroViewWhichSchedule Then
                                For i = (iRetroViewWhichSchedule + 1 - dSingleMonth) To UBound(arrFASB)
                                    arrFASB(i) = "0"
                                Next
                                samRecord(57) = Join(arrFASB, smdot)
                            End If
                        End If
                        If samRecord(58) <> "" Then
                            If UBound(arrFASBBal) > iRetroViewWhichSchedule Then
                                For i = (iRetroViewWhichSchedule + 1 - dSingleMonth) To UBound(arrFASBBal)
                                    arrFASBBal(i) = "0"
                                Next
                                samRecord(58) = Join(arrFASBBal, smdot)
                            End If
                        End If
                        If samRecord(59) <> "" Then
                            If UBound(arrFASBPOfee) > iRetroViewWhichSchedule Then
                                For i = (iRetroViewWhichSchedule + 1 - dSingleMonth) To UBound(arrFASBPOfee)
                                    arrFASBPOfee(i) = ""
                                Next
                                samRecord(59) = Join(arrFASBPOfee, smdot)
                            End If
                        End If
                        iRetroViewScheduleShowMaxPaydownsRow = iRetroViewWhichSchedule
                        iRetroViewWhichSchedule = iNumRec + 1
                    End If
                End If

            End If

            ' Choices 9, 10 and 11 clear field 15 and copy field 23 into field 19 before the
            ' choice is remapped.
            Select Case smUSCchoice
                Case "9", "10", "11"
                    samRecord(15) = ""
                    samRecord(19) = samRecord(23)
            End Select

            ' smUSCchoice is shared. It is remapped for this run (13 and 40 to 5, 10 and 11 to 2,
            ' anything else to 1) and restored from this copy afterward and in the error handler.
            sUSCchoiceSave = smUSCchoice

            'AutoConvert
            Select Case sUSCchoiceSave
                Case "13", "40"
                    smUSCchoice = "5"
                Case "10"
                    smUSCchoice = "2"
                Case "11"
                    smUSCchoice = "2"
                Case Else
                    smUSCchoice = "1"
            End Select

            ' Records marked SL in field 53 are rewritten in place before the run. Field 3 becomes
            ' the first paid-to date, field 8 moves to field 4, several fields are cleared or
            ' zeroed, field 12 gets a far-future date, the ID gains a "Loan ID: " prefix, and the
            ' choice becomes 7.
            If samRecord(53) <> "" AndAlso UCase(samRecord(53)) = "SL" Then
                samRecord(3) = modfunFASBCreateFirstPaidToDate(samRecord(3), samRecord(44))
                samRecord(4) = samRecord(8)
                samRecord(5) = "0.00"
                samRecord(6) = "1"
                samRecord(7) = samRecord(7)
                samRecord(8) = ""
                samRecord(12) = "12/31/2199"
                samRecord(18) = ""
                samRecord(19) = "0.00"
                samRecord(20) = "0"
                samRecord(21) = ""
                samRecord(14) = ""
                Dim sID As String = samRecord(30)
                samRecord(30) = "Loan ID: " & sID
                smUSCchoice = "7"
            End If

            ' Working file names follow the temporary choice, and bmUSCcrossapp stays True until
            ' skipout6.
            modsetVALRERELWorkingFileNames(smUSCchoice)
            bmUSCcrossapp = True
            'reset the alGraph values
            alGraph226 = New ArrayList
            ' Graph data is moved aside so the run starts with an empty alGraph; it is copied back
            ' afterward.
            If alGraph.Count > 0 Then
                alGraph226.AddRange(alGraph)
                alGraph = New ArrayList
            End If
            'AutoConvert
            If samRecord(56) = "Y" Then
                ' Field 20 is rebuilt from field 44 with suffixes. It gets "-" plus field 51
                ' unless field 51 is 360 and field 52 is zero. It gets "-C" when field 52 is
                ' positive, which also copies field 52 into field 2. For example, "M" with 365 and
                ' 0 gives "M-365".
                samRecord(20) = samRecord(44)
                samRecord(1) = samRecord(35)
                If samRecord(51) = "360" And CDbl(samRecord(52)) = 0 Then
                Else
                    samRecord(20) = samRecord(20) & "-" & samRecord(51)
                End If
                If CDbl(samRecord(52)) > 0 Then
                    samRecord(20) = samRecord(20) & "-C"
                    samRecord(2) = samRecord(52)
                End If

                Dim strLoanID As String = samRecord(30)
                Dim strLoanIDTest As String = strLoanID
                ' A trailing asterisk on the ID is dropped, and one-character IDs are left as they
                ' are.
                If Len(strLoanIDTest) > 1 Then
                    Try
                        If strLoanIDTest.Substring(Len(strLoanIDTest) - 1, 1) = "*" Then
                            strLoanID = Trim(strLoanIDTest.Substring(0, Len(strLoanIDTest) - 1))
                        End If
                    Catch
                        strLoanID = samRecord(30)
                    End Try
                End If

                ' The ID and record fields are joined with cmChar in a fixed positional order,
                ' with two single-space entries holding places. The result is the one line handed
                ' to modfunFASBLoanPaymentStream501.
                strLoanID = strLoanID & cmChar
                strLoanID = strLoanID & samRecord(3) & cmChar
                strLoanID = strLoanID & samRecord(7) & cmChar
                strLoanID = strLoanID & samRecord(4) & cmChar
                strLoanID = strLoanID & samRecord(5) & cmChar
                strLoanID = strLoanID & samRecord(23) & cmChar
                strLoanID = strLoanID & samRecord(1) & cmChar
                strLoanID = strLoanID & samRecord(2) & cmChar
                strLoanID = strLoanID & samRecord(20) & cmChar
                strLoanID = strLoanID & samRecord(17) & cmChar
                strLoanID = strLoanID & " " & cmChar
                strLoanID = strLoanID & " " & cmChar
                strLoanID = strLoanID & samRecord(31) & cmChar
                strLoanID = strLoanID & samRecord(32) & cmChar
                strLoanID = strLoanID & samRecord(36) & cmChar
                Dim strmsg As String = "Generating schedule for Term of " & Format(iNumRec, "#0") & " months"
                qsubDoing(True, strmsg)
                Dim alFASBArray As New ArrayList
                alFASBArray.Add(strLoanID)
                ' The multiple-records flag is forced off only for this call and then restored.
                ' The error handler also restores it if the call throws.
                bSaveFASB315CreateMultiple = bmVALREREL10CreateMultipleRecordsForMultipleFees
                bmVALREREL10CreateMultipleRecordsForMultipleFees = False
                alFASBArray = modfunFASBLoanPaymentStream501("12/31/2199", False, alFASBArray, 0)
                bmVALREREL10CreateMultipleRecordsForMultipleFees = bSaveFASB315CreateMultiple

                ' With fewer than two error entries, the Excel output runs on oThread behind a
                ' progress bar. Otherwise every entry is shown, one per line.
                If alFASBErrors.Count < 2 Then
                    qsubDoing(False, "")
                    oThread = New System.Threading.Thread(AddressOf psubOpenExcelThreadStart)
                    qsubPBarStartoThread(Me, "Populate Excel")

                Else
                    strLoanID = smFeed
                    For x = 0 To alFASBErrors.Count - 1
                        strLoanID = strLoanID & alFASBErrors(x) & smFeed
                    Next
                    qsubOK(strLoanID, "Error")
                End If

                ' Error and ID lists are cleared here and again at skipout6, so the next run
                ' starts empty.
                qsubDoing(False, "")
                alFASBErrors = New ArrayList
                alVALREREL501IDs = New ArrayList

            Else
                ' Non-AutoConvert records open the VALREREL form instead, with the same temporary
                ' override of the multiple-records flag.
                bSaveFASB315CreateMultiple = bmVALREREL10CreateMultipleRecordsForMultipleFees
                bmVALREREL10CreateMultipleRecordsForMultipleFees = False
                qfunOpenAForm(Me, "VALREREL")
                bmVALREREL10CreateMultipleRecordsForMultipleFees = bSaveFASB315CreateMultiple
            End If
            'rebuild the alGraph values
            If alGraph226.Count > 0 Then
                alGraph = New ArrayList
                alGraph.AddRange(alGraph226)
            Else
                alGraph = New ArrayList
            End If
            ' Restore the user's choice and its working file names, then reapply the report number
            ' and ListView1 font sizing.
            smUSCchoice = sUSCchoiceSave
            modsetVALRERELWorkingFileNames(smUSCchoice)
            imRVWidthReportNumber = 1
            alModColorChangeFontsForTheseForms = New ArrayList
            alModColorChangeFontsForTheseForms.Add(ListView1)
            psubModColorSetFontSizes()
            ModForm.qsubMoveCursor(alMoveCursorArray)
            Me.Cursor = Cursors.Default


        Catch ex As Exception
            ' A failure after unpacking restores the flag, the graph data and the choice, each
            ' only if its saved copy exists. It then shows the message and continues into
            ' skipout6.
            ex.ToString()
            bmVALREREL10CreateMultipleRecordsForMultipleFees = bSaveFASB315CreateMultiple
            If alGraph226 IsNot Nothing Then
                alGraph = New ArrayList
                alGraph.AddRange(alGraph226)
            End If
            If sUSCchoiceSave IsNot Nothing Then
                smUSCchoice = sUSCchoiceSave
                modsetVALRERELWorkingFileNames(smUSCchoice)
            End If
            qsubDoing(False, "")
            qsubOK(ex.Message, "Error")
        End Try


' Reached after success, cancel or error. It resets the shared lists and the cross-app flag,
' restores ibShortCount, and returns the retro view settings to their defaults.
skipout6:
        qsubDoing(False, "")
        alFASBErrors = New ArrayList
        alVALREREL501IDs = New ArrayList
        bmUSCcrossapp = False

        ibShortCount = iRVIbShortCountSave

        iRetroViewWhichSchedule = 0
        iRetroViewScheduleShowMaxPaydownsRow = 9999

    End Sub


    ''' <summary>
    ''' Sets DP1 to the month in sCalendarRestrictionDate, whose first six characters are read as
    ''' year then month.
    ''' </summary>
    Private Sub psubSetNewCalendarDate()
        ' An exception while building the date is ignored, leaving DP1 as it was.
        Try
            ' "202303" gives "03/01/2023".
            Dim strNewDate As String = sCalendarRestrictionDate.Substring(4, 2) & "/01/" & sCalendarRestrictionDate.Substring(0, 4)
            ' In the same month as smDate, smDate's own day is kept. Otherwise the month's last
            ' day is used, so 03/01/2023 becomes 03/31/2023; Date.DaysInMonth handles leap years.
            If modDateYYMM(strNewDate) = modDateYYMM(smDate) Then
                strNewDate = smDate
            Else
                Dim dtTemp As Date = modGetDate(strNewDate, True)
                Dim iDaysInTheMonth As Integer = Date.DaysInMonth(dtTemp.Year, dtTemp.Month)
                strNewDate = strNewDate.Substring(0, 2) & "/" & Format(iDaysInTheMonth, "00") & "/" & strNewDate.Substring(6, 4)
            End If

            DP1.Value = modGetDate(strNewDate, True)
            DP1.Refresh()
        Catch

        End Try
    End Sub

End Class
