' Event handlers for a report form: label clicks and mouse-ups, radio and check box changes,
' date-picker assists, key routing, resize layout and a history-file launcher. Most label
' mouse-ups act on the left button only, then either open a quick-help topic through qsubQuickHelp
' and return focus with psubFocus, or set the bmReportDetail and bmReportPrinter flags and call
' psubF4. Several Click-style routines carry no Handles clause; MouseUp handlers call them
' directly with fresh EventArgs. Form-level flags such as bUpdatingFieldValues,
' bIHaveShownReportsInfo and bLeaveBoxesAlone decide whether the help box reacts to the mouse.
Partial Public Class FormReportFASBbond
    Inherits MasterForm

    ''' <summary>
    ''' Acts only when bmAllocate is true. It maps report number 97, 98 or 99 to a letter and passes
    ''' it to modfunDocAllocateExpand, whose result names the help topic. Focus is returned in every
    ''' case.
    ''' </summary>
    Private Sub lblReportFormat_Click(sender As Object, e As EventArgs)
        If bmAllocate = True Then

            Dim sReport As String = ""
            ' Example: report 98 gives "T"; report 96 leaves sReport empty, so no help is shown,
            ' but focus is still restored below.
            Select Case imReportNumber
                Case 97
                    sReport = "F"
                Case 98
                    sReport = "T"
                Case 99
                    sReport = "E"
            End Select

            If sReport <> "" Then
                qsubQuickHelp(modAllocate.modfunDocAllocateExpand(sReport))
            End If
        End If
        psubFocus()
    End Sub

    ''' <summary>
    ''' Both radios share this handler, and it runs for the one that unchecks as well as the one
    ''' that checks. The result depends only on RBExpandYes: "B" when it is checked, otherwise "N".
    ''' </summary>
    Private Sub RBExpandYes_CheckedChanged(sender As Object, e As EventArgs) Handles RBExpandYes.CheckedChanged, RBExpandNo.CheckedChanged
        If RBExpandYes.Checked = True Then
            sWhichGLtoAllocateAndExpand = "B"
        Else
            sWhichGLtoAllocateAndExpand = "N"
        End If
    End Sub

    ''' <summary>
    ''' Only reports 97 (topic P00) and 99 (topic E00) show help; report 98 and any other number
    ''' only restore focus. lblReportName_MouseUp also routes here.
    ''' </summary>
    Private Sub lblFutureText_Click(sender As Object, e As EventArgs)
        Dim intCaseSwitch As Integer = imReportNumber
        Select Case intCaseSwitch
            Case 97, 99
                Dim sTemp As String
                If imReportNumber = 97 Then
                    sTemp = "P00"
                Else
                    sTemp = "E00"
                End If
                qsubQuickHelp(sTemp)
        End Select
        psubFocus()
    End Sub

    Private Sub lblcalcdate1_Click(sender As Object, e As EventArgs)

        ' bEOM picks between two help topics, B20 when set and B21 when not.
        If bEOM = True Then
            qsubQuickHelp("B20")
        Else
            qsubQuickHelp("B21")
        End If
        psubFocus()

    End Sub

    Private Sub RB3_CheckedChanged(sender As Object, e As EventArgs) Handles RB4.CheckedChanged, RB3.CheckedChanged
        ' RB3 checked means the standard export format; RB4 checked, or neither checked, sets the
        ' alternate format.
        If RB3.Checked Then
            bAlternateExportFormat = False
        Else
            bAlternateExportFormat = True
        End If
    End Sub


    Private Sub qlblRTB_Click(sender As Object, e As EventArgs)
        ' While field values are being updated, focus passes briefly through tboxReportName and
        ' ends on tboxInvisible. The back colour captured before that focus change is written
        ' back, so the report-name box keeps its look.
        If bUpdatingFieldValues = True Then

            Dim cBackColorPlaceholder As System.Drawing.Color = tboxReportName.BackColor
            tboxReportName.Focus()
            tboxReportName.BackColor = cBackColorPlaceholder
            tboxInvisible.Focus()
        Else

            ' Help and the F1 label are offered only until bIHaveShownReportsInfo is set.
            If bIHaveShownReportsInfo = False Then
                psubHelpdouse()
                LabelF1.Text = modLabel.modLabelSetText(LabelF1, "Date Help  F1")
                LabelF1.Visible = True
            End If

        End If

    End Sub
    Private Sub qRTBtemp_Mousedown(sender As Object, e As MouseEventArgs)

        ' Right clicks, field updates and help already shown all leave the box untouched.
        If e.Button = MouseButtons.Left AndAlso bUpdatingFieldValues = False AndAlso bIHaveShownReportsInfo = False Then

            ' The flag stays raised only while focus and selection are restored from the saved
            ' help start and length, and it is lowered before psubHelpdouse runs.
            bLeaveBoxesAlone = True
            bTempHelpBox.Focus()
            bTempHelpBox.SelectionStart = iBoxSelectionStartHelp
            bTempHelpBox.SelectionLength = iboxSelectionLengthHelp
            bLeaveBoxesAlone = False
            psubHelpdouse()

            LabelF1.Text = modLabel.modLabelSetText(LabelF1, "Date Help  F1")
            LabelF1.Visible = True
        End If

    End Sub
    Private Sub qRTBtemp_mouseup(sender As Object, e As MouseEventArgs)

        If bUpdatingFieldValues = True Or bIHaveShownReportsInfo = True Then
            Select Case e.Button
                Case MouseButtons.Left

            End Select
        End If

    End Sub

    Private Sub CBExportReport_CheckedChanged(sender As Object, e As EventArgs) Handles CBExportReport.CheckedChanged
        If CBExportReport.Checked = True Then
            LbExportReport.Text = "Export Report = Yes"
        Else
            LbExportReport.Text = "Export Report = No"
        End If
    End Sub

    Private Sub Classdp1_DropDown(sender As Object, e As EventArgs)
        ' The label text also serves as state: psubdp1 acts only when the text equals slbldp1text.
        ' The dropdown replaces that text, and CloseUp puts it back.
        lblDP1.Text = "Select a date"
    End Sub
    Private Sub Classdp1_CloseUp(sender As Object, e As EventArgs)
        lblDP1.Text = slbldp1text
    End Sub
    Private Sub Classdp1_Click(sender As Object, e As EventArgs)
        ' Sets bdp1WasEntered whenever the help box text is not Nothing.
        If bTempHelpBox.Text IsNot Nothing Then
            bdp1WasEntered = True
        End If
    End Sub
    Private Sub Classlbldp1_Click(sender As Object, e As EventArgs)
        psubdp1()
    End Sub
    ''' <summary>
    ''' Copies the picker's date, in short date form, into the help box and focuses it. The copy
    ''' happens only when the label shows slbldp1text, which CloseUp restores. Changing the label
    ''' afterwards means a second click does nothing until the dropdown has been closed again.
    ''' </summary>
    Private Sub psubdp1()
        If lblDP1.Text = slbldp1text Then
            Try
                Dim currentcontent As String = bTempHelpBox.Text
                Try
                    bTempHelpBox.Text = DP1.Value.Date.ToShortDateString
                Catch
                    ' If reading or formatting the date fails, the box keeps the text it had
                    ' before.
                    bTempHelpBox.Text = currentcontent
                End Try
                bTempHelpBox.Focus()
            Catch

            End Try
            ' Runs even when the outer Try caught an error, so the label always leaves the
            ' slbldp1text state.
            lblDP1.Text = "Click dropdown to select a date"
        End If

    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean

        ' The key name is stored for every key. Keys is a flags enum, so a held modifier is listed
        ' in the text, and only a bare Enter matches the case below.
        smKeyDown = keyData.ToString
        Select Case UCase(smKeyDown)
            Case "ENTER"
                Try
                    ' Enter on DP1 becomes Tab and is used up here. Every other key, DP1 or not,
                    ' goes on to the base processing.
                    If ActiveControl Is DP1 Then
                        SendKeys.Send("{Tab}")
                        Return True
                    End If


                Catch
                End Try
        End Select

        'Pass the keystroke on to the next level
        Return MyBase.ProcessCmdKey(msg, keyData)

    End Function


    ''' <summary>
    ''' Four labels select the output: print records (detail, printer), print totals (totals,
    ''' printer), screen records (detail, screen) and screen totals (totals, screen). The flags are
    ''' set before psubF4 so they are in place when it runs.
    ''' </summary>
    Private Sub LabelPrintRecords_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelPrintRecords.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                bmReportDetail = True
                bmReportPrinter = True
                psubF4()
        End Select

    End Sub

    Private Sub LabelPrintTotals_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelPrintTotals.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                bmReportDetail = False
                bmReportPrinter = True
                psubF4()
        End Select
    End Sub

    ''' <summary>
    ''' LabelExportGo shares this handler, so export runs with the detail and screen flags.
    ''' </summary>
    Private Sub LabelCRTRecords_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelCRTRecords.MouseUp, LabelExportGo.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                bmReportDetail = True
                bmReportPrinter = False
                psubF4()
        End Select
    End Sub

    Private Sub LabelCRTTotals_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelCRTTotals.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                bmReportDetail = False
                bmReportPrinter = False
                psubF4()
        End Select
    End Sub


    ''' <summary>
    ''' A left click on the F1 label behaves like pressing btnF1.
    ''' </summary>
    Private Sub LabelF1_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF1.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                Dim EA As New EventArgs
                btnF1_Click(btnF1, EventArgs.Empty)
        End Select

    End Sub

    Private Sub LabelPrintPrefs_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelPrintPrefs.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                psubPrintPrefs()
                psubFocus()
        End Select
    End Sub

    Private Sub LabelEsc_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelEsc.MouseUp
        ' Closes on any mouse button; the other labels here check for the left button first.
        psubClose()
    End Sub
    Private Sub lblRenewRecords_MouseUp(sender As Object, e As MouseEventArgs) Handles lblRenewRecords.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                qsubQuickHelp("P02")
                psubFocus()
        End Select
    End Sub

    Private Sub LblFutureText_MouseUp(sender As Object, e As MouseEventArgs) Handles lblFutureText.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                Dim EA As New EventArgs
                lblFutureText_Click(sender, EA)
        End Select

    End Sub

    Private Sub Lblfields_MouseUp(sender As Object, e As MouseEventArgs) Handles lblFields.MouseUp, LblLimit.MouseUp

        Select Case e.Button
            Case MouseButtons.Left
                qsubQuickHelp("REPORT01")
                psubFocus()
        End Select

    End Sub

    Private Sub lblCalc_MouseUp(sender As Object, e As MouseEventArgs) Handles lblCalc.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                Dim EA As New EventArgs
                lblcalcdate1_Click(sender, EA)
        End Select
    End Sub

    Private Sub lblreportformat_MouseUp(sender As Object, e As MouseEventArgs) Handles lblReportFormat.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                Dim EA As New EventArgs
                lblReportFormat_Click(sender, EA)
        End Select
    End Sub


    Private Sub LblHistoryDummyClick_Click(sender As Object, e As EventArgs)
        qsubQuickHelp("B22")
        psubFocus()

    End Sub

    Private Sub Lblhistory_Mouseup(sender As Object, e As MouseEventArgs) Handles lblHistory.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                qsubQuickHelp("B22")
                psubFocus()
        End Select

    End Sub
    Private Sub lblReportName_MouseUp(sender As Object, e As MouseEventArgs) Handles lblReportName.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                Dim EA As New EventArgs
                lblFutureText_Click(sender, EA)
        End Select
    End Sub
    Private Sub LbExportReport_MouseUp(sender As Object, e As MouseEventArgs) Handles LbExportReport.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                qsubQuickHelp("R10")
                psubFocus()
        End Select
    End Sub

    Private Sub Btncalcfromnext_MouseEnter(sender As Object, e As EventArgs) Handles btnCalcFromPrior.MouseEnter, btnCalcFromNext.MouseEnter, btnCalcThruPrior.MouseEnter, btnCalcThruNext.MouseEnter
        ' The four calc buttons turn white on hover. Leaving resets the colour through
        ' psubModColorSetAControlColor.
        DirectCast(sender, Button).BackColor = Color.White
    End Sub

    Private Sub Btncalcfromnext_MouseLeave(sender As Object, e As EventArgs) Handles btnCalcFromPrior.MouseLeave, btnCalcFromNext.MouseLeave, btnCalcThruPrior.MouseLeave, btnCalcThruNext.MouseLeave
        psubModColorSetAControlColor(DirectCast(sender, Button), "")

    End Sub

    Private Sub PanelFields_Paint(sender As Object, e As PaintEventArgs) Handles PanelFields.Paint
    End Sub

    Private Sub BtnF7_MouseEnter(sender As Object, e As EventArgs) Handles BtnF7.MouseEnter
        psubModColorMouseEnter(sender)
    End Sub

    Private Sub BtnF7_MouseLeave(sender As Object, e As EventArgs) Handles BtnF7.MouseLeave
        psubModColorSetAControlColor(BtnF7, "")
        ' This overrides the reset above, so after the mouse leaves, BtnF7 ends with LblINFO's
        ' back colour.
        BtnF7.BackColor = FColors.LblINFO.BackColor
    End Sub

    Private Sub lblCalcDate1_MouseUp(sender As Object, e As MouseEventArgs) Handles lblCalcDate1.MouseUp, lblCalcDate2.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                ' The calc date labels are not edited directly; the message points the user to the
                ' Prior and Next buttons.
                Dim sTemplatext As String = "Click a Prior or Next button to change." & smFeed
                qfunMsgBox(sTemplatext, "Click Prior or Next", "O", "O", "")
        End Select

    End Sub

    Private Sub lblMonths_MouseUp(sender As Object, e As MouseEventArgs) Handles lblMonths.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                ' Builds a one-click left-button event at (0,0) so the months label acts as the
                ' "thru next" button.
                Dim lEA As New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)
                btnCalcThruNext_Click(sender, lEA)
        End Select
    End Sub
    Private Sub TboxNotes_TextChanged(sender As Object, e As EventArgs) Handles TboxNotes.TextChanged
        ' Any text change, typed or set in code, marks the notes as changed.
        bDidNotesChange = True
    End Sub

    Private Sub JVMenu_Click(sender As Object, e As EventArgs)
        psubSetJVDisplay(False)
    End Sub

    Private Sub FormReportFASBbond_Closed(sender As Object, e As EventArgs) Handles Me.Closed

        ' Unlocks with code "E" when the form closes.
        qsubUnLock("E")

    End Sub

    Private Sub LabelCRTTotals_EnabledChanged(sender As Object, e As EventArgs) Handles LabelCRTTotals.EnabledChanged
        ' The four output labels follow LabelCRTTotals.Enabled as a group. Disabling hides all
        ' four. Enabling shows them only if LabelCRTTotals was hidden, and since it is shown with
        ' the rest, the group stays in step.
        If LabelCRTTotals.Enabled = True Then
            If LabelCRTTotals.Visible = False Then

                LabelPrintRecords.Visible = True
                LabelPrintTotals.Visible = True
                LabelCRTRecords.Visible = True
                LabelCRTTotals.Visible = True
            End If
        Else
            LabelPrintRecords.Visible = False
            LabelPrintTotals.Visible = False
            LabelCRTRecords.Visible = False
            LabelCRTTotals.Visible = False
        End If
    End Sub

    Private Sub FormReportFASBbond_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Each width and left is a fixed base plus iOffset. Example: an offset of 100 gives
        ' PanelScreens a width of 899 and LabelCRTTotals a left of 800. Errors during layout are
        ' swallowed.
        Dim iOffset As Integer = modColorfunHowWideAmI(Me)

        Try
            PanelScreens.Width = 799 + iOffset

            'Will also need to resize the PB. panel
            For Each ctl As Control In Me.Controls
                ' Matches the sibling named PanelScreens plus "PB" without regard to case, and
                ' stops at the first match.
                If UCase(ctl.Name) = UCase(PanelScreens.Name) & "PB" Then
                    ctl.Width = PanelScreens.Width
                    Exit For
                End If
            Next
            LabelSendToPrinter.Left = 311 + iOffset
            LabelPrintRecords.Left = 324 + iOffset
            LabelPrintTotals.Left = 450 + iOffset
            LabelCRTRecords.Left = 576 + iOffset
            LabelCRTTotals.Left = 700 + iOffset

            tboxValues.Width = 292 + iOffset
            PanelValues.Width = 302 + iOffset
            qRTBTemp.Width = PanelValues.Width
            ' Fills the rest of the form below the box. Example: height 600, top 200, caption 23,
            ' menu 20 gives 600 - (200 + 23 + 20 + 10) = 347.
            qRTBTemp.Height = Me.Height - (qRTBTemp.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + 10)
            qlblRTB.Width = qRTBTemp.Width
            PanelReportName.Width = 598 + iOffset

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Reads the history file and unpacks each line into samRecord. It keeps only lines whose
    ''' element 6 contains no "R" in either case, so "r1" is dropped and "A" is kept. If any lines
    ''' remain, it opens the viewer form; otherwise it reports that the file is empty.
    ''' </summary>
    Private Sub Labelfuturego_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelFutureGo.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                Cursor = Cursors.WaitCursor
                qsubDoing(True, "Reading History records")

                Dim thelist As ArrayList = New ArrayList
                thelist = modDataFunReadAnyFileNew(sHistoryFileName, "History File")

                ' A new list on each run stops earlier results from building up.
                almRecords = New System.Collections.ArrayList

                If thelist.Count > 0 Then
                    For i As Integer = 0 To thelist.Count - 1
                        modUnpack(CStr(thelist.Item(i)))
                        If InStr(UCase(samRecord(6)), "R") = 0 Then
                            almRecords.Add(thelist.Item(i))
                        End If
                    Next
                End If

                imTotalRecords = almRecords.Count

                If imTotalRecords > 0 Then
                    ' Stored before the viewer form opens.
                    smFormReportViewTotals = tboxCalcFrom.Text

                    qfunOpenAForm(Me, "VIEWFASBBONDS")
                Else
                    qsubOK("This History file does not contain any records.", "File is empty")
                End If

                ' The busy indicator, cursor position and cursor are restored on both the found
                ' and empty paths.
                qsubDoing(False, "")
                qsubMoveCursor(alMoveCursorArray)
                Cursor = Cursors.Default
        End Select
    End Sub

End Class
