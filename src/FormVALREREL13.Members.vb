' The partial form class runs the bond import screen. The constructor sets the bond column
' captions and wires two handlers. Load lays out the screen, the function-key labels and their
' tips, then calls psubMyMainMenu and psubInitialize. The F keys and left clicks on the labels
' lead to the same handlers. F2, F8 and a row double-click move alGraph aside while another report
' or form runs and then put it back. psubF8PrintJournal turns a report choice into flags, then
' hands it to a progress-bar thread. Closing saves the input and empties the shared record lists.
Option Strict Off
Option Explicit On

Partial Public Class FormVALREREL13

    Public Sub New()
        ' The base form is built before the captions are set, and the captions are set before
        ' InitializeComponent.
        MyBase.New()
        ' The bond captions, as FormVALREREL72Bonds sets them: sPD holds the premium code first,
        ' the discount code second.
        sExpense = "Premium"
        sIncome = "Discount"
        sPrincipal = "Par"
        sPurchase = "Begin"
        sMature = "Mature"
        sPD = "PD"
        InitializeComponent()
        ' The screen's own event handlers (they carry no Handles clause).
        AddHandler DP1.CloseUp, AddressOf DP1_CloseUp
        AddHandler LabelF8.VisibleChanged, AddressOf LabelF8_VisibleChanged
    End Sub

    Private Sub FormVALREREL13_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The caption comes from column 4 of the current company's row in samCompanies.
        Me.Text = samCompanies(imCompanyNumber, 4)
        qsubSetFormSizes(Me)

        salPage = New ArrayList
        ' Only the form's top-level controls are passed to qsubSetControls; salPage is then
        ' replaced with an empty list so it does not keep holding them.
        salPage.AddRange(Me.Controls)
        ModForm.qsubSetControls(salPage)
        salPage = New ArrayList

        With PanelScreens
            .Top = 0 : .Left = 0
        End With
        psubModColorBlueFade(Me, PanelScreens)

        alMLVColumnNames = New ArrayList
        With Panel1
            ' Panel1 runs to 4 pixels above the form bottom: with iMyFormHeight 800 and Panel1.Top
            ' 100, the height is 696.
            .Height = iMyFormHeight - (Panel1.Top + 4)
        End With
        ' Both the F9 key and the F9 label click check LabelF9.Visible, so without bmAllocate the
        ' allocation editor cannot be reached.
        LabelF9.Visible = bmAllocate

        ' The label order here is the list handed to qsubMoveCursor on load and after each dialog
        ' returns.
        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelF1) : .Add(LabelF2) : .Add(LabelF3) : .Add(LabelF4) : .Add(LabelF5)
            .Add(LabelF6) : .Add(LabelF7) : .Add(LabelF8) : .Add(LabelF9) : .Add(LabelF11)
        End With
        ' Keeping LabelF11 hidden also disables the F11 key, because the key handler and
        ' btnf11_Click both test its visibility.
        LabelF11.Visible = False
        Dim i As Integer, Lbl As Label
        For i = 0 To alMoveCursorArray.Count - 1
            ' Option Strict Off allows the ArrayList item to be assigned to a Label without a
            ' cast.
            Lbl = alMoveCursorArray.Item(i)
            modLabelInit(Lbl, 0, True, Trim(Lbl.Text), "", True)
        Next i
        With ToolTip1
            .SetToolTip(LabelF1, " Opens the larger Help screen with option to print. ")
            .SetToolTip(LabelF2, " Click to preview and print the schedule. ")
            .SetToolTip(LabelF3, " Click to copy the schedule for pasting elsewhere, such as Excel. ")
            .SetToolTip(LabelF4, " Click to close this screen. ")
            .SetToolTip(LabelF5, " Click to view required column layout and cell values. ")
            .SetToolTip(LabelF6, " Click when ready to paste data. ")
            .SetToolTip(LabelF7, " Click to open an Excel file. ")
            .SetToolTip(LabelF8, " Click to select from a list of available reports. ")
            .SetToolTip(LabelF9, " Click to edit Allocation Methods and cost/revenue centers. ")
            .SetToolTip(LabelF11, " Click to open the Graph screen. ")
            .SetToolTip(DP1, " Click dropdown to set Processing Month. ")
            .SetToolTip(TboxCopyRow, " Set to the first row number being copied from the spreadsheet. ")
            .SetToolTip(LabelCopyRow, ToolTip1.GetToolTip(TboxCopyRow))
        End With

        ' The menus are built before psubInitialize fills the input.
        psubMyMainMenu()
        psubInitialize()

        alModColorChangeFontsForTheseForms = New ArrayList
        ' ListView1 is the only control in the font-size list, so psubModColorSetFontSizes resizes
        ' only the list.
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        ' Any failure to maximize is ignored, and the screen still finishes loading.
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
        End Try
        Label1.Visible = False
        ' bIAmLoaded is set only after the whole setup is done.
        bIAmLoaded = True
        Me.Cursor = Cursors.Default

        ModForm.qsubMoveCursor(alMoveCursorArray)

    End Sub

    Private Sub FormJournalPaste_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' The key code is kept in smKeyDown, and each Case compares it with CStr of a Keys value.
        smKeyDown = e.KeyCode
        Select Case smKeyDown
            ' Escape and F1 always act; every other key acts only while its label is visible.
            Case CStr(Keys.Escape) : psubEscape()
            Case CStr(Keys.F1) : psubF1()
            Case CStr(Keys.F2) : If LabelF2.Visible Then btnf2_Click(sender, New System.EventArgs)
            Case CStr(Keys.F3) : If LabelF3.Visible Then btnf3_Click(sender, New System.EventArgs)
            ' Ctrl+C acts like F3 and copies the list.
            Case CStr(Keys.C)
                ' A plain C does nothing; the Control modifier must be held down.
                If (ModifierKeys And Keys.Control) = Keys.Control AndAlso LabelF3.Visible Then btnf3_Click(sender, New System.EventArgs)
            Case CStr(Keys.F4) : If LabelF4.Visible Then btnEscape_Click(sender, New System.EventArgs)
            Case CStr(Keys.F5) : If LabelF5.Visible Then btnf5_Click(sender, New System.EventArgs)
            Case CStr(Keys.F6) : If LabelF6.Visible Then btnf6_Click(sender, New System.EventArgs)
            ' Ctrl+V acts like F6 and pastes.
            Case CStr(Keys.V)
                If (ModifierKeys And Keys.Control) = Keys.Control AndAlso LabelF6.Visible Then btnf6_Click(sender, New System.EventArgs)
            Case CStr(Keys.F7) : If LabelF7.Visible Then btnf7_Click(sender, New System.EventArgs)
            Case CStr(Keys.F8) : If LabelF8.Visible Then btnf8_Click(sender, New System.EventArgs)
            ' F9 opens the allocation editor directly, with no click handler in between.
            Case CStr(Keys.F9) : If LabelF9.Visible Then psubF9LoadSetupEditPMethods()
            Case CStr(Keys.F11) : If LabelF11.Visible Then btnf11_Click(sender, New System.EventArgs)
        End Select
    End Sub

    Private Sub LabelFKeys_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp, LabelF2.MouseUp, LabelF3.MouseUp, LabelF4.MouseUp, LabelF5.MouseUp, LabelF6.MouseUp, LabelF7.MouseUp, LabelF8.MouseUp, LabelF9.MouseUp, LabelF11.MouseUp
        ' Only the left button acts; right and middle clicks on the labels are ignored.
        If e.Button <> MouseButtons.Left Then Exit Sub
        ' Select Case True runs the first Case whose label is the sender itself, compared by
        ' reference.
        Select Case True
            Case sender Is LabelF1 : btnf1_Click(sender, New System.EventArgs)
            Case sender Is LabelF2 : btnf2_Click(sender, New System.EventArgs)
            Case sender Is LabelF3 : btnf3_Click(sender, New System.EventArgs)
            Case sender Is LabelF4 : btnEscape_Click(sender, New System.EventArgs)
            Case sender Is LabelF5 : btnf5_Click(sender, New System.EventArgs)
            Case sender Is LabelF6 : btnf6_Click(sender, New System.EventArgs)
            Case sender Is LabelF7 : btnf7_Click(sender, New System.EventArgs)
            Case sender Is LabelF8 : btnf8_Click(sender, New System.EventArgs)
            Case sender Is LabelF9 : psubF9LoadSetupEditPMethods()
            Case sender Is LabelF11 : btnf11_Click(sender, New System.EventArgs)
        End Select
    End Sub

    Private Sub btnEscape_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubEscape()
    End Sub

    Private Sub btnf1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF1()
    End Sub

    Private Sub btnf7_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF7()
    End Sub

    Private Sub btnPrintPrefs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubPrintPrefs()
    End Sub

    Private Sub btnf2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' alGraph is set aside while the report prints and put back afterward.
        Dim alGraphSave As New ArrayList
        ' An empty alGraph is not copied, so nothing is restored afterward.
        If alGraph.Count > 0 Then
            alGraphSave.AddRange(alGraph)
            alGraph = New ArrayList
        End If
        ' imRVWidthReportNumber is set back to 1 once printing returns.
        psubPrintListView(True) : imRVWidthReportNumber = 1
        ' A new list is always built, so a graph list changed by the print is thrown away and the
        ' saved one is copied back.
        alGraph = New ArrayList
        If alGraphSave.Count > 0 Then alGraph.AddRange(alGraphSave)
    End Sub

    ''' <summary>
    ''' The same save-and-restore as F2. When choice 0 is picked in psubF8PrintJournal, btnf2_Click
    ''' runs inside this one with alGraph already emptied, so its own save finds nothing.
    ''' </summary>
    Private Sub btnf8_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim alGraphSave As New ArrayList
        If alGraph.Count > 0 Then
            alGraphSave.AddRange(alGraph)
            alGraph = New ArrayList
        End If
        psubF8PrintJournal() : imRVWidthReportNumber = 1
        ' The list takes the keyboard back from the closed reports, so F8 and F3 are heard again.
        ListView1.Focus()
        alGraph = New ArrayList
        If alGraphSave.Count > 0 Then alGraph.AddRange(alGraphSave)
    End Sub

    Private Sub btnf5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' F5 shows the pictures of the import column layouts.
        qfunOpenAForm(Me, "USCLAYOUTS") : ModForm.qsubMoveCursor(alMoveCursorArray) : Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnf6_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF6()
    End Sub

    Private Sub btnf11_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' This check repeats the one in the key handler and guards the label click too.
        If LabelF11.Visible = True Then
            psubF11()
        End If
    End Sub

    Private Sub btnf3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubCopyListView()
    End Sub

    Private Sub psubShowMarketing_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim obj As New FormMarketingRTB
        ' The marketing dialog is modal and is disposed as soon as it closes.
        obj.ShowDialog(Me)
        obj.Dispose()
    End Sub

    Private Sub FormVALREREL13_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        imRVWidthReportNumber = 1
        ' The ListView1 column widths are saved as report 1, the same number the other handlers
        ' reset imRVWidthReportNumber to.
        modLVsubReopenAndSaveReportWidths(1, ListView1)
        ' The input is saved before the shared lists below are cleared.
        psubSaveInputData()
        ' The shared lists are emptied so the next opening of this screen starts with no records.
        alMLVColumnNames = New ArrayList : almMethods = New ArrayList
        almRecords = New ArrayList : alFASBErrors = New ArrayList
    End Sub

    ''' <summary>
    ''' Double-click on a record row opens the one-bond calculator with that record (header and
    ''' blank rows are skipped); the screen's choice code is put back afterwards.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        ' qsubGetListViewIndex leaves the clicked row in qIndex.
        qsubGetListViewIndex(ListView1)
        Dim iIndex As Integer = qIndex
        Try
            ' alIDindex maps list rows to positions in almRecords. A missing entry, or one that is
            ' not a number, throws, and the click is then ignored.
            If CStr(alIDindex.Item(iIndex)) = "RH" Or CStr(alIDindex.Item(iIndex)) = "Group" Then Exit Sub
            iIndex = CInt(alIDindex.Item(iIndex))
        Catch
            Exit Sub
        End Try
        ' An index outside almRecords also ends the click with no effect.
        If iIndex < 0 OrElse iIndex >= almRecords.Count Then Exit Sub
        ' The screen's own choice code is kept so it can be put back after the calculator closes,
        ' on success or after an error.
        Dim sPriorID As String = smUSCchoice
        Try
            ' The chosen record string is unpacked before the choice is switched to 52 and the
            ' working file names follow it.
            modUnpack(CStr(almRecords.Item(iIndex)))
            smUSCchoice = "52"
            modsetVALRERELWorkingFileNames(smUSCchoice)
            bmUSCcrossapp = True
            Dim alGraphSave As New ArrayList
            ' On a single-line If, both statements after Then run only when alGraph is not empty.
            If alGraph.Count > 0 Then alGraphSave.AddRange(alGraph) : alGraph = New ArrayList
            qfunOpenAForm(Me, "VALREREL")
            ' The list takes the keyboard back from the closed schedule, so F8 and F3 are heard again.
            ListView1.Focus()
            alGraph = New ArrayList
            If alGraphSave.Count > 0 Then alGraph.AddRange(alGraphSave)
            ' The choice is restored before the working file names, because the names are derived
            ' from it.
            smUSCchoice = sPriorID
            modsetVALRERELWorkingFileNames(smUSCchoice)
            imRVWidthReportNumber = 1
            alModColorChangeFontsForTheseForms = New ArrayList
            alModColorChangeFontsForTheseForms.Add(ListView1)
            psubModColorSetFontSizes()
            ModForm.qsubMoveCursor(alMoveCursorArray)
            Me.Cursor = Cursors.Default
        Catch
            smUSCchoice = sPriorID
            modsetVALRERELWorkingFileNames(smUSCchoice)
        End Try
        ' The cross-app flag is cleared on both paths.
        bmUSCcrossapp = False
    End Sub

    ''' <summary>
    ''' Asks which report to print (the straight-line/NET report list), sets the report flags for
    ''' that choice and runs the journal-voucher thread; choice 0 is the enlarged view of the
    ''' import schedule. Options 1 to 8 are reports 2 to 9 with records, 9 to 16 the same reports as
    ''' subtotals only.
    ''' </summary>
    Private Sub psubF8PrintJournal()
        ' Every report flag is reset first, so a choice never inherits the flags of the previous
        ' run.
        bNewRecordsReport = False
        bZeroBalanceReport = False
        bTakeAllThisMonth = False
        bInterestAccrualReport = False
        bInterestAmoNETreport = False
        bParAmortizationReport = False
        bDoingRowHeaderReport = False
        bIncludeDetail = True
        bIncludeTheJournal = True
        sAccrualJVisFor = ""
        sExtraReportTitle = ""

        ' This is only a reminder and does not stop the print.
        If iSecondPeriodMonths > 1 AndAlso bmVALREREL53IsActive = False Then
            ' This is only a notice; the report list still opens after it is closed.
            qsubOK("Reminder ..." & smFeed & "Calculation month is a period spanning " & iSecondPeriodMonths & " months." & smFeed & "Balances are ""as of"" ending month." & smFeed, "Multiple months")
        End If

        ' "C" is passed both as the cancel value and as the default answer; the index of the
        ' chosen option comes back in smHelpDescription.
        Dim sResp As String = ModForm.qfunOptionBox(Me, pfunModReportSetBondReportQuestionsSL(bDoingIssueCosts), "Report Selection", "C", "C", "", True)
        Dim iChoice As Integer = -1
        ' After a cancel, iChoice stays -1 and neither branch runs.
        If sResp <> "C" Then iChoice = CInt(smHelpDescription)
        smHelpDescription = ""
        alFormOptionArray = New ArrayList
        smReportViewBigTitle = ""

        If iChoice = 0 Then
            smReportViewBigTitle = "Bond listing"
            ' A new Button is passed as the sender, so the F2 print runs as if clicked, with the
            ' title "Bond listing".
            btnf2_Click(New System.Windows.Forms.Button, New System.EventArgs)
        ElseIf iChoice > 0 Then
            ' Options 9 to 16 repeat reports 2 to 9 without the records.
            If iChoice > 8 Then
                ' Choice 11 turns detail off and becomes 3, which is report 4, zero balance
                ' records as subtotals only.
                bIncludeDetail = False
                iChoice -= 8
            End If
            ' Report numbers are one above the choices: choice 1 is report 2, choice 8 is report
            ' 9.
            imReportNumber = iChoice + 1
            Select Case imReportNumber
                Case 2
                    ' Trial balance, journal voucher and posting file.
                Case 3
                    ' Reports 3, 4, 5 and 8 run without the journal; reports 2, 6, 7 and 9 keep
                    ' it.
                    bNewRecordsReport = True : bIncludeTheJournal = False
                    sExtraReportTitle = "New records"
                Case 4
                    bZeroBalanceReport = True : bIncludeTheJournal = False
                    sExtraReportTitle = "Zero balance records"
                Case 5
                    ' Setting bInterestAmoNETreport lets the NET report skip the single-month
                    ' check below.
                    bInterestAccrualReport = True : bInterestAmoNETreport = True : bIncludeTheJournal = False
                    sExtraReportTitle = "NET: Interest +/- discount/premium recognition"
                Case 6
                    bInterestAccrualReport = True
                    sExtraReportTitle = "Accrued interest"
                Case 7
                    ' Only report 7 sets sAccrualJVisFor, to "1"; the others leave it empty.
                    bInterestAccrualReport = True : sAccrualJVisFor = "1"
                    sExtraReportTitle = "Accrued interest from AccrueFrom date"
                Case 8
                    bParAmortizationReport = True : bIncludeTheJournal = False
                    sExtraReportTitle = "Par amortization"
                Case 9
                    bDoingRowHeaderReport = True
                    sExtraReportTitle = "Row Header subtotals"
            End Select

            ' Accrual and par reports need the calculation period to be one month when more than one
            ' month is being calculated.
            If (bInterestAccrualReport And Not bInterestAmoNETreport) AndAlso modDateYYMM(sParAmortizeThruDate) <> modDateYYMM(amCF(2)) AndAlso iSecondPeriodMonths > 1 Then
                ' With iSecondPeriodMonths = 3, choice 5 (report 6) gets this message whenever the
                ' month of sParAmortizeThruDate differs from the month of amCF(2), and no thread
                ' is started.
                qsubOK(smFeed & "This report does not support multiple months." & smFeed & smFeed & "Please set Calendar to desired Calculation month with Number of Months to Calculate = 1" & smFeed, "Set reporting period to 1 month")
            Else
                ' The thread is created here and passed to qsubPBarStartoThread with the caption
                ' "Journal Voucher".
                oThread = New System.Threading.Thread(AddressOf psubF8ThreadForJV)
                qsubPBarStartoThread(Me, "Journal Voucher")
            End If
        End If

        ' Only these three report flags are reset after the run; the others keep their values
        ' until the next call.
        bInterestAccrualReport = False
        bInterestAmoNETreport = False
        bParAmortizationReport = False
        smReportViewBigTitle = ""
        imRVWidthReportNumber = 1
        ' The cancel flag and the error code are cleared so the next progress-bar run starts
        ' fresh.
        bmCancelPBar = False
        imError = 0
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

End Class
