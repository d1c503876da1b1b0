' Prepares the report options screen when it loads, then routes key presses, clicks and menu
' choices to the routines that edit filters and produce the report. On load it sizes and positions
' the panels and registers their controls. It also shows or hides the output labels according to
' the flags in smPrintOptions, attaches tooltips, and then calls the initialization, help, menu
' and box routines before focusing PanelCalc. The four output button handlers set bmReportDetail
' and bmReportPrinter and then call psubF4, so those two flags carry the detail/totals and
' printer/screen choice. The field list and the date boxes share state flags (bLetMeThrough,
' bUpdatingFieldValues, bUpdatingTBoxValues, iLboxNumber, iTbox) so that only one editing area is
' active and selection changes made by the code itself do not run the handlers' full work again.
' The month buttons rewrite sCalcDate1 and sCalcDate2 and redisplay them.
Partial Public Class FormReportFASBbond
    Inherits MasterForm

#Region " Windows Form Designer generated code "

    Private Sub FormReportFASBbond_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '***********************  LOAD ***************************
        qsubSetFormSizes(Me)
        With PanelScreens
            .Left = 1
            .Top = 0
            .Height = 35
        End With
        psubModColorBlueFade(Me, PanelScreens)
        ' Gathers the form's own controls and those of every listed panel into one list so
        ' qsubSetControls can process them in a single call. The list is then replaced with a new
        ' empty one, so later code that uses salPage starts from an empty collection.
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

        '******* SHIFT CALCulation panels DOWN

        With PanelTakePrior
            ' The TakePrior and Disposed panels are lined up with PanelAcq's left edge at fixed
            ' tops of 363 and 425. They are brought to the front so they cover whatever else
            ' occupies that column.
            .Left = PanelAcq.Left
            .Top = 363
            .BringToFront()
        End With
        With PanelDisposed
            .Left = PanelAcq.Left
            .Top = 425
            .BringToFront()
        End With
        '*********************  shift calculation panels down ... end

        PanelFields.Height = 396
        lblNoSearch.Top = 361
        lboxFields.Height = 342
        ' The PanelValues height set here is provisional; PanelValues and PanelFields are both
        ' resized from iMyFormHeight further down in this method.
        PanelValues.Height = 395

        tboxValuesDisplay.Height = 200

        ' Each shortcut label is initialized with its own trimmed designer text, so later text
        ' changes through modLabelSetText start from the same styling.
        modLabelInit(LabelF1, 0, True, Trim(LabelF1.Text), "", True)
        modLabelInit(LabelEsc, 0, True, Trim(LabelEsc.Text), "", True)
        modLabelInit(LabelPrintPrefs, 0, True, Trim(LabelPrintPrefs.Text), "", True)
        modLabelInit(LabelPrintRecords, 0, True, Trim(LabelPrintRecords.Text), "", True)
        modLabelInit(LabelPrintTotals, 0, True, Trim(LabelPrintTotals.Text), "", True)
        modLabelInit(LabelCRTRecords, 0, True, Trim(LabelCRTRecords.Text), "", True)
        modLabelInit(LabelCRTTotals, 0, True, Trim(LabelCRTTotals.Text), "", True)
        modLabelInit(LabelExportGo, 0, True, Trim(LabelExportGo.Text), "", True)
        modLabelInit(LabelFutureGo, 0, True, Trim(LabelFutureGo.Text), "", True)

        ' The order of this list is the order passed to qsubMoveCursor at the end of the load,
        ' with the field list first and then the shortcut labels.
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
        End With

        lboxFields.BackColor = PanelFields.BackColor

        ' The invisible text box takes the form's own colors, goes to the back of the z-order and
        ' sits at PanelCalc's position, so it blends in behind that panel.
        With tboxInvisible
            .BackColor = Me.BackColor
            .ForeColor = Me.ForeColor
            .SendToBack()
            .Top = PanelCalc.Top
            .Left = PanelCalc.Left
        End With

        ' Report 97 reserves PanelFuture's height at the bottom. For example, with iMyFormHeight
        ' 700, PanelFields.Top 40 and PanelFuture.Height 100, PanelFields becomes 700 + 1 - (40 +
        ' 100) = 561 for report 97 and 661 for any other report. PanelFields always gets one pixel
        ' more than the same sum gives PanelValues.
        Dim iFutureHeightAdjust As Integer = 0
        If imReportNumber = 97 Then
            iFutureHeightAdjust = PanelFuture.Height
        End If

        PanelFields.Height = iMyFormHeight + 1 - (PanelFields.Top + iFutureHeightAdjust)
        PanelValues.Height = iMyFormHeight - (PanelValues.Top + iFutureHeightAdjust)

        ' PanelDisposed runs from its fixed top of 425 down to the form height, whatever the
        ' report number.
        PanelDisposed.Height = iMyFormHeight - PanelDisposed.Top

        ' These DP1 and lblDP1 handlers are attached in code rather than with Handles; entering
        ' DP1 runs the same handler as clicking it.
        AddHandler lblDP1.Click, AddressOf Classlbldp1_Click
        AddHandler DP1.DropDown, AddressOf Classdp1_DropDown
        AddHandler DP1.CloseUp, AddressOf Classdp1_CloseUp
        AddHandler DP1.Enter, AddressOf Classdp1_Click

        ' The title gets column 4 of the samCompanies row selected by imCompanyNumber.
        Me.Text &= " for " & samCompanies(imCompanyNumber, 4)

        With LabelF1
            ' LabelF1 reads "Date Help" while the rest of the load runs and is switched to "Screen
            ' Help" at the end. btnF1_Click chooses its action by whether this text contains
            ' "DATE".
            .Text = modLabelSetText(LabelF1, "Date Help  F1")
            .Visible = True
        End With

        With btnQTips
            .Visible = True
            .Left = PanelCalc.Left + PanelCalc.Width - btnQTips.Width
            .Text = "Print Preferences"

            qToolTip1.SetToolTip(btnQTips, " Click to set printer default options ")

        End With
        With btnEscape
            .Width = 80
            .Left = PanelFields.Left
            .Visible = True

        End With

        ' smPrintOptions holds a leading character followed by four flags at positions 1 to 4:
        ' print records, print totals, screen records and screen totals. A value shorter than 5
        ' characters is replaced by " 0001", which shows only the screen totals label. Reports 97
        ' and 99 always get " 0010", which shows only the screen records label.
        If Len(smPrintOptions) < 5 Then
            smPrintOptions = " 0001"
        End If

        Select Case imReportNumber
            Case 97, 99
                smPrintOptions = " 0010" 'exclude totals for NOW
        End Select

        ' Position 0 is never read; each later position is compared with "1" to show or hide one
        ' output label and set its tooltip.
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


        ' The report name box normally fills the panel less 8 pixels. For reports other than 1, 2,
        ' 4, 97 and 99, when additional reporting is on and report view is off, it is cut to 450
        ' and the export check box takes the rest. Its Left becomes tboxReportName.Left + 454 and
        ' its Width becomes PanelReportName.Width - 462.
        tboxReportName.Width = PanelReportName.Width - 8
        Select Case imReportNumber
            Case 1, 2, 4, 97, 99
            Case Else
                If bmAdditionalReporting And Not bmUseReportView Then
                    tboxReportName.Width = 450
                    With CBExportReport
                        .Left = tboxReportName.Left + tboxReportName.Width + 4
                        .Width = PanelReportName.Width - (tboxReportName.Width + 12)
                        ' Once the box is visible, this sequence of assignments leaves it
                        ' unchecked; each change of Checked raises CheckedChanged.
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

        ' BtnF7's right-click menu is ContextMenu1, whose Popup handler below works out the menu
        ' items on each opening.
        BtnF7.ContextMenu = ContextMenu1

        ToolTip1.SetToolTip(lblReportFormat, " To proceed, click an above display option. " & smFeed & " If CRT is chosen, output can also be sent to a printer. ")

        ' Notes are opened only in EOM mode, and the Closing handler saves them only in that mode.
        psubInitialize()

        psubHelpdouse()

        If bEOM Then psubOpenNotes()

        BtnF7.Width = 190
        ' BtnF7 starts hidden; selecting an eligible field in lboxFields shows it with a caption
        ' that depends on the field code.
        BtnF7.Visible = False

        ToolTip1.SetToolTip(LabelEsc, " Close Report Options screen ")
        ToolTip1.SetToolTip(LabelF1, " Displays information for the date field being edited.")
        ToolTip1.SetToolTip(BtnF7, " View field values or Description file to copy/paste a Filter value.")
        ToolTip1.SetToolTip(lboxFields, " Click a field for how to enter filters." & smFeed & " Filters allow you to limit which records will comprise a report. ")
        ToolTip1.SetToolTip(DP1, " Click dropdown button to select/insert a date. ")
        ToolTip1.SetToolTip(lblDP1, ToolTip1.GetToolTip(DP1).ToString)
        ToolTip1.SetToolTip(LabelSendToPrinter, " Send the report to the printer or view it one the screen with option to print. " & smFeed & " If you always send reports to the default printer, " & smFeed & " set Print Preferences to automatically use that printer instead of asking each time. ")
        ToolTip1.SetToolTip(LabelPrintPrefs, " Opens the Print Preferences screen, allowing you to choose font size, portrait/landscape and other default print settings. ")

        Dim sTemp1 As String
        ' The filter help tooltips are attached only when the screen is in neither EOM nor FASB
        ' mode.
        If Not (bEOM Or bIsFASB) Then
            sTemp1 = " Click Help(?) at the top of this column for information about Only Include Date and Field Filters. "

            ToolTip1.SetToolTip(lblAcq, sTemp1)
            ToolTip1.SetToolTip(lblAcqFrom, sTemp1)
            ToolTip1.SetToolTip(lblAcqThru, sTemp1)
            ToolTip1.SetToolTip(lblReview, sTemp1)
            ToolTip1.SetToolTip(lblReviewFrom, sTemp1)
            ToolTip1.SetToolTip(lblReviewThru, sTemp1)
            ToolTip1.SetToolTip(lblAltBegin, sTemp1)
            ToolTip1.SetToolTip(lblAltBeginFrom, sTemp1)
            ToolTip1.SetToolTip(lblAltBeginThru, sTemp1)
            ToolTip1.SetToolTip(lblTakePrior, sTemp1)
            ToolTip1.SetToolTip(lblTakePriorFrom, sTemp1)
            ToolTip1.SetToolTip(lblTakePriorThru, sTemp1)
            ToolTip1.SetToolTip(lblDisposed, sTemp1)
            ToolTip1.SetToolTip(lblDisposedFrom, sTemp1)
            ToolTip1.SetToolTip(lblDisposedThru, sTemp1)

            sTemp1 = " Click Help(?) for information about Only Include Date and Field Filters. "

            ToolTip1.SetToolTip(LblLimit, sTemp1)
            ToolTip1.SetToolTip(lblFields, sTemp1)

            sTemp1 = " Click Help(?) at the top of the field listing for information about Only Include Date and Field Filters. "

            ToolTip1.SetToolTip(lblNoSearch, sTemp1)
            ToolTip1.SetToolTip(lblValues, sTemp1)

        End If
        sTemp1 = " Click Help(?) for more information about History files. "
        ToolTip1.SetToolTip(lblHistory, sTemp1)
        sTemp1 = " If unsure which to use, click Help(?) for more information. "
        ToolTip1.SetToolTip(RB1, sTemp1)
        ToolTip1.SetToolTip(RB2, sTemp1)

        Dim sTemp2 As String

        sTemp2 = " For rapid change, click once, then hold down the Enter key. "

        ToolTip1.SetToolTip(btnCalcFromPrior, " Click to select prior month. ")
        ToolTip1.SetToolTip(btnCalcFromNext, " Click to select the next month. ")

        sTemp2 = " Click Help(?) for more information regarding dates. " & smFeed _
        & " Click Prior or Next to change. "
        ToolTip1.SetToolTip(lblCalcDate1, sTemp2)
        ToolTip1.SetToolTip(lblCalcDate2, sTemp2)
        ToolTip1.SetToolTip(lblCalcFrom, sTemp2)
        ToolTip1.SetToolTip(lblCaclThru, sTemp2)
        ToolTip1.SetToolTip(lblCalc, sTemp2)

        psubMyMainMenu()

        DP1.BringToFront()
        lblDP1.BringToFront()

        Me.Cursor = Cursors.Default

        ' Any exception raised while maximizing is caught and ignored, so the rest of the load
        ' still runs.
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception

        End Try


        ' The last steps leave any active box, set the history panel's visibility, switch LabelF1
        ' to screen help, run the cursor-move routine over alMoveCursorArray and put focus on
        ' PanelCalc.
        psubleaveBoxes()
        psubPanelHistoryVisible()

        With LabelF1
            .Text = modLabelSetText(LabelF1, "Screen Help  F1")
            .Visible = True
        End With

        qsubMoveCursor(alMoveCursorArray)
        PanelCalc.Focus()
    End Sub

#End Region

    Private Sub MasterPPQ_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' The cases compare the numeric key code as text: 27 is Escape, 112 to 120 are F1 to F9,
        ' 13 is Enter, 40 is Down and 38 is Up.
        smKeyDown = e.KeyCode
        Select Case smKeyDown
            Case "27" 'ESC
                psubClose()
            Case "112" 'F1 next
                Dim ee As New EventArgs
                btnF1_Click(btnF1, EventArgs.Empty)
            Case "113" 'F2 next
            Case "114" 'F3 next
            Case "115" 'F4 next
                ' F4 acts only for report 97 while LabelFutureGo is visible. It builds a single
                ' left-button mouse event and passes it to the label's MouseUp handler, so the key
                ' and the click share one path.
                If imReportNumber = 97 Then
                    If LabelFutureGo.Visible Then
                        Dim eee As New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 1, 0, 0, 0)
                        Labelfuturego_MouseUp(sender, eee)
                    End If
                End If
            Case "116" 'F5 next
            Case "117" 'F6 next
            Case "118" 'F7
                psubF7()
            Case "119" 'F8 next
            Case "120" 'F9 next
            ' Enter and Down move to the next box, and Up moves to the prior one, only while a
            ' date box is being edited (bUpdatingTBoxValues) and DP1 does not have focus, so DP1
            ' keeps these keys for itself.
            Case "13", "40" ' enter
                If ActiveControl IsNot DP1 Then
                    If bUpdatingTBoxValues Then
                        psubNextBox()
                    End If
                End If
            Case "38" ' arrow up
                If ActiveControl IsNot DP1 Then
                    If bUpdatingTBoxValues Then
                        psubPriorBox()
                    End If
                End If
            Case Else
        End Select

    End Sub

    Private Sub btnF1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' When LabelF1 does not mention "DATE" in any letter case, quick help topic B40 is shown;
        ' otherwise psubF1 gives date help.
        If InStr(UCase(LabelF1.Text), "DATE") < 1 Then

            If Not bEOM Then
                qsubQuickHelp("B40")
            Else
                qsubQuickHelp("B40")
            End If
        Else
            psubF1()
        End If
    End Sub
    ''' <summary>
    ''' The four output buttons differ only in the two flags they set before psubF4: F0 sets detail
    ''' and printer, F2 totals and printer, F3 detail and screen, and F4 totals and screen.
    ''' </summary>
    Private Sub btnF0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        bmReportDetail = True
        bmReportPrinter = True
        psubF4()
    End Sub
    Private Sub btnF2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        bmReportDetail = False
        bmReportPrinter = True
        psubF4()
    End Sub
    Private Sub btnF3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        bmReportDetail = True
        bmReportPrinter = False

        psubF4()

    End Sub
    Private Sub btnF4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        bmReportDetail = False
        bmReportPrinter = False
        psubF4()
    End Sub

    Private Sub btnEscape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubClose()
    End Sub
    Private Sub lboxFields_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lboxFields.SelectedIndexChanged


        ' bLetMeThrough is True when the code itself clears the selection in tboxCalcFrom_Enter,
        ' so the handler only resets its tracking and returns without leaving the fields a second
        ' time.
        If bLetMeThrough Then 'let dblclick thru
            bIJustDisplayedFieldValue = False
            iLboxNumber = -1
            Exit Sub
        End If

        ' Selecting the entry that is already active just returns focus to the values box.
        If (iLboxNumber > 0 And iLboxNumber = lboxFields.SelectedIndex) Then
            tboxValues.Focus()
            Exit Sub
        End If
        '-------- leave previous 
        psubLeaveFields()

        iLboxNumber = lboxFields.SelectedIndex
        ' This flag stays False while the values box is set up and is set True only once a real
        ' field has been loaded.
        bUpdatingFieldValues = False 'stop multiple events from getting thru

        ' Index 0 and -1 are both treated as "no field"; only entries from index 1 up load a
        ' field.
        If iLboxNumber > 0 And iLboxNumber < lboxFields.Items.Count Then
            'iLboxNumber is the lbox index, not necessarily the field number

            Dim s1 As String = lboxFields.Items(iLboxNumber)
            ' Each list entry begins with a two-digit field number, so an entry starting with "07"
            ' gives field 7, which then indexes saFValues. The list index and the field number
            ' need not match.
            iFieldNumberValue = s1.Substring(0, 2)
            tboxValues.Text = saFValues(iFieldNumberValue)
            PanelValues.Visible = True
            tboxValues.Enabled = True
            bUpdatingFieldValues = True
            psubEnterBox(tboxValues)
            tboxValues.SelectionLength = 0
            tboxValues.SelectionStart = Len(tboxValues.Text)
            tboxValues.Focus()

            '************** additional reporting fields ******************
            Dim iCode As Integer = iFieldNumberValue + 100

            ' iCode is the field number plus 100, except that with additional reporting fields 9,
            ' 10, 11, 13, 14, 15 and 17 keep their plain number. Field 9 therefore gives code 9
            ' and the "Descriptions" caption when additional reporting is on, and code 109 and the
            ' "Record Listing" caption when it is off. Codes 12, 16, 103, 112, 118, 121 and 123
            ' leave BtnF7 as it was.
            If bmAdditionalReporting Then
                Select Case iFieldNumberValue
                    Case 9, 10, 11, 13, 14, 15, 17
                        iCode -= 100
                End Select
            End If
            '************** additional reporting fields ****************** END

            Select Case iCode
                Case 12, 16, 103, 112, 118, 121, 123

                Case Else
                    Select Case iCode
                        Case 9, 10, 11, 13, 14, 15, 17
                            BtnF7.Text = "Copy Filter from Descriptions  F7"
                            BtnF7.Visible = True
                            BtnF7.BringToFront()
                            MainMenu1.MenuItems(iw(1, 0)).MenuItems(iw(1, 1)).Enabled = True
                        Case 101, 102, 104, 105, 106, 107, 108, 109, 110, 111, 113, 114, 115, 116, 117, 119, 120, 122, 124, 125, 126, 127, 128, 129, 130
                            BtnF7.Text = "Copy Filter from Record Listing  F7"
                            BtnF7.Visible = True
                            BtnF7.BringToFront()
                            MainMenu1.MenuItems(iw(1, 0)).MenuItems(iw(1, 1)).Enabled = True

                    End Select

            End Select 'iCode
        Else
            ' Selecting index 0 sets bUpdatingFieldValues, so the general help is shown below. A
            ' cleared selection (-1) leaves the flag False, so no help is shown.
            bIJustDisplayedFieldValue = False
            If iLboxNumber = 0 Then bUpdatingFieldValues = True
            iLboxNumber = 0
            iFieldNumberValue = 0
        End If 'greaterthan 0

        If bUpdatingFieldValues Then
            If iLboxNumber > 0 Then
                psubF1()
            Else
                psubHelpdouse()
            End If
        End If
    End Sub

    ''' <summary>
    ''' One Enter handler serves every from/thru date box and the report name box.
    ''' </summary>
    Private Sub tboxCalcFrom_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tboxAcqFrom.Enter, tboxReviewFrom.Enter, _
        tboxReviewThru.Enter, tboxAcqThru.Enter, _
        tboxAltBeginFrom.Enter, tboxAltBeginThru.Enter, _
        tboxCalcFrom.Enter, tboxCalcThru.Enter, _
        tboxDisposedFrom.Enter, tboxDisposedThru.Enter, _
        tboxTakePriorFrom.Enter, tboxTakePriorThru.Enter, _
        tboxReportName.Enter
        If bLetMeThrough Then Exit Sub
        If bLeaveBoxesAlone Then Exit Sub
        ' Leaving the field editor here ends field editing before a date box takes over.
        If bUpdatingFieldValues Then
            bIJustDisplayedFieldValue = False
            psubLeaveFields()
        End If
        ' The selection is cleared while bLetMeThrough is set, so lboxFields_SelectedIndexChanged
        ' returns early instead of running its full logic.
        bLetMeThrough = True
        lboxFields.SelectedIndex = -1
        bLetMeThrough = False
        Try
            Dim tbox As New TextBox
            ' The position of the active box in balBoxes becomes iTbox. The previous box is left
            ' only when a different box is entered, and any error raised while leaving it is
            ' ignored.
            tbox = Me.ActiveControl

            Dim iWho As Integer = balBoxes.IndexOf(tbox)

            If iWho <> iTbox Then
                Try
                    psubleaveBoxes()
                Catch
                End Try
            End If


            iTbox = iWho
            ' Setting this flag turns on Enter, Down and Up navigation between boxes in the
            ' KeyDown handler.
            bUpdatingTBoxValues = True

            bTempHelpBox = tbox
            psubEnter(iTbox)


            ' Existing text is fully selected so typing replaces it. Any exception in this block,
            ' for example when the active control is not a TextBox, is caught and ignored.
            If tbox.Text <> "" Then
                tbox.SelectionStart = 0
                tbox.SelectionLength = Len(tbox.Text)
            End If


        Catch
        End Try

    End Sub

    Private Sub BtnF7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnF7.Click
        psubF7()
    End Sub

    Private Sub lboxFields_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lboxFields.Enter
        ' While a field is being edited, entering the list does not leave the boxes.
        If (bUpdatingFieldValues) Then Exit Sub
        psubleaveBoxes()

    End Sub

    Private Sub FormReportFASBbond_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If bEOM Then

            psubSaveNotes()

        End If
        ' bEOM is cleared on every close, after notes have been saved when it was set.
        bEOM = False
    End Sub

    ''' <summary>
    ''' Clicking the error label or the form itself shows general help and restores "Date Help" only
    ''' while a date box is being edited, qlblRTB is visible and the reports information has not
    ''' been shown.
    ''' </summary>
    Private Sub lblError_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblError.Click, Me.Click
        If bUpdatingTBoxValues Then
            If qlblRTB.Visible Then
                If Not bIHaveShownReportsInfo Then
                    psubHelpdouse()
                    LabelF1.Text = modLabelSetText(LabelF1, "Date Help  F1")
                    LabelF1.Visible = True
                End If
            End If
        End If
    End Sub

    Private Sub lblDisposedThru_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDisposedThru.DoubleClick
        qsubQuickHelp("REPORT01")
    End Sub

    Private Sub tboxCalcFrom_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tboxCalcFrom.TextChanged
        ' Typing in, or clicking, the calculation-from box resets its background to the fields
        ' panel color.
        tboxCalcFrom.BackColor = PanelFields.BackColor
    End Sub

    Private Sub tboxCalcFrom_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tboxCalcFrom.MouseDown
        tboxCalcFrom.BackColor = PanelFields.BackColor
    End Sub

    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        ' Chooses the control the menu is for. With no source control, qRTBTemp is used when it is
        ' visible; otherwise qRTBTemp replaces the source control only when it is visible and
        ' qfunWasIClicked reports it was clicked.
        Dim qC As Control = ContextMenu1.SourceControl

        If qC Is Nothing Then
            If qRTBTemp.Visible Then qC = qRTBTemp
        Else
            If qRTBTemp.Visible Then
                If qfunWasIClicked(qRTBTemp) Then
                    qC = qRTBTemp
                End If
            End If
        End If
        If qC IsNot Nothing AndAlso qC.Name = qRTBTemp.Name Then
        End If

        ' A fresh menu is built on each popup. The first help item's label depends on bEOM, and
        ' the box items are added only for a box control that accepts focus.
        Dim MNU1 As New ContextMenu

        Dim bIsBox As Boolean = ModForm.qfunAmIABox(qC)

        With MNU1.MenuItems

            If bEOM Then
                .Add("Import date Help", AddressOf lblcalcdate1_Click)
            Else
                .Add("Report date Help", AddressOf lblcalcdate1_Click)

            End If
            .Add("History Help", AddressOf LblHistoryDummyClick_Click)

            If bIsBox Then
                If qC.Focus Then
                    .Add("-")
                    Try

                        qMenu = New ContextMenu
                        qMenu.MenuItems.Clear()
                        QsubBoxMenuAddTo(MNU1)

                    Catch
                        ' If building the box items fails, ContextMenu1 is emptied and the handler
                        ' exits before the final comparison.
                        ContextMenu1.MenuItems.Clear()
                        Exit Sub
                    End Try
                End If
            End If

            .Add("-")
            .Add("Close Report Options screen", AddressOf btnEscape_Click)
        End With

        ' ContextMenu1 and the newly built menu are passed together to qsubAreMenusIdentical as
        ' the last step of each popup.
        qsubAreMenusIdentical(ContextMenu1, MNU1)

    End Sub

    Private Sub lblError_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblError.DoubleClick
        ' The message text is copied to the clipboard through a temporary TextBox that is always
        ' disposed; copy errors are ignored.
        If qlblRTB.Visible Then

            qBox = New TextBox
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

    Private Sub lboxFields_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lboxFields.DoubleClick
        ' Double-clicking a real field (index above 0) moves focus to the values box.
        If lboxFields.SelectedIndex > 0 Then
            tboxValues.Focus()
        End If
    End Sub

    Private Sub btnCalcFromPrior_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCalcFromPrior.Click
        psubOtherClicks()

        ' The displayed month is rebuilt as the year from characters 4 to 7, followed by what
        ' modFunGetNumericMonth returns for the first three characters. pfunBumpCalcDates is then
        ' called with False to step back a month.
        Dim sDate As String = lblCalcDate1.Text.Substring(4, 4) & modFunGetNumericMonth(lblCalcDate1.Text.Substring(0, 3))
        sCalcDate1 = pfunBumpCalcDates(sDate, False)

        ' Outside future mode both dates always move together, so the range stays a single month;
        ' in future mode stepping From back leaves Thru unchanged.
        If Not bFASBFuture Then sCalcDate2 = sCalcDate1
        psubDisplayNewCalcDates()

        psubPanelHistoryVisible()
    End Sub

    Private Sub btnCalcFromNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCalcFromNext.Click
        psubOtherClicks()

        Dim sDate As String = lblCalcDate1.Text.Substring(4, 4) & modFunGetNumericMonth(lblCalcDate1.Text.Substring(0, 3))
        sCalcDate1 = pfunBumpCalcDates(sDate, True)

        If Not bFASBFuture Then
            sCalcDate2 = sCalcDate1
        End If
        If bFASBFuture Then
            ' In future mode, when From reaches or passes Thru, Thru is moved up to From so the
            ' range never runs backwards.
            If modDateYYMM(sCalcDate1) >= modDateYYMM(sCalcDate2) Then
                sCalcDate2 = sCalcDate1
            End If
        End If
        psubDisplayNewCalcDates()

        psubPanelHistoryVisible()

    End Sub

    Private Sub btnCalcThruPrior_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCalcThruPrior.Click
        psubOtherClicks()

        Dim sDate As String = lblCalcDate2.Text.Substring(4, 4) & modFunGetNumericMonth(lblCalcDate2.Text.Substring(0, 3))
        sCalcDate2 = pfunBumpCalcDates(sDate, False)

        ' When both labels showed the same month, From follows Thru back, so a one-month range
        ' stays one month.
        If lblCalcDate1.Text = lblCalcDate2.Text Then sCalcDate1 = sCalcDate2
        psubDisplayNewCalcDates()

        psubPanelHistoryVisible()

    End Sub

    Private Sub btnCalcThruNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCalcThruNext.Click
        psubOtherClicks()

        Dim sDate As String = lblCalcDate2.Text.Substring(4, 4) & modFunGetNumericMonth(lblCalcDate2.Text.Substring(0, 3))
        ' Stepping Thru forward changes only Thru and cannot put it before From.
        sCalcDate2 = pfunBumpCalcDates(sDate, True)

        psubDisplayNewCalcDates()

        psubPanelHistoryVisible()
    End Sub

#Region " RB1 historical   RB2 History "

    ''' <summary>
    ''' One handler serves both radio buttons; after a click neither can be reached with Tab.
    ''' </summary>
    Private Sub RB1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RB1.Click, RB2.Click
        psubOtherClicks()

        RB1.TabStop = False
        RB2.TabStop = False
    End Sub
#End Region

    Private Sub lblnavigate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNavigate.Click
        ' Audit reports show topic R40 and return. Otherwise topic R03 is used, with cmChar and
        ' the pfunHistory1 result appended when history is being created, and focus is restored
        ' afterwards.
        If bAuditReport Then
            qsubQuickHelp("R40")
            psubFocus()
            Exit Sub
        End If

        Dim sTemp As String

        sTemp = "R03"
        If bmCreateHistory Then
            sTemp &= cmChar & pfunHistory1()
        End If

        qsubQuickHelp(sTemp)
        psubFocus()
    End Sub

    ''' <summary>
    ''' Opens print preferences and then returns focus through psubFocus.
    ''' </summary>
    Private Sub btnqtips_Click(ByVal sender As Object, ByVal e As EventArgs)
        psubPrintPrefs()
        psubFocus()
    End Sub

End Class
