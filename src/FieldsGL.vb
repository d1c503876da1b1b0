''' <summary>
''' Edits one master-file record held in the shared samRecord array, and for general-ledger records
''' (smAPPU "GLQ") also posts one amount to the account in field 30, with an optional offsetting
''' posting. psubInitialize builds one label and text box per field in PanelFields from samRecord,
''' snapshots their texts in sOldSamBoxes, and wires the posting boxes TB1 to TB5 above them. Keys,
''' clickable labels and both menus route to the psubF* handlers. On F4, psubAreFieldsOkay copies
''' the boxes back into samRecord, validates the dates and the posting, and leaves the posting
''' string in sPH. psubF4 then saves the history, adds the amount to the balance in field 4, stamps
''' field 8, leaves the offset posting in smLSBOFieldChangeBySystem and closes. imWhat (1 add, 2
''' edit, 3 delete) decides the title, the panels shown and what Escape must confirm.
''' </summary>
Public Class FieldsGL
    Inherits MasterForm
    ''' <summary>
    ''' Pending posting built by pfunTestPosting: account, posting date in MDY form, amount, TB3
    ''' text, TB4 text and offset account, joined by cmChar. Empty means there is nothing to post.
    ''' </summary>
    Private sPH As String = ""
    ''' <summary>
    ''' True only while TB5_DoubleClick runs psubF7, so the imported value goes into TB5 instead of
    ''' the current field box.
    ''' </summary>
    Private bIAmTB5 As Boolean = False
    Private sIncomingPayment As String = ""
    Private slblBasicInfo As String = ""
    Private bRecalculateMatDate As Boolean = False
    ''' <summary>
    ''' Text of every box in alBoxes as loaded, index for index; pfunDidChangesOccur compares the
    ''' boxes against it to detect edits.
    ''' </summary>
    Private sOldSamBoxes() As String
    ''' <summary>
    ''' When set, psubf5 stamps field 58 with smDate after a successful validation; only
    ''' TB1_TextChanged sets it, when imCurrent is 0.
    ''' </summary>
    Private bSetDelinquentUpdateDate As Boolean = False
    ''' <summary>
    ''' Help text last built by psubRTB1Text for the current field; psubF1 passes it to the
    ''' quick-help display.
    ''' </summary>
    Private sThisFieldHelp As String
    Private bFieldValueChanged As Boolean = False
    Private alMoveCursorArray As ArrayList
    Private bAreFieldsOkay As Boolean = False
    ''' <summary>
    ''' Lets FieldsGL_Closing close the form without asking; psubF4 and a confirmed psubEscape set
    ''' it before calling psubClose.
    ''' </summary>
    Private bOkayToEnd As Boolean = False
    Private bIAmDefault As Boolean = False
    Dim MenuF4 As New MenuItem
    Dim MenuF6 As New MenuItem

    Dim allabelsA As ArrayList
    ''' <summary>
    ''' Field text boxes, with box i holding field i; index 0 is a placeholder that is never shown,
    ''' so indexes match samRecord and the field numbers.
    ''' </summary>
    Dim alBoxes As ArrayList
    ''' <summary>
    ''' Box that last got focus, from either alBoxes or alTopBoxes; the arrow-key moves and psubF7
    ''' all work from it.
    ''' </summary>
    Dim iCurrentBox As TextBox
    ''' <summary>
    ''' TB1 to TB5 at indexes 1 to 5 behind a placeholder at 0, so the up and down keys can step
    ''' through the posting boxes.
    ''' </summary>
    Dim alTopBoxes As ArrayList
    ''' <summary>
    ''' Stays False until FieldsGL_Load has built the screen, so TB1_TextChanged does not count
    ''' anything that happens while loading as a user edit.
    ''' </summary>
    Dim bIamLoaded As Boolean = False
    ''' <summary>
    ''' Rebuilds the main menu from scratch and merges it into MainMenu1: a File menu with the same
    ''' actions as the function-key labels, the shared WBarEdit menu and a Help menu. The print item
    ''' copies LabelF9's visibility, so this must run after FieldsGL_Load has set up the labels.
    ''' </summary>
    Private Sub psubMyMainMenu()
        Dim MainM As New MainMenu
        Dim mi As Menu.MenuItemCollection

        mi = MainM.MenuItems
        mi.Add(ModForm.MainMenu1.MenuItems(0).Text) '&File
        With MainM.MenuItems(MainM.MenuItems.Count - 1).MenuItems
            .Add("&Print field values", AddressOf btnF9_Click).Enabled = LabelF9.Visible
            .Add("Field &names, definitions", AddressOf lblClick1_Click)
            .Add("-")
            .Add("&Escape", AddressOf btnEscape_Click)
            ' The finish item's text tells the user whether F4 ends the edit or moves on to the
            ' next record in Edit Several mode.
            If bmWalkingThruFields = False Then
                .Add("-")
                MenuF4 = New MenuItem("&Finished with this record", AddressOf btnF4_Click)
                .Add(MenuF4)
            Else
                .Add("-")
                MenuF4 = New MenuItem("&Finished, get next record", AddressOf btnF4_Click)
                .Add(MenuF4)
            End If
            If bmMarketing = True Then
                .Add("-")
                .Add("&Marketing Screen", AddressOf psubShowMarketing_click)
            End If
        End With
        mi.Add(WBarEdit)
        mi.Add("&Help")
        With MainM.MenuItems(MainM.MenuItems.Count - 1).MenuItems
            .Add(WBarHelpFiles)
            .Add(WBarAbout)
        End With

        ' Clearing first keeps repeated calls from stacking duplicate menus.
        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(MainM)
    End Sub
    ''' <summary>
    ''' Fills the posting boxes with their defaults and builds the field boxes from samRecord. It
    ''' must run once per load, before any handler reads alBoxes, alTopBoxes or sOldSamBoxes.
    ''' </summary>
    Private Sub psubInitialize()
        ' The posting date carries over in smMyGLPostingDate, which psubF4 sets to the last date
        ' posted, and falls back to smDate when empty.
        If smMyGLPostingDate = "" Then
            smMyGLPostingDate = smDate
        End If
        TB1.Text = smMyGLPostingDate
        TB2.Text = "0.00"
        ' The default offset account is 1000 unless this record is account 1000 itself. In that
        ' case the box is left blank, and pfunTestPosting refuses a nonzero amount until an offset
        ' is typed.
        If samRecord(30) <> "1000" Then
            TB5.Text = "1000"
        Else
            TB5.Text = ""
        End If
        sIncomingPayment = samRecord(27)

        allabelsA = New ArrayList
        alBoxes = New ArrayList
        ' Placeholder at index 0, so that box i and label i belong to field i.
        Dim tb0 = New TextBox
        alBoxes.Add(tb0)
        Dim l0 = New Label
        allabelsA.Add(l0)
        PanelFields.Controls.Clear()
        Dim iTop As Integer = 1
        Dim i As Integer
        Dim l As Integer
        Dim tb As TextBox
        Dim lb As Label
        Dim iWidth As Integer
        ' One label and one box per field, stacked LabelTest.Height apart. Date fields (type D)
        ' are shown through ShowAnyDate, and MaxLength comes from the field length table.
        For i = 1 To imMaxFields
            tb = New TextBox
            tb.Name = "Textbox" & i
            If saFType(i) = "D" Then
                tb.Text = ShowAnyDate(samRecord(i))
            Else
                tb.Text = samRecord(i)
            End If
            tb.MaxLength = iaFLen(i)
            tb.Width = TextBoxTest.Width
            tb.Left = TextBoxTest.Left
            tb.BorderStyle = TextBoxTest.BorderStyle
            tb.Top = iTop
            tb.ContextMenu = TextBoxTest.ContextMenu

            ' Short fields get narrower boxes, derived from the template. For example, a length-10
            ' field is TextBoxTest.Width - 190 pixels wide, while a 1- or 2-character field is
            ' fixed at 15 or 30 pixels and forced to upper case. Lengths of 40 or more keep the
            ' full template width.
            If iaFLen(i) < 40 Then
                iWidth = tb.Width
                Select Case iaFLen(i)
                    Case 1
                        tb.Width = 15
                        tb.CharacterCasing = CharacterCasing.Upper
                    Case 2
                        tb.Width = 30
                        tb.CharacterCasing = CharacterCasing.Upper
                    Case 3
                        tb.Width = 40
                    Case 4, 5
                        tb.Width = 60
                    Case 7, 10 'allow for a smaller window
                        tb.Width = iWidth - 190
                    Case 12
                        tb.Width = iWidth - 175
                    Case 15
                        tb.Width = iWidth - 100
                    Case Else
                        tb.Width = iWidth - 155
                End Select
            End If

            lb = New Label
            lb.Name = "Label" & i
            ' Field 30 is the account number: its label gets an asterisk prefix and its box gets
            ' the info colour, giving a label such as "* 30) " followed by the field name.
            If i = 30 Then ' account number
                lb.Text = "* "
                tb.BackColor = FColors.LblINFO.BackColor
            End If
            lb.Text = lb.Text & i & ") "
            lb.Text = lb.Text & qfunampersand(saFName(i))

            lb.TextAlign = LabelTest.TextAlign
            lb.Width = LabelTest.Width
            lb.Left = LabelTest.Left
            lb.Top = iTop
            allabelsA.Add(lb)
            alBoxes.Add(tb)
            ' Fields 4 and 8 are locked because psubF4 writes them itself: 4 is the balance and 8
            ' is the last posting date. psubGetNextBox and psubGetPriorBox step over them. Only a
            ' GL account has them; the other records edited here type their fields 4 and 8.
            Select Case If(smAPPU = "GLQ" Or i = 30, i, 0)
                Case 4
                    tb.Enabled = False
                    ToolTip1.SetToolTip(lb, "Locked out from access. Right click ""Field names"" for more information.")
                Case 8
                    tb.Enabled = False
                    ToolTip1.SetToolTip(lb, "Locked out from access. Right click ""Field names"" for more information.")
                Case 30
                    tb.Enabled = False
                    ToolTip1.SetToolTip(lb, "Locked out from access. Right click ""Field names"" for more information.")
                Case Else
                    ToolTip1.SetToolTip(tb, "Double click or F2 to import an existing value.")
                    ToolTip1.SetToolTip(lb, "While in the field box, double click or F2 to import an existing value.")

            End Select
            PanelFields.Controls.Add(lb)
            PanelFields.Controls.Add(tb)
            iTop = iTop + LabelTest.Height
            ' Every field box shares these handlers. Enter tracks the current box and the help
            ' text, Leave runs TB1_Leave (which also rechecks the posting date in TB1), and
            ' KeyDown drives the arrow and Return moves.
            AddHandler tb.Enter, AddressOf TB1_Enter
            AddHandler tb.Leave, AddressOf TB1_Leave
            AddHandler tb.TextChanged, AddressOf TB1_TextChanged
            AddHandler tb.KeyPress, AddressOf qsubWin7TextBoxKeyPress
            AddHandler tb.KeyDown, AddressOf MyBoxes_KeyDown
        Next

        Dim c As Control
        'following adds the key press handler only to textboxes on panelpost
        For l = 0 To PanelPost.Controls.Count - 1
            c = PanelPost.Controls.Item(l)
            If c.GetType Is GetType(TextBox) Then
                Try
                    AddHandler CType(c, TextBox).KeyPress, AddressOf qsubWin7TextBoxKeyPress
                Catch
                End Try
            End If
        Next
        ' The snapshot is taken after the boxes are filled and before any edit can happen, so
        ' pfunDidChangesOccur sees only user changes.
        ReDim sOldSamBoxes(alBoxes.Count - 1)
        For i = 0 To alBoxes.Count - 1
            sOldSamBoxes(i) = CType(alBoxes.Item(i), TextBox).Text
        Next
        ' slblBasicInfo must already hold the mode text from FieldsGL_Load; field 1 is appended
        ' here, and TB1_TextChanged refreshes it whenever field 1 is edited.
        lblBasicInfo.Text = slblBasicInfo & "  " & samRecord(1)
        alTopBoxes = New ArrayList
        Dim tbTop0 = New TextBox
        alTopBoxes.Add(tbTop0)
        alTopBoxes.Add(TB1)
        alTopBoxes.Add(TB2)
        alTopBoxes.Add(TB3)
        alTopBoxes.Add(TB4)
        alTopBoxes.Add(TB5)
        ' The posting boxes get only Enter, Leave and navigation handlers here, so their arrow
        ' keys move among TB1 to TB5 only.
        For i = 1 To alTopBoxes.Count - 1
            Dim tbTop As TextBox = CType(alTopBoxes.Item(i), TextBox)
            AddHandler tbTop.Enter, AddressOf TB1Top_Enter
            AddHandler tbTop.Leave, AddressOf TB1Top_Leave
            AddHandler CType(alTopBoxes.Item(i), TextBox).KeyDown, AddressOf MyTopBoxes_KeyDown
        Next
        psubRTB1Text()

    End Sub

    ''' <summary>
    ''' Sets imCurrent to the posting box index 1 to 5, so imCurrent means a field number only after
    ''' a field box has been entered. A sender not in the list gives index -1, and the Catch moves
    ''' focus to RTB1.
    ''' </summary>
    Private Sub TB1Top_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim i As Integer
        Try
            i = alTopBoxes.IndexOf(sender)
            iCurrentBox = CType(alTopBoxes.Item(i), TextBox)
            imCurrent = i
            ' znote, wrote this to overcome a bug from a Win 7 box that won't notice it's been clicked upon.
            iCurrentBox.SelectionStart = 0
            iCurrentBox.SelectionLength = Len(iCurrentBox.Text)
        Catch
            RTB1.Focus()
        End Try
    End Sub

    Private Sub TB1Top_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub MyTopBoxes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        ' Return and Down move forward and Up moves back; the key code is kept as text in the
        ' shared smKeyDown.
        smKeyDown = CType(e.KeyCode, String)
        Select Case smKeyDown
            Case vbKeyReturn, vbKeyDown
                psubGetNextBoxTop()
            Case vbKeyUp
                psubGetPriorBoxTop()
        End Select
    End Sub

    ''' <summary>
    ''' Moves to the next posting box and wraps from TB5 back to TB1. If iCurrentBox is not a
    ''' posting box, IndexOf gives -1, which becomes 0 and is raised to 1, so focus lands on TB1.
    ''' </summary>
    Private Sub psubGetNextBoxTop()
        Dim iCurrent As Integer
        iCurrent = alTopBoxes.IndexOf(iCurrentBox)

        Try
            If iCurrent < alTopBoxes.Count - 1 Then
                iCurrent = iCurrent + 1
                If iCurrent < 1 Then
                    iCurrent = 1
                End If
            Else
                iCurrent = 1

            End If
        Catch
            RTB1.Focus()
        End Try
        Try
            iCurrentBox = CType(alTopBoxes.Item(iCurrent), TextBox)
            iCurrentBox.Focus()

        Catch
            RTB1.Focus()
        End Try
    End Sub

    ''' <summary>
    ''' Moves to the previous posting box without wrapping, so at TB1 it stays on TB1. Unlike the
    ''' forward move, an index of -1 is left as is, so Item throws and focus goes to RTB1.
    ''' </summary>
    Private Sub psubGetPriorBoxTop()
        Dim iCurrent As Integer
        iCurrent = alTopBoxes.IndexOf(iCurrentBox)
        Try
            If iCurrent > 1 Then
                iCurrent = iCurrent - 1
            End If
        Catch
            RTB1.Focus()
        End Try
        Try
            iCurrentBox = CType(alTopBoxes.Item(iCurrent), TextBox)
            iCurrentBox.Focus()

        Catch
            RTB1.Focus()
        End Try
    End Sub
    ''' <summary>
    ''' Validates the whole screen and leaves the verdict in bAreFieldsOkay. The trimmed box texts
    ''' are first copied into samRecord so pfunTestfields can test and normalise them. On a field
    ''' error, the string from modPack goes back through modUnpack, and imCurrent points at the
    ''' first bad field, which the callers refocus. The posting is tested only when every field
    ''' passes, and a posting error empties sPH so nothing is posted.
    ''' </summary>
    Private Sub psubAreFieldsOkay()
        bAreFieldsOkay = False
        Dim s As String
        s = modPack()
        Dim i As Integer
        For i = 1 To imMaxFields
            samRecord(i) = Trim(CType(alBoxes.Item(i), TextBox).Text)
        Next

        Dim sError As String = pfunTestfields()
        If sError <> "" Then
            bAreFieldsOkay = False
            modUnpack(s)
            ' pfunTestfields puts the first failing field number into smHelpDescription. It is
            ' assigned to imCurrent after the message box, so the caller's refocus lands on that
            ' field.
            Dim iI As Integer = imCurrent
            If smHelpDescription <> "" Then iI = CType(smHelpDescription, Integer)
            qfunMsgBox(sError & qfunPadForBiggerMsgBox(200), "Field Errors", "O", "O", "1")
            imCurrent = iI
        Else
            bAreFieldsOkay = True
        End If
        If bAreFieldsOkay = True Then
            sError = pfunTestPosting()
            If sError <> "" Then
                bAreFieldsOkay = False
                qfunMsgBox(sError & qfunPadForBiggerMsgBox(200), "Posting Error", "O", "O", "1")
                sPH = ""
            End If
        End If
        ' smHelpDescription is shared, so it is cleared before the next user of it.
        smHelpDescription = ""
    End Sub
    ''' <summary>
    ''' Returns every field error in one message, or an empty string when all fields pass. Only type
    ''' D fields are checked: each non-blank date goes through modTestDate and is then rewritten in
    ''' MDY form. A year that differs from smDate's year only shows LabelWrongYear and is not an
    ''' error; so does a value too short to read characters 6 to 9, the YYYY of MM/DD/YYYY.
    ''' </summary>
    Private Function pfunTestfields() As String
        Dim sS As String = ""
        Dim s As String
        Dim i As Integer
        LabelWrongYear.Visible = False
        For i = 1 To imMaxFields
            s = samRecord(i)
            Select Case saFType(i)
                Case "D"
                    If s <> "" Then
                        s = modTestDate(s)
                        ' modTestDate reports failure through the shared imError, which is reset
                        ' here so the next field starts clean.
                        If imError <> 0 Then
                            ' The first failing field is the one psubAreFieldsOkay returns to.
                            If sS = "" Then smHelpDescription = CStr(i)
                            sS = sS & "Field " & i & " " & saFName(i) & " invalid date: " & s & smFeed
                            sS = sS & modErrorMessage(imError) & smFeed
                            sS = sS & smFeed
                            imError = 0
                        Else
                            ' make it pass thru the format procedures here
                            s = ChangeToMDY(s)
                            Try
                                If smDate.Substring(6, 4) <> s.Substring(6, 4) Then
                                    LabelWrongYear.Visible = True
                                End If
                            Catch ex As Exception
                                LabelWrongYear.Visible = True
                            End Try
                        End If
                    End If
            End Select
            ' Values are written back only while no error has been found, so after the first
            ' failure no later date is rewritten in MDY form; the caller restores the packed state
            ' on failure anyway.
            If sS = "" Then
                samRecord(i) = s
            End If
        Next
        Return sS
    End Function
    ''' <summary>
    ''' Checks the posting boxes and, when they pass, builds sPH. A zero amount means no posting, so
    ''' the function returns empty and sPH stays empty. Otherwise the date must pass modTestDate,
    ''' and the offset in TB5 must be non-blank and differ from the account in field 30. When
    ''' alFASBUSCPar2PaydownNumbers is non-empty, the trimmed offset must also appear in it.
    ''' </summary>
    Private Function pfunTestPosting() As String
        Dim s As String = ""
        Dim sPosting As String
        sPH = ""
        Dim dM As Double = 0
        Try
            ' A non-numeric amount becomes 99 so the checks go on. Its message is returned unless
            ' a later check returns its own, and the caller then empties sPH.
            dM = CDbl(TB2.Text)
        Catch
            dM = 99
            s = "Invalid Posting Amount."
        End Try
        If dM = 0 Then
            Return s
        End If


        sPosting = modTestDate(TB1.Text)
        If imError <> 0 Then
            s = "Invalid posting date:" & TB1.Text
            imError = 0
            Return s
        End If
        If TB5.Text = samRecord(30) Then
            s = "Offset can't be the same account number"
            Return s
        End If
        If Trim(TB5.Text) = "" Then
            s = "Offset is blank.  Must contain a value"
            Return s
        End If
        If alFASBUSCPar2PaydownNumbers.Count > 0 Then
            Dim sN As String = Trim(TB5.Text)
            If alFASBUSCPar2PaydownNumbers.IndexOf(sN) < 0 Then
                s = "Offset account number does not exist"
                Return s
            End If
        End If

        ' Example: account 1200, amount 1234.5 and offset 1000 give the parts 1200, the posting
        ' date in MDY form, 1,234.50, the TB3 text, the TB4 text and 1000, joined by cmChar.
        ' psubF4 splits them back by position.
        sPH = samRecord(30) & cmChar
        sPH = sPH & ChangeDateToMDY(CDate(sPosting)) & cmChar
        sPH = sPH & Format(dM, "#,##0.00") & cmChar
        sPH = sPH & TB3.Text & cmChar
        sPH = sPH & TB4.Text & cmChar
        sPH = sPH & TB5.Text
        Return s
    End Function
    ''' <summary>
    ''' True when any field box differs from its loaded text, or when the posting amount is nonzero
    ''' or not a number. The loop starts at 1, past the placeholder. bRecalculateMatDate ends False
    ''' on every path.
    ''' </summary>
    Private Function pfunDidChangesOccur() As Boolean
        bRecalculateMatDate = False
        Dim sOld As String
        Dim s As String
        Dim bW As Boolean = False

        Dim i As Integer
        For i = 1 To alBoxes.Count - 1
            sOld = sOldSamBoxes(i)
            s = CType(alBoxes.Item(i), TextBox).Text

            If sOld <> s Then
                bW = True
                If i = 0 Then 'recalculate maturity date

                    bRecalculateMatDate = False '  for now, record will come up as "deleted"

                End If
                bRecalculateMatDate = False
            End If
        Next

        Dim d As Double = 0
        Try
            d = CDbl(TB2.Text)
        Catch
            d = 99
        End Try
        If d <> 0 Then
            bW = True
        End If
        Return bW
    End Function
    ''' <summary>
    ''' Clears the shared help selectors so the quick help shows this field's text from
    ''' sThisFieldHelp.
    ''' </summary>
    Private Sub psubF1()
        smHelpFileName = ""
        smHelpDescription = ""
        ModForm.qsubQuickHelp(sThisFieldHelp)
        smHelpDescription = ""
        ModForm.qsubMoveCursor(alMoveCursorArray)
    End Sub

    ''' <summary>
    ''' Finishes the record. The Do loop body runs at most once: it is entered only when validation
    ''' passed, and it ends either with Exit Sub after closing or with Exit Do when the user
    ''' cancels. Falling out of the loop refocuses the box at imCurrent, which after a failed
    ''' validation is the first bad field.
    ''' </summary>
    Private Sub psubF4()
        psubAreFieldsOkay()
        smLSBOFieldChangeBySystem = ""
        smHelpDescription = ""
        Do While bAreFieldsOkay = True
            Dim bChanges As Boolean = pfunDidChangesOccur()
            ' An add (imWhat 1) with no edits asks before adding a copy of the donor record. Yes
            ' adds it, No closes without adding and drops the posting, and Cancel stays on the
            ' screen.
            If bChanges Or imWhat = 1 Then
                Dim s As String = ""
                If imWhat = 1 AndAlso bChanges = False Then
                    s = ""
                    Dim s1 = "This new record appears to be identical to the donor record." & smFeed
                    s1 = s1 & "Possibly ""Add a new record"" was selected accidentally." & smFeed
                    s1 = s1 & smFeed
                    s1 = s1 & "Do you you want to Add this new record?    " & smFeed
                    s1 = s1 & "Yes = Finished and Add the new record." & smFeed
                    s1 = s1 & "No  = Finished, do not Add the record." & smFeed
                    s1 = s1 & "Cancel = remain on this screen." & smFeed
                    s = qfunMsgBox(s1 & qfunPadForBiggerMsgBox(200), "New record question", "YNC", "NC", "1")
                    If s = "C" Then
                        Exit Do
                    ElseIf s = "Y" Then
                        bmChanged = True
                    Else
                        sPH = ""
                        bmChanged = False
                    End If
                End If
                immodIDEditSeveralField = 0
            Else
                bmChanged = False
            End If
            bRecalculateMatDate = False
            smLSBOFieldChangeBySystem = ""

            If sPH <> "" Then
                bmChanged = True
                'save journal original transaction
                psubmodGLSaveOneHistory(samRecord(30), sPH)
                Dim s() As String = Split(sPH, cmChar, -1, CompareMethod.Text)
                Dim d As Double = CDbl(s(2))
                ' update balance, maturity date

                Dim dBalance As Double = CDbl(samRecord(4))
                ' Field 4 becomes the old balance plus the amount: with comma grouping, 1,000.00
                ' plus 25.5 gives "1,025.50". Field 8 becomes smDate, and the posting date is kept
                ' in smMyGLPostingDate as the next default.
                samRecord(4) = Format(d + dBalance, "#,##0.00")
                samRecord(8) = smDate   ' update last posting date
                smMyGLPostingDate = s(1)
                smHelpDescription = "POSTED"

                ' TB5 as * has offset acct number, process the offsetting posting
                If Trim(s(5)) <> "" Then
                    ' The offset posting reverses the sign, so 25.50 here becomes -25.50 on the
                    ' offset account. It is not posted by this form; it is left in the shared
                    ' smLSBOFieldChangeBySystem.
                    d = d * -1
                    sPH = s(5) & cmChar
                    sPH = sPH & s(1) & cmChar ' date
                    sPH = sPH & Format(d, "#,##0.00") & cmChar '$ change
                    sPH = sPH & s(3) & cmChar '  description
                    sPH = sPH & s(4) & cmChar ' check number
                    sPH = sPH & samRecord(30) ' original acct number, used for reversals
                    smLSBOFieldChangeBySystem = sPH

                End If

            End If
            ' Set before psubClose so that FieldsGL_Closing lets the form close without the escape
            ' question.
            bOkayToEnd = True
            psubClose()
            Exit Sub
        Loop
        bRecalculateMatDate = False
        iCurrentBox = CType(alBoxes.Item(imCurrent), TextBox)
        TB1_Enter(iCurrentBox, System.EventArgs.Empty)
        iCurrentBox.Focus()
    End Sub
    ''' <summary>
    ''' Validates, builds a record view and shows it in the report viewer; if validation fails, it
    ''' refocuses the first bad field instead. Errors inside the Try are swallowed, and the shared
    ''' report lists are reset afterwards either way, so the next report starts empty.
    ''' </summary>
    Private Sub psubf5() ' review changes
        Dim e As New EventArgs
        Try
            psubAreFieldsOkay()
            If bAreFieldsOkay = True Then
                If bSetDelinquentUpdateDate = True Then
                    samRecord(58) = smDate
                End If
            Else
                qsubMoveCursor(alMoveCursorArray)
                qsubDoing(False, " ")
                iCurrentBox = CType(alBoxes.Item(imCurrent), TextBox)
                TB1_Enter(iCurrentBox, System.EventArgs.Empty)
                iCurrentBox.Focus()

                Exit Sub
            End If
            qsubDoing(True, "Preparing Display")
            Me.Refresh()
            psubModLSBOCreateRecordView()
            If bmCancelPBar = False Then
                ' The width setting applies only while the report form is open and is set back to
                ' 0 after it closes.
                imRVWidthReportNumber = 13
                qfunOpenAForm(Me, "REPORTVIEW")
                imRVWidthReportNumber = 0
            End If
            qsubDoing(False, " ")
        Catch
        End Try
        bmCancelPBar = False
        qsubMoveCursor(alMoveCursorArray)
        qsubDoing(False, " ")
        smHelpDescription = ""
        salPage = New ArrayList
        MLV = New ArrayList
        MLVText = ""
        MLVColumns = New ArrayList
        iCurrentBox = CType(alBoxes.Item(imCurrent), TextBox)
        TB1_Enter(iCurrentBox, System.EventArgs.Empty)
        iCurrentBox.Focus()
    End Sub
    Private Sub psubF6()

    End Sub
    ''' <summary>
    ''' Imports a value from a chooser dialog into the current field box, or into TB5 when bIAmTB5
    ''' is set. imDescriptionFile picks the source, normally the field number + 100. With additional
    ''' reporting, fields 9 to 11, 13, 14, 15 and 17 map to description files 9 to 13, and only then
    ''' is the user asked whether to use the description file or the master-file values.
    ''' </summary>
    Private Sub psubF7()
        Dim i As Integer
        If LabelF7.Visible = False AndAlso bIAmTB5 = False Then
            Exit Sub
        End If
        i = imCurrent
        If bIAmTB5 = True Then
            i = 30
        End If
        Dim s As String

        If Not bmAdditionalReporting Then
            imDescriptionFile = i + 100
        Else ' additional reporting = true
            ' Example: field 13 with additional reporting uses description file 10; answering N
            ' switches it to 113, the master-file values for that field.
            Select Case imCurrent
                Case 9 To 11
                    imDescriptionFile = 9
                Case 13
                    imDescriptionFile = 10
                Case 14
                    imDescriptionFile = 11
                Case 15
                    imDescriptionFile = 12
                Case 17
                    imDescriptionFile = 13
                Case Else
                    imDescriptionFile = i + 100
            End Select
        End If

        imdescriptionFileField = i + 100
        s = "Y"
        If imDescriptionFile < 100 Then
            Dim s1 As String = "A value can be copied from entries in this field's Description File" & smFeed
            s1 = s1 & "or from a list of all values in Master File records." & smFeed
            s1 = s1 & smFeed
            s1 = s1 & "View and copy from:" & smFeed
            s1 = s1 & "D = Description File" & smFeed
            s1 = s1 & "M = Master File values" & smFeed
            s1 = s1 & smFeed
            s = qfunMsgBox(s1 & qfunPadForBiggerMsgBox(100), "Copy from source", "YNC-D-M", "Y", "")
            Me.Refresh()
        End If 'imDescriptionFile < 100 Then

        ' C cancels the import, and N switches to the field-based number kept in
        ' imdescriptionFileField.
        If s <> "C" Then
            If s = "N" Then
                imDescriptionFile = imdescriptionFileField
            End If
            Me.Cursor = Cursors.WaitCursor
            qsubDoing(True, "Displaying file.")

            bOkayToCopyMultipleDescriptions = False
            ' The string packed here is unpacked after the Try, so it is restored even when the
            ' dialog throws.
            Dim sValues As String = modPack()
            Try
                Dim F As Form
                Select Case imDescriptionFile
                    Case 9 To 13
                        F = New FormViewDescriptions
                    Case Else
                        If imDescriptionFile = 4 Then
                            imDescriptionFile = 9
                        End If
                        F = New FormViewDescriptions
                End Select
                F.ShowDialog(Me)
                F.Dispose()
                imdescriptionFileField = 0
            Catch ex As Exception
                Dim sOut As String = ex.ToString & smFeed
            Finally
                Me.Cursor = Cursors.Default
            End Try

            modUnpack(sValues)

            ' For strings, <> Nothing is the same as <> "", so an empty result copies nothing. A
            ' copied value that differs from the box marks the record as changed.
            If smDescription <> Nothing Then

                If bIAmTB5 = True Then
                    If smDescription <> TB5.Text Then
                        TB5.Text = smDescription
                        bmChanged = True
                    End If
                Else
                    If smDescription = iCurrentBox.Text Then
                    Else
                        iCurrentBox.Text = smDescription
                        bmChanged = True
                    End If
                End If


            End If

            qsubDoing(False, "")
        End If  ' HELP OPTION chosen.
        qsubMoveCursor(alMoveCursorArray)
    End Sub
    ''' <summary>
    ''' Posting history is shown only when editing (imWhat 2). It reads the history for the account
    ''' in field 30, opens the report viewer, and reports any exception in a message box. In every
    ''' mode, the descriptions list is reset and focus returns to the current field box.
    ''' </summary>
    Private Sub psubF8()
        If imWhat = 2 Then

            Try ' display previous transactions
                qsubDoing(True, "Reading posting histories ")
                psubmodGLDisplayHistory(samRecord(30))
                qsubDoing(False, " ")
                imRVWidthReportNumber = 24
                qfunOpenAForm(Me, "REPORTVIEW")
                imRVWidthReportNumber = 0
            Catch ex As Exception
                Dim errmsg As String
                errmsg = "System error: Could not prepare a Posting History." & smFeed
                errmsg = errmsg & smFeed
                errmsg = errmsg & Err.Description & smFeed & smFeed
                errmsg = errmsg & ex.ToString & smFeed
                qfunMsgBox(errmsg & qfunPadForBiggerMsgBox(300), "Errors", "O", "O", "1")
            End Try
            smFormReportViewSortStuff = ""
            bmCancelPBar = False
            qsubMoveCursor(alMoveCursorArray)
            qsubDoing(False, " ")
            smHelpDescription = ""
            salPage = New ArrayList
            MLV = New ArrayList
            MLVText = ""
            MLVColumns = New ArrayList
        End If

        alLSBODescriptionsPH = New ArrayList

        iCurrentBox = CType(alBoxes.Item(imCurrent), TextBox)
        Dim E As New System.EventArgs
        TB1_Enter(iCurrentBox, System.EventArgs.Empty)
        iCurrentBox.Focus()
    End Sub
    Private Sub psubf9() ' print screen
        psubf5()
    End Sub

    ''' <summary>
    ''' Builds the help panel text for the field at imCurrent: fixed headings, then the field name
    ''' and its data type, which is picked by the digit at position imCurrent of ModsFieldType. If
    ''' either lookup fails, only the headings are shown. The text is also kept in sThisFieldHelp
    ''' for F1.
    ''' </summary>
    Private Sub psubRTB1Text()
        Dim s As String = cmBold & cmFont12 & "Field entry screen" & smFeed
        s = s & cmItalic & cmFont08 & "*Yellow fields are typically system generated values.  Null fields are locked out." & smFeed
        Try
            s = s & cmBold & cmFont12 & cmGreen & saFName(imCurrent) & smFeed
            s = s & smFeed
            s = s & moddataType(CType(ModsFieldType.Substring(imCurrent, 1), Integer))
        Catch
        End Try
        sThisFieldHelp = s
        ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, s)
    End Sub
    Private Sub MyBoxes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        smKeyDown = CType(e.KeyCode, String)
        Select Case smKeyDown
            Case vbKeyReturn, vbKeyDown
                psubGetNextBox()
            Case vbKeyUp
                psubGetPriorBox()
        End Select
    End Sub
    ''' <summary>
    ''' Forward move among the field boxes. Field 29 is the last reachable box: from 29 the move
    ''' stays on 29, and any higher index is clamped to 29. For GLQ records the locked fields 4 and
    ''' 8 are stepped over, so from 3 it goes to 5 and from 7 to 9.
    ''' </summary>
    Private Sub psubGetNextBox()
        Dim iCurrent As Integer
        Try
            iCurrent = alBoxes.IndexOf(iCurrentBox)
            If iCurrent = 29 Then
                iCurrent = iCurrent - 1
            Else
                If smAPPU = "GLQ" And (iCurrent = 3 Or iCurrent = 7) Then
                    iCurrent = iCurrent + 1
                End If
            End If
            iCurrent = iCurrent + 1
            If iCurrent > 29 Then
                iCurrent = 29
            End If
        Catch
            RTB1.Focus()
        End Try
        Try
            iCurrentBox = CType(alBoxes.Item(iCurrent), TextBox)
            iCurrentBox.Focus()

        Catch
            RTB1.Focus()
        End Try
    End Sub
    ''' <summary>
    ''' Backward move, clamped at field 1. For GLQ records, 5 goes to 3 and 9 goes to 7, skipping
    ''' the locked fields 4 and 8.
    ''' </summary>
    Private Sub psubGetPriorBox()
        Dim iCurrent As Integer
        Try
            iCurrent = alBoxes.IndexOf(iCurrentBox)
            If smAPPU = "GLQ" And (iCurrent = 5 Or iCurrent = 9) Then
                iCurrent = iCurrent - 1
            End If
            iCurrent = iCurrent - 1
            If iCurrent < 1 Then
                iCurrent = 1
            End If
        Catch
            RTB1.Focus()
        End Try
        Try
            iCurrentBox = CType(alBoxes.Item(iCurrent), TextBox)
            iCurrentBox.Focus()

        Catch
            RTB1.Focus()
        End Try

    End Sub
    ''' <summary>
    ''' Decides whether leaving needs confirmation. An add or a delete always asks. An edit asks
    ''' only when bmChanged is set and pfunDidChangesOccur still finds a difference, so edits that
    ''' were typed and then undone close quietly.
    ''' </summary>
    Private Sub psubEscape()
        Dim s As String = Nothing
        qsubMoveCursor(alMoveCursorArray)
        If bmChanged = True And imWhat <> 1 Then
            'added pfundidchangesoccur in order to reset bmchanged when changes have been done, and recalled
            If pfunDidChangesOccur() = False Then
                bmChanged = False
            End If
        End If
        If bmChanged = True Or imWhat = 1 Or imWhat = 3 Then
            bOkayToEnd = False
        Else
            bOkayToEnd = True
        End If

        If bOkayToEnd = False Then
            s = ""
            If imWhat = 1 Then
                s = "If you escape, the new record will not be Added.    " & smFeed
            ElseIf imWhat = 2 Or imWhat = 3 And bmChanged = True Then
                s = "Changes will not be saved if you escape.   " & smFeed
                s = s & smFeed
                If bmWalkingThruFields = True Then
                    s = s & smFeed
                    s = s & "If you want to escape from Edit Several AND save these changes:" & smFeed
                    s = s & "     click ""No"" to close this message" & smFeed
                    s = s & "     click " & Trim(LabelF4.Text) & "  (to save changes made to this record)" & smFeed
                    s = s & "     when the next record appears, click Escape to end the routine." & smFeed
                End If
            End If
            If bmIDNotesForThisIDChanged = True And imWhat <> 1 Then
                s = s & smFeed
                s = s & cmItalic & cmFont08
                s = s & "(changes have been made to Notes)" & smFeed
            End If
            s = s & smFeed
            s = s & "Are you sure you want to escape?    " & smFeed
            If qfunMsgBox(s & qfunPadForBiggerMsgBox(300), "Escape/exit question", "YN", "N", "1") = "Y" Then
                bOkayToEnd = True
                bmChanged = False
            End If
        End If
        ' Leaving clears Edit Several mode, so escaping here also ends the walk through the
        ' records.
        If bOkayToEnd = True Then
            bmWalkingThruFields = False
            psubClose()
        End If
    End Sub
    ''' <summary>
    ''' Me.Close raises FieldsGL_Closing, which asks again through psubEscape unless bOkayToEnd or
    ''' bqMustEnd is set.
    ''' </summary>
    Private Sub psubClose()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Sets the title and mode text from imWhat and stacks the panels top to bottom (PanelScreens,
    ''' lblBasicInfo, PanelPost, PanelFields), with RTB1 to the right. It then prepares the
    ''' function-key labels and builds the fields and the menu.
    ''' </summary>
    Private Sub FieldsGL_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        qsubSetFormSizes(Me)
        With PanelScreens
            .Top = 0
            .Left = 1
        End With
        ModColor.psubModColorBlueFade(Me, PanelScreens)
        bIAmDefault = False
        ' An edit with imListBoxNumber 0 is treated as the default record, which gets no posting
        ' panel.
        If imListBoxNumber = 0 AndAlso imWhat = 2 Then
            bIAmDefault = True
        End If
        Dim sText As String = Me.Text & "."
        Select Case imWhat
            Case 1 ' add
                sText = sText & "  Add new record "
                lblBasicInfo.Text = " Adding "
                LabelF8.Visible = False
            Case 2 ' edit
                If bIAmDefault Then
                    If bmSetupEditAutoPasteIsActive = False Then
                        sText = sText & "  Edit default record"
                    Else
                        sText = sText & "  AutoPaste field numbers and values"
                    End If
                    PanelPost.Visible = False
                Else
                    sText = sText & "  Edit existing record"
                End If
                lblBasicInfo.Text = " Editing "
            Case 3 ' delete
                sText = sText & "  Delete existing record"
                lblBasicInfo.Text = " Deleting "
        End Select
        ' Postings and their history are kept for general-ledger accounts only.
        If smAPPU <> "GLQ" Then
            PanelPost.Visible = False
            LabelF8.Visible = False
        End If
        lblBasicInfo.Text = lblBasicInfo.Text & samRecord(30)
        ' Captured before psubInitialize, which appends field 1 to it.
        slblBasicInfo = lblBasicInfo.Text
        With lblBasicInfo
            .Top = PanelScreens.Top + PanelScreens.Height
            .Left = PanelScreens.Left
            .Width = PanelScreens.Width
            .BringToFront()
        End With


        With PanelPost
            .Top = lblBasicInfo.Top + lblBasicInfo.Height
            .Left = lblBasicInfo.Left
            .Width = Me.Width - 500
            .BringToFront()
        End With
        'znote PanelPost was created already on FieldsGL.Designer.vb
        With PanelFields
            .Top = PanelPost.Top + PanelPost.Height
            .Left = lblBasicInfo.Left
            .Width = Me.Width - 500
            .BringToFront()

        End With
        With RTB1
            .Top = PanelPost.Top
            .Left = PanelPost.Width + 1
            .Width = Me.Width - PanelPost.Width
            .BringToFront()
        End With
        modLabelInit(LabelF1, 0, True, Trim(LabelF1.Text), "", True)
        modLabelInit(LabelF4, 0, True, Trim(LabelF4.Text), "", True)
        modLabelInit(LabelEsc, 0, True, Trim(LabelEsc.Text), "", True)
        modLabelInit(LabelF9, 0, True, Trim(LabelF9.Text), "", True)
        modLabelInit(LabelF7, 0, True, Trim(LabelF7.Text), "", True)
        modLabelInit(LabelF8, 0, True, Trim(LabelF8.Text), "", True)
        ' The same label list is handed to qsubMoveCursor after most actions on this form.
        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelF1)
            .Add(LabelF4)
            .Add(LabelF7)
            .Add(LabelF8)
            .Add(LabelEsc)
            .Add(LabelF9)
        End With
        Me.Text = sText & " for " & samCompanies(imCompanyNumber, 4)
        ToolTip1.SetToolTip(LabelF1, " Opens the larger Help system with ability to print. ")
        ToolTip1.SetToolTip(LabelF7, " Import a value for this field. " & smFeed & " Import from other records or, " & smFeed & " if applicable, from Description File. ")
        ToolTip1.SetToolTip(LabelF9, " View updated fields with option to print. ")
        ToolTip1.SetToolTip(LabelF8, " View remittance posting history. ")
        If bmWalkingThruFields = False Then
            ToolTip1.SetToolTip(LabelF4, " Save changes and close this screen.")
            ToolTip1.SetToolTip(LabelEsc, " Exit as if you had never been here. Whatever you were doing will be ignored.")
        Else
            ToolTip1.SetToolTip(LabelF4, " Click to save any changes and get the next record. ")
            ToolTip1.SetToolTip(LabelEsc, " Click to end Edit Several records. ")
        End If
        ToolTip1.SetToolTip(TB5, " Double click for a list of account numbers. ")

        ' psubInitialize must come before psubMyMainMenu, which reads LabelF9, and before
        ' bIamLoaded is set, which is when TB1_TextChanged starts counting edits.
        psubInitialize()
        psubMyMainMenu()
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
        End Try
        bIamLoaded = True
        Me.Cursor = Cursors.Default
        If bmWalkingThruFields = False Then
            qsubMoveCursor(alMoveCursorArray)
        End If
        ' In Edit Several mode, focus jumps to the field being edited across the records,
        ' immodIDEditSeveralField. An index outside alBoxes only sets imCurrent to 1.
        If bmWalkingThruFields = True Then
            If bmSetupEditAutoPasteIsActive = False AndAlso immodIDEditSeveralField > 0 Then
                Try
                    imCurrent = immodIDEditSeveralField
                    iCurrentBox = CType(alBoxes.Item(imCurrent), TextBox)
                    iCurrentBox.Focus()
                Catch
                    imCurrent = 1
                End Try
            End If
        Else
            Try
                TB1.Focus()
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' F3 prints through psubf9. F7 and F8 run only while their labels are visible: TB1_Enter and
    ''' TB1_Leave toggle F7, and FieldsGL_Load hides F8.
    ''' </summary>
    Private Sub FieldsGL_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        smKeyDown = CType(e.KeyCode, String)
        Select Case smKeyDown
            Case 27  ' escape
                psubEscape()
            Case vbKeyF1
                psubF1()
            Case vbKeyF4
                psubF4()
            Case vbKeyF7
                If LabelF7.Visible = True Then
                    psubF7()
                End If
            Case vbKeyF8
                If LabelF8.Visible = True Then
                    psubF8()
                End If
            Case vbKeyF3
                psubf9()
        End Select
    End Sub
    ''' <summary>
    ''' Shared Enter handler for the field boxes. It sets imCurrent to the field number, selects the
    ''' whole text, shows the F7 label and refreshes the help panel. psubF4, psubf5 and psubF8 also
    ''' call it directly to restore that state after their own dialogs.
    ''' </summary>
    Private Sub TB1_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim i As Integer
        Try
            i = alBoxes.IndexOf(sender)
            iCurrentBox = CType(alBoxes.Item(i), TextBox)
            imCurrent = i
            ' znote, wrote this to overcome a bug from a Win 7 box that won't notice it's been clicked upon.
            iCurrentBox.SelectionStart = 0
            iCurrentBox.SelectionLength = Len(iCurrentBox.Text)
            LabelF7.Visible = True
            psubRTB1Text()
        Catch
            RTB1.Focus()
        End Try

    End Sub
    ''' <summary>
    ''' Any edit to a field box marks the record as changed. The field is taken from imCurrent
    ''' rather than from sender, so it relies on Enter having run first; editing field 1 also
    ''' updates the title line.
    ''' </summary>
    Private Sub TB1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If bIamLoaded = True Then

            bmChanged = True   ' how to save field modifications, added on Edit Several records
            bFieldValueChanged = True

            Select Case imCurrent
                Case 0
                    bSetDelinquentUpdateDate = True
                Case 1
                    lblBasicInfo.Text = slblBasicInfo & "  " & CType(alBoxes.Item(imCurrent), TextBox).Text
                Case Else


            End Select
        End If
    End Sub
    ''' <summary>
    ''' Wired only to TextBoxTest, the template whose size and position the field boxes copy.
    ''' </summary>
    Private Sub TB1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxTest.DoubleClick

        psubF7()
    End Sub
    Private Sub btnF4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubF4()
    End Sub
    Private Sub btnEscape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubEscape()
    End Sub
    Private Sub LabelF1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp
        ' Only the left button acts; clicks with any other button are ignored.
        If e.Button <> MouseButtons.Left Then : Exit Sub : End If
        psubF1()
    End Sub
    Private Sub LabelF4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF4.MouseUp
        If e.Button <> MouseButtons.Left Then : Exit Sub : End If
        psubF4()
    End Sub
    Private Sub btnF6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubF6()
    End Sub
    ''' <summary>
    ''' Unlike the other labels, this one opens the import for any mouse button.
    ''' </summary>
    Private Sub labelF7_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF7.MouseUp
        psubF7()
    End Sub
    Private Sub LabelEsc_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelEsc.MouseUp
        If e.Button <> MouseButtons.Left Then : Exit Sub : End If
        psubEscape()
    End Sub
    Private Sub btnF7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubF7()
    End Sub
    Private Sub btnF9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubf9()
    End Sub
    Private Sub lblClick1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        qsubQuickHelp("F99")
    End Sub
    Private Sub LabelF8_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF8.MouseUp
        If e.Button <> MouseButtons.Left Then : Exit Sub : End If
        psubF8()
    End Sub
    Private Sub LabelF9_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF9.MouseUp
        If e.Button <> MouseButtons.Left Then : Exit Sub : End If
        psubf9()
    End Sub
    ''' <summary>
    ''' Rebuilds the context menu each time it opens. The editing items from QsubBoxMenuAddTo are
    ''' added only for a text box that is the active control, unless bmRTB is set. A missing source
    ''' control, or a click on RTB1, is treated as RTB1. The enabled state of the items follows the
    ''' visible function-key labels.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        ' ref  Context menu
        Dim sender2 As Control
        sender2 = ContextMenu1.SourceControl
        If sender2 Is Nothing Then
            sender2 = RTB1
        Else
            If qfunWasIClicked(RTB1) Then
                sender2 = RTB1
            End If
        End If
        ContextMenu1.MenuItems.Clear()
        Dim cms As New ContextMenu
        With cms.MenuItems
            Dim bDoBoxMenu As Boolean = ModForm.qfunAmIABox(sender2)
            If bDoBoxMenu = True AndAlso bmRTB = False AndAlso Object.ReferenceEquals(Me.ActiveControl, sender2) = False Then
                bDoBoxMenu = False ' only if active and clicked
            End If
            If bDoBoxMenu = True Then
                Try
                    qMenu = New ContextMenu
                    qMenu.MenuItems.Clear()
                    QsubBoxMenuAddTo(cms)
                    .Add("-")
                Catch
                    ContextMenu1.MenuItems.Clear()
                    Exit Sub
                End Try
            End If

            If LabelF7.Visible Then
                .Add("Get a value", AddressOf btnF7_Click).Enabled = LabelF7.Visible  ' skip option added 4/2/10
                .Add("-")
            End If
            .Add("Print field values", AddressOf btnF9_Click)  ' skip option added 4/2/10
            .Add("Field names, definitions", AddressOf lblClick1_Click)  ' skip option added 4/2/10
            .Add("-")
            .Add("Escape", AddressOf btnEscape_Click).Enabled = LabelEsc.Visible
            .Add("Finished", AddressOf btnF4_Click).Enabled = LabelF4.Visible
        End With ' .menuitems
        qsubAreMenusIdentical(ContextMenu1, cms)
    End Sub
    ''' <summary>
    ''' bqMustEnd forces the close through without questions and is reset for the next time.
    ''' Otherwise an unapproved close runs psubEscape, and the close is cancelled if the user
    ''' declines.
    ''' </summary>
    Private Sub FieldsGL_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If Not bqMustEnd Then
            If Not bOkayToEnd Then
                psubEscape()
                If bOkayToEnd = False Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        Else
            bqMustEnd = False
        End If
    End Sub
    Private Sub psubShowMarketing_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim F As New FormMarketingRTB
        F.ShowDialog(Me)
        F.Dispose()
    End Sub
    ''' <summary>
    ''' Sizes the layout from a fixed 798-pixel base plus the extra width from
    ''' modColorfunHowWideAmI. The field and posting panels are 500 pixels wide, and RTB1 takes the
    ''' rest of PanelScreens' width. These widths replace the ones set in FieldsGL_Load, and any
    ''' exception is ignored.
    ''' </summary>
    Private Sub FieldsGL_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim c As Control
        Dim iBonus As Integer = ModColor.modColorfunHowWideAmI(Me)
        Try
            PanelScreens.Width = 798 + iBonus
            For Each c In Me.Controls
                ' The control named after PanelScreens with "PB" appended, matched without regard
                ' to case, is kept at the same width.
                If UCase(c.Name) = UCase(Me.PanelScreens.Name) & "PB" Then
                    c.Width = PanelScreens.Width
                    Exit For
                End If
            Next
            ' F4 is right-aligned 10 pixels inside the panel, with its bar 4 pixels to its left;
            ' marketing mode moves both, and Esc, 15 pixels further right.
            LabelF4.Left = PanelScreens.Width - (LabelF4.Width + 10)
            LBar6.Left = LabelF4.Left - 4
            If ModCustomer.bmMarketing = True Then
                LabelF4.Left = LabelF4.Left + 15
                LabelEsc.Left = LabelEsc.Left + 15
                LBar6.Left = LBar6.Left + 15
            End If
            PanelPost.Width = 500

            With PanelFields
                .Width = 500
                ' Leaves 80 pixels of the form height below the top of the field panel's bottom
                ' edge allowance.
                .Height = Me.Height - (PanelFields.Top + 80)
            End With
            With RTB1
                .Left = PanelFields.Left + PanelFields.Width + 1
                .Width = PanelScreens.Width - .Left
                .Height = PanelFields.Height
                .Refresh()
            End With

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' bIAmTB5 is set only while psubF7 runs, so psubF7 uses field 30's numbering and writes the
    ''' result into TB5.
    ''' </summary>
    Private Sub TB5_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TB5.DoubleClick
        bIAmTB5 = True
        psubF7()
        bIAmTB5 = False
    End Sub

    ''' <summary>
    ''' Runs when TB1 loses focus and, through AddHandler, when any field box does. It hides the F7
    ''' label and rechecks the posting date in TB1. An invalid date shows "Invalid date", and a year
    ''' unlike smDate's, or a value too short to read the year from, shows "Wrong year!". Neither
    ''' blocks anything; pfunTestPosting enforces the date on F4.
    ''' </summary>
    Private Sub TB1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB1.Leave
        LabelF7.Visible = False

        LabelWrongYear.Visible = False
        LabelWrongYear.Text = "Wrong year!"

        Dim s As String = Trim(TB1.Text)
        If s = "" Then
        Else
            s = modTestDate(s)
            If imError <> 0 Then
                LabelWrongYear.Text = "Invalid date"
                LabelWrongYear.Visible = True
                imError = 0
                Exit Sub
            End If
            s = ChangeToMDY(s)
            Try
                If smDate.Substring(6, 4) <> s.Substring(6, 4) Then
                    LabelWrongYear.Visible = True
                End If
            Catch ex As Exception
                LabelWrongYear.Visible = True
            End Try
        End If
    End Sub

End Class
