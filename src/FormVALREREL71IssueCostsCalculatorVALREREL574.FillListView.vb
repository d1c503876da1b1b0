' Builds the payment schedule in ListView1 for a record whose samRecord(64) is "D", and passes any
' other record to psubFillListViewPAR2. It writes a header row and has modfunVALRERELPar2 return
' one cmChar-delimited string per period. Each string becomes a main row, preceded by any
' rate-change, paydown, accrual-adjustment, par-reduction and par-increase rows for that period.
' Along the way it builds column grand totals, quarterly and fiscal-year summaries handed to
' psubQuarterlyTotalsDebt, and a parallel alGraph list of "C", "1" and "T" records. It relies on
' shared form state: samRecord, the modPack/modUnpack string, the ModFASB lookup lists and
' bTotalsOnly.
Option Strict Off
Option Explicit On

Partial Public Class FormVALREREL71IssueCostsCalculatorVALREREL574
	Inherits MasterForm
	
	Private Sub psubFillListView()
		
		' Only a record whose samRecord(64) is "D" on entry gets past this test; any other value
		' is handled by psubFillListViewPAR2, which returns at once, so the code below is written
		' for the "D" layout, such as the extra cash-recon columns.
		If samRecord(64) <> "D" Then
			
			psubFillListViewPAR2()
			
			Exit Sub
			
		End If
		
		bDueDateIsTheFirst = False
		
		bShowColumnKasNotApplicable = False
		
		' A blank samRecord(57) is treated as "0", and whenever it is "0" the date in
		' samRecord(56) is dropped, so that date survives only alongside a non-zero samRecord(57).
		If samRecord(57) = "" Then samRecord(57) = "0"
		If samRecord(57) = "0" Then samRecord(56) = ""
		
		Try
			
			' Substring(3, 2) assumes mm/dd/yyyy text, where characters 3 and 4 are the day, so
			' "mm/01/yyyy" sets the flag; a shorter string throws and the empty Catch leaves
			' bDueDateIsTheFirst False.
			If samRecord(56) <> "" Then
				If samRecord(56).Substring(3, 2) = "01" Then bDueDateIsTheFirst = True
				
			End If
			
			If samRecord(56) = "" Or samRecord(57) = "0" Then
			End If
		Catch ex As Exception
		End Try
		
		sConvertibleValue = ""
		
		Dim sPary As String = ""
		Dim dTotalInterestCredit As Double = 0D
		
		' The wait cursor, BeginUpdate and the "Calculating" indicator set here are released only
		' by the closing steps at the end of the method (EndUpdate, qsubDoing(False), default
		' cursor), so every path has to reach those lines.
		Cursor = Cursors.WaitCursor
		
		ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)
		
		qsubDoing(True, "Calculating")
		
		bDoingAConvertibleBond = False
		
		' A non-blank samRecord(37) marks the record as a convertible bond; in straight-line mode
		' the narrow-column message is flagged as already shown.
		If samRecord(37) <> "" Then
			bDoingAConvertibleBond = True
			If ModFASB.bmVALREREL72DoingStraightLine Then bIShowedColumnFNarrowWidthMessage = True
			If bIShowedColumnFNarrowWidthMessage = False Then
				Dim iGetWidth As Integer = ListView1.Columns(5).Width
			End If
		End If
		
		psubSetLV1ColumnNames()
		
		Dim bFirstCollateral As Boolean = False
		Dim i As Integer = 0
		
		alGraph = New ArrayList
		Dim sSource As String = ""
		
		Dim iRow As Integer = 0
		
		' When called from reports, the graph header is read starting one item lower. ListView1
		' must already hold at least iRow + 2 items here, because these reads are not inside a
		' Try.
		If bIWasCalledByReports Then
			iRow = 1
		End If
		
		' The first graph record starts with "C", then the label from row iRow+1 and the fixed
		' "Desc", "Count" and "Net" fields. For columns 2 to 7, the texts of the two header rows
		' are joined by a space, and every field is separated by cmChar.
		sSource = "C" & cmChar & ListView1.Items(iRow + 1).SubItems(0).Text & cmChar & "Desc" & cmChar & "Count"
		
		sSource = sSource & cmChar & "Net"
		
		For i = 2 To 7
			
			sSource = sSource & cmChar & ListView1.Items(iRow).SubItems(i).Text
			
			sSource = sSource & " " & ListView1.Items(iRow + 1).SubItems(i).Text
			
		Next i
		
		alGraph.Add(sSource)
		
		imGraphInputLV2Highlight = 5
		
		Dim sTemp As String = "(" & Format(dprincipal + dexpense - dincome, "#,##0.00") & ")"
		
		sTemp = " "
		
		' Clears the call date and resets the call price to "100" in both samRecord and the text
		' boxes. The same reset is repeated after the calculation, in each period and before the
		' value rows, so the calculation and each period start with no call date and a price of
		' 100.
		If Not bIWasCalledByReports Then samRecord(30) = ""
		samRecord(43) = ""
		TboxNewCallDate.Text = ""
		samRecord(44) = "100"
		TboxNewCallPrice.Text = ""
		
		Dim LVI As ListViewItem = pfunLVNewWHITEFiller("")
		
		Dim sCallGain As String = ""
		Dim bA_Call_is_Scheduled As Boolean = False
		
		Dim sExplain As String = ""
		' The header label depends on the call fields: a call date with a price other than 100
		' gives "CallGain: ", a call date at 100 gives "Call: ", and no call date gives just sDebt
		' and the principal.
		If Trim(samRecord(43)) <> "" Then
			'A call date exists
			If samRecord(44) <> 100 Then
				'A partial call before maturity.
				Try
					' The gain is the price as a percent of principal, minus the principal: a
					' price of 102 on 1,000,000.00 gives 1,020,000 − 1,000,000 = 20,000.00. The
					' label is formatted before the samRecord(5)/samRecord(4) adjustment below, so
					' that adjustment changes only dPartialCallGain, not sCallGain.
					Dim dPartialCallGain As Double = samRecord(44) / 100 * dprincipal - dprincipal
					sCallGain = "CallGain: " & Format(dPartialCallGain, "#,##0.00")
					bA_Call_is_Scheduled = True
					If CDbl(samRecord(29)) >= CDbl(samRecord(2)) Then dPartialCallGain -= samRecord(5)
					If CDbl(samRecord(29)) < CDbl(samRecord(2)) Then dPartialCallGain += samRecord(4)
					If dPartialCallGain <> 0@ Then sExplain = ""
				Catch
					' If any of the fields fails to convert, sCallGain is left empty, and the
					' append after this block still adds sDebt and the principal.
					sCallGain = ""
				End Try
			Else
				'A full call before maturity.
				sCallGain = "Call: " & Format(dprincipal, "#,##0.00")
			End If
			' No separator is inserted, so the call text and the sDebt text run together.
			sCallGain = sCallGain & sDebt & ": " & Format(dprincipal, "#,##0.00")
		Else
			sCallGain = sDebt & ": " & Format(dprincipal, "#,##0.00")
		End If
		
		LVI = pfunLVNewWHITEFiller(sCallGain)
		
		With LVI
			Dim sX As String
			
			sX = "equals Expense"
			If samRecord(64) = "D" Then sX = "Reductions"
			
			.SubItems.Add(sX)
			.SubItems.Add("")
			.SubItems.Add("")
			' Heading cells: the principal goes in the fifth cell and the note rate, with five
			' decimals and "%", in the sixth; the remaining texts label the later columns.
			.SubItems.Add(Format(dprincipal, "#,##0.00"))
			.SubItems.Add(Format(dnoterate, "#.00000") & "%")
			.SubItems.Add("")
			.SubItems.Add("earned interest")
			.SubItems.Add("next month I")
			.SubItems.Add("payment ")
			.SubItems.Add("date")
			.SubItems.Add("")
		End With
		
		' Turning off the item style lets the first cell take its own back colour when a partial
		' call is scheduled.
		LVI.UseItemStyleForSubItems = False
		
		If bA_Call_is_Scheduled Then
			LVI.SubItems(0).BackColor = ModColorST3
		End If
		
		If Trim(sExplain) <> "" Then
		End If
		
		Call ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, LVI)
		
		' Grand totals for the list columns lettered A to H. C to G take fields 1 to 4 and 13 of
		' each period, and H takes accrual adjustments, inner-month totals and interest payments.
		' The totals row prints C, D and H, and E only decides the red colour.
		Dim dLV1ColAGrandTotal As Double = 0@
		Dim dLV1ColBGrandTotal As Double = 0@
		Dim dLV1ColCGrandTotal As Double = 0@
		Dim dLV1ColDGrandTotal As Double = 0@
		Dim dLV1ColEGrandTotal As Double = 0@
		Dim dLV1ColFGrandTotal As Double = 0@
		Dim dLV1ColGGrandTotal As Double = 0@
		Dim dLV1ColHGrandTotal As Double = 0@
		Dim dCollectedAndPaidTotals() As Double = New Double(6) {}
		' Collects paydown amounts, par reductions and, on the last period, the final principal;
		' it is the fourth cell of the totals row.
		Dim dDeferralAdjustmentsTotal As Double = 0@
		Dim alColAddOutput As New ArrayList
		Dim bVitalChange As Boolean = False
		Dim sPar As String = ""
		Dim sValueIspar As String = ""
		
		sValueIspar = Trim(samRecord(31))
		
		' Quarter accumulators are zeroed each time psubQuarterlyTotalsDebt returns True.
		' Fiscal-year accumulators are zeroed after the period whose month equals
		' iEndingFiscalMonth.
		Dim dSummaryInterestCollected As Decimal = 0D
		Dim dSummaryInterestPaid As Decimal = 0D
		Dim dSummaryAccrual As Decimal = 0D
		Dim dSummaryDeferral As Decimal = 0D
		Dim dSummaryAmortization As Decimal = 0D
		Dim dSummaryAccrualAdjustment As Decimal = 0D
		
		Dim dYearlySummaryInterestCollected As Decimal = 0D
		Dim dYearlySummaryInterestPaid As Decimal = 0D
		Dim dYearlySummaryAccrual As Decimal = 0D
		Dim dYearlySummaryDeferral As Decimal = 0D
		Dim dYearlySummaryAmortization As Decimal = 0D
		Dim dYearlySummaryAccrualAdjustment As Decimal = 0D
		
		Dim bClientHasAnAccrualAdjustmentThisYear As Boolean = False
		If samRecord(56) <> "" Then
			If samRecord(57) = "0" Then
				bClientHasAnAccrualAdjustmentThisYear = True
			End If
		End If
		
		' Cleared before the calculation so that a non-empty message afterwards belongs to this
		' run; that check decides whether any period rows are drawn.
		ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage = ""
		
		' samRecord(13) is rebuilt from the name returned for the date in samRecord(3), followed
		' by four literal GL names joined by smdot and ended with smFeed.
		Dim smName As String = pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate(samRecord(3))
		
		samRecord(13) = smName & smdot & "sIncomeGL" & smdot & "sAccrualGL" & smdot & "sParDebitGL" & smdot & "sParCreditGL" & smFeed
		
		' Both branches raise bmCalculatingBondInterestAccrual around the same modfunVALRERELPar2
		' call, which returns the period strings in alColAddOutput.
		If bClientHasAnAccrualAdjustmentThisYear = False Then
			'No changes to the accrue from date.
			
			bmCalculatingBondInterestAccrual = True
			' The flag is raised only around the call. With no Finally, an exception from
			' modfunVALRERELPar2 leaves it set.
			alColAddOutput = modfunVALRERELPar2(bVitalChange, "", sValueIspar)
			bmCalculatingBondInterestAccrual = False
			
		Else
			
			bmCalculatingBondInterestAccrual = True
			alColAddOutput = modfunVALRERELPar2(bVitalChange, "", sValueIspar)
			bmCalculatingBondInterestAccrual = False
			
		End If
		
		' The call fields are reset again once the period strings exist, before the rows are built
		' from them.
		samRecord(43) = ""
		TboxNewCallDate.Text = ""
		samRecord(44) = "100"
		TboxNewCallPrice.Text = ""
		
		Try
			' The Substring calls assume mm/dd/yyyy text of at least five characters; a shorter or
			' empty field throws, and the Catch ignores it.
			If alColAddOutput.Count > 0 Then
				If samRecord(31) = "" Then
					Dim sMakeUpNextDueDate As String = ""
					If samRecord(22).Substring(3, 2) = "01" Then
						sMakeUpNextDueDate = samRecord(22)
					End If
					If samRecord(43) <> "" Then
						If samRecord(43).Substring(3, 2) = "01" Then
							If ModFASB.bmACalledCallableBondRequiresASaleDate = False Then
								sMakeUpNextDueDate = samRecord(43)
							End If
						End If
					End If
					
					If bIWasCalledByReports AndAlso samRecord(59) <> "" Then
						If samRecord(60).Substring(0, 1) = "P" Then
						End If
					End If
				End If
			End If
		Catch ex As Exception
		End Try
		
		bIShowedScheduleTerminationMessage = False
		Dim dReportsTotalDue As Double = 0@
		Dim dReportsInterestDue As Double = 0@
		
		Dim sDueDate As String = ""
		
		Dim dReportsAccrualAmount As Decimal = 0D
		
		' If the cost-basis recalculation left an error message, the whole schedule body is
		' skipped, and only the padding rows and closing steps below run.
		If Trim(ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage) = "" Then
			
			Dim dPaydowns As Double = 0@
			Dim sAddOutput() As String = Nothing
			
			Try
				
				' samRecord(36) must convert to Decimal; a blank or non-numeric value, which
				' throws under implicit conversion, is replaced by "0.00".
				Dim dAA As Decimal = samRecord(36)
				
			Catch
				samRecord(36) = "0.00"
			End Try
			
			
			' The string from modPack is fed back through modUnpack here and again at the start of
			' every period, so each period begins from the same packed state rather than from
			' whatever the previous period's calls left.
			Dim sOriginalBestCase As String = modPack()
			
			Dim dTimeRatePV As Double
			
			dTimeRatePV = dnoterate
			
			Dim dTimeDate As Double
			
			' dTimeDate starts as the principal and then follows the balance in field 5 of each
			' period; on the final period of a "D" record, the value carried over from the
			' previous period is shown as the final principal.
			dTimeDate = dprincipal
			
			'@ amortize EIR
			modUnpack(sOriginalBestCase)
			
			' The effective rate is stored with five decimals in samRecord(16) and copied to
			' samRecord(34). dConstantRate is read from samRecord(39) by implicit conversion,
			' which throws if that field is not numeric.
			dEIR = modfunFASBBondCalculateRate()
			samRecord(16) = Format(dEIR, "#0.00000")
			samRecord(34) = samRecord(16)
			dConstantRate = samRecord(39)
			
			
			Dim dSubTotalPrincipalPaydowns As Double = 0@
			
			' Fields of each period, as used below: 0 is the mm/dd/yyyy date; 1 to 4 are the money
			' columns; 5 is the balance; 6 and 7 are the deferral balance and book value; 8 is the
			' day count; 12 is a par date; 13 is amortization; 14, 16 and 19 hold par-reduction,
			' rate-change and par-increase details; 20 is the rate.
			For i = 0 To alColAddOutput.Count - 1
				Try
					Dim dSubPar As Double = 0@
					modUnpack(sOriginalBestCase)
					Dim dUnpackPar As Double = 0@
					
					sAddOutput = Split(alColAddOutput(i), cmChar, -1, CompareMethod.Text)
					
					Dim sPaydownLine As String = ""
					
					
					Try
						' dReportsTotalDue keeps the last non-zero field 5, which the "Due:" value
						' row shows. A blank or non-numeric field 5 throws in the comparison, and
						' the Catch ignores it.
						sDueDate = modfunGetAlphaMonthTickYear(sAddOutput(0))
						
						Dim sYear As String = sAddOutput(0).Substring(6, 4)
						If sAddOutput(5) <> 0 Then
							dReportsTotalDue = sAddOutput(5)
						End If
					Catch ex1 As Exception
						ex1.ToString()
					End Try
					
					Dim TextDay As String = sAddOutput(0)
					
					Try
						' Sums the day counts in field 8; the totals row prints the sum as
						' "Totals: Days".
						dPaydowns += sAddOutput(8)
					Catch ex As Exception
						ex.ToString()
						
					End Try
					
					' The row label reads like "1) 30 days, " followed by the alpha date; the
					' period number is i + 1, and modfunPlural supplies the unit word.
					sPaydownLine = Format(i + 1, "0") & ") " & sAddOutput(8) & " " & modfunPlural(sAddOutput(8), "day", "days") & ", " & modfunGetAlphaMonthTickYear(sAddOutput(0))
					
					Try
						
						' For "D" records, field 1 is replaced by the sum of fields 2 and 3, so
						' "1,200.50" and "300.25" give "1,500.75". Other records add the two
						' fields when samRecord(6) is "P" and subtract field 3 otherwise. If a
						' conversion fails, field 1 stays as it came.
						If samRecord(64) = "D" Then
							
							sAddOutput(1) = Format(CDbl(sAddOutput(2)) + CDbl(sAddOutput(3)), "#,##0.00")
							
						Else
							
							Dim dAmortization As Double = sAddOutput(2)
							Dim dDeferral As Double = sAddOutput(3)
							
							If samRecord(6) = "P" Then
								'Purchased
								sAddOutput(1) = Format(CDbl(sAddOutput(2)) + CDbl(sAddOutput(3)), "#,##0.00")
								If samRecord(64) = "N" Then
								End If
							Else
								'Issued
								sAddOutput(1) = Format(sAddOutput(2) - sAddOutput(3), "#,##0.00")
								If samRecord(64) = "N" Then
								End If
							End If
						End If
						
					Catch
						Dim sAmortization As String = sAddOutput(2)
					End Try
					
					samRecord(43) = ""
					TboxNewCallDate.Text = ""
					samRecord(44) = "100"
					TboxNewCallPrice.Text = ""
					
					Dim sReductionOn As String = ""
					
					Dim dtePaymentDate As DateTime
					
					' The payment date parsed from field 0 drives every lookup in this period.
					dtePaymentDate = modGetDate(sAddOutput(0), True)
					
					' The lookup keys below join samRecord(70), smdot, the payment's four-digit
					' year and its two-digit month, so a payment in month 4 matches a key ending
					' in the year followed by "04".
					sReductionOn = samRecord(70)
					
					' Rate-change numbers and rates are parallel lists: the index found in one is
					' used to read the other, whose entry splits on smdot into description, date
					' and rate.
					If ModFASB.alFASBUSCPar2RateChangeNumbers.Count > 0 Then
						
						Dim sRateChanges As String = ""
						
						sRateChanges = sReductionOn
						
						sRateChanges = sRateChanges & smdot & Format(dtePaymentDate.Year, "0000") & Format(dtePaymentDate.Month, "00")
						
						Dim iFound As Integer = 0
						
						iFound = ModFASB.alFASBUSCPar2RateChangeNumbers.IndexOf(sRateChanges)
						
						If iFound >= 0 Then
							
							Dim sRateChangeArray() As String = Split(ModFASB.alFASBUSCPar2RateChangeRates(iFound), smdot, -1, CompareMethod.Text)
							
							LVI = pfunLVNewWHITEFiller("   " & ShowAnyDate(sRateChangeArray(1)) & " " & sRateChangeArray(0))
							
							Dim iCount As Integer = 0
							
							With LVI
								.SubItems.Add("")
								
								' The row is marked "Pro-rated" when the change date's day is not
								' "01" and the text has no "@EOM". The rate lands in the eighth
								' cell, after the label and six filler cells.
								If sRateChangeArray(1).Substring(3, 2) <> "01" And InStr(sRateChangeArray(1), "@EOM") = 0 Then
									.SubItems.Add("Pro-rated")
								Else
									.SubItems.Add("")
								End If
								
								For iCount = 1 To 4
									.SubItems.Add("")
								Next iCount
								
								'Rate
								.SubItems.Add(sRateChangeArray(2) & "%")
								
							End With
							
							
							If bTotalsOnly = False Then
								Call ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, LVI)
							End If
							
						End If
						
					End If
					
					If ModFASB.alFASBUSCPar2PaydownNumbers.Count > 0 Then
						Dim sPrincipalPaydowns As String = ""
						sPrincipalPaydowns = sReductionOn
						sPrincipalPaydowns = sPrincipalPaydowns & smdot & Format(dtePaymentDate.Year, "0000") & Format(dtePaymentDate.Month, "00")
						Dim iFound As Integer = 0
						iFound = ModFASB.alFASBUSCPar2PaydownNumbers.IndexOf(sPrincipalPaydowns)
						
						If iFound >= 0 Then
							' Paydown entries split on smdot into description, date and amount.
							' For "D" records the amount counts as accrual in both summaries, and
							' it is always added to dDeferralAdjustmentsTotal.
							Dim sPaydownArray() As String = Split(ModFASB.alFASBUSCPar2PaydownAmounts(iFound), smdot, -1, CompareMethod.Text)
							dSubPar = sPaydownArray(2)
							If samRecord(64) = "D" Then
								'debt.
								dSummaryAccrual += CDec(dSubPar)
								dYearlySummaryAccrual += CDec(dSubPar)
							End If
							dDeferralAdjustmentsTotal += dSubPar
							LVI = pfunLVNewWHITEFiller("   " & ShowAnyDate(sPaydownArray(1)) & " " & sPaydownArray(0))
							With LVI
								.SubItems.Add("")
								.SubItems.Add("")
								' The amount is counted in the accumulators above even when
								' bTotalsOnly keeps the row out of the list.
								If bTotalsOnly = False Then
									.SubItems.Add(modbrackets(dSubPar))
									Call ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, LVI)
								End If
								
							End With
						End If
					End If
					
					If samRecord(64) = "D" Then
						Try
							' The accrual adjustment is looked up by the payment date rebuilt as
							' mm/dd/yyyy. A non-empty result splits on smdot into description,
							' date and amount, and a zero amount produces no row.
							Dim sAdjustment As String = modVALRERELPa472GetAccrualAdjustment(Format(dtePaymentDate.Month, "00") & "/" & Format(dtePaymentDate.Day, "00") & "/" & Format(dtePaymentDate.Year, "0000"))
							If sAdjustment <> "" Then
								Dim sAdjust() As String = Split(sAdjustment, smdot, -1, CompareMethod.Text)
								Dim dblAdjustment As Double = CDbl(sAdjust(2))
								Dim sAdjustmentDate As String = sAdjust(1)
								If dblAdjustment <> 0@ Then
									LVI = pfunLVNewWHITEFiller("   " & ShowAnyDate(sAdjust(1)) & " " & sAdjust(0))
									Dim iadd As Integer = 0
									' Seven filler cells put the negated amount, the amount and
									' its date in cells 9 to 11.
									For iadd = 1 To 7
										LVI.SubItems.Add("")
									Next iadd
									LVI.SubItems.Add(modbracketsBlank(dblAdjustment * -1@))
									LVI.SubItems.Add(modbracketsBlank(dblAdjustment))
									LVI.SubItems.Add(ShowAnyDate(sAdjustmentDate))
									' Column H and the summaries take the amount even in
									' totals-only mode; the trailing empty cell and the add happen
									' only when rows are shown.
									dLV1ColHGrandTotal += dblAdjustment
									dSummaryAccrualAdjustment += CDec(dblAdjustment)
									dYearlySummaryAccrualAdjustment += CDec(dblAdjustment)
									If bTotalsOnly = False Then
										LVI.SubItems.Add("")
										Call ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, LVI)
									End If
								End If
							End If
						Catch ex As Exception
							ex.ToString()
						End Try
					End If
					
					'Rate changes (R), par reductions (P) and par increases (I) in date order
					Dim alEvents As New ArrayList
					
					If UBound(sAddOutput) > 15 Then
						' The rate date is the first "\" part up to its first space, while
						' reductions and increases take their date from part 1. ChangeToMDY's
						' result is read as mm/dd/yyyy; shorter text throws out to the period's
						' Catch.
						Dim sRateParts() As String = Split(sAddOutput(16), "\", -1, CompareMethod.Text)
						If Trim(sRateParts(0)) <> "" Then
							Dim sRateDate As String = ChangeToMDY(Split(sRateParts(0), " ")(0))
							Dim sRateKey As String = sRateDate.Substring(6, 4) & sRateDate.Substring(0, 2) & sRateDate.Substring(3, 2) & "R"
							alEvents.Add(sRateKey)
						End If
					End If
					
					If UBound(sAddOutput) > 13 Then
						Dim sReductionParts() As String = Split(sAddOutput(14), "\", -1, CompareMethod.Text)
						If Trim(sReductionParts(0)) <> "" Then
							Dim sReductionDate As String = ChangeToMDY(sReductionParts(1))
							Dim sReductionKey As String = sReductionDate.Substring(6, 4) & sReductionDate.Substring(0, 2) & sReductionDate.Substring(3, 2) & "P"
							alEvents.Add(sReductionKey)
						End If
					End If
					
					If UBound(sAddOutput) > 18 Then
						Dim sIncreaseParts() As String = Split(sAddOutput(19), "\", -1, CompareMethod.Text)
						If Trim(sIncreaseParts(0)) <> "" AndAlso UBound(sIncreaseParts) > 0 Then
							Dim sIncreaseDate As String = ChangeToMDY(sIncreaseParts(1))
							Dim sIncreaseKey As String = sIncreaseDate.Substring(6, 4) & sIncreaseDate.Substring(0, 2) & sIncreaseDate.Substring(3, 2) & "I"
							alEvents.Add(sIncreaseKey)
						End If
					End If
					
					If alEvents.Count > 0 Then
						alEvents.Sort()
						Dim iEvent As Integer = 0
						For iEvent = 0 To alEvents.Count - 1
							Dim sEventType As String = CStr(alEvents(iEvent)).Substring(8, 1)
							
							If UBound(sAddOutput) > 15 And sEventType = "R" Then
								Try
									If sAddOutput(16) <> "" Then
										Dim sRateChange() As String = Split(sAddOutput(16), "\", -1, CompareMethod.Text)
										If Trim(sRateChange(0)) <> "" Then
											Dim sRateText As String = sRateChange(0)
											LVI = pfunLVNewWHITEFiller("   " & sRateText)
											LVI.UseItemStyleForSubItems = False
											With LVI
												.SubItems.Add("")
												' Pro-rating here tests the day in part 3 of the
												' rate text; the rate shown is field 20, the same
												' rate the main row prints.
												If sRateChange(3).Substring(3, 2) <> "01" And InStr(sRateText, "@EOM") = 0 Then
													.SubItems.Add("Pro-rated")
												Else
													.SubItems.Add("")
												End If
												.SubItems.Add("")
												.SubItems.Add("")
												.SubItems.Add(sAddOutput(20) & "%")
											End With
											If bTotalsOnly = False Then
												Call ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, LVI)
											End If
										End If
									End If
								Catch ex As Exception
									ex.ToString()
								End Try
							End If
							
							' Reduction parts used: 0 name, 1 date, 2 reduction to par, 4
							' accelerated recognition, 5, 6 as-of date, 7 and 8 inner balances, 9,
							' 10 to 12 inner par, accrual and interest, 13 actual, 14 a check
							' value, and 15 an optional label suffix.
							If UBound(sAddOutput) > 13 And sEventType = "P" AndAlso Trim(sAddOutput(14)) <> "" Then
								Try
									Dim sReduction() As String = Split(sAddOutput(14), "\", -1, CompareMethod.Text)
									Dim sReductionDescription As String = sReduction(1) & "  " & sReduction(0) & "   ReductionToPar:" & sReduction(2) & "   NewPar:" & sReduction(3) & "   AcceleratedRecognition:" & sReduction(4)
									' The inner-month balance row needs part 7 filled and a
									' non-zero accelerated amount, and it is added only for
									' records other than "D".
									If Trim(sReduction(7)) <> "" Then
										Dim dAccelerated As Double = 0@
										Try
											dAccelerated = CDbl(sReduction(4))
										Catch ex As Exception
											dAccelerated = 0@
										End Try
										If dAccelerated <> 0@ Then
											LVI = pfunLVNewWHITEFiller("   Inner month balances")
											LVI.UseItemStyleForSubItems = False
											With LVI
												.SubItems.Add("")
												.SubItems.Add("")
												.SubItems.Add("")
												.SubItems.Add("")
												.SubItems.Add("")
												.SubItems.Add("as of: " & sReduction(6))
												.SubItems.Add(sReduction(7))
												.SubItems.Add(sReduction(8))
											End With
											If samRecord(64) <> "D" AndAlso bTotalsOnly = False Then
												Call ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, LVI)
											End If
										End If
									End If
									
									LVI = pfunLVNewWHITEFiller("   " & sReduction(1) & " " & sReduction(0))
									If UBound(sReduction) > 14 Then
										LVI.SubItems(0).Text &= sReduction(15)
									End If
									LVI.UseItemStyleForSubItems = False
									' An "@EOM" reduction shows only its amount, in brackets, in
									' the fourth cell and adds it to dDeferralAdjustmentsTotal.
									If InStr(sReduction(0), "@EOM") > 0 Then
										LVI.SubItems.Add("")
										LVI.SubItems.Add("")
										dSubPar = CDbl(sReduction(2))
										LVI.SubItems.Add(modbrackets(dSubPar))
										dDeferralAdjustmentsTotal += dSubPar
									Else
										With LVI
											.SubItems(0).BackColor = ModColor.FColors.LblControl.BackColor
											If samRecord(64) = "D" Then
												.SubItems.Add("")
												' For "D" records field 3 is zeroed, so later in
												' this period the deferral summaries, the column E
												' total and the negative-value colour check add
												' nothing for this month; the reduction amount is
												' counted as accrual just below instead.
												sAddOutput(3) = "0.00"
											Else
												.SubItems.Add("")
											End If
											.SubItems.Add(sReduction(9))
											' The fifth cell shows the accelerated amount with its
											' label when that amount is non-zero; otherwise a "D"
											' record shows the reduction amount there.
											If CDbl(sReduction(4)) <> 0@ Then
												.SubItems.Add(sReduction(4) & " Accelerated Recognition")
											ElseIf samRecord(64) = "D" Then
												.SubItems.Add(sReduction(2))
											Else
												.SubItems.Add("")
											End If
											.SubItems.Add("")
											dSubPar = CDbl(sReduction(2))
											If samRecord(64) = "D" Then
												dSummaryAccrual += CDec(dSubPar)
												dYearlySummaryAccrual += CDec(dSubPar)
												dLV1ColEGrandTotal += CDec(dSubPar)
												dDeferralAdjustmentsTotal += dSubPar
											End If
											.SubItems.Add("")
											' Other records show the negated amount in brackets
											' after a blank cell.
											If samRecord(64) <> "D" Then
												If samRecord(64) <> "D" Then
													If dSubPar <> 0@ Then
														dSubPar *= -1
													End If
													.SubItems.Add("")
													.SubItems.Add(modbrackets(dSubPar))
												End If
											Else
												.SubItems.Add("")
											End If
											.SubItems.Add("")
											Dim dInnerAccrual As Double = 0@
											Dim dInnerInterest As Double = 0@
											' Parts 10 to 12 and 14 must all convert; if any one
											' fails, par, accrual and interest all fall back to
											' zero, and the inner cells are left blank.
											If UBound(sReduction) > 12 Then
												Try
													dUnpackPar = CDbl(sReduction(10))
													dInnerAccrual = CDbl(sReduction(11))
													dInnerInterest = CDbl(sReduction(12))
													Dim dInnerCheck As Double = CDbl(sReduction(14))
												Catch ex As Exception
													ex.ToString()
													dUnpackPar = 0@
													dInnerAccrual = 0@
													dInnerInterest = 0@
												End Try
											End If
											' Example: par 1,000.00, accrual 50.00 and interest
											' 25.00 give an inner total of 1,075.00, which goes to
											' column H, both accrual-adjustment summaries and the
											' total cell. The accrual is then added into
											' dUnpackPar, and the resulting 1,050.00 is shown
											' negated.
											Dim dInnerTotal As Double = dUnpackPar + dInnerAccrual + dInnerInterest
											If dInnerTotal > 0@ Then
												.SubItems.Add("")
												.SubItems.Add("")
												dUnpackPar += dInnerAccrual
												.SubItems.Add("")
												dSummaryAccrualAdjustment += CDec(dInnerTotal)
												dYearlySummaryAccrualAdjustment += CDec(dInnerTotal)
												dLV1ColHGrandTotal += dInnerTotal
												Dim bShowInnerAccrual As Boolean = True
												' The inner accrual is hidden when sPary and the
												' reduction's as-of date share a month but sPary's
												' year is earlier. While it is hidden, the interest
												' takes over the cell just added if sPary's day is
												' "01", and otherwise fills the next cell.
												If modDateYYMM(sPary) = modDateYYMM(sReduction(6)) AndAlso modDateYYYY(sPary) < modDateYYYY(sReduction(6)) Then
													bShowInnerAccrual = False
												End If
												If Not bShowInnerAccrual Then
													.SubItems.Add("")
												ElseIf dUnpackPar <> 0@ Then
													.SubItems.Add(Format(dUnpackPar * -1, "#,##0.00"))
												Else
													.SubItems.Add("")
												End If
												If Not bShowInnerAccrual Then
													If dInnerInterest <> 0@ Then
														If sPary.Substring(3, 2) = "01" Then
															LVI.SubItems(LVI.SubItems.Count - 1).Text = Format(dInnerInterest * -1, "#,##0.00")
															.SubItems.Add("")
														Else
															.SubItems.Add(Format(dInnerInterest * -1, "#,##0.00"))
														End If
													Else
														.SubItems.Add("")
													End If
												Else
													.SubItems.Add("")
												End If
												If dInnerTotal <> 0@ Then
													.SubItems.Add(Format(dInnerTotal, "#,##0.00"))
													.SubItems.Add(ShowAnyDate(sReduction(1)))
													.SubItems.Add("[Actual= " & sReduction(13) & "]")
												Else
													.SubItems.Add("")
													.SubItems.Add("")
													.SubItems.Add("")
												End If
												If Not bShowInnerAccrual Then
													dUnpackPar = 0@
												End If
											Else
												.SubItems.Add("")
												.SubItems.Add("")
												.SubItems.Add("")
											End If
										End With
									End If
									If bTotalsOnly = False Then
										Call ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, LVI)
									End If
									' The A and B totals take parts 4 and 5 of every reduction,
									' whichever layout was drawn.
									Try
										dLV1ColAGrandTotal += CDbl(sReduction(4))
										dLV1ColBGrandTotal += CDbl(sReduction(5))
									Catch ex As Exception
										ex.ToString()
									End Try
								Catch ex As Exception
									ex.ToString()
								End Try
							End If
							
							' Increase parts used: 0 name, 1 date, 2 increase to par, 5, 6 as-of
							' date, 9 and 10 inner balances, 12 to 14 a new fee, and 15 an
							' optional label suffix.
							If UBound(sAddOutput) > 18 And sEventType = "I" AndAlso Trim(sAddOutput(19)) <> "" Then
								Try
									Dim sIncrease() As String = Split(sAddOutput(19), "\", -1, CompareMethod.Text)
									Dim sIncreaseDescription As String = sIncrease(1) & "  " & sIncrease(0) & "   IncreaseToPar:" & sIncrease(2) & "   NewPar:" & sIncrease(3) & "   AcceleratedRecognition:" & sIncrease(4)
									' Inner balances appear when part 9 is filled; part 9 also
									' fills the third cell of the "to Par" row.
									If Trim(sIncrease(9)) <> "" Then
										LVI = pfunLVNewWHITEFiller("   Inner month balances")
										LVI.UseItemStyleForSubItems = False
										With LVI
											.SubItems.Add(sIncrease(5))
											.SubItems.Add("")
											.SubItems.Add("")
											.SubItems.Add("")
											.SubItems.Add("as of: " & sIncrease(6))
											.SubItems.Add(sIncrease(9))
											.SubItems.Add(sIncrease(10))
										End With
										If bTotalsOnly = False Then
											Call ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, LVI)
										End If
									End If
									If UBound(sIncrease) > 12 Then
										Try
											' A new-fee row appears when part 13 is filled. When
											' bmBondsCanHaveCHANGES is set, "#" characters are
											' dropped from the name here and in the "to Par" row.
											If Trim(sIncrease(13)) <> "" Then
												Dim sFeeName As String = sIncrease(0)
												If ModFASBClients.bmBondsCanHaveCHANGES Then
													sFeeName = sIncrease(0).Replace("#", "")
												End If
												LVI = pfunLVNewWHITEFiller("   " & sIncrease(1) & " " & sFeeName & " New fee")
												LVI.UseItemStyleForSubItems = False
												With LVI
													.SubItems(0).BackColor = ModColor.FColors.LblControl.BackColor
													.SubItems.Add("")
													.SubItems.Add("")
													.SubItems.Add("")
													.SubItems.Add("")
													.SubItems.Add("NewFee:" & sIncrease(13))
													.SubItems.Add(sIncrease(12))
													.SubItems.Add(sIncrease(14))
												End With
												If bTotalsOnly = False Then
													Call ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, LVI)
												End If
											End If
										Catch ex As Exception
											ex.ToString()
										End Try
									End If
									Dim sIncreaseName As String = sIncrease(0)
									If ModFASBClients.bmBondsCanHaveCHANGES Then
										sIncreaseName = sIncrease(0).Replace("#", "")
									End If
									LVI = pfunLVNewWHITEFiller("   " & sIncrease(1) & " " & sIncreaseName & " to Par")
									If UBound(sIncrease) > 14 Then
										LVI.SubItems(0).Text &= sIncrease(15)
									End If
									LVI.UseItemStyleForSubItems = False
									With LVI
										.SubItems.Add("")
										.SubItems.Add(sIncrease(9))
										.SubItems.Add("")
										.SubItems.Add("")
										.SubItems.Add("")
										.SubItems.Add(sIncrease(2) & " Increase To Par")
									End With
									If bTotalsOnly = False Then
										Call ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, LVI)
									End If
								Catch ex As Exception
									ex.ToString()
								End Try
							End If
						Next iEvent
					End If
					
					Dim AccrualArray(4) As Double
					Dim sTempComment As String = ""
					' For "D" records field 19 is read again, this time split on smdot: parts 0
					' and 2 go to the collected-and-paid totals, parts 3 to 6 fill AccrualArray(1)
					' to (4), and part 7 is the row comment. AccrualArray(4) feeds column H and
					' both accrual-adjustment summaries.
					If samRecord(64) = "D" Then
						Dim adds() As String = Split(sAddOutput(19), smdot, -1, CompareMethod.Text)
						dCollectedAndPaidTotals(0) = CDbl(adds(2))
						dCollectedAndPaidTotals(1) = CDbl(sAddOutput(2))
						dCollectedAndPaidTotals(2) = CDbl(adds(0))
						AccrualArray(1) = CDbl(adds(3))
						AccrualArray(2) = CDbl(adds(4))
						AccrualArray(3) = CDbl(adds(5))
						AccrualArray(4) = CDbl(adds(6))
						sTempComment = Trim(adds(7))
						dLV1ColHGrandTotal += AccrualArray(4)
						' A running sum of field 2, printed on each "D" row and in the totals row.
						dSubTotalPrincipalPaydowns += CDbl(sAddOutput(2))
						dSummaryAccrualAdjustment += CDec(AccrualArray(4))
						dYearlySummaryAccrualAdjustment += CDec(AccrualArray(4))
					End If
					
					LVI = pfunLVNewWHITEFiller(sPaydownLine)
					With LVI
						' Zero amounts in fields 1 and 2 show as blank cells. CDec throws on a
						' non-numeric field and sends the period to the outer Catch.
						If CDec(sAddOutput(1)) <> 0D Then
							.SubItems.Add(sAddOutput(1))
						Else
							.SubItems.Add("")
						End If
						Dim sFinalPrincipal As String = ""
						' On the last "D" period, the fourth cell shows dTimeDate, which still
						' holds the previous period's balance: if that field 5 was 500,000.00,
						' that amount is shown and added to dDeferralAdjustmentsTotal before this
						' period's balance replaces dTimeDate. With a single period, the principal
						' is shown.
						If samRecord(64) = "D" AndAlso i >= alColAddOutput.Count - 1 Then
							sFinalPrincipal = Format(dTimeDate, "#,##0.00")
							dDeferralAdjustmentsTotal += dTimeDate
						End If
						If CDec(sAddOutput(2)) <> 0D Then
							.SubItems.Add(sAddOutput(2))
						Else
							.SubItems.Add("")
						End If
						.SubItems.Add(sFinalPrincipal)
						.SubItems.Add(sAddOutput(5))
						Try
							Dim dNewValue As Double = CDbl(sAddOutput(5))
							If dNewValue <> dTimeDate Then
								dTimeDate = dNewValue
							End If
						Catch ex As Exception
							ex.ToString()
						End Try
						sConvertibleValue = ""
						.SubItems.Add(sAddOutput(20) & "%")
						Dim dNegativeInterestDue As Double = 0@
						If samRecord(64) = "D" Then
							' A non-empty comment with a non-zero AccrualArray(4) marks the row
							' "Interest Payment" and sets the Interest Due figure; the last such
							' period wins.
							If Trim(sTempComment) <> "" And Not (AccrualArray(4) = 0@) Then
								LVI.Text &= "  Interest Payment"
								dReportsInterestDue = AccrualArray(4)
							End If
							Dim iAccrual As Integer = 0
							' A negative AccrualArray(2) adds two highlighted warning rows after
							' the main row, even in totals-only mode.
							If AccrualArray(2) < 0@ Then
								dNegativeInterestDue = AccrualArray(2)
							End If
							For iAccrual = 1 To 4
								.SubItems.Add(modbracketsBlank(AccrualArray(iAccrual)))
							Next iAccrual
							.SubItems.Add(sTempComment)
							.SubItems.Add(modbracketsBlank(dSubTotalPrincipalPaydowns))
						End If
						If bTotalsOnly = False Then
							Call ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, LVI)
						End If
						If dNegativeInterestDue < 0@ Then
							LVI = pfunLVNewWHITEFiller("WARNING:  Interest Due Column H is Negative,")
							LVI.BackColor = modfunListViewGetColor("9")
							LVI.UseItemStyleForSubItems = False
							Call ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, LVI)
							LVI = pfunLVNewWHITEFiller("    Most likely due to an incorrect Accrual Adjustment.")
							LVI.BackColor = modfunListViewGetColor("9")
							LVI.UseItemStyleForSubItems = False
							Call ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, LVI)
						End If
						' The quarterly and annual deferral balance and book value are overwritten
						' every period, so the last period's fields 6 and 7 remain; assignment
						' stops at the first failing conversion.
						Try
							dQuarterlyDeferralBalance = CDbl(sAddOutput(6))
							dQuarterlyBookValue = CDbl(sAddOutput(7))
							dAnnualDeferralBalance = CDbl(sAddOutput(6))
							dAnnualBookValue = CDbl(sAddOutput(7))
						Catch ex As Exception
							ex.ToString()
						End Try
					End With
					
					Try
						' A negative field 3 turns the fourth cell red, and the first time in a
						' run it also writes the legend into the fourth cell of list item 2. Any
						' other non-zero field 3 gets ModColorST3, but only for records other than
						' "D".
						If CDbl(sAddOutput(3)) < 0@ Then
							LVI.UseItemStyleForSubItems = False
							LVI.SubItems(3).BackColor = ModColor.FColors.LblError.BackColor
							If Not bFirstCollateral Then
								Try
									ListView1.Items(2).SubItems(3).Text = "(Red: Opposite of typical)"
								Catch ex As Exception
									ex.ToString()
								End Try
								bFirstCollateral = True
							End If
						ElseIf CDec(sAddOutput(3)) <> 0D AndAlso samRecord(64) <> "D" Then
							LVI.UseItemStyleForSubItems = False
							LVI.SubItems(3).BackColor = ModColorST3
						End If
					Catch ex As Exception
						ex.ToString()
					End Try
					
					Dim iField As Integer = 0
					' Fields 1 to 4 are reset to "0" when blank or not a valid Decimal, so the
					' summary additions below do not throw on them; field 13 has no such guard.
					For iField = 1 To 4
						If Trim(sAddOutput(iField)) = "" Then
							sAddOutput(iField) = "0"
						Else
							Try
								Dim dTest As Decimal = CDec(sAddOutput(iField))
							Catch ex As Exception
								ex.ToString()
								sAddOutput(iField) = "0"
							End Try
						End If
					Next iField
					
					dSummaryInterestCollected += CDec(sAddOutput(1))
					dSummaryInterestPaid += CDec(sAddOutput(2))
					dSummaryAccrual += CDec(sAddOutput(3))
					dSummaryDeferral += CDec(sAddOutput(4))
					dSummaryAmortization += CDec(sAddOutput(13))
					dSummaryAccrualAdjustment += 0
					dYearlySummaryInterestCollected += CDec(sAddOutput(1))
					dYearlySummaryInterestPaid += CDec(sAddOutput(2))
					dYearlySummaryAccrual += CDec(sAddOutput(3))
					dYearlySummaryDeferral += CDec(sAddOutput(4))
					dYearlySummaryAmortization += CDec(sAddOutput(13))
					dYearlySummaryAccrualAdjustment += 0
					
					sPaydownLine = sAddOutput(0)
					' The graph label is "yyyy-MM", the full month name, "/" and the day count.
					' Its description and seven values come from the last item in ListView1: the
					' main row, a warning row, or an earlier row when totals-only mode kept the
					' main row out. An item with fewer than seven subitems throws here.
					Dim sGraphLabel As String = sAddOutput(0).Substring(6, 4) & "-" & sAddOutput(0).Substring(0, 2) & " " & modFunGetAlphaFullMonth(sAddOutput(0))
					sGraphLabel = sGraphLabel & "/" & sAddOutput(8)
					Dim sGraphDescription As String = ListView1.Items(ListView1.Items.Count - 1).SubItems(0).Text
					sSource = "1" & cmChar & sGraphLabel & cmChar & sGraphDescription & cmChar & "0"
					Dim iSubItem As Integer = 0
					For iSubItem = 1 To 7
						sSource = sSource & cmChar & ListView1.Items(ListView1.Items.Count - 1).SubItems(iSubItem).Text
					Next iSubItem
					alGraph.Add(sSource)
					
					dLV1ColCGrandTotal += CDbl(sAddOutput(1))
					dLV1ColDGrandTotal += CDbl(sAddOutput(2))
					dLV1ColEGrandTotal += CDbl(sAddOutput(3))
					dLV1ColFGrandTotal += CDbl(sAddOutput(4))
					dLV1ColGGrandTotal += CDbl(sAddOutput(13))
					
					Dim bLastRow As Boolean = False
					If i = alColAddOutput.Count - 1 Then
						bLastRow = True
					End If
					
					Try
						' psubQuarterlyTotalsDebt gets all twelve accumulators and returns True
						' when it emits a quarter. The yearly set is reset only after the call, so
						' the period whose month equals iEndingFiscalMonth, for example 12, is
						' still included in the year passed to it.
						If psubQuarterlyTotalsDebt(bShowQuarterlyTotals, ListView1, bLastRow, iEndingFiscalMonth, sAddOutput(0), dSummaryInterestCollected, dSummaryInterestPaid, dSummaryAccrual, dSummaryDeferral, dSummaryAmortization, dSummaryAccrualAdjustment, dYearlySummaryInterestCollected, dYearlySummaryInterestPaid, dYearlySummaryAccrual, dYearlySummaryDeferral, dYearlySummaryAmortization, dYearlySummaryAccrualAdjustment) Then
							dSummaryInterestCollected = 0D
							dSummaryInterestPaid = 0D
							dSummaryAccrual = 0D
							dSummaryDeferral = 0D
							dSummaryAmortization = 0D
							dSummaryAccrualAdjustment = 0D
						End If
						If iEndingFiscalMonth = CInt(sAddOutput(0).Substring(0, 2)) Then
							dYearlySummaryInterestCollected = 0D
							dYearlySummaryInterestPaid = 0D
							dYearlySummaryAccrual = 0D
							dYearlySummaryDeferral = 0D
							dYearlySummaryAmortization = 0D
							dYearlySummaryAccrualAdjustment = 0D
						End If
					Catch ex As Exception
						ex.ToString()
					End Try
					
					' On the last period the totals row is added in every mode and coloured
					' ModColorST4 throughout, with the fourth cell red when the column E total is
					' negative; "D" records also get column H and the paydown subtotal.
					If i = alColAddOutput.Count - 1 Then
						LVI = pfunLVNewWHITEFiller("Totals: Days " & Format(dPaydowns, "#"))
						LVI.UseItemStyleForSubItems = False
						With LVI
							.SubItems.Add(Format(dLV1ColCGrandTotal, "#,##0.00"))
							.SubItems.Add(Format(dLV1ColDGrandTotal, "#,##0.00"))
							.SubItems.Add(Format(dDeferralAdjustmentsTotal, "#,##.00"))
							.SubItems.Add("")
							.SubItems.Add("")
							.SubItems.Add("")
							If samRecord(64) = "D" Then
								.SubItems.Add("")
								.SubItems.Add("")
								.SubItems.Add(Format(dLV1ColHGrandTotal, "#,##0.00"))
								.SubItems.Add("")
								.SubItems.Add(Format(dSubTotalPrincipalPaydowns, "#,##0.00"))
							End If
						End With
						Dim iColor As Integer = 0
						For iColor = 0 To LVI.SubItems.Count - 1
							LVI.SubItems(iColor).BackColor = ModColorST4
						Next iColor
						Try
							If dLV1ColEGrandTotal < 0@ Then
								LVI.SubItems(3).BackColor = ModColor.FColors.LblError.BackColor
							End If
						Catch ex As Exception
							ex.ToString()
						End Try
						Call ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, LVI)
						If dTotalInterestCredit <> 0@ Then
							LVI = pfunLVNewWHITEFiller("Purchased Interest:")
							With LVI
								.SubItems.Add("")
								.SubItems.Add(samRecord(45))
								.SubItems.Add("")
								.SubItems.Add("")
								.SubItems.Add("")
								.SubItems.Add("")
								.SubItems.Add("")
							End With
							Call ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, LVI)
						End If
						Try
							' sPar takes the date in field 12 of the last period.
							If UBound(sAddOutput) > 11 Then
								sPar = ShowAnyDate(sAddOutput(12))
							End If
						Catch ex As Exception
							ex.ToString()
							sPar = ""
						End Try
						Exit For
					End If
				Catch ex As Exception
					ex.ToString()
					alGraph = New ArrayList
					LabelF6.Visible = False
				End Try
			Next i
			
			' Report runs append the Excel row number, a begin date or setup/action dates chosen
			' by samRecord(64), and the maturity noted with samRecord(60); any failure silently
			' ends the remaining report lines.
			If bIWasCalledByReports Then
				Try
					LVI = pfunLVNewWHITEFiller("Excel row number " & samRecord(52))
					Call ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, LVI)
					Dim sMaturity As String
					Select Case samRecord(64)
						Case "D", "N"
							sTemp = sTemp & "Begin Date: " & ShowAnyDate(samRecord(73)) & smFeed
							LVI = pfunLVNewWHITEFiller("Begin Date: " & ShowAnyDate(samRecord(73)))
						Case "C"
							If samRecord(51) = "" Then
								LVI = pfunLVNewWHITEFiller("Setup Date: " & ShowAnyDate(samRecord(73)) & "  Action Date: Same")
							Else
								LVI = pfunLVNewWHITEFiller("Setup Date: " & ShowAnyDate(samRecord(73)) & "  Action Date: " & ShowAnyDate(samRecord(51)))
							End If
					End Select
					Call ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, LVI)
					sMaturity = "Maturity: " & ShowAnyDate(samRecord(22))
					If samRecord(31) <> "" Then
						sMaturity = sMaturity & "  " & samRecord(60)
					ElseIf samRecord(60) <> "" Then
						sMaturity = sMaturity & "  " & samRecord(60) & " in Excel file Column J"
					End If
					LVI = pfunLVNewWHITEFiller(sMaturity)
					Call ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, LVI)
				Catch
				End Try
			End If
			
			sTemp = ShowAnyDate(samRecord(3)) & " to " & ShowAnyDate(samRecord(22))
			LVI = New ListViewItem(sTemp)
			With LVI
				.SubItems.Add("")
				.SubItems.Add("")
				.SubItems.Add("")
				.SubItems.Add("")
				.SubItems.Add("")
				.SubItems.Add("")
				.SubItems.Add("")
			End With
			samRecord(43) = ""
			TboxNewCallDate.Text = ""
			samRecord(44) = "100"
			TboxNewCallPrice.Text = ""
			
			Dim iValueRow As Integer = 0
			' Four value rows echo the principal, rate, due date and payments-per-year controls.
			' For "D" records each row also carries a cash-recon pair: the last due date, the
			' sDebt due, the interest due, and their sum, so 10,000.00 and 250.00 give 10,250.00.
			For iValueRow = 1 To 4
				Select Case iValueRow
					Case 0
						LVI = New ListViewItem("VALUES")
					Case 1
						LVI = New ListViewItem(Trim(LabelPrincipal.Text) & ": " & Trim(TboxPrincipal.Text))
					Case 2
						LVI = New ListViewItem(Trim(LabelRate.Text) & ": " & Trim(TboxRate.Text))
					Case 3
						LVI = New ListViewItem(Trim(LabelAnyDueDate.Text) & ": " & Trim(TBoxAnyDueDate.Text))
					Case 4
						LVI = New ListViewItem(Trim(LabelPaymentsPerYear.Text) & ": " & Trim(CBPaymentsPerYear.Text))
				End Select
				With LVI
					If samRecord(64) = "D" Then
						.SubItems.Add("")
						Select Case iValueRow
							Case 1
								.SubItems.Add("CASH RECON")
								.SubItems.Add(sDueDate)
							Case 2
								.SubItems.Add(sDebt & " Due:")
								.SubItems.Add(Format(dReportsTotalDue, "#,##0.00"))
							Case 3
								.SubItems.Add("Interest Due:")
								.SubItems.Add(Format(dReportsInterestDue, "#,##0.00"))
							Case 4
								If dReportsAccrualAmount = 0D Then
									.SubItems.Add("Total Due:")
								Else
									.SubItems.Add("Subtotal Due:")
								End If
								.SubItems.Add(Format(dReportsTotalDue + dReportsInterestDue, "#,##0.00"))
							Case Else
								.SubItems.Add("")
								.SubItems.Add("")
						End Select
						.SubItems.Add("")
						.SubItems.Add("")
					End If
				End With
				Call ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, LVI)
			Next iValueRow
			
			' The totals graph record is built only when alGraph holds more than two entries. Its
			' cells 6 and 7 come from list item 3 and are marked "SKIPT"; the others come from the
			' last list item, which at this point is the payments-per-year value row.
			If alGraph.Count > 2 Then
				sSource = "T" & cmChar & "Totals"
				sSource = sSource & cmChar & " "
				sSource = sSource & cmChar & "0"
				Dim sGraphValue As String
				For iCol As Integer = 1 To 7
					If iCol > 5 Then
						sGraphValue = ListView1.Items(3).SubItems(iCol).Text & "SKIPT"
					Else
						sGraphValue = ListView1.Items(ListView1.Items.Count - 1).SubItems(iCol).Text
					End If
					sSource = sSource & cmChar & sGraphValue
				Next iCol
				alGraph.Add(sSource)
				' The graph is kept and LabelF6 shown only when qfunIsEitherThreadAlive returns
				' False and bmVALRERELPar2 is off; otherwise a live thread empties alGraph and
				' hides LabelF6.
				If Not qfunIsEitherThreadAlive() Then
					If Not ModFASB.bmVALRERELPar2 Then
						LabelF6.Visible = True
					End If
				Else
					alGraph = New ArrayList
					LabelF6.Visible = False
				End If
			End If
		End If
		
		' These padding rows and the closing steps run on both paths, including when the
		' cost-basis error message skipped the schedule.
		For i = 1 To 5
			LVI = New ListViewItem("")
			Call ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, LVI)
		Next
		
		' EndUpdate pairs with the BeginUpdate at the start. The indicator is cleared, and the
		' horizontal bar is set only after the list is complete.
		ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)
		
		qsubDoing(False, "")
		
		ModListView.psubListViewSetHorizontalBar(ListView1, LBar2)
		
		ModFASBConvertibleCostBasis.bmKillConvertibleDateMessageOnSchedule = False
		
		' Restores the cursor positions and re-enables the F2/F3 labels and the menu items; the
		' default cursor is set last.
		moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
		LabelF2.Visible = True
		LabelF3.Visible = True
		mMenuF2.Enabled = True
		mMenuF3.Enabled = True
		menuFileOpen.Enabled = True
		menuFileCopy.Enabled = True
		
		Cursor = Cursors.Default
		
	End Sub
End Class
