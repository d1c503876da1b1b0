' Renders subtotal rows into ListView1 for the groups of fee records: one row per non-empty
' category, a combined recap when more than one category was shown, and a blank spacer. In
' multiple-fee mode it can also add a net income recap row for each fee ID. psubDisplayGroupTotals
' first emits the fee recap through psubMultipleFeeIDTotals and then sets a flag that makes later
' fee-recap calls return at once. It then reads dGroupTotals and dGroupTotalExtensions, derives
' weighted rates from their ratios, and finishes by zeroing both arrays. Each group, recap and
' spacer row adds an entry to alIDindex, alPass1Interest and alReDoArray together, while the fee
' recap row touches alIDindex only.
Partial Public Class FormVALREREL80
	Inherits MasterForm

	''' <summary>
	''' When True, psubMultipleFeeIDTotals does nothing; psubDisplayGroupTotals sets it right after
	''' emitting its own fee recap.
	''' </summary>
	Dim bGroupTotalsShowedMultipleIDsTotals As Boolean
	''' <summary>
	''' Only indexes 1 to 3 are read: 1 is shown as an amount, and 2 divided by 3 gives the
	''' effective rate on the fee recap row.
	''' </summary>
	Dim dFourFeesTotal(3) As Double
	''' <summary>
	''' Description part of the fee ID the fee accumulators belong to; it labels the recap row and
	''' is then replaced with the current record's description.
	''' </summary>
	Dim sFourFeesID As String
	''' <summary>
	''' Rows match dGroupTotals; columns 1 and 2 hold accrual and effective rate sums and column 3
	''' is the divisor for both weighted rates. It must be dimensioned to at least (3, 3) before the
	''' zero or display routines run.
	''' </summary>
	Dim dGroupTotalExtensions(,) As Double
	Dim dWorksheetTotalExtensions(3, 3) As Double
	''' <summary>
	''' Rows 0 to 3 are face value, income, expense and face value again; column 0 is the record
	''' count and columns 1 to 6 are amounts. It must hold at least (3, 6).
	''' </summary>
	Dim dGroupTotals(,) As Double
	Dim dWorksheetTotals(3, 6) As Double
	''' <summary>
	''' Gates only the ListView adds; the ArrayLists below are appended whether or not a row is
	''' shown.
	''' </summary>
	Dim binnermonthsOkayToDisplayListView As Boolean = True
	Dim Group() As Double
	''' <summary>
	''' Group, recap and spacer rows append one entry here and one to each of the two lists below,
	''' so all three stay the same length.
	''' </summary>
	Dim alIDindex As ArrayList
	Dim alPass1Interest As ArrayList
	Dim alReDoArray As ArrayList

	''' <summary>
	''' Clears every cell of dWorksheetTotals, but only rows 1 to 3, columns 1 to 3 of the
	''' extensions, which are the cells that hold rate sums and divisors.
	''' </summary>
	Private Sub psubZeroTheWorksheetTotals()
		Dim irow As Integer
		Dim icol As Integer
		For irow = 0 To 3
			For icol = 0 To UBound(dWorksheetTotals, 2)
				dWorksheetTotals(irow, icol) = 0
			Next icol
		Next irow
        For irow = 1 To 3
            dWorksheetTotalExtensions(irow, 1) = 0
            dWorksheetTotalExtensions(irow, 2) = 0
            dWorksheetTotalExtensions(irow, 3) = 0 'yield
        Next irow
    End Sub
    ''' <summary>
    ''' Splits on smdiamond with case-insensitive comparison. For a description it returns the
    ''' trimmed first segment. Otherwise the first and last segments are rejoined with smdiamond and
    ''' any middle ones are dropped, so A, B and C joined by smdiamond come back as A, smdiamond, C.
    ''' Input with no delimiter comes back trimmed, and any exception returns the input trimmed.
    ''' </summary>
    Private Function modfunRemoveDiamondsFromID(ByVal sId As String, ByVal bReturnDescription As Boolean) As String
		modfunRemoveDiamondsFromID = sId
		Try

			Dim sArray() As String = Split(sId, smdiamond, -1, CompareMethod.Text)
			If bReturnDescription Then
				'First is Description.
				modfunRemoveDiamondsFromID = Trim(sArray(0))
			Else
				'Second is Id.
				modfunRemoveDiamondsFromID = Trim(sArray(0))
				If UBound(sArray) > 0 Then
					modfunRemoveDiamondsFromID = modfunRemoveDiamondsFromID & smdiamond & sArray(UBound(sArray))
				End If
			End If
		Catch ex As Exception
			modfunRemoveDiamondsFromID = sId
		End Try
        modfunRemoveDiamondsFromID = Trim(modfunRemoveDiamondsFromID)
    End Function
    ''' <summary>
    ''' Emits a net income recap row for the fee ID just finished, then resets the fee accumulators
    ''' for the next ID. It acts only in multiple-fee mode with the group-totals flag clear. Any
    ''' exception is swallowed, and sFourFeesID and the totals then keep their old values.
    ''' </summary>
    Private Sub psubMultipleFeeIDTotals(ByVal sID As String, ByVal bFinalRecord As Boolean, ByVal bSentByGroupTotals As Boolean) ' 20211210 Localization
        If Not bGroupTotalsShowedMultipleIDsTotals Then
            If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                Try
                    Dim d As Double
                    d = 0
                    Dim dTotalFees As Double
                    Dim dTotalPaid As Double
                    ' Both must be nonzero or the rate stays 0 and shows as 0.00000; for example,
                    ' 120 over 2400 shows as 0.05000.
                    If dFourFeesTotal(2) <> 0 And dFourFeesTotal(3) <> 0 Then

                        dTotalFees = dFourFeesTotal(2)
                        dTotalPaid = dFourFeesTotal(3)
                        d = dFourFeesTotal(2) / dFourFeesTotal(3)
                    End If
                    ' Thirteen columns in all, the same width as the group rows: the rate goes in
                    ' column 1, the total in column 3, and the rest are empty.
                    Dim lvitemF4Fees As New ListViewItem(sFourFeesID & " Net income recap: Effective rate is $Weighted") ' 20211210 Localization
                    lvitemF4Fees.BackColor = FormTestColors.LblClassicGrayLighter.BackColor
                    With lvitemF4Fees
                        .SubItems.Add(Format(d, "#0.00000"))
                        .SubItems.Add("")
                        .SubItems.Add(Format(dFourFeesTotal(1), "#,##0.00"))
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
                        modLVAdd(ListView1, pfunLVBlue(lvitemF4Fees, 3, "3", False))
                    End If
                    ' Called per record, the last numeric index moves forward by one: "7" becomes
                    ' "No" and "8" is appended. Called from group totals, only "No" is appended.
                    If Not bFinalRecord Then
                        Try
                            ' If the last entry is not numeric, such as "No" or "Group", CInt
                            ' throws and the inner Catch adds "No" for the recap row.
                            Dim li As Integer = CInt(alIDindex.Item(alIDindex.Count - 1))
                            If bSentByGroupTotals Then
                                alIDindex.Add("No")
                            Else
                                alIDindex.Item(alIDindex.Count - 1) = "No"
                                alIDindex.Add(Format(li + 1, "#0"))
                            End If
                        Catch ex As Exception
                            ' Also reached when alIDindex is empty, because Item(-1) throws.
                            alIDindex.Add("No")
                        End Try
                    Else
                        alIDindex.Add("No")
                    End If
                    ' Field 30 of the current record names the ID whose totals accumulate next.
                    sFourFeesID = modfunRemoveDiamondsFromID(samRecord(30), True)
                    dFourFeesTotal(1) = 0
                    dFourFeesTotal(2) = 0
                    dFourFeesTotal(3) = 0
                Catch
                End Try
            End If
        End If
    End Sub

    Private Sub psubZeroTheGroupTotals()
        For e1 As Integer = 0 To 3
            For iCol As Integer = 0 To 6
                dGroupTotals(e1, iCol) = 0
            Next iCol
        Next e1
        For e1 As Integer = 1 To 3
            dGroupTotalExtensions(e1, 1) = 0
            dGroupTotalExtensions(e1, 2) = 0
            dGroupTotalExtensions(e1, 3) = 0 'yield
        Next e1
    End Sub
    ''' <summary>
    ''' Emits up to four category rows, an optional recap and a spacer for one group, then zeroes
    ''' the group accumulators so the next group starts from nothing.
    ''' </summary>
    Private Sub psubDisplayGroupTotals(ByVal sGroupname As String, ByVal srow As String)
        If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
            ' Flagged as sent by group totals, so alIDindex only gets "No"; setting the flag
            ' afterwards blocks further fee recaps while it stays True.
            psubMultipleFeeIDTotals(samRecord(30), False, True)
            bGroupTotalsShowedMultipleIDsTotals = True
        End If
        Dim e1 As Integer = 0
        Dim slabel1 As String = ""
        Dim sLabel2 As String = ""
        Dim countMonthsDatesFallInGroup As Integer = 0
        Dim dGroupTotalWithCreditExpensesAsNegatives As Double
        For e1 = 0 To 3
            ' Column 2 is shown as it stands except on the expense row, where case 2 negates it.
            dGroupTotalWithCreditExpensesAsNegatives = dGroupTotals(e1, 2)
            Select Case e1
                Case 0
                    slabel1 = "Z"
                    sLabel2 = ": at Face Value"
                Case 1
                    slabel1 = "I"
                    sLabel2 = ": Income"
                Case 2
                    slabel1 = "E"
                    sLabel2 = ": Expense"
                    dGroupTotalWithCreditExpensesAsNegatives = -dGroupTotalWithCreditExpensesAsNegatives
                Case 3
                    slabel1 = "Z"
                    sLabel2 = ": at Face Value"
            End Select
            ' A Double in an If is True when nonzero, so categories with no records are skipped,
            ' left out of the lists and not counted.
            If dGroupTotals(e1, 0) Then 'if count <> 0
                Dim sWeightedSumOfAccrualRates As String = ""
                ' The weighted rate is the rate sum divided by the column 3 sum, so 150 over 3000
                ' gives "0.05000"; it needs both to be nonzero, otherwise the cell stays blank.
                If dGroupTotalExtensions(e1, 1) <> 0 And dGroupTotalExtensions(e1, 3) <> 0 Then
                    Try
                        sWeightedSumOfAccrualRates = Format(dGroupTotalExtensions(e1, 1) / dGroupTotalExtensions(e1, 3), "#0.00000")
                    Catch
                        sWeightedSumOfAccrualRates = ""
                    End Try
                End If
                Dim sWeightedSumOfEffectiveRates As String = ""
                If dGroupTotalExtensions(e1, 2) <> 0 And dGroupTotalExtensions(e1, 3) <> 0 Then
                    Try
                        sWeightedSumOfEffectiveRates = Format(dGroupTotalExtensions(e1, 2) / dGroupTotalExtensions(e1, 3), "#0.00000")
                    Catch
                        sWeightedSumOfEffectiveRates = ""
                    End Try
                End If
                Dim sGroupTotalsHeader As String = sGroupname & sLabel2 & "   Count: " & Format(dGroupTotals(e1, 0), "#,##0")
                If sWeightedSumOfAccrualRates <> "" Or sWeightedSumOfEffectiveRates <> "" Then
                    sGroupTotalsHeader = sGroupTotalsHeader & "   Rates are $Weighted" ' 20211210 Localization
                End If
                Dim lvitem As New ListViewItem(sGroupTotalsHeader)
                lvitem.BackColor = ModColorST1
                With lvitem
                    .SubItems.Add(sWeightedSumOfAccrualRates)
                    .SubItems.Add(Format(dGroupTotals(e1, 1), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotalWithCreditExpensesAsNegatives, "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(e1, 3), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(e1, 4), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(e1, 5), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(e1, 6), "#,##0.00"))
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                    .SubItems.Add(sWeightedSumOfEffectiveRates)
                    .SubItems.Add(slabel1)
                    .SubItems.Add("")
                    ' Counts the category rows shown; the count decides whether a recap and a
                    ' spacer follow.
                    countMonthsDatesFallInGroup = countMonthsDatesFallInGroup + 1
                End With
                ' Both branches add the row and the list entries in the same way.
                If e1 = 1 Or e1 = 2 Then '<< We need latch for income OR expense.
                    If binnermonthsOkayToDisplayListView Then
                        modLVAdd(ListView1, pfunLVBlue(lvitem, 3, "3", False)) ' 20211210 Localization
                    End If
                    alIDindex.Add("Group")
                    alPass1Interest.Add("0.00")
                    alReDoArray.Add(srow)
                Else
                    If binnermonthsOkayToDisplayListView Then
                        modLVAdd(ListView1, pfunLVBlue(lvitem, 3, "3", False)) ' 20211210 Localization
                    End If
                    alIDindex.Add("Group")
                    alPass1Interest.Add("0.00")
                    alReDoArray.Add(srow)
                End If
            End If
        Next
        ' A recap appears only when two or more category rows were shown. Rows 2 and 3 of the
        ' extensions are added into row 1 in place, and that row is zeroed at the end of this
        ' routine.
        If countMonthsDatesFallInGroup > 1 Then
            dGroupTotalExtensions(1, 1) += dGroupTotalExtensions(2, 1) + dGroupTotalExtensions(3, 1)
            dGroupTotalExtensions(1, 2) += dGroupTotalExtensions(2, 2) + dGroupTotalExtensions(3, 2)
            dGroupTotalExtensions(1, 3) += dGroupTotalExtensions(2, 3) + dGroupTotalExtensions(3, 3)
            Dim sWeightedSumOfAccrualRates As String = ""
            If dGroupTotalExtensions(1, 1) <> 0 And dGroupTotalExtensions(1, 3) <> 0 Then
                Try
                    sWeightedSumOfAccrualRates = Format(dGroupTotalExtensions(1, 1) / dGroupTotalExtensions(1, 3), "#0.00000")
                Catch
                    sWeightedSumOfAccrualRates = ""
                End Try
            End If
            Dim sWeightedSumOfEffectiveRates As String = ""
            If dGroupTotalExtensions(1, 2) <> 0 And dGroupTotalExtensions(1, 3) <> 0 Then
                Try
                    sWeightedSumOfEffectiveRates = Format(dGroupTotalExtensions(1, 2) / dGroupTotalExtensions(1, 3), "#0.00000")
                Catch
                    sWeightedSumOfEffectiveRates = ""
                End Try
            End If
            slabel1 = ""
            sLabel2 = ": Recap"
            ' The count and sums cover rows 1 to 3 only; row 0 can still help reach the two-row
            ' threshold but adds nothing to the recap.
            Dim sGroupTotalsHeader As String = sGroupname & sLabel2 & "   Count: " & Format(dGroupTotals(1, 0) + dGroupTotals(2, 0) + dGroupTotals(3, 0), "#,##0")
            If sWeightedSumOfAccrualRates <> "" Or sWeightedSumOfEffectiveRates <> "" Then
                sGroupTotalsHeader = sGroupTotalsHeader & "   Rates are $Weighted" ' 20211210 Localization
            End If
            Dim lvitem As New ListViewItem(sGroupTotalsHeader)
            lvitem.BackColor = ModColorST1
            If e1 = 1 Or e1 = 2 Then '<< We need latch for income OR expense.
                lvitem.BackColor = ModColorST1
            End If
            With lvitem
                .SubItems.Add(sWeightedSumOfAccrualRates)
                .SubItems.Add(Format(dGroupTotals(1, 1) + dGroupTotals(2, 1) + dGroupTotals(3, 1), "#,##0.00"))
                ' The net column is income minus the raw expense total, so 500 and 200 give 300;
                ' row 3 is left out.
                .SubItems.Add(Format(dGroupTotals(1, 2) - dGroupTotals(2, 2), "#,##0.00"))
                .SubItems.Add(Format(dGroupTotals(1, 3) + dGroupTotals(2, 3) + dGroupTotals(3, 3), "#,##0.00"))
                .SubItems.Add(Format(dGroupTotals(1, 4) + dGroupTotals(2, 4) + dGroupTotals(3, 4), "#,##0.00"))
                .SubItems.Add(Format(dGroupTotals(1, 5) + dGroupTotals(2, 5) + dGroupTotals(3, 5), "#,##0.00"))
                .SubItems.Add(Format(dGroupTotals(1, 6) + dGroupTotals(2, 6) + dGroupTotals(3, 6), "#,##0.00"))
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(sWeightedSumOfEffectiveRates)
                .SubItems.Add(slabel1)
                .SubItems.Add("")
            End With
            If binnermonthsOkayToDisplayListView Then
                modLVAdd(ListView1, pfunLVBlue(lvitem, 3, "3", False)) ' 20211210 Localization
            End If
            alIDindex.Add("Group")
            alPass1Interest.Add("0.00")
            alReDoArray.Add(srow)
        End If
        ' After any group that showed a row, a blank spacer of thirteen single-space cells is
        ' added and recorded in the lists as "Group".
        If countMonthsDatesFallInGroup > 0 Then
            Dim lvitem As New ListViewItem(" ")
            With lvitem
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
                modLVAdd(ListView1, lvitem) ' 20211210 Localization
            End If
            alIDindex.Add("Group")
            alPass1Interest.Add("0.00")
            alReDoArray.Add(srow)
        End If
        ' Runs even when nothing was shown, so totals never carry over into the next group.
        psubZeroTheGroupTotals()
    End Sub
End Class
