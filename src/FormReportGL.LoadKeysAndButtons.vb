' Builds the Report Options screen for a detail loan report and routes its keys, buttons, field
' list and date boxes to the form's shared psub routines. The Load handler reads smPrintOptions to
' decide which output labels show and where they sit, then sizes panels, sets tooltips and runs
' psubInitialize before the steps that depend on it. Two editing modes share state:
' bUpdatingFieldValues while a field filter in lboxFields is being edited, and bUpdatingTBoxValues
' while a date or name box is active. bLetMeThrough is raised around programmatic list changes so
' the list handler only resets its state. LabelF1's text decides whether F1 gives date help or
' screen help.
Imports System.ComponentModel

Partial Public Class FormReportGL
    Inherits MasterForm

    Private Sub FormReportGL_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        qsubSetFormSizes(Me)
        LabelSendToPrinter.Text &= smFeed & "(screen output includes option to print)"
        ' smPrintOptions is read as five characters. Position 1 is print records, 2 print totals,
        ' 3 screen records and 4 screen totals, each "1" or "0". An empty value turns every option
        ' off. A shorter value becomes " 0001", which leaves screen totals as the only option.
        If smPrintOptions = "" Then smPrintOptions = "00000"
        If Len(smPrintOptions) < 5 Then smPrintOptions = " 0001"
        ' Reports 97 and 99 get " 0010", which leaves screen records as the only output. This
        ' matches the F4 key, which for these two reports runs the screen records handler. It is
        ' set before the labels below are placed from the options.
        If imReportNumber = 97 Or imReportNumber = 99 Then smPrintOptions = " 0010"
        ' When a records option is on and neither totals option is, the records labels move up to
        ' F1's row and the totals-only caption is hidden. For " 0010", position 3 is "1" and
        ' positions 2 and 4 are "0", so this block runs. It cannot run together with the next
        ' block, which needs positions 1 and 3 both "0".
        If smPrintOptions.Substring(1, 1) = "1" Or smPrintOptions.Substring(3, 1) = "1" Then
            If smPrintOptions.Substring(2, 1) = "0" And smPrintOptions.Substring(4, 1) = "0" Then
                LabelCRTRecords.Top = LabelF1.Top
                LabelPrintRecords.Top = LabelF1.Top
                LabelRecordsAndTotals.Top = LabelF1.Top + 1
                LabelEsc.Top = LabelCRTRecords.Top
                LabelTotalsOnly.Visible = False
            End If
        End If
        ' With no records option, the totals labels take F1's row instead and the
        ' records-and-totals caption is hidden. This also covers "00000", where every output label
        ' is later hidden.
        If smPrintOptions.Substring(1, 1) = "0" And smPrintOptions.Substring(3, 1) = "0" Then
            LabelCRTTotals.Top = LabelF1.Top
            LabelPrintTotals.Top = LabelF1.Top
            LabelTotalsOnly.Top = LabelF1.Top + 1
            LabelEsc.Top = LabelCRTTotals.Top
            LabelRecordsAndTotals.Visible = False
        End If

        With PanelScreens
            .Left = 1
            .Top = 0
            .Height = 35
        End With

        psubModColorBlueFade(Me, PanelScreens)


        'this form and Panels
        salPage = New ArrayList

        ' Every control on the form and on the listed panels is gathered into one list and passed
        ' to qsubSetControls. salPage is then replaced with an empty list.
        With salPage
            .AddRange(Controls)
            .AddRange(PanelAcq.Controls)
            .AddRange(PanelCalc.Controls)
            .AddRange(PanelDisposed.Controls)
            .AddRange(PanelFields.Controls)
            .AddRange(PanelFuture.Controls)
            .AddRange(PanelReportName.Controls)
            .AddRange(PanelValues.Controls)
        End With

        qsubSetControls(salPage)
        salPage = New ArrayList
        'end this form and panels

        bmShowReportViewDemoNoteAboutAdditionalReporting = False

        ' PanelDisposed is stacked directly under PanelAcq at the same left edge. BringToFront
        ' keeps it above overlapping controls.
        PanelDisposed.Left = PanelAcq.Left
        PanelDisposed.Top = PanelAcq.Top + PanelAcq.Height
        PanelDisposed.BringToFront()

        'no screens to move on and off
        PanelFields.Height = 396


        lblNoSearch.Top = 361

        lboxFields.Height = 342

        PanelValues.Height = 395

        tboxValuesDisplay.Height = 200

        ' Each action label is passed to modLabelInit with its own trimmed caption before the
        ' captions are changed below.
        modLabelInit(LabelF1, 0, True, Trim(LabelF1.Text), "", True)
        modLabelInit(LabelEsc, 0, True, Trim(LabelEsc.Text), "", True)
        modLabelInit(LabelPrintPrefs, 0, True, Trim(LabelPrintPrefs.Text), "", True)
        modLabelInit(LabelPrintRecords, 0, True, Trim(LabelPrintRecords.Text), "", True)
        modLabelInit(LabelPrintTotals, 0, True, Trim(LabelPrintTotals.Text), "", True)
        modLabelInit(LabelCRTRecords, 0, True, Trim(LabelCRTRecords.Text), "", True)
        modLabelInit(LabelCRTTotals, 0, True, Trim(LabelCRTTotals.Text), "", True)
        modLabelInit(LabelExportGo, 0, True, Trim(LabelExportGo.Text), "", True)
        modLabelInit(LabelFutureGo, 0, True, Trim(LabelFutureGo.Text), "", True)

        ' This list holds the controls handed to qsubMoveCursor at the end of Load. It starts with
        ' the field list, followed by the action labels and lblCalc.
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


        lboxFields.BackColor = PanelFields.BackColor
        With tboxInvisible
            .BackColor = BackColor
            .ForeColor = ForeColor
            .SendToBack()
            .Top = PanelCalc.Top
            .Left = PanelCalc.Left
        End With

        ' Panel heights are fitted to iMyFormHeight. Report 97 also subtracts PanelFuture's
        ' height. For example, with iMyFormHeight 600, PanelFields.Top 40 and PanelFuture.Height
        ' 100, report 97 gets 600 + 1 - 140 = 461; another report gets 561.
        Dim iHeight As Integer = 0
        If imReportNumber = 97 Then iHeight = PanelFuture.Height
        PanelFields.Height = iMyFormHeight + 1 - (PanelFields.Top + iHeight)
        PanelValues.Height = iMyFormHeight - (PanelValues.Top + iHeight)
        PanelDisposed.Height = iMyFormHeight - PanelDisposed.Top

        ' The date picker DP1 and its label lblDP1 get their handlers attached here in code rather
        ' than through Handles clauses.
        AddHandler lblDP1.Click, AddressOf Classlbldp1_Click
        AddHandler DP1.DropDown, AddressOf Classdp1_DropDown
        AddHandler DP1.CloseUp, AddressOf Classdp1_CloseUp
        AddHandler DP1.Enter, AddressOf Classdp1_Click

        Me.Text = "Report Options screen for " & samCompanies(imCompanyNumber, 4) & "  Detail Loan records"
        'there are two labels on Form, F1 and Esc
        'one if for the date help, the other to close Form

        LabelF1.Text = modLabelSetText(LabelF1, "Date Help  F1")
        LabelF1.Visible = True

        btnQTips.Visible = True
        btnQTips.Left = (PanelCalc.Left + PanelCalc.Width) - btnQTips.Width
        btnQTips.Text = "Print Preferences"
        qToolTip1.SetToolTip(btnQTips, " Click to set printer default options ")

        btnEscape.Width = 80
        btnEscape.Left = PanelFields.Left
        btnEscape.Visible = True

        ' Each output label is shown only when its position in smPrintOptions is "1", and it gets
        ' a tooltip only in that case.
        If smPrintOptions.Substring(1, 1) = "1" Then
            LabelPrintRecords.Visible = True
            ToolTip1.SetToolTip(LabelPrintRecords, " Direct output to the printer." & smFeed & " Output consists of record field values and Totals. ")
        Else
            LabelPrintRecords.Visible = False
        End If
        If smPrintOptions.Substring(2, 1) = "1" Then
            LabelPrintTotals.Visible = True
            ToolTip1.SetToolTip(LabelPrintTotals, " Direct output to the printer. " & smFeed & " Output consists of Totals Only. ")
        Else
            LabelPrintTotals.Visible = False
        End If
        If smPrintOptions.Substring(3, 1) = "1" Then
            LabelCRTRecords.Visible = True
            ToolTip1.SetToolTip(LabelCRTRecords, " Display output on the screen with option to print. " & smFeed & " Output consists of record field values and Totals. ")
        Else
            LabelCRTRecords.Visible = False
        End If
        If smPrintOptions.Substring(4, 1) = "1" Then
            LabelCRTTotals.Visible = True
            ToolTip1.SetToolTip(LabelCRTTotals, " Display output on the screen with option to print. " & smFeed & " Output consists of Totals Only. ")
        Else
            LabelCRTTotals.Visible = False
        End If

        tboxReportName.Width = PanelReportName.Width - 8

        ' Reports 1, 2, 4, 97 and 99 never show the export checkbox. Other reports show it only
        ' when bmAdditionalReporting is on and bmUseReportView is off.
        Select Case imReportNumber
            Case 1, 2, 4
                'do nothing
            Case 97, 99
                'do nothing
            Case Else
                If (bmAdditionalReporting = True) And (bmUseReportView = False) Then
                    ' The name box is narrowed to 450 so the checkbox and its label fit to its
                    ' right inside PanelReportName.
                    tboxReportName.Width = 450
                    With CBExportReport
                        .Left = tboxReportName.Left + tboxReportName.Width + 4
                        .Width = PanelReportName.Width - (tboxReportName.Width + 12)
                        ' Checked is set False, True, then False, so it changes value twice and
                        ' ends unchecked.
                        .Checked = False
                        .Visible = True
                        .Checked = True
                        .Checked = False
                        ToolTip1.SetToolTip(CBExportReport, " Click this box to check it. " & smFeed & " If checked, Description and monetary columns " & smFeed & " will also be exported in spreadsheet format. ")
                    End With

                    With LbExportReport
                        .Left = CBExportReport.Left + 16
                        .Visible = True
                        .BringToFront()
                        ToolTip1.SetToolTip(LbExportReport, " Click Help(?) for more information about exporting a report. " & smFeed & " Click the white box to export or not export this report. ")
                    End With

                End If
        End Select

        BtnF7.ContextMenu = ContextMenu1

        ToolTip1.SetToolTip(lblReportFormat, " To proceed, click an above display option. " & smFeed & " If CRT is chosen, output can also be sent to a printer. ")



        psubInitialize()

        psubHelpdouse()

        If bEOM Then psubOpenNotes()


        'initialize() sets allow changes  = false
        'the following must follow initialize
        BtnF7.Visible = False

        ' These tooltips are set after psubInitialize and psubHelpdouse have run.
        ToolTip1.SetToolTip(LabelEsc, " Close Report Options screen ")
        ToolTip1.SetToolTip(LabelF1, " Displays information for the date field being edited.")

        ToolTip1.SetToolTip(lboxFields, " Click a field for how to enter filters." & smFeed & " Filters allow you to limit which records will comprise a report. ")

        ToolTip1.SetToolTip(DP1, " Click dropdown button to select/insert a date. ")
        ToolTip1.SetToolTip(lblDP1, ToolTip1.GetToolTip(DP1).ToString)

        ToolTip1.SetToolTip(LabelSendToPrinter, " Send the report to the printer or view on screen with option to print. " & smFeed & " If you always send reports to the default printer, " & smFeed & " set Print Preferences to automatically use that printer instead of asking each time. ")
        ToolTip1.SetToolTip(LabelPrintPrefs, " Opens the Print Preferences screen, allowing you to choose font size, portrait/landscape and other default print settings. ")


        Dim sTip As String

        ' The filter help tooltips are attached only outside end-of-month mode (bEOM).
        If Not bEOM Then
            sTip = " Click Help(?) at the top of this column for information about Only Include Date and Field Filters. "
            ToolTip1.SetToolTip(lblAcq, sTip)
            ToolTip1.SetToolTip(lblAcqFrom, sTip)
            ToolTip1.SetToolTip(lblAcqThru, sTip)
            ToolTip1.SetToolTip(lblReview, sTip)
            ToolTip1.SetToolTip(lblAltBegin, sTip)
            ToolTip1.SetToolTip(lblTakePrior, sTip)
            ToolTip1.SetToolTip(lblDisposed, sTip)

            sTip = " Click Help(?) for information about Only Include Date and Field Filters. "
            ToolTip1.SetToolTip(LblLimit, sTip)
            ToolTip1.SetToolTip(lblFields, sTip)
            sTip = " Click Help(?) at the top of the field listing for information about Only Include Date and Field Filters. "
            ToolTip1.SetToolTip(lblNoSearch, sTip)

            ToolTip1.SetToolTip(lblValues, sTip)

        End If
        sTip = " Click Help(?) for more information about History files. "
        ToolTip1.SetToolTip(lblHistory, sTip)

        sTip = " If unsure which to use, click Help(?) for more information. "
        ToolTip1.SetToolTip(RB1, sTip)
        ToolTip1.SetToolTip(RB2, sTip)

        Dim sbuttonHelp As String
        sbuttonHelp = " For rapid change, click once, then hold down the Enter key. "
        ToolTip1.SetToolTip(btnCalcFromPrior, sbuttonHelp)
        ToolTip1.SetToolTip(btnCalcFromNext, sbuttonHelp)
        ToolTip1.SetToolTip(btnCalcThruPrior, sbuttonHelp)
        ToolTip1.SetToolTip(btnCalcThruNext, sbuttonHelp)

        ' The months tooltip builds its text from modAmoType and saFName(24), so it follows
        ' whatever those hold at load time.
        ToolTip1.SetToolTip(lblMonths, " Click to increase the number of months to calculate " & modAmoType & ". " & smFeed & " For example, if 12, " & saFName(24) & " will represent an entire year. " & smFeed & " If 3, " & saFName(24) & " will be for a quarter. ")

        sbuttonHelp = " Click Help(?) for more information regarding these dates. " & smFeed & " Click Prior or Next to change. "
        ToolTip1.SetToolTip(lblCalcDate1, sbuttonHelp)
        ToolTip1.SetToolTip(lblCalcDate2, sbuttonHelp)
        ToolTip1.SetToolTip(lblCalcFrom, sbuttonHelp)
        ToolTip1.SetToolTip(lblCaclThru, sbuttonHelp)
        ToolTip1.SetToolTip(lblCalc, sbuttonHelp)


        psubMyMainMenu()

        ' The Notes menu is disabled whenever CBNotes is hidden after initialization.
        If Not CBNotes.Visible Then NotesMenu.Enabled = False

        DP1.BringToFront()
        lblDP1.BringToFront()

        Me.Cursor = Cursors.Default

        ' A failure to maximize is ignored so the rest of Load still runs.
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
        End Try


        'initialize calc dates
        psubleaveBoxes()

        ' Switching the caption to "Screen Help" makes F1 open the quick-help screens until
        ' something sets it back to "Date Help".
        LabelF1.Text = modLabelSetText(LabelF1, "Screen Help  F1")
        LabelF1.Visible = True

        ' qsubMoveCursor runs only after every control in alMoveCursorArray has its final caption
        ' and position.
        qsubMoveCursor(alMoveCursorArray)

        PanelCalc.Focus()
    End Sub

    Private Sub MasterPPQ_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' CStr of a Keys value gives its number, so the cases compare numeric strings. 27 is Esc,
        ' 112 to 120 are F1 to F9, 13 is Enter, 40 is Down and 38 is Up. Keys with empty cases are
        ' accepted and do nothing.
        smKeyDown = CStr(e.KeyCode)
        Select Case smKeyDown
            Case "27"
                psubClose()
            Case "112"
                btnF1_Click(btnF1, EventArgs.Empty)
            Case "113"
            Case "114"
            Case "115"
                ' For reports 97 and 99 only, F4 sends a synthetic left-button MouseUp at point
                ' (0,0) to LabelCRTRecords. Other reports ignore F4.
                Select Case imReportNumber
                    Case 97
                        Dim w2 As New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)
                        LabelCRTRecords_MouseUp(sender, w2)
                    Case 99
                        Dim w2 As New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)
                        LabelCRTRecords_MouseUp(sender, w2)
                End Select
            Case "116"
            Case "117"
            Case "118"
                psubF7()
            Case "119"
            Case "120"
            ' Enter and Down move to the next date box, and Up to the previous one, only while a
            ' box is being edited. When the date picker has focus, these keys do nothing here.
            Case "13", "40"
                If ActiveControl Is DP1 Then
                ElseIf bUpdatingTBoxValues Then
                    psubNextBox()
                End If
            Case "38"
                If ActiveControl Is DP1 Then
                ElseIf bUpdatingTBoxValues Then
                    psubPriorBox()
                End If
        End Select


    End Sub


    Private Sub btnF1_Click(sender As Object, e As System.EventArgs)

        ' A LabelF1 caption without "DATE" picks a quick-help topic. "R04" is used when smAPPU
        ' starts with "U", otherwise "R01" outside end-of-month mode and "S01" inside it. A
        ' caption with "DATE" gives date help through psubF1.
        If InStr(UCase(LabelF1.Text), "DATE") < 1 Then
            If smAPPU.Substring(0, 1) = "U" Then
                qsubQuickHelp("R04")
            ElseIf Not bEOM Then
                qsubQuickHelp("R01")
            Else
                qsubQuickHelp("S01")
            End If
        Else
            psubF1()
        End If
    End Sub

    ''' <summary>
    ''' The four button handlers set the pair of flags that psubF4 reads: detail and printer, totals
    ''' and printer, detail and screen, or totals and screen.
    ''' </summary>
    Private Sub btnF0_Click(sender As Object, e As System.EventArgs)
        bmReportDetail = True
        bmReportPrinter = True
        psubF4()
    End Sub

    Private Sub btnF2_Click(sender As Object, e As System.EventArgs)
        bmReportDetail = False
        bmReportPrinter = True
        psubF4()
    End Sub

    Private Sub btnF3_Click(sender As Object, e As System.EventArgs)
        bmReportDetail = True
        bmReportPrinter = False
        psubF4()
    End Sub

    Private Sub btnF4_Click(sender As Object, e As System.EventArgs)
        bmReportDetail = False
        bmReportPrinter = False
        psubF4()
    End Sub
    Private Sub btnEscape_Click(sender As Object, e As System.EventArgs)
        psubClose()
    End Sub

    Private Sub lboxFields_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles lboxFields.SelectedIndexChanged
        ' A change made while bLetMeThrough is set only clears the list state, leaving iLboxNumber
        ' at -1. Picking the same field again, above index 0, just puts focus back in the values
        ' box.
        If bLetMeThrough Then
            bIJustDisplayedFieldValue = False
            iLboxNumber = -1
            Return
        ElseIf iLboxNumber > 0 And iLboxNumber = lboxFields.SelectedIndex Then
            tboxValues.Focus()
            Return
        End If
        psubLeaveFields()
        iLboxNumber = lboxFields.SelectedIndex()
        bUpdatingFieldValues = False

        'getting field number from string


        If iLboxNumber > 0 And iLboxNumber < lboxFields.Items.Count Then
            Dim y As String
            y = lboxFields.Items.Item(iLboxNumber)
            iFieldNumberValue = CInt(y.Substring(0, 2))

            tboxValues.Text = saFValues(iFieldNumberValue)
            PanelValues.Visible = True
            tboxValues.Enabled = True
            bUpdatingFieldValues = True
            psubEnterBox(tboxValues)
            tboxValues.SelectionLength = 0
            tboxValues.SelectionStart = Len(tboxValues.Text)
            tboxValues.Focus()

            Dim iFieldID As Integer

            ' Field numbers are offset by 100 to choose the copy source. With additional
            ' reporting, fields 9, 10, 11, 13, 14, 15 and 17 drop back to their own number and
            ' offer copying from Description or Master File records. For example, field 9 maps to
            ' 9 with additional reporting and to 109 without it, and 109 offers Master File
            ' copying only. IDs 103, 112, 118, 121 and 123 leave BtnF7 as it was.
            iFieldID = iFieldNumberValue + 100

            If bmAdditionalReporting Then
                Select Case iFieldNumberValue
                    Case 9, 10, 11, 13, 14, 15, 17
                        iFieldID -= 100
                End Select
            End If


            Select Case iFieldID
                    'descriptions
                Case 12, 16, 103, 112, 118, 121, 123
                    'master file number criterion only
                Case 9, 10, 11, 13, 14, 15, 17
                    BtnF7.Visible = True
                    BtnF7.BringToFront()
                    MainMenu1.MenuItems(iw(1, 0)).MenuItems(iw(1, 1)).Enabled = True
                    ToolTip1.SetToolTip(BtnF7, " Copy a value from Description File or Master File records. ")

                Case 101, 102, 104, 105, 106, 107, 108, 109, 110, 111, 113, 114, 115, 116, 117, 119, 120, 122, 124, 125, 126, 127, 128, 129, 130
                    BtnF7.Visible = True
                    BtnF7.BringToFront()
                    MainMenu1.MenuItems(iw(1, 0)).MenuItems(iw(1, 1)).Enabled = True
                    ToolTip1.SetToolTip(BtnF7, " Copy a value from Master File records. ")

            End Select
        Else
            ' Selecting index 0 sets bUpdatingFieldValues so psubHelpdouse runs below. A cleared
            ' selection (-1) leaves it False, so no help is shown.
            bIJustDisplayedFieldValue = False
            If iLboxNumber = 0 Then bUpdatingFieldValues = True
            iLboxNumber = 0
            iFieldNumberValue = 0
        End If


        If bUpdatingFieldValues Then
            If iLboxNumber > 0 Then
                psubF1()
            Else
                psubHelpdouse()
            End If

        End If
    End Sub

    Private Sub tboxCalcFrom_Enter(sender As Object, e As System.EventArgs) Handles tboxCalcFrom.Enter, tboxCalcThru.Enter, tboxAcqThru.Enter, tboxAcqFrom.Enter, tboxReviewThru.Enter, tboxReviewFrom.Enter, tboxAltBeginThru.Enter, tboxAltBeginFrom.Enter, tboxTakePriorFrom.Enter, tboxReportName.Enter, tboxDisposedThru.Enter, tboxDisposedFrom.Enter, tboxTakePriorThru.Enter, TBox58Begin.Enter, TBox58End.Enter
        ' This Enter handler is shared by every date, name and 58 box on the screen.
        If bLetMeThrough Then Return
        If bLeaveBoxesAlone Then Return

        ' Leaving field-filter editing first keeps the two editing modes from both being active.
        If bUpdatingFieldValues Then
            bIJustDisplayedFieldValue = False
            psubLeaveFields()
        End If
        ' Clearing the list selection under bLetMeThrough makes SelectedIndexChanged only reset
        ' its state instead of opening a field.
        bLetMeThrough = True
        lboxFields.SelectedIndex = -1
        bLetMeThrough = False

        'is it in the array?
        Try
            Dim myTempTBox As New TextBox
            myTempTBox = ActiveControl
            ' IndexOf returns -1 when the active control is not in balBoxes. psubleaveBoxes runs
            ' only when moving to a different box, and its errors are ignored. If the active
            ' control is not a TextBox, the assignment throws and the empty Catch skips the whole
            ' entry.
            Dim iTBoxNumber As Integer = balBoxes.IndexOf(myTempTBox)
            If iTBoxNumber <> iTbox Then
                Try
                    psubleaveBoxes()
                Catch
                End Try
            End If
            iTbox = iTBoxNumber
            bUpdatingTBoxValues = True
            bTempHelpBox = myTempTBox
            psubEnter(iTbox)
            ' A non-empty box has its entire text selected, so typing replaces the old value.
            If myTempTBox.Text = "" Then Exit Try
            myTempTBox.SelectionStart = 0
            myTempTBox.SelectionLength = Len(myTempTBox.Text)
        Catch
            ' do nothing
        End Try


    End Sub

    Private Sub BtnF7_Click(sender As Object, e As System.EventArgs) Handles BtnF7.Click
        psubF7()
    End Sub

    Private Sub lboxFields_Enter(sender As Object, e As System.EventArgs) Handles lboxFields.Enter
        ' psubleaveBoxes runs on entering the list only when no field filter is being edited.
        If bUpdatingFieldValues Then
        Else
            psubleaveBoxes()
        End If
    End Sub

    Private Sub FormReportGL_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Closing resets these shared report flags and IDs to their defaults. This includes bEOM,
        ' which Load reads.
        bmReverseJournal = False
        bEOM = False
        imRVWidthReportNumber = 0
        bmOkayToEditAReportRecord = False
        imOkayToEditIDColumn = 0
        bmEditingAReportRecord = False

        smEditingAReportID = ""

        bmOkayToEditARecordWasFromHistory = False

        bmIamRerunningaReport = False
        smIamRerunningIDNumber = ""
    End Sub

    ''' <summary>
    ''' This handler covers clicks on the form itself as well as lblError. Only while a box is being
    ''' edited, qlblRTB is visible and bIHaveShownReportsInfo is off does it reshow help and restore
    ''' the "Date Help" caption.
    ''' </summary>
    Private Sub lblError_Click(sender As System.Object, e As System.EventArgs) Handles Me.Click, lblError.Click
        If bUpdatingTBoxValues Then
            If qlblRTB.Visible Then
                If bIHaveShownReportsInfo Then Return
                psubHelpdouse()
                LabelF1.Text = modLabelSetText(LabelF1, "Date Help  F1")
                LabelF1.Visible = True
            End If
        End If
    End Sub

    Private Sub lblDisposedThru_DoubleClick(sender As Object, e As EventArgs)
        qsubQuickHelp("REPORT01")
    End Sub

    ''' <summary>
    ''' Typing in or clicking the Calc From box resets its background to PanelFields' color.
    ''' </summary>
    Private Sub tboxCalcFrom_TextChanged(sender As Object, e As EventArgs) Handles tboxCalcFrom.TextChanged
        tboxCalcFrom.BackColor = PanelFields.BackColor
    End Sub

    Private Sub tboxCalcFrom_MouseDown(sender As Object, e As MouseEventArgs) Handles tboxCalcFrom.MouseDown
        tboxCalcFrom.BackColor = PanelFields.BackColor
    End Sub
End Class
