' Handles the events of the report options form. The context menu is rebuilt on every popup from
' the form's current flags. The Prior and Next buttons step the calculation from and through
' periods. Label clicks either pass a help identifier to qsubQuickHelp or set bmReportDetail and
' bmReportPrinter before psubF4 runs. The date picker's value is copied into the temporary help
' box, and Enter is remapped while the picker is active. Resize re-lays out the widths. Shared
' fields such as imReportNumber, bEOM, bAuditReport and bmAllocate decide which branches run, and
' most handlers finish by calling psubFocus.
Option Strict Off
Option Explicit On

Imports System.Windows
Imports System.Windows.Forms.Cursors

Partial Public Class FormReportU04
    Inherits MasterForm

    ''' <summary>
    ''' The menu is built fresh on every popup, so its items always match the current flags and the
    ''' current focus. The focus control is ContextMenu1.SourceControl. When there is no source
    ''' control, it falls back to qRTBTemp if that is visible, otherwise to the form itself. When
    ''' there is a source control, qRTBTemp still wins if it is visible and qfunWasIClicked says it
    ''' was clicked.
    ''' </summary>
    Private Sub ContextMenu1_Popup(sender As Object, e As EventArgs) Handles ContextMenu1.Popup
        'send the focus control here
        Dim oFocusControl As Control
        oFocusControl = ContextMenu1.SourceControl
        If oFocusControl Is Nothing Then
            If qRTBTemp.Visible Then
                oFocusControl = qRTBTemp
            Else
                oFocusControl = Me
            End If
        Else
            If qRTBTemp.Visible Then
                If qfunWasIClicked(qRTBTemp) Then
                    oFocusControl = qRTBTemp
                End If
            End If
        End If

        If oFocusControl.Name = qRTBTemp.Name Then

        End If

        Dim oMenu As New System.Windows.Forms.ContextMenu
        Dim bIsTheFocusAbox As Boolean = ModForm.qfunAmIABox(oFocusControl) 'obs can't assume an option is not a box
        Dim sMsg As String
        Dim oMenuItem As MenuItem
        Dim bAddStuff As Boolean

        With oMenu.MenuItems
            ' While date help is showing, its close item comes first, followed by a separator.
            If bDisplayingDateHelp Then
                'by request 11/2023
                .Add("Close From-Through Date Help", AddressOf qlblRTB_Click)
                .Add("-")
            End If

            ' And and AndAlso bind tighter than Or, so this reads as "not a box" Or ("is a box"
            ' And "is tboxValues" AndAlso "BtnF7 visible"). For a non-box focus the item is
            ' therefore added even when BtnF7 is hidden, and it is then disabled on the next
            ' lines. For a box other than tboxValues the item is not added.
            If bIsTheFocusAbox = False Or bIsTheFocusAbox = True And oFocusControl.Name = tboxValues.Name AndAlso BtnF7.Visible = True Then
                ' The menu caption reuses the button text with the key name removed and the result
                ' trimmed.
                sMsg = Trim(BtnF7.Text.Replace("F7", ""))
                oMenuItem = .Add(sMsg, AddressOf BtnF7_Click)
                oMenuItem.Enabled = BtnF7.Visible
                .Add("-")
            End If

            ' This header item has no handler; it only labels the help entries below it.
            .Add("          - Help -")

            sMsg = "Report Options"
            If bAuditReport Then
                sMsg = "Audit Report"
            End If
            .Add(sMsg & ", enlarge view", AddressOf lblnavigate_Click)
            If bDisplayingDateHelp = False Then
                If bUpdatingTBoxValues Then
                    ' Add returns the new MenuItem, so its Visible can be set inline; here it
                    ' follows btnF1.Enabled.
                    .Add("From Through Dates", AddressOf Me.btnF1_Click).Visible = btnF1.Enabled
                End If
            End If

            sMsg = "Calculate " & modAmoType
            If bEOM Then
                sMsg = sMsg & " From Through Dates"
            Else
                sMsg = sMsg & " From Through Dates"
            End If
            oMenuItem = .Add(sMsg, AddressOf lblcalcdate1_Click)
            ' This item stays in the menu but is enabled only while the first calculation date
            ' label is shown.
            oMenuItem.Enabled = lblCalcDate1.Visible

            ' Substring(0, 1) needs smAPPU to hold at least one character, or it throws.
            If moddata.smAPPU.Substring(0, 1) <> "U" Then
                .Add("Date and Field Filters", AddressOf lblDisposedThru_DoubleClick)
            End If

            ' The allocation expand item appears only for report numbers 97 and 99.
            ' lblReportFormat_Click also handles 98 when it is reached from its label.
            If moddata.bmAllocate AndAlso (imReportNumber = 97 Or imReportNumber = 99) Then
                .Add("Expand Allocation records", AddressOf lblReportFormat_Click)
            End If

            If imReportNumber = 97 Then
                .Add("Future Projections", AddressOf lblFutureText_Click)
            End If

            If imReportNumber = 99 Then
                .Add("Export records", AddressOf lblFutureText_Click)
            End If

            ' Focus is called only when the control is a box, because AndAlso short-circuits. It
            ' moves the focus and returns whether that worked, so the box items are added only if
            ' the box actually took focus.
            If bIsTheFocusAbox AndAlso oFocusControl.Focus Then
                bAddStuff = bUpdatingTBoxValues
                .Add("-")
                ' If adding the box items fails, ContextMenu1 is emptied and the handler returns
                ' early. In that case the closing item and the comparison below never run.
                Try
                    qMenu = New System.Windows.Forms.ContextMenu
                    qMenu.MenuItems.Clear()
                    QsubBoxMenuAddTo(oMenu)
                Catch
                    ContextMenu1.MenuItems.Clear()
                    Exit Sub
                End Try
            End If

            .Add("-")
            .Add("Close Report Options screen", AddressOf btnEscape_Click)
        End With

        ' The finished oMenu is passed to qsubAreMenusIdentical together with ContextMenu1, which
        ' is the menu that is popping up.
        qsubAreMenusIdentical(ContextMenu1, oMenu)
    End Sub

    ''' <summary>
    ''' Copies the text of qlblRTB through a temporary TextBox, because TextBox.Copy puts the
    ''' selected text on the clipboard. The Finally block disposes the box whether or not the copy
    ''' succeeds.
    ''' </summary>
    Private Sub lblError_DoubleClick(sender As Object, e As System.EventArgs) Handles lblError.DoubleClick
        If qlblRTB.Visible Then
            qBox = New TextBox
            qBox.Text = qlblRTB.Text
            Try
                qBox.SelectAll()
                qBox.Copy()
            Catch
                'a poor way of coding, one kig to not fall off a cliff
            Finally
                qBox.Dispose()
            End Try
        End If
    End Sub
    Private Sub lboxFields_DoubleClick(sender As Object, e As System.EventArgs) Handles lboxFields.DoubleClick
        ' Index 0 is excluded along with -1 (no selection), so double-clicking the first entry
        ' does not move the focus.
        If lboxFields.SelectedIndex > 0 Then
            tboxValues.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Steps the from period back by one. The label text is expected to hold a three-letter month
    ''' at position 0 and a four-digit year at position 4. For example, "Mar 2024" yields "2024"
    ''' followed by what modFunGetNumericMonth returns for "Mar".
    ''' </summary>
    Private Sub btnCalcFromPrior_Click(sender As System.Object, e As System.EventArgs) Handles btnCalcFromPrior.Click
        Dim sDateIn As String
        psubOtherClicks()
        sDateIn = lblCalcDate1.Text.Substring(4, 4) & modFunGetNumericMonth(lblCalcDate1.Text.Substring(0, 3))
        sCalcDate1 = pfunBumpCalcDates(sDateIn, False)
        ' The labels still show the values from before the bump. If from and through were the same
        ' period, through moves back together with from, so from never ends up after through.
        If lblCalcDate1.Text = lblCalcDate2.Text Then
            sCalcDate2 = sCalcDate1
        End If
        psubDisplayNewCalcDates()
        psubPanelHistoryVisible()
    End Sub

    Private Sub btnCalcFromNext_Click(sender As System.Object, e As System.EventArgs) Handles btnCalcFromNext.Click
        Dim sDateIn As String
        psubOtherClicks()
        sDateIn = lblCalcDate1.Text.Substring(4, 4) & modFunGetNumericMonth(lblCalcDate1.Text.Substring(0, 3))
        sCalcDate1 = pfunBumpCalcDates(sDateIn, True)
        ' These are string comparisons of fixed-width year-then-month keys, so character order
        ' matches date order. Moving from forward past through drags through along with it.
        If sCalcDate2 < sCalcDate1 Then
            sCalcDate2 = sCalcDate1
        End If
        psubDisplayNewCalcDates()
        psubPanelHistoryVisible()
    End Sub

    Private Sub btnCalcThruPrior_Click(sender As System.Object, e As System.EventArgs) Handles btnCalcThruPrior.Click
        Dim sDateIn As String
        psubOtherClicks()
        sDateIn = lblCalcDate2.Text.Substring(4, 4) & modFunGetNumericMonth(lblCalcDate2.Text.Substring(0, 3))
        sCalcDate2 = pfunBumpCalcDates(sDateIn, False)
        ' The mirror case of the from-prior step: when both labels showed the same period, from
        ' moves back together with through.
        If lblCalcDate1.Text = lblCalcDate2.Text Then
            sCalcDate1 = sCalcDate2
        End If
        psubDisplayNewCalcDates()
        psubPanelHistoryVisible()
    End Sub

    Private Sub btnCalcThruNext_Click(sender As System.Object, e As System.EventArgs) Handles btnCalcThruNext.Click
        Dim sDateIn As String
        psubOtherClicks()
        sDateIn = lblCalcDate2.Text.Substring(4, 4) & modFunGetNumericMonth(lblCalcDate2.Text.Substring(0, 3))
        ' Moving through forward cannot put it before from, so no adjustment is needed here.
        sCalcDate2 = pfunBumpCalcDates(sDateIn, True)
        psubDisplayNewCalcDates()
        psubPanelHistoryVisible()
    End Sub


    ''' <summary>
    ''' Handles both RB1 and RB2. Clearing TabStop on both keeps the pair out of the tab order after
    ''' either one is clicked.
    ''' </summary>
    Private Sub RB1_Click(sender As Object, e As System.EventArgs) Handles RB1.Click, RB2.Click
        psubOtherClicks()
        RB1.TabStop = False
        RB2.TabStop = False
    End Sub

    Private Sub lblnavigate_Click(sender As Object, e As System.EventArgs) Handles lblNavigate.Click
        ' The audit report takes priority over the "U" application check. Only the remaining case
        ' appends cmChar and pfunHistory1() to its identifier, and only when bmCreateHistory is
        ' set.
        If bAuditReport Then
            qsubQuickHelp("R40")
        ElseIf moddata.smAPPU.Substring(0, 1) = "U" Then
            qsubQuickHelp("R04")
        Else
            Dim sMsgID As String = "R03"
            If bmCreateHistory Then
                sMsgID = sMsgID & cmChar & pfunHistory1()
            End If
            qsubQuickHelp(sMsgID)
        End If
        psubFocus()
    End Sub
    Private Sub btnqtips_Click(sender As Object, e As System.EventArgs)
        psubPrintPrefs()
        psubFocus()
    End Sub
    ''' <summary>
    ''' Report numbers 97, 98 and 99 map to "F", "T" and "E". Any other number, or bmAllocate being
    ''' false, skips the help call, but psubFocus still runs.
    ''' </summary>
    Private Sub lblReportFormat_Click(sender As Object, e As System.EventArgs)
        If bmAllocate Then
            Dim sChoice As String = ""
            Select Case imReportNumber
                Case 97
                    sChoice = "F"
                Case 98
                    sChoice = "T"
                Case 99
                    sChoice = "E"
            End Select
            If sChoice <> "" Then
                qsubQuickHelp(modfunDocAllocateExpand(sChoice))
            End If
        End If

        psubFocus()

    End Sub
    ''' <summary>
    ''' Both radio buttons raise this event, so switching between them fires it twice. Because the
    ''' value depends only on RBExpandYes.Checked, the final result is "B" for yes and "N" for no.
    ''' </summary>
    Private Sub RBExpandYes_CheckedChanged(sender As Object, e As System.EventArgs) Handles RBExpandYes.CheckedChanged, RBExpandNo.CheckedChanged
        If RBExpandYes.Checked Then
            sWhichGLtoAllocateAndExpand = "B"
        Else
            sWhichGLtoAllocateAndExpand = "N"
        End If
    End Sub

    ''' <summary>
    ''' Only reports 97 and 99 have a message here. Other report numbers just refocus. Both the
    ''' label click and the report name label route to this handler.
    ''' </summary>
    Private Sub lblFutureText_Click(sender As Object, e As System.EventArgs)
        Select Case imReportNumber
            Case 97, 99
                Dim sMsgID As String
                If imReportNumber = 97 Then
                    sMsgID = "P00"
                Else
                    sMsgID = "E00"
                End If
                qsubQuickHelp(sMsgID)
        End Select
        psubFocus()
    End Sub

    Private Sub lblcalcdate1_Click(sender As Object, e As System.EventArgs)
        ' Report 97 takes priority over bEOM when choosing the help identifier.
        If imReportNumber = 97 Then
            qsubQuickHelp("P00")
        ElseIf bEOM Then
            qsubQuickHelp("R21")
        Else
            qsubQuickHelp("R20")
        End If
        psubFocus()
    End Sub
    ''' <summary>
    ''' Raised by both RB3 and RB4. The alternate export format is on whenever RB3 is not checked.
    ''' </summary>
    Private Sub RB3_CheckedChanged(sender As Object, e As System.EventArgs) Handles RB3.CheckedChanged, RB4.CheckedChanged
        If RB3.Checked Then
            bAlternateExportFormat = False
        Else
            bAlternateExportFormat = True
        End If
    End Sub

    Private Sub qlblRTB_Click(sender As Object, e As System.EventArgs)
        ' While field values are being updated, the report name box briefly takes focus and then
        ' focus moves to tboxInvisible. Its BackColor is saved before the focus and put back
        ' afterwards, so no color change made while it held focus remains.
        If bUpdatingFieldValues Then
            Dim previousBackColor As Color = tboxReportName.BackColor
            tboxReportName.Focus()
            tboxReportName.BackColor = previousBackColor
            tboxInvisible.Focus()
        Else
            ' Once the reports info has been shown, clicking does nothing.
            If bIHaveShownReportsInfo = True Then
                Return
            End If
            psubHelpdouse()
            LabelF1.Text = modLabelSetText(LabelF1, "Date Help  F1")
            LabelF1.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Only a left press acts, and not while field values are updating or after the reports info
    ''' has been shown. bLeaveBoxesAlone is true only while focus and the saved selection
    ''' (iBoxSelectionStartHelp and iboxSelectionLengthHelp) are restored to bTempHelpBox.
    ''' </summary>
    Private Sub qRTBtemp_Mousedown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            If bUpdatingFieldValues = True Then 'since all the mouseups, or downs become clicks
                Return
            ElseIf bIHaveShownReportsInfo = True Then
                Return
            End If
            bLeaveBoxesAlone = True
            bTempHelpBox.Focus()
            bTempHelpBox.SelectionStart = iBoxSelectionStartHelp
            bTempHelpBox.SelectionLength = iboxSelectionLengthHelp
            bLeaveBoxesAlone = False
            psubHelpdouse()
            LabelF1.Text = modLabelSetText(LabelF1, "Date Help  F1")
            LabelF1.Visible = True
        End If
    End Sub
    Private Sub qRTBtemp_mouseup(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If bUpdatingFieldValues Or bIHaveShownReportsInfo Then
            Select Case e.Button
            End Select
        End If

    End Sub
    Private Sub CBExportReport_CheckedChanged(sender As Object, e As System.EventArgs) Handles CBExportReport.CheckedChanged
        If CBExportReport.Checked Then
            LbExportReport.Text = "Export Report = Yes"
        Else
            LbExportReport.Text = "Export Report = No"
        End If
    End Sub
    ''' <summary>
    ''' While the picker is dropped down, the label shows a prompt. This matters for psubdp1, which
    ''' acts only when the label equals slbldp1text.
    ''' </summary>
    Private Sub Classdp1_DropDown(sender As System.Object, e As System.EventArgs)
        lblDP1.Text = "Select a date"
    End Sub
    ''' <summary>
    ''' The label is set back to slbldp1text first, so the psubdp1 call that follows commits the
    ''' chosen date.
    ''' </summary>
    Private Sub Classdp1_CloseUp(sender As System.Object, e As System.EventArgs)
        lblDP1.Text = slbldp1text
        psubdp1()
    End Sub

    ''' <summary>
    ''' Sets bdp1WasEntered whenever the help box text is not Nothing. Nothing here clears the flag.
    ''' </summary>
    Private Sub Classdp1_Click(sender As Object, e As System.EventArgs)
        If bTempHelpBox.Text IsNot Nothing Then
            bdp1WasEntered = True
        End If
    End Sub
    Private Sub Classlbldp1_Click(sender As Object, e As System.EventArgs)
        psubdp1()
    End Sub
    ''' <summary>
    ''' Copies the picker's date into bTempHelpBox only when lblDP1 shows slbldp1text. Afterwards it
    ''' changes the label, so a second label click without a new close-up does not copy again.
    ''' psubDisplayDays runs in every case.
    ''' </summary>
    Private Sub psubdp1()
        Dim sSetText As String
        If lblDP1.Text = slbldp1text Then
            Try
                sSetText = bTempHelpBox.Text
                Try
                    ' ToShortDateString uses the current culture's short date pattern. If reading
                    ' or formatting the date fails, the previous text is put back.
                    bTempHelpBox.Text = DP1.Value.Date.ToShortDateString
                Catch
                    bTempHelpBox.Text = sSetText
                End Try
                bTempHelpBox.Focus()
            Catch
            End Try
            lblDP1.Text = "Click dropdown to select a date"
        End If
        psubDisplayDays()
    End Sub
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, keyData As System.Windows.Forms.Keys) As Boolean
        ' smKeyDown records every key combination that passes through here. Modifiers are included
        ' in the name, so Shift+Enter becomes "Enter, Shift" and does not match "ENTER" below.
        smKeyDown = keyData.ToString
        Select Case UCase(smKeyDown)
            Case "ENTER"
                Try
                    ' A plain Enter on DP1 is sent on as Tab and consumed by returning True, so
                    ' the base handler never sees it. All other keys go to the base class.
                    If ActiveControl Is DP1 Then SendKeys.Send("{Tab}") : Return True
                Catch
                End Try
        End Select
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function


    ''' <summary>
    ''' The four output labels set two flags before psubF4. "Records" sets bmReportDetail to True
    ''' and "Totals" sets it to False; "Print" sets bmReportPrinter to True and "CRT" sets it to
    ''' False.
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
    ''' The export and future "Go" labels share this path, so they run as detail output that is not
    ''' sent to the printer.
    ''' </summary>
    Private Sub LabelCRTRecords_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelCRTRecords.MouseUp, LabelExportGo.MouseUp, LabelFutureGo.MouseUp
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
    ''' Only a left click runs the F1 button's handler, with btnF1 as the sender. psubFocus runs for
    ''' every mouse button.
    ''' </summary>
    Private Sub LabelF1_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF1.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                Dim e1 As New System.EventArgs
                btnF1_Click(btnF1, System.EventArgs.Empty)
        End Select

        psubFocus()
    End Sub

    Private Sub LabelPrintPrefs_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelPrintPrefs.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                psubPrintPrefs()
                psubFocus()
        End Select

    End Sub

    ''' <summary>
    ''' Closes for any mouse button, because this handler does not check which button was released.
    ''' </summary>
    Private Sub LabelEsc_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelEsc.MouseUp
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
                Dim e1 As New System.EventArgs
                lblFutureText_Click(sender, e1)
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
                Dim e1 As New System.EventArgs
                lblcalcdate1_Click(sender, e1)
        End Select
    End Sub

    Private Sub lblreportformat_MouseUp(sender As Object, e As MouseEventArgs) Handles lblReportFormat.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                Dim e1 As New System.EventArgs
                lblReportFormat_Click(sender, e1)
        End Select
    End Sub

    ''' <summary>
    ''' bEOM is checked first, so an end-of-month run uses its own identifier even when an audit
    ''' flag is also set.
    ''' </summary>
    Private Sub Lblhistory_Mouseup(sender As Object, e As MouseEventArgs) Handles lblHistory.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                Dim msg As String = ""
                If bEOM Then
                    msg = "H20"
                ElseIf bAuditReport Then
                    msg = "R40"
                ElseIf bAuditRecap Then
                    msg = "R41"
                Else
                    msg = "H21"
                End If
                qsubQuickHelp(msg)
                psubFocus()
        End Select
    End Sub
    Private Sub lblReportName_MouseUp(sender As Object, e As MouseEventArgs) Handles lblReportName.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                Dim e1 As New System.EventArgs
                lblFutureText_Click(sender, e1)
        End Select

    End Sub

    Private Sub LbExportReport_MouseUp(sender As Object, e As MouseEventArgs) Handles LbExportReport.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                qsubQuickHelp("R10")
                psubFocus()
        End Select

    End Sub

    ''' <summary>
    ''' Option Strict Off allows the implicit cast from sender. It succeeds because this handler is
    ''' attached only to the four calc buttons.
    ''' </summary>
    Private Sub Btncalcfromnext_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCalcFromPrior.MouseEnter, btnCalcFromNext.MouseEnter, btnCalcThruPrior.MouseEnter, btnCalcThruNext.MouseEnter
        Dim oBtn As Button = sender
        oBtn.BackColor = Color.White
    End Sub
    Private Sub Btncalcfromnext_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCalcFromPrior.MouseLeave, btnCalcFromNext.MouseLeave, btnCalcThruPrior.MouseLeave, btnCalcThruNext.MouseLeave
        Dim oBtn As Button = sender
        psubModColorSetAControlColor(oBtn, "")
    End Sub

    Private Sub PanelFields_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles PanelFields.Paint

    End Sub
    Private Sub BtnF7_MouseEnter(sender As Object, e As EventArgs) Handles BtnF7.MouseEnter
        'Color the box that the mouse is over
        psubModColorMouseEnter(CType(sender, Control))
    End Sub
    ''' <summary>
    ''' The BackColor assignment after psubModColorSetAControlColor is the one that sticks, so BtnF7
    ''' always ends up with the LblINFO back color.
    ''' </summary>
    Private Sub BtnF7_MouseLeave(sender As Object, e As EventArgs) Handles BtnF7.MouseLeave
        psubModColorSetAControlColor(BtnF7, "")
        BtnF7.BackColor = FColors.LblINFO.BackColor
    End Sub

    ''' <summary>
    ''' The date labels cannot be edited directly. A left click only shows a message pointing to the
    ''' Prior and Next buttons.
    ''' </summary>
    Private Sub lblCalcDate1_MouseUp(sender As Object, e As MouseEventArgs) Handles lblCalcDate1.MouseUp, lblCalcDate2.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                Dim msg As String
                msg = "Click a Prior or Next button to change." & smFeed
                qfunMsgBox(msg, "Click Prior or Next", "O", "O", "")
        End Select

    End Sub

    Private Sub lblMonths_MouseUp(sender As Object, e As MouseEventArgs) Handles lblMonths.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                Dim e1 As New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)
        End Select

    End Sub
    ''' <summary>
    ''' Any change to the text, whether typed or set by code, sets bDidNotesChange. Nothing in these
    ''' handlers clears it.
    ''' </summary>
    Private Sub TboxNotes_TextChanged(sender As Object, e As System.EventArgs) Handles TboxNotes.TextChanged
        bDidNotesChange = True
    End Sub

    Private Sub JVMenu_Click(sender As Object, e As System.EventArgs)
        psubSetJVDisplay(False)
    End Sub

    ''' <summary>
    ''' Calls qsubUnLock with "E" once the form has closed.
    ''' </summary>
    Private Sub FormReportU04_Closed(sender As Object, e As System.EventArgs) Handles Me.Closed

        qsubUnLock("E")
    End Sub

    ''' <summary>
    ''' Clearing the field list selection and calling psubleaveBoxes are wrapped in a Try. Any error
    ''' there is ignored, and the F1 label is updated regardless.
    ''' </summary>
    Private Sub TBoxMySubtotals_Enter(sender As Object, e As System.EventArgs) Handles TBoxMySubtotals.Enter
        Try
            lboxFields.SelectedIndex = -1
            psubleaveBoxes()
        Catch
        End Try
        LabelF1.Text = modLabelSetText(LabelF1, "Screen Help  F1")
        LabelF1.Visible = True
    End Sub

    Private Sub tboxCalcFrom_Leave(sender As Object, e As System.EventArgs) Handles tboxCalcFrom.Leave, tboxCalcThru.Leave

    End Sub

    Private Sub FormReportU04_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Every width and left position below is a fixed base plus the extra width from
        ' modColorfunHowWideAmI. For example, an extra width of 200 gives PanelScreens a width of
        ' 999 and places LabelCRTTotals at 900.
        Dim bWide As Integer = modColorfunHowWideAmI(Me)
        Try
            PanelScreens.Width = 799 + bWide
            Dim oControl As Control
            ' Looks among the form's direct children for a control named like PanelScreens plus
            ' "PB", ignoring case, and sizes only the first match.
            For Each oControl In Me.Controls
                If UCase(oControl.Name) = UCase(PanelScreens.Name) & "PB" Then
                    oControl.Width = PanelScreens.Width
                    Exit For
                End If
            Next

            LabelSendToPrinter.Left = 311 + bWide
            LabelPrintRecords.Left = 324 + bWide
            LabelPrintTotals.Left = 450 + bWide
            LabelCRTRecords.Left = 576 + bWide
            LabelCRTTotals.Left = 700 + bWide

            tboxValues.Width = 292 + bWide
            PanelValues.Width = 302 + bWide
            qRTBTemp.Width = PanelValues.Width
            ' qRTBTemp fills the rest of the form's height below its own top edge, less the
            ' caption height, the menu height and 10 pixels.
            qRTBTemp.Height = Me.Height - (qRTBTemp.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + 10)
            qlblRTB.Width = qRTBTemp.Width

            ' Any exception in the Try skips the remaining layout steps without reporting
            ' anything.
            PanelReportName.Width = 598 + bWide

        Catch
        End Try
    End Sub
End Class
