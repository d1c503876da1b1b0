' Runs a file import screen whose list shows discount and premium records. Its function-key
' labels, matching keys and a left click all lead to the same handlers, which open layouts, help,
' printing, reports, graphs or the one-record calculator. Shared lists such as alGraph are set
' aside and put back around each print or report. Double-clicking a row passes that record from
' almRecords through samRecord to the calculator while the calculator's choice code and working
' files are in force. The screen's own choice code and files are restored afterwards. Closing the
' screen saves list widths and input data and empties the shared record lists, and
' pfuntesttextboxes checks the entry boxes for one record.
Option Strict Off
Option Explicit On

Partial Public Class FormVALREREL12

    Public Sub New()
        MyBase.New()
        ' The bond captions, as FormVALREREL72Bonds sets them: sPD holds the premium code first,
        ' the discount code second.
        sExpense = "Premium"
        sIncome = "Discount"
        sPrincipal = "Par"
        sPD = "PD"
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Sets the screen up in one pass: size and colour, the function-key labels with their
    ''' tooltips, the menu and initial state, then the list's font sizes. bIAmLoaded is set true
    ''' only after all of this has run.
    ''' </summary>
    Private Sub FormVALREREL12_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The caption is column 4 of the current company's row in samCompanies.
        Me.Text = samCompanies(imCompanyNumber, 4)
        qsubSetFormSizes(Me)

        ' The form's controls are gathered into salPage only to pass them to qsubSetControls. The
        ' list is then replaced by an empty one, so it holds no controls afterwards.
        salPage = New ArrayList
        salPage.AddRange(Me.Controls)
        ModForm.qsubSetControls(salPage)
        salPage = New ArrayList

        With PanelScreens
            .Top = 0 : .Left = 0
        End With
        psubModColorBlueFade(Me, PanelScreens)

        alMLVColumnNames = New ArrayList
        With Panel1
            ' Panel1 is stretched to end 4 pixels short of iMyFormHeight, measured from its own
            ' top. With a top of 100 and a form height of 700, it becomes 596 high.
            .Height = iMyFormHeight - (Panel1.Top + 4)
        End With
        ' Because the key and click paths check the label's Visible flag, F9 is reachable only
        ' when bmAllocate is set.
        LabelF9.Visible = bmAllocate

        ' The labels are initialized in this order below, and the same list goes to qsubMoveCursor
        ' after each action.
        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelF1) : .Add(LabelF2) : .Add(LabelF3) : .Add(LabelF4) : .Add(LabelF5)
            .Add(LabelF6) : .Add(LabelF7) : .Add(LabelF8) : .Add(LabelF9) : .Add(LabelF11)
        End With
        ' LabelF11 starts hidden, so neither the F11 key nor a click reaches the graph while it
        ' stays hidden.
        LabelF11.Visible = False
        Dim i As Integer, Lbl As Label
        For i = 0 To alMoveCursorArray.Count - 1
            Lbl = alMoveCursorArray.Item(i)
            ' Each label is initialized with its own trimmed caption.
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
            ' The copy-row label gets the text box's tooltip by reading it back from ToolTip1.
            .SetToolTip(LabelCopyRow, ToolTip1.GetToolTip(TboxCopyRow))
        End With

        psubMyMainMenu()
        psubInitialize()

        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        ' Any error from maximizing is swallowed so that loading goes on.
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
        End Try
        Label1.Visible = False
        bIAmLoaded = True
        Me.Cursor = Cursors.Default

        ModForm.qsubMoveCursor(alMoveCursorArray)

    End Sub

    ''' <summary>
    ''' The key code is compared, in string form, with each key's code. Escape and F1 always act.
    ''' Every other function key acts only while its label is visible, so a hidden label also
    ''' disables its key.
    ''' </summary>
    Private Sub FormJournalPaste_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        smKeyDown = e.KeyCode
        Select Case smKeyDown
            Case CStr(Keys.Escape) : psubEscape()
            Case CStr(Keys.F1) : psubF1()
            Case CStr(Keys.F2) : If LabelF2.Visible Then btnf2_Click(sender, New System.EventArgs)
            Case CStr(Keys.F3) : If LabelF3.Visible Then btnf3_Click(sender, New System.EventArgs)
            ' Ctrl+C acts like F3 and copies the list.
            Case CStr(Keys.C)
                ' The modifier state is read from ModifierKeys when C arrives, so plain C does
                ' nothing.
                If (ModifierKeys And Keys.Control) = Keys.Control AndAlso LabelF3.Visible Then btnf3_Click(sender, New System.EventArgs)
            Case CStr(Keys.F4) : If LabelF4.Visible Then btnEscape_Click(sender, New System.EventArgs)
            Case CStr(Keys.F5) : If LabelF5.Visible Then btnf5_Click(sender, New System.EventArgs)
            Case CStr(Keys.F6) : If LabelF6.Visible Then btnf6_Click(sender, New System.EventArgs)
            ' Ctrl+V acts like F6 and pastes.
            Case CStr(Keys.V)
                If (ModifierKeys And Keys.Control) = Keys.Control AndAlso LabelF6.Visible Then btnf6_Click(sender, New System.EventArgs)
            Case CStr(Keys.F7) : If LabelF7.Visible Then btnf7_Click(sender, New System.EventArgs)
            Case CStr(Keys.F8) : If LabelF8.Visible Then btnf8_Click(sender, New System.EventArgs)
            ' F9 opens the allocation method setup directly rather than going through a click
            ' handler.
            Case CStr(Keys.F9) : If LabelF9.Visible Then psubF9LoadSetupEditPMethods()
            Case CStr(Keys.F11) : If LabelF11.Visible Then btnf11_Click(sender, New System.EventArgs)
        End Select
    End Sub

    ''' <summary>
    ''' Only the left button acts. Select Case True runs the first case whose label is the sender,
    ''' so each label reaches the same routine as its key; here, unlike the key path, visibility is
    ''' not checked.
    ''' </summary>
    Private Sub LabelFKeys_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp, LabelF2.MouseUp, LabelF3.MouseUp, LabelF4.MouseUp, LabelF5.MouseUp, LabelF6.MouseUp, LabelF7.MouseUp, LabelF8.MouseUp, LabelF9.MouseUp, LabelF11.MouseUp
        If e.Button <> MouseButtons.Left Then Exit Sub
        Select Case True
            Case sender Is LabelF1 : btnf1_Click(sender, New System.EventArgs)
            Case sender Is LabelF2 : btnf2_Click(sender, New System.EventArgs)
            Case sender Is LabelF3 : btnf3_Click(sender, New System.EventArgs)
            ' F4 closes the screen through psubEscape.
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
        If alGraph.Count > 0 Then
            alGraphSave.AddRange(alGraph)
            alGraph = New ArrayList
        End If
        ' The report number goes back to 1 after printing, the same value the closing handler uses
        ' when saving list widths.
        psubPrintListView(True) : imRVWidthReportNumber = 1
        ' A fresh list drops whatever printing left in alGraph before the saved entries are added
        ' back. If nothing was saved, alGraph ends empty.
        alGraph = New ArrayList
        If alGraphSave.Count > 0 Then alGraph.AddRange(alGraphSave)
    End Sub

    ''' <summary>
    ''' Sets alGraph aside and restores it in the same way as btnf2_Click, this time around the
    ''' report choice and run in psubF8PrintJournal.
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
        ' The visibility check is repeated here, so any caller, not just the key handler, is
        ' refused while the graph label is hidden.
        If LabelF11.Visible = True Then
            psubF11()
        End If
    End Sub

    Private Sub btnf3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubCopyListView()
    End Sub

    ''' <summary>
    ''' Shows FormMarketingRTB modally and disposes of it once it closes.
    ''' </summary>
    Private Sub psubShowMarketing_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim obj As New FormMarketingRTB
        obj.ShowDialog(Me)
        obj.Dispose()
    End Sub

    ''' <summary>
    ''' Widths for report 1 are saved from ListView1 before the input data is stored.
    ''' </summary>
    Private Sub FormVALREREL12_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        imRVWidthReportNumber = 1
        modLVsubReopenAndSaveReportWidths(1, ListView1)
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
        ' qsubGetListViewIndex leaves the clicked row in qIndex. alIDindex maps each list row to
        ' either a record index or a marker such as RH or Group.
        qsubGetListViewIndex(ListView1)
        Dim iIndex As Integer = qIndex
        ' Any failure reading the map quietly ends the double-click, for example a row past the
        ' map's end or an entry that is not a number.
        Try
            If CStr(alIDindex.Item(iIndex)) = "RH" Or CStr(alIDindex.Item(iIndex)) = "Group" Then Exit Sub
            iIndex = CInt(alIDindex.Item(iIndex))
        Catch
            Exit Sub
        End Try
        ' The mapped index must also fall inside almRecords.
        If iIndex < 0 OrElse iIndex >= almRecords.Count Then Exit Sub
        Dim sPriorID As String = smUSCchoice
        Try
            ' modUnpack spreads the stored record into samRecord, and the following lines
            ' rearrange its fields for the calculator.
            modUnpack(CStr(almRecords.Item(iIndex)))
            ' The calculator reads par from field 2, maturity from 22 and the price from 27; this
            ' screen's record keeps par in 14, maturity in 12 and the discount or premium (type D or
            ' P in 11) in 4.
            samRecord(2) = samRecord(14)
            samRecord(22) = samRecord(12)
            ' The price is par plus the premium, or par less the discount. Par 80,000 of type D
            ' with 1,200 in field 4 gives 78,800.00; type P would give 81,200.00.
            samRecord(27) = Format(CDbl(samRecord(14)) + If(samRecord(11) = "P", 1, -1) * CDbl(samRecord(4)), "#,##0.00")
            ' Choice 48, its working file names and bmUSCcrossapp are in force only while the
            ' VALREREL screen is open.
            smUSCchoice = "48"
            modsetVALRERELWorkingFileNames(smUSCchoice)
            bmUSCcrossapp = True
            Dim alGraphSave As New ArrayList
            If alGraph.Count > 0 Then alGraphSave.AddRange(alGraph) : alGraph = New ArrayList
            qfunOpenAForm(Me, "VALREREL")
            ' The list takes the keyboard back from the closed schedule, so F8 and F3 are heard again.
            ListView1.Focus()
            alGraph = New ArrayList
            If alGraphSave.Count > 0 Then alGraph.AddRange(alGraphSave)
            ' After the calculator closes, the screen's own choice and files come back, and the
            ' list's fonts and cursor are reset as they were at load.
            smUSCchoice = sPriorID
            modsetVALRERELWorkingFileNames(smUSCchoice)
            imRVWidthReportNumber = 1
            alModColorChangeFontsForTheseForms = New ArrayList
            alModColorChangeFontsForTheseForms.Add(ListView1)
            psubModColorSetFontSizes()
            ModForm.qsubMoveCursor(alMoveCursorArray)
            Me.Cursor = Cursors.Default
        Catch
            ' On any error the choice and file names are still restored, but the font and cursor
            ' reset is skipped.
            smUSCchoice = sPriorID
            modsetVALRERELWorkingFileNames(smUSCchoice)
        End Try
        ' The cross-application flag is lowered on both the normal path and the error path.
        bmUSCcrossapp = False
    End Sub

    ''' <summary>
    ''' Asks which report to print (the straight-line/NET report list), sets the report flags for
    ''' that choice and runs the journal-voucher thread; choice 0 is the enlarged view of the
    ''' import schedule. Options 1 to 8 are reports 2 to 9 with records, 9 to 16 the same reports as
    ''' subtotals only.
    ''' </summary>
    Private Sub psubF8PrintJournal()
        ' Every report flag starts cleared, with detail and journal on, so each choice only sets
        ' what differs.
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
            qsubOK("Reminder ..." & smFeed & "Calculation month is a period spanning " & iSecondPeriodMonths & " months." & smFeed & "Balances are ""as of"" ending month." & smFeed, "Multiple months")
        End If

        ' The option box returns C when cancelled. Otherwise the chosen option number is read from
        ' smHelpDescription, which is then emptied along with the option list.
        Dim sResp As String = ModForm.qfunOptionBox(Me, pfunModReportSetBondReportQuestionsSL(bDoingIssueCosts), "Report Selection", "C", "C", "", True)
        Dim iChoice As Integer = -1
        ' iChoice stays -1 on cancel, so neither branch below runs and only the resets at the end
        ' take place.
        If sResp <> "C" Then iChoice = CInt(smHelpDescription)
        smHelpDescription = ""
        alFormOptionArray = New ArrayList
        smReportViewBigTitle = ""

        If iChoice = 0 Then
            smReportViewBigTitle = "Bond listing"
            ' Option 0 prints through the same path as F2, after the big title is set.
            btnf2_Click(New System.Windows.Forms.Button, New System.EventArgs)
        ElseIf iChoice > 0 Then
            ' Options 9 to 16 repeat reports 2 to 9 without the records.
            If iChoice > 8 Then
                ' For example, option 12 turns detail off and becomes 4, so imReportNumber is 5:
                ' the NET report as subtotals.
                bIncludeDetail = False
                iChoice -= 8
            End If
            ' Each option maps to the report number one higher, so option 1 is report 2 and option
            ' 8 is report 9.
            imReportNumber = iChoice + 1
            Select Case imReportNumber
                ' Report 2 keeps the defaults, with the journal included and detail as chosen.
                Case 2
                    ' Trial balance, journal voucher and posting file.
                Case 3
                    bNewRecordsReport = True : bIncludeTheJournal = False
                    sExtraReportTitle = "New records"
                Case 4
                    bZeroBalanceReport = True : bIncludeTheJournal = False
                    sExtraReportTitle = "Zero balance records"
                Case 5
                    ' Report 5 sets both the accrual flag and the NET flag, and the NET flag
                    ' exempts it from the one-month check below.
                    bInterestAccrualReport = True : bInterestAmoNETreport = True : bIncludeTheJournal = False
                    sExtraReportTitle = "NET: Interest +/- discount/premium recognition"
                Case 6
                    bInterestAccrualReport = True
                    sExtraReportTitle = "Accrued interest"
                Case 7
                    ' Report 7 also sets sAccrualJVisFor to 1, while report 6 leaves it empty.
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
                ' Only reports 6 and 7 can be stopped here. That happens when the thru month
                ' differs from the month of amCF(2) and more than one month is being calculated.
                qsubOK(smFeed & "This report does not support multiple months." & smFeed & smFeed & "Please set Calendar to desired Calculation month with Number of Months to Calculate = 1" & smFeed, "Set reporting period to 1 month")
            Else
                ' Otherwise the journal work runs on psubF8ThreadForJV, which is handed to
                ' qsubPBarStartoThread along with the progress caption.
                oThread = New System.Threading.Thread(AddressOf psubF8ThreadForJV)
                qsubPBarStartoThread(Me, "Journal Voucher")
            End If
        End If

        ' These flags, the big title, the report number, the cancel flag and imError are reset
        ' whatever the choice. bIncludeDetail and the other flags wait for the reset at the start
        ' of the next call.
        bInterestAccrualReport = False
        bInterestAmoNETreport = False
        bParAmortizationReport = False
        smReportViewBigTitle = ""
        imRVWidthReportNumber = 1
        bmCancelPBar = False
        imError = 0
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Closing the form raises Closed, where widths and input data are saved.
    ''' </summary>
    Private Sub psubEscape()
        Me.Close()
    End Sub

    Private Sub psubF1()
        ' The wait cursor covers building the help text that qsubQuickHelp shows.
        Me.Cursor = Cursors.WaitCursor
        ModForm.qsubQuickHelp(pfunRTB1Text())
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds the F1 help as formatted text. Sections appear or drop out according to the demo
    ''' flag, the import permission, whether VALREREL53 is active, and smUSCchoice.
    ''' </summary>
    Private Function pfunRTB1Text() As String
        ' Each line of help is text prefixed with cm format codes and ended by smFeed. The screen
        ' name comes from modfunUSCname for the current choice.
        Dim str As String = cmBold & cmGreen & "File import screen for " & modfunUSCname(smUSCchoice) & smFeed

        str = str & cmItalic & cmFont08 & "(click F1 to enlarge this area)" & smFeed

        str = str & smFeed

        ' The demo section appears only when bShortFile is set, and its steps depend on whether
        ' opening and importing a file is allowed.
        If bShortFile Then
            str = str & cmBold & cmGreen & "Running the demo ...." & smFeed
            str = str & "     1) Press ""F7"" or click the ""Open Excel F7"" icon along top row." & smFeed
            If bmOkayToOpenAndImportAFile Then
                str = str & "      You can Import a file or Open a file." & smFeed
                str = str & "           Open:  If you Open the file, you can view the worksheet, highlight all records, copy records and paste to this software screen." & smFeed
            Else
                str = str & "     2) Open worksheet file." & smFeed
                str = str & "     3) Copy the entire worksheet." & smFeed
                str = str & "     4) On this screen, press ""F6"" or click the ""Paste F6"" icon." & smFeed
            End If
            ' The record cap comes from ibShortCount. The par range quoted matches the 76,000 to
            ' 84,000 check in pfuntesttextboxes.
            str = str & "          The demo is a live version of the software restricted to an import maximum of " & ibShortCount & " records with par ranging from $76,000 through $84,000." & smFeed
            If bmAllocate Then
                str = str & "     To Allocate, place an Allocation Method anywhere in a general ledger account number Column." & smFeed
            End If

            str = str & smFeed
        End If

        str = str & cmBold & "Calculate month" & smFeed
        str = str & "Set to the month for which Premium and Discount recognition, accumulated and balances should be calculated." & smFeed
        str = str & "     The dd portion of the selected month is ignored." & smFeed
        str = str & "     After importing, the date can be changed and records will be recalculated for the newly selected month as well as multiple months including quarters and an entire year." & smFeed

        str = str & smFeed

        ' Function-key headings use the labels' trimmed captions, so renaming a label changes its
        ' help heading too.
        str = str & cmBold & Trim(LabelF7.Text) & smFeed
        str = str & "Click to browse for a file and open Excel or other file types." & smFeed
        If bmOkayToOpenAndImportAFile Then
            str = str & "     Once opened, highlight and copy data, then paste to this screen." & smFeed
            str = str & "Import:" & smFeed
            str = str & "     You can also Import a file directly without using copy/paste." & smFeed
            str = str & "     If an Excel file contains multiple worksheets, you will be asked which worksheet to import." & smFeed
            str = str & "     Non Excel files (tab delimited), can also be imported.  Select a file name with an extension that doesn't begin with ""xl"", such as "".txt"" indicating a text file." & smFeed
        End If

        str = str & smFeed

        str = str & cmBold & Trim(LabelF6.Text) & smFeed

        str = str & "Importing records using copy/paste." & smFeed
        str = str & "     If you have highlighted and copied worksheet records, press ""F6"" or click """ & Trim(LabelF6.Text) & """ to paste them to the software import screen and populate the listing." & smFeed

        str = str & smFeed

        str = str & cmBold & "About worksheet records ...." & smFeed
        str = str & "     Dollar amount and date value cell formats need to match Regional Settings for Number and Short Date, respectively." & smFeed
        str = str & "     The system will provide a data row number for any cell value errors.  A blank row or one with insufficient column data will be excluded." & smFeed
        str = str & "     Totals for successfully pasted count and par will be provided." & smFeed
        str = str & "     $Weighted rates will be provided (matured records are excluded from the $Weighted rate calculation)." & smFeed

        str = str & smFeed

        str = str & cmBold & "After importing records, results can be:" & smFeed
        str = str & "     Viewed" & smFeed
        str = str & "     Sent to a printer" & smFeed
        str = str & "     Copied to Excel" & smFeed
        str = str & "     Recalculated by changing the date" & smFeed
        str = str & "     Viewed for all months for a record by" & smFeed
        str = str & "         double clicking its row" & smFeed
        ' When VALREREL53 is active, the Trial Balance, Graph and Allocation sections are left out
        ' along with this line.
        If bmVALREREL53IsActive = False Then str = str & "     Reported on Trial Balance and Journal Voucher." & smFeed

        str = str & smFeed

        ' Choices 2 and 10 add the tips text from modfunUSCdocLIP.
        Select Case smUSCchoice
            Case "2", "10"
                str = str & cmBold & "Tips" & smFeed
                str = str & modfunUSCdocLIP()

                str = str & smFeed
        End Select

        ' The data values and layout sections appear only while the F5 label is visible.
        If LabelF5.Visible = True Then
            str = str & cmBold & "Data values" & smFeed
            str = str & "For more documentation regarding column data values, open the Calculator screen or click " & Trim(LabelF5.Text) & "." & smFeed

            str = str & smFeed

            str = str & cmBold & Trim(LabelF5.Text) & smFeed
            str = str & "Click to view a sample file layout." & smFeed
        End If

        If bmVALREREL53IsActive = False Then
            ' cmSplit separates the bold heading from the small italic note on the same line.
            str = str & cmBold & Trim(LabelF8.Text) & " " & cmSplit & cmItalic & cmFont08 & "(appears after importing)" & smFeed
            str = str & "Click to view Trial Balance, Journal Voucher and create a general ledger upload posting file." & smFeed
            str = str & "     If you have the Allocation option, this will also produce a report showing how Amounts for general ledger numbers containing an Allocation Method will be distributed to cost and revenue centers (see next item for how to allocate)." & smFeed

            str = str & smFeed

            str = str & cmBold & Trim(LabelF11.Text) & " " & cmSplit & cmItalic & cmFont08 & "(appears after importing)" & smFeed
            str = str & "Click to view data in various Graph formats." & smFeed

            str = str & smFeed
        End If

        str = str & cmBold & Trim(LabelF3.Text) & " " & cmSplit & cmItalic & cmFont08 & "(appears after importing)" & smFeed
        str = str & "After importing, records will be calculated and the schedule, which will be displayed below, can be copied and pasted elsewhere." & smFeed

        str = str & smFeed

        str = str & cmBold & "Months to Calculate " & cmSplit & cmItalic & cmFont08 & "(appears after importing)" & smFeed
        str = str & "Normally a value of ""1""." & smFeed
        str = str & "Change value to view recognition for multiple months, as well as Accumulated and Balances as of the end of the period." & smFeed
        str = str & "     Number of months will include the calendar date month." & smFeed
        str = str & "     Combine any calendar date and up to 12 months.  Examples:" & smFeed
        str = str & "         Entire year:  Set the calendar date to January and number of months to 12." & smFeed
        str = str & "         Third quarter:  Set the calendar date to July and number of months to 3." & smFeed

        str = str & smFeed

        str = str & cmBold & "Quick Dates " & cmSplit & cmItalic & cmFont08 & "(appears after importing)" & smFeed
        str = str & "Records can be calculated for current year and prior year Quarterly and Yearly periods." & smFeed
        str = str & "     Click the dropdown box to select a period." & smFeed
        str = str & "The system performs two calculations:" & smFeed
        str = str & "     First, recognition and deferral balances are calculated for the beginning month." & smFeed
        str = str & "     Then recognition as of the end of the period is calculated in order to obtain the difference between the two deferral balances (i.e., recognition for the period)." & smFeed
        str = str & "Select ""Quick Dates"" or ""Current month"" to reset calculations to current month and year." & smFeed

        str = str & smFeed

        ' The copy-from-row text is the same text that pfunRTB2TextOnOpening returns.
        str = str & modfunVALRERELCopyFromRowText()

        str = str & pfunModDocFASBIncludeFutureBegin()

        ' The discount button section is added only for choices 13, 44 and 49, and only while
        ' VALREREL53 is inactive.
        Select Case smUSCchoice
            Case "13", "44", "49"
                If bmVALREREL53IsActive = False Then
                    str = str & cmBold & Trim(GroupBox2.Text) & " - Income, Expense buttons" & smFeed

                    str = str & pfunModDocFASBDiscount()
                End If

        End Select

        If bmVALREREL53IsActive = False Then
            str = str & cmBold & Trim(LabelF9.Text) & smFeed
            str = str & "Visible only if you have the Allocation option." & smFeed
            str = str & "     Click to add, edit and delete Allocation Methods." & smFeed
            str = str & "To allocate:" & smFeed
            str = str & "     Replace the cost or revenue center portion of the general ledger account number in either Excel column with an Allocation Method for each row/record." & smFeed
            str = str & "     Example:" & smFeed
            str = str & "     Income account = 3000-100" & smFeed
            str = str & "          Revenue center = ""100""" & smFeed
            str = str & "     To allocate using Method ""SQ""," & smFeed
            str = str & "        Income account = 3000-SQ" & smFeed
            str = str & smFeed
        End If

        str = str & smFeed

        Return str
    End Function

    ''' <summary>
    ''' RTB2 is emptied as a side effect, and the caller gets only the heading line.
    ''' </summary>
    Private Function pfunRTB2Text() As String
        RTB2.Clear()

        Return "Import results:" & smFeed
    End Function

    Private Function pfunRTB2TextOnOpening() As String
        Return modfunVALRERELCopyFromRowText()
    End Function

    ''' <summary>
    ''' Checks the entry boxes for one record and returns every error found, each ended by smFeed.
    ''' An empty result means all checks passed and the balances were set. Results land in shared
    ''' fields (dprincipal, dnoterate, dterm, dpayment and the dLV values) and in samRecord.
    ''' </summary>
    Private Function pfuntesttextboxes() As String
        pfuntesttextboxes = ""

        Dim iError As Integer

        Try
            ' With Option Strict Off the box text converts implicitly. Text that will not convert
            ' goes to the Catch, and par becomes 0.
            dprincipal = TboxPrincipal.Text

            ' A negative par is taken as positive and shown back in the box, so -80000 becomes
            ' 80,000.00.
            If dprincipal < 0 Then
                dprincipal = dprincipal * -1
                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPrincipal, Format(dprincipal, "#,##0.00"))
            End If

            ' The straight-line record keeps par in field 14 (set from dLVPar after the check).
            dLVPar = dprincipal

            ' In demo mode par must lie from 76,000 through 84,000, with both ends allowed.
            If bShortFile Then
                If dprincipal < 76000 Then
                    pfuntesttextboxes = pfuntesttextboxes & " For demo only, Par can not be less than 76,000.00" & smFeed
                End If

                If dprincipal > 84000 Then
                    pfuntesttextboxes = pfuntesttextboxes & " For demo only, Par can not be more than 84,000.00" & smFeed
                End If
            End If

        Catch
            dprincipal = 0
            pfuntesttextboxes = pfuntesttextboxes & "Invalid Par: " & TboxPrincipal.Text & smFeed
        End Try

        Try
            ' The rate gets the same implicit conversion and sign flip as par, formatted to five
            ' decimals.
            dnoterate = TboxRate.Text

            If dnoterate < 0 Then
                dnoterate = dnoterate * -1
                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxRate, Format(dnoterate, "#0.00000"))
            End If

            ' The coupon goes to field 15 (from dLVCouponRate) and to 40, the rate the NET
            ' interest stream starts from.
            dLVCouponRate = dnoterate
            samRecord(40) = Format(dnoterate, "#0.00000")
        Catch
            dnoterate = 0
            pfuntesttextboxes = pfuntesttextboxes & "Invalid Rate: " & TboxRate.Text & smFeed
        End Try

        ' ModDataTestImportDate reports failure through imError, which is read, cleared and turned
        ' into a message. Only a date that passed is converted by ChangeToMDY.
        samRecord(3) = ModDataTestImportDate(TboxTerm.Text)
        iError = imError
        If imError <> 0 Then
            imError = 0
            pfuntesttextboxes = pfuntesttextboxes & "Invalid Begin date: " & TboxTerm.Text & smFeed & _
                "   " & modErrorMessage(iError) & smFeed
        Else
            samRecord(3) = ChangeToMDY(samRecord(3))
        End If

        samRecord(12) = ModDataTestImportDate(TboxIncome.Text)
        iError = imError
        If imError <> 0 Then
            imError = 0
            pfuntesttextboxes = pfuntesttextboxes & "Invalid Maturity date: " & TboxIncome.Text & smFeed & _
                "   " & modErrorMessage(iError) & smFeed
        Else
            samRecord(12) = ChangeToMDY(samRecord(12))
        End If

        ' The order of the dates is checked only when nothing has failed so far, by comparing
        ' modDateYYYY of begin and maturity. dterm is set only when begin is not later.
        If pfuntesttextboxes = "" Then
            If modDateYYYY(samRecord(3)) > modDateYYYY(samRecord(12)) Then
                pfuntesttextboxes = pfuntesttextboxes & "Maturity date must be greater than Begin date." & smFeed
                pfuntesttextboxes = pfuntesttextboxes & "   " & TboxTerm.Text & " TO " & TboxIncome.Text & smFeed
            Else
                dterm = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(12), True), 1)
                dterm += 1
            End If
        End If

        Try
            dpayment = TboxPayment.Text
            ' A negative price is flipped to positive, but a negative issue cost is kept as
            ' entered.
            If dpayment < 0 Then
                If bColumnFisIssueCosts = False Then
                    dpayment = dpayment * -1
                    ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Format(dpayment, "##.00000"))
                End If
            End If

            ' The price is derived only when no error has been found. An entry of 200 or more is
            ' taken as an amount as it stands.
            If pfuntesttextboxes = "" Then

                If bColumnFisIssueCosts = True Then

                    ' Here the box holds issue cost, so the price is par less that cost. For
                    ' example, 80,000 par with 1,200 cost gives 78,800.
                    dpayment = dprincipal - dpayment

                ElseIf dpayment < 200 Then
                    ' Below 200 the price is a percent of par: 96 on 80,000 is 76,800.
                    dpayment = dprincipal * (dpayment / 100)
                End If
            End If

        Catch
            dpayment = 0
            If bColumnFisIssueCosts = True Then
                pfuntesttextboxes = pfuntesttextboxes & "Invalid Issue Cost: " & TboxPayment.Text & smFeed
            Else
                pfuntesttextboxes = pfuntesttextboxes & "Invalid Purchase Price: " & TboxPayment.Text & smFeed
            End If
        End Try

        ' Runs only when every check passed: the price paid is the carrying balance, and the
        ' discount or premium (its difference from par) is the amount to amortize (field 4).
        If pfuntesttextboxes = "" Then
            dLVCarryingBalance = dpayment
            dLVDiscount = 0
            dLVPremium = 0
            ' At most one of discount and premium is nonzero, so field 4 holds that one. The
            ' Format string converts back implicitly, rounded to cents. Par 80,000 with a price of
            ' 78,800 gives a discount of 1,200 and field 4 of 1,200.00; a price of 81,000 gives a
            ' premium of 1,000.
            If dprincipal > dpayment Then dLVDiscount = Format(dprincipal - dpayment, "#,##0.00")
            If dpayment > dprincipal Then dLVPremium = Format(dpayment - dprincipal, "#,##0.00")
            samRecord(4) = Format(dLVDiscount + dLVPremium, "#,##0.00")
        End If

    End Function

End Class
