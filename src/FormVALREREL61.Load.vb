Partial Public Class FormVALREREL61

    ''' <summary>
    ''' Sets the screen up as its twin FormVALREREL59 does: size and colours, the function labels
    ''' and their tips, the menus, then psubInitialize (journal level, help texts, saved input,
    ''' column names).
    ''' </summary>
    Private Sub FormVALREREL61_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Text = ModCustomer.samCompanies(ModCustomer.imCompanyNumber, 4)
        qsubSetFormSizes(Me)

        ' The list holds the form's controls only for qsubSetControls and is emptied again right
        ' after.
        ModCustomer.salPage = New System.Collections.ArrayList
        ModCustomer.salPage.AddRange(Controls)
        moddata.ModForm.qsubSetControls(ModCustomer.salPage)
        ModCustomer.salPage = New System.Collections.ArrayList

        With PanelScreens
            .Top = 0
            .Left = 0
        End With
        ModColor.psubModColorBlueFade(Me, PanelScreens)
        ModListView.alMLVColumnNames = New System.Collections.ArrayList
        With Panel1
            ' Panel1 sits 2 pixels below the instruction line Label1 and fills the rest of the
            ' form height, less 4.
            .Top = Label1.Top + Label1.Height + 2
            .Height = moddata.iMyFormHeight - (Panel1.Top + 4)
        End With

        alMoveCursorArray = New System.Collections.ArrayList
        With alMoveCursorArray
            .Add(LabelF1)
            .Add(LabelF2)
            .Add(LabelF3)
            .Add(LabelF4)
            .Add(LabelF6)
            .Add(LabelF7)
        End With

        Dim i As Integer
        For i = 0 To alMoveCursorArray.Count - 1
            Dim lbl As Label : lbl = alMoveCursorArray(i)
            modLabelInit(lbl, 0, True, Trim(lbl.Text), "", True)
        Next i

        With ToolTip1
            .SetToolTip(LabelF1, " Opens the larger Help screen with option to print. ")
            .SetToolTip(LabelF2, " Click to preview and print a report. ")
            .SetToolTip(LabelF3, " Click to copy schedule and paste elsewhere, such as to an Excel worksheet. ")
            .SetToolTip(LabelF4, " Click to close this screen. ")
            .SetToolTip(LabelF6, " Click when ready to paste data copied from a worksheet. ")
            .SetToolTip(LabelF7, " Click to open an Excel file. ")
            .SetToolTip(DP1, " Click dropdown to set the month to calculate. ")
        End With

        ' The journal posting level chosen on this screen is kept per company, named as
        ' FormVALREREL141 names its JV choice file.
        sJVFileName = "JVFileChoices61-" & imCompanyNumber & ".txt"
        psubMyMainMenu()
        psubInitialize()

        ModColor.alModColorChangeFontsForTheseForms = New System.Collections.ArrayList
        ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)
        ModColor.psubModColorSetFontSizes()

        ' Failing to maximize is ignored and the form stays at its set size.
        Try
            Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Catch ex As Exception
        End Try

        ' Set last, after every control is initialized.
        bIAmLoaded = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
    End Sub

End Class
