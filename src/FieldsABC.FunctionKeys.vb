Option Strict Off
Option Explicit On

''' <summary>
''' Field Editing screen for one master-file record. The caller unpacks the record into
''' samRecord and sets imWhat (1 add, 2 edit, 3 delete) and imListBoxNumber (0 = the Default
''' record); on return bmChanged tells whether samRecord holds a record to keep.
''' </summary>
Partial Public Class FieldsABC

#Region "Load, keys, closing"

    ''' <summary>
    ''' The load sets the mode flags and the field cursor first, then titles the window by imWhat,
    ''' prepares the function labels and Notes, and sets bAmILoaded last. Handlers that test
    ''' bAmILoaded, such as tboxDesc_Leave and tboxMethod_TextChanged, therefore stay idle while
    ''' setup fills the boxes.
    ''' </summary>
    Private Sub FieldsABC_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        qsubSetFormSizes(Me)
        ' The function labels' panel goes to the top, over the base form's button bar, as on
        ' FieldsGL and FieldsMyReports (the panels below are moved down for it).
        With PanelScreens
            .Top = 0
            .Left = 0
        End With
        psubModColorBlueFade(Me, PanelScreens)
        KeyPreview = True
        ' Only editing (imWhat 2) of list entry 0 counts as the Default record. Adding or deleting
        ' with entry 0 is handled as an ordinary record.
        bIAmDefault = (imListBoxNumber = 0 And imWhat = 2)
        bmChanged = False
        bmIDNotesForThisIDChanged = False
        ' imCurrent 0 means no field is current. psubSetLabelF7 hides F7 until a field between 1
        ' and 22 is entered.
        imCurrent = 0
        alMoveCursorArray = New ArrayList

        psubInitializeFormControls()

        Dim sText As String = Me.Text & "."
        ' Any imWhat other than 1 to 3 leaves the title as the form text plus a period, and leaves
        ' lblBasicInfo with its designer caption.
        Select Case imWhat
            Case 1
                sText &= "  Add new record "
                lblBasicInfo.Text = " Adding "
            Case 2
                If bIAmDefault Then
                    If bmSetupEditAutoPasteIsActive Then
                        sText &= "  AutoPaste field numbers and values"
                    Else
                        sText &= "  Edit default record"
                    End If
                    LabelFuture.Visible = True
                    LabelFuture.BringToFront()
                Else
                    sText &= "  Edit existing record"
                End If
                lblBasicInfo.Text = " Editing "
            Case 3
                sText &= "  Delete existing record"
                lblBasicInfo.Text = " Deleting "
        End Select
        ' Element 30 of samRecord follows the mode word. The same element keys the notes lookup,
        ' the allocation lines and psubOpenNotes.
        lblBasicInfo.Text &= samRecord(30)
        Me.Text = sText & " for " & samCompanies(imCompanyNumber, 4)

        ' The trimmed designer captions are kept here. In an Edit Several run, F4's caption is
        ' then replaced, because finishing also moves on to the next record.
        sF4Text = Trim(LabelF4.Text)
        sF5Text = Trim(LabelF5.Text)
        ' In an Edit Several run, F6 becomes "get prior" and is always shown. Otherwise it shows
        ' only on the delete screen, where it flags the record.
        If bmWalkingThruFields Then
            sF4Text = "Finished, get next  F4"
            LabelF6.Text = "       Finished, get prior  F6"
            LabelF6.Visible = True
        Else
            LabelF6.Visible = (imWhat = 3)
        End If
        ' Each label hands its current trimmed caption to modLabelInit, so the F6 caption set just
        ' above is the one it is given.
        For Each lbl As Label In New Label() {LabelF1, LabelF2, LabelF3, LabelF4, LabelF5, LabelF6, LabelF7, LabelF8, LabelF9, LabelF11, LabelF12, LabelEsc, LabelTips}
            modLabelInit(lbl, 0, True, Trim(lbl.Text), "", True)
        Next
        ' F4's text is set after the init loop, so the Edit Several caption replaces the designer
        ' caption that the loop used.
        LabelF4.Text = modLabelSetText(LabelF4, sF4Text)
        ' These labels are the list passed to qsubMoveCursor after help, notes, printing and the
        ' allocation view close.
        With alMoveCursorArray
            .Add(LabelF1)
            .Add(LabelF4)
            .Add(LabelF5)
            .Add(LabelF7)
            .Add(LabelF9)
            .Add(LabelEsc)
        End With
        ' The AutoPaste caption uses the same tests as LabelTips_MouseUp, except that the click
        ' also needs at least one configured field.
        If bmSetupEditAutoPasteIsActive And Not bIAmDefault And imWhat = 2 Then
            LabelTips.Text = "       AutoPaste"
        End If
        ' Notes belong to records, so the Default record has none. LabelNotes sits in PanelNotes,
        ' which the designer creates hidden.
        PanelNotes.Visible = bmAdditionalReporting And Not bIAmDefault And imWhat <> 1
        LabelNotes.Visible = PanelNotes.Visible
        LabelNotesText.Visible = LabelNotes.Visible
        If LabelNotes.Visible Then
            ' The notes store is opened on demand the first time only. psubOpenNotes makes the
            ' same check.
            If bmmodIDNotesIsOpen = False Then modIDsubNotesOpen("C")
            LabelNotesText.Text = modIDfunNotesGetANote(samRecord(30))
        End If

        psubMyMainMenu()
        psubSetLabels()
        psubSetLabelF7()
        ' If maximizing fails, the failure is ignored and loading still completes.
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch
        End Try
        ' This is set only here, after every step above, so focus moves and text fills during
        ' setup do not trigger validation or layout changes.
        bAmILoaded = True
        Me.Cursor = Cursors.Default
        Try
            ' In Edit Several, the caret returns to the field that was current when psubF4
            ' finished the prior record, since psubF4 stores it. Otherwise the caret starts at
            ' field 1. A failed focus is ignored.
            If bmWalkingThruFields And immodIDEditSeveralField > 0 Then
                psubTextBoxFocus(immodIDEditSeveralField)
            Else
                psubTextBoxFocus(1)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' KeyPreview is on, so these keys reach the form before the focused box. F2 to F8 act only
    ''' while their label is visible, so the keyboard cannot reach a hidden action. Escape, F1 and
    ''' F9 always act. Unlisted keys exit before e.Handled is set, so the control still receives
    ''' them.
    ''' </summary>
    Private Sub FieldsABC_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape : psubEscape()
            Case Keys.F1 : psubF1()
            Case Keys.F2 : If LabelF2.Visible Then psubF2()
            Case Keys.F3 : If LabelF3.Visible Then psubF3()
            Case Keys.F4 : If LabelF4.Visible Then psubF4()
            Case Keys.F5 : If LabelF5.Visible Then psubF5()
            Case Keys.F6 : If LabelF6.Visible Then psubF6()
            Case Keys.F7 : If LabelF7.Visible Then psubF7()
            Case Keys.F8 : If LabelF8.Visible Then psubbtnadjust()
            Case Keys.F9 : psubf9()
            Case Else : Exit Sub
        End Select
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Closing the window runs the same Escape question. If the answer is No, bOkayToEnd stays
    ''' False and the close is cancelled. bqMustEnd skips the question once and is then reset.
    ''' psubClose sets bOkayToEnd before closing, so closes started by F4, F6 or Escape pass
    ''' straight through.
    ''' </summary>
    Private Sub FieldsABC_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If Not bqMustEnd Then
            If Not bOkayToEnd Then
                psubEscape()
                If bOkayToEnd = False Then e.Cancel = True
            End If
        Else
            bqMustEnd = False
        End If
    End Sub

    Private Sub FieldsABC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        If qlblRTB.Visible Then psubHelpDouse()
    End Sub

    Private Sub LabelFuture_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelFuture.Click
        ' The label says the Default record is being edited: its values seed new records.
        qsubQuickHelp("C33")
    End Sub

    Private Sub lblNoChanges_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNoChanges.Click
        psubF1()
    End Sub

    ''' <summary>Every field box enters and leaves through these two, by its place in alBoxes.</summary>
    Private Sub tboxDesc_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tboxDesc.Enter, tboxAdditDesc.Enter, tboxAcquired.Enter, tboxAmount.Enter, tboxSalvage.Enter, tboxMethod.Enter, tboxTerm.Enter, tboxTakePrior.Enter, tboxGLDebit.Enter, tboxGLCredit.Enter, tboxGLGroup.Enter, tboxReview.Enter, tboxType.Enter, tboxLink.Enter, tboxVendor.Enter, tboxTag.Enter, tboxLocation.Enter, tboxAltBegin.Enter, tboxAltAmount.Enter, tboxAltTerm.Enter, tboxDisposed.Enter, tboxDisposedAmount.Enter, tboxCalcDate.Enter, tboxThisPeriod.Enter, tboxAccumulated.Enter, tboxBalance.Enter, tboxMonthsTaken.Enter, tboxMonthsToGo.Enter, tboxMonthsPast.Enter
        ' Without the box list there is no index to map, so the event is ignored. Index 0, and
        ' controls not in the list (IndexOf gives -1), never become current.
        If alBoxes Is Nothing Then Exit Sub
        Dim i As Integer = alBoxes.IndexOf(sender)
        If i > 0 Then
            psubEnterAField(i)
            psubSetLabelF7()
        End If
    End Sub

    Private Sub tboxDesc_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tboxDesc.Leave, tboxAdditDesc.Leave, tboxAcquired.Leave, tboxAmount.Leave, tboxSalvage.Leave, tboxMethod.Leave, tboxTerm.Leave, tboxTakePrior.Leave, tboxGLDebit.Leave, tboxGLCredit.Leave, tboxGLGroup.Leave, tboxReview.Leave, tboxType.Leave, tboxLink.Leave, tboxVendor.Leave, tboxTag.Leave, tboxLocation.Leave, tboxAltBegin.Leave, tboxAltAmount.Leave, tboxAltTerm.Leave, tboxDisposed.Leave, tboxDisposedAmount.Leave, tboxCalcDate.Leave, tboxThisPeriod.Leave, tboxAccumulated.Leave, tboxBalance.Leave, tboxMonthsTaken.Leave, tboxMonthsToGo.Leave, tboxMonthsPast.Leave
        ' Leaving a box is ignored until loading is complete, so focus moves made during setup do
        ' not run the leave step.
        If alBoxes Is Nothing Or Not bAmILoaded Then Exit Sub
        Dim i As Integer = alBoxes.IndexOf(sender)
        If i > 0 Then psubLeaveAField(i)
    End Sub

#End Region

#Region "Menu and label handlers"

    Private Sub btnEscape_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubEscape()
    End Sub
    Private Sub btnF2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF2()
    End Sub
    Private Sub btnF4_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF4()
    End Sub
    Private Sub BtnF5Calc_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF5()
    End Sub
    Private Sub btnF6_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF6()
    End Sub
    Private Sub btnF7_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF7()
    End Sub
    Private Sub btnallocate_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubViewAllocations()
    End Sub
    Private Sub btnallocateEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubLoadSetupEditPMethods()
    End Sub
    Private Sub btnqtips_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        qsubQuickHelp("F00")
        qsubMoveCursor(alMoveCursorArray)
    End Sub
    Private Sub qMsgBoxNavigate_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim s As String = cmBold & "Navigation keytops" & smFeed
        s &= "Tab, Enter = next field" & smFeed
        s &= "Shift+Tab = prior field" & smFeed
        s &= "F1 = enlarge Help for the field" & smFeed
        s &= "F3 = restore the field's prior value" & smFeed
        s &= "F4 = Finished" & smFeed
        s &= "F5 = Monthly Projections" & smFeed
        s &= "F7 = get a value for the field" & smFeed
        s &= "F9 = print field values" & smFeed
        s &= "Esc = Escape" & smFeed
        qsubOK(s, "Navigation keytops")
    End Sub

#End Region

#Region "Function keys"

    ''' <summary>
    ''' Help shows the current field's topic, or "F99" (the field listing, as the context menu names
    ''' it) when the field has none. The help name and description are cleared beforehand, and the
    ''' description again afterwards, so no earlier text carries into this help or out of it.
    ''' </summary>
    Private Sub psubF1()
        smHelpFileName = ""
        smHelpDescription = ""
        If Trim(sThisFieldHelp) <> "" Then
            qsubQuickHelp(sThisFieldHelp)
        Else
            qsubQuickHelp("F99")
        End If
        smHelpDescription = ""
        qsubMoveCursor(alMoveCursorArray)
    End Sub

    Private Sub psubF2()
        psubOpenNotes()
    End Sub

    ''' <summary>Puts back the value the current field had when it was entered.</summary>
    Private Sub psubF3()
        ' With no current box there is nothing to restore. sOldValue is the text the field had
        ' when it was entered.
        If tboxCurrent Is Nothing Then Exit Sub
        tboxCurrent.Text = sOldValue
        tboxCurrent.Focus()
        tboxCurrent.SelectAll()
    End Sub

    ''' <summary>
    ''' Finished: the boxes are written back into samRecord and bmChanged tells the caller. A
    ''' field in error keeps the screen open on that field.
    ''' </summary>
    Private Sub psubF4()
        ' The current field first goes through the same leave step that Tab would run, so a value
        ' typed without leaving the box is checked before the error scan.
        If tboxCurrent IsNot Nothing AndAlso imCurrent > 0 AndAlso imCurrent <= iBoxCount Then psubLeaveAField(imCurrent)
        ' The result is used as a field number, and focus goes to it. Zero means no field is in
        ' error.
        Dim iError As Integer = pfunAreThereAnyFieldErrors()
        ' bUnitsError also blocks finishing, but it has no field to focus, so the screen simply
        ' stays open.
        If iError > 0 Or bUnitsError Then
            If iError > 0 Then psubTextBoxFocus(iError)
            Exit Sub
        End If
        If imWhat = 1 And Trim(tboxDesc.Text) = "" Then
            qsubOK("Please enter a " & saFName(1) & " for the new record.", "New record")
            psubTextBoxFocus(1)
            Exit Sub
        End If
        Dim bDiffers As Boolean = False
        ' Only fields with a nonzero length are written. Others keep what samRecord already held.
        ' Dates go through ChangeToMDY, and empty dates stay empty. Field 6 gets any incoming
        ' units appended: method "6" with units "12" is stored as "6|12".
        For i As Integer = 1 To iBoxCount
            If iaFLen(i) > 0 Then
                Dim s As String = Trim(CType(alBoxes(i), TextBox).Text)
                Select Case i
                    Case 3, 8, 12, 18, 21, 23
                        If s <> "" Then s = ChangeToMDY(s)
                    Case 6
                        ' The units of the extra methods ride along after a bar.
                        If sIncomingUnits <> "" Then s = s & "|" & sIncomingUnits
                End Select
                ' Both sides are trimmed, so adding or removing only spaces does not count as a
                ' change.
                If s <> Trim(samRecord(i)) Then
                    samRecord(i) = s
                    bDiffers = True
                End If
            End If
        Next
        ' An Add always reports a change, so a new record is kept even when nothing was typed. A
        ' change already flagged, for example by Notes, is never cleared here.
        bmChanged = bDiffers Or bmChanged Or imWhat = 1
        If bmIDNotesForThisIDChanged Then modIDsubSaveTheNotesFile()
        ' This is read back by the load of the next record, so editing resumes on the same field.
        If bmWalkingThruFields Then immodIDEditSeveralField = imCurrent
        bOkayToEnd = True
        psubClose()
    End Sub

    ''' <summary>
    ''' F5 toggles the projection list: it closes the list if shown and builds a new one otherwise.
    ''' </summary>
    Private Sub psubF5()
        If LV1.Visible Then
            PsubF5Clear()
        Else
            PsubF5New()
        End If
    End Sub

    ''' <summary>Delete screen: flags the record. Edit Several: finished, get the prior record.</summary>
    Private Sub psubF6()
        ' In an Edit Several run, F6 sets the get-prior flag and then finishes through psubF4, so
        ' the record is checked and written back exactly as for get next.
        If imWhat = 3 And Not bmWalkingThruFields Then
            bmChanged = True
            bOkayToEnd = True
            psubClose()
        ElseIf bmWalkingThruFields Then
            bmWalkingThruGetPrior = True
            psubF4()
        End If
    End Sub

    ''' <summary>
    ''' Gets a value for the current field from its Description File (fields 9 to 11, 13 to 15
    ''' and 17, with additional reporting) or from the values in Master File records.
    ''' </summary>
    Private Sub psubF7()
        ' imDescriptionFile above 100 means "Master File values for field i". The values 9 to 13
        ' pick a Description File. For example, field 14 with additional reporting gives 11, and
        ' without it gives 114.
        If LabelF7.Visible = False Or imCurrent < 1 Then Exit Sub
        Dim i As Integer = imCurrent
        imDescriptionFile = i + 100
        If bmAdditionalReporting Then
            Select Case i
                Case 9 To 11 : imDescriptionFile = 9
                Case 13 : imDescriptionFile = 10
                Case 14 : imDescriptionFile = 11
                Case 15 : imDescriptionFile = 12
                Case 17 : imDescriptionFile = 13
            End Select
        End If
        ' The question is asked only when a Description File applies. N falls back to Master File
        ' values for this field, C cancels, and any other answer keeps the Description File.
        If imDescriptionFile < 100 Then
            Dim s1 As String = "A value can be copied from entries in this field's Description File" & smFeed
            s1 &= "or from a list of all values in Master File records." & smFeed & smFeed
            s1 &= "View and copy from:" & smFeed & "D = Description File" & smFeed & "M = Master File values" & smFeed & smFeed
            Dim s As String = qfunMsgBox(s1 & qfunPadForBiggerMsgBox(100), "Copy from source", "YNC-D-M", "Y", "")
            Me.Refresh()
            If s = "C" Then Exit Sub
            If s = "N" Then imDescriptionFile = i + 100
        End If
        ' smDescription is cleared so a value comes back only if the dialog sets one. The string
        ' packed before the dialog is unpacked after it, the same bracket that
        ' psubLoadSetupEditPMethods uses.
        smDescription = Nothing
        Dim sValues As String = modPack()
        Dim F As New FormViewDescriptions
        Try
            F.ShowDialog(Me)
        Finally
            F.Dispose()
        End Try
        modUnpack(sValues)
        ' A returned value is written and run through the leave step only when it differs, so
        ' picking the current value changes nothing.
        If smDescription <> Nothing Then
            Dim tbox As TextBox = CType(alBoxes(i), TextBox)
            If tbox.Text <> smDescription Then
                tbox.Text = smDescription
                psubLeaveAField(i)
            End If
        End If
        psubTextBoxFocus(i)
    End Sub

    ''' <summary>Print field values: every field name and its value on the report view.</summary>
    Private Sub psubf9()
        ' The report lists are reset before use and again after the view closes, so no rows from
        ' another report leak in or out. The title has two lines: company and record.
        salPage = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        salPage.Add(samCompanies(0, 4))
        salPage.Add(Trim(lblBasicInfo.Text))
        imTitleLines = 2
        ' Each column spec gives an alignment and width code, then a caption, all joined by LB.
        ' Each field row follows the same pattern.
        MLVColumns.Add("L6" & LB & "Field" & LB & "L30" & LB & "Name" & LB & "L50" & LB & "Value")
        For i As Integer = 1 To iBoxCount
            If iaFLen(i) > 0 Then
                Dim sValue As String = CType(alBoxes(i), TextBox).Text
                salPage.Add("L6" & LB & CStr(i) & LB & "L30" & LB & saFName(i) & LB & "L50" & LB & sValue)
                ' MLV gets one cmChar-joined row per active field. For example, field 4 named
                ' Amount holding 100.00 gives "4", "Amount" and "100.00".
                MLV.Add(CStr(i) & cmChar & saFName(i) & cmChar & sValue)
            End If
        Next
        qfunOpenAForm(Me, "REPORTVIEW")
        salPage = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        qsubMoveCursor(alMoveCursorArray)
    End Sub

    ''' <summary>
    ''' When editing with no field errors, every active field is compared with its value at load. If
    ''' all match and the notes are unchanged, bmChanged is cleared. So changing 100 to 200 and back
    ''' to 100 escapes without a question.
    ''' </summary>
    Private Sub psubEscape()
        ' Typing back the original value leaves nothing to lose.
        If imWhat = 2 And pfunAreThereAnyFieldErrors() = 0 Then
            Dim bDiffers As Boolean = False
            For i As Integer = 1 To iBoxCount
                If iaFLen(i) > 0 AndAlso Trim(aRestoreValues(i)) <> Trim(CType(alBoxes(i), TextBox).Text) Then bDiffers = True
            Next
            If Not bDiffers And Not bmIDNotesForThisIDChanged Then bmChanged = False
        End If
        ' An Add always asks, since escaping drops the new record entirely.
        bOkayToEnd = Not (bmChanged Or imWhat = 1)
        If Not bOkayToEnd Then
            Dim s As String
            If imWhat = 1 Then
                s = "If you escape, the new record will not be Added.    " & smFeed
            Else
                s = "Changes will not be saved if you escape.   " & smFeed
            End If
            s &= smFeed & "Are you sure you want to escape?    " & smFeed
            If qfunMsgBox(s & qfunPadForBiggerMsgBox(300), "Escape/exit question", "YN", "N", "1") = "Y" Then
                bOkayToEnd = True
            End If
        End If
        ' bmChanged is cleared so the caller finds nothing to keep.
        If bOkayToEnd Then
            bmChanged = False
            ' Escape ends an Edit Several run.
            bmWalkingThruFields = False
            psubClose()
        End If
    End Sub

    ''' <summary>
    ''' bOkayToEnd is set before closing, so FieldsABC_Closing lets this close through without
    ''' asking again.
    ''' </summary>
    Private Sub psubClose()
        bOkayToEnd = True
        Me.Close()
    End Sub

#End Region

#Region "Projections, notes, adjustment, allocation"

    ''' <summary>
    ''' Monthly Projections: the record as now on screen, calculated month by month from its
    ''' begin date until nothing is left to go, into LV1 (Month, Monthly, Accum, Balance, ToGo).
    ''' </summary>
    Private Sub PsubF5New()
        ' No projection is made for the Default record, before loading completes, or while any
        ' field is in error. samRecord and amCF are cloned and put back in Finally, so the
        ' screen's values are only borrowed and the caller's record is untouched. A shorter amCF
        ' is grown to indexes 0 to 14.
        If Not bAmILoaded Or bIAmDefault Then Exit Sub
        If pfunAreThereAnyFieldErrors() > 0 Then Exit Sub
        Dim saHold() As String = CType(samRecord.Clone, String())
        If amCF Is Nothing OrElse UBound(amCF) < 13 Then ReDim Preserve amCF(14)
        Dim amCFHold() As String = CType(amCF.Clone, String())
        Try
            For i As Integer = 1 To 22
                If iaFLen(i) > 0 Then
                    Dim s As String = Trim(CType(alBoxes(i), TextBox).Text)
                    Select Case i
                        Case 3, 8, 12, 18, 21
                            If s <> "" Then s = ChangeToMDY(s)
                    End Select
                    samRecord(i) = s
                End If
            Next
            ' Fields 23 to 29 are the ones set during Monthly Processing. They are emptied for
            ' this run so earlier results are not fed into the month-by-month calculation.
            For i As Integer = 23 To 29
                samRecord(i) = ""
            Next
            ' The first month is the month of the Alternate begin (field 18) when given, otherwise
            ' of the begin date (field 3), always from day 1.
            Dim dBegin As Date = modGetDate(samRecord(3), True)
            If Trim(samRecord(18)) <> "" Then dBegin = modGetDate(samRecord(18), True)
            Dim dMonth As Date = DateSerial(dBegin.Year, dBegin.Month, 1)
            LV1.BeginUpdate()
            LV1.Items.Clear()
            Dim bStarted As Boolean = False
            For iMonth As Integer = 1 To 600
                ' Day 0 of the next month is the last day of this one. For example, month 2 gives
                ' DateSerial(y, 3, 0), the end of February. Both calc dates are set to that month
                ' end before one record is calculated.
                Dim dEnd As Date = DateSerial(dMonth.Year, dMonth.Month + 1, 0)
                amCF(1) = Format(dEnd, "MM/dd/yyyy")
                amCF(2) = amCF(1)
                qsubCalcOneRecord(1)
                ' Leading months with a zero monthly amount are listed but cannot end the loop, so
                ' a deferred record is not cut off early. Listing stops at the first started month
                ' whose months to go are 0 or less, or after 600 months.
                If amCR(1) <> 0 Then bStarted = True
                Dim lvi As New ListViewItem(Format(dMonth, "MM/yyyy"))
                lvi.SubItems.Add(Format(amCR(1), "#,##0.00"))
                lvi.SubItems.Add(Format(amCR(2), "#,##0.00"))
                lvi.SubItems.Add(Format(amCR(3), "#,##0.00"))
                lvi.SubItems.Add(Format(amCR(5), "#0"))
                LV1.Items.Add(lvi)
                If bStarted And amCR(5) <= 0 Then Exit For
                dMonth = dMonth.AddMonths(1)
            Next
            LV1.EndUpdate()
            ' The list takes the calculated panel's place and width, and runs down to the form's
            ' bottom.
            With LV1
                .Top = PanelCalculated.Top
                .Left = PanelCalculated.Left
                .Width = PanelCalculated.Width
                .Height = iMyFormHeight - .Top
                .Visible = True
                .BringToFront()
            End With
            LblCloseLV1.Visible = True
            LblCloseLV1.BringToFront()
        Catch ex As Exception
            ' On any calculation failure the list is closed and hidden, with no message. The
            ' Finally still restores the record.
            LV1.EndUpdate()
            LV1.Visible = False
        Finally
            samRecord = saHold
            amCF = amCFHold
        End Try
    End Sub

    Private Sub PsubF5Clear()
        LV1.Visible = False
        LblCloseLV1.Visible = False
    End Sub

    ''' <summary>
    ''' A changed note is saved into the notes store at once. It also flags the notes file for F4 to
    ''' save, and sets bmChanged so that Escape asks first. F4 is shown so the user can finish.
    ''' </summary>
    Private Sub psubOpenNotes()
        If Not LabelNotes.Visible Then Exit Sub
        If bmmodIDNotesIsOpen = False Then modIDsubNotesOpen("C")
        smmodIDNotesForOneId = modIDfunNotesGetANote(samRecord(30))
        Dim f As New FormNotes
        Try
            f.ShowDialog(Me)
        Finally
            f.Dispose()
        End Try
        If bmIDNotesWereChangedInFormNotes Then
            modIDsubNotesSaveANote(samRecord(30), smmodIDNotesForOneId)
            bmIDNotesForThisIDChanged = True
            bmChanged = True
            LabelNotesText.Text = smmodIDNotesForOneId
            LabelF4.Visible = True
        End If
        smmodIDNotesForOneId = ""
        qsubMoveCursor(alMoveCursorArray)
    End Sub

    ''' <summary>Get a value is offered while editing (not on the delete screen) a field 1 to 22.</summary>
    Private Sub psubSetLabelF7()
        ' F7 is shown for fields 1 to 22 when the delete label is hidden, or in Edit Several,
        ' where F6 means get prior. The menu item follows the label.
        LabelF7.Visible = (Not LabelF6.Visible Or bmWalkingThruFields) And imCurrent > 0 And imCurrent < 23
        MenuF7.Enabled = LabelF7.Visible
    End Sub

    ''' <summary>The Adjustment is offered for a record already calculated (it has a calc date).</summary>
    Private Sub psubShowBtnAdjust()
        ' The Default record, the add screen and the delete screen never show the Adjustment, nor
        ' does a record with an empty calc date.
        Dim bShow As Boolean = Not bIAmDefault And imWhat = 2 And Trim(tboxCalcDate.Text) <> ""
        LabelF8.Visible = bShow
        LblF8Message.Visible = bShow
    End Sub

    ''' <summary>
    ''' F8 Adjustment: the amount (field 4) changes by the entered amount and the record continues
    ''' on its Alternate fields after the month its balance is calculated through (field 23):
    ''' Alternate begin = the 1st of the next month, Alternate amount = that balance plus the
    ''' change, Alternate term = months to go.
    ''' </summary>
    Private Sub psubbtnadjust()
        If Not LabelF8.Visible Then Exit Sub
        ' The text after cmChar gives the entry's caption and starting value, joined by smdot.
        smHelpDescription = "Enter the increase (or, with a minus sign, the decrease) of " & saFName(4) & "." & smFeed _
            & "The record continues on its Alternate fields from the month after " & Trim(tboxCalcDate.Text) & "." & smFeed _
            & cmChar & "Adjustment" & smdot & "0.00"
        ' The code continues only when the dialog opens, returns OK, and the answer is not
        ' smsquare.
        If Not (qfunOpenAForm(Me, "GETONEVALUE") And modDialogResult = DialogResult.OK And smHelpDescription <> smsquare) Then Exit Sub
        Dim sChange As String = Trim(smHelpDescription)
        If Not IsNumeric(sChange) Then
            qsubOK("Entered value: " & sChange & smFeed & "is not an amount.", "Adjustment")
            Exit Sub
        End If
        ' Example: amount 1000.00, balance 400.00 and change -100 give an amount of 900.00 and an
        ' Alternate amount of 300.00. Alternate begin becomes the first of the month after the
        ' calc date, and Alternate term becomes the months to go. Non-numeric amount or balance
        ' boxes count as 0.
        Dim dChange As Decimal = CDec(sChange)
        Dim dAmount As Decimal = 0
        Dim dBalance As Decimal = 0
        If IsNumeric(tboxAmount.Text) Then dAmount = CDec(tboxAmount.Text)
        If IsNumeric(tboxBalance.Text) Then dBalance = CDec(tboxBalance.Text)
        tboxAmount.Text = Format(dAmount + dChange, "0.00")
        Dim dThru As Date = modGetDate(tboxCalcDate.Text, True)
        tboxAltBegin.Text = Format(DateSerial(Year(dThru), Month(dThru) + 1, 1), "MM/dd/yyyy")
        tboxAltAmount.Text = Format(dBalance + dChange, "0.00")
        tboxAltTerm.Text = Trim(tboxMonthsToGo.Text)
        ' The four changed fields go through the leave step, as if each had been typed and left.
        For Each i As Integer In New Integer() {4, 18, 19, 20}
            psubLeaveAField(i)
        Next
        bmFormAdjustmentIWasAdjusted = True
        bIAlreadyAdjustedThisRecord = True
        psubTextBoxFocus(4)
    End Sub

    ''' <summary>
    ''' This record's monthly amount (field 24) as debit and credit Journal lines, allocated by the
    ''' Methods found in its GL accounts, on the report view.
    ''' </summary>
    Private Sub psubViewAllocations()
        ' A non-numeric monthly amount counts as 0. The debit and credit lines carry the same
        ' amount, each with its own GL account.
        Dim dAmount As Decimal = 0
        If IsNumeric(tboxThisPeriod.Text) Then dAmount = CDec(tboxThisPeriod.Text)
        almJVArray = New ArrayList
        almJVArray.Add(modfunAllocatePackJVArray(Trim(tboxGLDebit.Text), "", Trim(tboxDesc.Text), "D", dAmount, samRecord(30)))
        almJVArray.Add(modfunAllocatePackJVArray(Trim(tboxGLCredit.Text), "", Trim(tboxDesc.Text), "C", dAmount, samRecord(30)))
        almMethods = New ArrayList
        almCostCenters = New ArrayList
        salPage = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        salPage.Add(samCompanies(0, 4))
        salPage.Add("Allocation of " & saFName(24) & " for " & Trim(lblBasicInfo.Text))
        salPage.Add("In, Out = counters for system purposes only.")
        imTitleLines = 3
        ' The report opens only if some line was allocated. The report and JV lists are emptied
        ' afterwards either way.
        almJVArray = modfunAllocateAllocate(almJVArray, True, True)
        If bmDidAnyAllocationsOccur Then
            qfunOpenAForm(Me, "REPORTVIEW")
        Else
            qsubOK("Neither " & saFName(9) & " nor " & saFName(10) & " contains an Allocation Method.", "No allocation")
        End If
        salPage = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        almJVArray = New ArrayList
        qsubMoveCursor(alMoveCursorArray)
    End Sub

    Private Sub psubLoadSetupEditPMethods()
        ' The methods screen can change shared state. So bmChanged, the current field, the mode
        ' and the packed values are saved here and put back after it closes, and this screen
        ' resumes as it was.
        Dim bSaveChanged As Boolean = bmChanged
        Dim iSaveCurrent As Integer = imCurrent
        Dim iSaveWhat As Integer = imWhat
        Dim sValues As String = modPack()
        ' If the lock fails (imError not 0), the screen is not opened and imError is cleared. Once
        ' the screen is open, the unlock is tried in Finally, whatever happens.
        qsubLock("T")
        If imError = 0 Then
            Dim frm As Form = New SetupEditPMethods
            bmWasSetupEditCalledFromFieldsScreen = True
            Try
                frm.ShowDialog(Me)
            Catch ex1 As Exception
                Dim PError As String = Err.Description & smFeed & smFeed & ex1.ToString & smFeed
                qsubInternalError("An error occurred trying to open (or while operating within) module: " & frm.Name & smFeed, PError)
            Finally
                frm.Dispose()
                Try
                    qsubUnLock("T")
                Catch
                End Try
            End Try
        Else
            imError = 0
        End If
        bmWasSetupEditCalledFromFieldsScreen = False
        Me.Refresh()
        ' The method and cost-center lists are emptied after the screen closes, before the saved
        ' values are unpacked.
        almMethods = New ArrayList
        almCostCenters = New ArrayList
        modUnpack(sValues)
        bmChanged = bSaveChanged
        imCurrent = iSaveCurrent
        imWhat = iSaveWhat
    End Sub

    ''' <summary>The rows of a ListView, columns iFirst to iLast, as TAB lines, the header first.</summary>
    Private Function modfunListViewCopyRange(ByVal lv As ListView, ByVal iFirst As Integer, ByVal iLast As Integer, ByVal bHeader As Boolean) As ArrayList
        ' The header reads lv.Columns for every index from iFirst to iLast. Rows with fewer
        ' subitems get empty cells but keep their tabs, so columns line up. For example, columns 0
        ' to 2 on a row of two subitems give "a", TAB, "b", TAB.
        Dim al As New ArrayList
        Dim s As String
        If bHeader Then
            s = ""
            For j As Integer = iFirst To iLast
                s &= lv.Columns(j).Text
                If j < iLast Then s &= vbTab
            Next
            al.Add(s)
        End If
        For Each item As ListViewItem In lv.Items
            s = ""
            For j As Integer = iFirst To iLast
                If j < item.SubItems.Count Then s &= item.SubItems(j).Text
                If j < iLast Then s &= vbTab
            Next
            al.Add(s)
        Next
        Return al
    End Function

#End Region

End Class
