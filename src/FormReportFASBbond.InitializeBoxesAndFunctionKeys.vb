' Drives a report options screen: it lays out and checks the date range boxes, the field filter
' list and the report title, then runs the chosen report on a worker thread and presents its
' output. psubInitialize fixes the order of balBoxes, and every later routine addresses boxes by
' that index: 1 and 2 are the calculation dates, 3 through 12 are From/Thru pairs, and the last
' entry is the title. Enter and leave routines turn blank optional dates into "Any Date", tag bad
' boxes with "Error" and mark filtered fields in the list. psubF4 then re-checks tags and ranges
' before starting the run. Form-level flags such as imError, bUpdatingTBoxValues,
' bUpdatingFieldValues and bIHaveShownReportsInfo carry state between these routines.
Imports System.Threading

Partial Public Class FormReportFASBbond
    Inherits MasterForm

    ''' <summary>
    ''' Emptied together with smJVLineDebits by psubCleanUp after each report run.
    ''' </summary>
    Dim smjvlineCredits As String = ""
    ' Field number + 100 of the description file picked from the field list.
    Dim imdescriptionFileField As Integer = 0
    ''' <summary>
    ''' Copy of the calculation Thru box text, taken by psubF4 at the start of each report pass.
    ''' </summary>
    Dim smCalculationThruDate As String = ""
    ' The FASB bond listing mode of the System Menu (Lee ---> FASB Bond listing).
    Dim bFASBisforKen As Boolean = False


    ''' <summary>
    ''' Prepares the screen once. It renumbers allocating runs, loads the journal voucher choice,
    ''' builds balBoxes, restores the saved calculation dates and reads tags in the stored report
    ''' title to pick month-end mode and the starting box. It then fills the field filter list and
    ''' re-applies saved MyReports filters. Later routines depend on the balBoxes order set here.
    ''' </summary>
    Private Sub psubInitialize()

        lblReportFormat.Text = ""
        lblReportFormat.Visible = False

        ' An allocating run of report 3, or any allocating MyReports or MySubtotals run, becomes
        ' report 98; without bmAllocate the number is kept.
        If imReportNumber = 3 Or ModCustomer.bmMyReportsIsActive Or bmMySubtotals Then
            If bmAllocate Then
                imReportNumber = 98
            End If
        End If

        bmWasAnUploadFileCreated = False

        ' Loads bmJournalIsRecords and bmJournalBoth from the saved display file before the menu
        ' and reports read them.
        psubGetJVDisplay()

        ' The Add order below fixes every index used elsewhere: 0 tboxValues, 1-2 Calc, 3-4 Acq,
        ' 5-6 Review, 7-8 AltBegin, 9-10 TakePrior, 11-12 Disposed, 13 ReportName. psubTestDates
        ' reads pair k from indexes 2k-1 and 2k, and psubTestTag scans 1 to 12.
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
            ' When field 21 has no length, the Disposed panel is hidden and TakePrior grows into
            ' its space. Its two boxes are still added, so the report name stays at the last index
            ' and the pair arithmetic holds.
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

        If imReportNumber = 97 Or imReportNumber = 99 Then
            LabelPrintRecords.Visible = False
            LabelPrintTotals.Visible = False
            LabelCRTRecords.Visible = False
            LabelCRTTotals.Visible = False
            LabelSendToPrinter.Visible = False
        End If
        ' Report 97's history listing label takes the print labels' place in the screens bar.
        If imReportNumber = 97 Then
            LabelFutureGo.Top = LabelEsc.Top - 2
            LabelFutureGo.Left = LBar3.Right + 10
        End If

        Dim sToday As String = smDate
        RBExpandNo.Checked = True

        ' Restores the From/Thru dates that psubF4 saved to sProjectionDatesFile on the last run;
        ' fewer than two stored items falls back to the system date for both boxes.
        salPage = New ArrayList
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
        saDates(1, 2) = modDateYYYY(ChangeToMDY(tboxCalcThru.Text))

        ' The month labels show the months of the boxes, which are the months calculated.
        sCalcDate1 = saDates(1, 1).Substring(0, 6)
        sCalcDate2 = saDates(1, 2).Substring(0, 6)
        ' psubDisplayNewCalcDates rewrites both boxes to whole months: a stored From of MM/15/YYYY
        ' becomes MM/01/YYYY, and Thru moves to the last day of its month.
        psubDisplayNewCalcDates()

        Dim ipos As Integer = 0
        ' The stored report title carries bracketed tags that set month-end mode and choose which
        ' date pair gets the cursor first; each tag is searched without regard to case.
        Dim sTitle As String = ModCustomer.samReports(0, 1)
        ipos = InStr(1, sTitle, "[EOM", CompareMethod.Text)
        If ipos > 0 Then
            ModCustomer.bEOM = True
        End If

        ' Tags are checked in a fixed order (Set Calc, Set Review, Set Begin or Set Acquire, Set
        ' Disposal) and the first one found wins. ipos is then reused as the balBoxes index of the
        ' starting box: 1, 5, 3 or 11.
        ipos = InStr(1, sTitle, "[Set Calc", CompareMethod.Text)
        If ipos > 0 Then ipos = 1

        If ipos = 0 Then
            ipos = InStr(1, sTitle, "[Set Review", CompareMethod.Text)
            If ipos > 0 Then
                ipos = 5
                ' Review, Begin/Acquire and Disposal tags copy the calculation dates into their
                ' pair and highlight it in light yellow.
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

        ' With no tag found, the cursor starts on the report title.
        If ipos > 0 Then
            bStartBox = CType(balBoxes.Item(ipos), TextBox)
        Else
            bStartBox = tboxReportName
        End If

        ' Report 97 keeps whatever smReportTitle already holds instead of deriving it from the
        ' stored title.
        If imReportNumber <> 97 Then
            'Eliminate subtitle from report (usually [printed in Landscape]).  
            '    It is used when the report is stored 
            ipos = InStr(1, sTitle, "[", CompareMethod.Text)
            ' Only text before the first "[" is kept, so "Name [printed in Landscape]" becomes
            ' "Name ". A "[" at the very start (ipos = 1) keeps the whole title, since nothing
            ' would precede it.
            If ipos > 1 Then
                smReportTitle = sTitle.Substring(0, ipos - 1)
            Else
                smReportTitle = sTitle
            End If
        End If

        tboxReportName.Text = smReportTitle

        ' Audit flags survive only for titles containing AUDIT REPORT; they choose the R40/R41
        ' help keys in psubHelpdouse and hide RB1/RB2 in psubPanelHistoryVisible.
        If InStr(UCase(smReportTitle), "AUDIT REPORT") <= 0 Then
            bAuditReport = False
            bAuditRecap = False
        End If

        ' Journal voucher, disposal and tag number titles are limited to one month:
        ' psubDisplayNewCalcDates then sets iExportCalculateMonths to 1 instead of the month
        ' count.
        If InStr(UCase(smReportTitle), "JOURNAL VOUCHER") > 0 Or
           InStr(UCase(smReportTitle), "DISPOSAL") > 0 Or
           InStr(UCase(smReportTitle), "TAG NUMBER") > 0 Then
            bThisReportCanHaveMultiples = False
        End If
        ' sMyReportName keeps the title so psubTestDates can put it back when a blank title is
        ' rejected.
        sMyReportName = smReportTitle

        lblCalc.Text = " Calculate " & ModCustomer.modAmoType

        ' The filter field list is built only outside month-end mode and outside the U02
        ' application; otherwise the filter and optional date panels are hidden.
        If Not ModCustomer.bEOM And smAPPU <> "U02" Then
            salFields = New ArrayList
            With salFields
                ' Entry 0 is a prompt. Each field entry starts with its number padded so its first
                ' two characters parse as the field number in psubDisplaySearchFields: "1   "
                ' gives "1 " and "10 " gives "10". Fields 3, 8, 12, 18, 21 and 23 are never
                ' offered.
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
                    ' Fields 24 to 29 are marked as calculated; psubBoxAndFieldHelp adds an as-of
                    ' note for exactly these.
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

            ' The list box receives the entries in the same order, so list index and salFields
            ' index match.
            For ipos = 0 To salFields.Count - 1
                lboxFields.Items.Add(salFields(ipos))
            Next

            ' Allocating runs of reports 97 to 99 get the expand allocation choice.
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
            ' With the optional panels hidden only the calculation boxes remain, so iTbox starts
            ' on the From box.
            iTbox = 1
            lblNavigate.Visible = False
            LabelF1.Text = ModLabel.modLabelSetText(LabelF1, "Screen Help  F1")
            LabelF1.Visible = True
            ' Month-end runs for one month: the import month shows "For" the month, as the
            ' other applications' Report Options show it, and its Prior button changes it.
            If ModCustomer.bEOM Then
                lblCalcFrom.Text = "For"
                lblCaclThru.Visible = False
                lblCalcDate2.Visible = False
                btnCalcThruPrior.Visible = False
                btnCalcThruNext.Visible = False
            End If
        End If

        ' The history choice defaults to RB1; psubF4 also forces RB1 whenever the history panel is
        ' hidden.
        RB1.Checked = True
        RB2.Checked = False

        ' psubPanelHistoryVisible searches this list for the month's history files, so it must be
        ' filled first.
        alHistoryFiles = ModFASB.modfunFASBHistoryFiles()

        psubPanelHistoryVisible()

        ' Without history creation the history panel's height is given back. The lower panels move
        ' up by it, and TakePrior grows by the same amount, or Disposed for the FXQ
        ' sub-application.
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

        ' Saved MyReports filters are entries separated by smdot. Within an entry, smsquare
        ' separates the field number from its values, which are rejoined one per line with smFeed.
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
                            ' Only field numbers 1 to imMaxFields with a length and a non-date
                            ' type are restored. A non-numeric number throws in CInt, and the
                            ' Catch skips that entry.
                            If iFld > 0 And iFld < imMaxFields + 1 Then
                                'assume date is removed when report is created
                                If iaFLen(iFld) > 0 Then
                                    If saFType(iFld) <> "D" Then
                                        ' An entry with nothing after the field number is skipped.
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
    ''' Shows the expand allocation choice and gives the label and both radio buttons the same
    ''' tooltip. psubInitialize calls it for allocating runs of reports 97 to 99.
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
    ''' Builds a fresh menu with File, Edit, Window and Help bars and merges it into MainMenu1 after
    ''' clearing it. Bar order matters: psubF4 hides bars 1 to 3 and retitles bar 0 during a run,
    ''' then restores bar 0 from sFileMenuText saved here.
    ''' </summary>
    Private Sub psubMyMainMenu()
        Dim menu As New MainMenu

        Dim mnuBar1 As Menu.MenuItemCollection = menu.MenuItems
        ' The File bar takes its caption from the main form's first menu bar.
        sFileMenuText = ModData.ModForm.MainMenu1.MenuItems.Item(0).Text
        mnuBar1.Add(sFileMenuText)

        Dim mi As Menu.MenuItemCollection = menu.MenuItems.Item(menu.MenuItems.Count - 1).MenuItems

        ' The journal voucher display item is offered in month-end mode or when the application
        ' code does not begin with U.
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
        iw(0, 0) = menu.MenuItems.Count - 1
        iw(0, 1) = menu.MenuItems.Item(iw(0, 0)).MenuItems.Count - 1
        ' The Window item is titled from BtnF7's caption with "F7" removed, and it starts
        ' disabled.
        mnuWindow.Add("&" + Trim(BtnF7.Text.Replace("F7", "")), New System.EventHandler(AddressOf BtnF7_Click)).Enabled = False

        '   Add Help Menu Bar to the right (short cut characters: Alt-H  and in VFP ShiftAlt-H)
        iw(1, 0) = menu.MenuItems.Count - 1
        iw(1, 1) = menu.MenuItems.Item(iw(1, 0)).MenuItems.Count - 1
        ' The iw(1, *) values were taken before this bar is added, so they index the Window bar
        ' and its only item, the F7 copy item, which psubLeaveFields disables through them.
        mnuBar1.Add("&Help")
        ' This gets all sub-menu items or menuitems off "The Help Menu" or iw(1,0) bar
        Dim mh As Menu.MenuItemCollection = menu.MenuItems.Item(menu.MenuItems.Count - 1).MenuItems

        mh.Add(WBarHelpFiles)
        mh.Add("-")

        mh.Add("Report &Options - enlarge view", New System.EventHandler(AddressOf lblnavigate_Click))
        mh.Add("-")

        ' The calculate item names one date in month-end mode and two otherwise, matching the For
        ' label set by psubInitialize; it is enabled only while lblCalcDate1 is visible.
        Dim sWord As String = "&Calculate " + ModCustomer.modAmoType
        If ModCustomer.bEOM Then
            sWord = sWord + " &For/Through Date"
        Else
            sWord = sWord + " &From/Through Dates"
        End If

        mh.Add(sWord, New System.EventHandler(AddressOf lblcalcdate1_Click)).Enabled = lblCalcDate1.Visible

        If smAPPU.Substring(0, 1) <> "U" Then
            mh.Add("Date and Field F&ilters", New System.EventHandler(AddressOf lblDisposedThru_DoubleClick))
        End If
        ' The report 97 and 99 items share lblFutureText_Click and differ only in caption.
        If bmAllocate AndAlso (ModCustomer.imReportNumber = 97 Or ModCustomer.imReportNumber = 99) Then
            mh.Add("&Expand Allocation records", New System.EventHandler(AddressOf lblReportFormat_Click))

        End If

        If ModCustomer.imReportNumber = 97 Then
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
        ' Clearing first keeps the merge from adding a second copy of each bar.
        MainMenu1.MergeMenu(menu)

    End Sub
    ''' <summary>
    ''' Opens the print preferences dialog under the P lock. The dialog runs only when imError is 0
    ''' after qsubLock. The Finally block disposes the dialog and unlocks whether or not it failed,
    ''' and an error while unlocking is ignored.
    ''' </summary>
    Private Sub psubPrintPrefs()

        Cursor = Cursors.WaitCursor
        qsubLock("P")
        If imError = 0 Then
            Dim frm As New FormPrintPrefs
            Try
                frm.ShowDialog(Me)
            Catch ex As Exception
                ' The failure report carries the dialog's name, the VB error text and the full
                ' exception text.
                Dim sForm As String = frm.Name
                Dim sError As String = Err.Description +
                    ModData.smFeed + ModData.smFeed +
                        ex.ToString + smFeed
                qsubInternalError("An error occurred trying to open (or while operating within) module: " + sForm + ModData.smFeed, sError)
            Finally
                frm.Dispose()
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
    ''' Prepares a box for typing. For the title and values boxes the date picker is hidden. For
    ''' date boxes the picker is shown and set to the box's date, or to smDate when the text does
    ''' not parse.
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
                    DP1.Value = modGetDate(bBox.Text, False)
                Catch
                    DP1.Value = modGetDate(smDate, True)
                End Try

                lblDP1.Visible = True
                DP1.Visible = True
        End Select

    End Sub
    ''' <summary>
    ''' Runs when the cursor moves to balBoxes(iTbox). Clearing "Any Date" lets the user type a date
    ''' at once, and psubleaveBoxes puts it back if the box is left blank.
    ''' </summary>
    Private Sub psubEnter(ByVal iTbox As Integer)


        Dim bBox As TextBox = CType(balBoxes.Item(iTbox), TextBox)

        If bBox.Text = "Any Date" Then bBox.Text = Nothing


        psubEnterBox(bBox)
    End Sub
    ''' <summary>
    ''' Checks the box being left when bUpdatingTBoxValues is set. It then re-tests all tags, so the
    ''' print and screen labels reflect every box, not only this one. Outside box editing it only
    ''' resets help and the picker.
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
            ' Blank optional date boxes (index above 2) become "Any Date"; the calculation boxes 1
            ' and 2 and the title, the last index, stay blank.
            If iTbox < balBoxes.Count - 1 Then
                If Trim(sTest) = "" Then
                    If iTbox > 2 Then
                        sTest = "Any Date"
                    End If
                End If
            End If

            bBox.Text = sTest
            Dim aBox As TextBox = CType(balBoxes.Item(iTbox), TextBox)
            ' The title box is not date-checked or tagged here; psubTestDates checks it instead.
            If iTbox < balBoxes.Count - 1 Then
                sTest = UCase(Trim(aBox.Text))
                ' A typed date goes through modTestDate, and imError is not set on that path in
                ' this routine, so the test below sees whatever that call leaves. A blank
                ' calculation box gets imError 9 and is tagged.
                If sTest <> "ANY DATE" And sTest <> Nothing Then
                    sTest = modTestDate(aBox.Text)
                Else
                    If iTbox > 2 Then
                        imError = 0
                        sTest = "Any Date"
                    Else
                        imError = 9
                    End If
                End If
                ' A tagged box keeps the error colour and Tag "Error" until a later visit passes;
                ' psubTestTag and psubF4 find it through that Tag.
                If imError > 0 Then
                    aBox.BackColor = FColors.LblError.BackColor
                    aBox.Tag = "Error"
                    btnEscape.Visible = True
                Else
                    aBox.Text = sTest
                    aBox.Tag = Nothing
                End If
            End If
            ' imError is recomputed from all tags, so an earlier bad box still disables printing
            ' after a good one is left.
            psubTestTag()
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
    ''' Leaves the field value editor. It hides help and the F7 button and disables its Window item.
    ''' If a field was being edited, it stores the values box text as that field's filter, then
    ''' clears and disables the box. bUpdatingFieldValues is cleared in every case.
    ''' </summary>
    Private Sub psubLeaveFields()

        lblError.Visible = False
        psubHelpdouse()

        BtnF7.Visible = False
        MainMenu1.MenuItems.Item(iw(1, 0)).MenuItems.Item(iw(1, 1)).Enabled = False

        If bUpdatingFieldValues Then
            ' Index 0 is the prompt line, so only real field entries (1 to Count-1) are stored.
            If iLboxNumber > 0 And iLboxNumber < lboxFields.Items.Count Then
                Dim sTempValue As String = Nothing

                If tboxValues.Text <> Nothing Then
                    ' An empty values box passes Nothing, which clears that field's filter in
                    ' psubDisplaySearchFields.
                    sTempValue = modMakeNothing(tboxValues.Text)
                End If

                psubDisplaySearchFields(iFieldNumberValue, sTempValue)

                bLetMeThrough = True
                ' Puts back the prompt text of entry 0 after the edit.
                lboxFields.Items.Item(0) = "Click a field to view its Filter types."

                bLetMeThrough = False
            End If

            tboxValues.Text = Nothing
            tboxValues.Enabled = False


        End If

        bUpdatingFieldValues = False

    End Sub
    ''' <summary>
    ''' Stores st as the filter of field ifld and recounts active filters over fields 1 to
    ''' imMaxFields. It then rewrites that field's list entry with or without the Filter marker and
    ''' updates lblNoSearch.
    ''' </summary>
    Private Sub psubDisplaySearchFields(ByVal ifld As Integer, ByVal st As String)

        bLetMeThrough = True
        saFValues(ifld) = Trim(st)
        ' Maps field number to list index by parsing the two-character prefix of each entry; entry
        ' 0, the prompt, is skipped because the loop starts at 1.
        Dim aListofpositions(imMaxFields + 1) As Integer

        iFieldsToSearch = 0
        ' A field counts when its stored value is not empty; in VB string comparison Nothing and
        ' "" are equal, so a cleared filter does not count.
        For i = 1 To imMaxFields
            If saFValues(i) <> Nothing Then
                iFieldsToSearch += 1
            End If
            If i < lboxFields.Items.Count Then
                Try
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
        ' Any marker is stripped before deciding afresh. The marker starts with four spaces before
        ' smdot, so the text is cut five characters before smdot's 1-based position. For "4
        ' Cost" plus marker, smdot is at 13 and Substring(0, 8) returns "4   Cost".
        ipos = InStr(1, sl, smdot, CompareMethod.Text)

        If ipos > 0 Then
            sl = sTl.Substring(0, ipos - 5)
        End If
        If Trim(saFValues(ifld)) <> Nothing Then
            sl += "    " + smdot + "  Filter  " + smdot
        End If
        bLetMeThrough = True
        lboxFields.Items.Item(aListofpositions(ifld)) = sl

        ' With no filters the label blends into the panel. Otherwise it is bordered, coloured INFO
        ' and counts them: a count of 2 reads "2 fields have a" followed by the Filter marker.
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
    ''' Returns focus to the box being edited with the caret where it was and nothing selected. That
    ''' box is balBoxes(iTbox) for date editing, tboxValues for field editing, or else the form. Any
    ''' exception also falls back to focusing the form.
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


    ''' <summary>
    ''' F1 during field editing shows that field's help. In a date box it switches between general
    ''' report help and that box's date help, and in the title box it shows general help. With
    ''' nothing being edited, psubBoxAndFieldHelp(99) shows change-values help and sets
    ''' bIJustDisplayedFieldValue, so the psubHelpdouse call after it returns at once.
    ''' </summary>
    Private Sub psubF1()

        If bUpdatingFieldValues Then
            psubBoxAndFieldHelp(iLboxNumber)
            Exit Sub
        End If

        If bUpdatingTBoxValues Then
            ' While the general help is up (bIHaveShownReportsInfo), F1 switches to the date help
            ' for this box; otherwise psubHelpdouse switches back to the general help.
            If iTbox < (balBoxes.Count - 1) Then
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
            psubBoxAndFieldHelp(99)
            psubHelpdouse()
        End If

    End Sub

    ''' <summary>
    ''' Shows context help in the shared rich-text box. Date boxes get help over the report name and
    ''' fields panels, with the picker in its top-left corner. The title only gets lblError placed
    ''' under it. Filter fields use the values panel, move BtnF7 inside it and add a note for
    ''' calculated fields. iHelpbox is a balBoxes index in date editing and a list index in field
    ''' editing.
    ''' </summary>
    Private Sub psubBoxAndFieldHelp(ByVal iHelpbox As Integer)

        ' Hides the general help and clears its flag, so psubHelpdouse will draw it again next
        ' time.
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
            Dim qBox As TextBox = balBoxes(iHelpbox)

            If iHelpbox < (balBoxes.Count - 1) Then
                'the TextBoxes for date fields

                bTempHelpBox = qBox
                ' Caret position and selection are saved so they can be put back if focus has
                ' moved off the box.
                iBoxSelectionStartHelp = qBox.SelectionStart
                iboxSelectionLengthHelp = qBox.SelectionLength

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

                    ' If the box holds no date, From boxes (odd index) fall back to the first of
                    ' the system month, so MM/15/YYYY gives MM/01/YYYY, and Thru boxes (even
                    ' index) to smDate itself. This relies on smDate having the MM/DD/YYYY layout
                    ' that the other substrings in this file use.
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

                iHelpTop = PanelReportName.Top
                iHelpWidth = PanelReportName.Width
                iHelpLeft = PanelReportName.Left
                iHelpHeight = PanelReportName.Height + (PanelFields.Height) - 20
                sCloseText = "F1 or click Help display to close"
                bDisplayingDateHelp = True

                ' If another control took focus, the box is refocused with its saved selection.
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
            ' The help area is widened 100 pixels to the left of the values panel, and BtnF7 is
            ' placed 20 pixels inside its top-right corner.
            iHelpWidth = PanelValues.Width + 100
            iHelpLeft = PanelValues.Left - 100
            iHelpHeight = PanelValues.Height - tboxValuesDisplay.Top - 10

            bIJustDisplayedFieldValue = True

            With BtnF7
                .Top = iHelpTop + 20
                .Left = iHelpLeft + iHelpWidth - (BtnF7.Width + 20)
            End With
            sCloseText = "Field Filters (click here to close this display)"

            If bUpdatingFieldValues Then
                ' A list index above 0 is a field entry; index 0 is the prompt and leaves without
                ' showing help.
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
                    ' Fields 24 to 29 are the entries marked (Calculated) in the list, so only
                    ' they get the as-of note.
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
                ' Month-end mode adds the one-month limit to the general text.
                If bEOM Then
                    sHelpText &= "Calculation Date range can be for one month only." & smFeed
                End If
            End If

        End If

        ' BtnF7 is brought in front after drawing so the copy button stays clickable over the
        ' help.
        qsubRTBHelp(iHelpLeft, iHelpTop, iHelpWidth, iHelpHeight, sHelpText, sCloseText)
        BtnF7.BringToFront()

        qRTBTemp.SelectionStart = 0
        qRTBTemp.ContextMenu = ContextMenu1
        Dim lblTemp, lbloldText As Label
        Dim DPTemp As DateTimePicker

        ' For date boxes, the picker label sits 4 pixels inside the help box's top-left corner,
        ' with DP1 directly under it.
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
    ''' Shows the general report help over the values panel. It returns at once while that help is
    ''' already up or field value help was just shown, so repeated calls do not redraw. The help key
    ''' is R04, R40 for audit reports, or R41 for audit recaps, which wins when both flags are set.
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

        qsubRTBHelp(PanelValues.Left, PanelValues.Top, PanelValues.Width, (PanelValues.Height + 1 - qlblRTB.Height), sHelpText, smMouseRightClick & " mouse for more Help")

        qRTBTemp.SelectionStart = 0
        qRTBTemp.ContextMenu = ContextMenu1

        ' Set after drawing; psubBoxAndFieldHelp clears it when it hides this help.
        bIHaveShownReportsInfo = True

        qRTBTemp.Visible = True
        qlblRTB.Visible = True
        bDisplayingDateHelp = False

        Me.Refresh()

    End Sub

    ''' <summary>
    ''' F2 inserts a line in the box being edited through QsubEditAdd, which works on qBox. Field
    ''' editing needs a chosen field (list index above 0) and reselects it afterwards.
    ''' </summary>
    Private Sub psubF2()

        'line insert
        If btnF2.Enabled = False Then Exit Sub

        If bUpdatingFieldValues Then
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
    ''' Sets imError to the balBoxes index (1 to 12) of the first date box tagged "Error", or 0 when
    ''' none is. The title box is not scanned, and psubleaveBoxes does not tag it.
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
    ''' Checks each From/Thru pair and the report title, filling saDates with sortable dates and
    ''' saDatesPrint with the text as shown. On failure imError is the pair number (1 to 6) or 7 for
    ''' the title, a message is shown, and bOkayToCreate stays False. For report 97 and audit recaps
    ''' it also counts projection months.
    ''' </summary>
    Private Sub psubTestDates()

        imError = 0
        bOkayToCreate = False

        Dim iCount As Integer = 0
        Dim qBox As TextBox
        Dim sFrom, sThru As String
        sFrom = "" : sThru = ""

        ' With the 14 boxes from psubInitialize, iCount * 2 < 13 holds for all six pairs. Pair k
        ' reads From at 2k-1 and Thru at 2k; Review, for example, is pair 3, boxes 5 and 6.
        For iCount = 1 To 6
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
                    ' An open From becomes modDateYYYY of a blank and an open Thru a far-future
                    ' date, so an "Any Date" end never fails the order test.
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
                ' The comparison is on strings; the year-first form from modDateYYYY, whose first
                ' six characters serve as YYYYMM elsewhere, keeps string order chronological.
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
            If imReportNumber = 97 AndAlso (Trim(qBox.Text) = "" Or Trim(qBox.Text) = "0") Then
                'backwards compatibility
                qBox.Text = "00"
            End If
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
            ' imError is saved around qfunMsgBox and restored after it, and a rejected blank title
            ' is put back from sMyReportName.
            Dim SaveimError As Integer = imError
            If imError <> 7 Then
                sError &= " From date: " & ShowAnyDate(sFrom) & " is greater than Through date: " & ShowAnyDate(sThru)
            End If
            qfunMsgBox(sTitle & smFeed & smFeed & sError, "Error", "K", "K", "1")
            imError = SaveimError
            If imError = 7 Then tboxReportName.Text = sMyReportName
            Exit Sub
        End If

        If bOkayToCreate Then
            ' Month-end runs skip the projection-span test.
            If bEOM Then
                sFrom = saDates(1, 1).Substring(0, 6)
                sThru = saDates(1, 2).Substring(0, 6)
                Exit Sub
            End If

            If imReportNumber = 97 Or bAuditRecap Then
                'test for projection date span

                Dim dFromDate03 As Date = modGetDate(tboxCalcFrom.Text, True)
                ' The month difference plus one counts both end months, so a From in January and a
                ' Thru in March of the same year gives 3.
                Dim dThruDate03 As Date = modGetDate(tboxCalcThru.Text, True)
                'calculate months between the two dates
                Dim lNumberofMonths As Long = modCalcTime(dFromDate03, dThruDate03, 1) + 1

                ' Only report 97 is capped at 37 months; an audit recap records any span in
                ' imProjectionMonths.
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
    ''' F4 finishes any open edit and re-checks the screen. On success it runs the report once on a
    ''' worker thread behind the progress bar, shows the result on screen or clipboard, reports
    ''' errors, cleans up and may close the form. On failure the focus goes to the box in error.
    ''' </summary>
    Private Sub psubF4()
        'prints report(s)

        Dim sHelpText As String = ""
        lblError.Visible = False

        ' Leaving fields and boxes first stores any pending filter and checks the box being edited
        ' before the tag test.
        psubHelpdouse()
        psubLeaveFields()

        lboxFields.SelectedIndex = -1 'to take that (screen help) off

        psubleaveBoxes()

        psubTestTag()
        ' A tagged box wins over the range test, and its number is already the balBoxes index used
        ' for refocusing below.
        If imError > 0 Then
            iTbox = imError
        End If

        If imError = 0 Then
            ' psubTestDates returns pair numbers 1 to 6, or 7 for the title. Doubling minus one
            ' maps pair k to its From box: Review (3) becomes box 5, and the title (7) becomes 13,
            ' the last box.
            psubTestDates()
            'test date spans
            If bOkayToCreate = False Then imError = imError * 2 - 1 'sends them to the first date tbox in error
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

        ' sWhichGLtoAllocateAndExpand is saved here and restored after the run, so any change the
        ' run makes to it is undone.
        Dim SwHICHGLTOALLOCATEANDEXPANDSave As String = sWhichGLtoAllocateAndExpand

        If imError = 0 Then
            'ok to go on

            'create reports

            If bEOM Then
                psubSaveNotes()
            End If

            Dim iCount As Integer
            For iCount = 0 To 0
                'looping variable, leave in for future use
                If PanelHistory.Visible = False Then
                    RB1.Checked = True
                End If
                bWasFileExpanded = False
                bRunReportAgain = False
                smCalculationThruDate = tboxCalcThru.Text
                bCreateMultipleExportRecords = False
                ' A span of more than one export month asks after the run whether to stay on the
                ' screen; otherwise a successful run closes the form.
                If iExportCalculateMonths > 1 Then
                    bRunReportAgain = True
                End If
                salPage = New ArrayList 'just to make sure
                ' These two dates are what psubInitialize reads back on the next opening.
                salPage.Add(tboxCalcFrom.Text)
                salPage.Add(tboxCalcThru.Text)
                modDatasubSaveAnyFileNew(sProjectionDatesFile, "Calculation Dates", salPage, True)
                salPage = New ArrayList

                sReportError = ""

                Dim miMenu As MainMenu = MainMenu1
                ' While the run is active the File bar shows ~ and bars 1 to 3 are hidden; both
                ' are restored below, bar 0 from sFileMenuText.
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

                ' Per-run accumulators are recreated before the thread starts, so the worker
                ' begins with empty totals and lists.
                ReDim dSpanTotals(8, 2)
                iExpandedRecords = 0
                bAlternateBeginDateMayCauseProblem = False
                MLV = New ArrayList
                MLVColumns = New ArrayList
                MLVText = ""
                bIToldThemAboutDetailUpload = False

                alFutureKeys = New ArrayList

                ' The worker runs psubThreadDoReports. The steps after qsubPBarStartoThread read
                ' the results and flags that run leaves, such as sReportError, salPage,
                ' bmCancelPBar and bmThreadError.
                oThread = New Thread(AddressOf psubThreadDoReports)
                qsubPBarStartoThread(Me, "Reports")

                ' An audit recap that was split into these flags during the run is turned back
                ' into bAuditRecap for the next run.
                If bAuditRecapWasTrue Or bAuditRecapDetail Then
                    bAuditRecapWasTrue = False
                    bAuditRecapDetail = False
                    bAuditRecap = True
                End If

                If bmMyReportsIsActive Then
                    Try
                        ' MyReports options 4 and 5 are copied back into 0 and 1; a short array is
                        ' ignored by the empty Catch.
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

                ' Screen output needs a non-printer destination, no cancel, no error, and at least
                ' one page line in salPage.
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

                ' After a good run the user may stay (Y) for another; the default N closes the
                ' form through psubClose.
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

                ' Cleanup runs here on every path, including after an error or cancel, so imError
                ' and the lists start empty for the next F4.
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

                ' Focus returns to the title with the caret at its end.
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
            ' The error value is used directly as a balBoxes index.
            Dim qBox As TextBox = balBoxes(imError)
            ' The box is reopened as if the user had entered it: bUpdatingTBoxValues is set, and
            ' psubEnter clears "Any Date" and shows the picker.
            bUpdatingTBoxValues = True
            psubEnter(imError)
            ActiveControl = qBox
            Me.Focus()
        End If
        qsubMoveCursor(alMoveCursorArray) 'moves MyReports cursor bar & top line after Function Key 19
    End Sub
    ''' <summary>
    ''' Resets imError, the report error text and every per-run list and matrix. It looks up the
    ''' history files again for the current From date and clears the clipboard flag. Report 97 also
    ''' gets fresh future-projection lists. psubF4 calls it after each run and after a thread error.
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
        ' The From date may have changed since the last lookup, so the history file names are
        ' found again.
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
    ''' Worker-thread body: starts the progress bar, clears bOkayToSaveMaster, runs psubDoReports
    ''' and ends the bar. If psubDoReports throws, qsubPBarEndoThread is not reached, and the
    ''' message and full exception text go to qsubThreadExError instead.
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
    ''' F7 copies description values into the filter values box. The chosen field picks a
    ''' description file number: field + 100 normally, or a fixed file for fields 9-11, 13, 14, 15
    ''' and 17 with additional reporting. A number below 100 lets the user pick that file (Yes),
    ''' master-file records at field + 100 (No), or cancel.
    ''' </summary>
    Private Sub psubF7()
        'copy from other file

        If BtnF7.Visible = False Then Exit Sub

        If bmAdditionalReporting = False Then
            imDescriptionFile = iFieldNumberValue + 100
        Else
            ' Example: field 14 with additional reporting gives file 11 and remembers 114;
            ' answering No switches to 114.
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


            ' Multiple copied descriptions are allowed only while the viewer dialog is open.
            bOkayToCopyMultipleDescriptions = True
            Try
                Dim ModePIN = New FormViewDescriptions
                ModePIN.ShowDialog(Me)
                ModePIN.Dispose()
                ' The remembered field number is cleared after the dialog closes without an
                ' exception.
                imdescriptionFileField = 0
            Catch ex As Exception
                Me.Cursor = Cursors.Default
            End Try
            Me.Cursor = Cursors.Default
            bOkayToCopyMultipleDescriptions = False

            Dim sString As String = tboxValues.Text
            ' The viewer's pick comes back in smDescription; an empty pick leaves the values box
            ' as it was.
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
                    ' An empty box gets just the new line.
                    tboxValues.Text = smDescription & smFeed
                End If
            End If
            qsubDoing(False, " ")
        End If
        ' The caret goes to the end of the text whether or not anything was copied or the user
        ' cancelled.
        tboxValues.SelectionLength = 0
        tboxValues.SelectionStart = Len(tboxValues.Text)
        tboxValues.Refresh()

        ModForm.qsubMoveCursor(alMoveCursorArray)
        tboxValues.Focus()
    End Sub
    ''' <summary>
    ''' Moves forward by tab order, wrapping, only during date editing and not while tboxValues has
    ''' focus. From iTbox 0 it jumps to balBoxes(3), the Acq From box. CType throws when
    ''' ActiveControl is not a TextBox, and the Catch ignores that.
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
    ''' Moves backward by tab order from balBoxes(iTbox); from iTbox 0 it wraps to the last box, the
    ''' report title.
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
    ''' psubLeaveFields clears bUpdatingFieldValues, so after field editing both leave routines run;
    ''' otherwise only psubleaveBoxes does.
    ''' </summary>
    Private Sub psubOtherClicks()

        'point of this is that clicks in non-input areas leaves any active input area
        If bUpdatingFieldValues Then psubLeaveFields()
        If bUpdatingFieldValues = False Then psubleaveBoxes()

    End Sub


	
	
	''' <summary>
	''' Shows sCalcDate1 and sCalcDate2, both YYYYMM, as month names with years. It rewrites the
	''' calc boxes to the first day of the From month and the last day of the Thru month, then
	''' counts the months into lblMonths and iExportCalculateMonths.
	''' </summary>
	Private Sub psubDisplayNewCalcDates()
		
		lblCalcDate1.Text = modFunGetAlphaMonth(sCalcDate1.Substring(4, 2)) & " " & sCalcDate1.Substring(0, 4)
		lblCalcDate2.Text = modFunGetAlphaMonth(sCalcDate2.Substring(4, 2)) & " " & sCalcDate2.Substring(0, 4)
		' Next steps on from the month shown up to the system month, as Prior steps back from it.
		btnCalcFromNext.Visible = sCalcDate1 < moddata.smDate.Substring(6, 4) & moddata.smDate.Substring(0, 2)
		
		tboxCalcFrom.Text = sCalcDate1.Substring(4, 2) & "/01/" & sCalcDate1.Substring(0, 4)
		
		' MM/28/YYYY is built only to carry the month and year. DaysInMonth supplies the real last
		' day, which replaces the 28, so a leap-year February gives 02/29/YYYY.
		Dim sDate As String = sCalcDate2.Substring(4, 2) & "/28/" & sCalcDate2.Substring(0, 4)
		Dim lLastDay As Long = System.DateTime.DaysInMonth(sDate.Substring(6, 4), sDate.Substring(0, 2))
		tboxCalcThru.Text = sDate.Substring(0, 3) & modZeroFill(CStr(lLastDay), 2) & sDate.Substring(5, 5)
		
		' The month count is inclusive. One month shows "1 mo" in the panel colours; more shows "N
		' mos" in the NOTIFY colour.
		Dim lTime As Long = modCalcTime(modGetDate(tboxCalcFrom.Text, True), modGetDate(tboxCalcThru.Text, True), 1)
		lTime = lTime + 1
		
		lblMonths.Text = CStr(lTime)
		' Reports that cannot have multiples export one month whatever the span.
		If bThisReportCanHaveMultiples Then
			iExportCalculateMonths = lTime
		Else
			iExportCalculateMonths = 1
		End If
		If lTime = 1 Then
			lblMonths.Text = lblMonths.Text & " mo"
			lblMonths.BackColor = PanelCalc.BackColor
			lblMonths.ForeColor = PanelCalc.ForeColor
		Else
			lblMonths.Text = lblMonths.Text & " mos"
			psubModColorSetAControlColor(lblMonths, "NOTIFY")
		End If
		
	End Sub
	
	
	''' <summary>
	''' When bmCreateHistory is set, chooses the history files for the From month and shows the
	''' history panel only if a master history file for that month exists. Names start empty or as
	''' the master method and cost-center names, so a failed search keeps those defaults.
	''' </summary>
	Private Sub psubPanelHistoryVisible()
		
		sHistoryFileName = ""
		sHistoryFileNamePriorMonth = ""
		sHistoryCostCenterFileName = smMasterCostCenters
		sHistoryMethodsFileName = smMasterMethodNames
		
		If bmCreateHistory Then
			
			If alHistoryFiles.Count > 0 Then
				
				Dim sDate As String = tboxCalcFrom.Text
				' The search key is YYYYMM of the From box followed by sqFileMaster; the first
				' file name containing it, ignoring case, is used.
				Dim sSearch As String = sDate.Substring(6, 4) & sDate.Substring(0, 2) & sqFileMaster
				
				Dim s As String
				Dim i As Integer
				For i = 0 To alHistoryFiles.Count - 1
					s = CStr(alHistoryFiles(i))
					If InStr(s, sSearch, CompareMethod.Text) > 0 Then
						sHistoryFileName = s
						Exit For
					End If
				Next 
				' The import goes on from the history of the month before the from date.
				Dim sPrior As String = ChangeDateToMDY(modAddTime(modGetDate(sDate, True), -1, 1))
				' The prior-month key is built the same way from a date one month earlier.
				sSearch = sPrior.Substring(6, 4) & sPrior.Substring(0, 2) & sqFileMaster
				For i = 0 To alHistoryFiles.Count - 1
					s = CStr(alHistoryFiles(i))
					If InStr(s, sSearch, CompareMethod.Text) > 0 Then
						sHistoryFileNamePriorMonth = s
						Exit For
					End If
				Next 
				
				' Allocating runs also need that month's method-names file; the cost-center file
				' is searched only after the methods file is found.
				If bmAllocate Then
					Dim bFoundMethod As Boolean = False
					sDate = tboxCalcFrom.Text
					sSearch = sDate.Substring(6, 4) & sDate.Substring(0, 2) & smMasterMethodNames
					
					For i = 0 To alHistoryFiles.Count - 1
						s = CStr(alHistoryFiles(i))
						If InStr(s, sSearch, CompareMethod.Text) > 0 Then
							sHistoryMethodsFileName = s
							bFoundMethod = True
							Exit For
						End If
					Next 
					If bFoundMethod Then
						sDate = tboxCalcFrom.Text
						sSearch = sDate.Substring(6, 4) & sDate.Substring(0, 2) & smMasterCostCenters
						
						For i = 0 To alHistoryFiles.Count - 1
							s = CStr(alHistoryFiles(i))
							If InStr(s, sSearch, CompareMethod.Text) > 0 Then
								sHistoryCostCenterFileName = s
								Exit For
							End If
						Next 
					End If
				End If
			End If
			
			If Trim(sHistoryFileName) <> "" Then
				
				' Audit runs hide the RB1/RB2 choice.
				If bAuditReport Or bAuditRecap Then
					RB1.Visible = False
					RB2.Visible = False
				End If
				
				PanelHistory.Visible = True
				psubModColorContrast(PanelCalc, PanelHistory)
				PanelCalc.TabStop = False
				RB1.TabStop = False
				RB1.TabStop = False
				' PanelCalc is 70 high when history shows, and also takes the history panel's
				' height when it does not.
				PanelCalc.Height = 70
				PanelCalc.BorderStyle = System.Windows.Forms.BorderStyle.None
				
			Else
				
				PanelHistory.Visible = False
				PanelCalc.Height = 70 + PanelHistory.Height
				PanelCalc.BorderStyle = System.Windows.Forms.BorderStyle.None
				
			End If
			
		End If
		
		lblCalcFrom.BackColor = PanelCalc.BackColor
		lblCaclThru.BackColor = PanelCalc.BackColor
		
	End Sub
	
	Friend Function pfunHistory1() As String
		pfunHistory1 = "H01"
	End Function
	
	Private Function pfunHistory2() As String
		pfunHistory2 = "H02"
	End Function
	
	Private Function pfunHistory3() As String
		pfunHistory3 = ""
	End Function
	
	''' <summary>
	''' In month-end mode, loads the company's notes file into TboxNotes, one stored item per line,
	''' and places the notes label and box under the history panel. A read failure leaves the box
	''' empty.
	''' </summary>
	Private Sub psubOpenNotes()
		
		If bEOM Then
			Dim sToolTip As String = " Enter reminder notes of any kind. "
			ToolTip1.SetToolTip(LblNotes, sToolTip)
			ToolTip1.SetToolTip(TboxNotes, sToolTip)
			LblNotes.Text = "If you need to do something beforehand, enter a reminder note:"
			
			Dim sFilename As String = "Notes" & imCompanyNumber & ".txt"
			Dim alNotes As New System.Collections.ArrayList
			alNotes = modDataFunReadAnyFile(sFilename, "Monthly Posting Notes")
			
			TboxNotes.Text = ""
			Try 
				Dim i As Integer
				For i = 0 To alNotes.Count - 1
					TboxNotes.Text = TboxNotes.Text & CStr(alNotes(i)) & smFeed
				Next 
			Catch
				TboxNotes.Text = ""
			End Try
			
			' The change flag is cleared after the box is filled, so the load itself is no change
			' and psubSaveNotes will not ask.
			bDidNotesChange = False
			
			With LblNotes
				.Left = PanelHistory.Left
				.Top = PanelHistory.Top + PanelHistory.Height + 40
				.Width = PanelHistory.Width + PanelFields.Width - 10
				.Visible = True
				.BringToFront()
			End With
			
			With TboxNotes
				.Left = LblNotes.Left
				.Top = LblNotes.Top + LblNotes.Height + 2
				.Width = LblNotes.Width
				.Height = 200
				.Visible = True
				.BringToFront()
			End With
			
		End If
		
	End Sub
	
	''' <summary>
	''' Asks to save only in month-end mode when the notes changed, and writes the whole text as one
	''' item. The flag is cleared even when the user says No, so the question is not repeated until
	''' the notes change again.
	''' </summary>
	Private Sub psubSaveNotes()
		
		If bEOM And bDidNotesChange Then
			
			If qfunMsgBox("Save Notes change?", "Notes file has changed", "YN", "Y", "") = "Y" Then
				
				Dim sFilename As String = "Notes" & imCompanyNumber & ".txt"
				Dim alNotes As New System.Collections.ArrayList
				alNotes.Add(TboxNotes.Text)
				
				modDatasubSaveAnyFile(sFilename, "Monthly Posting Notes", alNotes, False)
			End If
			bDidNotesChange = False
		End If
		
	End Sub
	
	''' <summary>
	''' Reads the saved journal voucher display choice and sets bmJournalIsRecords and bmJournalBoth
	''' from it: 1 for records, 2 for both, anything else for neither.
	''' </summary>
	Private Sub psubGetJVDisplay()
		
		Dim sJvDisplayArray As New ArrayList
		Dim sChoice As String = ""
		Dim iChoice As Integer = 0
		
		' If the file is empty, the current flags are written as the choice (2 when bmJournalBoth,
		' else 1 when bmJournalIsRecords, else 0) and the file is read again. After the second
		' pass the loop stops holding the list it built, so item 0 always exists below.
		Do 
			
			sJvDisplayArray = modDataFunReadAnyFileNew(sJVFormat, "Journal Voucher Display")
			If sJvDisplayArray.Count <> 0 Then Exit Do
			
			sChoice = "0"
			If bmJournalIsRecords Then sChoice = "1"
			If bmJournalBoth Then sChoice = "2"
			sJvDisplayArray = New ArrayList
			sJvDisplayArray.Add(sChoice)
			modDatasubSaveAnyFile(sJVFormat, "Journal Voucher Display", sJvDisplayArray, True)
			
			iChoice = iChoice + 1
			If iChoice > 1 Then Exit Do
			
		Loop 
		
		
		sChoice = CStr(sJvDisplayArray(0))
		Select Case sChoice
			Case "1"
				bmJournalIsRecords = True
				bmJournalBoth = False
			Case "2"
				bmJournalBoth = True
				bmJournalIsRecords = False
			Case Else
				bmJournalIsRecords = False
				bmJournalBoth = False
		End Select
		
		
	End Sub
	
	''' <summary>
	''' Lets the user pick one of three journal voucher display formats. With bThreadActive the
	''' option box is owned by the progress form, and Cancel cancels the run through bmCancelPBar;
	''' otherwise Cancel keeps the current choice. A choice of 0 to 2 is saved and reloaded through
	''' psubGetJVDisplay.
	''' </summary>
	Private Sub psubSetJVDisplay(ByVal bThreadActive As Boolean)
		
		Dim sMsg As String = ""
		' The demo note is added only when bShortFile is set during a run.
		If bThreadActive And bShortFile Then
			sMsg = "Demo note:" & smFeed
			sMsg = sMsg & "The Journal Voucher display format is set using the Report Options screen File menu." & smFeed
			sMsg = sMsg & cmItalic & cmFont08 & "(a live system uses the selected format whereas the demo allows you to view formats and select one at this point)" & smFeed
		End If
		
		sMsg = sMsg & smFeed
		sMsg = sMsg & cmBold & "Current display choice:" & smFeed & "    "
		Dim sChoice1 As String = "Postings and offsets are general ledger subtotals."
		Dim sChoice2 As String = "A separate posting is created for each record.  Offsets are general ledger subtotals."
		Dim sChoice3 As String = "A separate posting is created for each record and its offset."
		If Not bmJournalIsRecords And Not bmJournalBoth Then sMsg = sMsg & sChoice1 & smFeed
		If bmJournalIsRecords Then sMsg = sMsg & sChoice2 & smFeed
		If bmJournalBoth Then sMsg = sMsg & sChoice3 & smFeed
		sMsg = sMsg & smFeed
		sMsg = sMsg & "Double click a desired Journal Voucher display format"
		If Not bThreadActive Then sMsg = sMsg & " (Cancel to retain current choice)." & smFeed Else sMsg = sMsg & "." & smFeed
		sMsg = sMsg & smFeed
		
		sMsg = sMsg & cmChar
		sMsg = sMsg & "Transaction count" & cmChar
		sMsg = sMsg & "150" & cmChar
		sMsg = sMsg & "Display" & cmChar
		sMsg = sMsg & "10"
		
		alFormOptionArray = New System.Collections.ArrayList
		' The three options are listed in the same order as the stored choices 0, 1 and 2 that
		' psubGetJVDisplay maps to the flags.
		alFormOptionArray.Add("Fewest" & cmChar & sChoice1)
		alFormOptionArray.Add("More" & cmChar & sChoice2)
		alFormOptionArray.Add("Most" & cmChar & sChoice3)
		
		Dim sChoice As String = ""
		If bThreadActive Then
			sChoice = ModForm.qfunOptionBox(FPBarForm, sMsg, "Journal Voucher display option", "C", "C", "", True)
			alFormOptionArray = New System.Collections.ArrayList
		Else
			sChoice = ModForm.qfunOptionBox(Me, sMsg, "Journal Voucher display option", "C", "C", "", True)
			alFormOptionArray = New System.Collections.ArrayList
			If sChoice = "C" Then Exit Sub
		End If
		
		If sChoice = "C" Then
			bmCancelPBar = True
			Exit Sub
		End If
		
		Dim iChoice As Integer
		Try 
			' The selection is read from smHelpDescription, not from the returned code. A
			' non-number or a value outside 0 to 2 saves nothing.
			sChoice = smHelpDescription
			iChoice = CInt(sChoice)
			If iChoice >= 0 And iChoice <= 2 Then
				sChoice = CStr(iChoice)
				Dim sJVDisplay As New System.Collections.ArrayList
				sJVDisplay.Add(sChoice)
				modDatasubSaveAnyFile(sJVFormat, "Journal Voucher Display", sJVDisplay, True)
				psubGetJVDisplay()
			End If
		Catch
			iChoice = 0
		End Try
		
	End Sub
	

End Class
