Option Explicit On
Imports System.ComponentModel

''' <summary>
''' Reads the title from smMsgBox(1), the button letters from smMsgBox(2), the default button from
''' smMsgBox(3) and the text from smHelpDescription. The choice is written back into smMsgBox(1) as
''' "Y", "N", "C", or "O" when the O key is pressed in OK mode.
''' </summary>
Public Class FormMessageBox

    'EACH BUTTON'S FIRST CHARACTER MUST BE UNIQUE
    'example buttons    y{no/yes}c(Cancel)yes no cancel
    '                   {}o(only ok button)ok
    'optional info following button  description
    '                               position1=button label first char unique
    '                               position2=tabstop initial character
    'Must have a two character string, orginial button even if nothing else
    'specified, last optional part must have a dash with something to right of the dash.
    'Before setting to true must have calling program check that it is
    'definitely okay to close form.
    Dim sOtherYes As String = ""
    ''' <summary>
    ''' An empty caption means the standard Yes or No caption and the Y or N key. A set caption
    ''' switches the shortcut to the caption's first letter.
    ''' </summary>
    Dim sOtherNo As String = ""
    ''' <summary>
    ''' FormMessageBox_Closing cancels every close while this is False, so the window box only works
    ''' once a button or default has set a result.
    ''' </summary>
    Dim bOkayToClose As Boolean = False
    ''' <summary>
    ''' In OK mode btnYes serves as the OK button.
    ''' </summary>
    Dim bIsOKinuse As Boolean = False

    Private Sub psubclose()

        ' Must be set before Close, or the Closing handler cancels it.
        bOkayToClose = True
        Me.Close()

    End Sub
    Private Sub psubFocus()
        'needed when using the start-up form/splash screen with
        'the timer which both appear at launch.

        Me.Focus()

    End Sub
    Private Sub FormMessageBox_Load(ByVal sender As Object,
    ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sLetterList As String
        Dim smListParts() As String 'array
        Dim lNumberchars As Integer
        Dim nHalfway As Double
        Dim sDefaultButton As String
        Dim siocollection As New ArrayList

        Icon = ModForm.Icon
        ModColor.psubModColorSetControlColors(Me)
        If bmUse2019ColorScheme Then
            BackColor = ModColor.FColors.Label2019Color.BackColor

            lblsize.ForeColor = ModColor.FColors.Label2019Color.ForeColor
            Lblprint.ForeColor = ModColor.FColors.Label2019Color.ForeColor

            ' this screen is strange - not sure why developed this way - strange.
            Lblprint.Visible = False
            With btnYes
            End With
            With btnNo
            End With
            With btnCancel
            End With

        End If

        siocollection.AddRange(Me.Controls)
        ModForm.qsubSetControls(siocollection)
        siocollection = New ArrayList

        'SIZE FORM ACCORDING TO LENGTH OF MESSAGE

        Text = smMsgBox(1)
        'put the message into the richtext box
        psubModDocCreateRichTextBox(RTB1, True, Trim(smHelpDescription))

        sLetterList = UCase(smMsgBox(2))
        If InStr(sLetterList, "-") > 0 Then
            ' For example "yn-sure-no way" gives letters "YN", a Yes caption of "Sure" and a No
            ' caption of "No way". The whole string was uppercased above, so captions always come
            ' out capitalised and then lower case.
            smListParts = Split(sLetterList, "-", -1, CompareMethod.Text)
            sLetterList = smListParts(0)
            If UBound(smListParts) > 0 Then
                If Trim(smListParts(1)) = "" Then
                Else
                    'here we need the title record
                    'it is possible that they ask for one thing and not the other - yes no
                    'y-Sure/-No right/-Cancel that I know of.
                    sOtherYes = UCase(smListParts(1).Substring(0, 1))
                    ' A one-letter caption has no remainder to lowercase.
                    If Len(smListParts(1)) > 1 Then
                        sOtherYes = sOtherYes &
                                    LCase(smListParts(1).Substring(1))
                    End If
                End If
                If UBound(smListParts) > 1 Then
                    If Trim(smListParts(2)) = "" Then
                        'if nothing assume
                    Else
                        sOtherNo = UCase(smListParts(2).Substring(0, 1))
                        If Len(smListParts(2)) > 1 Then
                            sOtherNo = sOtherNo &
                                        LCase(smListParts(2).Substring(1))
                        End If
                    End If
                End If
            End If
        End If

        sDefaultButton = ""
        If Trim(smMsgBox(3)) = "" Then
        Else
            sDefaultButton = Trim(UCase(smMsgBox(3)))
            ' Only a single letter counts as a default; anything longer is dropped.
            If Len(sDefaultButton) > 1 Then
                'ignore entry it is useless and represents an error in logic
                sDefaultButton = ""
            End If
            If sDefaultButton = "" Then
                'lets move default button as focus
                'start with just yes for time being
                Tbox1.TabStop = True
                ' Only reached when smMsgBox(3) held more than one character. The hidden Tbox1
                ' then takes first focus until a button is entered.
                Tbox1.TabIndex = 0
            End If

        End If
        'find default button with previous routine

        If InStr(sLetterList, "O") > 0 Or
        InStr(sLetterList, "K") > 0 Then
            'early 2012
            btnYes.Visible = True
            btnYes.Text = "&OK"
            bIsOKinuse = True
            'ensure set to proper area on MessageBox when use
            bOkayToClose = True
            ' smMsgBox(1) held the title and was already copied to Text, so it can now hold the
            ' result. An OK click or the window box returns "Y", but the O key returns "O", so
            ' callers must accept both.
            smMsgBox(1) = "Y"
            'move tabstop (focus) to the appropriate area
            btnYes.TabIndex = 0
            btnYes.Focus()
            btnNo.TabIndex = 1
            btnCancel.TabIndex = 2
            'exit routine something smMsgBox(1) should be "y" if clicked OK
        Else

            ' Measures the raw string including any caption parts, so any list longer than one
            ' character shows the keyboard hint.
            If Len(smMsgBox(2)) > 1 Then
                LabelPressLetter.Visible = True
            End If
            If InStr(sLetterList, "Y") > 0 Then
                btnYes.Visible = True
                If InStr(sDefaultButton, "Y") > 0 Then
                    smMsgBox(1) = "Y"
                    bOkayToClose = True
                End If
                If sOtherYes <> "" Then
                    btnYes.Text = "&" & sOtherYes
                End If
            End If
            If InStr(sLetterList, "N") > 0 Then
                btnNo.Visible = True
                If InStr(sDefaultButton, "N") > 0 Then
                    smMsgBox(1) = "N"
                    bOkayToClose = True
                End If
                If sOtherNo <> "" Then
                    btnNo.Text = "&" & sOtherNo
                End If
            End If
            If InStr(sLetterList, "C") > 0 Then
                btnCancel.Visible = True
                bOkayToClose = True
                ' Runs after the Yes and No defaults, so whenever Cancel is shown the preset
                ' result is "C" and closing by the window box returns Cancel.
                smMsgBox(1) = "C"
                If InStr(sDefaultButton, "C") > 0 Then
                    'defaults to cancel
                End If
            Else
                ' Without Cancel the window box is removed; the form then closes only through a
                ' button, a key or a preset default.
                ControlBox = False
            End If
        End If


        'MAKE THE FORM BIG ENOUGH FOR THE TEXT - (ABOUT-200)
        lNumberchars = Len(smHelpDescription)
        ' With 200 added, the thresholds below match text under 300, 600, 1000 and 1300
        ' characters. For example, 450 characters gives 650 and a 550 by 300 form.
        lNumberchars += 200
        ' Cleared only after measuring and after the text was loaded into RTB1 above, so the next
        ' message starts empty.
        smHelpDescription = ""
        If lNumberchars < 200 Then
            lblsize.Visible = False
            Lblprint.Visible = False
            Me.Height = Me.MinimumSize.Height
            Me.Width = Me.MinimumSize.Height
            'small text, takes away vertical scroll bar
            Tbox1.ScrollBars = ScrollBars.None
        ElseIf lNumberchars < 500 Then
            '3-4 line message
            lblsize.Visible = False
            Lblprint.Visible = False
            Me.Height = 250
            Me.Width = 450
        ElseIf lNumberchars < 800 Then
            lblsize.Visible = False
            Lblprint.Visible = False
            Me.Height = 300
            Me.Width = 550
        ElseIf lNumberchars < 1200 Then
            'aleady sizeable
            Me.Height = 400
            Me.Width = 650
        ElseIf lNumberchars < 1500 Then
            'aleady sizeable
            Me.Height = 450
            Me.Width = 750
        ElseIf ModForm.qfunWin7 Then
            ' Falls back to the smaller size if the large one cannot be applied.
            Try
                Me.Height = 600
                Me.Width = 1200
            Catch
                Me.Height = 500
                Me.Width = 750
            End Try
        Else
            'aleady sizeable
            Me.Height = 500
            Me.Width = 750
        End If
        ' A lone OK or Yes takes the middle slot that No would use.
        If btnNo.Visible = False And btnCancel.Visible = False Then
            'center the only button to use (ok or yes)
            btnYes.Left = btnNo.Left
        End If
        ' This is half of the button width minus the gap between Yes and No. With 94 wide buttons
        ' and a 2 gap it gives (94 - 2) / 2 = 46.
        nHalfway = CDbl(btnYes.Width) + CDbl(btnYes.Left + btnYes.Width - btnNo.Left)
        nHalfway = nHalfway / 2
        ' With two buttons, shifting by the half offset centres them. With Yes and Cancel, both
        ' move toward the empty No slot.
        If btnCancel.Visible = False And btnNo.Visible Then
            btnYes.Left += CInt(nHalfway)
            btnNo.Left += CInt(nHalfway)
        ElseIf btnCancel.Visible And btnNo.Visible = False Then
            btnYes.Left += CInt(nHalfway)
            btnCancel.Left -= CInt(nHalfway)
        Else
            'center yes and no - trying to center everything looks really bad
        End If
        Lblprint.Text = "( to view on Help screen, " &
                        ModData.smMouseRightClick & " inside display area )"

        'SET WHAT EACH BUTTON DOES (COMMAND BUTTON  VISIBLE  TOOLTIP
        If LabelPressLetter.Visible Then
            Lblprint.Visible = False
        End If
        With ToolTip1
            .SetToolTip(btnYes, " Click to respond " &
            btnYes.Text.Replace("&", ""))
            .SetToolTip(btnNo, " Click to respond " &
            btnNo.Text.Replace("&", ""))
            .SetToolTip(btnCancel, " Click to cancel.  No decision. ")
        End With
        'NOW SET WHERE THE FOCUS IS AND TABINDEX ON THE VARIOUS BUTTONS
        Try
            Me.Focus()
            ' The tab order follows the default so Tab starts from the focused button. An empty
            ' default leaves the order as set above.
            Select Case UCase(sDefaultButton)
                Case "O", "K", "Y"
                    btnYes.TabIndex = 0
                    btnNo.TabIndex = 1
                    btnCancel.TabIndex = 2
                    btnYes.Focus()
                Case "N"
                    btnNo.TabIndex = 0
                    btnYes.TabIndex = 2
                    btnCancel.TabIndex = 1
                    btnNo.Focus()

                Case "C"
                    btnCancel.TabIndex = 0
                    btnYes.TabIndex = 1
                    btnNo.TabIndex = 2
                    btnCancel.BringToFront()
                    btnCancel.Focus()

            End Select
        Catch
            'no problem let it drift, keep opening
        End Try
        Try
            ModForm.qsubPBarEndThread2014()
        Catch ex As Exception
            MsgBox("msgbox error")
            ex.ToString()
        End Try

        If bmMarketing Then
            RTB1.ReadOnly = False
        End If
    End Sub
    Private Sub FormMessageBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        smKeyDown = e.KeyCode
        ' A set caption's first letter that no standard letter key takes goes to the caption routine.
        Select Case If(pfunIsCaptionKey(e), Keys.None, e.KeyCode)
            ' Alt alone does nothing here.
            Case 18 'alt button
            Case Keys.Y
                'yes or more specifically yes to mean like "read instructions"
                If btnYes.Visible = True And sOtherYes = "" Then
                    smMsgBox(1) = "Y"
                    psubclose()
                End If
            Case Keys.N
                If btnNo.Visible = True And sOtherNo = "" Then
                    smMsgBox(1) = "N"
                    psubclose()
                End If
            Case Keys.O
                If bIsOKinuse Then
                    'maybe should always allow this?  when I originally designed maybe not.
                    smMsgBox(1) = "O"
                    psubclose()
                End If
            Case Keys.C
                If btnCancel.Visible Then
                    smMsgBox(1) = "C"
                    psubclose()
                End If
            Case Keys.Escape
            Case Else
                ' KeyCode names letters as a single capital, so only a caption starting with a
                ' letter can match.
                If sOtherYes = "" Then
                    'no routine here
                Else
                    'enter routine if what is there is unique
                    If UCase(e.KeyCode.ToString) =
                    UCase(sOtherYes.Substring(0, 1)) Then
                        smMsgBox(1) = "Y"
                        psubclose()
                    End If
                End If
                If sOtherNo = "" Then
                    'no routine here
                Else
                    'enter routine if what is there is unique
                    If UCase(e.KeyCode.ToString) =
                    UCase(sOtherNo.Substring(0, 1)) Then
                        smMsgBox(1) = "N"
                        psubclose()
                    End If
                End If
        End Select

    End Sub
    Private Function pfunIsCaptionKey(ByVal e As System.Windows.Forms.KeyEventArgs) As Boolean
        ' True when the key is the first letter of a set Yes or No caption and the standard
        ' letter key would do nothing, so a shown Cancel or OK button keeps its letter.
        Select Case e.KeyCode
            Case Keys.Y
                If btnYes.Visible = True And sOtherYes = "" Then Return False
            Case Keys.N
                If btnNo.Visible = True And sOtherNo = "" Then Return False
            Case Keys.O
                If bIsOKinuse Then Return False
            Case Keys.C
                If btnCancel.Visible Then Return False
        End Select
        Return (sOtherYes <> "" AndAlso UCase(e.KeyCode.ToString) = UCase(sOtherYes.Substring(0, 1))) OrElse
               (sOtherNo <> "" AndAlso UCase(e.KeyCode.ToString) = UCase(sOtherNo.Substring(0, 1)))
    End Function
    Private Sub btnYes_Click(ByVal sender As Object,
    ByVal e As System.EventArgs) Handles btnYes.Click
        smMsgBox(1) = "Y"
        psubclose()
    End Sub
    Private Sub btnNo_Click(ByVal sender As Object,
    ByVal e As System.EventArgs) Handles btnNo.Click
        smMsgBox(1) = "N"
        psubclose()
    End Sub
    Private Sub btnCancel_Click(ByVal sender As Object,
    ByVal e As System.EventArgs) Handles btnCancel.Click
        smMsgBox(1) = "C"
        psubclose()
    End Sub

    Private Sub FormMessageBox_Closed(ByVal sender As Object,
    ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Only forms that reached an allowed close are passed on to ModForm.
        If bOkayToClose Then
            psubclose()
            ModForm.New22October2014_Closed(Me, New EventArgs)
        End If
    End Sub
    Private Sub ContextMenu1_Popup(ByVal sender As Object,
    ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        'qcontextmenu1-right click
        Dim sMenuTitle As String
        Dim visiblegroup As System.Windows.Forms.Control
        ' The menu is rebuilt on every popup so item visibility matches the buttons shown right
        ' now.
        Dim qMenu1 As New ContextMenu
        Dim qvisibleMenuItems As Menu.MenuItemCollection
        Dim bAmIABox As Boolean

        visiblegroup = ContextMenu1.SourceControl
        ' SourceControl can be Nothing, so the message area is assumed.
        If visiblegroup Is Nothing Then
            visiblegroup = RTB1
        ElseIf ModForm.qfunWasIClicked(RTB1) Then
            visiblegroup = RTB1
        End If

        qvisibleMenuItems = qMenu1.MenuItems
        bAmIABox = ModForm.qfunAmIABox(visiblegroup)
        sMenuTitle = "Yes      "
        If sOtherYes <> "" Then
            sMenuTitle = sOtherYes
        End If
        If bIsOKinuse Then
            sMenuTitle = "OK.  Close screen"
        End If
        ' Menu items call the same handlers as the buttons, so they return the same results.
        qvisibleMenuItems.Add(sMenuTitle, AddressOf btnYes_Click).Visible = btnYes.Visible
        sMenuTitle = "No"
        If sOtherNo <> "" Then
            sMenuTitle = sOtherNo
        End If
        qvisibleMenuItems.Add(sMenuTitle, AddressOf btnNo_Click).Visible = btnNo.Visible
        qvisibleMenuItems.Add("Cancel      ", AddressOf btnCancel_Click).Visible = btnCancel.Visible
        If bmMarketing Then
            qvisibleMenuItems.Add("-")
            qvisibleMenuItems.Add("Marketing ....")
            qvisibleMenuItems.Add("&Marketing Screen", AddressOf psubShowMarketing_click)
        End If


        'ensure need to add for box
        If bAmIABox Then
            Try
                qvisibleMenuItems.Add("-")
                ModForm.qMenu = New ContextMenu
                ModForm.qMenu.MenuItems.Clear()
                ModForm.QsubBoxMenuAddTo(qMenu1)


            Catch
                ' If adding the box items fails, the shown menu is cleared and the rebuilt items
                ' are not applied.
                ContextMenu1.MenuItems.Clear()
                Exit Sub
            End Try

        End If

        qvisibleMenuItems = Nothing

        'enter routine to set all hotkeys and ensure unique
        ModForm.qsubAreMenusIdentical(ContextMenu1, qMenu1)
        psubFocus()

    End Sub

    Private Sub FormMessageBox_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' Blocks closes that did not set a result, including Alt+F4 and the window box.
        If bOkayToClose = False Then
            e.Cancel = True
        End If
    End Sub


    Private Sub FormMessageBox_Click(sender As Object, e As EventArgs) Handles Me.Click

        psubFocus()
    End Sub
    Private Sub btnYes_Enter(sender As Object, e As EventArgs) Handles btnYes.Enter
        btnYes.FlatStyle = FlatStyle.Standard
        btnNo.FlatStyle = FlatStyle.Popup
        btnCancel.FlatStyle = FlatStyle.Popup
        ' Once any button has focus, Tbox1 leaves the tab order again.
        Tbox1.TabStop = False
        Tbox1.TabIndex = 99
    End Sub
    Private Sub btnno_Enter(sender As Object, e As EventArgs) Handles btnNo.Enter
        btnNo.FlatStyle = FlatStyle.Standard
        btnYes.FlatStyle = FlatStyle.Popup
        btnCancel.FlatStyle = FlatStyle.Popup
        Tbox1.TabStop = False
        Tbox1.TabIndex = 99
    End Sub
    Private Sub btncancel_Enter(sender As Object, e As EventArgs) Handles btnCancel.Enter
        btnCancel.FlatStyle = FlatStyle.Standard
        btnNo.FlatStyle = FlatStyle.Popup
        btnYes.FlatStyle = FlatStyle.Popup
        Tbox1.TabStop = False
        Tbox1.TabIndex = 99
    End Sub
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean

        Dim nReturnvalue As Boolean

        smKeyDown = keyData.ToString
        Select Case UCase(smKeyDown)

            Case "RIGHT", "UP", "DOWN", "LEFT"
                'don't allow movement in this matrix
                SendKeys.Send("{Tab}")

                nReturnvalue = True
            ' Alt pressed alone arrives as "Menu, Alt"; swallowing it stops the system menu from
            ' taking focus.
            Case "MENU, ALT"
                nReturnvalue = True
            Case Else
                nReturnvalue = False
        End Select
        Return nReturnvalue
    End Function
    Private Sub FormMessageBox_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Try
            With RTB1
                .Width = Me.Width - 4
                ' RTB1 is docked to the top, so 110 is left below it for the buttons and labels.
                .Height = Me.Height - 110
                .Refresh()
            End With
            ' The buttons keep their designed distance to the bottom (their anchor), which Mono does
            ' not keep for controls still hidden when qfunMsgBox sizes the form before showing it.
            For Each c As Control In New Control() {btnYes, btnNo, btnCancel}
                c.Top = ClientSize.Height - 43
            Next
            LabelPressLetter.Top = ClientSize.Height - 17

        Catch
            'no routine here because error is no machine can not keep up.
        End Try
    End Sub
    Private Sub RTB1_MouseDown(sender As Object, e As MouseEventArgs) Handles RTB1.MouseDown
        If e.Button = MouseButtons.Left Then
            Try
                ModForm.qsubRTBGetNextLink(RTB1.SelectionStart, RTB1)
            Catch
            End Try
        End If
    End Sub
    Private Sub btnYes_MouseEnter(sender As Object, e As EventArgs) Handles btnYes.MouseEnter, btnNo.MouseEnter, btnCancel.MouseEnter
        psubModColorMouseEnter(sender)
    End Sub
    Private Sub btnYes_MouseLeave(sender As Object, e As EventArgs) Handles btnYes.MouseLeave, btnNo.MouseLeave, btnCancel.MouseLeave
        psubModColorSetAControlColor(sender, "")
    End Sub
    Private Sub psubShowMarketing_click(sender As Object, e As EventArgs)
        Dim FrmLocal As New FormMarketingRTB
        FrmLocal.ShowDialog(Me)
        ' A form shown with ShowDialog is only hidden on close, so it is disposed here.
        FrmLocal.Dispose()
    End Sub
End Class
