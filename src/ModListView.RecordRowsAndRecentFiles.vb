' Builds the ListView rows and column headers for record lists, and keeps a ten-entry
' recently-opened-files menu. modsubLVAddExtraFields creates the headers, and modfunLVGetFiller
' creates one row per record from samRecord. Both read smSetupEditTheirLVColumns the same way so
' that columns and subitems stay in step, and the header routine stores the default extra-field
' numbers in imSetupEditExtraFields for the row routine to reuse. The recent-file routines share
' sqModFileNames (slots 1 to 10) and qFileMenuFiles. A list must be read before it is updated or
' saved, because reading sizes the array and creates the menu items.
Partial Module ModListView

#Region "Variables"

    ''' <summary>
    ''' Comma-separated list of field numbers, with "N" standing for the notes column. When blank,
    ''' each smAPPU value gets its own fixed layout plus imSetupEditExtraFields.
    ''' </summary>
    Friend smSetupEditTheirLVColumns As String
    ''' <summary>
    ''' Field numbers filled in by modsubLVAddExtraFields and read back by modfunLVGetFiller, so the
    ''' extra subitems follow the same order as the extra headers.
    ''' </summary>
    Friend imSetupEditExtraFields() As Integer
    ''' <summary>
    ''' Passed to ModForm.qfunCreateNewSubFolder. When that returns True, the recent-files list is
    ''' kept under sqModFullFileName instead of under the bare file name.
    ''' </summary>
    Friend smMiscFolder As String

#End Region

#Region "Functions and Subs"

    ''' <summary>
    ''' Returns one row for the current record in samRecord. Subitem 0 is sFirst and subitem 1 is
    ''' field 30, and the per-app columns follow in header order. Some cells get error or red
    ''' backgrounds after the columns are added.
    ''' </summary>
    Friend Function modfunLVGetFiller(ByVal sFirst As String) As ListViewItem
        Dim LvFill As ListViewItem = pfunLVNewWHITEFiller(sFirst)

        With LvFill.SubItems
            Select Case smAPPU
                Case "SLQ", "RTQ"
                    ' For SLQ/RTQ the subitem indexes are fixed: 1 is field 30, 2 is the
                    ' description, 3 is the date, 4 is field 4 or the RTQ value, 5 is field 21, 6
                    ' is the overdue flag and 7 is the last column. The colour lines below rely on
                    ' these indexes.
                    .Add(samRecord(30))
                    ' Longer descriptions are cut to their first 100 characters, so a
                    ' 250-character field 1 shows only characters 0 to 99.
                    If Len(samRecord(1)) > 100 Then
                        .Add(samRecord(1).Substring(0, 100))
                    Else
                        .Add(samRecord(1))
                    End If
                    .Add(ShowAnyDate(samRecord(2)))
                    If smAPPU = "RTQ" Then
                        .Add(smRTQGLStuff(0))
                    Else
                        .Add(samRecord(4))
                    End If

                    .Add(samRecord(21))
                    If modfunSLQIsAnyDateOverdue(smDate) Then
                        .Add("Yes")
                        LvFill.SubItems(6).BackColor = FColors.LblError.BackColor
                        ' A subitem's own BackColor is ignored while the item style is applied to
                        ' all subitems, so the flag must be cleared for the colour to show.
                        LvFill.UseItemStyleForSubItems = False
                    Else
                        .Add(" ")
                    End If
                    Select Case smAPPU
                        Case "RTQ"
                            ' Only a non-zero amount in exactly the "0.00" text form is shown and
                            ' highlighted. Anything that equals "0.00" leaves a blank cell, which
                            ' keeps the column count unchanged.
                            If samRecord(22) <> "0.00" Then
                                .Add(samRecord(22))
                                LvFill.SubItems(7).BackColor = FColors.LblError.BackColor
                                LvFill.UseItemStyleForSubItems = False
                            Else
                                .Add("")
                            End If
                        Case "SLQ"

                            .Add(samRecord(5))
                    End Select
                Case Else
                    Dim sData As String = ""
                    .Add(samRecord(30))
                    ' A blank custom list means the hard-coded layout for this smAPPU. Any other
                    ' value means the user's own column order, parsed further down.
                    If Trim(smSetupEditTheirLVColumns) = "" Then
                        Select Case smAPPU
                            Case "LSQ"
                                .Add(samRecord(1))
                                .Add(samRecord(6))
                                .Add(samRecord(7))
                                .Add(samRecord(9))
                                .Add(samRecord(25))
                                sData = ShowAnyDate(samRecord(24))
                                .Add(sData)
                                sData = ShowAnyDate(samRecord(34))
                                .Add(sData)
                            Case "GLQ"
                                .Add(samRecord(1))
                                .Add(samRecord(2))
                                sData = ShowAnyDate(samRecord(3))
                                .Add(sData)
                                .Add(samRecord(4))
                                .Add(samRecord(9))
                                .Add(samRecord(10))
                                .Add(samRecord(11))
                                sData = ShowAnyDate(samRecord(8))
                                .Add(sData)
                                .Add("")
                            Case Else
                                .Add(samRecord(1))
                                .Add(samRecord(2))
                                .Add(ShowAnyDate(samRecord(3)))
                                .Add(samRecord(4))
                                .Add(samRecord(26))
                                ' The company code in samCompanies(0, 1) picks which field fills
                                ' this column, so the number of columns stays the same for every
                                ' company.
                                If samCompanies(0, 1) = "deq" Then
                                    .Add(samRecord(10))
                                Else
                                    .Add(samRecord(9))
                                End If
                                sData = ShowAnyDate(samRecord(12))
                                .Add(sData)
                        End Select
                        Try
                            ' A zero in the first slot means no extra fields were set up. Any
                            ' failure here, such as an unset array or a field number past the end
                            ' of samRecord, stops the extra columns without raising an error.
                            If imSetupEditExtraFields(0) <> 0 Then
                                For i As Integer = 0 To UBound(imSetupEditExtraFields)
                                    Dim iFieldInt As Integer = imSetupEditExtraFields(i)
                                    sData = samRecord(iFieldInt)
                                    ' Fields whose type in saFType is "D" go through ShowAnyDate.
                                    ' Every other type is shown as stored.
                                    If saFType(iFieldInt) = "D" Then
                                        sData = ShowAnyDate(samRecord(iFieldInt))
                                    End If
                                    .Add(sData)
                                Next
                            End If
                        Catch ex As Exception

                        End Try

                        ' The notes column is added only when notes display is on, and the notes
                        ' store is opened on first use. Feed characters are replaced with spaces
                        ' so the note fits on one line.
                        If bmmodIDDisplayNotesOnSetupEdit Then
                            If Not bmmodIDNotesIsOpen Then
                                modIDsubNotesOpen("C")
                            End If
                            Try
                                sData = modIDfunNotesGetANote(samRecord(30)).Replace(smFeed, " ")
                            Catch ex As Exception
                                sData = ""
                            End Try
                            .Add(sData)
                        End If
                    Else
                        ' Each entry is either "N" for notes or a field number. Fields whose
                        ' length in iaFLen is 0 are skipped, the same rule the header builder
                        ' uses. An entry that CInt cannot convert ends the loop, and the rest of
                        ' the row is left out.
                        Dim saCols() As String = Split(smSetupEditTheirLVColumns, ",", -1, CompareMethod.Text)
                        Dim j As Integer = 0
                        Try
                            For j = 0 To UBound(saCols)
                                If saCols(j) = "N" Then
                                    If bmmodIDDisplayNotesOnSetupEdit Then
                                        If Not bmmodIDNotesIsOpen Then
                                            modIDsubNotesOpen("C")
                                        End If
                                        Try
                                            sData = modIDfunNotesGetANote(samRecord(30)).Replace(smFeed, " ")
                                        Catch ex As Exception
                                            sData = ""
                                        End Try
                                        .Add(sData)
                                    End If
                                Else
                                    Dim iColInt As Integer = CInt(saCols(j))
                                    If iaFLen(iColInt) <> 0 Then
                                        If saFType(iColInt) = "D" Then
                                            sData = ShowAnyDate(samRecord(iColInt))
                                        Else
                                            sData = samRecord(iColInt)
                                        End If
                                        .Add(sData)
                                    End If
                                End If
                            Next
                        Catch ex As Exception

                        End Try
                    End If

            End Select

        End With

        ' FDS rows get colour cues after all columns exist. Cell positions are found from the
        ' column list, offset by 2 for sFirst and field 30.
        Select Case smAPPU
            Case "FDS"
                If bmClientsAreRentalsAndLeases Then
                    ' Field 22 is highlighted when it is not blank and modDateYYYY gives it a
                    ' value no later than smDate's. The search for its column runs only when the
                    ' custom list has at least three entries.
                    If Trim(samRecord(22)) <> "" AndAlso (modDateYYYY(samRecord(22)) <= modDateYYYY(smDate)) Then
                        Dim saCol As String() = Split(smSetupEditTheirLVColumns, ",", -1, CompareMethod.Text)
                        Dim j As Integer = 0
                        If UBound(saCol) > 1 Then
                            For j = 0 To UBound(saCol)
                                If saCol(j) = "22" Then
                                    LvFill.UseItemStyleForSubItems = False
                                    ' When "22" is the fourth list entry (j = 3), its cell is
                                    ' subitem 5, because subitem 0 is sFirst and subitem 1 is
                                    ' field 30.
                                    LvFill.SubItems(j + 2).BackColor = Color.Red
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                Else
                    ' Any value in field 12 other than a three-letter English month abbreviation,
                    ' in any case, marks the row. Listed months get no colour.
                    Select Case UCase(samRecord(12))
                        Case "JAN", "FEB", "MAR", "APR", "MAY", "JUN", "JUL", "AUG", "SEP", "OCT", "NOV", "DEC"

                        Case Else
                            Dim bColorSet As Boolean = False
                            Try
                                Dim saCol As String() = Split(smSetupEditTheirLVColumns, ",", -1, CompareMethod.Text)
                                Dim j As Integer = 0
                                If UBound(saCol) > 1 Then
                                    For j = 0 To UBound(saCol)
                                        If saCol(j) = "12" Then
                                            bColorSet = True
                                            LvFill.UseItemStyleForSubItems = False
                                            LvFill.SubItems(j + 2).BackColor = Color.Red
                                            Exit For
                                        End If
                                    Next
                                    ' If field 12 is not among the listed columns, the mark falls
                                    ' back to subitem 1, the field 30 cell. The catch below does
                                    ' the same when the lookup fails.
                                    If Not bColorSet Then
                                        LvFill.UseItemStyleForSubItems = False
                                        LvFill.SubItems(1).BackColor = Color.Red
                                    End If
                                End If
                            Catch ex As Exception
                                LvFill.UseItemStyleForSubItems = False
                                LvFill.SubItems(1).BackColor = Color.Red

                            End Try

                    End Select
                End If
                ' Field 1 is split on "-", and only the last part is checked. For example,
                ' "1234-FN" has last part "FN", so subitem 2 gets ModColorST1 and subitem 3 gets
                ' ModColorST2. A value with no dash gets neither colour.
                Dim saX() As String = Split(samRecord(1), "-", -1, CompareMethod.Text)
                Try
                    If UBound(saX) > 0 Then
                        If InStr(saX(UBound(saX)), "F") > 0 Then
                            LvFill.UseItemStyleForSubItems = False
                            LvFill.SubItems(2).BackColor = ModColorST1
                        End If
                        If InStr(saX(UBound(saX)), "N") > 0 Then
                            LvFill.UseItemStyleForSubItems = False
                            LvFill.SubItems(3).BackColor = ModColorST2
                        End If
                    End If

                Catch ex As Exception

                End Try
        End Select
        Return LvFill
    End Function

    ''' <summary>
    ''' Adds the column headers that match modfunLVGetFiller's subitems. Numeric, money and date
    ''' types are right-aligned, and each width is the short field name's length times 10 (a
    ''' 6-character name gives 60).
    ''' </summary>
    Friend Sub modsubLVAddExtraFields(ByVal LVTemp As ListView)
        If Trim(smSetupEditTheirLVColumns) = "" Then
            Try
                Dim sData As String = ""
                Select Case smAPPU
                    Case "LSQ"
                        ' LSQ shows every field from 2 to imMaxFields except those already in its
                        ' fixed layout. With imMaxFields = 12 the list becomes
                        ' "2,3,4,5,8,10,11,12".
                        For i As Integer = 2 To imMaxFields
                            Select Case i
                                Case 1, 6, 7, 9, 24, 25, 30, 34
                                    Continue For
                            End Select
                            sData = sData & CStr(i)
                            If i <> imMaxFields Then
                                sData = sData & ","
                            End If
                        Next
                    Case "FXQ"
                        sData = "5,6,7,8,10,11,13,14,15,16,17,18,19,20,21,22,24,25,26,27,28,29,23"
                    Case "DEQ"
                        sData = "6,7,8,9,11,13,14,15,16,17,18,19,20,24,25,26,27,28,29,23"
                    Case "PPQ"
                        sData = "6,7,8,10,11,13,14,15,16,17,18,19,20,24,25,26,27,28,29,23"
                    Case Else
                        sData = "6,7,8,10,11,13,14,15,18,19,20,24,25,26,27,28,29,23"
                End Select
                Dim saCol As String() = Split(sData, ",", -1, CompareMethod.Text)
                'note: may have extra fields, so use imSetupEditExtraFields
                ReDim imSetupEditExtraFields(UBound(saCol))
                For i As Integer = 0 To UBound(saCol)
                    imSetupEditExtraFields(i) = CInt(saCol(i))
                    Dim j As Integer = imSetupEditExtraFields(i)
                    Select Case UCase(saFType(j))
                        Case "M", "N", "D"
                            ModInvokeListViewAddColumn(LVTemp, saShortFName(j), Len(saShortFName(j)) * 10, HorizontalAlignment.Right)

                        Case Else
                            ModInvokeListViewAddColumn(LVTemp, saShortFName(j), Len(saShortFName(j)) * 10, HorizontalAlignment.Left)

                    End Select
                Next
            Catch ex As Exception

            End Try

        Else
            ' The first two headers are copied before the clear and then re-added with the same
            ' text, width and alignment, because the custom list describes only the columns after
            ' them.
            Dim Col1 As ColumnHeader = LVTemp.Columns(0)
            Dim Col2 As ColumnHeader = LVTemp.Columns(1)
            ModInvokeListViewColumnsClear(LVTemp)

            ModInvokeListViewAddColumn(LVTemp, Col1.Text, Col1.Width, Col1.TextAlign)
            ModInvokeListViewAddColumn(LVTemp, Col2.Text, Col2.Width, Col2.TextAlign)
            Dim saCol As String() = Split(smSetupEditTheirLVColumns, ",", -1, CompareMethod.Text)
            Dim i As Integer = 0
            Try
                For i = 0 To UBound(saCol)
                    If saCol(i) = "N" Then
                        If bmmodIDDisplayNotesOnSetupEdit Then
                            ' The Notes header is added only when notes display is on, the same
                            ' condition the row builder checks. This keeps headers and subitems
                            ' the same length.
                            ModInvokeListViewAddColumn(LVTemp, "Notes", 300, HorizontalAlignment.Left)
                        End If
                    Else
                        'note: may have extra fields, so use imSetupEditExtraFields
                        Dim j As Integer = CInt(saCol(i))
                        ' Fields with zero length in iaFLen get no header, the same rule that
                        ' decides whether modfunLVGetFiller adds a cell for them.
                        If iaFLen(j) <> 0 Then
                            Select Case UCase(saFType(j))
                                Case "M", "N", "D"
                                    ModInvokeListViewAddColumn(LVTemp, saShortFName(j), Len(saShortFName(j)) * 10, HorizontalAlignment.Right)

                                Case Else
                                    ModInvokeListViewAddColumn(LVTemp, saShortFName(j), Len(saShortFName(j)) * 10, HorizontalAlignment.Left)

                            End Select
                        End If
                    End If
                Next
            Catch ex As Exception

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Loads the saved recent-files list into slots 1 to 10 of sqModFileNames and creates a new
    ''' MenuItem for each slot. It must run before the update or save routines, which index both
    ''' arrays.
    ''' </summary>
    Friend Sub psubmodLVReadMenuFiles(ByVal sFileListName As String)
        Try
            Dim i As Integer = 0
            Dim TrpArray As New ArrayList()

            Dim sFileName As String = sFileListName
            ' Uses the same path rule as psubmodLVSaveMenuFiles, so a saved list is read back from
            ' the same place.
            If ModForm.qfunCreateNewSubFolder(smMiscFolder) Then
                sFileName = sqModFullFileName & "\" & sFileListName
            End If
            TrpArray = modDataFunReadAnyFile(sFileName, "Last opened files")
            ' Eleven slots are created, but slot 0 is never used. File entry i-1 goes to slot i,
            ' and slots past the end of the file become blank.
            ReDim sqModFileNames(10)
            For i = 1 To UBound(sqModFileNames)
                qFileMenuFiles(i) = New MenuItem
                If i > TrpArray.Count Then
                    sqModFileNames(i) = ""
                Else
                    sqModFileNames(i) = CStr(TrpArray(i - 1))
                End If
            Next
            psubLVUpdateMenuFileItems()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows each non-blank slot as "n. path", numbered by slot, and hides blank slots. This lets a
    ''' list shorter than ten show only its real entries.
    ''' </summary>
    Friend Sub psubLVUpdateMenuFileItems()
        Try
            For i As Integer = 1 To UBound(sqModFileNames)
                If Trim(sqModFileNames(i)) <> "" Then
                    With qFileMenuFiles(i)
                        If UBound(Split(sqModFileNames(i), "\", -1, CompareMethod.Text)) >= 0 Then
                            .Text = i & ". " & sqModFileNames(i)
                        End If
                        .Visible = True
                    End With

                Else

                    With qFileMenuFiles(i)
                        .Text = ""
                        .Visible = False
                    End With

                End If
            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Moves sCurr to the top of the recent list. The match ignores case, and sCurr's own casing is
    ''' what gets stored.
    ''' </summary>
    Friend Sub psubmodLVUpdateMenuFileList(ByVal sCurr As String)
        Try
            Dim i As Integer
            Dim bFound As Boolean = False
            Dim iSlot As Integer = 0
            For i = 1 To UBound(sqModFileNames)
                If UCase(sCurr) = UCase(sqModFileNames(i)) Then
                    bFound = True
                    iSlot = i
                    Exit For
                End If
            Next
            If Not bFound Then
                ' For a new file, every entry moves down one slot and the entry in slot 10 is
                ' dropped.
                For i = UBound(sqModFileNames) To 2 Step -1
                    sqModFileNames(i) = sqModFileNames(i - 1)
                Next
            Else
                ' For an existing entry at slot k, only slots 1 to k-1 move down, overwriting slot
                ' k. For example, A,B,C with C opened becomes C,A,B, with no duplicate and nothing
                ' dropped.
                If iSlot <> 1 Then
                    For i = iSlot To 2 Step -1
                        sqModFileNames(i) = sqModFileNames(i - 1)
                    Next
                End If
            End If
            sqModFileNames(1) = sCurr
            psubLVUpdateMenuFileItems()


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes slots 1 to 10 in order under the "Last opened files" heading. psubmodLVReadMenuFiles
    ''' reads them back with entry i-1 going to slot i, so the order is kept across runs.
    ''' </summary>
    Friend Sub psubmodLVSaveMenuFiles(ByVal sFileListName As String)
        Try
            Dim TrpArray As New ArrayList()
            For i As Integer = 1 To 10
                TrpArray.Add(sqModFileNames(i))
            Next
            Dim sFileName As String = sFileListName
            If ModForm.qfunCreateNewSubFolder(smMiscFolder) Then
                sFileName = sqModFullFileName & "\" & sFileListName
            End If
            modDatasubSaveAnyFile(sFileName, "Last opened files", TrpArray, True)
        Catch ex As Exception

        End Try
    End Sub

#End Region


End Module
