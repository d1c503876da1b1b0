' Sets up the retro MCA schedule screen and routes its keys, function-key labels and right-click
' menus to the form's actions. Loading sets the MCA option flags from the renewal code, then lets
' the first line of MCAparams.txt override them one character at a time. It then lays out the
' labels, sets tooltips and picks the Excel layout number. Last, it calls psubMyMainMenu and
' psubInitialize and sets the import column limit. Keyboard shortcuts call the same btnfN_Click
' handlers as the labels and menus, and except for Esc and F1 they fire only when their label is
' visible. Closing can be cancelled over the clipboard; once closed, column widths and input data
' are saved and the shared lists are replaced with empty ones.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports RENLAVO.ModDocVALREREL
Imports RENLAVO.ModFASBClients
Imports RENLAVO.ModFASBUSCLoans
Imports RENLAVO.ModFASB
Imports RENLAVO.ModFYI
Imports RENLAVO.ModMsgBoxWithNoToAll
Imports RENLAVO.ModNumber
Imports RENLAVO.ModGrid
Imports RENLAVO.moddata
Imports RENLAVO.ModReconcile
Imports RENLAVO.ModSearch
Imports RENLAVO.ModVALREREL3
Imports RENLAVO.ModVALREREL584
Imports RENLAVO.ModAmort
Imports RENLAVO.ModFASBUSCLoans53
Imports RENLAVO.ModDateTime
Imports RENLAVO.ModAllocate
Imports RENLAVO.ModLabel
Imports RENLAVO.ModColor
Imports RENLAVO.ModNet
Imports RENLAVO.ModGlobals
Imports RENLAVO.ModParse

Partial Public Class FormVALREREL584RetroMCA
    Inherits RENLAVO.MasterForm

    Private Sub FormVALREREL584RetroMCA_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Start these flags at False, so that only the renewal code or the parameter file below
        ' can turn them on.
        DP1.Visible = False
        bmVALREREL584InvestorVersion = False
        bmVALREREL584InvestorSwitchPercentOwned = False
        bmVALREREL584UseHistoryFiles = False
        bmVALREREL584CalculateFinalPaymentDueDate = False

        ' The upper-cased renewal code is also stored as the custom code, which is checked further
        ' down for the RALRATIA column count.
        ModDocVALREREL.smVALREREL310CustomCode = UCase(smRenewalCode)
        ' These are defaults per renewal code. For example, BELTERA allows payments, treats the
        ' first due date as given and does not calculate future payment amounts. Any code not
        ' listed gets no payments, a given first due date and calculated future amounts.
        Select Case UCase(smRenewalCode)
            Case "BELLAFEN", "VELVELOR20230516"
                bmMCAallowPayments = False
                bmVALREREL584FirstDueDateISfirstduedate = False
                bmVALREREL584CalculateFuturePaymentAmounts = True
            Case "BELTERA"
                bmMCAallowPayments = True
                bmVALREREL584FirstDueDateISfirstduedate = True
                bmVALREREL584CalculateFuturePaymentAmounts = False
            Case Else
                bmMCAallowPayments = False
                bmVALREREL584FirstDueDateISfirstduedate = True
                bmVALREREL584CalculateFuturePaymentAmounts = True
                bmVALREREL584InvestorVersion = False
        End Select

        ' Only the first line of the file is used. Each character position, counted from 0, is a
        ' T/F switch for one flag, as listed below.
        Dim alParams As ArrayList = modDataFunReadAnyFile("MCAparams.txt", "MCA parameters")
        ' An empty result leaves the renewal-code defaults as they are.
        If alParams.Count > 0 Then
            ' An exception partway through keeps the flags parsed so far and leaves the rest at
            ' their defaults.
            Try
                Dim sLine As String = CStr(alParams(0))

                'This holds the ten parameters for a 584 conversion MCA.
                '   Parameter meanings are to be documented not here but in the Help F11 software!!!!!
                '   These 10 would already exist:

                '   1 - bmMCAallowPayments   This can exist now in FormVALREREL584 but needs new implementation for MCA
                '   2 - bmVALREREL584FirstDueDateISfirstduedate   NEW  One new
                '   3 - bmVALREREL584CalculateFuturePaymentAmounts   NEW  One new
                '   4 - bmVALREREL584InvestorVersion  already exist
                '   5 - bmVALREREL584InvestorSwitchPercentOwned  already exist
                '   6 - bmVALREREL584UseHistoryFiles  already exist
                '   7 - bmVALREREL584CalculateFinalPaymentDueDate   NEW   One New but requires a new implementation in selecting first due date. Comes from 575.
                '   8 - bmusc584AddRetroToBalances
                '   9 - Used QT amortization for first period rather than regress to period end date and then construct forward.
                '   10 - Number of decimal places to show on the screen.

                If Len(sLine) > 2 Then
                    ' Reached only when the line has at least three characters. For positions 0 to
                    ' 2, a letter other than T or F leaves the default untouched. For example,
                    ' "FxT" sets payments False, keeps the first-due-date default and sets future
                    ' amounts True.
                    For i = 0 To 2
                        Dim sLetter As String = UCase(sLine.Substring(i, 1)) 'This starts at 0.
                        Select Case i
                            Case 0
                                If sLetter = "T" Then
                                    bmMCAallowPayments = True
                                End If
                                If sLetter = "F" Then
                                    bmMCAallowPayments = False
                                End If
                            Case 1
                                If sLetter = "T" Then
                                    bmVALREREL584FirstDueDateISfirstduedate = True
                                End If
                                If sLetter = "F" Then
                                    bmVALREREL584FirstDueDateISfirstduedate = False
                                End If
                            Case 2
                                If sLetter = "T" Then
                                    bmVALREREL584CalculateFuturePaymentAmounts = True
                                End If
                                If sLetter = "F" Then
                                    bmVALREREL584CalculateFuturePaymentAmounts = False
                                End If
                        End Select
                    Next
                    ' From position 3 on, any letter other than T sets the flag False instead of
                    ' keeping the default, so "TTTX" turns the investor version off.
                    If Len(sLine) > 3 Then
                        Dim sLetter As String = UCase(sLine.Substring(3, 1)) 'This starts at 0.
                        If sLetter = "T" Then
                            bmVALREREL584InvestorVersion = True
                        Else
                            bmVALREREL584InvestorVersion = False
                        End If
                    End If
                    If Len(sLine) > 4 Then
                        Dim sLetter As String = UCase(sLine.Substring(4, 1)) 'This starts at 0.
                        If sLetter = "T" Then
                            bmVALREREL584InvestorSwitchPercentOwned = True
                        Else
                            bmVALREREL584InvestorSwitchPercentOwned = False
                        End If
                    End If
                    If Len(sLine) > 5 Then
                        Dim sLetter As String = UCase(sLine.Substring(5, 1)) 'This starts at 0.
                        If sLetter = "T" Then
                            bmVALREREL584UseHistoryFiles = True
                        Else
                            bmVALREREL584UseHistoryFiles = False
                        End If
                        ' Allowing payments forces history files on, even when position 5 is F.
                        ' This only happens when the line reaches position 5; with a shorter line,
                        ' history files stay False even under BELTERA.
                        If bmMCAallowPayments Then
                            bmVALREREL584UseHistoryFiles = True
                        End If
                    End If
                    If Len(sLine) > 6 Then
                        Dim sLetter As String = UCase(sLine.Substring(6, 1)) 'This starts at 0.
                        If sLetter = "T" Then
                            ' A T here overrides position 2 and turns off the calculation of
                            ' future payment amounts.
                            bmVALREREL584CalculateFinalPaymentDueDate = True
                            bmVALREREL584CalculateFuturePaymentAmounts = False ' All the payments in this program are the same with last payment adjusted.
                        Else
                            bmVALREREL584CalculateFinalPaymentDueDate = False
                        End If
                    End If
                    'When bmMCAallowPayments = True and bmVALREREL584CalculateFinalPaymentDueDate is implemented, then Renlavo will find the first payment period ending before the update date and will start with payments.
                    'When bmMCAallowPayments = True but bmVALREREL584CalculateFinalPaymentDueDate is not implemented, then DLS will start the import of VALREREL tickets at just before the update date.
                    If Len(sLine) > 7 Then
                        ' Any line of eight or more characters sets this to False, whatever letter
                        ' sits at position 7. Shorter lines leave it unchanged.
                        bmusc584AddRetroToBalances = False
                        Dim sLetter As String = UCase(sLine.Substring(7, 1)) 'This starts at 0.
                        If sLetter = "T" Then
                            'do nothing.
                        Else
                            'do nothing.
                        End If
                    End If
                End If
            Catch ex As Exception
                'Make sure the file is there for the SPs or for the developer to construct for the client.
            End Try
        Else
            'This file is not there in testing.
        End If


        imMaxFASBimporterrors = 200

        ' The title comes from column 4 of the company table row for the current company.
        Me.Text = samCompanies(imCompanyNumber, 4)

        ' qsubSetControls gets a snapshot of the form's top-level controls. salPage is then
        ' replaced by an empty list, so later users of it start without them.
        qsubSetFormSizes(Me)
        salPage = New ArrayList
        salPage.AddRange(Me.Controls)
        ModForm.qsubSetControls(salPage)
        salPage = New ArrayList

        ' On Windows 7 the labels are laid out left to right, each one's Left being the previous
        ' label's Left plus Width plus a gap. For example, F1 at 10 with width 150 puts F7 at 170
        ' and F3 at 330; F3's width of 90 puts F8 at 430, and F8's width of 100 puts F9 at 540.
        If qfunWin7() Then
            LabelF1.Left = 10
            LabelF1.Width = 150
            LabelF7.Width = LabelF1.Width
            LabelF7.Left = LabelF1.Left + LabelF1.Width + 10
            LabelF3.Width = 90
            LabelF3.Left = LabelF7.Left + LabelF7.Width + 10
            LabelF8.Width = 100
            LabelF8.Left = LabelF3.Left + LabelF3.Width + 10
            LabelF9.Width = LabelF1.Width
            LabelF9.Left = LabelF8.Left + LabelF8.Width + 10
            LabelF6.Width = LabelF1.Width
            LabelF6.Left = LabelF8.Left + LabelF8.Width + 20
            LabelF11.Top = LabelF1.Top
            LabelF11.Width = LabelF1.Width
            LabelF11.Left = LabelF6.Left + LabelF6.Width + 30
            LabelF5.Top = LabelF1.Top
            LabelF5.Width = LabelF1.Width
            LabelF5.Left = LabelF11.Left + LabelF11.Width + 30
            LabelF4.Width = LabelF1.Width

            LabelCopyRow.Width = 120
            TboxCopyRow.Left = LabelCopyRow.Left + LabelCopyRow.Width + 2

            LabelClick.Width = 220
            DP1.Width = 300
            DP1.Left = RTB1.Left
            ' LabelClick ends 4 pixels to the left of DP1, which is aligned with RTB1.
            LabelClick.Left = DP1.Left - (LabelClick.Width + 4)

            Label8.Width = 250
            Label8.Left = DP1.Left + DP1.Width + 10
            CBFontSize.Width = 60
            CBFontSize.Left = Label8.Left + Label8.Width + 2

            LabelFileName.Width += 400

        End If

        iKeepMyFormHeight = iMyFormHeight

        alMLVColumnNames = New ArrayList
        ' Panel1 fills the space from just under Label1 down to 4 pixels short of the form height.
        With Panel1
            .Top = Label1.Top + Label1.Height + 2
            .Height = iMyFormHeight - (Panel1.Top + 4)
        End With

        ' Without allocation, F9 is hidden, F3 moves up to F4's row and is brought in front of any
        ' control it overlaps.
        If bmAllocate = False Then LabelF9.Visible = False : LabelF3.Top = LabelF4.Top : LabelF3.BringToFront() Else LabelF9.Visible = True

        ' This list drives both the label setup loop below and qsubMoveCursor at the end of
        ' loading. LabelF2 is in it even though no F2 key case is handled.
        alMoveCursorArray = New ArrayList()
        With alMoveCursorArray
            .Add(LabelF1)
            .Add(LabelF2)
            .Add(LabelF3)
            .Add(LabelF4)
            .Add(LabelF5)
            .Add(LabelF6)
            .Add(LabelF7)
            .Add(LabelF8)
            .Add(LabelF9)
            .Add(LabelF11)
        End With

        CBFontSize.Visible = False
        For i = 0 To alMoveCursorArray.Count - 1
            Dim l As Label = CType(alMoveCursorArray.Item(i), Label)
            modLabelInit(l, 0, True, Trim(l.Text), "", True)
        Next

        With ToolTip1


            .SetToolTip(LabelF1, " Opens the larger Help screen with option to print. ")
            .SetToolTip(LabelF2, " Click to preview and print the schedule. ")
            .SetToolTip(LabelF3, " Click to copy the schedule for pasting elsewhere, such as Excel. ")
            .SetToolTip(LabelF4, " Click to close this screen. ")
            .SetToolTip(LabelF5, " Click to generate .xlsx file and open for viewing in Excel. " & smFeed & " Do ""File, save as"" to retain file data. ")
            .SetToolTip(LabelF11, " Click to generate .pdf file and open for viewing in Adobe. " & smFeed & " Do ""File, save as"" to retain file data. ")
            .SetToolTip(LabelF8, " Click to select from a list of available reports. ")
            .SetToolTip(LabelF9, " Click to edit Allocation Methods and cost/revenue centers. ")
            .SetToolTip(TBoxOverride, " See documentation at the right side of screen. ")
            .SetToolTip(DP1, " Click dropdown to change a calculation ""as of"" month for records in this file only. ")
            .SetToolTip(TboxCopyRow, " Set to the first row number being copied from the spreadsheet. " & smFeed & " When doing column copies, set value to 1 ")
            .SetToolTip(LabelCopyRow, .GetToolTip(TboxCopyRow))
            .SetToolTip(CBFontSize, " Click to change the number of months being recognized (including calendar date month). " & smFeed & " Accumulated and balances will be ""as of"" ending period. " & smFeed & " Bear in mind calculation results are for this file only. ")

        End With


        ' First figure out what the prefix is on the Excel file names.
        Select Case smUSCchoice
            ' Only choices 9, 10 and 11 set these column prefixes; any other choice leaves them as
            ' they were.
            Case "9", "10", "11"     'The sPD one there is in case we ever decide to do DLS.
                sExpense = "Expense"
                sIncome = "Income"
                sPrincipal = "Principal"
                sPurchase = "1stPayment"
                sMature = "Term"
                sPD = "EI"
        End Select

        ' The layout number is 1 for choice 9, 2 for 10, 3 for 11 and 5 for 13 or 40; any other
        ' choice keeps 1. Every "#" in the layout file name is replaced by it, so choice "10"
        ' turns each # into "2".
        Dim sExcelLayoutFileName As String = "1"
        Select Case smUSCchoice
            Case "9"
                sExcelLayoutFileName = "1"
            Case "10"
                sExcelLayoutFileName = "2"
            Case "11"
                sExcelLayoutFileName = "3"
            Case "13", "40"
                sExcelLayoutFileName = "5"
        End Select

        sExcelFileName = smVALRERELExcelLayoutFile
        sExcelFileName = sExcelFileName.Replace("#", sExcelLayoutFileName)

        ' F7 is offered for importing, with no Excel file marked as existing or named at this
        ' point.
        LabelF7.Visible = True
        bOurExcelFileExists = False
        sExcelFileName = ""
        ToolTip1.SetToolTip(LabelF7, " Click to import a file. ")

        ' The main menu is built before psubInitialize runs.
        psubMyMainMenu()
        psubInitialize()

        ' With multiple fees the limit ends at 28.
        If bmVALREREL10ImportMultipleFees Then iMaxImportColumns = 27 : iMaxImportColumns = 28

        ' RALRATIA sets 35 whatever was set above. Loan fees tracked as principal then add 2, so
        ' 35 becomes 37.
        Select Case Trim(UCase(ModDocVALREREL.smVALREREL310CustomCode))
            Case "RALRATIA"
                iMaxImportColumns = 35
        End Select

        'Columns are changed when tracking loan fees.
        If bmFASBLoanFeesAreInsteadPrincipal Then iMaxImportColumns += 2

        ' ListView1 is registered for font changes before psubModColorSetFontSizes applies the
        ' sizes.
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        LabelExcel.Visible = False


        ListView1.BackColor = Color.White

        ' A failure to maximize is ignored and the form stays at its set size.
        Try
            WindowState = FormWindowState.Maximized
        Catch ex As Exception
        End Try

        Label1.Visible = False
        LabelFileName.Visible = False
        Label8.Visible = False


        ' bIAmLoaded is set only after all setup above has run.
        bIAmLoaded = True
        Cursor = Cursors.Default
        ModForm.qsubMoveCursor(alMoveCursorArray)
    End Sub

    ''' <summary>
    ''' Every key code is kept in smKeyDown. Esc and F1 always act. Every other key runs its action
    ''' only when its label is visible; Ctrl+C does the same as F3, and F11 makes the PDF.
    ''' </summary>
    Private Sub FormJournalPaste_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        smKeyDown = e.KeyCode
        Select Case smKeyDown
            Case Keys.Escape
                psubEscape()
            Case Keys.F1
                psubF1()
            Case Keys.F3
                If LabelF3.Visible = True Then
                    btnf3_Click(sender, New System.EventArgs)
                End If
            Case Keys.C
                If (Control.ModifierKeys And Keys.Control) = Keys.Control AndAlso LabelF3.Visible = True Then
                    btnf3_Click(sender, New System.EventArgs)
                End If

            Case Keys.F4
                If LabelF4.Visible = True Then
                    btnf4_Click(sender, New System.EventArgs)
                End If
            Case Keys.F5
                If LabelF5.Visible = True Then
                    btnf5_Click(sender, New System.EventArgs)
                End If
            Case Keys.F6
                If LabelF6.Visible = True Then
                    btnf6_Click(sender, New System.EventArgs)
                End If
            Case Keys.F7
                If LabelF7.Visible = True Then
                    btnf7_Click(sender, New System.EventArgs)
                End If
            Case Keys.F8
                If LabelF8.Visible = True Then
                    btnf8_Click(sender, New System.EventArgs)
                End If
            Case Keys.F9
                If LabelF9.Visible = True Then
                    btnF9_Click(sender, New System.EventArgs)
                End If
            Case Keys.F11
                If LabelF11.Visible = True Then
                    pdf_Click(sender, New System.EventArgs)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Right-clicking anywhere other than a known control, or on RTB1, treats RTB1 as the source.
    ''' The menu is emptied and rebuilt into a temporary ContextMenu on each popup, then both are
    ''' handed to qsubAreMenusIdentical.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        Dim ocontrol As Control
        ocontrol = ContextMenu1.SourceControl

        If ocontrol Is Nothing Then
            ocontrol = RTB1
        Else
            If qfunWasIClicked(RTB1) Then
                ocontrol = RTB1
            End If
        End If

        ContextMenu1.MenuItems.Clear()
        Dim contmenutemp As New ContextMenu
        Dim bAmIABox As Boolean = ModForm.qfunAmIABox(ocontrol)

        With contmenutemp.MenuItems
            ' The Help item reuses the F1 label text with "F1" removed.
            .Add(Trim(LabelF1.Text).Replace("F1", ""), AddressOf btnf1_Click)

            If LabelF7.Visible Then
                .Add("-")
                .Add("Import a file", AddressOf btnf7_Click)
                ' Calculating another fee is offered only when more than one fee is to be
                ' imported.
                If imVALREREL584FeesToImportTotalCount > 1 Then .Add(mMenuCalculateAnotherFee.Text, AddressOf CalculateAnotherFee_click)
            End If

            ' The report and print items are left out while VALREREL53 is active.
            If Not bmVALREREL53IsActive Then
                .Add("-")
                .Add(mmenuF8)
                .Add(mMenuF2)
                .Add("-")
            End If
            ' Box editing items are added when the source control is a box. An exception here
            ' leaves the menu without them.
            If bAmIABox Then
                Try
                    If Not bmVALREREL53IsActive Then .Add("-")
                    Me.QsubBoxMenuAddTo(contmenutemp)
                Catch ex As Exception
                End Try
            End If
        End With

        qsubAreMenusIdentical(ContextMenu1, contmenutemp)
    End Sub

    ''' <summary>
    ''' Works like ContextMenu1 but for RTB2, without Help or import. While VALREREL53 is active,
    ''' only box items can appear.
    ''' </summary>
    Private Sub ContextMenu2_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu2.Popup
        Dim ocontrol As Control
        ocontrol = ContextMenu2.SourceControl

        If ocontrol Is Nothing Then
            ocontrol = RTB2
        Else
            If qfunWasIClicked(RTB2) Then
                ocontrol = RTB2
            End If
        End If

        ContextMenu2.MenuItems.Clear()
        Dim contmenutemp As New ContextMenu
        Dim bAmIABox As Boolean = ModForm.qfunAmIABox(ocontrol)

        With contmenutemp.MenuItems
            If Not bmVALREREL53IsActive Then
                .Add(mmenuF8)
                If imVALREREL584FeesToImportTotalCount > 1 Then .Add(mMenuCalculateAnotherFee.Text, AddressOf CalculateAnotherFee_click)
                .Add(mMenuF2)
            End If
            If bAmIABox Then
                Try
                    If Not bmVALREREL53IsActive Then .Add("-")
                    Me.QsubBoxMenuAddTo(contmenutemp)
                Catch ex As Exception
                End Try
            End If
        End With

        qsubAreMenusIdentical(ContextMenu2, contmenutemp)
    End Sub
    ''' <summary>
    ''' Left-clicking F4 closes the screen through psubEscape, the same path as the Esc key.
    ''' </summary>
    Private Sub LabelF4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF4.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            btnf4_Click(sender, New System.EventArgs)
        End If
    End Sub

    Private Sub btnf4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubEscape()
    End Sub

    Private Sub btnEscape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubEscape()
    End Sub

    Private Sub btnf1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubF1()
    End Sub
    Private Sub btnf7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubF7()
    End Sub

    Private Sub LabelF7_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF7.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            btnf7_Click(sender, New System.EventArgs)
        End If
    End Sub

    Private Sub btnPrintPrefs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubPrintPrefs()
    End Sub
    Private Sub LabelF1_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF1.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            psubF1()
        End If
    End Sub

    ''' <summary>
    ''' If the list view was copied, closing goes ahead only when
    ''' qfunShouldClipboardbeCleared(False) returns True. Otherwise the close is cancelled and the
    ''' form is repainted.
    ''' </summary>
    Private Sub FormVALREREL584RetroMCA_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If bLVwasCopied = True Then
            If qfunShouldClipboardbeCleared(False) Then
            Else
                e.Cancel = True
                Me.Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The column widths are saved as report 1 while ListView1 still exists, and it is disposed
    ''' only at the end. The input data is saved before the shared method, record, error, paydown
    ''' and rate-change lists are replaced with empty ones.
    ''' </summary>
    Private Sub FormJournalPaste_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        imRVWidthReportNumber = 1
        modLVsubReopenAndSaveReportWidths(1, ListView1)
        bFASBisBalloon = False
        psubSaveInputData()
        alMLVColumnNames = New ArrayList
        almMethods = New ArrayList
        almRecords = New ArrayList
        alFASBErrors = New ArrayList
        alFASBLoanPaydownNumbers = New ArrayList
        alFASBLoanPaydownAmounts = New ArrayList
        alFASBLoanRateChangeNumbers = New ArrayList
        alFASBLoanRateChangeRates = New ArrayList
        ListView1.Dispose()

    End Sub
    ''' <summary>
    ''' A left click clears the list selection and opens any help link at the caret position in
    ''' RTB1. Errors from the link lookup are ignored.
    ''' </summary>
    Private Sub RTB1_mouseup(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RTB1.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ListView1.SelectedItems.Clear()
            Try
                ModForm.qsubRTBOpenHelpLink(Me.RTB1.SelectionStart, RTB1, sRTBLinks)
            Catch ex As Exception
            End Try
        End If

    End Sub

End Class
