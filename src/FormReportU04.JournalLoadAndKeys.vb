' Builds the fixed-width journal voucher lines and saves the queued upload lines, then runs the
' report options screen: layout on load, key and button dispatch, and focus tracking. The
' form-wide `salPage` list is reused twice. During `Load` it briefly holds every control for
' `qsubSetControls`, and later it collects upload lines that `psubSaveUpLoadFile` writes out and
' then clears. Keys, buttons and label clicks set the detail/printer flags or call the shared
' `psubF1`, `psubF4`, `psubF7` and `psubClose` routines. The field list and the date/name text
' boxes take focus from each other. `bLetMeThrough`, `bUpdatingFieldValues` and
' `bUpdatingTBoxValues` record which side is active and stop the two handlers from undoing each
' other.
Imports System.Data.SqlClient
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports System.IO

Partial Public Class FormReportU04
    Inherits MasterForm

    ''' <summary>
    ''' Pads the transaction to 5 characters, the account to 20 and the description to 35, then
    ''' joins all fields with `LB` after alignment tokens such as "L9" and "R18". When `iFormat` is
    ''' "$", `sDebit` is a selector rather than an amount. In sections 4 and 5, "D" or "C" places
    ''' `daTotals(iSection, 5)` in that column and adds it to `daWorker(2)` or `daWorker(3)`. If the
    ''' selector is neither "D" nor "C", both strings are kept exactly as passed.
    ''' </summary>
    Private Function pfunJVCommonFormat(ByVal iFormat As String, ByVal sTx As String, ByVal sGLAccount As String,
                                  ByVal sGLName As String, ByVal sDescription As String, ByVal sDebit As String,
                                  ByVal sCredit As String) As String
        'format record lines
        sTx = modFormatLeft(sTx, 5)
        sGLAccount = modFormatLeft(sGLAccount, 20)
        ' A name longer than 31 characters is cut to its first 31, so a 40-character name loses
        ' its last 9. Shorter names go through `modFormatLeft` to fill the column.
        If Len(sGLName) > 31 Then
            sGLName = sGLName.Substring(0, 31)
        Else
            sGLName = modFormatLeft(sGLName, 31)
        End If
        sDescription = modFormatLeft(sDescription, 35)
        ' Any format other than "$" treats the debit and credit strings as ready-made values and
        ' only right-aligns them in 14 characters.
        If iFormat <> "$" Then
            sDebit = modFormatRight(sDebit, 14)
            sCredit = modFormatRight(sCredit, 14)
        Else
            If iSection = 4 Or iSection = 5 Then
                If sDebit = "D" Then
                    sDebit = modFieldRight(daTotals(iSection, 5), 14)
                    sCredit = modFormatRight(" ", 14)
                    ' Each section 4/5 line adds its amount to a running sum, so those lines must
                    ' be formatted before the line that prints the sums.
                    daWorker(2) += daTotals(iSection, 5)
                ElseIf sDebit = "C" Then
                    sCredit = modFieldRight(daTotals(iSection, 5), 14)
                    sDebit = modFormatRight(" ", 14)
                    daWorker(3) += daTotals(iSection, 5)
                End If
            Else
                ' Outside sections 4 and 5, the line shows the debit and credit sums built up by
                ' earlier section 4/5 calls, whatever strings were passed in.
                sDebit = modFieldRight(daWorker(2), 14)
                sCredit = modFieldRight(daWorker(3), 14)
            End If
        End If
        Dim sName As String
        ' When the padded account is shorter than 26 characters, account and name are written as
        ' separate 25- and 30-wide columns. Otherwise they are joined into a single 55-wide
        ' column.
        If Len(sGLAccount) < 26 Then
            pfunJVCommonFormat = "L9" & LB & sTx & " " & LB & "L25" & LB & sGLAccount & " " & LB & "L30" & LB & sGLName &
                                 " " & LB & "L30" & LB & sDescription & " " & LB & "R18" & LB & sDebit & LB & "R18" & LB &
                                 sCredit
            Exit Function
        End If
        sName = sGLAccount & " " & sGLName
        pfunJVCommonFormat = "L9" & LB & sTx & " " & LB & "L55" & LB & sName & " " & LB & "L30" & LB & sDescription & " " &
                             LB & "R18" & LB & sDebit & LB & "R18" & LB & sCredit
    End Function
    ''' <summary>
    ''' Writes `salPage` to the path in `samCompanies(0, 17)` and then starts a fresh list.
    ''' `bmWasAnUploadFileCreated` is true only when two or more lines were queued.
    ''' </summary>
    Private Sub psubSaveUpLoadFile()
        bmWasAnUploadFileCreated = False
        ModInvokeChangeProgressBarText(FPBarForm, FPBarForm.GboxProgression, "Saving Upload file")
        ' An empty list gets one empty line so the save still has content. That single line leaves
        ' `bmWasAnUploadFileCreated` false.
        If salPage.Count = 0 Then
            salPage = New ArrayList
            salPage.Add("")
        End If
        imError = 0
        If salPage.Count >= 2 Then
            bmWasAnUploadFileCreated = True
        End If
        modDatasubSaveAnyFile(samCompanies(0, 17), "Upload file", salPage, False)
        ' The next report starts with an empty list instead of adding to lines that were already
        ' saved.
        salPage = New ArrayList
    End Sub


    Private Sub FormReportU04_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        MyBase.Load
        qsubSetFormSizes(Me)
        With PanelScreens
            .Left = 1
            .Top = 0
            .Height = 35
        End With
        ModColor.psubModColorBlueFade(Me, Me.PanelScreens)
        ' `salPage` is borrowed here to gather the controls of the form and all its panels for
        ' `qsubSetControls`. It is replaced with an empty list straight after, so upload lines
        ' never start with controls in them.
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
        bmShowReportViewDemoNoteAboutAdditionalReporting = True

        ' The Take Prior and Disposed panels are lined up with the Acquisition panel's left edge
        ' at fixed tops and brought to the front so they sit above overlapping panels.
        With PanelTakePrior
            .Left = PanelAcq.Left
            .Top = 363
            .BringToFront()
        End With

        With PanelDisposed
            .Left = PanelAcq.Left
            .Top = 425
            .BringToFront()
        End With
        ' These fixed heights for `PanelFields` and `PanelValues` are set again further down from
        ' the form height.
        PanelFields.Height = 396
        lblNoSearch.Top = 361
        lboxFields.Height = 342
        PanelValues.Height = 395
        tboxValuesDisplay.Height = 200
        Call ModLabel.modLabelInit(LabelF1, 0, True, Trim(LabelF1.Text), "", True)
        Call ModLabel.modLabelInit(LabelEsc, 0, True, Trim(LabelEsc.Text), "", True)
        Call ModLabel.modLabelInit(LabelPrintPrefs, 0, True, Trim(LabelPrintPrefs.Text), "", True)
        Call ModLabel.modLabelInit(LabelPrintRecords, 0, True, Trim(LabelPrintRecords.Text), "", True)
        Call ModLabel.modLabelInit(LabelPrintTotals, 0, True, Trim(LabelPrintTotals.Text), "", True)
        Call ModLabel.modLabelInit(LabelCRTRecords, 0, True, Trim(LabelCRTRecords.Text), "", True)
        Call ModLabel.modLabelInit(LabelCRTTotals, 0, True, Trim(LabelCRTTotals.Text), "", True)
        Call ModLabel.modLabelInit(LabelExportGo, 0, True, Trim(LabelExportGo.Text), "", True)
        Call ModLabel.modLabelInit(LabelFutureGo, 0, True, Trim(LabelFutureGo.Text), "", True)
        ' The order of this list is the order `qsubMoveCursor` receives at the end of `Load`.
        alMoveCursorArray = New ArrayList()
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
        End With


        lboxFields.BackColor = Me.PanelFields.BackColor
        With tboxInvisible
            .BackColor = Me.BackColor
            .ForeColor = Me.ForeColor
            .SendToBack()
            .Top = PanelCalc.Top
            .Left = PanelCalc.Left
        End With
        ' Report 97 keeps `PanelFuture`'s height free at the bottom. With `iMyFormHeight` 700,
        ' `PanelFields.Top` 40 and a future panel of 100, the fields panel becomes 700 + 1 − 140 =
        ' 561 high.
        Dim iFuture As Integer = 0
        If imReportNumber = 97 Then
            iFuture = PanelFuture.Height
        End If
        With Me.lboxFields
            PanelFields.Height = iMyFormHeight + 1 - (PanelFields.Top + iFuture)
        End With
        With Me.PanelValues
            PanelValues.Height = iMyFormHeight - (PanelValues.Top + iFuture)
        End With
        With Me.PanelDisposed
            PanelDisposed.Height = iMyFormHeight - PanelDisposed.Top
        End With
        ' The date picker and its label share handlers that are attached here at run time rather
        ' than through `Handles` clauses.
        AddHandler lblDP1.Click, AddressOf Classlbldp1_Click
        AddHandler DP1.DropDown, AddressOf Classdp1_DropDown
        AddHandler DP1.CloseUp, AddressOf Classdp1_CloseUp
        AddHandler DP1.Enter, AddressOf Classdp1_Click
        Me.Text = Me.Text & " for " & samCompanies(imCompanyNumber, 4)
        With LabelF1
            .Text = ModLabel.modLabelSetText(LabelF1, "Date Help  F1")
            .Visible = True
        End With
        With btnQTips
            .Visible = True
            .Left = Me.PanelCalc.Left + Me.PanelCalc.Width - Me.btnQTips.Width
            .Text = "Print Preferences"
        End With
        qToolTip1.SetToolTip(btnQTips, " Click to set printer default options ")
        With btnEscape
            .Width = 80
            .Left = Me.PanelFields.Left
            .Visible = True
        End With

        ' Characters 1 to 4 of `smPrintOptions` turn the Print Records, Print Totals, CRT Records
        ' and CRT Totals labels on or off; character 0 is not read here. A value shorter than 5
        ' becomes " 0001", which shows only CRT Totals. Reports 97 and 99 are always set to "
        ' 0010", which shows only CRT Records.
        If Len(smPrintOptions) < 5 Then
            smPrintOptions = " 0001"
        End If
        Select Case imReportNumber
            Case 97
                smPrintOptions = " 0010"
            Case 99
                smPrintOptions = " 0010"
        End Select

        If smPrintOptions.Substring(1, 1) = "1" Then
            LabelPrintRecords.Visible = True
            ToolTip1.SetToolTip(Me.LabelPrintRecords, " Direct output to the printer." & smFeed & _
                                       " Output consists of record field values and Totals. ")
        Else
            LabelPrintRecords.Visible = False
        End If
        If smPrintOptions.Substring(2, 1) = "1" Then
            LabelPrintTotals.Visible = True
            ToolTip1.SetToolTip(Me.LabelPrintTotals, " Direct output to the printer. " & smFeed & _
                                       " Output consists of Totals Only. ")
        Else
            LabelPrintTotals.Visible = False
        End If
        If smPrintOptions.Substring(3, 1) = "1" Then
            LabelCRTRecords.Visible = True
            ToolTip1.SetToolTip(Me.LabelCRTRecords, " Display output on the screen with option to print. " & smFeed & _
                                       " Output consists of record field values and Totals. ")
        Else
            LabelCRTRecords.Visible = False
        End If
        If smPrintOptions.Substring(4, 1) = "1" Then
            LabelCRTTotals.Visible = True
            ToolTip1.SetToolTip(Me.LabelCRTTotals, " Display output on the screen with option to print. " & smFeed & _
                                       " Output consists of Totals Only. ")
        Else
            LabelCRTTotals.Visible = False
        End If
        tboxReportName.Width = PanelReportName.Width - 8
Test:
        ' Reports 1, 2, 4, 97 and 99 skip the export checkbox, so the report name box keeps the
        ' width of its panel minus 8.
        If imReportNumber = 1 Or imReportNumber = 2 Or imReportNumber = 4 Or _
            imReportNumber = 97 Or imReportNumber = 99 Then
            GoTo dUseWholeWidth
        End If
        ' The export checkbox appears only with additional reporting and without report view. The
        ' name box shrinks to 450, the box starts 4 pixels to its right, and it takes the panel
        ' width minus 462.
        If bmAdditionalReporting = True And bmUseReportView = False Then
            With CBExportReport
                tboxReportName.Width = 450
                .Left = tboxReportName.Left + tboxReportName.Width + 4
                .Width = Me.PanelReportName.Width - (tboxReportName.Width + 12)
                ' The checkbox is switched off, on and off again, so it always ends unchecked.
                .Checked = False
                .Visible = True
                .Checked = True
                .Checked = False
                ToolTip1.SetToolTip(CBExportReport, " Click this box to check it. " & smFeed & _
                                          " If checked, Description and monetary columns " & smFeed & _
                                           " will also be exported in spreadsheet format. ")
            End With
            With LbExportReport
                .Left = CBExportReport.Left + 16
                .Visible = True
                .BringToFront()
                ToolTip1.SetToolTip(Me.LbExportReport, _
                                           " Click Help(?) for more information about exporting a report. " & _
                                           smFeed & " Click the white box to export or not export this report. ")
            End With
        End If
dUseWholeWidth:
        BtnF7.ContextMenu = ContextMenu1  'allow right click to bring up copy from description menu
        ToolTip1.SetToolTip(lblReportFormat, " To proceed, click an above display option. " & smFeed & _
            " If CRT is chosen, output can also be sent to a printer. ")
        ' Notes are opened only for `bEOM` and are saved again in the `Closing` handler.
        psubInitialize()
        psubHelpdouse()
        If bEOM Then
            psubOpenNotes()
        End If
        BtnF7.Visible = False
        ToolTip1.SetToolTip(Me.LabelEsc, " Close Report Options screen ")
        ToolTip1.SetToolTip(Me.LabelF1, " Displays information for the date field being edited.")
        ToolTip1.SetToolTip(Me.lboxFields, " Click a field for how to enter filters." & smFeed & _
            " Filters allow you to limit which records will comprise a report. ")
        ToolTip1.SetToolTip(Me.DP1, " Click dropdown button to select/insert a date. ")
        ToolTip1.SetToolTip(Me.lblDP1, ToolTip1.GetToolTip(Me.DP1).ToString)
        ToolTip1.SetToolTip(Me.LabelSendToPrinter, _
                                " Send the report to the printer or view it one the screen with option to print. " & _
                                smFeed & " If you always send reports to the default printer, " & smFeed & _
                                " set Print Preferences to automatically use that printer instead of asking each time. ")
        ToolTip1.SetToolTip(Me.LabelPrintPrefs, _
                                " Opens the Print Preferences screen, allowing you to choose font size, " & _
                                "portrait/landscape and other default print settings. ")
        ' The filter help tooltips are set only when `bEOM` is false.
        If bEOM = False Then
            Dim sHelp As String = " Click Help(?) at the top of this column for information about Only " & _
                  "Include Date and Field Filters. "
            ToolTip1.SetToolTip(Me.lblAcq, sHelp)
            ToolTip1.SetToolTip(Me.lblAcqFrom, sHelp)
            ToolTip1.SetToolTip(Me.lblAcqThru, sHelp)
            ToolTip1.SetToolTip(Me.lblReview, sHelp)
            ToolTip1.SetToolTip(Me.lblReviewFrom, sHelp)
            ToolTip1.SetToolTip(Me.lblReviewThru, sHelp)
            ToolTip1.SetToolTip(Me.lblAltBegin, sHelp)
            ToolTip1.SetToolTip(Me.lblAltBeginFrom, sHelp)
            ToolTip1.SetToolTip(Me.lblAltBeginThru, sHelp)
            ToolTip1.SetToolTip(Me.lblTakePrior, sHelp)
            ToolTip1.SetToolTip(Me.lblTakePriorFrom, sHelp)
            ToolTip1.SetToolTip(Me.lblTakePriorThru, sHelp)
            ToolTip1.SetToolTip(Me.lblDisposed, sHelp)
            ToolTip1.SetToolTip(Me.lblDisposedFrom, sHelp)
            ToolTip1.SetToolTip(Me.lblDisposedThru, sHelp)

            sHelp = " Click Help(?) for information about Only Include Date and " & _
              "Field Filters. "
            ToolTip1.SetToolTip(Me.LblLimit, sHelp)
            ToolTip1.SetToolTip(Me.lblFields, sHelp)

            sHelp = " Click Help(?) at the top of the field listing for information about Only Include Date and " & _
                "Field Filters. "
            ToolTip1.SetToolTip(Me.lblNoSearch, sHelp)
            ToolTip1.SetToolTip(Me.lblValues, sHelp)
        End If 'bEOM

        Dim sHelp50 As String = " Click Help(?) for more information about History files. "
        ToolTip1.SetToolTip(lblHistory, sHelp50)

        sHelp50 = " If unsure which to use, click Help(?) for more information. "
        ToolTip1.SetToolTip(RB1, sHelp50)
        ToolTip1.SetToolTip(RB2, sHelp50)

        Dim sHelp25 As String = " For rapid change, click once, then hold down the Enter key. "
        ToolTip1.SetToolTip(Me.btnCalcFromPrior, sHelp25)
        ToolTip1.SetToolTip(Me.btnCalcFromNext, sHelp25)
        ToolTip1.SetToolTip(Me.btnCalcThruPrior, sHelp25)
        ToolTip1.SetToolTip(Me.btnCalcThruNext, sHelp25)
        ' `modAmoType` is placed into the text so the tooltip names the kind of amount being
        ' calculated.
        ToolTip1.SetToolTip(Me.lblMonths, " Click to increase the number of months to calculate " & _
            modAmoType & ". " & smFeed & " For example, if 12, ThisPeriod will represent an entire year. " & _
            smFeed & " If 3, ThisPeriod will be for a quarter. ")

        sHelp25 = " Click Help(?) for more information regarding calculation dates. " & smFeed & _
            " Click Prior or Next to change. "
        ToolTip1.SetToolTip(Me.lblCalcDate1, sHelp25)
        ToolTip1.SetToolTip(Me.lblCalcDate2, sHelp25)
        ToolTip1.SetToolTip(Me.lblCalcFrom, sHelp25)
        ToolTip1.SetToolTip(Me.lblCaclThru, sHelp25)
        ToolTip1.SetToolTip(Me.lblCalc, sHelp25)

        psubMyMainMenu()


        DP1.BringToFront()
        lblDP1.BringToFront()
        Me.Cursor = System.Windows.Forms.Cursors.Default


        ' A failure to maximize is ignored and the form keeps its current size.
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception

        End Try
        ' The F1 label ends as "Screen Help", which sends `btnF1_Click` to general help until a
        ' date box changes the label back.
        psubleaveBoxes()
        LabelF1.Text = ModLabel.modLabelSetText(LabelF1, "Screen Help  F1")
        LabelF1.Visible = True
        qsubMoveCursor(alMoveCursorArray)
        PanelCalc.Focus()

    End Sub

    ''' <summary>
    ''' Compares the key code with numeric `Keys` values: 27 Escape closes, 112 F1 shows help, and
    ''' 115 F4 runs CRT Records for reports 97 and 99 only. 118 F7 opens the copy source, 13/40
    ''' (Enter/Down) move to the next box, and 38 (Up) moves to the previous one. The empty cases
    ''' ignore those keys.
    ''' </summary>
    Private Sub MasterPPQ_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        smKeyDown = e.KeyCode
        Select Case smKeyDown
            Case "27"
                psubClose()
            Case "112"
                Dim ee = New EventArgs
                btnF1_Click(btnF1, EventArgs.Empty) 'F1
            Case "113"
            Case "114"
            Case "115"
                ' F4 fakes a single left-button release on the CRT Records label, so the keyboard
                ' takes the same path as a mouse click.
                Select Case imReportNumber
                    Case 97
                        Dim ee = New MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 1, 0, 0, 0)
                        LabelCRTRecords_MouseUp(sender, ee)
                    Case 99
                        Dim ee = New MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 1, 0, 0, 0)
                        LabelCRTRecords_MouseUp(sender, ee)
                End Select
            Case "116"
            Case "117"
            Case "118"
                psubF7()
            Case "119"
            Case "120"
            ' Moving between boxes is skipped while the date picker has focus and happens only
            ' while a date/name text box is being edited.
            Case "13", "40" 'enter, down
                If Me.ActiveControl IsNot DP1 Then
                    If bUpdatingTBoxValues Then psubNextBox()
                End If
            Case "38"  'up
                If Me.ActiveControl IsNot DP1 Then
                    If bUpdatingTBoxValues Then psubPriorBox()
                End If
        End Select
    End Sub

    Private Sub btnF1_Click(sender As Object, e As System.EventArgs)
        ' Help depends on the F1 label text. If the text does not contain "DATE" in any case,
        ' quick help is chosen: "R04" when `smAPPU` starts with "U", else "R01" when not `bEOM`,
        ' else "S01". Otherwise `psubF1` gives help for the date field.
        If InStr(UCase(LabelF1.Text), "DATE") < 1 Then
            If smAPPU.Substring(0, 1) = "U" Then

                qsubQuickHelp("R04")
                GoTo exit_sub
            End If
            If Not bEOM Then
                qsubQuickHelp("R01")
                GoTo exit_sub
            End If
            qsubQuickHelp("S01")
            GoTo exit_sub
        End If
        psubF1()
exit_sub:
    End Sub

    ''' <summary>
    ''' All four buttons set the same two flags and call `psubF4`. F0 means detail to printer, F2
    ''' totals to printer, F3 detail to screen and F4 totals to screen.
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


    'To get out of form
    Private Sub btnEscape_Click(sender As Object, e As System.EventArgs)
        psubClose()
    End Sub

    'move down the fields list box
    Private Sub lboxFields_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles lboxFields.SelectedIndexChanged
        ' `tboxCalcFrom_Enter` sets `bLetMeThrough` while it clears the selection, so this handler
        ' then only resets its state instead of opening a field.
        If bLetMeThrough Then 'only time true in program  is at end of calculations
            bIJustDisplayedFieldValue = False
            iLboxNumber = -1
            GoTo exit_sub
        End If
        ' Picking the field that is already open just puts focus back in the values box.
        If iLboxNumber > 0 And iLboxNumber = lboxFields.SelectedIndex Then
            tboxValues.Focus()
            GoTo exit_sub
        End If
        ' The previously open field is closed before `iLboxNumber` is changed to the new index.
        psubLeaveFields()
        iLboxNumber = lboxFields.SelectedIndex
        bUpdatingFieldValues = False
        If iLboxNumber > 0 And iLboxNumber < lboxFields.Items.Count Then
            Dim ss As String = lboxFields.Items(iLboxNumber) 'count up to entry to get field
            ' The first two characters of the item are the field number. An item starting "09"
            ' selects field 9 and loads `saFValues(9)` into the values box.
            iFieldNumberValue = ss.Substring(0, 2)
            tboxValues.Text = saFValues(iFieldNumberValue)
            PanelValues.Visible = True
            tboxValues.Enabled = True

            bUpdatingFieldValues = True
            psubEnterBox(tboxValues)
            tboxValues.SelectionLength = 0
            tboxValues.SelectionStart = Len(tboxValues.Text)
            tboxValues.Focus()
            ' A field's copy code is its number plus 100, which offers copying from Master File
            ' records. With additional reporting, fields 9–11, 13–15 and 17 keep their plain
            ' number instead and also offer the Description File. Field 12 gives 112, which is not
            ' in either list, so `BtnF7` is left as it was.
            Dim iAllowCopyFromCode As Integer = iFieldNumberValue + 100
            If bmAdditionalReporting Then
                Select Case iFieldNumberValue
                    Case 9, 10, 11 'desc fields
                        iAllowCopyFromCode = iAllowCopyFromCode - 100
                    Case 13, 14, 15 'desc fields
                        iAllowCopyFromCode = iAllowCopyFromCode - 100
                    Case 17 'gl field
                        iAllowCopyFromCode = iAllowCopyFromCode - 100
                End Select
            End If
            Select Case iAllowCopyFromCode
                Case 9, 10, 11, 13, 14, 15, 17 'from desc file
                    BtnF7.Visible = True
                    BtnF7.BringToFront()
                    Me.MainMenu1.MenuItems(iw(1, 0)).MenuItems(iw(1, 1)).Enabled = True
                    ToolTip1.SetToolTip(BtnF7, " Copy a value from Description File or Master File records. ")
                Case 101, 102, 104, 105, 106, 107, 108, 109, 110, 111, 113, 114, 115, 116, 117, 119, _
                     120, 122, 124, 125, 126, 127, 128, 129, 130 'from master
                    BtnF7.Visible = True
                    BtnF7.BringToFront()
                    Me.MainMenu1.MenuItems(iw(1, 0)).MenuItems(iw(1, 1)).Enabled = True
                    ToolTip1.SetToolTip(BtnF7, " Copy a value from Master File records. ")
                Case Else
            End Select
        Else
            bIJustDisplayedFieldValue = False
            ' Index 0 is not a field. Choosing it sets `bUpdatingFieldValues` so general help is
            ' shown. A cleared selection (−1) leaves the flag false and shows nothing.
            If iLboxNumber = 0 Then bUpdatingFieldValues = True
            iLboxNumber = 0
            iFieldNumberValue = 0
        End If
mDone:
        ' A real field gets field help from `psubF1`; index 0 gets general help.
        If bUpdatingFieldValues Then
            If iLboxNumber > 0 Then
                psubF1()
            Else
                psubHelpdouse()
            End If
        End If
exit_sub:
    End Sub

    Private Sub tboxCalcFrom_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
                 tboxCalcFrom.Enter, tboxCalcThru.Enter, tboxAcqThru.Enter, tboxAcqFrom.Enter, tboxReviewThru.Enter, tboxReviewFrom.Enter, tboxAltBeginThru.Enter, tboxAltBeginFrom.Enter, tboxTakePriorFrom.Enter, tboxReportName.Enter, tboxDisposedThru.Enter, tboxDisposedFrom.Enter, tboxTakePriorThru.Enter
        ' Returns at once while the field list is being cleared or while boxes are meant to be
        ' left as they are.
        If bLetMeThrough Then Exit Sub
        If bLeaveBoxesAlone Then Exit Sub
        If bUpdatingFieldValues Then
            bIJustDisplayedFieldValue = False
            psubLeaveFields()
        End If
        ' The flag makes the `SelectedIndexChanged` event caused by clearing the list reset its
        ' state and leave.
        bLetMeThrough = True
        lboxFields.SelectedIndex = -1
        bLetMeThrough = False
mDone:
        Try
            Dim Ctl As New TextBox
            Ctl = Me.ActiveControl
            ' The box's position in `balBoxes` tells whether focus moved to a different box. Only
            ' then does `psubleaveBoxes` finish the previous one, before `iTbox` is updated.
            Dim iBal As Integer = balBoxes.IndexOf(Ctl)
            If iBal <> iTbox Then
                Try
                    psubleaveBoxes()
                Catch ex As Exception
                End Try
            End If
            iTbox = iBal

            bUpdatingTBoxValues = True
            bTempHelpBox = Ctl
            psubEnter(iTbox)
            ' Selecting all existing text lets typing replace the whole value.
            If Ctl.Text <> "" Then
                Ctl.SelectionStart = 0
                Ctl.SelectionLength = Len(Ctl.Text) 'not flipper
            End If

        Catch ex As Exception

        End Try
    End Sub


    'Bring up source query for description, acquisition and master file record
    Private Sub BtnF7_Click(sender As Object, e As System.EventArgs) Handles BtnF7.Click
        psubF7()
    End Sub

    Private Sub lboxFields_Enter(sender As Object, e As System.EventArgs) Handles lboxFields.Enter
        ' While a field value is open, entering the list does not close the date/name boxes.
        If bUpdatingFieldValues Then Exit Sub
        psubleaveBoxes()

    End Sub

    Private Sub FormReportU04_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' `bEOM` is cleared after saving so the flag does not carry over beyond this form.
        If bEOM Then psubSaveNotes()

        bEOM = False
    End Sub

    Private Sub lblError_Click(sender As Object, e As System.EventArgs) Handles Me.Click, lblError.Click
        ' A click on the form or the error label while a date box is active, with the `qlblRTB`
        ' box showing and report info not yet shown, brings back general help. It also sets the F1
        ' label back to date help.
        If bUpdatingTBoxValues Then
            If qlblRTB.Visible Then
                If bIHaveShownReportsInfo = False Then
                    psubHelpdouse()
                    With LabelF1
                        .Text = ModLabel.modLabelSetText(LabelF1, "Date Help  F1")
                        .Visible = True
                    End With
                End If
            End If

            Exit Sub
        End If
    End Sub

    Private Sub lblDisposedThru_DoubleClick(sender As Object, e As EventArgs) Handles lblDisposedThru.DoubleClick
        ' A double-click opens quick help "REPORT01".
        qsubQuickHelp("REPORT01")
    End Sub

    Private Sub tboxCalcFrom_TextChanged(sender As Object, e As EventArgs) Handles tboxCalcFrom.TextChanged

    End Sub

    Private Sub tboxCalcFrom_MouseDown(sender As Object, e As MouseEventArgs) Handles tboxCalcFrom.MouseDown

    End Sub
End Class
