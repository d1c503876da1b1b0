' Sets up and runs the report options screen for this form. psubInitialize fills balBoxes, an
' ordered list of the form's date text boxes plus the report name box. It loads the last
' calculation dates and reads bracketed tags in the report title to preset date ranges and the
' starting box. It also builds the field list and reapplies saved MyReports filters. psubF4
' validates the entries and saves the calculation dates back to the projection dates file. It then
' runs the reports on oThread, shows or reports the result, and restores the menu. When validation
' fails, the error number doubles as an index into balBoxes, so the order of that list must not
' change.
Imports System.Threading

Partial Public Class FormReportGL
    Inherits MasterForm

    Dim smjvlineCredits As String = ""
    ' Field number + 100 of the description file picked from the field list.
    Dim imdescriptionFileField As Integer = 0
    ''' <summary>
    ''' Copied from tboxCalcThru at the start of every report run in psubF4.
    ''' </summary>
    Dim smCalculationThruDate As String = ""

    ''' <summary>
    ''' Prepares every control and flag on the form before the user sees it, and must run before
    ''' psubF4 because psubF4 indexes balBoxes.
    ''' </summary>
    Private Sub psubInitialize()

        lblReportFormat.Text = ""
        lblReportFormat.Visible = False

        ' The MySubtotals defaults are only seeded when the report's title mentions MYSUBTOTALS
        ' and no MyReports entry is supplying its own settings; the DEQ application gets a
        ' different default order.
        If InStr(UCase(ModCustomer.samReports(0, 1)), "MYSUBTOTALS") > 0 Then
            If Not ModCustomer.bmMyReportsIsActive Then
                If smAPPSubU = "DEQ" Then
                    TBoxMySubtotals.Text = "10,9,11"
                Else
                    TBoxMySubtotals.Text = "9,10,11"
                End If
                modsubTHRIFTYInitializeMySubtotals(tboxReportName, lboxFields, lblFields, lblGoNow, LabelSubtotals, TBoxMySubtotals, ToolTip1)
            End If
        End If

        ' Report 3, MyReports and MySubtotals runs switch to report number 98 whenever allocation
        ' is on, so later code sees 98 rather than the original number.
        If imReportNumber = 3 Or ModCustomer.bmMyReportsIsActive Or bmMySubtotals Then
            If bmAllocate Then
                imReportNumber = 98
            End If
        End If

        bmWasAnUploadFileCreated = False

        psubGetJVDisplay()

        ' Index positions matter: 1 and 2 are calc From/Thru, 3 and 4 acquisition, 5 and 6 review,
        ' 7 and 8 alternate begin, 9 and 10 take prior, 11 and 12 disposed, and 13 is the report
        ' name. Both the title tags below and psubF4's error focus look boxes up by these numbers.
        balBoxes = New ArrayList
        With balBoxes
            .Add(tboxValues)
            .Add(tboxCalcFrom)
            .Add(tboxCalcThru)
            .Add(tboxAcqFrom)
            .Add(tboxAcqThru)
            .Add(tboxReviewFrom)
            .Add(tboxReviewThru)
            .Add(tboxAltBeginFrom)
            .Add(tboxAltBeginThru)
            .Add(tboxTakePriorFrom)
            .Add(tboxTakePriorThru)
            ' With no disposed field (length 0) the disposed boxes are disabled and hidden but
            ' still added, which keeps the report name box at index 13.
            If iaFLen(21) = 0 Then
                tboxDisposedFrom.Enabled = False
                tboxDisposedThru.Enabled = False
                PanelDisposed.Visible = False
            End If
            .Add(tboxDisposedFrom)
            .Add(tboxDisposedThru)
            .Add(tboxReportName)
        End With

        Dim iTest As Integer = balBoxes.Count - 1
        If bmMySubtotals Then
            iTest -= 1
        End If

        Dim tbTest As TextBox
        For iBox As Integer = 2 To iTest
            tbTest = CType(balBoxes.Item(iBox), TextBox)
        Next

        ToolTip1.SetToolTip(tboxCalcFrom, "The date to begin calculations, which is included. " + ModData.smFeed +
                            " Click for calendar selection. ")
        ToolTip1.SetToolTip(tboxCalcThru, "The date to end calculations, which is included. " + ModData.smFeed +
                             " Click for calendar selection. ")
        If imReportNumber <> 99 Then
            ToolTip1.SetToolTip(tboxReportName, " Temporarily change the title for this report.")
            ToolTip1.SetToolTip(lblReportName, " The title at the top of the report, which can be changed for this reporting session.")
        End If

        If imReportNumber = 97 Or imReportNumber = 99 Then
            LabelPrintRecords.Visible = False
            LabelPrintTotals.Visible = False
            LabelCRTRecords.Visible = False
            LabelCRTTotals.Visible = False
            LabelSendToPrinter.Visible = False
        End If

        Dim sToday As String = smDate
        RBExpandNo.Checked = True

        salPage = New ArrayList
        ' At least two saved entries are needed; otherwise both calculation boxes fall back to
        ' today's date. psubF4 writes the current From and Thru pair to this same file before each
        ' run.
        salPage = modDataFunReadAnyFileNew(sProjectionDatesFile, "Dates")
        If salPage.Count > 1 Then
            tboxCalcFrom.Text = salPage.Item(0)
            tboxCalcThru.Text = salPage.Item(1)
            salPage = New ArrayList
        Else
            tboxCalcFrom.Text = ShowAnyDate(smDate)
            tboxCalcThru.Text = ShowAnyDate(smDate)
        End If

        'set defaults
        saDates(1, 1) = modDateYYYY(ChangeToMDY(tboxCalcFrom.Text))
        ' The default calc range is kept in saDates in year-first form.
        saDates(1, 2) = modDateYYYY(ChangeToMDY(tboxCalcThru.Text))

        ' The year is taken from characters 7 to 10 of smDate, so smDate is assumed to be in
        ' MM/DD/YYYY layout.
        lblCalcDate1.Text = modFunGetAlphaMonth(sToday) + " " + sToday.Substring(6, 4)
        lblCalcDate2.Text = lblCalcDate1.Text

        Dim ipos As Integer = 0
        Dim sTitle As String = ModCustomer.samReports(0, 1)
        ' Tags are matched without regard to case, so "[eom" also turns on end-of-month mode.
        ipos = InStr(1, sTitle, "[EOM", CompareMethod.Text)
        If ipos > 0 Then
            ModCustomer.bEOM = True
        End If

        ' Tags are tried in a fixed order and only the first match applies: Set Calc gives start
        ' box 1, Set Review 5, Set Begin or Set Acquire 3, Set Disposal 11. Except for Set Calc,
        ' the matched range is prefilled from the calc dates and shaded light yellow.
        ipos = InStr(1, sTitle, "[Set Calc", CompareMethod.Text)
        If ipos > 0 Then ipos = 1

        If ipos = 0 Then
            ipos = InStr(1, sTitle, "[Set Review", CompareMethod.Text)
            If ipos > 0 Then
                ipos = 5
                tboxReviewFrom.Text = ShowAnyDate(tboxCalcFrom.Text)
                tboxReviewFrom.BackColor = Color.LightYellow
                tboxReviewThru.Text = ShowAnyDate(tboxCalcThru.Text)
                tboxReviewThru.BackColor = Color.LightYellow
            End If

            If ipos = 0 Then
                ipos = InStr(1, sTitle, "[Set Begin", CompareMethod.Text)
                If ipos = 0 Then
                    ipos = InStr(1, sTitle, "[Set Acquire", CompareMethod.Text)
                End If
                If ipos > 0 Then
                    ipos = 3
                    tboxAcqFrom.Text = ShowAnyDate(tboxCalcFrom.Text)
                    tboxAcqFrom.BackColor = Color.LightYellow
                    tboxAcqThru.Text = ShowAnyDate(tboxCalcThru.Text)
                    tboxAcqThru.BackColor = Color.LightYellow
                End If
            End If

            If ipos = 0 Then
                ipos = InStr(1, sTitle, "[Set Disposal", CompareMethod.Text)
                If ipos > 0 Then
                    ipos = 11
                    tboxDisposedFrom.Text = ShowAnyDate(tboxCalcFrom.Text)
                    tboxDisposedFrom.BackColor = Color.LightYellow
                    tboxDisposedThru.Text = ShowAnyDate(tboxCalcThru.Text)
                    tboxDisposedThru.BackColor = Color.LightYellow
                End If
            End If

        End If

        ' The number picked above indexes balBoxes directly; for example, "[Set Disposal" gives
        ' 11, so the cursor starts in tboxDisposedFrom. With no tag the report name box is used.
        If ipos > 0 Then
            bStartBox = CType(balBoxes.Item(ipos), TextBox)
        Else
            bStartBox = tboxReportName
        End If

        ' For a title "Summary [printed in Landscape]" the bracket is at position 9, so
        ' Substring(0, 8) keeps "Summary " with its trailing space. A title that starts with "["
        ' is kept whole, and report 97 keeps whatever smReportTitle already held.
        If imReportNumber <> 97 Then
            'Eliminate subtitle from report (usually [printed in Landscape]).  
            '    It is used when the report is stored 
            ipos = InStr(1, sTitle, "[", CompareMethod.Text)
            If ipos > 1 Then
                smReportTitle = sTitle.Substring(0, ipos - 1)
            Else
                smReportTitle = sTitle
            End If
        End If

        tboxReportName.Text = smReportTitle

        ' Audit flags left over from an earlier report are cleared unless this title names an
        ' audit report.
        If InStr(UCase(smReportTitle), "AUDIT REPORT") <= 0 Then
            bAuditReport = False
            bAuditRecap = False
        End If

        ' Journal voucher, disposal and tag number reports are limited to a single run.
        If InStr(UCase(smReportTitle), "JOURNAL VOUCHER") > 0 Or
           InStr(UCase(smReportTitle), "DISPOSAL") > 0 Or
           InStr(UCase(smReportTitle), "TAG NUMBER") > 0 Then
            bThisReportCanHaveMultiples = False
        End If
        sMyReportName = smReportTitle

        lblCalc.Text = " Calculate " & ModCustomer.modAmoType

        ' The field list is only built outside end-of-month mode and outside the U02 application.
        ' Only fields with a nonzero length appear, and one-digit numbers get three spaces while
        ' two-digit numbers get one, so the names line up. Fields 24 to 29 are labelled as
        ' calculated.
        If Not ModCustomer.bEOM And smAPPU <> "U02" Then
            salFields = New ArrayList
            With salFields
                .Add("Click a field to view its Filter types.")
                'fld01 through fld30
                If iaFLen(1) > 0 Then
                    .Add("1   " + saFName(1))
                End If
                If iaFLen(2) > 0 Then
                    .Add("2   " + saFName(2))
                End If
                If iaFLen(4) > 0 Then
                    .Add("4   " + saFName(4))
                End If
                If iaFLen(5) > 0 Then
                    .Add("5   " + saFName(5))
                End If
                If iaFLen(6) > 0 Then
                    .Add("6   " + saFName(6))
                End If
                If iaFLen(7) > 0 Then
                    .Add("7   " + saFName(7))
                End If
                If iaFLen(9) > 0 Then
                    .Add("9   " + saFName(9))
                End If
                If iaFLen(10) > 0 Then
                    .Add("10 " + saFName(10))
                End If
                If iaFLen(11) > 0 Then
                    .Add("11 " + saFName(11))
                End If
                If iaFLen(13) > 0 Then
                    .Add("13 " + saFName(13))
                End If
                If iaFLen(14) > 0 Then
                    .Add("14 " + saFName(14))
                End If
                If iaFLen(15) > 0 Then
                    .Add("15 " + saFName(15))
                End If
                If iaFLen(16) > 0 Then
                    .Add("16 " + saFName(16))
                End If
                If iaFLen(17) > 0 Then
                    .Add("17 " + saFName(17))
                End If
                If iaFLen(19) > 0 Then
                    .Add("19 " + saFName(19))
                End If
                If iaFLen(20) > 0 Then
                    .Add("20 " + saFName(20))
                End If
                If iaFLen(22) > 0 Then
                    .Add("22 " + saFName(22))
                End If
                If iaFLen(24) > 0 Then
                    .Add("24 " + saFName(24) + " (Calculated)")
                End If
                If iaFLen(25) > 0 Then
                    .Add("25 " + saFName(25) + " (Calculated)")
                End If
                If iaFLen(26) > 0 Then
                    .Add("26 " + saFName(26) + " (Calculated)")
                End If
                If iaFLen(27) > 0 Then
                    .Add("27 " + saFName(27) + " (Calculated)")
                End If
                If iaFLen(28) > 0 Then
                    .Add("28 " + saFName(28) + " (Calculated)")
                End If
                If iaFLen(29) > 0 Then
                    .Add("29 " + saFName(29) + " (Calculated)")
                End If
                If iaFLen(30) > 0 Then
                    .Add("30 " + saFName(30))
                End If
            End With

            For ipos = 0 To salFields.Count - 1
                lboxFields.Items.Add(salFields(ipos))
            Next
        Else
            'panel values not necessary
            'panel fields not necessary
            PanelAcq.Visible = False
            PanelDisposed.Visible = False
            PanelFields.Visible = False
            PanelValues.Visible = False
            iTbox = 1
            lblNavigate.Visible = False
            LabelF1.Text = ModLabel.modLabelSetText(LabelF1, "Screen Help  F1")
            LabelF1.Visible = True
            If ModCustomer.bEOM Then
                lblCalcDate1.Visible = False
                lblCalcDate2.Visible = False
                btnCalcThruPrior.Visible = False
                btnCalcThruNext.Visible = False
            End If
        End If

        RB1.Checked = True
        RB2.Checked = False

        alHistoryFiles = New ArrayList

        psubPanelHistoryVisible()

        ' With the history panel hidden, the panels below it move up by its height and Disposed
        ' takes the freed space.
        If Not bmCreateHistory Then
            PanelAcq.Top -= PanelHistory.Height
            PanelDisposed.Top -= PanelHistory.Height
            PanelDisposed.Height += PanelHistory.Height
        End If

        ' Each saved filter is split on smdot; within a filter, the piece before the first
        ' smsquare is the field number and the rest are values. For "5", "A", "B" joined by
        ' smsquare, field 5 receives "A" and "B", each followed by smFeed. Fields outside 1 to
        ' imMaxFields, with zero length or of date type are skipped.
        If ModCustomer.bmMyReportsIsActive Then
            If Trim(ModCustomer.smMyReportFilters) <> "" Then
                'set Filters
                Dim saT() As String
                saT = Split(ModCustomer.smMyReportFilters, smdot, , CompareMethod.Text)
                For ipos = 0 To UBound(saT, 1)
                    If Trim(saT(ipos)) <> "" Then
                        ' A filter whose field number is not numeric, or that fails in any other
                        ' way, is silently skipped and the remaining filters still load.
                        Try
                            Dim SATT() As String = Split(saT(ipos), smsquare, , CompareMethod.Text)
                            Dim iFld As Integer = CInt(SATT(0))
                            If iFld > 0 And iFld < imMaxFields + 1 Then
                                'assume date is removed when report is created
                                If iaFLen(iFld) > 0 Then
                                    If saFType(iFld) <> "D" Then
                                        If UBound(SATT) > 0 Then
                                            Dim sTemp As String = ""
                                            For j = 1 To UBound(SATT)
                                                sTemp += SATT(j) + smFeed
                                            Next
                                            psubDisplaySearchFields(iFld, sTemp)
                                        End If
                                    End If
                                End If
                            End If
                        Catch

                        End Try
                    End If
                Next ipos
            End If
        End If

    End Sub

    ''' <summary>
    ''' Handles F4: validates the screen, then generates the reports or sends focus to the first box
    ''' in error.
    ''' </summary>
    Private Sub psubF4()
        'prints report(s)

        Dim sHelpText As String = ""
        lblError.Visible = False

        ' Pending field and box edits are committed before any test reads them.
        psubHelpdouse()
        psubLeaveFields()

        lboxFields.SelectedIndex = -1 'to take that (screen help) off

        psubleaveBoxes()

        ' A tag error sets both imError and iTbox, and skips all the tests that follow.
        psubTestTag()
        If imError > 0 Then
            iTbox = imError
        End If

        ' A failing date span maps its range number n to box 2n-1 in balBoxes; for example, 3
        ' becomes 5, tboxReviewFrom.
        If imError = 0 Then
            psubTestDates()
            'test date spans
            If bOkayToCreate = False Then imError = imError * 2 - 1 'sends them to the first date tbox in error
        End If

        ' Any nonzero MySubtotals result becomes 999, a value outside balBoxes that the error
        ' branch below checks to focus TBoxMySubtotals instead. Whitespace-only text is emptied
        ' before the test.
        If imError = 0 Then
            If bmMySubtotals Then
                If Trim(TBoxMySubtotals.Text) = "" Then
                    TBoxMySubtotals.Text = ""
                End If

                imError = modfunTHRIFTYTestMySubtotalValues(Me, TBoxMySubtotals.Text, "")
                If imError <> 0 Then
                    imError = 999
                End If
            End If
        End If


        ' State left over from a previous run is cleared before new reports are built.
        If imError = 0 Then

            'reset any carry forward data.

            bIsOutputMatrix = False
            bIsOutputMatrixOneLine = False
            iMatrixCounter = 0
            bFinalMonthWasCalculated = True
            bAuditRecapWasTrue = False
            bAuditRecapDetail = False

        End If

        ' The report run can change sWhichGLtoAllocateAndExpand, so it is saved here and put back
        ' after the thread.
        Dim SwHICHGLTOALLOCATEANDEXPANDSave As String = sWhichGLtoAllocateAndExpand

        If imError = 0 Then
            'ok to go on

            'create reports

            If bEOM Then
                psubSaveNotes()
            End If

            Dim iCount As Integer
            ' Runs exactly once.
            For iCount = 0 To 0
                'looping variable, leave in for future use
                If PanelHistory.Visible = False Then
                    RB1.Checked = True
                End If
                bWasFileExpanded = False
                bRunReportAgain = False
                smCalculationThruDate = tboxCalcThru.Text
                bCreateMultipleExportRecords = False
                ' A multi-month export marks the run for the "run again" question after success.
                If iExportCalculateMonths > 1 Then
                    bRunReportAgain = True
                End If
                salPage = New ArrayList 'just to make sure
                salPage.Add(tboxCalcFrom.Text)
                salPage.Add(tboxCalcThru.Text)
                modDatasubSaveAnyFileNew(sProjectionDatesFile, "Calculation Dates", salPage, True)
                salPage = New ArrayList

                sReportError = ""

                ' While reports run, the first menu's text becomes "~" and the other three are
                ' hidden; the same items are restored after cleanup.
                Dim miMenu As MainMenu = MainMenu1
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

                ' ReDim without Preserve gives fresh zeroed span totals, 9 by 3, for this run.
                ReDim dSpanTotals(8, 2)
                iExpandedRecords = 0
                bAlternateBeginDateMayCauseProblem = False
                MLV = New ArrayList
                MLVColumns = New ArrayList
                MLVText = ""
                bIToldThemAboutDetailUpload = False

                alFutureKeys = New ArrayList

                ' Everything after this reads flags and salPage set by psubThreadDoReports, so it
                ' depends on the report work having finished.
                oThread = New Thread(AddressOf psubThreadDoReports)
                qsubPBarStartoThread(Me, "Reports")

                ' If either recap flag was raised during the run, both are cleared and bAuditRecap
                ' is turned back on for the next run.
                If bAuditRecapWasTrue Or bAuditRecapDetail Then
                    bAuditRecapWasTrue = False
                    bAuditRecapDetail = False
                    bAuditRecap = True
                End If

                ' MyReports option slots 4 and 5 are copied back into 0 and 1; a missing slot is
                ' ignored.
                If bmMyReportsIsActive Then
                    Try
                        smMyReportOptions(0) = smMyReportOptions(4)
                        smMyReportOptions(1) = smMyReportOptions(5)
                    Catch
                    End Try
                End If

                sWhichGLtoAllocateAndExpand = SwHICHGLTOALLOCATEANDEXPANDSave

                Me.Refresh()

                ' An error or a cancel means no upload file counts as created.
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

                ' The on-screen viewer opens only when output is not going to the printer, nothing
                ' was cancelled, no error was raised, and salPage holds at least one line.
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
                    qfunMsgBox(sReportError, "Report error", "K", "K", "1")
                End If

                ' After a clean run the form closes unless the user, asked because a rerun was
                ' flagged, answers Yes to return to the options screen.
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

                ' Focus returns to the report name with the caret at the end of the text.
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
            ' The error number indexes balBoxes; for example, 3 focuses tboxAcqFrom.
            ' bUpdatingTBoxValues is raised before psubEnter is called with the same index.
            lboxFields.Focus()
            If bmMySubtotals And imError = 999 Then
                ActiveControl = TBoxMySubtotals
            Else
                Dim qBox As TextBox = balBoxes(imError)
                bUpdatingTBoxValues = True
                psubEnter(imError)
                ActiveControl = qBox
            End If
            Me.Focus()
        End If
        qsubMoveCursor(alMoveCursorArray) 'moves MyReports cursor bar & top line after Function Key 19
    End Sub

End Class
