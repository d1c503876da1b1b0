' Handles keys pressed on the listing form, either running the F-key commands or building a lookup
' string that Enter then searches the ListView with. The key code is kept as decimal text in
' smKeyDown, rewritten for shifted keys, and dispatched in one Select. Typed characters build
' sLookUp while lblKeyin is visible. Enter then edits the current row, or searches from just past
' the current row to the end and wraps back to row 1. qIndex, iAmIndex and iRow are shared with
' the other routines here and carry the position between searches.
Imports RENLAVO.moddata

Partial Public Class SetupEditGL
    Inherits SetupEditListing

    Private Sub MasterPPQ_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        ' The Keys value is stored as its number in text form, so Keys.A becomes "65" and Keys.F1
        ' becomes "112". Every later test compares against these strings.
        smKeyDown = e.KeyCode

        ' KeyCode excludes modifiers, so presses of these keys become "00" even with Shift or Ctrl.
        ' No case below matches "00", so they are ignored.
        Select Case e.KeyCode
            Case Keys.Snapshot, Keys.Scroll, Keys.Pause, Keys.Next, Keys.Prior, Keys.Home, Keys.End
                smKeyDown = "00"
            Case Keys.Tab
                smKeyDown = "00"
        End Select

        ' "16" is Keys.ShiftKey. Once bShiftKey is set, the shift tables below rewrite the key
        ' codes that follow.
        If smKeyDown = "16" Then bShiftKey = True

        ' Maps the codes of the digit row and the OEM keys to the symbols they give with Shift on
        ' a US layout. For example, Shift+1 ("49") becomes "!", and the quote key becomes the word
        ' "quotes".
        If bShiftKey Then
            Select Case smKeyDown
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
                Case "187"
                    smKeyDown = "+"
            End Select
        End If


        ' Dispatches on the numeric code or the shifted symbol. 8 is Backspace, 27 Escape, 46
        ' Delete, 112 to 120 are F1 to F9, and 40 and 38 are the Down and Up arrows.
        Select Case smKeyDown

            Case "0"

            Case "8"
                ' Backspace trims one character from the lookup string. When the last character
                ' goes, the string is reset to Nothing and psubKeyin gets a blank instead of
                ' "Display".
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

            Case "27"
                psubEscape() : Exit Sub

            Case "46"
                psubKeyin(" ") : Exit Sub

            Case "112"
                psubF1()
            Case "113"
                If LabelF2.Visible Then psubQuickTotals()

            Case "114"
                If LabelF3.Visible Then psubF3()

            Case "115"
                ' While TboxMRDelete is visible, F4 to F9 do nothing.
                If Not TboxMRDelete.Visible Then
                    If LabelF4.Visible Then
                        If LabelF4.Enabled Then psubF4()
                    End If
                End If

            ' F5 and F6 both call psubCreateNewRecord, with arguments 1 and 0 respectively.
            Case "116"
                If Not TboxMRDelete.Visible Then
                    If LabelF5.Enabled Then psubCreateNewRecord(1)
                End If

            Case "117"
                If Not TboxMRDelete.Visible Then
                    If LabelF6.Enabled Then psubCreateNewRecord(0)
                End If

            Case "118"
                If Not TboxMRDelete.Visible Then
                    If LabelF7.Enabled Then psubEditSelectedRecord(1)
                End If

            Case "119"
                If Not TboxMRDelete.Visible Then
                    If LabelF8.Enabled Then
                    End If
                End If

            Case "120"
                If Not TboxMRDelete.Visible Then
                    If LabelF9.Enabled Then psubDeleteRecord()
                End If

            Case "122"

            Case "40"
                ' With a lookup value typed, the arrow keys go to psubKeyin with an empty argument
                ' and leave the handler before the list moves.
                If Trim(sLookUp) <> "" Then psubKeyin("") : Exit Sub
            Case "38"
                If Trim(sLookUp) <> "" Then psubKeyin("") : Exit Sub

            ' Printable keys, Enter (13) and Space (32) arrive here. The ranges are on strings, so
            ' they compare as text rather than as numbers.
            Case "~", "{", "}", "|", ":", "quotes", "<", ">", "?", "!", "@", "#", "$", "%", "^", "&",
                 "*", "(", ")", "+", "33", "35" To "36", "41" To "43", "64", "94", "13", "32", "65" To "90", "48" To "57",
                    "186" To "192", "96", "97", "98", "99", "100", "101", "102", "103", "104", "105", "219" To "222", "106" To "111"

                Dim Oem As String
                Try
                    ' Marks the key as handled and suppresses it, so the character is not also
                    ' passed to the focused control.
                    e.Handled = True
                    e.SuppressKeyPress = True
                Catch ex As Exception

                End Try

                ' Turns each shifted symbol back into its character code, so that ChrW below
                ' yields the symbol. For example, "!" becomes "33" and ChrW(33) is "!".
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

                ' ChrW converts the text code to a number. Letter keys 65 to 90 give capitals "A"
                ' to "Z" whether or not Shift is down.
                Oem = ChrW(smKeyDown)

                ' Rewrites the keys whose key code is not the code of their character. Numpad 96
                ' to 105 become "0" to "9", and OEM codes such as 186 become ";". Shifted OEM keys
                ' were already changed to codes like "58", so they skip this table.
                Select Case smKeyDown
                    Case "96"
                        Oem = "0"
                    Case "97"
                        Oem = "1"
                    Case "98"
                        Oem = "2"
                    Case "99"
                        Oem = "3"
                    Case "100"
                        Oem = "4"
                    Case "101"
                        Oem = "5"
                    Case "102"
                        Oem = "6"
                    Case "103"
                        Oem = "7"
                    Case "104"
                        Oem = "8"
                    Case "105"
                        Oem = "9"
                    Case "106"
                        Oem = "*"
                    Case "107"
                        Oem = "+"

                    Case "186"
                        Oem = ";"
                    Case "187"
                        Oem = "="
                    Case "188"
                        Oem = ","
                    Case "189", "109"
                        Oem = "-"
                        ' Only the main minus key (189) has a shifted form here, giving "_".
                        ' Numpad minus (109) stays "-".
                        If bShiftKey AndAlso smKeyDown = "189" Then Oem = "_"
                    Case "190", "110"
                        Oem = "."
                    Case "191", "111"
                        Oem = "/"

                    Case "192"
                        Oem = "`"
                    Case "219"
                        Oem = "["
                    Case "220"
                        Oem = "\"
                    Case "221"
                        Oem = "]"
                    Case "222"
                        Oem = "'"
                End Select

                If lblKeyin.Visible = True Then

                    If smKeyDown <> "13" Then
                        ' The lookup string holds at most 15 characters. Once full, non-Enter keys
                        ' are dropped.
                        If Len(sLookUp) < 15 Then
                            sLookUp += Oem
                            If sLookUp <> Nothing Then
                                psubKeyin("Display")
                            Else
                                psubKeyin(" ")
                            End If
                            Exit Sub
                        End If
                    End If

                    If smKeyDown = "13" Then
                        'enter key
                        If Trim(sLookUp) = "" Then
                            ' Enter with no lookup text edits the current row, unless its first
                            ' column reads "Delete". Row 0 is excluded by the iRow > 0 test.
                            If iRow > 0 Then
                                If ListView1.Items(iRow).SubItems(0).Text <> "Delete" Then
                                    psubEditSelectedRecord(1)
                                Else
                                    psubDeletedIDMessage()
                                End If
                            End If
                            Exit Sub
                        ElseIf sLookUp = "=" Then
                        Else

                            Dim Start As Integer
                            Dim GoIndex As Integer
                            Dim m As Integer
                            Dim iSearchIDLength As Integer
                            Dim bSearchID As Boolean
                            Dim bFound As Boolean
                            Dim iPass As Integer
                            Dim iSubitem As Integer
                            Dim iSearchRow As Integer
                            Dim sMsg As String
                            Dim sLookUpNoAmpersand As String

                            qsubGetListViewIndex(ListView1)

                            Start = 1
                            ' The search starts at the row taken from qIndex. It moves one row
                            ' further when iAmIndex shows a previous hit, so pressing Enter again
                            ' finds the next match. A start past the last row wraps to row 1.
                            If qIndex > 0 Then Start = qIndex
                            If iAmIndex >= 0 Then Start += 1

                            GoIndex = ListView1.Items.Count - 1
                            If Start > GoIndex Then Start = 1
                            iSearchIDLength = 0
                            bSearchID = False
                            bFound = False
                            sLookUpNoAmpersand = sLookUp


                            If UBound(iLookup) = 0 Then
                                'no lookup data so initial search define search is by id
                            End If

                            If Len(sLookUpNoAmpersand) > 0 Then
                                'determine if searching for id
                                For m = 0 To Len(sLookUpNoAmpersand) - 1
                                    ' Counts the digit characters. A leading "0" stops the count,
                                    ' so for instance "0123" never qualifies as an ID. "123" with
                                    ' iLongestIDLength 5 counts 3 of 3 and becomes an ID search,
                                    ' while "12a" counts 2 of 3 and becomes a text search.
                                    If sLookUp.Substring(m, 1) < "0" Then Continue For
                                    If sLookUp.Substring(0, 1) = "0" Then Exit For
                                    If sLookUp.Substring(m, 1) > "9" Then Continue For
                                    iSearchIDLength += 1
                                Next
                                If iSearchIDLength = Len(sLookUpNoAmpersand) And iSearchIDLength <= iLongestIDLength Then
                                    'All numeric and shorter than longest id so do id search
                                    bSearchID = True
                                Else
                                    'not searching for id so check for leading "=" if so remove to find equal match of whole line
                                    If sLookUpNoAmpersand.Substring(0, 1) = "=" AndAlso Len(sLookUpNoAmpersand) > 1 Then
                                        ' Drops the leading "=" so the rest of the string is what
                                        ' gets matched.
                                        sLookUpNoAmpersand = sLookUp.Substring(1)
                                    End If
                                End If
                            End If


                            ' For lists of more than 1000 records, a text search first shows a
                            ' progress message in lblKeyin.
                            If bSearchID = False AndAlso almRecords.Count > 1000 Then
                                lblKeyin.Text = "Searching for " & sLookUp & " ..."
                            End If

                            ' Pass 1 scans from Start to the last row. Pass 2 scans from row 1
                            ' back up to the old start. Setting Start to 0 signals a hit and ends
                            ' both passes.
                            For iPass = 1 To 2

                                For iSearchRow = Start To GoIndex

                                    For iSubitem = 1 To ListView1.Columns.Count - 1

                                        If bSearchID Then
                                            ' An ID search compares only column 1, for exact
                                            ' equality, so the other columns are never tested.
                                            If ListView1.Items(iSearchRow).SubItems(1).Text = sLookUpNoAmpersand Then
                                                Start = 0
                                                bFound = True
                                                Exit For
                                            Else
                                                Continue For
                                            End If
                                        End If

                                        ' A text search looks for the lookup string as a
                                        ' case-insensitive substring in any column from index 1.
                                        If InStr(ListView1.Items(iSearchRow).SubItems(iSubitem).Text, sLookUpNoAmpersand, CompareMethod.Text) > 0 Then
                                            Start = 0
                                            Exit For
                                        End If
                                    Next

                                    If Start = 0 Then Exit For

                                    ' Every 200 rows of a text search, lblKeyin.Enabled is toggled
                                    ' so the label visibly flickers while the search runs.
                                    If iSearchRow Mod 200 = 0 Then
                                        If Not bSearchID Then
                                            If lblKeyin.Enabled = True Then lblKeyin.Enabled = False Else lblKeyin.Enabled = True
                                        End If
                                    End If

                                Next

                                If Start = 0 Then Exit For

                                ' Sets the bounds for pass 2. For example, with 50 rows and Start
                                ' at 30, pass 1 covers rows 30 to 49 and pass 2 covers rows 1 to
                                ' 30.
                                GoIndex = Math.Min(Start, ListView1.Items.Count - 1)
                                Start = 1

                            Next

                            sMsg = qfunampersand(sLookUp)

                            If iSearchRow > 0 And iSearchRow <= GoIndex Then
                                ' Clears the focus and selection on the old qIndex row before the
                                ' found row is focused.
                                If qIndex >= 0 And qIndex < ListView1.Items.Count Then
                                    ListView1.Items(qIndex).Focused = False
                                    ListView1.Items(qIndex).Selected = False
                                End If
                                iRow = iSearchRow
                                psubFocus()
                                ListView1.Items(iRow).EnsureVisible()
                                ListView1.Items(iRow).Focused = True
                                iAmIndex = iRow

                                ' Only a text hit gets the "Found" prompt. An ID hit sets bFound,
                                ' which resets the key-in line further down.
                                If Not bSearchID Then
                                    lblKeyin.Text = "Found: " & sMsg & "  press Enter for next, F7 to edit or Backspace/Delete to change search value"
                                End If

                            Else

                                If bSearchID Then
                                    sMsg = "Unable to Find ID: " & sLookUp & "          "
                                Else
                                    sMsg = "Unable to Find: " & sLookUp & "           "
                                End If

                                lblKeyin.Text = sMsg
                                ' After the failure message box, the lookup is cleared and the
                                ' list returns to row 0.
                                qfunMsgBox(sMsg, "Find message", "K", "K", "1")


                                psubKeyin(" ")

                                iRow = 0
                                psubFocus()
                                ListView1.Items(iRow).EnsureVisible()
                                ListView1.Items(iRow).Focused = True
                                iAmIndex = iRow

                            End If

                            If bFound Then psubKeyin(" ")
                            ' Re-enables the label, which the flicker toggling may have left
                            ' disabled.
                            lblKeyin.Enabled = True

                        End If
                    End If
                End If

        End Select

    End Sub
End Class
