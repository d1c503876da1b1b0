' Holds report-form helpers that reset shared report state, run the report work inside
' progress-bar handling, and manage the calculation date range, history-file selection, monthly
' notes and journal voucher display options. psubCleanUp rebuilds the shared collections and then
' calls psubPanelHistoryVisible, which reads tboxCalcFrom as MM/DD/YYYY when history is being
' created. psubU02FutureDates and psubDisplayNewCalcDates keep tboxCalcFrom, tboxCalcThru,
' sCalcDate1 and sCalcDate2 in step. Journal voucher settings live in one small file:
' psubSaveJVDisplay writes it, psubGetJVDisplay reads it back into bmJournalIsRecords,
' bmJournalBoth, bDisplayAlternates and bAlwaysIncludeNotes, and psubSetJVDisplay saves and then
' re-reads a new choice.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.IO
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Drawing.Drawing2D

Partial Public Class FormReport
    Inherits MasterForm
#Region "Declarations"

    ''' <summary>
    ''' Resets every shared report collection, matrix, flag and error field so one report run does
    ''' not see values left by the previous one. Collections are replaced with new empty lists, and
    ''' arrays are ReDim'd without Preserve to size 1 or (1, 1), which discards their contents.
    ''' </summary>
    Private Sub psubCleanUp()

        'Do the clean up here to avoid errors going in and out of reports

        alHistoryFirstDateIDs = New ArrayList
        alHistoryFirstDateDates = New ArrayList

        ' Zero header rows and no quarterly columns are the defaults; a report that needs them
        ' must set them after this reset.
        imPopulateExcelWithThisManyHeaderRows = 0
        bDoQuarterlyReconColumns = False


        bmFormReportViewCanPrint = True

        ReDim sMTX(1)

        alFASBErrors = New ArrayList

        alHistoryRecapAmounts = New ArrayList

        almRecords = New ArrayList

        alHistoryReconMethod5BegBalances = New ArrayList

        alGraph = New ArrayList
        imError = 0

        sReportError = ""
        salPage = New ArrayList

        alWork = New ArrayList
        sList = New ArrayList

        almRecords = New ArrayList

        salLines = New ArrayList


        almJVArray = New ArrayList
        almJVLineAmounts = New ArrayList

        smJVLineDebits = ""
        smjvlineCredits = ""


        alReportExport = New ArrayList
        alFutureKeys = New ArrayList

        ' These ReDim calls leave one-element arrays whose old values are dropped, so code that
        ' fills them must ReDim to its real size first.
        ReDim sMatrixHeadings(1)
        ReDim sMatrixGraphHeadings(1)

        ReDim dMatrixTotals(1, 1)
        ReDim dMatrixTotalsAccum(1, 1)
        ReDim dmatrixTotalsBal(1, 1)
        ReDim dMatrixTotalsCost(1, 1)
        ReDim dAuditReconTotals(1, 1)

        ReDim dMonthlyRecon(1, 1)


        alHistoryReconDuplicateRecords = New ArrayList


        sAlvoniaAllIntercompanyNames = New ArrayList

        MLV = New ArrayList

        MLVColumns = New ArrayList
        MLVText = ""

        ' Runs after the reset so the history panel and history file names are chosen again from
        ' the current tboxCalcFrom date.
        psubPanelHistoryVisible()

        ' Report 97 is the only report that gets these extra future-value lists rebuilt here.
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
        bmClipboardActive = False
        modKillClipboard()

    End Sub

    ''' <summary>
    ''' Wraps psubDoReports so that progress-bar start and end always pair up. Any exception is
    ''' passed to qsubThreadExError instead of propagating, and the Finally block ends the progress
    ''' bar whether the report succeeds or fails.
    ''' </summary>
    Friend Sub psubThreadDoReports()
        ' ## DO NOT ADD VARIABLES AFTER THIS ONLY BEFORE
        ' first thread instruction
        Try
            ' Cleared before any report work starts; this method does not set it back.
            bOkayToSaveMaster = False


            qsubPBarBeginoThread(Me)


            psubDoReports()


        Catch ex As Exception

            qsubThreadExError(ex.Message, ex.ToString)

        Finally

            qsubPBarEndoThread()


        End Try
    End Sub

    ''' <summary>
    ''' Shows the description picker for the current field and appends the chosen description to
    ''' tboxValues. The description file number comes from iFieldNumberValue: normally the field
    ''' plus 100, but with additional reporting some fields map to low numbers, e.g. field 13 gives
    ''' file 10 and fields 9 to 11 give file 9. Only a number below 100 triggers the prompt asking
    ''' where to copy from.
    ''' </summary>
    Private Sub psubF7()
        Dim smResponse As String
        ' Does nothing when the F7 button is hidden, so keyboard shortcuts cannot open the picker
        ' for fields that do not support it.
        If BtnF7.Visible = False Then Exit Sub
        If bmAdditionalReporting = False Then
            imDescriptionFile = iFieldNumberValue + 100
        Else
            Select Case iFieldNumberValue
                Case 9, 10, 11
                    imDescriptionFile = 9
                Case 13
                    imDescriptionFile = 10
                Case 14
                    imDescriptionFile = 11
                Case 15
                    imDescriptionFile = 12
                Case 17
                    imDescriptionFile = 13
                Case Else
                    imDescriptionFile = iFieldNumberValue + 100
            End Select

            ' Kept so that answering N can switch from the low-numbered file to the field-plus-100
            ' file; it is reset to 0 after the dialog closes.
            imdescriptionFileField = iFieldNumberValue + 100
        End If

        smResponse = "Y"

        If imDescriptionFile < 100 Then ' this is a user-created description
            Dim smMessage As String
            smMessage = "A value can be copied from entries in this field's Description File" & smFeed
            smMessage = smMessage & "or from a list of all values in Master File records." & smFeed
            smMessage = smMessage & smFeed
            smMessage = smMessage & "View and copy from:" & smFeed
            smMessage = smMessage & "D = Description File" & smFeed
            smMessage = smMessage & "M = Master File values" & smFeed
            smMessage = smMessage & smFeed
            smResponse = qfunMsgBox(smMessage & qfunPadForBiggerMsgBox(100), "Copy from source", "YNC-D-M", "Y", "")
            Me.Refresh()
        End If
        ' Cancel skips the dialog but still jumps to ExitF7 so the caret and focus are put back in
        ' tboxValues.
        If smResponse = "C" Then GoTo ExitF7

        If smResponse = "N" Then
            imDescriptionFile = imdescriptionFileField
        End If

        Me.Cursor = Cursors.WaitCursor
        If bmMarketing = False Then qsubDoing(True, "Reading file, formatting records")
        ' Set only while the dialog is open and cleared right after, in both the success and
        ' exception paths.
        bOkayToCopyMultipleDescriptions = True

        Dim smInitializedString As String
        Try
            Dim FViewDescriptions As New FormViewDescriptions
            FViewDescriptions.ShowDialog(Me)
            FViewDescriptions.Dispose()
            imdescriptionFileField = 0
        Catch ex As Exception
            Me.Cursor = Cursors.Default
        End Try
        Me.Cursor = Cursors.Default
        bOkayToCopyMultipleDescriptions = False

        smInitializedString = tboxValues.Text

        ' In VB, comparing a string with Nothing treats an empty string as equal to Nothing, so an
        ' empty description leaves the box unchanged.
        If smDescription <> Nothing Then
            smInitializedString = modMakeNothing(smInitializedString)
            If VB.Len(smInitializedString) > 0 Then
                ' Adds a line break before appending unless the text already ends with one.
                If VB.Len(smInitializedString) < 2 OrElse smInitializedString.Substring(VB.Len(smInitializedString) - 2, 2) <> smFeed Then smInitializedString = smInitializedString & smFeed
                ' Example: text "abc" without a trailing feed becomes "abc" & smFeed & description
                ' & smFeed, so each copied description ends on its own line.
                tboxValues.Text = smInitializedString & smDescription & smFeed
            Else
                tboxValues.Text = smDescription & smFeed
            End If
        End If

        qsubDoing(False, " ")

ExitF7:
        tboxValues.SelectionLength = 0
        ' Puts the caret after the last character, so further typing or copying continues at the
        ' end.
        tboxValues.SelectionStart = VB.Len(tboxValues.Text)
        tboxValues.Refresh()

        ModForm.qsubMoveCursor(alMoveCursorArray)
        tboxValues.Focus() : Return

    End Sub

    ''' <summary>
    ''' Moves focus forward among the editable boxes, but only while bUpdatingTBoxValues is set.
    ''' When iTbox is 0 focus goes to item 3 of balBoxes; otherwise SelectNextControl moves forward
    ''' from the active control and wraps at the end.
    ''' </summary>
    Private Sub psubNextBox()
        If bUpdatingTBoxValues = True Then
            If tboxValues.Focus Then Return
            If iTbox = 0 Then
                CType(balBoxes.Item(3), TextBox).Focus() : Return
            Else
                Try
                    ' A cast failure, when the active control is not a TextBox, is swallowed and
                    ' focus stays where it was.
                    Dim B As TextBox = CType(Me.ActiveControl, TextBox)
                    Me.SelectNextControl(B, True, True, True, True)
                Catch
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirror of psubNextBox: from iTbox 0 focus wraps to the last box in balBoxes, otherwise
    ''' SelectNextControl moves backward from the box at index iTbox.
    ''' </summary>
    Private Sub psubPriorBox()

        If bUpdatingTBoxValues = True Then
            If tboxValues.Focus Then Return

            If iTbox = 0 Then
                CType(balBoxes.Item(balBoxes.Count - 1), TextBox).Focus() : Return
            Else
                Dim B As TextBox = CType(balBoxes.Item(iTbox), TextBox)
                Me.SelectNextControl(B, False, True, True, True)
            End If

        End If

    End Sub

    ''' <summary>
    ''' The second test reads the flag again after psubLeaveFields, so if that call clears
    ''' bUpdatingFieldValues, psubleaveBoxes also runs in the same click.
    ''' </summary>
    Private Sub psubOtherClicks()
        ' update the last field or box if it is open for updates

        If bUpdatingFieldValues Then psubLeaveFields()
        If bUpdatingFieldValues = False Then psubleaveBoxes()

    End Sub

    ''' <summary>
    ''' Moves a YYYYMM string one month up or down, rolling the year at the ends. Example: "202312"
    ''' up gives month 13, which becomes 1 with year 2024, so "202401"; "202401" down gives
    ''' "202312". If the new year falls outside 1900 to 2199 the input is returned unchanged.
    ''' </summary>
    Private Function pfunBumpCalcDates(ByVal sDate As String, ByVal bUp As Boolean) As String
        Dim imMonth As Integer
        Dim imyear As Integer
        ' With Option Strict Off, the two-character and four-character substrings are converted
        ' implicitly to Integer, so sDate must start with digits in YYYYMM order.
        imMonth = sDate.Substring(4, 2)
        imyear = sDate.Substring(0, 4)
        If bUp = True Then
            imMonth = imMonth + 1
            If imMonth > 12 Then
                imMonth = 1
                imyear = imyear + 1
            End If
        Else
            imMonth = imMonth - 1
            If imMonth < 1 Then
                imMonth = 12
                imyear = imyear - 1
            End If
        End If
        If imyear < 1900 Or imyear > 2199 Then Return sDate
        sDate = modZeroFill(imyear, 4) & modZeroFill(imMonth, 2)
        Return sDate
    End Function


    ''' <summary>
    ''' Converts sCalcDate1 and sCalcDate2, both YYYYMM, into the month labels and the MM/DD/YYYY
    ''' boxes, using the first day of the start month and the last day of the end month. It then
    ''' shows the month count and sets the export month count.
    ''' </summary>
    Private Sub psubDisplayNewCalcDates()
        Dim smDate As String
        Dim imDaysInMonth As Long
        Dim imMonths As Long

        lblCalcDate1.Text = modFunGetAlphaMonth(sCalcDate1.Substring(4, 2)) & " " & sCalcDate1.Substring(0, 4)
        lblCalcDate2.Text = modFunGetAlphaMonth(sCalcDate2.Substring(4, 2)) & " " & sCalcDate2.Substring(0, 4)

        tboxCalcFrom.Text = sCalcDate1.Substring(4, 2) & "/01/" & sCalcDate1.Substring(0, 4)

        ' Day 28 is a placeholder used to build an MM/DD/YYYY string; DaysInMonth then supplies
        ' the real last day, e.g. "202402" gives "02/28/2024", then 29 days, then "02/29/2024".
        smDate = sCalcDate2.Substring(4, 2) & "/28/" & sCalcDate2.Substring(0, 4)
        imDaysInMonth = System.DateTime.DaysInMonth(smDate.Substring(6, 4), smDate.Substring(0, 2))
        ' Keeps "MM/" from position 0, inserts the two-digit day, and keeps "/YYYY" from position
        ' 5.
        tboxCalcThru.Text = smDate.Substring(0, 3) & modZeroFill(imDaysInMonth, 2) & smDate.Substring(5, 5)

        imMonths = modCalcTime(modGetDate(tboxCalcFrom.Text, True), modGetDate(tboxCalcThru.Text, True), 1)
        ' The value shown and exported is the modCalcTime result plus one.
        imMonths = imMonths + 1
        lblMonths.Text = imMonths

        ' Reports that cannot produce multiples always export a single month, whatever range is
        ' shown.
        If bThisReportCanHaveMultiples = True Then
            iExportCalculateMonths = imMonths
        Else
            iExportCalculateMonths = 1
        End If

        ' A one-month range blends into the panel colours, while a longer range uses the subtotal
        ' label colour so it stands out.
        If imMonths = 1 Then
            lblMonths.Text = lblMonths.Text & " mo"
            lblMonths.BackColor = PanelCalc.BackColor
            lblMonths.ForeColor = PanelCalc.ForeColor
        Else
            lblMonths.Text = lblMonths.Text & " mos"
            If bmUse2019ColorScheme Then
                lblMonths.BackColor = FColors.LabelSubtotalThreeNew.BackColor
                lblMonths.ForeColor = Color.Black
            Else
                lblMonths.BackColor = FColors.LabelSubtotalThreeNew.BackColor
            End If
        End If

        Return

    End Sub

    ''' <summary>
    ''' Picks the history file names for the current calculation date and shows or hides the history
    ''' panel. The cost-center and method names start as the master names and are replaced only when
    ''' a matching dated history file is found. The panel itself changes only when bmCreateHistory
    ''' is set.
    ''' </summary>
    Private Sub psubPanelHistoryVisible()

        sHistoryFileName = ""

        sHistoryCostCenterFileName = smMasterCostCenters
        sHistoryMethodsFileName = smMasterMethodNames

        If bmCreateHistory Then
            If alHistoryFiles.Count > 0 Then

                Dim sFromDate As String
                Dim sFileID As String
                Dim imCounter As Integer

                'proper history is the month prior
                'eg if the calculate from is 10/01/20 then should run Sep, 2020

                sFromDate = tboxCalcFrom.Text
                ' The key is YYYY plus MM taken from tboxCalcFrom in MM/DD/YYYY form, followed by
                ' the master file name. Example: "10/01/2020" gives "202010" followed by
                ' sqFileMaster.
                sFileID = sFromDate.Substring(6, 4) & sFromDate.Substring(0, 2) & sqFileMaster

                For imCounter = 0 To alHistoryFiles.Count - 1

                    sFromDate = alHistoryFiles.Item(imCounter)
                    ' Case-insensitive substring match; the first file in alHistoryFiles that
                    ' contains the key wins.
                    If InStr(sFromDate, sFileID, CompareMethod.Text) > 0 Then
                        sHistoryFileName = sFromDate
                        Exit For
                    End If
                Next

                'Allocate history report uses file U06 Historical Cost Centers and U07 Historical Methods history files
                'When allocating using a history method, Create JV formulas need to use file U11 For historical Source Values
                ' U07 and U08 need to be backed up So that when a prior period Is unallocated And then re-allocated all of the values are there
                ' This affects this module in that when a history file name is established that now there are two to consider for allocate

                If bmAllocate Then
                    Dim bFound As Boolean
                    bFound = False
                    sFromDate = tboxCalcFrom.Text
                    sFileID = sFromDate.Substring(6, 4) & sFromDate.Substring(0, 2) & smMasterMethodNames
                    For imCounter = 0 To alHistoryFiles.Count - 1

                        sFromDate = alHistoryFiles.Item(imCounter)
                        If InStr(sFromDate, sFileID, CompareMethod.Text) > 0 Then
                            sHistoryMethodsFileName = sFromDate
                            bFound = True
                            Exit For
                        End If
                    Next

                    ' The cost-center history file is looked up only when a methods history file
                    ' exists; otherwise both stay on the master names.
                    If bFound Then

                        sFromDate = tboxCalcFrom.Text
                        sFileID = sFromDate.Substring(6, 4) & sFromDate.Substring(0, 2) & smMasterCostCenters
                        For imCounter = 0 To alHistoryFiles.Count - 1

                            sFromDate = alHistoryFiles.Item(imCounter)
                            If InStr(sFromDate, sFileID, CompareMethod.Text) > 0 Then
                                sHistoryCostCenterFileName = sFromDate
                                Exit For
                            End If
                        Next

                    End If

                End If

            End If

            ' The panel is shown only when a matching history file name was found.
            If Trim(sHistoryFileName) <> "" Then
                If bAuditReport = True Or bIActuallyAmBAuditRecapReport = True Then
                    RB1.Visible = False
                    RB2.Visible = False
                End If
                PanelHistory.Visible = True
                psubModColorContrast(PanelCalc, PanelHistory)

                PanelCalc.TabStop = False
                RB1.TabStop = False
                RB2.TabStop = False

                PanelCalc.BorderStyle = BorderStyle.None
            Else
                PanelHistory.Visible = False
                PanelCalc.BorderStyle = BorderStyle.None
            End If

        End If

        ' Runs in every path, including when no history is created, so these labels always take
        ' the calculation panel's background.
        lblCalcFrom.BackColor = PanelCalc.BackColor
        lblCaclThru.BackColor = PanelCalc.BackColor

        Exit Sub
    End Sub

    ''' <summary>
    ''' Returns the fixed code "H01"; pfunHistory2 returns "H02" and pfunHistory3 returns an empty
    ''' string.
    ''' </summary>
    Friend Function pfunHistory1() As String
        Return "H01"
    End Function

    Private Function pfunHistory2() As String
        Return "H02"
    End Function

    Private Function pfunHistory3() As String
        Return ""
    End Function

    ''' <summary>
    ''' Loads the per-company notes file into TboxNotes and lays out the notes controls under the
    ''' history panel, but only when bEOM is set. Each line read from the file is added with smFeed
    ''' after it, and a read error leaves the box empty.
    ''' </summary>
    Private Sub psubOpenNotes()
        If bEOM = False Then Exit Sub

        Dim smtooltip As String = " Enter reminder notes of any kind. "
        ToolTip1.SetToolTip(LblNotes, smtooltip)
        ToolTip1.SetToolTip(TboxNotes, smtooltip)

        LblNotes.Text = "If you need to do something beforehand each month, enter a reminder note:"


        Dim fl As String
        fl = "Notes" & imCompanyNumber & ".txt"
        Dim alData As New ArrayList
        ' The file name includes the company number, so each company keeps its own notes.
        alData = modDataFunReadAnyFile(fl, "Monthly Posting Notes")
        Dim i As Integer

        TboxNotes.Text = ""
        Try
            For i = 0 To alData.Count - 1
                TboxNotes.Text = TboxNotes.Text & CType(alData(i), String) & smFeed
            Next
        Catch
            TboxNotes.Text = ""
        End Try

        ' Cleared after filling the box, so psubSaveNotes prompts only if the flag is set again
        ' afterwards.
        bDidNotesChange = False

        'Label for Notes
        With LblNotes
            .Left = PanelHistory.Left
            .Top = PanelHistory.Top + PanelHistory.Height + 40
            ' Spans the history panel and the fields panel, less 10 pixels, and TboxNotes takes
            ' the same width.
            .Width = PanelHistory.Width + PanelFields.Width - 10
            .Visible = True
            .BringToFront()
        End With
        'Textbox
        With TboxNotes
            .Left = LblNotes.Left
            .Top = LblNotes.Top + LblNotes.Height + 2
            .Width = LblNotes.Width
            .Height = 200
            .Visible = True
            .BringToFront()
        End With

        'does the user want to create the jv reversal upload as well as the normal one?
        If Trim(smSSJournalCustomUploadCreate) <> "" Then

            Dim smtools As String
            'Checkbox to reverse postings/jv upload
            With CBRP
                .Checked = False
                .Left = LblNotes.Left
                .Top = TboxNotes.Top + TboxNotes.Height + 5
                .Width = LblNotes.Width
                .Text = "Reversal Box: Check to reverse normal posting debits to credits, credits to debits."
                .Visible = True

                smtools = " Creates a file to reverse a file that was accidentally posted twice. " & smFeed _
                & " If checked, the Journal Voucher and " & smFeed _
                & " postings in the general ledger upload file will be reversed. " & smFeed _
                & "  Debits will be credits." & smFeed _
                & "  Credits will be debits."

            End With

            ToolTip1.SetToolTip(CBRP, smtools)
        End If

    End Sub


    ''' <summary>
    ''' Saves the notes only when bEOM and bDidNotesChange are both set and the user answers Y. The
    ''' whole text is written as a single item, and the change flag is cleared whether or not it was
    ''' saved.
    ''' </summary>
    Private Sub psubSaveNotes()
        If bEOM = False Then Exit Sub

        Dim Smresp As String
        If bDidNotesChange = False Then Exit Sub

        Smresp = qfunMsgBox("Save Notes change?", "Notes file has changed", "YN", "Y", "")
        If Smresp = "Y" Then
            Dim alData As New ArrayList
            alData.Add(TboxNotes.Text)
            modDatasubSaveAnyFile("Notes" & imCompanyNumber & ".txt", "Monthly Posting Notes", alData, False)
        End If
        bDidNotesChange = False
    End Sub

    ''' <summary>
    ''' Reads the journal voucher display file into bmJournalIsRecords, bmJournalBoth,
    ''' bDisplayAlternates, bAlwaysIncludeNotes and the notes controls. Item 0 holds the journal
    ''' code 0, 1 or 2 joined by cmChar to T or F for alternates; item 1 holds T or F for notes.
    ''' </summary>
    Private Sub psubGetJVDisplay()

        'reads current selection for display.
        Dim alData As New ArrayList
        Dim sj As String = ""
        Dim i As Integer = 0

        Do
            alData = modDataFunReadAnyFileNew(sJVFormat, "Journal Voucher Display")

            ' An empty file is seeded from the current flags through psubSaveJVDisplay and read
            ' again; after two empty reads the loop stops and uses the in-memory default.
            If alData.Count = 0 Then
                sj = "0"
                If bmJournalIsRecords Then sj = "1"
                If bmJournalBoth Then sj = "2"

                alData = New ArrayList
                alData.Add(sj)
                alData.Add("F")
                psubSaveJVDisplay(sj)
                i += 1
                If i > 1 Then
                    Exit Do
                End If
            Else
                Exit Do
            End If
        Loop

        sj = alData(0)
        ' The in-memory default lacks the cmChar part, so appending "T" keeps the split below able
        ' to find a second element.
        If InStr(sj, cmChar) = 0 Then sj = sj & cmChar & "T" 'means defaulted record has been re-read.  Translate and save
        Dim smPass = Split(sj, cmChar, , CompareMethod.Text)

        sj = smPass(0)

        bDisplayAlternates = True
        If UBound(smPass) > 0 Then
            If smPass(1) = "F" Then bDisplayAlternates = False
        End If
        ' When smAPPU starts with "U", alternates are always off, whatever the file says.
        If smAPPU.Substring(0, 1) = "U" Then bDisplayAlternates = False


        ' Any code other than "1" or "2", including a blank one, clears both flags, which means
        ' subtotal postings and offsets.
        Select Case sj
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

        If alData.Count > 0 Then
            Try
                ' A missing second item throws and is caught, leaving notes off without changing
                ' CBNotes or the menu text.
                If CStr(alData(1)) = "T" Then
                    bAlwaysIncludeNotes = True
                    NotesMenu.Text = "&Display Notes: Set default to unchecked"
                    CBNotes.Checked = True
                Else
                    bAlwaysIncludeNotes = False
                    NotesMenu.Text = "&Display Notes: Set default to checked"
                    CBNotes.Checked = False
                End If
            Catch
                bAlwaysIncludeNotes = False
            End Try
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Writes the journal code joined by cmChar to the alternates flag, plus the notes flag as a
    ''' second item. An empty sJVOption derives the code from the current flags. Example:
    ''' bmJournalBoth True, alternates off and notes on gives "2" &amp; cmChar &amp; "F" and "T".
    ''' </summary>
    Private Sub psubSaveJVDisplay(ByVal sJVOption As String)

        'Saves passed choice or current setting in screen as default

        If sJVOption = "" Then
            sJVOption = "0"
            If bmJournalIsRecords Then sJVOption = "1"
            If bmJournalBoth Then sJVOption = "2"
        End If

        If bDisplayAlternates Then
            sJVOption = sJVOption & cmChar & "T"
        Else
            sJVOption = sJVOption & cmChar & "F"
        End If
        Dim alData As New ArrayList
        alData.Add(sJVOption)

        If bAlwaysIncludeNotes = False Then
            alData.Add("F")
        Else
            alData.Add("T")
        End If

        modDatasubSaveAnyFile(sJVFormat, "Journal Voucher Display", alData, True)
        Exit Sub

    End Sub

    ''' <summary>
    ''' Offers the three journal voucher formats and saves the one picked. When bThreadActive is set
    ''' the box is owned by FPBarForm and Cancel sets bmCancelPBar; otherwise Cancel leaves the
    ''' current choice in place.
    ''' </summary>
    Private Sub psubSetJVDisplay(ByVal bThreadActive As Boolean)
        Dim sHelp As String
        Dim sr As String
        sHelp = ""

        If bThreadActive = True And bShortFile Then
            sHelp = "Demo note:" & smFeed
            sHelp = sHelp & "The Journal Voucher display format is set using the Report Options screen File menu." & smFeed
            sHelp = sHelp & cmItalic & cmFont08 & "(a live system uses the selected format whereas the demo allows you to view formats and select one at this point)" & smFeed

        End If
        sHelp = sHelp & smFeed
        sHelp = sHelp & cmBold & "Current display choice =" & smFeed & "    "

        Dim s2 As String = "Postings and offsets are general ledger subtotals."
        Dim s3 As String = "A separate posting is created for each record.  Offsets are general ledger subtotals."
        Dim s4 As String = "A separate posting is created for each record and its offset."

        If bmJournalIsRecords = False And bmJournalBoth = False Then
            sHelp = sHelp & s2 & smFeed
        End If

        If bmJournalIsRecords = True Then sHelp = sHelp & s3 & smFeed
        If bmJournalBoth = True Then sHelp = sHelp & s4 & smFeed
        sHelp = sHelp & smFeed
        sHelp = sHelp & "Double click a desired Journal Voucher display format"

        If bThreadActive = False Then
            sHelp = sHelp & " (Cancel to retain current choice)." & smFeed
        Else
            sHelp = sHelp & "." & smFeed
        End If
        sHelp = sHelp & smFeed

        sHelp = sHelp & cmChar
        sHelp = sHelp & "Transaction count" & cmChar
        sHelp = sHelp & "150" & cmChar
        sHelp = sHelp & "Display" & cmChar
        sHelp = sHelp & "10"

        ' The order Fewest, More, Most matches journal codes 0, 1 and 2 used by psubSaveJVDisplay.
        alFormOptionArray = New ArrayList
        alFormOptionArray.Add("Fewest" & cmChar & s2)
        alFormOptionArray.Add("More" & cmChar & s3)
        alFormOptionArray.Add("Most" & cmChar & s4)

        Dim smResponse As String = ""
        If bThreadActive = True Then
            smResponse = ModForm.qfunOptionBox(FPBarForm, sHelp, "Journal Voucher display option", "C", "C", "", True)
            alFormOptionArray = New ArrayList
        Else
            smResponse = ModForm.qfunOptionBox(Me, sHelp, "Journal Voucher display option", "C", "C", "", True)
            alFormOptionArray = New ArrayList
            If smResponse = "C" Then GoTo ExitHere
        End If

        If smResponse = "C" Then
            bmCancelPBar = True
            Exit Sub
        End If


        Dim imWorkNumber As Integer
        Try
            ' Only 0, 1 or 2 is acted on; a non-numeric value is caught and ignored, leaving the
            ' settings unchanged.
            imWorkNumber = CType(smHelpDescription, Integer)
            Select Case imWorkNumber
                Case 0, 1, 2
                    sr = imWorkNumber
                    psubSaveJVDisplay(sr)
                    ' Re-reading applies the saved code to the journal flags, so the flags always
                    ' match what is in the file.
                    psubGetJVDisplay()
            End Select
        Catch
            imWorkNumber = 0
        End Try
ExitHere:

    End Sub

    ''' <summary>
    ''' Asks whether the printed Trial Balance should include the alternate-fields line. Only Y or N
    ''' changes bDisplayAlternates and saves it; Cancel, the default, keeps the current value. The
    ''' save passes an empty option, so the journal code is rebuilt from the current flags.
    ''' </summary>
    Private Sub psubSetAlternatesDisplay()

        'Always tell user how the current selection will set the choice
        Dim sr As String
        sr = "When sent to a printer, the Trial Balance report prints a second line of information for a record if any of the Alternate Fields have a value." & smFeed
        If smAPPU = "FXQ" Then
            sr = sr & "     This same line also contains any Salvage Value." & smFeed
        End If

        sr = sr & smFeed
        sr = sr & "Current option is: "
        If bDisplayAlternates Then
            sr = sr & "Yes" & smFeed
        Else
            sr = sr & "No" & smFeed
        End If

        sr = sr & smFeed
        sr = sr & "Do you want to print the second line?" & smFeed
        sr = sr & "Yes (normal response)" & smFeed
        sr = sr & "No  (suppress the second line)" & smFeed
        sr = sr & smFeed

        Dim smr As String
        smr = qfunMsgBox(sr, "Print Alternate Fields line", "YNC", "C", "")
        If smr = "Y" Or smr = "N" Then
            If smr = "Y" Then bDisplayAlternates = True Else bDisplayAlternates = False
            psubSaveJVDisplay("")
        End If
    End Sub

    ''' <summary>
    ''' Reads or saves the future date range in a per-company file. True reads: fewer than two saved
    ''' lines falls back to the calendar year after imYear, e.g. imYear 2024 gives 01/01/2025 to
    ''' 12/31/2025. False writes both boxes through ChangeToMDY.
    ''' </summary>
    Private Sub psubU02FutureDates(ByVal bSetGet As Boolean)
        'called from: load form, psubDoneChangeControls
        Dim sName As String
        sName = "U02-" & imCompanyNumber & "-Dates.txt"

        salPage = New ArrayList

        If bSetGet Then
            'read previously selected dates and display

            salPage = modDataFunReadAnyFile(sName, "Future Dates")

            If salPage.Count > 1 Then
                tboxCalcFrom.Text = salPage(0)
                tboxCalcThru.Text = salPage(1)
            Else
                tboxCalcFrom.Text = "01/01/" & imYear + 1
                tboxCalcThru.Text = "12/31/" & imYear + 1
            End If

            saDates(1, 1) = modDateYYYY(tboxCalcFrom.Text)
            saDates(1, 2) = modDateYYYY(tboxCalcThru.Text)

            ' Builds YYYYMM from MM/DD/YYYY text, the same form that psubDisplayNewCalcDates and
            ' pfunBumpCalcDates expect.
            sCalcDate1 = tboxCalcFrom.Text.Substring(6, 4) & tboxCalcFrom.Text.Substring(0, 2)
            sCalcDate2 = tboxCalcThru.Text.Substring(6, 4) & tboxCalcThru.Text.Substring(0, 2)

            psubDisplayNewCalcDates()

        Else ' save

            salPage.Add(ChangeToMDY(tboxCalcFrom.Text))
            salPage.Add(ChangeToMDY(tboxCalcThru.Text))

            modDatasubSaveAnyFile(sName, "Future Dates", salPage, True)

        End If
        ' salPage is shared with report code, so it is emptied again after both reading and
        ' saving.
        salPage = New ArrayList
    End Sub

#End Region

End Class
