' Handles the control events of the report options form. It rebuilds the right-click menu on each
' popup, steps the from and through calculation months, runs reports to the screen or printer,
' sends label clicks to help topics, and lays out the controls again on resize. Most run handlers
' set the module flags bmReportDetail and bmReportPrinter and then call psubF4, so those flags
' must be set before that call. Label MouseUp handlers act on the left button and often pass on to
' a Click handler, which the popup builder also attaches to menu items. Help handlers end with
' psubFocus.
Imports System.Math
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Partial Public Class FormReport
    Inherits MasterForm

    ''' <summary>
    ''' Builds a fresh ContextMenu on every popup and does not edit ContextMenu1 here. It first
    ''' chooses the source control. The temporary rich text box wins when it is visible and either
    ''' there is no source control or qfunWasIClicked reports a click on it. With that box hidden
    ''' and no source control, the form itself is used, so qBox is set before its Name is read.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup

        Dim qBox As Control

        qBox = ContextMenu1.SourceControl

        If qRTBTemp.Visible = True Then
            If qBox Is Nothing Then
                qBox = qRTBTemp
            Else
                If qfunWasIClicked(qRTBTemp) = True Then
                    qBox = qRTBTemp
                End If
            End If
        ElseIf qBox Is Nothing Then
            qBox = Me
        End If
        If qBox.Name() = qRTBTemp.Name Then
        End If

        Dim qContextMenu1 = New ContextMenu
        ' bControlIsABox decides two things: whether the F7 item is offered, and whether the
        ' box-specific items are added near the end.
        Dim bControlIsABox As Boolean = ModForm.qfunAmIABox(qBox)

        With qContextMenu1.MenuItems


            If bDisplayingDateHelp = True Then
                .Add("Close From-Through Date Help", New System.EventHandler(AddressOf qlblRTB_Click))
                .Add("-")
            End If

            'Show F7 if clean up a text box
            If (bControlIsABox = False Or (bControlIsABox = True And qBox.Name = tboxValues.Name)) AndAlso BtnF7.Visible = True Then
                ' The caption is the button text with "F7" removed and then trimmed, so a button
                ' text of "F7 Clear" gives a menu item of "Clear".
                .Add(Trim(BtnF7.Text.Replace("F7", "")), New System.EventHandler(AddressOf BtnF7_Click)).Enabled = BtnF7.Visible
                .Add("-")
            End If

            ' This item has no handler, so clicking it does nothing; it only acts as a heading
            ' over the help items that follow.
            .Add("          - Help -")

            Dim sText As String = "Report Options"
            If bAuditReport = True Then
                sText = "Audit Report"
            End If
            ' Reuses lblnavigate_Click, which picks the help topic from bAuditReport, the first
            ' letter of smAPPU and bmCreateHistory.
            .Add(sText & ", enlarge view", New System.EventHandler(AddressOf lblnavigate_Click))

            If bDisplayingDateHelp = False Then
                If bUpdatingTBoxValues = True Then
                    ' Visible is set on the new menu item, so when btnF1 is disabled the item is
                    ' still added but is hidden.
                    .Add("Selected From-Through Date", New System.EventHandler(AddressOf btnF1_Click)).Visible = btnF1.Enabled
                End If
            End If

            Dim sdatestext As String = ""
            If bEOM = True Then
                sdatestext = "For"
            Else
                sdatestext = "From - Through Dates"
            End If
            ' The date item is always added, but it is greyed out whenever lblCalcDate1 is hidden.
            .Add(sdatestext, New System.EventHandler(AddressOf lblcalcdate1_Click)).Enabled = lblCalcDate1.Visible
            ' smAPPU must hold at least one character; Substring(0, 1) throws on an empty string.
            If smAPPU.Substring(0, 1) <> "U" Then
                .Add("Date and Field Filters", New EventHandler(AddressOf lblDisposedThru_DoubleClick))
            End If

            ' Only reports 97 and 99 offer this item. lblReportFormat_Click maps each of them to
            ' its own one-letter document code.
            If bmAllocate = True AndAlso (imReportNumber = 97 Or imReportNumber = 99) Then
                .Add("Expand Allocation records", New EventHandler(AddressOf lblReportFormat_Click))
            End If

            If imReportNumber = 97 Then
                ' Both this item and the export item below call lblFutureText_Click, which picks
                ' the help key from imReportNumber.
                .Add("Future Projections", New EventHandler(AddressOf lblFutureText_Click))
            End If
            If imReportNumber = 99 Then
                .Add("Export records", New EventHandler(AddressOf lblFutureText_Click))
            End If

            If bControlIsABox = True Then
                ' Focus() tries to move input focus and returns whether it worked. The box items
                ' are added only when the box accepts focus, and the box keeps that focus
                ' afterwards.
                If qBox.Focus = True Then
                    .Add("-")
                    Try
                        ' qMenu is reset before qsubBoxMenuAddTo adds the box items to the new
                        ' menu. If anything throws, ContextMenu1 is emptied and the sub exits
                        ' before the comparison below.
                        qMenu = New ContextMenu
                        qMenu.MenuItems.Clear()
                        qsubBoxMenuAddTo(qContextMenu1)
                    Catch
                        ContextMenu1.MenuItems.Clear()
                        Exit Sub
                    End Try
                End If
            End If

            .Add("-")
            .Add("Close Report Options screen", New System.EventHandler(AddressOf btnEscape_Click))

        End With

        ' The new menu is passed to qsubAreMenusIdentical together with ContextMenu1. Nothing
        ' earlier in this method copies items into ContextMenu1, so what the popup finally shows
        ' depends on that call.
        qsubAreMenusIdentical(ContextMenu1, qContextMenu1)

    End Sub
    ''' <summary>
    ''' Copies the text of qlblRTB to the clipboard through a new TextBox held in the form-level
    ''' qBox, and only while qlblRTB is visible. Any error from selecting or copying is ignored.
    ''' </summary>
    Private Sub lblError_DoubleClick(sender As Object, e As EventArgs) Handles lblError.DoubleClick
        If qlblRTB.Visible = True Then
            qBox = New TextBox
            qBox.Text = qlblRTB.Text
            Try
                qBox.SelectAll()
                qBox.Copy()
            Catch
            End Try
        End If

    End Sub
    Private Sub lboxFields_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lboxFields.DoubleClick
        ' An index of 0 and an index of -1 (nothing selected) leave focus where it is, so only
        ' entries after the first move focus to tboxValues.
        If lboxFields.SelectedIndex > 0 Then
            tboxValues.Focus()
        End If
    End Sub
    '******************************************************************************************
    Private Sub btnCalcFromPrior_Click(sender As Object, ByVal e As EventArgs) Handles btnCalcFromPrior.Click

        'Lets the user set the Calc date to a different month without writing it to the database.
        psubOtherClicks()
        Dim sX As String
        ' Expects label text made of a three-letter month, a space and a four-digit year. The key
        ' is the year followed by the month number that modFunGetNumericMonth returns.
        sX = lblCalcDate1.Text.Substring(4, 4) + modFunGetNumericMonth(lblCalcDate1.Text.Substring(0, 3))

        ' pfunBumpCalcDates gets False for the Prior buttons and True for the Next buttons.
        sCalcDate1 = pfunBumpCalcDates(sX, False)
        ' If both labels showed the same month before the step, the through date moves with the
        ' from date, so a one-month range stays one month.
        If lblCalcDate1.Text = lblCalcDate2.Text Then sCalcDate2 = sCalcDate1
        ' The labels are redrawn only after both dates have their final values, so the display
        ' shows the adjusted pair.
        psubDisplayNewCalcDates()
        psubPanelHistoryVisible()
    End Sub
    '******************************************************************************************
    Private Sub btnCalcFromNext_Click(sender As Object, ByVal e As EventArgs) Handles btnCalcFromNext.Click
        'Lets the user set the Calc date to a different month without writing it to the database.
        psubOtherClicks()
        Dim sX As String
        sX = lblCalcDate1.Text.Substring(4, 4) + modFunGetNumericMonth(lblCalcDate1.Text.Substring(0, 3))
        sCalcDate1 = pfunBumpCalcDates(sX, True)

        ' Moving the from month forward can pass the through month, so the through date is pulled
        ' up to match. This is a string comparison, so it orders correctly only while both values
        ' use the same fixed-width format.
        If sCalcDate2 < sCalcDate1 Then sCalcDate2 = sCalcDate1
        psubDisplayNewCalcDates()
        psubPanelHistoryVisible()
    End Sub
    '******************************************************************************************
    Private Sub btnCalcThruPrior_Click(sender As Object, ByVal e As EventArgs) Handles btnCalcThruPrior.Click

        'Lets the user set the Calc date to a different month without writing it to the database.
        psubOtherClicks()
        Dim sX As String
        sX = lblCalcDate2.Text.Substring(4, 4) + modFunGetNumericMonth(lblCalcDate2.Text.Substring(0, 3))
        sCalcDate2 = pfunBumpCalcDates(sX, False)

        ' This mirrors the from-prior rule: a one-month range moves back as a whole.
        If lblCalcDate1.Text = lblCalcDate2.Text Then sCalcDate1 = sCalcDate2
        psubDisplayNewCalcDates()
        psubPanelHistoryVisible()
    End Sub
    '******************************************************************************************
    Private Sub btnCalcThruNext_Click(sender As Object, ByVal e As EventArgs) Handles btnCalcThruNext.Click
        psubOtherClicks()
        Dim sX As String
        sX = lblCalcDate2.Text.Substring(4, 4) + modFunGetNumericMonth(lblCalcDate2.Text.Substring(0, 3))
        ' Moving the through month forward cannot put it before the from month, so no guard is
        ' needed here.
        sCalcDate2 = pfunBumpCalcDates(sX, True)
        psubDisplayNewCalcDates()
        psubPanelHistoryVisible()
    End Sub
    ''' <summary>
    ''' Shared by RB1 and RB2. Clearing TabStop on both keeps the Tab key from stopping on the pair
    ''' after a click.
    ''' </summary>
    Private Sub RB1_Click(sender As Object, ByVal e As EventArgs) Handles RB1.Click, RB2.Click
        psubOtherClicks()
        RB1.TabStop = False
        RB2.TabStop = False

    End Sub

    '******************************************************************************************
    Private Sub lblnavigate_Click(sender As Object, ByVal e As EventArgs) Handles lblNavigate.Click

        ' The help key is chosen in order: the audit report first, then a smAPPU starting with
        ' "U", then the default key. When history is being created, the default key gets the
        ' result of pfunHistory1 added after a cmChar separator.
        If bAuditReport = True Then
            qsubQuickHelp("R40")
        Else
            If smAPPU.Substring(0, 1) = "U" Then
                qsubQuickHelp("R04")
            Else
                Dim sGoHelp As String = "R03"
                If bmCreateHistory = True Then sGoHelp &= cmChar & pfunHistory1()


                qsubQuickHelp(sGoHelp)
            End If

        End If

        psubFocus()
    End Sub
    '*********************************************************************************************************
    Private Sub btnqtips_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' No Handles clause is attached to this handler in this file.
        psubPrintPrefs()
        psubFocus()

    End Sub
    Private Sub lblReportFormat_Click(sender As Object, ByVal e As EventArgs)
        If bmAllocate = True Then
            Dim sDoc As String = ""
            ' Report numbers other than 97, 98 and 99 leave sDoc empty, so no help appears.
            ' Nothing appears either when bmAllocate is False, but focus is still returned.
            Select Case imReportNumber
                Case 97
                    sDoc = "F"
                Case 98
                    sDoc = "T"
                Case 99
                    sDoc = "E"
            End Select
            If sDoc <> "" Then qsubQuickHelp(modfunDocAllocateExpand(sDoc))
        End If
        psubFocus()

    End Sub
    ''' <summary>
    ''' Shared by both radio buttons, so it runs on each side of a switch; the result depends only
    ''' on RBExpandYes. Choosing expand turns notes off and locks the checkbox. Choosing "N" unlocks
    ''' the checkbox but leaves it unchecked.
    ''' </summary>
    Private Sub RBExpandYes_CheckedChanged(sender As Object, ByVal e As EventArgs) Handles RBExpandYes.CheckedChanged, RBExpandNo.CheckedChanged
        If RBExpandYes.Checked = True Then
            sWhichGLtoAllocateAndExpand = "B"
            CBNotes.Checked = False
            CBNotes.Enabled = False
        Else
            sWhichGLtoAllocateAndExpand = "N"
            CBNotes.Enabled = True
        End If
    End Sub
    Private Sub lblFutureText_Click(sender As Object, ByVal e As EventArgs)
        ' Any report number other than 97 or 99 shows no help but still returns focus.
        Select Case imReportNumber
            Case 97, 99
                Dim DocText As String
                If imReportNumber = 97 Then
                    DocText = "P00"
                Else
                    DocText = "E00"
                End If

                qsubQuickHelp(DocText)

        End Select
        psubFocus()
    End Sub
    Private Sub lblcalcdate1_Click(sender As Object, ByVal e As EventArgs)
        ' Report 97 takes priority over bEOM when choosing the date help topic.
        If imReportNumber = 97 Then
            qsubQuickHelp("P00")
        ElseIf bEOM = True Then
            qsubQuickHelp("R21")
        Else
            qsubQuickHelp("R20")
        End If
        psubFocus()
    End Sub
    Private Sub RB3_CheckedChanged(sender As Object, ByVal e As EventArgs) Handles RB4.CheckedChanged, RB3.CheckedChanged
        ' Anything other than RB3 being checked selects the alternate export format. That includes
        ' the moment during a switch when neither button is checked yet.
        If RB3.Checked = True Then
            bAlternateExportFormat = False
        Else
            bAlternateExportFormat = True
        End If
    End Sub
    Private Sub qlblRTB_Click(sender As Object, e As EventArgs)
        ' While field values are being updated, the click only moves focus. tboxReportName is
        ' focused with its BackColor saved and put back afterwards, and then focus rests on
        ' tboxInvisible.
        If bUpdatingFieldValues = True Then
            Dim safeColor As Color = tboxReportName.BackColor()
            tboxReportName.Focus()
            tboxReportName.BackColor = safeColor
            tboxInvisible.Focus()
            Exit Sub
        End If
        ' The date help shows only until bIHaveShownReportsInfo is set. After that, a click does
        ' nothing.
        If bIHaveShownReportsInfo = False Then
            psubHelpdouse()
            LabelF1.Text = modLabelSetText(LabelF1, "Date Help  F1")
            LabelF1.Visible = True
        End If
    End Sub
    Private Sub qRTBtemp_Mousedown(sender As Object, ByVal e As MouseEventArgs)
        If e.Button() = MouseButtons.Left Then
            If bUpdatingFieldValues = False Then
                If bIHaveShownReportsInfo = True Then Exit Sub
                ' bLeaveBoxesAlone is True only while focus and the saved selection
                ' (iBoxSelectionStartHelp and iboxSelectionLengthHelp) are put back into
                ' bTempHelpBox. It is cleared again before psubHelpdouse runs.
                bLeaveBoxesAlone = True
                bTempHelpBox.Focus()
                bTempHelpBox.SelectionStart = iBoxSelectionStartHelp
                bTempHelpBox.SelectionLength = iboxSelectionLengthHelp
                bLeaveBoxesAlone = False
                psubHelpdouse()
                LabelF1.Text = modLabelSetText(LabelF1, "Date Help  F1")
                LabelF1.Visible = True
            End If
        End If
    End Sub
    '*******************************************************************************************
    Private Sub qRTBtemp_mouseup(sender As Object, ByVal e As MouseEventArgs)

        If bUpdatingFieldValues = True Or bIHaveShownReportsInfo = True Then Exit Sub
        If e.Button() = MouseButtons.Left Then

        ElseIf e.Button = MouseButtons.Right Then
            Exit Sub
        End If
    End Sub
    Private Sub CBExportReport_CheckedChanged(sender As Object, ByVal e As EventArgs) Handles CBExportReport.CheckedChanged
        ' The label only mirrors the checkbox; the export choice itself is read from
        ' CBExportReport.
        If CBExportReport.Checked = True Then
            LbExportReport.Text = "Export Report = Yes"
        Else
            LbExportReport.Text = "Export Report = No"
        End If
    End Sub
    Private Sub Classdp1_DropDown(sender As Object, ByVal e As EventArgs)
        ' While the calendar is dropped down, lblDP1 shows a prompt. CloseUp puts back
        ' slbldp1text, which psubdp1 checks for.
        lblDP1.Text = "Select a date"
    End Sub
    Private Sub Classdp1_CloseUp(sender As Object, ByVal e As EventArgs)
        lblDP1.Text = slbldp1text
    End Sub
    Private Sub Classdp1_Click(sender As Object, ByVal e As EventArgs)
        If bTempHelpBox.Text IsNot Nothing Then
            bdp1WasEntered = True
        End If
    End Sub
    Private Sub Classlbldp1_Click(sender As Object, ByVal e As EventArgs)
        psubdp1()
    End Sub
    ''' <summary>
    ''' Acts only when lblDP1 shows slbldp1text, that is, after the calendar has closed. It copies
    ''' DP1's date into bTempHelpBox as a short date string and keeps the old text if that fails. It
    ''' then sets the label to a prompt, so a second click does nothing until the next CloseUp.
    ''' </summary>
    Private Sub psubdp1()
        If lblDP1.Text = slbldp1text Then
            Try
                Dim sHoldValue As String
                sHoldValue = bTempHelpBox.Text
                Try
                    bTempHelpBox.Text = DP1.Value.Date.ToShortDateString
                Catch
                    bTempHelpBox.Text = sHoldValue
                End Try

                bTempHelpBox.Focus()

            Catch

            End Try
            lblDP1.Text = "Click dropdown to select a date"
        End If
    End Sub
    '****************************************************************************
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' smKeyDown is updated on every key that reaches this method. The Select matches only the
        ' plain text "ENTER", so Enter combined with a modifier key is not caught.
        smKeyDown = keyData.ToString 'This includes if the alt key is also pressed.
        Select Case UCase(smKeyDown)
            Case "ENTER"
                Try
                    ' On the date picker, Enter is turned into Tab through SendKeys and returning
                    ' True uses up the original key. Any other control gets the base processing.
                    If Me.ActiveControl Is DP1 = True Then
                        SendKeys.Send("{Tab}")
                        Return True
                    End If
                Catch
                End Try

        End Select
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
    '****************************************************************************
    Private Sub LabelPrintRecords_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelPrintRecords.MouseUp
        If e.Button = MouseButtons.Left Then
            ' Records-to-printer sets detail on and printer on. The totals handler below differs
            ' only in turning detail off.
            bmReportDetail = True
            bmReportPrinter = True
            psubF4()
        End If
    End Sub
    Private Sub LabelPrintTotals_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelPrintTotals.MouseUp
        If e.Button = MouseButtons.Left Then
            bmReportDetail = False
            bmReportPrinter = True
            psubF4()
        End If
    End Sub
    '****************************************************************************
    Private Sub LabelCRTRecords_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelCRTRecords.MouseUp, LabelExportGo.MouseUp, LabelFutureGo.MouseUp
        ' Export and future-projection clicks share this handler, so all three always run the
        ' detail report to the screen. The outer loop repeats only for the ALVONIA intercompany
        ' case. The inner loop repeats while a pass ends with bmIamRerunningaReport still set.
        ' Export first opens the Export Options screen; its Esc returns to this screen.
        If e.Button = MouseButtons.Left Then
            ' For report 99, FormExport is shown modally first. Any result other than OK cancels
            ' before a report runs. The dialog is disposed as soon as its result has been read.
            If imReportNumber = 99 Then
                Dim fExport As New FormExport
                Dim rExport As DialogResult = fExport.ShowDialog(Me)
                fExport.Dispose()
                If rExport <> DialogResult.OK Then Exit Sub
            End If
            Dim bRerun As Boolean = True
            Do While bRerun = True
                ' Edit and rerun state is cleared before each outer pass so that nothing left over
                ' from an earlier run is carried into psubF4.
                bmOkayToEditAReportRecord = False
                imOkayToEditIDColumn = Nothing
                bmEditingAReportRecord = False
                smEditingAReportID = ""
                bmOkayToEditARecordWasFromHistory = False
                bmIamRerunningaReport = False
                smIamRerunningIDNumber = ""
                Dim iMainLoooper As Integer = 1
                Do While iMainLoooper = 1
                    bmReportDetail = True
                    bmReportPrinter = False

                    psubF4()
                    ' A cancelled progress bar replaces the rerun list with an empty one. In the
                    ' intercompany case, the Count = 0 test below then ends the outer loop.
                    If bmCancelPBar = True Then
                        Dim aAlvoniaIntercompanyTest As New ArrayList
                        sAlvoniaIntercompanyReruns = aAlvoniaIntercompanyTest
                    End If
                    ' Graph data, grapher text and the width report number are cleared after every
                    ' pass, and any open notes window is closed.
                    alGraph = New ArrayList
                    sGrapher = ""
                    imRVWidthReportNumber = Nothing
                    If bmmodIDNotesIsOpen = True Then modIDNotesCloseNotes()
                    If bmIamRerunningaReport = False Then iMainLoooper = 0
                Loop
                ' The same reset runs after the inner loop, so the form is left with no edit and
                ' no rerun pending.
                bmOkayToEditAReportRecord = False
                imOkayToEditIDColumn = Nothing
                bmEditingAReportRecord = False
                smEditingAReportID = ""
                bmOkayToEditARecordWasFromHistory = False
                bmIamRerunningaReport = False
                smIamRerunningIDNumber = ""

                If smSSJournalCustomUploadCreate = "ALVONIA" Then
                    ' The head entry is dropped only when iAlvoniaFileNumber is above 1.
                    ' Otherwise the list keeps its length for this check.
                    If iAlvoniaFileNumber > 1 Then
                        If sAlvoniaIntercompanyReruns.Count > 0 Then
                            sAlvoniaIntercompanyReruns.RemoveAt(0)
                        End If
                    End If
                    ' Example: with iAlvoniaFileNumber at 2 and three entries, the head entry is
                    ' removed, two remain, and another pass runs with bEOM forced to True. Once
                    ' the list is empty the loop stops. With iAlvoniaFileNumber at 1 or below,
                    ' only psubF4 or a cancel can shorten the list.
                    If sAlvoniaIntercompanyReruns.Count = 0 Then
                        bRerun = False
                    Else
                        bEOM = True
                    End If
                Else
                    bRerun = False
                End If

            Loop

        End If
    End Sub
    Private Sub LabelCRTTotals_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelCRTTotals.MouseUp
        If e.Button = MouseButtons.Left Then
            bmReportDetail = False
            bmReportPrinter = False
            psubF4()
        End If
    End Sub
    '******************************************************************************************
    Private Sub LabelF1_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF1.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim ee As New System.EventArgs
            ' Passes on to btnF1_Click with btnF1 as the sender. Focus is returned for any mouse
            ' button.
            btnF1_Click(btnF1, System.EventArgs.Empty)
        End If
        psubFocus()
    End Sub
    '******************************************************************************************
    Private Sub LabelPrintPrefs_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles LabelPrintPrefs.MouseUp
        If e.Button = MouseButtons.Left Then
            psubPrintPrefs()
            psubFocus()
        End If
    End Sub
    Private Sub LabelEsc_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelEsc.MouseUp
        ' Closes the form on any mouse button, not only the left one.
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
            Dim ee As New System.EventArgs
            ' Passes on to lblFutureText_Click, so only reports 97 and 99 show help.
            lblFutureText_Click(sender, ee)
        End If
    End Sub
    ''' <summary>
    ''' Shared by lblFields and LblLimit, which both open the same help topic.
    ''' </summary>
    Private Sub Lblfields_MouseUp(sender As Object, e As MouseEventArgs) Handles lblFields.MouseUp, LblLimit.MouseUp
        If e.Button = MouseButtons.Left Then
            qsubQuickHelp("REPORT01")
            psubFocus()
        End If
    End Sub
    Private Sub lblCalc_MouseUp(sender As Object, e As MouseEventArgs) Handles lblCalc.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim ee As New System.EventArgs
            lblcalcdate1_Click(sender, ee)
        End If
    End Sub
    Private Sub lblreportformat_MouseUp(sender As Object, e As MouseEventArgs) Handles lblReportFormat.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim ee As New System.EventArgs
            lblReportFormat_Click(sender, ee)
        End If
    End Sub
    Private Sub Lblhistory_Mouseup(sender As Object, e As MouseEventArgs) Handles lblHistory.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim sHistoryHelp As String = ""
            ' bEOM is checked first. Only when it is False are the audit report, then the audit
            ' recap, then the default topic considered.
            If bEOM = True Then
                sHistoryHelp = "H20"
            Else
                If bAuditReport = True Then
                    sHistoryHelp = "R40"
                ElseIf bAuditRecap = True Then
                    sHistoryHelp = "R41"
                Else
                    sHistoryHelp = "H21"
                End If
            End If

            qsubQuickHelp(sHistoryHelp)
            psubFocus()

        End If
    End Sub
    Private Sub lblReportName_MouseUp(sender As Object, e As MouseEventArgs) Handles lblReportName.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim ee As New System.EventArgs
            ' lblReportName uses the same help route as lblFutureText.
            lblFutureText_Click(sender, ee)
        End If
    End Sub
    Private Sub LbExportReport_MouseUp(sender As Object, e As MouseEventArgs) Handles LbExportReport.MouseUp
        If e.Button = MouseButtons.Left Then
            qsubQuickHelp("R10")
            psubFocus()
        End If
    End Sub
    '*******************************************************************************************
    Private Sub Btncalcfromnext_MouseEnter(sender As Object, e As EventArgs) Handles btnCalcFromPrior.MouseEnter, btnCalcFromNext.MouseEnter, btnCalcThruPrior.MouseEnter, btnCalcThruNext.MouseEnter
        ' The hover colour is white for all four month-step buttons. MouseLeave gives the colour
        ' back to psubModColorSetAControlColor.
        CType(sender, Button).BackColor = Color.White

    End Sub
    '*******************************************************************************************
    Private Sub Btncalcfromnext_MouseLeave(sender As Object, e As EventArgs) Handles btnCalcFromPrior.MouseLeave, btnCalcFromNext.MouseLeave, btnCalcThruPrior.MouseLeave, btnCalcThruNext.MouseLeave
        psubModColorSetAControlColor(CType(sender, Button), "")

    End Sub
    '*******************************************************************************************
    Private Sub PanelFields_Paint(sender As Object, e As PaintEventArgs) Handles PanelFields.Paint

    End Sub
    Private Sub BtnF7_MouseEnter(sender As Object, e As EventArgs) Handles BtnF7.MouseEnter
        psubModColorMouseEnter(CType(sender, Control))
    End Sub
    Private Sub BtnF7_MouseLeave(sender As Object, e As EventArgs) Handles BtnF7.MouseLeave
        psubModColorSetAControlColor(BtnF7, "")
        ' The standard colour set by the line above is then replaced with the back colour of
        ' FColors.LblINFO.
        BtnF7.BackColor = FColors.LblINFO.BackColor


    End Sub
    Private Sub lblCalcDate1_MouseUp(sender As Object, e As MouseEventArgs) Handles lblCalcDate1.MouseUp, lblCalcDate2.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim sMsg As String = "Click a Prior or Next button to change." & smFeed
            ' The date labels cannot be edited; a left click only shows a message pointing to the
            ' Prior and Next buttons.
            qfunMsgBox(sMsg, "Click Prior or Next", "O", "O", "")
        End If
    End Sub
    Private Sub lblMonths_MouseUp(sender As Object, e As MouseEventArgs) Handles lblMonths.MouseUp
        If e.Button = MouseButtons.Left Then
            ' A click on lblMonths works like Thru Next. The MouseEventArgs built here is not read
            ' by that handler.
            Dim em As MouseEventArgs = New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)
            btnCalcThruNext_Click(sender, em)
        End If
    End Sub
    '****************************************************************************
    Private Sub TboxNotes_TextChanged(sender As Object, e As EventArgs) Handles TboxNotes.TextChanged
        ' Any change sets the flag, including text set from code.
        bDidNotesChange = True
    End Sub
    '****************************************************************************
    Private Sub JVMenu_Click(sender As Object, e As EventArgs)
        psubSetJVDisplay(False)
    End Sub
    '****************************************************************************
    Private Sub AltMenu_Click(sender As Object, e As EventArgs)
        psubSetAlternatesDisplay()
    End Sub
    Private Sub FormReport_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Only reports 97 and 99 call qsubUnLock with "E" when the form closes.
        If imReportNumber = 97 Or imReportNumber = 99 Then
            qsubUnLock("E")
        End If
    End Sub
    Private Sub TBoxMySubtotals_Enter(sender As Object, e As EventArgs) Handles TBoxMySubtotals.Enter
        Try
            ' Clears the field list selection and runs psubleaveBoxes, ignoring any exception, and
            ' then switches the F1 label to screen help.
            lboxFields.SelectedIndex = -1
            psubleaveBoxes()
        Catch
        End Try
        LabelF1.Text = modLabelSetText(LabelF1, "Screen Help  F1")
        LabelF1.Visible = True
    End Sub
    ''' <summary>
    ''' Shared by all four run icons. Each row caption is visible when either its screen icon or its
    ''' printer icon is visible. The caption tooltip is chosen from which of the two icons show, and
    ''' it is left unchanged when both are hidden.
    ''' </summary>
    Private Sub LabelPrintRecords_VisibleChanged(sender As Object, e As EventArgs) Handles LabelPrintRecords.VisibleChanged, LabelPrintTotals.VisibleChanged, LabelCRTRecords.VisibleChanged, LabelCRTTotals.VisibleChanged
        If LabelCRTRecords.Visible = False And LabelPrintRecords.Visible = False Then
            LabelRecordsAndTotals.Visible = False
        Else
            LabelRecordsAndTotals.Visible = True
        End If
        If LabelCRTTotals.Visible = False And LabelPrintTotals.Visible = False Then
            LabelTotalsOnly.Visible = False
        Else
            LabelTotalsOnly.Visible = True
        End If
        If LabelCRTRecords.Visible = True And LabelPrintRecords.Visible = True Then
            ToolTip1.SetToolTip(LabelRecordsAndTotals, " Click printer or screen icon to begin. " & smFeed & " Report consists of record field values and Totals. ")
        End If
        If LabelCRTRecords.Visible = True And LabelPrintRecords.Visible = False Then
            ToolTip1.SetToolTip(LabelRecordsAndTotals, " Click screen icon to begin. " & smFeed & " Report consists of record field values and Totals. ")
        End If
        If LabelCRTRecords.Visible = False And LabelPrintRecords.Visible = True Then
            ToolTip1.SetToolTip(LabelRecordsAndTotals, " Click printer icon to begin. " & smFeed & " Report consists of record field values and Totals. ")
        End If
        If LabelCRTTotals.Visible = True And LabelPrintTotals.Visible = True Then
            ToolTip1.SetToolTip(LabelTotalsOnly, " Click printer or screen icon to begin. " & smFeed & " Report consists of Totals only. ")
        End If
        If LabelCRTTotals.Visible = True And LabelPrintTotals.Visible = False Then
            ToolTip1.SetToolTip(LabelTotalsOnly, " Click screen icon to begin. " & smFeed & " Report consists of Totals only. ")
        End If
        If LabelCRTTotals.Visible = False And LabelPrintTotals.Visible = True Then
            ToolTip1.SetToolTip(LabelTotalsOnly, " Click printer icon to begin. " & smFeed & " Report consists of Totals only. ")
        End If
        ' With the printer icon for records hidden, the prompt refers only to a generic icon.
        If LabelPrintRecords.Visible = False Then
            LabelSendToPrinter.Text = "Click icon to continue"
            ToolTip1.SetToolTip(LabelSendToPrinter, " Click icon to begin. ")
        Else
            LabelSendToPrinter.Text = "Click printer or screen icon to continue (screen display has option to print)"
            ToolTip1.SetToolTip(LabelSendToPrinter, " Send the report to the printer or view on screen with option to print. " & smFeed & " If you always send reports to the Default printer, " & smFeed & " set Print Preferences to automatically use that printer instead of asking each time. ")
        End If


        ' In month-end mode with the intercompany upload setting, only the screen-records icon
        ' stays visible. Hiding these labels raises VisibleChanged again, and that second run
        ' hides LabelTotalsOnly because both totals icons are now hidden.
        If bEOM = True Then
            If smSSJournalCustomUploadCreate = "ALVONIA" Then
                LabelCRTTotals.Visible = False
                LabelPrintRecords.Visible = False
                LabelPrintTotals.Visible = False
            End If
        End If

    End Sub
    Private Sub psubShowMarketing_click(sender As Object, e As EventArgs)
        Dim Marketing As New FormMarketingRTB
        Marketing.ShowDialog(Me)
        Marketing.Dispose()
    End Sub
    Private Sub psubAlwaysIncludeNotes_click(sender As Object, e As EventArgs)
        ' The flag is toggled, saved with psubSaveJVDisplay(""), and then read back with
        ' psubGetJVDisplay, so the display shows the saved value.
        If bAlwaysIncludeNotes = True Then
            bAlwaysIncludeNotes = False
        Else
            bAlwaysIncludeNotes = True
        End If
        psubSaveJVDisplay("")
        psubGetJVDisplay()

    End Sub
    Private Sub FormReport_Resize(sender As System.Object, e As System.EventArgs) Handles Me.Resize

        ' PanelScreens gets a base width of 799 plus whatever modColorfunHowWideAmI returns for
        ' this form.
        Dim iv As Integer = modColorfunHowWideAmI(Me)
        Dim ic As Control

        Try

            PanelScreens.Width = 799 + iv
            For Each ic In Me.Controls
                ' The first control whose name, ignoring case, is the panel name followed by "PB"
                ' gets the same width as the panel.
                If UCase(ic.Name) = UCase(PanelScreens.Name) & "PB" Then
                    ic.Width = PanelScreens.Width
                    Exit For
                End If
            Next


            Dim ipixels7left As Integer = 20
            ' Icons are placed right to left. Example: with a panel width of 900, a screen icon of
            ' width 40 goes at 840, a printer icon of width 40 at 780, a caption of width 100 at
            ' 670, and an Esc label of width 50 at 610.
            LabelCRTRecords.Left = PanelScreens.Width - (LabelCRTRecords.Width + ipixels7left)
            LabelCRTTotals.Left = LabelCRTRecords.Left
            LabelPrintRecords.Left = LabelCRTRecords.Left - (LabelPrintRecords.Width + 20)
            LabelPrintTotals.Left = LabelPrintRecords.Left
            LabelRecordsAndTotals.Left = LabelPrintRecords.Left - (LabelRecordsAndTotals.Width + 10)
            LabelTotalsOnly.Left = LabelRecordsAndTotals.Left
            ' LabelSendToPrinter is right-aligned with the right edge of the records caption.
            LabelSendToPrinter.Left = LabelRecordsAndTotals.Left + LabelRecordsAndTotals.Width - LabelSendToPrinter.Width
            LabelEsc.Left = LabelTotalsOnly.Left - (LabelEsc.Width + 10)
            LabelExportGo.Left = PanelScreens.Width - (LabelExportGo.Width + ipixels7left)
            LabelFutureGo.Left = PanelScreens.Width - (LabelFutureGo.Width + ipixels7left)

            ' The totals icons share their Left with the records icons. Bringing them to the front
            ' keeps them drawn above anything they overlap.
            LabelCRTTotals.BringToFront()
            LabelPrintTotals.BringToFront()

            If bmMarketing = True Then LabelEsc.Visible = False

            tboxValues.Width = PanelScreens.Width - (tboxValues.Left + 8)
            PanelValues.Width = PanelScreens.Width - (PanelValues.Left + 8)
            lblValues.Width = PanelValues.Width - lblValues.Left
            tboxValuesDisplay.Width = PanelValues.Width - tboxValuesDisplay.Left
            ' tboxValues is sized twice. This later width, measured from PanelValues, is the one
            ' that stands.
            tboxValues.Width = PanelValues.Width - tboxValues.Left

            qRTBTemp.Width = PanelValues.Width
            ' qRTBTemp reaches down to the bottom of the form, less the caption height, the menu
            ' height and 10 pixels.
            qRTBTemp.Height = Me.Height - (qRTBTemp.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + 10)
            qlblRTB.Width = qRTBTemp.Width

            PanelReportName.Width = PanelScreens.Width - (PanelReportName.Left + 8)
            ' Report 97 keeps the designed width of tboxReportName. Other reports stretch it to
            ' the panel width minus 10, up to 700 pixels.
            If imReportNumber <> 97 Then
                tboxReportName.Width = PanelReportName.Width - 10
                If tboxReportName.Width > 700 Then tboxReportName.Width = 700
            End If

        Catch

        End Try
    End Sub

End Class
