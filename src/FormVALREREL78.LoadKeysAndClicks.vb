' Sets up and drives a maximized list screen with function-key labels. The Load handler lays out
' the controls, builds the arrow-key order of the F-labels, sets tooltips, sets choice-specific
' captions and the Excel layout file name, and then calls the main menu and initialize routines.
' Keys, label clicks and context menus all lead into the same btn handlers, and those pass the
' work to psub routines. The print and report handlers empty the shared alGraph while they run and
' restore it afterwards. Closing can be cancelled while copied list data is pending, and Closed
' saves widths and input before it resets the shared lists.
Imports System.ComponentModel

Partial Public Class FormVALREREL78
    Inherits MasterForm

    Private Sub FormVALREREL78_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Text = samCompanies(imCompanyNumber, 4)
        qsubSetFormSizes(Me)

        ' The form's controls are passed once to qsubSetControls, and then salPage is replaced
        ' with a fresh empty list.
        salPage = New ArrayList
        salPage.AddRange(Me.Controls)
        ModForm.qsubSetControls(salPage)
        salPage = New ArrayList

        ' Keeps the form height as it was at load, before later resizing changes any layout.
        iKeepMyFormHeight = iMyFormHeight

        With PanelScreens
            .Top = 0
            .Left = 0
        End With

        psubModColorBlueFade(Me, PanelScreens)

        ' Lays out the F-labels in a row 150 wide with a 10-pixel gap, each placed after the
        ' previous one. For example, if LabelF1.Left is 0, then F7 sits at 160, F6 at 320, F3 at
        ' 480, F11 at 640, F8 at 800 and F9 at 960.
        If qfunWin7() Then
            LabelF1.Width = 150
            LabelF7.Width = LabelF1.Width
            LabelF7.Left = LabelF1.Left + LabelF1.Width + 10
            LabelF6.Width = LabelF1.Width
            LabelF6.Left = LabelF7.Left + LabelF7.Width + 10
            LabelF3.Width = LabelF1.Width
            LabelF3.Left = LabelF6.Left + LabelF6.Width + 10
            LabelF11.Width = LabelF1.Width
            LabelF11.Left = LabelF3.Left + LabelF3.Width + 10
            LabelF8.Width = LabelF1.Width
            LabelF8.Left = LabelF11.Left + LabelF11.Width + 10
            LabelF9.Width = LabelF1.Width
            LabelF9.Left = LabelF8.Left + LabelF8.Width + 10
            LabelF4.Width = 150
            LabelCopyRow.Left = 0
            LabelCopyRow.Width = 120
            TboxCopyRow.Left = LabelCopyRow.Left + LabelCopyRow.Width + 2
            ' In marketing mode the date picker, click label, font box and quick-calc box keep
            ' their designer widths, but they are still repositioned below.
            If bmMarketing = False Then
                DP1.Width = 300
                LabelClick.Width = 200
                CBFontSize.Width = 60
                With CBQuickCalcs
                    .Width += 50
                End With
            End If
            DP1.Left = RTB1.Left
            ' The click label is placed directly left of DP1 with a 2-pixel gap, so it moves
            ' whenever DP1's left edge or its own width changes.
            LabelClick.Left = DP1.Left - (LabelClick.Width + 2)
            LabelMonthsToCalculate.Width = 160
            LabelMonthsToCalculate.Left = DP1.Left + DP1.Width + 10
            CBFontSize.Left = LabelMonthsToCalculate.Left + LabelMonthsToCalculate.Width + 2
            CBQuickCalcs.Left = CBFontSize.Left + CBFontSize.Width + 10

            With LabelMaturedRecords
                .Width += 50
            End With
            ' Label1 is placed just right of the widened LabelMaturedRecords, and then
            ' LabelMaturedRecords is moved onto Label1's left edge. GroupBox2 is placed from
            ' Label1's new position.
            Label1.Left = LabelMaturedRecords.Left + LabelMaturedRecords.Width + 5
            LabelMaturedRecords.Left = Label1.Left
            With Label1
                .Width += 100
            End With
            GroupBox2.Left = Label1.Left + Label1.Width + 5

        End If

        alMLVColumnNames = New ArrayList

        With Panel1
            ' Panel1 starts 6 pixels below the begin-date group and fills the rest of the form
            ' height, less 4.
            .Top = GroupBoxBeginDate.Top + GroupBoxBeginDate.Height + 6
            .Height = iMyFormHeight - (Panel1.Top + 4)
        End With

        If bmAllocate Then LabelF9.Visible = True

        '********************* moving around with arrow keys *********************
        alMoveCursorArray = New ArrayList
        ' Arrow-key order follows the order in which labels are added: F1, F2, F3, F4, F6, F7, F8,
        ' F9, F11. LabelF5 is not in this list.
        With alMoveCursorArray
            .Add(LabelF1)       'help
            .Add(LabelF2)       'print
            .Add(LabelF3)       'copy
            .Add(LabelF4)       'exit
            Select Case smUSCchoice
                ' For choice "40" the setup label is hidden and the help label moves up to
                ' LabelF7's row.
                Case "40"
                    LabelF5.Visible = False
                    LabelF1.Top = LabelF7.Top
                Case Else
            End Select
            .Add(LabelF6)       'paste
            .Add(LabelF7)
            .Add(LabelF8)       'report
            .Add(LabelF9)       'edit methods
            .Add(LabelF11)      'graph
        End With

        '********************* end moving around with arrow keys *********************

        LabelF11.Visible = False

        ' These three controls are hidden here even though the Win7 branch above already
        ' positioned them.
        CBFontSize.Visible = False
        CBQuickCalcs.Visible = False
        LabelMonthsToCalculate.Visible = False

        Dim imLoopCounter As Integer

        Dim slLabel As Label
        ' Each navigable label is initialized from its own trimmed caption, so the captions must
        ' be set before this loop runs.
        For imLoopCounter = 0 To alMoveCursorArray.Count - 1
            slLabel = alMoveCursorArray(imLoopCounter)
            modLabelInit(slLabel, 0, True, Trim(slLabel.Text), "", True)
        Next imLoopCounter

        With ToolTip1

            .SetToolTip(LabelF1, " Opens the larger Help screen with option to print. ")
            .SetToolTip(LabelF2, " Click to preview and print the schedule. ")
            .SetToolTip(LabelF3, " Click to copy the schedule for pasting elsewhere, such as Excel. ")
            .SetToolTip(LabelF4, " Click to close this screen. ")
            .SetToolTip(LabelF6, " Click when ready to paste data. ")
            .SetToolTip(LabelF8, " Click to select from a list of available reports. ")
            .SetToolTip(LabelF9, " Click to edit Allocation Methods and cost/revenue centers. ")
            .SetToolTip(LabelF11, " Click to open the Graph screen. ")
            .SetToolTip(TBoxOverride, " See documentation at the right side of screen. ")
            .SetToolTip(DP1, " Click dropdown to set Processing Month. ")
            .SetToolTip(TboxCopyRow, " Set to the first row number being copied from the spreadsheet. " _
                        & smFeed & " When copy/pasting an entire worksheet, value should always be 1 ")
            ' The copy-row label reuses the text box's tooltip, so TboxCopyRow must get its
            ' tooltip first. The same holds for LabelMonthsToCalculate with CBFontSize, and for
            ' RB8 and RB9 with GroupBoxBeginDate.
            .SetToolTip(LabelCopyRow, ToolTip1.GetToolTip(TboxCopyRow))
            .SetToolTip(CBFontSize, " Click to change the number of months being recognized (including calendar date month). " _
                        & smFeed & " Balances will be ""as of"" ending period. " _
                        & smFeed & " Use this feature for budgeting/forecasting purposes. ")
            .SetToolTip(LabelMonthsToCalculate, ToolTip1.GetToolTip(CBFontSize))
            .SetToolTip(GroupBoxBeginDate, " Please view the documentation, above right, for what ""Future Begin Date"" buttons do. ")
            .SetToolTip(RB8, ToolTip1.GetToolTip(GroupBoxBeginDate))
            .SetToolTip(RB9, ToolTip1.GetToolTip(GroupBoxBeginDate))
        End With

        Select Case smUSCchoice
            ' Only choices 9, 10 and 11 replace these six caption strings. Every other choice
            ' keeps whatever values they already hold.
            Case "9", "10", "11"
                sExpense = "Expense"
                sIncome = "Income"
                sPrincipal = "Principal"
                sPurchase = "1stPayment"
                sMature = "Term"
                sPD = "EI"
            Case Else
        End Select

        ' Picks the digit that replaces "#" in the layout file path. For example, choice "10"
        ' gives "2"; "13", "40", "44" and "49" give "5"; any choice not listed stays "1".
        Dim spmVALRERELExcelLayoutFileNumber As String = "1"
        Select Case smUSCchoice
            Case "9" : spmVALRERELExcelLayoutFileNumber = "1"
            Case "10" : spmVALRERELExcelLayoutFileNumber = "2"
            Case "11" : spmVALRERELExcelLayoutFileNumber = "3"
            Case "13", "40", "44", "49" : spmVALRERELExcelLayoutFileNumber = "5"
            Case Else
        End Select

        sExcelFileName = smVALRERELExcelLayoutFile.Replace("#", spmVALRERELExcelLayoutFileNumber)
        LabelF7.Visible = True

        ' When the file is missing, the name is cleared and the flag turned off, and the F7
        ' tooltip offers to open any Excel file. Otherwise the tooltip names the file found.
        If Not (IO.File.Exists(sExcelFileName)) Then
            bOurExcelFileExists = False
            sExcelFileName = ""
            ToolTip1.SetToolTip(LabelF7, " Click to open an Excel file. ")
        Else
            bOurExcelFileExists = True
            ToolTip1.SetToolTip(LabelF7, " Click to open Excel file " & sExcelFileName & ". ")
        End If

        ' sExcelFileName and bOurExcelFileExists are already set when these routines run.
        Call psubMyMainMenu()
        psubInitialize()

        ' ListView1 is the only control registered for the font-size change that follows.
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)

        Call psubModColorSetFontSizes()

        ' An exception from maximizing is swallowed so the rest of the load still runs.
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception

        End Try

        Label1.Visible = False
        ' Set only after all of the setup above has finished.
        bIAmLoaded = True

        Me.Cursor = Cursors.Default

        ' Called after everything else, so it works on the finished label list.
        ModForm.qsubMoveCursor(alMoveCursorArray)

    End Sub

    Private Sub FormJournalPaste_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' CStr of the key code gives its numeric value as text, so F1 arrives as "112" and Escape
        ' as "27".
        smKeyDown = CStr(e.KeyCode)
        Select Case smKeyDown

            Case "27" : psubEscape()
            ' Help and Escape work whatever label is visible. The other function keys act only
            ' while their label is visible, so hiding a label also turns off its key.
            Case "112" 'F1

                psubF1()

            Case "113" 'F2
                If LabelF2.Visible = True Then

                Else

                End If

            Case "114" 'F3
                If LabelF3.Visible = True Then
                    btnf3_Click(sender, New EventArgs) 'copy
                End If

            Case "67" 'C
                ' Ctrl+C copies the list, just as F3 does. Pressing C without Control does nothing
                ' here.
                If (System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Control) = System.Windows.Forms.Keys.Control Then
                    If LabelF3.Visible = True Then
                        btnf3_Click(sender, New EventArgs) 'copy
                    End If
                End If

            Case "115" 'F4
                If LabelF4.Visible = True Then btnf4_Click(sender, New EventArgs) 'exit
            Case "116" 'F5
                If LabelF5.Visible = True Then btnf5_Click(sender, New EventArgs) 'setup
            Case "117" 'F6
                If LabelF6.Visible = True Then btnf6_Click(sender, New EventArgs) 'paste
            Case "86" 'V
                ' Ctrl+V pastes, just as F6 does, and it is also gated by LabelF6 being visible.
                If (System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Control) = System.Windows.Forms.Keys.Control Then
                    If LabelF6.Visible = True Then btnf6_Click(sender, New EventArgs) 'paste
                End If
            Case "118" 'F7
                If LabelF7.Visible = True Then btnf7_Click(sender, New EventArgs)
            Case "119" 'F8
                If LabelF8.Visible = True Then btnf8_Click(sender, New EventArgs)  'report
            Case "120" 'F9
                If LabelF9.Visible = True Then btnF9_Click(sender, New EventArgs) 'allocation methods
            Case "122" 'F11
                If LabelF11.Visible = True Then btnf11_Click(sender, New EventArgs)
            Case Else
        End Select
    End Sub

    Private Sub ContextMenu1_Popup(sender As Object, e As EventArgs)
        ' With no source control, or when RTB1 reports that it was clicked, the menu is built as
        ' if for RTB1. This decides whether the text-box items are added.
        Dim slControl As Control = ContextMenu1.SourceControl

        If slControl Is Nothing Then
            slControl = RTB1
        ElseIf qfunWasIClicked(RTB1) Then
            slControl = RTB1
        End If

        ' The new menu is built in cm from scratch on every popup and is then given, together with
        ' the cleared ContextMenu1, to qsubAreMenusIdentical.
        ContextMenu1.MenuItems.Clear()
        'Just use ContextMenu1 for help and menus objects
        Dim cm As New ContextMenu()

        Dim bmIsTextBox As Boolean = ModForm.qfunAmIABox(slControl)

        With cm.MenuItems
            ' The Help item takes the F1 label's caption with "F1" removed, so changing that
            ' caption also renames this item.
            .Add(Trim(LabelF1.Text).Replace("F1", ""), AddressOf btnf1_Click)

            If LabelF6.Visible = True Then
                .Add("-")
                .Add("Paste Excel data", AddressOf btnf6_Click)
            End If

            ' While bmVALREREL53IsActive is off, the report list, print and NET report items
            ' appear, plus the graph item for choices 13, 44 and 49. While it is on, only print
            ' and NET report are offered.
            If bmVALREREL53IsActive = False Then
                .Add("-")
                .Add(mmenuF8)
                .Add(mMenuF2)
                .Add(mMenuNETReport)
                Select Case smUSCchoice
                    Case "13", "44", "49"
                        .Add("-")
                        .Add(mmenuF11)
                    Case Else
                End Select
            Else
                .Add("-")
                .Add(mMenuF2)
                .Add(mMenuNETReport)

                If bmIsTextBox Then
                    .Add("-")
                End If

            End If

            .Add(mMenuF5)

            If bmIsTextBox Then
                ' Any exception from adding the text-box items is swallowed, so the menu still
                ' shows without them.
                Try
                    If bmVALREREL53IsActive = False Then
                        .Add("-")
                    End If
                    QsubBoxMenuAddTo(cm)
                Catch
                End Try
            End If
        End With

        qsubAreMenusIdentical(ContextMenu1, cm)
    End Sub

    Private Sub ContextMenu2_Popup(sender As Object, e As EventArgs)
        ' Works like ContextMenu1_Popup but for RTB2. It has no Help or paste item, and choice
        ' "40" also gets the graph item.
        Dim slControl As Control = ContextMenu2.SourceControl

        If slControl Is Nothing Then
            slControl = RTB2
        ElseIf qfunWasIClicked(RTB2) Then
            slControl = RTB2
        End If

        ContextMenu2.MenuItems.Clear()
        Dim cm As New ContextMenu()

        Dim bmIsTextBox As Boolean = ModForm.qfunAmIABox(slControl)

        With cm.MenuItems
            If bmVALREREL53IsActive = False Then
                .Add(mmenuF8)
                .Add(mMenuF2)
                .Add(mMenuNETReport)
                Select Case smUSCchoice
                    Case "13", "40", "44", "49"
                        .Add("-")
                        .Add(mmenuF11)
                    Case Else
                End Select
            Else
                .Add(mMenuF2)
                .Add(mMenuNETReport)
                .Add("-")
            End If

            .Add(mMenuF5)

            If bmIsTextBox Then
                Try
                    If bmVALREREL53IsActive = False Then
                        .Add("-")
                    End If
                    QsubBoxMenuAddTo(cm)
                Catch
                End Try
            End If
        End With

        qsubAreMenusIdentical(ContextMenu2, cm)
    End Sub

    Private Sub LabelF4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Only a left-button release closes the form; other buttons are ignored.
        If e.Button = MouseButtons.Left Then
            btnf4_Click(sender, New EventArgs) 'exit
        End If

    End Sub
    Private Sub btnf4_Click(sender As Object, e As EventArgs)
        psubEscape()
    End Sub
    Private Sub btnEscape_Click(sender As Object, e As EventArgs)
        psubEscape()
    End Sub
    Private Sub btnf1_Click(sender As Object, e As EventArgs)
        psubF1()
    End Sub

    Private Sub btnf7_Click(sender As Object, e As EventArgs)
        psubF7()
    End Sub
    Private Sub LabelF7_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF7.MouseUp
        If e.Button = MouseButtons.Left Then
            btnf7_Click(sender, New EventArgs)
        End If

    End Sub

    Private Sub btnPrintPrefs_Click(sender As Object, e As EventArgs)
        Call psubPrintPrefs()
    End Sub

    Private Sub LabelF1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Left Then

            psubF1()

        End If

    End Sub

    Private Sub FormVALREREL78_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' If list data was copied, qfunShouldClipboardbeCleared decides the close. A False result
        ' cancels it and keeps the form open.
        If bLVwasCopied = True Then 'was it copied and not pasted elsewhere?
            If qfunShouldClipboardbeCleared(False) = False Then 'wait for user response
                e.Cancel = True
                Me.Refresh()
            End If
        End If
    End Sub

    Private Sub FormJournalPaste_Closed(sender As Object, e As System.EventArgs) Handles Me.Closed
        ' Widths are saved under report number 1 before ListView1 is disposed below.
        imRVWidthReportNumber = 1 '7/13/2023
        Call modLVsubReopenAndSaveReportWidths(1, ListView1)

        bFASBisBalloon = False
        ' Input data is saved before the shared FASB and record lists are replaced with empty
        ' ones, so the save still sees their contents.
        psubSaveInputData()
        alFASBLoanPaydownNumbers = New ArrayList
        alFASBLoanPaydownAmounts = New ArrayList
        alFASBLoanRateChangeNumbers = New ArrayList
        alFASBLoanRateChangeRates = New ArrayList
        alMLVColumnNames = New ArrayList

        almMethods = New ArrayList


        almRecords = New ArrayList
        alFASBErrors = New ArrayList
        ListView1.Dispose()

    End Sub

    Private Sub RTB1_mouseup(sender As Object, e As MouseEventArgs) Handles RTB1.MouseUp
        ' A left click clears the list selection and tries to open a help link at the caret
        ' position using sRTBLinks. Any failure is ignored.
        If e.Button = MouseButtons.Left Then
            ListView1.SelectedItems.Clear()

            Try
                ModForm.qsubRTBOpenHelpLink(RTB1.SelectionStart, RTB1, sRTBLinks)
            Catch
            End Try
        End If
    End Sub

    Private Sub FormVALREREL78_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        ' Widths are based on 800 plus the extra width returned here. For example, with i = 400
        ' PanelScreens becomes 1200 wide, and an RTB1 at Left 20 becomes 1180 wide, so its right
        ' edge lines up at 1200.
        Dim i As Integer = modColorfunHowWideAmI(Me)

        ' Every step is inside one Try with an empty Catch, so an exception partway through leaves
        ' the later sizes unchanged.
        Try
            With PanelScreens
                .Width = 800 + i
            End With

            Dim slControl As Control

            ' Finds the first control named like PanelScreens plus "PB", ignoring case, and gives
            ' it the same width.
            For Each slControl In Me.Controls
                If UCase(slControl.Name) = UCase(PanelScreens.Name) & "PB" Then
                    slControl.Width = PanelScreens.Width
                    Exit For
                End If
            Next

            If qfunWin7() Then
                LabelF4.Left = PanelScreens.Width - (LabelF4.Width + 10)
                LabelF4.BringToFront()
            End If

            RTB1.Width = 800 - RTB1.Left + i
            Panel1.Width = 800 - Panel1.Left + i

            ListView1.Width = Panel1.Width

            ' The panel height is the form height less the panel's top and the caption, menu and
            ' horizontal scroll bar heights.
            Panel1.Height = Me.Height - (Panel1.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + SystemInformation.HorizontalScrollBarHeight)

            ListView1.Height = Panel1.Height - ListView1.Top

            psubListViewAddHorizontalBar(ListView1, LBar2)

            ' After the horizontal bar is added, it is shifted by Panel1's Top and Left.
            With LBar2
                .Top += Panel1.Top
                .Left += Panel1.Left
            End With

        Catch
        End Try

    End Sub

    Private Sub btnf2_Click(sender As Object, e As EventArgs) 'print

        ' Any graph items are moved into a local copy and alGraph is emptied while printing runs.
        ' For example, 3 items are held aside and then restored into a new list. If there were
        ' none, alGraph still ends up as a new empty list.
        Dim salGraph As New ArrayList
        If alGraph.Count > 0 Then
            salGraph.AddRange(alGraph)
            alGraph = New ArrayList 'unlock the graph
        End If

        Call psubPrintListView(True)

        ' Resets the width report number to 1 after printing, the same value the Closed handler
        ' saves under.
        imRVWidthReportNumber = 1 '7/13/2023

        If salGraph.Count > 0 Then
            alGraph = New ArrayList
            alGraph.AddRange(salGraph) 'restore
        Else
            alGraph = New ArrayList
        End If
    End Sub

    Private Sub btnf8_Click(sender As Object, e As EventArgs)
        ' Uses the same pattern as print: alGraph is set aside while the report routine runs and
        ' restored afterwards.
        Dim salGraph As New ArrayList
        If alGraph.Count > 0 Then
            salGraph.AddRange(alGraph)
            alGraph = New ArrayList 'unlock the graph
        End If

        psubF8PrintJournal()
        ' The list takes the keyboard back from the closed reports, so F8 and F3 are heard again.
        ListView1.Focus()

        imRVWidthReportNumber = 1 '7/13/2023

        If salGraph.Count > 0 Then
            alGraph = New ArrayList
            alGraph.AddRange(salGraph)
        Else
            alGraph = New ArrayList
        End If
    End Sub
    Private Sub LabelF9_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF9.MouseUp
        If e.Button = MouseButtons.Left Then
            btnF9_Click(sender, New EventArgs) 'allocation methods
        End If
    End Sub
    Private Sub btnF9_Click(sender As Object, e As EventArgs)
        psubF9LoadSetupEditPMethods()
    End Sub

    Private Sub LabelF2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Left Then btnf2_Click(sender, New EventArgs) 'print
    End Sub
    Private Sub LabelF5_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Left Then btnf5_Click(sender, New EventArgs) 'setup
    End Sub

    Private Sub btnf5_Click(sender As Object, e As EventArgs)
        'Setup
        qfunOpenAForm(Me, "USCLAYOUTS")
        ' After the layouts form returns, arrow-key navigation is applied to the labels again and
        ' the cursor is reset.
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnf6_Click(sender As Object, e As EventArgs)
        psubF6()
    End Sub
    Private Sub LabelF6_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Left Then btnf6_Click(sender, New EventArgs) 'paste
    End Sub
    Private Sub btnf11_Click(sender As Object, e As EventArgs) 'graph
        ' Checks LabelF11's visibility again, so a call from a menu item or key does nothing while
        ' the graph label is hidden.
        If LabelF11.Visible = True Then psubF11()
    End Sub
    Private Sub LabelF11_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF11.MouseUp
        If e.Button = MouseButtons.Left Then btnf11_Click(sender, New EventArgs)
    End Sub
    Private Sub btnf3_Click(sender As Object, e As EventArgs)
        psubCopyListView()

    End Sub

    Private Sub LabelF8_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF8.MouseUp
        If e.Button = MouseButtons.Left Then btnf8_Click(sender, New EventArgs) 'report
    End Sub
    Private Sub LabelF3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Left Then btnf3_Click(sender, New EventArgs) 'copy
    End Sub

    Private Sub psubShowMarketing_click(sender As Object, e As EventArgs)
        ' Shows the marketing screen as a modal dialog owned by this form and disposes it once it
        ' closes.
        Dim frm As New FormMarketingRTB
        frm.ShowDialog(Me)
        frm.Dispose()
    End Sub

End Class
