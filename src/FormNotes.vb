' Edits the notes text of one record in a Windows Forms screen. Load copies the shared string
' smmodIDNotesForOneId into TextBox1, and TextChanged then marks the notes as changed. F4 or
' Finished cleans the text and writes it back into that shared string. Escape, or any other close,
' asks for confirmation first when there are unsaved edits. Three form flags coordinate this.
' bAmILoaded separates user typing from text the code sets itself. bokaytoclose records whether
' closing is allowed. bclosingwascalledfromexit tells psubEscape that the Closing event is already
' running.
Option Explicit On
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections
Imports System.Windows.Forms

Partial Public Class FormNotes
    Inherits MasterForm

#Region " << 7/15/2015 - Notes >>"

    '<<< Note WiP requires <Line1> above <<<UnderLine>> above a Newpage
#End Region

#Region " << 7/16/2015 - Declares - Data >>"

#Region " << 7/16/2015 - Declare - Form Variables >>"
    ''' <summary>
    ''' Filled in Load with the three command labels, then passed to qsubMoveCursor after help and
    ''' printing.
    ''' </summary>
    Dim alMoveCursorArray As ArrayList
    ''' <summary>
    ''' Stays False while the code itself assigns TextBox1.Text, at load and during cleaning in
    ''' psubClose, so those assignments are not counted as user edits in TextChanged.
    ''' </summary>
    Dim bAmILoaded As Boolean = False
    ''' <summary>
    ''' Set False by the first user edit and True again by psubClose or a confirmed Escape;
    ''' psubEscape and FormNotes_Closing both read it.
    ''' </summary>
    Dim bokaytoclose As Boolean = True ' Do not attempt to close until yes

    'The way control freaks have to work with .Net
    Dim bclosingwascalledfromexit As Boolean = False

#End Region

#End Region

#Region " << 10/20/2010 - Size maximum Notes length >>"
    ' The first line of imaxFile, when it exists, gives the number of characters to accept.
    Dim imaxchar As Int32 = 3000
    ''' <summary>
    ''' The name is built from imCompanyNumber when the form is created; being a relative path,
    ''' File.Exists in Load resolves it against the current directory.
    ''' </summary>
    Dim imaxFile As String = "NotesMaster" & imCompanyNumber & "MaxChar.txt"
#End Region


#Region " << 3/15/2012 - Menus >>"

    Dim mMenuPrintNotes As MenuItem

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Builds a fresh menu and merges it into this form's MainMenu1. The first top item copies the
    ''' text of ModForm.MainMenu1's first item and holds Print, Exit and optional Marketing entries.
    ''' WBarEdit and a Help menu follow.
    ''' </summary>
    Private Sub psubMyMainMenu()
        Dim MainMenu As New MainMenu
        With MainMenu.MenuItems

            .Add(ModForm.MainMenu1.MenuItems(0).Text)

            ' The item just added is the last one, so .Count - 1 addresses the new top menu.
            With .Item(.Count - 1).MenuItems
                mMenuPrintNotes = New MenuItem("&Print Notes", _
                 New System.EventHandler(AddressOf PrintNotes_Click))
                .Add(mMenuPrintNotes)
                .Add("-")
                .Add("E&xit screen", _
            New System.EventHandler(AddressOf btnEscape_Click))

                ' The Marketing entries exist only when bmMarketing is set at the time the menu is
                ' built.
                If bmMarketing = True Then
                    .Add("-")
                    .Add("Marketing ....")
                    .Add("&Marketing Screen", _
                     New System.EventHandler(AddressOf psubShowMarketing_click))
                End If

            End With

            .Add(WBarEdit)

            .Add("&Help")
            With .Item(.Count - 1).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")
                .Add(WBarAbout)
            End With

            ' Clearing before the merge keeps menu items from being added twice.
            Me.MainMenu1.MenuItems.Clear()
            Me.MainMenu1.MergeMenu(MainMenu)


        End With

    End Sub

#End Region

#Region " << 5/2/2012 - Subs related to screen operations, buttons, quick keys  >>"

#Region " << 7/16/2015 - F1 key topic >>"
    ''' <summary>
    ''' The help topic comes from PfunModDoc with the key "F10".
    ''' </summary>
    Private Sub psubF1()

        Dim RequestedTopic As String
        Me.Cursor = Cursors.WaitCursor
        RequestedTopic = PfunModDoc("F10")
        qsubQuickHelp(RequestedTopic)
        Call ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default

    End Sub
#End Region

#Region " << 4/12/2012 - Print Notes >>"
    ''' <summary>
    ''' Fills the shared salPage list with three title lines (line marker, underline marker, and the
    ''' label text with a page marker), then the note lines. The list is handed to
    ''' ModForm.qsubPrintDocument with iTitleLines = 3.
    ''' </summary>
    Private Sub psubPrintNotes()

        Try

            Me.Cursor = Cursors.WaitCursor

            'Print has lead to trouble.

            salPage = New ArrayList
            salPage.Add("<Line1")
            salPage.Add("<UnderLine>")
            salPage.Add(LabelNotes.Text & "<Page    >")
            iTitleLines = 3

            imError = 0

            ' A selection start below zero is clamped to 0 before it is used for Substring.
            Dim iStartPosition As Integer = TextBox1.SelectionStart
            If iStartPosition < 0 Then
                iStartPosition = 0
            End If

            Dim iSelectLength As Integer = TextBox1.SelectionLength
            ' With no selection, the whole text is printed from position 0.
            If iSelectLength <= 0 Then
                iSelectLength = Len(TextBox1.Text)
                If iStartPosition > 0 Then
                    iStartPosition = 0
                End If
            End If

            If Trim(Me.TextBox1.Text) = "" Then
                salPage.Add(" ")

            Else
                Try
                    ' A selection covering the full length takes the same path as no selection.
                    ' Otherwise only the selected text is printed; for example, start 5 with
                    ' length 10 prints Substring(5, 10).
                    If iSelectLength = Len(TextBox1.Text) Then

                        ' Splitting on vbLf alone leaves the vbCr at the end of each piece; "a" &
                        ' vbCrLf & "b" gives "a" & vbCr and "b".
                        Dim sa() = Split(TextBox1.Text, vbLf, -1, CompareMethod.Text)
                        Dim ia As Int32
                        For ia = 0 To UBound(sa)
                            salPage.Add(sa(ia))
                        Next ia

                    Else
                        Dim sa() = Split(TextBox1.Text.Substring(iStartPosition, iSelectLength), vbLf, -1, CompareMethod.Text)
                        Dim ia As Int32
                        For ia = 0 To UBound(sa)
                            salPage.Add(sa(ia))
                        Next ia


                    End If

                Catch ex As Exception
                    ' If the split or Substring fails, one blank line is printed so the page still
                    ' has a body.
                    salPage.Add(" ")

                End Try

            End If

            If imError = 0 Then

                ' The shared report-printer flag is cleared only for this print; the Finally block
                ' restores it even if printing throws.
                Dim bSaveReportPrinter As Boolean = bmReportPrinter
                bmReportPrinter = False

                Try
                    Call ModForm.qsubPrintDocument(iTitleLines, "Help", False)
                Finally
                    bmReportPrinter = bSaveReportPrinter
                End Try

            End If

        Catch
            qsubOK("An error occurred trying to print Notes", "Error")

        End Try


        ' The page list is emptied whether or not printing succeeded, so the notes do not carry
        ' over into the next print.
        salPage = New ArrayList

        Call ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default

    End Sub
#End Region

#Region " << 7/19/2015 - Escape >>"
    ''' <summary>
    ''' When there are unsaved edits, asks whether to discard them. Only a returned "Y" discards;
    ''' any other answer keeps the screen open. Close is called only when allowed and not already
    ''' inside FormNotes_Closing. In that case the answer is left in bokaytoclose for the Closing
    ''' handler to read.
    ''' </summary>
    Private Sub psubEscape()
        If bokaytoclose = False Then

            Dim sMsg As String
            sMsg = "Notes have changed." & smFeed
            sMsg = sMsg & "If you Escape, changes will not be saved." & smFeed
            'If no changes were made, OK to escape. If changes were made, warn.

            sMsg = sMsg & cmItalic & cmFont08 & "(Notes will revert to what they were upon entry)" & smFeed
            sMsg = sMsg & smFeed
            sMsg = sMsg & "Are you sure you want to Escape?" & smFeed
            sMsg = sMsg & "Yes = Escape" & smFeed
            sMsg = sMsg & "No  = Stay on this screen" & smFeed
            sMsg = sMsg & smFeed

            If qfunMsgBox( _
             sMsg, _
            "Escape without saving changes to Notes?", "YN", "N", "1") _
            = "Y" Then

                ' Escape never writes smmodIDNotesForOneId, so the shared notes keep the value
                ' they had on entry.
                bmIDNotesWereChangedInFormNotes = False
                bokaytoclose = True

            Else
                bokaytoclose = False

            End If

        End If

        If bokaytoclose = True Then
            If bclosingwascalledfromexit = False Then

                Me.Close()

            End If
        End If

    End Sub
#End Region

#Region " << 5/11/2012 - done >>"
    ''' <summary>
    ''' Saves only when an edit happened. Line breaks are swapped for smdot, the remaining text runs
    ''' through modfunRemoveMOSTExcelCharacters, and then the breaks are swapped back, so the breaks
    ''' survive the character removal. bAmILoaded is False around the assignment so it is not
    ''' treated as a new edit.
    ''' </summary>
    Private Sub psubClose()

        'IF CHANGES, SAVE

        If bmIDNotesWereChangedInFormNotes = True Then
            Dim smToAdd As String

            If Trim(TextBox1.Text) <> "" Then
                'Appears no way to handle vbLf carriage returns
                bAmILoaded = False
                Dim sDotted As String = Trim(TextBox1.Text).Replace(smFeed, smdot)
                sDotted = modfunRemoveMOSTExcelCharacters(sDotted)
                '8/30/2022
                'The last one resolves the pipe problem, they display as spaces.
                TextBox1.Text = sDotted.Replace(smdot, smFeed)
                bAmILoaded = True
            End If
            ' VB Trim removes spaces only, so trailing carriage returns remain here and are
            ' handled by the loop below.
            smmodIDNotesForOneId = Trim(TextBox1.Text)

            ' Three vbCrLf pairs make six characters. While the text is longer than six and ends
            ' with them, one pair (two characters) is cut. For example, "abc" plus four pairs (11
            ' characters) becomes 9, then 7 characters, then stops, leaving two trailing pairs.
            smToAdd = vbCrLf & vbCrLf + vbCrLf
            Try
                Dim ia As Int32 = Len(smToAdd)

                'Remove trailing returns
                Do Until Len(smmodIDNotesForOneId) <= ia

                    If smmodIDNotesForOneId.Substring(Len(smmodIDNotesForOneId) - ia, ia) = smToAdd Then
                        smmodIDNotesForOneId = smmodIDNotesForOneId.Substring(0, Len(smmodIDNotesForOneId) - 2)

                    Else
                        Exit Do

                    End If
                Loop

                'Don't save anything if it is all returns, we're making ... disappear.
                If Trim(smmodIDNotesForOneId) <> "" AndAlso
                Trim(smmodIDNotesForOneId.Replace(smFeed, "").Replace(" ", "")) = "" Then
                    ' Text made only of smFeed sequences and spaces is stored as empty rather than
                    ' as blank lines.
                    smmodIDNotesForOneId = ""

                End If

            Catch
            End Try

        End If


        ' Setting the flag before Close lets FormNotes_Closing pass without prompting.
        bokaytoclose = True

        Me.Close()

    End Sub
#End Region

#End Region

#Region " << 9/21/2010  FormNotes_Load >>"
    ''' <summary>
    ''' Setup order matters: layout, labels, menus and the length limit come first. The text is
    ''' loaded next, and bAmILoaded becomes True last, so filling the box does not mark the notes
    ''' changed.
    ''' </summary>
    Private Sub FormNotes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

#Region " << 6/29/2011 - Colors, size and screen labels >>"
        Call ModColor.psubModColorSetControlColors(Me)
        ' The "ACR" application value gets a larger window, to fit the funding help label shown at
        ' the end of Load.
        If smAPPU = "ACR" Then
            Me.Height = 500
            Me.Width = 700
        Else
            Me.Height = 400
            Me.Width = 600
        End If

        Call modLabelInit(LabelF1, 0, True, Trim(LabelF1.Text), "", True)

        Call modLabelInit(LabelF4, 0, True, Trim(LabelF4.Text), "", True)

        Call modLabelInit(LabelEsc, 0, True, Trim(LabelEsc.Text), "", True)

#Region " << Below the Screen options >>"
        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelF1)
            .Add(LabelEsc)
            .Add(LabelF4)
        End With
#End Region

        With PanelScreens
            .Top = 0
            .Left = 1
            Call ModColor.psubModColorBlueFade(Me, PanelScreens)
            .Width = Me.Width
        End With

        With ToolTip1
            ToolTip1.SetToolTip(LabelF1, " Opens the Help system with information regarding the Notes file. ")
            ToolTip1.SetToolTip(LabelF4, " Save changes and close this screen.")
            ToolTip1.SetToolTip(LabelEsc, " Exit as if you had never been here. Any changes will be ignored.")
        End With

        LabelNotes.Left = 4
        ' Each control is stacked under the one above: panel, then LabelNotes, then TextBox1.
        LabelNotes.Top = PanelScreens.Top + PanelScreens.Height
        LabelNotes.Text = "Notes about ID " & samRecord(30) & "   " & samRecord(1)

        TextBox1.Left = 4
        TextBox1.Top = LabelNotes.Top + LabelNotes.Height

#End Region

#Region " << 3/15/2012 - Menus >>"
        Call psubMyMainMenu()
#End Region

#Region " << 10/20/2010 - Size maximum Notes length >>"
        'But read from file if the file is there

        Dim iDefaultMaxChar As Int32 = imaxchar
        ' Reads the first value of the file as the limit. Any read or conversion failure restores
        ' the default of 3000.
        If System.IO.File.Exists(imaxFile) Then
            Try
                Dim saDoNotKeepIsJustOneAnyway As New ArrayList
                imaxchar = modDataFunReadAnyFile(imaxFile, "Max characters")(0)

            Catch
                imaxchar = iDefaultMaxChar

            End Try

        End If
        ' Limits of 50 or less leave MaxLength at its designer value, but imaxchar still drives
        ' the character counter.
        If imaxchar > 50 Then
            TextBox1.MaxLength = imaxchar
        End If


#End Region


#Region " << 9/21/2010 - Put data in form >>"

        ' bAmILoaded is still False here, so the assignment below does not fire the change logic.
        bmIDNotesWereChangedInFormNotes = False

        TextBox1.Text = smmodIDNotesForOneId

        ' Places the caret at the start with nothing selected.
        If Len(TextBox1.Text) > 0 Then
            TextBox1.SelectionLength = 0
            TextBox1.SelectionStart = 0
        End If

        TextBox1.SelectionLength = 0
        Call psubUpdateCharCount()

#End Region

        bAmILoaded = True

        Me.Cursor = Cursors.Default

#Region " << 3/14/2014 - ACR message about funding >>"

        'Insert something which explains funding feature.
        If smAPPU = "ACR" Then

            Dim smMsg As String
            smMsg = "A Funding will decrease " & saFName(25) & " (Payable amount)." & smFeed
            smMsg &= "To enter one or more Fundings ...." & smFeed
            smMsg &= "$$    (the $$ designates a Funding)" & smFeed
            smMsg &= "Funding description" & smFeed
            smMsg &= modfunGetDatePattern() & "    (Funded date)" & smFeed
            smMsg &= "500.00    (Funded amount)" & smFeed


            With LabelNotesText
                .Text = smMsg
                .Visible = True
                .BringToFront()

                ToolTip1.SetToolTip(LabelNotesText, " Click to close. ")

            End With


        End If
#End Region

    End Sub
#End Region

#Region " << 7/16/2015 - KeyDown >>"
    Private Sub FormNotes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown


        'Monitor the ESC button
        smKeyDown = e.KeyCode

        ' The key code is compared as its number text: 27 is Escape, 112 is F1 and 115 is F4.
        Select Case smKeyDown
            Case "27"
                'Escape
                Call psubEscape()
                Exit Sub

            Case "112"
                'F1
                Call psubF1()
                Exit Sub

            Case "115"
                'F4
                If LabelF4.Visible = True Then
                    Dim ea As New System.EventArgs
                    btnf4_Click(sender, ea)
                End If

        End Select


    End Sub
#End Region

#Region " << ContextMenu 11/22/2013 >>"
    ''' <summary>
    ''' Rebuilds the context menu on every popup. Box edit entries come first, when the source is a
    ''' box and, outside RTB mode, is also the active control. Print, Escape and Finished follow. If
    ''' adding the box entries fails, the menu is left empty.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As System.Object, _
ByVal e As System.EventArgs) Handles ContextMenu1.Popup

        ' Get the control that is displaying this context menu.
        Dim sourceControl As Control = ContextMenu1.SourceControl
        If sourceControl Is Nothing Then
            ' The menu can be opened from code, with no source control, so TextBox1 is used as the
            ' source.
            sourceControl = TextBox1   '' 11/22/2013 added for programatically opening Notes.
        End If
        ContextMenu1.MenuItems.Clear()

        ''Create menu for Box
        ''Will be adding a seperator line ----- and the print menu.
        ''If menu is storing box menu, user may want to print from other menu.
        Dim MNU As New ContextMenu
        With MNU.MenuItems
            'Add some items
            Dim bIsSourceABox As Boolean = ModForm.qfunAmIABox(sourceControl)

            'If a box, but not an Rtb see if rtb is Active
            If bIsSourceABox = True AndAlso bmRTB = False Then
                If Not Me.ActiveControl Is sourceControl Then
                    bIsSourceABox = False
                End If
            End If

            If bIsSourceABox = True Then
                Try
                    qMenu = New ContextMenu
                    qMenu.MenuItems.Clear()
                    Call QsubBoxMenuAddTo(MNU)

                    .Add("-")

                Catch
                    ContextMenu1.MenuItems.Clear()
                    Return

                End Try

            End If

            .Add("Print Notes", New System.EventHandler(AddressOf PrintNotes_Click))
            .Add("-")


            ' Escape and Finished are enabled only while their screen labels are visible.
            .Add("Escape", New System.EventHandler(AddressOf btnEscape_Click)).Enabled = LabelEsc.Visible
            .Add("Finished", New System.EventHandler(AddressOf btnf4_Click)).Enabled = LabelF4.Visible

        End With

        ' The built menu is passed with ContextMenu1 to qsubAreMenusIdentical.
        Call qsubAreMenusIdentical(ContextMenu1, MNU)

    End Sub
#End Region

#Region " << 5/11/2012 - ESCape and Finished and F1 screen command buttons >>"
    ''' <summary>
    ''' Only a left-button release acts; other buttons are ignored.
    ''' </summary>
    Private Sub LabelEsc_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelEsc.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then

            Call psubEscape()

        End If

    End Sub

    Private Sub LabelF1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp

        If e.Button = Windows.Forms.MouseButtons.Left Then

            Call psubF1()

        End If

    End Sub
#End Region

    Private Sub btnEscape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call psubEscape()
    End Sub

    Private Sub btnf4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call psubClose()
    End Sub

    Private Sub PrintNotes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call psubPrintNotes()

    End Sub

    Private Sub LabelF4_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF4.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then Call psubClose()
    End Sub

#Region " << 8/9/2010 - NotesForm_Closing for forced user exit from 1st screen, must call >>"
    ''' <summary>
    ''' Covers closes that do not go through F4 or Escape. With unsaved edits, psubEscape asks the
    ''' question without calling Close again. The close is cancelled if the user chose to stay.
    ''' </summary>
    Private Sub FormNotes_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ''If user forces exit from 1st screen, ask for OK to quit

        If bokaytoclose = False Then

            'Tell psubEscape not to call Close itself, we are already closing.
            bclosingwascalledfromexit = True
            Call psubEscape()
            bclosingwascalledfromexit = False

            'Did we pass into psubEscape?
            'If so, wants to know last answer.
            If bokaytoclose = False Then

                'Stay on this screen
                e.Cancel = True

            End If

        End If

    End Sub
#End Region

#Region " << 10/12/2010 - TextBox1.Text Changed >>"
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

        ' Edits made before load finishes, or during cleaning in psubClose, are skipped here.
        If bAmILoaded = True Then

            bmIDNotesWereChangedInFormNotes = True
            bokaytoclose = False
            Call psubUpdateCharCount()

        End If

    End Sub

    ''' <summary>
    ''' The counter appears only within 500 characters of the limit. With a limit of 3000, 2600
    ''' characters show "2,600 of 3,000 characters"; 2400 characters show nothing. In marketing mode
    ''' the label is hidden.
    ''' </summary>
    Private Sub psubUpdateCharCount()
        If bmMarketing = True Then
            LabelCharCount.Visible = False
        End If
        If Len(TextBox1.Text) > imaxchar - 500 Then
            LabelCharCount.Text = _
            Format(Len(TextBox1.Text), "#,##0") & " of " & Format(imaxchar, "#,##0") & " characters"

        Else
            LabelCharCount.Text = ""

        End If


    End Sub
#End Region

#Region " << 11/8/2013 - psubShowMarketing_click >>"

    ''' <summary>
    ''' Opens the marketing screen as a modal dialog owned by this form and disposes of it once it
    ''' closes.
    ''' </summary>
    Private Sub psubShowMarketing_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm As New FormMarketingRTB
        frm.ShowDialog(Me)
        frm.Dispose()

    End Sub
#End Region

#Region " << 1/12/2014 - resize  >>"

    ''' <summary>
    ''' Lays out the controls against the new form size. Any layout exception is swallowed so
    ''' resizing never raises.
    ''' </summary>
    Private Sub FormNotes_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        Call ModColor.modColorfunHowWideAmI(Me) 'process any resize

        Try
#Region " << Process resize possibilities  >>"
            'fix panelscreens width
            For Each ctrl As Control In Me.Controls
                ' Finds a control named as PanelScreens plus "PB", ignoring case, and matches its
                ' width to the panel.
                If UCase(ctrl.Name) = UCase(PanelScreens.Name) & "PB" Then
                    ctrl.Width = PanelScreens.Width
                    Exit For
                End If
            Next

#End Region

            ' The text box fills the height below its top, less 60 pixels.
            TextBox1.Height = Me.Height - (TextBox1.Top + 60)
            PanelScreens.Width = Me.Width

            LabelNotes.Width = TextBox1.Width

            ' The F4 and Esc labels sit 10 pixels from the panel's right edge and share one Left,
            ' so they stay aligned in a column.
            LabelF4.Left = PanelScreens.Width - (LabelF4.Width + 10)
            LabelEsc.Left = LabelF4.Left

            ' The width follows the form only at or above its minimum size.
            If Me.Width >= Me.MinimumSize.Width Then
                TextBox1.Width = Me.Width - 14
            End If

            TextBox1.Refresh()

#Region " << 3/14/2014 - ACR message about funding >>"
            'Insert something which explains funding feature.
            If smAPPU = "ACR" Then

                With LabelNotesText
                    .Height = 100
                    .Width = 300
                    ' The label is kept 50 pixels from the right edge; for example, a 700-wide
                    ' form gives Left = 700 - (300 + 50) = 350.
                    .Left = Me.Width - (LabelNotesText.Width + 50)
                    .Top = PanelScreens.Top + PanelScreens.Height + 30
                End With

            End If
#End Region

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Clicking the funding help label hides it; it is shown again only by the next Load.
    ''' </summary>
    Private Sub LabelNotesText_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelNotesText.MouseUp

        LabelNotesText.Visible = False
    End Sub

#End Region


End Class
