' Laid out as a partial form: the load handler arranges the function-key labels and panels, sets
' tooltips and picks an Excel layout file from smUSCchoice. The key handler and the label MouseUp
' handlers route keys and left clicks to btnfN_Click methods, which hand off to psub routines.
' Both context menus are rebuilt on each popup. Closing may be cancelled over the clipboard, and
' Closed saves widths and input, then resets the shared lists. State shared across these handlers
' includes alMoveCursorArray, alGraph, smUSCchoice and the visibility of each function-key label,
' which both keys and clicks check.
Imports System.IO
Imports System.ComponentModel

Partial Public Class FormVALREREL49
    Inherits MasterForm

    Private Sub FormVALREREL49_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = samCompanies(imCompanyNumber, 4)
        qsubSetFormSizes(Me)

        ' The form's top-level controls are gathered into salPage for qsubSetControls, then
        ' salPage is replaced with a fresh empty list.
        salPage = New ArrayList
        salPage.AddRange(Me.Controls)
        ModForm.qsubSetControls(salPage)
        salPage = New ArrayList

        ' Records iMyFormHeight as it stands after qsubSetFormSizes has run.
        iKeepMyFormHeight = iMyFormHeight

        With PanelScreens
            .Top = 0 : .Left = 0
        End With

        '------------------------ Form controls and layout based on type, i.e., VALREREL or SC
        psubModColorBlueFade(Me, PanelScreens)

        ' On this path the key labels are chained left to right, 150 wide with 10-pixel gaps; if
        ' LabelF1.Left is 10, F7 lands at 170, F6 at 330, F3 at 490, F11 at 650, F8 at 810 and F9
        ' at 970.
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
            LabelCopyRow.Left = 0 : LabelCopyRow.Width = 120
            With TboxCopyRow
                .Left = LabelCopyRow.Left + LabelCopyRow.Width + 2
            End With
            ' Outside marketing mode the date picker, its label, the font-size box and the
            ' quick-calcs box are widened before the positions below are worked out from those
            ' widths.
            If bmMarketing = False Then
                DP1.Width = 300 : LabelClick.Width = 200 : CBFontSize.Width = 60
                With CBQuickCalcs
                    .Width = CBQuickCalcs.Width + 50
                End With
            End If
            ' LabelClick sits just left of DP1 with a 2-pixel gap; with RTB1.Left at 400 and
            ' LabelClick 200 wide, the label starts at 198 and ends at 398.
            DP1.Left = RTB1.Left : LabelClick.Left = DP1.Left - (LabelClick.Width + 2)

            LabelMonthsToCalculate.Width = 160

            ' Each control after DP1 is placed from the right edge of the one before it, so the
            ' widths set above must already be final.
            LabelMonthsToCalculate.Left = DP1.Left + DP1.Width + 10 : CBFontSize.Left = LabelMonthsToCalculate.Left + LabelMonthsToCalculate.Width + 2

            CBQuickCalcs.Left = CBFontSize.Left + CBFontSize.Width + 10

            With LabelMaturedRecords
                .Width = .Width + 50
            End With
            ' Label1 and GroupBox2 are placed after the widths grow, so their 5-pixel gaps follow
            ' the widened controls.
            Label1.Left = LabelMaturedRecords.Left + LabelMaturedRecords.Width + 5
            With Label1
                .Width = .Width + 100
            End With
            GroupBox2.Left = Label1.Left + Label1.Width + 5
        End If

        alMLVColumnNames = New ArrayList
        With Panel1
            ' Panel1 starts 4 pixels under the begin-date group and fills the rest of the form
            ' height less a 4-pixel margin; a group at top 40 and height 60 gives Top 104, and
            ' with iMyFormHeight 700 the height is 592.
            .Top = GroupBoxBeginDate.Top + GroupBoxBeginDate.Height + 4
            .Height = iMyFormHeight - (Panel1.Top + 4)
        End With
        ' Without allocation the F9 label is hidden and F3 moves up onto F4's row, brought to the
        ' front so it is not covered.
        If bmAllocate = False Then
            LabelF9.Visible = False
            LabelF3.Top = LabelF4.Top
            LabelF3.BringToFront()
        Else
            LabelF9.Visible = True
        End If

        ' This ordered label list drives the modLabelInit loop below and qsubMoveCursor here and
        ' after F5; for choice "40" LabelF5 is left out and hidden and F1 moves to F7's row.
        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelF1) : .Add(LabelF2) : .Add(LabelF3) : .Add(LabelF4)
            Select Case smUSCchoice
                Case "40"
                    LabelF5.Visible = False : LabelF1.Top = LabelF7.Top
                Case Else
                    .Add(LabelF5) : ToolTip1.SetToolTip(LabelF5, " Click to view required column layout and cell values. ")
            End Select
            .Add(LabelF6) : .Add(LabelF7) : .Add(LabelF8) : .Add(LabelF9) : .Add(LabelF11)
        End With
        ' Hiding LabelF11 here also disables the F11 key and its click handler, since both test
        ' its visibility.
        LabelF11.Visible = False : CBFontSize.Visible = False
        CBQuickCalcs.Visible = False : LabelMonthsToCalculate.Visible = False
        Dim i As Integer, Lbl As Label
        ' Every label in the list, hidden ones included, is initialised with its own trimmed text.
        For i = 0 To alMoveCursorArray.Count - 1
            Lbl = alMoveCursorArray.Item(i)
            modLabelInit(Lbl, 0, True, Trim(Lbl.Text), "", True)
        Next i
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
            .SetToolTip(TboxCopyRow, " Set to the first row number being copied from the spreadsheet. " & smFeed & " When doing column copies, set value to 1 ")
            ' The caption label reuses the text box's tooltip, so editing the box's tooltip text
            ' changes both.
            .SetToolTip(LabelCopyRow, ToolTip1.GetToolTip(TboxCopyRow))
            .SetToolTip(CBFontSize, " Click to change the number of months being recognized (including calendar date month). " & smFeed & " Accumulated and balances will be ""as of"" ending period. " & smFeed & " Use this feature for budgeting/forecasting purposes. ")
            .SetToolTip(LabelMonthsToCalculate, ToolTip1.GetToolTip(CBFontSize))
            .SetToolTip(GroupBoxBeginDate, " Please view the documentation, above right, for what ""Future Begin Date"" buttons do. ")
            .SetToolTip(RB8, ToolTip1.GetToolTip(GroupBoxBeginDate))
            .SetToolTip(RB9, ToolTip1.GetToolTip(GroupBoxBeginDate))
        End With

        ' Only choices 9, 10 and 11 set these label strings; any other choice keeps whatever
        ' values they already hold.
        Select Case smUSCchoice
            Case "9", "10", "11"
                sExpense = "Expense" : sIncome = "Income" : sPrincipal = "Principal" : sPurchase = "1stPayment"
                sMature = "Term" : sPD = "EI"
        End Select
        ' Layout numbers map 9 to 1, 10 to 2, 11 to 3 and 13, 40, 44, 49 to 5; any other choice
        ' keeps the default "1".
        Dim sLayoutNumber As String = "1"
        Select Case smUSCchoice
            Case "9" : sLayoutNumber = "1"
            Case "10" : sLayoutNumber = "2"
            Case "11" : sLayoutNumber = "3"
            Case "13", "40", "44", "49" : sLayoutNumber = "5"
        End Select

        ' Every "#" in the configured path is replaced by the layout number, so choice "10" turns
        ' "Layout#.xlsx" into "Layout2.xlsx".
        sExcelFileName = smVALRERELExcelLayoutFile.Replace("#", sLayoutNumber)
        LabelF7.Visible = True

        ' When the file is missing the name is cleared and the flag dropped, so the F7 tooltip
        ' offers a generic open; otherwise it names the file.
        If File.Exists(sExcelFileName) = False Then
            bOurExcelFileExists = False : sExcelFileName = ""
            ToolTip1.SetToolTip(LabelF7, " Click to open an Excel file. ")
        Else : bOurExcelFileExists = True
            ToolTip1.SetToolTip(LabelF7, " Click to open Excel file " & sExcelFileName & ". ")
        End If

        ' These run after the Excel file name, its flag and the label layout are already set.
        psubMyMainMenu()
        psubInitialize()

        ' ListView1 is the only control registered for font-size changes before the sizes are
        ' applied.
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        ' A failure to maximise is swallowed, leaving the form at its set size while loading
        ' carries on.
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
        End Try
        Label1.Visible = False
        ' The loaded flag is raised only at the very end of the load sequence.
        bIAmLoaded = True
        Me.Cursor = Cursors.Default

        ModForm.qsubMoveCursor(alMoveCursorArray)

    End Sub

    ''' <summary>
    ''' Escape and F1 act at once; every other mapped key acts only when its label is visible, so
    ''' hiding a label disables its key too. Ctrl+C mirrors F3 and Ctrl+V mirrors F6, while F2 has
    ''' no action here.
    ''' </summary>
    Private Sub FormJournalPaste_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        smKeyDown = e.KeyCode
        Select Case smKeyDown
            Case CStr(Keys.Escape) : psubEscape()
            Case CStr(Keys.F1) : psubF1()
            Case CStr(Keys.F2)
            Case CStr(Keys.F3)
                If LabelF3.Visible = True Then
                    btnf3_Click(sender, New System.EventArgs)
                End If
            Case CStr(Keys.C) 'F3
                If (ModifierKeys And Keys.Control) = Keys.Control Then
                    If LabelF3.Visible = True Then
                        btnf3_Click(sender, New System.EventArgs)
                    End If
                End If
            Case CStr(Keys.F4)
                If LabelF4.Visible = True Then
                    btnf4_Click(sender, New System.EventArgs)
                End If
            Case CStr(Keys.F5)
                If LabelF5.Visible = True Then
                    btnf5_Click(sender, New System.EventArgs)
                End If
            Case CStr(Keys.F6)
                If LabelF6.Visible = True Then
                    btnf6_Click(sender, New System.EventArgs)
                End If
            Case CStr(Keys.V) 'F6
                If (ModifierKeys And Keys.Control) = Keys.Control Then
                    If LabelF6.Visible = True Then
                        btnf6_Click(sender, New System.EventArgs)
                    End If
                End If
            Case CStr(Keys.F7)
                If LabelF7.Visible = True Then
                    btnf7_Click(sender, New System.EventArgs)
                End If

            Case CStr(Keys.F8) : If LabelF8.Visible = True Then btnf8_Click(sender, New System.EventArgs)

            Case CStr(Keys.F9)
                If LabelF9.Visible = True Then
                    btnF9_Click(sender, New System.EventArgs)
                End If
            Case CStr(Keys.F11)
                If LabelF11.Visible = True Then
                    btnf11_Click(sender, New System.EventArgs)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The menu is rebuilt on each popup: items go into a new menu, which is passed with the
    ''' cleared ContextMenu1 to qsubAreMenusIdentical. With no source control, or when
    ''' qfunWasIClicked reports RTB1, RTB1 is treated as the source.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup

        Dim MySourceControl As Control = ContextMenu1.SourceControl
        If MySourceControl Is Nothing Then
            MySourceControl = RTB1
        ElseIf (qfunWasIClicked(RTB1)) Then
            MySourceControl = RTB1
        End If
        ContextMenu1.MenuItems.Clear()
        Dim cm As New ContextMenu
        Dim bBoxMenu As Boolean = ModForm.qfunAmIABox(MySourceControl)
        With cm.MenuItems
            ' Trim runs before Replace, so a label reading " F1 Help " becomes " Help", with a
            ' leading space.
            .Add(Trim(LabelF1.Text).Replace("F1", ""), New EventHandler(AddressOf btnf1_Click))
            If LabelF6.Visible = True Then
                .Add("-")
                .Add("Paste Excel data", New EventHandler(AddressOf btnf6_Click))
            End If
            ' With VALREREL53 inactive the report items are added, plus the graph item for choices
            ' 13, 44 and 49; choice "40" does not get it in this menu.
            Select Case bmVALREREL53IsActive
                Case False
                    .Add("-")
                    .Add(mmenuF8)
                    .Add(mMenuF2)
                    .Add(mMenuNETReport)
                    Select Case smUSCchoice
                        Case "13", "44", "49"
                            .Add("-")
                            .Add(mmenuF11)
                    End Select
                Case Else
                    .Add("-")
                    .Add(mMenuF2)
                    .Add(mMenuNETReport)
                    If bBoxMenu = True Then
                        .Add("-")
                    End If
            End Select
            ' Box items come last; an error while adding them is swallowed, keeping the items
            ' already added.
            If bBoxMenu = True Then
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

    ''' <summary>
    ''' Built like the first menu but for RTB2, without the help and paste entries; here choice "40"
    ''' also gets the graph item.
    ''' </summary>
    Private Sub ContextMenu2_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextMenu2.Popup
        Dim MySourceControl As Control = ContextMenu2.SourceControl
        If MySourceControl Is Nothing Then
            MySourceControl = RTB2
        ElseIf (qfunWasIClicked(RTB2)) Then
            MySourceControl = RTB2
        End If
        ContextMenu2.MenuItems.Clear()
        Dim cm As New ContextMenu
        Dim bBoxMenu As Boolean = ModForm.qfunAmIABox(MySourceControl)

        With cm.MenuItems
            Select Case bmVALREREL53IsActive
                Case False
                    .Add(mmenuF8)
                    .Add(mMenuF2)
                    .Add(mMenuNETReport)
                    Select Case smUSCchoice
                        Case "13", "40", "44", "49"
                            .Add("-")
                            .Add(mmenuF11)
                    End Select
                Case Else
                    .Add(mMenuF2)
                    .Add(mMenuNETReport)
                    .Add("-")
            End Select
            If bBoxMenu = True Then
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

    ''' <summary>
    ''' Only a left-button release acts, so a right click that opens a context menu does not also
    ''' fire the action.
    ''' </summary>
    Private Sub LabelF4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF4.MouseUp
        If e.Button = MouseButtons.Left Then : btnf4_Click(sender, New System.EventArgs)
        End If
    End Sub

    Private Sub btnf4_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubEscape()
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

    Private Sub LabelF7_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF7.MouseUp
        If e.Button = MouseButtons.Left Then
            btnf7_Click(sender, New System.EventArgs)
        End If
    End Sub

    Private Sub btnPrintPrefs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubPrintPrefs()
    End Sub

    Private Sub LabelF1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp
        If e.Button = MouseButtons.Left Then : psubF1()
        End If
    End Sub

    ''' <summary>
    ''' After the list was copied, closing is cancelled whenever qfunShouldClipboardbeCleared(False)
    ''' returns False, and the form is repainted.
    ''' </summary>
    Private Sub FormVALREREL49_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If bLVwasCopied = True Then
            If qfunShouldClipboardbeCleared(False) = False Then
                e.Cancel = True
                Me.Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Column widths are saved under report number 1 before ListView1 is disposed, because saving
    ''' reads the list; the shared lists are then replaced with empty ones.
    ''' </summary>
    Private Sub FormJournalPaste_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        imRVWidthReportNumber = 1
        modLVsubReopenAndSaveReportWidths(1, ListView1)
        bFASBisBalloon = False

        psubSaveInputData()
        alFASBLoanPaydownNumbers = New ArrayList : alFASBLoanPaydownAmounts = New ArrayList
        alMLVColumnNames = New ArrayList : almMethods = New ArrayList
        almRecords = New ArrayList : alFASBErrors = New ArrayList
        ListView1.Dispose()
    End Sub

    ''' <summary>
    ''' A left click clears the list selection and passes the caret position with sRTBLinks to the
    ''' help-link opener; any error there is swallowed.
    ''' </summary>
    Private Sub RTB1_mouseup(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RTB1.MouseUp
        If e.Button = MouseButtons.Left Then
            ListView1.SelectedItems.Clear()
            Try : ModForm.qsubRTBOpenHelpLink(RTB1.SelectionStart, RTB1, sRTBLinks)
            Catch : End Try
        End If

    End Sub

    ''' <summary>
    ''' Widths grow from an 800-pixel base by modColorfunHowWideAmI; an extra 400 gives PanelScreens
    ''' 1200 and, with RTB1.Left at 20, RTB1 width 1180. Any exception ends the pass silently,
    ''' skipping the remaining steps.
    ''' </summary>
    Private Sub FormVALREREL49_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim ExtraWidth As Integer = modColorfunHowWideAmI(Me)
        Try
            PanelScreens.Width = 800 + ExtraWidth
            Dim Cntrl As Control
            For Each Cntrl In Me.Controls
                ' Finds the first control named like PanelScreens plus "PB", compared
                ' case-insensitively, and matches its width to the panel.
                If UCase(Cntrl.Name) = UCase(PanelScreens.Name) & "PB" Then
                    Cntrl.Width = PanelScreens.Width
                    Exit For
                End If
            Next
            If qfunWin7() = True Then : LabelF4.Left = PanelScreens.Width - (LabelF4.Width + 10) : LabelF4.BringToFront()
            End If
            RTB1.Width = 800 - RTB1.Left + ExtraWidth
            Panel1.Width = 800 - Panel1.Left + ExtraWidth
            With ListView1
                .Width = Panel1.Width
            End With
            ' The panel height is the form height less its top, the caption, menu and horizontal
            ' scrollbar heights, and the list fills it below its own top.
            Panel1.Height = Me.Height - (Panel1.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + SystemInformation.HorizontalScrollBarHeight)
            ListView1.Height = Panel1.Height - ListView1.Top

            psubListViewAddHorizontalBar(ListView1, LBar2)
            ' LBar2 is shifted by Panel1's top and left after psubListViewAddHorizontalBar places
            ' it.
            With LBar2
                .Top += Panel1.Top : .Left += Panel1.Left
            End With
        Catch : End Try
    End Sub

    ''' <summary>
    ''' The graph list is emptied while the list view prints, then refilled into a new list, so
    ''' printing sees no graph entries; the report width number goes back to 1.
    ''' </summary>
    Private Sub btnf2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim alGraphSave As New ArrayList
        If alGraph.Count > 0 Then
            alGraphSave.AddRange(alGraph)
            alGraph = New ArrayList
        End If
        psubPrintListView(True) : imRVWidthReportNumber = 1
        If alGraphSave.Count > 0 Then
            alGraph = New ArrayList : alGraph.AddRange(alGraphSave)
        Else : alGraph = New ArrayList
        End If
    End Sub

    ''' <summary>
    ''' Same set-aside of alGraph around the journal report, with the width number reset to 1
    ''' afterwards.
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

        ' alGraph ends as a new list either way, never the instance that existed before the call.
        If alGraphSave.Count > 0 Then
            alGraph = New ArrayList : alGraph.AddRange(alGraphSave)
        Else : alGraph = New ArrayList
        End If
    End Sub

    Private Sub LabelF9_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF9.MouseUp
        If e.Button = MouseButtons.Left Then
            btnF9_Click(sender, New System.EventArgs)
        End If
    End Sub

    Private Sub btnF9_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF9LoadSetupEditPMethods()
    End Sub

    Private Sub LabelF2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF2.MouseUp
        If e.Button = MouseButtons.Left Then
            btnf2_Click(sender, New System.EventArgs)
        End If
    End Sub

    Private Sub LabelF5_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF5.MouseUp
        If e.Button = MouseButtons.Left Then : btnf5_Click(sender, New System.EventArgs)
        End If
    End Sub

    ''' <summary>
    ''' After the layouts form opens, the label cursor handling is reapplied and the cursor set back
    ''' to default.
    ''' </summary>
    Private Sub btnf5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        qfunOpenAForm(Me, "USCLAYOUTS") : ModForm.qsubMoveCursor(alMoveCursorArray) : Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' After pasting, the quick-calcs box shows its first item; when the box has no items the index
    ''' error is swallowed.
    ''' </summary>
    Private Sub btnf6_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        psubF6()
        Try
            CBQuickCalcs.Text = CBQuickCalcs.Items(0)
        Catch : End Try

    End Sub

    Private Sub LabelF6_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF6.MouseUp
        If e.Button = MouseButtons.Left Then : btnf6_Click(sender, New System.EventArgs)
        End If
    End Sub

    Private Sub btnf11_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' This visibility check covers every caller, including the key handler, which has already
        ' checked it.
        If LabelF11.Visible = True Then
            psubF11()
        End If

    End Sub

    Private Sub LabelF11_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF11.MouseUp
        If e.Button = MouseButtons.Left Then : btnf11_Click(sender, New System.EventArgs)
        End If
    End Sub

    Private Sub btnf3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        psubCopyListView()

    End Sub

    Private Sub LabelF8_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF8.MouseUp
        If e.Button = MouseButtons.Left Then : btnf8_Click(sender, New System.EventArgs)
        End If
    End Sub

    Private Sub LabelF3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF3.MouseUp
        If e.Button = MouseButtons.Left Then : btnf3_Click(sender, New System.EventArgs)
        End If
    End Sub

    ''' <summary>
    ''' The marketing screen is shown modally with this form as owner and is disposed once it
    ''' closes.
    ''' </summary>
    Private Sub psubShowMarketing_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim obj As New FormMarketingRTB
        obj.ShowDialog(Me)
        obj.Dispose()
    End Sub

End Class
