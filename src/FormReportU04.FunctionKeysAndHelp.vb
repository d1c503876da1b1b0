' Handles the form's function keys and its two kinds of on-screen help. F1 (psubF1) chooses
' between box or field help from psubBoxAndFieldHelp and the general report help from
' psubHelpdouse. The flags bIHaveShownReportsInfo, bIJustDisplayedFieldValue and
' bDisplayingDateHelp record which help is up, and each routine reads them to decide whether to
' redraw. F4 (psubF4) checks tagged boxes with psubTestTag, then date pairs and the title with
' psubTestDates, then subtotal values. Only while imError stays zero does it reset report state,
' run psubThreadDoReports through the progress-bar helper, show the output and reset with
' psubCleanUp. The other keys insert lines, copy descriptions from another file and move between
' boxes, and pfunBumpCalcDates steps a year-month string by one month.
Imports System.Threading

Partial Public Class FormReportU04
    Inherits MasterForm

    ''' <summary>
    ''' Handles three modes. While field values are edited it shows help for the selected list
    ''' entry. While date or title boxes are edited it toggles between box help and report help.
    ''' Otherwise it shows generic help and then the report help, and LabelF1 tells the user what
    ''' the next F1 press will bring.
    ''' </summary>
    Private Sub psubF1()

        If bUpdatingFieldValues Then
            psubBoxAndFieldHelp(iLboxNumber)
            Exit Sub
        End If

        If bUpdatingTBoxValues Then
            ' Only date boxes pass this test, because the last entry in balBoxes is the report
            ' title box.
            If iTbox < (balBoxes.Count - 1) Then
                ' If the report help is already up, this press replaces it with the help for the
                ' current date box.
                If bIHaveShownReportsInfo Then
                    psubBoxAndFieldHelp(iTbox)
                    psubFocus()
                    LabelF1.Text = ModLabel.modLabelSetText(LabelF1, ("Date Help  F1"))
                    LabelF1.Visible = True
                    Exit Sub
                End If
                lblError.Visible = False
                psubHelpdouse()
                LabelF1.Text = ModLabel.modLabelSetText(LabelF1, ("Date Help  F1"))
                LabelF1.Visible = True
            Else
                LabelF1.Text = ModLabel.modLabelSetText(LabelF1, ("Screen Help  F1"))
                LabelF1.Visible = True
                psubHelpdouse()
            End If
            Exit Sub
        Else
            ' Since bUpdatingTBoxValues is false here, box 99 takes the non-box path, which shows
            ' "Change values to suit your purpose." and sets bIJustDisplayedFieldValue, so the
            ' psubHelpdouse call that follows returns without drawing.
            psubBoxAndFieldHelp(99)
            psubHelpdouse()
        End If

    End Sub

    ''' <summary>
    ''' Builds the help text, the help rectangle and the close caption, then draws them with
    ''' qsubRTBHelp. Date boxes load DP1 with the box's date and show lblDP1 and DP1 on top of the
    ''' help. The title box only moves lblError under the name box. Field editing gets the filter
    ''' help over PanelValues, with BtnF7 in its top-right corner.
    ''' </summary>
    Private Sub psubBoxAndFieldHelp(ByVal iHelpbox As Integer)

        ' Clearing this flag is what allows psubHelpdouse to show the report help again later.
        If bIHaveShownReportsInfo Then
            qRTBTemp.Visible = False
            qlblRTB.Visible = False
            Me.Refresh()
            bIHaveShownReportsInfo = False
        End If

        bDisplayingDateHelp = False

        Dim sHelpText As String = ""
        Dim iHelpTop As Integer = 0
        Dim iHelpLeft As Integer = 0
        Dim iHelpWidth As Integer = 0
        Dim iHelpHeight As Integer = 0
        Dim sCloseText As String = ""

        If bUpdatingTBoxValues Then

            bIJustDisplayedFieldValue = False
            ' The box is read before the range test, so iHelpbox must be a valid index into
            ' balBoxes even for the title box.
            Dim qBox As TextBox = balBoxes(iHelpbox)

            If iHelpbox < (balBoxes.Count - 1) Then
                'the TextBoxes for date fields

                bTempHelpBox = qBox
                ' The caret and selection are saved so they can be put back after focus is moved
                ' to this box below.
                iBoxSelectionStartHelp = qBox.SelectionStart
                iboxSelectionLengthHelp = qBox.SelectionLength

                ' Only boxes 3 and up load the date picker; boxes 1 and 2 get the date help layout
                ' with DP1 left as it was. A box number above 12 leaves without drawing any help.
                If iHelpbox >= 3 Then

                    Dim iOFF As Integer

                    Select Case iHelpbox
                        Case Is = 3, 4
                            iOFF = 3
                            Dim sDate As String = saFName(iOFF)
                        Case Is = 5, 6
                            iOFF = 12
                            Dim sDate As String = saFName(iOFF)
                        Case Is = 7, 8
                            iOFF = 18
                        Case Is = 9, 10
                            iOFF = 8
                            Dim sDate As String = saFName(iOFF)
                        Case Is = 11, 12
                            iOFF = 21
                            Dim sDate As String = saFName(iOFF)
                        Case Else
                            'SHOULD NOT BE ABLE TO GET HERE
                            Exit Sub
                    End Select

                    ' If the box text does not parse, DP1 falls back to smDate. Odd (from) boxes
                    ' replace characters 3 and 4 of smDate with "01", which for a month/day/year
                    ' string gives the first of that month. Even (through) boxes use smDate
                    ' unchanged.
                    Try
                        DP1.Value = modGetDate(bTempHelpBox.Text, False)
                    Catch ex As Exception
                        Dim sTempDate As String = ""
                        Select Case iHelpbox
                            Case Is = 1, 3, 5, 7, 9, 11
                                sTempDate = smDate.Substring(0, 3) & "01" & smDate.Substring(5)
                            Case Is = 2, 4, 6, 8, 10, 12
                                sTempDate = smDate
                        End Select
                        DP1.Value = modGetDate(sTempDate, True)
                    End Try
                    modfunGetDatePattern()
                End If

                ' Date help covers the report name panel plus the fields panel, less 20 pixels at
                ' the bottom.
                iHelpTop = PanelReportName.Top
                iHelpWidth = PanelReportName.Width
                iHelpLeft = PanelReportName.Left
                iHelpHeight = PanelReportName.Height + (PanelFields.Height) - 20
                sCloseText = "F1 or click Help display to close"
                bDisplayingDateHelp = True

                ' When focus has moved away, focus returns to the date box with its saved
                ' selection, so typing resumes where it was.
                If Not Me.ActiveControl.Name = bTempHelpBox.Name Then
                    bTempHelpBox.Focus()
                    bTempHelpBox.SelectionStart = iBoxSelectionStartHelp
                    bTempHelpBox.SelectionLength = iboxSelectionLengthHelp
                    bIHaveShownReportsInfo = False
                End If

            Else
                'report title

                lblError.Top = (PanelReportName.Top + PanelReportName.Height) + 10
                lblError.Left = (PanelReportName.Left + tboxReportName.Left)
                lblError.Height = 16
                lblError.Width = tboxReportName.Width

                sHelpText = "Report title can not be blank."
            End If

        Else
            'QRS fields
            iHelpTop = PanelValues.Top + tboxValuesDisplay.Top - 10
            iHelpWidth = PanelValues.Width + 100
            iHelpLeft = PanelValues.Left - 100
            iHelpHeight = PanelValues.Height - tboxValuesDisplay.Top - 10

            ' While this flag is set, psubHelpdouse does nothing; the date and title box path
            ' above clears it again.
            bIJustDisplayedFieldValue = True

            With BtnF7
                .Top = iHelpTop + 20
                ' BtnF7 is kept 20 pixels inside the top-right corner of the help rectangle.
                .Left = iHelpLeft + iHelpWidth - (BtnF7.Width + 20)
            End With
            sCloseText = "Field Filters (click here to close this display)"

            If bUpdatingFieldValues Then
                ' A negative box number takes neither branch, so the help is drawn with empty
                ' text.
                If iHelpbox > 0 Then
                    Select Case iFieldNumberValue
                        Case Is = 4
                        Case Is = 5
                        Case Is = 6
                        Case Is = 7  'base bucket dates
                        Case Is = 8  'base bucket dates
                        Case Is = 9  'base bucket dates
                        Case Is = 10 'base bucket dates
                        Case Is = 11
                        Case Is = 12 'disposal date
                        Case Is = 13 'age
                        Case Is = 14 'age
                        Case Is = 15 'age
                        Case Is = 16
                        Case Is = 17 'Readiness date
                        Case Is = 18 'adjustment date
                        Case Is = 19
                        Case Is = 20
                        Case Is = 21
                        Case Is = 22
                        Case Is = 23
                        Case Is = 24
                        Case Is = 25
                        Case Is = 26
                        Case Is = 27
                        Case Is = 28
                        Case Is = 29
                        Case Is = 30
                    End Select
                    ' Both bounds are strict, so only fields 24 to 29 get the note about
                    ' calculated values; fields 23 and 30 do not.
                    If iFieldNumberValue > 23 And iFieldNumberValue < 30 Then
                        sHelpText &= CStr(cmBold) & "Note:" & smFeed
                        sHelpText &= "Calculated field values are ""as of"" the Calculate " & modAmoType & " Through Date unless spanning and viewing dates on a month by month basis, in which case Calculated field values can be Filtered before or at the end of the date range." & smFeed
                    End If
                    tboxValues.Focus()
                ElseIf iHelpbox = 0 Then
                    'tell them what will happen if they do not choose
                    Exit Sub
                End If

            Else
                sHelpText = "Change values to suit your purpose." & smFeed
                ' When bEOM is set, the text adds that the calculation range is limited to one
                ' month.
                If bEOM Then
                    sHelpText &= "Calculation Date range can be for one month only." & smFeed
                End If
            End If

        End If

        qsubRTBHelp(iHelpLeft, iHelpTop, iHelpWidth, iHelpHeight, sHelpText, sCloseText)
        ' Brought to the front after drawing, so the help display does not cover the button.
        BtnF7.BringToFront()

        qRTBTemp.SelectionStart = 0
        qRTBTemp.ContextMenu = ContextMenu1
        Dim lblTemp, lbloldText As Label
        Dim DPTemp As DateTimePicker

        ' Only date boxes show the picker: lblDP1 goes 4 pixels inside the help's top-left corner.
        ' lbloldText refers to the same label, so DP1's top ends up at the label top plus 16.
        If bUpdatingTBoxValues Then
            If iHelpbox < (balBoxes.Count - 1) Then
                lblTemp = lblDP1
                lbloldText = lblTemp
                With lblTemp
                    .Top = qRTBTemp.Top + 4
                    .Left = qRTBTemp.Left + 4
                    .Height = 16
                    .Width = DP1.Width - 2
                    .BringToFront()
                    .Visible = True
                End With
                DPTemp = DP1
                With DPTemp
                    .Top = lbloldText.Top + lbloldText.Height
                    .Left = lbloldText.Left
                    .BringToFront()
                    .Visible = True
                End With
            End If
        End If

        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Shows the general report help over PanelValues, with the picker hidden. It does nothing
    ''' while the report help is already up or while filter help is showing. The help key is "R04",
    ''' "R40" when bAuditReport is set, or "R41" when bAuditRecap is set; since the recap test comes
    ''' last, it wins when both flags are set.
    ''' </summary>
    Private Sub psubHelpdouse()

        If bIHaveShownReportsInfo Then Exit Sub

        If bIJustDisplayedFieldValue Then Exit Sub

        lblDP1.Visible = False
        DP1.Visible = False

        qRTBTemp.Visible = False
        qlblRTB.Visible = False

        Me.Refresh()

        Dim sHelpText As String = "R04"
        If bAuditReport Then
            sHelpText = "R40"
        End If
        If bAuditRecap Then
            sHelpText = "R41"
        End If

        ' The height leaves room below the help for qlblRTB, plus one pixel.
        qsubRTBHelp(PanelValues.Left, PanelValues.Top, PanelValues.Width, (PanelValues.Height + 1 - qlblRTB.Height), sHelpText, smMouseRightClick & " mouse for more Help")

        qRTBTemp.SelectionStart = 0
        qRTBTemp.ContextMenu = ContextMenu1

        ' Marks the report help as up; psubF1 reads this to switch to box help on the next press,
        ' and psubBoxAndFieldHelp clears it.
        bIHaveShownReportsInfo = True

        qRTBTemp.Visible = True
        qlblRTB.Visible = True
        bDisplayingDateHelp = False

        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Inserts a line in the active input through QsubEditAdd, which works on the shared qBox, so
    ''' qBox must be set first. bLetMeThrough is true only around the Focus call, so handlers that
    ''' read it see it set only for this focus change.
    ''' </summary>
    Private Sub psubF2()

        'line insert
        If btnF2.Enabled = False Then Exit Sub

        If bUpdatingFieldValues Then
            ' With no list entry selected (index 0), nothing happens.
            If iLboxNumber > 0 Then
                qBox = tboxValues
                QsubEditAdd()

                lboxFields.SelectedIndex = iLboxNumber
                bLetMeThrough = True
                tboxValues.Focus()
                bLetMeThrough = False
            End If
        ElseIf bUpdatingTBoxValues Then
            'taken care of in receiving module
            qBox = balBoxes(iTbox)
            QsubEditAdd()

            bLetMeThrough = True
            qBox.Focus()
            bLetMeThrough = False
        End If

    End Sub
    ''' <summary>
    ''' Sets imError to the first of boxes 1 to 12 whose Tag is "Error", or leaves it at 0 if no box
    ''' is tagged.
    ''' </summary>
    Private Sub psubTestTag()

        Dim iBoxNumber As Integer

        'test for a "tagged" error
        imError = 0
        For iBoxNumber = 1 To 12
            If CType(balBoxes(iBoxNumber), TextBox).Tag Is "Error" Then
                imError = iBoxNumber
                Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' Checks each from/through pair n, using box 2n-1 as the from date and box 2n as the through
    ''' date. Each date goes through ChangeToMDY; the result is kept for printing in saDatesPrint
    ''' and in comparable form in saDates. "Any Date" becomes the earliest value for a from date and
    ''' the far-future literal for a through date. Then the report title is checked, and for report
    ''' 97 or an audit recap, the projection span.
    ''' </summary>
    Private Sub psubTestDates()

        imError = 0
        bOkayToCreate = False

        Dim iCount As Integer = 0
        Dim qBox As TextBox
        Dim sFrom, sThru As String
        sFrom = "" : sThru = ""

        For iCount = 1 To 6
            ' A pair is checked only when its through box comes before the title box. With 14
            ' boxes (title at 13) all six pairs pass, since 12 < 13; with 10 boxes only pairs 1 to
            ' 4 pass, since 10 < 9 fails.
            If iCount * 2 < (balBoxes.Count - 1) Then
                'one less than the total number of date tboxes
                qBox = balBoxes((iCount * 2) - 1)
                If iCount = 1 Then
                    sFrom = ChangeToMDY(qBox.Text)
                Else
                    sFrom = ChangeToMDY(qBox.Text)
                End If
                saDatesPrint(iCount, 1) = sFrom
                If sFrom = "Any Date" Then
                    saDates(iCount, 1) = modDateYYYY(" ")
                Else
                    saDates(iCount, 1) = modDateYYYY(sFrom)
                End If
                qBox = balBoxes(iCount * 2)
                If iCount = 1 Then
                    sThru = ChangeToMDY(qBox.Text)
                Else
                    sThru = ChangeToMDY(qBox.Text)
                End If
                saDatesPrint(iCount, 2) = sThru
                If sThru = "Any Date" Then
                    saDates(iCount, 2) = modDateYYYY("12/31/2199")
                Else
                    saDates(iCount, 2) = modDateYYYY(sThru)
                End If
                ' This compares the strings from modDateYYYY, so their order must follow date
                ' order. The first failing pair sets imError to its number and stops the loop,
                ' leaving that pair's sFrom and sThru for the message.
                If saDates(iCount, 1) <= saDates(iCount, 2) Then
                    imError = 0
                Else
                    imError = iCount
                    Exit For
                End If
            End If
        Next

        If imError = 0 Then
            'test report title
            qBox = balBoxes(balBoxes.Count - 1)
            ' For report 97, a blank or "0" title becomes "00", so it passes the blank test below.
            If imReportNumber = 97 AndAlso (Trim(qBox.Text) = "" Or Trim(qBox.Text) = "0") Then
                'backwards compatibility
                qBox.Text = "00"
            End If
            ' Code 7 is the title error; it is set when the title is blank or the last from date
            ' read is a single space.
            If Trim(qBox.Text) = vbNullString Or sFrom = " " Then
                imError = 7
            End If
        End If

        If imError = 0 Then
            bOkayToCreate = True
        Else
            'Error message, calculate from date is greater than calculate through date
            Dim sError As String = ""
            Dim sTitle As String = "Date Range Error"
            Select Case imError
                Case 1
                    sError = "Calculate"
                Case 2
                    sError = "Begin"
                Case 3
                    sError = "Review"
                Case 4
                    sError = "Alternate Begin"
                Case 5
                    sError = "Take Prior Thru"
                Case 6
                    sError = "Disposal"
                Case 7
                    sError = "Report Title can not be blank."
                    sTitle = "Report Title error."
            End Select
            ' imError is restored after the message box, so psubF4 gets the pair number. It turns
            ' pair n into box 2n-1: pair 3 sends focus to box 5, and code 7 to box 13.
            Dim SaveimError As Integer = imError
            If imError <> 7 Then
                sError &= " From date: " & ShowAnyDate(sFrom) & " is greater than Through date: " & ShowAnyDate(sThru)
            End If
            qfunMsgBox(sTitle & smFeed & smFeed & sError, "Error", "K", "K", "1")
            imError = SaveimError
            ' On a title error the box is reset to sMyReportName.
            If imError = 7 Then tboxReportName.Text = sMyReportName
            Exit Sub
        End If

        If bOkayToCreate Then
            ' When bEOM is set, the projection span check below is skipped.
            If bEOM Then
                sFrom = saDates(1, 1).Substring(0, 6)
                sThru = saDates(1, 2).Substring(0, 6)
                Exit Sub
            End If

            If imReportNumber = 97 Or bAuditRecap Then
                'test for projection date span

                Dim dFromDate03 As Date = modGetDate(tboxCalcFrom.Text, True)
                Dim dThruDate03 As Date = modGetDate(tboxCalcThru.Text, True)
                'calculate months between the two dates
                Dim lNumberofMonths As Long = modCalcTime(dFromDate03, dThruDate03, 1) + 1

                If lNumberofMonths > 37 And imReportNumber = 97 Then
                    Dim sHelpText As String = "Calculate From date can be the current or a future date." & smFeed
                    sHelpText &= "Calculate Through date must be equal to or greater than the From date." & smFeed
                    sHelpText &= "Together, they create a projection period for virtually any future point in time." & smFeed
                    sHelpText &= "The maximum length of any period, however, is limited to 37 months." & smFeed & smFeed
                    sHelpText &= "To obtain results for a " & lNumberofMonths & " month period, run the report multiple" & smFeed
                    sHelpText &= "times, using appropriate From and Through dates for each run." & smFeed
                    qfunMsgBox(sHelpText, "Projection date range error.  Period exceeds maximum.", "K", "K", "1")
                    bOkayToCreate = False
                    imError = 1
                    Exit Sub
                End If
                'load months spaced for future printing
                imProjectionMonths = lNumberofMonths
            End If

        End If

    End Sub
    ''' <summary>
    ''' Runs validation in a fixed order: report help, leaving fields and boxes, tags, dates, then
    ''' subtotals. Each step runs only while imError is still zero. On success it runs the reports;
    ''' on failure it moves focus to the input at fault.
    ''' </summary>
    Private Sub psubF4()
        'prints report(s)

        Dim sHelpText As String = ""
        lblError.Visible = False

        psubHelpdouse()
        psubLeaveFields()

        lboxFields.SelectedIndex = -1 'to take that (screen help) off

        psubleaveBoxes()

        psubTestTag()
        If imError > 0 Then
            ' A tag error is already a box number, unlike a date error, which is converted below.
            iTbox = imError
        End If

        If imError = 0 Then
            psubTestDates()
            'test date spans
            If bOkayToCreate = False Then imError = imError * 2 - 1 'sends them to the first date tbox in error
        End If

        If imError = 0 Then
            If bmMySubtotals Then
                If Trim(TBoxMySubtotals.Text) = "" Then
                    TBoxMySubtotals.Text = ""
                End If

                ' Any nonzero result becomes 999, which the error branch uses to focus
                ' TBoxMySubtotals instead of a date box.
                imError = modfunTHRIFTYTestMySubtotalValues(Me, TBoxMySubtotals.Text, "")
                If imError <> 0 Then
                    imError = 999
                End If
            End If
        End If


        If imError = 0 Then

            'reset any carry forward data.

            bIsOutputMatrix = False
            bIsOutputMatrixOneLine = False
            iMatrixCounter = 0
            bFinalMonthWasCalculated = True
            bAuditRecapWasTrue = False
            bAuditRecapDetail = False

        End If

        ' Saved here and put back after the run, so changes made while reports run do not carry
        ' into the next run.
        Dim SwHICHGLTOALLOCATEANDEXPANDSave As String = sWhichGLtoAllocateAndExpand

        If imError = 0 Then
            'ok to go on

            'create reports

            If bEOM Then
                psubSaveNotes()
            End If

            Dim iCount As Integer
            ' The loop body always runs exactly once.
            For iCount = 0 To 0
                'looping variable, leave in for future use
                If PanelHistory.Visible = False Then
                    RB1.Checked = True
                End If
                bWasFileExpanded = False
                bRunReportAgain = False
                smCalculationThruDate = tboxCalcThru.Text
                bCreateMultipleExportRecords = False
                ' With more than one export month, the user is asked after a successful run
                ' whether to return to the options screen.
                If iExportCalculateMonths > 1 Then
                    bRunReportAgain = True
                End If
                salPage = New ArrayList 'just to make sure
                ' The calculation from and through dates are written to sProjectionDatesFile;
                ' salPage is then replaced so the run starts with an empty page list.
                salPage.Add(tboxCalcFrom.Text)
                salPage.Add(tboxCalcThru.Text)
                modDatasubSaveAnyFileNew(sProjectionDatesFile, "Calculation Dates", salPage, True)
                salPage = New ArrayList

                sReportError = ""

                Dim miMenu As MainMenu = MainMenu1
                ' The first menu is relabelled and the other three are hidden for the run; all
                ' four are restored after it.
                With miMenu
                    .MenuItems(0).Text = "~"
                    .MenuItems(1).Visible = False
                    .MenuItems(2).Visible = False
                    .MenuItems(3).Visible = False
                End With

                qsubDarken(Me, True)

                bmDidAnyAllocationsOccur = False 'reset to false; only true when used in RunReports or HistoryDoCreation routines
                imodPrintedReports = 0

                modPrintDocSettings = New System.Drawing.Printing.PageSettings

                alReportExport = New ArrayList

                ReDim dSpanTotals(8, 2)
                iExpandedRecords = 0
                bAlternateBeginDateMayCauseProblem = False
                MLV = New ArrayList
                MLVColumns = New ArrayList
                MLVText = ""
                bIToldThemAboutDetailUpload = False

                alFutureKeys = New ArrayList

                ' Everything after this call reads the run's results, such as bmThreadError,
                ' salPage and sReportError.
                oThread = New Thread(AddressOf psubThreadDoReports)
                qsubPBarStartoThread(Me, "Reports")

                ' Both recap flags were cleared before the run; if it set either of them,
                ' bAuditRecap is turned back on and both are cleared again.
                If bAuditRecapWasTrue Or bAuditRecapDetail Then
                    bAuditRecapWasTrue = False
                    bAuditRecapDetail = False
                    bAuditRecap = True
                End If

                If bmMyReportsIsActive Then
                    Try
                        ' Options 4 and 5 are copied into slots 0 and 1; any error, such as a
                        ' short array, is ignored.
                        smMyReportOptions(0) = smMyReportOptions(4)
                        smMyReportOptions(1) = smMyReportOptions(5)
                    Catch
                    End Try
                End If

                sWhichGLtoAllocateAndExpand = SwHICHGLTOALLOCATEANDEXPANDSave

                Me.Refresh()

                If imError > 0 Or bmCancelPBar Then
                    'something did not compute
                    bmWasAnUploadFileCreated = False
                End If

                If bmThreadError = True Then
                    qsubInternalError(Me.Name & ": Reports Thread routine", smThreadErrorMessage)
                    psubCleanUp()
                    qsubThrowError()
                    bmWasAnUploadFileCreated = False
                End If

                ' Screen output needs all of these: not sending to the printer, no cancel, no
                ' error, no report error, and at least one page line.
                If bmReportPrinter = False And bmCancelPBar = False Then
                    If imError = 0 Then
                        If sReportError = "" Then
                            'okay to print to "screen"

                            If salPage.Count > 0 Then
                                qsubPrintDocument(imTitleLines, "Report Viewer", False)
                                Me.Refresh()
                            End If
                        End If
                    End If
                End If

                If bmClipboardActive Then
                    If bmCancelPBar = False Then
                        If sReportError = "" Then
                            qsubViewClipboard()
                            Me.Refresh()
                        End If
                    End If
                End If

                'error reading and writing master file
                If imError <> 0 And sReportError <> "" Then
                    Dim sTitle As String = "Report error"
                    qfunMsgBox(sReportError, sTitle, "K", "K", "1")
                End If

                ' After a clean run the state is reset, and the form closes unless the user
                ' chooses to run again. psubCleanUp then runs once more whatever the outcome.
                If imError = 0 And bmCancelPBar = False Then
                    psubCleanUp()
                    Dim sRunAgain As String = "N"
                    If bRunReportAgain Then
                        sHelpText = "Do you want to use the Report Options screen again?" & smFeed & smFeed
                        sHelpText &= "Yes = Report Options screen" & smFeed
                        sHelpText &= "No = Exit" & smFeed
                        sRunAgain = qfunMsgBox(sHelpText, "Run again?", "YN", "Y", "")
                    End If
                    Me.Refresh()
                    If sRunAgain = "N" Then
                        psubClose()
                    End If
                End If

                psubCleanUp()

                ModForm.qsubMoveCursor(alMoveCursorArray)

                miMenu = MainMenu1
                With miMenu
                    .MenuItems(0).Text = sFileMenuText
                    .MenuItems(1).Visible = True
                    .MenuItems(2).Visible = True
                    .MenuItems(3).Visible = True
                End With

                qsubDarken(Me, False)

                With tboxReportName
                    .Focus()
                    .SelectionLength = 0
                    .SelectionStart = Len(.Text)
                End With

                If bEOM = False Then
                    psubHelpdouse()
                End If

            Next

        Else
            lboxFields.Focus()
            If bmMySubtotals And imError = 999 Then
                ActiveControl = TBoxMySubtotals
            Else
                ' imError here is a box number, from a tag error or from the 2n-1 conversion, and
                ' psubEnter puts that box into editing.
                Dim qBox As TextBox = balBoxes(imError)
                bUpdatingTBoxValues = True
                psubEnter(imError)
                ActiveControl = qBox
            End If
            Me.Focus()
        End If
        qsubMoveCursor(alMoveCursorArray) 'moves MyReports cursor bar & top line after Function Key 19
    End Sub
    ''' <summary>
    ''' Replaces every report collection with a new empty one and clears the matrix, journal and
    ''' clipboard state. Report 97 also resets its future-value lists. imError is reset to zero, so
    ''' callers must read it before calling this.
    ''' </summary>
    Private Sub psubCleanUp()

        'resets flags and variables
        imError = 0
        sReportError = ""
        salPage = New ArrayList
        alWork = New ArrayList
        sList = New ArrayList
        almRecords = New ArrayList
        salLines = New ArrayList
        almJVArray = New ArrayList
        almJVLineAmounts = New ArrayList
        smJVLineDebits = ""   'empty string
        smjvlineCredits = ""  'empty string
        alReportExport = New ArrayList
        alFutureKeys = New ArrayList
        sMatrixHeadings = New String(1) {} 'empty string
        dMatrixTotals = New Decimal(1, 1) {}   'zero
        MLV = New ArrayList
        MLVColumns = New ArrayList
        MLVText = ""
        psubPanelHistoryVisible()

        If imReportNumber = 97 Then
            alFutureExportRecords = New ArrayList
            alFAmount = New ArrayList
            alFThisPeriod = New ArrayList
            alFAccum = New ArrayList
            alFBalance = New ArrayList
            alFSalvage = New ArrayList
            alFEndedTerm = New ArrayList
        End If


        bmCancelPBar = False
        bmClipboardActive = False      'ready for a new report.
        modKillClipboard()


    End Sub
    ''' <summary>
    ''' Thread entry for a report run. bOkayToSaveMaster is cleared before psubDoReports runs, and
    ''' any exception goes to qsubThreadExError instead of escaping the worker thread.
    ''' </summary>
    Friend Sub psubThreadDoReports()
        'like it's name says.  A thread function that calls DoReports, the dirty worker function

        Try

            qsubPBarBeginoThread(Me)

            bOkayToSaveMaster = False

            psubDoReports()

            qsubPBarEndoThread()

        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Picks the file to copy from. Without additional reporting it is the field number plus 100.
    ''' With it, fields 9 to 11, 13, 14, 15 and 17 map to files 9 to 13, and imdescriptionFileField
    ''' keeps field plus 100. A file below 100 prompts the user: Yes keeps the mapped file, No
    ''' switches to field plus 100, and Cancel copies nothing. Example: field 14 maps to file 11;
    ''' answering No uses 114.
    ''' </summary>
    Private Sub psubF7()
        'copy from other file

        If BtnF7.Visible = False Then Exit Sub

        If bmAdditionalReporting = False Then
            imDescriptionFile = iFieldNumberValue + 100
        Else
            Select Case iFieldNumberValue
                Case Is = 9, 10, 11 'dept
                    imDescriptionFile = 9
                Case Is = 13
                    imDescriptionFile = 10
                Case Is = 14
                    imDescriptionFile = 11
                Case Is = 15
                    imDescriptionFile = 12
                Case Is = 17
                    imDescriptionFile = 13
                Case Else
                    imDescriptionFile = iFieldNumberValue + 100
            End Select
            imdescriptionFileField = iFieldNumberValue + 100
        End If

        Dim sBC As String = "Y"
        If imDescriptionFile < 100 Then
            Dim sHelpText As String = "Values can be copied from either the Description File or from records in the Master File." & smFeed
            sHelpText &= smFeed
            sHelpText &= "Copy from Description File?" & smFeed
            sHelpText &= "     No= copy from Master File records." & smFeed
            sHelpText &= smFeed
            sBC = qfunMsgBox(sHelpText, "Copy from which file?", "YNC", "Y", "")
            Me.Refresh()
        End If

        If sBC <> "C" Then
            If sBC = "N" Then
                imDescriptionFile = imdescriptionFileField
            End If
            Me.Cursor = Cursors.WaitCursor
            qsubDoing(True, "Reading file.")


            ' Multiple selections are allowed only while FormViewDescriptions is open; the chosen
            ' text comes back in smDescription.
            bOkayToCopyMultipleDescriptions = True
            Try
                Dim ModePIN = New FormViewDescriptions
                ModePIN.ShowDialog(Me)
                ModePIN.Dispose()
                imdescriptionFileField = 0
            Catch ex As Exception
                Me.Cursor = Cursors.Default
            End Try
            Me.Cursor = Cursors.Default
            bOkayToCopyMultipleDescriptions = False

            Dim sString As String = tboxValues.Text
            ' An empty smDescription leaves tboxValues unchanged. Otherwise the description goes
            ' on its own line, ending with smFeed.
            If smDescription <> vbNullString Then
                'Trailing zeros screw this up

                'should have no effect since no trailing zeros are present
                sString = modMakeNothing(sString) ' we are already in tboxValuesTextChanged so no need to turn that off
                'end of zero fix.

                If Len(sString) > 0 Then
                    ' A separator is added unless the existing text already ends with one.
                    ' The new description is then appended on its own line.
                    If Not sString.EndsWith(smFeed) Then
                        sString = sString & smFeed
                    End If
                    tboxValues.Text = sString & smDescription & smFeed
                Else
                    tboxValues.Text = smDescription & smFeed
                End If
            End If
            qsubDoing(False, " ")
        End If
        ' The caret is moved to the end of the text so the user continues after the added lines.
        tboxValues.SelectionLength = 0
        tboxValues.SelectionStart = Len(tboxValues.Text)
        tboxValues.Refresh()

        ModForm.qsubMoveCursor(alMoveCursorArray)
        tboxValues.Focus()
    End Sub
    ''' <summary>
    ''' Moves focus forward among the date and title boxes, with wrapping; nothing happens while
    ''' tboxValues has focus. When no box is current (iTbox 0), focus goes to box 3.
    ''' </summary>
    Private Sub psubNextBox()

        If bUpdatingTBoxValues Then
            If tboxValues.Focused = True Then
                'nop
            Else
                If iTbox = 0 Then
                    CType(balBoxes(3), TextBox).Focus()
                    Exit Sub
                End If
                ' The cast fails when the active control is not a TextBox, and the move is then
                ' skipped.
                Try
                    Dim qBox As TextBox = CType(Me.ActiveControl, TextBox)
                    Me.SelectNextControl(qBox, True, True, True, True)
                Catch ex As Exception
                    'ignore error
                End Try
            End If
        End If

    End Sub
    ''' <summary>
    ''' Moves focus back, with wrapping; when no box is current it starts at the title box, the last
    ''' entry in balBoxes.
    ''' </summary>
    Private Sub psubPriorBox()

        If bUpdatingTBoxValues Then
            If tboxValues.Focused = True Then
                'nop
            Else
                If iTbox = 0 Then
                    CType(balBoxes(balBoxes.Count - 1), TextBox).Focus()
                    Exit Sub
                End If
                Dim qBox As TextBox = CType(balBoxes(iTbox), TextBox)
                Me.SelectNextControl(qBox, False, True, True, True)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Exactly one of the two leave routines runs, chosen by whether field values are being edited.
    ''' </summary>
    Private Sub psubOtherClicks()

        'point of this is that clicks in non-input areas leaves any active input area
        If bUpdatingFieldValues Then psubLeaveFields()
        If bUpdatingFieldValues = False Then psubleaveBoxes()

    End Sub

    ''' <summary>
    ''' Steps the first six characters, read as a four-digit year and a two-digit month, by one
    ''' month. Month 12 stepping up becomes month 1 of the next year, and month 1 stepping down
    ''' becomes month 12 of the prior year. If the new year falls outside 1900 to 2199, the input is
    ''' returned unchanged. Otherwise the result is only six characters, so anything after the month
    ''' is dropped.
    ''' </summary>
    Private Function pfunBumpCalcDates(ByVal sDate As String, ByVal bUp As Boolean) As String

        ' The input must have at least six digit characters; a shorter or non-numeric string
        ' throws here.
        Dim iMM As Integer = CType(sDate.Substring(4, 2), Integer)
        Dim iYY As Integer = CType(sDate.Substring(0, 4), Integer)

        If bUp Then
            iMM = iMM + 1
            If iMM > 12 Then
                iMM = 1
                iYY = iYY + 1
            End If
        Else
            iMM = iMM - 1
            If iMM < 1 Then
                iMM = 12
                iYY = iYY - 1
            End If
        End If
        If iYY < 1900 Or iYY > 2199 Then
            Return sDate
        Else
            sDate = modZeroFill(iYY, 4) & modZeroFill(iMM, 2)
            Return sDate
        End If

    End Function

End Class
