' Validates one delimited spreadsheet row, converts it into the field array samRecord, and reports
' the result in ListView1. The row is split into 1-based columns. Columns map onto fields in
' order, or through alAddNewColumnNumbers when bmSSAddNew is set. Fields with a positive length
' are checked by their type code in ModsFieldType; problems are appended to serr and counted in
' the shared ierr and the per-row iCount. Only a row whose iCount stays zero gets the
' method-specific rework, is packed into alnew, has its notes saved and adds to the totals; a
' rejected row gets an error line instead. Counters, caution flags, totals, sNewDefault and
' sAlvonia live outside this method and carry over from row to row.
Imports RENLAVO.ModID

Partial Public Class FormSpreadSheet
    Inherits MasterForm

    ''' <summary>
    ''' irow is zero-based: every message and list entry shows irow + 1 so the user sees the sheet's
    ''' row number.
    ''' </summary>
    Private Sub psubTestFields(ByVal irow As Integer, ByVal sRecord As String)
        Dim scustomercode As String = smRenewalCode
        ' Common prefix for the field error messages below; each message appends the field name
        ' and then the column and value.
        Dim smsg As String = cmBold & cmRed & "Row " & irow + 1 & ".  Error for field "
        Dim saRow() As String
        Dim iCount As Integer = 0
        Dim sMinus As String = ""
        ' Reused for every numeric parse in the field loop, so after the loop it holds only the
        ' last value parsed.
        Dim samp As Decimal = 0.0#

        Dim thisdat As Date = Nothing
        Dim bamountpositive As Boolean = True
        Dim bamountisAlwaysPositive As Boolean = True
        Dim samp1 As String

        Try
            ' A blank or whitespace-only record leaves without an error or a list entry.
            If Trim(sRecord) <> "" Then
                ' Prepending the delimiter leaves saRow(0) empty, so sheet column 1 lands in
                ' saRow(1). Every column number below is therefore 1-based and checked against
                ' UBound(saRow).
                saRow = Split(cmChar & sRecord, cmChar, -1, CompareMethod.Text)
                If bmSSAddNew Then
                    ' In mapped mode a row too short to reach the amount column (field 4) is
                    ' dropped silently.
                    If UBound(saRow) = 0 Or UBound(saRow) < alAddNewColumnNumbers(4) Then
                        Exit Sub
                    End If
                    Try
                        ' Heading or filler detection: if the begin-date column (field 3) is blank
                        ' or reads BEGINDATE, ignoring spaces and case, and the description column
                        ' (field 1) is blank or DESCRIPTION, the row is dropped. Any exception is
                        ' ignored and the row goes on to the normal checks.
                        If alAddNewColumnNumbers(1) > 0 And alAddNewColumnNumbers(3) > 0 _
                        AndAlso UBound(saRow) >= alAddNewColumnNumbers(1) _
                        AndAlso UBound(saRow) >= alAddNewColumnNumbers(3) Then
                            If Trim(saRow(alAddNewColumnNumbers(3))) = "" _
                            Or UCase(saRow(alAddNewColumnNumbers(3)).Replace(" ", "")) = "BEGINDATE" Then
                                If Trim(saRow(alAddNewColumnNumbers(1))) = "" _
                                Or UCase(saRow(alAddNewColumnNumbers(1))) = "DESCRIPTION" Then
                                    Exit Sub
                                End If
                            End If
                        End If
                    Catch
                    End Try
                End If
            Else
                Exit Sub
            End If

            ' In sequential mode a row with fewer than iOutNumberOfColumns columns raises ierr but
            ' not iCount, so the row continues and the missing columns read as blank.
            If (bmSSAddNew = False) Then
                If iOutNumberOfColumns > UBound(saRow) Then
                    ierr += 1
                    serr &= "Row " & irow + 1 & " contains insufficient number of columns." & smFeed
                    serr &= smFeed
                End If
            End If

            'Test Amount for typical numeric problems
            samp1 = ""
            ' The amount must convert with CDec. Sequential mode reads column 4; mapped mode reads
            ' the column mapped to field 4.
            Try
                If Not bmSSAddNew Then
                    samp1 = saRow(4)
                Else
                    samp1 = saRow(alAddNewColumnNumbers(4))
                End If
                Dim dtest As Decimal = CDec(samp1)
            Catch
                ' A bad amount counts in iBadAmountRows and adds a list row showing N/A and the
                ' raw value. It then leaves without touching ierr or serr.
                iBadAmountRows += 1
                filler = New ListViewItem(irow + 1)
                With filler.SubItems
                    .Add("N/A")
                    .Add("Invalid " & saFName(4) & ". Value= " & samp1)
                End With
                modLVAdd(ListView1, filler)
                Exit Sub
            End Try
        Catch
            ' Any other failure while splitting or pre-checking ends the row with no list entry.
            Exit Sub
        End Try

        ' iwhere is the source column of the current field. In sequential mode it advances only
        ' for fields with a positive length, so incoming columns fill those fields in order.
        Dim iwhere As Integer = 0
        Dim sRecHold As String = ""
        ' Fields are numbered from 1 to imMaxFields. samRecord, sNewDefault, saFName and the
        ' column maps all use the same field numbers.
        For i As Integer = 1 To imMaxFields
            ' imError is reset for each field. Zero means accepted; a value below 100 is reported
            ' as an error; 100 or more is neither stored nor reported.
            imError = 0

            If i = 1 Then
                Select Case smSSJournalCustomUploadCreate
                    Case "ALVONIA"
                        ' This runs once per row, before any field is read. A blank column 3
                        ' leaves sAlvonia and the credit GL name as they were set by an earlier
                        ' row.
                        If UBound(saRow) > 2 AndAlso Trim(saRow(3)) <> "" Then
                            sAlvonia = UCase(Trim(saRow(3)))
                            ' The lookup result is read as the key followed by a name. A result
                            ' equal to the key, ignoring case, marks the key as missing. Otherwise
                            ' the name is what follows the key, so key K1 returning K1Sales gives
                            ' Sales. A result no longer than the key is kept as it is.
                            sAlvoniaCreditGL = qfunXApp(10, sAlvonia)
                            If sAlvonia = UCase(sAlvoniaCreditGL) Then
                                sAlvoniaCreditGL = sAlvonia & " Not in GL Name file"
                            Else
                                If Len(sAlvoniaCreditGL) > Len(sAlvonia) Then
                                    Try
                                        Dim srema As String = sAlvoniaCreditGL.Substring(Len(sAlvonia))
                                        sAlvoniaCreditGL = srema
                                    Catch ex As Exception
                                        sAlvoniaCreditGL = "Internal Error looking up GL Name for " & sAlvonia
                                    End Try

                                End If
                            End If

                        End If
                        ' Sets this row's defaults: field 1 is column 1, field 9 is column 1 plus
                        ' sAlvonia with $ appended if absent (AB and X9 give ABX9$), field 10 is
                        ' the GL name, field 11 is sAlvonia, and the method field 6 is 5.
                        Try
                            Dim s As String = Trim(saRow(1))
                            sNewDefault(1) = s
                            sNewDefault(9) = s & sAlvonia
                            If InStr(sNewDefault(9), "$") = 0 Then sNewDefault(9) &= "$"
                            sNewDefault(10) = sAlvoniaCreditGL
                            sNewDefault(11) = sAlvonia
                            sNewDefault(6) = "5"
                        Catch ex As Exception

                        End Try

                End Select
            End If

            ' Each field starts from its default, so a field with no column, or with a blank
            ' value, keeps the default unless later code changes it.
            samRecord(i) = sNewDefault(i)

            ' A field with zero or negative length is skipped entirely: it keeps its default and
            ' uses up no source column.
            If iTempFieldLengths(i) <= 0 Then

            Else
                If bmSSAddNew = False Then
                    iwhere += 1     '                                       Set to column number of incoming raw data
                    ' A column past the end of the row reads as blank rather than raising a field
                    ' error.
                    If iwhere > UBound(saRow) Then
                        sRecHold = ""
                    Else
                        sRecHold = Trim(modfunRemoveExcelCharacters(saRow(iwhere)))
                    End If

                Else
                    ' In mapped mode the column number comes from the map. 999 marks a composite
                    ' field built from the letter list in almColumnLetters.
                    iwhere = alAddNewColumnNumbers(i)

                    If iwhere = 999 Then
                        sRecHold = ""

                        Try
                            ' The comma list holds the main column letter and up to three more.
                            ' Each extra value is appended after a backslash, with its own
                            ' backslashes changed to dashes: B,D with B = Smith and D = A\1 gives
                            ' Smith\A-1. The main value is neither trimmed nor rewritten.
                            Dim saa() As String = Split(almColumnLetters(i), ",", -1, CompareMethod.Text)

                            sRecHold = modfunRemoveExcelCharacters(saRow(modfunGetSSColumnNumber(saa(0))))
                            ' For ALVONIA, a third list entry also sets sAlvonia for this row and
                            ' later rows. If the first entry splits on smsquare, its parts set
                            ' fields 9 and 1 directly, and field 10 takes sAlvonia.
                            If smSSJournalCustomUploadCreate = "ALVONIA" Then
                                If UBound(saa) > 1 AndAlso Trim(saa(2)) <> "" Then
                                    sAlvonia = UCase(Trim(saa(2)))
                                End If
                                Try
                                    Dim sb() As String = Split(saa(0), smsquare, -1, CompareMethod.Text)
                                    If UBound(sb) > 0 Then
                                        samRecord(9) = Trim(sb(0)) & sAlvonia
                                        samRecord(1) = Trim(sb(1))
                                        samRecord(10) = sAlvonia
                                    End If
                                Catch ex As Exception

                                End Try


                            End If
                            ' A second letter that does not resolve to a column inside the row is
                            ' a row error, and nothing is appended for it.
                            If UBound(saa) > 0 AndAlso Trim(saa(1)) <> "" Then
                                Dim it As Integer
                                it = -1
                                Try
                                    it = modfunGetSSColumnNumber(saa(1))
                                Catch
                                    it = -1
                                End Try

                                If it < 1 Or it > UBound(saRow) Then
                                    serr &= smsg & saShortFName(i) & " (" & saFName(i) & ")" & smFeed
                                    serr &= "Request for second Column ," & saa(1) & " is invalid" & smFeed & smFeed
                                    ierr += 1
                                    iCount += 1
                                Else
                                    sRecHold = sRecHold & "\" & Trim(saRow(it).Replace("\", "-"))
                                End If


                                ' The third and fourth letters are checked only when the letter
                                ' before them is present. Each one follows the same rule as the
                                ' second.
                                If UBound(saa) > 1 AndAlso Trim(saa(2)) <> "" Then
                                    it = -1
                                    Try
                                        it = modfunGetSSColumnNumber(saa(2))
                                    Catch
                                        it = -1
                                    End Try
                                    If it < 1 Or it > UBound(saRow) Then
                                        serr &= smsg & saShortFName(i) & " (" & saFName(i) & ")" & smFeed
                                        serr &= "Request for third Column ," & saa(2) & " is invalid" & smFeed & smFeed
                                        ierr += 1
                                        iCount += 1
                                    Else
                                        sRecHold = sRecHold & "\" & Trim(saRow(it).Replace("\", "-"))
                                    End If
                                    If UBound(saa) > 2 AndAlso Trim(saa(3)) <> "" Then
                                        it = -1
                                        Try
                                            it = modfunGetSSColumnNumber(saa(3))
                                        Catch
                                            it = -1
                                        End Try
                                        If it < 1 Or it > UBound(saRow) Then
                                            serr &= smsg & saShortFName(i) & " (" & saFName(i) & ")" & smFeed
                                            serr &= "Request for fourth Column ," & saa(3) & " is invalid" & smFeed & smFeed
                                            ierr += 1
                                            iCount += 1
                                        Else
                                            sRecHold = sRecHold & "\" & Trim(saRow(it).Replace("\", "-"))
                                        End If
                                    End If


                                End If

                            End If
                        Catch

                        End Try

                    Else
                        ' A mapped column of 0 means no column. Both 0 and a column past the row's
                        ' end give a blank value, which then takes the default path.
                        If iwhere < 1 Or iwhere > UBound(saRow) Then
                            sRecHold = ""

                        Else
                            sRecHold = modfunRemoveExcelCharacters(saRow(iwhere))
                        End If
                    End If
                End If

                'Test for spreadsheet variable stored value
                If InStr(sRecHold, sAppend) > 0 Then
                    ' The marker is removed only when it starts three characters from the end. In
                    ' that case the last three characters are dropped: a 10-character value with
                    ' the match at 8 keeps its first 7 characters, trimmed. A marker anywhere else
                    ' is left in place.
                    Dim idx As Integer = InStr(sRecHold, sAppend)
                    If idx = Len(sRecHold) - 2 Then
                        Dim s As String = Trim(sRecHold.Remove(idx - 1, 3))
                        iAppendStrippedOffCount += 1
                        sRecHold = s
                    End If
                End If

                ' Field 30 is processed even when blank so that an ID can still be assigned. Other
                ' blank fields go to the default path below.
                If (sRecHold <> "") Or i = 30 Then
                    Dim bProcessField As Boolean = False

                    ' Length limit: date-type fields and fields 1 and 2 skip the iaFLen check. Any
                    ' other value longer than its limit gets imError 12.
                    If saFType(i) = "D" Then
                        bProcessField = True
                    ElseIf Len(sRecHold) <= iaFLen(i) Or i < 3 Then
                        bProcessField = True
                    End If

                    If bProcessField Then

                        ' The type code is the character at zero-based position i of
                        ' ModsFieldType, so position 0 is never read here. Codes 1 and 4 have no
                        ' checks and store the value as it is.
                        Dim sfld As String = ModsFieldType.Substring(i, 1)
                        Select Case sfld

                            Case "1" 'Start of code to process Type 1 fields

                            Case "2" 'Start of code to process DATE fields
                                If Trim(sRecHold) <> "" Then
                                    ' A short value with a slash is read as month/year and the day
                                    ' 01 is inserted: 3/24 becomes 3/01/24, and 12/24 (five
                                    ' characters) becomes 12/01/24.
                                    If Len(sRecHold) < 6 And InStr(sRecHold, "/") > 0 Then
                                        Try
                                            Dim sc() As String = Split(sRecHold, "/", -1, CompareMethod.Text)
                                            If UBound(sc) > 0 Then
                                                sRecHold = sc(0) & "/01/" & sc(1)
                                            End If
                                        Catch
                                        End Try

                                    End If
                                    ' The value is converted by ChangeToMDY only if imError is
                                    ' still 0 after ModFunTestMSDate.
                                    sRecHold = ModFunTestMSDate(sRecHold, True)
                                    If imError = 0 Then
                                        sRecHold = ChangeToMDY(sRecHold)
                                    End If
                                Else
                                    sRecHold = ""
                                End If

                            Case "3" 'Start of code to process Dollar value

                                Try
                                    samp = CDec(sRecHold)
                                    ' Rounds to two places: 12.3456 becomes 12.35. If rounding
                                    ' changed the value, caution 3 is shown once, while its slot
                                    ' is 0, with field 2 and the raw text. The rounded value is
                                    ' kept.
                                    samp1 = Format(samp, "###0.00")

                                    If samp <> CDec(samp1) Then
                                        If iCautionWasDisplayed(3) = 0 Then
                                            psubDisplayCautionMessage(irow, 3, samRecord(2) & "   Import value: " & sRecHold)
                                        End If
                                    End If
                                    samp = CDec(samp1)

                                    If i = 4 OrElse i = 19 Then
                                        ' Once sMinus is set to a dash it stays set for the rest
                                        ' of the row. It affects later amount fields and the
                                        ' negative marking after the loop.
                                        sRecHold = pfunnegative(sRecHold)
                                        If bmNegative = True Then
                                            If bmNegativeOkay Then sMinus = "-"

                                        End If
                                        ' Records the sign of field 4 and of field 19 separately;
                                        ' the row-end caution compares the two.
                                        If samp < 0 Then
                                            If i = 4 Then
                                                bamountpositive = False

                                            Else
                                                bamountisAlwaysPositive = False
                                            End If
                                        End If
                                    End If

                                    Dim samin As Decimal
                                    Select Case i
                                        ' Field 5 must be between 0 and dmDollarMax. Below the
                                        ' range gives imError 9; above it gives imError 2.
                                        Case 5
                                            If samp < 0 Then
                                                imError = 9
                                            ElseIf samp > dmDollarMax Then
                                                imError = 2
                                            End If

                                        ' The minimum is dmDollarMin, except that fields 4 and 19
                                        ' use 0 unless bmNegativeOkay. With negatives not allowed,
                                        ' -5 in field 4 gives imError 9.
                                        Case 4, 19, 22, 24, 25, 26
                                            samin = dmDollarMin
                                            If (i = 4 Or i = 19) Then
                                                If bmNegativeOkay Then
                                                    'No changes

                                                Else
                                                    samin = 0.0#
                                                End If
                                            End If
                                            If samp < samin Then
                                                imError = 9
                                            ElseIf samp > dmDollarMax Then
                                                imError = 2
                                            End If

                                        Case 20

                                        Case 21

                                        Case 23 'Pool rate only
                                    End Select

                                    If (imError = 0) Then
                                        If i = 4 Then
                                            ' dTotal2 adds the signed, rounded field 4 of each
                                            ' accepted row.
                                            dTotal2 += samp
                                        End If

                                        ' When sMinus is set, a negative amount is stored as its
                                        ' magnitude and the sign goes on field 9 or field 4 later:
                                        ' -1234.5 becomes 1,234.50. Without sMinus it stays
                                        ' -1,234.50.
                                        Dim samp7 As Decimal = 1.0#
                                        If sMinus = "-" Then
                                            If samp < 0 Then samp7 = -1.0#
                                        End If

                                        sRecHold = Format(samp * samp7, "#,###0.00")
                                    End If


                                Catch
                                    ' Any value that does not convert to a decimal gets imError 1.
                                    imError = 1
                                End Try

                            Case "4"

                            Case "5"
                                If i = 30 Then
                                    'Continue with code for ID
                                    If Trim(sRecHold) = "" Then
                                        ' A blank ID is passed to pfunCheckID and counted as a
                                        ' filled column.
                                        sRecHold = pfunCheckID(sRecHold)
                                        iColumns(i) += 1
                                        iColumnsAssigned += 1

                                    ElseIf InStr(sRecHold, "E+") = 0 Then
                                        ' Dashes and dots are removed before the numeric test:
                                        ' 12-34.5 becomes 12345.
                                        sRecHold = sRecHold.Replace("-", "").Replace(".", "")
                                        Try
                                            samp = CDec(sRecHold)
                                            ' The ID must be at least 1 and at most 12 characters
                                            ' long. Only then is it passed to pfunCheckID, and
                                            ' bDuplicateID is read after that call.
                                            If samp < 1 Then
                                                imError = 9
                                            ElseIf Len(sRecHold) > 12 Then
                                                imError = 2
                                            Else
                                                sRecHold = pfunCheckID(sRecHold)
                                                If bDuplicateID = True Then
                                                    ' A duplicate ID is kept in field 30 and reported
                                                    ' here directly; imError stays 0.
                                                    samRecord(i) = sRecHold
                                                    ierr += 1
                                                    iCount += 1
                                                    serr &= smsg & saShortFName(i) & " (" & saFName(i) & ")" & smFeed
                                                    serr &= "Column " & modfunGetSSColumn(iwhere) & " value: '" & sRecHold & "'  " _
                                                    & "=Duplicate ID number.  Please assign a different number or change to blank." & smFeed & smFeed
                                                End If
                                            End If
                                        Catch
                                            imError = 1

                                        End Try
                                    Else
                                        ' An ID in exponential form (containing E+) is rejected as
                                        ' invalid.
                                        imError = 1
                                    End If


                                ElseIf i = 6 Then
                                    ' The method checks are string comparisons. Without the extra
                                    ' methods, a value that sorts after 5 is rejected unless it is
                                    ' exactly 7.
                                    If sRecHold < "1" Then
                                        imError = 1
                                    Else
                                        If Not bmMorePPQMethodsAreInUse Then
                                            If sRecHold > "5" And sRecHold <> "7" Then
                                                imError = 1
                                            End If
                                        Else
                                            Dim s As String = ""
                                            If Trim(sRecHold) <> "" Then
                                                ' With the extra methods in use, only the first
                                                ' character selects the method. Codes 2 to 5 and 7
                                                ' pass unchanged.
                                                s = sRecHold.Substring(0, 1)
                                                Select Case s
                                                    Case "1"
                                                        'Standard code.  Not OK for new methods M
                                                    Case "2"
                                                    Case "3"
                                                    Case "4"
                                                    Case "5"
                                                    Case "7"
                                                    Case "6"
                                                        If bmPPQMethod6 Then
                                                            Try
                                                                ' Method 6 values use backslash separators. An empty
                                                                ' slot between two separators becomes 0: 6|100//5
                                                                ' becomes 6|100\0\5.
                                                                If InStr(sRecHold, "/") > 0 Then
                                                                    sRecHold = sRecHold.Replace("/", "\")
                                                                End If
                                                                While InStr(sRecHold, "\\") > 0
                                                                    sRecHold = sRecHold.Replace("\\", "\0")
                                                                End While

                                                            Catch

                                                            End Try
                                                        Else
                                                            imError = 1
                                                        End If
                                                    Case "7XXX"
                                                        If bmPPQMethod7 Then

                                                        Else
                                                            imError = 1
                                                        End If

                                                    Case "8"
                                                        If bmPPQMethod8 Then
                                                        Else
                                                            imError = 1
                                                        End If
                                                    Case Else
                                                        imError = 1

                                                End Select
                                            Else
                                                imError = 1

                                            End If

                                        End If
                                    End If

                                Else
                                    Try
                                        ' Other type 5 fields must be whole-number values from 0
                                        ' to 999. They are stored without decimals, so 12.0
                                        ' becomes 12.
                                        samp = CDec(sRecHold)
                                        If samp < 0 Then
                                            imError = 9
                                        ElseIf samp > 999 Then
                                            imError = 2
                                        End If

                                        Select Case UCase(scustomercode)
                                            Case "RENVAVEX20211216"
                                                If samp <> 0 Then

                                                End If
                                            Case Else

                                        End Select

                                    Catch
                                        imError = 1
                                    End Try
                                    If imError = 0 Then sRecHold = Format(samp, "###0")

                                End If

                            Case Else

                        End Select
                    Else
                        imError = 12
                    End If

                    If imError = 0 Then
                        ' An accepted value is stored trimmed. A value with imError of 100 or more
                        ' is neither stored nor reported, so the field keeps its default.
                        samRecord(i) = Trim(sRecHold)

                    ElseIf imError < 100 Then
                        'Potential error Message
                        ierr += 1
                        iCount += 1
                        Dim s As String = ""
                        ' The column letter appears only in mapped mode. In sequential mode the
                        ' message shows Column followed by a blank.
                        If bmSSAddNew Then
                            Try
                                s = modfunGetSSColumn(alAddNewColumnNumbers(i))
                            Catch
                                s = ""
                            End Try
                        End If

                        serr &= smsg & saFName(i) & smFeed
                        serr &= "Column " & s & " value: '" & sRecHold & "'  " & modErrorMessage(imError) & smFeed & smFeed

                    End If
                ElseIf bmSSAddNew Then
                    ' For a blank value in mapped mode, the default stands. Zero defaults for
                    ' fields 5, 19 and 22 (0.00) and for fields 7 and 20 (0) do not count as
                    ' supplied. Any other non-blank default is counted in iColumns.
                    sRecHold = Trim(samRecord(i))
                    If sRecHold <> "" Then
                        Select Case i
                            Case 21
                            Case 5, 19, 22
                                If sRecHold = "0.00" Then sRecHold = ""
                            Case 7, 20
                                If sRecHold = "0" Then sRecHold = ""
                            Case Else
                        End Select
                    End If
                    If sRecHold <> "" Then
                        iColumns(i) += 1
                        iColumnsAssigned += 1
                    End If
                End If

                ' E+ is replaced with 00 only to test whether the text is numeric: 1.5E+3 becomes
                ' 1.5003, which parses. The warning goes into serr but does not raise iCount, so
                ' the row is not rejected. iExponentCount spans rows and caps the warnings at 100.
                If InStr(UCase(samRecord(i)), "E+") > 0 Then
                    sRecHold = samRecord(i).Replace("E+", "00")
                    Try
                        samp = CDec(sRecHold)
                        iExponentCount += 1
                        sRecHold = samRecord(i)
                        If iExponentCount < 101 Then
                            serr &= cmBold & cmRed & "Row " & irow + 1 & ".  Error for field " & saShortFName(i) & " (" & saFName(i) & ")" & smFeed
                            serr &= "Column " & modfunGetSSColumn(iwhere) & " value: '" & sRecHold & "'  Warning: Numeric value contains exponential format E+.  May or may not be an error.  Value should be verified." & smFeed & smFeed
                        End If
                    Catch
                    End Try
                End If

            End If

        Next


        ' For this customer code with FXQ, a blank field 17 is built from characters 1 to 3 and 9
        ' to 10 of field 9: ABC1234567 gives ABC67. Field 9 must have at least 10 characters.
        Select Case UCase(scustomercode)
            Case "RENVAVEX20211216"
                If smAPPU = "FXQ" Then
                    If Len(samRecord(9)) >= 10 Then
                        If Trim(samRecord(17)) = "" Then
                            samRecord(17) = samRecord(9).Substring(0, 3) & samRecord(9).Substring(8, 2)
                        End If
                    End If
                End If
        End Select


        Dim smeth As String


        ' smeth is compared as a string everywhere below.
        smeth = modGetSam6() 'Used to determine if this entry is a transactions or a balance sheet entry

        ' Everything from here to the packing step runs only for rows with no field errors.
        If iCount = 0 Then
            ' For smeth below 9, a negative amount is marked by a trailing dash on field 9: blank
            ' becomes -, and A1 becomes A1-. The dash is never doubled. For other methods, field 4
            ' gets a leading dash instead.
            If sMinus <> "" Then
                If smeth < "9" Then
                    If Trim(samRecord(9)) = "" Then
                        samRecord(9) = "-"
                        bNegativeAmountDetected = True
                    Else
                        If samRecord(9).Substring(Len(samRecord(9)) - 1, 1) <> "-" Then
                            samRecord(9) &= "-"
                            bNegativeAmountDetected = True
                        End If


                    End If
                Else
                    Dim sHold As String = "-" & samRecord(4)
                    samRecord(4) = sHold
                End If
            End If

            ' Methods 4 and 5 clear the schedule fields 7, 18, 19 and 20.
            If smeth = "4" Or smeth = "5" Then
                samRecord(7) = "0"
                samRecord(18) = ""
                samRecord(19) = "0.00"
                samRecord(20) = "0"
            End If

            ' Methods 1, 2, 6 and 8 clear field 12. In mapped mode they also rework the schedule
            ' fields below.
            If smeth = "1" OrElse smeth = "2" OrElse smeth = "6" OrElse smeth = "8" Then
                samRecord(12) = ""

                If bmSSAddNew Then
                    Select Case smAPPU
                        Case "FXQ"
                            Dim samount As Decimal
                            ' For FXQ, a positive field 5 that is at least field 19 resets the
                            ' schedule and sets field 7 to 1.
                            samount = CDec(samRecord(5)) ' Use AMOUNT-5 to test for first payment over a month when it is only one-month
                            If samount > 0 Then
                                If CDec(samRecord(19)) <= CDbl(samount) Then
                                    samRecord(18) = ""
                                    samRecord(19) = "0.00"
                                    samRecord(20) = "0"
                                    samRecord(7) = "1"
                                End If
                            End If
                    End Select
                    ' A zero field 19 forces field 20 to 0. Field 18 is cleared only when no
                    ' column supplies it.
                    If CDec(samRecord(19)) = 0 Then

                        samRecord(20) = "0"
                        If alAddNewColumnNumbers(18) = 0 Then
                            'If no column exists for Approved to Spend Date-18    Add Date
                            samRecord(18) = ""
                        End If

                    Else
                        If Trim(samRecord(18)) = "" Then
                            ' A blank field 18 is built from smDate with the day set to 01:
                            ' 03/15/2024 gives 03/01/2024.
                            samRecord(18) = smDate.Substring(0, 3) & "01" & smDate.Substring(5)
                        End If
                    End If

                    Try
                        Dim s As String = alAddNewColumnNumbers(20) '   No column Exists for Total Number of months-20
                        ' When no column supplies field 20, field 20 is 0, field 18 is set and
                        ' field 19 is positive, field 20 is derived as shown below. Conversion
                        ' failures are ignored and the values stay as they were.
                        If alAddNewColumnNumbers(20) = 0 _
                        AndAlso CInt(samRecord(20)) = 0 _
                        AndAlso Trim(samRecord(18)) <> "" _
                        AndAlso (CDec(samRecord(19)) > 0) Then
                            'And there is a valid date for Approval Date-18
                            Dim iv As Integer = CInt(samRecord(7)) '               Preferred method-calculate from Monthly Rate-7
                            If iv > 0 Then
                                Dim days As Long = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(18), True), 1)
                                ' Field 20 is field 7 minus the modCalcTime result from begin date
                                ' field 3 to field 18, with a floor of 1. For example 12 minus 3
                                ' gives 9, and 12 minus 15 gives 1.
                                iv -= CInt(days) 'This determines the total number of months to post the entry in as an adjustment amount-20

                                If iv <= 0 Then iv = 1
                                samRecord(20) = iv
                            Else
                                samRecord(20) = "0"
                            End If
                        End If
                    Catch
                    End Try


                End If
            End If


            If iCount = 0 Then
                Select Case smeth
                    Case "6"


                        Dim sradd As String = ""
                        Dim bnomore As Boolean = False
                        ' Only a method 6 value without | is a short form to expand. sradd keeps
                        ' the original text for the messages.
                        If InStr(samRecord(6), "|") = 0 Then
                            Dim sb As String = ""
                            sradd = samRecord(6)
                            Try
                                ' A bare 6 has nothing to expand and is an error.
                                If Len(samRecord(6)) < 2 Then
                                    bnomore = True
                                Else
                                End If

                                If bnomore = False Then
                                    Dim s As String = ""
                                    ' A value longer than 3 characters is expanded only when
                                    ' bmAdditionalReporting is set. The text after the first
                                    ' character is a lookup key; the result is read as the key
                                    ' followed by the units list, with slashes turned into
                                    ' backslashes and 6| in front. Without bmAdditionalReporting
                                    ' the value stays as it is and no error is raised here.
                                    If Len(samRecord(6)) > 3 Then
                                        If bmAdditionalReporting Then
                                            Try
                                                s = samRecord(6).Substring(1)
                                                Dim s1 As String = qfunXApp(13, s)
                                                If Len(s1) > Len(s) Then
                                                    samRecord(6) = "6|" & Trim(s1.Substring(Len(s)).Replace("/", "\"))
                                                Else
                                                    bnomore = True
                                                    sb = " Error: Invalid Method 6 Units Table lookup value=" & s
                                                End If
                                            Catch
                                                bnomore = True
                                                sb = " Error: Invalid Method 6 Units Table =" & samRecord(6)
                                            End Try

                                        End If

                                    Else
                                        ' A value of 2 or 3 characters names the total-units
                                        ' column after the 6, as in 6R.
                                        s = samRecord(6).Substring(1)
                                        Dim it As Integer
                                        it = modfunGetSSColumnNumber(s)
                                        If it = 0 Or it > UBound(saRow) Then
                                            bnomore = True
                                            sb = " Error: Invalid worksheet Total Units Column letter =" & s
                                        Else
                                            Dim snew As String = "6|" & saRow(it)

                                            ' The total-units cell must be non-blank and numeric.
                                            If Trim(saRow(it)) = "" Then
                                                bnomore = True
                                                sb = " Error: Total Units.  Column " & s & " value is blank."
                                            Else
                                                Try
                                                    Dim vdum As Double = CDbl(saRow(it))
                                                Catch
                                                    sb = " Error: Invalid Total Units.  Column " & s & " value=" & saRow(it)
                                                    bnomore = True
                                                End Try
                                            End If
                                            If bnomore = False Then
                                                Dim imposition As Integer = 0

                                                ' The number of monthly columns is field 7, or field
                                                ' 20 when field 20 or field 19 is nonzero.
                                                Dim ip As Integer = CInt(samRecord(7))
                                                If CInt(samRecord(20)) <> 0 Or CDbl(samRecord(19)) <> 0 Then
                                                    ip = CInt(samRecord(20))
                                                End If
                                                ' With no months, a single zero slot is appended.
                                                If ip = 0 Then
                                                    snew &= "\0"
                                                Else
                                                    ' The monthly columns follow the total column. With
                                                    ' 6R and three months, columns S, T and U are read,
                                                    ' and a blank T gives 6|1000\50\0\20. Columns past
                                                    ' the end of the row add no slot. A non-numeric cell
                                                    ' stops the scan with an error.
                                                    it += 1
                                                    For imposition = it To (it + (ip - 1))
                                                        If imposition <= UBound(saRow) Then
                                                            If Trim(saRow(imposition)) <> "" Then
                                                                Try
                                                                    Dim sx As Double = CDbl(saRow(imposition))
                                                                    snew &= "\" & saRow(imposition)
                                                                Catch
                                                                    sb = " Error: Invalid Monthly Units.  Column " & modfunGetSSColumn(imposition) & " value=" & saRow(imposition)
                                                                    bnomore = True
                                                                    Exit For
                                                                End Try
                                                            Else
                                                                snew &= "\0"
                                                            End If
                                                        End If
                                                    Next
                                                End If
                                            End If
                                            If bnomore = False Then
                                                samRecord(6) = snew
                                            End If
                                        End If
                                    End If
                                End If

                            Catch
                                bnomore = True
                            End Try
                            If bnomore Then
                                ' An expansion failure rejects the row with the collected reason
                                ' in sb.
                                iCount += 1
                                ierr += 1
                                serr &= smsg & " Method with Method=6, value " & samRecord(6) & "  Problem with appending Columns " & sb & smFeed
                            End If
                        End If
                        If bnomore = False Then
                            Dim s As String = ""

                            ' modfunDailyTestMethod6 returns error text, or blank when there is
                            ' none. It runs both for expanded values and for values that already
                            ' contained |.
                            s = modfunDailyTestMethod6()

                            If Trim(s) = "" Then
                            Else
                                Dim sb As String = ""
                                ' The column letter is looked up only in mapped mode, and the
                                ' example lines are printed only when it is found. A blank sradd
                                ' means the value was already in full form, so the full-format
                                ' example is shown; otherwise the column-form example is shown.
                                If bmSSAddNew Then '  Test to see if Method unit credit field Column-6 exists...if not sb is returned with column letter
                                    Try
                                        sb = modfunGetSSColumn(alAddNewColumnNumbers(6))
                                    Catch
                                        sb = ""
                                    End Try
                                End If
                                iCount += 1
                                ierr += 1
                                serr &= smsg & " Method with Method=6" & smFeed


                                If sb <> "" Then
                                    If sradd = "" Then
                                        sradd = samRecord(6)
                                        serr &= "Method 6 example:  6|1000\50\70\20\30\ and so on.  6|=Method6   1000=TotalUnits   \50=Month1Units   \70=Month2Units ...." & smFeed

                                    Else
                                        serr &= "Method 6 example for columns: 6R, where column R has TotalUnits, column S has Month1Units, column T has Month2Units ...." & smFeed

                                    End If
                                    serr &= "Column " & sb & " value: " & sradd & "   "
                                End If
                                serr &= s & smFeed & smFeed


                            End If

                        End If
                    Case "7"

                    Case "8"

                End Select
            End If
            ' A nonzero imError after the cross-field test rejects the row. shelp is added to serr
            ' and then cleared so it does not carry over to the next message.
            psubTestFieldToField()
            If imError > 0 Then
                ierr += 1
                iCount += 1
                serr &= smsg & "conflicting field values." & smFeed
                serr &= shelp & smFeed
                shelp = ""
            End If

            If iCount = 0 Then
                If bmSSAddNew Then
                    ' A ROW# placeholder in field 1 is replaced with this row's number.
                    If UCase(samRecord(1)) = "ROW#" Then
                        samRecord(1) = "Row " & irow + 1
                    End If
                    Select Case smeth
                        Case "1", "2", "3", "6", "7", "8"
                            ' Caution 1 applies when field 18 is set but field 19 is zero. Caution
                            ' 2 applies when fields 4 and 19 differ in sign and field 19 is
                            ' nonzero. Each caution is shown only while its iCautionWasDisplayed
                            ' slot is 0.
                            If Trim(samRecord(18)) <> "" Then
                                If iCautionWasDisplayed(1) = 0 Then
                                    If CDec(samRecord(19)) = 0 Then
                                        psubDisplayCautionMessage(irow, 1, samRecord(2))
                                    End If
                                End If
                            End If

                            If bamountpositive <> bamountisAlwaysPositive Then
                                If iCautionWasDisplayed(2) = 0 Then
                                    If CDec(samRecord(19)) <> 0 Then
                                        psubDisplayCautionMessage(irow, 2, samRecord(2))
                                    End If
                                End If
                            End If
                        Case Else
                    End Select
                End If
            End If

            If iCount = 0 Then
                If UCase(smSSJournalCustomUploadCreate) = "KYLIN" Then
                    ' For KYLIN, fields 9 and 10 are cut at the first *, and a trailing dash on
                    ' field 9 is kept.
                    If InStr(samRecord(9), "*") > 0 Then
                        Dim sa() As String = Split(samRecord(9), "*", -1, CompareMethod.Text)
                        If samRecord(9).EndsWith("-") Then sa(0) &= "-"
                        samRecord(9) = sa(0)
                    End If
                    If InStr(samRecord(10), "*") > 0 Then
                        Dim sa() As String = Split(samRecord(10), "*", -1, CompareMethod.Text)
                        samRecord(10) = sa(0)
                    End If

                    ' The dash is taken off while field 13 is appended and put back at the end.
                    ' ACCT- with field 13 = X gives ACCT*X-.
                    Dim bcr As Boolean = False
                    If Len(samRecord(9)) > 0 Then
                        Dim i As Integer = Len(samRecord(9)) - 1
                        If samRecord(9).Substring(i, 1) = "-" Then
                            bNegativeAmountDetected = True
                            bcr = True
                            Dim s As String
                            If i = 0 Then
                                s = ""
                            Else
                                s = samRecord(9).Substring(0, i)
                            End If
                            samRecord(9) = s


                        End If
                    End If


                    If Trim(samRecord(13)) <> "" Then
                        If InStr(samRecord(9), "*") = 0 Then
                            samRecord(9) &= "*" & samRecord(13)
                        End If
                        If InStr(samRecord(10), "*") = 0 Then
                            samRecord(10) &= "*" & samRecord(13)
                        End If
                    End If
                    If bcr Then samRecord(9) &= "-"

                End If

                If smSSJournalCustomUploadCreate = "ALVONIA" Then

                    ' For ALVONIA, field 24 copies the amount in field 4 and field 23 takes
                    ' smDate.
                    samRecord(24) = samRecord(4) 'Transaction Voucher amount 
                    samRecord(23) = smDate 'Date of Voucher transaction
                End If

                ' All edits to samRecord above come before this call. Only rows with no errors
                ' reach alnew.
                alnew.Add(modPack())

                If bmSSAddNew Then
                    sRecHold = ""
                    Try
                        ' Notes from iNotesColumns are joined in order with [CRLF] markers. Blank
                        ' cells and column numbers outside the row are skipped.
                        For j As Integer = 0 To UBound(iNotesColumns)
                            If iNotesColumns(j) < 1 Or iNotesColumns(j) > UBound(saRow) Then
                            Else
                                Dim s As String = saRow(iNotesColumns(j))
                                If Trim(s) <> "" Then
                                    If sRecHold = "" Then
                                        sRecHold = s
                                    Else
                                        sRecHold &= "[CRLF]" & s
                                    End If
                                End If
                            End If
                        Next

                        Select Case UCase(scustomercode)
                            Case "RENVAVEX20211216"
                                If smAPPU = "FXQ" Then
                                    Try
                                        If Trim(samRecord(16)) <> "" Then
                                            ' For this customer code with FXQ and a non-blank
                                            ' field 16, the registration details come from fixed
                                            ' columns 27 to 31.
                                            Dim sregLine As String = "RegDate:" & saRow(27) & "[CRLF]"
                                            sregLine = sregLine & "Insurance:" & saRow(28) & "[CRLF]"
                                            sregLine = sregLine & "Year:" & saRow(29) & "[CRLF]"
                                            sregLine = sregLine & "Make:" & saRow(30) & "[CRLF]"
                                            sregLine = sregLine & "Model:" & saRow(31)

                                            If sRecHold = "" Then
                                                sRecHold = sregLine
                                            Else
                                                sRecHold &= "[CRLF]" & sregLine
                                            End If


                                        End If
                                    Catch ex As Exception

                                    End Try
                                End If
                            Case Else
                        End Select
                        If Trim(sRecHold) <> "" Then
                            ' The joined notes are saved against the ID in field 30, and only when
                            ' non-blank.
                            modIDsubNotesSaveANote(samRecord(30), sRecHold)

                        End If
                    Catch
                        ' Any failure while collecting or saving discards the notes and the row
                        ' stays accepted.
                        sRecHold = ""
                    End Try

                End If

            End If
        End If

        filler = New ListViewItem(irow + 1)
        If iCount = 0 Then

            ' When bmNegativeOkay is set and field 9 ends in a dash, the shown amount and balance
            ' amCR(3) are negated, matching the magnitude stored with the dash marker.
            Dim samtx As Decimal = CDec(samRecord(4))
            Dim sbaltx As Decimal = amCR(3)
            If bmNegativeOkay Then
                If Len(samRecord(9)) > 0 Then
                    If samRecord(9).Substring(Len(samRecord(9)) - 1, 1) = "-" Then
                        If samtx <> 0 Then samtx = samtx * -1
                        If sbaltx <> 0 Then sbaltx = sbaltx * -1
                    End If
                End If
            End If

            ' Begin dates in an earlier or later month than smDate are counted by comparing their
            ' modDateYYMM values.
            If modDateYYMM(samRecord(3)) < modDateYYMM(smDate) Then
                iEarlierBeginDate += 1
            End If
            If modDateYYMM(samRecord(3)) > modDateYYMM(smDate) Then
                iLaterBeginDate += 1
            End If

            With filler.SubItems
                .Add(samRecord(30))
                ' iIDSize keeps the length of the longest ID shown so far.
                If Len(samRecord(30)) > iIDSize Then iIDSize = Len(samRecord(30))
                .Add(samRecord(1))
                .Add(samRecord(2))

                .Add(ShowAnyDate(samRecord(3)))
                .Add(Trim(modFieldRight(samtx, 16)))
                .Add(samRecord(7))
                .Add(Trim(modFieldRight(sbaltx, 16)))
                .Add(samRecord(9))
                .Add(samRecord(10))
                .Add(ShowAnyDate(samRecord(12)))
                ' The method column appears only when the extra methods are in use.
                If bmMorePPQMethodsAreInUse Then .Add(samRecord(6))
            End With

            modLVAdd(ListView1, filler)

            ' The running list totals use the signed display values.
            dLV1TotalAmount += samtx
            dLV1TotalBalance += sbaltx
        Else
            ' A rejected row appears as Error with a pointer to the error listing.
            With filler.SubItems
                .Add("Error")
                .Add("Rejected. See error listing (above)")
            End With
            modLVAdd(ListView1, filler)
        End If

    End Sub

End Class
