' Event handlers for the GL report options screen. The context menu is rebuilt on each popup to
' match the screen's state. Prior/Next buttons move the from and thru month keys (sCalcDate1,
' sCalcDate2) while keeping thru from falling before from. Label clicks route to qsubQuickHelp
' with fixed help codes. The print and screen icons set bmReportDetail and bmReportPrinter before
' calling psubF4, so the flags must be set first. Resize lays controls out right to left from the
' PanelScreens width. The handlers share form-level state such as imReportNumber, bEOM, bmAllocate
' and smAPPU.
Partial Public Class FormReportGL
    Inherits MasterForm

#Region "vTop"
#End Region

#Region "inits"

#End Region

#Region "help"
    ' for F1 help within the screen
    ' global for GL processing

#End Region

    ' export

#Region "context menu"
    ''' <summary>
    ''' The menu is built fresh into qPopupMenu on every popup, and qPopupMenu is then passed with
    ''' ContextMenu1 to qsubAreMenusIdentical. The control chosen here decides whether the F7 item
    ''' and the box submenu appear.
    ''' </summary>
    Private Sub ContextMenu1_Popup(sender As Object, e As EventArgs) Handles ContextMenu1.Popup
        Dim qControl As System.Windows.Forms.Control
        qControl = ContextMenu1.SourceControl
        ' With no source control, the visible temporary help box qRTBTemp is preferred, and the
        ' form itself is the fallback.
        If qControl Is Nothing Then
            If qRTBTemp.Visible Then
                qControl = qRTBTemp
            Else
                qControl = Me
            End If
        Else
            ' Even when a source control exists, a visible qRTBTemp replaces it if qfunWasIClicked
            ' reports that qRTBTemp was the one clicked.
            If qRTBTemp.Visible Then
                If qfunWasIClicked(qRTBTemp) Then
                    qControl = qRTBTemp
                End If
            End If
        End If
        If qControl.Name = qRTBTemp.Name Then
        End If
        Dim qPopupMenu As New System.Windows.Forms.ContextMenu
        Dim bIsClickedControlABox As Boolean = ModForm.qfunAmIABox(qControl)

        With qPopupMenu.MenuItems

            ' The close-date-help item goes first and reuses qlblRTB_Click, the same handler that
            ' opens date help.
            If bDisplayingDateHelp Then
                .Add("Close From-Through Date Help", New EventHandler(AddressOf qlblRTB_Click))
                .Add("-")
            End If

            ' VB And binds tighter than Or, so this reads (not a box) or (the box is tboxValues),
            ' and BtnF7 must also be visible. The caption is the button text with "F7" removed and
            ' trimmed, so "F7 Values" becomes "Values".
            If (Not bIsClickedControlABox Or bIsClickedControlABox And qControl.Name = tboxValues.Name) AndAlso BtnF7.Visible Then
                .Add(Trim(BtnF7.Text.Replace("F7", "")), New System.EventHandler(AddressOf BtnF7_Click)).Enabled = BtnF7.Visible
                .Add("-")
            End If
            ' This is a header line with no handler attached.
            .Add("          - Help -")
            Dim sSubMenuQ As String = "Report Options"
            If bAuditReport Then sSubMenuQ = "Audit Report"
            ' Both captions open lblnavigate_Click, which picks its help code using the same
            ' bAuditReport flag.
            .Add(sSubMenuQ & ", enlarge view", New System.EventHandler(AddressOf lblnavigate_Click))

            If bDisplayingDateHelp = False Then
                If bUpdatingTBoxValues = True Then
                    ' The item is still added when btnF1 is disabled, but it is then hidden.
                    .Add("Selected From-Through Date", New EventHandler(AddressOf btnF1_Click)).Visible = btnF1.Enabled
                End If
            End If

            ' At end of month the caption is the lblCalcFrom text plus " Month", so "Prior" gives
            ' "Prior Month". Otherwise the caption is just "From".
            Dim sdate As String = ""
            sdate = Trim(lblCalcFrom.Text) & " Month"
            If ModCustomer.bEOM = False Then
                sdate = "From"
            End If

            .Add(sdate, New EventHandler(AddressOf lblcalcdate1_Click)).Enabled = lblCalcDate1.Visible

            ' smAPPU must hold at least one character here, because Substring(0, 1) throws on an
            ' empty string. A leading "U" suppresses the filter item.
            If smAPPU.Substring(0, 1) = "U" Then
            Else
                .Add("Date and Field Filters", New EventHandler(AddressOf lblDisposedThru_DoubleClick))
            End If

            ' Only reports 97 and 99 get this item, although lblReportFormat_Click also maps
            ' report 98.
            If bmAllocate AndAlso (imReportNumber = 97 Or imReportNumber = 99) Then
                .Add("Expand Allocation records", New EventHandler(AddressOf lblReportFormat_Click))
            End If

            If imReportNumber = 97 Then
                .Add("Future Projections", New EventHandler(AddressOf lblFutureText_Click))
            End If

            ' The export item shares lblFutureText_Click, which maps report 99 to help code "E00"
            ' and report 97 to "P00".
            If imReportNumber = 99 Then
                .Add("Export records", New EventHandler(AddressOf lblFutureText_Click))
            End If

            ' The box submenu is appended only when the clicked box accepts focus. qMenu is reset
            ' before QsubBoxMenuAddTo adds its items to qPopupMenu. On any exception, ContextMenu1
            ' is cleared and the final qsubAreMenusIdentical call is skipped.
            If bIsClickedControlABox = True Then
                If qControl.Focus() Then
                    .Add("-")
                    Try
                        qMenu = New ContextMenu
                        qMenu.MenuItems.Clear()
                        QsubBoxMenuAddTo(qPopupMenu)
                    Catch
                        ContextMenu1.MenuItems.Clear()
                        Exit Sub
                    End Try
                End If
            End If
            .Add("-")
            .Add("Close Report Options screen", New EventHandler(AddressOf btnEscape_Click))
        End With

        qsubAreMenusIdentical(ContextMenu1, qPopupMenu)
    End Sub

#End Region

    ''' <summary>
    ''' Copies the help text to the clipboard through a throwaway TextBox held in the form field
    ''' qBox. Copy errors are swallowed, and Finally disposes the box either way.
    ''' </summary>
    Private Sub lblError_DoubleClick(sender As Object, e As EventArgs) Handles lblError.DoubleClick
        If qlblRTB.Visible Then
            qBox = New System.Windows.Forms.TextBox
            qBox.Text = qlblRTB.Text
            Try
                qBox.SelectAll()
                qBox.Copy()
            Catch
            Finally
                qBox.Dispose()
            End Try
        End If
    End Sub

    Private Sub lboxFields_DoubleClick(sender As Object, e As System.EventArgs) Handles lboxFields.DoubleClick
        ' Index 0 and no selection (-1) are both ignored; only later entries move focus to the
        ' value box.
        If lboxFields.SelectedIndex > 0 Then
            tboxValues.Focus()
        End If
    End Sub

#Region "clicks"
    ''' <summary>
    ''' The label text is read as a three-letter month followed by a four-digit year starting at
    ''' index 4. That gives a year-then-month key, built with modFunGetNumericMonth, which
    ''' pfunBumpCalcDates then moves back one step.
    ''' </summary>
    Private Sub btnCalcFromPrior_Click(sender As System.Object, e As System.EventArgs) Handles btnCalcFromPrior.Click
        psubOtherClicks()
        Dim sEOMFromDate As String = lblCalcDate1.Text.Substring(4, 4) & modFunGetNumericMonth(lblCalcDate1.Text.Substring(0, 3))

        sCalcDate1 = pfunBumpCalcDates(sEOMFromDate, False)
        ' The labels still show the dates from before this move. If from and thru were equal, thru
        ' follows from backward so it cannot fall before it.
        If lblCalcDate1.Text = lblCalcDate2.Text Then
            ' making sure that the thru-date does not go prior to the from-date
            sCalcDate2 = sCalcDate1
        End If
        ' Moving from back always leaves room to go forward again, so Next is re-shown. Per the
        ' existing note, psubPanelHistoryVisible may adjust it again.
        btnCalcFromNext.Visible = True   ' set true psubpanelhistory if >= current month
        psubDisplayNewCalcDates()
        psubPanelHistoryVisible()
    End Sub
    Private Sub btnCalcFromNext_Click(sender As System.Object, e As System.EventArgs) Handles btnCalcFromNext.Click
        psubOtherClicks()
        Dim sEOMFromDate As String = lblCalcDate1.Text.Substring(4, 4) & modFunGetNumericMonth(lblCalcDate1.Text.Substring(0, 3))
        ' The keys are fixed-width year-month strings, so string comparison orders them by date.
        ' From never passes sCurrentMonthCalcDate; at that month it is pinned there.
        If sEOMFromDate < sCurrentMonthCalcDate Then
            sCalcDate1 = pfunBumpCalcDates(sEOMFromDate, True)
        Else
            sCalcDate1 = sCurrentMonthCalcDate
        End If
        ' making sure that the thru-date does not go prior to the from-date
        If sCalcDate2 < sCalcDate1 Then
            sCalcDate2 = sCalcDate1
        End If
        ' The display refresh comes after both keys are settled, so the labels never show thru
        ' before from.
        psubDisplayNewCalcDates()
        psubPanelHistoryVisible()
    End Sub
    Private Sub btnCalcThruPrior_Click(sender As System.Object, e As System.EventArgs) Handles btnCalcThruPrior.Click
        psubOtherClicks()
        Dim sEOMDate2 As String = lblCalcDate2.Text.Substring(4, 4) & modFunGetNumericMonth(lblCalcDate2.Text.Substring(0, 3))
        sCalcDate2 = pfunBumpCalcDates(sEOMDate2, False)
        ' This mirrors the from-prior case: when the months were equal, from follows thru
        ' backward.
        If lblCalcDate1.Text = lblCalcDate2.Text Then
            ' making sure that the thru-date does not go prior to the from-date
            sCalcDate1 = sCalcDate2
        End If
        psubDisplayNewCalcDates()
        psubPanelHistoryVisible()
    End Sub
    Private Sub btnCalcThruNext_Click(sender As System.Object, e As System.EventArgs) Handles btnCalcThruNext.Click
        psubOtherClicks()
        Dim sEOMDate2 As String = lblCalcDate2.Text.Substring(4, 4) & modFunGetNumericMonth(lblCalcDate2.Text.Substring(0, 3))

        ' Moving thru forward cannot put it before from, so no correction is needed.
        sCalcDate2 = pfunBumpCalcDates(sEOMDate2, True)
        psubDisplayNewCalcDates()
        psubPanelHistoryVisible()
    End Sub
    ''' <summary>
    ''' Both radio buttons share this handler. Tab stops are turned off after the click.
    ''' </summary>
    Private Sub RB1_Click(sender As System.Object, e As System.EventArgs) Handles RB1.Click, RB2.Click
        psubOtherClicks()
        RB1.TabStop = False
        RB2.TabStop = False
    End Sub
#End Region

#Region "lbl"
    ''' <summary>
    ''' Help codes: "R40" for audit reports, "R04" when smAPPU starts with "U", otherwise "R03".
    ''' When bmCreateHistory is set, "R03" is followed by cmChar and the result of pfunHistory1.
    ''' </summary>
    Private Sub lblnavigate_Click(sender As System.Object, e As System.EventArgs) Handles lblNavigate.Click
        If bAuditReport Then
            qsubQuickHelp("R40")
        Else
            If smAPPU.Substring(0, 1) = "U" Then
                qsubQuickHelp("R04")
            Else
                Dim sfunAuditHistoryString As String = "R03"
                If bmCreateHistory Then
                    sfunAuditHistoryString = sfunAuditHistoryString & cmChar & pfunHistory1()
                End If
                qsubQuickHelp(sfunAuditHistoryString)
            End If
        End If
        psubFocus()
    End Sub
    Private Sub btnqtips_Click(sender As System.Object, e As System.EventArgs)
        psubPrintPrefs()
        psubFocus()
    End Sub
    ''' <summary>
    ''' Report 97 maps to "F", 98 to "T" and 99 to "E". Any other report, or bmAllocate being off,
    ''' shows no help. The string from modfunDocAllocateExpand is used as the help code.
    ''' </summary>
    Private Sub lblReportFormat_Click(sender As Object, e As System.EventArgs)
        If bmAllocate Then
            Dim sQcriteria As String = ""
            Select Case imReportNumber
                Case 97
                    sQcriteria = "F"
                Case 98
                    sQcriteria = "T"
                Case 99
                    sQcriteria = "E"
            End Select
            If sQcriteria <> "" Then
                Dim smAllocFilec As String = modfunDocAllocateExpand(sQcriteria)
                qsubQuickHelp(smAllocFilec)
            End If
        End If
        psubFocus()
    End Sub
    ''' <summary>
    ''' This fires for both buttons, so it can run twice per switch, but the result is read only
    ''' from RBExpandYes.Checked. Choosing "B" clears and locks the notes checkbox; "N" unlocks it
    ''' without re-checking it.
    ''' </summary>
    Private Sub RBExpandYes_CheckedChanged(sender As System.Object, e As EventArgs) Handles RBExpandYes.CheckedChanged, RBExpandNo.CheckedChanged
        If RBExpandYes.Checked Then
            sWhichGLtoAllocateAndExpand = "B"
            CBNotes.Checked = False
            CBNotes.Enabled = False
        Else
            sWhichGLtoAllocateAndExpand = "N"
            CBNotes.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Reports other than 97 and 99 only get their focus restored.
    ''' </summary>
    Private Sub lblFutureText_Click(sender As System.Object, e As System.EventArgs)
        Select Case imReportNumber
            Case 97, 99
                Dim sWhichPOrE As String
                If imReportNumber = 97 Then
                    sWhichPOrE = "P00"
                Else
                    sWhichPOrE = "E00"
                End If
                qsubQuickHelp(sWhichPOrE)
        End Select
        psubFocus()
    End Sub
    ''' <summary>
    ''' Help "R71" is shown only outside report 97 and only when bEOM is False.
    ''' </summary>
    Private Sub lblcalcdate1_Click(sender As System.Object, e As System.EventArgs)
        If imReportNumber <> 97 Then
            If bEOM = False Then
                qsubQuickHelp("R71")
            End If
        End If
        psubFocus()
    End Sub
    ''' <summary>
    ''' RB3 and RB4 share this handler; the export format is alternate exactly when RB3 is not
    ''' checked.
    ''' </summary>
    Private Sub RB3_CheckedChanged(sender As System.Object, e As EventArgs) Handles RB4.CheckedChanged, RB3.CheckedChanged
        If RB3.Checked Then
            bAlternateExportFormat = False
        Else
            bAlternateExportFormat = True
        End If
    End Sub
#End Region

#Region "Window Padding"
    ''' <summary>
    ''' When not editing field values, date help opens once, guarded by bIHaveShownReportsInfo.
    ''' While editing, focus is passed through tboxReportName with its BackColor saved and restored,
    ''' and then parked on tboxInvisible.
    ''' </summary>
    Private Sub qlblRTB_Click(sender As System.Object, e As System.EventArgs)
        If bUpdatingFieldValues = False Then
            If bIHaveShownReportsInfo = False Then
                psubHelpdouse()
                LabelF1.Text = modLabelSetText(LabelF1, "Date Help  F1")
                LabelF1.Visible = True
            End If
        Else
            Dim qColor As System.Drawing.Color
            qColor = tboxReportName.BackColor
            tboxReportName.Focus()
            tboxReportName.BackColor = qColor
            tboxInvisible.Focus()
        End If
    End Sub
    ''' <summary>
    ''' bLeaveBoxesAlone is held True only while focus and the saved selection are put back on
    ''' bTempHelpBox. It is lowered before psubHelpdouse runs.
    ''' </summary>
    Private Sub qRTBtemp_Mousedown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs)
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If bUpdatingFieldValues = False Then
                If bIHaveShownReportsInfo = False Then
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
        End If
    End Sub
    Private Sub qRTBtemp_mouseup(sender As System.Object, e As System.Windows.Forms.MouseEventArgs)
        If bUpdatingFieldValues = True Or bIHaveShownReportsInfo = True Then
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Else
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Controls Export Report label 
    ''' </summary>
    Private Sub CBExportReport_CheckedChanged(sender As Object, e As EventArgs) Handles CBExportReport.CheckedChanged
        If CBExportReport.Checked Then
            LbExportReport.Text = "Export Report = Yes"
        Else
            LbExportReport.Text = "Export Report = No"
        End If
    End Sub

    ''' <summary>
    ''' While the calendar is open the label prompts for a date. CloseUp puts back slbldp1text,
    ''' which psubdp1 then checks for.
    ''' </summary>
    Private Sub Classdp1_DropDown(sender As Object, e As EventArgs)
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

    ''' <summary>
    ''' This acts only while the label still reads slbldp1text. Afterwards the label text changes,
    ''' so later calls do nothing until CloseUp restores it.
    ''' </summary>
    Private Sub psubdp1()
        If lblDP1.Text = slbldp1text Then 'this routine needed to be called mulitiple times - don't know why
            Try
                Dim sHolding As String = bTempHelpBox.Text
                Try
                    ' If the date cannot be formatted, the box keeps its previous text.
                    bTempHelpBox.Text = DP1.Value.Date.ToShortDateString()
                Catch
                    bTempHelpBox.Text = sHolding
                End Try
                bTempHelpBox.Focus()
            Catch
            End Try
            lblDP1.Text = "Click dropdown to select a date"
        End If
    End Sub

#Region "Overrides"
    ''' <summary>
    ''' Each key's name is stored in smKeyDown. Enter while the date picker DP1 is active is turned
    ''' into a Tab and consumed by returning True. Every other key goes to the base handler. With a
    ''' modifier held, the name differs from "ENTER", so no conversion happens.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        smKeyDown = keyData.ToString
        Dim keyCode As String = UCase(smKeyDown)
        If keyCode = "ENTER" Then
            Try
                If Me.ActiveControl Is DP1 Then
                    Dim qKeystroke As String = "{Tab}"
                    SendKeys.Send(qKeystroke)
                    Return True
                End If
            Catch
            End Try
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

#End Region

    ''' <summary>
    ''' The four run icons differ only in their flags: print records (detail and printer), print
    ''' totals (printer only), screen records (detail only) and screen totals (neither).
    ''' </summary>
    Private Sub LabelPrintRecords_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelPrintRecords.MouseUp
        If e.Button = MouseButtons.Left Then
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
    ''' <summary>
    ''' This also serves the export and future go labels. Edit and rerun state is cleared before and
    ''' after. The loop repeats psubF4 while bmIamRerunningaReport is still True after a run,
    ''' clearing graph state and closing open notes on each pass.
    ''' </summary>
    Private Sub LabelCRTRecords_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelCRTRecords.MouseUp, LabelExportGo.MouseUp, LabelFutureGo.MouseUp
        If e.Button = MouseButtons.Left Then
            bmOkayToEditAReportRecord = False
            imOkayToEditIDColumn = 0
            bmEditingAReportRecord = False
            smEditingAReportID = ""
            bmOkayToEditARecordWasFromHistory = False
            bmIamRerunningaReport = False
            smIamRerunningIDNumber = ""
            Dim iimCntr As Integer = 1
            While iimCntr = 1
                bmReportDetail = True
                bmReportPrinter = False
                psubF4()
                alGraph = New ArrayList ' in case there was one
                sGrapher = ""  ' circles back to Reports.vb
                imRVWidthReportNumber = 0  ' from ModListView Ex 210 -- no need to come here for a regraph
                If bmmodIDNotesIsOpen Then
                    Call modIDNotesCloseNotes()
                End If
                If bmIamRerunningaReport = False Then
                    iimCntr = 0
                End If
            End While
            bmOkayToEditAReportRecord = False
            imOkayToEditIDColumn = 0
            bmEditingAReportRecord = False
            smEditingAReportID = ""
            bmOkayToEditARecordWasFromHistory = False
            bmIamRerunningaReport = False
            smIamRerunningIDNumber = ""
        End If
    End Sub
    Private Sub LabelCRTTotals_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelCRTTotals.MouseUp
        If e.Button = MouseButtons.Left Then
            bmReportDetail = False
            bmReportPrinter = False
            psubF4()
        End If
    End Sub
    ''' <summary>
    ''' A left click is treated as a click on btnF1.
    ''' </summary>
    Private Sub LabelF1_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF1.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim args As New EventArgs()
            btnF1_Click(btnF1, EventArgs.Empty)
        End If
        psubFocus()
    End Sub
    Private Sub LabelPrintPrefs_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelPrintPrefs.MouseUp
        If e.Button = MouseButtons.Left Then
            psubPrintPrefs()
            psubFocus()
        End If
    End Sub
    ''' <summary>
    ''' The screen closes on any mouse button, not only the left one.
    ''' </summary>
    Private Sub LabelEsc_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelEsc.MouseUp
        Call psubClose()
    End Sub
    Private Sub lblRenewRecords_MouseUp(sender As Object, e As MouseEventArgs) Handles lblRenewRecords.MouseUp
        If e.Button = MouseButtons.Left Then
            qsubQuickHelp("P02")
            psubFocus()
        End If
    End Sub
    Private Sub LblFutureText_MouseUp(sender As Object, e As MouseEventArgs) Handles lblFutureText.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim ee As New EventArgs
            lblFutureText_Click(sender, ee)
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
            Dim ee As New EventArgs
            lblcalcdate1_Click(sender, ee)
        End If
    End Sub
    Private Sub lblreportformat_MouseUp(sender As Object, e As MouseEventArgs) Handles lblReportFormat.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim ee As New EventArgs
            lblReportFormat_Click(sender, ee)
        End If
    End Sub
    Private Sub Lblhistory_Mouseup(sender As Object, e As MouseEventArgs) Handles lblHistory.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim sHelpNumber As String = ""
            ' Help "R71" applies only when bEOM is False; otherwise an empty code is passed.
            If bEOM = False Then
                sHelpNumber = "R71"
            End If
            qsubQuickHelp(sHelpNumber)
            psubFocus()
        End If
    End Sub
    Private Sub lblReportName_MouseUp(sender As Object, e As MouseEventArgs) Handles lblReportName.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim ee As New EventArgs
            lblFutureText_Click(sender, ee)
        End If
    End Sub
    Private Sub LbExportReport_MouseUp(sender As Object, e As MouseEventArgs) Handles LbExportReport.MouseUp
        If e.Button = MouseButtons.Left Then
            qsubQuickHelp("R10")
            psubFocus()
        End If
    End Sub
    ''' <summary>
    ''' The four date buttons turn white on hover. MouseLeave hands their color back to
    ''' psubModColorSetAControlColor.
    ''' </summary>
    Private Sub Btncalcfromnext_MouseEnter(sender As Object, e As EventArgs) Handles btnCalcFromPrior.MouseEnter, btnCalcFromNext.MouseEnter, btnCalcThruPrior.MouseEnter, btnCalcThruNext.MouseEnter
        Dim qBtn As Button = CType(sender, Button)
        qBtn.BackColor = System.Drawing.Color.White
    End Sub
    Private Sub Btncalcfromnext_MouseLeave(sender As Object, e As EventArgs) Handles btnCalcFromPrior.MouseLeave, btnCalcFromNext.MouseLeave, btnCalcThruPrior.MouseLeave, btnCalcThruNext.MouseLeave
        psubModColorSetAControlColor(CType(sender, Button), "")
    End Sub

    Private Sub PanelFields_Paint(sender As Object, e As PaintEventArgs) Handles PanelFields.Paint
    End Sub
    Private Sub BtnF7_MouseEnter(sender As Object, e As EventArgs) Handles BtnF7.MouseEnter
        psubModColorMouseEnter(sender)
    End Sub
    Private Sub BtnF7_MouseLeave(sender As Object, e As EventArgs) Handles BtnF7.MouseLeave
        psubModColorSetAControlColor(BtnF7, "")
        ' After the shared color reset, F7 is forced to the info label background.
        BtnF7.BackColor = FColors.LblINFO.BackColor
    End Sub
    Private Sub lblCalcDate1_MouseUp(sender As Object, e As MouseEventArgs) Handles lblCalcDate1.MouseUp, lblCalcDate2.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim smsg As String = "Click a Prior or Next button to change." & smFeed
            qfunMsgBox(smsg, "Click Prior or Next", "O", "O", "")
        End If
    End Sub
    ''' <summary>
    ''' Clicking the months label moves the thru month forward one step, as the thru Next button
    ''' does.
    ''' </summary>
    Private Sub lblMonths_MouseUp(sender As Object, e As MouseEventArgs) Handles lblMonths.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim ee As New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)
            btnCalcThruNext_Click(sender, ee)
        End If
    End Sub
    Private Sub TboxNotes_TextChanged(sender As Object, e As EventArgs) Handles TboxNotes.TextChanged
        bDidNotesChange = True
    End Sub
    Private Sub JVMenu_Click(sender As Object, e As EventArgs)
        Call psubSetJVDisplay(False)
    End Sub
    Private Sub AltMenu_Click(sender As Object, e As EventArgs)
        Call psubSetAlternatesDisplay()
    End Sub
    ''' <summary>
    ''' Calls qsubUnLock with "E" when the form closes.
    ''' </summary>
    Private Sub FormReportGL_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        qsubUnLock("E")
    End Sub
    ''' <summary>
    ''' Entering the subtotals box clears the field list selection and switches the F1 label to
    ''' screen help. Errors from psubleaveBoxes are ignored.
    ''' </summary>
    Private Sub TBoxMySubtotals_Enter(sender As Object, e As EventArgs) Handles TBoxMySubtotals.Enter
        Try
            lboxFields.SelectedIndex = -1
            psubleaveBoxes()
        Catch
        End Try
        LabelF1.Text = modLabelSetText(LabelF1, "Screen Help  F1")
        LabelF1.Visible = True
    End Sub

    ''' <summary>
    ''' Each group caption is shown when either its print or its screen icon is visible. Its tooltip
    ''' names only the visible icons. When both icons are hidden, the tooltip is left unchanged.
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

    End Sub

#Region "shared? old?"
    ''' <summary>
    ''' The marketing form is shown modally and disposed once it closes.
    ''' </summary>
    Private Sub psubShowMarketing_click(sender As System.Object, e As System.EventArgs)
        Dim f As New FormMarketingRTB
        f.ShowDialog(Me)
        f.Dispose()
    End Sub
    ''' <summary>
    ''' The notes flag is flipped, saved through psubSaveJVDisplay, and then reloaded with
    ''' psubGetJVDisplay.
    ''' </summary>
    Private Sub psubAlwaysIncludeNotes_click(sender As System.Object, e As System.EventArgs)
        If bAlwaysIncludeNotes = True Then
            bAlwaysIncludeNotes = False
        Else
            bAlwaysIncludeNotes = True
        End If
        psubSaveJVDisplay("")
        psubGetJVDisplay()
    End Sub

    ''' <summary>
    ''' Widths grow by the extra width that modColorfunHowWideAmI reports. Icons are placed right to
    ''' left from the panel's right edge. For example, with no extra width the middle is 801, so
    ''' screen records sits at 763 and screen totals at 745. Layout errors are swallowed.
    ''' </summary>
    Private Sub FormReportGL_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Dim iWidth As Integer = modColorfunHowWideAmI(Me)
        Try
            PanelScreens.Width = 799 + iWidth
            For Each qCtl As Control In Me.Controls
                ' A matching progress bar is found by name, compared case-insensitively, as the
                ' panel's name plus "PB". Only the first match is resized.
                If UCase(qCtl.Name) = UCase(PanelScreens.Name) & "PB" Then
                    qCtl.Width = PanelScreens.Width
                    Exit For
                End If
            Next
            Dim pReportScreenMiddle As Integer = PanelScreens.Width + 2
            Dim iGap As Integer = 18
            LabelCRTRecords.Left = pReportScreenMiddle - (iGap + 20)
            LabelCRTTotals.Left = LabelCRTRecords.Left - iGap
            LabelRecordsAndTotals.Left = LabelCRTRecords.Left - LabelRecordsAndTotals.Width
            LabelTotalsOnly.Left = LabelCRTTotals.Left - LabelTotalsOnly.Width
            LabelPrintRecords.Left = LabelRecordsAndTotals.Left - iGap
            LabelPrintTotals.Left = LabelTotalsOnly.Left - iGap
            LabelEsc.Left = LabelPrintRecords.Left - (LabelEsc.Width + 24)
            LabelSendToPrinter.Left = LabelEsc.Left - (LabelSendToPrinter.Width + 30)
            LabelExportGo.Left = pReportScreenMiddle - (LabelExportGo.Width + 4)
            LabelFutureGo.Left = pReportScreenMiddle - (LabelFutureGo.Width + 4)
            LabelCRTTotals.BringToFront()
            LabelPrintTotals.BringToFront()
            ' In marketing mode the Esc label and LBar2 are hidden, and LBar3 is placed next to
            ' the send-to-printer label.
            If bmMarketing Then
                LBar2.Visible = False
                LBar3.Left = LabelSendToPrinter.Left - LBar3.Width
                LabelEsc.Visible = False
            End If

            tboxValues.Width = 292 + iWidth
            PanelValues.Width = 302 + iWidth
            qRTBTemp.Width = PanelValues.Width
            qRTBTemp.Refresh()
            qlblRTB.Width = qRTBTemp.Width
            ' The help box stretches to the form bottom, less the caption bar, the menu height and
            ' a 10-pixel margin.
            qRTBTemp.Height = Me.Height - (qRTBTemp.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + 10)
            PanelReportName.Width = 598 + iWidth
            LabelWhoAmI.Left = PanelReportName.Width - (LabelWhoAmI.Width + 20)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' LblHistory2 is shown in front exactly when PanelHistory is hidden, and is hidden behind it
    ''' otherwise.
    ''' </summary>
    Private Sub panelHistory_VisibleChanged(sender As Object, e As EventArgs) Handles PanelHistory.VisibleChanged
        If PanelHistory.Visible Then
            LblHistory2.Visible = False
            LblHistory2.SendToBack()
        Else
            LblHistory2.Visible = True
            LblHistory2.BringToFront()
        End If
    End Sub
#End Region

End Class
