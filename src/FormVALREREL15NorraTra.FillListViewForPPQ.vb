' Fills ListView1 from the pasted rows in alPastedArray. Each row is checked and parsed by
' pfunIsSamRecordOkayForPPQ into samRecord, kept packed in almRecords, shown as a data, header,
' blank, error or subtotal line, and added into four levels of running totals. Alongside this it
' builds journal postings in alKeepJV1 and alkeepJV2 according to sJVChoice. It also collects SD
' and SC subtotal rows into alDebit and alCredit, which later resolve the index numbers that data
' rows and postings carry. After the rows it writes a recap into sRTB2 and builds the alGraph
' rows, then shows the recap in RTB2 and restores the shared calculation date. A second pass
' (bThisIsSecondPass) reuses per-row values that the first pass stored in alPass1Interest.
Imports System.IO
Imports System.Drawing.Font
Imports System.Security.Cryptography
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.IO.StringReader
Imports System.Math
Imports System.Collections
Imports System.Drawing
Imports System.Diagnostics.Eventing
Partial Public Class FormVALREREL15NorraTra
    Inherits MasterForm

    ''' <summary>
    ''' Every samRecord index read below refers to the row most recently accepted by
    ''' pfunIsSamRecordOkayForPPQ, and modPack's result for that row is what gets stored in
    ''' almRecords.
    ''' </summary>
    Private Sub psubFillListViewForPPQ()
        Dim iSTGTStart As Integer
        Dim J As Integer
        Dim ii As Integer
        Dim k As Integer
        ' These counters are reset on each run, so the recap counts only this import.
        iMissingColumnHValue = 0
        iRecordsWereSwitched = 0
        ' bDoTotalsOnly is recomputed on every run from bAlwaysDoTotalsOnly, so a totals-only
        ' state from an earlier run does not carry over by itself.
        If bAlwaysDoTotalsOnly = True Then
            bDoTotalsOnly = True
        Else
            bDoTotalsOnly = False
        End If

        ' Counts data rows displayed so far. In totals-only mode the first data row is still shown
        ' as a sample, because the display test passes while this is 0.
        Dim iForceOneSampleRecord As Integer = 0
        iActualImportedRecords = 0

        Cursor = Cursors.WaitCursor
        bBlankRowsWerePasted = False
        Dim bAmError As Boolean = False
        Dim iCol As Integer = 0
        ' Slots 1 to 4 are blanked and slot 0 is not set. The graph header later reads slots 1 to
        ' iCodeColumns inside a Try, so with more than four code columns that header loop ends at
        ' the fifth.
        sCodeColumnNames = New String(4) {}
        For iCol = 1 To 4
            sCodeColumnNames(iCol) = ""
        Next

        ' This BeginUpdate is paired with the EndUpdate at the very end of the method, which is
        ' reached on every path including cancel.
        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)
        modLVStart()

        qsubPBar(-1, alPastedArray.Count, "Calculating records for " & Format(alPastedArray.Count, "#,##0") & " rows ....")

        almJVLineAmounts = New ArrayList
        almJVArray = New ArrayList
        almMethods = New ArrayList
        almCostCenters = New ArrayList

        ' dDaily and dMonthly both accumulate samRecord(24) of each data row. They are drained
        ' either per row by sJVChoice 2 to 4, or by SC and SD subtotal rows when uploading, and
        ' dTotal collects what those subtotals post.
        Dim dDaily As Double = 0
        Dim dMonthly As Double = 0
        Dim dTotal As Double = 0

        alKeepJV1 = New ArrayList
        alkeepJV2 = New ArrayList
        Dim sKeepGraph As String = ""
        sRTB2 = ""

        ' stotals(level, field): levels 0 to 3 belong to SC, SD, ST and GT. Field 0 is the row
        ' count, and fields 1 to 4 sum samRecord 4, 25, 26 and 22.
        Dim stotals(,) As Double
        ReDim stotals(3, 6)
        Dim alTotals As New ArrayList

        sCellTitle = "Imported rows"

        Dim bSkip As Boolean
        irecordscount = 0
        iAmImportErrorCount = 0
        Dim smFirstMonth As String
        Dim bNoStGt As Boolean
        ' Restored into sCalcDate and amCF at the end. It is overwritten with the date-picker
        ' value whenever rows exist, so only an empty paste restores the earlier sCalcDate.
        Dim smCalcDateWas As String
        smCalcDateWas = moddata.sCalcDate
        If alPastedArray.Count > 0 Then
            moddata.sCalcDate = ChangeToMDY(DP1.Value.ToShortDateString)
            sWasDate = moddata.sCalcDate
            smCalcDateWas = moddata.sCalcDate

            '20121117
            smFirstMonth = moddata.sCalcDate
            ' The first pass starts a fresh list of per-row values. The second pass keeps that
            ' list and moves the calculation date forward.
            If bThisIsSecondPass = False Then
                alPass1Interest = New ArrayList
            Else
                ' Replaces the characters at positions 3 and 4 with 15, so a value shaped
                ' MM/DD/YYYY becomes MM/15/YYYY. It then passes that date with iSecondPeriodMonths
                ' - 1 to modAddTime, and the result becomes the calculation date and amCF(1) and
                ' amCF(2).
                Dim dt As Date = modAddTime(modGetDate(smFirstMonth.Substring(0, 3) & "15" & smFirstMonth.Substring(5), True), iSecondPeriodMonths - 1, 1)
                moddata.sCalcDate = moddata.ChangeDateToMDY(dt)
                amCF(1) = moddata.sCalcDate
                amCF(2) = moddata.sCalcDate
                Dim smK As String = modFunGetAlphaMonth(smFirstMonth) & "-" & modfunGetAlphaMonthTickYear(moddata.sCalcDate) & "(" & iSecondPeriodMonths & "mos)"
            End If
            'end of 20121117

            sSingleWorksheetName = ""
            ' sRTB2 collects the recap shown in RTB2 at the end. smFeed ends each line, and cmRed
            ' or cmBold prefixes mark highlighted lines.
            sRTB2 = "Imported Rows count: " & Format(alPastedArray.Count, "#,##0") & smFeed

            ' Each entry is a file and a sheet joined by cmChar. The file is printed only for the
            ' first entry unless bmOkayToImportMultipleFiles is set, while the sheet is always
            ' printed. sSingleWorksheetName ends up holding the last sheet, and a malformed entry
            ' is skipped by the empty Catch.
            If alExcelFileNamesAndSheets.Count > 0 Then
                Dim iFile As Integer = 0
                For iFile = 0 To alExcelFileNamesAndSheets.Count - 1
                    Try
                        Dim smFile() As String = Split(alExcelFileNamesAndSheets(iFile), cmChar)
                        If iFile = 0 Or bmOkayToImportMultipleFiles Then
                            sRTB2 &= "File:" & smFeed
                            sRTB2 &= smFile(0) & smFeed
                        End If
                        sRTB2 &= "     Sheet: " & smFile(1) & smFeed
                        sSingleWorksheetName = smFile(1)
                    Catch ex As Exception
                    End Try
                Next
            End If
            sRTB2 &= smFeed

            Dim iStartImportingAtRow As Integer = 1
            Try
                iStartImportingAtRow = TboxCopyRow.Text
                iStartImportingAtRow = 1
            Catch
                iStartImportingAtRow = 1
            End Try

            Dim iRecordsImportCount As Integer = 0

            ' When the copy-row box says 1 and more than one row was pasted, the first row is
            ' parsed once. bFirstRowPastedOkay is set when that row is a real record rather than
            ' ERROR, SKIP or HEADER.
            If Trim(TboxCopyRow.Text) = "1" Then
                If alPastedArray.Count > 1 Then
                    iRecordsImportCount = 1
                    iStartImportingAtRow = 1

                    If pfunIsSamRecordOkayForPPQ(0, alPastedArray(0)) = True Then
                        Dim smType As String = UCase(samRecord(1))
                        If smType = "ERROR" OrElse smType = "SKIP" OrElse smType = "HEADER" Then

                        Else
                            bFirstRowPastedOkay = True
                        End If
                    End If
                End If
            End If

            iSTGTStart = 0

            ' alDebit and alCredit collect SD and SC subtotal rows in order of appearance. Their
            ' positions are the numbers that data rows carry in samRecord 9 and 10, and that
            ' postings carry after SD or SC; both are resolved after the loop.
            alDebit = New ArrayList
            alCredit = New ArrayList

            ' Both counters are reset to 0, so the loop starts at the first pasted row and passes
            ' ii itself as the row number to the parser.
            iRecordsImportCount = 0
            iStartImportingAtRow = 0

            Dim dStep As Double
            ' Progress and the cancel check run only when (ii + 1) is a multiple of dStep. For
            ' example, with dStep 50 they run at rows 50, 100 and so on, so a cancel takes effect
            ' at the next such row.
            dStep = qfunBumpPbar(alPastedArray.Count)

            ii = iRecordsImportCount
            Do While ii <= alPastedArray.Count - 1
                If (ii + 1) Mod dStep = 0 Then
                    qsubPBar(ii + 1, 0, " ")
                    If bmCancelPBar = True Then
                        ' On cancel the loop ends but bmCancelPBar stays set, so the recap and
                        ' graph blocks are skipped and the final block clears the list.
                        modLVKill()
                        Exit Do
                    End If
                End If
                ' Reset before each row so that a NULL marking from a previous row never carries
                ' over.
                bNull = False

                ' Only rows the parser accepts go further, and samRecord now holds the parsed row.
                ' Rejected rows still reach the stop checks after the Select.
                If pfunIsSamRecordOkayForPPQ(ii + iStartImportingAtRow, alPastedArray(ii)) = True Then

                    ' alReDoArray and almRecords grow together, with one entry per accepted row of
                    ' any type.
                    alReDoArray.Add(alPastedArray(ii))
                    almRecords.Add(modPack)

                    ' The first pass stores samRecord(25) minus samRecord(24), or "0.00" if either
                    ' fails to convert. The second pass sets samRecord(24) to its own
                    ' samRecord(25) minus the stored value. Example: pass one with 25 = 1,000 and
                    ' 24 = 100 stores 900; pass two with 25 = 1,300 gives 24 = 400.00. Values are
                    ' paired by position (alReDoArray.Count - 1), so both passes must accept the
                    ' same rows in the same order.
                    If bThisIsSecondPass = False Then
                        Try
                            alPass1Interest.Add(CDec(samRecord(25)) - CDec(samRecord(24)))
                        Catch
                            alPass1Interest.Add("0.00")
                        End Try
                    Else
                        Try
                            Dim dAmountAmortThisMonth As Decimal
                            dAmountAmortThisMonth = alPass1Interest(alReDoArray.Count - 1)

                            dAmountAmortThisMonth = CDec(samRecord(25)) - dAmountAmortThisMonth

                            samRecord(24) = Format(dAmountAmortThisMonth, "#,##0.00")
                            ' Repacking makes the adjusted samRecord(24) the value stored in
                            ' almRecords. Any failure leaves the first pack in place.
                            almRecords(almRecords.Count - 1) = modPack()
                        Catch
                        End Try
                    End If


                    ' The raw cells are split again for display. iMax is the lower of
                    ' iMaxImportColumns and the last cell index, so HEADER rows never read past
                    ' the end of the row.
                    Dim smS() As String
                    smS = Split(alPastedArray(ii), cmChar)
                    Dim iMax As Integer = iMaxImportColumns
                    If UBound(smS) < iMax Then iMax = UBound(smS)

                    ' The type in samRecord(1) chooses the handling. HEADER, SKIP and ERROR become
                    ' display lines; ST, GT, SC and SD become subtotal lines; anything else is a
                    ' data record.
                    Select Case UCase(samRecord(1))
                        Case "HEADER"
                            Dim iUseIt As Integer = 0

                            Dim item As ListViewItem

                            item = New ListViewItem(sdesc0)
                            Dim ih As Integer = 0
                            For ih = 0 To iMax
                                item.SubItems.Add(smS(ih))
                            Next

                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, item)
                        Case "SKIP"
                            ' A SKIP row sets bBlankRowsWerePasted and is shown with its raw
                            ' cells.
                            bBlankRowsWerePasted = True
                            Dim item As ListViewItem
                            item = New ListViewItem(sdesc0)
                            Dim ih As Integer = 0
                            For ih = 0 To iMax
                                If ih > UBound(smS) Then
                                    item.SubItems.Add("")
                                Else
                                    item.SubItems.Add(smS(ih))
                                End If
                            Next
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, item)
                        Case "ERROR"

                            Dim item As ListViewItem
                            item = New ListViewItem(sdesc0)
                            ' With UseItemStyleForSubItems False, only the first cell takes the
                            ' error back color. The third cell shows the type followed by "see
                            ' list", and the remaining cells up to iMax are blank.
                            item.UseItemStyleForSubItems = False
                            item.SubItems(0).BackColor = ModColor.FColors.LblError.BackColor
                            With item
                                .SubItems.Add(sdesc1)

                                .SubItems.Add(samRecord(1) & " see list")
                                Dim ih As Integer = 0
                                For ih = 3 To iMax
                                    .SubItems.Add("")
                                Next
                            End With

                            modLVAdd(ListView1, item)
                            ' Each error row adds one here. Once the count passes 99, the stop
                            ' check after this Select ends the import.
                            iAmImportErrorCount += 1
                            bAmError = True

                            iSTGTStart = 0
                        Case "ST", "GT", "SC", "SD"

                            ' iIndex picks both the stotals level and the back color: SC is 0, SD
                            ' is 1, ST is 2 and GT is 3.
                            Dim iIndex As Integer = 0
                            Dim acolr As System.Drawing.Color = System.Drawing.Color.White
                            Select Case UCase(samRecord(1))
                                Case "SC"

                                    iIndex = 0
                                    acolr = ModColorST2
                                Case "SD"
                                    iIndex = 1
                                    acolr = ModColorST1
                                Case "ST"
                                    iIndex = 2
                                    acolr = ModColorST4
                                Case "GT"
                                    iIndex = 3
                                    acolr = ModColorST3
                            End Select


                            ' Each SD or SC subtotal is appended as samRecord(2), a space,
                            ' samRecord(15), smdot, then samRecord(2) again. Its position in the
                            ' list is the number later matched against data rows and postings, and
                            ' the part after smdot becomes the resolved GL number.
                            Select Case UCase(samRecord(1))
                                Case "SD"
                                    alDebit.Add(samRecord(2) & " " & samRecord(15) & smdot & samRecord(2))
                                Case "SC"
                                    alCredit.Add(samRecord(2) & " " & samRecord(15) & smdot & samRecord(2))

                            End Select

                            Dim smTotalType As String = UCase(samRecord(1))
                            bBlankRowsWerePasted = True
                            Dim iTot As Integer = iIndex

                            Dim smStamp As String
                            ' Shows the level's count and sums accumulated since that level was
                            ' last reset, then resets only that level. Because each data row adds
                            ' to all four levels, the sequence three data rows, SC, two data rows,
                            ' ST shows Count 3 on the SC row and Count 5 on the ST row.
                            smStamp = "Count: " & Format(stotals(iTot, 0), "#,##0")
                            Dim item As ListViewItem
                            item = New ListViewItem(sdesc0)
                            item.BackColor = acolr
                            With item
                                .SubItems.Add(Trim(samRecord(1)) & " " & Trim(samRecord(2)) & " " & Trim(samRecord(15)))
                                .SubItems.Add(smStamp)
                                .SubItems.Add(Format(stotals(iTot, 1), "#,##0.00"))
                                .SubItems.Add("")
                                .SubItems.Add(Format(stotals(iTot, 2), "#,##0.00"))
                                .SubItems.Add(Format(stotals(iTot, 3), "#,##0.00"))
                                .SubItems.Add(Format(stotals(iTot, 4), "#,##0.00"))
                                ' The worksheet name and row are appended only when sWorksheetName
                                ' is set. When code columns exist, four spacer cells come first.
                                If sWorksheetName <> "" Then
                                    Try
                                        If iCodeColumns > 0 Then
                                            .SubItems.Add(" ")
                                            .SubItems.Add(" ")
                                            .SubItems.Add(" ")
                                            .SubItems.Add(" ")
                                        End If
                                    Catch
                                    End Try
                                    .SubItems.Add(sWorksheetName)
                                    .SubItems.Add(sWorksheetRow)
                                End If
                            End With
                            modLVAdd(ListView1, pfunLVBlue(item, 5, "3", False))

                            stotals(iTot, 0) = 0
                            stotals(iTot, 1) = 0
                            stotals(iTot, 2) = 0
                            stotals(iTot, 3) = 0
                            stotals(iTot, 4) = 0

                            ' When uploading, an SC row posts the negated dDaily and an SD row
                            ' posts dMonthly, each draining its accumulator into dTotal. A nonzero
                            ' amount becomes a D or C entry of its absolute value; for example,
                            ' dDaily 250 gives -250, posted as C 250.
                            If bmUpload Then
                                If smTotalType = "SC" OrElse smTotalType = "SD" Then

                                    Dim dAmount As Double = 0
                                    Select Case smTotalType
                                        Case "SC"
                                            dAmount = dDaily * -1
                                            dDaily = 0
                                            dTotal += dAmount
                                        Case "SD"
                                            dAmount = dMonthly
                                            dMonthly = 0
                                            dTotal += dAmount
                                        Case "GT"
                                            dAmount = dTotal
                                            dTotal = 0
                                    End Select

                                    If dAmount <> 0 Then
                                        Dim sKMon As String = "D"
                                        If dAmount < 0 Then
                                            sKMon = "C"
                                            dAmount = dAmount * -1
                                        End If
                                        ' The account, cost center and GL number come from the
                                        ' subtotal row itself (samRecord 2, 14 and 15), and the
                                        ' row's type is passed as the last argument.
                                        Dim sFrgAccount As String = Trim(samRecord(2))
                                        Dim sCC As String = samRecord(14)
                                        Dim sGLNo As String = samRecord(15)
                                        Dim sDRCode As String = samRecord(1)
                                        alKeepJV1.Add(Format(dAmount, "#0.00"))
                                        alkeepJV2.Add(modfunAllocatePackJVArray(sFrgAccount, sCC, sGLNo, sKMon, dAmount, sDRCode))
                                    End If
                                End If
                            End If


                            iSTGTStart = 0
                        Case Else
                            iSTGTStart = 0

                            ' sPCC captures sdesc0 before totals-only mode can replace it, and
                            ' serves as the cost center for this row's postings.
                            Dim sPCC As String = sdesc0

                            Try
                                ' The whole data branch sits in one Try with an empty Catch. A
                                ' failure, such as a row with fewer than ten cells, drops the rest
                                ' of that row's display, totals and postings, while
                                ' iActualImportedRecords has already been counted.
                                iActualImportedRecords += 1

                                ' Every data row is shown unless bDoTotalsOnly is set. In that
                                ' case only the first is shown, and sdesc0 is changed to the
                                ' sample caption and stays changed for later rows.
                                If bDoTotalsOnly = False Or iForceOneSampleRecord = 0 Then

                                    iForceOneSampleRecord += 1
                                    If bDoTotalsOnly Then
                                        sdesc0 = "SubTotals Only:  First record is shown as a sample"

                                    End If

                                    Dim item As ListViewItem
                                    item = New ListViewItem(sdesc0)

                                    With item
                                        Dim ih As Integer = 0
                                        ' Raw cells 0 to 9 come first. They are followed by the
                                        ' calculation date, the months from samRecord 27 plus 29,
                                        ' samRecord 25 and 26 with a dollar sign, and samRecord 22
                                        ' in parentheses, or blank when it is zero.
                                        For ih = 0 To 9


                                            .SubItems.Add(smS(ih))
                                        Next


                                        .SubItems.Add(ShowAnyDate(moddata.ChangeToMDY(DP1.Value.ToShortDateString)))

                                        Dim smMonths As Double = CDbl(samRecord(27)) + CDbl(samRecord(29))
                                        .SubItems.Add(Format(smMonths, "#0"))

                                        .SubItems.Add("$" & samRecord(25))

                                        .SubItems.Add("$" & samRecord(26))

                                        If samRecord(22) = 0 Then
                                            .SubItems.Add("")
                                        Else
                                            .SubItems.Add("$(" & samRecord(22) & ")")
                                        End If
                                        ' Index 0 is the item text. Subitem 9 is therefore raw
                                        ' cell 8, subitems 13 and 14 are the two dollar amounts,
                                        ' and subitem 15 is the parenthesized cell, which is
                                        ' blanked.
                                        If bNull Then
                                            item.SubItems(9).Text = "NULL"
                                            item.SubItems(13).Text = "NULL"
                                            item.SubItems(14).Text = "NULL"
                                            item.SubItems(15).Text = ""
                                        End If

                                        '20110818
                                        If iMax > 14 Then

                                            For ih = 15 To iMax
                                                '20130406
                                                .SubItems.Add(Trim(smS(ih)))
                                            Next
                                        End If
                                    End With
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, item)
                                End If

                                ' irecordscount counts data rows that got this far. It drives the
                                ' recap, the menu enabling, and the demo and license limits below.
                                irecordscount += 1

                                ' Each data row adds its count and samRecord 4, 25, 26 and 22 to
                                ' every level from 0 to 3, because each subtotal level resets
                                ' independently.
                                For J = 0 To 3
                                    stotals(J, 0) += 1
                                    stotals(J, 1) += samRecord(4)
                                    stotals(J, 2) += samRecord(25)
                                    stotals(J, 3) += samRecord(26)
                                    stotals(J, 4) += samRecord(22)
                                Next

                                dMonthly += samRecord(24)
                                dDaily += samRecord(24)

                                Dim s() As String
                                s = Split(samRecord(30))

                                ' sJVChoice 1 posts nothing per row. Choice 2 posts dMonthly as a
                                ' debit coded SD plus samRecord(9), choice 3 posts dDaily as a
                                ' credit coded SC plus samRecord(10), and choice 4 does both. Each
                                ' posted accumulator is zeroed, so under choices 2 to 4 it holds
                                ' only this row's amount, and a later SD or SC subtotal finds it
                                ' at zero.
                                Select Case sJVChoice
                                    Case "1"
                                    Case "2"
                                        If dMonthly = 0 Then Exit Select
                                        Dim sDRCode As String
                                        Dim sFrgAccount As String
                                        Dim sCC As String
                                        Dim sGLNo As String
                                        sDRCode = "SD" & Trim(samRecord(9))
                                        sCC = sPCC
                                        sGLNo = samRecord(2)
                                        Dim sKMon As String = "D"
                                        ' A negative monthly amount flips the debit to a credit
                                        ' and is posted as its absolute value; for example, -75 is
                                        ' posted as C 75.
                                        If dMonthly < 0 Then
                                            dMonthly = dMonthly * -1
                                            sKMon = "C"
                                        End If

                                        alKeepJV1.Add(Format(dMonthly, "#0.00"))
                                        alkeepJV2.Add(modfunAllocatePackJVArray(sDRCode, sCC, sGLNo, sKMon, dMonthly, sKMon))
                                        dMonthly = 0

                                    Case "3"
                                        If dDaily = 0 Then Exit Select
                                        Dim sDRCode As String
                                        Dim sFrgAccount As String
                                        Dim sCC As String
                                        Dim sGLNo As String
                                        sDRCode = "SC" & Trim(samRecord(10))
                                        sCC = sPCC
                                        sGLNo = samRecord(2)


                                        ' Credits start as C, and a negative dDaily posts as D;
                                        ' for example, -40 becomes D 40.
                                        Dim sKMon As String = "C"
                                        If dDaily < 0 Then
                                            dDaily = dDaily * -1
                                            sKMon = "D"
                                        End If
                                        alKeepJV1.Add(Format(dDaily, "#0.00"))
                                        alkeepJV2.Add(modfunAllocatePackJVArray(sDRCode, sCC, sGLNo, sKMon, dDaily, sKMon))
                                        dDaily = 0

                                    ' Both halves repeat the single-sided rules above and run
                                    ' independently, each skipped when its accumulator is zero.
                                    Case "4"
                                        If dMonthly <> 0 Then
                                            Dim sDRCode1 As String
                                            Dim sCC1 As String
                                            Dim sGLNo1 As String

                                            sDRCode1 = "SD" & Trim(samRecord(9))

                                            sCC1 = sPCC
                                            sGLNo1 = samRecord(2)

                                            Dim sKMon1 As String = "D"
                                            If dMonthly < 0 Then
                                                dMonthly = dMonthly * -1
                                                sKMon1 = "C"
                                            End If
                                            alKeepJV1.Add(Format(dMonthly, "#0.00"))
                                            alkeepJV2.Add(modfunAllocatePackJVArray(sDRCode1, sCC1, sGLNo1, sKMon1, dMonthly, sKMon1))
                                            dMonthly = 0

                                        End If
                                        If dDaily <> 0 Then
                                            Dim sDRCode1 As String
                                            Dim sCC1 As String
                                            Dim sGLNo1 As String
                                            sDRCode1 = "SC" & Trim(samRecord(10))

                                            sCC1 = sPCC
                                            sGLNo1 = samRecord(2)
                                            Dim sKMon
                                            sKMon = "C"
                                            If dDaily < 0 Then
                                                dDaily = dDaily * -1
                                                sKMon = "D"
                                            End If

                                            alKeepJV1.Add(Format(dDaily, "#0.00"))
                                            alkeepJV2.Add(modfunAllocatePackJVArray(sDRCode1, sCC1, sGLNo1, sKMon, dDaily, sKMon))

                                            dDaily = 0
                                        End If

                                End Select

                            Catch ex As Exception
                            End Try
                    End Select

                End If

                ' These stop checks run after every pasted row, accepted or not. More than 99
                ' error rows ends the import with a red message, and the recap below is then
                ' skipped.
                If iAmImportErrorCount > 99 Then
                    qsubImportErrorCountExceeded(99)
                    sRTB2 &= cmRed & cmBold & "ERROR COUNT EXCEEDED" & smFeed
                    sRTB2 &= "Please fix problem and import again." & smFeed
                    Exit Do
                End If

                ' In short-file mode the loop stops once irecordscount reaches ibShortCount. The
                ' limit message and the error flag are added only when the paste held more rows
                ' than the limit.
                If ModCustomer.bShortFile AndAlso irecordscount >= ibShortCount Then
                    If alPastedArray.Count > ibShortCount Then
                        sRTB2 &= cmRed & "Demo maximum count of " & ibShortCount & " records has been reached." & smFeed
                        bAmError = True
                    End If
                    Exit Do
                End If

                ' The license limit follows the same rule. For example, with a limit of 500, a
                ' 600-row paste shows the message, while a paste of exactly 500 rows stops
                ' silently.
                If irecordscount >= ModCustomer.imMaxImport Then
                    If alPastedArray.Count > ModCustomer.imMaxImport Then
                        sRTB2 &= cmRed & "License maximum number of " & Format(imMaxImport, "#,##0") & " records has been reached." & smFeed
                        sRTB2 &= smFeed
                        bAmError = True
                    End If
                    Exit Do
                End If

                ii = ii + 1

            Loop

            modLVDone(ListView1)


            If bmCancelPBar = False Then
                ' After an error overflow the recap is skipped entirely. Otherwise the error count
                ' is reported and reset to 0, so the later tests of iAmImportErrorCount in this
                ' block see 0.
                If iAmImportErrorCount > 99 Then
                Else
                    If iAmImportErrorCount > 0 Then
                        sRTB2 &= smFeed
                        sRTB2 &= cmRed & "Error rows count: " & iAmImportErrorCount & smFeed
                        iAmImportErrorCount = 0
                        sRTB2 &= smFeed
                    End If
                    sRTB2 &= "Recap:" & smFeed
                    If iRecordsImportCount = 0 Then
                        If iSTGTStart > 0 AndAlso ListView1.Items.Count > iSTGTStart Then
                            While iSTGTStart > 0
                                ListView1.Items(ListView1.Items.Count - 1).Remove()
                                iSTGTStart = iSTGTStart - 1
                            End While
                        End If


                    End If

                    ' Only level 1, the SD level, is shown as the closing totals row, so it covers
                    ' data rows after the last SD subtotal. The sums land in subitems 9, 13, 14
                    ' and 15, the same positions used by a data row.
                    For J = 1 To 1

                        Dim sDesc As String = "Totals: "
                        If stotals(J, 0) > 0 Then
                            Dim i As New ListViewItem("")
                            Dim sc As String = "Count " & Format(stotals(J, 0), "#,##0")
                            With i

                                .SubItems.Add(sDesc & " " & sc)
                                For k = 2 To 8
                                    .SubItems.Add("")
                                Next
                                .SubItems.Add("$" & Format(stotals(J, 1), "#,##0.00"))
                                For k = 1 To 3
                                    .SubItems.Add("")
                                Next
                                .SubItems.Add("$" & Format(stotals(J, 2), "#,##0.00"))
                                .SubItems.Add("$" & Format(stotals(J, 3), "#,##0.00"))
                                .SubItems.Add("$(" & Format(stotals(J, 4), "#,##0.00") & ")")

                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, i)
                        End If
                    Next

                    If irecordscount > 0 Then
                        ' alSTarray rows are listed only when there is more than one, each split
                        ' by cmChar into seven cells. The list is emptied whether or not it was
                        ' shown.
                        If (alSTarray.Count > 1) Then
                            Dim s() As String
                            For J = 0 To alSTarray.Count - 1
                                s = Split(alSTarray(J), cmChar)
                                Dim i As New ListViewItem("")
                                With i
                                    .SubItems.Add(s(0))
                                    .SubItems.Add(s(1))
                                    .SubItems.Add(s(2))
                                    .SubItems.Add(s(3))
                                    .SubItems.Add(s(4))
                                    .SubItems.Add(s(5))
                                    .SubItems.Add(s(6))

                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, i)
                            Next
                        End If
                        alSTarray = New ArrayList
                        sRTB2 &= cmBold & "Total OK Records Count: " & Format(irecordscount, "#,##0") & smFeed
                        ' The wording switches between singular and plural: 1 gives "1 row does
                        ' not", and 3 gives "3 rows do not".
                        If iMissingColumnHValue > 0 Then
                            If iMissingColumnHValue = 1 Then
                                sRTB2 &= Format(iMissingColumnHValue, "#0") & " row does not "
                            Else

                                sRTB2 &= Format(iMissingColumnHValue, "#0") & " rows do not "
                            End If

                            sRTB2 &= "have a value in column H Prop Acquisition Date." & smFeed
                        End If

                        sRTB2 &= "  Always verify the above OK Count agrees with worksheet records count.  A row without a column H Prop Acquisition Date is not considered to be a record and, if a record, will be excluded from the OK count." & smFeed

                        sRTB2 &= smFeed

                        If iSecondPeriodMonths > 1 Then
                            sRTB2 &= "Accumulated and Balances are ""as of"" ending month." & smFeed
                        End If
                        sRTB2 &= "Double click any row record to view its entire schedule." & smFeed

                        ' bAmError is set by error rows and by the demo or license limits, so this
                        ' note and the error row appear for any of them.
                        If bAmError And iAmImportErrorCount = 0 Then
                            sRTB2 &= cmRed & "Please note above error(s)." & smFeed
                        End If

                        If bAmError = True Then
                            Dim i As New ListViewItem("")
                            i.SubItems.Add("Error(s) see above")
                            For J = 2 To ListView1.Columns.Count - 1
                                i.SubItems.Add(" ")
                            Next
                            i.UseItemStyleForSubItems = False
                            i.SubItems(0).BackColor = ModColor.FColors.LblError.BackColor
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, i)
                        End If
                    Else
                        sRTB2 &= cmRed & "No records detected." & smFeed
                    End If

                    If iAmImportErrorCount > 0 Then
                        sRTB2 &= cmRed & "Error rows count: " & iAmImportErrorCount & smFeed
                    End If

                    '20130428
                    If irecordscount > 0 Then
                        ' The two menus are enabled only when at least one data record was
                        ' counted, and nothing here disables them.
                        mMenuF2.Enabled = True
                        mMenuF3.Enabled = True
                    End If

                End If
            Else
                sRTB2 &= "Process was canceled." & smFeed

            End If
        Else
            sRTB2 &= "No records were imported." & smFeed
        End If

        ' alGraph is rebuilt on each run. Its first row, tagged C, is the header; one row tagged 1
        ' follows per data record, then a T totals row.
        alGraph = New ArrayList

        Dim bDoGraph As Boolean = True


        Dim smsqrTag As String = ""
        bDoGraph = True
        If bmCancelPBar = False Then
            If almRecords.Count > 0 Then
                Dim I As Integer
                qsubPBar(0, almRecords.Count, "Creating Graph values ....")
                ' Fields in a graph row are joined by cmChar. The field after the tag holds
                ' backslash-joined label parts, and the later fields hold the description, the
                ' count and the measures.
                sKeepGraph = "C" & cmChar
                If smUSCchoice = "16" Then
                    sKeepGraph &= ListView1.Columns(4).Text & " (mmyy)"
                Else
                    sKeepGraph &= "Maturity (mmyy)"
                End If
                saFName(27) = "Months Taken"
                saShortFName(27) = saFName(27)
                saFType(27) = "N"

                saFName(28) = "Months Remaining"
                saShortFName(28) = saFName(28)
                saFType(28) = "N"

                saFName(29) = "Months Past"
                saShortFName(29) = saFName(29)

                saFType(29) = "N"

                sKeepGraph &= "\" & saFName(3) & " (mmyy)"

                sKeepGraph &= "\" & "Description"

                sKeepGraph &= "\" & "GL Debit" & "\" & "GL Credit" & "\" & "Row"

                sKeepGraph &= "\" & saFName(27)
                sKeepGraph &= "\" & saFName(28)
                sKeepGraph &= "\" & saFName(29)

                sKeepGraph &= "\" & (saFName(7))
                Try
                    If iCodeColumns > 0 Then
                        For J = 1 To iCodeColumns
                            sKeepGraph &= "\" & sCodeColumnNames(J)
                        Next
                    End If
                Catch
                End Try

                sKeepGraph &= cmChar & "Desc" & cmChar & "Count" & cmChar
                sKeepGraph &= saFName(4)

                sKeepGraph &= cmChar & ListView1.Columns(5).Text
                sKeepGraph &= cmChar & ListView1.Columns(6).Text
                sKeepGraph &= cmChar & ListView1.Columns(7).Text
                alGraph.Add(sKeepGraph)
                If bDoGraph = True Then
                    qsubPBar(-1, almRecords.Count, "Creating general ledger postings by account number")

                    ' qfunBumpPbar is recomputed for every record here; the progress and cancel
                    ' checks otherwise work as in the import loop.
                    For I = 0 To almRecords.Count - 1
                        If (I + 1) Mod qfunBumpPbar(almRecords.Count) = 0 Then
                            qsubPBar(I + 1, 0, " ")
                            If bmCancelPBar = True Then
                                modLVKill()
                                Exit For
                            End If
                        End If
                        modUnpack(almRecords(I))
                        ' Subtotal, SKIP and ERROR records are left unchanged. Every other record
                        ' has its debit and credit numbers resolved and gets a graph row.
                        Select Case UCase(samRecord(1))
                            Case "ST", "SD", "SC", "GT", "SKIP", "ERROR"
                            Case Else
                                Try

                                    ' samRecord(9) and samRecord(10) hold indexes into alDebit and
                                    ' alCredit. An index within range becomes that entry's text,
                                    ' and anything else becomes the literal "GL Debit" or "GL
                                    ' Credit"; for example, 1 with three SD subtotals becomes the
                                    ' second SD entry. Repacking writes the resolved text back
                                    ' into almRecords.
                                    Dim iDB As Integer = samRecord(9)
                                    samRecord(9) = "GL Debit"
                                    If alDebit.Count > 0 Then
                                        If iDB < alDebit.Count Then
                                            samRecord(9) = alDebit(iDB)
                                        End If
                                    End If

                                    iDB = samRecord(10)
                                    samRecord(10) = "GL Credit"
                                    If alCredit.Count > 0 Then
                                        If iDB < alCredit.Count Then
                                            samRecord(10) = alCredit(iDB)
                                        End If
                                    End If
                                    almRecords(I) = modPack()

                                    ' Label parts are joined with backslashes, so backslashes
                                    ' inside the description and GL texts are first replaced with
                                    ' smsquare. Code columns come from samRecord(13) split on
                                    ' backslash: empty values show as <blank value>, and positions
                                    ' past the end are omitted.
                                    sKeepGraph = "1" & cmChar
                                    sKeepGraph &= samRecord(12)
                                    sKeepGraph &= "\" & samRecord(3)
                                    sKeepGraph &= "\" & samRecord(2).Replace("\", smsquare) 'description
                                    sKeepGraph &= "\" & samRecord(9).Replace("\", smsquare) & "\" & samRecord(10).Replace("\", smsquare)

                                    sKeepGraph &= "\" & samRecord(16)

                                    sKeepGraph &= "\" & samRecord(27) & "\" & samRecord(28) & "\" & samRecord(29)

                                    If smUSCchoice = "16" Then
                                        sKeepGraph &= "\" & samRecord(7)
                                    Else
                                        sKeepGraph &= "\" & samRecord(7)
                                    End If

                                    If iCodeColumns > 0 Then
                                        Dim gsma() As String = Split(samRecord(13), "\")
                                        Try
                                            For K = 0 To iCodeColumns - 1
                                                If K <= UBound(gsma) Then
                                                    If gsma(K) = "" Then
                                                        gsma(K) = "<blank value>"
                                                    End If
                                                    sKeepGraph &= "\" & gsma(K)
                                                End If
                                            Next
                                        Catch
                                        End Try
                                    End If

                                    sKeepGraph &= cmChar & "More Desc" & cmChar & "1" & cmChar
                                    sKeepGraph &= samRecord(4)
                                    sKeepGraph &= cmChar & samRecord(24)
                                    sKeepGraph &= cmChar & samRecord(25)
                                    sKeepGraph &= cmChar & samRecord(26)

                                    alGraph.Add(sKeepGraph)

                                Catch
                                End Try
                        End Select

                    Next

                    ' Unless sJVChoice is 1, each posting is unpacked and, if its GL number is SD
                    ' or SC followed by an index, resolved through alDebit or alCredit and then
                    ' repacked. Numbers of two characters or fewer are left unchanged. The Try
                    ' wraps the whole loop, so one non-numeric suffix stops resolution of every
                    ' remaining posting.
                    qsubPBar(-1, alkeepJV2.Count, "Creating Journal Subtotals")
                    If Not sJVChoice = "1" Then
                        If alkeepJV2.Count > 0 Then
                            Try
                                Dim xyz As Double = 0
                                For J = 0 To alkeepJV2.Count - 1
                                    xyz += 1
                                    If xyz Mod qfunBumpPbar(alkeepJV2.Count) = 0 Then

                                        qsubPBar(J, 0, "")
                                        If bmCancelPBar = True Then
                                            modLVKill()
                                            Exit For
                                        End If
                                    End If
                                    modsubAllocateUnpackJVArray(alkeepJV2(J))
                                    If Len(smJVGLNumber) > 2 Then
                                        Dim imm As Integer = 0
                                        If smJVGLNumber.Substring(0, 2) = "SD" Then
                                            imm = smJVGLNumber.Substring(2)
                                            If alDebit.Count > 0 Then
                                                If imm < alDebit.Count Then
                                                    smJVGLNumber = alDebit(imm)
                                                End If
                                            End If

                                        ElseIf smJVGLNumber.Substring(0, 2) = "SC" Then
                                            imm = smJVGLNumber.Substring(2)
                                            If alCredit.Count > 0 Then
                                                If imm < alCredit.Count Then
                                                    smJVGLNumber = alCredit(imm)
                                                End If
                                            End If

                                        End If

                                        ' Example: SD2 takes alDebit(2), and the part after smdot,
                                        ' that subtotal's samRecord(2), becomes the GL number.
                                        ' Text without smdot is kept whole.
                                        Dim ssmma() As String = Split(smJVGLNumber, smdot)
                                        If UBound(ssmma) > 0 Then
                                            smJVGLNumber = ssmma(1)
                                        End If

                                        alkeepJV2(J) = modfunAllocateReturnNormalPackedStuff()
                                    End If

                                Next

                            Catch
                            End Try
                        End If
                    End If


                End If
                ' A totals row is added only when at least two data rows follow the header. Its
                ' count is alGraph.Count - 1, so a header plus three rows gives 3; with one data
                ' row or none, alGraph is emptied.
                If alGraph.Count > 2 Then

                    'Totals
                    sKeepGraph = ("T" & cmChar & "Totals" & cmChar & cmChar)
                    sKeepGraph &= alGraph.Count - 1 & cmChar

                    alGraph.Add(sKeepGraph)
                Else
                    alGraph = New ArrayList
                End If
                ' Cleared only after both the records and the postings have been resolved against
                ' them.
                alDebit = New ArrayList
                alCredit = New ArrayList
            End If
        End If

        ' On cancel, the list is cleared down to a single Canceled item, alGraph and almRecords
        ' are emptied so nothing partial remains, and the recap becomes canceled.
        If bmCancelPBar = True Then

            sRTB2 = "canceled" & smFeed
            ModInvokeDelegates.ModInvokeListViewItemsClear(ListView1)

            Dim item As New ListViewItem("Canceled")
            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, item)
            alGraph = New ArrayList
            almRecords = New ArrayList
        End If
        ' The recap is shown, and the date restore below undoes the second-pass date shift.
        ' EndUpdate then pairs with the BeginUpdate at the start.
        ModInvokeDelegates.ModInvokeCreateRichTextBox(Me.RTB2, True, sRTB2)

        sCalcDate = smCalcDateWas
        amCF(1) = smCalcDateWas
        amCF(2) = smCalcDateWas
        ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)

        ListView1.Refresh()

    End Sub

End Class
