' Prepares the report options form before it is used, driven by the selected report's descriptor
' string in samReports(0, 1), the report number and many form-level flags. It builds balBoxes as
' an ordered list of filter text boxes, so that a "[Set ...]" marker in the descriptor can later
' pick a box by index for bStartBox and prefill that box pair from the calculation dates. The
' calculation range comes from sProjectionDatesFile for report 97, from psubU02FutureDates for
' non-EOM "U02" runs, and otherwise from the current month. The order of steps matters:
' smReportTitle must be set before the History Audit flags are derived from it, and those flags
' must be set before the lblHistory text is built. Finally it gathers history files from "EOM"
' subfolders and reapplies saved My Reports filters through psubDisplaySearchFields.
Imports System.Math
Imports System.IO
Partial Public Class FormReport
    Inherits MasterForm

    ''' <summary>
    ''' Most of the work writes form-level fields (smReportTitle, bEOM, bStartBox, bAuditReport,
    ''' alHistoryFiles and others) that other methods read after setup, so their values here act as
    ''' defaults for the rest of the session.
    ''' </summary>
    Private Sub psubInitialize()
        Dim iendex, tform, jcurline As Integer
        Dim saText, sFilesLine As String
        Dim exc As Exception
        Try
            ' Any exception raised while attaching the click handler is discarded, so the rest of
            ' the setup still runs.
            AddHandler qlblRTB.Click, AddressOf qlblRTB_Click
        Catch exc

        End Try
        ' Both flags are reset here; bNewRecordsReport becomes True further down only when a "[Set
        ' Begin" or "[Set Acquire" marker is found.
        bNewRecordsReport = False
        bFXQMySubtotalsUseFXQDisp = False
        ' Only when smAPPU is "DEQ" is sNormalPrint overwritten; for any other value it keeps
        ' whatever it already held.
        If smAPPU = "DEQ" Then
            sNormalPrint = "100911"
        End If
        lblReportFormat.Text = ""
        lblReportFormat.Visible = False
        ' UCase makes the "MYSUBTOTALS" test case-insensitive, and the block runs only when My
        ' Reports is not active.
        If InStr(UCase(samReports(0, 1)), "MYSUBTOTALS") > 0 Then
            If Not bmMyReportsIsActive Then
                If smAPPSubU = "DEQ" Then
                    ' The default subtotal field list depends on smAPPSubU: "DEQ" puts field 10
                    ' first, and every other value puts field 9 first.
                    TBoxMySubtotals.Text = "10,9,11"
                Else
                    TBoxMySubtotals.Text = "9,10,11"
                End If
                modsubTHRIFTYInitializeMySubtotals(tboxReportName, lboxFields, lblFields, lblGoNow, LabelSubtotals, TBoxMySubtotals, ToolTip1)
                saText = samReports(0, 2)
                ' Replace inserts " CPMYSUBTOTALS" before every " SW01" in the second descriptor
                ' column, so "X SW01" becomes "X CPMYSUBTOTALS SW01"; the leading space is part of
                ' the match, and a string without " SW01" is left unchanged.
                samReports(0, 2) = saText.Replace(" SW01", " CPMYSUBTOTALS SW01")
                saText = samReports(0, 2)
            End If
        End If
        ' Each label joins the field's configured name with its number; for example, if saFName(3)
        ' is "Begin Date", the label reads "Begin Date Field 3".
        lblAcq.Text = saFName(3) & " Field 3"
        lblReview.Text = saFName(12) & " Field 12"
        lblAltBegin.Text = saFName(18) & " Field 18"
        lblTakePrior.Text = saFName(8) & " Field 8"
        lblDisposed.Text = saFName(21) & " Field 21"
        ' Inside the parentheses Or evaluates all three tests, and then AndAlso requires
        ' allocation: report 3 with bmAllocate True becomes 98, while report 3 with bmAllocate
        ' False stays 3. Later, 98 falls into Case 97 To 99, which calls psubSetLblReportFormat
        ' when allocating.
        If (imReportNumber = 3 Or bmMyReportsIsActive Or bmMySubtotals = True) AndAlso bmAllocate = True Then
            imReportNumber = 98
        End If
        bmWasAnUploadFileCreated = False
        psubGetJVDisplay()
        ' The position of each box in balBoxes matters: 0 Values, 1 CalcFrom, 3 AcqFrom, 5
        ' ReviewFrom, 7 AltBeginFrom, 9 TakePriorFrom, 11 DisposedFrom, each followed by its Thru
        ' box, then 13 ReportName. The jcurline values 1, 3, 5 and 11 used below index into this
        ' list, so reordering or inserting boxes would change which box becomes bStartBox.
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
            ' A zero length for field 21 hides the Disposed panel and disables its boxes, and
            ' PanelTakePrior grows by the hidden panel's height less 2 to fill the gap. The boxes
            ' are still added below so that later indexes stay the same.
            If iaFLen(21) = 0 Then
                tboxDisposedFrom.Enabled = False
                tboxDisposedThru.Enabled = False
                PanelDisposed.Visible = False
                With PanelTakePrior
                    .Height += (PanelDisposed.Height - 2)
                End With
            End If
            .Add(tboxDisposedFrom)
            .Add(tboxDisposedThru)
            .Add(tboxReportName)
            ' With all 14 boxes iendex is 13; when bmMySubtotals is set it drops to 12, which
            ' leaves tboxReportName out of the coloring and key handler. Because the loop starts
            ' at 1, tboxValues at index 0 is also skipped.
            iendex = balBoxes.Count - 1
            If bmMySubtotals Then
                iendex = iendex - 1
            End If
            For tform = 1 To iendex
                Dim tbox As TextBox
                tbox = CType(balBoxes(tform), TextBox)
                psubModColorSetAControlColor(tbox, "PANEL")
                AddHandler tbox.KeyPress, AddressOf qsubWin7TextBoxKeyPress
            Next tform
        End With
        ToolTip1.SetToolTip(tboxAcqFrom, " Only Include records with Begin Dates on or after this date. ")
        ToolTip1.SetToolTip(tboxAcqThru, " Only Include records with Begin Dates earlier than or through this date. ")
        ToolTip1.SetToolTip(tboxReviewFrom, " Only Include records with Review dates as of or after this date. ")
        ToolTip1.SetToolTip(tboxReviewThru, " Only Include records with Review dates earlier than or through this date. ")
        ToolTip1.SetToolTip(tboxAltBeginFrom, " Only Include records with Alternate Begin dates as of or after this date. ")
        ToolTip1.SetToolTip(tboxAltBeginThru, " Only Include records with Alternate Begin dates earlier than or through this date. ")
        ToolTip1.SetToolTip(tboxTakePriorFrom, " Only Include records with Take Prior dates as of or after this date. ")
        ToolTip1.SetToolTip(tboxTakePriorThru, " Only Include records with Take Prior dates earlier than or through this date. ")
        ToolTip1.SetToolTip(tboxDisposedFrom, " Only Include records with Disposed dates as of or after this date. ")
        ToolTip1.SetToolTip(tboxDisposedThru, " Only Include records with Disposed dates earlier than or through this date. " & smFeed _
                            & " Normally set to 1901 to exclude all Disposed records. ")
        ' Report 99 gets its own report name text and tooltip in the export branch further down,
        ' so these two tooltips are not set for it.
        If imReportNumber <> 99 Then
            ToolTip1.SetToolTip(tboxReportName, " Temporarily change the title for this report.")
            ToolTip1.SetToolTip(lblReportName, " The title at the top of the report, which can be changed for this reporting session.")
        End If
        jcurline = 0
        sFilesLine = samReports(0, 1)
        ' CompareMethod.Text makes the "[EOM" search case-insensitive. This method only sets bEOM
        ' to True, so when the marker is absent bEOM keeps its earlier value.
        jcurline = InStr(1, sFilesLine, "[EOM", CompareMethod.Text)
        If jcurline > 0 Then
            bEOM = True
        End If
        ' Reports 97 and 99 hide the print and screen output labels; they are started from
        ' LabelFutureGo or LabelExportGo, which are shown further down.
        If imReportNumber = 97 Or imReportNumber = 99 Then
            LabelPrintRecords.Visible = False
            LabelPrintTotals.Visible = False
            LabelCRTRecords.Visible = False
            LabelCRTTotals.Visible = False
            LabelSendToPrinter.Visible = False
        Else
            ' tVar decides whether the Notes options may appear, and tVar2 marks a History Audit
            ' posting report. Traced cases: smAPPU starting with "U" gives no Notes. "HISTORY
            ' AUDIT" without "POSTING" gives no Notes. With "POSTING" and "EACH MONTH", the
            ' monthly flag is set and there are no Notes. With "POSTING" alone, Notes are allowed
            ' but the only-include option stays hidden.
            bHistoryReconIsMonthly = False
            Dim tVar, tVar2 As Boolean
            tVar = True
            ' smAPPU must hold at least one character here, or Substring throws.
            If smAPPU.Substring(0, 1) = "U" Then
                tVar = False
            End If
            tVar2 = False
            If InStr(UCase(samReports(0, 1)), "HISTORY AUDIT") > 0 Then
                If InStr(UCase(samReports(0, 1)), "POSTING") = 0 Then
                    tVar = False
                Else
                    tVar2 = True
                    If InStr(UCase(samReports(0, 1)), "EACH MONTH") > 0 Then
                        bHistoryReconIsMonthly = True
                        tVar = False
                    End If
                End If
            End If
            If tVar = True Then
                If bmAdditionalReporting Then
                    ' Or does not short-circuit, so both the second and the fourth character of
                    ' smPrintOptions are read; the string therefore needs at least four
                    ' characters.
                    If smPrintOptions.Substring(1, 1) = "1" _
                            Or smPrintOptions.Substring(3, 1) = "1" Then
                        ' The Notes controls appear only if the notes file named by
                        ' smmodIDNotesFileName exists on disk when the form is set up.
                        If File.Exists(smmodIDNotesFileName) Then
                            LabelNotes.Visible = True
                            CBNotes.Visible = True
                            ' The "only include records with notes" filter is offered only for
                            ' runs that are neither posting audit reports nor EOM runs.
                            If tVar2 = False And bEOM = False Then
                                LabelOnlyIncludeNotes.Visible = True
                                CBOnlyIncludeNotes.Visible = True
                            End If
                            Dim saTxt As String
                            saTxt = " Click box to check and uncheck (or File on top row to set default status). " & smFeed _
                                & " If checked, Notes will be displayed on report. " & smFeed _
                                & " (Notes are entered on the Field Editing screen) "
                            With ToolTip1
                                .SetToolTip(LabelNotes, saTxt)
                                .SetToolTip(CBNotes, saTxt)
                                saTxt = " Click box to check and uncheck. " & smFeed _
                                    & " If checked, only records that have Notes will be included. " & smFeed _
                                    & " This test is in addition to other filter values. " & smFeed _
                                    & " (Notes are edited on the Field Editing screen)"
                                .SetToolTip(LabelOnlyIncludeNotes, saTxt)
                                .SetToolTip(CBOnlyIncludeNotes, saTxt)
                            End With
                        End If
                    End If
                End If
            End If
        End If
        ' The substring positions below assume smDate is in MM/DD/YYYY form: characters 0 to 2
        ' give "MM/", 5 to 9 give "/YYYY", and 6 to 9 give the year.
        Dim todate As String
        todate = smDate
        RBExpandNo.Checked = True
        If imReportNumber = 97 Then
            With LabelFutureGo
                .Left = LabelRecordsAndTotals.Left
                .Top = LabelEsc.Top - 2
                .Visible = True
                .BringToFront()
            End With
            ToolTip1.SetToolTip(LabelFutureGo, " Create the Future Projections report. ")
            PanelFuture.Visible = True
            saText = " The system will create a report plus copy results to the Clipboard. " & smFeed _
                & " Clipboard contents can be pasted to a spreadsheet for external use. " & smFeed _
                & " Run the report a few times to determine which format best suits your needs. "
            ToolTip1.SetToolTip(RB3, saText)
            ToolTip1.SetToolTip(RB4, saText)
            saText = ""
            RB4.Checked = True
            ' Defaults applied before the projection file is read: a title of "00" means a summary
            ' page only, and "N" means records are not renewed.
            smReportTitle = "00"
            tboxRenewRecords.Text = "N"
            Try
                ' Only the first line of the file is used. Its first 20 characters are the From
                ' and Thru dates, 10 characters each. Split on cmChar then yields optional parts:
                ' part 1 "F" selects RB3, part 2 is the title, part 3 "T" expands (only when
                ' allocating) and part 4 is the renew code. With only two parts, just the RB3
                ' choice can change.
                Dim sr As StreamReader = File.OpenText(sProjectionDatesFile)
                Dim sFromFile() As String
                saText = sr.ReadLine()
                sr.Close()
                tboxCalcFrom.Text = saText.Substring(0, 10)
                tboxCalcThru.Text = saText.Substring(10, 10)
                sFromFile = Split(saText, cmChar, -1, CompareMethod.Text)
                If UBound(sFromFile) > 0 Then
                    If sFromFile(1) = "F" Then
                        RB3.Checked = True
                    End If
                    If UBound(sFromFile) > 1 Then
                        smReportTitle = sFromFile(2)
                        If UBound(sFromFile) > 2 Then
                            If bmAllocate Then
                                If sFromFile(3) = "T" Then
                                    RBExpandYes.Checked = True
                                End If
                            End If
                            If UBound(sFromFile) > 3 Then
                                tboxRenewRecords.Text = sFromFile(4)
                            End If
                        End If
                    End If
                End If
            Catch
                ' Any failure, such as a missing file, an empty first line or a line shorter than
                ' 20 characters, falls back to the whole year after imYear. Because + binds
                ' tighter than &, imYear + 1 is added before it is joined to the text.
                tboxCalcFrom.Text = "01/01/" & imYear + 1
                tboxCalcThru.Text = "12/31/" & imYear + 1
            End Try
            saDates(1, 1) = modDateYYYY(tboxCalcFrom.Text)
            saDates(1, 2) = modDateYYYY(tboxCalcThru.Text)
            ' Each date is reordered from MM/DD/YYYY to YYYYMM by taking the year first and then
            ' the month, which gives a sortable month key.
            sCalcDate1 = tboxCalcFrom.Text.Substring(6, 4) & tboxCalcFrom.Text.Substring(0, 2)
            sCalcDate2 = tboxCalcThru.Text.Substring(6, 4) & tboxCalcThru.Text.Substring(0, 2)
            psubDisplayNewCalcDates()
        ElseIf smAPPU = "U02" And bEOM = False Then
            psubU02FutureDates(True)
        Else
            ' The From date keeps the month and year of smDate but forces the day to 01, so
            ' "02/17/YYYY" becomes "02/01/YYYY".
            tboxCalcFrom.Text = todate.Substring(0, 3) & "01" & todate.Substring(5, 5)
            saDates(1, 1) = modDateYYYY(tboxCalcFrom.Text)
            Dim tDays As Integer
            ' The month length comes from imYear and imMonth, not from smDate, so those values
            ' must describe the same month. "0#" pads to two digits, and February gives "28" or
            ' "29", making Thru "02/28/YYYY" or "02/29/YYYY".
            tDays = Date.DaysInMonth(imYear, imMonth)
            todate = tboxCalcFrom.Text.Substring(0, 3) _
                  & (Format(tDays, "0#")) & tboxCalcFrom.Text.Substring(5, 5)
            tboxCalcThru.Text = todate
            saDates(1, 2) = modDateYYYY(tboxCalcThru.Text)
            ' Both labels show the same month name and year because the range covers a single
            ' month.
            lblCalcDate1.Text = modFunGetAlphaMonth(smDate) & " " & smDate.Substring(6, 4)
            lblCalcDate2.Text = lblCalcDate1.Text
        End If
        ' The markers are tested in order (Calc, Review, Begin or Acquire, Disposal), and the
        ' first one found wins, so later markers are not examined. A match replaces the InStr
        ' position with a balBoxes index: 1 for CalcFrom, 5 for ReviewFrom, 3 for AcqFrom and 11
        ' for DisposedFrom.
        jcurline = InStr(1, sFilesLine, "[Set Calc", CompareMethod.Text)
        If jcurline > 0 Then
            jcurline = 1
        End If
        If jcurline = 0 Then
            jcurline = InStr(1, sFilesLine, "[Set Review", CompareMethod.Text)
            If jcurline > 0 Then
                jcurline = 5
                ' The matched filter pair copies the calculation range and is tinted light yellow
                ' to show it was prefilled.
                tboxReviewFrom.Text = ShowAnyDate(tboxCalcFrom.Text)
                tboxReviewFrom.BackColor = Color.LightYellow
                tboxReviewThru.Text = ShowAnyDate(tboxCalcThru.Text)
                tboxReviewThru.BackColor = Color.LightYellow
            End If
            If jcurline = 0 Then
                jcurline = InStr(1, sFilesLine, "[Set Begin", CompareMethod.Text)
                If jcurline = 0 Then
                    jcurline = InStr(1, sFilesLine, "[Set Acquire", CompareMethod.Text)
                End If
                If jcurline > 0 Then
                    jcurline = 3
                    tboxAcqFrom.Text = ShowAnyDate(tboxCalcFrom.Text)
                    tboxAcqFrom.BackColor = Color.LightYellow
                    tboxAcqThru.Text = ShowAnyDate(tboxCalcThru.Text)
                    tboxAcqThru.BackColor = Color.LightYellow
                    ' Only the Begin or Acquire marker flags the report as a new-records report.
                    bNewRecordsReport = True
                End If
            End If
            If jcurline = 0 Then
                jcurline = InStr(1, sFilesLine, "[Set Disposal", CompareMethod.Text)
                If jcurline > 0 Then
                    jcurline = 11
                    tboxDisposedFrom.Text = ShowAnyDate(tboxCalcFrom.Text)
                    tboxDisposedFrom.BackColor = Color.LightYellow
                    tboxDisposedThru.Text = ShowAnyDate(tboxCalcThru.Text)
                    tboxDisposedThru.BackColor = Color.LightYellow
                End If
            End If
        End If
        ' Without any marker, focus starts at the report name box, and the "ALPHA REPORT" test
        ' runs only in that case.
        If jcurline > 0 Then
            bStartBox = CType(balBoxes(jcurline), TextBox)
        Else
            If InStr(UCase(sFilesLine), "ALPHA REPORT") > 0 Then
                bIamAlphaReport = True
            End If
            bStartBox = tboxReportName
        End If
        'Display report name for future reference.
        If imReportNumber <> 97 Then
            Dim j As Integer = 0
            ' The title is the descriptor text before the first "[": for "Asset List [Set
            ' Review]", j is 12 and the title is "Asset List " with its trailing space. If "[" is
            ' missing or is the first character, the whole line is used. Report 97 keeps the title
            ' read from the projection file, or "00".
            j = InStr(1, sFilesLine, "[", CompareMethod.Text)
            If j > 1 Then
                smReportTitle = sFilesLine.Substring(0, j - 1)
            Else
                smReportTitle = sFilesLine
            End If
        End If
        tboxReportName.Text = smReportTitle
        ' The length guard keeps Substring(0, 6) from throwing on titles shorter than six
        ' characters; any title starting with "CUSTOM", in any case, disables multiple-column
        ' output.
        If Len(smReportTitle) > 5 Then
            If UCase(smReportTitle.Substring(0, 6)) = "CUSTOM" Then
                bMultipleColumnOutputIsOkay = False
            End If
        End If
        Dim sName As String = ""
        ' For History Audit titles, "CHANGES" is checked before "POSTING", so a title containing
        ' both becomes an audit report. Titles without "HISTORY AUDIT" leave both flags as they
        ' were.
        If InStr(UCase(smReportTitle), "HISTORY AUDIT") > 0 Then
            If InStr(UCase(smReportTitle), "CHANGES") > 0 Then
                bAuditReport = True
                ToolTip1.SetToolTip(LabelCRTRecords, " Click to create Audit Report. ")
            ElseIf InStr(UCase(smReportTitle), "POSTING") > 0 Then
                bAuditRecap = True
                bIActuallyAmBAuditRecapReport = True 'may change bAuditRecap
                ToolTip1.SetToolTip(LabelCRTRecords, " Click to create Audit Recap report. " _
                                    & smFeed & " Records and Totals for each month will be displayed. ")
                ToolTip1.SetToolTip(LabelCRTTotals, " Click to create Audit Recap report. " _
                                    & smFeed & " Only Totals for each month will be displayed. ")
                bAuditReport = False
                If bmAllocate Then
                End If
            Else
                bAuditReport = False
                bAuditRecap = False
            End If
        End If
        ' This method only ever clears bThisReportCanHaveMultiples, both here and for reports 97
        ' and 99; it never sets it back to True.
        If InStr(UCase(smReportTitle), "JOURNAL VOUCHER") > 0 Or InStr(UCase(smReportTitle), "DISPOSAL") > 0 _
                Or InStr(UCase(smReportTitle), "TAG NUMBER") > 0 Then
            bThisReportCanHaveMultiples = False
        End If
        sMyReportName = smReportTitle

        lblCalc.Text = " Calculate " & modAmoType
        ' The field filter list is built only for runs that are neither EOM nor "U02"; the Else
        ' branch hides the filter panels instead.
        If bEOM = False And smAPPU <> "U02" Then
            salFields = New ArrayList
            With salFields
                ' Entry 0 is a prompt, so real fields start at list index 1. Fields 3, 8, 12, 18,
                ' 21 and 23 are not listed, and only fields with a nonzero length appear.
                ' One-digit numbers get three spaces and two-digit numbers one space, so the names
                ' line up, and fields 24 to 29 are tagged "(Calculated)".
                .Add("(click to assign filter values)")
                If iaFLen(1) > 0 Then .Add("1   " & saFName(1))
                If iaFLen(2) > 0 Then .Add("2   " & saFName(2))
                If iaFLen(4) > 0 Then .Add("4   " & saFName(4))
                If iaFLen(5) > 0 Then .Add("5   " & saFName(5))
                If iaFLen(6) > 0 Then .Add("6   " & saFName(6))
                If iaFLen(7) > 0 Then .Add("7   " & saFName(7))
                If iaFLen(9) > 0 Then .Add("9   " & saFName(9))
                If iaFLen(10) > 0 Then .Add("10 " & saFName(10))
                If iaFLen(11) > 0 Then .Add("11 " & saFName(11))
                If iaFLen(13) > 0 Then .Add("13 " & saFName(13))
                If iaFLen(14) > 0 Then .Add("14 " & saFName(14))
                If iaFLen(15) > 0 Then .Add("15 " & saFName(15))
                If iaFLen(16) > 0 Then .Add("16 " & saFName(16))
                If iaFLen(17) > 0 Then .Add("17 " & saFName(17))
                If iaFLen(19) > 0 Then .Add("19 " & saFName(19))
                If iaFLen(20) > 0 Then .Add("20 " & saFName(20))
                If iaFLen(22) > 0 Then .Add("22 " & saFName(22))
                If iaFLen(24) > 0 Then .Add("24 " & saFName(24) & " (Calculated)")
                If iaFLen(25) > 0 Then .Add("25 " & saFName(25) & " (Calculated)")
                If iaFLen(26) > 0 Then .Add("26 " & saFName(26) & " (Calculated)")
                If iaFLen(27) > 0 Then .Add("27 " & saFName(27) & " (Calculated)")
                If iaFLen(28) > 0 Then .Add("28 " & saFName(28) & " (Calculated)")
                If iaFLen(29) > 0 Then .Add("29 " & saFName(29) & " (Calculated)")
                If iaFLen(30) > 0 Then .Add("30 " & saFName(30))
            End With
            Dim ilast As Integer
            ilast = salFields.Count - 1
            For iendex = 0 To ilast
                lboxFields.Items.Add(salFields(iendex))
            Next iendex
            With lblGoNow
            End With
            ' Report 98 also lands in this Case, but it only runs the allocation step at the end.
            Select Case imReportNumber
                Case 97 To 99
                    If imReportNumber = 97 Then
                        bThisReportCanHaveMultiples = False
                        ' PanelFuture is placed directly under the report name panel, and the
                        ' Fields and Values panels are pushed below it to make room.
                        PanelFuture.Left = PanelFields.Left
                        PanelFuture.Top = PanelReportName.Top + PanelReportName.Height
                        PanelFields.Top = PanelFuture.Top + PanelFuture.Height
                        PanelValues.Top = PanelFields.Top
                        lblCalc.Text = "Calculate Future " & modAmoType
                        ' For report 97 the report name box becomes a six-character entry for "00"
                        ' or a two-digit subtotal field number, as lblFutureText explains.
                        With tboxReportName
                            .Top = 4
                            .MaxLength = 6
                            .Width = 50
                            lblReportName.Visible = False
                        End With
                        saText = " Click Help(?) for more about Summary vs Subtotals, " & smFeed _
                            & " Future Period dates and additional information. "
                        ToolTip1.SetToolTip(lblFutureText, saText)
                        ToolTip1.SetToolTip(tboxReportName, saText)
                        With lblFutureText
                            .Left = tboxReportName.Left + tboxReportName.Width + 4
                            .Top = tboxReportName.Top + 2
                            .BringToFront()
                            .Width = 420
                            .Text = "00=Summary Page only or two digit field number Subtotal"
                            .Visible = True
                        End With
                        ' The renew-records box is stacked under lblFutureText, lines up with the
                        ' report name box and is given the same width.
                        With tboxRenewRecords
                            .Width = tboxReportName.Width
                            .Top = lblFutureText.Top + 20
                            .Left = tboxReportName.Left
                            .BringToFront()
                            .Visible = True
                        End With
                        With lblRenewRecords
                            .Width = 200
                            .Top = tboxRenewRecords.Top + 2
                            .Left = lblFutureText.Left
                            .Visible = True
                            .BringToFront()
                        End With
                        saText = " Normally 'N' for do not Renew Records." & smFeed _
                            & " Enter 'R' to Renew records upon maturity plus optional increase %. " & smFeed _
                            & " Click Help(?) for more information. "
                        ToolTip1.SetToolTip(lblRenewRecords, saText)
                        ToolTip1.SetToolTip(tboxRenewRecords, saText)
                    ElseIf imReportNumber = 99 Then
                        With LabelExportGo
                            .Left = LabelRecordsAndTotals.Left
                            .Top = LabelEsc.Top - 2
                            .Visible = True
                            .BringToFront()
                        End With
                        ToolTip1.SetToolTip(LabelExportGo, " Open the export options screen. ")
                        bThisReportCanHaveMultiples = False
                        ' For export, the report name box holds explanatory text instead of a
                        ' title and takes its panel's background color so it blends in.
                        tboxReportName.Text = " Create an export file of all or selected records. Save on disk plus Copy to a spreadsheet"
                        tboxReportName.BackColor = PanelReportName.BackColor
                        With lblReportName
                            .Text = "Export records"
                            .Width = 115
                            ' The label borrows lblCalc's image, and its Tag "DARK" matches the
                            ' color scheme passed to psubModColorSetAControlColor on the next
                            ' statement.
                            .Image = lblCalc.Image
                            .ImageAlign = ContentAlignment.MiddleRight
                            .Tag = "DARK"
                            .BringToFront()
                        End With
                        psubModColorSetAControlColor(lblReportName, "DARK")
                        ToolTip1.SetToolTip(lblReportName, " Click Help(?) for more information about Exporting records. ")
                    End If
                    If bmAllocate Then
                        psubSetLblReportFormat()
                    End If
                Case Else
            End Select
        Else
            With lblGoNow
                Select Case smAPPSubU
                    Case "FXQ"
                    Case Else
                End Select
                ' Runs that are EOM or "U02" hide every filter panel and the navigation label,
                ' leaving only the date controls and F1 help.
                PanelAcq.Visible = False
                PanelReview.Visible = False
                PanelAltBegin.Visible = False
                PanelTakePrior.Visible = False
                PanelDisposed.Visible = False
                PanelFields.Visible = False
                PanelValues.Visible = False
                iTbox = 1
                lblNavigate.Visible = False
                LabelF1.Text = modLabelSetText(LabelF1, "Screen Help  F1")
                LabelF1.Visible = True
                ' An EOM run covers a single month, so the Thru controls are hidden, the From
                ' label reads "For" and the From buttons shift right by 20 to fit the wider label.
                If bEOM Then
                    lblCalcFrom.Text = "For"
                    With lblCalcFrom
                        .Width = .Width + 20
                    End With
                    With btnCalcFromPrior
                        .Left = .Left + 20
                    End With
                    btnCalcFromNext.Left = btnCalcFromPrior.Left
                    lblCaclThru.Visible = False
                    lblCalcDate2.Visible = False
                    btnCalcThruPrior.Visible = False
                    btnCalcThruNext.Visible = False
                    lblMonths.Visible = False
                End If
            End With
        End If
        ' RB1 is the default. bReportShouldUseAHistoryFile becomes True below only for runs that
        ' are neither EOM nor audit reports and that have bmCreateHistory set.
        bReportShouldUseAHistoryFile = False 'Set if RB2 is checked because this is for subsequent loops.
        RB1.Checked = True
        RB2.Checked = False
        alHistoryFiles = New ArrayList
        If bmCreateHistory Then
            ' The search covers the subfolders of the current directory, and only folder names
            ' longer than three characters that start with "EOM" (in any case) and end with the
            ' company number are searched.
            Dim HistoriesFound As String() = Directory.GetDirectories(Path.GetFullPath(Directory.GetCurrentDirectory()))
            Dim i As Integer
            Dim iCurrentLine As Integer
            Dim CompNum As String
            Try
                i = UBound(HistoriesFound)
                If i >= 0 Then
                    CompNum = imCompanyNumber
                    For iCurrentLine = 0 To i
                        Dim saLine() As String
                        ' Splitting the path on the directory separator and taking the last part
                        ' gives the folder's own name.
                        saLine = Split(HistoriesFound(iCurrentLine), Path.DirectorySeparatorChar, -1, CompareMethod.Text)
                        If UBound(saLine) > 0 Then
                            Dim sTrimmedName As String
                            sTrimmedName = saLine(UBound(saLine))
                            If Len(sTrimmedName) > 3 Then
                                If UCase(sTrimmedName.Substring(0, 3)) = "EOM" Then
                                    If Len(sTrimmedName) >= Len(CompNum) AndAlso sTrimmedName.Substring(Len(sTrimmedName) - Len(CompNum), Len(CompNum)) = CompNum Then
                                        Try
                                            ' Errors while listing one folder are ignored, so the
                                            ' scan still yields whatever files were collected
                                            ' before the failure.
                                            Dim sFiles() As String = Directory.GetFiles(Path.GetFullPath(HistoriesFound(iCurrentLine)), "*.*")
                                            i = UBound(sFiles)
                                            If i >= 0 Then
                                                For tform = 0 To i
                                                    Dim sFileName As String
                                                    sFileName = sFiles(tform)
                                                    ' Without allocation, a file is kept only if its
                                                    ' full path contains sqFileMaster (compared
                                                    ' case-insensitively); with allocation, every file
                                                    ' in a matching folder is kept.
                                                    If Not bmAllocate Then
                                                        If InStr(UCase(sFileName), UCase(sqFileMaster), CompareMethod.Text) > 0 Then
                                                            alHistoryFiles.Add(sFiles(tform))
                                                        End If
                                                    Else
                                                        alHistoryFiles.Add(sFiles(tform))
                                                    End If
                                                Next tform
                                            End If
                                        Catch
                                        End Try
                                    End If
                                End If
                            End If
                        End If
                    Next iCurrentLine
                End If
            Catch
            End Try
        End If
        ' The label wording and radio captions depend on bEOM and the audit flags, which is why
        ' this block comes after those flags are set.
        With lblHistory 'This applies to all version including CRT vs Print (etc)
            .Text = "A Monthly Posting History file"
            If bEOM Then
                .Text &= " already exists for this month."
                .Text &= "This Monthly Posting should:"
                RB1.Text = "Replace Existing"
                RB2.Text = "No, do not replace"
            Else
                .Text &= " exists for the ""From"" month. "
                If bAuditReport Or bAuditRecap Then
                    .Text &= " OK to use."
                    lblCalc.Text = "History dates"
                Else
                    .Text &= "For this report output, use records in the:"
                    RB1.Text = "Master File"
                    RB2.Text = "History File"
                    If bmCreateHistory Then
                        bReportShouldUseAHistoryFile = True
                    End If
                End If
            End If
        End With
        ' This is called after the label and radio texts are set, so whatever it shows is already
        ' up to date.
        psubPanelHistoryVisible()
        If bmCreateHistory = True Then
        Else
            ' When no history is created, the space of PanelHistory is reclaimed: the five filter
            ' panels move up by its height, and that height is added to PanelTakePrior, or to
            ' PanelDisposed when smAPPSubU is "FXQ".
            With PanelAcq
                .Top -= PanelHistory.Height
            End With
            With PanelReview
                .Top -= PanelHistory.Height
            End With
            With PanelAltBegin
                .Top -= PanelHistory.Height
            End With
            With PanelTakePrior
                .Top -= PanelHistory.Height
            End With
            With PanelDisposed
                .Top -= PanelHistory.Height
            End With
            If smAPPSubU <> "FXQ" Then
                With PanelTakePrior
                    .Height += PanelHistory.Height
                End With
            Else
                With PanelDisposed
                    .Height += PanelHistory.Height
                End With
            End If
        End If
        If bmMyReportsIsActive Then
            If Trim(smMyReportFilters) <> "" Then
                Dim sMyFields() As String
                Dim sAField() As String
                ' Saved filters are entries separated by smdot; each entry is split by smsquare
                ' into a field number followed by its values.
                sMyFields = Split(smMyReportFilters, smdot, -1, CompareMethod.Text)
                For i As Integer = 0 To UBound(sMyFields)
                    If Trim(sMyFields(i)) <> "" Then
                        Try
                            sAField = Split(sMyFields(i), smsquare, -1, CompareMethod.Text)
                            ' Converting the first part to Integer throws on non-numeric text, and
                            ' the Try then skips only that entry.
                            Dim iField As Integer = sAField(0)
                            ' The entry is applied only when the field number is between 1 and
                            ' imMaxFields, the field has a nonzero length and it is not a "D" type
                            ' field.
                            If iField > 0 And iField < imMaxFields + 1 Then
                                If iaFLen(iField) > 0 Then
                                    If saFType(iField) <> "D" Then
                                        If UBound(sAField) > 0 Then
                                            Dim values As String = ""
                                            ' Every value is followed by smFeed: for an entry of
                                            ' "5", "A" and "B" separated by smsquare, field 5
                                            ' receives "A" & smFeed & "B" & smFeed.
                                            For j As Integer = 1 To UBound(sAField)
                                                values &= sAField(j) & smFeed
                                            Next j
                                            psubDisplaySearchFields(iField, values)
                                        End If
                                    End If
                                End If
                            End If
                        Catch
                        End Try
                    End If
                Next i
            End If
        End If
    End Sub

End Class
