' Fills ListView1 from the cmChar-separated rows in alPastedArray and builds the recap text, graph
' lines and journal entries that go with them. Each row goes through pfunIsSamRecordOkayForPPQ,
' which loads samRecord; accepted rows are packed into almRecords and shown as data, error, blank
' or subtotal rows, with running sums kept per subtotal level. On a second pass, sCalcDate moves
' forward by iSecondPeriodMonths, and each record's accumulated and balance figures are rebased on
' values stored per row in alPass1Interest during the first pass, matched by position in
' alReDoArray. After the loop, the SD/SC placeholders that data rows and journal entries carry are
' resolved against the alDebit/alCredit labels gathered from subtotal rows, and sCalcDate is
' restored.
Partial Public Class FormVALREREL18

   Inherits MasterForm
   ''' <summary>
   ''' ListView1 needs at least seventeen columns, because columns 0 through 16 are written by
   ''' index; alPastedArray must already hold the rows, one cmChar-separated string per row.
   ''' </summary>
   Private Sub psubFillListViewForPPQ()

      ' Starts false so the first SKIP row is listed as a blank row; the SKIP branch clears it
      ' again after every SKIP row, so only a flag raised during that row's validation hides it.
      bThisWasAHeaderRow = False

      ' Field 26 gets its label in both saFName and ModCustomer.saShortFName; each rename below
      ' keeps the two arrays in step.
      saFName(26) = "$Balance"
      ModCustomer.saShortFName(26) = saFName(26)

      iCountOfMethod6RecordsFinalizedBySystem = 0
      iRecordsWereSwitched = 0
      ' In totals-only mode, only the first data row is listed as a sample, while every data row
      ' still feeds the sums and journal entries.
      If bAlwaysDoTotalsOnly Then
         bDoTotalsOnly = True
      Else
         bDoTotalsOnly = False
      End If

      ' First index of alPastedArray the main loop reads; it becomes 1 when row 0 is taken as a
      ' header, and the value 1 also turns on the removal of trailing blank rows after the loop.
      Dim irow As Integer = 0
      iActualImportedRecords = 0

      Me.Cursor = Cursors.WaitCursor

      bBlankRowsWerePasted = False

      Dim bErrorsInData As Boolean = False

      Dim x As Integer

      With ListView1

         ' Paired with ModInvokeListViewEndUpdate near the end of the method; every path,
         ' including cancel and the early Exit For cases, falls through to that call.
         ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)

         modLVStart()

         ' Index 0 stays unused; slots 1 to 4 get default names MyCode1 to MyCode4 and label
         ' ListView columns 8 to 11 until a header row replaces them.
         ReDim sCodeColumnNames(4)
         For x = 1 To 4
            sCodeColumnNames(x) = "MyCode" & x
            .Columns(7 + x).Text = sCodeColumnNames(x)
         Next

         Dim msg As String = "Calculating records for "

         ' Called with -1 and the row count to start the bar; inside the loop it is called with a
         ' position and 0.
         qsubPBar(-1, alPastedArray.Count, msg & Format(alPastedArray.Count, "#,##0") & " rows ....")

         ' These lists are recreated empty on every call, so nothing carries over from an earlier
         ' fill.
         almJVLineAmounts = New ArrayList
         almJVArray = New ArrayList
         almMethods = New ArrayList
         almCostCenters = New ArrayList

         ' Running amounts for the upload journal: daccumulated and ddeferred grow with each data
         ' row's field 24, and dbalance collects what SC and SD markers post.
         Dim dbalance As Double = 0.0
         Dim daccumulated As Double = 0.0
         Dim ddeferred As Double = 0.0
         ' alKeepJV1 and alkeepJV2 grow together: alKeepJV1 holds the formatted amount and
         ' alkeepJV2 the packed entry at the same index.
         alKeepJV1 = New ArrayList
         alkeepJV2 = New ArrayList
         Dim sLinePassed As String = ""
         Dim sGraphTopHeaders As String = ""
         sRTB2 = ""
         Dim lvi As ListViewItem
         ' The first index is the subtotal level (0 SC, 1 SD, 2 ST, 3 GT); the second holds 0 the
         ' row count, 1 the sum of field 4, and 2 to 4 the sums of fields 24 to 26.
         Dim unittakendbalancesum(3, 6) As Double
         ' Per level, slots 1 to 3 sum the three backslash-separated parts of field 11 for rows
         ' whose first part is not zero.
         Dim unittakenaccumulatedsum(3, 3) As Double
         Dim almDetailRows As New ArrayList
         sCellTitle = "Imported rows"
         irecordscount = 0

         iAmImportErrorCount = 0

         ' Holds the date to put back into sCalcDate and amCF at the end, so the second-pass shift
         ' below does not outlive this call.
         Dim scalcdateorig As String = sCalcDate

         If alPastedArray.Count > 0 Then

            ' The picker date, converted to month-day-year text, becomes the calculation date and
            ' the new restore point.
            sCalcDate = ChangeToMDY(DP1.Value.ToShortDateString)

            sWasDate = sCalcDate

            scalcdateorig = sCalcDate

            .Columns(5).Text = modfunGetAlphaMonthTickYear(sCalcDate)
            Dim iwith As Integer = 0

            Dim ipastestartrow As Integer = 1
            Dim icopystartrow As Integer = 0

            ' A first pass starts alPass1Interest empty; a second pass keeps it, because it holds
            ' the first pass's figures for each row.
            If Not bThisIsSecondPass Then
               alPass1Interest = New ArrayList
            Else
               ' The day is replaced with 15 (keeping "MM/" and "/yyyy" from a "MM/dd/yyyy"
               ' string), and the date is moved by iSecondPeriodMonths - 1, so a one-month period
               ' passes an offset of zero; day 15 exists in every month.
               Dim aa As Date = modAddTime(modGetDate(sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5), True), iSecondPeriodMonths - 1, 1)
               sCalcDate = ChangeDateToMDY(aa)
               ' Both amCF slots carry the shifted date while rows are calculated; they are reset
               ' to scalcdateorig at the end.
               amCF(1) = sCalcDate
               amCF(2) = sCalcDate
               ' The header reads start month, dash, end month, then the month count; for example,
               ' with iSecondPeriodMonths of 3 it ends in "(3mos)". A single month keeps the plain
               ' month label.
               Dim s As String = modFunGetAlphaMonth(scalcdateorig) & "-" & modfunGetAlphaMonthTickYear(sCalcDate)
               s = s & "(" & iSecondPeriodMonths & "mos)"
               If iSecondPeriodMonths > 1 Then .Columns(5).Text = s
            End If
            ' The units column header is the period label from column 5 with "Units" appended, so
            ' it follows any second-pass rename.
            .Columns(13).Text = .Columns(5).Text & "Units"

            sSingleWorksheetName = ""
            soldWorksheetName = "PriorWorksheetName"

            ' sRTB2 collects the whole recap and is written to RTB2 only once, near the end of the
            ' method.
            sRTB2 = "Imported Rows count: " & Format(alPastedArray.Count, "#,##0") & smFeed

            ' Each entry is file name, cmChar, sheet name. The file line is written for the first
            ' entry, or for every entry when multiple files are allowed; sSingleWorksheetName ends
            ' as the last sheet's name, and entries too short to split are skipped by the empty
            ' Catch.
            If alExcelFileNamesAndSheets.Count > 0 Then
               .Columns(15).Text = "Sheet Name"
               .Columns(16).Text = "Sheet Row"
               For ictr As Integer = 0 To alExcelFileNamesAndSheets.Count - 1
                  Try
                     Dim aSplit() As String = Split(alExcelFileNamesAndSheets(ictr), cmChar)
                     If ictr = 0 Or bmOkayToImportMultipleFiles Then
                        sRTB2 &= "File:" & smFeed
                        sRTB2 &= aSplit(0) & smFeed
                     End If
                     sRTB2 &= "     Sheet: " & aSplit(1) & smFeed
                     sSingleWorksheetName = aSplit(1)
                  Catch ex As Exception
                  End Try
               Next
            Else
               ' Pasted data has no sheet source, so the sheet name and row columns get blank
               ' headers.
               .Columns(15).Text = ""
               .Columns(16).Text = ""
               sSingleWorksheetName = "Pasted"
            End If
            sRTB2 &= smFeed

            ' ipastestartrow ends as 1 on every path through this block; it is added to L1 so
            ' validation receives 1-based row numbers.
            ipastestartrow = 1
            Try
               ipastestartrow = CInt(TboxCopyRow.Text)
               ipastestartrow = 1
            Catch
               ipastestartrow = 1
            End Try

            irow = 0

            ' A copy-row setting of "1" treats row 0 as a possible header. The loop then starts at
            ' 1, and row 0 still gets an alReDoArray entry and a placeholder alPass1Interest entry
            ' so both lists stay index-aligned.
            If Trim(TboxCopyRow.Text) = "1" Then
               ' A single pasted row is never taken as a header; irow stays 0 and the row is
               ' processed as data.
               If alPastedArray.Count > 1 Then
                  irow = 1
                  ipastestartrow = 1
                  alReDoArray.Add(alPastedArray(0))
                  alPass1Interest.Add("0.00\0.00")
                  ' Row 0 is validated anyway; if it yields anything but ERROR or SKIP,
                  ' bFirstRowPastedOkay is set and the header parsing below is skipped.
                  If pfunIsSamRecordOkayForPPQ(0, alPastedArray(0)) Then
                     Dim ts As String = UCase(samRecord(1))
                     Select Case ts
                        Case "ERROR", "SKIP"
                        Case Else
                           bFirstRowPastedOkay = True
                     End Select
                  End If
               End If
               ' Header fields are read by position from row 0: 0 title, 1 begin-date label, 2
               ' amount label, 3 term or maturity label, 4 to 7 code column names, 11 units label.
               ' A row too short for any index stops parsing through the empty Catch.
               If Not bFirstRowPastedOkay Then
                  Try
                     Dim aa() As String = Split(alPastedArray(0), cmChar)
                     If aa(0) <> "" Then sCellTitle = "Header: " & Trim(aa(0))
                     sUnitsA = "TotalUnits"
                     ' The units label falls back to "TotalUnits" when the header has fewer than
                     ' twelve fields.
                     If UBound(aa) >= 11 + iwith Then
                        sUnitsA = aa(11 + iwith)
                     End If
                     saFName(11) = sUnitsA
                     ModCustomer.saShortFName(11) = saFName(11)

                     saFName(9) = "GL Debit"
                     saFName(10) = "GL Credit"
                     ' Field 24 takes the period label already set on column 5 and is typed as
                     ' money.
                     saFName(24) = .Columns(5).Text
                     ModCustomer.saShortFName(24) = saFName(24)
                     saFType(24) = "M"

                     Dim sbegin As String
                     sbegin = "Begin Date"
                     saFName(3) = sbegin
                     ModCustomer.saShortFName(3) = saFName(3)
                     ' The begin label is taken from the header unless it is blank or reads
                     ' "BEGINDATE" in any case; for example, "BeginDate" keeps the default "Begin
                     ' Date".
                     If UBound(aa) >= 1 + iwith Then
                        If aa(1 + iwith) <> "" Then
                           If UCase(aa(1 + iwith)) <> "BEGINDATE" Then
                              sbegin = CStr(aa(1 + iwith))
                           End If
                        End If
                     End If
                     .Columns(2).Text = sbegin
                     saFName(3) = sbegin
                     ModCustomer.saShortFName(3) = sbegin
                     saFType(3) = "D"

                     Dim samount As String
                     samount = "Amount"
                     If UBound(aa) >= 2 + iwith Then
                        If aa(2 + iwith) <> "" Then
                           samount = CStr(aa(2 + iwith))
                        End If
                     End If
                     .Columns(3).Text = samount
                     saFName(4) = samount
                     ModCustomer.saShortFName(4) = samount
                     saFType(4) = "M"

                     saFName(7) = "Term"

                     Dim sterm As String
                     sterm = "Term"
                     saFName(12) = "Maturity Date"
                     ' With smUSCchoice "16", header field 3 renames the maturity date field
                     ' saFName(12) and column 4 stays "Term"; otherwise it renames column 4 and
                     ' saFName(12) stays "Maturity Date".
                     If smUSCchoice = "16" Then
                        If UBound(aa) >= 3 + iwith Then
                           If aa(3 + iwith) <> "" Then
                              saFName(12) = CStr(aa(3 + iwith))
                           End If
                        End If
                     Else
                        If UBound(aa) >= 3 + iwith Then
                           If aa(3 + iwith) <> "" Then
                              sterm = CStr(aa(3 + iwith))
                           End If
                        End If
                     End If
                     .Columns(4).Text = sterm
                     saFType(12) = "D"
                     saFType(7) = "N"

                     ModCustomer.saShortFName(12) = saFName(12)
                     ModCustomer.saShortFName(7) = saFName(7)

                     iCodeColumns = 0

                     ' Each extra header field from index 4 to 7 adds one code column; for
                     ' example, UBound 5 gives two, named from aa(4) and aa(5) on columns 8 and 9.
                     ' A blank name blanks the column header but leaves the default MyCode name in
                     ' sCodeColumnNames.
                     If UBound(aa) >= 4 + iwith Then
                        iCodeColumns += 1
                        If Trim(aa(3 + iCodeColumns + iwith)) <> "" Then
                           sCodeColumnNames(iCodeColumns) = aa(3 + iCodeColumns + iwith)
                        End If
                        .Columns(7 + iCodeColumns).Text = aa(3 + iCodeColumns + iwith)
                        If UBound(aa) >= 5 + iwith Then
                           iCodeColumns += 1
                           If Trim(aa(3 + iCodeColumns + iwith)) <> "" Then
                              sCodeColumnNames(iCodeColumns) = aa(3 + iCodeColumns + iwith)
                           End If
                           .Columns(7 + iCodeColumns).Text = aa(3 + iCodeColumns + iwith)
                           If UBound(aa) >= 6 + iwith Then
                              iCodeColumns += 1
                              If Trim(aa(3 + iCodeColumns + iwith)) <> "" Then
                                 sCodeColumnNames(iCodeColumns) = aa(3 + iCodeColumns + iwith)
                              End If
                              .Columns(7 + iCodeColumns).Text = aa(3 + iCodeColumns + iwith)
                              If UBound(aa) >= 7 + iwith Then
                                 iCodeColumns += 1
                                 If Trim(aa(3 + iCodeColumns + iwith)) <> "" Then
                                    sCodeColumnNames(iCodeColumns) = aa(3 + iCodeColumns + iwith)
                                 End If
                                 .Columns(7 + iCodeColumns).Text = aa(3 + iCodeColumns + iwith)
                              End If
                           End If
                        End If
                     End If
                     ' On this path, the detail and graph code below treat all four code slots as
                     ' present, whatever the header held.
                     iCodeColumns = 4
                  Catch
                  End Try
               End If
            End If

            Try
               ' When no header was parsed, column 12 shows whatever sUnitsA already held.
               .Columns(12).Text = sUnitsA
            Catch
            End Try

            ' Counts blank SKIP rows listed since the last data, error or subtotal row when a
            ' header row was used, so trailing blank rows can be removed after the loop.
            icopystartrow = 0

            Dim litotrows As Double
            Dim i2 As Integer
            Dim L1 As Integer

            ' SD and SC subtotal rows add labels here in the order they appear; data rows and
            ' journal entries later look them up by index.
            alDebit = New ArrayList
            alCredit = New ArrayList

            ' Progress and cancel are checked every litotrows rows, at the interval qfunBumpPbar
            ' returns for this row count.
            litotrows = qfunBumpPbar(alPastedArray.Count)
            For L1 = irow To alPastedArray.Count - 1

               If (L1 + 1) Mod litotrows = 0 Then
                  qsubPBar(L1 + 1, 0, " ")
                  If bmCancelPBar Then
                     modLVKill()
                     Exit For
                  End If
               End If

               ' Validation loads samRecord, sdesc0 and sdesc1 for this row; a row that fails
               ' counts as an import error and adds nothing to the lists.
               If pfunIsSamRecordOkayForPPQ(L1 + ipastestartrow, alPastedArray(L1)) Then

                  ' Cancel is checked again after validation, so a cancel during a long row stops
                  ' before the row is stored.
                  If bmCancelPBar Then
                     modLVKill()
                     Exit For
                  End If

                  ' Every accepted row is appended, so alReDoArray.Count - 1 is this row's
                  ' position, which the second pass uses to find its first-pass figures.
                  alReDoArray.Add(alPastedArray(L1))

                  almRecords.Add(modPack())

                  If Not bThisIsSecondPass Then
                     Try
                        Dim sinterestpartone As String
                        ' The stored pair is field 25 minus field 24, then parts 1 and 2 of field
                        ' 11 added; for example, 1,000.00 and 250.00 with parts 40.00 and 100.00
                        ' store "750.00\140.00". Non-numeric fields store "0.00\0.00", keeping one
                        ' entry per row.
                        sinterestpartone = Format(CDec(samRecord(25)) - CDec(samRecord(24)), "#,##0.00")
                        Dim aspl() As String = Split(samRecord(11), "\")
                        Dim sinterestparttwo As String
                        sinterestparttwo = Format(CDec(aspl(2)) + CDec(aspl(1)), "#,##0.00")
                        alPass1Interest.Add(sinterestpartone & "\" & sinterestparttwo)
                     Catch
                        alPass1Interest.Add("0.00\0.00")
                     End Try
                  Else
                     Try
                        ' The row's first-pass pair is found by position, so both passes must see
                        ' the same rows in the same order.
                        Dim aZF() As String = Split(alPass1Interest(alReDoArray.Count - 1), "\")
                        Dim dofaccum As Decimal = 0
                        dofaccum = CDec(aZF(0))
                        Dim dforaccum As Decimal = 0
                        ' Field 24 becomes this pass's field 25 minus the stored first part; for
                        ' example, 1,300.00 against a stored 750.00 gives 550.00.
                        dforaccum = CDec(samRecord(25))
                        dforaccum = dforaccum - CDec(dofaccum)
                        samRecord(24) = Format(dforaccum, "#,##0.00")

                        Dim iloadfromaccum As Decimal = 0
                        iloadfromaccum = CDec(aZF(1)) ' balance
                        aZF = Split(samRecord(11), "\")
                        ' Part 1 of field 11 becomes the stored second part minus this pass's part
                        ' 2; for example, 140.00 - 60.00 gives 80.00. The record is repacked so
                        ' almRecords keeps the rebased values; any failure leaves the record as
                        ' first calculated.
                        aZF(1) = Format(iloadfromaccum - CDec(aZF(2)), "#,##0.00")
                        samRecord(11) = Join(aZF, "\")
                        almRecords(almRecords.Count - 1) = modPack()
                     Catch
                     End Try
                  End If

                  ' Validation labels each row in field 1: ERROR, SKIP, NEWHEADER, a subtotal
                  ' marker, or anything else for a data row.
                  Select Case UCase(samRecord(1))
                     Case "ERROR"

                        ' An error row is listed with only its first cell in the error color,
                        ' padded with blanks to the column count, and it ends any run of trailing
                        ' blank rows.
                        lvi = New ListViewItem(sdesc0)
                        lvi.UseItemStyleForSubItems = False
                        lvi.SubItems(0).BackColor = FColors.LblError.BackColor
                        With lvi
                           .SubItems.Add(sdesc1)
                           .SubItems.Add("")
                           .SubItems.Add("")
                           .SubItems.Add("")
                           .SubItems.Add(samRecord(1) & " see list")
                           .SubItems.Add("")
                           .SubItems.Add("")
                           While lvi.SubItems.Count < ListView1.Columns.Count
                              .SubItems.Add("")
                           End While
                        End With
                        modLVAdd(ListView1, lvi)

                        iAmImportErrorCount += 1
                        bErrorsInData = True
                        icopystartrow = 0

                     Case "SKIP"
                        ' A blank row is listed unless validation flagged it as a header; it
                        ' counts toward trailing-blank removal only when a header row was used.
                        If Not bThisWasAHeaderRow Then
                           bBlankRowsWerePasted = True
                           lvi = New ListViewItem(sdesc0)
                           With lvi
                              .SubItems.Add(sdesc1)
                              .SubItems.Add("")
                              .SubItems.Add("")
                              .SubItems.Add("")
                              .SubItems.Add("")
                              .SubItems.Add("")
                              .SubItems.Add("")
                              While lvi.SubItems.Count < ListView1.Columns.Count
                                 .SubItems.Add("")
                              End While
                           End With
                           modLVAdd(ListView1, lvi)
                           If irow = 1 Then
                              icopystartrow += 1
                           End If
                        End If
                        bThisWasAHeaderRow = False


                     ' Adds nothing to the list and leaves the trailing-blank count unchanged.
                     Case "NEWHEADER"
                        ' nothing special

                     Case "ST", "GT", "SD", "SC"

                        ' The level picks which sums the marker row shows. Every data row adds to
                        ' all four levels, and the marker zeroes only its own level, so each
                        ' marker shows the rows since the previous marker of the same kind.
                        Dim lvicomponents As Integer = 0
                        Dim bgcolor As Color = Color.White

                        Select Case UCase(samRecord(1))
                           Case "SC"
                              lvicomponents = 0
                              bgcolor = ModColorST2
                           Case "SD"
                              lvicomponents = 1
                              bgcolor = ModColorST1
                           Case "ST"
                              lvicomponents = 2
                              bgcolor = ModColorST4
                           Case "GT"
                              lvicomponents = 3
                              bgcolor = ModColorST3
                        End Select

                        Select Case UCase(samRecord(1))
                           Case "SD"
                              ' The label is field 2, a space, field 15, smdot, then field 2
                              ' again; for example, code X with GL Y gives "X Y" smdot "X". The
                              ' journal pass later keeps the part after smdot.
                              alDebit.Add(samRecord(2) & " " & samRecord(15) & smdot & samRecord(2))
                           Case "SC"
                              alCredit.Add(samRecord(2) & " " & samRecord(15) & smdot & samRecord(2))
                        End Select

                        ' Subtotal rows also set bBlankRowsWerePasted.
                        bBlankRowsWerePasted = True

                        lvi = New ListViewItem(sdesc0)
                        With lvi
                           .BackColor = bgcolor

                           .SubItems.Add(Trim(samRecord(1)) & " " & _
                           Trim(samRecord(2)) & " " & Trim(samRecord(15)))

                           .SubItems.Add("Count: " & Format(unittakendbalancesum(lvicomponents, 0), "#,##0"))

                           .SubItems.Add(Format(unittakendbalancesum(lvicomponents, 1), "#,##0.00"))

                           .SubItems.Add("")

                           .SubItems.Add(Format(unittakendbalancesum(lvicomponents, 2), "#,##0.00"))

                           .SubItems.Add(Format(unittakendbalancesum(lvicomponents, 3), "#,##0.00"))

                           .SubItems.Add(Format(unittakendbalancesum(lvicomponents, 4), "#,##0.00"))

                           .SubItems.Add(" ")
                           .SubItems.Add(" ")
                           .SubItems.Add(" ")
                           .SubItems.Add(" ")
                           ' The accumulated parts appear only when the level's first part sum is
                           ' positive; otherwise those three cells are blank.
                           If unittakenaccumulatedsum(lvicomponents, 1) > 0 Then
                              .SubItems.Add(Format(unittakenaccumulatedsum(lvicomponents, 1), "#,##0.00"))
                              .SubItems.Add(Format(unittakenaccumulatedsum(lvicomponents, 2), "#,##0.00"))
                              .SubItems.Add(Format(unittakenaccumulatedsum(lvicomponents, 3), "#,##0.00"))
                           Else
                              .SubItems.Add(" ")
                              .SubItems.Add(" ")
                              .SubItems.Add(" ")
                           End If

                           .SubItems.Add(" ")
                           .SubItems.Add(" ")

                        End With

                        ModListView.modLVAdd(ListView1, ModListView.pfunLVBlue(lvi, 5, "3", False))

                        ' Zeroing after display starts the next run for this level.
                        unittakendbalancesum(lvicomponents, 0) = 0
                        unittakendbalancesum(lvicomponents, 1) = 0
                        unittakendbalancesum(lvicomponents, 2) = 0
                        unittakendbalancesum(lvicomponents, 3) = 0
                        unittakendbalancesum(lvicomponents, 4) = 0

                        unittakenaccumulatedsum(lvicomponents, 1) = 0
                        unittakenaccumulatedsum(lvicomponents, 2) = 0
                        unittakenaccumulatedsum(lvicomponents, 3) = 0

                        ' For upload, an SC marker posts the negated accumulated amount and an SD
                        ' marker posts the deferred amount; each is added to dbalance and zeroed.
                        ' With sJVChoice 2 or 4, ddeferred is already zeroed after each data row,
                        ' so an SD marker finds nothing to post; the same holds for daccumulated
                        ' with 3 or 4.
                        If bmUpload Then
                           Select Case UCase(samRecord(1))
                              Case "SC", "SD"

                                 Dim dtransaction As Double = 0.0
                                 Select Case UCase(samRecord(1))
                                    Case "SC"
                                       dtransaction = daccumulated * -1
                                       daccumulated = 0.0
                                       dbalance += dtransaction
                                    Case "SD"
                                       dtransaction = ddeferred
                                       ddeferred = 0.0
                                       dbalance += dtransaction
                                    Case "GT"
                                       dtransaction = dbalance
                                       dbalance = 0.0
                                 End Select
                                 ' Zero amounts add no entry. A negative amount becomes a credit
                                 ' of its absolute value; for example, an accumulated 120.50 at an
                                 ' SC marker gives -120.50, posted as C 120.50.
                                 If dtransaction <> 0.0 Then

                                    Dim stypeofjv As String
                                    stypeofjv = "D"
                                    If dtransaction < 0.0 Then
                                       stypeofjv = "C"
                                       dtransaction = dtransaction * -1
                                    End If

                                    ' Upload entries use the row's own key, field 14, GL field 15
                                    ' and the marker text; these GL numbers are not SD/SC index
                                    ' placeholders.
                                    Dim stransubaccountkey As String = Trim(samRecord(2))
                                    Dim sTran As String = samRecord(14)
                                    Dim stranGL As String = samRecord(15)
                                    Dim stranclm1 As String = samRecord(1)

                                    alKeepJV1.Add(Format(dtransaction, "#0.00"))
                                    alkeepJV2.Add(modfunAllocatePackJVArray( _
                                       stransubaccountkey, sTran, stranGL, _
                                        stypeofjv, CDec(dtransaction), stranclm1))
                                 End If

                           End Select
                        End If

                        icopystartrow = 0

                     Case Else

                        ' sdescl keeps this row's description before totals-only mode overwrites
                        ' sdesc0 with the sample label.
                        icopystartrow = 0
                        Dim sdescl As String = sdesc0
                        ' An exception anywhere in this block, such as a non-numeric amount, skips
                        ' the rest of the row, including its sums, record count and journal
                        ' entries, and is discarded by the Catch below.
                        Try
                           ' Counts every data row, listed or not.
                           iActualImportedRecords += 1
                           ' i2 starts at 0, so in totals-only mode only the first data row
                           ' passes; i2 is reused as a loop variable after the main loop.
                           If Not bDoTotalsOnly Or i2 = 0 Then

                              i2 += 1

                              If bDoTotalsOnly Then
                                 sdesc0 = "SubTotals Only:  First record is shown as a sample"
                              End If

                              lvi = New ListViewItem(sdesc0)
                              With lvi
                                 .SubItems.Add(sdesc1 & modfunVALREREL15AddAlternatesToDescription())

                                 .SubItems.Add(ShowAnyDate(samRecord(3)))

                                 .SubItems.Add(samRecord(4))

                                 .SubItems.Add(samRecord(7))
                                 .SubItems.Add(samRecord(24))
                                 .SubItems.Add(samRecord(25))
                                 .SubItems.Add(samRecord(26))
                                 ' Code values come from field 13 split on backslashes, shown up
                                 ' to iCodeColumns and the number of values present; for example,
                                 ' two code columns and "A\B\C" add A and B, then two blanks.
                                 If iCodeColumns > 0 Then
                                    Dim tarray() As String = Split(samRecord(13), "\")
                                    .SubItems.Add(tarray(0))
                                    If UBound(tarray) > 0 And iCodeColumns > 1 Then
                                       .SubItems.Add(tarray(1))
                                       If UBound(tarray) > 1 And iCodeColumns > 2 Then
                                          .SubItems.Add(tarray(2))
                                          If UBound(tarray) > 2 And iCodeColumns > 3 Then
                                             .SubItems.Add(tarray(3))
                                          End If
                                       End If
                                    End If
                                 End If
                                 If iCodeColumns < 4 Then
                                    Dim icat As Integer = 0
                                    For icat = iCodeColumns + 1 To 4
                                       .SubItems.Add("")
                                    Next
                                 End If
                                 ' Field 11 holds three backslash-separated parts; when the first
                                 ' is not zero, all three are shown and added to every level's
                                 ' accumulated sums.
                                 Dim a() As String = Split(samRecord(11), "\")
                                 Dim unittakenaccumulatedsumB(3) As Double
                                 unittakenaccumulatedsumB(1) = a(0)
                                 unittakenaccumulatedsumB(2) = a(1)
                                 unittakenaccumulatedsumB(3) = a(2)
                                 If unittakenaccumulatedsumB(1) <> 0 Then
                                    .SubItems.Add(a(0))
                                    .SubItems.Add(a(1))
                                    .SubItems.Add(a(2))
                                    Dim ix As Integer
                                    For ix = 0 To 3
                                       unittakenaccumulatedsum(ix, 1) += unittakenaccumulatedsumB(1)
                                       unittakenaccumulatedsum(ix, 2) += unittakenaccumulatedsumB(2)
                                       unittakenaccumulatedsum(ix, 3) += unittakenaccumulatedsumB(3)
                                    Next
                                 Else
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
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

                              ' Validation raises this flag per row; it is cleared here, and the
                              ' row is colored orange across its first eight cells instead of the
                              ' usual styling.
                              If bmMethod6AllUnitsTakenDidNotEqualTotalUnits Then
                                 bmMethod6AllUnitsTakenDidNotEqualTotalUnits = False
                                 lvi.UseItemStyleForSubItems = False
                                 lvi.BackColor = Color.Orange
                                 Dim a As Integer = 0
                                 For a = 1 To 7
                                    lvi.SubItems(a).BackColor = lvi.SubItems(0).BackColor
                                 Next
                                 ModListView.modLVAdd(ListView1, lvi)
                              Else
                                 ModListView.modLVAdd(ListView1, ModListView.pfunLVBlue(lvi, 5, "3", False))
                              End If
                           End If
                           ' Counts data rows that got this far; it drives the demo and license
                           ' limits and the recap.
                           irecordscount += 1

                           Dim i As Integer
                           ' All four levels take the row, which is why each marker shows only the
                           ' rows since its own previous reset.
                           For i = 0 To 3

                              unittakendbalancesum(i, 0) += 1
                              unittakendbalancesum(i, 1) += samRecord(4)
                              unittakendbalancesum(i, 2) += samRecord(24)
                              unittakendbalancesum(i, 3) += samRecord(25)
                              unittakendbalancesum(i, 4) += samRecord(26)

                           Next

                           ' Both upload accumulators take field 24; SC and SD markers or the
                           ' per-row entries below empty them.
                           daccumulated += samRecord(24)
                           ddeferred += samRecord(24)

                           Dim aSplitTInfo() As String = Split(samRecord(30), " ")

                           ' "1" adds no per-row entries; "2" adds a deferred entry to placeholder
                           ' "SD" plus field 9; "3" adds an accumulated entry to "SC" plus field
                           ' 10; "4" adds both. The placeholders are resolved against
                           ' alDebit/alCredit after the loop.
                           Select Case sJVChoice
                              Case "1"

                              Case "2"

                                 If ddeferred <> 0 Then
                                    Dim stypeofjv As String

                                    Dim sSub As String
                                    Dim sTran As String
                                    sSub = "SD" & Trim(samRecord(9))

                                    sTran = sdescl
                                    Dim stranclm1 As String = samRecord(2)
                                    stypeofjv = "D"

                                    ' A negative deferred amount flips to a credit of its absolute
                                    ' value; the entry's last argument repeats the side letter.
                                    If ddeferred < 0.0 Then

                                       ddeferred = ddeferred * -1
                                       stypeofjv = "C"

                                    End If

                                    alKeepJV1.Add(Format(ddeferred, "#0.00"))
                                    alkeepJV2.Add(modfunAllocatePackJVArray( _
                                       sSub, sTran, stranclm1, _
                                        stypeofjv, CDec(ddeferred), stypeofjv))

                                    ddeferred = 0.0
                                 End If

                              Case "3"

                                 If daccumulated <> 0 Then

                                    Dim stypeofjv As String

                                    Dim sSub As String
                                    Dim sTran As String
                                    sSub = "SC" & Trim(samRecord(10))

                                    sTran = sdescl
                                    Dim stranclm As String = samRecord(2)
                                    stypeofjv = "C"

                                    ' Accumulated entries default to credit, so a negative amount
                                    ' becomes a debit; for example, a field 24 of -75.00 gives D
                                    ' 75.00.
                                    If daccumulated < 0.0 Then

                                       daccumulated = daccumulated * -1
                                       stypeofjv = "D"

                                    End If

                                    alKeepJV1.Add(Format(daccumulated, "#0.00"))
                                    alkeepJV2.Add(modfunAllocatePackJVArray( _
                                       sSub, sTran, stranclm, _
                                        stypeofjv, CDec(daccumulated), stypeofjv))

                                    daccumulated = 0.0
                                 End If

                              Case "4"

                                 If ddeferred <> 0 Then
                                    Dim stypeofjv As String

                                    Dim sSub As String
                                    Dim sTran As String
                                    sSub = "SD" & Trim(samRecord(9))

                                    sTran = sdescl
                                    Dim stranclm1 As String = samRecord(2)
                                    stypeofjv = "D"

                                    If ddeferred < 0.0 Then

                                       ddeferred = ddeferred * -1
                                       stypeofjv = "C"

                                    End If

                                    alKeepJV1.Add(Format(ddeferred, "#0.00"))
                                    alkeepJV2.Add(modfunAllocatePackJVArray( _
                                       sSub, sTran, stranclm1, _
                                        stypeofjv, CDec(ddeferred), stypeofjv))

                                    ddeferred = 0.0
                                 End If

                                 If daccumulated <> 0 Then

                                    Dim stypeofjv As String

                                    Dim sSub As String
                                    Dim sTran As String
                                    sSub = "SC" & Trim(samRecord(10))

                                    sTran = sdescl
                                    Dim stranclm As String = samRecord(2)
                                    stypeofjv = "C"

                                    If daccumulated < 0.0 Then

                                       daccumulated = daccumulated * -1
                                       stypeofjv = "D"

                                    End If

                                    alKeepJV1.Add(Format(daccumulated, "#0.00"))
                                    alkeepJV2.Add(modfunAllocatePackJVArray( _
                                       sSub, sTran, stranclm, _
                                        stypeofjv, CDec(daccumulated), stypeofjv))

                                    daccumulated = 0.0
                                 End If

                           End Select

                        Catch ex As Exception
                           ex.ToString()
                        End Try

                  End Select

               Else
                  ' A row that fails validation counts toward the 100-error stop below.
                  iAmImportErrorCount += 1
                  bErrorsInData = True
               End If

               ' The loop stops at the 100th error and the recap below is skipped, so the F2 and
               ' F3 menus stay disabled.
               If iAmImportErrorCount > 99 Then
                  qsubImportErrorCountExceeded(99)
                  sRTB2 &= cmRed & cmBold & "ERROR COUNT EXCEEDED" & smFeed

                  sRTB2 &= "Please fix problem and import again." & smFeed
                  Exit For

               ElseIf bShortFile AndAlso irecordscount >= ibShortCount Then
                  ' The limit message appears only when more rows were pasted than the limit
                  ' allowed; reaching the limit exactly ends the loop silently.
                  If alPastedArray.Count > ibShortCount Then
                     sRTB2 &= cmRed & "Demo maximum count of " & ibShortCount & " records has been reached." & smFeed
                     bErrorsInData = True
                  End If
                  Exit For

               ElseIf irecordscount >= imMaxImport Then
                  If alPastedArray.Count > imMaxImport Then
                     sRTB2 &= cmRed & "License maximum number of " & _
                        Format(imMaxImport, "#,##0") & " records has been reached."
                     sRTB2 &= smFeed & smFeed
                     bErrorsInData = True
                  End If
                  Exit For
               End If

            Next L1

            modLVDone(ListView1)

            If Not bmCancelPBar Then

               ' Past 100 errors, the recap is skipped because the error message is already in
               ' sRTB2.
               If iAmImportErrorCount <= 99 Then

                  ' The count is reported once and then zeroed, so the note further down reads
                  ' "Please note above error(s)" instead of repeating the count.
                  If iAmImportErrorCount > 0 Then
                     sRTB2 &= smFeed & cmRed & "Error rows count: " & iAmImportErrorCount & smFeed
                     iAmImportErrorCount = 0
                     sRTB2 &= smFeed
                  End If

                  sRTB2 &= "Recap:" & smFeed

                  ' Trailing blank rows are removed from the end of the list only when the list
                  ' holds more items than the count.
                  If irow = 1 AndAlso icopystartrow > 0 Then
                     If .Items.Count > icopystartrow Then
                     While icopystartrow > 0
                        icopystartrow -= 1
                        .Items(.Items.Count - 1).Remove()
                     End While
                     End If
                  End If

                  ' Runs once with i2 = 1, the SD level, so the totals row covers the data rows
                  ' since the last SD marker (all data rows if there was none), and appears only
                  ' when their field 25 sum is positive.
                  For i2 = 1 To 1
                     Dim CODE As String
                     CODE = "Totals"
                     If unittakendbalancesum(i2, 3) > 0.0 Then
                        lvi = New ListViewItem("")
                        Dim sOK = "OK Records: "
                        With lvi
                           .SubItems.Add(CODE & " " & ListView1.Columns(5).Text)

                           .SubItems.Add(sOK & Format(unittakendbalancesum(i2, 0), "#,##0"))

                           .SubItems.Add(Format(unittakendbalancesum(i2, 1), "#,##0.00"))

                           .SubItems.Add("")


                           .SubItems.Add(Format(unittakendbalancesum(i2, 2), "#,##0.00"))
                           .SubItems.Add(Format(unittakendbalancesum(i2, 3), "#,##0.00"))
                           .SubItems.Add(Format(unittakendbalancesum(i2, 4), "#,##0.00"))

                           While lvi.SubItems.Count < ListView1.Columns.Count
                              .SubItems.Add("")
                           End While
                        End With
                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(lvi, 5, "3", False))
                     End If

                  Next

                  ' Rows from alSTarray are added only when there are at least two; each entry
                  ' must have at least seven cmChar fields, and the list is emptied afterwards.
                  If irecordscount > 0 Then
                     If alSTarray.Count > 1 Then
                        For i2 = 0 To alSTarray.Count - 1
                           Dim a() As String = Split(alSTarray.Item(i2), cmChar)
                           lvi = New ListViewItem("")
                           With lvi
                              .SubItems.Add(a(0))
                              .SubItems.Add(a(1))
                              .SubItems.Add(a(2))
                              .SubItems.Add(a(3))
                              .SubItems.Add(a(4))
                              .SubItems.Add(a(5))
                              .SubItems.Add(a(6))
                              While lvi.SubItems.Count < ListView1.Columns.Count
                                 .SubItems.Add("")
                              End While

                           End With

                           ModInvokeDelegates.ModInvokeListViewAddItem( _
                           ListView1, ModListView.pfunLVBlue(lvi, 5, "3", False))

                        Next
                     End If

                     alSTarray = New ArrayList
                     sRTB2 &= "Total OK Records Count: " & Format(irecordscount, "#,##0") & smFeed
                     If iRecordsWereSwitched > 0 Then
                        sRTB2 &= smFeed
                        sRTB2 &= "Note: " & iRecordsWereSwitched & _
                        modfunPlural(iRecordsWereSwitched, " record ", " records ") & _
                        "had amortization method switched due to the value in column D being other than expected." & smFeed
                        sRTB2 &= smFeed
                     End If

                     ' The note goes to both the recap and a message box; the orange-row line is
                     ' added only when rows are listed individually.
                     If iCountOfMethod6RecordsFinalizedBySystem > 0 Then
                        Dim sInsert As String = smFeed
                        Dim sTheNote As String = ""
                        sRTB2 &= smFeed
                        sTheNote &= "Note: " & _
                        iCountOfMethod6RecordsFinalizedBySystem & _
                        modfunPlural(iCountOfMethod6RecordsFinalizedBySystem, " record ", _
                         " records ") & _
                        "with column L TotalUnits had insufficient UnitsTaken " & _
                        "through this month, the Term ending month.  The system has recognized " & _
                        "remaining balance which is now zero." & smFeed

                        sInsert &= sTheNote
                        sRTB2 &= sTheNote


                        If Not bDoTotalsOnly Then
                           sTheNote = "     Row color will be Orange." & smFeed
                           sInsert &= sTheNote
                           sRTB2 &= sTheNote
                        End If

                        sRTB2 &= smFeed

                        sInsert &= smFeed

                        sInsert = sInsert & _
                        "If you do not want to recognize the remaining balance until all Units " & _
                        "have been taken, enter a longer Term in column D." & smFeed

                        sInsert &= smFeed

                        sInsert = sInsert & _
                        cmFont08 & cmItalic & "(when applicable, this message will appear even when calculating for a future month or multiple months." & smFeed

                        sInsert = sInsert & _
                        cmFont08 & cmItalic & "Of course, the reason(s) causing this message may be resolved during the future period)" & smFeed
                        sInsert &= smFeed

                        qsubOK(sInsert & qfunPadForBiggerMsgBox(300), _
                        "Final amortization taken, UnitsTaken do not equal TotalUnits")

                     End If

                     If iSecondPeriodMonths > 1 Then
                        sRTB2 &= "Accumulated and Balances are ""as of"" ending month." & smFeed
                     End If

                     sRTB2 &= "Double click any row record to view its entire schedule." & smFeed

                     If bErrorsInData And iAmImportErrorCount = 0 Then
                        sRTB2 &= cmRed & "Please note above error(s)." & smFeed
                     End If
                     ' A final "Error(s)" row in the error color marks the list whenever any error
                     ' occurred, even one already reported.
                     If bErrorsInData Then
                        lvi = New ListViewItem("")
                        lvi.SubItems.Add("Error(s)")
                        For i As Integer = 2 To .Columns.Count - 1
                           lvi.SubItems.Add(" ")
                        Next
                        lvi.UseItemStyleForSubItems = False
                        lvi.SubItems(0).BackColor = FColors.LblError.BackColor
                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                     End If
                  Else
                     sRTB2 &= cmRed & "No records detected." & smFeed
                  End If

                  If iAmImportErrorCount > 0 Then
                     sRTB2 &= cmRed & "Error rows count: " & iAmImportErrorCount & smFeed
                  End If
                  ' The F2 and F3 menus are enabled only when at least one data row was counted.
                  If irecordscount > 0 Then
                     mMenuF2.Enabled = True
                     mMenuF3.Enabled = True
                  End If

               End If

            Else
               sRTB2 &= "Process was canceled." & smFeed
            End If

         Else

            ' An empty paste skips the list fill; only this line reaches the recap.
            sRTB2 &= "No records were imported." & smFeed

         End If

         alGraph = New ArrayList

         ' Graph lines are built from almRecords, which holds every accepted row, including
         ' markers, errors and skips; non-data rows are passed over below.
         If Not bmCancelPBar AndAlso almRecords.Count > 0 Then
            qsubPBar(0, almRecords.Count, "Creating Graph values ....")
            ' The header line mirrors the data-line layout built below: a type tag,
            ' backslash-joined label fields, then cmChar-separated value columns.
            sGraphTopHeaders = "C" & cmChar

            If smUSCchoice = "16" Then
               sGraphTopHeaders = sGraphTopHeaders & saFName(12) & " (mmyy)"
            Else
               sGraphTopHeaders &= "Maturity (mmyy)"
            End If
            saFName(27) = "Months Taken"
            ModCustomer.saShortFName(27) = saFName(27)
            saFType(27) = "N"
            saFName(28) = "Months Remaining"
            ModCustomer.saShortFName(28) = saFName(28)
            saFType(28) = "N"

            saFName(29) = "Months Past"
            ModCustomer.saShortFName(29) = saFName(29)
            saFType(29) = "N"


            sGraphTopHeaders = sGraphTopHeaders & "\" & saFName(3) & " (mmyy)"
            sGraphTopHeaders = sGraphTopHeaders & "\" & "Description"
            sGraphTopHeaders = sGraphTopHeaders & "\GL Debit\GL Credit\Row"
            sGraphTopHeaders = sGraphTopHeaders & "\" & saFName(27)
            sGraphTopHeaders = sGraphTopHeaders & "\" & saFName(28)
            sGraphTopHeaders = sGraphTopHeaders & "\" & saFName(29)

            sGraphTopHeaders = sGraphTopHeaders & "\" & saFName(7)
            Try
               ' Columns 8 to 11 carry the code column names; a ListView with fewer columns would
               ' end the loop in the empty Catch.
               For i2 As Integer = 8 To 11
                  sGraphTopHeaders = sGraphTopHeaders & "\" & .Columns(i2).Text
               Next
            Catch
            End Try
            sGraphTopHeaders = sGraphTopHeaders & cmChar & "Desc" & cmChar & "Count" & cmChar
            sGraphTopHeaders = sGraphTopHeaders & saFName(4)
            sGraphTopHeaders = sGraphTopHeaders & cmChar & .Columns(5).Text
            sGraphTopHeaders = sGraphTopHeaders & cmChar & .Columns(6).Text
            sGraphTopHeaders = sGraphTopHeaders & cmChar & .Columns(7).Text
            sGraphTopHeaders = sGraphTopHeaders & cmChar & .Columns(12).Text
            sGraphTopHeaders = sGraphTopHeaders & cmChar & .Columns(13).Text

            sGraphTopHeaders = sGraphTopHeaders & cmChar & .Columns(14).Text
            alGraph.Add(sGraphTopHeaders)

            qsubPBar(-1, almRecords.Count, "Creating general ledger postings by account number")

            For i2 As Integer = 0 To almRecords.Count - 1
               If (i2 + 1) Mod qfunBumpPbar(almRecords.Count) = 0 Then
                  qsubPBar(i2 + 1, 0, " ")
                  If bmCancelPBar Then
                     modLVKill()
                     Exit For
                  End If
               End If
               modUnpack(almRecords(i2))

               Select Case UCase(samRecord(1))
                  Case "ST", "SD", "SC", "GT", "SKIP", "ERROR"
                  Case Else

                     Try

                        ' Fields 9 and 10 hold indices into alDebit and alCredit; for example, "1"
                        ' with two SD labels gives the second label. An index out of range keeps
                        ' "GL Debit" or "GL Credit", and a non-numeric one drops the row from the
                        ' graph.
                        Dim idec As Integer = CInt(samRecord(9))
                        samRecord(9) = "GL Debit"

                        If alDebit.Count > 0 AndAlso idec < alDebit.Count _
                        Then samRecord(9) = alDebit(idec)

                        idec = CInt(samRecord(10))
                        samRecord(10) = "GL Credit"

                        If alCredit.Count > 0 AndAlso idec < alCredit.Count _
                        Then samRecord(10) = alCredit(idec)

                        ' The resolved labels are packed back so almRecords carries them after
                        ' this call.
                        almRecords(i2) = modPack()

                        ' A data line starts with "1" and cmChar; backslashes inside fields 2, 9
                        ' and 10 become smsquare so they do not split the backslash-joined group.
                        sLinePassed = "1" & cmChar

                        sLinePassed = sLinePassed & samRecord(12)

                        sLinePassed = sLinePassed & "\" & samRecord(3)

                        sLinePassed = sLinePassed & "\" & samRecord(2).Replace("\", smsquare)

                        sLinePassed = sLinePassed & "\" & samRecord(9).Replace("\", smsquare)

                        sLinePassed = sLinePassed & "\" & samRecord(10).Replace("\", smsquare)

                        sLinePassed = sLinePassed & "\" & samRecord(16)

                        sLinePassed = sLinePassed & "\" & samRecord(27)
                        sLinePassed = sLinePassed & "\" & samRecord(28)
                        sLinePassed = sLinePassed & "\" & samRecord(29)

                        If smUSCchoice = "16" Then

                           sLinePassed = sLinePassed & "\" & samRecord(7)

                        Else

                           sLinePassed = sLinePassed & "\" & samRecord(7)

                        End If

                        If iCodeColumns > 0 Then
                           Dim tarray() As String = Split(samRecord(13), "\")
                           Try
                              ' Blank code values read "<blank value>"; slots beyond the values
                              ' present are left out.
                              For i3 As Integer = 0 To iCodeColumns - 1
                                 If i3 <= UBound(tarray) Then
                                    If tarray(i3) = "" Then
                                       tarray(i3) = "<blank value>"
                                    End If

                                    sLinePassed &= "\" & tarray(i3)
                                 End If
                              Next
                           Catch
                           End Try
                        End If

                        ' After the label group come "More Desc", a count of 1, the amount, fields
                        ' 24 to 26, and the three parts of field 11; a field 11 with fewer than
                        ' three parts drops the line.
                        sLinePassed &= cmChar & "More Desc" & cmChar & "1" & cmChar

                        sLinePassed = sLinePassed & samRecord(4)

                        sLinePassed &= cmChar & samRecord(24)
                        sLinePassed &= cmChar & samRecord(25)
                        sLinePassed &= cmChar & samRecord(26)

                        Try

                           Dim aZ As String() = Split(samRecord(11), "\")

                           sLinePassed &= cmChar & aZ(0)
                           sLinePassed &= cmChar & aZ(1)
                           sLinePassed &= cmChar & aZ(2)

                           alGraph.Add(sLinePassed)

                        Catch
                        End Try

                     Catch
                     End Try

               End Select

            Next

            qsubPBar(-1, alkeepJV2.Count, "Creating Journal Subtotals")
            ' Journal entries get their GL placeholders resolved only when sJVChoice is not "1"
            ' and entries exist.
            If sJVChoice <> "1" AndAlso alkeepJV2.Count > 0 Then

               Try

                  Dim dCounter As Double = 0

                  For i2 As Integer = 0 To alkeepJV2.Count - 1

                     dCounter += 1

                     If dCounter Mod qfunBumpPbar(alkeepJV2.Count) = 0 Then
                        qsubPBar(i2, 0, "")
                        If bmCancelPBar Then
                           modLVKill()
                           Exit For
                        End If
                     End If

                     modsubAllocateUnpackJVArray(alkeepJV2(i2))

                     ' A GL number starting with "SD" or "SC" plus an index is replaced by that
                     ' alDebit or alCredit label, then cut to the part after smdot; for example,
                     ' "SD1" becomes the second SD label's field 2 value. GL numbers of two
                     ' characters or fewer are left as they are.
                     If Len(smJVGLNumber) > 2 Then
                        Dim idec As Integer = 0
                        If smJVGLNumber.Substring(0, 2) = "SD" Then
                           idec = CInt(smJVGLNumber.Substring(2))
                           If alDebit.Count > 0 AndAlso idec < alDebit.Count _
                           Then smJVGLNumber = alDebit(idec)
                        ElseIf smJVGLNumber.Substring(0, 2) = "SC" Then
                           idec = CInt(smJVGLNumber.Substring(2))
                           If alCredit.Count > 0 AndAlso idec < alCredit.Count _
                           Then smJVGLNumber = alCredit(idec)
                        End If
                        Dim adec() As String = Split(smJVGLNumber, smdot)
                        If UBound(adec) > 0 Then smJVGLNumber = adec(1)
                        ' The entry is repacked from the values unpacked above, now with the
                        ' resolved GL number.
                        alkeepJV2(i2) = modfunAllocateReturnNormalPackedStuff()
                     End If
                  Next


               Catch
               End Try

            End If

            ' A totals line is added only when there are at least two data lines; its count field
            ' is alGraph.Count - 1, so a header plus three data lines gives 3. Otherwise the graph
            ' is emptied.
            If alGraph.Count > 2 Then
               sLinePassed = "T" & cmChar & "Totals" & cmChar
               sLinePassed &= cmChar
               sLinePassed = sLinePassed & alGraph.Count - 1 & cmChar
               alGraph.Add(sLinePassed)
            Else
               alGraph = New ArrayList
            End If
            ' The SD/SC labels are dropped here, so placeholders can be resolved only within this
            ' call.
            alDebit = New ArrayList
            alCredit = New ArrayList

         End If

         ' On cancel the list is replaced by one "Canceled" item and the records and graph are
         ' emptied, so later steps see no partial data.
         If bmCancelPBar Then
            sRTB2 = "canceled" & smFeed
            ModInvokeDelegates.ModInvokeListViewItemsClear(ListView1)
            Dim lv As New ListViewItem("Canceled")
            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lv)
            alGraph = New ArrayList
            almRecords = New ArrayList
         End If

         ' The recap text built throughout the method is written to RTB2 in one step.
         ModInvokeDelegates.ModInvokeCreateRichTextBox(RTB2, True, sRTB2)

         ' Puts back the dates saved earlier, undoing the second-pass shift of sCalcDate and amCF.
         sCalcDate = scalcdateorig
         amCF(1) = scalcdateorig
         amCF(2) = scalcdateorig

         ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)

         ListView1.Refresh()

      End With

   End Sub

End Class
