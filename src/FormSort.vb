''' <summary>
''' Lets the user pick one column to sort records by, and in which direction, then closes and leaves
''' the choice in the shared smDescription. FormSort_Load fills lboxData with column headings,
''' chosen by smAppType and the first company code, and clears smDescription. Moving the selection
''' through lboxData makes psubsetbuttons show two buttons with sample ascending and descending
''' values. Enter, the buttons, a double-click or the context menu all end in psubClose. psubClose
''' turns the selected row into a sort code, adds "-" when bReverse is set, stores it, and closes
''' through psubEscape. The list order in FormSort_Load, the case numbers in psubClose and the case
''' numbers in psubsetbuttons are tied together only by row index, so they must change together.
''' </summary>
Public Class FormSort
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by btnrev_Click or by a "No" answer in lboxData_DoubleClick before psubClose runs. It is
    ''' never set back to False, but every path that sets it closes the form straight after.
    ''' </summary>
    Private bReverse As Boolean = False
    ''' <summary>
    ''' Field index used for row 8 in the "P" list when the company code is not the special one.
    ''' FormSort_Load changes it to 10 for one company code, which also switches row 8's sort code
    ''' from "0309" to "0310".
    ''' </summary>
    Private iGLtoSort As Integer = 9
    ''' <summary>
    ''' Holds LabelF1 and LabelEsc only so FormSort_Load can run modLabelInit on each in one loop.
    ''' </summary>
    Private alMoveCursorArray As ArrayList

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Shows the wait cursor while ModForm opens help topic "C04", then returns focus to lboxData
    ''' so Up/Down and Enter keep working.
    ''' </summary>
    Private Sub psubf1()
        Me.Cursor = Cursors.WaitCursor
        ModForm.qsubQuickHelp("C04")
        Me.Cursor = Cursors.Default
        lboxData.Focus()

    End Sub
    ''' <summary>
    ''' Maps the selected row to a sort code and then always closes. Row 0 ("None") and no selection
    ''' (-1) skip the mapping, so smDescription keeps the Nothing set in FormSort_Load. Example: for
    ''' a non-special company, row 8 with iGLtoSort = 9 gives "0309", and after btnrev it becomes
    ''' "0309-".
    ''' </summary>
    Private Sub psubClose()

        Dim iIndex As Integer
        Dim youtallofit As String = Nothing

        iIndex = lboxData.SelectedIndex

        ' Row 0 is the "None. Cancel Sort screen" entry added first in FormSort_Load.
        If iIndex > 0 Then
            Select Case smAppType
                Case "P"
                    ' The case numbers below must match the order of the nine items added for this
                    ' company code in FormSort_Load.
                    If UCase(ModCustomer.samCompanies(0, 1)) = "SLQ" Then
                        Select Case iIndex
                            Case 1
                                youtallofit = "00"
                            Case 2
                                youtallofit = "30"
                            Case 3
                                youtallofit = "0201"
                            Case 4
                                youtallofit = "02"
                            Case 5
                                youtallofit = "04"
                            Case 6
                                youtallofit = "0221"
                            Case 7
                                youtallofit = "99"
                            Case 8
                                youtallofit = "0205"
                            Case Else
                                youtallofit = "30"
                        End Select
                    Else 'Not SLQ
                        Select Case iIndex
                            Case 1
                                youtallofit = "00"
                            Case 2
                                youtallofit = "30"
                            Case 3
                                youtallofit = "0301"
                            Case 4
                                youtallofit = "0302"
                            Case 5
                                youtallofit = "03"
                            Case 6
                                youtallofit = "0304"
                            Case 7
                                youtallofit = "0326"
                            Case 8
                                ' Follows the field that FormSort_Load put at row 8, which depends
                                ' on iGLtoSort.
                                If iGLtoSort = 9 Then
                                    youtallofit = "0309"
                                Else
                                    youtallofit = "0310"
                                End If
                            Case 9
                                youtallofit = "0312"
                        End Select
                    End If
                Case Else
                    ' For other application types, both the list and the code mapping come from
                    ' the common module, which keeps them aligned.
                    youtallofit = ModCommonpfunFormSortFields(iIndex)
            End Select

            ' A trailing "-" marks descending order in the stored code.
            If bReverse Then
                youtallofit = youtallofit & "-"
            End If

            smDescription = youtallofit
        End If

        psubEscape()

    End Sub
    ''' <summary>
    ''' Ends the form for both cancel and sort. It runs ModForm's shared close handler with empty
    ''' event args, then sets DialogResult, which closes a modally shown form. Both paths return OK,
    ''' so smDescription is the only visible sign of whether a sort was chosen.
    ''' </summary>
    Private Sub psubEscape()
        Dim e As System.EventArgs = New System.EventArgs()

        ModForm.New22October2014_Closed(Me, e)
        Me.DialogResult = DialogResult.OK

    End Sub
    ''' <summary>
    ''' Rebuilds the two sort buttons for row iNo. Zero or less, meaning the "None" row or no
    ''' selection, hides both buttons. Any other value shows both, each with a heading plus three
    ''' sample values in ascending or descending order. The samples follow the same row-to-column
    ''' mapping as psubClose. A row with no matching case gets the heading with no samples.
    ''' </summary>
    Private Sub psubsetbuttons(ByVal iNo As Integer)

        Dim btnOrderA As String = Nothing
        Dim btnOrderD As String = Nothing
        If iNo <= 0 Then
            btnSelect.Text = ""
            btnSelect.Visible = False
            btnrev.Text = ""
            btnrev.Visible = False
        Else
            btnSelect.Text = "Low to high order. Click here or press Enter to sort." _
                & smFeed & smFeed
            btnrev.Text = "High to low order. Click here to sort." _
                & smFeed & smFeed
            btnOrderA = ""
            btnOrderD = ""
            ' The samples below must follow the list built for this company code in FormSort_Load.
            If UCase(ModCustomer.samCompanies(0, 1)) = "SLQ" Then
                Select Case iNo
                    Case 1
                        btnOrderA = "Delete" & smFeed & "Edited" & smFeed & "New"
                        btnOrderD = "New" & smFeed & "Edited" _
                        & smFeed & "Delete"
                    Case 2
                        btnOrderA = "1" & smFeed & "2" & smFeed & "3"
                        btnOrderD = "3" & smFeed & "2" & smFeed & "1"
                    Case 3
                        btnOrderA = "Animal" & smFeed _
                        & "Mineral" & smFeed & "Vegetable"
                        btnOrderD = "Vegetable" & smFeed _
                        & "Mineral" & smFeed & "Animal"

                    Case 4
                        btnOrderA = ShowAnyDate("01/01/" & smYear) _
                            & smFeed _
                            & ShowAnyDate("02/01/" & smYear) _
                            & smFeed _
                            & ShowAnyDate("03/01/" & smYear)

                        'Changed separator to & smFeed & 25 Aug 1999

                        btnOrderD = ShowAnyDate("03/01/" & smYear) _
                            & smFeed _
                            & ShowAnyDate("02/01/" & smYear) _
                            & smFeed _
                            & ShowAnyDate("01/01/" & smYear)
                    Case 5
                        btnOrderA = "1000" & smFeed _
                        & "1500" & smFeed & "1800"

                        btnOrderD = "1800" & smFeed _
                        & "1500" & smFeed & "1000"
                    ' Rows 6 and 8 share the same money-style samples.
                    Case 6, 8

                        btnOrderA = "1,000.00" & smFeed _
                        & "2,000.00" & smFeed & "3,000.00"

                        btnOrderD = "3,000.00" & smFeed _
                        & "2,000.00" & smFeed & "1,000.00"
                    ' Only two samples here, with a trailing separator.
                    Case 7
                        btnOrderA = "nothing" & smFeed & "Yes" & smFeed
                        btnOrderD = "Yes" & smFeed & "nothing" & smFeed
                End Select
            Else 'If not SLQ
                Select Case iNo
                    Case 1
                        btnOrderA = "Delete" & smFeed & "Edited" & smFeed & "New"
                        btnOrderD = "New" & smFeed & "Edited" _
                        & smFeed & "Delete"
                    Case 2
                        btnOrderA = "1" & smFeed & "2" & smFeed & "3"
                        btnOrderD = "3" & smFeed & "2" & smFeed & "1"
                    Case 3
                        btnOrderA = "Apple" & smFeed _
                        & "Banana" & smFeed & "Cherry"
                        btnOrderD = "Cherry" & smFeed _
                        & "Banana" & smFeed & "Apple"

                    Case 4
                        btnOrderA = "Buick" & smFeed _
                            & "Chevrolet" & smFeed _
                            & "Ford"

                        'Changed separator to & smFeed & 25 Aug 1999

                        btnOrderD = "Ford" & smFeed _
                            & "Chevrolet" & smFeed _
                            & "Buick"
                    Case 5
                        btnOrderA = ShowAnyDate("01/01/" & smYear) _
                            & smFeed _
                            & ShowAnyDate("02/01/" & smYear) _
                            & smFeed _
                            & ShowAnyDate("03/01/" & smYear)

                        'Changed separator to & smFeed & 25 Aug 1999

                        btnOrderD = ShowAnyDate("03/01/" & smYear) _
                            & smFeed _
                            & ShowAnyDate("02/01/" & smYear) _
                            & smFeed _
                            & ShowAnyDate("01/01/" & smYear)
                    Case 6
                        btnOrderA = "1,000.00" & smFeed _
                        & "2,000.00" & smFeed & "3,000.00"

                        btnOrderD = "3,000.00" & smFeed _
                        & "2,000.00" & smFeed & "1,000.00"
                    ' Same samples as row 6. Both columns sort as amounts.
                    Case 7
                        btnOrderA = "1,000.00" & smFeed _
                        & "2,000.00" & smFeed & "3,000.00"

                        btnOrderD = "3,000.00" & smFeed _
                        & "2,000.00" & smFeed & "1,000.00"
                    Case 8
                        btnOrderA = "1000" & smFeed _
                        & "1500" & smFeed & "1800"

                        btnOrderD = "1800" & smFeed _
                        & "1500" & smFeed & "1000"
                    Case 9
                        ' Month samples late in the year, built from smYear with ShowAnyDate like
                        ' rows 4 and 5 in the other branch.
                        btnOrderA = ShowAnyDate("10/01/" & smYear) _
                            & smFeed _
                            & ShowAnyDate("11/01/" & smYear) _
                            & smFeed _
                            & ShowAnyDate("12/01/" & smYear)

                        'Changed separator to & smFeed & 25 Aug 1999

                        btnOrderD = ShowAnyDate("12/01/" & smYear) _
                            & smFeed _
                            & ShowAnyDate("11/01/" & smYear) _
                            & smFeed _
                            & ShowAnyDate("10/01/" & smYear)
                End Select
            End If
            ' Appends the samples to the heading set above, so the heading comes first even when
            ' no case matched.
            btnSelect.Text = btnSelect.Text & btnOrderA
            btnSelect.Visible = True
            btnrev.Text = btnrev.Text & btnOrderD
            btnrev.Visible = True

        End If

    End Sub

    ''' <summary>
    ''' Sets up the form in a fixed order: look and labels, tooltips, then the company-dependent
    ''' iGLtoSort, which must be set before the list is filled because row 8 uses it.
    ''' </summary>
    Private Sub FormSort_Load(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) _
                              Handles MyBase.Load

        Me.Icon = ModForm.Icon
        psubModColorSetControlColors(Me)

        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelF1)
            .Add(LabelEsc)
        End With

        'Init labels in collection
        Dim i As Integer
        Dim oCl As Label
        ' Each label is initialised with its own trimmed text.
        For i = 0 To alMoveCursorArray.Count - 1
            oCl = alMoveCursorArray(i)
            modLabelInit(oCl, _
                         0, _
                         True, _
                         Trim(oCl.Text), _
                         "", _
                         True)
        Next

        psubModColorBlueFade(Me, PanelScreens)

        Label1.Text = "Click a heading or press UpDown arrows"

        ToolTip1.SetToolTip(Me.lboxData, _
        Label1.Text)

        ToolTip1.SetToolTip(Me.Label1, _
        " Select the column heading containing values to sort. ")

        ToolTip1.SetToolTip(Me.LabelEsc, _
        " Cancel sort, close this screen. ")

        ToolTip1.SetToolTip(Me.btnrev, _
        " Click here to sort by selected column in " & _
        "high to low order. ")

        ' This replaces the tooltip set on lboxData a few lines above, since SetToolTip keeps one
        ' text per control.
        ToolTip1.SetToolTip(Me.lboxData, _
        " Double click to select a column for sorting. ")

        ToolTip1.SetToolTip(Me.LabelF1, _
        " Click to open Help screen about sorting. ")

        ToolTip1.SetToolTip(Me.btnSelect, _
        " Click here to sort by selected column in " & _
        "low to high order. ")

        ' Compared without UCase, unlike the other company checks, so the case must match exactly.
        If ModCustomer.samCompanies(0, 1) = "deq" Then
            iGLtoSort = 10
        End If

        ' Cleared so that a cancel leaves Nothing for whatever reads smDescription after the form
        ' closes.
        smDescription = Nothing

        lboxData.Items.Clear()

        With lboxData

            Select Case smAppType
                Case "P"
                    ' Row 0 must stay the cancel entry, because psubClose and psubsetbuttons treat
                    ' index 0 as "no sort".
                    .Items.Add("None.  Cancel Sort screen")
                    .Items.Add("Action (New, Edited, Delete)")
                    .Items.Add(ModCustomer.saShortFName(30))
                    .Items.Add(ModCustomer.saShortFName(1))
                    .Items.Add(ModCustomer.saShortFName(2))
                    If UCase(ModCustomer.samCompanies(0, 1)) = "SLQ" Then
                        .Items.Add(ModCustomer.saShortFName(4))
                        .Items.Add(ModCustomer.saShortFName(21))
                        .Items.Add("Overdue?")
                        .Items.Add(ModCustomer.saShortFName(5))
                    Else
                        .Items.Add(ModCustomer.saShortFName(3))
                        .Items.Add(ModCustomer.saShortFName(4))
                        .Items.Add(ModCustomer.saShortFName(26))
                        .Items.Add(ModCustomer.saShortFName(iGLtoSort))
                        .Items.Add(ModCustomer.saShortFName(12))
                    End If

                Case Else
                    ModCommonFormSortDisplay(Me.lboxData)
            End Select

        End With

        ' Starting on row 0 keeps the sort buttons hidden until a real column is chosen. The
        ' explicit psubsetbuttons(0) call below hides them again in any case.
        lboxData.SelectedIndex = 0
        lboxData.Focus()
        psubsetbuttons(0)

    End Sub

    ''' <summary>
    ''' e.KeyCode is matched by its numeric value: 27 is Keys.Escape (cancel), 13 is Keys.Enter
    ''' (ascending sort of the selected row), and 112 is Keys.F1 (help).
    ''' </summary>
    Private Sub FormSort_KeyDown(ByVal sender As Object, _
                                 ByVal e As System.Windows.Forms.KeyEventArgs) _
                                 Handles MyBase.KeyDown

        smKeyDown = e.KeyCode
        Select Case smKeyDown
            Case "27"
                psubEscape()
            Case "13"
                psubClose()
            Case "112"
                psubf1()
        End Select

    End Sub

    ''' <summary>
    ''' Has no Handles clause. It is wired up only as the "Help" item of the context menu built in
    ''' ContextMenu1_Popup.
    ''' </summary>
    Private Sub btnF1_Click(ByVal sender As Object, _
                            ByVal e As System.EventArgs)
        psubf1()
    End Sub
    Private Sub btnSelect_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) _
                                Handles btnSelect.Click
        psubClose()
    End Sub

    ''' <summary>
    ''' bReverse must be set before psubClose, which reads it while building the code.
    ''' </summary>
    Private Sub btnrev_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) _
                             Handles btnrev.Click
        bReverse = True
        psubClose()

    End Sub

    ''' <summary>
    ''' On a real column row, asks for the direction. Cancel keeps the form open, No means
    ''' descending, and Yes (the default, "Y") means ascending. On row 0 or with no selection,
    ''' psubClose just closes without storing a code.
    ''' </summary>
    Private Sub lboxData_DoubleClick(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) _
                                     Handles lboxData.DoubleClick

        If lboxData.SelectedIndex > 0 Then

            Dim smMsg As String = smFeed
            smMsg = smMsg & "Sort in ascending order?" & smFeed
            smMsg = smMsg & "Yes = low to high." & smFeed
            smMsg = smMsg & "No = high to low." & smFeed
            smMsg = smMsg & smFeed & smFeed

            'Modified 23 Apr 2014
            Dim answer As String
            answer = ModForm.qfunMsgBox(smMsg, _
                                        "Sort order", _
                                        "YNC", _
                                        "Y", _
                                        "")

            If answer = "C" Then
                Exit Sub
            ElseIf answer = "N" Then
                bReverse = True
            End If
        End If

        psubClose()

    End Sub

    ''' <summary>
    ''' Wired up only through the "Escape" item of the context menu.
    ''' </summary>
    Private Sub btnEscape_Click(ByVal sender As Object, _
                                ByVal e As System.EventArgs)
        psubEscape()
    End Sub

    ''' <summary>
    ''' Builds a fresh menu matching the current selection and hands it, with the designer menu, to
    ''' ModForm's procedure. The sort items copy the Enabled state of the buttons they stand for. On
    ''' row 0 the single item shows row 0's text and runs btnSelect_Click, which only closes because
    ''' psubClose ignores row 0.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As Object, _
                       ByVal e As System.EventArgs) _
                       Handles ContextMenu1.Popup
        Dim cm As System.Windows.Forms.Control
        cm = ContextMenu1.SourceControl
        ModForm.qfunAmIABox(cm)

        Dim newmenu As New System.Windows.Forms.ContextMenu
        With newmenu.MenuItems
            .Add("Help", New System.EventHandler _
                 (AddressOf btnF1_Click))
            .Add("-")

            Dim sMenuText As String = "Cancel Sort. Escape"
            If lboxData.SelectedIndex > 0 Then

                sMenuText = "Sort records in "
                .Add(sMenuText & "Ascending order by: " _
                    & Me.lboxData.Items.Item(lboxData.SelectedIndex), _
                    New System.EventHandler _
                    (AddressOf btnSelect_Click)).Enabled _
                    = btnSelect.Enabled
                .Add(sMenuText & "Descending order by: " _
                    & Me.lboxData.Items.Item(lboxData.SelectedIndex), _
                    New System.EventHandler _
                    (AddressOf btnrev_Click)).Enabled = btnrev.Enabled
                .Add("-")
                .Add("Escape", _
                    New System.EventHandler _
                    (AddressOf btnEscape_Click))
            Else

                sMenuText = Me.lboxData.Items.Item(0)
                .Add(sMenuText, New System.EventHandler _
                    (AddressOf btnSelect_Click)).Enabled = btnSelect.Enabled

            End If
        End With

        'Call main form procedure
        ModForm.qsubAreMenusIdentical(ContextMenu1, newmenu)

    End Sub
    ''' <summary>
    ''' ListBox changes its selection only on a left click, so other buttons select a row by pixel
    ''' band. Example: e.Y = 50 falls in 42 To 53, so row 3 is selected. A Y of 0 or less, or 109
    ''' and above, leaves iIndex at -1 and nothing happens, so this mapping never reaches row 9.
    ''' </summary>
    Private Sub lboxData_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lboxData.MouseDown
        'Not left click only. Let listbox SelectedIndexChanged handle left click
        If e.Button <> MouseButtons.Left Then

            'Get the Index of the click location 
            Dim iY As Integer

            'Get vertical location relative to corner of form
            iY = e.Y

            Dim iIndex As Integer = -1

            Select Case iY
                Case 1 To 14
                    iIndex = 0
                Case 15 To 29
                    iIndex = 1
                Case 30 To 41
                    iIndex = 2
                Case 42 To 53
                    iIndex = 3
                Case 54 To 64
                    iIndex = 4
                Case 65 To 76
                    iIndex = 5
                Case 77 To 87
                    iIndex = 6
                Case 88 To 97
                    iIndex = 7
                Case 98 To 108
                    iIndex = 8
                Case Is >= 109

            End Select

            If iIndex >= 0 Then
                'Get the new index if necessary 
                If iIndex < lboxData.Items.Count Then
                    If iIndex <> lboxData.SelectedIndex Then
                        Try
                            ' Any exception from setting the selection is swallowed, and
                            ' psubsetbuttons still runs below.
                            lboxData.SelectedIndex = iIndex
                        Catch
                        End Try
                    End If

                End If

                ' Repeats the update that SelectedIndexChanged already makes when the index
                ' changes, and also covers a click on the row that is already selected.
                psubsetbuttons(iIndex)

            End If
        End If
    End Sub
    ''' <summary>
    ''' Keeps the buttons in step with keyboard and left-click selection. A value of -1 hides them.
    ''' </summary>
    Private Sub lboxData_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lboxData.SelectedIndexChanged
        Dim iSelected As Integer = lboxData.SelectedIndex

        psubsetbuttons(iSelected)

    End Sub
    ''' <summary>
    ''' Only a left-button release opens help.
    ''' </summary>
    Private Sub LabelF1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp
        If e.Button = MouseButtons.Left Then
            psubf1()
        End If
    End Sub

    ''' <summary>
    ''' Only a left-button release cancels.
    ''' </summary>
    Private Sub LabelEsc_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelEsc.MouseUp
        If e.Button = MouseButtons.Left Then
            psubEscape()
        End If

    End Sub

    ''' <summary>
    ''' Hover colouring for the sort buttons. Each MouseLeave passes an empty string to put the
    ''' button's colour back.
    ''' </summary>
    Private Sub btnSelect_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.MouseEnter
        psubModColorMouseEnter(sender)

    End Sub

    Private Sub btnSelect_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.MouseLeave
        psubModColorSetAControlColor(Me.btnSelect, "")
    End Sub

    Private Sub btnrev_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnrev.MouseEnter
        psubModColorMouseEnter(sender)

    End Sub

    Private Sub btnrev_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnrev.MouseLeave
        psubModColorSetAControlColor(Me.btnrev, "")

    End Sub
End Class
