' Handles key presses on the setup editing form. Each key code is turned into a string token, and
' shifted punctuation is rewritten as its symbol. Function keys are routed to record actions.
' Printable keys build a short lookup string, sLookUp, which Enter then uses to search ListView1's
' rows, with wraparound. The form-level fields smKeyDown, bShiftKey, sLookUp, iRow, iAmIndex and
' qIndex carry state between presses, so each search resumes from the row found last time.
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Partial Public Class SetupEdit : Inherits MasterForm


    ''' <summary>
    ''' Every key press comes through here as a decimal key code string in smKeyDown, which later
    ''' branches match against.
    ''' </summary>
    Private Sub MasterPPQ_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown


        ' For example, the A key gives Keys.A = 65, so smKeyDown becomes "65".
        smKeyDown = CStr(e.KeyCode)

        ' KeyCode leaves out modifiers, so navigation keys and Tab become "00" with or without
        ' Shift or Ctrl, and no case below handles them.
        Select Case e.KeyCode
            Case Keys.Pause, Keys.Prior, Keys.Next, Keys.End, Keys.Home, Keys.PrintScreen, Keys.Scroll
                smKeyDown = "00"
            Case Keys.Tab
                smKeyDown = "00"
        End Select

        ' Shift arriving as code 16 sets bShiftKey, and the symbol mapping below depends on that
        ' flag.
        If smKeyDown = "16" Then bShiftKey = True

        ' Shifted digit and punctuation codes become the printed symbol, so Shift+1 turns "49"
        ' into "!". Code 222 becomes the token "quotes", which later cases match by that word.
        If bShiftKey Then
            Select Case smKeyDown
                Case "187" : smKeyDown = "+"
                Case "49" : smKeyDown = "!"
                Case "50" : smKeyDown = "@"
                Case "51" : smKeyDown = "#"
                Case "52" : smKeyDown = "$"
                Case "53" : smKeyDown = "%"
                Case "54" : smKeyDown = "^"
                Case "55" : smKeyDown = "&"
                Case "56" : smKeyDown = "*"
                Case "57" : smKeyDown = "("
                Case "48" : smKeyDown = ")"
                Case "219" : smKeyDown = "{"
                Case "221" : smKeyDown = "}"
                Case "220" : smKeyDown = "|"
                Case "186" : smKeyDown = ":"
                Case "222" : smKeyDown = "quotes"
                Case "188" : smKeyDown = "<"
                Case "190" : smKeyDown = ">"
                Case "191" : smKeyDown = "?"
                Case "192" : smKeyDown = "~"
            End Select
        End If


        ' Ctrl+C runs the copy-list handler and exits. If the menu item is disabled, the Else
        ' branch is skipped too, so the key does nothing.
        If smKeyDown = "67" AndAlso (Control.ModifierKeys And Keys.Control) = Keys.Control Then
            If menuCopyList.Enabled Then
                Dim eArgs As New System.EventArgs()
                psubCopyList_click(sender, eArgs)
                Exit Sub
            End If
        Else

        Select Case smKeyDown
            Case "0"
            Case "8"
                ' Backspace drops the last lookup character. Removing the only character sets
                ' sLookUp to Nothing and calls psubKeyin with a blank instead of "Display".
                If Len(sLookUp) > 0 Then
                    If Len(sLookUp) = 1 Then
                        sLookUp = Nothing
                        psubKeyin(" ")
                    Else
                        sLookUp = sLookUp.Substring(0, Len(sLookUp) - 1)
                        psubKeyin("Display")
                    End If
                End If

            ' Escape and Delete are handled here; Delete passes the same blank token that clears
            ' the lookup elsewhere.
            Case "27" : psubEscape()
            Case "46" : psubKeyin(" ")
            Case "112" : psubF1()
            Case "113" : If LabelF2.Visible Then psubQuickTotals()
            Case "114"
            ' F4 through F9 act only while TboxMRDelete is hidden and the matching label is
            ' enabled. F5 passes 1 to psubCreateNewRecord, while F6 passes 0.
            Case "115" : If TboxMRDelete.Visible = False Then If LabelF4.Visible Then If LabelF4.Enabled Then psubF4()
            Case "116" : If TboxMRDelete.Visible = False Then If LabelF5.Enabled Then psubCreateNewRecord(1)
            Case "117" : If TboxMRDelete.Visible = False Then If LabelF6.Enabled Then psubCreateNewRecord(0)
            Case "118" : If TboxMRDelete.Visible = False Then If LabelF7.Enabled Then psubEditSelectedRecord(1)
            Case "119"
                If TboxMRDelete.Visible = False Then
                    If LabelF8.Enabled Then
                    End If
                End If
            Case "120" : If TboxMRDelete.Visible = False Then If LabelF9.Enabled Then psubDeleteRecord()
            ' Down and Up arrows reach psubKeyin only while a lookup is being typed.
            Case "40" : If Trim(sLookUp) <> "" Then psubKeyin("")
            Case "38" : If Trim(sLookUp) <> "" Then psubKeyin("")

            ' Printable keys, Enter (13) and Space (32) are marked handled and suppressed before
            ' being added to the lookup. Earlier cases win, so codes such as 112–120 never reach
            ' this branch.
            Case "~", "{", "}", "|", ":", "quotes", "<", ">", "?", "!", "@", "#", "$", "%", "^", "&", "*", "(", ")", "+", "33", "35" To "36", "41" To "43", "64", "94", "13", "32", "65" To "90", "48" To "57", "186" To "192", "96", "97", "98", "99", "100", "101", "102", "103", "104", "105", "219" To "222", "106" To "111"
                Dim sChar As String
                Try
                    e.Handled = True
                    e.SuppressKeyPress = True
                Catch ex As Exception
                End Try

                ' The shifted symbols are mapped back to their character codes so that ChrW yields
                ' them. For example, "!" becomes "33", which gives "!".
                If bShiftKey Then
                    Select Case smKeyDown
                        Case "!" : smKeyDown = "33"
                        Case "@" : smKeyDown = "64"
                        Case "#" : smKeyDown = "35"
                        Case "$" : smKeyDown = "36"
                        Case "%" : smKeyDown = "37"
                        Case "^" : smKeyDown = "94"
                        Case "&" : smKeyDown = "38"
                        Case "*" : smKeyDown = "42"
                        Case "(" : smKeyDown = "40"
                        Case ")" : smKeyDown = "41"
                        Case "+" : smKeyDown = "43"
                        Case "{" : smKeyDown = "123"
                        Case "}" : smKeyDown = "125"
                        Case "|" : smKeyDown = "124"
                        Case ":" : smKeyDown = "58"
                        Case "quotes" : smKeyDown = "34"
                        Case "<" : smKeyDown = "60"
                        Case ">" : smKeyDown = "62"
                        Case "?" : smKeyDown = "63"
                        Case "~" : smKeyDown = "126"
                    End Select

                End If

                ' For letters (65–90) and top-row digits (48–57), the key code equals the
                ' character code, so ChrW gives "A"–"Z" and "0"–"9". The table below overrides
                ' codes where the key code differs, for example numpad 96 → "0" and OEM 186 → ";".
                sChar = ChrW(CInt(smKeyDown))
                'NUMPAD
                Select Case smKeyDown
                    Case "96" : sChar = "0"
                    Case "97" : sChar = "1"
                    Case "98" : sChar = "2"
                    Case "99" : sChar = "3"
                    Case "100" : sChar = "4"
                    Case "101" : sChar = "5"
                    Case "102" : sChar = "6"
                    Case "103" : sChar = "7"
                    Case "104" : sChar = "8"
                    Case "105" : sChar = "9"
                    Case "106" : sChar = "*"
                    Case "107" : sChar = "+"
                    Case "186" : sChar = ";"
                    Case "187" : sChar = "="
                    Case "188" : sChar = ","
                    ' Minus (189) is not in the shift table, so it stays numeric here and Shift
                    ' turns it into "_".
                    Case "189" : sChar = "-" : If bShiftKey Then sChar = "_"
                    Case "109" : sChar = "-"

                    Case "190" : sChar = "."
                    Case "110" : sChar = "."
                    Case "191" : sChar = "/"
                    Case "111" : sChar = "/"

                    Case "192" : sChar = "`"

                    Case "219" : sChar = "["
                    Case "220" : sChar = "\"
                    Case "221" : sChar = "]"
                    Case "222" : sChar = "'"
                End Select

                ' Typed characters are used only while lblKeyin is visible.
                If lblKeyin.Visible Then
                    If smKeyDown <> "13" Then
                        ' The lookup is capped at 15 characters, and further keys are silently
                        ' ignored.
                        If Len(sLookUp) < 15 Then
                            sLookUp += sChar
                            ' In VB a string compared with Nothing is treated as empty, so this is
                            ' true whenever sLookUp holds any text.
                            If sLookUp <> Nothing Then
                                psubKeyin("Display")
                            Else
                                psubKeyin(" ")
                            End If
                        End If
                    Else
                        ' Enter with a blank lookup edits the row at iRow, unless its first column
                        ' reads "Delete". Row 0 is never edited this way.
                        If Trim(sLookUp) = "" Then
                            If iRow > 0 Then
                                If ListView1.Items(iRow).SubItems(0).Text <> "Delete" Then
                                    psubEditSelectedRecord(1)
                                Else
                                    psubDeletedIDMessage()
                                End If
                            End If
                        Else
                            ' A lookup consisting of just "=" does nothing.
                            If sLookUp <> "=" Then
                                qsubGetListViewIndex(ListView1)
                                Dim qFirst, qLast, qLoop1, qLoop2, qLoop3, iPos As Integer
                                Dim findone As Boolean = False
                                Dim ID As Boolean = False
                                Dim ID1 As String = ""
                                ' Searching starts at row 1, or at qIndex. When iAmIndex is set,
                                ' it starts one row further on, so repeated Enter presses step to
                                ' the next match. A start past the last row wraps back to 1.
                                qFirst = 1
                                If qIndex > 0 Then qFirst = qIndex
                                If iAmIndex >= 0 Then qFirst += 1
                                qLast = ListView1.Items.Count - 1
                                If qFirst > qLast Then qFirst = 1

                                Dim Looklen As String = sLookUp

                                If Len(Looklen) > 0 Then
                                    Dim iPos2 As Integer = 0
                                    Dim ix As Integer = UBound(iLookup)
                                    ' Counts digit characters. A leading "0" exits the loop at
                                    ' once, so the lookup can never be an ID. For example, "123"
                                    ' is an ID search when iLongestIDLength ≥ 3, but "0123" is a
                                    ' text search.
                                    For iPos = 0 To Len(Looklen) - 1
                                        If sLookUp.Substring(iPos, 1) >= "0" Then
                                            If sLookUp.Substring(0, 1) = "0" Then Exit For
                                            If sLookUp.Substring(iPos, 1) <= "9" Then
                                                iPos2 += 1
                                            End If
                                        End If
                                    Next
                                    If iPos2 = Len(Looklen) And iPos2 <= iLongestIDLength Then
                                        ID = True
                                    Else
                                        ' A leading "=" forces a text search on the remainder, so
                                        ' "=123" looks for "123" in every column instead of
                                        ' matching the ID column.
                                        If Looklen.Substring(0, 1) = "=" AndAlso Len(Looklen) > 1 Then
                                            Looklen = sLookUp.Substring(1)
                                        End If
                                    End If
                                End If

                                If ID = False Then
                                    If almRecords.Count > 1000 Then lblKeyin.Text = "Searching for " & sLookUp & " ..."
                                End If

                                ' iPos now limits the columns checked. A text search looks for a
                                ' case-insensitive substring in subitems 1 to the last column. An
                                ' ID search needs an exact match on subitem 1 only.
                                iPos = ListView1.Columns.Count - 1

                                If ID = True Then iPos = 1

                                ' Pass 1 scans from qFirst to the end. Pass 2 scans from row 1 up
                                ' to the old start point, giving the search its wraparound.
                                For qLoop2 = 1 To 2

                                    For qLoop1 = qFirst To qLast
                                        For qLoop3 = 1 To iPos
                                            If ID = True Then
                                                If ListView1.Items(qLoop1).SubItems(1).Text = Looklen Then
                                                    ' Setting qFirst to 0 acts as the found flag that
                                                    ' breaks the outer loops; findone is set only for ID
                                                    ' matches.
                                                    qFirst = 0
                                                    findone = True
                                                    Exit For
                                                End If
                                            Else
                                                If InStr(ListView1.Items(qLoop1).SubItems(qLoop3).Text, Looklen, CompareMethod.Text) > 0 Then
                                                    qFirst = 0
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                        If qFirst = 0 Then Exit For
                                        ' During text searches, lblKeyin's enabled state flips
                                        ' every 200 rows. It is forced back to enabled at the end.
                                        If qLoop1 Mod 200 = 0 Then
                                            If ID = False Then
                                                If lblKeyin.Enabled = True Then
                                                    lblKeyin.Enabled = False
                                                Else
                                                    lblKeyin.Enabled = True
                                                End If
                                            End If
                                        End If
                                    Next
                                    If qFirst = 0 Then Exit For
                                    qLast = Math.Min(qFirst, ListView1.Items.Count - 1)
                                    qFirst = 1
                                Next

                                ID1 = qfunampersand(sLookUp)

                                ' On a match, qLoop1 is the found row. Without one, the For loop
                                ' leaves qLoop1 at qLast + 1, so this test fails.
                                If qLoop1 > 0 And qLoop1 <= qLast Then
                                    If qIndex >= 0 And qIndex < ListView1.Items.Count Then
                                        ListView1.Items(qIndex).Focused = False
                                        ListView1.Items(qIndex).Selected = False
                                    End If

                                    ' The found row becomes iRow and iAmIndex, which is where the
                                    ' next Enter resumes.
                                    iRow = qLoop1
                                    psubFocus()
                                    ListView1.Items(iRow).EnsureVisible()
                                    ListView1.Items(iRow).Focused = True
                                    iAmIndex = iRow
                                    ' A successful text search keeps sLookUp so that Enter finds
                                    ' the next hit. An ID hit clears the lookup through findone
                                    ' below.
                                    If ID = False Then lblKeyin.Text = "Found: " & ID1 & "  press Enter for next, F7 to edit or Backspace/Delete to change search value"
                                Else
                                    ' If nothing matches, the user sees a message, the lookup is
                                    ' cleared, and focus returns to row 0.
                                    Dim svar1 As String
                                    If ID = True Then
                                        svar1 = "Unable to Find ID: " & sLookUp & "          "
                                    Else
                                        svar1 = "Unable to Find: " & sLookUp & "           "
                                    End If
                                    lblKeyin.Text = svar1
                                    qfunMsgBox(svar1, "Find message", "K", "K", "1")
                                    psubKeyin(" ")
                                    iRow = 0
                                    psubFocus()
                                    ListView1.Items(iRow).EnsureVisible()
                                    ListView1.Items(iRow).Focused = True
                                    iAmIndex = iRow
                                End If

                                If findone Then
                                    psubKeyin(" ")
                                End If

                                ' Restores the label in case the 200-row toggle left it disabled.
                                lblKeyin.Enabled = True
                            End If
                        End If
                    End If
                End If

        End Select

        End If


    End Sub


End Class
