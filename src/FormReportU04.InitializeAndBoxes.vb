' Sets up and runs the report options screen. psubInitialize fills the date and filter controls
' from tags in the report title, a saved projection-dates file and any saved My Reports filters,
' and psubMyMainMenu builds the screen's menu. The ordered list balBoxes is the index the methods
' share: iTbox, the start box chosen from title tags and the validation rules in psubleaveBoxes
' all go by position in it. Each row of lboxFields begins with a field number, which
' psubDisplaySearchFields parses to find and mark rows that hold a filter. The enter and leave
' handlers show the date picker, restore "Any Date", validate dates and enable the output labels
' according to imError, setting bLetMeThrough around those changes.
Partial Public Class FormReportU04
    Inherits MasterForm

    ''' <summary>
    ''' Order matters inside: balBoxes must exist before a title tag picks a start box by index, and
    ''' lboxFields must be filled before saved My Reports filters are shown, because
    ''' psubDisplaySearchFields looks their rows up in it.
    ''' </summary>
    Private Sub psubInitialize()

        lblReportFormat.Text = ""
        lblReportFormat.Visible = False

        ' MYSUBTOTALS in the first report title turns on the subtotal picker with a default field
        ' order, unless a saved My Report is active, in which case no defaults are applied here.
        If InStr(UCase(ModCustomer.samReports(0, 1)), "MYSUBTOTALS") > 0 Then
            If Not ModCustomer.bmMyReportsIsActive Then
                ' The DEQ sub-application lists field 10 before field 9; every other one uses
                ' 9,10,11.
                If smAPPSubU = "DEQ" Then
                    TBoxMySubtotals.Text = "10,9,11"
                Else
                    TBoxMySubtotals.Text = "9,10,11"
                End If
                modsubTHRIFTYInitializeMySubtotals(tboxReportName, lboxFields, lblFields, lblGoNow, LabelSubtotals, TBoxMySubtotals, ToolTip1)
            End If
        End If

        ' For report 3, an active My Report or subtotals, allocation mode switches the report
        ' number to 98, which the 97 to 99 check further down treats as an allocation report.
        If imReportNumber = 3 Or ModCustomer.bmMyReportsIsActive Or bmMySubtotals Then
            If bmAllocate Then
                imReportNumber = 98
            End If
        End If

        bmWasAnUploadFileCreated = False

        psubGetJVDisplay()

        ' Order is significant: index 0 is the values box, 1-2 the calculate dates, 3-4 acquire,
        ' 5-6 review, 7-8 alternate begin, 9-10 take prior, 11-12 disposed, and the report name
        ' comes last, so Count-1 is the name box.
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
            ' When field 21 has no length, the disposed boxes are disabled and their panel is
            ' hidden, with its height given to the take-prior panel. The boxes are still added so
            ' that later indexes keep their positions.
            If iaFLen(21) = 0 Then
                tboxDisposedFrom.Enabled = False
                tboxDisposedThru.Enabled = False
                PanelDisposed.Visible = False
                PanelTakePrior.Height += PanelDisposed.Height - 2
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

        ' Reports 97 and 99 hide the print and screen output labels.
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
        ' The projection dates file supplies saved calculate dates; with fewer than two entries,
        ' both boxes default to the current date.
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
        ' saDates row 1 keeps the calculate range as defaults, after the box text goes through
        ' ChangeToMDY and then modDateYYYY.
        saDates(1, 2) = modDateYYYY(ChangeToMDY(tboxCalcThru.Text))

        ' Substring(6, 4) takes the year, so smDate must be at least ten characters long with a
        ' four-digit year starting at index 6.
        lblCalcDate1.Text = modFunGetAlphaMonth(sToday) + " " + sToday.Substring(6, 4)
        lblCalcDate2.Text = lblCalcDate1.Text

        Dim ipos As Integer = 0
        Dim sTitle As String = ModCustomer.samReports(0, 1)
        ' Tag searches ignore case; [EOM only sets the flag and does not stop the [Set tags below
        ' from being checked.
        ipos = InStr(1, sTitle, "[EOM", CompareMethod.Text)
        If ipos > 0 Then
            ModCustomer.bEOM = True
        End If

        ' At most one [Set tag applies, checked in the order Calc, Review, Begin or Acquire,
        ' Disposal. Each maps to the balBoxes index of its From box (1, 5, 3, 11). Every tag
        ' except Calc also copies the calculate dates into its pair and tints that pair light
        ' yellow.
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

        ' With no [Set tag, the start box is the report name.
        If ipos > 0 Then
            bStartBox = CType(balBoxes.Item(ipos), TextBox)
        Else
            bStartBox = tboxReportName
        End If

        ' Report 97 keeps whatever smReportTitle already holds. Other reports cut the title before
        ' its first bracket: a [ at position 14 keeps Substring(0, 13), the first 13 characters
        ' including any trailing space. A bracket at position 1 keeps the whole title.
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

        ' The audit flags survive only for titles containing AUDIT REPORT.
        If InStr(UCase(smReportTitle), "AUDIT REPORT") <= 0 Then
            bAuditReport = False
            bAuditRecap = False
        End If

        ' These title words turn multiples off; nothing in this method turns them back on.
        If InStr(UCase(smReportTitle), "JOURNAL VOUCHER") > 0 Or
           InStr(UCase(smReportTitle), "DISPOSAL") > 0 Or
           InStr(UCase(smReportTitle), "TAG NUMBER") > 0 Then
            bThisReportCanHaveMultiples = False
        End If
        sMyReportName = smReportTitle

        lblCalc.Text = " Calculate " & ModCustomer.modAmoType

        ' Field filters are offered only outside end-of-month mode and outside U02; otherwise the
        ' else branch hides the filter and date-range panels.
        If Not ModCustomer.bEOM And smAPPU <> "U02" Then
            salFields = New ArrayList
            With salFields
                ' Row 0 is a prompt. Each later row starts with its field number padded to two
                ' characters ("9   " or "10 "), so Substring(0, 2) parses back to the number in
                ' psubDisplaySearchFields. Only the listed field numbers with a nonzero length
                ' appear.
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
                    ' Fields 24 through 29 are labelled as calculated.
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

            ' For reports 97 to 99 in allocation mode, the expand-allocation choice is shown.
            Select Case imReportNumber
                Case 97 To 99
                    If bmAllocate Then
                        psubSetLblReportFormat()
                    End If
            End Select
        Else
            'panel values not necessary
            'panel fields not necessary
            PanelAcq.Visible = False
            PanelReview.Visible = False
            PanelAltBegin.Visible = False
            PanelTakePrior.Visible = False
            PanelDisposed.Visible = False
            PanelFields.Visible = False
            PanelValues.Visible = False
            ' iTbox 1 selects tboxCalcFrom in balBoxes.
            iTbox = 1
            lblNavigate.Visible = False
            LabelF1.Text = ModLabel.modLabelSetText(LabelF1, "Screen Help  F1")
            LabelF1.Visible = True
            ' End-of-month mode hides the month labels and the prior/next buttons. psubMyMainMenu
            ' enables its Calculate entry from lblCalcDate1.Visible, so that entry reflects this
            ' only when the menu is built afterwards.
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

        ' Without history creation, the history panel's space is removed: the five lower panels
        ' move up and the freed height goes to the take-prior panel, or to the disposed panel
        ' under FXQ.
        If Not bmCreateHistory Then
            PanelAcq.Top -= PanelHistory.Height
            PanelReview.Top -= PanelHistory.Height
            PanelAltBegin.Top -= PanelHistory.Height
            PanelTakePrior.Top -= PanelHistory.Height
            PanelDisposed.Top -= PanelHistory.Height
            If smAPPSubU <> "FXQ" Then
                PanelTakePrior.Height += PanelHistory.Height
            Else
                PanelDisposed.Height += PanelHistory.Height
            End If
        End If

        ' Saved filters are entries separated by smdot; each entry is a field number followed by
        ' values separated by smsquare. An entry 5, A, B sets field 5 to A then B, each followed
        ' by smFeed. Out-of-range, zero-length and date fields, and entries without values, are
        ' skipped. A parse error such as a non-numeric field number drops only that entry.
        If ModCustomer.bmMyReportsIsActive Then
            If Trim(ModCustomer.smMyReportFilters) <> "" Then
                'set Filters
                Dim saT() As String
                saT = Split(ModCustomer.smMyReportFilters, smdot, , CompareMethod.Text)
                For ipos = 0 To UBound(saT, 1)
                    If Trim(saT(ipos)) <> "" Then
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

        ' Runs after every date box has its initial text.
        psubDisplayDays()

    End Sub
    ''' <summary>
    ''' Shows the expand-allocation label and radio buttons with one shared tooltip; RBExpandNo is
    ''' already checked by psubInitialize.
    ''' </summary>
    Private Sub psubSetLblReportFormat()

        Dim sToolTip As String = ""
        RBExpandYes.Visible = True
        RBExpandNo.Visible = True
        lblReportFormat.Width = 160
        lblReportFormat.Text = "Expand Allocation records?"
        lblReportFormat.Visible = True

        sToolTip = " Click Help(?) for an overview about Expanding Allocation records "
        sToolTip &= ModData.smFeed & " and why you might want to expand them. "
        ToolTip1.SetToolTip(lblReportFormat, sToolTip)
        ToolTip1.SetToolTip(RBExpandYes, sToolTip)
        ToolTip1.SetToolTip(RBExpandNo, sToolTip)

    End Sub
    ''' <summary>
    ''' Builds a fresh menu and merges it into MainMenu1 after clearing it, so calling it again
    ''' replaces the items rather than stacking them.
    ''' </summary>
    Private Sub psubMyMainMenu()
        Dim menu As New MainMenu

        Dim mnuBar1 As Menu.MenuItemCollection = menu.MenuItems
        ' The File bar copies its caption from the first menu of the main form.
        sFileMenuText = ModData.ModForm.MainMenu1.MenuItems.Item(0).Text
        mnuBar1.Add(sFileMenuText)

        Dim mi As Menu.MenuItemCollection = menu.MenuItems.Item(menu.MenuItems.Count - 1).MenuItems

        ' The journal voucher item appears in end-of-month mode or when the application code does
        ' not start with U; Substring(0, 1) needs smAPPU to be non-empty.
        If bEOM Or smAPPU.Substring(0, 1) <> "U" Then
            Me.JVMenu = New MenuItem("Set &Journal Voucher Display", New System.EventHandler(AddressOf JVMenu_Click))
            mi.Add(Me.JVMenu)
            mi.Add("-")
        End If

        mi.Add("E&xit.  Close Report Options screen", New System.EventHandler(AddressOf btnEscape_Click))

        mi = Nothing

        mnuBar1.Add(WBarEdit)
        'configure menu item "Window", used by all forms
        mnuBar1.Add("&Window")
        '
        Dim mnuWindow As Menu.MenuItemCollection = menu.MenuItems.Item(menu.MenuItems.Count - 1).MenuItems
        ' iw(0,0) records the index of the Window bar.
        iw(0, 0) = menu.MenuItems.Count - 1
        iw(0, 1) = menu.MenuItems.Item(iw(0, 0)).MenuItems.Count - 1
        ' The Window entry takes its caption from BtnF7 with the F7 text removed, and starts
        ' disabled.
        mnuWindow.Add("&" + Trim(BtnF7.Text.Replace("F7", "")), New System.EventHandler(AddressOf BtnF7_Click)).Enabled = False

        '   Add Help Menu Bar to the right (short cut characters: Alt-H  and in VFP ShiftAlt-H)
        iw(1, 0) = menu.MenuItems.Count - 1
        ' Both iw(1,0) and iw(1,1) are read before Help is added, so they address the Window bar
        ' and the F7 item just added; psubLeaveFields disables that item through them.
        iw(1, 1) = menu.MenuItems.Item(iw(1, 0)).MenuItems.Count - 1
        mnuBar1.Add("&Help")
        ' This gets all sub-menu items or menuitems off "The Help Menu" or iw(1,0) bar
        Dim mh As Menu.MenuItemCollection = menu.MenuItems.Item(menu.MenuItems.Count - 1).MenuItems

        mh.Add(WBarHelpFiles)
        mh.Add("-")

        mh.Add("Report &Options - enlarge view", New System.EventHandler(AddressOf lblnavigate_Click))
        mh.Add("-")

        Dim sWord As String = "&Calculate " + ModCustomer.modAmoType
        If ModCustomer.bEOM Then
            sWord = sWord + " &For/Through Date"
        Else
            sWord = sWord + " &From/Through Dates"
        End If

        ' The enabled state follows lblCalcDate1.Visible at the moment the menu is built.
        mh.Add(sWord, New System.EventHandler(AddressOf lblcalcdate1_Click)).Enabled = lblCalcDate1.Visible

        If smAPPU.Substring(0, 1) <> "U" Then
            mh.Add("Date and Field F&ilters", New System.EventHandler(AddressOf lblDisposedThru_DoubleClick))
        End If
        ' This entry is offered only for reports 97 and 99 in allocation mode.
        If bmAllocate AndAlso (ModCustomer.imReportNumber = 97 Or ModCustomer.imReportNumber = 99) Then
            mh.Add("&Expand Allocation records", New System.EventHandler(AddressOf lblReportFormat_Click))

        End If

        If ModCustomer.imReportNumber = 97 Then
            ' Reports 97 and 99 share lblFutureText_Click under different captions.
            mh.Add("Future &Projections", New System.EventHandler(AddressOf lblFutureText_Click))
        End If
        If ModCustomer.imReportNumber = 99 Then
            mh.Add("E&xport records", New System.EventHandler(AddressOf lblFutureText_Click))
        End If

        mh.Add("-")

        mh.Add(WBarAbout)

        mh = Nothing

        'Release existing menu
        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(menu)

    End Sub
    ''' <summary>
    ''' Opens the print preferences dialog only when qsubLock("P") leaves imError at 0. The unlock
    ''' happens only in that case, in the Finally block, so a failure inside the dialog still
    ''' disposes it and releases the lock.
    ''' </summary>
    Private Sub psubPrintPrefs()

        Cursor = Cursors.WaitCursor
        qsubLock("P")
        If imError = 0 Then
            Dim frm As New FormPrintPrefs
            Try
                frm.ShowDialog(Me)
            Catch ex As Exception
                ' Errors go to qsubInternalError with the form name and the exception text instead
                ' of being rethrown.
                Dim sForm As String = frm.Name
                Dim sError As String = Err.Description +
                    ModData.smFeed + ModData.smFeed +
                        ex.ToString + smFeed
                Dim sResult As String = "An error occurred trying to open (or while operating within) module: " +
                    sForm + ModData.smFeed
                qsubInternalError(sResult, sError)
            Finally
                frm.Dispose()
                ' Failures in Refresh and in the unlock are swallowed, so the cursor reset below
                ' still runs.
                Try
                    Me.Refresh()
                    qsubUnLock("P")
                Catch
                    'do nothing
                End Try
            End Try
        End If

        Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Resets the background that psubleaveBoxes tints on error, and shows the date picker only for
    ''' date boxes.
    ''' </summary>
    Private Sub psubEnterBox(ByVal bBox As TextBox)

        bBox.BackColor = Color.White

        LabelF1.Text = ModLabel.modLabelSetText(LabelF1, "Screen Help  F1")
        LabelF1.Visible = True

        Select Case bBox.Name
            Case "tboxReportName", "tboxValuesDisplay", "tboxValues"
                lblDP1.Visible = False
                DP1.Visible = False
            Case Else
                Try
                    ' The picker starts at the box's date; if modGetDate throws on the box text,
                    ' it falls back to smDate.
                    DP1.Value = modGetDate(bBox.Text, False)
                Catch
                    DP1.Value = modGetDate(smDate, True)
                End Try

                lblDP1.Visible = True
                DP1.Visible = True
        End Select

    End Sub
    Private Sub psubEnter(ByVal iTbox As Integer)


        Dim bBox As TextBox = CType(balBoxes.Item(iTbox), TextBox)

        ' Clears the Any Date placeholder so the user types into an empty box; psubleaveBoxes puts
        ' it back when an optional box is left blank.
        If bBox.Text = "Any Date" Then bBox.Text = Nothing


        psubEnterBox(bBox)
    End Sub
    ''' <summary>
    ''' Validates balBoxes(iTbox) only while bUpdatingTBoxValues is set, and clears that flag at the
    ''' end.
    ''' </summary>
    Private Sub psubleaveBoxes()
        lblError.Visible = False
        lblDP1.Visible = False
        DP1.Visible = False
        psubHelpdouse()
        LabelF1.Text = ModLabel.modLabelSetText(LabelF1, "Screen Help  F1")
        LabelF1.Visible = True

        If bUpdatingTBoxValues Then
            Dim bBox As TextBox = CType(balBoxes.Item(iTbox), TextBox)
            Dim sTest As String = Trim(bBox.Text)
            If UCase(sTest) = "ANY DATE" Then
                sTest = ""
                bBox.Text = ""
            End If
            ' Only boxes below the last index are dates. Indexes above 2 are optional ranges where
            ' blank means Any Date. At index 2 or below, a blank box sets imError 9.
            If iTbox < balBoxes.Count - 1 Then
                If Trim(sTest) = "" Then
                    If iTbox > 2 Then
                        sTest = "Any Date"
                    End If
                End If
            End If

            bBox.Text = sTest
            Dim aBox As TextBox = CType(balBoxes.Item(iTbox), TextBox)
            If iTbox < balBoxes.Count - 1 Then
                sTest = UCase(Trim(aBox.Text))
                If sTest <> "ANY DATE" And sTest <> Nothing Then
                    ' The result of modTestDate replaces the box text only when no error is set.
                    sTest = modTestDate(aBox.Text)
                Else
                    If iTbox > 2 Then
                        imError = 0
                        sTest = "Any Date"
                    Else
                        imError = 9
                    End If
                End If
                ' An error tints the box, tags it Error and shows the escape button.
                If imError > 0 Then
                    aBox.BackColor = FColors.LblError.BackColor
                    aBox.Tag = "Error"
                    btnEscape.Visible = True
                Else
                    aBox.Text = sTest
                    aBox.Tag = Nothing
                End If

                psubDisplayDays()
            End If
            psubTestTag()
            ' imError after psubTestTag decides whether the four output labels are enabled;
            ' bLetMeThrough stays set while they change.
            If imError > 0 Then
                bLetMeThrough = True
                ModLabel.modLabelEnable(LabelPrintRecords, False)
                ModLabel.modLabelEnable(LabelPrintTotals, False)
                ModLabel.modLabelEnable(LabelCRTRecords, False)
                ModLabel.modLabelEnable(LabelCRTTotals, False)
            Else
                ModLabel.modLabelEnable(LabelPrintRecords, True)
                ModLabel.modLabelEnable(LabelPrintTotals, True)
                ModLabel.modLabelEnable(LabelCRTRecords, True)
                ModLabel.modLabelEnable(LabelCRTTotals, True)

                lblError.Visible = False
                psubHelpdouse()
            End If
            bLetMeThrough = False
            bUpdatingTBoxValues = False
        End If

    End Sub
    ''' <summary>
    ''' Commits any filter value being typed, then clears and disables the value box.
    ''' </summary>
    Private Sub psubLeaveFields()

        lblError.Visible = False
        psubHelpdouse()

        BtnF7.Visible = False
        ' Disables the menu item at iw(1,0), iw(1,1) along with hiding BtnF7.
        MainMenu1.MenuItems.Item(iw(1, 0)).MenuItems.Item(iw(1, 1)).Enabled = False

        If bUpdatingFieldValues Then
            ' Row 0 is the prompt, so only a selected field row commits. An empty value box passes
            ' Nothing, which clears that field's filter.
            If iLboxNumber > 0 And iLboxNumber < lboxFields.Items.Count Then
                Dim sTempValue As String = Nothing

                If tboxValues.Text <> Nothing Then
                    sTempValue = modMakeNothing(tboxValues.Text)
                End If

                psubDisplaySearchFields(iFieldNumberValue, sTempValue)

                bLetMeThrough = True
                lboxFields.Items.Item(0) = "Click a field to view its Filter types."

                bLetMeThrough = False
            End If

            tboxValues.Text = Nothing
            tboxValues.Enabled = False


        End If

        bUpdatingFieldValues = False

    End Sub
    ''' <summary>
    ''' Stores the filter text for field ifld, recounts the fields with filters, and redraws that
    ''' field's list row and the summary label.
    ''' </summary>
    Private Sub psubDisplaySearchFields(ByVal ifld As Integer, ByVal st As String)

        bLetMeThrough = True
        saFValues(ifld) = Trim(st)
        ' aListofpositions maps a field number to its list row; fields absent from the list stay
        ' 0, the prompt row.
        Dim aListofpositions(imMaxFields + 1) As Integer

        iFieldsToSearch = 0
        For i = 1 To imMaxFields
            If saFValues(i) <> Nothing Then
                iFieldsToSearch += 1
            End If
            If i < lboxFields.Items.Count Then
                Try
                    ' The first two characters give the field number: "9 " and "10" both parse.
                    Dim imposition As Integer = CInt(CStr(lboxFields.Items.Item(i)).Substring(0, 2))
                    aListofpositions(imposition) = i
                Catch
                    aListofpositions(i) = 0
                End Try
            End If
        Next i
        Dim sl As String = CStr(lboxFields.Items.Item(aListofpositions(ifld)))
        Dim sTl As String = sl
        Dim ipos As Integer = 0
        ' An existing Filter marker is stripped before it is re-added. The marker begins with four
        ' spaces, so its smdot sits at 1-based position length+5, and Substring(0, ipos - 5)
        ' restores the row: a row of 8 characters puts smdot at 13 and keeps 8.
        ipos = InStr(1, sl, smdot, CompareMethod.Text)

        If ipos > 0 Then
            sl = sTl.Substring(0, ipos - 5)
        End If
        If Trim(saFValues(ifld)) <> Nothing Then
            sl += "    " + smdot + "  Filter  " + smdot
        End If
        bLetMeThrough = True
        lboxFields.Items.Item(aListofpositions(ifld)) = sl

        ' With no filters, the label blends into the panel. Otherwise it is boxed, coloured as
        ' INFO and reports the count, for example "2 fields have a Filter".
        If iFieldsToSearch = 0 Then
            With lblNoSearch
                .BorderStyle = BorderStyle.None
                lboxFields.BackColor = PanelFields.BackColor
                .BackColor = lboxFields.BackColor
                .Text = "Field Filters are inactive."
            End With
        Else
            With lblNoSearch
                .BorderStyle = BorderStyle.FixedSingle
                ModColor.psubModColorSetAControlColor(lblNoSearch, "INFO")
                Dim sS As String = " field has"

                If iFieldsToSearch > 1 Then sS = " fields have"
                .Text = CStr(iFieldsToSearch) + sS + " a  " + smdot + "  Filter  " + smdot
            End With
        End If

        bLetMeThrough = False

    End Sub
    Private Sub psubClose()
        Me.Close()

    End Sub
    ''' <summary>
    ''' Returns focus to the box being edited with the caret where it was, or to the form when
    ''' nothing is being edited or focusing fails.
    ''' </summary>
    Private Sub psubFocus()
        Try
            Dim ip As Integer
            If bUpdatingTBoxValues Then
                Dim abox As New TextBox
                abox = CType(balBoxes.Item(iTbox), TextBox)
                ip = abox.SelectionStart
                abox.Focus()
                abox.SelectionStart = ip
                abox.SelectionLength = 0
            ElseIf bUpdatingFieldValues Then
                Dim aB As New TextBox
                aB = tboxValues
                ip = aB.SelectionStart
                aB.Focus()
                aB.SelectionStart = ip
                aB.SelectionLength = 0
            Else
                Me.Focus()
            End If
        Catch
            Me.Focus()
        End Try

    End Sub
End Class
