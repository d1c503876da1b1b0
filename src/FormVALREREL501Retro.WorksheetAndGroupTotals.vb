' Keeps running totals at three levels (fee type, worksheet and group) and writes them into
' ListView1 as formatted summary rows. The worksheet and group totals are two-dimensional arrays
' whose first index is a type row from 0 to 3, where rows 0 and 3 show as None, 1 as Income and 2
' as Expense. Each display method writes one row per type that has a non-zero count, may add a net
' income recap, and then clears its own totals, so each total covers only what was accumulated
' since the previous display. The fee-type recap works the same way with dFourFeesTotal and
' dFourFeesBookValue, and it also reads the next fee ID from modDATA.samRecord(30). Every row
' added to ListView1 here is followed by a matching "No" entry in alindex.
Partial Public Class FormVALREREL501Retro
    Inherits MasterForm











    ''' <summary>
    ''' Clears all columns of the four type rows of dWorksheetTotals, taking the width from UBound
    ''' so added columns are covered, plus the rate sums at rows and columns 1 to 3 of
    ''' dWorksheetTotalExtensions; psubDisplayWorksheetTotals calls it as its last step.
    ''' </summary>
    Private Sub psubZeroTheWorksheetTotals()

        'this sub zeroes the worksheet totals
        Dim i, j, k As Integer
        k = 0

        For j = 0 To 3

            For i = 0 To UBound(dWorksheetTotals, 2)
                dWorksheetTotals(j, i) = 0
            Next i

        Next j

        For k = 1 To 3
            dWorksheetTotalExtensions(k, 1) = 0
            dWorksheetTotalExtensions(k, 2) = 0
            dWorksheetTotalExtensions(k, 3) = 0
        Next k

    End Sub
    ''' <summary>
    ''' Splits sId on smdiamond with a case-insensitive text compare, then returns either the first
    ''' piece alone or the first and last pieces rejoined by the separator.
    ''' </summary>
    Private Function modfunRemoveDiamondsFromID(sId As String, bReturnDescription As Boolean) As String
        Dim sTemp() As String
        ' The input is the starting result, so any exception below hands sId back unchanged.
        modfunRemoveDiamondsFromID = sId
        Try

            'remove diamonds
            sTemp = Split(sId, smdiamond, -1, CompareMethod.Text)

            'return description
            If bReturnDescription Then

                ' Description mode keeps only the text before the first separator, for example
                ' "Fee" from the pieces "Fee ", " X" and "Code".
                modfunRemoveDiamondsFromID = Trim(sTemp(0))

            Else

                ' With the same pieces "Fee ", " X" and "Code", this branch returns "Fee" followed
                ' by the separator and "Code", so the middle pieces are dropped; an ID with no
                ' separator comes back trimmed and nothing else.
                modfunRemoveDiamondsFromID = Trim(sTemp(0))
                If UBound(sTemp) > 0 Then
                    modfunRemoveDiamondsFromID = modfunRemoveDiamondsFromID & modDATA.smdiamond & sTemp(UBound(sTemp))
                End If

            End If

        Catch ex As Exception
            modfunRemoveDiamondsFromID = sId
        End Try

        ' This final Trim covers both branches and the fallback, including the untrimmed last
        ' piece.
        modfunRemoveDiamondsFromID = Trim(modfunRemoveDiamondsFromID)

    End Function

    ''' <summary>
    ''' Does nothing unless bmVALREREL10CreateMultipleRecordsForMultipleFees is set; shows the recap of
    ''' the fee type just finished, then starts the next one from samRecord(30).
    ''' </summary>
    Private Sub psubMultipleFeeIDTotals(sID As String)
        Dim dWeightedAverage As Double
        If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
            Try


                dWeightedAverage = 0

                ' The effective rate is dFourFeesTotal(2) / dFourFeesTotal(3); for example, 300 /
                ' 10000 shows as 0.03000. If either value is zero, the rate stays 0, which also
                ' keeps the division off a zero divisor.
                If dFourFeesTotal(2) <> 0 And dFourFeesTotal(3) <> 0 Then

                    Dim dIncomeFeesTotalWeighted, dIncomeTotalBalanceWeighted As Double
                    dIncomeFeesTotalWeighted = dFourFeesTotal(2)
                    dIncomeTotalBalanceWeighted = dFourFeesTotal(3)
                    dWeightedAverage = dFourFeesTotal(2) / dFourFeesTotal(3)
                End If

                ' When bDoTotalsOnly is set, the recap row is skipped, but the accumulators below
                ' are still reset for the next fee type.
                If Not bDoTotalsOnly Then

                    Dim lvItem As ListViewItem = ModListView.pfunLVNewWHITEFiller(sFourFeesID & " Net income recap: Effective rate is $Weighted")
                    With lvItem
                        ' The columns are the rate, bracketed book value (0), bracketed total (1),
                        ' a label, bracketed book value (1), book value (2), and then the
                        ' difference between book values (2) and (1); for example, 1,200.00 -
                        ' 900.00 shows 300.00.
                        .SubItems.Add(Format(dWeightedAverage, "#0.00000"))
                        .SubItems.Add(modbrackets(dFourFeesBookValue(0)))
                        .SubItems.Add(modbrackets(dFourFeesTotal(1)))
                        .SubItems.Add("Income - Expense")
                        .SubItems.Add(modbrackets(dFourFeesBookValue(1)))
                        .SubItems.Add(Format(dFourFeesBookValue(2), "#,##0.00"))
                        .SubItems.Add(Format(dFourFeesBookValue(2) - dFourFeesBookValue(1), "#,##0.00"))
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                    End With
                    'color
                    lvItem.UseItemStyleForSubItems = False
                    ' The loop colors subitems 0 to 12. If the row has fewer, the exception goes
                    ' to the empty Catch, the row is not added, and the reset below is skipped.
                    Dim LongCount As Integer = 0
                    For LongCount = 0 To 12
                        lvItem.SubItems(LongCount).BackColor = FormTestColors.LblClassicGrayLighter.BackColor
                    Next


                    ' The "No" entry keeps alindex in step with the row just added to ListView1.
                    ModListView.modLVAdd(ListView1, lvItem)
                    alindex.Add("No")

                    'end of fees
                End If


                'new fee type
                sFourFeesID = modfunRemoveDiamondsFromID(modDATA.samRecord(30), True)
                ' The new fee type's ID is taken from samRecord(30) just above, so that record
                ' must already be loaded. Total (0) is not cleared here, so it carries over
                ' between fee types.
                dFourFeesTotal(1) = 0
                dFourFeesTotal(2) = 0
                dFourFeesTotal(3) = 0
                dFourFeesBookValue(0) = 0
                dFourFeesBookValue(1) = 0
                dFourFeesBookValue(2) = 0

            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Clears columns 0 to 6 of the four type rows of dGroupTotals and the group rate sums, and
    ''' psubDisplayGroupTotals calls it last. Unlike the worksheet version, the column range is
    ''' fixed.
    ''' </summary>
    Private Sub psubZeroTheGroupTotals()

        'this sub zeroes the group totals
        Dim i, j, k As Integer
        k = 0

        For i = 0 To 3
            For j = 0 To 6
                dGroupTotals(i, j) = 0
            Next j

        Next i

        For k = 1 To 3
            dGroupTotalExtensions(k, 1) = 0
            dGroupTotalExtensions(k, 2) = 0
            dGroupTotalExtensions(k, 3) = 0
        Next k

    End Sub

    ''' <summary>
    ''' Writes one row for each worksheet type row with a non-zero count, then the net income recap,
    ''' then clears the worksheet totals. Calling it twice in a row shows nothing the second time,
    ''' because the counts are already zero.
    ''' </summary>
    Private Sub psubDisplayWorksheetTotals(sworksheetname As String)
        Dim iIndex As Integer = 0
        Dim itemX As System.Windows.Forms.ListViewItem
        Dim sTypeCode As String = ""
        Dim sTypeDesc As String = ""
        Dim dBookValuePre As Double
        Dim iCount As Integer = 0
        For iIndex = 0 To 3

            ' Column 2 holds the book value, which is shown in brackets in the third subitem.
            dBookValuePre = dWorksheetTotals(iIndex, 2)

            Select Case iIndex

                ' Rows 0 and 3 share the None code and label, so they can show as two separate "N"
                ' rows.
                Case 0, 3
                    sTypeCode = "N"
                    sTypeDesc = ": None"

                Case 1
                    sTypeCode = "I"
                    sTypeDesc = ": Income"

                Case 2
                    sTypeCode = "E"
                    sTypeDesc = ": Expense"

            End Select


            ' Column 0 is the count; a type row with a zero count produces no row at all.
            If dWorksheetTotals(iIndex, 0) <> 0 Then


                'find element total book value - date 1
                Dim sRatePre As String = ""
                ' The pre rate is the row's extension (1) divided by extension (3); for example,
                ' 525 / 10000 gives "0.05250". When either value is zero, the rate is left blank.
                If dWorksheetTotalExtensions(iIndex, 1) <> 0 And dWorksheetTotalExtensions(iIndex, 3) <> 0 Then
                    Try

                        sRatePre = Format(dWorksheetTotalExtensions(iIndex, 1) / dWorksheetTotalExtensions(iIndex, 3), "#0.00000")
                    Catch
                        sRatePre = ""
                    End Try
                End If


                Dim sRatePost As String = ""
                ' The post rate uses extension (2) over the same divisor and appears later, in the
                ' third column from the end.
                If dWorksheetTotalExtensions(iIndex, 2) <> 0 And dWorksheetTotalExtensions(iIndex, 3) <> 0 Then
                    Try

                        sRatePost = Format(dWorksheetTotalExtensions(iIndex, 2) / dWorksheetTotalExtensions(iIndex, 3), "#0.00000")
                    Catch
                        sRatePost = ""
                    End Try
                End If


                ' The "Rates are $Weighted" suffix is added only when at least one of the two
                ' rates could be computed.
                Dim sDescription As String = "Worksheet: " & sworksheetname & sTypeDesc & "   Count: " & Format(dWorksheetTotals(iIndex, 0), "#,##0")
                If sRatePre <> "" Or sRatePost <> "" Then
                    sDescription = sDescription & "   Rates are $Weighted"
                End If

                itemX = ModListView.pfunLVNewWHITEFiller(sDescription)
                itemX.BackColor = ModColorST4

                With itemX
                    ' The column order must match the fee recap and group rows, because all of
                    ' them share ListView1's columns.
                    .SubItems.Add(sRatePre)
                    .SubItems.Add(Format(dWorksheetTotals(iIndex, 1), "#,##0.00"))
                    .SubItems.Add(modbrackets(dBookValuePre))
                    .SubItems.Add(Format(dWorksheetTotals(iIndex, 3), "#,##0.00"))
                    .SubItems.Add(Format(dWorksheetTotals(iIndex, 4), "#,##0.00"))
                    .SubItems.Add(Format(dWorksheetTotals(iIndex, 5), "#,##0.00"))
                    .SubItems.Add(Format(dWorksheetTotals(iIndex, 6), "#,##0.00"))
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                    .SubItems.Add(sRatePost)
                    .SubItems.Add(sTypeCode)
                    .SubItems.Add("")

                End With

                ' iCount counts the rows written and decides below whether the recap appears.
                iCount += 1

                If iIndex = 1 Or iIndex = 2 Then
                    ModLISTVIEW.modLVAdd(ListView1, ModLISTVIEW.pfunLVBlue(itemX, 3, "3", False))
                    alindex.Add("No")
                Else
                    ModLISTVIEW.modLVAdd(ListView1, ModLISTVIEW.pfunLVBlue(itemX, 3, "3", False))
                    alindex.Add("No")
                End If
            End If
        Next iIndex

        ' At least one type row must have been shown, and the recap is left out entirely when
        ' bmFASBLoanFeesAreInsteadPrincipal is set.
        If iCount >= 1 Then
            If bmFASBLoanFeesAreInsteadPrincipal Then

            Else
                'add up principal elements dates 3 and 4
                dWorksheetTotalExtensions(1, 1) += dWorksheetTotalExtensions(2, 1) + dWorksheetTotalExtensions(3, 1)
                ' Rows 2 and 3 are folded into row 1 in place, so the per-row lines must be
                ' written first. For example, row 1 with (1)=500 and (3)=10000, plus row 2 with
                ' (1)=-100 and (3)=2000, gives 400 / 12000, shown as "0.03333".
                dWorksheetTotalExtensions(1, 2) += dWorksheetTotalExtensions(2, 2) + dWorksheetTotalExtensions(3, 2)
                dWorksheetTotalExtensions(1, 3) += dWorksheetTotalExtensions(2, 3) + dWorksheetTotalExtensions(3, 3)


                'find element total book value - date 1
                Dim sRatePre As String = ""
                If dWorksheetTotalExtensions(1, 1) <> 0 And dWorksheetTotalExtensions(1, 3) <> 0 Then
                    Try

                        sRatePre = Format(dWorksheetTotalExtensions(1, 1) / dWorksheetTotalExtensions(1, 3), "#0.00000")
                    Catch
                        sRatePre = ""
                    End Try
                End If

                Dim sRatePost As String = ""
                If dWorksheetTotalExtensions(1, 2) <> 0 And dWorksheetTotalExtensions(1, 3) <> 0 Then
                    Try

                        sRatePost = Format(dWorksheetTotalExtensions(1, 2) / dWorksheetTotalExtensions(1, 3), "#0.00000")
                    Catch
                        sRatePost = ""
                    End Try
                End If

                sTypeCode = ""
                sTypeDesc = ": Net Income recap"


                ' The recap count adds rows 1, 2 and 3; row 0 is left out of every recap column.
                Dim sDescription As String = "Worksheet: " & sworksheetname & sTypeDesc & "   Count: " & Format(dWorksheetTotals(1, 0) + dWorksheetTotals(2, 0) + dWorksheetTotals(3, 0), "#,##0")
                If sRatePre <> "" Or sRatePost <> "" Then
                    sDescription = sDescription & "   Rates are $Weighted"
                End If

                itemX = ModListView.pfunLVNewWHITEFiller(sDescription)
                itemX.BackColor = ModColorST4

                With itemX
                    .SubItems.Add(sRatePre)
                    .SubItems.Add(Format(dWorksheetTotals(1, 1) + dWorksheetTotals(2, 1) + dWorksheetTotals(3, 1), "#,##0.00"))
                    ' Unlike the other summed columns, the recap book value adds only rows 1 and
                    ' 2.
                    .SubItems.Add(modbrackets(dWorksheetTotals(1, 2) + dWorksheetTotals(2, 2)))
                    .SubItems.Add(Format(dWorksheetTotals(1, 3) + dWorksheetTotals(2, 3) + dWorksheetTotals(3, 3), "#,##0.00"))
                    .SubItems.Add(Format(dWorksheetTotals(1, 4) + dWorksheetTotals(2, 4) + dWorksheetTotals(3, 4), "#,##0.00"))
                    .SubItems.Add(Format(dWorksheetTotals(1, 5) + dWorksheetTotals(2, 5) + dWorksheetTotals(3, 5), "#,##0.00"))
                    .SubItems.Add(Format(dWorksheetTotals(1, 6) + dWorksheetTotals(2, 6) + dWorksheetTotals(3, 6), "#,##0.00"))
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                    .SubItems.Add(sRatePost)
                    .SubItems.Add(sTypeCode)
                    .SubItems.Add("")

                End With

                ModLISTVIEW.modLVAdd(ListView1, ModLISTVIEW.pfunLVBlue(itemX, 3, "3", False))
                alindex.Add("No")

            End If

        End If

        ' Clearing here also removes the values just folded into row 1.
        psubZeroTheWorksheetTotals()


    End Sub

    ''' <summary>
    ''' This mirrors psubDisplayWorksheetTotals for group totals, with three differences: no
    ''' "Worksheet: " prefix, the ModColorST1 color, and a recap that needs more than one type row.
    ''' </summary>
    Private Sub psubDisplayGroupTotals(sGroupname As String)

        Dim iIndex As Integer = 0
        Dim itemX As System.Windows.Forms.ListViewItem
        Dim sTypeCode As String = ""
        Dim sTypeDesc As String = ""
        Dim dBookValuePre As Double
        Dim iCount As Integer = 0
        For iIndex = 0 To 3

            dBookValuePre = dGroupTotals(iIndex, 2)

            Select Case iIndex

                Case 0, 3
                    sTypeCode = "N"
                    sTypeDesc = ": None"

                Case 1
                    sTypeCode = "I"
                    sTypeDesc = ": Income"

                Case 2
                    sTypeCode = "E"
                    sTypeDesc = ": Expense"

            End Select


            ' A type row is written only when its count in column 0 is non-zero.
            If dGroupTotals(iIndex, 0) <> 0 Then


                'find element total book value - date 1
                Dim sRatePre As String = ""
                ' The pre rate is extension (1) over extension (3), and it stays blank if either
                ' value is zero.
                If dGroupTotalExtensions(iIndex, 1) <> 0 And dGroupTotalExtensions(iIndex, 3) <> 0 Then
                    Try
                        sRatePre = Format(dGroupTotalExtensions(iIndex, 1) / dGroupTotalExtensions(iIndex, 3), "#0.00000")
                    Catch
                        sRatePre = ""
                    End Try
                End If


                Dim sRatePost As String = ""
                ' The post rate is extension (2) over extension (3), with the same blank rule.
                If dGroupTotalExtensions(iIndex, 2) <> 0 And dGroupTotalExtensions(iIndex, 3) <> 0 Then
                    Try
                        sRatePost = Format(dGroupTotalExtensions(iIndex, 2) / dGroupTotalExtensions(iIndex, 3), "#0.00000")
                    Catch
                        sRatePost = ""
                    End Try
                End If


                Dim sDescription As String = sGroupname & sTypeDesc & "   Count: " & Format(dGroupTotals(iIndex, 0), "#,##0")
                If sRatePre <> "" Or sRatePost <> "" Then
                    sDescription = sDescription & "   Rates are $Weighted"
                End If

                itemX = ModListView.pfunLVNewWHITEFiller(sDescription)
                itemX.BackColor = ModColorST1

                With itemX
                    .SubItems.Add(sRatePre)
                    .SubItems.Add(Format(dGroupTotals(iIndex, 1), "#,##0.00"))
                    .SubItems.Add(modbrackets(dBookValuePre))
                    .SubItems.Add(Format(dGroupTotals(iIndex, 3), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(iIndex, 4), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(iIndex, 5), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(iIndex, 6), "#,##0.00"))
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                    .SubItems.Add(sRatePost)
                    .SubItems.Add(sTypeCode)
                    .SubItems.Add("")

                End With

                ' iCount counts the group rows written; the recap below needs at least two of
                ' them.
                iCount += 1

                If iIndex = 1 Or iIndex = 2 Then
                    ModLISTVIEW.modLVAdd(ListView1, ModLISTVIEW.pfunLVBlue(itemX, 3, "3", False))
                    alindex.Add("No")
                Else
                    ModLISTVIEW.modLVAdd(ListView1, ModLISTVIEW.pfunLVBlue(itemX, 3, "3", False))
                    alindex.Add("No")
                End If
            End If
        Next iIndex

        ' A group recap needs two or more type rows, where the worksheet recap needs only one. It
        ' is left out when bmFASBLoanFeesAreInsteadPrincipal is set.
        If iCount > 1 Then
            If bmFASBLoanFeesAreInsteadPrincipal Then

            Else

                'add up principal elements dates 3 and 4
                dGroupTotalExtensions(1, 1) += dGroupTotalExtensions(2, 1) + dGroupTotalExtensions(3, 1)
                dGroupTotalExtensions(1, 2) += dGroupTotalExtensions(2, 2) + dGroupTotalExtensions(3, 2)
                ' The folding into row 1 follows the rows already written, and
                ' psubZeroTheGroupTotals then wipes the changed values.
                dGroupTotalExtensions(1, 3) += dGroupTotalExtensions(2, 3) + dGroupTotalExtensions(3, 3)


                'find element total book value - date 1
                Dim sRatePre As String = ""
                If dGroupTotalExtensions(1, 1) <> 0 And dGroupTotalExtensions(1, 3) <> 0 Then
                    Try
                        ' The combined rate divides the folded sums; for example, 400 / 12000
                        ' shows "0.03333".
                        sRatePre = Format(dGroupTotalExtensions(1, 1) / dGroupTotalExtensions(1, 3), "#0.00000")
                    Catch
                        sRatePre = ""
                    End Try
                End If


                Dim sRatePost As String = ""
                If dGroupTotalExtensions(1, 2) <> 0 And dGroupTotalExtensions(1, 3) <> 0 Then
                    Try
                        sRatePost = Format(dGroupTotalExtensions(1, 2) / dGroupTotalExtensions(1, 3), "#0.00000")
                    Catch
                        sRatePost = ""
                    End Try
                End If


                sTypeCode = ""
                sTypeDesc = ": Net Income recap"


                ' The count adds rows 1 to 3, and row 0 is excluded, as it is in the worksheet
                ' recap.
                Dim sDescription As String = sGroupname & sTypeDesc & "   Count: " & Format(dGroupTotals(1, 0) + dGroupTotals(2, 0) + dGroupTotals(3, 0), "#,##0")
                If sRatePre <> "" Or sRatePost <> "" Then
                    sDescription = sDescription & "   Rates are $Weighted"
                End If

                itemX = ModListView.pfunLVNewWHITEFiller(sDescription)
                itemX.BackColor = ModColorST1

                If iIndex = 1 Or iIndex = 2 Then
                    itemX.BackColor = ModColorST1
                Else

                End If
                With itemX
                    .SubItems.Add(sRatePre)
                    .SubItems.Add(Format(dGroupTotals(1, 1) + dGroupTotals(2, 1) + dGroupTotals(3, 1), "#,##0.00"))
                    ' The book value adds only rows 1 and 2, matching the worksheet recap.
                    .SubItems.Add(modbrackets(dGroupTotals(1, 2) + dGroupTotals(2, 2)))
                    .SubItems.Add(Format(dGroupTotals(1, 3) + dGroupTotals(2, 3) + dGroupTotals(3, 3), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(1, 4) + dGroupTotals(2, 4) + dGroupTotals(3, 4), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(1, 5) + dGroupTotals(2, 5) + dGroupTotals(3, 5), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(1, 6) + dGroupTotals(2, 6) + dGroupTotals(3, 6), "#,##0.00"))
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                    .SubItems.Add(sRatePost)
                    .SubItems.Add(sTypeCode)
                    .SubItems.Add("")

                End With

                ModLISTVIEW.modLVAdd(ListView1, ModLISTVIEW.pfunLVBlue(itemX, 3, "3", False))
                alindex.Add("No")
            End If
        End If

        ' Clearing here makes every group total start at zero for the next group.
        psubZeroTheGroupTotals()


    End Sub


End Class
