' Sets up a bond import screen when it first loads. Load sizes and colours the form and hands
' every control to the shared control setup. It lays out and registers the function-key labels,
' sets their tool tips, and builds the menu and input through psubMyMainMenu and psubInitialize.
' It then maximizes the window and finally marks the form as loaded and moves the cursor. The
' cursor array built here is the same one the Members handlers pass back to qsubMoveCursor after
' each action.
Partial Public Class FormVALRERELCompareDirectories

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Sets the screen up as its twin FormVALREREL72Bonds does: size and colours, the function
    ''' labels and their tips, then the menus and the input (psubInitialize fills both help boxes,
    ''' reads the presets and names the columns).
    ''' </summary>
    Private Sub FormVALRERELCompareDirectories_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The caption comes from column 4 of the current company's row in samCompanies.
        Text = samCompanies(imCompanyNumber, 4)

        qsubSetFormSizes(Me)

        ' Every control on the form goes through qsubSetControls. salPage is then replaced with an
        ' empty list, so the report pages built later do not start with these controls in them.
        salPage = New ArrayList
        salPage.AddRange(Controls)
        ModForm.qsubSetControls(salPage)
        salPage = New ArrayList

        ' This screen's menu is the MainMenu, so the function-key panel stays at the top.
        With PanelScreens
            .Top = 0
            .Left = 0
        End With
        psubModColorBlueFade(Me, PanelScreens)

        ' On Windows 7 the visible labels are laid out left to right, each 150 px wide with a 10
        ' px gap. The order is F1, F7, F6, F3, F11, F5, F8, F9, so F1 sits at 10, F7 at 170, F6 at
        ' 330 and F3 at 490. LabelF4 only gets its width here.
        If qfunWin7() Then
            LabelF1.Left = 10
            LabelF1.Width = 150
            LabelF7.Width = LabelF1.Width
            LabelF7.Left = LabelF1.Left + LabelF1.Width + 10
            LabelF6.Width = LabelF1.Width
            LabelF6.Left = LabelF7.Left + LabelF7.Width + 10
            LabelF3.Width = LabelF1.Width
            LabelF3.Left = LabelF6.Left + LabelF6.Width + 10
            LabelF11.Width = LabelF1.Width
            LabelF11.Left = LabelF3.Left + LabelF3.Width + 10
            LabelF5.Width = LabelF1.Width
            LabelF5.Left = LabelF11.Left + LabelF11.Width + 10
            LabelF8.Width = LabelF5.Width
            LabelF8.Left = LabelF5.Left + LabelF5.Width + 10
            LabelF9.Width = LabelF1.Width
            LabelF9.Left = LabelF8.Left + LabelF8.Width + 10
            LabelF4.Width = 150

            LabelCopyRow.Left = 0
            LabelCopyRow.Width = 120
            ' The copy-row box starts 2 px right of its 120 px label.
            TboxCopyRow.Left = LabelCopyRow.Left + LabelCopyRow.Width + 2

            If Not bmMarketing Then
                DP1.Width = 300
                LabelClick.Width = 200
                CBFontSize.Width = 60
            End If
            DP1.Left = RTB1.Left
            ' LabelClick is right-aligned to DP1 with a 2 px gap, so it moves whenever DP1's width
            ' changes above.
            LabelClick.Left = DP1.Left - (LabelClick.Width + 2)
        End If

        alMLVColumnNames = New ArrayList

        ' Panel1 fills the space from below Label1 to the form bottom, leaving a 4 px margin.
        With Panel1
            .Top = Label1.Top + Label1.Height + 6
            .Height = iMyFormHeight - (Panel1.Top + 4)
        End With

        If bmAllocate Then
            LabelF9.Visible = True
        End If

        alMoveCursorArray = New ArrayList

        ' The order of this list is the order qsubMoveCursor walks the labels. LabelF5 stays in
        ' the list but is hidden and moved onto the F1 row.
        With alMoveCursorArray
            .Add(LabelF1)
            .Add(LabelF2)
            .Add(LabelF3)
            .Add(LabelF4)
            LabelF5.Visible = False
            LabelF5.Top = LabelF1.Top
            .Add(LabelF5)
            .Add(LabelF6)
            .Add(LabelF7)
            .Add(LabelF8)
            .Add(LabelF9)
            .Add(LabelF11)
        End With
        LabelF11.Visible = False : CBFontSize.Visible = False

        ' Each registered label is initialised with its own trimmed caption.
        For iCounter As Integer = 0 To alMoveCursorArray.Count - 1
            With CType(alMoveCursorArray(iCounter), Label)
                ModLabel.modLabelInit(CType(alMoveCursorArray(iCounter), Label), 0, True, Trim(.Text), "", True)
            End With
        Next

        With ToolTip1
            .SetToolTip(LabelF1, " Opens the larger Help screen with option to print. ") ' F1
            .SetToolTip(LabelF2, " Click to preview and print the schedule. ") ' F2
            .SetToolTip(LabelF3, " Click to copy the schedule for pasting elsewhere, such as Excel or another spreadsheet. " & smFeed & " Do NOT paste this schedule to your bond spreadsheet ") ' F3
            .SetToolTip(LabelF4, " Click to close this screen. ") ' F4
            .SetToolTip(LabelF5, " Click to automatically populate Excel with the list, then open Excel. ") ' F5
            .SetToolTip(LabelF6, " Click when ready to paste data. ") ' F6
            .SetToolTip(LabelF7, " Click to browse for and open a file. ") ' F7
            .SetToolTip(LabelF8, " Click to select from a list of available reports. ") ' F8
            .SetToolTip(LabelF9, " Click to edit Allocation Methods and cost/revenue centers. ") ' F9
            .SetToolTip(TBoxOverride, " See documentation at the right side of screen. ") ' override rate
            .SetToolTip(DP1, " Click dropdown to set Processing Month. ")
            .SetToolTip(TboxCopyRow, " Set to the first row number being copied from the spreadsheet. " & smFeed & " When copy/pasting an entire worksheet, value should always be 1 ")
            ' The label and its box show the same tip, so hovering either explains the copy row.
            .SetToolTip(LabelCopyRow, ToolTip1.GetToolTip(TboxCopyRow))
            .SetToolTip(CBFontSize, " Click to change the number of months being recognized (including calendar date month). " & smFeed & " Balances will be ""as of"" ending period. " & smFeed & " Use this feature for budgeting/forecasting purposes. ")
        End With

        ' Web mode hides F7.
        LabelF7.Visible = Not bmWeb

        ' The menu is built before psubInitialize, which reads the presets and names the columns.
        psubMyMainMenu() : psubInitialize()

        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        ModColor.psubModColorSetFontSizes()

        ' Maximizing is wrapped in a Try, so a failure here still lets the rest of Load run.
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
        End Try

        Label1.Visible = False

        ' bIAmLoaded is set only after every control is ready, so code that checks it runs only on
        ' a fully built screen.
        bIAmLoaded = True
        Cursor = Cursors.Default
        ModForm.qsubMoveCursor(alMoveCursorArray)

    End Sub

End Class
