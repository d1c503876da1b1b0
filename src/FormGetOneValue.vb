' Edits one value through the shared string smHelpDescription. The string arrives packed with a
' description, a caption, the current value and an optional maximum length, and Load unpacks it
' into the controls. From then on, each edit writes the text box back into that same string.
' Cancelling replaces it with smsquare and closes with Cancel; finishing closes with OK and leaves
' the last typed text in place.
Option Explicit On

Public Class FormGetOneValue
    Dim bAmILoaded As Boolean = False
    Private Sub FormGetOneValue_Load(ByVal sender As Object, _
                                             ByVal e As System.EventArgs) _
                                             Handles MyBase.Load
        '
        '  03/18/2007
        '
        Me.Icon = moddata.ModForm.Icon
        '
        '  Set labels text color (topbar) and placement (not a great subroutine)
        '
        ModLabel.modLabelInit(LabelEsc, 0, True, Trim(LabelEsc.Text), "", True)
        ModLabel.modLabelInit(LabelF4, 0, True, Trim(LabelF4.Text), "", True)
        '
        '  Tooltips
        '
        ToolTip1.SetToolTip(Me.LabelEsc, " Click here to cancel. ")
        ToolTip1.SetToolTip(Me.LabelF4, " Click here to use the value displayed at the bottom of the screen. ")
        ToolTip1.SetToolTip(Me.TextBox1, " Enter a value here. " & smFeed & " Click or press F4 when finished. ")


        'value  maxlength
        Dim sArr() As String = Split(smHelpDescription, cmChar, -1, CompareMethod.Text)
        TextBox2.Text = sArr(0)
        Dim sArr3() As String = Split(sArr(1), smdot, -1, CompareMethod.Text)
        Me.Text = "Change " & sArr3(0)
        Label1.Text = sArr3(0)
        TextBox1.Text = sArr3(1)
        '
        '  Change size of form and make various things bigger
        '
        If TextBox2.Text.Length > 400 Then
            Me.Width = Me.Width + 200
            TextBox2.Width = TextBox2.Width + 200
            Panel1.Width = Panel1.Width + 200
            LabelF4.Left = LabelF4.Left + 200
            LBar2.Left = LBar2.Left + 200
            LabelEsc.Left = LabelEsc.Left + 200
            Me.Left = Me.Left - 100
        End If
        If TextBox2.Text.Length > 600 Then
            Me.Width = Me.Width + 200
            TextBox2.Width = TextBox2.Width + 200
            Panel1.Width = Panel1.Width + 200
            LabelF4.Left = LabelF4.Left + 200
            LBar2.Left = LBar2.Left + 200
            LabelEsc.Left = LabelEsc.Left + 200
            Me.Height = Me.Height + 200
            TextBox2.Height = TextBox2.Height + 200
            Label1.Top = Label1.Top + 200
            TextBox1.Top = TextBox1.Top + 200
            Label2.Top = Label2.Top + 200
            Me.Top = 200
            Me.Left = 200
        End If

        psubModColorBlueFade(Me, Panel1)
        ' A third part sets the maximum length and sizes the box at 6 pixels per character, so 50
        ' gives 300, capped at 20 less than the form width.
        If UBound(sArr) > 1 Then
            Dim TheMaxLength As Integer = sArr(2)
            TextBox1.MaxLength = TheMaxLength
            '
            '  Increase width of textbox?
            '
            TextBox1.Width = TheMaxLength * 6
            If TextBox1.Width > Me.Width - 20 Then
                TextBox1.Width = Me.Width - 20
            End If

        End If
        ' The flag stays False until here so that TextChanged, raised when the starting value was
        ' assigned, did not write during loading.
        smHelpDescription = TextBox1.Text
        bAmILoaded = True

    End Sub
    Private Sub FormGetOneValue_KeyDown(ByVal sender As Object, _
                        ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        smKeyDown = e.KeyCode
        ' Key codes are compared as text: 27 is Escape, 115 is F4 and 13 is Enter. The new Button
        ' only serves as a sender.
        Select Case smKeyDown
            Case "27"  ' Escape
                Dim ButtonEscape As New Button()
                Call ButtonEscape_Click(ButtonEscape, System.EventArgs.Empty)

            Case "115", "13"  ' F4 / Enter
                Dim ButtonSave As New Button()
                Call ButtonF4_Click(ButtonSave, System.EventArgs.Empty)

        End Select

    End Sub

    ''' <summary>
    ''' No control event is wired here; keys, the Esc label and the context menu all call it.
    ''' </summary>
    Private Sub ButtonEscape_Click(ByVal sender As System.Object, _
                        ByVal e As System.EventArgs)
        smHelpDescription = smsquare

        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
    Private Sub TextBox1_TextChanged(ByVal sender As Object, _
                    ByVal e As System.EventArgs) _
                    Handles TextBox1.TextChanged
        If bAmILoaded Then
            smHelpDescription = Me.TextBox1.Text
        End If
    End Sub
    ''' <summary>
    ''' Leaves smHelpDescription as TextChanged last wrote it.
    ''' </summary>
    Private Sub ButtonF4_Click(ByVal sender As System.Object, _
                ByVal e As System.EventArgs)
        DialogResult = Windows.Forms.DialogResult.OK
        '
        '  smHelpDescription
        '
    End Sub
    Private Sub LabelEsc_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelEsc.MouseUp
        ' Only a left click cancels, and only a left click on the F4 label finishes.
        If e.Button = MouseButtons.Left Then
            Dim ButtonEscape As New Button()
            Call ButtonEscape_Click(ButtonEscape, System.EventArgs.Empty)
        End If
    End Sub

    Private Sub LabelF4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF4.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim ButtonF4 As New Button()
            Call ButtonF4_Click(ButtonF4, System.EventArgs.Empty)
        End If
    End Sub
    ''' <summary>
    ''' The menu is rebuilt on every popup. Box editing items come first only when the source
    ''' control is a box and either bmRTB is set or that box has focus. If adding them throws, the
    ''' menu is emptied and shown empty. Escape and Finished are enabled only while their labels are
    ''' visible.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        Dim cControl As Control = ContextMenu1.SourceControl
        ContextMenu1.MenuItems.Clear()
        Dim MyMenu1B1 As New ContextMenu()

        With MyMenu1B1.MenuItems
            If moddata.ModForm.qfunAmIABox(cControl) Then
                If bmRTB = False Then
                    If Me.ActiveControl IsNot cControl Then
                        GoTo NoMenu
                    End If
                End If
                Try
                    moddata.ModForm.qMenu = New ContextMenu()
                    moddata.ModForm.qMenu.MenuItems.Clear()
                    moddata.ModForm.QsubBoxMenuAddTo(MyMenu1B1)
                    .Add("-")
                Catch
                    ContextMenu1.MenuItems.Clear()
                    Exit Sub
                End Try

            End If
NoMenu:
            .Add("Escape", AddressOf ButtonEscape_Click).Enabled = LabelEsc.Visible
            .Add("Finished", AddressOf ButtonF4_Click).Enabled = LabelF4.Visible

        End With
        '
        '  Have the original menu and the original now all adjust together as
        '   one from now on.
        '
        moddata.ModForm.qsubAreMenusIdentical(ContextMenu1, MyMenu1B1)


    End Sub

    ''' <summary>
    ''' Any error while repainting the description box is ignored.
    ''' </summary>
    Private Sub FormGetOneValue_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            TextBox2.Refresh()


        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Hands closing on to the shared ModForm handler with fresh event arguments.
    ''' </summary>
    Private Sub MyOctober2014_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Dim e2 As New System.EventArgs
        '
        moddata.ModForm.New22October2014_Closed(sender, e2)

    End Sub
End Class
