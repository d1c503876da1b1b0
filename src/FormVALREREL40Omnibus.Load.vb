' Builds the designer controls, then on load prepares the screen and its inputs. The load hands
' the form's controls to qsubSetControls through the shared salPage list, colours and lays out the
' panels, and hides the function labels that need a calculation. It then registers the shown
' labels for cursor moves, builds the menu, calls psubInitialize and maximizes the window. Only
' then does it mark the form loaded.
Partial Public Class FormVALREREL40Omnibus

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Sets the screen up as its twin FormVALREREL59 does: size and colours, the function labels
    ''' and their tips, the menus, then the input (psubInitialize reads the presets and names the
    ''' columns).
    ''' </summary>
    Private Sub FormVALREREL40Omnibus_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = ModCustomer.samCompanies(ModCustomer.imCompanyNumber, 4)
        qsubSetFormSizes(Me)

        ' The list holds the form's controls only for qsubSetControls and is emptied again after.
        ModCustomer.salPage = New ArrayList
        ModCustomer.salPage.AddRange(Controls)
        ModForm.qsubSetControls(ModCustomer.salPage)
        ModCustomer.salPage = New ArrayList

        With PanelScreens
            .Top = 0
            .Left = 0
        End With
        ModColor.psubModColorBlueFade(Me, PanelScreens)
        ModListView.alMLVColumnNames = New ArrayList
        With Panel1
            ' Panel1 starts 2 pixels under RTB1 and ends 4 pixels above the form height: with RTB1
            ' at Top 10 and Height 100, and a form height of 600, Panel1 gets Top 112 and Height
            ' 484.
            .Top = RTB1.Top + RTB1.Height + 2
            .Height = moddata.iMyFormHeight - (Panel1.Top + 4)
        End With

        ' psubF6 shows these labels again after a calculation, each following its menu.
        LabelF2.Visible = False
        LabelF3.Visible = False
        LabelF5.Visible = False
        LabelF8.Visible = False
        LabelF11.Visible = False
        LabelF7.Visible = True
        ' The labels listed here, in this order, are what qsubMoveCursor is given at the end of
        ' the load.
        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelF1)
            .Add(LabelF4)
            .Add(LabelF6)
            .Add(LabelF7)
        End With
        For i As Integer = 0 To alMoveCursorArray.Count - 1
            Dim lbl As Label = CType(alMoveCursorArray(i), Label)
            modLabelInit(lbl, 0, True, Trim(lbl.Text), "", True)
        Next

        With ToolTip1
            .SetToolTip(LabelF1, " Opens the larger Help screen with option to print. ")
            .SetToolTip(LabelF4, " Click to close this screen. ")
            .SetToolTip(LabelF6, " Click when ready to paste data copied from a worksheet. ")
            .SetToolTip(LabelF7, " Click to open an Excel file. ")
        End With

        psubMyMainMenu()
        psubInitialize()

        ModColor.alModColorChangeFontsForTheseForms = New ArrayList
        ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)
        ModColor.psubModColorSetFontSizes()

        ' A failure to maximize is ignored, so the load still finishes.
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
        End Try

        Label1.Visible = False
        bIAmLoaded = True
        Me.Cursor = Cursors.Default
        ModForm.qsubMoveCursor(alMoveCursorArray)
    End Sub

End Class
