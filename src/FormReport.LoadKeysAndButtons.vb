' Prepares and drives a report options screen. The load handler stacks the date-filter panels,
' registers controls with qsubSetControls, turns the five-character smPrintOptions flag string
' into visible output choices, and attaches tooltips. Key presses and the numbered button handlers
' route into psubClose, psubF1, psubF4 and psubF7; bmReportDetail and bmReportPrinter are set
' before each psubF4 call. Editing moves between two places: the field list, whose selection loads
' saFValues into tboxValues, and the date text boxes, tracked in balBoxes by iTbox. The handlers
' share the flags bLetMeThrough, bUpdatingFieldValues and bUpdatingTBoxValues so that one does not
' restart another, and closing resets report-wide state.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Data.SqlClient
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing

Partial Public Class FormReport
    Inherits MasterForm

    ''' <summary>
    ''' Order matters here because each panel's Top is taken from the panel above it. Any height
    ''' change, such as the Win7 adjustment, must happen before the stacking lines run.
    ''' </summary>
    Private Sub FormReport_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim myCRTP As Boolean
        Dim myCrtN As Boolean
        qsubSetFormSizes(Me)
        ' smPrintOptions holds one flag character in each of positions 1 to 4: print records,
        ' print totals, screen records and screen totals. Position 0 is never tested here. An
        ' empty string becomes all zeros, and any other string shorter than five falls back to "
        ' 0001", screen totals only.
        If smPrintOptions = "" Then smPrintOptions = "00000"
        If Len(smPrintOptions) < 5 Then smPrintOptions = " 0001"
        If (smPrintOptions.Substring(1, 1) = "1") Or (smPrintOptions.Substring(3, 1) = "1") Then
            myCRTP = (smPrintOptions.Substring(2, 1) = "0") And (smPrintOptions.Substring(4, 1) = "0")
        End If
        myCrtN = (smPrintOptions.Substring(1, 1) = "0") And (smPrintOptions.Substring(3, 1) = "0")


        PanelScreens.Left = 1
        PanelScreens.Top = 0
        psubModColorBlueFade(Me, PanelScreens)

        ' Under qfunWin7 each filter panel gains 20 pixels and DP1 widens to 300, before the
        ' stacking below reads those heights.
        If qfunWin7() Then
            PanelCalc.Height = PanelCalc.Height + 20
            PanelHistory.Height = PanelHistory.Height + 20
            PanelAcq.Height = PanelAcq.Height + 20
            PanelReview.Height = PanelReview.Height + 20
            PanelAltBegin.Height = PanelAltBegin.Height + 20
            PanelTakePrior.Height = PanelTakePrior.Height + 20
            PanelDisposed.Height = PanelDisposed.Height + 20
            PanelDisposed.Height = PanelDisposed.Height + 20
            DP1.Width = 300
        End If
        ' Panels stack with no gaps: each Top is the previous panel's Top plus its Height. For
        ' example, with PanelScreens at Top 0 and Height 40 and PanelCalc Height 100, PanelCalc
        ' sits at 40 and PanelHistory at 140.
        PanelCalc.Top = PanelScreens.Top + PanelScreens.Height
        PanelHistory.Top = PanelCalc.Top + PanelCalc.Height

        ' Report 97 places PanelAcq directly under PanelCalc, so PanelHistory's height is not
        ' added into the stack.
        If imReportNumber = 97 Then
            PanelAcq.Top = PanelCalc.Top + PanelCalc.Height
        Else
            PanelAcq.Top = PanelHistory.Top + PanelHistory.Height
        End If

        PanelReview.Top = PanelAcq.Top + PanelAcq.Height
        PanelAltBegin.Top = PanelReview.Top + PanelReview.Height
        PanelTakePrior.Top = PanelAltBegin.Top + PanelAltBegin.Height
        ' PanelDisposed also takes PanelTakePrior's Left so it lines up in the same column.
        PanelDisposed.Left = PanelTakePrior.Left
        PanelDisposed.Top = PanelTakePrior.Top + PanelTakePrior.Height

        ' position the low portion of the screen
        PanelReportName.Top = PanelCalc.Top
        ' The field list and values panels start directly beneath the report name panel, side by
        ' side at the same Top.
        PanelFields.Top = PanelReportName.Top + PanelReportName.Height
        PanelValues.Top = PanelFields.Top

        ' Gathers the form's top-level controls plus the children of each listed panel into one
        ' list for qsubSetControls. Afterwards salPage is replaced by a new empty list.
        salPage = New ArrayList
        With salPage
            .AddRange(Me.Controls)
            .AddRange(PanelAcq.Controls)
            .AddRange(PanelCalc.Controls)
            .AddRange(PanelAltBegin.Controls)
            .AddRange(PanelDisposed.Controls)
            .AddRange(PanelFields.Controls)
            .AddRange(PanelFuture.Controls)
            .AddRange(PanelReportName.Controls)
            .AddRange(PanelReview.Controls)
            .AddRange(PanelTakePrior.Controls)
            .AddRange(PanelValues.Controls)
        End With
        qsubSetControls(salPage)
        salPage = New ArrayList

        bmShowReportViewDemoNoteAboutAdditionalReporting = False

        ' These fixed heights do not last: PanelFields and PanelValues are resized to the form
        ' height further down. lblNoSearch is placed from this 420-pixel list height.
        PanelFields.Height = 440
        lboxFields.Height = 420
        lblNoSearch.Top = lboxFields.Top + lboxFields.Height + 2
        PanelValues.Height = 440
        tboxValuesDisplay.Height = 200

        modLabelInit(LabelF1, 0, True, Trim(LabelF1.Text), "", True)
        modLabelInit(LabelEsc, 0, True, Trim(LabelEsc.Text), "", True)
        modLabelInit(LabelPrintPrefs, 0, True, Trim(LabelPrintPrefs.Text), "", True)
        modLabelInit(LabelPrintRecords, 0, True, Trim(LabelPrintRecords.Text), "", True)
        modLabelInit(LabelPrintTotals, 0, True, Trim(LabelPrintTotals.Text), "", True)
        modLabelInit(LabelCRTRecords, 0, True, Trim(LabelCRTRecords.Text), "", True)
        modLabelInit(LabelCRTTotals, 0, True, Trim(LabelCRTTotals.Text), "", True)
        modLabelInit(LabelExportGo, 0, True, Trim(LabelExportGo.Text), "", True)
        modLabelInit(LabelFutureGo, 0, True, Trim(LabelFutureGo.Text), "", True)

        ' qsubMoveCursor receives this list in this order at the end of the load, after
        ' modLabelInit has set up the labels.
        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(lboxFields)
            .Add(LabelEsc)
            .Add(LabelF1)
            .Add(LabelPrintPrefs)
            .Add(LabelPrintRecords)
            .Add(LabelPrintTotals)
            .Add(LabelCRTRecords)
            .Add(LabelCRTTotals)
            .Add(LabelExportGo)
            .Add(LabelFutureGo)
            .Add(lblCalc)
        End With

        ' tboxInvisible takes the form colors, goes behind the other controls and sits at
        ' PanelCalc's top-left corner.
        lboxFields.BackColor = PanelFields.BackColor
        With tboxInvisible
            .BackColor = Me.BackColor
            .ForeColor = Me.ForeColor
            .SendToBack()
            .Top = PanelCalc.Top
            .Left = PanelCalc.Left
        End With

        ' Extends both panels down to iMyFormHeight, less PanelFuture's height for report 97.
        ' Example: iMyFormHeight 700, PanelFields.Top 150 and PanelFuture height 100 give
        ' PanelFields 701 - 250 = 451 and PanelValues 700 - 250 = 450; other reports would get 551
        ' and 550.
        Dim iMyNewFieldsAddedHeight As Integer = 0

        If imReportNumber = 97 Then
            iMyNewFieldsAddedHeight = PanelFuture.Height
        End If

        PanelFields.Height = (iMyFormHeight + 1) - ((PanelFields.Top + iMyNewFieldsAddedHeight))
        PanelValues.Height = (iMyFormHeight) - (PanelValues.Top + iMyNewFieldsAddedHeight)

        ' PanelDisposed fills from its Top to the form height.
        PanelDisposed.Height = iMyFormHeight - PanelDisposed.Top

        ' These handlers are attached in code rather than with Handles, so they only take effect
        ' once the load reaches this point.
        AddHandler lblDP1.Click, AddressOf Classlbldp1_Click
        AddHandler DP1.DropDown, AddressOf Classdp1_DropDown
        AddHandler DP1.CloseUp, AddressOf Classdp1_CloseUp
        AddHandler DP1.Enter, AddressOf Classdp1_Click

        ' displays the report name on the top banner
        Me.Text = Me.Text & " for " & samCompanies(imCompanyNumber, 4)
        ' LabelF1 starts as Date Help and is switched to Screen Help near the end of the load.
        ' btnF1_Click tests this text to choose which help to show.
        LabelF1.Text = modLabelSetText(LabelF1, "Date Help  F1")
        LabelF1.Visible = True
        With btnQTips
            .Visible = True
            .Left = (PanelCalc.Left + PanelCalc.Width) - btnQTips.Width
            .Text = "Print Preferences"
            qToolTip1.SetToolTip(btnQTips, " Click to set printer default options ")
        End With
        'Esc = quit this form
        btnEscape.Width = 80
        btnEscape.Left = PanelFields.Left
        btnEscape.Visible = True

        ' Reports 97 and 99 override whatever options were passed in with " 0010", so
        ' LabelCRTRecords is the only output label that becomes visible.
        Select Case imReportNumber
            Case 97 'see ModReport
                smPrintOptions = " 0010"
            Case 99
                smPrintOptions = " 0010"
        End Select

        ' Each of the four positions controls one output label. For " 0010" only position 3 is
        ' "1", so LabelPrintRecords, LabelPrintTotals and LabelCRTTotals are hidden.
        If smPrintOptions.Substring(1, 1) = "1" Then 'whether to actually print detail transaction records
            LabelPrintRecords.Visible = True
            ToolTip1.SetToolTip(LabelPrintRecords, " Output consists of record field values and Totals. ")
        Else
            LabelPrintRecords.Visible = False
        End If

        If smPrintOptions.Substring(2, 1) = "1" Then 'whether to actually print only TOTALS not each transaction record
            LabelPrintTotals.Visible = True
            ToolTip1.SetToolTip(LabelPrintTotals, " Output consists of Totals Only. ")
        Else
            LabelPrintTotals.Visible = False
        End If

        If smPrintOptions.Substring(3, 1) = "1" Then 'whether report wanted to be seen on CRT with record details
            LabelCRTRecords.Visible = True
            ToolTip1.SetToolTip(LabelCRTRecords, " Display output on the screen with option to print. " & smFeed & " Output consists of record field values and Totals. ")
        Else
            LabelCRTRecords.Visible = False
        End If

        If smPrintOptions.Substring(4, 1) = "1" Then 'whether report wanted to be seen on CRT with totals only
            LabelCRTTotals.Visible = True
            ToolTip1.SetToolTip(LabelCRTTotals, " Display output on the screen with option to print. " & smFeed & " Output consists of Totals Only. ")
        Else
            LabelCRTTotals.Visible = False
        End If

        tboxReportName.Width = PanelReportName.Width - 8

        ' Reports 1, 2, 4, 97 and 99 keep the full-width report name. Other reports, under
        ' additional reporting without report view, shrink it to make room for the export checkbox
        ' and its label.
        Select Case imReportNumber
            Case 1, 2, 4, 97, 99

            Case Else
                If bmAdditionalReporting And Not bmUseReportView Then
                    tboxReportName.Width = 450
                    ' A narrower panel keeps room for the export box and its label.
                    If tboxReportName.Width > PanelReportName.Width - (LbExportReport.Width + 28) Then tboxReportName.Width = PanelReportName.Width - (LbExportReport.Width + 28)
                    ' Worked case: with PanelReportName width 600 and LbExportReport width 100,
                    ' the cap is 600 - 128 = 472, so the name box stays 450. The checkbox then
                    ' starts 4 pixels after the name box and is 600 - 462 = 138 wide, and its
                    ' label sits 16 pixels right of the checkbox's Left.
                    Dim XCb = CBExportReport
                    With XCb
                        .Left = tboxReportName.Left + tboxReportName.Width + 4
                        .Width = PanelReportName.Width - (tboxReportName.Width + 12)
                        .Checked = False
                        .Visible = True
                        .Checked = True 'This turns it on automatically for the user 
                        .Checked = False 'But then we have to clear it out. 
                        ToolTip1.SetToolTip(CBExportReport, " Click this box to check it. " & smFeed & " If checked, Description and monetary columns " & smFeed & " will also be exported in spreadsheet format. ")
                    End With
                    With LbExportReport
                        .Left = CBExportReport.Left + 16
                        .Visible = True
                        .BringToFront()
                    End With
                    ToolTip1.SetToolTip(LbExportReport, " Click Help(?) for more information about exporting a report. " & smFeed & " Click the white box to export or not export this report. ")
                End If
        End Select

        ' BtnF7 gets its context menu now but stays hidden until a field with a copy source is
        ' selected in lboxFields.
        BtnF7.ContextMenu = ContextMenu1
        ToolTip1.SetToolTip(lblReportFormat, " To proceed, click an above display option. " & smFeed & " If CRT is chosen, output can also be sent to a printer. ")
        ' psubInitialize runs before the help display and the notes. Notes open only for EOM runs,
        ' matching psubSaveNotes on closing.
        psubInitialize()
        psubHelpdouse()
        If bEOM Then psubOpenNotes()
        BtnF7.Visible = False

        ToolTip1.SetToolTip(LabelEsc, " Close Report Options screen ")
        ToolTip1.SetToolTip(LabelF1, " Displays information for the date field being edited.")
        ToolTip1.SetToolTip(lboxFields, " Click a field for how to enter filters." & smFeed & " Filters allow you to limit which records will comprise a report. ")
        ToolTip1.SetToolTip(DP1, " Click dropdown button to select/insert a date. ")
        ToolTip1.SetToolTip(lblDP1, ToolTip1.GetToolTip(DP1).ToString())
        ToolTip1.SetToolTip(LabelPrintPrefs, " Opens the Print Preferences screen, allowing you to choose font size, portrait/landscape and other default print settings. ")

        ' The filter-help tooltips on the date labels are skipped for EOM runs.
        If Not bEOM Then 'don't apply if EOM
            Dim msADDFILTER As String = " Click Help(?) at the top of this column for information about Only Include Date and Field Filters. "
            ToolTip1.SetToolTip(lblAcq, msADDFILTER)
            ToolTip1.SetToolTip(lblAcqFrom, msADDFILTER)
            ToolTip1.SetToolTip(lblAcqThru, msADDFILTER)

            ToolTip1.SetToolTip(lblReview, msADDFILTER)
            ToolTip1.SetToolTip(lblReviewFrom, msADDFILTER)
            ToolTip1.SetToolTip(lblReviewThru, msADDFILTER)

            ToolTip1.SetToolTip(lblAltBegin, msADDFILTER)
            ToolTip1.SetToolTip(lblAltBeginFrom, msADDFILTER)
            ToolTip1.SetToolTip(lblAltBeginThru, msADDFILTER)

            ToolTip1.SetToolTip(lblTakePrior, msADDFILTER)
            ToolTip1.SetToolTip(lblTakePriorFrom, msADDFILTER)
            ToolTip1.SetToolTip(lblTakePriorThru, msADDFILTER)

            ToolTip1.SetToolTip(lblDisposed, msADDFILTER)
            ToolTip1.SetToolTip(lblDisposedFrom, msADDFILTER)
            ToolTip1.SetToolTip(lblDisposedThru, msADDFILTER)

            Dim msFROMREVIEWBEGIN As String = " Click Help(?) for information about Only Include Date and Field Filters. "
            ToolTip1.SetToolTip(LblLimit, msFROMREVIEWBEGIN)
            ToolTip1.SetToolTip(lblFields, msFROMREVIEWBEGIN)
            Dim msSELCANCEL As String = " Click Help(?) at the top of the field listing for information about Only Include Date and Field Filters. "
            ToolTip1.SetToolTip(lblNoSearch, msSELCANCEL)
            ToolTip1.SetToolTip(lblValues, msSELCANCEL)
        End If

        Dim msValuesToolTip As String = " Click Help(?) for more information about History files. "
        ToolTip1.SetToolTip(lblHistory, msValuesToolTip)
        ToolTip1.SetToolTip(RB1, " If unsure which to use, click Help(?) for more information. ")
        ToolTip1.SetToolTip(RB2, " If unsure which to use, click Help(?) for more information. ")

        Dim msFROMREVIEWBEGINarrows As String = " For rapid change, click once, then hold down the Enter key. "
        ToolTip1.SetToolTip(btnCalcFromPrior, msFROMREVIEWBEGINarrows)
        ToolTip1.SetToolTip(btnCalcFromNext, msFROMREVIEWBEGINarrows)
        ToolTip1.SetToolTip(btnCalcThruPrior, msFROMREVIEWBEGINarrows)
        ToolTip1.SetToolTip(btnCalcThruNext, msFROMREVIEWBEGINarrows)

        ' The months tooltip is built from modAmoType and saFName(24) at load time, so later
        ' changes to those values won't update it.
        ToolTip1.SetToolTip(lblMonths, " Click to increase the number of months to calculate " & modAmoType & ". " & smFeed & " For example, if 12, " & saFName(24) & " will represent an entire year. " & smFeed & " If 3, " & saFName(24) & " will be for a quarter. ")

        Dim msREVIEWDATESNOTECHANGE As String = " Click Help(?) for more information regarding these dates. " & smFeed & " Click Prior or Next to change. "
        ToolTip1.SetToolTip(lblCalcDate1, msREVIEWDATESNOTECHANGE)
        ToolTip1.SetToolTip(lblCalcDate2, msREVIEWDATESNOTECHANGE)
        ToolTip1.SetToolTip(lblCalcFrom, msREVIEWDATESNOTECHANGE)
        ToolTip1.SetToolTip(lblCaclThru, msREVIEWDATESNOTECHANGE)
        ToolTip1.SetToolTip(lblCalc, msREVIEWDATESNOTECHANGE)

        psubMyMainMenu()

        ' Runs after psubMyMainMenu builds the menus; NotesMenu is disabled whenever CBNotes is
        ' hidden.
        If Not CBNotes.Visible Then NotesMenu.Enabled = False

        DP1.BringToFront()
        lblDP1.BringToFront()

        Me.Cursor = System.Windows.Forms.Cursors.Default

        ' Any exception from maximizing is swallowed so the load continues.
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception

        End Try
        ' Final steps: psubleaveBoxes clears box editing state, LabelF1 switches to Screen Help,
        ' cursor movement is set up, and focus goes to PanelCalc.
        psubleaveBoxes()
        LabelF1.Text = modLabelSetText(LabelF1, "Screen Help  F1")
        LabelF1.Visible = True
        qsubMoveCursor(alMoveCursorArray)

        PanelCalc.Focus()
    End Sub


    ''' <summary>
    ''' CStr of the KeyCode enum gives its numeric value, so the cases compare decimal key codes: 27
    ''' Escape, 112 F1, 115 F4, 118 F7, 13 Return, 40 Down and 38 Up. The other function-key codes
    ''' match but do nothing.
    ''' </summary>
    Private Sub MasterPPQ_KeyDown(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles Me.KeyDown
        smKeyDown = CStr(eventArgs.KeyCode)
        Select Case smKeyDown
            Case "27" 'Escape
                psubClose()
            Case "112" 'F1
                btnF1_Click(btnF1, System.EventArgs.Empty)
            Case "113"
            Case "114"
            Case "115"
                ' F4 acts only for reports 97 and 99. There it simulates a left-button mouse-up on
                ' LabelCRTRecords, the single screen-records option those reports show.
                Select Case imReportNumber
                    Case 97
                        LabelCRTRecords_MouseUp(eventSender, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                    Case 99
                        LabelCRTRecords_MouseUp(eventSender, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                End Select
            Case "116"
            Case "117"
            Case "118"
                psubF7()
            Case "119"
            Case "120"
            ' Return and Down move to the next date box and Up moves to the prior one. They act
            ' only while a box is being edited and are ignored here when DP1 has focus.
            Case "13", "40" 'Return, Down
                If ActiveControl IsNot DP1 Then
                    If bUpdatingTBoxValues Then psubNextBox()
                End If
            Case "38" 'Up
                If ActiveControl IsNot DP1 Then If bUpdatingTBoxValues Then psubPriorBox()
        End Select
    End Sub

    '01/19/09 F1 in various screens help dialogue boxes with specific topic pertaining to what screen and where cursor is
    Private Sub btnF1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' InStr returns 0 when the text is absent, so an F1 label containing "DATE" in any case
        ' gives field help through psubF1. Otherwise a quick-help topic is chosen: R04 when smAPPU
        ' starts with "U", S01 for EOM, and R01 for the rest.
        If InStr(UCase(LabelF1.Text), "DATE") >= 1 Then
            psubF1()
        Else
            If smAPPU.Substring(0, 1) = "U" Then
                qsubQuickHelp("R04")
            Else
                If Not bEOM Then
                    qsubQuickHelp("R01")
                Else
                    qsubQuickHelp("S01")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' psubF4 reads both flags, so each button sets detail and printer together before calling it:
    ''' F0 sends detail to the printer, F2 totals to the printer, F3 detail to the screen, and F4
    ''' totals to the screen.
    ''' </summary>
    Private Sub btnF0_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        'print detail
        bmReportDetail = True
        bmReportPrinter = True
        psubF4()
    End Sub
    Private Sub btnF2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        'print total only
        bmReportDetail = False
        bmReportPrinter = True
        psubF4()
    End Sub
    Private Sub btnF3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        'send detail to CRT
        bmReportDetail = True
        bmReportPrinter = False
        psubF4()
    End Sub
    Private Sub btnF4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        'send total to CRT
        bmReportDetail = False
        bmReportPrinter = False
        psubF4()
    End Sub

    Private Sub btnEscape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        psubClose()
    End Sub
    ''' <summary>
    ''' There are three paths. A programmatic selection under bLetMeThrough just resets iLboxNumber
    ''' to -1. Reselecting the current field (index above 0) only refocuses tboxValues. Any other
    ''' selection ends the previous field edit and loads the new one.
    ''' </summary>
    Private Sub lboxFields_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lboxFields.SelectedIndexChanged
        If bLetMeThrough Then
            bIJustDisplayedFieldValue = False
            'prevents recursion
            iLboxNumber = -1
        ElseIf iLboxNumber > 0 And iLboxNumber = lboxFields.SelectedIndex Then
            tboxValues.Focus()
        Else
            psubLeaveFields()
            iLboxNumber = lboxFields.SelectedIndex
            bUpdatingFieldValues = False

            ' Index 0 and -1 (no selection) both fall to the Else branch. Each item's first two
            ' characters are its field number; for example, an item starting "07" loads
            ' saFValues(7) into tboxValues.
            If iLboxNumber > 0 And iLboxNumber < lboxFields.Items.Count Then
                Dim smFNumber As String = CStr(lboxFields.Items(iLboxNumber))
                iFieldNumberValue = CInt(smFNumber.Substring(0, 2))
                tboxValues.Text = saFValues(iFieldNumberValue)
                PanelValues.Visible = True 'visible, because it has to contain the boxes
                tboxValues.Enabled = True
                bUpdatingFieldValues = True
                psubEnterBox(tboxValues)
                tboxValues.SelectionLength = 0
                tboxValues.SelectionStart = Len(tboxValues.Text)
                tboxValues.Focus()
                Dim sIwantthis As Integer
                ' sIwantthis is the field number plus 100, except that under additional reporting
                ' fields 9, 10, 11, 13, 14, 15 and 17 keep their plain number. So field 9 hits the
                ' Description Source case, but without additional reporting it becomes 109 and
                ' hits the master file case. Field 3 gives 103, which shows no F7 button.
                sIwantthis = iFieldNumberValue + 100
                If bmAdditionalReporting Then
                    Select Case iFieldNumberValue
                        Case 9, 10, 11, 13, 14, 15, 17 'Description Source
                            sIwantthis = sIwantthis - 100
                    End Select
                End If
                Select Case sIwantthis
                    Case 12
                    Case 16
                    Case 103
                    Case 112
                    Case 118
                    Case 121
                    Case 123
                    Case 9, 10, 11, 13, 14, 15, 17 'Description Source Auto Select
                        ' Both copy cases show BtnF7 and enable the same menu item; only the
                        ' tooltip text differs between them.
                        BtnF7.Visible = True
                        BtnF7.BringToFront()
                        MainMenu1.MenuItems(iw(1, 0)).MenuItems(iw(1, 1)).Enabled = True
                        ToolTip1.SetToolTip(BtnF7, " Copy a value from Description File or Master File records. ")
                    Case 101, 102, 104, 105, 106, 107, 108, 109, 110, 111, 113, 114, 115, 116, 117, 119, 120, 122, 124, 125, 126, 127, 128, 129, 130
                        'masterfile source fields
                        BtnF7.Visible = True
                        BtnF7.BringToFront()
                        MainMenu1.MenuItems(iw(1, 0)).MenuItems(iw(1, 1)).Enabled = True

                        ToolTip1.SetToolTip(BtnF7, " Copy a value from Master File records. ")

                    Case Else

                End Select
            Else
                ' Only index 0 turns bUpdatingFieldValues on here, so selecting the first item
                ' shows general help through psubHelpdouse, while -1 shows nothing. Both reset the
                ' tracked field to 0.
                bIJustDisplayedFieldValue = False
                If iLboxNumber = 0 Then bUpdatingFieldValues = True

                iLboxNumber = 0
                iFieldNumberValue = 0
            End If


            ' Help follows the selection: a real field opens psubF1, and index 0 opens
            ' psubHelpdouse.
            If bUpdatingFieldValues Then
                If iLboxNumber > 0 Then
                    psubF1()
                Else
                    psubHelpdouse()

                End If
            End If

        End If
    End Sub


    ''' <summary>
    ''' Handles every date From/Thru box and the report name box. It does nothing while
    ''' bLetMeThrough or bLeaveBoxesAlone is set.
    ''' </summary>
    Private Sub tboxCalcFrom_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tboxCalcFrom.Enter, tboxCalcThru.Enter,
            tboxAcqFrom.Enter, tboxAcqThru.Enter, tboxReviewFrom.Enter, tboxReviewThru.Enter, tboxAltBeginFrom.Enter, tboxAltBeginThru.Enter, tboxTakePriorFrom.Enter, tboxTakePriorThru.Enter,
            tboxDisposedFrom.Enter, tboxDisposedThru.Enter, tboxReportName.Enter
        If bLetMeThrough Then
        ElseIf bLeaveBoxesAlone Then
        Else
            If bUpdatingFieldValues Then
                bIJustDisplayedFieldValue = False 'return to settings before I just showed the field value
                psubLeaveFields()
            End If
            ' bLetMeThrough brackets the deselection so that lboxFields_SelectedIndexChanged takes
            ' its reset path instead of starting a field edit.
            bLetMeThrough = True
            lboxFields.SelectedIndex = -1
            bLetMeThrough = False

            Try
                Dim cbBox As New TextBox
                ' With Option Strict Off, this assignment converts ActiveControl to TextBox. If it
                ' isn't one, the cast throws and the outer Catch skips the rest. balBoxes.IndexOf
                ' gives -1 for a box not in that list.
                cbBox = ActiveControl

                Dim iBoxEntered As Integer = balBoxes.IndexOf(cbBox)
                ' Only a move to a different box runs psubleaveBoxes for the previous one, with
                ' its errors ignored. Re-entering the same box keeps its state.
                If iBoxEntered <> iTbox Then
                    Try
                        psubleaveBoxes()
                    Catch
                    End Try
                End If
                iTbox = iBoxEntered
                bUpdatingTBoxValues = True
                bTempHelpBox = cbBox
                psubEnter(iTbox)
                ' Non-empty text is fully selected so typing replaces it.
                If cbBox.Text <> "" Then
                    cbBox.SelectionStart = 0
                    cbBox.SelectionLength = Len(cbBox.Text)
                End If
            Catch
            End Try
        End If
    End Sub

    Private Sub BtnF7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BtnF7.Click
        psubF7()
    End Sub


    ''' <summary>
    ''' Entering the list clears date-box editing only when a field edit isn't already active.
    ''' </summary>
    Private Sub lboxFields_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lboxFields.Enter
        If Not bUpdatingFieldValues Then
            psubleaveBoxes()
        End If
    End Sub

    ''' <summary>
    ''' psubSaveNotes runs before bEOM is cleared, because its check needs the EOM flag still set.
    ''' The remaining lines reset the Excel format strings and the report editing and rerun state.
    ''' </summary>
    Private Sub FormReport_Closing(ByVal eventSender As Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        smPopulateExcelWithColorColumnFormats = ""
        smPopulateExcelWithColumnColors = ""
        smPopulateExcelWithHeaderColors = ""
        If bEOM Then psubSaveNotes()
        bmReverseJournal = False
        bEOM = False

        imRVWidthReportNumber = 0

        If bmmodIDNotesIsOpen Then 'modID notes screen continues to be open
            modIDNotesCloseNotes() '07272017
        End If
        bmOkayToEditAReportRecord = False
        imOkayToEditIDColumn = 0
        bmEditingAReportRecord = False
        smEditingAReportID = "" '03272017 
        bmOkayToEditARecordWasFromHistory = False '04032017
        bmIamRerunningaReport = False '04022017
        smIamRerunningIDNumber = ""
        modIDNotesCloseNotes()
    End Sub


    ''' <summary>
    ''' Handles clicks on lblError and on the form itself. While a date box is being edited and
    ''' qlblRTB is visible, general help appears unless bIHaveShownReportsInfo is set, and LabelF1
    ''' returns to Date Help so the next F1 gives date help.
    ''' </summary>
    Private Sub lblError_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblError.Click, Me.Click
        If bUpdatingTBoxValues Then

            If qlblRTB.Visible Then
                If bIHaveShownReportsInfo = False Then
                    psubHelpdouse()
                    LabelF1.Text = modLabelSetText(LabelF1, "Date Help  F1")
                    LabelF1.Visible = True
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Double-clicking this label opens quick-help topic REPORT01.
    ''' </summary>
    Private Sub lblDisposedThru_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblDisposedThru.DoubleClick
        qsubQuickHelp("REPORT01")
    End Sub


    ''' <summary>
    ''' Typing in or clicking tboxCalcFrom sets its background back to the fields panel color.
    ''' </summary>
    Private Sub tboxCalcFrom_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tboxCalcFrom.TextChanged
        tboxCalcFrom.BackColor = PanelFields.BackColor

    End Sub

    Private Sub tboxCalcFrom_MouseDown(sender As Object, e As MouseEventArgs) Handles tboxCalcFrom.MouseDown
        tboxCalcFrom.BackColor = PanelFields.BackColor
    End Sub

End Class
