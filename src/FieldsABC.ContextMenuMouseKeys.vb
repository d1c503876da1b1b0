' Builds the record form's right-click menu, and routes mouse clicks, double clicks and a few keys
' to the form's shared action routines. Each popup rebuilds the menu from scratch into a second
' menu, showing or enabling entries to match the on-screen function-key labels (LabelF2 to
' LabelF12, LabelEsc, LabelTips). The same psubF* and psubbtnadjust routines serve the labels, the
' menu entries and the keyboard. ProcessCmdKey turns Enter on DP1 into Tab and can send Tab into
' RTB7 from one chosen field. LabelTips also toggles an AutoPaste that writes preset values into
' boxes and saves the old ones for one undo. Changes to tboxMethod switch which term, review and
' calculated controls are visible.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports VB = Microsoft.VisualBasic
Partial Public Class FieldsABC
    Inherits MasterForm

    ''' <summary>
    ''' Runs on every popup, so the menu always reflects the form's current state: bIAmDefault,
    ''' imWhat and the visibility of the function-key labels decide which entries appear and which
    ''' are enabled.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles ContextMenu1.Popup

        ' SourceControl can be Nothing, for example when the menu opens from the keyboard. In that
        ' case, or when qfunWasIClicked reports RTB1, RTB1 is treated as the source.
        Dim ContextControl As Control = ContextMenu1.SourceControl
        If ContextControl Is Nothing Then
            ContextControl = RTB1
        ElseIf qfunWasIClicked(RTB1) Then
            ContextControl = RTB1
        End If

        ' ContextMenu1 is emptied first. Every entry below is added to the scratch ContextMenu2,
        ' which is passed along with ContextMenu1 to qsubAreMenusIdentical at the end.
        ContextMenu1.MenuItems.Clear()
        ' dont really need this but will leave it in to prevent error msg on click of Esc with a contextmenu open
        Dim ContextMenu2 As New ContextMenu
        With ContextMenu2.MenuItems
            Dim IwasABox As Boolean = ModForm.qfunAmIABox(ContextControl)
            If IwasABox = True Then
                If bmRTB = False Then ' this is an expanded notes edit box which already had a context menu
                    If Not Me.ActiveControl Is ContextControl Then
                        IwasABox = False ' this is to keep multi line boxes from showing more than 1 set of boxnavigate entries if last entry was a multi line box
                    End If
                End If
            End If
            Try
                ' While RTB7 has focus, the menu holds only the box entries from QsubBoxMenuAddTo,
                ' with qRTB pointed at RTB7 and bmRTB set. The early Exit Sub keeps every record
                ' entry below out. An exception in this block is swallowed, and the normal build
                ' continues.
                If Not Me.ActiveControl Is RTB7 Then
                Else
                    qMenu = New ContextMenu
                    qMenu.MenuItems.Clear()
                    qRTB = RTB7
                    IwasABox = False : bmRTB = True
                    QsubBoxMenuAddTo(ContextMenu2)
                    qsubAreMenusIdentical(ContextMenu1, ContextMenu2)
                    Exit Sub
                End If
            Catch
            End Try


            If Not bIAmDefault Then
                ' The Delete entry needs a non-default form, a visible LabelF6 and imWhat = 3. Its
                ' Enabled value repeats the visibility test, so it is always enabled when it is
                ' added.
                If LabelF6.Visible And imWhat = 3 Then
                    .Add("Delete - Flag record to delete", AddressOf btnF6_Click).Enabled = LabelF6.Visible
                    .Add("-")
                End If
            End If

            ' For a box source, "Get a value" follows LabelF7, then QsubBoxMenuAddTo appends the
            ' box entries. If that throws, ContextMenu1 is cleared and the handler exits before
            ' qsubAreMenusIdentical runs.
            If IwasABox = True Then
                If LabelF7.Visible Then
                    .Add("Get a value", AddressOf btnF7_Click).Enabled = LabelF7.Visible
                    .Add("-")
                End If
                If tboxCurrent.Text = Trim(aRestoreValues(imCurrent)) Then
                Else
                End If
                Try
                    ' qMenu is replaced with a fresh, empty menu before each QsubBoxMenuAddTo
                    ' call, so entries from an earlier popup are not carried over.
                    qMenu = New ContextMenu
                    qMenu.MenuItems.Clear()
                    QsubBoxMenuAddTo(ContextMenu2)
                    .Add("-")
                Catch
                    ContextMenu1.MenuItems.Clear()
                    Exit Sub
                End Try
            End If


            If Not bIAmDefault Then

                ' Notes, schedule, adjustment, allocation and help entries appear only on a
                ' non-default form while LabelF6 is hidden.
                If Not LabelF6.Visible Then

                    If LabelNotes.Visible Then
                        .Add("Edit/view Notes", AddressOf btnF2_Click)
                        .Add("-")
                    End If

                    ' The schedule caption includes modAmoType and gains "History/" when
                    ' bmCreateHistory is set. Both captions run BtnF5Calc_Click and are enabled
                    ' only while LabelF5 is visible.
                    If bmCreateHistory Then
                        .Add("View, print History/" & modAmoType & " schedule", AddressOf BtnF5Calc_Click).Enabled = LabelF5.Visible
                    Else
                        .Add("View, print " & modAmoType & " schedule", AddressOf BtnF5Calc_Click).Enabled = LabelF5.Visible
                    End If
                    .Add("-")

                    .Add("Open Adjustment F8 screen", AddressOf BtnAdjust_Click).Enabled = LabelF8.Visible
                    ' The two allocation entries exist only when bmAllocate is set. Their Enabled
                    ' state follows LabelF11 and LabelF12, the labels that open the same screens.
                    If bmAllocate Then
                        .Add("View Allocation for this record", AddressOf btnallocate_Click).Enabled = LabelF11.Visible
                        .Add("Edit Allocation Methods screen", AddressOf btnallocateEdit_Click).Enabled = LabelF12.Visible
                    End If
                    .Add("-")
                    .Add("Help: F8 Adjustment", AddressOf lblAltTerm_DoubleClick)
                    .Add("Help: Convert existing records", AddressOf lblAltAmount_DoubleClick)
                    .Add("Help: Field listing", AddressOf lblClick1_Click)
                    .Add("Help: Allocation Overview", AddressOf lblclickHelpAlloc_Click)
                    ' The Screen Tips help entry is hidden rather than disabled when LabelTips is
                    ' hidden.
                    .Add("Help: Screen Tips", AddressOf btnqtips_Click).Visible = LabelTips.Visible
                    .Add("-")

                End If
            End If

            ' Print, the optional schedule Copy (gated by MenuFileCopy.Enabled), Escape and
            ' Finished are added on every path that reaches here, including a default form.
            .Add("Print field values", AddressOf btnF9_Click)
            .Add("-")

            If MenuFileCopy.Enabled Then
                .Add("Copy " & modAmoType & " schedule", AddressOf CopyAmoSchedule_click)
                .Add("-")
            End If

            .Add("Escape", AddressOf btnEscape_Click).Enabled = LabelEsc.Visible
            .Add("Finished", AddressOf btnF4_Click).Enabled = LabelF4.Visible

        End With

        qsubAreMenusIdentical(ContextMenu1, ContextMenu2)

    End Sub
    ''' <summary>
    ''' Only the left button opens the navigation message. Other buttons do nothing here.
    ''' </summary>
    Private Sub lblNavigate_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblNavigate.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            qMsgBoxNavigate_Click(sender, New EventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Menu target that shares psubbtnadjust with LabelF8's mouse-up, so both open the adjustment
    ''' screen the same way.
    ''' </summary>
    Private Sub BtnAdjust_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubbtnadjust()
    End Sub

    Private Sub tboxDesc_MouseDown(sender As Object, e As MouseEventArgs) Handles tboxDesc.MouseDown
        ' When imWhat is 3, a mouse press on tboxDesc resets its color through
        ' psubModColorSetAControlColor with an empty second argument.
        If imWhat = 3 Then
            psubModColorSetAControlColor(tboxDesc, "")
        End If
    End Sub

    ''' <summary>
    ''' The bAmILoaded guard keeps text set during loading from counting as an edit. After loading,
    ''' only the first change shows LabelF4 and sets bmChanged. Later changes find bmChanged already
    ''' True and do nothing.
    ''' </summary>
    Private Sub tboxDONOTDOTHISDesc_TextChanged(sender As System.Object, e As System.EventArgs)
        If bAmILoaded Then
            If bmChanged = False Then
                LabelF4.Visible = True
                bmChanged = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' A left click on the form background closes the LV1 list through PsubF5Clear and the qlblRTB
    ''' help through psubHelpDouse, each only while it is visible.
    ''' </summary>
    Private Sub Fields_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If LV1.Visible = True Then
                PsubF5Clear()
            End If
            If qlblRTB.Visible = True Then
                psubHelpDouse()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Also the target of the "Help: Convert existing records" menu entry.
    ''' </summary>
    Private Sub lblAltAmount_DoubleClick(sender As Object, e As EventArgs) Handles lblAltAmount.DoubleClick
        qsubQuickHelp("FIELDS01")
    End Sub
    ''' <summary>
    ''' Also the target of "Help: F8 Adjustment". It opens the same topic key as a click on
    ''' LblF8Message.
    ''' </summary>
    Private Sub lblAltTerm_DoubleClick(sender As Object, e As EventArgs) Handles lblAltTerm.DoubleClick
        qsubQuickHelp("FORMADJUSTMENT01")
    End Sub

    Private Sub btnF9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubf9()
    End Sub

    ''' <summary>
    ''' Double-click runs psubF7 only while LabelF7 is visible, the same gate the menu's "Get a
    ''' value" entry uses.
    ''' </summary>
    Private Sub tboxGLDebit_DoubleClick(sender As Object, e As EventArgs)
        If LabelF7.Visible Then
            psubF7()
        End If
    End Sub
    Private Sub lblClick1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        qsubQuickHelp("F99")
    End Sub
    ''' <summary>
    ''' The help topic key is computed at click time by qfunTHRIFTYALLOCATE instead of being fixed.
    ''' </summary>
    Private Sub lblclickHelpAlloc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        qsubQuickHelp(qfunTHRIFTYALLOCATE())
    End Sub
    Private Sub qlblRTB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubHelpDouse()
    End Sub

    Private Sub qRTBtemp_Mouseup(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            psubHelpDouse()
        End If
    End Sub

    Private Sub lblDP1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDP1.Click
        psubdp1()
    End Sub

    ''' <summary>
    ''' Opening the dropdown shows the current field's name in lblDP1, stores the box index in
    ''' iDP1TextBoxNumber and colors tboxCurrent with the LblINFO back color.
    ''' </summary>
    Private Sub DP1_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles DP1.DropDown
        lblDP1.Text = "Select " & saFName(imCurrent)
        iDP1TextBoxNumber = imCurrent

        tboxCurrent.BackColor = FColors.LblINFO.BackColor
    End Sub
    ''' <summary>
    ''' CloseUp restores lblDP1 to slbldp1text. psubdp1 checks for exactly this text before it
    ''' copies a date.
    ''' </summary>
    Private Sub DP1_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles DP1.CloseUp
        lblDP1.Text = slbldp1text
    End Sub
    ''' <summary>
    ''' Sets bdp1WasEntered on any click while tboxCurrent.Text is not Nothing. An empty string
    ''' still counts.
    ''' </summary>
    Private Sub DP1_Click(sender As Object, e As EventArgs) Handles DP1.Click
        If tboxCurrent.Text IsNot Nothing Then
            bdp1WasEntered = True
        End If
    End Sub

    Private Sub psubdp1()

        ' Copies the date only after the dropdown has closed and restored slbldp1text. The label
        ' then changes to the prompt text, so a second click copies nothing until the dropdown is
        ' opened and closed again, unless slbldp1text holds that same prompt.
        If lblDP1.Text = slbldp1text Then
            Try
                ' If reading or formatting DP1's value throws, the box gets back its earlier text.
                ' ToShortDateString formats with the current culture's short date pattern.
                Dim sCurrentTBoxValue As String = tboxCurrent.Text
                Try
                    tboxCurrent.Text = DP1.Value.Date.ToShortDateString
                Catch
                    tboxCurrent.Text = sCurrentTBoxValue
                End Try
                tboxCurrent.Focus()
                tboxCurrent.SelectAll()
            Catch

            End Try
            lblDP1.Text = "Click dropdown to select a date"

        End If

    End Sub

    ''' <summary>
    ''' smKeyDown is updated for every key before any test. Keys is a flags enum, so Shift+Tab gives
    ''' "Tab, Shift" and does not match the "TAB" case below.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean

        smKeyDown = keyData.ToString

        Select Case UCase(smKeyDown)
            Case "ENTER"
                Try
                    ' Enter on DP1 is replaced by a Tab keystroke. Returning True consumes the
                    ' Enter so it goes no further.
                    If Me.ActiveControl Is DP1 Then
                        SendKeys.Send("{Tab}")
                        Return True
                    End If
                Catch
                End Try
            Case "TAB"
                Try
                    ' Tab moves into a visible RTB7 only from one field. For smAPPU "FXQ" that
                    ' field is 22. Otherwise it is 22 when iaFLen(17) > 0, else 20. Example:
                    ' another smAPPU, iaFLen(17) = 0 and imCurrent = 20 focus RTB7, and True
                    ' suppresses the normal Tab.
                    If RTB7.Visible = True Then
                        If Not Me.ActiveControl Is RTB7 Then
                            Dim bgotothere As Boolean = False
                            Select Case smAPPU
                                Case "FXQ" : If imCurrent = 22 Then bgotothere = True
                                Case Else
                                    If iaFLen(17) > 0 Then
                                        If imCurrent = 22 Then bgotothere = True
                                    Else
                                        If imCurrent = 20 Then bgotothere = True
                                    End If
                            End Select
                            If bgotothere = True Then
                                Try
                                    RTB7.Focus()
                                    Return True
                                Catch
                                End Try
                            End If
                        End If
                    End If
                Catch
                End Try


        End Select

        ' All other keys, and Enter or Tab cases that did not return, get the form's normal
        ' handling.
        Return MyBase.ProcessCmdKey(msg, keyData)

    End Function

    ''' <summary>
    ''' Each function-key label acts on left-button release and calls the same psubF routine as its
    ''' key.
    ''' </summary>
    Private Sub LabelF1_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF1.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            psubF1()

        End If
    End Sub
    Private Sub LabelF2_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF2.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            psubF2()

        End If
    End Sub
    Private Sub LabelF3_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF3.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            psubF3()

        End If
    End Sub
    Private Sub LabelF4_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF4.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            psubF4()

        End If
    End Sub
    Private Sub LabelF5_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF5.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            psubF5()

        End If
    End Sub
    Private Sub LblF8Message_Click(sender As Object, e As EventArgs) Handles LblF8Message.Click
        qsubQuickHelp("FORMADJUSTMENT01")
    End Sub

    Private Sub LblF8Message_MouseHover(sender As Object, e As EventArgs) Handles LblF8Message.MouseHover
        LblF8Message.Cursor = Cursors.Hand
    End Sub
    Private Sub LabelNotesText_MouseHover(sender As Object, e As EventArgs) Handles LabelNotesText.MouseHover
        LabelNotesText.Cursor = Cursors.Hand
    End Sub
    Private Sub LabelTips_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelTips.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' The AutoPaste toggle needs all four conditions: an active AutoPaste setup, a
            ' non-default form, at least one entry and imWhat = 2. "And" does not short-circuit,
            ' so all four are evaluated every time. Otherwise the click shows help.
            If bmSetupEditAutoPasteIsActive And Not bIAmDefault And alSetupEditAutoPasteFields.Count > 0 And imWhat = 2 Then
                ' Any exception, such as a first part that CInt cannot convert, is swallowed.
                ' bAutoPasteUndoIsActive and the label then keep their previous state.
                Try
                    If Not bAutoPasteUndoIsActive Then
                        ' ReDim to Count gives Count + 1 slots, and only 0 to Count - 1 are used.
                        ' Each entry splits on cmChar into a box index and an optional value. A
                        ' missing second part pastes an empty string.
                        ReDim sAutoPasteRestoreValues(alSetupEditAutoPasteFields.Count)
                        ' Entries are processed from last to first. If two entries name the same
                        ' box, the first entry's value is what remains.
                        For iarraycount = alSetupEditAutoPasteFields.Count - 1 To 0 Step -1
                            Dim saAutoPasteFieldAndValue() As String = Split(alSetupEditAutoPasteFields(iarraycount), cmChar, -1, CompareMethod.Text)
                            Dim iBoxNumber As Integer = CInt(saAutoPasteFieldAndValue(0))
                            Dim sValueToPut As String = ""
                            If UBound(saAutoPasteFieldAndValue) > 0 Then
                                sValueToPut = saAutoPasteFieldAndValue(1)
                            End If
                            ' Hidden boxes are neither pasted nor saved, so their restore slot
                            ' stays Nothing. Undo skips any box whose restore slot is Nothing,
                            ' so a box that became visible in between keeps its text.
                            If CType(alBoxes(iBoxNumber), TextBox).Visible Then
                                sAutoPasteRestoreValues(iarraycount) = CType(alBoxes(iBoxNumber), TextBox).Text
                                ' The box is focused before its text is replaced. psubGetXAPP is
                                ' then called with the new text, so any follow-up that depends on
                                ' the value runs as it would for a typed entry.
                                psubTextBoxFocus(iBoxNumber)
                                CType(alBoxes(iBoxNumber), TextBox).Text = sValueToPut
                                psubGetXAPP(iBoxNumber, CType(alBoxes(iBoxNumber), TextBox).Text)
                            End If
                        Next
                        ' From here on, the next click takes the undo branch.
                        bAutoPasteUndoIsActive = True
                        LabelTips.Text = "       Undo AutoPaste"
                        ' While walking through fields with bmmodIDAutoPasteGetNext set, psubF4
                        ' runs at once. If pfunAreThereAnyFieldErrors returns 0, the undo state is
                        ' dropped and the label keeps "Undo AutoPaste". With errors, the label
                        ' becomes "Undo".
                        If bmWalkingThruFields Then
                            If bmmodIDAutoPasteGetNext Then
                                psubF4()
                                If pfunAreThereAnyFieldErrors() = 0 Then
                                    bAutoPasteUndoIsActive = False : Exit Sub
                                End If
                            End If
                            LabelTips.Text = "       Undo"
                        End If
                    ElseIf alSetupEditAutoPasteFields.Count > 0 Then
                        ' Undo walks the entries in the same last-to-first order as the paste and
                        ' writes back the saved values.
                        For iarraycount = alSetupEditAutoPasteFields.Count - 1 To 0 Step -1
                            Dim saAutoPasteFieldAndValue() As String = Split(alSetupEditAutoPasteFields(iarraycount), cmChar, -1, CompareMethod.Text)
                            Dim iBoxNumber As Integer = CInt(saAutoPasteFieldAndValue(0))
                            Dim sValueToPut As String = sAutoPasteRestoreValues(iarraycount)
                            If CType(alBoxes(iBoxNumber), TextBox).Visible AndAlso sValueToPut IsNot Nothing Then
                                psubTextBoxFocus(iBoxNumber)
                                CType(alBoxes(iBoxNumber), TextBox).Text = sValueToPut
                                psubGetXAPP(iBoxNumber, CType(alBoxes(iBoxNumber), TextBox).Text)
                            End If
                        Next
                        ' Returns the label and flag to the paste state, so the next click pastes
                        ' again and saves new restore values.
                        LabelTips.Text = "       AutoPaste"
                        bAutoPasteUndoIsActive = False
                    End If
                Catch
                End Try
            Else
                ' Outside AutoPaste, LabelTips opens the F00 help and moves the cursor using
                ' alMoveCursorArray.
                qsubQuickHelp("F00")
                ModForm.qsubMoveCursor(alMoveCursorArray)
            End If
        End If
    End Sub
    Private Sub LabelF8_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF8.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            psubbtnadjust()
        End If
    End Sub
    Private Sub LabelF6_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF6.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            psubF6()

        End If
    End Sub
    Private Sub LabelF9_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF9.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            psubf9()

        End If
    End Sub
    ''' <summary>
    ''' This label acts on mouse press, unlike the other function-key labels, which act on release.
    ''' </summary>
    Private Sub LabelF11_MouseDown(sender As Object, e As MouseEventArgs) Handles LabelF11.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            psubViewAllocations()

        End If
    End Sub
    Private Sub LabelF12_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF12.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            psubLoadSetupEditPMethods()
        End If
    End Sub
    Private Sub LabelEsc_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelEsc.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            psubEscape()
        End If
    End Sub
    Private Sub lblcloseLV1_MouseUp(sender As Object, e As MouseEventArgs) Handles LblCloseLV1.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            PsubF5Clear()
        End If
    End Sub
    ''' <summary>
    ''' There is no button test here, so psubF7 runs on release of any mouse button.
    ''' </summary>
    Private Sub labelF7_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF7.MouseUp
        psubF7()
    End Sub
    ''' <summary>
    ''' After LV1 is clicked, focus returns to tboxCurrent, with tboxDesc_Enter called first as if
    ''' that box had been entered. If either step throws, focus goes to tboxDesc.
    ''' </summary>
    Private Sub LV1_MouseUp(sender As Object, e As MouseEventArgs) Handles LV1.MouseUp
        Try
            tboxDesc_Enter(tboxCurrent, EventArgs.Empty)
            tboxCurrent.Focus()
        Catch
            tboxDesc.Focus()
        End Try
    End Sub
    Private Sub RTB1_Mousedown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles RTB1.MouseDown

        ' Clicking RTB1 hides LabelF3 and LabelF7. LabelF2 stays only if its text contains
        ' "NOTES", compared without regard to case.
        If InStr(UCase(LabelF2.Text), "NOTES") = 0 Then
            LabelF2.Visible = False
        End If
        LabelF3.Visible = False
        LabelF7.Visible = False

    End Sub
    ''' <summary>
    ''' LBar2 is attached through psubListViewAddHorizontalBar whenever LV1 becomes visible and
    ''' hidden whenever LV1 hides.
    ''' </summary>
    Private Sub LV1_VisibleChanged(sender As Object, e As EventArgs) Handles LV1.VisibleChanged
        If LV1.Visible = True Then
            psubListViewAddHorizontalBar(LV1, LBar2)
        Else
            LBar2.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Shared enter handler for two labels. Their leave handlers differ: LabelF7 resets to the
    ''' LblINFO back color, while LblDateCaution goes through psubModColorSetAControlColor.
    ''' </summary>
    Private Sub LabelF7_MouseEnter(sender As Object, e As EventArgs) Handles LabelF7.MouseEnter, LblDateCaution.MouseEnter
        psubModColorMouseEnter(sender)
    End Sub
    Private Sub LabelF7_MouseLeave(sender As Object, e As EventArgs) Handles LabelF7.MouseLeave
        LabelF7.BackColor = FColors.LblINFO.BackColor
    End Sub
    ''' <summary>
    ''' Opens notes on release of any mouse button, from either the label or its text label.
    ''' </summary>
    Private Sub LabelNotes_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles LabelNotes.MouseUp, LabelNotesText.MouseUp
        psubOpenNotes()
    End Sub
    Private Sub LblDateCaution_MouseUp(sender As Object, e As MouseEventArgs) Handles LblDateCaution.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' The text is assembled line by line, with smFeed between lines and cmBold, cmItalic
            ' and cmFont08 prefixed to some lines. modAmoType is inserted into the wording, and
            ' qfunPadForBiggerMsgBox(400) is appended before display.
            Dim sMessage As String = ""
            sMessage = sMessage & cmBold & "The Begin Date is prior to the current month." & smFeed
            sMessage = sMessage & "     (if incorrect, please change the Begin Date)" & smFeed
            sMessage = sMessage & smFeed
            sMessage = sMessage & "When Begin Date is a prior month:" & smFeed
            sMessage = sMessage & "     If Monthly Posting for the Begin Date month has not been run," & smFeed
            sMessage = sMessage & "     this message can be ignored.  " & modAmoType & " will be recognized at that time." & smFeed
            sMessage = sMessage & cmItalic & cmFont08 & "     (this situation might occur when entering prior month records during the first few days of a month when the prior month hasn't been posted yet)" & smFeed
            sMessage = sMessage & smFeed
            sMessage = sMessage & "     If " & modAmoType & " prior to this month for this record has otherwise been posted" & smFeed
            sMessage = sMessage & "     to the general ledger, this message can be ignored." & smFeed
            sMessage = sMessage & cmItalic & cmFont08 & "     (most likely it was posted manually)" & smFeed
            sMessage = sMessage & smFeed
            sMessage = sMessage & "     If the record is being converted to this system," & smFeed
            sMessage = sMessage & "     be certain to enter the current date and other information into the Alternate fields. " & smFeed
            sMessage = sMessage & smFeed
            sMessage = sMessage & "Otherwise, prior " & modAmoType & " will never be posted to the general ledger." & smFeed
            sMessage = sMessage & cmItalic & cmFont08 & "     (generally a record that should have been addeded last month but, for some reason, was not)" & smFeed
            sMessage = sMessage & smFeed
            sMessage = sMessage & "In order to capture prior " & modAmoType & ", please" & smFeed
            sMessage = sMessage & "      enter the 1st of the current month into field Take Prior Thru Date." & smFeed
            sMessage = sMessage & cmFont08 & cmItalic & "     (or, use Alternate Begin Date to defer " & modAmoType & " to the current or a future month)" & smFeed
            sMessage = sMessage & smFeed
            qfunMsgBox(sMessage & qfunPadForBiggerMsgBox(400), "Prior " & modAmoType & " might never be posted", "O", "O", "")
        End If
    End Sub
    Private Sub LblDateCaution_MouseLeave(sender As Object, e As EventArgs) Handles LblDateCaution.MouseLeave
        psubModColorSetAControlColor(sender, "")
    End Sub

    ''' <summary>
    ''' The tooltip depends on the box's position in alBoxes. IndexOf returns -1 for a sender not in
    ''' the list, and that value, index 0 and anything from imMaxFields up are excluded by the range
    ''' test.
    ''' </summary>
    Private Sub MouseEnterTextBox(sender As Object, e As EventArgs)
        With CType(sender, TextBox)
            Dim iIndex As Integer = alBoxes.IndexOf(sender)
            If iIndex > 0 And iIndex < imMaxFields Then
                ' While LabelF6 is visible, every box in range gets the delete-cancel tip instead
                ' of the field tips.
                If LabelF6.Visible Then
                    ToolTip1.SetToolTip(sender, " Editing a field value will cancel Delete. ")
                Else
                    Dim ToolTipMessage As String = " Click field box to view documentation for a field. " & smFeed & " Double click or F7 to get a value from another record. "
                    ' Indexes that match no case keep whatever tooltip they already had. For 9 to
                    ' 11 and 13 to 17, the text also mentions the Description File when
                    ' bmAdditionalReporting is set.
                    Select Case iIndex
                        Case 1 To 7, 8, 12, 18 To 22 : ToolTip1.SetToolTip(sender, ToolTipMessage)
                        Case 9 To 11, 13 To 17
                            If bmAdditionalReporting = False Then
                                ToolTip1.SetToolTip(sender, ToolTipMessage)
                            Else
                                ToolTip1.SetToolTip(sender, " Click field box to view documentation for a field. " & smFeed & " Double click or F7 to get a value from the Description File or another record. ")
                            End If
                        Case 23 To 29
                            ' Boxes 24 to 29 get the editable tip only when tboxMethod is "5". Box
                            ' 23 always gets the system-set tip. Example: index 25 with method "5"
                            ' gets the editable tip, and with method "3" gets the system tip.
                            If tboxMethod.Text = "5" And Not iIndex = 23 Then
                                ToolTip1.SetToolTip(sender, ToolTipMessage)
                            Else
                                ToolTip1.SetToolTip(sender, " Set by system during Monthly Processing. ")
                            End If
                    End Select
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Any change in LabelF6's visibility re-runs psubSetLabelF7, so LabelF7 stays in step with the
    ''' delete state.
    ''' </summary>
    Private Sub labelF6_VisibleChanged(sender As Object, e As EventArgs) Handles LabelF6.VisibleChanged
        psubSetLabelF7()
    End Sub
    ''' <summary>
    ''' After loading, the method code switches the layout. Codes 1, 2, 6 and 8 show the term fields
    ''' and hide review. Codes 3, 4, 5 and 7 do the opposite. RTB7 is shown only for code 6 with
    ''' bmPPQMethod6.
    ''' </summary>
    Private Sub tboxMethod_TextChanged(sender As Object, e As EventArgs) Handles tboxMethod.TextChanged
        If bAmILoaded Then
            Select Case tboxMethod.Text
                Case "1", "2", "6", "8"
                    tboxReview.Visible = False : lblReview.Visible = False : lblReviewCalculated.Visible = False : PanelCalculated.Visible = False
                    lblTerm.Visible = True : tboxTerm.Visible = True : lblAltTerm.Visible = True : tboxAltTerm.Visible = True : lblAltTerm2.Visible = True
                    Select Case tboxMethod.Text
                        Case "1", "2", "8"
                            RTB7.Visible = False
                        Case "6"
                            If bmPPQMethod6 = True Then
                                RTB7.Visible = True
                            Else
                                RTB7.Visible = False
                            End If
                    End Select
                Case "3", "4", "5", "7"
                    tboxReview.Visible = True : lblReview.Visible = True : lblReviewCalculated.Visible = True
                    lblTerm.Visible = False : tboxTerm.Visible = False : lblAltTerm.Visible = False : tboxAltTerm.Visible = False : lblAltTerm2.Visible = False
                    ' Code 5 also hides LV1 and LblCalcedReview and brings PanelCalculated to the
                    ' front. Codes 3, 4 and 7 hide the panel.
                    If tboxMethod.Text = "5" Then
                        LV1.Visible = False
                        LblCalcedReview.Visible = False
                        PanelCalculated.Visible = True
                        PanelCalculated.BringToFront()
                    Else
                        PanelCalculated.Visible = False
                    End If
                    RTB7.Visible = False
                ' Any other text, such as an empty box, leaves the layout unchanged and skips
                ' PsubF5New.
                Case Else
                    Exit Sub
            End Select
            ' PsubF5New runs for every listed code except 5, because only code 5 leaves
            ' PanelCalculated visible.
            If Not PanelCalculated.Visible Then
                PsubF5New()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The dialog is modal to this form and is disposed as soon as it closes.
    ''' </summary>
    Private Sub psubShowMarketing_click(sender As Object, e As EventArgs)
        Dim newForm As New FormMarketingRTB
        newForm.ShowDialog(Me)
        newForm.Dispose()
    End Sub
End Class
