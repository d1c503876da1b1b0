' Prepares the calculator screen once, when the form loads, and leaves behind state that the rest
' of the form relies on. The function-label list alMoveCursorArray built here is handed back to
' qsubMoveCursor after help is shown and after every schedule refresh. The designer captions saved
' for the two term labels are kept for psubSetLabelTerm. The flag bIAmLoaded is raised only as the
' last setup step, so the input-change handler and the schedule heading code can tell setup from
' the user's own edits.
Partial Public Class FormVALREREL58

    ''' <summary>
    ''' Sets the screen up as the loan calculator FormVALREREL01 does: size and colours, the
    ''' function labels and their tips, the menus, then the input (psubInitialize reads the saved
    ''' input or sets the defaults) and last the term labels and help text (psubSetLabelTerm).
    ''' </summary>
    Private Sub FormVALREREL58_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The window title comes from the company table: the row for the current company number,
        ' column 4.
        Text = samCompanies(imCompanyNumber, 4)
        qsubSetFormSizes(Me)

        ' The list holds the form's controls only for qsubSetControls and is emptied again after.
        salPage = New ArrayList
        salPage.AddRange(Me.Controls)
        qsubSetControls(salPage)
        salPage = New ArrayList

        ' The screens panel is pinned to the form's top-left corner before the colour fade is
        ' painted on it.
        PanelScreens.Top = 0
        PanelScreens.Left = 0
        ModColor.psubModColorBlueFade(Me, Me.PanelScreens)

        ' Function labels keep this screen's order F1, F8, F9, F3, F2.
        If qfunWin7() Then
            ' On the qfunWin7 path each label gets a fixed width of 120 and they are chained left
            ' to right with a 15-pixel gap. F1 keeps its designer Left, F8 sits at F1.Left+135, F9
            ' at +270, F3 at +405 and F2 at +540. LabelF4 takes the width but keeps its designer
            ' position.
            LabelF1.Width = 120
            LabelF8.Width = LabelF1.Width
            LabelF8.Left = LabelF1.Left + LabelF1.Width + 15
            LabelF9.Width = LabelF1.Width
            LabelF9.Left = LabelF8.Left + LabelF8.Width + 15
            LabelF3.Width = LabelF1.Width
            LabelF3.Left = LabelF9.Left + LabelF9.Width + 15
            LabelF2.Width = LabelF1.Width
            LabelF2.Left = LabelF3.Left + LabelF3.Width + 15
            LabelF4.Width = LabelF1.Width
        End If

        alMLVColumnNames = New ArrayList

        ' Panel1 starts 2 pixels below the frequency group box and runs to 4 pixels short of
        ' moddata.iMyFormHeight. For example, a group box at Top 100 with Height 60 gives Top 162,
        ' and a form height of 700 then gives Height 534.
        Panel1.Top = GroupBox1.Top + GroupBox1.Height + 2
        Panel1.Height = moddata.iMyFormHeight - (Panel1.Top + 4)

        ' This list is kept in a field so that psubF1 and psubFillListView can pass the same
        ' labels to qsubMoveCursor again.
        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelF1)
            .Add(LabelF2)
            .Add(LabelF3)
            .Add(LabelF5)
            .Add(LabelF4)
            .Add(LabelF6)
            .Add(LabelF8)
            .Add(LabelF9)
            Dim il As Integer
            For il = 0 To alMoveCursorArray.Count - 1
                Dim lbl As Label = alMoveCursorArray(il)
                ' Each label is initialised with its own trimmed caption, so renaming a label in
                ' the designer carries through.
                modLabelInit(lbl, 0, True, Trim(lbl.Text), "", True)
            Next
        End With
        ' LabelF6 starts hidden; psubFillListView shows it only when the schedule produced enough
        ' graph lines.
        LabelF6.Visible = False

        With ToolTip1
            .SetToolTip(LabelF1, " Opens the larger Help screen with option to print. ")

            .SetToolTip(TboxPrincipal, " The dollar amount to be amortized. ")
            ' Each caption label copies its text box's tip, so the box's tip must be set first, as
            ' this order does.
            .SetToolTip(LabelPrincipal, ToolTip1.GetToolTip(TboxPrincipal))
            .SetToolTip(TboxRate, " The rate at which the principal amount is to be amortized. ")
            .SetToolTip(LabelRate, ToolTip1.GetToolTip(TboxRate))
            .SetToolTip(TboxPayment, " The regularly scheduled payment amount. ")
            .SetToolTip(LabelPayment, ToolTip1.GetToolTip(TboxPayment))
            ' The term tip is kept in a field as well as set on both the text box and its label.
            sLabelTermToolTipText = " The life of the loan, in months, regardless of payment frequency. " & smFeed & " See documentation in right panel for more about this. "
            .SetToolTip(TboxTerm, sLabelTermToolTipText)
            .SetToolTip(LabelTerm, sLabelTermToolTipText)

            .SetToolTip(TboxIncome, " Deferred origination fee income to be recognized over the term. ")
            .SetToolTip(LabelIncome, ToolTip1.GetToolTip(TboxIncome))
            .SetToolTip(TboxExpense, " Deferred origination costs to be recognized over the term. ")
            .SetToolTip(LabelExpense, ToolTip1.GetToolTip(TboxExpense))

            ' One shared tip serves all four Calculated-column boxes.
            Dim sText As String = " Click to calculate using the other 3 values. " & smFeed & " Copy result to the Input column to use. "
            .SetToolTip(TboxPrincipalC, sText)
            .SetToolTip(TboxRateC, sText)
            .SetToolTip(TboxPaymentC, sText)
            .SetToolTip(TboxTermC, sText)
            .SetToolTip(TboxEIRC, " Input all values along with fee income " & smFeed & " and/or expense to have this calculated. ")
            ' Each calculate button reuses the tip of its box, which was set just above.
            .SetToolTip(BtnPrincipal, ToolTip1.GetToolTip(TboxPrincipalC))
            .SetToolTip(BtnRate, ToolTip1.GetToolTip(TboxRateC))
            .SetToolTip(BtnPayment, ToolTip1.GetToolTip(TboxPaymentC))
            .SetToolTip(BtnTerm, ToolTip1.GetToolTip(TboxTermC))
            .SetToolTip(BtnDisplay, " Click to calculate effective rate and update the schedule. ")

            .SetToolTip(GroupBox1, " Select a payment frequency by clicking a button. ")
            .SetToolTip(LabelF2, " Click to preview and print the schedule. ")
            .SetToolTip(LabelF3, " Click to copy the schedule for pasting elsewhere, such as Excel. ")
            .SetToolTip(LabelF4, " Click to close this screen. ")
            .SetToolTip(LabelF5, " Save input data for next time. ")
            .SetToolTip(LabelF6, " View data on a graph. ")
            .SetToolTip(LabelF8, " Click to open an Excel file. ")
            .SetToolTip(LabelF9, " Click when ready to paste data copied from a worksheet. ")
            .SetToolTip(CBJumpTo, " If checked, the display will ""jump to"" and display the row for the current month. ")
            .SetToolTip(TBoxOverride, " See documentation at the right side of screen. ")
            .SetToolTip(LabelRepriceBy, " An amount by which to increase or, if negative, decrease the interest rate. ")
            .SetToolTip(TBoxRepriceBy, " An amount by which to increase or, if negative, decrease the interest rate. ")
            .SetToolTip(TBoxTermBalloon, " See documentation at the right side of screen. ")
            .SetToolTip(LabelTermBalloon, ToolTip1.GetToolTip(TBoxTermBalloon))
        End With

        ' psubSetLabelTerm puts these designer texts back when the frequency is not bi-weekly.
        sLabelTermText = LabelTerm.Text
        sBalloonLabelTermText = LabelTermBalloon.Text

        psubMyMainMenu()
        psubInitialize() 'column names, saved input or defaults

        ' ListView1 is the only control placed in the list given to psubModColorSetFontSizes.
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        ModColor.psubModColorSetFontSizes()

        ' The empty Catch lets loading carry on if maximizing throws.
        Try
            WindowState = FormWindowState.Maximized
        Catch er As Exception
        End Try

        ' In the short file Principal is locked and focus starts on Rate; the demo note in the
        ' help text describes this same restriction.
        If bShortFile Then
            TboxPrincipal.ReadOnly = True
            TboxRate.Focus()
        End If

        ' Term labels and tips for the loaded frequency, and the help text.
        psubSetLabelTerm()

        ' Raised only after psubInitialize and psubSetLabelTerm. Until then
        ' TboxPrincipal_TextChanged ignores text changes, so loaded values do not show the save
        ' label, and psubSetLV1ColumnNames still recomputes column widths.
        bIAmLoaded = True
        Cursor = Cursors.Default
        ' The cursor is placed by qsubMoveCursor using the function labels collected above.
        qsubMoveCursor(alMoveCursorArray)
    End Sub

End Class
