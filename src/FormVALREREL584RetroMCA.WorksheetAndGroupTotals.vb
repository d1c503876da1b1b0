' Builds the subtotal rows that are written into ListView1 for worksheets and groups, plus a
' summary row for a fee ID. Counts and amounts are gathered per type row in dWorksheetTotals and
' dGroupTotals, and the extension arrays hold the sums used for weighted rates. Each display
' routine writes one row per non-empty type, then an optional Net Income recap, and then zeroes
' its own accumulators, so the next worksheet or group starts from nothing. Every row added to
' ListView1 also appends "No" to alindex, which keeps the two lists at matching positions.
Partial Public Class FormVALREREL584RetroMCA
	Inherits MasterForm

	'next MasterForm goes through each arraylist and sorts on Ascending the index by the last set of ListViewItems populated if requested

	Private Sub psubZeroTheWorksheetTotals()
		' All four type rows are cleared. The detail range is taken from the second dimension's
		' bound.
		For idxsort As Integer = 0 To 3
			For idxdetail As Integer = 0 To UBound(dWorksheetTotals, 2)
				dWorksheetTotals(idxsort, idxdetail) = 0
			Next
		Next

		' Only rows 1 to 3 and columns 1 to 3 of the extension array are cleared here. These are
		' the cells that the recap in psubDisplayWorksheetTotals folds together and divides.
		For idxsort As Integer = 1 To 3
			dWorksheetTotalExtensions(idxsort, 1) = 0 'Extension=Cost*Rate
			dWorksheetTotalExtensions(idxsort, 2) = 0 'Extension=Cost*Rate
			dWorksheetTotalExtensions(idxsort, 3) = 0 'Extension=Cost*Rate
		Next idxsort
	End Sub
	''' <summary>
	''' Strips everything after the smdiamond delimiter, or only the blank pieces after it. With
	''' bReturnDescription the result is the first piece alone. Otherwise the first piece is kept
	''' and each non-blank later piece is joined back on with the delimiter.
	''' </summary>
	Private Function modfunRemoveDiamondsFromID(sId As String, bReturnDescription As Boolean) As String
		modfunRemoveDiamondsFromID = sId
		Try
			' CompareMethod.Text matches the delimiter regardless of case, and a limit of -1 keeps
			' every piece.
			Dim sorig() As String = Split(sId, smdiamond, -1, CompareMethod.Text)
			If bReturnDescription Then
				modfunRemoveDiamondsFromID = Trim(sorig(0)) 'Descriptio is not stored with ID in ArrayLists to be sorted
			Else
				modfunRemoveDiamondsFromID = Trim(sorig(0)) 'Account number is not stored with ID in ArrayLists to be sorted
				If UBound(sorig) > 0 Then
					' For example, "A1", delimiter, "  ", delimiter, "X" becomes "A1", delimiter,
					' "X", because the blank middle piece is dropped.
					For i = 1 To UBound(sorig)
						If Trim(sorig(i)) <> "" Then
							modfunRemoveDiamondsFromID += smdiamond & sorig(i)
						End If
					Next
				End If
			End If
		Catch ex As Exception
			' Any exception during the split falls back to the input unchanged, which is still
			' trimmed on return.
			modfunRemoveDiamondsFromID = sId
		End Try
		Return Trim(modfunRemoveDiamondsFromID)
	End Function
	Private Sub psubMultipleFeeIDTotals(ByVal sID As String)
		' Does nothing at all unless the module-level flag is set.
		If ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees Then
			Try
				Dim ddFinalTotalStorage As Double = 0
				' The weighted rate is the summed extension divided by the summed count: 150 over
				' 3 gives 50.00000. If either sum is zero the row shows 0.00000.
				If dFourFeesTotal(2) <> 0 And dFourFeesTotal(3) <> 0 Then
					Dim ddTotalextension As Double = dFourFeesTotal(2)
					Dim iddTotalextensionCount As Double = dFourFeesTotal(3)
					ddFinalTotalStorage = dFourFeesTotal(2) / dFourFeesTotal(3)
				End If
				' The summary row is skipped in totals-only mode, but the accumulators below are
				' reset in both modes.
				If Not bDoTotalsOnly Then
					Dim ltit As ListViewItem = pfunLVNewWHITEFiller(sFourFeesID & " All: Effective rate is $Weighted")
					With ltit
						.SubItems.Add(Format(ddFinalTotalStorage, "#0.00000"))
						.SubItems.Add("")
						.SubItems.Add(modbrackets(dFourFeesBookValue(0))) 'Cost
						' The label and the income are added to the same row in one statement, so
						' the cost, label and income land in consecutive columns.
						.SubItems.Add("Income - Expense") : .SubItems.Add(modbrackets(dFourFeesBookValue(1))) 'Income in column 6
						.SubItems.Add(Format(dFourFeesBookValue(2), "#,##0.00")) 'Extension=Cost*Rate
						.SubItems.Add(Format(dFourFeesBookValue(2) - dFourFeesBookValue(1), "#,##0.00"))  'Income in column 4
						'some flags
						.SubItems.Add("")
						'lease flags and notes
						.SubItems.Add("") : .SubItems.Add("")
						'note flag
						.SubItems.Add("")
						' Without this, the ListView ignores BackColor set on individual subitems
						' and uses the item's own style.
						.UseItemStyleForSubItems = False
						' Indexes 0 to 11 cover the main text plus the eleven subitems added
						' above.
						For i = 0 To 11
							.SubItems(i).BackColor = FormTestColors.LblClassicGrayLighter.BackColor
						Next
					End With
					modLVAdd(ListView1, ltit)
					' Each row added to ListView1 gets a matching alindex entry, so later code can
					' look up a row's flag by the same position.
					alindex.Add("No")
				End If
				' Starts the next fee ID. The ID becomes the description part of record field 30,
				' and all accumulators are cleared. Because the Catch is empty, an exception
				' earlier in the Try skips this reset.
				sFourFeesID = modfunRemoveDiamondsFromID(samRecord(30), True)
				dFourFeesTotal(1) = 0 'reckon the rate count not needed
				dFourFeesTotal(2) = 0 'reckon the rate extension
				dFourFeesTotal(3) = 0
				dFourFeesBookValue(0) = 0 : dFourFeesBookValue(1) = 0 : dFourFeesBookValue(2) = 0
			Catch
			End Try
		End If
	End Sub
	''' <summary>
	''' Clears the type rows 0 to 3 and the detail columns 0 to 6 read by psubDisplayGroupTotals.
	''' </summary>
	Private Sub psubZeroTheGroupTotals()
		For idxsort As Integer = 0 To 3
			For idxdetail As Integer = 0 To 6
				dGroupTotals(idxsort, idxdetail) = 0
			Next
		Next

		For idxsort As Integer = 1 To 3
			dGroupTotalExtensions(idxsort, 1) = 0 'Extension=Cost*Rate
			dGroupTotalExtensions(idxsort, 2) = 0 'Extension=Cost*Rate
			dGroupTotalExtensions(idxsort, 3) = 0 'Extension=Cost*Rate
		Next idxsort
	End Sub
	''' <summary>
	''' Writes one subtotal row for each type that has a count. When at least one row was written
	''' and loan fees are not treated as principal, it then writes a Net Income recap over rows 1 to
	''' 3. It finishes by zeroing the worksheet accumulators.
	''' </summary>
	Private Sub psubDisplayWorksheetTotals(ByVal sworksheetname As String)
		Dim i As Integer = 0
		Dim sShortType As String = ""
		Dim sType As String = ""
		Dim inumberofrows As Integer = 0



		For i = 0 To 3

			' Rows 0 and 3 both display as None with short type N, so a worksheet can show two
			' None rows.
			Select Case i
				Case 0 : sShortType = "N" : sType = ": None"
				Case 1 : sShortType = "I" : sType = ": Income"
				Case 2 : sShortType = "E" : sType = ": Expense"
				Case 3 : sShortType = "N" : sType = ": None"
			End Select

			' Column 0 holds the count; a type whose count is zero produces no row even if its
			' amounts are not zero.
			If dWorksheetTotals(i, 0) <> 0 Then
				Dim dWorksheetTotalExt As String = ""
				' The displayed rate is the extension sum over its denominator in column 3. For
				' example, 12 over 4 shows 3.00000. A zero in either cell leaves the column blank.
				If dWorksheetTotalExtensions(i, 1) <> 0 And dWorksheetTotalExtensions(i, 3) <> 0 Then
					Try
						dWorksheetTotalExt = Format(dWorksheetTotalExtensions(i, 1) / dWorksheetTotalExtensions(i, 3), "#0.00000")
					Catch
						dWorksheetTotalExt = ""
					End Try
				End If
				Dim dWorksheetTotalEff As String = ""
				' The effective rate uses column 2 over the same column 3 denominator and goes
				' into the later effective-rate column.
				If dWorksheetTotalExtensions(i, 2) <> 0 And dWorksheetTotalExtensions(i, 3) <> 0 Then
					Try
						dWorksheetTotalEff = Format(dWorksheetTotalExtensions(i, 2) / dWorksheetTotalExtensions(i, 3), "#0.00000")
					Catch
						dWorksheetTotalEff = ""
					End Try
				End If
				Dim sEnglish As String = "Worksheet: " & sworksheetname & sType & "   Count: " & Format(dWorksheetTotals(i, 0), "#,##0")
				' The suffix appears only when at least one of the two rates could be computed.
				If dWorksheetTotalExt <> "" Or dWorksheetTotalEff <> "" Then
					sEnglish += "   Rates are $Weighted"
				End If
				Dim lgr As ListViewItem = pfunLVNewWHITEFiller(sEnglish)
				lgr.BackColor = ModColorST4
				With lgr
					.SubItems.Add(dWorksheetTotalExt) 'dGroupTotals
					.SubItems.Add(Format(dWorksheetTotals(i, 1), "#,##0.00")) 'Cost
					.SubItems.Add(modbrackets(dWorksheetTotals(i, 2))) 'Income in column 6
					.SubItems.Add(Format(dWorksheetTotals(i, 3), "#,##0.00")) 'Extension=Cost*Rate
					.SubItems.Add(Format(dWorksheetTotals(i, 4), "#,##0.00"))  'WorksheetTotals
					.SubItems.Add(Format(dWorksheetTotals(i, 5), "#,##0.00"))  'WorksheetTotals
					.SubItems.Add(Format(dWorksheetTotals(i, 6), "#,##0.00"))  'Income in column 1
					'some flags
					.SubItems.Add(" ")
					.SubItems.Add(" ")
					.SubItems.Add(dWorksheetTotalEff) 'effective interest rate on bonds
					.SubItems.Add(sShortType)
					.SubItems.Add("")
					inumberofrows += 1
					If i = 1 Or i = 2 Then
						modLVAdd(ListView1, pfunLVBlue(lgr, 5, "3", False))
						alindex.Add("No")
					Else
						modLVAdd(ListView1, pfunLVBlue(lgr, 5, "3", False))
						alindex.Add("No")
					End If
				End With
			End If
		Next i
		' The recap can appear even when only row 0 had a count; its figures then come from rows 1
		' to 3 alone.
		If inumberofrows >= 1 Then
			If Not ModFASB.bmFASBLoanFeesAreInsteadPrincipal Then

				' The fold overwrites row 1 in place. For example, row 1 holding 10 and 4 in
				' columns 1 and 3, with row 2 holding 6 and 2, gives 16 over 6, or 2.66667. Row 1
				' keeps these folded values until the zeroing at the end.
				dWorksheetTotalExtensions(1, 1) += dWorksheetTotalExtensions(2, 1) + dWorksheetTotalExtensions(3, 1) 'loan cost is not group total
				dWorksheetTotalExtensions(1, 2) += dWorksheetTotalExtensions(2, 2) + dWorksheetTotalExtensions(3, 2) 'effective interest rate
				dWorksheetTotalExtensions(1, 3) += dWorksheetTotalExtensions(2, 3) + dWorksheetTotalExtensions(3, 3) 'extension denominator

				Dim dWorksheetTotalExt As String = ""
				If dWorksheetTotalExtensions(1, 1) <> 0 And dWorksheetTotalExtensions(1, 3) <> 0 Then
					Try
						dWorksheetTotalExt = Format(dWorksheetTotalExtensions(1, 1) / dWorksheetTotalExtensions(1, 3), "#0.00000")
					Catch
						dWorksheetTotalExt = ""
					End Try
				End If
				Dim dWorksheetTotalEff As String = ""
				If dWorksheetTotalExtensions(1, 2) <> 0 And dWorksheetTotalExtensions(1, 3) <> 0 Then
					Try
						dWorksheetTotalEff = Format(dWorksheetTotalExtensions(1, 2) / dWorksheetTotalExtensions(1, 3), "#0.00000")
					Catch
						dWorksheetTotalEff = ""
					End Try
				End If

				sShortType = "" : sType = ": Net Income recap"

				' The count adds rows 1 to 3 and leaves row 0 out.
				Dim sEnglish As String = "Worksheet: " & sworksheetname & sType & "   Count: " & Format(dWorksheetTotals(1, 0) + dWorksheetTotals(2, 0) + dWorksheetTotals(3, 0), "#,##0")
				If dWorksheetTotalExt <> "" Or dWorksheetTotalEff <> "" Then
					sEnglish += "   Rates are $Weighted"
				End If
				Dim lgr As ListViewItem = pfunLVNewWHITEFiller(sEnglish)
				lgr.BackColor = ModColorST4
				With lgr
					.SubItems.Add(dWorksheetTotalExt)
					.SubItems.Add(Format(dWorksheetTotals(1, 1) + dWorksheetTotals(2, 1) + dWorksheetTotals(3, 1), "#,##0.00")) 'Cost
					' This column shows income less expense (row 1 minus row 2), while the other
					' columns add all three rows.
					.SubItems.Add(modbrackets(dWorksheetTotals(1, 2) - dWorksheetTotals(2, 2))) 'Income in column 6
					.SubItems.Add(Format(dWorksheetTotals(1, 3) + dWorksheetTotals(2, 3) + dWorksheetTotals(3, 3), "#,##0.00")) 'Extension=Cost*Rate
					.SubItems.Add(Format(dWorksheetTotals(1, 4) + dWorksheetTotals(2, 4) + dWorksheetTotals(3, 4), "#,##0.00"))  'WorksheetTotals
					.SubItems.Add(Format(dWorksheetTotals(1, 5) + dWorksheetTotals(2, 5) + dWorksheetTotals(3, 5), "#,##0.00"))  'WorksheetTotals
					.SubItems.Add(Format(dWorksheetTotals(1, 6) + dWorksheetTotals(2, 6) + dWorksheetTotals(3, 6), "#,##0.00"))  'Income in column 1
					'some flags
					.SubItems.Add(" ")
					.SubItems.Add(" ")
					.SubItems.Add(dWorksheetTotalEff) 'effective interest rate on bonds
					.SubItems.Add(sShortType)
					.SubItems.Add("")
					modLVAdd(ListView1, pfunLVBlue(lgr, 5, "3", False))
					alindex.Add("No")
				End With
			End If
		End If
		' Zeroing must come after the recap, because the recap reads the folded extension values.
		' It also clears row 1 of that fold before the next worksheet.
		psubZeroTheWorksheetTotals()

	End Sub
	''' <summary>
	''' Works the same way as the worksheet version, with three differences: it uses the group
	''' accumulators, omits the "Worksheet:" prefix and colours rows with ModColorST1.
	''' </summary>
	Private Sub psubDisplayGroupTotals(ByVal sGroupname As String)
		Dim i As Integer = 0
		Dim sShortType As String = ""
		Dim sType As String = ""
		Dim inumberofrows As Integer = 0



		For i = 0 To 3

			Select Case i
				Case 0 : sShortType = "N" : sType = ": None"
				Case 1 : sShortType = "I" : sType = ": Income"
				Case 2 : sShortType = "E" : sType = ": Expense"
				Case 3 : sShortType = "N" : sType = ": None"
			End Select

			' As with worksheets, a type row is shown only when its count in column 0 is not zero.
			If dGroupTotals(i, 0) <> 0 Then
				Dim dGroupTotalExt As String = ""
				If dGroupTotalExtensions(i, 1) <> 0 And dGroupTotalExtensions(i, 3) <> 0 Then
					Try
						dGroupTotalExt = Format(dGroupTotalExtensions(i, 1) / dGroupTotalExtensions(i, 3), "#0.00000")
					Catch
						dGroupTotalExt = ""
					End Try
				End If
				Dim dGroupTotalEff As String = ""
				' The effective rate is column 2 over the column 3 denominator; a zero in either
				' cell leaves it blank.
				If dGroupTotalExtensions(i, 2) <> 0 And dGroupTotalExtensions(i, 3) <> 0 Then
					Try
						dGroupTotalEff = Format(dGroupTotalExtensions(i, 2) / dGroupTotalExtensions(i, 3), "#0.00000")
					Catch
						dGroupTotalEff = ""
					End Try
				End If
				Dim sEnglish As String = sGroupname & sType & "   Count: " & Format(dGroupTotals(i, 0), "#,##0")
				If dGroupTotalExt <> "" Or dGroupTotalEff <> "" Then
					sEnglish += "   Rates are $Weighted"
				End If
				Dim lgr As ListViewItem = pfunLVNewWHITEFiller(sEnglish)
				lgr.BackColor = ModColorST1
				With lgr
					.SubItems.Add(dGroupTotalExt) 'dGroupTotals
					.SubItems.Add(Format(dGroupTotals(i, 1), "#,##0.00")) 'Cost
					.SubItems.Add(modbrackets(dGroupTotals(i, 2))) 'Income in column 6
					.SubItems.Add(Format(dGroupTotals(i, 3), "#,##0.00")) 'Extension=Cost*Rate
					.SubItems.Add(Format(dGroupTotals(i, 4), "#,##0.00"))  'GroupTotals
					.SubItems.Add(Format(dGroupTotals(i, 5), "#,##0.00"))  'GroupTotals
					.SubItems.Add(Format(dGroupTotals(i, 6), "#,##0.00"))  'Income in column 1
					'some flags
					.SubItems.Add(" ")
					.SubItems.Add(" ")
					.SubItems.Add(dGroupTotalEff) 'effective interest rate on bonds
					.SubItems.Add(sShortType)
					.SubItems.Add("")
					inumberofrows += 1
					If i = 1 Or i = 2 Then
						modLVAdd(ListView1, pfunLVBlue(lgr, 5, "3", False))
						alindex.Add("No")
					Else
						modLVAdd(ListView1, pfunLVBlue(lgr, 5, "3", False))
						alindex.Add("No")
					End If
				End With
			End If
		Next i
		If inumberofrows >= 1 Then
			If Not ModFASB.bmFASBLoanFeesAreInsteadPrincipal Then

				' Folds the Expense and row-3 extension sums into row 1 in place, so the recap
				' rate is weighted across all three rows.
				dGroupTotalExtensions(1, 1) += dGroupTotalExtensions(2, 1) + dGroupTotalExtensions(3, 1) 'loan cost is not group total
				dGroupTotalExtensions(1, 2) += dGroupTotalExtensions(2, 2) + dGroupTotalExtensions(3, 2) 'effective interest rate
				dGroupTotalExtensions(1, 3) += dGroupTotalExtensions(2, 3) + dGroupTotalExtensions(3, 3) 'extension denominator

				Dim dGroupTotalExt As String = ""
				If dGroupTotalExtensions(1, 1) <> 0 And dGroupTotalExtensions(1, 3) <> 0 Then
					Try
						dGroupTotalExt = Format(dGroupTotalExtensions(1, 1) / dGroupTotalExtensions(1, 3), "#0.00000")
					Catch
						dGroupTotalExt = ""
					End Try
				End If
				Dim dGroupTotalEff As String = ""
				If dGroupTotalExtensions(1, 2) <> 0 And dGroupTotalExtensions(1, 3) <> 0 Then
					Try
						dGroupTotalEff = Format(dGroupTotalExtensions(1, 2) / dGroupTotalExtensions(1, 3), "#0.00000")
					Catch
						dGroupTotalEff = ""
					End Try
				End If

				sShortType = "" : sType = ": Net Income recap"

				' The recap count covers rows 1 to 3 only, matching the folded extension sums.
				Dim sEnglish As String = sGroupname & sType & "   Count: " & Format(dGroupTotals(1, 0) + dGroupTotals(2, 0) + dGroupTotals(3, 0), "#,##0")
				If dGroupTotalExt <> "" Or dGroupTotalEff <> "" Then
					sEnglish += "   Rates are $Weighted"
				End If
				Dim lgr As ListViewItem = pfunLVNewWHITEFiller(sEnglish)
				lgr.BackColor = ModColorST1
				If i = 1 Or i = 2 Then
					lgr.BackColor = ModColorST1
				End If
				With lgr
					.SubItems.Add(dGroupTotalExt)
					.SubItems.Add(Format(dGroupTotals(1, 1) + dGroupTotals(2, 1) + dGroupTotals(3, 1), "#,##0.00")) 'Cost
					' Income less expense, row 1 minus row 2, as in the worksheet recap.
					.SubItems.Add(modbrackets(dGroupTotals(1, 2) - dGroupTotals(2, 2))) 'Income in column 6
					.SubItems.Add(Format(dGroupTotals(1, 3) + dGroupTotals(2, 3) + dGroupTotals(3, 3), "#,##0.00")) 'Extension=Cost*Rate
					.SubItems.Add(Format(dGroupTotals(1, 4) + dGroupTotals(2, 4) + dGroupTotals(3, 4), "#,##0.00"))  'GroupTotals
					.SubItems.Add(Format(dGroupTotals(1, 5) + dGroupTotals(2, 5) + dGroupTotals(3, 5), "#,##0.00"))  'GroupTotals
					.SubItems.Add(Format(dGroupTotals(1, 6) + dGroupTotals(2, 6) + dGroupTotals(3, 6), "#,##0.00"))  'Income in column 1
					'some flags
					.SubItems.Add(" ")
					.SubItems.Add(" ")
					.SubItems.Add(dGroupTotalEff) 'effective interest rate on bonds
					.SubItems.Add(sShortType)
					.SubItems.Add("")
					modLVAdd(ListView1, pfunLVBlue(lgr, 5, "3", False))
					alindex.Add("No")
				End With
			End If
		End If
		' This runs last so that the next group starts from zero and row 1 no longer holds the
		' folded sums.
		psubZeroTheGroupTotals()

	End Sub

End Class
