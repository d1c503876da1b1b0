Option Strict Off
Option Explicit On

Partial Public Class FormVALREREL49
    Inherits RENLAVO.MasterForm
    'no recurrence in first periods; missing equity cuml;  use pmts to annuitize non amortizing;   losses showing for pmts; pick method; fiscal year; lease consistency check; view accural count
    'copied from 48; for 2nd set of payments, use separate summary box with date, begin date, interest/accretion if positive number, end total.
    'starting with second payments, put only the latest group in ThirdValues.  If they delete the most recent group of payments, it doesn't automatically go back to the preceding batch; they have to hit the reversal n number of times to back up before entering more.   
    'If the frame is showing (if they had entered payments), disable everything else, like remove base year series from quick calc selections
    '

    'revised 5/14/10, below

    ''' <summary>
    ''' A row's alIDindex entry is either a record index or the "RH" or "Group" marker for a header
    ''' or blank line. A missing or non-numeric entry ends the handler quietly.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        qsubGetListViewIndex(ListView1)
        Dim iIndex As Integer = qIndex
        Try
            If CStr(alIDindex.Item(iIndex)) = "RH" Or _
            CStr(alIDindex.Item(iIndex)) = "Group" Then
                Exit Sub 'skip blank lines
            End If
            Try
                iIndex = CInt(alIDindex.Item(iIndex))
            Catch
                Exit Sub
            End Try
        Catch
            Exit Sub
        End Try

        ' Stops a stale or out-of-range index before the record is unpacked.
        If iIndex < 0 OrElse iIndex >= moddata.almRecords.Count Then Exit Sub
        Dim sPriorID As String = Nothing
        Try
            moddata.modUnpack(CStr(moddata.almRecords.Item(iIndex))) 'RECALL YOUR DATA

            'check to see if Amort irrc or Accrete table selected
            Select Case ModDocVALREREL.smUSCchoice
                'only "" should go here
                Case "9", "10", "11"
            End Select
            ' The linked report opens under a different choice code, so the current one is saved
            ' here and put back once the report closes.
            sPriorID = ModDocVALREREL.smUSCchoice
            Select Case ModDocVALREREL.smUSCchoice
                Case "49"
                    ModDocVALREREL.smUSCchoice = "48"
                    If Not ModDocVALREREL.bmVALREREL53IsActive AndAlso bDoingIssueCosts Then
                        ' Adds the suffix only for issue costs when VALREREL53 is not active, and only
                        ' to the unpacked copy of this record.
                        moddata.samRecord(30) &= " for Column O Costs"
                    End If
                Case "13", "40"
                    ModDocVALREREL.smUSCchoice = "52"
                Case "10"
                    ModDocVALREREL.smUSCchoice = "2"
                Case "11"
                    ModDocVALREREL.smUSCchoice = "3"
                Case Else
                    ModDocVALREREL.smUSCchoice = "48"
            End Select
            ModDocVALREREL.modsetVALRERELWorkingFileNames(ModDocVALREREL.smUSCchoice)
            ModDocVALREREL.bmUSCcrossapp = True
            Dim alGraph As ArrayList = New ArrayList
            ' The opened form may replace ModListView.alGraph, so this form's graph list is set
            ' aside and restored afterwards.
            If ModListView.alGraph.Count > 0 Then alGraph.AddRange(ModListView.alGraph) : ModListView.alGraph = New ArrayList
            qfunOpenAForm(Me, "VALREREL")
            ' The list takes the keyboard back from the closed schedule, so F8 and F3 are heard again.
            ListView1.Focus()
            If alGraph.Count > 0 Then
                ModListView.alGraph = New ArrayList : ModListView.alGraph.AddRange(alGraph)
            Else
                ModListView.alGraph = New ArrayList
            End If
            ModDocVALREREL.smUSCchoice = sPriorID
            ModDocVALREREL.modsetVALRERELWorkingFileNames(ModDocVALREREL.smUSCchoice)
            ModListView.imRVWidthReportNumber = 1
            ModColor.alModColorChangeFontsForTheseForms = New ArrayList
            ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)
            ModColor.psubModColorSetFontSizes()
            moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
            Me.Cursor = Windows.Forms.Cursors.Default
        Catch
            If sPriorID IsNot Nothing Then
                ModDocVALREREL.smUSCchoice = sPriorID
                ModDocVALREREL.modsetVALRERELWorkingFileNames(ModDocVALREREL.smUSCchoice)
            End If
        End Try
        ' Kept outside the Try so the cross-app flag is cleared even if opening the report fails.
        ModDocVALREREL.bmUSCcrossapp = False
    End Sub

    Private Sub DP1_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Refresh()
        ' There is nothing to rebuild until a prior date exists and there are saved rows to redo.
        If sWasDate = "" OrElse alReDoArray.Count <= 0 Then Exit Sub
        'allow to start new series here
        Dim sDate As String = moddata.ChangeToMDY(DP1.Value.ToShortDateString)
        ' A date change within the same year and month leaves the schedule as it is.
        If moddata.modDateYYMM(sWasDate) = moddata.modDateYYMM(sDate) Then
            Exit Sub
        End If
        ' bIAmLoaded is false while the month box is reset, so psubCalculateMonths returns at once
        ' and cannot run a second pass in the middle.
        bIAmLoaded = False
        CBFontSize.Text = "1"
        iSecondPeriodMonths = 0
        alPass1Interest = New ArrayList
        bIAmLoaded = True
        alPastedArray = New ArrayList
        ' The saved rows move into alPastedArray and alReDoArray is emptied before the rebuild
        ' reads them.
        alPastedArray.AddRange(alReDoArray)
        alReDoArray = New ArrayList
        ' bTheyPasted is false only for the duration of the btnf6_Click rebuild.
        bTheyPasted = False
        Dim buttons1 As System.EventArgs = New System.EventArgs
        btnf6_Click(sender, buttons1)
        bTheyPasted = True
    End Sub

    Private Sub btnSecondPass_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' bThisIsSecondPass is true only while btnf6_Click runs and is cleared right after it.
        bThisIsSecondPass = True
        alPastedArray = New ArrayList
        alPastedArray.AddRange(alReDoArray)
        alReDoArray = New ArrayList
        bTheyPasted = False
        Dim buttons1 As System.EventArgs = New System.EventArgs
        btnf6_Click(sender, buttons1)
        bTheyPasted = True
        bThisIsSecondPass = False
        ModListView.alGraph = New ArrayList

    End Sub

    'revised 5/14/10, below  
    Private Sub LabelF8_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF8.VisibleChanged
        ' Each menu item is enabled exactly when its matching label is visible.
        mmenuF8.Enabled = Me.LabelF8.Visible
    End Sub
    Private Sub LabelF11_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF11.VisibleChanged
        mmenuF11.Enabled = Me.LabelF11.Visible
    End Sub
    Private Sub CBFontSize_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBFontSize.SelectionChangeCommitted
        Try
            CBFontSize.DroppedDown = False
        Catch ex As Exception
        End Try
        psubCalculateMonths()
        ' Shows the month count psubCalculateMonths worked out, or 1 when no second period exists yet.
        If iSecondPeriodMonths = 0 Then CBFontSize.Text = "1" Else CBFontSize.Text = iSecondPeriodMonths
        CBFontSize.Refresh()
    End Sub
    Private Sub psubCalculateMonths()
        If bIAmLoaded = False Then Exit Sub
        Dim i As Integer
        Try
            i = CBFontSize.SelectedIndex
        Catch
            i = 1
        End Try
        ' With no second period yet, picking the first entry means one month, so no pass is run.
        If iSecondPeriodMonths = 0 And i = 0 Then Exit Sub

        ' The month count is the list position plus one. For example, index 2 gives 3 months.
        i = i + 1
        iSecondPeriodMonths = i
        Dim buttons1 As System.EventArgs = New System.EventArgs
        Dim button1 As New System.Windows.Forms.Button
        btnSecondPass_Click(button1, buttons1)
    End Sub
    'revised 5/14/10, above 
    Private Sub RB1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB1.CheckedChanged
        If bIAmLoaded = False Then Exit Sub
        Dim sMessage As String
        sMessage = ModDocVALREREL.pfunModDocFASBDiscount()
        qsubOK(sMessage & qfunPadForBiggerMsgBox(200), Trim(GroupBox2.Text))
    End Sub

    Private Sub RB8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB8.CheckedChanged
        If bIAmLoaded = False Then Exit Sub
        Dim sMessage As String
        sMessage = ModDocVALREREL.pfunModDocFASBIncludeFutureBegin()
        qsubOK(sMessage & qfunPadForBiggerMsgBox(200), Trim(GroupBoxBeginDate.Text))
    End Sub

    Private Sub CBQuickCalcs_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBQuickCalcs.SelectionChangeCommitted
        If bIAmLoaded = False Then Exit Sub
        Try
            Dim i As Integer
            Try
                i = CBQuickCalcs.SelectedIndex
            Catch
                i = 0
            End Try
            Dim sItem As String = CBQuickCalcs.Items(i)
            Dim iNowWhaToUse As Integer = 1
            ' Indexes 5 and 10 cover a whole year from January (12 months). Indexes 1 to 4 and 6
            ' to 9 cover quarters (3 months).
            Select Case i
                Case 5, 10
                    iNowWhaToUse = 12
                Case 1, 2, 3, 4, 6, 7, 8, 9
                    iNowWhaToUse = 3
                Case Else
                    iNowWhaToUse = 0
            End Select
            Dim sYear As String
            ' Indexes 1 to 5 use this year and indexes 6 to 10 use last year.
            Select Case i
                Case 1, 2, 3, 4, 5 'this year
                    sYear = sThisYearQC
                Case 6, 7, 8, 9, 10
                    sYear = sLastYearQC
                Case Else
                    sYear = sThisYearQC
            End Select
            Dim sMonth As String
            Select Case i
                Case 1, 5, 6, 10 'jan
                    sMonth = "01"
                Case 2, 7 'apr
                    sMonth = "04"
                Case 3, 8 'jul
                    sMonth = "07"
                Case 4, 9 'oct
                    sMonth = "10"
                Case Else
                    ' Any other index uses the current month from smDate with a one-month period,
                    ' which replaces the 0 set above.
                    iNowWhaToUse = 1
                    sMonth = moddata.smDate.Substring(0, 2)
            End Select
            Try
                DP1.Value = moddata.modGetDate(sMonth & "/01/" & sYear, True)
                ' Called directly so the new date is checked and recalculated the same way as a
                ' picker close.
                DP1_CloseUp(New DateTimePicker, New EventArgs)
                CBFontSize.Text = iNowWhaToUse
                If iNowWhaToUse > 0 Then
                    CBFontSize_SelectionChangeCommitted(New ComboBox, New EventArgs)
                    ' After a one-month recalculation, the box goes back to showing "1".
                    If iNowWhaToUse = 1 Then CBFontSize.Text = "1"
                End If
                CBQuickCalcs.Text = sItem
            Catch
            End Try
        Catch
        End Try
    End Sub

End Class
