' Loads the pasted bond rows into ListView1, recaps them by category and writes a text summary to
' RTB2. Each row goes through pfunIsSamRecordOkayForBonds, which leaves its fields in samRecord;
' accepted rows are copied to alReDoArray, listed and added to running totals. A second pass
' (bThisIsSecondPass) reuses the per-row interest values saved in alPass1Interest by the first
' pass, so the first pass must run over the same rows in the same order. The method also refreshes
' the shared Group array, sScheduleTotalLines and iAmScheduleTotalLines, and restores sCalcDate
' before it returns.
Imports RENLAVO.ModColor
Imports RENLAVO.ModListView

Partial Public Class FormVALREREL49
    Inherits MasterForm

    ''' <summary>
    ''' Rows are always read from alPastedArray, and one shared samRecord buffer is filled per row.
    ''' Any row that won't convert sets BolExit, which later adds an "Error(s)" line to the list.
    ''' </summary>
    Private Sub psubFillListViewForBonds()
        Cursor = Cursors.WaitCursor
        ' Both counters track rows left out by the RB9 maturity filter below.
        iExcludedRecordsCount = 0
        iTotalRecordsExcluded = 0
        bColumnFisIssueCosts = False


        ' Group(1) counts rows, Group(2) to Group(7) sum the six numeric list columns, and
        ' Group(9) and Group(10) hold the book amount and the book-times-rate sum behind the
        ' weighted rate.
        ReDim Group(10)
        Dim DChoice As String

        ' The list stays in update mode until the matching EndUpdate at the end, so rows and recap
        ' lines appear together.
        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)
        DChoice = modDocVALREREL.smUSCchoice
        Dim BolExit As Boolean = False

        Dim i As Integer = 0
        qsubPBar(-1, alPastedArray.Count, "Calculating " & alPastedArray.Count & " rows ....")
        alGraph = New System.Collections.ArrayList

        sRTB2 = ""
        sScheduleTotalLines = ""
        iAmScheduleTotalLines = 0
        Dim ltmp As ListViewItem
        ' The first index is the category (1 = "D", 2 = "P", 3 = "N"). Index 0 of the second
        ' dimension is the row count, and 1 to 6 are the sums of list columns 1 to 6. Category 0
        ' is never filled by the row loop.
        Dim GrandTotal(3, 6) As Double
        Dim alSecondTime As New System.Collections.ArrayList

        bUseYield = False
        Dim sEarlyCD As String

        If (smUSCchoice = "12") Then

        End If

        Dim iRecordCount As Integer = 0
        iAmImportErrorCount = 0

        Dim sCDCalcDateWas As String = sCalcDate
        Dim PreFaceAmo, PreFaceAccr, PreFaceLong, PreFaceShort, PreFaceBal, PreFaceBroker As Double
        Dim PreFaceSumOfBook, PreFaceSumOfYield As Double
        Dim WeightLabel As String = ""

        If alPastedArray.Count > 0 Then

            ' The calculation date always comes from the DP1 picker, whatever sCalcDate held on
            ' entry.
            sCalcDate = modData.ChangeToMDY(DP1.Value.ToShortDateString)
            sWasDate = sCalcDate
            ReDim amCF(14)
            amCF(1) = sCalcDate    ' set for convert
            amCF(2) = sCalcDate
            sParAmortizeThruDate = sCalcDate

            ' This saves the picker date so the second-pass shift below can be undone at the end.
            sCDCalcDateWas = sCalcDate

            ListView1.Columns(2).Text = modfunGetAlphaMonthTickYear(sCalcDate)

            If bThisIsSecondPass = False Then
                alPass1Interest = New System.Collections.ArrayList
            Else
                ' For the second pass, the two characters at positions 3 and 4 of the date are
                ' replaced by "15", keeping the first three and everything from position 5 on. The
                ' result is then passed to modAddTime with iSecondPeriodMonths - 1.
                sCalcDate = modData.ChangeDateToMDY(modAddTime(modGetDate(sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5), True), iSecondPeriodMonths - 1, 1))
                sParAmortizeThruDate = sCalcDate
                Dim sPeriod As String = modFunGetAlphaMonth(sCDCalcDateWas) & "-" & modfunGetAlphaMonthTickYear(sCalcDate)
                sPeriod = sPeriod & "(" & iSecondPeriodMonths & "mos)"
                ' The period label replaces the column header only for periods of two or more
                ' months; a one-month period keeps the single-month header.
                If iSecondPeriodMonths > 1 Then
                    ListView1.Columns(2).Text = sPeriod
                End If
            End If

            sEarlyCD = " "
            sRTB2 = "Rows imported count: " & alPastedArray.Count & smFeed

            ' A non-numeric entry in TboxCopyRow falls back to 1.
            Dim iRowToCopy As Integer = 1
            Try
                iRowToCopy = TboxCopyRow.Text
            Catch
                iRowToCopy = 1
            End Try

            Dim istart As Integer = 0
            ' When the box reads "1", row 0 is treated as a header. It is copied as is and never
            ' listed. Its "0.00" placeholder keeps alPass1Interest at the same positions as
            ' alReDoArray, because the second pass reads alPass1Interest(alReDoArray.Count - 1).
            If Trim(TboxCopyRow.Text) = "1" AndAlso alPastedArray.Count > 1 Then
                istart = 1
                iRowToCopy = 1
                alReDoArray.Add(alPastedArray(0))   ' add row 0 to array.
                alPass1Interest.Add("0.00")
                If pfunIsSamRecordOkayForBonds(0, alPastedArray(0), 0) Then
                    bFirstRowPastedOkay = True
                End If

            End If
            ' The sixth delimited field of row 0 is checked. A value longer than three characters
            ' that starts with "ISS" in any case sets bColumnFisIssueCosts. A row with fewer
            ' fields, or any failure, leaves the flag False.
            Try
                bColumnFisIssueCosts = False
                Dim aHeaders As String()
                aHeaders = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text)
                If UBound(aHeaders) > 4 Then
                    If Len(aHeaders(5)) > 3 Then
                        If UCase(aHeaders(5).Substring(0, 3)) = "ISS" Then
                            bColumnFisIssueCosts = True
                        End If
                    End If
                End If
            Catch

            End Try


            Dim bStopRows As Boolean = False
            For i = istart To alPastedArray.Count - 1    ' (ALL ROWS)
                Dim ipass As Integer = 0
                ' This loop runs exactly once, so each "Exit For" inside it acts as a skip to the
                ' next row. The outer loop ends only through the bStopRows or cancel check after
                ' it.
                For ipass = 1 To 1
                    ' Progress and cancel are checked only on every 25th row (i = 24, 49, …), so a
                    ' cancel can take up to 24 more rows to take effect.
                    If (i + 1) Mod 25 = 0 Then
                        qsubPBar(i + 1, Nothing, " ")
                        If bmCancelPBar Then
                            Exit For
                        End If
                    End If
                    ' The error count is saved so that a rejected row can be told apart from one
                    ' rejected with a new import error.
                    Dim iErrorWas As Integer = iAmImportErrorCount
                    If pfunIsSamRecordOkayForBonds(i + iRowToCopy, alPastedArray(i), i) Then


                        ' The check runs before the row is stored. With ibShortCount = 50, the
                        ' 51st accepted row stops the import and is not added.
                        If bShortFile = True Then
                            If iRecordCount + 1 > ibShortCount Then
                                sRTB2 = sRTB2 & cmRed & "Demo maximum count has been exceeded.  Only " & ibShortCount & " records were imported." & smFeed
                                BolExit = True
                                bStopRows = True
                                Exit For
                            End If
                        End If

                        ' The row is stored here even if the listing step below later fails or the
                        ' RB9 filter skips it.
                        alReDoArray.Add(alPastedArray.Item(i))
                        ' On the first pass, field 25 minus field 24 is saved for each row, or
                        ' "0.00" if either field won't convert to Decimal.
                        If bThisIsSecondPass = False Then
                            Try
                                alPass1Interest.Add(CDec(samRecord(25)) - CDec(samRecord(24)))
                            Catch
                                alPass1Interest.Add("0.00")
                            End Try
                        Else

                            ' The second pass rebuilds field 24 as field 25 minus the saved
                            ' first-pass value. For example, if pass one saved 120.00 and field 25
                            ' is now 300.00, field 24 becomes "180.00". The last almRecords entry
                            ' is then replaced with modPack() so it carries the new value. Any
                            ' failure here leaves the record unchanged.
                            Try

                                Dim iItemY = CDec(alPass1Interest(alReDoArray.Count - 1))
                                iItemY = CDec(samRecord(25)) - iItemY
                                samRecord(24) = Format(iItemY, "#,##0.00")

                                almRecords(almRecords.Count - 1) = modPack()
                            Catch

                            End Try

                        End If


                        ' With RB9 checked, a row whose samRecord(3) month is later than the
                        ' amortize-through month is counted as excluded and not listed. If
                        ' RemoveAt fails, for example on an empty alIDindex, the counters after it
                        ' in the same Try are skipped, but the row is still left out.
                        If RB9.Checked Then
                            If modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then
                                Try
                                    alIDindex.RemoveAt(alIDindex.Count - 1)
                                    Group(1) += 1
                                    iExcludedRecordsCount += 1
                                    iTotalRecordsExcluded += 1


                                Catch

                                End Try
                                Exit For
                            End If
                        End If

                        Try

                            ltmp = New ListViewItem(samRecord(30))
                            With ltmp
                                .SubItems.Add(samRecord(8))
                                .SubItems.Add(samRecord(24))
                                .SubItems.Add(samRecord(25))
                                .SubItems.Add(samRecord(26))
                                .SubItems.Add(samRecord(42))
                                .SubItems.Add(samRecord(29))
                                .SubItems.Add(modData.ShowAnyDate(samRecord(3)))
                                .SubItems.Add(modData.ShowAnyDate(samRecord(22)))


                                .SubItems.Add(samRecord(1))
                            End With
                            ' The six list columns are converted before the row is listed or
                            ' summed, so a cell that won't convert leaves the row out entirely.
                            Dim dCells(6) As Double
                            For c1 As Integer = 1 To 6
                                dCells(c1) = CDbl(ltmp.SubItems(c1).Text)
                            Next
                            Dim iCB As Integer = 3


                            ' Fields 4 and 5 choose the category. Both 0 gives "N" (category 3);
                            ' 500 against 200 gives "D" (category 1); 200 against 500, or equal
                            ' non-zero values such as 100 and 100, gives "P" (category 2). A field
                            ' that won't convert to Double sends the row to the catch below.
                            Dim dPmt As Double = samRecord(4)
                            Dim dOD As Double = samRecord(5)
                            If dPmt = 0 And dOD = 0 Then
                                iCB = 3
                                sEarlyCD = "N"
                            Else
                                If dPmt > dOD Then
                                    iCB = 1
                                    sEarlyCD = "D"
                                Else
                                    iCB = 2
                                    sEarlyCD = "P"
                                End If
                            End If
                            Try

                                ' Only rows with a non-empty key that does not end in "*" and with
                                ' a positive field 42 enter the weighted-rate sums. For book 1000
                                ' at rate 4 and book 3000 at rate 2, the sums are 4000 and 10000,
                                ' giving a weighted rate of 2.50000.
                                If samRecord(30) <> "" Then
                                    If samRecord(30).Substring(Len(samRecord(30)) - 1, 1) <> "*" Then
                                        If samRecord(42) > 0 Then

                                            PreFaceSumOfBook += samRecord(42)
                                            PreFaceSumOfYield += (samRecord(42) * samRecord(1))

                                            Group(9) += samRecord(42)
                                            Group(10) += (samRecord(42) * samRecord(1))

                                            If sEarlyCD = "P" Then
                                                PreFaceAmo += samRecord(42)
                                                PreFaceLong += (samRecord(42) * samRecord(1))
                                            ElseIf sEarlyCD = "D" Then
                                                PreFaceAccr += samRecord(42)
                                                PreFaceShort += (samRecord(42) * samRecord(1))
                                            ElseIf sEarlyCD = "N" Then
                                                PreFaceBal += samRecord(42)
                                                PreFaceBroker += (samRecord(42) * samRecord(1))
                                            End If
                                        End If
                                    End If
                                End If

                            Catch
                            End Try

                            ' The category code becomes the row's last cell, after the field 1
                            ' cell.
                            ltmp.SubItems.Add(sEarlyCD)


                            ' The item is added before the totals. After this point only plain
                            ' additions run, so a listed row is always counted.
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, pfunLVBlue(ltmp, 2, "3", False))
                            ' add row's figures to totals
                            GrandTotal(iCB, 0) += 1
                            Group(1) += 1
                            For c1 = 1 To 6
                                ' The values were converted before the item was listed.
                                GrandTotal(iCB, c1) += dCells(c1)
                                Group(c1 + 1) += dCells(c1)
                            Next
                            iRecordCount += 1

                        Catch ex As Exception
                            ' A failure anywhere in the listing step drops the row from the list
                            ' and the totals and marks the run as having errors.
                            ex.ToString()
                            BolExit = True
                        End Try
                    ElseIf iErrorWas < iAmImportErrorCount Then
                        ' This branch runs only when the validator rejected the row and also
                        ' raised the import error count. A rejection without a new error is
                        ' skipped silently.
                        BolExit = True
                        If iAmImportErrorCount > 99 Then
                            qsubImportErrorCountExceeded(99)
                            sRTB2 = sRTB2 & cmRed & cmBold & "ERROR COUNT EXCEEDED" & smFeed
                            sRTB2 = sRTB2 & "Please fix problem and import again." & smFeed
                            bStopRows = True
                            Exit For
                        End If
                    End If
                    ' Reaching imMaxImport ends the whole import only when more rows were pasted
                    ' than the limit allows. Otherwise only the once-through inner loop is left.
                    If iRecordCount >= imMaxImport Then
                        If alPastedArray.Count > imMaxImport Then
                            sRTB2 = sRTB2 & cmRed & "Maximum import count of " & imMaxImport & " records has been reached." & smFeed
                            BolExit = True
                            bStopRows = True
                        End If
                        Exit For
                    End If
                Next
                If bStopRows Or bmCancelPBar Then
                    Exit For
                End If

            Next

            ' Canceling skips the whole recap, so the list keeps only the rows added before the
            ' cancel.
            If moddata.bmCancelPBar = False Then

                If iAmImportErrorCount <= 99 Then

                    If iAmImportErrorCount > 0 Then
                        sRTB2 = sRTB2 & smFeed
                        sRTB2 = sRTB2 & cmRed & "Error rows count: " & iAmImportErrorCount & smFeed
                        ' The count is cleared once reported. After this point, the closing note
                        ' depends on BolExit alone.
                        iAmImportErrorCount = 0
                        sRTB2 = sRTB2 & smFeed
                    End If

                    sRTB2 = sRTB2 & "Recap:" & smFeed

                    ' Each category with at least one row gets a recap line. Categories 1 and 2
                    ' take their code letters from sPD, and category 3 is always "N", labeled
                    ' "None".
                    For i = 0 To 3


                        Dim sType As String = "None"
                        sEarlyCD = "N"
                        Select Case i
                            Case 1
                                sType = "Total Discounts"
                                sEarlyCD = sPD.Substring(1, 1)
                            Case 2
                                sType = "Total Premiums"
                                sEarlyCD = sPD.Substring(0, 1)
                            Case 3
                                sEarlyCD = "N"
                        End Select

                        If GrandTotal(i, 0) > 0 Then
                            Dim sCount As String = "Count: " & GrandTotal(i, 0)
                            ltmp = New ListViewItem(sType)
                            If i = 1 Or i = 2 Then
                                ltmp.BackColor = ModColor.ModColorST2
                            End If

                            Dim sWYields As String = ""
                            Dim sWTitle As String = ""

                            ' The weighted rate comes from the bucket whose letter matches the
                            ' code. So which bucket feeds "Total Discounts" or "Total Premiums"
                            ' depends on the two characters of sPD, not on the category number.
                            Select Case sEarlyCD

                                Case "P"
                                    If PreFaceAmo > 0 Then
                                        Try
                                            sWYields = Format(PreFaceLong / PreFaceAmo, "#0.00000")
                                            sWTitle = "$Weighted:"
                                        Catch

                                        End Try

                                    End If
                                Case "D"
                                    If PreFaceShort > 0 Then
                                        Try
                                            sWYields = Format(PreFaceShort / PreFaceAccr, "#0.00000")
                                            sWTitle = "$Weighted:"
                                        Catch

                                        End Try


                                    End If
                                Case "N"
                                    If PreFaceBroker > 0 Then
                                        Try
                                            sWYields = Format(PreFaceBroker / PreFaceBal, "#0.00000")
                                            sWTitle = "$Weighted:"
                                        Catch

                                        End Try


                                    End If


                            End Select

                            With ltmp
                                .SubItems.Add(Format(GrandTotal(i, 1), "#,##0.00"))
                                .SubItems.Add(Format(GrandTotal(i, 2), "#,##0.00"))
                                .SubItems.Add(Format(GrandTotal(i, 3), "#,##0.00"))
                                .SubItems.Add(Format(GrandTotal(i, 4), "#,##0.00"))
                                .SubItems.Add(Format(GrandTotal(i, 5), "#,##0.00"))
                                .SubItems.Add(Format(GrandTotal(i, 6), "#,##0.00"))
                                .SubItems.Add(sCount)
                                .SubItems.Add(sWTitle)
                                .SubItems.Add(sWYields)
                                .SubItems.Add(sEarlyCD)
                            End With


                            ' Only the discount and premium lines get the pfunLVBlue treatment;
                            ' other recap lines are added as built.
                            If i = 1 Or i = 2 Then
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, pfunLVBlue(ltmp, 2, "3", False))
                            Else
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ltmp)
                            End If
                            ' Recap rows are joined with smdot, and cells within a row with
                            ' cmChar. iAmScheduleTotalLines counts the rows added to the list.
                            If sScheduleTotalLines <> "" Then
                                sScheduleTotalLines = sScheduleTotalLines & smdot
                            End If
                            sScheduleTotalLines = sScheduleTotalLines & ltmp.SubItems(0).Text
                            iAmScheduleTotalLines += 1
                            For c1 = 1 To ltmp.SubItems.Count - 1
                                sScheduleTotalLines = sScheduleTotalLines & cmChar & ltmp.SubItems(c1).Text
                            Next
                            If i = 1 Or i = 2 Then
                                ' SubItems(7) here holds the "Count:" text, not a date.
                                sRTB2 = sRTB2 & sType & ": " & ltmp.SubItems(1).Text & smFeed
                                sRTB2 = sRTB2 & ListView1.Columns(2).Text & " recognition: " & ltmp.SubItems(2).Text & smFeed
                                sRTB2 = sRTB2 & sPrincipal & ": " & ltmp.SubItems(5).Text & smFeed
                                sRTB2 = sRTB2 & ltmp.SubItems(7).Text & smFeed
                            Else
                                sRTB2 = sRTB2 & sType & smFeed
                                sRTB2 = sRTB2 & sPrincipal & ": " & ltmp.SubItems(5).Text & smFeed
                                sRTB2 = sRTB2 & ltmp.SubItems(7).Text & smFeed
                            End If

                            sRTB2 = sRTB2 & "-------------------" & smFeed

                        End If
                    Next


                    ' The portfolio line appears only when the column 6 totals (field 29) add up
                    ' to more than zero. The four categories are summed column by column.
                    If GrandTotal(0, 6) + GrandTotal(1, 6) + GrandTotal(2, 6) + GrandTotal(3, 6) > 0 Then
                        Try
                            Dim sType As String = "Portfolio"
                            Dim sWYields As String = ""
                            Dim sWTitle As String = "$Weighted:"
                            ' This rate uses every row in the weighted sums, across all
                            ' categories. If the division fails, both the title and the value are
                            ' left blank.
                            Try
                                sWYields = Format(PreFaceSumOfYield / PreFaceSumOfBook, "#0.00000")
                            Catch
                                sWTitle = ""
                                sWYields = ""
                            End Try


                            Dim sCount As String = "Count: " & (GrandTotal(0, 0) + GrandTotal(1, 0) + GrandTotal(2, 0) + GrandTotal(3, 0))
                            ltmp = New ListViewItem(sType)
                            With ltmp
                                .SubItems.Add(Format(GrandTotal(0, 1) + GrandTotal(1, 1) + GrandTotal(2, 1) + GrandTotal(3, 1), "#,##0.00"))
                                .SubItems.Add(Format(GrandTotal(0, 2) + GrandTotal(1, 2) + GrandTotal(2, 2) + GrandTotal(3, 2), "#,##0.00"))
                                .SubItems.Add(Format(GrandTotal(0, 3) + GrandTotal(1, 3) + GrandTotal(2, 3) + GrandTotal(3, 3), "#,##0.00"))
                                .SubItems.Add(Format(GrandTotal(0, 4) + GrandTotal(1, 4) + GrandTotal(2, 4) + GrandTotal(3, 4), "#,##0.00"))
                                .SubItems.Add(Format(GrandTotal(0, 5) + GrandTotal(1, 5) + GrandTotal(2, 5) + GrandTotal(3, 5), "#,##0.00"))
                                .SubItems.Add(Format(GrandTotal(0, 6) + GrandTotal(1, 6) + GrandTotal(2, 6) + GrandTotal(3, 6), "#,##0.00"))
                                .SubItems.Add(sCount)
                                .SubItems.Add(sWTitle)
                                .SubItems.Add(sWYields)
                                ' "T" marks the portfolio line in the code column, in place of a
                                ' category letter.
                                .SubItems.Add("T")
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ltmp)
                            If sScheduleTotalLines <> "" Then
                                sScheduleTotalLines = sScheduleTotalLines & smdot
                            End If
                            sScheduleTotalLines = sScheduleTotalLines & ltmp.SubItems(0).Text
                            iAmScheduleTotalLines += 1
                            For c1 = 1 To ltmp.SubItems.Count - 1
                                sScheduleTotalLines = sScheduleTotalLines & cmChar & ltmp.SubItems(c1).Text
                            Next

                        Catch

                        End Try
                    End If

                    If iRecordCount > 0 Then
                        Dim totalledger As Double
                        For i = 0 To 3
                            ' This total sums list column 5 (field 29) across all categories and
                            ' is reported under the sPrincipal label.
                            totalledger = totalledger + GrandTotal(i, 5)
                        Next

                        sRTB2 = sRTB2 & "Total OK Count: " & iRecordCount & smFeed
                        sRTB2 = sRTB2 & sPrincipal & ": " & Format(totalledger, "#,##0.00") & smFeed
                        If PreFaceSumOfBook > 0 Then
                            Try
                                sRTB2 = sRTB2 & "$Weighted Rate: " & Format(PreFaceSumOfYield / PreFaceSumOfBook, "#0.00000") & smFeed
                                sRTB2 = sRTB2 & "Matured records are not included in any $Weighted rate calculations." & smFeed
                            Catch
                            End Try
                        End If


                        If iSecondPeriodMonths > 1 Then
                            sRTB2 = sRTB2 & "Accumulated and Balances are ""as of"" ending month." & smFeed
                        End If

                        sRTB2 = sRTB2 & "Double click any row record to view its entire schedule." & smFeed

                        ' The first note is added only when the error count is already zero, which
                        ' it is at this point after the reset above.
                        If BolExit And iAmImportErrorCount = 0 Then
                            sRTB2 = sRTB2 & cmRed & "Please note above error(s)." & smFeed
                        End If
                        ' The error line is added to the list and counted in
                        ' iAmScheduleTotalLines, but not added to sScheduleTotalLines.
                        If BolExit Then
                            ltmp = New ListViewItem("Error(s)")
                            ltmp.SubItems.Add(" ")
                            ltmp.SubItems.Add(" ")
                            ltmp.SubItems.Add(" ")
                            ltmp.SubItems.Add(" ")

                            ltmp.SubItems.Add(" ")
                            ltmp.SubItems.Add(" ")
                            ltmp.SubItems.Add(" ")
                            ltmp.SubItems.Add(" ")
                            ltmp.SubItems.Add(" ")
                            ltmp.SubItems.Add(" ")
                            ' Turning off the item style lets only the first cell take the error
                            ' colour.
                            ltmp.UseItemStyleForSubItems = False
                            ltmp.SubItems(0).BackColor = FColors.LblError.BackColor
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ltmp)
                            iAmScheduleTotalLines += 1
                        End If

                        Label1.Visible = True
                        Label1.BringToFront()
                        Label1.Refresh()
                    Else
                        sRTB2 = sRTB2 & "No records detected." & smFeed

                    End If

                    If iAmImportErrorCount > 0 Then
                        sRTB2 = sRTB2 & cmRed & "Error rows count: " & iAmImportErrorCount & smFeed
                    End If

                    ' These menus are enabled only after a recap that was not canceled and stayed
                    ' within the error limit. The two NET report menus also need
                    ' bmVALREREL53IsActive.
                    mMenuF2.Enabled = True
                    mMenuF3.Enabled = True
                    mMenuFP.Enabled = True
                    If modDocVALREREL.bmVALREREL53IsActive Then
                        mMenuNETReport.Enabled = True
                        mMenuNETReport2.Enabled = True
                    End If
                End If
            Else
                sRTB2 = sRTB2 & "Process was canceled." & smFeed
            End If
        Else
            sRTB2 = sRTB2 & "No records were imported." & smFeed
        End If
        ' The summary is written in every case, including cancel, error overflow and empty input.
        ModInvokeDelegates.ModInvokeCreateRichTextBox(RTB2, True, sRTB2)

        ' This restores the first-pass date and undoes the second-pass shift. When no rows were
        ' pasted, it restores the date the method started with.
        sCalcDate = sCDCalcDateWas


        ' The progress bar gets a value one past the row count before the list leaves update mode.
        qsubPBar(alPastedArray.Count + 1, Nothing, " ")
        ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)
        ListView1.Refresh()

    End Sub


End Class
