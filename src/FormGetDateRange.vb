' Shows a dialog that asks for a begin and an end date. On load it reads the shared string
' smHelpDescription and splits it on cmChar: the first part is the prompt shown in TextBox2, and
' the second part is split on smdot into two dates for the pickers DP1 and DP2. The Escape key,
' the Escape label and the Escape menu item all lead to ButtonEscape_Click, which cancels. The F4
' key, the F4 label and the Finished menu item all lead to ButtonF4_Click, which checks the date
' order, writes both dates back into smHelpDescription and returns OK. The caller must fill
' smHelpDescription before showing the form and read it back after an OK result.
Imports System.Windows.Forms
Public Class FormGetDateRange

    ''' <summary>
    ''' Stays False until Load has finished, so early TextChanged events from TextBox1 are ignored.
    ''' </summary>
    Dim bAmILoaded As Boolean = False

    ''' <summary>
    ''' Hold the two dates parsed from the incoming string, used only to seed the pickers.
    ''' </summary>
    Dim ddate1 As DateTime
    Dim ddate2 As DateTime
    ''' <summary>
    ''' Start as the raw date parts from the input, then are replaced with ChangeToMDY text from the
    ''' pickers.
    ''' </summary>
    Dim sDP1Date As String = "" ' NEW MODI
    Dim sDP2Date As String = "" ' NEW MODI

    Private Sub FormGetDateRange_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = ModForm.Icon

        ModLabel.modLabelInit(Me.LabelEsc, 0, True, Trim(LabelEsc.Text), "", True)
        ModLabel.modLabelInit(Me.LabelF4, 0, True, Trim(LabelF4.Text), "", True)

        Me.ToolTip1.SetToolTip(Me.LabelEsc, " Click here to cancel. ")
        Me.ToolTip1.SetToolTip(Me.LabelF4, " Click here to accept date entries and continue. ")
        Me.ToolTip1.SetToolTip(Me.TextBox1, " Enter a value here. " & smFeed & " Click or press F4 when finished. ")
        Dim STool As String
        STool = " Click drop down arrow to change date selection. "
        Me.ToolTip1.SetToolTip(Me.DP1, STool)
        Me.ToolTip1.SetToolTip(Me.DP2, STool)

        ' The shared string must contain a cmChar, and the part after it must contain an smdot;
        ' otherwise reading saParts(1) or saDatesParts(1) throws before the form appears.
        Dim saParts() As String = Split(smHelpDescription, cmChar, -1, CompareMethod.Text)
        Me.TextBox2.Text = saParts(0)

        Dim saDatesParts() As String = Split(saParts(1), smdot, -1, CompareMethod.Text)

        Me.Text = "Date range request"
        Me.Label1.Text = "Begin Date"
        Me.Label3.Text = "End Date"

        ddate1 = modGetDate(saDatesParts(0), True)
        ddate2 = modGetDate(saDatesParts(1), True)

        Me.DP1.Value = ddate1
        Me.DP2.Value = ddate2

        sDP1Date = saDatesParts(0)
        sDP2Date = saDatesParts(1)

        ' A long prompt widens the form and its controls by 200 pixels and moves the form left by
        ' 100, half the growth, so it keeps roughly the same centre.
        If Me.TextBox2.Text.Length > 400 Then
            Me.Width = Me.Width + 200
            Me.TextBox2.Width += 200
            Me.Panel1.Width += 200
            Me.LabelF4.Left += 200
            Me.LBar2.Left += 200
            Me.LabelEsc.Left += 200

            Me.Left = Me.Left - 100
        End If
        psubModColorBlueFade(Me, Me.Panel1) 'Color the form.

        Try
            Me.TextBox2.SelectionLength = 0
            ' TextBox1 sits 5 pixels inside TextBox2 and behind it, so it holds focus without
            ' covering the prompt.
            Dim t As TextBox : t = Me.TextBox1
            t.Left = TextBox2.Left + 5
            t.Top = TextBox2.Top + 5
            t.SendToBack()
            t.Visible = True
            t.Focus()
        Catch
        End Try

        ' Clears the input as soon as it is read, so a stale value cannot be mistaken for this
        ' dialog's result.
        smHelpDescription = smsquare 'clear it out.

        bAmILoaded = True

    End Sub

    Private Sub FormGetDateRange_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        'Return an Char value.
        smKeyDown = e.KeyCode   'Gets or Set value of key.

        ' 27 and 115 are the Keys values for Escape and F4; both go through the same handlers as
        ' the labels and menu items.
        Select Case smKeyDown

            Case 27 ' ESCAPE
                Dim aArg As New System.EventArgs
                Dim aButton As New Button
                ButtonEscape_Click(aButton, EventArgs.Empty)
                Return ' It's done lets leave.
            Case 115 ' F4
                Dim aArg As New System.EventArgs
                Dim aButton As New Button
                ButtonF4_Click(aButton, EventArgs.Empty)
                Return ' It's done let's leave, we're finished.

        End Select

    End Sub

    ''' <summary>
    ''' Not bound to a control event; it is reached only through the key, label and menu paths.
    ''' Setting DialogResult closes the dialog when it is shown modally.
    ''' </summary>
    Private Sub ButtonEscape_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        smHelpDescription = smsquare

        Me.DialogResult = Windows.Forms.DialogResult.Cancel

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

        If bAmILoaded = False Then Return

    End Sub

    Private Sub ButtonF4_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Try

            ' Reads the pickers again instead of trusting the CloseUp values, so a date changed
            ' without opening the drop-down is still captured.
            sDP1Date = ChangeToMDY(Me.DP1.Value.ToShortDateString)
            sDP2Date = ChangeToMDY(Me.DP2.Value.ToShortDateString)

            Dim sFirstDate As String = sDP1Date
            Dim sSecondDate As String = sDP2Date
            Dim sMsg As String = ""

            ' Only a strictly later begin date is rejected; equal dates pass.
            If modDateYYYY(sFirstDate) > modDateYYYY(sSecondDate) Then
                sMsg = Label1.Text & " can not be later than " & Label3.Text & "." & smFeed
                sMsg += smFeed
                ModForm.qsubOK(sMsg, "Date range error")
                Return
            End If

            ' The two dates are joined with no separator, so the caller must split them by length
            ' or format.
            smHelpDescription = sFirstDate & sSecondDate

            Me.DialogResult = Windows.Forms.DialogResult.OK

            Return ' It's done let's leave, we're finished.

        Catch
        End Try


    End Sub

    Private Sub LabelEsc_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelEsc.MouseUp
        ' Because of design I must protect against other button presses here.
        If e.Button <> Windows.Forms.MouseButtons.Left Then Return 'For now, accept only left clicks?

        Dim aArg As New System.EventArgs
        Dim aButton As New Button
        ButtonEscape_Click(aButton, EventArgs.Empty)
    End Sub

    Private Sub LabelF4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF4.MouseUp
        If e.Button <> Windows.Forms.MouseButtons.Left Then Return
        Dim aArg As New System.EventArgs
        Dim aButton As New Button
        ButtonF4_Click(aButton, EventArgs.Empty)
    End Sub

    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        Dim cctrl As Control = Me.ContextMenu1.SourceControl
        ' The shown menu is emptied and the new items are built in menu0; both are then passed to
        ' qsubAreMenusIdentical.
        Me.ContextMenu1.MenuItems.Clear()
        Dim menu0 As New ContextMenu
        With menu0.MenuItems

            Dim bDoBox As Boolean = ModForm.qfunAmIABox(cctrl)
            ' Box editing items are offered only when the source control is a box and either bmRTB
            ' is set or that control is the active one.
            If bDoBox = True Then
                If bmRTB = False Then
                    If Not Me.ActiveControl Is cctrl Then
                        bDoBox = False
                    End If
                End If
            End If

            If bDoBox = True Then
                Try

                    ModForm.qMenu = New ContextMenu
                    ModForm.qMenu.MenuItems.Clear()

                    ModForm.QsubBoxMenuAddTo(menu0)

                    .Add("-")

                Catch
                    ' If building the box part fails, the popup ends with an empty menu.
                    Me.ContextMenu1.MenuItems.Clear()
                    Return
                End Try

            End If

            ' Each item is enabled only while its matching label is visible.
            .Add("Escape", AddressOf Me.ButtonEscape_Click).Enabled = Me.LabelEsc.Visible

            .Add("Finished", AddressOf Me.ButtonF4_Click).Enabled = Me.LabelF4.Visible

        End With

        ModForm.qsubAreMenusIdentical(Me.ContextMenu1, menu0)
    End Sub

    Private Sub FormGetDateRange_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try

            Me.TextBox2.Refresh()

        Catch
        End Try
    End Sub

    Private Sub DP1_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles DP1.CloseUp
        ' Stores the new choice and returns focus to TextBox1, which keeps the key handling in one
        ' place.
        sDP1Date = ChangeToMDY(Me.DP1.Value.ToShortDateString)
        Try
            Me.TextBox1.Focus()
        Catch
        End Try
    End Sub

    Private Sub DP2_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles DP2.CloseUp
        sDP2Date = ChangeToMDY(Me.DP2.Value.ToShortDateString)
        Try
            Me.TextBox1.Focus()
        Catch
        End Try
    End Sub

    Private Sub MyOctober2014_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Forwards the close to a shared ModForm handler with fresh EventArgs.
        Dim aArgs As New System.EventArgs
        ModForm.New22October2014_Closed(sender, aArgs)
    End Sub

End Class
