' Builds the PPQ import view. Each pasted row in alPastedArray is checked and decoded into
' moddata.samRecord, packed into almRecords, and shown in ListView1 as one of these: a data row, a
' SKIP row, an ERROR row, or an SC, SD, ST or GT subtotal row. Running totals and journal entries
' (alKeepJV1 and alkeepJV2) are gathered along the way. A second stage unpacks almRecords again,
' puts text from alDebit and alCredit in place of GL debit and credit positions, writes one graph
' line per data record into ModListView.alGraph and resolves journal GL references.
' moddata.samRecord is the shared buffer that the record check and modUnpack fill and modPack
' stores. On a second pass (bThisIsSecondPass) the interest values that the first pass saved in
' alPass1Interest are subtracted, so a first pass must come before it, and the summary built in
' sRTB2 is written to RTB2 at the end.
Partial Public Class FormVALREREL15
    Inherits MasterForm

    Private Sub psubFillListViewForPPQ()
        ' The switched-method count starts at zero on every run, and the recap mentions it only
        ' when it is non-zero.
        iRecordsWereSwitched = 0

        ' When bAlwaysDoTotalsOnly is set, only the first data row is drawn and the rest feed only
        ' the totals; otherwise every data row gets its own list line.
        If bAlwaysDoTotalsOnly Then
            bDoTotalsOnly = True
        Else
            bDoTotalsOnly = False
        End If
        ' Counts the data rows drawn so far. In totals-only mode the first data row is still drawn
        ' as a sample because this count is zero when that row arrives.
        Dim iFirstRecordHasBeenDone As Integer = 0
        iActualImportedRecords = 0
        Me.Cursor = Cursors.WaitCursor

        ' Set both by SKIP rows and by every subtotal row below.
        bBlankRowsWerePasted = False
        ' Marks any error row, or a run that hit the demo or license row limit; when set, the
        ' recap adds an "Error(s)" line to the view.
        Dim bYikesAnError As Boolean = False

        Dim IRow, IRow2, IRows As Integer
        Dim newLVItem As ListViewItem
        ' Index 0 is unused. Slots 1 to 4 hold the default names MyCode1 to MyCode4, which a
        ' header row may replace, and they name the code columns in the graph heading.
        sCodeColumnNames = New String(4) {}

        For IRow = 1 To 4
            sCodeColumnNames(IRow) = "MyCode" & IRow
        Next


        ' This BeginUpdate is matched by the EndUpdate at the very end of the method. No Return
        ' sits between them, so both run on every path that does not throw.
        modInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)

        ModListView.modLVStart()
        qsubPBar(-1, alPastedArray.Count, "Calculating records for " & Format(alPastedArray.Count, "#,##0") & " rows ....")
        almJVLineAmounts = New ArrayList
        almJVArray = New ArrayList
        almMethods = New ArrayList
        almCostCenters = New ArrayList

        ' Running sums of field 24 over data rows: dSCInt feeds debit postings and dSTInt feeds
        ' credit postings. Both are shared by the per-row postings of sJVChoice and the subtotal
        ' postings under bmUpload, and whichever posts first sets the sum back to zero.
        Dim dSTInt As Double = 0
        Dim dSCInt As Double = 0
        Dim dGTint As Double = 0

        ' Each journal posting adds its amount, formatted to two decimals, to alKeepJV1 and its
        ' packed entry to alkeepJV2, so the two lists stay paired by position.
        alKeepJV1 = New ArrayList
        alkeepJV2 = New ArrayList

        Dim sSingleFileName As String = ""
        sRTB2 = ""
        Dim sFName As String
        Dim LvItem As System.Windows.Forms.ListViewItem
        ' Rows 0 to 3 are the running totals for SC, SD, ST and GT. Columns 0 to 4 hold the count
        ' and the sums of fields 4, 24, 25 and 26; columns 5 and 6 are not used here.
        Dim pdTotals(3, 6) As Double
        Dim alFNames As New ArrayList
        sCellTitle = "Imported rows"
        irecordscount = 0
        iAmImportErrorCount = 0


        ' Holds the calculation date that is put back into sCalcDate and moddata.amCF at the end,
        ' so a second-pass shift of the date does not outlive this call.
        Dim sSaveCF As String = sCalcDate
        Dim iStartPtr As Integer

        ' With nothing pasted, the list is left untouched and the summary only says that no
        ' records were imported.
        If alPastedArray.Count > 0 Then
            '-----------------------------------------------------------------------------------
            '                           START OF TOP OF LIST VIEW
            '------------------------------------------------------------------------------------
            sCalcDate = moddata.ChangeToMDY(DP1.Value.ToShortDateString)
            ' sCalcDate now holds the date picker value in month-day-year form, and sSaveCF is
            ' reset to it, so this is the value restored at the end.
            sWasDate = sCalcDate
            sSaveCF = sCalcDate
            ' Column 5 is titled with the month of that date; a second-pass period longer than one
            ' month replaces this title below.
            ListView1.Columns(5).Text = moddata.modfunGetAlphaMonthTickYear(sCalcDate)

            If bThisIsSecondPass = False Then

                ' A first pass starts a fresh list of per-row interest values, while a second pass
                ' reads the list the first pass left behind.
                alPass1Interest = New ArrayList 'reset for new pass

            Else

                '           For Second pass, we need to advance the date
                Dim dDayForTheMonthForThisItem As Date
                ' Builds day 15 of the picker's month. For 03/07/2021, Substring(0, 3) gives "03/"
                ' and Substring(5) gives "/2021", so the date built is 03/15/2021.
                dDayForTheMonthForThisItem = moddata.modGetDate(sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5), True)
                ' The result, computed with iSecondPeriodMonths - 1, becomes sCalcDate and both
                ' moddata.amCF entries for the rest of the run. All three are put back from
                ' sSaveCF at the end.
                dDayForTheMonthForThisItem = moddata.modAddTime(dDayForTheMonthForThisItem, iSecondPeriodMonths - 1, 1)
                sCalcDate = moddata.ChangeDateToMDY(dDayForTheMonthForThisItem)

                moddata.amCF(1) = sCalcDate
                moddata.amCF(2) = sCalcDate
                Dim sNewTitle As String

                ' The title joins the starting month, a dash, the new month and the period length,
                ' such as "(3mos)". It is shown only when the period covers more than one month.
                sNewTitle = moddata.modFunGetAlphaMonth(sSaveCF) & "-" & moddata.modfunGetAlphaMonthTickYear(sCalcDate)
                sNewTitle = sNewTitle & "(" & iSecondPeriodMonths & "mos)"
                If iSecondPeriodMonths > 1 Then
                    ListView1.Columns(5).Text = sNewTitle
                End If

            End If
            sSingleWorksheetName = ""
            sRTB2 = "Imported Rows count: " & Format(alPastedArray.Count, "#,##0") & moddata.smFeed

            ' Each entry is a file name and a sheet name joined by cmChar. The file line is
            ' written only for the first entry unless importing multiple files is allowed.
            ' sSingleWorksheetName ends as the last sheet listed.
            ' The two sheet columns exist only when multiple worksheets may be imported.
            If moddata.alExcelFileNamesAndSheets.Count > 0 Then
                If moddata.bmOkayToImportMultipleWorksheets Then
                    ListView1.Columns(12).Text = "Sheet Name" 'v2022.5
                    ListView1.Columns(13).Text = "Sheet Row"
                End If

                Dim c As Integer = 0
                For c = 0 To moddata.alExcelFileNamesAndSheets.Count - 1
                    ' An entry with no cmChar has no sparts(1), so the empty Catch skips it; the
                    ' file line for that entry may already have been written.
                    Try
                        Dim sparts() As String = Split(CStr(moddata.alExcelFileNamesAndSheets(c)), moddata.cmChar, -1, CompareMethod.Text)
                        If c = 0 Or moddata.bmOkayToImportMultipleFiles Then
                            sRTB2 &= "File:" & moddata.smFeed
                            sRTB2 &= sparts(0) & moddata.smFeed
                        End If
                        sRTB2 &= "     Sheet: " & sparts(1) & moddata.smFeed
                        sSingleWorksheetName = sparts(1)
                    Catch ex As Exception
                    End Try
                Next
            ElseIf moddata.bmOkayToImportMultipleWorksheets Then
                ' With no file and sheet entries, the two sheet column headings are blanked.
                ListView1.Columns(12).Text = "" 'v2022.5
                ListView1.Columns(13).Text = ""
            End If
            sRTB2 &= moddata.smFeed
            ' iRow0 ends as 1 whatever TboxCopyRow holds, so the row number passed to the record
            ' check below is the list index plus one.
            Dim iRow0 As Integer = 1
            Try
                iRow0 = CInt(Me.TboxCopyRow.Text)
                iRow0 = 1
            Catch
                iRow0 = 1
            End Try

            iStartPtr = 0
            ' The first pasted row is looked at as a possible header only when the copy-row box
            ' reads "1"; any other value treats every row as data from index 0.
            If Trim(Me.TboxCopyRow.Text) = "1" Then
                'does copied data begin with a date, or are there 3 columns of headers
                If alPastedArray.Count > 1 Then 'check for copy a header as like "TR ST GT SC SD" versus first row as a regular row with SC, SC, GT, etc
                    ' With two or more rows, the main loop never handles the first row. It is
                    ' still added to alReDoArray with a "0.00" interest so both lists stay paired
                    ' by position, which lets the second pass find a row's first-pass interest at
                    ' alReDoArray.Count - 1.
                    iStartPtr = 1
                    iRow0 = 1
                    alReDoArray.Add(alPastedArray(0))
                    alPass1Interest.Add("0.00")
                    ' If the first row decodes as an ordinary record rather than ERROR or SKIP,
                    ' bFirstRowPastedOkay is set and the header labels below are not applied.
                    If pfunIsSamRecordOkayForPPQ(0, CStr(alPastedArray(0))) Then
                        Select Case UCase(moddata.samRecord(1))
                            Case "ERROR", "SKIP"
                            Case Else
                                bFirstRowPastedOkay = True
                        End Select
                    End If
                End If
                ' With a single pasted row, iStartPtr stays 0, so that row is read for header
                ' labels here and is also processed as data by the main loop.
                If bFirstRowPastedOkay = False Then
                    Try
                        ' Header layout: field 0 titles list column 1, field 1 names the begin
                        ' date, field 2 the amount, field 3 the term (or the maturity date when
                        ' smUSCchoice is "16"), and fields 4 to 7 up to four code columns. Blank
                        ' fields keep the defaults, and any exception stops labelling at the point
                        ' reached.
                        Dim aHeaders() As String = Split(CStr(alPastedArray(0)), moddata.cmChar, -1, CompareMethod.Text)
                        If aHeaders(0) <> "" Then
                            sCellTitle = "Header: " & Trim(aHeaders(0))
                            ListView1.Columns(1).Text = Trim(aHeaders(0))
                        End If
                        moddata.saFName(9) = "GL Debit"
                        moddata.saFName(10) = "GL Credit"
                        moddata.saFName(24) = Me.ListView1.Columns(5).Text

                        saShortFName(24) = moddata.saFName(24)
                        moddata.saFType(24) = "M"

                        Dim stempAF As String = "Begin Date"
                        moddata.saFName(3) = stempAF 'accrued amount
                        saShortFName(3) = moddata.saFName(3)
                        If UBound(aHeaders) > 0 Then
                            ' A field 1 reading "BEGINDATE", in any letter case, keeps the label
                            ' "Begin Date".
                            If aHeaders(1) <> "" And UCase(aHeaders(1)) <> "BEGINDATE" Then
                                stempAF = aHeaders(1)
                            End If
                        End If
                        Me.ListView1.Columns(2).Text = stempAF
                        moddata.saFName(3) = stempAF 'accrued amount
                        saShortFName(3) = stempAF
                        moddata.saFType(3) = "D"

                        stempAF = "Amount"
                        If UBound(aHeaders) > 1 Then
                            If aHeaders(2) <> "" Then
                                stempAF = aHeaders(2)
                            End If
                        End If
                        Me.ListView1.Columns(3).Text = stempAF
                        moddata.saFName(4) = stempAF 'accrued amount
                        saShortFName(4) = stempAF
                        moddata.saFType(4) = "M"

                        moddata.saFName(7) = "Term"
                        stempAF = "Term"
                        moddata.saFName(12) = "Maturity Date"
                        ' For choice "16", field 3 renames the maturity date and column 4 keeps
                        ' "Term". For other choices, field 3 titles column 4, while saFName(7)
                        ' stays "Term".
                        If smUSCchoice = "16" Then
                            If UBound(aHeaders) > 2 Then
                                If aHeaders(3) <> "" Then
                                    moddata.saFName(12) = aHeaders(3)
                                End If
                            End If
                        Else
                            If UBound(aHeaders) > 2 Then
                                If aHeaders(3) <> "" Then
                                    stempAF = aHeaders(3)
                                End If
                            End If
                        End If
                        Me.ListView1.Columns(4).Text = stempAF
                        moddata.saFType(12) = "D"
                        moddata.saFType(7) = "N"
                        saShortFName(12) = moddata.saFName(12)
                        saShortFName(7) = moddata.saFName(7)
                        ' iCodeColumns is set only here; when no header is read, it keeps its
                        ' earlier value. Each nested level needs one more header field: six fields
                        ' (UBound 5) give two code columns, named from fields 4 and 5 and shown in
                        ' list columns 8 and 9.
                        iCodeColumns = 0
                        If UBound(aHeaders) > 3 Then
                            iCodeColumns += 1
                            If Trim(aHeaders(3 + iCodeColumns)) <> "" Then sCodeColumnNames(iCodeColumns) = aHeaders(3 + iCodeColumns)
                            Me.ListView1.Columns(7 + iCodeColumns).Text = aHeaders(3 + iCodeColumns)
                            If UBound(aHeaders) > 4 Then
                                iCodeColumns += 1
                                If Trim(aHeaders(3 + iCodeColumns)) <> "" Then sCodeColumnNames(iCodeColumns) = aHeaders(3 + iCodeColumns)
                                Me.ListView1.Columns(7 + iCodeColumns).Text = aHeaders(3 + iCodeColumns)
                                If UBound(aHeaders) > 5 Then
                                    iCodeColumns += 1
                                    If Trim(aHeaders(3 + iCodeColumns)) <> "" Then sCodeColumnNames(iCodeColumns) = aHeaders(3 + iCodeColumns)
                                    Me.ListView1.Columns(7 + iCodeColumns).Text = aHeaders(3 + iCodeColumns)
                                    If UBound(aHeaders) > 6 Then
                                        iCodeColumns += 1
                                        If Trim(aHeaders(3 + iCodeColumns)) <> "" Then sCodeColumnNames(iCodeColumns) = aHeaders(3 + iCodeColumns)
                                        Me.ListView1.Columns(7 + iCodeColumns).Text = aHeaders(3 + iCodeColumns)
                                    End If
                                End If
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If

            '------------------------------------------------------------------------------------
            '                           END OF TOP OF LIST VIEW                                 |
            '------------------------------------------------------------------------------------

            '-----------------------------------------------------------------------------------
            '                           START OF BODY                                           |
            '------------------------------------------------------------------------------------
            Dim iLVRowsAdded As Integer = 0
            ' alDebit and alCredit collect one text per SD and SC subtotal row, in order. Data
            ' rows and journal entries refer to these entries later by position.
            alDebit = New ArrayList
            alCredit = New ArrayList

            ' The progress bar moves when the 1-based row number is a multiple of this step. In
            ' the single-line If below, the cancel check, modLVKill and Exit For run only on those
            ' rows.
            Dim bigCHrsize As Double = qfunBumpPbar(alPastedArray.Count)

            For IRows = iStartPtr To alPastedArray.Count - 1
                If (IRows + 1) Mod bigCHrsize = 0 Then qsubPBar(IRows + 1, 0, " ") : If moddata.bmCancelPBar Then ModListView.modLVKill() : Exit For

                'COLUMN C IN TOTAL FOR PPQ.SAM BREAK OUT THE SAM FILE AMOUNT BY THE PERIOD AMOUNT
                'COLUMN AE IN TOTAL
                If pfunIsSamRecordOkayForPPQ(IRows + iRow0, CStr(alPastedArray(IRows))) = True Then
                    alReDoArray.Add(alPastedArray(IRows))

                    ' almRecords gets the packed record of every accepted row, including subtotal,
                    ' SKIP and ERROR rows; the graph stage later skips those kinds by field 1.
                    almRecords.Add(moddata.modPack())
                    '4/12/20 get the AH column amount as interest and put it in amount, which is CD
                    If bThisIsSecondPass = False Then
                        Try
                            alPass1Interest.Add(CDec(moddata.samRecord(25)) - CDec(moddata.samRecord(24)))
                        Catch
                            alPass1Interest.Add("0.00")
                        End Try
                    Else
                        Try

                            Dim Cd As Decimal = CDec(alPass1Interest(alReDoArray.Count - 1))
                            Cd = CDec(moddata.samRecord(25)) - Cd
                            moddata.samRecord(24) = Format(Cd, "#,##0.00")
                            almRecords(almRecords.Count - 1) = moddata.modPack()
                        Catch
                        End Try
                    End If
                    ' Field 1 selects the row kind, matched without regard to letter case.
                    Select Case UCase(moddata.samRecord(1))
                        Case "SKIP"
                            bBlankRowsWerePasted = True
                            newLVItem = ModListView.pfunLVNewWHITEFiller(Me.sdesc0)
                            With newLVItem
                                .SubItems.Add(Me.sdesc1)
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                            End With

                            ModListView.modLVAdd(Me.ListView1, newLVItem)
                            ' Counts consecutive SKIP rows when a header row was taken. Any other
                            ' row kind sets the count back to 0, and after the loop a trailing run
                            ' of such rows is removed from the view.
                            If iStartPtr = 1 Then iLVRowsAdded += 1

                        Case "ERROR"
                            newLVItem = ModListView.pfunLVNewWHITEFiller(Me.sdesc0)
                            newLVItem.UseItemStyleForSubItems = False
                            ' UseItemStyleForSubItems was turned off just above so that this
                            ' colour applies to the first cell alone.
                            newLVItem.SubItems.Item(0).BackColor = ModColor.FColors.LblError.BackColor
                            With newLVItem
                                .SubItems.Add(Me.sdesc1)
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                ' Column 5 shows field 1 followed by " see list".
                                .SubItems.Add(moddata.samRecord(1) & " see list")
                                .SubItems.Add("")
                                .SubItems.Add("")
                            End With

                            ModListView.modLVAdd(Me.ListView1, newLVItem)
                            ' More than 99 error rows stop the loop at the limit check after the
                            ' Select.
                            iAmImportErrorCount += 1
                            bYikesAnError = True
                            iLVRowsAdded = 0

                        Case "SC", "SD", "ST", "GT"
                            Dim iIndex As Integer = 0
                            Dim cSalesColor As Color = Color.White
                            ' iIndex picks this kind's row of pdTotals. Every data row adds to all
                            ' four rows, but only the matching row is cleared here, so each
                            ' subtotal covers the rows since the last subtotal of the same kind.
                            ' For example, three data rows then SC show count 3; two more data
                            ' rows then ST show count 5.
                            Select Case UCase(moddata.samRecord(1))
                                Case "SC" : iIndex = 0 : cSalesColor = ModColorST2
                                Case "SD" : iIndex = 1 : cSalesColor = ModColorST1
                                Case "ST" : iIndex = 2 : cSalesColor = ModColorST4
                                Case "GT" : iIndex = 3 : cSalesColor = ModColorST3
                            End Select

                            Select Case UCase(moddata.samRecord(1))
                                Case "SD"
                                    ' The stored text is field 2, a space, field 15, smdot and
                                    ' field 2 again; journal GL references later resolve to the
                                    ' part after smdot. For example, field 2 "North" and field 15
                                    ' "4000" give "North 4000", smdot, "North".
                                    alDebit.Add(moddata.samRecord(2) & " " & moddata.samRecord(15) & moddata.smdot & moddata.samRecord(2))
                                Case "SC"
                                    alCredit.Add(moddata.samRecord(2) & " " & moddata.samRecord(15) & moddata.smdot & moddata.samRecord(2))
                            End Select
                            Dim CaseSaleChoice As String = UCase(moddata.samRecord(1))
                            bBlankRowsWerePasted = True

                            Dim stemp As String = "Count: " & Format(pdTotals(iIndex, 0), "#,##0")
                            newLVItem = ModListView.pfunLVNewWHITEFiller(Me.sdesc0)
                            newLVItem.BackColor = cSalesColor
                            With newLVItem
                                .SubItems.Add(Trim(moddata.samRecord(1)) & " " & Trim(moddata.samRecord(2)) & " " & Trim(moddata.samRecord(15)))
                                .SubItems.Add(stemp)
                                .SubItems.Add(Format(pdTotals(iIndex, 1), "#,##0.00"))
                                .SubItems.Add("")
                                .SubItems.Add(Format(pdTotals(iIndex, 2), "#,##0.00"))
                                .SubItems.Add(Format(pdTotals(iIndex, 3), "#,##0.00"))
                                .SubItems.Add(Format(pdTotals(iIndex, 4), "#,##0.00"))
                                ' With a sheet name, four blank cells fill code columns 8 to 11 so
                                ' that the sheet name and row land in columns 12 and 13, as they
                                ' do on data rows.
                                If sWorksheetName <> "" Then
                                    Try
                                        .SubItems.Add(" ") : .SubItems.Add(" ") : .SubItems.Add(" ") : .SubItems.Add(" ")
                                    Catch
                                    End Try
                                    .SubItems.Add(sWorksheetName) 'v2022.5
                                    .SubItems.Add(sWorksheetRow)  'v2022.5
                                End If

                            End With
                            ModListView.modLVAdd(Me.ListView1, ModListView.pfunLVBlue(newLVItem, 5, "3", False))

                            pdTotals(iIndex, 0) = 0
                            pdTotals(iIndex, 1) = 0
                            pdTotals(iIndex, 2) = 0
                            pdTotals(iIndex, 3) = 0
                            pdTotals(iIndex, 4) = 0

                            ' Upload postings: an SC row posts the negated dSTInt and an SD row
                            ' posts dSCInt, and the posted amount is added to dGTint. A positive
                            ' amount posts as "D", and a negative one posts its absolute value as
                            ' "C", so a dSTInt of 120.50 at an SC row posts 120.50 as "C". A zero
                            ' amount posts nothing.
                            If moddata.bmUpload Then
                                If UCase(moddata.samRecord(1)) = "SC" OrElse UCase(moddata.samRecord(1)) = "SD" Then
                                    Dim dAmount As Double = 0
                                    Select Case UCase(moddata.samRecord(1))
                                        Case "SC" : dAmount = dSTInt * -1 : dSTInt = 0 : dGTint += dAmount
                                        Case "SD" : dAmount = dSCInt : dSCInt = 0 : dGTint += dAmount
                                        Case "GT" : dAmount = dGTint : dGTint = 0
                                    End Select
                                    If dAmount <> 0 Then
                                        Dim sDC As String = "D"
                                        If dAmount < 0 Then sDC = "C" : dAmount *= -1
                                        Dim sSubscheme As String = Trim(moddata.samRecord(2))
                                        Dim sSchemeGL As String = moddata.samRecord(14)
                                        Dim sValueGL As String = moddata.samRecord(15)
                                        Dim sSource As String = moddata.samRecord(1)

                                        alKeepJV1.Add(Format(dAmount, "#0.00"))
                                        alkeepJV2.Add(modfunAllocatePackJVArray(sSubscheme, sSchemeGL, sValueGL, sDC, CDec(dAmount), sSource))
                                    End If
                                End If
                            End If


                            iLVRowsAdded = 0
                        Case Else
                            iLVRowsAdded = 0
                            ' sdesc0 is saved before the totals-only message can overwrite it, and
                            ' the journal entries below use this saved value. The message stays in
                            ' sdesc0 after this method ends.
                            Dim sdesc0C2 As String = sdesc0
                            Try
                                iActualImportedRecords += 1
                                ' True for every data row unless totals-only mode is on, in which
                                ' case only the first data row passes.
                                If bDoTotalsOnly = False Or iFirstRecordHasBeenDone = 0 Then
                                    iFirstRecordHasBeenDone += 1
                                    If bDoTotalsOnly Then sdesc0 = "SubTotals Only:  First record is shown as a sample"
                                    newLVItem = ModListView.pfunLVNewWHITEFiller(Me.sdesc0)
                                    With newLVItem
                                        .SubItems.Add(sdesc1 & moddata.modfunVALREREL15AddAlternatesToDescription())
                                        .SubItems.Add(moddata.ShowAnyDate((moddata.samRecord(3))))
                                        .SubItems.Add(moddata.samRecord(4))
                                        .SubItems.Add(moddata.samRecord(7))
                                        .SubItems.Add(moddata.samRecord(24))
                                        .SubItems.Add(moddata.samRecord(25))
                                        .SubItems.Add(moddata.samRecord(26))
                                        ' Field 13 holds the code values separated by "\". One
                                        ' cell is added per level present, up to iCodeColumns, and
                                        ' blank cells then fill out four code columns before the
                                        ' sheet columns.
                                        If iCodeColumns > 0 Then
                                            Dim aLevels() As String = Split(moddata.samRecord(13), "\", -1, CompareMethod.Text)
                                            .SubItems.Add(aLevels(0))
                                            If UBound(aLevels) > 0 And iCodeColumns > 1 Then
                                                .SubItems.Add(aLevels(1))
                                                If UBound(aLevels) > 1 And iCodeColumns > 2 Then
                                                    .SubItems.Add(aLevels(2))
                                                    If UBound(aLevels) > 2 And iCodeColumns > 3 Then
                                                        .SubItems.Add(aLevels(3))
                                                    End If
                                                End If
                                            End If

                                        End If
                                        If iCodeColumns < 4 Then
                                            IRow2 = 0
                                            For IRow2 = iCodeColumns + 1 To 4
                                                .SubItems.Add("")
                                            Next
                                        End If
                                        Try

                                            If sWorksheetName <> "" Then
                                                .SubItems.Add(sWorksheetName) 'v2022.5
                                                .SubItems.Add(sWorksheetRow)  'v2022.5
                                            Else
                                                .SubItems.Add("")  'v2022.5
                                                .SubItems.Add("")  'v2022.5
                                            End If

                                        Catch
                                        End Try
                                    End With
                                    ModListView.modLVAdd(Me.ListView1, ModListView.pfunLVBlue(newLVItem, 5, "3", False))
                                End If
                                ' The row counts toward irecordscount, which the demo and license
                                ' limits use, before its amounts are read. If CDbl fails on a
                                ' field, the Catch ends that row's work with its totals partly
                                ' added and no journal posting made.
                                irecordscount += 1
                                'TOTALS ROW
                                For IRow = 0 To 3
                                    pdTotals(IRow, 0) += 1 'v2022.4 added 
                                    pdTotals(IRow, 1) += CDbl(moddata.samRecord(4))
                                    pdTotals(IRow, 2) += CDbl(moddata.samRecord(24))
                                    pdTotals(IRow, 3) += CDbl(moddata.samRecord(25))
                                    pdTotals(IRow, 4) += CDbl(moddata.samRecord(26))
                                Next

                                dSCInt += CDbl(moddata.samRecord(24)) 'this one gets totals
                                dSTInt += CDbl(moddata.samRecord(24)) 'this one gets totals

                                Dim aFullMethodDescription() As String = Split(moddata.samRecord(30), " ", -1, CompareMethod.Text)

                                ' Choice "2" posts dSCInt as a debit to "SD" plus field 9, "3"
                                ' posts dSTInt as a credit to "SC" plus field 10, and "4" does
                                ' both. Each posting clears its sum, so a sum posted here equals
                                ' that row's field 24. A negative sum flips the side and posts the
                                ' absolute value.
                                Select Case sJVChoice
                                    Case "1" 'no jv
                                    Case "2"
                                        If dSCInt <> 0 Then
                                            Dim apa_ValueGL As String = "SD" & Trim(moddata.samRecord(9))
                                            Dim apa_Subscheme As String = sdesc0C2
                                            Dim apa_Source As String = moddata.samRecord(2)
                                            Dim sDC As String = "D"
                                            Dim dAmount As Double = dSCInt
                                            If dAmount < 0 Then dAmount = dAmount * -1 : sDC = "C"

                                            alKeepJV1.Add(Format(dAmount, "#0.00"))
                                            alkeepJV2.Add(modfunAllocatePackJVArray(apa_ValueGL, apa_Subscheme, apa_Source, sDC, CDec(dAmount), sDC))
                                            dSCInt = 0
                                        End If


                                    Case "3"

                                        If dSTInt <> 0 Then
                                            Dim apa_ValueGL As String = "SC" & Trim(moddata.samRecord(10))
                                            Dim apa_Subscheme As String = sdesc0C2
                                            Dim apa_Source As String = moddata.samRecord(2)
                                            Dim sDC As String = "C"
                                            Dim dAmount As Double = dSTInt
                                            If dAmount < 0 Then dAmount = dAmount * -1 : sDC = "D"

                                            alKeepJV1.Add(Format(dAmount, "#0.00"))
                                            alkeepJV2.Add(modfunAllocatePackJVArray(apa_ValueGL, apa_Subscheme, apa_Source, sDC, CDec(dAmount), sDC))
                                            dSTInt = 0
                                        End If

                                    Case "4" 'ST and SC together
                                        If dSCInt <> 0 Then
                                            Dim apa_ValueGL As String = "SD" & Trim(moddata.samRecord(9))
                                            Dim apa_Subscheme As String = sdesc0C2
                                            Dim apa_Source As String = moddata.samRecord(2)
                                            Dim sDC As String = "D"
                                            Dim dAmount As Double = dSCInt
                                            If dAmount < 0 Then dAmount = dAmount * -1 : sDC = "C"

                                            alKeepJV1.Add(Format(dAmount, "#0.00"))
                                            alkeepJV2.Add(modfunAllocatePackJVArray(apa_ValueGL, apa_Subscheme, apa_Source, sDC, CDec(dAmount), sDC))
                                            dSCInt = 0
                                        End If

                                        If dSTInt <> 0 Then
                                            Dim apa_ValueGL As String = "SC" & Trim(moddata.samRecord(10))
                                            Dim apa_Subscheme As String = sdesc0C2
                                            Dim apa_Source As String = moddata.samRecord(2)
                                            Dim sDC As String = "C"
                                            Dim dAmount As Double = dSTInt
                                            If dAmount < 0 Then dAmount = dAmount * -1 : sDC = "D"

                                            alKeepJV1.Add(Format(dAmount, "#0.00"))
                                            alkeepJV2.Add(modfunAllocatePackJVArray(apa_ValueGL, apa_Subscheme, apa_Source, sDC, CDec(dAmount), sDC))
                                            dSTInt = 0
                                        End If

                                End Select

                            Catch ex As Exception
                                ex.ToString()
                            End Try
                    End Select


                End If
                ' The error limit, the demo limit (bShortFile with ibShortCount) and the license
                ' limit (imMaxImport) are checked after every pasted row. Reaching a limit stops
                ' the loop; the demo and license messages appear only when more rows were pasted
                ' than the limit allows.
                If iAmImportErrorCount > 99 Then
                    qsubImportErrorCountExceeded(99)
                    sRTB2 &= cmRed & cmBold & "ERROR COUNT EXCEEDED" & moddata.smFeed
                    sRTB2 &= "Please fix problem and import again." & moddata.smFeed
                    Exit For
                End If
                If bShortFile Then
                    If irecordscount >= moddata.ibShortCount Then
                        If alPastedArray.Count > moddata.ibShortCount Then
                            sRTB2 &= cmRed & "Demo maximum count of " & moddata.ibShortCount & " records has been reached." & moddata.smFeed
                            bYikesAnError = True
                        End If
                        Exit For
                    End If
                End If
                If irecordscount >= ModCustomer.imMaxImport Then
                    If alPastedArray.Count > ModCustomer.imMaxImport Then
                        sRTB2 &= cmRed & "License maximum number of " & Format(ModCustomer.imMaxImport, "#,##0") & " records has been reached." & moddata.smFeed
                        sRTB2 &= moddata.smFeed
                        bYikesAnError = True
                    End If
                    Exit For
                End If

            Next
            ModListView.modLVDone(Me.ListView1)
            ' A cancel from the progress bar skips the recap; the cancel is handled again after
            ' the graph stage, where the view is cleared.
            If moddata.bmCancelPBar = False Then
                If iAmImportErrorCount <= 99 Then
                    ' The error count is shown here and then set to 0, so later recap checks of
                    ' iAmImportErrorCount see 0.
                    If iAmImportErrorCount > 0 Then
                        sRTB2 &= moddata.smFeed
                        sRTB2 &= cmRed & "Error rows count: " & iAmImportErrorCount & moddata.smFeed
                        iAmImportErrorCount = 0 '6/30/18
                        sRTB2 &= moddata.smFeed 'v2022.4
                    End If

                    sRTB2 &= "Recap:" & moddata.smFeed
                    ' Removes the trailing SKIP rows counted after a header row, but only while at
                    ' least one other row remains in the view.
                    If (iStartPtr = 1 AndAlso iLVRowsAdded > 0) AndAlso ListView1.Items.Count > iLVRowsAdded Then
                        Do While iLVRowsAdded > 0
                            ListView1.Items(ListView1.Items.Count - 1).Remove()
                            iLVRowsAdded -= 1
                        Loop
                    End If

                    Dim sTotals As String


                    ' Only pdTotals row 1 (the SD row, which is cleared only at SD subtotals) gets
                    ' a totals line, and only when its field 25 sum is above zero.
                    For IRows = 1 To 1 'was 3
                        sTotals = "Totals"
                        If pdTotals(IRows, 3) > 0 Then
                            newLVItem = ModListView.pfunLVNewWHITEFiller("")
                            Dim stemp As String = "OK Records: " & Format(pdTotals(IRows, 0), "#,##0")
                            With newLVItem
                                .SubItems.Add((sTotals) & " " & Me.ListView1.Columns(5).Text)
                                .SubItems.Add(stemp)
                                .SubItems.Add(Format(pdTotals(IRows, 1), "#,##0.00"))
                                .SubItems.Add("")
                                .SubItems.Add(Format(pdTotals(IRows, 2), "#,##0.00"))
                                .SubItems.Add(Format(pdTotals(IRows, 3), "#,##0.00"))
                                .SubItems.Add(Format(pdTotals(IRows, 4), "#,##0.00"))
                            End With

                            modinvokedelegates.ModInvokeListViewAddItem(Me.ListView1, ModListView.pfunLVBlue(newLVItem, 5, "3", False))
                        End If
                    Next
                    If irecordscount > 0 Then
                        'NOT SORTED
                        If alSTarray.Count > 1 Then
                            For IRows = 0 To alSTarray.Count - 1
                                Dim sparts() As String = Split(CStr(alSTarray(IRows)), moddata.cmChar, -1, CompareMethod.Text)
                                newLVItem = ModListView.pfunLVNewWHITEFiller("")
                                With newLVItem
                                    .SubItems.Add(sparts(0))
                                    .SubItems.Add(sparts(1))
                                    .SubItems.Add(sparts(2))
                                    .SubItems.Add(sparts(3))
                                    .SubItems.Add(sparts(4)) : .SubItems.Add(sparts(5)) : .SubItems.Add(sparts(6))
                                End With
                                modinvokedelegates.ModInvokeListViewAddItem(Me.ListView1, ModListView.pfunLVBlue(newLVItem, 5, "3", False))
                            Next
                        End If

                        alSTarray = New ArrayList 'reset for neext pass if started

                        sRTB2 &= "Total OK Records Count: " & Format(irecordscount, "#,##0") & moddata.smFeed
                        If iRecordsWereSwitched > 0 Then
                            sRTB2 &= moddata.smFeed
                            sRTB2 &= "Note: " & iRecordsWereSwitched & moddata.modfunPlural(iRecordsWereSwitched, " record ", " records ") & "had amortization method switched due to the value" & " in column D being other than expected." & moddata.smFeed
                            sRTB2 &= moddata.smFeed
                        End If

                        If iSecondPeriodMonths > 1 Then
                            sRTB2 &= "Accumulated and Balances are ""as of"" ending month." & moddata.smFeed
                        End If
                        sRTB2 &= "Double click any row record to view its entire schedule." & moddata.smFeed
                        If bYikesAnError = True And iAmImportErrorCount = 0 Then sRTB2 &= cmRed & "Please note above error(s)." & moddata.smFeed
                        ' Adds an "Error(s)" line with one blank cell for each remaining column;
                        ' only its first cell is coloured.
                        If bYikesAnError = True Then

                            newLVItem = ModListView.pfunLVNewWHITEFiller("")

                            newLVItem.SubItems.Add("Error(s)")
                            For IRow = 2 To ListView1.Columns.Count - 1
                                newLVItem.SubItems.Add(" ")
                            Next
                            newLVItem.UseItemStyleForSubItems = False
                            newLVItem.SubItems.Item(0).BackColor = ModColor.FColors.LblError.BackColor
                            modinvokedelegates.ModInvokeListViewAddItem(Me.ListView1, newLVItem)
                            newLVItem = Nothing
                        End If
                    Else
                        sRTB2 &= cmRed & "No records detected." & moddata.smFeed
                    End If
                    If iAmImportErrorCount > 0 Then sRTB2 &= cmRed & "Error rows count: " & iAmImportErrorCount & moddata.smFeed

                    If irecordscount > 0 Then
                        ' The F2 and F3 menus are enabled only when at least one record was
                        ' counted; nothing here disables them otherwise.
                        mMenuF2.Enabled = True
                        mMenuF3.Enabled = True
                    End If

                End If

            Else
                sRTB2 &= "Process was canceled." & moddata.smFeed
            End If
            '-----------------------------------------------------------------------------------
            '                           END OF BODY                                             |
            '------------------------------------------------------------------------------------

        Else
            sRTB2 &= "No records were imported." & moddata.smFeed
        End If

        ' The graph list is rebuilt from scratch, and it stays empty when the run is canceled or
        ' no records were stored.
        ModListView.alGraph = New ArrayList 'reset graph values always

        If moddata.bmCancelPBar = False Then
            If almRecords.Count > 0 Then
                'first create alGraph array
                qsubPBar(0, moddata.almRecords.Count, "Creating Graph values ....")

                ' The heading line "C" holds field names joined by backslashes, then, separated by
                ' cmChar, "Desc", "Count", the amount name and the titles of list columns 5 to 7.
                ' Each record line written below uses the same order, so both must change
                ' together.
                sFName = "C" & cmChar
                If smUSCchoice = "16" Then
                    sFName &= moddata.saFName(12) & " (mmyy)"
                Else
                    sFName &= "Maturity (mmyy)"
                End If


                ' Fields 27 to 29 get names and a numeric type for the heading and for later
                ' readers.
                moddata.saFName(27) = "Months Taken"
                saShortFName(27) = moddata.saFName(27)
                moddata.saFType(27) = "N"

                moddata.saFName(28) = "Months Remaining"
                saShortFName(28) = moddata.saFName(28)
                moddata.saFType(28) = "N"

                moddata.saFName(29) = "Months Past"
                saShortFName(29) = moddata.saFName(29)
                moddata.saFType(29) = "N"

                sFName &= "\" & moddata.saFName(3) & " (mmyy)"

                sFName &= "\" & "Description"

                sFName &= "\" & "GL Debit"
                sFName &= "\" & "GL Credit"
                sFName &= "\" & "Row"

                sFName &= "\" & moddata.saFName(27)

                sFName &= "\" & moddata.saFName(28)

                sFName &= "\" & moddata.saFName(29)


                sFName &= "\" & moddata.saFName(7) 'term
                Try
                    If iCodeColumns > 0 Then
                        For IRows = 1 To iCodeColumns
                            sFName &= "\" & sCodeColumnNames(IRows)
                        Next
                    End If
                Catch

                End Try

                sFName &= moddata.cmChar & "Desc" & moddata.cmChar & "Count" & moddata.cmChar
                sFName &= moddata.saFName(4)
                sFName &= moddata.cmChar & ListView1.Columns(5).Text
                sFName &= moddata.cmChar & ListView1.Columns(6).Text
                sFName &= moddata.cmChar & ListView1.Columns(7).Text

                ModListView.alGraph.Add(sFName)

                qsubPBar(-1, moddata.almRecords.Count, "Creating general ledger postings by account number")
                ' Unpacks each stored record into samRecord; subtotal, SKIP and ERROR rows add no
                ' graph line.
                For IRow = 0 To moddata.almRecords.Count - 1
                    If (IRow + 1) Mod qfunBumpPbar(moddata.almRecords.Count) = 0 Then qsubPBar(IRow + 1, 0, " ") : If moddata.bmCancelPBar Then ModListView.modLVKill() : Exit For
                    moddata.modUnpack(CStr(almRecords(IRow)))
                    Select Case UCase(moddata.samRecord(1))
                        Case "ST", "SD", "SC", "GT", "SKIP", "ERROR"
                        Case Else
                            Try
                                Dim iPtr As Integer = CInt(moddata.samRecord(9))
                                moddata.samRecord(9) = "GL Debit"
                                ' Field 9 holds a number into alDebit (counted from 0), which is
                                ' replaced by that entry's text. If the number is not below the
                                ' list's count, the label stays "GL Debit". A non-numeric field 9 or 10
                                ' makes CInt throw, so that row gets no graph entry.
                                If alDebit.Count > 0 Then If iPtr < alDebit.Count Then moddata.samRecord(9) = alDebit.Item(iPtr)

                                iPtr = CInt(moddata.samRecord(10))
                                moddata.samRecord(10) = "GL Credit"
                                If alCredit.Count > 0 Then If iPtr < alCredit.Count Then moddata.samRecord(10) = alCredit.Item(iPtr)

                                ' Repacks the record with the resolved GL texts in fields 9 and
                                ' 10, so from here on almRecords holds those texts rather than
                                ' positions.
                                moddata.almRecords(IRow) = moddata.modPack()
                                ' The record line "1" joins fields 12, 3, 2, 9, 10, 16, 27, 28, 29
                                ' and 7 with backslashes, in the heading's order. A backslash
                                ' inside field 2, 9 or 10 is replaced with smsquare so it cannot
                                ' split the value.
                                sFName = "1" & moddata.cmChar
                                sFName &= moddata.samRecord(12)
                                sFName &= "\" & moddata.samRecord(3)
                                sFName &= "\" & moddata.samRecord(2).Replace("\", moddata.smsquare)
                                sFName &= "\" & moddata.samRecord(9).Replace("\", moddata.smsquare)
                                sFName &= "\" & moddata.samRecord(10).Replace("\", moddata.smsquare)
                                sFName &= "\" & moddata.samRecord(16)
                                sFName &= "\" & moddata.samRecord(27)
                                sFName &= "\" & moddata.samRecord(28)
                                sFName &= "\" & moddata.samRecord(29)
                                If smUSCchoice = "16" Then
                                    sFName &= "\" & moddata.samRecord(7) '4/2/2020
                                Else
                                    sFName &= "\" & moddata.samRecord(7) '4/2/2020
                                End If

                                ' Code levels missing from field 13 are left out, and an empty
                                ' level is written as "<blank value>".
                                If iCodeColumns > 0 Then
                                    Dim sLevels() As String = Split(CStr(moddata.samRecord(13)), "\", -1, CompareMethod.Text)
                                    Try
                                        For IRows = 0 To iCodeColumns - 1
                                            If IRows <= UBound(sLevels) Then
                                                If sLevels(IRows) = "" Then sLevels(IRows) = "<blank value>"
                                                sFName &= "\" & sLevels(IRows)
                                            End If
                                        Next
                                    Catch
                                    End Try
                                End If
                                ' After the description and a count of "1", the values are field 4
                                ' and fields 24 to 26, matching the amount name and columns 5 to 7
                                ' in the heading.
                                sFName &= moddata.cmChar & "More Desc" & moddata.cmChar & "1" & moddata.cmChar
                                sFName &= moddata.samRecord(4)
                                sFName &= moddata.cmChar & moddata.samRecord(24) 'change in balance
                                sFName &= moddata.cmChar & moddata.samRecord(25)
                                sFName &= moddata.cmChar & moddata.samRecord(26)


                                ModListView.alGraph.Add(sFName)

                            Catch
                            End Try

                    End Select
                Next


                qsubPBar(-1, alkeepJV2.Count, "Creating Journal Subtotals")

                ' Journal entries are resolved only under a journal choice other than "1". For a
                ' GL text "SD2", the prefix and number select alDebit(2); "SC" uses alCredit; an
                ' out-of-range or non-numeric number leaves the text as it is. The part after the
                ' first smdot then becomes the GL, so a text of "North 4000", smdot, "North"
                ' yields "North", and the entry is repacked in place.
                If sJVChoice <> "1" AndAlso alkeepJV2.Count > 0 Then
                    Try
                        Dim bigChrSize As Double = 0

                        bigChrSize = 0
                        For irowlast = 0 To alkeepJV2.Count - 1

                            bigChrSize += 1
                            ' The cancel check runs only on progress-update rows, and an exception
                            ' anywhere stops the resolving of all remaining entries.
                            If (bigChrSize) Mod qfunBumpPbar(alkeepJV2.Count) = 0 Then qsubPBar((irowlast), 0, "") : If moddata.bmCancelPBar Then ModListView.modLVKill() : Exit For
                            modsubAllocateUnpackJVArray(CStr(alkeepJV2(irowlast)))
                            If Len(smJVGLNumber) > 2 Then
                                Dim iTempPtr As Integer = 0
                                Select Case smJVGLNumber.Substring(0, 2)
                                    Case "SD"
                                        If Integer.TryParse(smJVGLNumber.Substring(2), iTempPtr) AndAlso iTempPtr >= 0 AndAlso iTempPtr < alDebit.Count Then smJVGLNumber = alDebit.Item(iTempPtr)
                                    Case "SC"
                                        If Integer.TryParse(smJVGLNumber.Substring(2), iTempPtr) AndAlso iTempPtr >= 0 AndAlso iTempPtr < alCredit.Count Then smJVGLNumber = alCredit.Item(iTempPtr)
                                End Select
                                Dim aVV() As String = Split(smJVGLNumber, moddata.smdot, -1, CompareMethod.Text)
                                If UBound(aVV) > 0 Then
                                    smJVGLNumber = aVV(1)
                                End If
                                alkeepJV2.Item(irowlast) = modfunAllocateReturnNormalPackedStuff()
                            End If
                        Next

                    Catch
                    End Try
                End If
                ' The totals line carries the number of record lines, which is Count - 1 without
                ' the heading: a heading plus five records gives 5. With fewer than two record
                ' lines, the graph list is emptied instead.
                If ModListView.alGraph.Count > 2 Then
                    sFName = "T" & cmChar & "Totals" & cmChar
                    sFName &= cmChar
                    sFName &= ModListView.alGraph.Count - 1 & cmChar
                    ModListView.alGraph.Add(sFName)

                Else
                    ModListView.alGraph = New ArrayList 'keep this here! 9/28/11

                End If
                ' Both lists are emptied once the graph and journal stages have used them.
                alDebit = New ArrayList
                alCredit = New ArrayList
            End If
        End If
        ' On cancel, the view is cleared to a single "Canceled" row, the summary text is replaced,
        ' and the graph and stored records are emptied for the next pass.
        If moddata.bmCancelPBar Then
            sRTB2 = "canceled" & moddata.smFeed
            modinvokedelegates.ModInvokeListViewItemsClear(Me.ListView1)

            Dim newitem As ListViewItem = ModListView.pfunLVNewWHITEFiller("Canceled")
            modinvokedelegates.ModInvokeListViewAddItem(Me.ListView1, newitem)

            ModListView.alGraph = New ArrayList
            almRecords = New ArrayList 'reset for next pass
        End If

        ModInvokeDelegates.ModInvokeCreateRichTextBox(Me.RTB2, True, sRTB2)
        ' Puts back the date saved at the start, undoing the second-pass shift of sCalcDate and
        ' both amCF entries.
        sCalcDate = sSaveCF
        moddata.amCF(1) = sSaveCF
        moddata.amCF(2) = sSaveCF

        modinvokedelegates.ModInvokeListViewEndUpdate(Me.ListView1)

        Me.ListView1.Refresh()

    End Sub


End Class
