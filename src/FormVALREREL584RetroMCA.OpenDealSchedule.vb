' Handles a double-click on the list view by mapping the chosen row to a stored record, loading it
' into samRecord and producing a schedule for it. Records flagged in field 61 are refused with a
' message, and a record with a freeze date (field 66) first asks whether to use that date. Field
' 56 = "Y" records are turned into a single payment-stream line, run through
' modfunFASBLoanPaymentStream584 and sent to Excel on a worker thread; other records open the
' VALREREL form. Shared state (smUSCchoice, working file names, alGraph, the multiple-fee flag,
' iRetroColumns, sParOrPrincipal, ibShortCount) is changed for the run and put back afterwards,
' including on an exception.
Partial Public Class FormVALREREL584RetroMCA
    Inherits MasterForm

    Private Sub ListView1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick

        ' Both schedule-view settings are set to the same values on entry and again on exit, so
        ' each double-click starts and ends with them.
        iRetroViewWhichSchedule = 0
        iRetroViewScheduleShowMaxPaydownsRow = 99999

        If ListView1.Items.Count = 0 Then Exit Sub
        ' In totals-only mode the only row that may open a schedule is row 0 carrying the sample
        ' caption; any other selection exits.
        If bAlwaysDoTotalsOnly Then
            qsubGetListViewIndex(ListView1)
            If Not (qIndex = 0 And (ListView1.Items(0).SubItems(0).Text = "SubTotals Only:  First record is shown as a sample")) Then
                Exit Sub
            End If
        End If

        Dim iNumberPayments As Integer = 0
        ' Restored after the schedule work, whichever branch ran.
        Dim iSaveibShortCount As Integer = ibShortCount
        Dim sID As String
        qsubGetListViewIndex(ListView1)
        Dim iindex As Integer = qIndex
        sID = ""

        ' alindex maps the visible row to an index into almRecords. "NO" (any case) marks a row
        ' with no record. A failed lookup or a non-numeric value exits without a message.
        Try
            sID = alindex(iindex)
            If UCase(sID) = "NO" Then Exit Sub
            iindex = CInt(sID)
        Catch ex As Exception
            Exit Sub
        End Try
        If iindex >= 0 AndAlso iindex < almRecords.Count Then
            ' Captured before any change so the Catch below can put the choice and graph list
            ' back.
            Dim sChoiceBeforeTry As String = smUSCchoice
            Dim alGraphBeforeTry As ArrayList = alGraph
            Try

                ' Passed to the payment-stream call as its calculation date.
                Dim sSaveCalcDate As String = sCalcDate
                modUnpack(almRecords(iindex))

                ' A non-empty field 61 means no schedule can be made. "1" and "2" get specific
                ' reasons, any other value a general one.
                If samRecord(61) <> "" Then
                    Dim sMsg As String = smFeed
                    Select Case samRecord(61)
                        Case "1"
                            sMsg = sMsg & "This record has a First Payment Due Date in the future." & smFeed
                            sMsg = sMsg & "A schedule can not be produced until the future month's file is imported." & smFeed
                        Case "2"
                            sMsg = sMsg & "Current Face Value = Original Face Value and" & smFeed
                            sMsg = sMsg & "First Payment Due Date month = Final Payment Due Date month." & smFeed
                        Case Else
                            sMsg = sMsg & "Unable to produce a schedule for this record." & smFeed
                    End Select
                    sMsg = sMsg & smFeed
                    qsubOK(sMsg, "Unable to produce schedule")
                    Exit Sub
                End If

                ' The column 3 heading becomes sParOrPrincipal while the Excel thread is started.
                Dim sSaveColumn3 As String = ListView1.Columns(3).Text
                Try
                    ' Keeps only the text before the first "*" in the ID, e.g. "1234*X" becomes
                    ' "1234". Any error here is ignored and the ID is left as it was.
                    If InStr(samRecord(30), "*") > 0 Then
                        Dim sWork As String
                        Dim a() As String
                        sWork = samRecord(30)
                        If InStr(sWork, "*") > 0 Then
                            a = Split(sWork, "*", , vbTextCompare)
                            samRecord(30) = a(0)
                        End If
                    End If
                Catch ex As Exception

                End Try

                Dim sMsgA As String = smFeed
                sMsgA = sMsgA & "A schedule can be run for:" & smFeed
                sMsgA = sMsgA & smFeed
                sMsgA = sMsgA & "     RETROSPECTIVE, wherein the schedule will take the File YYYYMM Current Face Value into account." & smFeed
                sMsgA = sMsgA & "          Normal selection." & smFeed
                sMsgA = sMsgA & smFeed
                sMsgA = sMsgA & "     PROSPECTIVE only, wherein the schedule will represent anticipated payment only." & smFeed
                sMsgA = sMsgA & "          Shows what would happen if no changes occurred." & smFeed
                sMsgA = sMsgA & smFeed
                If CDbl(samRecord(1)) <> 100 Then
                    sMsgA = sMsgA & cmBold & cmRed & "About this record:" & smFeed
                    sMsgA = sMsgA & "Percent Owned is " & samRecord(1) & "% and File YYYYMM amounts have been reduced accordingly." & smFeed
                    sMsgA = sMsgA & smFeed
                End If

                If modDateYYMM(sCalcDate) < modDateYYMM(smVALREREL502FileImportDate) Then
                    sMsgA = sMsgA & smFeed
                    sMsgA = sMsgA & cmBold & cmRed & "Caution if selecting the RETROSPECTIVE schedule:" & smFeed
                    sMsgA = sMsgA & "The calendar calculation month is set earlier than the File YYYYMM Date." & smFeed
                    sMsgA = sMsgA & "Records which imported a Current Face Value will NOT display that Current Face Value in the File YYYYMM month because you have gone ""back in time"" in order to see what the record would have looked like without the Current Face Value update." & smFeed
                End If

                If modDateYYMM(samRecord(3)) > modDateYYMM(smVALREREL502FileImportDate) Then
                    sMsgA = sMsgA & cmBold & cmRed & "About this record:" & smFeed
                    sMsgA = sMsgA & "First Pay Date of " & ShowAnyDate(samRecord(3)) & " is greater than the File YYYYMM date of " & modFunGetAlphaFullMonth(smVALREREL502FileImportDate) & ", " & smVALREREL502FileImportDate.Substring(6) & ".  Current Face Value and any Freeze Schedule date will not be taken into account because the record has not yet begun payments." & smFeed
                    sMsgA = sMsgA & smFeed
                End If

                Dim rResponse As String
                ' With a freeze date the user picks Y, N or C. C leaves the Try before any shared
                ' state has been changed, so only the reset steps after End Try run. N clears
                ' field 66 so the schedule ignores it. Y keeps it.
                If samRecord(66) <> "" Then
                    sMsgA = smFeed
                    sMsgA = sMsgA & "Record " & samRecord(30) & " has a Freeze Date of " & ShowAnyDate(samRecord(66)) & smFeed
                    sMsgA = sMsgA & smFeed
                    sMsgA = sMsgA & "A schedule can be run as:" & smFeed
                    sMsgA = sMsgA & "     Y = with Freeze Date" & smFeed
                    sMsgA = sMsgA & "     N = ignore Freeze Date" & smFeed
                    sMsgA = sMsgA & smFeed
                    sMsgA = sMsgA & """N ignore Feeeze Date"" will provide a schedule showing how much deferral recognition has been reconized and booked for prior periods." & smFeed
                    sMsgA = sMsgA & smFeed
                    rResponse = qfunMsgBox(sMsgA & qfunPadForBiggerMsgBox(200), "Schedule choice", "YNC", "Y", "")
                    Select Case rResponse
                        Case "C"
                            Exit Try
                        Case "N"
                            samRecord(66) = ""
                        Case "Y"
                    End Select
                End If

                ' For these choices field 15 is cleared and field 19 takes the value of field 23.
                Select Case smUSCchoice
                    Case "9", "10", "11", "584"
                        samRecord(15) = ""
                        samRecord(19) = samRecord(23)
                End Select
                ' The choice may be switched to "7" below. This saved value is restored after the
                ' schedule.
                Dim sVALRERELChoiceSave As String = smUSCchoice
                ' An "SL" record (any case) is recast: its first date is derived from fields 3 and
                ' 44, field 8 moves to field 4, several fields get fixed values, and the ID gains
                ' a "Loan ID: " prefix.
                If samRecord(53) <> "" AndAlso UCase(samRecord(53)) = "SL" Then
                    samRecord(3) = ModFASB.modfunFASBCreateFirstPaidToDate(samRecord(3), samRecord(44))
                    samRecord(4) = samRecord(8)
                    samRecord(5) = "0.00"         'Payment due cent premium (discount)
                    samRecord(6) = "1"            'Freq code
                    samRecord(7) = samRecord(7)
                    samRecord(8) = ""
                    samRecord(12) = "12/31/2199"
                    samRecord(18) = ""            'int rec last pay date
                    samRecord(19) = "0.00"        'int rec last pay amount
                    samRecord(20) = "0"           'adjusted rate
                    samRecord(21) = ""            '600 account type
                    samRecord(14) = ""

                    Dim WORKID As String = samRecord(30)
                    samRecord(30) = "Loan ID: " & WORKID
                    smUSCchoice = "7"
                End If

                ' Working file names follow the choice in force, which may now be "7"; they are
                ' set again from the saved choice afterwards.
                modsetVALRERELWorkingFileNames(smUSCchoice)
                bmUSCcrossapp = True

                ' Any existing graph entries are copied aside and alGraph starts empty for this
                ' schedule.
                Dim alGraphSave As New ArrayList
                If alGraph.Count > 0 Then
                    alGraphSave.AddRange(alGraph)
                    alGraph = New ArrayList
                End If

                ' Field 56 = "Y" builds the payment stream here. Other records open the VALREREL form
                ' with multiple-fee records turned off.
                If samRecord(56) = "Y" Then
                    ' Field 20 is built from field 44. "-" and field 51 are added unless field 51
                    ' is "360" and field 52 is zero, and "-C" is added when field 52 is positive.
                    ' E.g. 44="5.25", 51="360", 52="1.5" gives "5.25-360-C", and field 2 becomes
                    ' "1.5". A non-numeric field 52 makes CDbl throw into the outer Catch.
                    samRecord(20) = samRecord(44)
                    If Not (samRecord(51) = "360" And CDbl(samRecord(52)) = 0) Then
                        samRecord(20) = samRecord(20) & "-" & samRecord(51)
                    End If
                    If CDbl(samRecord(52)) > 0 Then
                        samRecord(20) = samRecord(20) & "-C"
                        samRecord(2) = samRecord(52)
                    End If

                    Dim a() As String

                    ' Field 31 must hold five values separated by smdot. Fewer values raise an
                    ' exception, the outer Catch reports it, and no schedule appears.
                    a = Split(samRecord(31), smdot, , vbTextCompare)
                    samRecord(23) = a(0)
                    samRecord(4) = a(1)
                    samRecord(5) = a(2)
                    samRecord(46) = a(3)
                    samRecord(69) = a(4)
                    ' Cleared after splitting, so the slot for field 31 in the stream line is
                    ' empty.
                    samRecord(31) = ""
                    ' Field 46 is dropped when payments are not allowed and field 47 is empty.
                    If Not bmMCAallowPayments AndAlso samRecord(47) = "" Then
                        samRecord(46) = ""
                    End If


                    Dim w30 As String = samRecord(30)

                    Dim w30a As String = w30
                    ' A trailing "*" is removed and the rest trimmed, e.g. "1234 *" becomes
                    ' "1234". IDs of one character are left alone.
                    If Len(w30a) > 1 Then
                        Try
                            If w30a.Substring(Len(w30a) - 1, 1) = "*" Then
                                w30 = Trim(w30a.Substring(0, Len(w30a) - 1))
                            End If
                        Catch ex As Exception
                            w30 = samRecord(30)
                        End Try
                    End If

                    ' The stream line is the ID followed by fields 3, 65, 4, 5, 23, 64, 46, 69 and
                    ' 70, two blank slots, then fields 31, 71 and 66. Each value ends with cmChar,
                    ' so inserting or moving a value shifts every position after it.
                    w30 = w30 & cmChar
                    w30 = w30 & samRecord(3) & cmChar
                    w30 = w30 & samRecord(65) & cmChar
                    w30 = w30 & samRecord(4) & cmChar
                    w30 = w30 & samRecord(5) & cmChar
                    w30 = w30 & samRecord(23) & cmChar
                    w30 = w30 & samRecord(64) & cmChar
                    w30 = w30 & samRecord(46) & cmChar
                    w30 = w30 & samRecord(69) & cmChar
                    w30 = w30 & samRecord(70) & cmChar
                    w30 = w30 & " " & cmChar
                    w30 = w30 & " " & cmChar
                    w30 = w30 & samRecord(31) & cmChar
                    w30 = w30 & samRecord(71) & cmChar
                    ' A freeze date in a month after the file import month is dropped before it
                    ' goes into the line.
                    If samRecord(66) <> "" AndAlso modDateYYMM(samRecord(66)) > modDateYYMM(smVALREREL502FileImportDate) Then
                        samRecord(66) = ""
                    End If

                    w30 = w30 & samRecord(66) & cmChar

                    Dim smMsg4 As String = "Generating schedule for Term of " & Format(iNumberPayments, "#0") & " months"
                    Dim alpaymentstream As New ArrayList
                    alpaymentstream.Add(w30)
                    ' The multiple-fee flag is switched off only for the stream call and then set
                    ' back to its prior value.
                    Dim m As Boolean = ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees
                    ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = False

                    alpaymentstream = modfunFASBLoanPaymentStream584("12/31/2199", False, alpaymentstream, 0, sSaveCalcDate)
                    ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = m
                    ' Fewer than two entries in alFASBErrors counts as success. iRetroColumns is
                    ' cut by 5 and sParOrPrincipal set to the saved heading for the Excel thread,
                    ' and both are restored once qsubPBarStartoThread returns.
                    If alFASBErrors.Count < 2 Then
                        Dim iRetroColumns0 As Integer = iRetroColumns
                        Dim sParOrPrincipal0 As String = sParOrPrincipal
                        sParOrPrincipal = sSaveColumn3
                        iRetroColumns = iRetroColumns - 5
                        oThread = New System.Threading.Thread(AddressOf psubOpenExcelThreadStart)
                        qsubPBarStartoThread(Me, "Populate Excel")
                        iRetroColumns = iRetroColumns0
                        sParOrPrincipal = sParOrPrincipal0
                    Else
                        ' Otherwise every collected error is joined, one per line, into a single
                        ' message.
                        Dim m18 As String = smFeed
                        Dim m19 As Integer = 0
                        For m19 = 0 To alFASBErrors.Count - 1
                            m18 = m18 & alFASBErrors(m19) & smFeed
                        Next
                        qsubOK(m18, "Error")
                    End If
                    alFASBErrors = New ArrayList
                    alVALREREL501IDs = New ArrayList

                Else
                    ' Records not marked "Y" in field 56 open the VALREREL form with the
                    ' multiple-fee flag off, then the flag is set back.
                    Dim jm As Boolean = ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees
                    ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = False
                    qfunOpenAForm(Me, "VALREREL")
                    ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = jm
                End If

                ' The graph entries saved earlier are copied into a new list. With none saved,
                ' alGraph is left empty.
                If alGraphSave.Count > 0 Then
                    alGraph = New ArrayList
                    alGraph.AddRange(alGraphSave)
                Else
                    alGraph = New ArrayList
                End If
                smUSCchoice = sVALRERELChoiceSave
                modsetVALRERELWorkingFileNames(smUSCchoice)
                ' The list view's fonts are set again and the cursor positions reapplied after the
                ' schedule form or thread.
                imRVWidthReportNumber = 1
                alModColorChangeFontsForTheseForms = New ArrayList
                alModColorChangeFontsForTheseForms.Add(ListView1)
                psubModColorSetFontSizes()
                ModForm.qsubMoveCursor(alMoveCursorArray)

                Me.Cursor = Cursors.Default
            Catch ex As Exception
                Dim m1 As String = ex.ToString
                smUSCchoice = sChoiceBeforeTry
                modsetVALRERELWorkingFileNames(smUSCchoice)
                alGraph = alGraphBeforeTry
                qsubOK(smFeed & ex.Message & smFeed, "Error")
            End Try

            ' These resets run after success, failure or the Cancel exit alike.
            alFASBErrors = New ArrayList
            alVALREREL501IDs = New ArrayList
            bmUSCcrossapp = False
            ibShortCount = iSaveibShortCount
        End If
        iRetroViewWhichSchedule = 0
        iRetroViewScheduleShowMaxPaydownsRow = 99999
    End Sub

End Class
