' Turns the running group and fee-ID totals into summary rows for ListView1.
' psubDisplayGroupTotals adds one row per non-empty category in dGroupTotals, a recap row when
' more than one category is shown, and a blank separator, then zeroes the group arrays for the
' next group. When multiple fee records are being created, it first flushes the fee-ID net income
' recap through psubMultipleFeeIDTotals. It then sets a flag that keeps that method from running
' while the flag stays True. Each group row appends one entry to each of alIDindex,
' alPass1Interest and alReDoArray, while the fee-ID recap appends to alIDindex only, so all three
' lists must exist before any totals are shown.
Partial Public Class FormVALREREL84ELTALIO
    Inherits MasterForm
    ''' <summary>
    ''' Set True by psubDisplayGroupTotals after it flushes the fee-ID recap; while True,
    ''' psubMultipleFeeIDTotals does nothing.
    ''' </summary>
    Private bGroupTotalsShowedMultipleIDsTotals As Boolean
    ''' <summary>
    ''' Only slots 1 to 3 are used: slot 2 divided by slot 3 gives the recap's effective rate, and
    ''' all three are zeroed after each recap.
    ''' </summary>
    Private dFourFeesTotal(3) As Double
    Private sFourFeesID As String
    ''' <summary>
    ''' Rows 0 to 3 are categories: 0 and 3 are face value, 1 is income and 2 is expense. Columns 1
    ''' and 2 divided by column 3 give the two weighted rates. The array is sized elsewhere and must
    ''' reach at least (3,3).
    ''' </summary>
    Private dGroupTotalExtensions(,) As Double
    Private dWorksheetTotalExtensions(3, 3) As Double
    ''' <summary>
    ''' Column 0 is the category count, and a zero count hides the row; columns 1 to 6 are the
    ''' amounts shown. The array is sized elsewhere and must reach at least (3,6).
    ''' </summary>
    Private dGroupTotals(,) As Double
    Private dWorksheetTotals(3, 6) As Double

    ''' <summary>
    ''' When False, total rows are still built and their list entries are still appended, but
    ''' nothing is added to ListView1.
    ''' </summary>
    Private binnermonthsOkayToDisplayListView As Boolean = True
    Private Group() As Double

    ''' <summary>
    ''' Holds one entry per total row built: either a number stored as text or the markers "No" and
    ''' "Group".
    ''' </summary>
    Private alIDindex As ArrayList
    Private alPass1Interest As ArrayList
    Private alReDoArray As ArrayList

    ''' <summary>
    ''' Clears rows 0 to 3 of the worksheet totals, every column; the extensions are cleared only
    ''' in rows 1 to 3, columns 1 to 3.
    ''' </summary>
    Private Sub psubZeroTheWorksheetTotals()
        Dim iRow As Integer
        Dim iCol As Integer
        For iRow = 0 To 3
            For iCol = 0 To UBound(dWorksheetTotals, 2)
                dWorksheetTotals(iRow, iCol) = 0
            Next
        Next
        For iRow = 1 To 3
            dWorksheetTotalExtensions(iRow, 1) = 0
            dWorksheetTotalExtensions(iRow, 2) = 0
            dWorksheetTotalExtensions(iRow, 3) = 0
        Next
    End Sub
    ''' <summary>
    ''' Splits on smdiamond with a case-insensitive text compare. For a description it keeps the
    ''' trimmed first piece. Otherwise it joins the first and last pieces with smdiamond and drops
    ''' any middle pieces. With no separator the trimmed input comes back, and if an exception
    ''' occurs the input is returned trimmed.
    ''' </summary>
    Private Function modfunRemoveDiamondsFromID(sId As String, bReturnDescription As Boolean) As String
        modfunRemoveDiamondsFromID = sId
        Try
            Dim sa() As String
            sa = Split(sId, smdiamond, -1, CompareMethod.Text)
            If bReturnDescription Then
                modfunRemoveDiamondsFromID = Trim(sa(0))
            Else
                modfunRemoveDiamondsFromID = Trim(sa(0))
                If UBound(sa) > 0 Then
                    modfunRemoveDiamondsFromID = modfunRemoveDiamondsFromID & smdiamond & sa(UBound(sa))
                End If
            End If
        Catch ex As Exception
            modfunRemoveDiamondsFromID = sId
        End Try
        modfunRemoveDiamondsFromID = Trim(modfunRemoveDiamondsFromID)
    End Function
    Private Sub psubMultipleFeeIDTotals(sID As String, bFinalRecord As Boolean, bSentByGroupTotals As Boolean)
        ' Runs only in multiple-fees mode and only before group totals have flushed this recap.
        If bGroupTotalsShowedMultipleIDsTotals = False AndAlso bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
            Try
                Dim lvi6 As ListViewItem
                Dim dYield As Double
                Dim dTemp2 As Double
                Dim dTemp3 As Double
                Dim dTemp4 As Double
                dYield = 0
                ' A zero in either slot leaves the rate at 0 instead of dividing. For example, 150
                ' in slot 2 and 30 in slot 3 show 5.00000.
                If Not dFourFeesTotal(2) = 0 And Not dFourFeesTotal(3) = 0 Then
                    dTemp2 = dFourFeesTotal(2)
                    dTemp3 = dFourFeesTotal(3)
                    dYield = (dFourFeesTotal(2) / dFourFeesTotal(3))
                    dTemp4 = dYield / 100
                End If
                lvi6 = New ListViewItem(sFourFeesID & " Net income recap: Effective rate is $Weighted")
                lvi6.BackColor = FormTestColors.LblClassicGrayLighter.BackColor
                With lvi6
                    .SubItems.Add(Format(dYield, "#0.00000"))
                    .SubItems.Add("")
                    .SubItems.Add(Format(dFourFeesTotal(1), "#,##0.00"))    'my amount self.net_price
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                End With
                If binnermonthsOkayToDisplayListView Then
                    modLVAdd(ListView1, pfunLVBlue(lvi6, 3, "3", False))
                End If
                ' For a non-final record the number held in the last slot of alIDindex is moved
                ' one slot later, and "No" fills the slot it left. A final record, or a last entry
                ' that is not a number, just gets "No" appended.
                If Not bFinalRecord Then
                    Try
                        Dim iAutoIDindexOfCurrentID As Integer
                        ' CInt fails if the last entry is "No" or "Group"; the Catch then
                        ' adds "No" to alIDindex.
                        iAutoIDindexOfCurrentID = CInt(alIDindex.Item(alIDindex.Count - 1))
                        ' From group totals, the existing last entry stays in place and only a
                        ' "No" is appended.
                        If bSentByGroupTotals Then
                            alIDindex.Add("No")
                        Else
                            alIDindex.Item(alIDindex.Count - 1) = "No"
                            alIDindex.Add(Format(iAutoIDindexOfCurrentID, "#0"))
                        End If
                    Catch ex As Exception
                        alIDindex.Add("No")
                    End Try
                Else
                    alIDindex.Add("No")
                End If
                ' The next fee-ID recap is labeled with the description part of samRecord(30), and
                ' its totals start again from zero.
                sFourFeesID = modfunRemoveDiamondsFromID(samRecord(30), True)
                dFourFeesTotal(1) = 0 '_net_price
                dFourFeesTotal(2) = 0 '_interest_income_expense
                dFourFeesTotal(3) = 0
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Row 0 of the extensions is not cleared here, only rows 1 to 3 in columns 1 to 3.
    ''' </summary>
    Private Sub psubZeroTheGroupTotals()
        Dim iRow As Integer
        Dim iCol As Integer
        For iRow = 0 To 3
            For iCol = 0 To 6
                dGroupTotals(iRow, iCol) = 0
            Next
        Next
        For iRow = 1 To 3
            dGroupTotalExtensions(iRow, 1) = 0
            dGroupTotalExtensions(iRow, 2) = 0
            dGroupTotalExtensions(iRow, 3) = 0
        Next
    End Sub
    ''' <summary>
    ''' sGroupname starts each row's text; srow is appended to alReDoArray once for every row this
    ''' call adds.
    ''' </summary>
    Private Sub psubDisplayGroupTotals(sGroupname As String, srow As String)
        ' The pending fee-ID recap is written before the group rows, so it appears above them in
        ' the list.
        If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
            psubMultipleFeeIDTotals(samRecord(30), False, True)
            bGroupTotalsShowedMultipleIDsTotals = True
        End If
        Dim iRow As Integer = 0
        Dim sType As String = ""
        Dim sLabel As String = ""
        Dim iCount As Integer = 0
        For iRow = 0 To 3
            ' Column 2 is shown negated for the expense row. For example, a stored 250 is
            ' displayed as -250.00.
            Dim dAmount As Double = dGroupTotals(iRow, 2)
            Select Case iRow
                Case 0, 3
                    sType = "Z"
                    sLabel = ": at Face Value"
                Case 1
                    sType = "I"
                    sLabel = ": Income"
                Case 2
                    sType = "E"
                    sLabel = ": Expense"
                    dAmount = dAmount * -1
            End Select
            ' A category with a zero count adds no row, no list entries and nothing to iCount.
            If dGroupTotals(iRow, 0) <> 0 Then
                Dim sRate1 As String = ""
                ' Each rate is shown only when both its numerator and column 3 are nonzero;
                ' otherwise that subitem is left empty.
                If Not dGroupTotalExtensions(iRow, 1) = 0 And Not dGroupTotalExtensions(iRow, 3) = 0 Then
                    Try
                        sRate1 = Format(dGroupTotalExtensions(iRow, 1) / dGroupTotalExtensions(iRow, 3), "#0.00000")
                    Catch ex As Exception
                        sRate1 = ""
                    End Try
                End If
                Dim sRate2 As String = ""
                If Not dGroupTotalExtensions(iRow, 2) = 0 And Not dGroupTotalExtensions(iRow, 3) = 0 Then
                    Try
                        sRate2 = Format(dGroupTotalExtensions(iRow, 2) / dGroupTotalExtensions(iRow, 3), "#0.00000")
                    Catch ex As Exception
                        sRate2 = ""
                    End Try
                End If
                Dim sText As String = sGroupname & sLabel & "   Count: " & Format(dGroupTotals(iRow, 0), "#,##0")
                If sRate1 <> "" Or sRate2 <> "" Then
                    sText = sText & "   Rates are $Weighted"
                End If
                Dim lvi As New ListViewItem(sText)
                lvi.BackColor = ModColor.ModColorST1
                With lvi
                    .SubItems.Add(sRate1)
                    .SubItems.Add(Format(dGroupTotals(iRow, 1), "#,##0.00"))
                    .SubItems.Add(Format(dAmount, "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(iRow, 3), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(iRow, 4), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(iRow, 5), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(iRow, 6), "#,##0.00"))
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                    .SubItems.Add(sRate2)
                    .SubItems.Add(sType)
                    .SubItems.Add("")
                End With
                iCount = iCount + 1
                ' Both branches do the same work: display the row if allowed and record "Group",
                ' "0.00" and srow.
                If iRow = 1 Or iRow = 2 Then
                    If binnermonthsOkayToDisplayListView Then
                        modLVAdd(ListView1, pfunLVBlue(lvi, 3, "3", False))
                    End If
                    alIDindex.Add("Group")
                    alPass1Interest.Add("0.00")
                    alReDoArray.Add(srow)
                Else
                    If binnermonthsOkayToDisplayListView Then
                        modLVAdd(ListView1, pfunLVBlue(lvi, 3, "3", False))
                    End If
                    alIDindex.Add("Group")
                    alPass1Interest.Add("0.00")
                    alReDoArray.Add(srow)
                End If
            End If
        Next
        Dim lviBlank As ListViewItem
        ' iCount can exceed 1 through rows 0 and 3, yet the recap covers only rows 1 to 3.
        If iCount > 1 Then
            Dim sRecapRate1 As String
            Dim sRecapRate2 As String
            Dim sRecapText As String
            Dim lviRecap As ListViewItem
            ' Rows 2 and 3 are folded into row 1 of the extensions to form the recap rates. This
            ' changes the stored values, which is harmless because everything is zeroed at the
            ' end.
            dGroupTotalExtensions(1, 1) += (dGroupTotalExtensions(2, 1) + dGroupTotalExtensions(3, 1))
            dGroupTotalExtensions(1, 2) += (dGroupTotalExtensions(2, 2) + dGroupTotalExtensions(3, 2))
            dGroupTotalExtensions(1, 3) += (dGroupTotalExtensions(2, 3) + dGroupTotalExtensions(3, 3))
            sRecapRate1 = ""
            If Not dGroupTotalExtensions(1, 1) = 0 And Not dGroupTotalExtensions(1, 3) = 0 Then
                Try
                    sRecapRate1 = Format(dGroupTotalExtensions(1, 1) / dGroupTotalExtensions(1, 3), "#0.00000")
                Catch ex As Exception
                    sRecapRate1 = ""
                End Try
            End If
            sRecapRate2 = ""
            If Not dGroupTotalExtensions(1, 2) = 0 And Not dGroupTotalExtensions(1, 3) = 0 Then
                Try
                    sRecapRate2 = Format(dGroupTotalExtensions(1, 2) / dGroupTotalExtensions(1, 3), "#0.00000")
                Catch ex As Exception
                    sRecapRate2 = ""
                End Try
            End If
            sType = ""
            sLabel = ": Recap"
            ' The recap count leaves out row 0. For example, 4 income plus 2 expense plus 0 in row
            ' 3 gives "Count: 6".
            sRecapText = sGroupname & sLabel & "   Count: " & Format(dGroupTotals(1, 0) + dGroupTotals(2, 0) + dGroupTotals(3, 0), "#,##0")
            If sRecapRate1 <> "" Or sRecapRate2 <> "" Then
                sRecapText = sRecapText & "   Rates are $Weighted"
            End If
            lviRecap = New ListViewItem(sRecapText)
            lviRecap.BackColor = ModColor.ModColorST1
            If iRow = 1 Or iRow = 2 Then
                lviRecap.BackColor = ModColor.ModColorST1
            End If
            With lviRecap
                .SubItems.Add(sRecapRate1)
                .SubItems.Add(Format(dGroupTotals(1, 1) + dGroupTotals(2, 1) + dGroupTotals(3, 1), "#,##0.00"))
                ' The recap amount is income minus expense, and row 3 is left out. For example,
                ' 1,000 minus 250 shows 750.00.
                .SubItems.Add(Format(dGroupTotals(1, 2) - dGroupTotals(2, 2), "#,##0.00"))
                .SubItems.Add(Format(dGroupTotals(1, 3) + dGroupTotals(2, 3) + dGroupTotals(3, 3), "#,##0.00"))
                .SubItems.Add(Format(dGroupTotals(1, 4) + dGroupTotals(2, 4) + dGroupTotals(3, 4), "#,##0.00"))
                .SubItems.Add(Format(dGroupTotals(1, 5) + dGroupTotals(2, 5) + dGroupTotals(3, 5), "#,##0.00"))
                .SubItems.Add(Format(dGroupTotals(1, 6) + dGroupTotals(2, 6) + dGroupTotals(3, 6), "#,##0.00"))
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(sRecapRate2)
                .SubItems.Add(sType)
                .SubItems.Add("")
            End With
            If binnermonthsOkayToDisplayListView Then
                modLVAdd(ListView1, pfunLVBlue(lviRecap, 3, "3", False))
            End If
            alIDindex.Add("Group")
            alPass1Interest.Add("0.00")
            alReDoArray.Add(srow)
        End If
        ' A blank separator follows the group only if at least one row was shown, and it still
        ' records its own set of list entries.
        If iCount > 0 Then
            lviBlank = New ListViewItem(" ")
            With lviBlank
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
                .SubItems.Add(" ")
            End With
            If binnermonthsOkayToDisplayListView Then
                modLVAdd(ListView1, lviBlank)
            End If
            alIDindex.Add("Group")
            alPass1Interest.Add("0.00")
            alReDoArray.Add(srow)
        End If
        ' The group arrays are zeroed only after the rows and recap are built from them, so the
        ' next group starts from zero.
        psubZeroTheGroupTotals()
    End Sub
End Class
