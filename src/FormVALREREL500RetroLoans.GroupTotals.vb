' Shows the accumulated totals for one group as rows in ListView1. Each of the four categories in
' dGroupTotals gets a row if its count is nonzero. A "Recap" row follows when more than one
' category row was shown. A blank spacer row follows if any row was added. Every row added also
' appends one entry to each of alIDindex, alPass1Interest and alReDoArray, which keeps those lists
' aligned with the list rows. The totals must be filled before the call, and
' psubZeroTheGroupTotals runs at the end, so each call handles one group only.
Option Strict Off
Option Explicit On

Partial Public Class FormVALREREL500RetroLoans
	Inherits RENLAVO.MasterForm
	
	''' <summary>
	''' Indexed by (category 0 to 3, measure): measure 0 is the count, 2 is the extension, and 1, 3
	''' to 6 and 11 to 14 are further columns shown as money.
	''' </summary>
	Dim dGroupTotals(,) As Double
	
	''' <summary>
	''' Per category, column 1 and column 2 are numerators and column 3 is the shared denominator
	''' for the two weighted rates.
	''' </summary>
	Dim dGroupTotalExtensions(,) As Double
	
	''' <summary>
	''' These flags decide whether the recap row shows the totals of measures 13, 11 and 12.
	''' </summary>
	Dim bField47Active As Boolean
	Dim bField45Active As Boolean
	Dim bField46Active As Boolean
	
	Dim Group() As Double
	
	''' <summary>
	''' These three lists grow by one entry for every row this class adds, so an index into them
	''' matches a ListView row.
	''' </summary>
	Dim alIDindex As System.Collections.ArrayList
	Dim alPass1Interest As System.Collections.ArrayList
	Dim alReDoArray As System.Collections.ArrayList
	
	Private Sub psubDisplayGroupTotals(ByVal sGroupname As String, ByVal srow As String)
		
		Dim iCol As Integer
		Dim sCaption As String = ""
		Dim sSubHead As String = ""
		Dim sItemText As String
		
		Dim sWeightedAvgInt As String
		Dim sWeightedAvgCtc As String
		
		Dim sCheckTotal As Integer
		
		Dim dTotalExtension As Double
		
		Dim lvItem As System.Windows.Forms.ListViewItem
		
		iCol = 0
		Do 
			
			' This is a copy of the extension, so the premium sign flip below changes only what is
			' displayed, not the stored total.
			dTotalExtension = dGroupTotals(iCol, 2)
			Select Case iCol
				' Categories 0 and 3 share the same caption and subheading.
				Case 0, 3
					sCaption = "Z"
					sSubHead = ": at Par"
				Case 1
					sCaption = "D"
					sSubHead = ": Discounts"
				Case 2
					sCaption = "P"
					sSubHead = ": Premiums"
					If Me.RBPremiumIsMinus.Checked Then
						If dTotalExtension <> 0 Then
							dTotalExtension *= - 1
						End If
					End If
			End Select
			
			' A category with a zero count adds no row and does not raise sCheckTotal.
			If dGroupTotals(iCol, 0) <> 0 Then
				
				sWeightedAvgInt = ""
				' The rate is numerator divided by denominator; for example 1250 / 250 is
				' formatted as "5.00000". A zero in either value leaves the rate blank.
				If Not (dGroupTotalExtensions(iCol, 1) = 0) And Not (dGroupTotalExtensions(iCol, 3) = 0) Then
					Try 
						sWeightedAvgInt = Format((dGroupTotalExtensions(iCol, 1) / dGroupTotalExtensions(iCol, 3)), "#0.00000")
					Catch 
						sWeightedAvgInt = ""
					End Try
				End If
				
				sWeightedAvgCtc = ""
				If Not (dGroupTotalExtensions(iCol, 2) = 0) And Not (dGroupTotalExtensions(iCol, 3) = 0) Then
					Try 
						sWeightedAvgCtc = Format((dGroupTotalExtensions(iCol, 2) / dGroupTotalExtensions(iCol, 3)), "#0.00000")
					Catch 
						sWeightedAvgCtc = ""
					End Try
				End If
				
				sItemText = sGroupname & sSubHead & "   Count: " & Format(dGroupTotals(iCol, 0), "#,##0")
				' The "$Weighted" note appears only if at least one rate could be computed.
				If sWeightedAvgInt <> "" Or sWeightedAvgCtc <> "" Then
					sItemText = sItemText & "   Rates are $Weighted"
				Else
				End If
				
				lvItem = ModListView.pfunLVNewWHITEFiller(sItemText)
				With lvItem
					.BackColor = ModColor.ModColorST1
					
					With .SubItems
						
						' The order of these adds fixes which ListView column each value lands in;
						' the spacer row below adds the same 15 subitems.
						.Add(sWeightedAvgInt)
						.Add(Format(dGroupTotals(iCol, 1), "#,##0.00"))
						.Add(Format(dTotalExtension, "#,##0.00"))
						.Add(Format(dGroupTotals(iCol, 3), "#,##0.00"))
						.Add(Format(dGroupTotals(iCol, 4), "#,##0.00"))
						.Add(Format(dGroupTotals(iCol, 5), "#,##0.00"))
						.Add(Format(dGroupTotals(iCol, 6), "#,##0.00"))
						.Add(" ")
						.Add(" ")
						.Add(sWeightedAvgCtc)
						.Add(sCaption)
						
						' Measures 11 and 12 show blank rather than 0.00 when zero. Measure 14 is
						' shown only when measure 13 is nonzero.
						If (dGroupTotals(iCol, 11) <> 0) Then
							.Add(Format(dGroupTotals(iCol, 11), "#,##0.00"))
						Else
							.Add("")
						End If
						
						If (dGroupTotals(iCol, 12) <> 0) Then
							.Add(Format(dGroupTotals(iCol, 12), "#,##0.00"))
						Else
							.Add("")
						End If
						
						If (dGroupTotals(iCol, 13) <> 0) Then
							.Add(Format(dGroupTotals(iCol, 13), "#,##0.00"))
							.Add(Format(dGroupTotals(iCol, 14), "#,##0.00"))
						Else
							.Add("")
							.Add("") 'cost basis
						End If
						
					End With
				End With
				' Counts the category rows actually added, which decides the recap and the spacer.
				sCheckTotal = sCheckTotal + 1
				
				If iCol = 1 Or iCol = 2 Then
					ModListView.modLVAdd(ListView1, ModListView.pfunLVBlue(lvItem, 3, "3", False))
					alIDindex.Add("Group")
					alPass1Interest.Add("0.00")
					alReDoArray.Add(srow)
				Else
					ModListView.modLVAdd(ListView1, ModListView.pfunLVBlue(lvItem, 3, "3", False))
					alIDindex.Add("Group")
					alPass1Interest.Add("0.00")
					alReDoArray.Add(srow)
				End If
				
			End If
			
			iCol = iCol + 1
		Loop While iCol <= 3
		
		' The recap needs at least two category rows; for example, if categories 1 and 2 both had
		' counts, sCheckTotal is 2.
		If sCheckTotal > 1 Then
			
			' Folds categories 2 and 3 into row 1 in place. Category 0 is not included, and row 1
			' is changed until the totals are zeroed.
			dGroupTotalExtensions(1, 1) = dGroupTotalExtensions(1, 1) + (dGroupTotalExtensions(2, 1) + dGroupTotalExtensions(3, 1))
			dGroupTotalExtensions(1, 2) = dGroupTotalExtensions(1, 2) + (dGroupTotalExtensions(2, 2) + dGroupTotalExtensions(3, 2))
			dGroupTotalExtensions(1, 3) = dGroupTotalExtensions(1, 3) + (dGroupTotalExtensions(2, 3) + dGroupTotalExtensions(3, 3))
			
			sWeightedAvgInt = ""
			If Not (dGroupTotalExtensions(1, 1) = 0) And Not (dGroupTotalExtensions(1, 3) = 0) Then
				Try 
					sWeightedAvgInt = Format((dGroupTotalExtensions(1, 1) / dGroupTotalExtensions(1, 3)), "#0.00000")
				Catch 
					sWeightedAvgInt = ""
				End Try
			End If
			
			sWeightedAvgCtc = ""
			If Not (dGroupTotalExtensions(1, 2) = 0) And Not (dGroupTotalExtensions(1, 3) = 0) Then
				Try 
					sWeightedAvgCtc = Format((dGroupTotalExtensions(1, 2) / dGroupTotalExtensions(1, 3)), "#0.00000")
				Catch 
					sWeightedAvgCtc = ""
				End Try
			End If
			sCaption = ""
			sSubHead = ": Recap"
			
			' The recap count and most sums cover categories 1 to 3 only.
			sItemText = sGroupname & sSubHead & "   Count: " & Format((dGroupTotals(1, 0) + dGroupTotals(2, 0) + dGroupTotals(3, 0)), "#,##0")
			If sWeightedAvgInt <> "" Or sWeightedAvgCtc <> "" Then
				sItemText = sItemText & "   Rates are $Weighted"
			Else
			End If
			
			lvItem = ModListView.pfunLVNewWHITEFiller(sItemText)
			With lvItem
				' After the loop iCol is 4, so the Else branch always runs here.
				If iCol = 1 Or iCol = 2 Then
					.BackColor = ModColor.ModColorST1
				Else
					.BackColor = ModColor.ModColorST1
				End If
				
				With .SubItems
					
					.Add(sWeightedAvgInt)
					.Add(Format((dGroupTotals(1, 1) + dGroupTotals(2, 1) + dGroupTotals(3, 1)), "#,##0.00"))
					' The recap extension is category 1 minus category 2, using the stored values
					' without the display sign flip.
					.Add(Format((dGroupTotals(1, 2) - dGroupTotals(2, 2)), "#,##0.00"))
					.Add(Format((dGroupTotals(1, 3) + dGroupTotals(2, 3) + dGroupTotals(3, 3)), "#,##0.00"))
					.Add(Format((dGroupTotals(1, 4) + dGroupTotals(2, 4) + dGroupTotals(3, 4)), "#,##0.00"))
					.Add(Format((dGroupTotals(1, 5) + dGroupTotals(2, 5) + dGroupTotals(3, 5)), "#,##0.00"))
					.Add(Format((dGroupTotals(1, 6) + dGroupTotals(2, 6) + dGroupTotals(3, 6)), "#,##0.00"))
					.Add(" ")
					.Add(" ")
					.Add(sWeightedAvgCtc)
					.Add(sCaption)
					
					dTotalExtension = dGroupTotals(1, 11) + dGroupTotals(2, 11) + dGroupTotals(3, 11)
					' Unlike the per-category rows, the recap columns also depend on the field
					' flags and on moddata.bmCostBasisAccounting.
					If bField45Active = True And dTotalExtension <> 0 Then
						.Add(Format(dTotalExtension, "#,##0.00"))
					Else
						.Add("")
					End If
					
					dTotalExtension = dGroupTotals(1, 12) + dGroupTotals(2, 12) + dGroupTotals(3, 12)
					If bField46Active = True And dTotalExtension <> 0 Then
						.Add(Format(dTotalExtension, "#,##0.00"))
					Else
						.Add("")
					End If
					
					If bField47Active = True Then
						.Add(Format((dGroupTotals(1, 13) + dGroupTotals(2, 13) + dGroupTotals(3, 13)), "#,##0.00"))
					Else
						.Add("")
					End If
					
					If moddata.bmCostBasisAccounting = True Then
						.Add(Format(dGroupTotals(1, 14) + dGroupTotals(2, 14) + dGroupTotals(3, 14), "#,##0.00"))
					Else
						.Add("")
					End If
					
				End With
			End With
			ModListView.modLVAdd(ListView1, ModListView.pfunLVBlue(lvItem, 3, "3", False))
			alIDindex.Add("Group")
			alPass1Interest.Add("0.00")
			alReDoArray.Add(srow)
		End If
		
		If sCheckTotal > 0 Then
			lvItem = ModListView.pfunLVNewWHITEFiller(" ")
			With lvItem.SubItems
				.Add(" ")
				.Add(" ")
				.Add(" ")
				.Add(" ")
				.Add(" ")
				.Add(" ")
				.Add(" ")
				.Add(" ")
				.Add(" ")
				.Add(" ")
				.Add(" ")
				.Add("")
				.Add("")
				.Add("")
				.Add("")
			End With
			ModListView.modLVAdd(Me.ListView1, lvItem)
			alIDindex.Add("Group")
			alPass1Interest.Add("0.00")
			alReDoArray.Add(srow)
		End If
		
		' Resets the totals so the next group starts from zero.
		psubZeroTheGroupTotals()
		
	End Sub
	
End Class
