' Turns the pasted bond rows into a straight-line listing: it checks each row, adds it to
' ListView1, and builds recap lines, a portfolio total and a report that goes into RTB2. Many
' form-level fields carry state between calls. alPass1Interest is filled on the first pass and
' read back on a second pass (bThisIsSecondPass), where it turns accumulated interest into
' interest for the period. The per-row values dLVPar, dLVCarryingBalance, dLVPremium, dLVDiscount
' and dLVCouponRate are set by pfunIsSamRecordOkayForBonds, which must succeed before they are
' read. sScheduleTotalLines and iAmScheduleTotalLines hold the recap rows as delimited text.
Partial Public Class FormVALRERELCompareDirectories
    Inherits MasterForm

    ''' <summary>
    ''' Running totals indexed through R members; the method ReDims it to 11 elements each run, so
    ''' totals start again from zero. Group(x + 1) takes the sums of numeric columns 1 to 6, so
    ''' indexes 2 to 7 hold them.
    ''' </summary>
    Private Group() As Double

    ''' <summary>
    ''' Filled on the first pass with one entry per accepted row: the accumulated interest minus the
    ''' original interest. It is either a Decimal or the text "0.00", and the second pass reads it
    ''' back by the row index j.
    ''' </summary>
    Private alPass1Interest As ArrayList
    Private bThisIsSecondPass As Boolean
    ''' <summary>
    ''' Length of the second period in months. A value above 1 renames the period column and adds an
    ''' "as of" note to the report.
    ''' </summary>
    Private iSecondPeriodMonths As Integer

    ''' <summary>
    ''' Recap and portfolio rows as text. Rows are joined by smdot and fields by cmChar;
    ''' iAmScheduleTotalLines counts the rows.
    ''' </summary>
    Private sScheduleTotalLines As String
    Private iAmScheduleTotalLines As Integer
    Private sRTB2 As String
    Private sParAmortizeThruDate As String
    ''' <summary>
    ''' Values for the current row. This method only reads them, so they must come from the row
    ''' check just before.
    ''' </summary>
    Private dLVPar As Double
    Private dLVCarryingBalance As Double
    Private dLVPremium As Double
    Private dLVDiscount As Double
    Private dLVCouponRate As Double
    Private bFirstRowPastedOkay As Boolean
    ''' <summary>
    ''' Input rows. Accepted rows are appended to alReDoArray, which this method never clears.
    ''' </summary>
    Private alPastedArray As ArrayList
    Private alReDoArray As ArrayList
    Private sWasDate As String
    Private sCalcDate As String
    Private bUseYield As Boolean
    Private iAmImportErrorCount As Integer

    Private sExpense As String
    Private sIncome As String
    Private sPrincipal As String
    ''' <summary>
    ''' Two characters. Character 1 is the type letter for the income recap row and character 0 the
    ''' letter for the expense recap row.
    ''' </summary>
    Private sPD As String

    Private Sub psubFillListViewForBondStraightLine()

        Dim dA As Double
        Me.Cursor = Cursors.WaitCursor
        ' Resets the running totals before any row is summed.
        ReDim Group(10)
        ' Paired with the EndUpdate at the end. Every path reaches that call, so the list is
        ' redrawn once.
        modInvokeDelegates.ModInvokeListViewBeginUpdate(Me.ListView1)

        Dim bError As Boolean = False
        Dim iIndex As Integer
        Dim x As Integer
        qsubPBar(-1, Me.alPastedArray.Count, "Calculating " & CStr(Me.alPastedArray.Count) & " rows ....")

        Dim lvi As ListViewItem
        ' Row iPD (1 = discount, 2 = premium, 3 = neither) gets the count in column 0 and the sums
        ' of numeric sub-items 1 to 6 in columns 1 to 6. Nothing in this method adds to row 0.
        Dim dGroup(3, 6) As Double
        Dim alTemp As New ArrayList

        Me.bUseYield = False
        ' bUseYield is only set here, from smUSCchoice equal to "12". It is not read later in this
        ' method.
        If smUSCchoice = "12" Then
            Me.bUseYield = True
        End If

        Me.sScheduleTotalLines = ""
        Me.iAmScheduleTotalLines = 0

        Dim iRowCount As Integer = 0
        Dim j As Integer
        Dim sType As String

        Me.iAmImportErrorCount = 0

        Dim dLVsCouponG3 As Double
        Dim dLVsCouponT1 As Double
        Dim dLVsCouponG2 As Double
        Dim dLVsInterestT As Double
        Dim dLVsWeightG3 As Double
        Dim dLVsWeightT1 As Double
        Dim dLVsWeightG2 As Double
        Dim dLVsWeightT As Double
        Dim sWeightedCoupon As String = ""
        Dim sTemp As String = ""
        Dim sIDate As String

        ' Holds the entry value of sCalcDate. On the non-empty path it is overwritten with the
        ' picker date at the next reassignment, so the restore at the end undoes only the
        ' second-pass shift.
        sIDate = sCalcDate
        dLVsCouponG3 = 0
        dLVsCouponT1 = 0
        dLVsCouponG2 = 0
        dLVsInterestT = 0
        dLVsWeightG3 = 0
        dLVsWeightT1 = 0
        dLVsWeightG2 = 0
        dLVsWeightT = 0

        If Me.alPastedArray.Count > 0 Then
            ' The calculation date comes from DP1 in MDY text form and seeds amCF entries 1 and 2
            ' and the amortize-through date.
            sCalcDate = ChangeToMDY(Me.DP1.Value.ToShortDateString)
            Me.sWasDate = sCalcDate
            ReDim amCF(14)
            amCF(1) = sCalcDate
            amCF(2) = sCalcDate
            Me.sParAmortizeThruDate = sCalcDate
            sIDate = sCalcDate
            Me.ListView1.Columns(2).Text = modfunGetAlphaMonthTickYear(sCalcDate)

            Dim dTemp As Date

            If Not Me.bThisIsSecondPass Then
                Me.alPass1Interest = New ArrayList
            Else
                ' Keeps the "MM/" and "/YYYY" parts of the MDY text and sets the day to 15.
                ' modAddTime then moves the date by iSecondPeriodMonths - 1, and the result
                ' becomes the new sCalcDate and amortize-through date.
                dTemp = modAddTime(modGetDate(sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5), True), Me.iSecondPeriodMonths - 1, 1)
                sCalcDate = ChangeDateToMDY(dTemp)
                sParAmortizeThruDate = sCalcDate
                ' The header runs from the start month (sIDate) to the shifted end month-year,
                ' with the month count appended. It is applied only when the period is longer than
                ' one month.
                sTemp = modFunGetAlphaMonth(sIDate) & "-" & modfunGetAlphaMonthTickYear(sCalcDate)
                sTemp = sTemp & "(" & CStr(Me.iSecondPeriodMonths) & "mos)"
                If Me.iSecondPeriodMonths > 1 Then Me.ListView1.Columns(2).Text = sTemp
            End If

            ' Set again so amCF carries the shifted date on a second pass, or the picker date
            ' otherwise.
            amCF(1) = sCalcDate
            amCF(2) = sCalcDate

            sType = " "
            sRTB2 = "Rows imported count: " & CStr(Me.alPastedArray.Count) & smFeed

            Dim iCounter As Integer = 1
            ' The offset added to j to give the row number passed to the checker. Text that cannot
            ' be read as a number falls back to 1. For example, a value of 5 makes row j = 0
            ' report as row 5.
            Try
                iCounter = CInt(Me.TboxCopyRow.Text)
            Catch
                iCounter = 1
            End Try

            Dim iSkiRows As Integer = 0
            ' When the field is "1" and there is more than one row, row 0 is checked as row 0 and
            ' kept without being listed. A "0.00" placeholder keeps alPass1Interest in step with
            ' j, and the loop starts at 1.
            If Trim(Me.TboxCopyRow.Text) = "1" Then
                If Me.alPastedArray.Count > 1 Then
                    iSkiRows = 1
                    iCounter = 1
                    Me.alReDoArray.Add(Me.alPastedArray.Item(0))
                    Me.alPass1Interest.Add("0.00")
                    If pfunIsSamRecordOkayForBonds(0, CStr(Me.alPastedArray.Item(0))) Then Me.bFirstRowPastedOkay = True
                End If
            End If

            For j = iSkiRows To Me.alPastedArray.Count - 1
                ' Progress updates and the cancel check happen only on every 25th row, for example
                ' j = 24. A cancel takes effect only then.
                If (j + 1) Mod 25 = 0 Then
                    qsubPBar(j + 1, 0, " ")
                    If moddata.bmCancelPBar Then Exit For
                End If
                ' Snapshot of the error count. If the checker fails a row and the count has risen
                ' past this snapshot, the row counts as an error.
                iIndex = Me.iAmImportErrorCount
                If Me.pfunIsSamRecordOkayForBonds(j + iCounter, CStr(Me.alPastedArray.Item(j))) Then
                    Me.alReDoArray.Add(Me.alPastedArray.Item(j))
                    If Not Me.bThisIsSecondPass Then
                        Try
                            ' Any failed conversion stores the text "0.00" instead. The CDec on
                            ' the second pass reads both forms.
                            Me.alPass1Interest.Add(CDec(samRecord(RI.faccinterest)) - CDec(samRecord(RI.orginterest)))
                        Catch
                            Me.alPass1Interest.Add("0.00")
                        End Try
                    Else
                        Try
                            ' Period interest is the accumulated interest now minus the stored
                            ' first-pass difference. It is written back as formatted text, and the
                            ' record is repacked over the last entry of almRecords.
                            Dim dClass As Decimal = CDec(Me.alPass1Interest.Item(j))
                            dClass = CDec(samRecord(RI.faccinterest)) - dClass
                            samRecord(RI.orginterest) = Format(dClass, "#,##0.00")
                            almRecords(almRecords.Count - 1) = modPack()
                        Catch
                        End Try
                    End If

                    Try
                        lvi = New ListViewItem(samRecord(RI.securedata))
                        With lvi
                            .SubItems.Add(samRecord(RI.CUSIPident))

                            .SubItems.Add(samRecord(RI.orginterest))
                            .SubItems.Add(samRecord(RI.faccinterest))
                            .SubItems.Add(samRecord(RI.ytmBasis))

                            .SubItems.Add(Format(Me.dLVPar, "#,##0.00"))
                            .SubItems.Add(Format(Me.dLVCarryingBalance, "#,##0.00"))

                            .SubItems.Add(moddata.ShowAnyDate(samRecord(RI.settlementdate)))
                            .SubItems.Add(moddata.ShowAnyDate(samRecord(RI.maturitydate)))

                            .SubItems.Add(Format(Me.dLVCouponRate, "#0.00000"))

                            ' All six sub-items are parsed before the row is added. A bad value
                            ' therefore throws before the row is shown or counted.
                            Dim dCols(6) As Double
                            For x = 1 To 6
                                dCols(x) = CDbl(.SubItems(x).Text)
                            Next x

                            Dim iPD As Integer = 3
                            Dim dDiscount As Double = Me.dLVDiscount
                            Dim dPremium As Double = Me.dLVPremium
                            ' Both zero gives "N" and group 3. Otherwise discount strictly greater
                            ' gives "D" and group 1, and anything else gives "P" and group 2. For
                            ' example, discount 5 and premium 5 gives "P".
                            If dDiscount = 0 And dPremium = 0 Then
                                iPD = 3
                                sType = "N"
                            ElseIf dDiscount > dPremium Then
                                iPD = 1 : sType = "D"
                            Else
                                iPD = 2 : sType = "P"
                            End If
                            Try
                                ' A code ending in "*" is treated as matured, and so is an empty
                                ' code. Such rows still count in dGroup and the totals, but their
                                ' par and par times coupon stay out of every weighted-rate sum.
                                If samRecord(RI.securedata) <> "" Then
                                    If (samRecord(RI.securedata).Substring(Len(samRecord(RI.securedata)) - 1, 1)) <> "*" Then
                                        ' Not matured

                                        dLVsWeightT += Me.dLVPar
                                        dLVsInterestT += (Me.dLVPar * Me.dLVCouponRate)
                                        Group(R.rParTotal) += Me.dLVPar
                                        Group(R.rGrandTotal) += (Me.dLVPar * Me.dLVCouponRate)
                                        Select Case sType
                                            Case "P"
                                                dLVsWeightT1 += Me.dLVPar
                                                dLVsCouponT1 += Me.dLVPar * Me.dLVCouponRate
                                            Case "D"
                                                dLVsWeightG3 += Me.dLVPar
                                                dLVsCouponG3 += Me.dLVPar * Me.dLVCouponRate
                                            Case "N"
                                                dLVsWeightG2 += Me.dLVPar
                                                dLVsCouponG2 += Me.dLVPar * Me.dLVCouponRate
                                        End Select
                                    End If
                                End If
                            Catch
                            End Try

                            .SubItems.Add(sType)

                            modInvokeDelegates.ModInvokeListViewAddItem(Me.ListView1, lvi)

                            ' Counting happens after the row is added, and both come after the
                            ' parse at the top, so a row is either shown and summed or neither.
                            dGroup(iPD, 0) += 1 'count
                            Group(R.rOKCount) += 1
                            ' Sub-items 1 to 6 are summed by position, so they must stay numeric
                            ' text in this order. Text CDbl cannot read throws to the catch below
                            ' before the row is shown or summed, and counts as an error row.
                            For x = 1 To 6
                                dGroup(iPD, x) += dCols(x)
                                Group(x + 1) += dCols(x)
                            Next x
                            iRowCount += 1
                        End With ' lvi
                    Catch ex As Exception
                        ex.ToString()
                        ' A row that throws is not listed. It raises the error count and sets
                        ' bError, which later adds the "Error(s)" row.
                        Me.iAmImportErrorCount += 1
                        bError = True
                    End Try
                Else
                    If iIndex < Me.iAmImportErrorCount Then
                        bError = True
                        ' More than 99 errors stops the loop. The check below then skips the
                        ' recap, the totals and the menu enabling.
                        If Me.iAmImportErrorCount > 99 Then
                            qsubImportErrorCountExceeded(99)
                            Me.sRTB2 &= cmRed & cmBold & "ERROR COUNT EXCEEDED" & smFeed
                            Me.sRTB2 &= "Please fix problem and import again." & smFeed
                            Exit For
                        End If
                    End If
                End If

                ' Stops after imMaxImport listed rows. The limit message and error flag appear
                ' only if more rows were pasted than the cap.
                If iRowCount >= imMaxImport Then
                    If Me.alPastedArray.Count > imMaxImport Then
                        Me.sRTB2 &= cmRed & "Maximum import count of " & CStr(imMaxImport) & " records has been reached." & smFeed
                        bError = True
                    End If
                    Exit For
                End If

                ' The same stop for bShortFile with the lower ibShortCount limit.
                If bShortFile AndAlso iRowCount >= ibShortCount Then
                    If Me.alPastedArray.Count > ibShortCount Then
                        Me.sRTB2 &= cmRed & "Demo maximum count of " & CStr(ibShortCount) & " records has been reached." & smFeed
                        bError = True
                    End If
                    Exit For
                End If
            Next

            If Not moddata.bmCancelPBar Then
                If Me.iAmImportErrorCount <= 99 Then
                    If Me.iAmImportErrorCount > 0 Then
                        Me.sRTB2 &= smFeed
                        Me.sRTB2 &= cmRed & "Error rows count: " & CStr(Me.iAmImportErrorCount) & smFeed
                        ' The count is cleared after it is reported, so the later checks that need
                        ' a zero count see zero here.
                        Me.iAmImportErrorCount = 0
                        Me.sRTB2 &= smFeed
                    End If

                    Me.sRTB2 &= "Recap:" & smFeed
                    Dim sTitle As String
                    ' One recap row for each dGroup row that has a count. The type letter for rows
                    ' 1 and 2 comes from sPD and picks which weighted rate is shown.
                    For j = 0 To 3
                        sTitle = "None: " : sType = "N"
                        Select Case j
                            Case 0 : sTitle = "None: "
                            Case 1 : sTitle = Me.sIncome & "s: " : sType = Me.sPD.Substring(1, 1)
                            Case 2 : sTitle = Me.sExpense & "s: " : sType = Me.sPD.Substring(0, 1)
                            Case 3
                                sType = "N"
                        End Select

                        If dGroup(j, 0) > 0 Then
                            Dim sDiscPrem As String = " Count " & CStr(dGroup(j, 0))
                            sTitle &= sDiscPrem
                            lvi = New ListViewItem(sTitle)
                            If j = 1 Or j = 2 Then lvi.BackColor = modColor.ModColorST2
                            sTemp = ""
                            sWeightedCoupon = ""

                            Select Case sType
                                Case "P"
                                    ' The weighted coupon is the sum of par times coupon divided
                                    ' by the sum of par for that type. For example, par 100 at
                                    ' 0.05 and par 300 at 0.03 give (5 + 9) / 400 = 0.035.
                                    If dLVsWeightT1 > 0 Then
                                        Try
                                            sTemp = Format(dLVsCouponT1 / dLVsWeightT1, "#0.00000")
                                            sWeightedCoupon = "$Weighted:"
                                        Catch
                                        End Try
                                    End If
                                Case "D"
                                    If dLVsCouponG3 > 0 Then
                                        Try
                                            sTemp = Format(dLVsCouponG3 / dLVsWeightG3, "#0.00000")
                                            sWeightedCoupon = "$Weighted:"
                                        Catch
                                        End Try
                                    End If
                                Case "N"
                                    If dLVsCouponG2 > 0 Then
                                        Try
                                            sTemp = Format(dLVsCouponG2 / dLVsWeightG2, "#0.00000")
                                            sWeightedCoupon = "$Weighted:"
                                        Catch
                                        End Try
                                    End If
                            End Select

                            With lvi
                                ' Columns 1 to 6 follow the same order as the detail rows, so each
                                ' total sits under the column it sums.
                                .SubItems.Add(Format(dGroup(j, 1), "#,##0.00"))
                                .SubItems.Add(Format(dGroup(j, 2), "#,##0.00"))
                                .SubItems.Add(Format(dGroup(j, 3), "#,##0.00"))
                                .SubItems.Add(Format(dGroup(j, 4), "#,##0.00"))
                                .SubItems.Add(Format(dGroup(j, 5), "#,##0.00"))
                                .SubItems.Add(Format(dGroup(j, 6), "#,##0.00"))
                                .SubItems.Add(" ")
                                .SubItems.Add(sWeightedCoupon)
                                .SubItems.Add(sTemp)
                                .SubItems.Add(sType)
                                modInvokeDelegates.ModInvokeListViewAddItem(Me.ListView1, lvi)
                                ' Each recap row is also kept as text: smdot before every row but
                                ' the first, and cmChar before each sub-item after the title.
                                If Me.sScheduleTotalLines <> "" Then Me.sScheduleTotalLines &= smdot
                                Me.sScheduleTotalLines &= lvi.SubItems(0).Text
                                Me.iAmScheduleTotalLines += 1
                                For x = 1 To lvi.SubItems.Count - 1
                                    Me.sScheduleTotalLines &= cmChar & lvi.SubItems(x).Text
                                Next x

                                If j = 1 Or j = 2 Then
                                    ' The report reads sub-item 2 as the recognition total,
                                    ' sub-item 1 as deferral and sub-item 5 under the sPrincipal
                                    ' label.
                                    Me.sRTB2 &= sTitle & " Total recognition for " & Me.ListView1.Columns(2).Text & ": " & lvi.SubItems(2).Text & smFeed
                                Else
                                    Me.sRTB2 &= sTitle & smFeed
                                End If
                                Me.sRTB2 &= "Deferral: " & lvi.SubItems(1).Text & smFeed
                                Me.sRTB2 &= Me.sPrincipal & ": " & lvi.SubItems(5).Text & smFeed
                                Me.sRTB2 &= "-------------------" & smFeed
                            End With
                        End If
                    Next j

                    ' The portfolio row is added only when the summed column 6 across all groups
                    ' is positive. Its rate uses every unmatured row regardless of type, and a
                    ' zero weight leaves the rate cells blank.
                    If dGroup(0, 6) + dGroup(1, 6) + dGroup(2, 6) + dGroup(3, 6) > 0 Then
                        Try
                            sTitle = "Portfolio: Count " & CStr(dGroup(0, 0) + dGroup(1, 0) + dGroup(2, 0) + dGroup(3, 0))
                            sWeightedCoupon = "$Weighted:"
                            Try
                                If dLVsWeightT > 0 Then
                                    sTemp = Format(dLVsInterestT / dLVsWeightT, "#0.00000")
                                Else
                                    sWeightedCoupon = ""
                                    sTemp = ""
                                End If
                            Catch
                                sWeightedCoupon = ""
                                sTemp = ""
                            End Try

                            lvi = New ListViewItem(sTitle)
                            With lvi
                                .SubItems.Add(Format(dGroup(0, 1) + dGroup(1, 1) + dGroup(2, 1) + dGroup(3, 1), "#,##0.00"))
                                .SubItems.Add(Format(dGroup(0, 2) + dGroup(1, 2) + dGroup(2, 2) + dGroup(3, 2), "#,##0.00"))
                                .SubItems.Add(Format(dGroup(0, 3) + dGroup(1, 3) + dGroup(2, 3) + dGroup(3, 3), "#,##0.00"))
                                .SubItems.Add(Format(dGroup(0, 4) + dGroup(1, 4) + dGroup(2, 4) + dGroup(3, 4), "#,##0.00"))
                                .SubItems.Add(Format(dGroup(0, 5) + dGroup(1, 5) + dGroup(2, 5) + dGroup(3, 5), "#,##0.00"))
                                .SubItems.Add(Format(dGroup(0, 6) + dGroup(1, 6) + dGroup(2, 6) + dGroup(3, 6), "#,##0.00"))
                                .SubItems.Add(" ")
                                .SubItems.Add(sWeightedCoupon)
                                .SubItems.Add(sTemp)
                                ' Type "T" marks the portfolio total row, unlike the N/D/P letters
                                ' on detail and recap rows.
                                .SubItems.Add("T")
                                modInvokeDelegates.ModInvokeListViewAddItem(Me.ListView1, lvi)
                                If Me.sScheduleTotalLines <> "" Then Me.sScheduleTotalLines &= smdot
                                Me.sScheduleTotalLines &= lvi.SubItems(0).Text
                                Me.iAmScheduleTotalLines += 1
                                For x = 1 To lvi.SubItems.Count - 1
                                    Me.sScheduleTotalLines &= cmChar & lvi.SubItems(x).Text
                                Next x
                            End With
                        Catch
                        End Try
                    End If


                    If iRowCount > 0 Then
                        For x = 0 To 3
                            ' dA adds column 5 of every group, the summed par shown under
                            ' sPrincipal.
                            dA += dGroup(x, 5)
                        Next x
                        Me.sRTB2 &= "Total OK Count: " & CStr(iRowCount) & smFeed
                        Me.sRTB2 &= Me.sPrincipal & ": " & Format(dA, "#,##0.00") & smFeed
                        If dLVsWeightT > 0 Then
                            Try
                                Me.sRTB2 &= "$Weighted Rate: " & Format(dLVsInterestT / dLVsWeightT, "#0.00000") & smFeed
                                Me.sRTB2 &= "Matured records are not included in any $Weighted rate calculations." & smFeed
                            Catch
                            End Try
                        End If
                        If Me.iSecondPeriodMonths > 1 Then
                            Me.sRTB2 &= "Accumulated and Balances are ""as of"" ending month." & smFeed
                        End If

                        Me.sRTB2 &= "Double click any row record to view its entire schedule." & smFeed
                        If bError And Me.iAmImportErrorCount = 0 Then Me.sRTB2 &= cmRed & "Please note above error(s)." & smFeed

                        ' A marker row with a blank cell for each remaining column. Turning off
                        ' item style lets only the first cell take the error color.
                        If bError Then
                            lvi = New ListViewItem("Error(s)")
                            For j = 1 To Me.ListView1.Columns.Count - 1
                                lvi.SubItems.Add(" ")
                            Next j
                            lvi.UseItemStyleForSubItems = False
                            lvi.SubItems(0).BackColor = modColor.FColors.LblError.BackColor
                            modInvokeDelegates.ModInvokeListViewAddItem(Me.ListView1, lvi)
                        End If
                        Me.Label1.Visible = True
                        Me.Label1.BringToFront()
                        Me.Label1.Refresh()
                    Else
                        Me.sRTB2 &= "No records detected." & smFeed
                    End If

                    If Me.iAmImportErrorCount > 0 Then Me.sRTB2 &= cmRed & "Error rows count: " & CStr(Me.iAmImportErrorCount) & smFeed
                    ' The menus are enabled only when the run was not canceled and stayed within
                    ' 99 errors.
                    Me.mMenuF2.Enabled = True
                    Me.mMenuF3.Enabled = True
                End If
            Else
                Me.sRTB2 &= "Process was canceled." & smFeed
            End If
        Else
            Me.sRTB2 &= "No records were pasted." & smFeed
        End If

        ' Called on every path after the loop, with one more than the pasted row count.
        qsubPBar(Me.alPastedArray.Count + 1, 0, " ")
        ' The report is written to RTB2 on every path, including the no-rows and canceled
        ' messages.
        psubModDocCreateRichTextBox(Me.RTB2, True, Me.sRTB2)
        ' Restores the date held in sIDate, so a second pass does not leave the shifted period end
        ' in sCalcDate.
        sCalcDate = sIDate

        modInvokeDelegates.ModInvokeListViewEndUpdate(Me.ListView1)
        Me.ListView1.Refresh()

    End Sub

End Class
