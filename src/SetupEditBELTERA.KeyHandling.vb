' Turns raw key presses on the listing form into commands and a type-ahead search. The KeyDown
' handler converts e.KeyCode to its numeric text in smKeyDown and rewrites it to a symbol when
' bShiftKey is set. It then dispatches the key. Function keys call the form's record and menu
' routines, while printable keys are suppressed and appended to sLookUp, which psubKeyin shows in
' lblKeyin. Enter with an empty sLookUp opens the current row; otherwise it runs a wrapping search
' through ListView1 that updates iRow, iAmIndex and the focused item, with sLookUp, bShiftKey,
' iRow and iAmIndex carrying state from one press to the next.
Imports System.Drawing.Printing 'PRINTER
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports System.Security.Cryptography
Imports System.Linq

Partial Public Class SetupEditBELTERA
    Inherits RENLAVO.SetupEditListing
    ''' <summary>
    ''' Every comparison below works on the key code as text, so function keys, arrows and printable
    ''' keys are all matched as strings in the same Select blocks.
    ''' </summary>
    Private Sub MasterPPQ_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' CStr on the Keys enum yields its numeric value, not its name, e.g. Keys.A gives "65".
        smKeyDown = CStr(e.KeyCode)

        'disable some standard function key board short cuts
        Select Case e.KeyCode
            ' These keys become "00", which matches no case and exits at Case Else. KeyCode
            ' leaves out modifiers, so Shift+Tab or Shift+Home becomes "00" as well.
            Case Keys.Pause, Keys.PageUp, Keys.PageDown, Keys.Prior, Keys.Next, Keys.End, Keys.Home, Keys.Snapshot, Keys.Scroll
                smKeyDown = "00"
            Case Keys.Tab
                smKeyDown = "00"
        End Select

        'add shift characters
        '186 187 188 189 190 191 192 219 220 221 222
        If smKeyDown = "16" Then bShiftKey = True
        ' bShiftKey is set by a Shift press (code 16), and nothing in this handler sets it back to
        ' False, so the rewrite applies to later keys while it stays True. Digit and OEM codes
        ' become their shifted symbol, e.g. "53" becomes "%".
        If bShiftKey Then
            Select Case smKeyDown
                Case "187"
                    smKeyDown = "+"
                Case "49"
                    smKeyDown = "!"
                Case "50"
                    smKeyDown = "@"
                Case "51"
                    smKeyDown = "#"
                Case "52"
                    smKeyDown = "$"
                Case "53"
                    smKeyDown = "%"
                Case "54"
                    smKeyDown = "^"
                Case "55"
                    smKeyDown = "&"
                Case "56"
                    smKeyDown = "*"
                Case "57"
                    smKeyDown = "("
                Case "48"
                    smKeyDown = ")"
                Case "219"
                    smKeyDown = "{"
                Case "221"
                    smKeyDown = "}"
                Case "220"
                    smKeyDown = "|"
                Case "186"
                    smKeyDown = ":"
                ' The marker "quotes" stands for the double quote and is turned into code 34
                ' further down.
                Case "222"
                    smKeyDown = "quotes"
                Case "188"
                    smKeyDown = "<"
                Case "190"
                    smKeyDown = ">"
                Case "191"
                    smKeyDown = "?"
                Case "192"
                    smKeyDown = "~"
            End Select
        End If

        ' Keys that reach End Select without an Exit Sub leave e.Handled unset. Examples are
        ' Backspace with an empty sLookUp, or an arrow with no search text.
        Select Case smKeyDown
            Case "0"
            Case "8"
                ' With one character left, Backspace clears sLookUp and resets the prompt with
                ' psubKeyin(" "). Otherwise it drops the last character, e.g. "ABC" becomes "AB",
                ' and redisplays.
                If Len(sLookUp) > 0 Then
                    If Len(sLookUp) = 1 Then
                        sLookUp = Nothing
                        psubKeyin(" ")
                    Else
                        sLookUp = sLookUp.Substring(0, Len(sLookUp) - 1)
                        psubKeyin("Display")
                    End If
                    Exit Sub
                End If
            Case "27" : psubEscape() : Exit Sub
            Case "46" : psubKeyin(" ") : Exit Sub
                ' QUICK SEARCH 
            Case "112" : psubF1() : Exit Sub
            ' Each F-key runs only when its label is shown or enabled. In the single-line If, Exit
            ' Sub belongs to the Then part, so a disabled key falls out of the Select.
            Case "113" : If LabelF2.Visible = True Then psubQuickTotals() : Exit Sub
            Case "114" : If LabelF3.Visible Then psubF3() : Exit Sub
            ' F4 to F9 are also blocked while TboxMRDelete is visible.
            Case "115" : If TboxMRDelete.Visible = False AndAlso LabelF4.Visible = True AndAlso LabelF4.Enabled = True Then psubF4() : Exit Sub
            Case "116" : If TboxMRDelete.Visible = False AndAlso LabelF5.Enabled = True Then psubCreateNewRecord(1) : Exit Sub ' new entry copy
            Case "117" : If TboxMRDelete.Visible = False AndAlso LabelF6.Enabled = True Then psubCreateNewRecord(0) : Exit Sub 'new entry blank record
            Case "118" : If TboxMRDelete.Visible = False AndAlso LabelF7.Enabled = True Then psubEditSelectedRecord(1) : Exit Sub
            Case "119" : If TboxMRDelete.Visible = False AndAlso LabelF8.Enabled = True Then
                End If
            Case "120" : If TboxMRDelete.Visible = False AndAlso LabelF9.Enabled = True Then psubDeleteRecord() : Exit Sub
            Case "122"
            ' Down and Up (40, 38) clear an active search through psubKeyin(""). With no search
            ' text they are left unhandled.
            Case "40"
                If Trim(sLookUp) <> "" Then psubKeyin("") : Exit Sub
            Case "38"
                If Trim(sLookUp) <> "" Then psubKeyin("") : Exit Sub
            ' These Case ranges compare strings, not numbers; e.g. "70" (the F key) falls in "65"
            ' To "90" because it sorts as text between the bounds. The list also admits the
            ' shifted symbols produced above, Enter (13) and Space (32).
            Case "~", "{", "}", "|", ":", "quotes", "<", ">", "?", "!", "@", "#", "$", "%", "^", "&", "*", "(", ")", "+", "33", "35" To "36", "41" To "43", "64", "94", "13", "32", "65" To "90", "48" To "57", "186" To "192", "96", "97", "98", "99", "100", "101", "102", "103", "104", "105", "219" To "222", "106" To "111" 'ADD SHIFT VALUES
                ' Marking the key handled and suppressing it keeps the focused control from also
                ' receiving the character, so typed text goes only into sLookUp.
                Try
                    e.Handled = True
                    e.SuppressKeyPress = True
                Catch ex As Exception
                End Try

                ' Shifted symbols become their character codes so ChrW below can produce them,
                ' e.g. "%" becomes "37" and ChrW gives "%".
                If bShiftKey Then
                    Select Case smKeyDown
                        Case "!"
                            smKeyDown = "33"
                        Case "@"
                            smKeyDown = "64"
                        Case "#"
                            smKeyDown = "35"
                        Case "$"
                            smKeyDown = "36"
                        Case "%"
                            smKeyDown = "37"
                        Case "^"
                            smKeyDown = "94"
                        Case "&"
                            smKeyDown = "38"
                        Case "*"
                            smKeyDown = "42"
                        Case "("
                            smKeyDown = "40"
                        Case ")"
                            smKeyDown = "41"
                        Case "+"
                            smKeyDown = "43"
                        Case "{"
                            smKeyDown = "123"
                        Case "}"
                            smKeyDown = "125"
                        Case "|"
                            smKeyDown = "124"
                        Case ":"
                            smKeyDown = "58"
                        Case "quotes"
                            smKeyDown = "34"
                        Case "<"
                            smKeyDown = "60"
                        Case ">"
                            smKeyDown = "62"
                        Case "?"
                            smKeyDown = "63"
                        Case "~"
                            smKeyDown = "126"
                    End Select
                End If

                ' For letters and top-row digits, the key code equals the character code, so "65"
                ' gives "A" and letters always arrive in upper case. Numpad and OEM codes do not
                ' match their characters, so the Select replaces them, e.g. ChrW(97) would give
                ' "a" but numpad "97" becomes "1".
                Dim sStr As String = ChrW(CInt(smKeyDown))
                Select Case smKeyDown
                    Case "96" : sStr = "0" 'Number Pad 0 - 9
                    Case "97" : sStr = "1"
                    Case "98" : sStr = "2"
                    Case "99" : sStr = "3"
                    Case "100" : sStr = "4"
                    Case "101" : sStr = "5"
                    Case "102" : sStr = "6"
                    Case "103" : sStr = "7"
                    Case "104" : sStr = "8"
                    Case "105" : sStr = "9"
                    Case "106" : sStr = "*"
                    Case "107" : sStr = "+"
                    Case "186" : sStr = ";"
                    Case "187" : sStr = "="
                    Case "188" : sStr = ","
                    ' Code 189 is absent from the shift table above, so its shifted "_" is chosen
                    ' here.
                    Case "189" : sStr = "-" : If bShiftKey Then sStr = "_"
                    Case "109" : sStr = "-"
                    Case "190" : sStr = "."
                    Case "110" : sStr = "."
                    Case "191" : sStr = "/"
                    Case "111" : sStr = "/"
                    Case "192" : sStr = "`"
                    Case "219" : sStr = "["
                    Case "220" : sStr = "\"
                    Case "221" : sStr = "]"
                    Case "222" : sStr = "'"
                End Select

                ' Typed characters build the lookup only while lblKeyin is visible; otherwise the
                ' suppressed key is dropped.
                If lblKeyin.Visible = True Then
                    If smKeyDown <> "13" Then
                        ' The lookup is capped at 15 characters, and a key pressed at the cap is
                        ' discarded.
                        If Len(sLookUp) < 15 Then
                            sLookUp &= sStr
                            If sLookUp <> Nothing Then psubKeyin("Display") Else psubKeyin(" ") : Exit Sub
                            Exit Sub
                        End If
                    Else
                        ' Enter with no lookup text opens the current row for editing. If the
                        ' row's first column reads "Delete", psubDeletedIDMessage is shown
                        ' instead, and row 0 is never opened here.
                        If Trim(sLookUp) = "" Then
                            If iRow > 0 Then
                                If ListView1.Items(iRow).SubItems(0).Text <> "Delete" Then psubEditSelectedRecord(1) : Exit Sub
                                psubDeletedIDMessage() : Exit Sub
                            End If
                        Else
                            ' A lone "=" is only the prefix that forces a text search, so there is
                            ' nothing to look for.
                            If sLookUp = "=" Then Exit Sub
                            qsubGetListViewIndex(ListView1)
                            Dim iStartRow, iEndRow, iEndPrevSearch, iCol, iCharType, iRowLen, i As Integer
                            Dim bSearchValue, bSearchIDMatchFound As Boolean
                            Dim sText As String
                            Dim sTemp__ As String = sLookUp
                            ' The search starts at qIndex from qsubGetListViewIndex, moving one
                            ' row later when iAmIndex is non-negative so a repeated Enter passes
                            ' the previous hit. It wraps to row 1 when that passes the last item,
                            ' so row 0 is never searched.
                            iStartRow = 1 : If qIndex > 0 Then iStartRow = qIndex
                            If iAmIndex >= 0 Then iStartRow += 1
                            iEndRow = ListView1.Items.Count - 1
                            If iStartRow > iEndRow Then iStartRow = 1
                            iCharType = 0
                            bSearchValue = False
                            bSearchIDMatchFound = False
                            iEndPrevSearch = 0
                            iCol = 0
                            i = 0
                            iRowLen = 0
                            sText = ""
                            Dim x As Integer = UBound(iLookup)
                            ' All-digit input counts as an ID. Each character from "0" to "9" is
                            ' counted, but a leading "0" ends the count so the input cannot
                            ' qualify.
                            If Len(sTemp__) > 0 Then 'count 0 - 9 as ID value before
                                For i = 0 To Len(sTemp__) - 1
                                    If CStr(sLookUp.Substring(i, 1)) >= "0" Then
                                        If CStr(sLookUp.Substring(0, 1)) = "0" Then
                                            Exit For
                                        Else
                                            If CStr(sLookUp.Substring(i, 1)) <= "9" Then
                                                iCharType += 1
                                            End If
                                        End If
                                    End If
                                Next
                                ' E.g. with iLongestIDLength 5, "123" gives iCharType 3 and an
                                ' exact ID search. "0123" and "12A" fall back to text search, and
                                ' "=123" strips the "=" to force a text search for "123".
                                If iCharType = Len(sTemp__) And iCharType <= iLongestIDLength Then
                                    bSearchValue = True
                                Else
                                    If sTemp__.Substring(0, 1) = "=" AndAlso Len(sTemp__) > 1 Then
                                        sTemp__ = sLookUp.Substring(1)
                                    End If
                                End If
                            End If

                            If bSearchValue = False Then
                                ' A text search over a large list shows a searching label first,
                                ' because the scan below reads every cell.
                                If almRecords.Count > 1000 Then 'might have to be text not list view index #
                                    lblKeyin.Text = "Searching for " & sLookUp & " ..."
                                End If
                            End If
                            ' Two passes give a wrap-around search. Pass 1 scans iStartRow to the
                            ' end; if nothing matched, pass 2 scans row 1 to the old start row.
                            ' iStartRow = 0 is the found signal that ends both loops, leaving the
                            ' hit row in iRowLen.
                            For iEndPrevSearch = 1 To 2 '1st search if match within range to end of list then do all not all has match earlier/higher in list before the index not picked 
                                For iRowLen = iStartRow To iEndRow
                                    For iCol = 1 To ListView1.Columns.Count - 1
                                        ' An ID search compares column 1 exactly, whatever iCol
                                        ' is. A text search looks for a case-insensitive substring
                                        ' in column 1 onward, never in column 0.
                                        If bSearchValue = True Then
                                            If ListView1.Items(iRowLen).SubItems(1).Text = sTemp__ Then
                                                iStartRow = 0 'bypass extra search process once value found neither 1st or 2nd search needs done 
                                                bSearchIDMatchFound = True
                                                Exit For
                                            End If
                                        Else
                                            If InStr(ListView1.Items(iRowLen).SubItems(iCol).Text, sTemp__, CompareMethod.Text) > 0 Then
                                                iStartRow = 0 'bypass extra search process once value found neither 1st or 2nd search needs done
                                                Exit For
                                            End If
                                        End If
                                    Next
                                    If iStartRow = 0 Then Exit For
                                    ' During a text search, lblKeyin.Enabled flips every 200 rows
                                    ' as a blinking progress cue, and it is reset to True after
                                    ' the search.
                                    If iRowLen Mod 200 = 0 Then
                                        If bSearchValue = False Then
                                            If lblKeyin.Enabled = True Then
                                                lblKeyin.Enabled = False
                                            Else
                                                lblKeyin.Enabled = True
                                            End If
                                        End If
                                    End If
                                Next
                                If iStartRow = 0 Then Exit For
                                ' With one item or none there is nothing to wrap back over.
                                If iEndRow < 1 Then Exit For
                                iEndRow = iStartRow
                                iStartRow = 1
                            Next

                            Dim sdisplay As String = qfunampersand(sLookUp)
                            ' When no pass matches, the completed For leaves iRowLen one past its
                            ' end bound. E.g. pass 2 over rows 1 to 4 ends with iRowLen 5, so this
                            ' test fails, while a found row always lies within iEndRow.
                            If iRowLen > 0 And iRowLen <= iEndRow Then
                                If qIndex >= 0 And qIndex < ListView1.Items.Count Then
                                    ListView1.Items(qIndex).Focused = False
                                    ListView1.Items(qIndex).Selected = False
                                End If
                                ' The hit becomes iRow and iAmIndex, so the next Enter starts one
                                ' row past the index qsubGetListViewIndex reports.
                                iRow = iRowLen
                                psubFocus()
                                ListView1.Items(iRow).EnsureVisible()
                                ListView1.Items(iRow).Focused = True
                                iAmIndex = iRow
                                If bSearchValue = False Then
                                    lblKeyin.Text = "Found: " & sdisplay & "  press Enter for next, F7 to edit or Backspace/Delete to change search value"
                                End If
                            Else
                                Dim sMessage As String
                                If bSearchValue = True Then
                                    sMessage = "Unable to Find ID: " & sLookUp & "          "
                                Else
                                    sMessage = "Unable to Find: " & sLookUp & "           "
                                End If
                                lblKeyin.Text = sMessage
                                ' On failure the lookup is cleared and focus returns to row 0.
                                qfunMsgBox(sMessage, "Find message", "K", "K", "1") : psubKeyin(" ")
                                iRow = 0
                                psubFocus()
                                ListView1.Items(iRow).EnsureVisible()
                                ListView1.Items(iRow).Focused = True
                                iAmIndex = iRow
                            End If
                            ' An ID hit clears sLookUp so the next digits start a new ID. A text
                            ' hit keeps sLookUp, so Enter moves on to the next match.
                            If bSearchIDMatchFound = True Then
                                psubKeyin(" ")
                            End If
                            lblKeyin.Enabled = True
                        End If
                    End If
                End If
            ' Any other key returns with e.Handled unset, so it passes through unchanged.
            Case Else 'just make sure key pressed is allowed incase update panels because unauthorized values are entered 
                Exit Sub
        End Select
    End Sub

End Class
