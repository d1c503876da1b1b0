' Runs a find over the rows of a ListView held by another form, moving forward or backward from
' the last hit and painting the matching row with a highlight color. Both button handlers only set
' the start row, end row and step, then call psubfind to scan; psubDidNotFind reports a miss and
' resets the position. Before painting, the row's original colors are saved in rowselected, and
' psubRemoveHighlight puts them back before the next search and when the form closes. Search text
' and checkbox state are kept in shared variables between openings of the form.
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing

Public Class FormFind

    ''' <summary>
    ''' Holds copies of the highlighted row's back colors, one sub-item per column, so they can be
    ''' restored.
    ''' </summary>
    Dim rowselected As ListViewItem
    ''' <summary>
    ''' Index of the row currently painted with the highlight, or -1 when none is painted.
    ''' </summary>
    Dim irowwasselected As Int32 = -1

    Dim mycancel As Boolean = False
    Dim iStartRow As Int32 = 0 'the index of 1st row  in list
    Dim iEndRow As Int32 = 0 'the index of last row
    Dim iStep As Int32 = 1 'the increment to count rows
    Dim iAmOnRow As Int32 = 0
    Dim iStartSearchRow As Int32 = 0
    Dim iEndSearchRow As Int32 = 0
    Dim sPriorSearch As String = ""
    Dim bOkayToSearch As Boolean = False
    ''' <summary>
    ''' Row left selected by the last search, cleared before each new scan or on a miss.
    ''' </summary>
    Dim iAmSelectedRow As Int32 = -1
    Dim bUseItemsForColor As Boolean = False
    Dim bIAmLoaded As Boolean = False

    ''' <summary>
    ''' Set when the text or checkbox changes after load, so the next search re-checks the current
    ''' row instead of skipping it.
    ''' </summary>
    Dim bTextWasChanged As Boolean = False

    ''' <summary>
    ''' Title for the not-found message box, set by whichever direction button started the search.
    ''' </summary>
    Private sNotFound As String

    Private Sub FormFind_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        iStartRow = 0
        iEndRow = RENLAVO.FindListView.Items.Count - 1
        iStep = 1
        ' -1 means no current hit, so the first Next starts at row 0 and the first Previous at the
        ' last row.
        iAmOnRow = -1
        iStartSearchRow = -1
        iEndSearchRow = iEndRow
        BtnNext.Enabled = False
        BtnPrevious.Enabled = False
        LabelFound.Text = smOptionBoxIsForFindListViewColumnName
        LabelFound2.Text = ""
        TextBox1.Text = smFindListViewValue
        TextBox1.SelectAll()
        TextBox1.Focus()

        ' The saved checkbox state is reused only when these two shared column values are equal.
        If imFindListViewColumnNumber = imOptionBoxIsForFindListViewColumn Then
            CBMatchCase.Checked = smFindListViewCheckedBox
        End If

        With ToolTip1
            .SetToolTip(CBMatchCase, " If checked for partial match, a cell value of ""109"" " & _
                                        "will be found if search is ""9""")
            .SetToolTip(BtnClose, " Close Find. ")
            .SetToolTip(ButtonStop, " Pause the search (may have to be clicked twice). ")

        End With

        ' Set only after TextBox1.Text is filled above, so the TextChanged event raised during
        ' load does not set bTextWasChanged.
        bIAmLoaded = True

        Me.Visible = True
        Me.Show()
        Me.BringToFront()

    End Sub

    Private Sub FormFind_KeyDown(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Select Case CStr(CInt(e.KeyCode))
            Case "134444444444"
                If bOkayToSearch Then
                    BtnNext.Focus()
                End If
            Case "27"
                ' This case closes the form through the same handler as the Close button.
                BtnClose_Click(BtnClose, System.EventArgs.Empty)
        End Select

    End Sub
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean

        'The variable msg contains a reference to the Windows message sent to your form.
        'It's parameteners wParam and lParam contain the key and key state.
        'To use these parameters, simply cast msg.WParam to the Keys enumeration 
        'to get the Windows virtual key code, and msg.LParam.

        smKeyDown = keyData.ToString

        ' keyData.ToString includes modifiers, so Shift+Enter gives "Return, Shift" and is not
        ' matched here.
        Select Case UCase(smKeyDown)

            Case "ENTER", "RETURN"

                If Me.ActiveControl Is TextBox1 Then
                    ' Returning True marks Enter as handled once Next has run.
                    SendKeys.SendWait("{Tab}")
                    BtnNext.PerformClick()
                    BtnNext.Focus()
                    Return True
                End If

        End Select

        Return False

    End Function

    Private Sub BtnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnNext.Click
        ' Example: with the last hit on row 5, the search starts at row 6, or at row 5 again if
        ' the text was changed since.
        iStartSearchRow = iAmOnRow + 1
        If bTextWasChanged And iStartSearchRow > 0 Then iStartSearchRow -= 1
        ' With an empty list iEndRow is -1, so a start of 0 reports not found straight away.
        If iStartSearchRow > iEndRow Then
            psubDidNotFind()
            Exit Sub
        End If
        iStep = 1
        iEndSearchRow = iEndRow
        sNotFound = "Searched to end of list"
        psubfind()
    End Sub

    Private Sub ButtonPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnPrevious.Click
        ' Row 0 has no earlier row, unless changed criteria mean row 0 itself must be re-checked.
        If iAmOnRow = 0 And Not bTextWasChanged Then
            psubDidNotFind()
            Exit Sub
        End If

        If iAmOnRow < 0 Then
            iStartSearchRow = iEndRow
        Else
            iStartSearchRow = iAmOnRow - 1
            ' Undoes the step back after a change, so the current row is checked again under the
            ' new criteria.
            If bTextWasChanged And iStartSearchRow < iEndRow Then iStartSearchRow += 1
        End If
        iStep = -1
        iEndSearchRow = iStartRow
        sNotFound = "Searched to beginning of list"
        psubfind()

    End Sub

    Private Sub psubfind()
        ' Upper-casing both sides makes every comparison case-insensitive.
        Dim sValue As String = UCase(TextBox1.Text)
        Dim bFoundIt As Boolean = False
        Dim bAmFinished As Boolean = False
        If iAmSelectedRow >= 0 Then
            RENLAVO.FindListView.Items(iAmSelectedRow).Selected = False
        End If
        iAmSelectedRow = -1
        bTextWasChanged = False
        LabelFound.Text = smOptionBoxIsForFindListViewColumnName
        LabelFound2.Text = ""
        Dim ikk As Int32
        Dim ii As Int32

        Dim iStartColumn As Int32 = 0
        Dim iEndColumn As Int32 = RENLAVO.FindListView.Columns.Count - 1

        ' With a column chosen in the option box, only that one column is scanned.
        If bmOptionBoxIsForFindListView = True And imOptionBoxIsForFindListViewColumn >= 0 Then
            iStartColumn = imOptionBoxIsForFindListViewColumn
            iEndColumn = iStartColumn
        End If
        LabelCounter.Text = ""
        With ButtonStop
            .Visible = True
            .Refresh()
        End With

        ' The previous hit's colors are restored before the scan so that only one row is painted
        ' at a time.
        psubRemoveHighlight(False) 'remove any other highlighting
        mycancel = False
        For ii = iStartSearchRow To iEndSearchRow Step iStep
            iAmOnRow = ii
            For ikk = iStartColumn To iEndColumn
                LabelCounter.Text = "Row " & (ii + 1)
                LabelCounter.Refresh()
                ' When checked, any cell containing the text matches; otherwise the whole cell
                ' must equal it.
                If CBMatchCase.Checked Then
                    Try
                        If InStr(UCase(FindListView.Items.Item(ii).SubItems(ikk).Text), sValue) > 0 Then bFoundIt = True
                    Catch
                        ' A row with fewer sub-items than columns throws here, which ends the
                        ' column loop for that row.
                        Exit For
                    End Try

                Else
                    Try
                        If UCase(FindListView.Items.Item(ii).SubItems(ikk).Text) = sValue Then bFoundIt = True
                    Catch
                        Exit For
                    End Try
                End If

                ' The column loop keeps running after a hit, so every matching column in the same
                ' row is added to the labels; the row loop stops afterwards.
                If bFoundIt Then
                    Dim icolorSave As Integer = 0
                    If irowwasselected <> ii Then
                        ' Sub-items are added with their text so that their indices line up with
                        ' the row's for the restore loop.
                        rowselected = New ListViewItem("new")
                        rowselected.BackColor = FindListView.Items.Item(ii).SubItems(0).BackColor
                        rowselected.SubItems(0).BackColor = FindListView.Items.Item(ii).SubItems(0).BackColor
                        bUseItemsForColor = FindListView.Items.Item(ii).UseItemStyleForSubItems
                        rowselected.UseItemStyleForSubItems = bUseItemsForColor
                        For icolorSave = 1 To FindListView.Items.Item(ii).SubItems.Count - 1
                            rowselected.SubItems.Add(FindListView.Items.Item(ii).SubItems(icolorSave).Text)
                            rowselected.SubItems(icolorSave).BackColor = FindListView.Items.Item(ii).SubItems(icolorSave).BackColor
                        Next
                    End If

                    'set the item color
                    FindListView.Items.Item(ii).UseItemStyleForSubItems = True
                    FindListView.Items.Item(ii).BackColor = FormTestColors.lblYellow.BackColor
                    FindListView.Items.Item(ii).Selected = False
                    iAmSelectedRow = ii
                    FindListView.EnsureVisible(ii)
                    irowwasselected = ii

                    Try
                        If LabelFound.Text = "" Then
                            LabelFound.Text = FindListView.Columns(ikk).Text
                        Else
                            If imOptionBoxIsForFindListViewColumn < 0 Then
                                LabelFound.Text &= " " & smdot & " " & FindListView.Columns(ikk).Text
                            End If
                        End If
                    Catch
                    End Try

                    Try
                        If LabelFound2.Text = "" Then
                            LabelFound2.Text = FindListView.Items.Item(ii).SubItems(ikk).Text
                        Else
                            LabelFound2.Text &= " " & smdot & " " & FindListView.Items.Item(ii).SubItems(ikk).Text
                        End If
                    Catch
                    End Try

                    bFoundIt = False
                    bAmFinished = True
                End If
                ' Every 200th row the UI pumps messages, which is the only point where a Stop
                ' click is seen.
                If ii Mod 200 = 0 AndAlso ikk = iEndColumn Then
                    Call Application.DoEvents()
                    If mycancel Then Exit For
                End If
            Next
            If bAmFinished OrElse mycancel Then
                Exit For
            End If
        Next ii
        ButtonStop.Visible = False
        ' A stopped search shows no message and leaves iAmOnRow at the last row scanned, so Next
        ' resumes from there.
        If Not mycancel Then
            If Not bAmFinished Then
                psubDidNotFind()
            End If
        End If
        Cursor = Cursors.Default
        mycancel = False

    End Sub
    Private Sub psubRemoveHighlight(ByVal AmClosing As Boolean)

        If irowwasselected >= 0 Then
            Dim icolorSave As Integer = 0
            ' Relies on rowselected having been filled by psubfind whenever irowwasselected is 0
            ' or more.
            FindListView.Items.Item(irowwasselected).SubItems(0).BackColor = rowselected.SubItems(0).BackColor
            FindListView.Items.Item(irowwasselected).UseItemStyleForSubItems = bUseItemsForColor

            For icolorSave = 0 To FindListView.Items.Item(irowwasselected).SubItems.Count - 1
                FindListView.Items.Item(irowwasselected).SubItems(icolorSave).BackColor = rowselected.SubItems(icolorSave).BackColor
            Next
            ' On close the last hit is left selected in the list.
            If AmClosing Then
                FindListView.Items.Item(irowwasselected).Selected = True
            End If
            irowwasselected = -1
        End If

    End Sub

    Private Sub FormFind_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Colors are restored first, while FindListView is still set.
        psubRemoveHighlight(True)

        ' Saved here so the next Load refills the text box and checkbox.
        smFindListViewValue = TextBox1.Text
        FindListView = Nothing
        smFindListViewCheckedBox = CBMatchCase.Checked
        Dim nothing22 As New System.EventArgs
        ' Passes the close on to a handler in moddata.ModForm.
        moddata.ModForm.New22October2014_Closed(Me, nothing22)
    End Sub

    Private Sub BtnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        ' Whitespace-only text counts as empty and disables both search buttons.
        If Trim(TextBox1.Text) <> "" Then
            bOkayToSearch = True
            If Not BtnNext.Enabled Then
                BtnNext.Enabled = True
                BtnPrevious.Enabled = True
            End If

        Else
            bOkayToSearch = False
            BtnNext.Enabled = False
            BtnPrevious.Enabled = False
        End If
        If bIAmLoaded Then bTextWasChanged = True

    End Sub
    Private Sub psubDidNotFind()
        If iAmSelectedRow >= 0 Then RENLAVO.FindListView.Items(iAmSelectedRow).Selected = False
        iAmSelectedRow = -1

        MsgBox("Can't find: " & TextBox1.Text, MsgBoxStyle.OkOnly, sNotFound)
        TextBox1.SelectAll()
        TextBox1.Focus()
        ' Resetting to -1 makes the next Next start again at row 0 and the next Previous at the
        ' last row.
        iAmOnRow = -1
    End Sub

    Private Sub CBMatchCase_CheckedChanged(ByVal sender As System.Object, _
              ByVal e As System.EventArgs) Handles CBMatchCase.CheckedChanged
        ' Changing the match mode counts as new criteria, just as a text change does.
        If bIAmLoaded Then bTextWasChanged = True

    End Sub

    Private Sub BtnNext_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnNext.MouseEnter
        ' The tooltip is rebuilt on each hover so it shows the current search text.
        If TextBox1.Text <> "" Then
            ToolTip1.SetToolTip(BtnNext, " Search to end of list for Find: " & TextBox1.Text & " ")
        Else
            ToolTip1.SetToolTip(BtnNext, " Search to end of list for a Find value. ")
        End If
    End Sub
    Private Sub BtnPrevious_mouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnPrevious.MouseEnter
        If TextBox1.Text <> "" Then
            ToolTip1.SetToolTip(BtnPrevious, " Search to beginning of list for Find: " & TextBox1.Text & " ")
        Else
            ToolTip1.SetToolTip(BtnPrevious, " Search to beginning of list for a Find value. ")
        End If
    End Sub

    Private Sub ButtonStop_Click(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles ButtonStop.Click

        ' Only read in psubfind at the every-200-rows check, and reset there after the scan ends.
        mycancel = True

    End Sub
End Class
