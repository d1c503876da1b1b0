' Sets up this screen's layout when it loads and routes its keys, label clicks and context menus
' to shared action handlers. Load sizes the panels and function-key labels, fills
' alMoveCursorArray, picks an Excel layout file from smUSCchoice, then calls psubMyMainMenu and
' psubInitialize before maximizing. Each function key in KeyDown and each label MouseUp goes
' through the same btnfN_Click handler, which calls a psub routine, so one path serves key, mouse
' and menu. Closing can be cancelled while a copied list is on the clipboard, and Closed saves
' widths and input data and empties the shared module lists.
Imports RENLAVO.ModDocVALREREL
Imports RENLAVO.ModFASB
Imports RENLAVO.moddata

Partial Public Class FormVALREREL74
    Inherits MasterForm
    ''' <summary>
    ''' Escape and F4 both end here, and Me.Close raises Closing, which may cancel, before Closed.
    ''' </summary>
    Private Sub psubEscape()
        psubclose()
    End Sub

    Private Sub psubclose()
        Me.Close()
    End Sub

    Private Sub psubF1()
        ' The wait cursor covers building the help view from the RTB1 text, and the default cursor
        ' comes back only after qsubMoveCursor runs.
        Cursor = Cursors.WaitCursor
        Call ModForm.qsubQuickHelp(pfunRTB1Text)
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub

    Private Sub FormVALREREL74_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The caption is column 4 of the current company's row in samCompanies.
        Me.Text = samCompanies(imCompanyNumber, 4)
        Call qsubSetFormSizes(Me)
        ' salPage holds the form's top-level controls only for the qsubSetControls call; it is
        ' replaced with an empty list straight after.
        salPage = New ArrayList
        salPage.AddRange(Me.Controls)

        Call ModForm.qsubSetControls(salPage)

        salPage = New ArrayList '...panel (child controls) will be transferred to the data screen

        ' iKeepMyFormHeight keeps the height as it was before Panel1 is sized from iMyFormHeight
        ' below.
        iKeepMyFormHeight = iMyFormHeight '...the real height of thrifty
        With PanelScreens   '...125>>90 ~ 108
            .Top = 0        '...tall menu 50 or 60 >> 0
            .Left = 0
        End With

        psubModColorBlueFade(Me, Me.PanelScreens)

        ' The labels F1, F7, F6, F3, F11, F8 and F9 are laid left to right, each 150 wide with a
        ' 10 gap; with LabelF1.Left at 0 they start at 0, 160, 320, 480, 640, 800 and 960. LabelF4
        ' only gets its width here, because Resize pins it to the right edge.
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

            ' When bmMarketing is True these four controls keep their designer widths.
            If bmMarketing = False Then
                DP1.Width = 300
                LabelClick.Width = 200
                CBFontSize.Width = 60
                CBQuickCalcs.Width += 50
            End If

            ' LabelClick sits 2 pixels left of DP1, so with DP1.Left 300 and width 200 it starts
            ' at 98; the months label, font box and quick-calc box then chain to the right of DP1.
            DP1.Left = RTB1.Left
            LabelClick.Left = DP1.Left - (LabelClick.Width + 2)
            LabelMonthsToCalculate.Width = 160
            LabelMonthsToCalculate.Left = DP1.Left + DP1.Width + 10
            CBFontSize.Left = LabelMonthsToCalculate.Left + LabelMonthsToCalculate.Width + 2
            CBQuickCalcs.Left = CBFontSize.Left + CBFontSize.Width + 10
            ' Label1 is placed from the widened LabelMaturedRecords, and only then is
            ' LabelMaturedRecords moved onto Label1's left edge, so this order decides where both
            ' end up.
            LabelMaturedRecords.Width += 50
            Label1.Left = LabelMaturedRecords.Left + LabelMaturedRecords.Width + 5
            LabelMaturedRecords.Left = Label1.Left
            Label1.Width += 100
            GroupBox2.Left = Label1.Left + Label1.Width + 5
        End If
        alMLVColumnNames = New ArrayList
        With Panel1
            ' Panel1 starts 6 below the date group box and runs to 4 short of iMyFormHeight; a box
            ' at top 20 and height 81 gives Top 107, and a form height of 451 gives Height 340.
            .Top = GroupBoxBeginDate.Top + GroupBoxBeginDate.Height + 6 '...107, 19 on valrerel, 6 @74
            .Height = iMyFormHeight - (Panel1.Top + 4)     '...340
        End With
        ' Without bmAllocate, LabelF9 keeps its designer visibility, and the F9 key follows that.
        If bmAllocate = True Then
            LabelF9.Visible = True
        End If

        ' LabelF5 is never added, so the label setup loop below skips it; choice "40" also hides
        ' it and lifts LabelF1 to LabelF7's row.
        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelF1)
            .Add(LabelF2)
            .Add(LabelF3)
            .Add(LabelF4)
            Select Case smUSCchoice
                Case "40"
                    LabelF5.Visible = False
                    LabelF1.Top = LabelF7.Top
            End Select
            .Add(LabelF6)
            .Add(LabelF7)
            .Add(LabelF8)
            .Add(LabelF9)
            .Add(LabelF11)
        End With

        ' These are hidden whatever the layout above did, so the F11 key and btnf11_Click do
        ' nothing on this screen.
        LabelF11.Visible = False
        CBFontSize.Visible = False
        CBQuickCalcs.Visible = False
        LabelMonthsToCalculate.Visible = False

        Dim x As Integer
        Dim aLabel As Label
        ' Each listed label is set up by modLabelInit with its own trimmed caption.
        For x = 0 To alMoveCursorArray.Count - 1
            aLabel = alMoveCursorArray(x)
            Call modLabelInit(aLabel, 0, True, Trim(aLabel.Text), "", True)
        Next x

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
            .SetToolTip(TboxCopyRow, " Set to the first row number being copied from the spreadsheet. " & smFeed & " When copy/pasting an entire worksheet, value should always be 1 ")
            ' The paired label copies the tooltip already set on its control, so the two always
            ' show the same text; the source must be set first.
            .SetToolTip(LabelCopyRow, ToolTip1.GetToolTip(TboxCopyRow))
            .SetToolTip(CBFontSize, " Click to change the number of months being recognized (including calendar date month). " & smFeed & " Balances will be ""as of"" ending period. " & smFeed & " Use this feature for budgeting/forecasting purposes. ")
            .SetToolTip(LabelMonthsToCalculate, ToolTip1.GetToolTip(CBFontSize))
            .SetToolTip(GroupBoxBeginDate, " Please view the documentation, above right, for what ""Future Begin Date"" buttons do. ")
            .SetToolTip(RB8, ToolTip1.GetToolTip(GroupBoxBeginDate))
            .SetToolTip(RB9, ToolTip1.GetToolTip(GroupBoxBeginDate))

        End With

        ' Only choices 9, 10 and 11 set the drop-down captions; other choices keep whatever values
        ' these fields already hold.
        Select Case smUSCchoice
            Case "9", "10", "11"
                '...for our drop-down controls
                sExpense = "Expense"
                sIncome = "Income"
                sPrincipal = "Principal"
                sPurchase = "1stPayment"
                sMature = "Term"
                sPD = "EI"
        End Select

        ' Choice 9 maps to 1, 10 to 2, 11 to 3, and 13, 40 and 44 to 5; any other choice keeps the
        ' default 1.
        Dim sOption As String = "1"
        Select Case smUSCchoice
            Case "9"
                sOption = "1"
            Case "10"
                sOption = "2"
            Case "11"
                sOption = "3"
            Case "13", "40", "44"
                sOption = "5"
        End Select

        ' Every "#" in the layout path becomes the option digit, so a name like Layout#.xls
        ' becomes Layout2.xls for choice 10.
        sExcelFileName = smVALRERELExcelLayoutFile.Replace("#", sOption)
        ' In web mode F7 is hidden, so its key and label do nothing. Otherwise a missing file
        ' clears sExcelFileName and sets bOurExcelFileExists to False.
        If bmWeb Then
            LabelF7.Visible = False
        Else
            LabelF7.Visible = True
            If IO.File.Exists(sExcelFileName) = False Then
                bOurExcelFileExists = False
                sExcelFileName = ""
                ToolTip1.SetToolTip(LabelF7, " Click to open an Excel file. ")
            Else
                bOurExcelFileExists = True
                ToolTip1.SetToolTip(LabelF7, " Click to open Excel file " & sExcelFileName & ". ")
            End If
        End If

        ' Both run after the Excel file name and its flag are set, so they see the final values.
        Call psubMyMainMenu()
        Call psubInitialize()

        ' ListView1 is the only control registered before font sizes are applied.
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(Me.ListView1)
        Call psubModColorSetFontSizes()

        ' Maximizing raises Resize, which stretches the panels; any exception is ignored and the
        ' form keeps its size.
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
        End Try

        Label1.Visible = False
        ' bIAmLoaded turns True only after every setup step above has run.
        bIAmLoaded = True
        Cursor = Cursors.Default
        ModForm.qsubMoveCursor(alMoveCursorArray)

    End Sub

    Private Sub FormJournalPaste_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown


        ' The cases are numeric key codes: 27 Escape, 112 to 122 F1 to F11, 67 C and 86 V. F10
        ' (121) falls to Case Else.
        smKeyDown = e.KeyCode
        Select Case smKeyDown
            ' Escape and F1 act whatever the labels show; every other key first checks that its
            ' label is Visible, so hiding a label also turns off its key.
            Case "27"
                Call psubEscape()
            Case "112"
                Call psubF1()
            Case "113"
                If LabelF2.Visible = False Then
                    Exit Sub
                End If
                ' Handlers called directly get a new EventArgs; none of the btn handlers here
                ' reads sender or e.
                Dim ee As New EventArgs
                Call btnf2_Click(sender, ee)
                Exit Sub
            Case "114"
                If LabelF3.Visible = False Then
                    Exit Sub
                End If
                Dim ee As New EventArgs
                Call btnf3_Click(sender, ee)
                Exit Sub
            ' A plain C without Ctrl leaves the Select and does nothing; Ctrl+C copies just as F3
            ' does.
            Case "67"
                If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                    If LabelF3.Visible = False Then
                        Exit Sub
                    End If
                    Dim ee As New EventArgs
                    Call btnf3_Click(sender, ee)
                    Exit Sub
                End If
            Case "115"
                If LabelF4.Visible = False Then
                    Exit Sub
                End If
                Dim ee As New EventArgs
                Call btnf4_Click(sender, ee)
                Exit Sub
            Case "116"
                If LabelF5.Visible = False Then
                    Exit Sub
                End If
                Dim ee As New EventArgs
                Call btnf5_Click(sender, ee)
                Exit Sub
            Case "117"
                If LabelF6.Visible = False Then
                    Exit Sub
                End If
                Dim ee As New EventArgs
                Call btnf6_Click(sender, ee)
                Exit Sub
            ' Ctrl+V pastes just as F6 does; a plain V does nothing.
            Case "86"
                If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                    If LabelF6.Visible = False Then
                        Exit Sub
                    End If
                    Dim ee As New EventArgs
                    Call btnf6_Click(sender, ee)
                    Exit Sub
                End If
            Case "118"
                If LabelF7.Visible = False Then
                    Exit Sub
                End If
                Dim ee As New EventArgs
                Call btnf7_Click(sender, ee)
                Exit Sub
            Case "119"
                If LabelF8.Visible = False Then
                    Exit Sub
                End If
                Dim ee As New EventArgs
                Call btnf8_Click(sender, ee)
                Exit Sub
            Case "120"
                If LabelF9.Visible = False Then
                    Exit Sub
                End If
                Dim ee As New EventArgs
                Call btnF9_Click(sender, ee)
                Exit Sub
            Case "122"
                If LabelF11.Visible = False Then
                    Exit Sub
                End If
                Dim ee As New EventArgs
                Call btnf11_Click(sender, ee)
                Exit Sub
            Case Else
                Exit Sub
        End Select
    End Sub


    ''' <summary>
    ''' The source control falls back to RTB1 when none is known, and RTB1 also wins whenever
    ''' qfunWasIClicked reports it.
    ''' </summary>
    Private Sub ContextMenu1_Popup(sender As Object, e As EventArgs)
        Dim oInput As Control = ContextMenu1.SourceControl
        If oInput Is Nothing Then
            oInput = RTB1
        Else
            If qfunWasIClicked(RTB1) Then
                oInput = RTB1
            End If
        End If
        ' The whole menu is rebuilt in mySender on every popup, so its entries follow the current
        ' label visibility and flags.
        ContextMenu1.MenuItems.Clear()
        Dim mySender As New ContextMenu
        Dim bIAmABox As Boolean = ModForm.qfunAmIABox(oInput)
        With mySender.MenuItems
            ' The first entry is the F1 label caption with "F1" removed, so "F1 Help" shows as "
            ' Help".
            .Add(Trim(LabelF1.Text).Replace("F1", ""), AddressOf btnf1_Click)
            If LabelF6.Visible = True Then
                .Add("-")
                .Add("Paste Excel data", AddressOf btnf6_Click)
            End If
            If bmVALREREL53IsActive = False Then
                .Add("-")
                .Add(mmenuF8)    '...schedule
                .Add(mMenuF2)  '...print
                ' Here only choices 13 and 44 get the F11 entry; ContextMenu2 also adds it for 40.
                Select Case smUSCchoice
                    Case "13", "44"
                        .Add("-")
                        .Add(mmenuF11)
                End Select
            Else
                .Add("-")
                .Add(mMenuF2)  '...print
                .Add(mMenuNETReport)
                If bIAmABox Then
                    .Add("-")
                End If
            End If
            .Add(mMenuF5)
            If bIAmABox Then
                ' Any failure while adding the box entries is swallowed, and the menu simply goes
                ' without them.
                Try
                    If bmVALREREL53IsActive = False Then
                        .Add("-")
                    End If
                    QsubBoxMenuAddTo(mySender)
                Catch
                End Try
            End If
        End With
        qsubAreMenusIdentical(ContextMenu1, mySender)
    End Sub

    ''' <summary>
    ''' Unlike ContextMenu1, this menu for RTB2 has no help or paste entries and lists the NET
    ''' report in both branches.
    ''' </summary>
    Private Sub ContextMenu2_Popup(sender As Object, e As EventArgs) Handles ContextMenu2.Popup
        Dim oInput As Control = ContextMenu2.SourceControl
        If oInput Is Nothing Then
            oInput = RTB2
        Else
            If qfunWasIClicked(RTB2) Then
                oInput = RTB2
            End If
        End If
        ' This clears ContextMenu2's items, and the rebuilt menu is then compared against it.
        ContextMenu2.MenuItems.Clear()
        Dim mySender As New ContextMenu
        Dim bIAmABox As Boolean = ModForm.qfunAmIABox(oInput)
        With mySender.MenuItems
            If bmVALREREL53IsActive = False Then
                .Add(mmenuF8)    '...schedule
                .Add(mMenuF2)  '...print
                .Add(mMenuNETReport)
                Select Case smUSCchoice
                    Case "13", "40", "44"
                        .Add("-")
                        .Add(mmenuF11)
                End Select
            Else
                .Add(mMenuF2)  '...print
                .Add(mMenuNETReport)
                .Add("-")
            End If
            .Add(mMenuF5)
            If bIAmABox Then
                Try
                    If bmVALREREL53IsActive = False Then
                        .Add("-")
                    End If
                    QsubBoxMenuAddTo(mySender)
                Catch
                End Try
            End If
        End With
        qsubAreMenusIdentical(ContextMenu2, mySender)
    End Sub


    ''' <summary>
    ''' Only a left-button release acts; the other label MouseUp handlers below follow the same
    ''' rule.
    ''' </summary>
    Private Sub LabelF4_MouseUp(sender As Object, e As MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim ee As New EventArgs
            Call btnf4_Click(sender, ee)
        End If
    End Sub

    Private Sub btnf4_Click(sender As Object, e As EventArgs)
        Call psubEscape()
    End Sub

    Private Sub btnEscape_Click(sender As Object, e As EventArgs)
        Call psubEscape()
    End Sub
    Private Sub btnf1_Click(sender As Object, e As EventArgs)
        Call psubF1()
    End Sub
    Private Sub btnf7_Click(sender As Object, e As EventArgs)
        Call psubF7()
    End Sub

    Private Sub LabelF7_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF7.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim ee As New EventArgs
            Call btnf7_Click(sender, ee)
        End If
    End Sub

    ''' <summary>
    ''' Hands off to psubPrintPrefs and ignores the click arguments.
    ''' </summary>
    Private Sub btnPrintPrefs_Click(sender As Object, e As EventArgs)
        Call psubPrintPrefs()
    End Sub

    Private Sub LabelF1_MouseUp(sender As Object, e As MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Call psubF1()
        End If
    End Sub

    ''' <summary>
    ''' When the list was copied and qfunShouldClipboardbeCleared returns False, closing is
    ''' cancelled, so Escape or F4 can leave the form open.
    ''' </summary>
    Private Sub FormVALREREL74_Closing(sender As Object, e As ComponentModel.CancelEventArgs) Handles Me.Closing
        If bLVwasCopied Then
            If qfunShouldClipboardbeCleared(False) = False Then
                e.Cancel = True
                Me.Refresh()
            End If
        End If
    End Sub

    Private Sub FormJournalPaste_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Widths are saved under report number 1 while ListView1 still exists, since it is
        ' disposed as the last step.
        imRVWidthReportNumber = 1
        Call modLVsubReopenAndSaveReportWidths(1, ListView1)
        bFASBisBalloon = False
        Call psubSaveInputData()


        ' The shared FASB and record lists are replaced with empty ones, so the next screen that
        ' uses them starts empty.
        alFASBLoanPaydownNumbers = New ArrayList : alFASBLoanPaydownAmounts = New ArrayList
        alFASBLoanRateChangeNumbers = New ArrayList : alFASBLoanRateChangeRates = New ArrayList
        alMLVColumnNames = New ArrayList : almMethods = New ArrayList
        almRecords = New ArrayList : alFASBErrors = New ArrayList

        ListView1.Dispose()
    End Sub

    Private Sub RTB1_mouseup(sender As Object, e As MouseEventArgs) Handles RTB1.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' A left click clears the list selection and tries to open a help link at the caret
            ' position using sRTBLinks; errors are ignored.
            ListView1.SelectedItems.Clear()
            Try
                ModForm.qsubRTBOpenHelpLink(RTB1.SelectionStart, RTB1, sRTBLinks)
            Catch
            End Try
        End If
    End Sub

    Private Sub FormVALREREL74_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Dim extraDistance As Integer
        ' extraDistance is how far the form is beyond the 800-wide base layout; it widens
        ' PanelScreens, RTB1 and Panel1.
        extraDistance = modColorfunHowWideAmI(Me)

        Try
            PanelScreens.Width = 800 + extraDistance
            ' The first control named PanelScreens plus "PB", matched case-insensitively, gets the
            ' panel's width.
            For Each aCntrl As Control In Me.Controls
                If UCase(aCntrl.Name) = UCase(PanelScreens.Name) & "PB" Then
                    aCntrl.Width = PanelScreens.Width
                    Exit For
                End If
            Next
            If qfunWin7() Then
                ' LabelF4 is pinned 10 from the panel's right edge; a width of 1000 and a label
                ' width of 150 give Left 840.
                LabelF4.Left = PanelScreens.Width - (LabelF4.Width + 10)
                LabelF4.BringToFront()
            End If
            RTB1.Width = 800 - RTB1.Left + extraDistance

            Panel1.Width = 800 - Panel1.Left + extraDistance
            ListView1.Width = Panel1.Width
            ' Panel1's height is the form height minus its top, the caption, the menu and a scroll
            ' bar.
            Panel1.Height = Me.Height - (Panel1.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + SystemInformation.HorizontalScrollBarHeight)
            ListView1.Height = Panel1.Height - ListView1.Top
            Call psubListViewAddHorizontalBar(ListView1, LBar2)
            ' The bar is then shifted by Panel1's top and left after psubListViewAddHorizontalBar
            ' places it.
            LBar2.Top += Panel1.Top
            LBar2.Left += Panel1.Left
        Catch
        End Try
    End Sub

    Private Sub btnf2_Click(sender As Object, e As EventArgs)
        ' alGraph is set aside and emptied while printing, then refilled in a new list, so
        ' printing runs with an empty alGraph; alGraph must not be Nothing here.
        Dim alCopygraph As New ArrayList
        If alGraph.Count > 0 Then
            alCopygraph.AddRange(alGraph)
            alGraph = New ArrayList
        End If
        Call psubPrintListView(True)
        imRVWidthReportNumber = 1
        If alCopygraph.Count > 0 Then
            alGraph = New ArrayList : alGraph.AddRange(alCopygraph)
        Else
            alGraph = New ArrayList
        End If
    End Sub

    Private Sub btnf8_Click(sender As Object, e As EventArgs)
        ' The graph list is held out of the way for the report run, as in btnf2_Click.
        Dim alCopygraph As New ArrayList
        If alGraph.Count > 0 Then
            alCopygraph.AddRange(alGraph)
            alGraph = New ArrayList
        End If
        Call psubF8PrintJournal()
        ' The list takes the keyboard back from the closed reports, so F8 and F3 are heard again.
        ListView1.Focus()
        imRVWidthReportNumber = 1
        If alCopygraph.Count > 0 Then
            alGraph = New ArrayList : alGraph.AddRange(alCopygraph)
        Else
            alGraph = New ArrayList
        End If
    End Sub

    Private Sub LabelF9_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF9.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim ee As New EventArgs
            Call btnF9_Click(sender, ee)
        End If
    End Sub
    Private Sub btnF9_Click(sender As Object, e As EventArgs)
        Call psubF9LoadSetupEditPMethods()
    End Sub

    Private Sub LabelF2_MouseUp(sender As Object, e As MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim ee As New EventArgs
            Call btnf2_Click(sender, ee)
        End If
    End Sub

    Private Sub LabelF5_MouseUp(sender As Object, e As MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim ee As New EventArgs
            Call btnf5_Click(sender, ee)
        End If
    End Sub
    Private Sub btnf5_Click(sender As Object, e As EventArgs)
        ' Opens the USCLAYOUTS form through qfunOpenAForm, then restores the default cursor.
        Call qfunOpenAForm(Me, "USCLAYOUTS")
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub
    Private Sub btnf6_Click(sender As Object, e As EventArgs)
        Call psubF6()
    End Sub

    Private Sub LabelF6_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF6.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim ee As New EventArgs
            Call btnf6_Click(sender, ee)
        End If
    End Sub

    Private Sub btnf11_Click(sender As Object, e As EventArgs)
        ' This repeats the visibility gate that KeyDown uses, so any caller does nothing while
        ' LabelF11 is hidden, which Load arranges.
        If LabelF11.Visible Then
            Call psubF11()
        End If
    End Sub

    Private Sub LabelF11_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF11.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim ee As New EventArgs
            Call btnf11_Click(sender, ee)
        End If
    End Sub

    ''' <summary>
    ''' F3 and Ctrl+C both reach psubCopyListView through here.
    ''' </summary>
    Private Sub btnf3_Click(sender As Object, e As EventArgs)
        Call psubCopyListView()
    End Sub

    Private Sub LabelF8_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF8.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim ee As New EventArgs
            Call btnf8_Click(sender, ee)
        End If
    End Sub

    Private Sub LabelF3_MouseUp(sender As Object, e As MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim ee As New EventArgs
            Call btnf3_Click(sender, ee)
        End If
    End Sub
    Private Sub psubShowMarketing_click(sender As Object, e As EventArgs)
        ' The modal dialog is disposed once it closes, because a form shown with ShowDialog is not
        ' disposed on close.
        Dim fMktg As New FormMarketingRTB
        fMktg.ShowDialog(Me)
        fMktg.Dispose()
    End Sub
End Class
