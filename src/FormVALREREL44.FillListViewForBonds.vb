' Builds the bond and vesting result list from pasted rows. Each row in alPastedArray is passed to
' pfunIsSamRecordOkayForBonds, and the fields of an accepted row are then read from samRecord.
' Each accepted row adds a ListView1 line and feeds the per-type totals in arr, the overall totals
' in Group and the par-weighted rate sums. After the loop, recap and portfolio lines go to the
' list and to sScheduleTotalLines, and the text report gathered in sRTB2 goes to RTB2. A second
' pass reads the interest figures stored by the first pass in alPass1Interest, so the first pass
' has to run before bThisIsSecondPass is set.
Partial Public Class FormVALREREL44
    Inherits MasterForm

    Dim iTotalRecordsExcluded As Integer
    Dim iExcludedRecordsCount As Integer
    Dim bColumnFisIssueCosts As Boolean
    ''' <summary>
    ''' Totals shared across the fill, re-dimensioned at each call: index 1 counts rows (excluded
    ''' ones too), 2 to 7 sum the six numeric list columns, 9 sums par and 10 sums par times rate; 0
    ''' and 8 stay zero.
    ''' </summary>
    Dim Group() As Double
    ''' <summary>
    ''' Only its last entry is touched here; it is removed when a row dated after the
    ''' amortize-through date is excluded.
    ''' </summary>
    Dim alIDindex As ArrayList
    ''' <summary>
    ''' One interest figure per row appended to alReDoArray during the first pass, so the same index
    ''' finds that row's figure on the second pass.
    ''' </summary>
    Dim alPass1Interest As ArrayList
    ''' <summary>
    ''' When True, the fill moves the calculation date forward by iSecondPeriodMonths and reads
    ''' alPass1Interest instead of rebuilding it.
    ''' </summary>
    Dim bThisIsSecondPass As Boolean
    Dim iSecondPeriodMonths As Integer
    ''' <summary>
    ''' Summary rows joined as text: cells split by cmChar, rows by smdot, with
    ''' iAmScheduleTotalLines counting the rows.
    ''' </summary>
    Dim sScheduleTotalLines As String
    Dim iAmScheduleTotalLines As Integer
    ''' <summary>
    ''' Report text gathered during the fill and written to RTB2 at its end.
    ''' </summary>
    Dim sRTB2 As String
    Dim sParAmortizeThruDate As String 'amortize through this date
    Dim bFirstRowPastedOkay As Boolean
    Dim alPastedArray As ArrayList
    ''' <summary>
    ''' Receives each accepted pasted row, in the same order as alPass1Interest.
    ''' </summary>
    Dim alReDoArray As ArrayList
    Dim sWasDate As String
    Dim sCalcDate As String
    Dim bUseYield As Boolean
    ''' <summary>
    ''' Rises when a row fails its check; once it passes 99 the import stops.
    ''' </summary>
    Private iAmImportErrorCount As Integer

    ''' <summary>
    ''' Runs the whole fill in one call: reset counters, set the calculation date, loop the pasted
    ''' rows, then write the summaries and the report. List updates are bracketed by begin and end
    ''' calls so ListView1 repaints once.
    ''' </summary>
    Private Sub psubFillListViewForBonds() 'New Bonds and Vesting
        Dim dbTotalBalance As Double
        Me.Cursor = Cursors.WaitCursor

        iExcludedRecordsCount = 0
        iTotalRecordsExcluded = 0
        bColumnFisIssueCosts = False
        ReDim Group(10)
        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)
        Dim sChoice As String = smUSCchoice
        Dim bErrorExit As Boolean = False
        Dim i, n As Integer
        Dim sTemp As String
        Dim sZ As String
        Dim LItem As ListViewItem 'add to listview
        Dim iType As Integer
        qsubPBar(-1, alPastedArray.Count, "Calculating " & alPastedArray.Count & " rows ....")
        alGraph = New ArrayList
        sRTB2 = ""
        sScheduleTotalLines = ""
        iAmScheduleTotalLines = 0
        'col=type,count,principal balance,accumulated
        Dim arr(0 To 3, 0 To 6) As Double
        Dim alRecordIDsThatVestedThisPeriod As New ArrayList
        bUseYield = False
        ' Choice "12" turns on bUseYield; any other choice leaves it False.
        If smUSCchoice = "12" Then
            bUseYield = True
        End If

        Dim iRowCount As Integer = 0
        iAmImportErrorCount = 0
        Dim sSave As String = sCalcDate
        ' Par sums (y) and par-times-rate sums (z) for the neither, discount and premium groups;
        ' dbTSV and dbTMV hold the same for all weighted rows, and each weighted rate is z / y.
        Dim Ty As Double = 0
        Dim Tz As Double = 0
        Dim Dy As Double = 0
        Dim Dz As Double = 0
        Dim Py As Double = 0
        Dim Pz As Double = 0
        Dim dbTMV As Double = 0
        Dim dbTSV As Double = 0
        Dim asY As String = ""
        Dim asZ As String = ""

        If alPastedArray.Count > 0 Then
            ' DP1's date becomes the calculation date, and sSave keeps it so the end of the call
            ' can undo a second-pass move.
            sCalcDate = ChangeToMDY(DP1.Value.ToShortDateString)
            sWasDate = sCalcDate
            ReDim amCF(14)
            amCF(1) = sCalcDate
            amCF(2) = sCalcDate
            sParAmortizeThruDate = sCalcDate : sSave = sCalcDate
            ListView1.Columns(3).Text = modfunGetAlphaMonthTickYear(sCalcDate)
            If bThisIsSecondPass = False Then
                alPass1Interest = New ArrayList
            Else
                ' Rebuilds the date with day 15 by keeping the first three characters and those
                ' from the sixth on, which relies on the month-day-year layout from ChangeToMDY.
                ' It then moves that date by iSecondPeriodMonths - 1 through modAddTime, and the
                ' result becomes the calculation and amortize-through date.
                Dim dx As Date = modAddTime(modGetDate(sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5), True), iSecondPeriodMonths - 1, 1)
                sCalcDate = ChangeDateToMDY(dx)
                sParAmortizeThruDate = sCalcDate
                Dim asD As String = modFunGetAlphaMonth(sSave) & "-" & modfunGetAlphaMonthTickYear(sCalcDate)
                asD = asD & "(" & iSecondPeriodMonths & "mos)"
                ' With a single month the header keeps the month set above.
                If iSecondPeriodMonths > 1 Then ListView1.Columns(3).Text = asD
            End If
            sPrincipal = "Balance"

            sTemp = " "
            sRTB2 = "Rows imported count: " & alPastedArray.Count & smFeed
            ' Offset added to each row index when it is checked; text that does not convert falls
            ' back to 1.
            Dim iAdjust As Integer = 1
            Try
                iAdjust = CInt(TboxCopyRow.Text)
            Catch ex As Exception
                iAdjust = 1
            End Try

            Dim iBegin As Integer = 0 'do not skip first or second row
            ' Only an exact "1" skips, and only when more than one row was pasted. The skipped row
            ' still gets a 0.00 interest placeholder and a slot in alReDoArray, so both lists stay
            ' index-aligned with later rows.
            If Trim(TboxCopyRow.Text) = "1" Then 'if user used textboxcopyrow, elim first row
                If alPastedArray.Count > 1 Then
                    iBegin = 1
                    iAdjust = 1  'so we skip first row
                    'we add first row data to some arrays as zero values
                    alReDoArray.Add(alPastedArray(0))
                    alPass1Interest.Add("0.00")
                    If pfunIsSamRecordOkayForBonds(0, CStr(alPastedArray(0)), 0) Then
                        bFirstRowPastedOkay = True
                    End If
                End If
            End If
            Try
                bColumnFisIssueCosts = False
                ' Issue-cost detection looks only at the first pasted row: its sixth field must be
                ' longer than three characters and start with ISS in any case. Any failure leaves
                ' the flag False.
                Dim XYZ() As String = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text)
                If UBound(XYZ) > 4 Then
                    If Len(XYZ(5)) > 3 Then
                        If UCase(Mid(XYZ(5), 1, 3)) = "ISS" Then bColumnFisIssueCosts = True
                    End If
                End If
            Catch ex As Exception
            End Try

            ' n counts rows actually placed in the list; it is local, so each call starts it at 0.
            For i = iBegin To alPastedArray.Count - 1
                Dim J As Integer = 0
                ' This loop runs once, so each Exit For inside it leaves this row's work. Cancel,
                ' the error limit and the import limit then also end the outer loop.
                For J = 1 To 1
                    ' Progress and cancel are checked every 25 rows, e.g. at i = 24, 49 and 74.
                    If (i + 1) Mod 25 = 0 Then
                        qsubPBar(i + 1, 0, " ")
                        If bmCancelPBar Then Exit For
                    End If
                    Dim iSaveError As Integer
                    ' The error count before the check separates a rejection that raised an error
                    ' from one that did not.
                    iSaveError = iAmImportErrorCount
                    If pfunIsSamRecordOkayForBonds(i + iAdjust, CStr(alPastedArray(i)), i) Then
                        ' n + 1 > ibShortCount stops at the row that would pass the limit: a limit
                        ' of 10 accepts 10 rows and stops on the 11th.
                        If bShortFile Then 'folks can only import limited amount of records
                            If n + 1 > ibShortCount Then
                                sRTB2 &= cmRed & "Demo maximum count has been exceeded.  Only " & ibShortCount & " records were imported." & smFeed
                                bErrorExit = True
                                Exit For
                            End If
                        End If
                        ' Added before the date exclusion below, so excluded rows still take a
                        ' slot in alReDoArray and alPass1Interest.
                        alReDoArray.Add(alPastedArray(i))
                        If bThisIsSecondPass = False Then
                            Try
                                ' First-pass interest is field 25 minus field 24; a field that
                                ' does not convert stores 0.00.
                                alPass1Interest.Add(CDec(samRecord(25)) - CDec(samRecord(24)))
                            Catch
                                alPass1Interest.Add("0.00")
                            End Try
                        Else
                            ' The stored first-pass figure at this row's index is subtracted from
                            ' field 25 and written into field 24, and the last almRecords entry is
                            ' repacked with modPack to carry it. Example: field 25 of 1,250.00
                            ' with 1,000.00 stored leaves 250.00.
                            Try
                                Dim dbCum As Decimal = CDec(alPass1Interest(alReDoArray.Count - 1)) 'acrrued as of firstmonth of pass2 - acrrued as of last month of pass1
                                dbCum = CDec(samRecord(25)) - dbCum
                                samRecord(24) = Format(dbCum, "#,##0.00") 'leave in the beginning amortization
                                almRecords(almRecords.Count - 1) = modPack()
                            Catch
                            End Try
                        End If
                        If RB9.Checked Then
                            ' Compares year and month only: a field-3 date in a later month than
                            ' the amortize-through date is excluded, while one in the same month
                            ' is kept.
                            If modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then
                                Try
                                    ' The excluded row still counts in Group(1) but adds no list
                                    ' line and no amounts.
                                    alIDindex.RemoveAt(alIDindex.Count - 1)
                                    Group(1) += 1
                                    iExcludedRecordsCount += 1
                                    iTotalRecordsExcluded += 1
                                Catch
                                End Try
                                Exit For 'if rb9 (as of date) selected, exclude any date after the as of date
                            End If
                        End If

                        Try
                            ' Column order: name (field 30), field 16, then fields 8, 24, 25, 26,
                            ' 42 and 29 as list columns 2 to 7, two dates, field 1 as the rate,
                            ' and last the type letter.
                            LItem = New ListViewItem(samRecord(30))

                            With LItem
                                .SubItems.Add(samRecord(16))
                                .SubItems.Add(samRecord(8))
                                .SubItems.Add(samRecord(24))
                                .SubItems.Add(samRecord(25))
                                .SubItems.Add(samRecord(26))
                                .SubItems.Add(samRecord(42)) 'par value of bond
                                .SubItems.Add(samRecord(29))
                                .SubItems.Add(ShowAnyDate(samRecord(3)))
                                .SubItems.Add(ShowAnyDate(samRecord(22)))
                                .SubItems.Add(samRecord(1))
                                iType = 3
                                ' Type from fields 4 and 5: both zero gives N (type 3), a larger
                                ' field 4 gives D (type 1), anything else gives P (type 2).
                                ' Example: 98.5 and 100 give P.
                                Dim dPeriod As Double = CDbl(samRecord(4))
                                Dim dPrice As Double = CDbl(samRecord(5))
                                If dPeriod = 0 And dPrice = 0 Then
                                    iType = 3
                                    sTemp = "N"
                                ElseIf dPeriod > dPrice Then
                                    iType = 1
                                    sTemp = "D"
                                Else '(this price >= last price) Then
                                    iType = 2
                                    sTemp = "P"
                                End If
                                Try
                                    ' Only rows whose name is non-empty and does not end in *, and
                                    ' whose field 42 is positive, enter the weighted sums, with
                                    ' field 42 as weight and field 1 as rate. Example: 1,000 at 5
                                    ' and 3,000 at 3 give (5,000 + 9,000) / 4,000 = 3.5. A failure
                                    ' here skips only the weighting.
                                    If samRecord(30) <> "" Then
                                        If Not samRecord(30).Substring(Len(samRecord(30)) - 1, 1) = "*" Then
                                            If CDbl(samRecord(42)) > 0 Then
                                                dbTSV += CDbl(samRecord(42))
                                                dbTMV += CDbl(samRecord(42)) * CDbl(samRecord(1))

                                                Group(9) += CDbl(samRecord(42))
                                                Group(10) += CDbl(samRecord(42)) * CDbl(samRecord(1))
                                                Select Case sTemp
                                                    Case "P"
                                                        Py += CDbl(samRecord(42))
                                                        Pz += CDbl(samRecord(42)) * CDbl(samRecord(1))
                                                    Case "D"
                                                        Dy += CDbl(samRecord(42))
                                                        Dz += CDbl(samRecord(42)) * CDbl(samRecord(1))
                                                    Case "N"
                                                        Ty += CDbl(samRecord(42))
                                                        Tz += CDbl(samRecord(42)) * CDbl(samRecord(1))
                                                End Select
                                            End If
                                        End If
                                    End If
                                Catch
                                End Try

                                .SubItems.Add(sTemp) 'for yield pricing
                            End With

                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, pfunLVBlue(LItem, 3, "3", False))

                            arr(iType, 0) += 1 'count for that type
                            Group(1) += 1 'count for all

                            ' The totals are read back from the item text, so text that does not
                            ' convert jumps to the Catch, which skips the remaining sums and the
                            ' count n for this row.
                            For ii As Integer = 1 To 6
                                arr(iType, ii) += CDbl(LItem.SubItems(ii + 1).Text)
                                Group(ii + 1) += CDbl(LItem.SubItems(ii + 1).Text)
                            Next

                            n += 1
                        Catch ex As Exception
                            ex.ToString()
                        End Try
                    ElseIf iSaveError < iAmImportErrorCount Then 'a sam is bad, 
                        bErrorExit = True
                        If iAmImportErrorCount > 99 Then
                            qsubImportErrorCountExceeded(99)
                            sRTB2 &= cmRed & cmBold & "ERROR COUNT EXCEEDED" & smFeed
                            sRTB2 &= "Please fix problem and import again." & smFeed
                            Exit For
                        End If
                    End If
                    ' Reaching imMaxImport always stops the loop, but it is reported as an error
                    ' only when more rows were pasted than the limit. Exactly 100 rows under a
                    ' limit of 100 end quietly.
                    If n >= imMaxImport Then
                        If alPastedArray.Count > imMaxImport Then
                            sRTB2 &= cmRed & "Maximum import count of " & imMaxImport & " records has been reached." & smFeed
                            bErrorExit = True 'if 100, there may be more records, so max error
                        End If
                        Exit For
                    End If
                Next
                If bmCancelPBar OrElse iAmImportErrorCount > 99 OrElse n >= imMaxImport Then Exit For
            Next

            ' Summaries, the report body and the menus are produced only when not canceled and
            ' with at most 99 errors.
            If bmCancelPBar = False Then
                If iAmImportErrorCount <= 99 Then
                    If iAmImportErrorCount > 0 Then
                        sRTB2 &= smFeed
                        sRTB2 &= cmRed & "Error rows count: " & iAmImportErrorCount & smFeed
                        ' The count is zeroed once it has been reported here.
                        iAmImportErrorCount = 0
                        sRTB2 &= smFeed
                    End If
                    sRTB2 &= "Recap:" & smFeed

                    'RECAP
                    For i = 0 To 3
                        ' Each row of arr gives one summary line: 1 discounts, 2 premiums, 3 the
                        ' neither group labeled None; row 0 is passed over because its count stays
                        ' zero. For discounts and premiums the letter sZ is the second or first
                        ' character of sPD, and it picks which weighted sums to show.
                        sTemp = "None" : sZ = "N"
                        Select Case i
                            Case 1 'total discounts
                                sTemp = "Total Discounts"
                                sZ = sPD.Substring(1, 1)
                            Case 2 'total premiums
                                sTemp = "Total Premiums"
                                sZ = sPD.Substring(0, 1)
                            Case 3
                                sZ = "N"
                        End Select

                        If arr(i, 0) > 0 Then
                            Dim sCount As String = "Count: " & arr(i, 0)
                            LItem = New ListViewItem(sTemp)
                            If i = 1 Or i = 2 Then LItem.BackColor = ModColorST2
                            asY = ""
                            asZ = ""
                            ' Each case shows z / y to five decimals only when its group has
                            ' weight, e.g. Pz of 14,000 over Py of 4,000 shows 3.50000.
                            Select Case sZ
                                Case "P" 'premium $Weighted hack
                                    If Py > 0 Then
                                        Try
                                            asY = Format(Pz / Py, "#0.00000")
                                            asZ = "$Weighted:"
                                        Catch
                                        End Try
                                    End If
                                Case "D" 'discounted $Weighted hack
                                    If Dz > 0 Then
                                        Try
                                            asY = Format(Dz / Dy, "#0.00000")
                                            asZ = "$Weighted:"
                                        Catch
                                        End Try
                                    End If
                                Case "N" 'discounted $Weighted hack
                                    If Tz > 0 Then
                                        Try
                                            asY = Format(Tz / Ty, "#0.00000")
                                            asZ = "$Weighted:"
                                        Catch
                                        End Try
                                    End If

                            End Select
                            ' Same layout as the detail lines: count, the six sums from arr, a
                            ' blank, the weighted label and value, then the letter.
                            With LItem
                                .SubItems.Add(sCount)
                                .SubItems.Add(Format(arr(i, 1), "#,##0.00"))
                                .SubItems.Add(Format(arr(i, 2), "#,##0.00"))
                                .SubItems.Add(Format(arr(i, 3), "#,##0.00"))
                                .SubItems.Add(Format(arr(i, 4), "#,##0.00"))
                                .SubItems.Add(Format(arr(i, 5), "#,##0.00"))
                                .SubItems.Add(Format(arr(i, 6), "#,##0.00"))
                                .SubItems.Add(" ")
                                .SubItems.Add(asZ)
                                .SubItems.Add(asY) 'weighted yield
                                .SubItems.Add(sZ) 'for yield pricing
                            End With
                            If i = 1 Or i = 2 Then
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, pfunLVBlue(LItem, 3, "3", False))
                            Else
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, LItem)
                            End If

                            ' Every summary row after the first is preceded by smdot, and every
                            ' cell after the label by cmChar.
                            If sScheduleTotalLines <> "" Then sScheduleTotalLines &= smdot
                            sScheduleTotalLines &= LItem.SubItems(0).Text
                            iAmScheduleTotalLines += 1
                            For ii As Integer = 1 To LItem.SubItems.Count - 1
                                sScheduleTotalLines &= cmChar & LItem.SubItems(ii).Text
                            Next

                            ' Discount and premium lines report count, recognition and balance;
                            ' the None group reports balance and count only. Cell 6 of a summary
                            ' holds arr(i, 5), the field 42 sum.
                            If i = 1 Or i = 2 Then
                                sRTB2 &= sTemp & ": " & LItem.SubItems(2).Text & smFeed
                                sRTB2 &= ListView1.Columns(3).Text & " recognition: " & LItem.SubItems(3).Text & smFeed
                                sRTB2 &= sPrincipal & ": " & LItem.SubItems(6).Text & smFeed
                                sRTB2 &= LItem.SubItems(1).Text & smFeed
                            Else
                                sRTB2 &= sTemp & smFeed
                                sRTB2 &= sPrincipal & ": " & LItem.SubItems(6).Text & smFeed
                                sRTB2 &= LItem.SubItems(1).Text & smFeed
                            End If
                            sRTB2 &= "-------------------" & smFeed
                        End If
                    Next

                    'PORTFOLIO
                    If arr(0, 6) + arr(1, 6) + arr(2, 6) + arr(3, 6) > 0 Then
                        ' Portfolio totals add all four rows of arr and appear only when the
                        ' column-6 sums are positive. Its rate is dbTMV / dbTSV over every
                        ' weighted row, and its letter is T.
                        Try
                            Dim sThisRate As String = "Portfolio"
                            asZ = "$Weighted:"
                            Try
                                asY = Format(dbTMV / dbTSV, "#0.00000")
                            Catch
                                asZ = "" : asY = ""
                            End Try
                            Dim sCount As String = "Count: " & arr(0, 0) + arr(1, 0) + arr(2, 0) + arr(3, 0)

                            LItem = New ListViewItem(sThisRate)
                            With LItem
                                .SubItems.Add(sCount)
                                .SubItems.Add(Format(arr(0, 1) + arr(1, 1) + arr(2, 1) + arr(3, 1), "#,##0.00"))
                                .SubItems.Add(Format(arr(0, 2) + arr(1, 2) + arr(2, 2) + arr(3, 2), "#,##0.00"))
                                .SubItems.Add(Format(arr(0, 3) + arr(1, 3) + arr(2, 3) + arr(3, 3), "#,##0.00"))
                                .SubItems.Add(Format(arr(0, 4) + arr(1, 4) + arr(2, 4) + arr(3, 4), "#,##0.00"))
                                .SubItems.Add(Format(arr(0, 5) + arr(1, 5) + arr(2, 5) + arr(3, 5), "#,##0.00"))
                                .SubItems.Add(Format(arr(0, 6) + arr(1, 6) + arr(2, 6) + arr(3, 6), "#,##0.00"))
                                .SubItems.Add(" ")
                                .SubItems.Add(asZ)
                                .SubItems.Add(asY) 'weighted yield
                                .SubItems.Add("T") 'for yield pricing
                            End With

                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, LItem)

                            If sScheduleTotalLines <> "" Then sScheduleTotalLines &= smdot
                            sScheduleTotalLines &= LItem.SubItems(0).Text
                            iAmScheduleTotalLines += 1
                            ' Reuses i, which the recap loop no longer needs.
                            For i = 1 To LItem.SubItems.Count - 1
                                sScheduleTotalLines &= cmChar & LItem.SubItems(i).Text
                            Next
                        Catch
                        End Try
                    End If 'arr(6)

                    ' dbTotalBalance sums arr column 5, the same field 42 totals shown as the
                    ' balance on each summary line.
                    If n > 0 Then
                        For i = 0 To 3
                            dbTotalBalance += arr(i, 5)
                        Next
                        sRTB2 &= "Total OK Count: " & n & smFeed
                        sRTB2 &= sPrincipal & ": " & Format(dbTotalBalance, "#,##0.00") & smFeed
                        If dbTSV > 0 Then
                            Try
                                sRTB2 &= "$Weighted Rate: " & Format(dbTMV / dbTSV, "#0.00000") & smFeed
                                sRTB2 &= "Matured records are not included in any $Weighted rate calculations." & smFeed
                            Catch
                            End Try
                        End If
                        If iSecondPeriodMonths > 1 Then sRTB2 &= "Accumulated and Balances are ""as of"" ending month." & smFeed
                        sRTB2 &= "Double click any row record to view its entire schedule." & smFeed
                        If bErrorExit And iAmImportErrorCount = 0 Then
                            sRTB2 &= cmRed & "Please note above error(s)." & smFeed
                        End If
                        ' The error line colors only its first cell, which requires
                        ' UseItemStyleForSubItems to be False. It adds one to
                        ' iAmScheduleTotalLines but no text to sScheduleTotalLines.
                        If bErrorExit Then
                            LItem = New ListViewItem("Error(s)")
                            With LItem
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                            End With
                            LItem.UseItemStyleForSubItems = False
                            LItem.SubItems(0).BackColor = FColors.LblError.BackColor
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, LItem)
                            iAmScheduleTotalLines += 1
                        End If
                        Label1.Visible = True
                        Label1.BringToFront()
                        Label1.Refresh()
                    Else
                        sRTB2 &= "No records detected." & smFeed
                    End If

                    If iAmImportErrorCount > 0 Then
                        sRTB2 &= cmRed & "Error rows count: " & iAmImportErrorCount & smFeed
                    End If

                    ' The report menus open once a fill completes; the two NET menus also need
                    ' bmVALREREL53IsActive.
                    mMenuF2.Enabled = True
                    mMenuF3.Enabled = True
                    mMenuFP.Enabled = True
                    If bmVALREREL53IsActive Then
                        mMenuNETReport.Enabled = True
                        mMenuNETReport2.Enabled = True
                    End If

                End If 'more than 99 errors
            Else
                sRTB2 &= "Process was canceled." & smFeed
            End If

        Else 'no records pasted
            sRTB2 &= "No records were imported." & smFeed
        End If

        ' The report is written on every path, including cancel and an empty paste.
        ModInvokeDelegates.ModInvokeCreateRichTextBox(RTB2, True, sRTB2)

        ' Restores the date saved before any second-pass move.
        sCalcDate = sSave
        ' Sets the progress bar to a position one past the row count.
        qsubPBar(alPastedArray.Count + 1, 0, " ")
        ' Ends the update begun at the start; no branch leaves the method early, so the pair
        ' always matches.
        ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)
        ListView1.Refresh()
    End Sub

End Class
