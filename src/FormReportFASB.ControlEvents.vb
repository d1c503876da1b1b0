' Handles the events of a report options form. Picking an entry in the field list shows that
' field's value in tboxValues for editing. A single Enter handler serves the date range and report
' name boxes. Prior and Next buttons move the calculation months, and a set of labels starts
' printer or screen output or opens quick help. The flags bLetMeThrough, bLeaveBoxesAlone,
' bUpdatingFieldValues and bUpdatingTBoxValues pass state between the list, the boxes and the help
' text. Whichever side takes focus first leaves the other side, and selection or focus changes
' made in code are set up so their own handlers skip that leave logic.
Partial Public Class FormReportFASB
    Inherits MasterForm


    ''' <summary>
    ''' A repeat pick of the same field only refocuses tboxValues. Otherwise psubLeaveFields runs
    ''' for the previous entry before the new index is stored, so the old value is handled before
    ''' saFValues is read for the new one.
    ''' </summary>
    Private Sub lboxFields_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lboxFields.SelectedIndexChanged
        ' Set by tboxCalcFrom_Enter while it clears the selection in code. Here that change only
        ' resets the tracking fields, and iLboxNumber = -1 makes the next real pick count as a new
        ' one.
        If bLetMeThrough Then
            bIJustDisplayedFieldValue = False
            iLboxNumber = -1
            Exit Sub
        End If
        ' Index 0 never counts as a repeat, so clicking the first entry again always runs the full
        ' path.
        If iLboxNumber > 0 And iLboxNumber = lboxFields.SelectedIndex Then
            tboxValues.Focus()
            Exit Sub
        End If
        psubLeaveFields()
        iLboxNumber = lboxFields.SelectedIndex
        bUpdatingFieldValues = False
        If iLboxNumber > 0 And iLboxNumber < lboxFields.Items.Count Then
            Dim sItem As String = CStr(lboxFields.Items(iLboxNumber))
            ' Each item's text must begin with a two-digit field number. For example, an item
            ' starting "09" reads saFValues(9). Text that doesn't start with two digits makes CInt
            ' throw.
            iFieldNumberValue = CInt(sItem.Substring(0, 2))
            tboxValues.Text = saFValues(iFieldNumberValue)
            PanelValues.Visible = True
            tboxValues.Enabled = True
            bUpdatingFieldValues = True
            psubEnterBox(tboxValues)
            tboxValues.SelectionLength = 0
            tboxValues.SelectionStart = Len(tboxValues.Text)
            tboxValues.Focus()
            ' Adding 100 keeps the two Select lists apart. For example, field 9 becomes 109, which
            ' falls in 104 To 111 and gives the Record Listing caption. When bmAdditionalReporting
            ' is set, field 9 drops back to 9 and gets the Descriptions caption instead. Field 12
            ' becomes 112, which is in neither list, so BtnF7 and the menu item are left as they
            ' were.
            Dim iFieldCase As Integer = iFieldNumberValue + 100
            If moddata.bmAdditionalReporting Then
                Select Case iFieldNumberValue
                    Case 9, 10, 11, 13, 14, 15, 17
                        iFieldCase = iFieldCase - 100
                End Select
            End If
            Select Case iFieldCase
                Case 9, 10, 11, 13, 14, 15, 17
                    BtnF7.Text = "Copy Filter from Descriptions  F7"
                    BtnF7.Visible = True
                    BtnF7.BringToFront()
                    MainMenu1.MenuItems(iw(1, 0)).MenuItems(iw(1, 1)).Enabled = True
                Case 101, 102, 104 To 111, 113 To 117, 119, 120, 122, 124 To 130
                    BtnF7.Text = "Copy Filter from Record Listing  F7"
                    BtnF7.Visible = True
                    BtnF7.BringToFront()
                    MainMenu1.MenuItems(iw(1, 0)).MenuItems(iw(1, 1)).Enabled = True
            End Select
        Else
            ' Reached for index 0, for -1 (no selection) and for any index past the end. Only
            ' index 0 sets bUpdatingFieldValues, so the help call below runs for the first entry
            ' but not when nothing is selected.
            bIJustDisplayedFieldValue = False
            If iLboxNumber = 0 Then
                bUpdatingFieldValues = True
            End If
            iLboxNumber = 0
            iFieldNumberValue = 0
        End If
        ' A real field goes on to psubF1. The first entry goes to psubHelpdouse. With no
        ' selection, neither runs.
        If bUpdatingFieldValues Then
            If iLboxNumber > 0 Then
                psubF1()
                Exit Sub
            End If
            psubHelpdouse()
        End If
    End Sub

    ''' <summary>
    ''' Shared by thirteen boxes. The flags let focus changes made in code pass without running the
    ''' leave and enter logic again. When the active box differs from the last one, psubleaveBoxes
    ''' handles the previous box first. The box is then kept in bTempHelpBox, which the date picker
    ''' and the help text mouse handler use later.
    ''' </summary>
    Private Sub tboxCalcFrom_Enter(sender As Object, e As EventArgs) Handles tboxCalcFrom.Enter, tboxCalcThru.Enter, tboxAcqThru.Enter, tboxAcqFrom.Enter, tboxReviewThru.Enter, tboxReviewFrom.Enter, tboxAltBeginThru.Enter, tboxAltBeginFrom.Enter, tboxTakePriorFrom.Enter, tboxReportName.Enter, tboxDisposedThru.Enter, tboxDisposedFrom.Enter, tboxTakePriorThru.Enter
        If Not bLetMeThrough AndAlso Not bLeaveBoxesAlone Then
            If bUpdatingFieldValues Then
                bIJustDisplayedFieldValue = False
                psubLeaveFields()
            End If
            ' The flag stays set only while the selection is cleared, so
            ' lboxFields_SelectedIndexChanged takes its early exit instead of leaving the fields a
            ' second time.
            bLetMeThrough = True
            lboxFields.SelectedIndex = -1
            bLetMeThrough = False
            Try
                Dim tbox As New TextBox
                ' If the active control isn't a TextBox, CType throws and the outer Catch skips
                ' the rest of the handler silently.
                tbox = CType(Me.ActiveControl, TextBox)
                ' IndexOf gives -1 for a box not held in balBoxes, and iTbox then becomes -1.
                Dim iBoxIndex As Integer = balBoxes.IndexOf(tbox)
                If iBoxIndex <> iTbox Then
                    Try
                        psubleaveBoxes()
                    Catch ex As Exception
                    End Try
                End If
                iTbox = iBoxIndex
                bUpdatingTBoxValues = True
                bTempHelpBox = tbox
                psubEnter(iTbox)
                ' All existing text is selected, so typing replaces it. An empty box keeps the
                ' caret where it is.
                If tbox.Text <> "" Then
                    tbox.SelectionStart = 0
                    tbox.SelectionLength = Len(tbox.Text)
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub BtnF7_Click(sender As Object, e As EventArgs) Handles BtnF7.Click
        psubF7()
    End Sub

    Private Sub lboxFields_Enter(sender As Object, e As EventArgs) Handles lboxFields.Enter
        ' When the boxes were being edited rather than the field values, moving into the list
        ' leaves the boxes first.
        If Not bUpdatingFieldValues Then
            psubleaveBoxes()
        End If
    End Sub

    Private Sub FormReportFASB_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Notes are saved only in EOM mode. The shared flag is then cleared either way, so it
        ' isn't still set once this form has closed.
        If ModCustomer.bEOM Then
            psubSaveNotes()
        End If
        ModCustomer.bEOM = False
    End Sub

    Private Sub lblError_Click(sender As Object, e As EventArgs) Handles Me.Click, lblError.Click
        ' Date help appears only while a box is being edited, the help label is showing and the
        ' reports info hasn't been shown yet.
        If bUpdatingTBoxValues AndAlso qlblRTB.Visible AndAlso Not bIHaveShownReportsInfo Then
            psubHelpdouse()
            LabelF1.Text = ModLabel.modLabelSetText(LabelF1, "Date Help  F1")
            LabelF1.Visible = True
        End If
    End Sub

    Private Sub lblDisposedThru_DoubleClick(sender As Object, e As EventArgs) Handles lblDisposedThru.DoubleClick
        qsubQuickHelp("REPORT01")
    End Sub

    Private Sub tboxCalcFrom_TextChanged(sender As Object, e As EventArgs) Handles tboxCalcFrom.TextChanged
        ' Typing in the box or pressing the mouse on it sets its back color to match the panel.
        tboxCalcFrom.BackColor = PanelFields.BackColor
    End Sub

    Private Sub tboxCalcFrom_MouseDown(sender As Object, e As MouseEventArgs) Handles tboxCalcFrom.MouseDown
        tboxCalcFrom.BackColor = PanelFields.BackColor
    End Sub

    Private Sub ContextMenu1_Popup(sender As Object, e As EventArgs) Handles ContextMenu1.Popup
        ' The menu is rebuilt on every popup. The source control falls back to qRTBTemp when no
        ' control is given, or when qRTBTemp is visible and qfunWasIClicked reports it was
        ' clicked. The editing items for a box are added only when the source is a box.
        Dim ctlSource As Control = ContextMenu1.SourceControl
        If ctlSource Is Nothing Then
            If qRTBTemp.Visible Then
                ctlSource = qRTBTemp
            End If
        ElseIf qRTBTemp.Visible AndAlso qfunWasIClicked(qRTBTemp) Then
            ctlSource = qRTBTemp
        End If
        Dim menuNew As New ContextMenu
        Dim bIsABox As Boolean = moddata.ModForm.qfunAmIABox(ctlSource)
        With menuNew.MenuItems
            If ModCustomer.bEOM Then
                ' Both captions go to lblcalcdate1_Click, which picks its own help topic from the
                ' same bEOM flag.
                .Add("Import date Help", New EventHandler(AddressOf lblcalcdate1_Click))
            Else
                .Add("Report date Help", New EventHandler(AddressOf lblcalcdate1_Click))
            End If
            .Add("History Help", New EventHandler(AddressOf LblHistoryDummyClick_Click))
            ' AndAlso means Focus is called only for a box, and the editing items are added only
            ' when that focus call succeeds.
            If bIsABox AndAlso ctlSource.Focus() Then
                .Add("-")
                Try
                    qMenu = New ContextMenu
                    qMenu.MenuItems.Clear()
                    QsubBoxMenuAddTo(menuNew)
                Catch ex As Exception
                    ContextMenu1.MenuItems.Clear()
                    Exit Sub
                End Try
            End If
            .Add("-")
            .Add("Close Report Options screen", New EventHandler(AddressOf btnEscape_Click))
        End With
        qsubAreMenusIdentical(ContextMenu1, menuNew)
    End Sub

    Private Sub lblError_DoubleClick(sender As Object, e As EventArgs) Handles lblError.DoubleClick
        ' Copies the help label's text to the clipboard through a throwaway TextBox. Finally
        ' disposes that box even if the copy fails.
        If qlblRTB.Visible Then
            moddata.qBox = New TextBox
            moddata.qBox.Text = qlblRTB.Text
            Try
                moddata.qBox.SelectAll()
                moddata.qBox.Copy()
            Catch ex As Exception
            Finally
                moddata.qBox.Dispose()
            End Try
        End If
    End Sub

    Private Sub lboxFields_DoubleClick(sender As Object, e As EventArgs) Handles lboxFields.DoubleClick
        ' Index 0, or no selection, doesn't move focus.
        If lboxFields.SelectedIndex > 0 Then
            tboxValues.Focus()
        End If
    End Sub

    Private Sub btnCalcFromPrior_Click(sender As Object, e As EventArgs) Handles btnCalcFromPrior.Click
        psubOtherClicks()
        ' The date label must read as a three-letter month name, a space, then a four-digit year.
        ' The year (characters 4 to 7) comes first, followed by the month number that
        ' modFunGetNumericMonth gives for the name. pfunBumpCalcDates then moves that back one
        ' step.
        Dim sDate As String = lblCalcDate1.Text.Substring(4, 4) & moddata.modFunGetNumericMonth(lblCalcDate1.Text.Substring(0, 3))
        sCalcDate1 = pfunBumpCalcDates(sDate, False)
        ' Without bFASBFuture the range is a single month, so Thru always follows From.
        If Not bFASBFuture Then
            sCalcDate2 = sCalcDate1
        End If
        psubDisplayNewCalcDates()
        psubPanelHistoryVisible()
    End Sub

    Private Sub btnCalcFromNext_Click(sender As Object, e As EventArgs) Handles btnCalcFromNext.Click
        psubOtherClicks()
        Dim sDate As String = lblCalcDate1.Text.Substring(4, 4) & moddata.modFunGetNumericMonth(lblCalcDate1.Text.Substring(0, 3))
        sCalcDate1 = pfunBumpCalcDates(sDate, True)
        If Not bFASBFuture Then
            sCalcDate2 = sCalcDate1
        ElseIf moddata.modDateYYMM(sCalcDate1) >= moddata.modDateYYMM(sCalcDate2) Then
            sCalcDate2 = sCalcDate1
        End If
        psubDisplayNewCalcDates()
        psubPanelHistoryVisible()
    End Sub

    Private Sub btnCalcThruPrior_Click(sender As Object, e As EventArgs) Handles btnCalcThruPrior.Click
        psubOtherClicks()
        Dim sDate As String = lblCalcDate2.Text.Substring(4, 4) & moddata.modFunGetNumericMonth(lblCalcDate2.Text.Substring(0, 3))
        sCalcDate2 = pfunBumpCalcDates(sDate, False)
        ' The labels still show the dates from before the bump, since psubDisplayNewCalcDates runs
        ' later. A range that was a single month therefore moves back as a whole.
        If lblCalcDate1.Text = lblCalcDate2.Text Then
            sCalcDate1 = sCalcDate2
        End If
        psubDisplayNewCalcDates()
        psubPanelHistoryVisible()
    End Sub

    Private Sub btnCalcThruNext_Click(sender As Object, e As EventArgs) Handles btnCalcThruNext.Click
        psubOtherClicks()
        Dim sDate As String = lblCalcDate2.Text.Substring(4, 4) & moddata.modFunGetNumericMonth(lblCalcDate2.Text.Substring(0, 3))
        sCalcDate2 = pfunBumpCalcDates(sDate, True)
        ' Moving Thru forward can't put it before From, so From is left alone.
        psubDisplayNewCalcDates()
        psubPanelHistoryVisible()
    End Sub

    Private Sub RB1_Click(sender As Object, e As EventArgs) Handles RB1.Click, RB2.Click
        psubOtherClicks()
        ' After a click, both radio buttons are taken out of the tab order.
        RB1.TabStop = False
        RB2.TabStop = False
    End Sub

    Private Sub lblnavigate_Click(sender As Object, e As EventArgs) Handles lblNavigate.Click
        If bAuditReport Then
            qsubQuickHelp("R40")
        Else
            Dim sHelp As String = "R03"
            ' When history creation is on, the help key becomes "R03", then cmChar, then the text
            ' from pfunHistory1.
            If moddata.bmCreateHistory Then
                sHelp = sHelp & CStr(moddata.cmChar) & pfunHistory1()
            End If
            qsubQuickHelp(sHelp)
        End If
        psubFocus()
    End Sub

    Private Sub btnqtips_Click(sender As Object, e As EventArgs)
        psubPrintPrefs()
        psubFocus()
    End Sub

    Private Sub lblReportFormat_Click(sender As Object, e As EventArgs)
        If moddata.bmAllocate Then
            Dim sType As String = ""
            ' Report 97 maps to "F", 98 to "T" and 99 to "E". Any other report number, or
            ' bmAllocate being off, shows no help, but focus is still restored.
            Select Case ModCustomer.imReportNumber
                Case 97
                    sType = "F"
                Case 98
                    sType = "T"
                Case 99
                    sType = "E"
            End Select
            If sType <> "" Then
                qsubQuickHelp(ModAllocate.modfunDocAllocateExpand(sType))
            End If
        End If
        psubFocus()
    End Sub

    Private Sub RBExpandYes_CheckedChanged(sender As Object, e As EventArgs) Handles RBExpandYes.CheckedChanged, RBExpandNo.CheckedChanged
        ' Both radio buttons raise this event, and the result depends only on RBExpandYes: "B"
        ' when it is checked, "N" otherwise.
        If RBExpandYes.Checked Then
            sWhichGLtoAllocateAndExpand = "B"
            Exit Sub
        End If
        sWhichGLtoAllocateAndExpand = "N"
    End Sub

    Private Sub lblFutureText_Click(sender As Object, e As EventArgs)
        ' Only reports 97 (P00) and 99 (E00) have help here. lblReportName_MouseUp and
        ' LblFutureText_MouseUp also route clicks here.
        Select Case ModCustomer.imReportNumber
            Case 97, 99
                Dim sHelp As String
                If ModCustomer.imReportNumber = 97 Then
                    sHelp = "P00"
                Else
                    sHelp = "E00"
                End If
                qsubQuickHelp(sHelp)
        End Select
        psubFocus()
    End Sub

    Private Sub lblcalcdate1_Click(sender As Object, e As EventArgs)
        ' Help topic B20 is shown in EOM mode and B21 otherwise. The context menu and
        ' lblCalc_MouseUp also call this.
        If ModCustomer.bEOM Then
            qsubQuickHelp("B20")
        Else
            qsubQuickHelp("B21")
        End If
        psubFocus()
    End Sub

    Private Sub RB3_CheckedChanged(sender As Object, e As EventArgs) Handles RB4.CheckedChanged, RB3.CheckedChanged
        ' Both buttons raise this event, so the final state depends only on RB3: unchecked means
        ' the alternate export format.
        If RB3.Checked Then
            bAlternateExportFormat = False
            Exit Sub
        End If
        bAlternateExportFormat = True
    End Sub

    Private Sub qlblRTB_Click(sender As Object, e As EventArgs)
        ' While field values are being edited, focus goes to tboxReportName. That runs the shared
        ' Enter handler, which leaves the field editing. Focus then moves on to tboxInvisible, and
        ' the report name box gets its saved back color back.
        If bUpdatingFieldValues Then
            Dim colorBack As System.Drawing.Color = tboxReportName.BackColor
            tboxReportName.Focus()
            tboxReportName.BackColor = colorBack
            tboxInvisible.Focus()
            Exit Sub
        End If
        If Not bIHaveShownReportsInfo Then
            psubHelpdouse()
            LabelF1.Text = ModLabel.modLabelSetText(LabelF1, "Date Help  F1")
            LabelF1.Visible = True
        End If
    End Sub

    Private Sub qRTBtemp_Mousedown(sender As Object, e As MouseEventArgs)
        ' bLeaveBoxesAlone is set around the refocus, so the shared Enter handler doesn't run
        ' psubleaveBoxes or psubEnter again. The box's saved selection is then restored before the
        ' help is shown.
        If e.Button = MouseButtons.Left AndAlso Not bUpdatingFieldValues AndAlso Not bIHaveShownReportsInfo Then
            bLeaveBoxesAlone = True
            bTempHelpBox.Focus()
            bTempHelpBox.SelectionStart = iBoxSelectionStartHelp
            bTempHelpBox.SelectionLength = iboxSelectionLengthHelp
            bLeaveBoxesAlone = False
            psubHelpdouse()
            LabelF1.Text = ModLabel.modLabelSetText(LabelF1, "Date Help  F1")
            LabelF1.Visible = True
        End If
    End Sub

    Private Sub qRTBtemp_mouseup(sender As Object, e As MouseEventArgs)
    End Sub

    Private Sub CBExportReport_CheckedChanged(sender As Object, e As EventArgs) Handles CBExportReport.CheckedChanged
        If CBExportReport.Checked Then
            LbExportReport.Text = "Export Report = Yes"
            Exit Sub
        End If
        LbExportReport.Text = "Export Report = No"
    End Sub

    Private Sub Classdp1_DropDown(sender As Object, e As EventArgs)
        ' The prompt shows while the picker is open. CloseUp restores slbldp1text, and psubdp1
        ' checks for that text.
        lblDP1.Text = "Select a date"
    End Sub

    Private Sub Classdp1_CloseUp(sender As Object, e As EventArgs)
        lblDP1.Text = slbldp1text
    End Sub

    Private Sub Classdp1_Click(sender As Object, e As EventArgs)
        If bTempHelpBox.Text IsNot Nothing Then
            bdp1WasEntered = True
        End If
    End Sub

    Private Sub Classlbldp1_Click(sender As Object, e As EventArgs)
        psubdp1()
    End Sub

    Private Sub psubdp1()
        ' Acts only when the label shows slbldp1text, that is, after the picker has closed. The
        ' picked date goes into the box last kept in bTempHelpBox as a short date, and the old
        ' text comes back if that fails. The label then changes, so another click does nothing
        ' until the picker closes again.
        If lblDP1.Text = slbldp1text Then
            Try
                Dim sOldText As String = bTempHelpBox.Text
                Try
                    bTempHelpBox.Text = DP1.Value.Date.ToShortDateString()
                Catch ex As Exception
                    bTempHelpBox.Text = sOldText
                End Try
                bTempHelpBox.Focus()
            Catch ex As Exception
            End Try
            lblDP1.Text = "Click dropdown to select a date"
        End If
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        ' Every command key's name is recorded in moddata.smKeyDown before any special handling.
        moddata.smKeyDown = keyData.ToString()
        Select Case UCase(moddata.smKeyDown)
            Case "ENTER"
                Try
                    If Me.ActiveControl Is DP1 Then
                        ' Enter on the date picker is turned into Tab to move on. Returning True
                        ' consumes the Enter. Every other key goes on to the base processing.
                        SendKeys.Send("{Tab}")
                        Return True
                    End If
                Catch ex As Exception
                End Try
        End Select
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub LabelPrintRecords_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelPrintRecords.MouseUp
        ' The four output labels differ only in two flags set before psubF4. bmReportDetail picks
        ' records (True) or totals (False), and bmReportPrinter picks printer (True) or screen
        ' (False).
        If e.Button = MouseButtons.Left Then
            ModCustomer.bmReportDetail = True
            ModCustomer.bmReportPrinter = True
            psubF4()
        End If
    End Sub

    Private Sub LabelPrintTotals_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelPrintTotals.MouseUp
        If e.Button = MouseButtons.Left Then
            ModCustomer.bmReportDetail = False
            ModCustomer.bmReportPrinter = True
            psubF4()
        End If
    End Sub

    Private Sub LabelCRTRecords_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelCRTRecords.MouseUp, LabelExportGo.MouseUp, LabelFutureGo.MouseUp
        ' LabelExportGo and LabelFutureGo share this handler, so they also run the screen-records
        ' setting.
        If e.Button = MouseButtons.Left Then
            ModCustomer.bmReportDetail = True
            ModCustomer.bmReportPrinter = False
            psubF4()
        End If
    End Sub

    Private Sub LabelCRTTotals_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelCRTTotals.MouseUp
        If e.Button = MouseButtons.Left Then
            ModCustomer.bmReportDetail = False
            ModCustomer.bmReportPrinter = False
            psubF4()
        End If
    End Sub

    Private Sub LabelF1_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF1.MouseUp
        If e.Button = MouseButtons.Left Then
            btnF1_Click(btnF1, EventArgs.Empty)
        End If
    End Sub

    Private Sub LabelPrintPrefs_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelPrintPrefs.MouseUp
        If e.Button = MouseButtons.Left Then
            psubPrintPrefs()
            psubFocus()
        End If
    End Sub

    Private Sub LabelEsc_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelEsc.MouseUp
        ' No button check here, so a release of any mouse button closes the form.
        psubClose()
    End Sub

    Private Sub lblRenewRecords_MouseUp(sender As Object, e As MouseEventArgs) Handles lblRenewRecords.MouseUp
        If e.Button = MouseButtons.Left Then
            qsubQuickHelp("P02")
            psubFocus()
        End If
    End Sub

    Private Sub LblFutureText_MouseUp(sender As Object, e As MouseEventArgs) Handles lblFutureText.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim eArgs As New EventArgs
            lblFutureText_Click(sender, eArgs)
        End If
    End Sub

    Private Sub Lblfields_MouseUp(sender As Object, e As MouseEventArgs) Handles lblFields.MouseUp, LblLimit.MouseUp
        If e.Button = MouseButtons.Left Then
            qsubQuickHelp("REPORT01")
            psubFocus()
        End If
    End Sub

    Private Sub lblCalc_MouseUp(sender As Object, e As MouseEventArgs) Handles lblCalc.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim eArgs As New EventArgs
            lblcalcdate1_Click(sender, eArgs)
        End If
    End Sub

    Private Sub lblreportformat_MouseUp(sender As Object, e As MouseEventArgs) Handles lblReportFormat.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim eArgs As New EventArgs
            lblReportFormat_Click(sender, eArgs)
        End If
    End Sub

    Private Sub LblHistoryDummyClick_Click(sender As Object, e As EventArgs)
        qsubQuickHelp("B22")
        psubFocus()
    End Sub

    Private Sub Lblhistory_Mouseup(sender As Object, e As MouseEventArgs) Handles lblHistory.MouseUp
        If e.Button = MouseButtons.Left Then
            qsubQuickHelp("B22")
            psubFocus()
        End If
    End Sub

    Private Sub lblReportName_MouseUp(sender As Object, e As MouseEventArgs) Handles lblReportName.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim eArgs As New EventArgs
            lblFutureText_Click(sender, eArgs)
        End If
    End Sub

    Private Sub LbExportReport_MouseUp(sender As Object, e As MouseEventArgs) Handles LbExportReport.MouseUp
        If e.Button = MouseButtons.Left Then
            qsubQuickHelp("R10")
            psubFocus()
        End If
    End Sub

    Private Sub Btncalcfromnext_MouseEnter(sender As Object, e As EventArgs) Handles btnCalcFromPrior.MouseEnter, btnCalcFromNext.MouseEnter, btnCalcThruPrior.MouseEnter, btnCalcThruNext.MouseEnter
        ' Hovering turns the date buttons white. Leaving hands the color back to ModColor.
        CType(sender, Button).BackColor = Color.White
    End Sub

    Private Sub Btncalcfromnext_MouseLeave(sender As Object, e As EventArgs) Handles btnCalcFromPrior.MouseLeave, btnCalcFromNext.MouseLeave, btnCalcThruPrior.MouseLeave, btnCalcThruNext.MouseLeave
        ModColor.psubModColorSetAControlColor(CType(sender, Button), "")
    End Sub

    Private Sub PanelFields_Paint(sender As Object, e As PaintEventArgs) Handles PanelFields.Paint
    End Sub

    Private Sub BtnF7_MouseEnter(sender As Object, e As EventArgs) Handles BtnF7.MouseEnter
        ModColor.psubModColorMouseEnter(CType(sender, Control))
    End Sub

    Private Sub BtnF7_MouseLeave(sender As Object, e As EventArgs) Handles BtnF7.MouseLeave
        ModColor.psubModColorSetAControlColor(BtnF7, "")
        ' The ModColor reset is overridden right away with the info label's back color.
        BtnF7.BackColor = ModColor.FColors.LblINFO.BackColor
    End Sub

    Private Sub lblCalcDate1_MouseUp(sender As Object, e As MouseEventArgs) Handles lblCalcDate1.MouseUp, lblCalcDate2.MouseUp
        If e.Button = MouseButtons.Left Then
            ' The month labels can't be edited directly. Clicking one only shows how to change it.
            Dim sMsg As String = "Click a Prior or Next button to change." & moddata.smFeed
            qfunMsgBox(sMsg, "Click Prior or Next", "O", "O", "")
        End If
    End Sub

    Private Sub lblMonths_MouseUp(sender As Object, e As MouseEventArgs) Handles lblMonths.MouseUp
        If e.Button = MouseButtons.Left Then
            ' Clicking the months label acts like the Thru Next button.
            Dim mArgs As New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)
            btnCalcThruNext_Click(sender, mArgs)
        End If
    End Sub

    Private Sub TboxNotes_TextChanged(sender As Object, e As EventArgs) Handles TboxNotes.TextChanged
        bDidNotesChange = True
    End Sub

    Private Sub JVMenu_Click(sender As Object, e As EventArgs)
        psubSetJVDisplay(False)
    End Sub

    Private Sub FormReportFASB_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Runs after the Closing handler has saved any notes.
        qsubUnLock("E")
    End Sub

    Private Sub LabelCRTTotals_EnabledChanged(sender As Object, e As EventArgs) Handles LabelCRTTotals.EnabledChanged
        ' Enabling the totals label shows all four output labels. Disabling it hides all four.
        ' When it is enabled and already visible, nothing changes.
        If LabelCRTTotals.Enabled Then
            If Not LabelCRTTotals.Visible Then
                LabelPrintRecords.Visible = True
                LabelPrintTotals.Visible = True
                LabelCRTRecords.Visible = True
                LabelCRTTotals.Visible = True
                Exit Sub
            End If
        Else
            LabelPrintRecords.Visible = False
            LabelPrintTotals.Visible = False
            LabelCRTRecords.Visible = False
            LabelCRTTotals.Visible = False
        End If
    End Sub

    Private Sub FormReportFASB_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Layout uses fixed base sizes plus the extra width from modColorfunHowWideAmI. For
        ' example, an extra 100 gives PanelScreens 899, PanelValues 402 and tboxValues 392. Any
        ' error leaves the layout partly applied.
        Dim iExtraWidth As Integer = ModColor.modColorfunHowWideAmI(Me)
        Try
            PanelScreens.Width = 799 + iExtraWidth
            For Each ctl As Control In Me.Controls
                ' The partner control is found by name, ignoring case: PanelScreens' name followed
                ' by "PB". Only the first match is resized.
                If UCase(ctl.Name) = UCase(PanelScreens.Name) & "PB" Then
                    ctl.Width = PanelScreens.Width
                    Exit For
                End If
            Next
            LabelSendToPrinter.Left = 311 + iExtraWidth
            LabelPrintRecords.Left = 324 + iExtraWidth
            LabelPrintTotals.Left = 450 + iExtraWidth
            LabelCRTRecords.Left = 576 + iExtraWidth
            LabelCRTTotals.Left = 700 + iExtraWidth
            tboxValues.Width = 292 + iExtraWidth
            PanelValues.Width = 302 + iExtraWidth
            qRTBTemp.Width = PanelValues.Width
            ' The help text box fills down to the form's bottom edge, less the caption and menu
            ' heights and a 10-pixel margin.
            qRTBTemp.Height = Me.Height - (qRTBTemp.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + 10)
            qlblRTB.Width = qRTBTemp.Width
            PanelReportName.Width = 598 + iExtraWidth
        Catch ex As Exception
        End Try
    End Sub
End Class
