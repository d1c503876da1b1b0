' Lets the user choose which field columns the Record Listing screen shows, and in what order, by
' building a comma-separated list of field numbers in TextBox1. On load the form lays out its
' controls, builds its menu and fills ListView1 with the available field numbers; each click on a
' row appends that number to the text box. F4 validates the text and writes it to the shared
' smSetupEditTheirLVColumns before closing, while Escape restores smHelpDescription and closes
' without writing. Keys, labels, the main menu and the context menu all route to the same psubF1,
' psubf4 and psubEscape routines.
Imports System.Windows.Forms.ContextMenu
Imports System.Windows.Forms.Menu
Imports System.Windows.Forms.MenuItem

Public Class FormSetupEditColumns
    Inherits MasterForm

    ''' <summary>
    ''' Controls passed to qsubMoveCursor after the quick-help screen closes; filled in Load with
    ''' the F1, F4 and Escape labels.
    ''' </summary>
    Dim alMoveCursorArray As ArrayList
    ''' <summary>
    ''' Captured when the form instance is created, so psubEscape can put smHelpDescription back to
    ''' its value from before this form opened.
    ''' </summary>
    Dim sIWasHelpDescription As String = smHelpDescription

    Private Sub psubMyMainMenu()
        Dim myMainMenu As New MainMenu()
        With myMainMenu.MenuItems
            .Add(ModForm.MainMenu1.MenuItems(0).Text)
            ' Exit is appended to the first menu, whose caption is copied from ModForm's main
            ' menu, and is wired to the same handler as the Escape label.
            myMainMenu.MenuItems(myMainMenu.MenuItems.Count - 1).MenuItems.Add("E&xit (Escape)", AddressOf btnEscape_Click)
            .Add(WBarEdit)
            .Add("&Help")
            With myMainMenu.MenuItems(myMainMenu.MenuItems.Count - 1).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")
                .Add("&Enlarge Help display", AddressOf btnf1_Click)
                .Add("-")
                .Add(WBarAbout)
            End With
        End With
        ' The menu is cleared before merging, so MainMenu1 ends up holding only the menus built
        ' above.
        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(myMainMenu)
    End Sub
    Private Sub psubInitialize()
        RTB1.Text = ""
        psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())
        TextBox1.Text = smSetupEditTheirLVColumns
        ' Only fields with a nonzero iaFLen entry are offered, and field 30 is never listed.
        For i = 1 To imMaxFields
            If i <> 30 Then
                If iaFLen(i) <> 0 Then
                    Dim lvi As New ListViewItem(CType(i, String))
                    lvi.SubItems.Add(saFName(i))
                    ModInvokeListViewAddItem(ListView1, lvi)
                End If
            End If
        Next
        ' Notes appear as an "N" row only when additional reporting is on; psubf4 accepts "N" on
        ' the same basis.
        If bmAdditionalReporting = True Then
            Dim lvi As New ListViewItem("N")
            lvi.SubItems.Add("Notes")
            ModInvokeListViewAddItem(ListView1, lvi)
        End If
    End Sub
    ''' <summary>
    ''' Builds the formatted help text shown in RTB1 and reused by psubF1. The Notes sentences
    ''' appear only with additional reporting, and the calculated-fields section is left out when
    ''' smAPPU is "LSQ".
    ''' </summary>
    Private Function pfunRTB1Text() As String
        Dim s As String
        s = cmBold & cmGreen & "Create your own Record Listing screen field columns and their display order." & smFeed
        s += "     If the above Columns box is ""blank"", system default field columns will be used." & smFeed
        s += smFeed
        s += "Setting your own columns will override ""View all fields"" display choice"
        If bmAdditionalReporting = True Then
            s += " and ""Display Notes"""
        End If
        s += "." & smFeed
        s += smFeed
        s += cmBold & cmGreen & "To create your own column display:" & smFeed
        s += "Click a field number listed at the left for auto insertion." & smFeed
        s += "     Use a single click to select a field (double clicking will insert twice)." & smFeed
        s += "Or, click the Columns box and enter field numbers." & smFeed
        s += "     Enter each field number followed by a comma ("","") to separate field numbers." & smFeed
        s += "     Example:  1,2,7,9,26" & smFeed
        s += "The order in which field numbers appear in the Columns box determines their left to right column order." & smFeed
        s += cmItalic & cmFont08 & "     (Action and ID number always occupy the the Record Listing screen's first two columns)" & smFeed
        s += "The same field number can be included more than once." & smFeed
        If bmAdditionalReporting = True Then
            s += "    To display Notes, use ""N"" in lieu of a field number." & smFeed
        End If
        s += smFeed
        s += "To undo/edit a selection, click the Columns box, edit accordingly." & smFeed
        s += "     As mentioned above, erase all field numbers to use system default display." & smFeed
        s += smFeed
        s += "When done, click ""Finished  F4""." & smFeed
        s += "     If changes have been made, the system will save those changes upon Finishing." & smFeed
        s += "     Changes are always saved.  Saving is not tied to whether or not Master File changes are saved." & smFeed
        s += "Click Escape to exit without saving any changes." & smFeed
        s += smFeed
        s += smFeed
        If smAPPU = "LSQ" Then
            'dont show
        Else
            s += "Calculated fields:" & smFeed
            s += "Fields 23 through 29 will display values ""as of"" the most recent Monthly Posting." & smFeed
            s += smFeed
        End If

        Return s
    End Function
    Private Sub psubF1()
        ' The wait cursor covers the quick-help call; the cursor is then moved among the F1, F4
        ' and Escape labels.
        Cursor = Cursors.WaitCursor
        ModForm.qsubQuickHelp("Viewing on Help screen" & smFeed & smFeed & pfunRTB1Text())
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub
    Private Sub psubEscape()
        smHelpDescription = sIWasHelpDescription
        psubclose()
    End Sub
    ''' <summary>
    ''' Validates TextBox1 and stores the normalized list. A blank box skips all checks, so an empty
    ''' string is stored, which the help text describes as using the system default columns.
    ''' </summary>
    Private Sub psubf4()
        Dim sReturn As String = ""
        Dim s As String = TextBox1.Text
        Dim bIsOK As Boolean = True
        Dim sMsg As String = ""
        Dim iTemp As Integer = 0
        If Trim(s) <> "" Then
            ' This loop runs exactly once, so Exit For works as an early exit that skips the later
            ' stages after the first failed check.
            For i = 1 To 1
                Try
                    ' Spaces are removed, lowercase n becomes N, and doubled commas are collapsed
                    ' in a single pass. For example, "1, 2,,n" becomes "1,2,N".
                    s = s.Replace(" ", "").Replace("n", "N").Replace(",,", ",")
                    For iTemp = 0 To Len(s) - 1
                        ' Only digits, commas and N are allowed; every bad character is reported
                        ' before the loop exits.
                        If InStr("01234567890,N", s.Substring(iTemp, 1)) = 0 Then
                            bIsOK = False
                            sMsg += "Invalid character: " & s.Substring(iTemp, 1) & smFeed
                        End If
                    Next
                    If bIsOK = False Then Exit For
                    Dim sa() As String = Split(s, ",", , CompareMethod.Text)
                    Dim iT As Integer = 0
                    For iTemp = 0 To UBound(sa)
                        ' N and empty entries are not looked up. Every other entry must convert to
                        ' an integer whose iaFLen entry is nonzero, and any conversion or lookup
                        ' exception is reported as the same invalid-field message.
                        If sa(iTemp) <> "N" And Trim(sa(iTemp)) <> "" Then
                            Try
                                iT = CInt(sa(iTemp))
                                If iaFLen(iT) = 0 Then
                                    sMsg += "Invalid Field: " & sa(iTemp) & smFeed
                                    bIsOK = False
                                End If
                            Catch
                                sMsg += "Invalid Field: " & sa(iTemp) & smFeed
                                bIsOK = False
                            End Try
                        End If
                    Next
                    If bIsOK = False Then Exit For


                    ' The list is rebuilt so that empty entries after the first are dropped. For
                    ' example, "1,2," splits into "1", "2" and "" and comes back as "1,2".
                    sReturn = sa(0)
                    If UBound(sa) > 0 Then
                        For iTemp = 1 To UBound(sa)
                            If Trim(sa(iTemp)) <> "" Then
                                sReturn += ","
                                sReturn += sa(iTemp)
                            End If
                        Next
                    End If

                Catch
                    bIsOK = False
                    sMsg += "An error occurred." & smFeed
                End Try
            Next
        End If
        ' The stored list is written only on success; otherwise all the collected messages are
        ' shown together and the form stays open.
        If bIsOK Then
            smSetupEditTheirLVColumns = sReturn
            psubclose()
        Else
            sMsg += smFeed
            qsubOK(sMsg, "Errors were detected")
            Refresh()
        End If
    End Sub
    Private Sub psubclose()
        Close()
    End Sub


    Private Sub FormSetupEditColumns_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Text = Text & " for " & samCompanies(imCompanyNumber, 4)

        qsubSetFormSizes(Me)

        With PanelScreens
            .Left = 1
            .Top = 0
        End With

        psubModColorBlueFade(Me, PanelScreens)

        ' Every control on the form and in the panel is collected for qsubSetControls, and then
        ' salPage is reset to an empty list.
        salPage = New ArrayList
        With salPage
            .AddRange(Me.Controls)
            .AddRange(PanelScreens.Controls)
        End With
        qsubSetControls(salPage)
        salPage = New ArrayList

        modLabelInit(LabelF4, 0, True, Trim(LabelF4.Text), "", True)
        modLabelInit(LabelEsc, 0, True, Trim(LabelEsc.Text), "", True)
        modLabelInit(LabelF1, 0, True, Trim(LabelF1.Text), "", True)
        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelF1)
            .Add(LabelF4)
            .Add(LabelEsc)
        End With
        With ToolTip1
            .SetToolTip(LabelF1, " Click to view the Help box on a larger screen with option to print. ")
            .SetToolTip(LabelF4, " Click when Finished. ")
            .SetToolTip(LabelEsc, " Click to escape. " & smFeed & " No changes will be retained. ")
        End With
        ' The layout stacks the text box directly under the panel, aligns Label1 with the text
        ' box's bottom edge, puts the list below them, and places RTB1 to the right of the list
        ' with the same height.
        With TextBox1
            .Top = PanelScreens.Top + PanelScreens.Height + 2
            .BringToFront()
        End With

        With Label1
            .Top = TextBox1.Top + (TextBox1.Height - Label1.Height)
        End With

        With ListView1
            .Top = TextBox1.Top + TextBox1.Height
            .Left = PanelScreens.Left + 2
            .Height = iMyFormHeight - (TextBox1.Top + TextBox1.Height + 1)
        End With
        With RTB1
            .Top = ListView1.Top
            .Left = ListView1.Left + ListView1.Width
            .Width = Me.Width - (RTB1.Left + 2)
            .Height = ListView1.Height
            .BringToFront()
        End With


        ' The menu is built and the list filled only after the layout is set; the maximize and
        ' focus calls ignore any exception.
        psubMyMainMenu()
        psubInitialize()
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
        End Try
        Try
            RTB1.Focus()
        Catch
        End Try
    End Sub
    Private Sub FormSetupEditColumns_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' The key code is kept as its numeric text, so the cases match F1 (112), Escape (27) and
        ' F4 (115).
        smKeyDown = CType(e.KeyCode, String)
        Select Case smKeyDown
            Case "112"
                psubF1()
            Case "27"
                psubEscape()
            Case "115"
                ' F4 acts only while its label is visible, the same condition that enables the
                ' Finished item in the context menu.
                If LabelF4.Visible = True Then psubf4()
        End Select
    End Sub
    Private Sub LabelF4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF4.MouseUp
        If Not e.Button = MouseButtons.Left Then Exit Sub
        psubf4()
    End Sub
    ''' <summary>
    ''' This handler and btnEscape_Click have no Handles clause; they are reached only through the
    ''' menu items that point at them.
    ''' </summary>
    Private Sub btnf4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubf4()
    End Sub
    Private Sub LabelEsc_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelEsc.MouseUp
        If Not e.Button = MouseButtons.Left Then Exit Sub
        psubEscape()
    End Sub
    Private Sub btnEscape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubEscape()
    End Sub


    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        ' RTB1 is treated as the source when there is no source control or when qfunWasIClicked
        ' reports RTB1.
        Dim wasC As Control = ContextMenu1.SourceControl
        If wasC Is Nothing Then
            wasC = RTB1
        Else
            If qfunWasIClicked(RTB1) Then
                wasC = RTB1
            End If
        End If
        ContextMenu1.MenuItems.Clear()
        Dim cmNew As New ContextMenu
        With cmNew.MenuItems
            ' Box editing items are added only for box controls, and a failure while adding them
            ' is ignored so the Escape and Finished items still appear.
            If ModForm.qfunAmIABox(wasC) Then
                Try
                    QsubBoxMenuAddTo(cmNew)
                    .Add("-")
                Catch
                End Try
            End If

            .Add(Trim(LabelEsc.Text), AddressOf btnEscape_Click).Enabled = LabelEsc.Visible
            .Add("-")
            ' "F4" is stripped from the label text to form the menu caption.
            .Add(Trim(LabelF4.Text).Replace("F4", ""), AddressOf btnf4_Click).Enabled = LabelF4.Visible
        End With

        qsubAreMenusIdentical(ContextMenu1, cmNew)

    End Sub
    Private Sub LabelF1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp
        If Not e.Button = MouseButtons.Left Then Exit Sub
        psubF1()
    End Sub
    Private Sub btnf1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubF1()
    End Sub

    ''' <summary>
    ''' Each mouse-up appends the clicked row's first column, with a comma only if the box already
    ''' has text; "1,2" plus a click on 7 gives "1,2,7". A double click therefore inserts twice, and
    ''' any exception from the lookup is swallowed so nothing is added.
    ''' </summary>
    Private Sub ListView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseUp
        qsubGetListViewIndex(ListView1)
        Try
            Dim s As String = ListView1.Items(qIndex).SubItems(0).Text
            If TextBox1.Text <> "" Then
                TextBox1.Text += ","
            End If
            TextBox1.Text += s
        Catch
        End Try
    End Sub

    Private Sub FormSetupEditColumns_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' iT is added to the fixed 800-based positions and widths so the panel, labels and RTB1
        ' shift by the same amount.
        Dim iT As Integer = modColorfunHowWideAmI(Me)
        Try
            PanelScreens.Width = 800 + iT
            For Each c As Control In Me.Controls
                ' The first control named like the panel plus "PB", compared case-insensitively,
                ' is widened to match the panel.
                If UCase(c.Name) = UCase(PanelScreens.Name) & "PB" Then
                    c.Width = PanelScreens.Width
                    Exit For
                End If
            Next

            LabelF4.Left = 704 + iT
            LabelEsc.Left = 592 + iT

            LBar6.Left = 696 + iT

            RTB1.Width = 800 - (RTB1.Left + 2) + iT
            ' Both heights subtract the caption, menu and horizontal scroll bar heights from the
            ' form height, so RTB1 and the list stay the same height; any exception during
            ' resizing is ignored.
            RTB1.Height = Me.Height - (RTB1.Top + SystemInformation.CaptionHeight + System.Windows.Forms.SystemInformation.MenuHeight + System.Windows.Forms.SystemInformation.HorizontalScrollBarHeight)
            ListView1.Height = Me.Height - (ListView1.Top + SystemInformation.CaptionHeight + System.Windows.Forms.SystemInformation.MenuHeight + System.Windows.Forms.SystemInformation.HorizontalScrollBarHeight)
            psubListViewAddHorizontalBar(ListView1, LBar2)
        Catch
        End Try
    End Sub
End Class
