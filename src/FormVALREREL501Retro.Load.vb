' Prepares screen 501 when the form loads: it sizes the form, lays out the function labels, sets
' their tooltips and column captions, then builds the menu and first input through psubMyMainMenu
' and psubInitialize before maximizing. The F-labels gathered in alMoveCursorArray are the list
' the class's handlers pass back to qsubMoveCursor after each action. bIAmLoaded turns True only
' as the last setup step.
Partial Public Class FormVALREREL501Retro

    ''' <summary>
    ''' Sets the screen up as its sibling FormVALREREL502Retro does: size and colours, the function
    ''' labels and their tips, the column captions, then the menus and the input (psubInitialize
    ''' fills both help boxes, reads the presets and names the columns).
    ''' </summary>
    Private Sub FormVALREREL501Retro_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Caps the error list built by pfunCreatePaydownList, which stops reading rows once the
        ' list holds more than this many entries, so the 201st error ends an import.
        imMaxFASBimporterrors = 200

        ' The form caption is column 4 of the current company's row in samCompanies.
        Me.Text = samCompanies(imCompanyNumber, 4)

        qsubSetFormSizes(Me)
        salPage = New ArrayList
        ' salPage is borrowed only to hand the form's controls to qsubSetControls and is replaced
        ' with an empty list at once, because the copy and print routines use it as their page
        ' buffer.
        salPage.AddRange(Me.Controls)
        ModForm.qsubSetControls(salPage)
        salPage = New ArrayList

        ' The labels are laid out left to right, each placed at the previous left plus width plus
        ' a gap.
        If qfunWin7() Then
            ' These sizes apply only when qfunWin7 returns True; otherwise the designer layout
            ' stays. With F1 at 10 and 150 wide, F7 lands at 170, F3 (90 wide) at 330 and F8 at
            ' 430.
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
            ' The copy-row box sits 2 pixels right of its 120-wide label.
            TboxCopyRow.Left = LabelCopyRow.Left + LabelCopyRow.Width + 2

            LabelClick.Width = 220
            DP1.Width = 300
            DP1.Left = RTB1.Left
            ' LabelClick is right-aligned against DP1, ending 4 pixels before DP1's left edge,
            ' which is lined up with RTB1.
            LabelClick.Left = DP1.Left - (LabelClick.Width + 4)

            Label8.Width = 250
            Label8.Left = DP1.Left + DP1.Width + 10
            CBFontSize.Width = 60
            CBFontSize.Left = Label8.Left + Label8.Width + 2

        End If

        alMLVColumnNames = New ArrayList
        With Panel1
            .Top = Label1.Top + Label1.Height + 2
            ' Panel1 starts 2 pixels under Label1 and stops 4 pixels short of iMyFormHeight.
            .Height = iMyFormHeight - (Panel1.Top + 4)
        End With

        ' Without allocation the F9 label is hidden and F3 moves up to F4's row, brought to the
        ' front so it is not covered.
        If bmAllocate = False Then LabelF9.Visible = False : LabelF3.Top = LabelF4.Top : LabelF3.BringToFront() Else LabelF9.Visible = True

        ' The same list is passed to qsubMoveCursor at the end of Load and after each action.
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

        ' The months box stays hidden until psubF6 shows it after an import.
        CBFontSize.Visible = False
        For i As Integer = 0 To alMoveCursorArray.Count - 1
            Dim l As Label = CType(alMoveCursorArray.Item(i), Label)
            ' Each F-label is set up with its own trimmed caption.
            modLabelInit(l, 0, True, Trim(l.Text), "", True)
        Next

        With ToolTip1
            .SetToolTip(LabelF1, " Opens the larger Help screen with option to print. ")
            .SetToolTip(LabelF2, " Click to preview and print the schedule. ")
            .SetToolTip(LabelF3, " Click to copy the schedule for pasting elsewhere, such as Excel. ")
            .SetToolTip(LabelF4, " Click to close this screen. ")
            .SetToolTip(LabelF5, " Click to generate .xlsx file and open for viewing in Excel. " & smFeed & " Do ""File, save as"" to retain file data. ")
            .SetToolTip(LabelF6, " Click to import a master file. ")
            .SetToolTip(LabelF7, " Click to import a file. ")
            .SetToolTip(LabelF11, " Click to generate .pdf file and open for viewing in Adobe. " & smFeed & " Do ""File, save as"" to retain file data. ")
            .SetToolTip(LabelF8, " Click to select from a list of available reports. ")
            .SetToolTip(LabelF9, " Click to edit Allocation Methods and cost/revenue centers. ")
            .SetToolTip(TBoxOverride, " See documentation at the right side of screen. ")
            .SetToolTip(DP1, " Click dropdown to change a calculation ""as of"" month for records in this file only. ")
            .SetToolTip(TboxCopyRow, " Set to the first row number being copied from the spreadsheet. " & smFeed & " When doing column copies, set value to 1 ")
            .SetToolTip(LabelCopyRow, .GetToolTip(TboxCopyRow))
            .SetToolTip(CBFontSize, " Click to change the number of months being recognized (including calendar date month). " & smFeed & " Accumulated and balances will be ""as of"" ending period. " & smFeed & " Bear in mind calculation results are for this file only. ")
        End With

        ' The column captions psubSetLV1ColumnNames writes.
        Select Case smUSCchoice
            ' Only choices 9, 10 and 11 replace the captions; other choices keep whatever those
            ' variables already hold.
            Case "9", "10", "11"
                sExpense = "Expense"
                sIncome = "Income"
                sPrincipal = "Principal"
                sPurchase = "1stPayment"
                sMature = "Term"
                sPD = "EI"
        End Select

        LabelF7.Visible = True

        psubMyMainMenu()
        ' psubInitialize comes after the captions are set, since it names the columns from them.
        psubInitialize()

        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        ' Font sizing is applied to ListView1 only.
        psubModColorSetFontSizes()

        LabelExcel.Visible = False

        ListView1.BackColor = Color.White

        ' A failure to maximize is ignored so the rest of the setup still runs.
        Try
            WindowState = FormWindowState.Maximized
        Catch ex As Exception
        End Try

        Label1.Visible = False
        Label8.Visible = False

        ' psubF6 clears this flag briefly while it resets the months box after a paste.
        bIAmLoaded = True
        Cursor = Cursors.Default
        ModForm.qsubMoveCursor(alMoveCursorArray)
    End Sub

End Class
