' Turns the rows in alPastedArray into the ListView1 display, running totals, journal entries and
' graph records for one calculation pass, and writes a recap into RTB2. Each row goes through
' pfunIsSamRecordOkayForPPQ and is then read from samRecord. The upper-cased samRecord(1) decides
' whether the row is shown as a blank, an error, a subtotal or a data row. Data rows feed the
' dataarray accumulators and the journal lists alKeepJV1/alkeepJV2, while SD and SC subtotal rows
' collect account labels in alDebit and alCredit. A second loop over almRecords then resolves
' those labels into GL names for the graph records and journal lines. The pieces share state
' through form-level fields such as samRecord, sdesc0, sCalcDate and alPass1Interest, and a second
' pass depends on the alPass1Interest values stored by the first.
Partial Public Class FormVALREREL20New
    Inherits MasterForm

    Private Sub psubFillListViewForPPQ()

        ' iRecordsWereSwitched is cleared here, so the switch warning in the recap reflects only
        ' what is counted during this call. bDoTotalsOnly is re-derived from bAlwaysDoTotalsOnly
        ' on every call.
        iRecordsWereSwitched = 0
        If bAlwaysDoTotalsOnly Then
            bDoTotalsOnly = True
        Else
            bDoTotalsOnly = False
        End If
        ' irecordscountDoTotalCheck counts data rows actually added to the list, and in
        ' totals-only mode it stops the display after the first one. iActualImportedRecords counts
        ' every data row reached, whether shown or not.
        Dim irecordscountDoTotalCheck As Integer = 0
        iActualImportedRecords = 0

        Me.Cursor = Cursors.WaitCursor
        bBlankRowsWerePasted = False
        Dim bImportError As Boolean = False
        Dim irow As Integer = 0
        ' sCodeColumnNames has slots 0 to 4, but only 1 to 4 are used, for at most four code
        ' columns. Each used slot starts as MyCode1 to MyCode4 and keeps that name when its header
        ' cell is blank.
        sCodeColumnNames = New String(4) {}
        For irow = 1 To 4
            sCodeColumnNames(irow) = "MyCode" & irow
        Next
        ' List updates are held from here until modInvokeListViewEndUpdate near the end. The
        ' method has no early Return, so normal completion and cancellation both reach that call.
        modInvokeDelegates.modInvokeListViewBeginUpdate(ListView1)
        modListView.modLVStart()
        Dim sPrepend As String = "Calculating records for "
        qsubPBar(-1, alPastedArray.Count, sPrepend & Format(alPastedArray.Count, "#,##0") & " rows ....")
        ' These lists are rebuilt on each call. alKeepJV1 keeps formatted amounts for checking,
        ' and alkeepJV2 keeps the packed journal entries, which the journal pass after the loop
        ' rewrites in place.
        almJVLineAmounts = New ArrayList
        almJVArray = New ArrayList
        almMethods = New ArrayList
        almCostCenters = New ArrayList
        ' dSaveTotalSD gathers samRecord(24) toward a credit (SC) posting and dSaveTotalSD1 toward
        ' a debit (SD) posting. dSaveTotalSD2 sums the signed amounts posted at SC and SD rows in
        ' upload mode.
        Dim dSaveTotalSD As Double = 0 ' subtotal amounts for @GT@,ST rows
        Dim dSaveTotalSD1 As Double = 0
        Dim dSaveTotalSD2 As Double = 0
        alKeepJV1 = New ArrayList
        alkeepJV2 = New ArrayList
        Dim sGraphRecord As String = ""
        sRTB2 = ""
        Dim ItemX As ListViewItem
        ' Rows 0 to 3 of dataarray are the SC, SD, ST and GT accumulators. Column 0 is a count,
        ' and columns 1 to 4 sum samRecord(4), (24), (25) and (26). Columns 5 and 6 are not
        ' touched here.
        Dim dataarray(3, 6) As Double
        sCellTitle = "Imported rows"
        irecordscount = 0
        iAmImportErrorCount = 0
        ' This is the value put back into sCalcDate at the end. When rows exist it is overwritten
        ' below with the picker date, so after an import sCalcDate ends as the unshifted picker
        ' date rather than its entry value.
        Dim sSaveCalcDate As String = sCalcDate
        Dim saTemp() As String
        If alPastedArray.Count > 0 Then
            ' DP1's date becomes the MDY string used for this pass, and sWasDate keeps a copy of
            ' it.
            sCalcDate = ChangeToMDY(DP1.Value.ToShortDateString())
            sWasDate = sCalcDate
            sSaveCalcDate = sCalcDate
            ' The first pass starts a fresh alPass1Interest. The second pass keeps the first
            ' pass's list and moves sCalcDate forward instead.
            If Not bThisIsSecondPass Then
                alPass1Interest = New ArrayList
            Else
                ' The day part of the MM/dd/yyyy string is replaced by 15 (characters 0 to 2 and
                ' from 5 onward are kept), so "MM/28/yyyy" becomes "MM/15/yyyy". modAddTime then
                ' gets iSecondPeriodMonths - 1 with that date.
                Dim dSecondDate As Date = modAddTime(modGetDate(sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5), True), iSecondPeriodMonths - 1, 1)
                sCalcDate = ChangeDateToMDY(dSecondDate)
                Dim sSecondPeriod As String = modFunGetAlphaMonth(sSaveCalcDate) & "-" & modfunGetAlphaMonthTickYear(sCalcDate) & "(" & iSecondPeriodMonths & "mos)"
            End If
            sSingleWorksheetName = ""
            ' sRTB2 builds the recap text, using inline markers such as cmRed and cmBold and line
            ' breaks from smFeed. It is written to RTB2 once, near the end.
            sRTB2 = "Imported Rows count: " & Format(alPastedArray.Count, "#,##0") & smFeed
            ' The two sheet columns exist only when multiple worksheets may be imported.
            If alExcelFileNamesAndSheets.Count > 0 Then
                If bmOkayToImportMultipleWorksheets Then
                    ListView1.Columns(12).Text = "Sheet Name"
                    ListView1.Columns(13).Text = "Sheet Row"
                End If
                Dim iSheet As Integer = 0
                ' Each entry is a file name and a sheet name separated by cmChar. The file is
                ' printed for the first entry, or for every entry when multiple files are allowed.
                ' An entry with no sheet part is skipped by the empty Catch, and
                ' sSingleWorksheetName ends as the last readable sheet.
                For iSheet = 0 To alExcelFileNamesAndSheets.Count - 1
                    Try
                        Dim saSheet() As String = Split(alExcelFileNamesAndSheets(iSheet), cmChar, -1, CompareMethod.Text)
                        If iSheet = 0 Or bmOkayToImportMultipleFiles Then
                            sRTB2 = sRTB2 & "File:" & smFeed
                            sRTB2 = sRTB2 & saSheet(0) & smFeed
                        End If
                        sRTB2 = sRTB2 & "     Sheet: " & saSheet(1) & smFeed
                        sSingleWorksheetName = saSheet(1)
                    Catch
                    End Try
                Next
            ElseIf bmOkayToImportMultipleWorksheets Then
                ListView1.Columns(12).Text = ""
                ListView1.Columns(13).Text = ""
            End If
            sRTB2 = sRTB2 & smFeed
            Dim iStartRowNO As Integer = 1
            Try
                iStartRowNO = CInt(TboxCopyRow.Text)
                iStartRowNO = 1
            Catch
                iStartRowNO = 1
            End Try
            Dim iBeginRow As Integer = 0
            ' When TboxCopyRow reads "1" and there is more than one row, row 0 is handled here and
            ' the main loop starts at row 1. Row 0 is first tried as a record; if that does not
            ' set bFirstRowPastedOkay, it is read as a header of column titles.
            If Trim(TboxCopyRow.Text) = "1" Then

                If alPastedArray.Count > 1 Then
                    iBeginRow = 1
                    iStartRowNO = 1
                    ' Row 0 goes into alReDoArray and a "0.00" placeholder into alPass1Interest
                    ' together. The second pass indexes alPass1Interest by alReDoArray.Count - 1,
                    ' so the two lists have to grow in step.
                    alReDoArray.Add(alPastedArray(0))
                    alPass1Interest.Add("0.00")
                    Dim sResponse As String = ""
                    ' Any accepted label other than ERROR or SKIP, subtotal labels included, marks
                    ' the first row as pasted data.
                    If pfunIsSamRecordOkayForPPQ(0, alPastedArray(0)) Then
                        sResponse = UCase(samRecord(1))
                        If sResponse <> "ERROR" Then
                            If sResponse = "SKIP" Then
                            Else
                                bFirstRowPastedOkay = True
                            End If
                        End If
                    End If
                End If
                If Not bFirstRowPastedOkay Then '
                    Try

                        ' Header mapping: cell 0 titles list column 1, and cell 1 names the
                        ' begin-date field unless it reads BEGINDATE. Cell 2 names the amount,
                        ' cell 3 names the maturity field under choice "16" or the term column
                        ' otherwise, and cells 4 to 7 name up to four code columns. A missing or
                        ' empty cell keeps the default, and an out-of-range access ends the header
                        ' read through the empty Catch.
                        saTemp = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text)
                        If saTemp(0) <> "" Then

                            sCellTitle = "Header: " & Trim(saTemp(0))

                            ListView1.Columns(1).Text = Trim(saTemp(0))
                        End If
                        ' saFName, saShortFName and saFType share the field positions used for
                        ' samRecord below: 3 is the begin date, 4 the amount, 7 the term, 12 the
                        ' maturity date and 24 the value titled by list column 5. Each field also
                        ' gets a type code of D, M or N.
                        saFName(9) = "GL Debit"
                        saFName(10) = "GL Credit"
                        saFName(24) = ListView1.Columns(5).Text
                        saShortFName(24) = saFName(24)
                        saFType(24) = "M"
                        Dim s6 As String = "Begin Date"

                        saFName(3) = s6
                        saShortFName(3) = saFName(3)
                        If UBound(saTemp) > 0 Then
                            If saTemp(1) <> "" Then
                                If UCase(saTemp(1)) <> "BEGINDATE" Then
                                    s6 = saTemp(1)
                                End If
                            End If
                        End If
                        ListView1.Columns(2).Text = s6
                        saFName(3) = s6
                        saShortFName(3) = s6
                        saFType(3) = "D"
                        Dim s7 As String = "Amount"
                        If UBound(saTemp) > 1 Then
                            If saTemp(2) <> "" Then
                                s7 = saTemp(2)
                            End If
                        End If
                        ListView1.Columns(3).Text = s7
                        saFName(4) = s7
                        saShortFName(4) = s7
                        saFType(4) = "M"
                        saFName(7) = "Term"
                        Dim sTerm As String = "Term"
                        saFName(12) = "Maturity Date"
                        ' Under choice "16", cell 3 renames the maturity field while list column 4
                        ' keeps the title "Term". Under any other choice, cell 3 retitles list
                        ' column 4 while saFName(7) stays "Term".
                        If smUSCchoice = "16" Then
                            If UBound(saTemp) > 2 Then
                                If saTemp(3) <> "" Then

                                    saFName(12) = saTemp(3)
                                End If
                            End If
                        Else
                            If UBound(saTemp) > 2 Then
                                If saTemp(3) <> "" Then
                                    sTerm = saTemp(3)
                                End If
                            End If
                        End If
                        ListView1.Columns(4).Text = sTerm
                        saFType(12) = "D"
                        saFType(7) = "N"
                        saShortFName(12) = saFName(12)
                        saShortFName(7) = saFName(7)
                        ' iCodeColumns counts header cells beyond cell 3, capped at four, and cell
                        ' 3 + n goes to sCodeColumnNames(n) and list column 7 + n. A six-cell
                        ' header (UBound 5) gives iCodeColumns = 2, names in slots 1 and 2, and
                        ' titles on columns 8 and 9. A blank cell still blanks its column title
                        ' but keeps the MyCodeN name.
                        iCodeColumns = 0
                        If UBound(saTemp) > 3 Then
                            iCodeColumns += 1
                            If Trim(saTemp(3 + iCodeColumns)) <> "" Then
                                sCodeColumnNames(iCodeColumns) = saTemp(3 + iCodeColumns)
                            End If
                            ListView1.Columns(7 + iCodeColumns).Text = saTemp(3 + iCodeColumns)
                            If UBound(saTemp) > 4 Then
                                iCodeColumns += 1
                                If Trim(saTemp(3 + iCodeColumns)) <> "" Then
                                    sCodeColumnNames(iCodeColumns) = saTemp(3 + iCodeColumns)
                                End If
                                ListView1.Columns(7 + iCodeColumns).Text = saTemp(3 + iCodeColumns)
                                If UBound(saTemp) > 5 Then
                                    iCodeColumns += 1
                                    If Trim(saTemp(3 + iCodeColumns)) <> "" Then
                                        sCodeColumnNames(iCodeColumns) = saTemp(3 + iCodeColumns)
                                    End If
                                    ListView1.Columns(7 + iCodeColumns).Text = saTemp(3 + iCodeColumns)
                                    If UBound(saTemp) > 6 Then
                                        iCodeColumns += 1
                                        If Trim(saTemp(3 + iCodeColumns)) <> "" Then
                                            sCodeColumnNames(iCodeColumns) = saTemp(3 + iCodeColumns)
                                        End If
                                        ListView1.Columns(7 + iCodeColumns).Text = saTemp(3 + iCodeColumns)
                                    End If
                                End If
                            End If
                        End If
                    Catch
                    End Try
                End If
            End If
            ' These two module flags are on for the whole import and are set back to False at the
            ' end of the method.
            bmodU04CalculateActualDays = True
            bmodU04IncludeThruDate = False

            Dim iRowCount As Integer = 0
            alDebit = New ArrayList
            alCredit = New ArrayList
            ' qfunBumpPbar gives the number of rows between progress updates. The cancel flag is
            ' only checked at those updates, so a cancel takes effect at the next multiple of
            ' xncnt.
            Dim xncnt As Double = qfunBumpPbar(alPastedArray.Count)
            For irow = iBeginRow To alPastedArray.Count - 1
                If (irow + 1) Mod xncnt = 0 Then
                    qsubPBar(irow + 1, 0, " ")
                    If bmCancelPBar Then
                        modListView.modLVKill()
                        Exit For
                    End If
                End If
                ' iStartRowNO is 1 after the parse above, so the row number given to the check is
                ' irow + 1, a one-based position in alPastedArray. After an accepted row, its
                ' fields are read from samRecord.
                If pfunIsSamRecordOkayForPPQ(irow + iStartRowNO, alPastedArray(irow)) Then
                    alReDoArray.Add(alPastedArray(irow))
                    ' Every accepted row, including SKIP, ERROR and subtotal rows, is stored
                    ' packed in almRecords. The graph loop later passes over the non-data ones by
                    ' their samRecord(1).
                    almRecords.Add(modPack)
                    If Not bThisIsSecondPass Then
                        Try
                            ' Pass one stores samRecord(25) - samRecord(24) for each accepted row,
                            ' or "0.00" when either value won't convert. That gives one entry per
                            ' alReDoArray entry.
                            alPass1Interest.Add(CDec(samRecord(25)) - CDec(samRecord(24)))

                        Catch
                            alPass1Interest.Add("0.00")
                        End Try
                    Else
                        Try
                            ' Pass two sets samRecord(24) to samRecord(25) minus the pass-one
                            ' value at the same position, then repacks it over the newest
                            ' almRecords entry. For example, a pass-one value of 40 and a
                            ' samRecord(25) of 100 give "60.00". On a conversion failure the
                            ' record keeps its own samRecord(24).
                            Dim nEnd2 As Decimal = alPass1Interest(alReDoArray.Count - 1)
                            nEnd2 = CDec(samRecord(25)) - nEnd2
                            samRecord(24) = Format(nEnd2, "#,##0.00")
                            almRecords(almRecords.Count - 1) = modPack()
                        Catch
                        End Try
                    End If

                    ' The upper-cased samRecord(1) selects the row kind: SKIP, ERROR, one of the
                    ' four subtotal labels, or anything else as a data row.
                    Dim sResponse As String = UCase(samRecord(1))
                    Select Case sResponse
                        Case "SKIP"
                            ' A SKIP row is listed as a blank line with its descriptions only.
                            ' When a header row is in use, iRowCount counts consecutive SKIP rows
                            ' so that trailing ones can be trimmed after the loop.
                            bBlankRowsWerePasted = True
                            ItemX = modListView.pfunLVNewWHITEFiller(sdesc0)
                            With ItemX
                                .SubItems.Add(sdesc1)
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")

                            End With
                            modListView.modLVAdd(ListView1, ItemX)
                            If iBeginRow = 1 Then
                                iRowCount += 1
                            End If
                        Case "ERROR"
                            ItemX = modListView.pfunLVNewWHITEFiller(sdesc0)
                            ' Turning off UseItemStyleForSubItems lets the first cell take the
                            ' error colour by itself. The error text lands in list column 5, and
                            ' iRowCount is reset because an error ends any run of trailing blanks.
                            ItemX.UseItemStyleForSubItems = False

                            ItemX.SubItems(0).BackColor = FColors.LblError.BackColor
                            With ItemX
                                .SubItems.Add(sdesc1)
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add(samRecord(1) & " see list")
                                .SubItems.Add("")
                                .SubItems.Add("")
                            End With
                            modListView.modLVAdd(ListView1, ItemX)

                            iAmImportErrorCount += 1
                            bImportError = True
                            iRowCount = 0
                        Case "ST", "GT", "SC", "SD"
                            ' iDo maps the label to its dataarray row (SC 0, SD 1, ST 2, GT 3) and
                            ' picks a colour for that label.
                            Dim iDo As Integer = 0
                            Dim ColorDo As Color = Color.White
                            Select Case UCase(samRecord(1))
                                Case "SC"
                                    iDo = 0
                                    ColorDo = ModColorST2
                                Case "SD"
                                    iDo = 1
                                    ColorDo = ModColorST1
                                Case "ST"
                                    iDo = 2
                                    ColorDo = ModColorST4
                                Case "GT"
                                    iDo = 3
                                    ColorDo = ModColorST3

                            End Select

                            ' Each SD row appends its samRecord(2) and samRecord(15), then smdot
                            ' and samRecord(2) again, to alDebit, and each SC row does the same to
                            ' alCredit. Data records name their GL accounts by position in these
                            ' lists, so a samRecord(9) of 0 means the first SD row.
                            Select Case UCase(samRecord(1))
                                Case "SD"
                                    alDebit.Add(samRecord(2) & " " & samRecord(15) & smdot & samRecord(2))
                                Case "SC"
                                    alCredit.Add(samRecord(2) & " " & samRecord(15) & smdot & samRecord(2))
                            End Select
                            Dim s00 As String = UCase(samRecord(1))
                            ' The subtotal shows its accumulator before the reset below. Every
                            ' data row adds to all four accumulators but each label clears only
                            ' its own, so a subtotal covers the data rows since the previous row
                            ' with the same label. Three data rows, an SD, two more data rows and
                            ' then an SC give an SD count of 3 and an SC count of 5, if no earlier
                            ' SC occurred.
                            Dim s0 As String = "Count: " & Format(dataarray(iDo, 0), "#,##0")
                            bBlankRowsWerePasted = True
                            ItemX = modListView.pfunLVNewWHITEFiller(sdesc0)
                            ItemX.BackColor = ColorDo
                            With ItemX
                                .SubItems.Add(Trim(samRecord(1)) & " " & Trim(samRecord(2)) & " " & Trim(samRecord(15)))
                                .SubItems.Add(s0)
                                .SubItems.Add(Format(dataarray(iDo, 1), "#,##0.00"))
                                .SubItems.Add("")
                                .SubItems.Add(Format(dataarray(iDo, 2), "#,##0.00"))
                                .SubItems.Add(Format(dataarray(iDo, 3), "#,##0.00"))
                                .SubItems.Add(Format(dataarray(iDo, 4), "#,##0.00"))
                                ' Sheet name and row are added only when sWorksheetName is set,
                                ' with four blanks first so they line up
                                ' with columns 12 and 13.
                                If sWorksheetName <> "" Then
                                    Try
                                        .SubItems.Add(" ")
                                        .SubItems.Add(" ")
                                        .SubItems.Add(" ")
                                        .SubItems.Add(" ")
                                    Catch
                                    End Try
                                    .SubItems.Add(sWorksheetName)
                                    .SubItems.Add(sWorksheetRow)
                                End If
                            End With
                            modListView.modLVAdd(ListView1, pfunLVBlue(ItemX, 5, "3", False))

                            dataarray(iDo, 0) = 0
                            dataarray(iDo, 1) = 0
                            dataarray(iDo, 2) = 0
                            dataarray(iDo, 3) = 0
                            dataarray(iDo, 4) = 0
                            ' In upload mode an SC row posts the negated credit gather and an SD
                            ' row posts the debit gather. Each then clears its gather and adds the
                            ' posted signed amount to dSaveTotalSD2.
                            If bmUpload Then
                                If s00 = "SC" OrElse s00 = "SD" Then
                                    Dim nAmt As Double = 0
                                    Select Case s00
                                        Case "SC"
                                            nAmt = dSaveTotalSD * -1
                                            dSaveTotalSD = 0
                                            dSaveTotalSD2 = dSaveTotalSD2 + nAmt
                                        Case "SD"
                                            nAmt = dSaveTotalSD1
                                            dSaveTotalSD1 = 0
                                            dSaveTotalSD2 = dSaveTotalSD2 + nAmt
                                        Case "GT"
                                            nAmt = dSaveTotalSD2
                                            dSaveTotalSD2 = 0
                                    End Select
                                    ' A zero amount posts nothing. A negative one turns the entry
                                    ' from D to C and is made positive, so stored amounts are not
                                    ' negative. A dSaveTotalSD of 150 at an SC row gives nAmt =
                                    ' -150, posted as C with 150.00.
                                    If nAmt <> 0 Then

                                        Dim sD As String = "D"
                                        If nAmt < 0 Then
                                            sD = "C"
                                            nAmt = nAmt * -1
                                        End If
                                        Dim s2 As String = Trim(samRecord(2))
                                        Dim s9 As String = samRecord(14)
                                        Dim s10 As String = samRecord(15)
                                        Dim s1 As String = samRecord(1)
                                        alKeepJV1.Add(Format(nAmt, "#0.00"))
                                        alkeepJV2.Add(modfunAllocatePackJVArray(s2, s9, s10, sD, nAmt, s1))
                                    End If

                                End If

                            End If
                            iRowCount = 0
                        Case Else
                            iRowCount = 0
                            ' The row's own sdesc0 is kept before totals-only mode may overwrite
                            ' sdesc0 with the sample banner. That way the journal entries below
                            ' receive the real description.
                            Dim saveSamRecord1 As String = sdesc0
                            Try
                                iActualImportedRecords += 1
                                ' In totals-only mode only the first data row is listed, under the
                                ' banner text. Every data row still adds to irecordscount, the
                                ' accumulators and the journal amounts.
                                If bDoTotalsOnly = False Or irecordscountDoTotalCheck = 0 Then
                                    irecordscountDoTotalCheck += 1
                                    If bDoTotalsOnly Then
                                        sdesc0 = "SubTotals Only:  First record is shown as a sample"
                                    End If
                                    ItemX = modListView.pfunLVNewWHITEFiller(sdesc0)
                                    With ItemX
                                        ' The subitems fill columns 1 to 7 in order: description
                                        ' with alternates, begin date, amount, maturity date, then
                                        ' fields 24 to 26 under list columns 5 to 7.
                                        .SubItems.Add(sdesc1 & modfunVALREREL15AddAlternatesToDescription())
                                        .SubItems.Add(ShowAnyDate(samRecord(3)))
                                        .SubItems.Add(samRecord(4))
                                        .SubItems.Add(ShowAnyDate(samRecord(12)))
                                        .SubItems.Add(samRecord(24))
                                        .SubItems.Add(samRecord(25))
                                        .SubItems.Add(samRecord(26))
                                        If iCodeColumns > 0 Then

                                            ' samRecord(13) holds backslash-separated code values.
                                            ' Up to iCodeColumns of them are listed, stopping
                                            ' early when fewer values are present.
                                            Dim saA() As String = Split(samRecord(13), "\", -1, CompareMethod.Text)
                                            .SubItems.Add(saA(0))
                                            If UBound(saA) > 0 And iCodeColumns > 1 Then
                                                .SubItems.Add(saA(1))
                                                If UBound(saA) > 1 And iCodeColumns > 2 Then
                                                    .SubItems.Add(saA(2))
                                                    If UBound(saA) > 2 And iCodeColumns > 3 Then
                                                        .SubItems.Add(saA(3))
                                                    End If
                                                End If
                                            End If
                                        End If
                                        ' Blank subitems pad the code area out to four columns, so
                                        ' the sheet name and row land in list columns 12 and 13.
                                        If iCodeColumns < 4 Then
                                            Dim iiCol As Integer = 0
                                            For iiCol = iCodeColumns + 1 To 4
                                                .SubItems.Add("")
                                            Next
                                        End If
                                        Try
                                            If sWorksheetName <> "" Then
                                                .SubItems.Add(sWorksheetName)
                                                .SubItems.Add(sWorksheetRow)
                                            Else
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                            End If
                                        Catch
                                        End Try

                                    End With

                                    modListView.modLVAdd(ListView1, pfunLVBlue(ItemX, 5, "3", False))
                                End If
                                ' irecordscount counts data rows for the import limits and the
                                ' recap. It is raised before the totals, so a row whose fields
                                ' fail to convert below is still counted while the rest of its
                                ' totals and journal steps are dropped by the Catch.
                                irecordscount = irecordscount + 1
                                Dim iTotRow As Integer = 0

                                For iTotRow = 0 To 3 ' SC SD ST GT '
                                    dataarray(iTotRow, 0) = dataarray(iTotRow, 0) + 1
                                    ' Fields 4, 24, 25 and 26 are converted implicitly to Double
                                    ' as they are added.
                                    dataarray(iTotRow, 1) = dataarray(iTotRow, 1) + samRecord(4)
                                    dataarray(iTotRow, 2) = dataarray(iTotRow, 2) + samRecord(24)
                                    dataarray(iTotRow, 3) = dataarray(iTotRow, 3) + samRecord(25)
                                    dataarray(iTotRow, 4) = dataarray(iTotRow, 4) + samRecord(26)
                                Next

                                ' Both gathers take samRecord(24): dSaveTotalSD1 serves debit
                                ' postings and dSaveTotalSD serves credit postings.
                                dSaveTotalSD1 = dSaveTotalSD1 + samRecord(24)
                                dSaveTotalSD = dSaveTotalSD + samRecord(24)
                                Dim ssaTotalSD As String() = Split(samRecord(30), " ", -1, CompareMethod.Text)
                                ' sJVChoice "1" posts nothing per record, "2" posts a debit line,
                                ' "3" a credit line and "4" both. Each posting clears the gather
                                ' it used, so every line carries just this record's samRecord(24).
                                ' A gather that the choice leaves unused keeps building until an
                                ' SD or SC row in upload mode.
                                Select Case sJVChoice
                                    Case "1"
                                    Case "2"
                                        If dSaveTotalSD1 <> 0 Then
                                            ' The GL field is packed as "SD" plus the record's
                                            ' debit position, and the journal pass after the loop
                                            ' swaps it for the alDebit label. A samRecord(9) of
                                            ' "2" packs "SD2", which later resolves to alDebit(2).
                                            Dim sGL As String = "SD" & Trim(samRecord(9))
                                            Dim sProjNo As String = saveSamRecord1
                                            Dim sCost As String = samRecord(2)
                                            Dim sD2 As String = "D"
                                            ' Debit lines turn to C for a negative amount, and
                                            ' credit lines do the reverse (C when positive, D when
                                            ' negative). The stored amount is made positive either
                                            ' way.
                                            If dSaveTotalSD1 < 0 Then
                                                dSaveTotalSD1 = dSaveTotalSD1 * -1
                                                sD2 = "C"
                                            End If

                                            alKeepJV1.Add(Format(dSaveTotalSD1, "#0.00")) ' For checking
                                            alkeepJV2.Add(modfunAllocatePackJVArray(sGL, sProjNo, sCost, sD2, dSaveTotalSD1, sD2))
                                            dSaveTotalSD1 = 0
                                        End If
                                    Case "3"
                                        If dSaveTotalSD <> 0 Then
                                            ' The credit GL field is packed as "SC" plus
                                            ' samRecord(10) and is resolved later against
                                            ' alCredit.
                                            Dim sGL1 As String = "SC" & Trim(samRecord(10))
                                            Dim sProjNo As String = saveSamRecord1
                                            Dim sCost As String = samRecord(2)
                                            Dim sD2 As String = "C"
                                            If dSaveTotalSD < 0 Then
                                                dSaveTotalSD = dSaveTotalSD * -1
                                                sD2 = "D"
                                            End If

                                            alKeepJV1.Add(Format(dSaveTotalSD, "#0.00"))  ' For checking
                                            alkeepJV2.Add(modfunAllocatePackJVArray(sGL1, sProjNo, sCost, sD2, dSaveTotalSD, sD2))
                                            dSaveTotalSD = 0
                                        End If
                                    Case "4"
                                        ' Choice "4" runs the debit posting of choice "2" and then
                                        ' the credit posting of choice "3", each clearing its own
                                        ' gather.
                                        If dSaveTotalSD1 <> 0 Then
                                            Dim sGL As String = "SD" & Trim(samRecord(9))
                                            Dim sProjNo As String = saveSamRecord1
                                            Dim sCost As String = samRecord(2)
                                            Dim sD2 As String = "D"
                                            If dSaveTotalSD1 < 0 Then
                                                dSaveTotalSD1 = dSaveTotalSD1 * -1
                                                sD2 = "C"
                                            End If

                                            alKeepJV1.Add(Format(dSaveTotalSD1, "#0.00"))  ' For checking
                                            alkeepJV2.Add(modfunAllocatePackJVArray(sGL, sProjNo, sCost, sD2, dSaveTotalSD1, sD2))
                                            dSaveTotalSD1 = 0
                                        End If
                                        If dSaveTotalSD <> 0 Then
                                            Dim sGL1 As String = "SC" & Trim(samRecord(10))
                                            Dim sProjNo As String = saveSamRecord1
                                            Dim sCost As String = samRecord(2)
                                            Dim sD2 As String = "C"
                                            If dSaveTotalSD < 0 Then
                                                dSaveTotalSD = dSaveTotalSD * -1
                                                sD2 = "D"
                                            End If

                                            alKeepJV1.Add(Format(dSaveTotalSD, "#0.00"))  ' For checking
                                            alkeepJV2.Add(modfunAllocatePackJVArray(sGL1, sProjNo, sCost, sD2, dSaveTotalSD, sD2))
                                            dSaveTotalSD = 0
                                        End If

                                End Select


                            Catch ex As Exception
                                ' A conversion or index failure in a data row is swallowed here. A
                                ' row that was already added to the list stays listed.
                                ex.ToString()
                            End Try

                    End Select

                End If
                ' More than 99 error rows ends the import right after the 100th is counted. The
                ' recap block below runs only when the count is 99 or fewer, so it is then
                ' skipped.
                If iAmImportErrorCount > 99 Then
                    qsubImportErrorCountExceeded(99)
                    sRTB2 = sRTB2 & cmRed & cmBold & "ERROR COUNT EXCEEDED" & smFeed
                    sRTB2 = sRTB2 & "Please fix problem and import again." & smFeed
                    Exit For
                End If

                ' Demo mode stops at ibShortCount data rows, and otherwise imMaxImport applies.
                ' The limit message and bImportError are set only when alPastedArray holds more
                ' rows than the limit, so an input that exactly meets it stops quietly. With
                ' ibShortCount at 10 and 25 pasted rows, the loop stops after the tenth data row
                ' with the demo message.
                If bShortFile AndAlso irecordscount >= ibShortCount Then
                    If alPastedArray.Count > ibShortCount Then
                        sRTB2 = sRTB2 & cmRed & "Demo maximum count of " & ibShortCount & " records has been reached." & smFeed
                        bImportError = True
                    End If
                    Exit For
                ElseIf irecordscount >= imMaxImport Then
                    If alPastedArray.Count > imMaxImport Then
                        sRTB2 = sRTB2 & cmRed & "License maximum number of " & Format(imMaxImport, "#,##0") & " records has been reached." & smFeed
                        sRTB2 = sRTB2 & smFeed
                        bImportError = True
                    End If
                    Exit For
                End If
            Next
            modListView.modLVDone(ListView1)
            If bmCancelPBar = False Then

                ' The recap is written only when the run was not canceled and the error count
                ' stayed within 99.
                If iAmImportErrorCount <= 99 Then

                    If iAmImportErrorCount > 0 Then
                        sRTB2 = sRTB2 & smFeed
                        sRTB2 = sRTB2 & cmRed & "Error rows count: " & iAmImportErrorCount & smFeed

                        ' The error count is reported in this block and then set to zero.
                        iAmImportErrorCount = 0
                        sRTB2 = sRTB2 & smFeed
                    End If


                    sRTB2 = sRTB2 & "Recap:" & smFeed
                    ' After a header-row import, trailing SKIP rows counted in iRowCount are
                    ' removed from the end of the list, provided the list holds more items than
                    ' that count. A run ending data, SKIP, SKIP leaves iRowCount at 2 and drops
                    ' the last two items.
                    If iBeginRow = 1 Then
                        If iRowCount > 0 Then
                            If ListView1.Items.Count > iRowCount Then
                                While iRowCount > 0
                                    ListView1.Items(ListView1.Items.Count - 1).Remove()
                                    iRowCount = iRowCount - 1
                                End While
                            End If
                            'DELETE LAST ROW FROM LISTVIEW

                        End If
                    End If
                    ' Only accumulator row 1 (SD) feeds the totals line, and only when its
                    ' samRecord(25) sum is positive. SD rows clear that row, so the totals cover
                    ' the data rows after the last SD row.
                    For iRowCount = 1 To 1 ' sc sd st gt
                        Dim s22 As String = "Totals"
                        If dataarray(iRowCount, 3) > 0 Then
                            ItemX = modListView.pfunLVNewWHITEFiller("")
                            Dim s0 As String = "OK Records: " & Format(dataarray(iRowCount, 0), "#,##0")
                            With ItemX
                                .SubItems.Add(s22 & " " & ListView1.Columns(5).Text)
                                .SubItems.Add(s0)
                                .SubItems.Add(Format(dataarray(iRowCount, 1), "#,##0.00"))
                                .SubItems.Add("")

                                .SubItems.Add(Format(dataarray(iRowCount, 2), "#,##0.00"))
                                .SubItems.Add(Format(dataarray(iRowCount, 3), "#,##0.00"))
                                .SubItems.Add(Format(dataarray(iRowCount, 4), "#,##0.00"))
                            End With

                            modInvokeDelegates.modInvokeListViewAddItem(ListView1, pfunLVBlue(ItemX, 5, "3", False))
                        End If
                    Next
                    If irecordscount > 0 Then
                        ' Each alSTarray entry must split on cmChar into at least seven fields,
                        ' and each becomes one list row. Entries are listed only when there are
                        ' two or more, and the list is emptied afterwards.
                        If alSTarray.Count > 1 Then
                            Dim i As Integer = 0
                            For i = 0 To alSTarray.Count - 1
                                Dim saNTsa() As String = Split(alSTarray(i), cmChar, -1, CompareMethod.Text)
                                ItemX = modListView.pfunLVNewWHITEFiller("")
                                With ItemX
                                    .SubItems.Add(saNTsa(0))
                                    .SubItems.Add(saNTsa(1))
                                    .SubItems.Add(saNTsa(2))
                                    .SubItems.Add(saNTsa(3))
                                    .SubItems.Add(saNTsa(4))
                                    .SubItems.Add(saNTsa(5))
                                    .SubItems.Add(saNTsa(6))
                                End With
                                modInvokeDelegates.modInvokeListViewAddItem(ListView1, pfunLVBlue(ItemX, 5, "3", False))
                            Next
                        End If
                        alSTarray = New ArrayList

                        sRTB2 = sRTB2 & "Total OK Records Count: " & Format(irecordscount, "#,##0") & smFeed
                        If iRecordsWereSwitched > 0 Then
                            sRTB2 = sRTB2 & smFeed
                            sRTB2 = sRTB2 & cmRed & cmBold & "WARNING: " & iRecordsWereSwitched & modfunPlural(iRecordsWereSwitched, " record ", " records ") _
                                & "had amortization method switched to straight line 30 day months due to the value in column D being a Term rather than Calculate To Date." _
                                & smFeed
                            sRTB2 = sRTB2 & smFeed

                        End If
                        sRTB2 = sRTB2 & smFeed
                        sRTB2 = sRTB2 & "Double click any row record to view its entire schedule." & smFeed
                        ' bImportError is set by error rows and by the demo or license limit. It
                        ' adds a note and an "Error(s)" row padded with one blank per remaining
                        ' column, with only its first cell coloured.
                        If bImportError And iAmImportErrorCount = 0 Then
                            sRTB2 = sRTB2 & cmRed & "Please note above error(s)." & smFeed
                        End If
                        If bImportError Then
                            ItemX = modListView.pfunLVNewWHITEFiller("")
                            ItemX.SubItems.Add("Error(s)")
                            For iRowCount = 2 To ListView1.Columns.Count - 1
                                ItemX.SubItems.Add(" ")
                            Next
                            ItemX.UseItemStyleForSubItems = False
                            ItemX.SubItems(0).BackColor = FColors.LblError.BackColor
                            modInvokeDelegates.modInvokeListViewAddItem(ListView1, ItemX)
                        End If
                    Else
                        sRTB2 = sRTB2 & cmRed & "No records detected." & smFeed

                    End If
                    If iAmImportErrorCount > 0 Then
                        sRTB2 = sRTB2 & cmRed & "Error rows count: " & iAmImportErrorCount & smFeed

                    End If
                    ' The F2 and F3 menu items are enabled once at least one data row was read;
                    ' nothing here disables them.
                    If irecordscount > 0 Then
                        mMenuF2.Enabled = True
                        mMenuF3.Enabled = True
                    End If
                End If
            Else
                sRTB2 = sRTB2 & "Process was canceled." & smFeed
            End If
        Else
            sRTB2 = sRTB2 & "No records were imported." & smFeed
        End If

        ' alGraph is rebuilt on every call, and below it is filled only when the run was not
        ' canceled and almRecords has entries.
        alGraph = New ArrayList

        If bmCancelPBar = False Then
            If almRecords.Count > 0 Then
                qsubPBar(0, almRecords.Count, "Creating Graph values ....")

                ' The header record is "C", cmChar, the backslash-joined dimension names, then
                ' "Desc", "Count" and four measure names, each separated by cmChar. The dimension
                ' order matches the data records built below: maturity, begin date, description,
                ' GL debit, GL credit, row, the three month fields, term, then code columns.
                sGraphRecord = "C" & cmChar
                If smUSCchoice = "16" Then
                    sGraphRecord = sGraphRecord & saFName(12) & " (mmyy)"
                Else
                    sGraphRecord = sGraphRecord & "Maturity (mmyy)"
                End If
                ' Fields 27 to 29 are named here so the header titles line up with samRecord(27)
                ' to (29) in the data records.
                saFName(27) = "Months Taken"
                saShortFName(27) = saFName(27)
                saFType(27) = "N"
                saFName(28) = "Months Remaining"
                saShortFName(28) = saFName(28)
                saFType(28) = "N"
                saFName(29) = "Months Past"
                saShortFName(29) = saFName(29)
                saFType(29) = "N"
                sGraphRecord = sGraphRecord & "\" & saFName(3) & " (mmyy)"
                sGraphRecord = sGraphRecord & "\" & "Description"
                sGraphRecord = sGraphRecord & "\" & "GL Debit" & "\" & "GL Credit" & "\" & "Row"
                sGraphRecord = sGraphRecord & "\" & saFName(27)
                sGraphRecord = sGraphRecord & "\" & saFName(28)
                sGraphRecord = sGraphRecord & "\" & saFName(29)
                sGraphRecord = sGraphRecord & "\" & saFName(7)

                Try
                    If iCodeColumns > 0 Then
                        Dim i As Integer = 0
                        For i = 1 To iCodeColumns

                            sGraphRecord = sGraphRecord & "\" & sCodeColumnNames(i)
                        Next
                    End If
                Catch
                End Try

                ' The measure names are the amount field and the titles of list columns 5 to 7,
                ' matching samRecord(4), (24), (25) and (26) in the data records.
                sGraphRecord = sGraphRecord & cmChar & "Desc" & cmChar & "Count" & cmChar
                sGraphRecord = sGraphRecord & saFName(4)
                sGraphRecord = sGraphRecord & cmChar & ListView1.Columns(5).Text
                sGraphRecord = sGraphRecord & cmChar & ListView1.Columns(6).Text
                sGraphRecord = sGraphRecord & cmChar & ListView1.Columns(7).Text
                alGraph.Add(sGraphRecord)

                qsubPBar(-1, almRecords.Count, "Creating general ledger postings by account number")
                For irow = 0 To almRecords.Count - 1
                    If (irow + 1) Mod qfunBumpPbar(almRecords.Count) = 0 Then
                        qsubPBar(irow + 1, 0, " ")
                        If bmCancelPBar Then
                            modListView.modLVKill()
                            Exit For
                        End If
                    End If
                    ' Each stored record is unpacked into samRecord. Subtotal, SKIP and ERROR rows
                    ' are passed over and give no graph record.
                    modUnpack(almRecords(irow))
                    Select Case UCase(samRecord(1))
                        Case "ST", "SD", "SC", "GT", "SKIP", "ERROR"

                        Case Else
                            Try
                                ' samRecord(9) and (10) hold positions in alDebit and alCredit.
                                ' Each is replaced by the label at that position, or by "GL
                                ' Debit"/"GL Credit" when the position is past the end or the list
                                ' is empty, and the record is repacked with the labels. A
                                ' non-numeric value throws before the repack, so the stored record
                                ' is left as it was and gets no graph record.
                                Dim iK As Integer = CInt(samRecord(9))
                                samRecord(9) = "GL Debit"
                                If alDebit.Count > 0 Then
                                    If iK < alDebit.Count Then

                                        samRecord(9) = alDebit(iK)
                                    End If
                                End If
                                iK = CInt(samRecord(10))
                                samRecord(10) = "GL Credit"
                                If alCredit.Count > 0 Then
                                    If iK < alCredit.Count Then
                                        samRecord(10) = alCredit(iK)
                                    End If
                                End If
                                almRecords(irow) = modPack()

                                ' Data records start with "1" and cmChar. Backslashes in the
                                ' description and GL labels are replaced with smsquare so they
                                ' cannot split the backslash-joined dimensions.
                                sGraphRecord = "1" & cmChar
                                sGraphRecord = sGraphRecord & samRecord(12)
                                sGraphRecord = sGraphRecord & "\" & samRecord(3)
                                sGraphRecord = sGraphRecord & "\" & samRecord(2).Replace("\", smsquare)
                                sGraphRecord = sGraphRecord & "\" & samRecord(9).Replace("\", smsquare)
                                sGraphRecord = sGraphRecord & "\" & samRecord(10).Replace("\", smsquare)
                                sGraphRecord = sGraphRecord & "\" & samRecord(16)

                                sGraphRecord = sGraphRecord & "\" & samRecord(27)
                                sGraphRecord = sGraphRecord & "\" & samRecord(28)
                                sGraphRecord = sGraphRecord & "\" & samRecord(29)

                                If smUSCchoice = "16" Then
                                    sGraphRecord = sGraphRecord & "\" & samRecord(7)
                                Else
                                    sGraphRecord = sGraphRecord & "\" & samRecord(7)
                                End If
                                ' Code values follow in order, with an empty one written as
                                ' "<blank value>". Values beyond those present are left out, so a
                                ' short record carries fewer dimensions than the header names.
                                If iCodeColumns > 0 Then
                                    Dim saCodeValues() As String = Split(samRecord(13), "\", -1, CompareMethod.Text)
                                    Try
                                        Dim iii As Integer = 0
                                        For iii = 0 To iCodeColumns - 1
                                            If iii <= UBound(saCodeValues) Then
                                                If saCodeValues(iii) = "" Then
                                                    saCodeValues(iii) = "<blank value>"

                                                End If
                                                sGraphRecord = sGraphRecord & "\" & saCodeValues(iii)
                                            End If
                                        Next
                                    Catch
                                    End Try
                                End If
                                ' The measures follow "More Desc" and a count of 1 for each
                                ' record.
                                sGraphRecord = sGraphRecord & cmChar & "More Desc" & cmChar & "1" & cmChar
                                sGraphRecord = sGraphRecord & samRecord(4)
                                sGraphRecord = sGraphRecord & cmChar & samRecord(24)
                                sGraphRecord = sGraphRecord & cmChar & samRecord(25)
                                sGraphRecord = sGraphRecord & cmChar & samRecord(26)
                                alGraph.Add(sGraphRecord)
                            Catch
                            End Try


                    End Select
                Next

                qsubPBar(-1, alkeepJV2.Count, "Creating Journal Subtotals")

                ' The journal pass runs unless sJVChoice is "1", and only when there are entries.
                ' Only entries whose GL number is longer than two characters, such as "SD3", are
                ' reworked and repacked in place.
                If sJVChoice <> "1" AndAlso alkeepJV2.Count > 0 Then
                    Try
                        Dim nTtemp As Double = 0
                        For irow = 0 To alkeepJV2.Count - 1
                            nTtemp = nTtemp + 1
                            ' nTtemp starts at 1 on the first entry, and progress and the cancel
                            ' check happen on its multiples of the bump interval.
                            If (nTtemp) Mod qfunBumpPbar(alkeepJV2.Count) = 0 Then
                                qsubPBar(irow, 0, "")
                                If bmCancelPBar Then
                                    modListView.modLVKill()
                                    Exit For
                                End If
                            End If
                            modsubAllocateUnpackJVArray(alkeepJV2(irow))
                            If Len(smJVGLNumber) > 2 Then
                                Dim iSearchSTNo As Integer = 0
                                Try
                                    If smJVGLNumber.Substring(0, 2) = "SD" Then
                                        ' The digits after SD or SC index alDebit or alCredit. A
                                        ' position past the end leaves the GL number as it was,
                                        ' and a non-numeric suffix is caught the same way.
                                        iSearchSTNo = CInt(smJVGLNumber.Substring(2))
                                        If alDebit.Count > 0 Then
                                            If iSearchSTNo < alDebit.Count Then
                                                smJVGLNumber = alDebit(iSearchSTNo)
                                            End If
                                        End If
                                    ElseIf smJVGLNumber.Substring(0, 2) = "SC" Then
                                        iSearchSTNo = CInt(smJVGLNumber.Substring(2))
                                        If alCredit.Count > 0 Then
                                            If iSearchSTNo < alCredit.Count Then
                                                smJVGLNumber = alCredit(iSearchSTNo)
                                            End If
                                        End If

                                    End If
                                Catch
                                End Try
                                ' A GL string containing smdot is cut to the piece after its first
                                ' smdot. For a resolved label that is the subtotal row's
                                ' samRecord(2), provided no earlier part of the label contains
                                ' smdot.
                                Dim saTempJV() As String = Split(smJVGLNumber, smdot, -1, CompareMethod.Text)
                                If UBound(saTempJV) > 0 Then
                                    smJVGLNumber = saTempJV(1)
                                End If

                                alkeepJV2(irow) = modfunAllocateReturnNormalPackedStuff()
                            End If
                        Next
                    Catch
                    End Try
                End If


                ' A closing "T" record is added only when at least two data records follow the
                ' header, and otherwise alGraph is emptied, so a single data record gives no
                ' graph. & binds looser than -, so the count field is alGraph.Count - 1: a header
                ' plus five data records gives 5.
                If alGraph.Count > 2 Then
                    sGraphRecord = "T" & cmChar & "Totals" & cmChar & cmChar
                    sGraphRecord = sGraphRecord & alGraph.Count - 1 & cmChar
                    alGraph.Add(sGraphRecord)
                Else
                    alGraph = New ArrayList
                End If

                ' alDebit and alCredit are dropped once both the graph loop and the journal pass
                ' have used them.
                alDebit = New ArrayList
                alCredit = New ArrayList
            End If
        End If
        ' On cancel, the recap is replaced with "canceled" and the list is cleared down to one
        ' Canceled row. The graph and record lists are emptied too.
        If bmCancelPBar Then

            sRTB2 = "canceled" & smFeed

            modInvokeDelegates.modInvokeListViewItemsClear(ListView1)

            Dim uProgress As ListViewItem = modListView.pfunLVNewWHITEFiller("Canceled")
            modInvokeDelegates.modInvokeListViewAddItem(ListView1, uProgress)
            alGraph = New ArrayList
            almRecords = New ArrayList
        End If
        ' The recap goes to RTB2 and sCalcDate gets back the saved date (the unshifted picker date
        ' after an import, or its entry value when there were no rows). The module flags are then
        ' cleared and list updates resume.
        ModInvokeDelegates.ModInvokeCreateRichTextBox(RTB2, True, sRTB2)
        sCalcDate = sSaveCalcDate
        bmodU04CalculateActualDays = False
        bmodU04IncludeThruDate = False
        modInvokeDelegates.modInvokeListViewEndUpdate(ListView1)
        ListView1.Refresh()
    End Sub

End Class
