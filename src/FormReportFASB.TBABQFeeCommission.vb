Option Strict Off
Option Explicit On

Partial Public Class FormReportFASB
	Inherits MasterForm

	'Stuff common to FASBQUEFEE, FASBEQFEE, FASBULCOMMISSION, and FASBEQCOMMISSION
	Private Sub psubTBABQCOMMON(ByVal iAmSection As Integer)

		'Working in an Options area of the trial balance
		iSection = iAmSection
		Select Case iSection
			Case 1
				'Column headers
				bNewTBAddExtraLine = False
				psubTitle(1)
				Dim sLName As String = "LNumber"
				Dim sBorrower As String = "AccFrom"
				Dim sEIRJournal As String = "EI"
				Dim sActiveMethod As String = sFASBReportLoanHeader
				Dim sPI As String = "P&I"
				Dim sLRate As String = "LRate"
				Dim sEffRate As String = "EffRate"
				Dim sTerm As String = "Term"
				Dim sToGo As String = "ToGo"
				Dim sM As String = "M"
				Dim sBegin As String = "Begin"
				Dim sImport As String = "ImportBal"

				' Without detail lines, the first column heads subtotals and the loan-only
				' headings are blanked.
				If sDo(3) = "0" Then
					sLName = "Subtotal"
					sBorrower = " "
					sTerm = " "
					sEIRJournal = " "
					sM = " "
					sBegin = ""
				End If

				Dim sAccountDescriptor As String = saShortFName(8)
				Dim sThisPeriod As String = modfunThisPeriod("ThisPeriod", sFASBFutureFromDate, amCF(1))
				Dim sAccumDescription As String = saShortFName(25)
				Dim sBalDescription As String = saShortFName(26)
				If bmReportDetail Then salLines.Add("<Underline>")
				sLine = pfunTBABQCOMMONFormat("Text", sLName, sBorrower, sEIRJournal, sM, sActiveMethod, sPI, sLRate, sEffRate, sAccountDescriptor, sThisPeriod, sAccumDescription, sBalDescription, sTerm, sToGo, sImport, sBegin)
				salLines.Add(sLine)
			Case 2, 9
				'Do nothing.  Was placeholder for additional columns
			Case 3
				If bNewTBAddExtraLine Then
					MLV.Add(" ")
					bNewTBAddExtraLine = False
				End If

				Dim sLoanNumber, sAmAccountCode, sEIRJournal, sxAppCode As String
				' And binds tighter than Or here, so a nonzero iSubs(2) alone is enough to add the
				' blank separator line, even when detail lines are off.
				If iaIDCount(4) = 1 AndAlso iaIDCount(10) > 1 AndAlso (sDo(3) <> "0" And iSubs(1) <> 0 Or iSubs(2) <> 0) Then
					Dim sStartDescription As String = "Start " & saFName(iSubs(1)) & " "
					Select Case iSubs(1)
						Case 3
					End Select
					salLines.Add(" ")
				End If
				Dim iEIRRecalcCode As Integer
				Try
					iEIRRecalcCode = samRecord(14)
					' Codes 1 to 4 are counted in their own slot. Any other value, or text that
					' fails conversion to Integer, is counted in slot 0.
					If iEIRRecalcCode > 0 And iEIRRecalcCode < 5 Then
						iEIRRecalcCodes(iEIRRecalcCode) += 1
					Else
						iEIRRecalcCodes(0) += 1
					End If
				Catch
					iEIRRecalcCodes(0) += 1
				End Try
				' Only the first character of the journal field is kept for the income/expense
				' swap at subtotal time. A blank field is treated as "E".
				If Trim(samRecord(6)) <> "" Then
					sIorEJournalCode = samRecord(6).Substring(0, 1)
				Else
					sIorEJournalCode = "E"
				End If
				sLoanNumber = samRecord(30)
				sIDNumberDescription = sLoanNumber 'Save for totals
				If bFASBPrintOriginalBalance Then
					sLoanNumber = sLoanNumber & " @" & Format(daTotals(iSection, 11), "#,##0.00")
				End If
				sxAppCode = samRecord(18)
				sEIRJournal = samRecord(6)
				'Check for an unnatural entry
				If InStr(UCase(sxAppCode), "EIRCHANGE") > 0 Then
					sxAppCode = sxAppCode.Replace("EIRCHANGE", "")
					sEIRJournal = sEIRJournal & "*"
					iEffectiveRateChangeCount += 1
				End If
				If InStr(UCase(sxAppCode), "NEWLOAN") > 0 Then
					sxAppCode = sxAppCode.Replace("NEWLOAN", "")
					sEIRJournal = sEIRJournal & "n"
					iNewLoanCount += 1
					'Required when recapping original balance import during
					'a year end (since the original balance for new loans is the EOY balance in fin file *and* this balance
					'was imported as the original balance AND included as part of the resulting EOY Investment balance from imported new Invst).
					'If you don't zero this balance, then totals are wrong for EOY original balance.
					daTotals(3, 12) = daTotals(3, 1)
				End If
				If InStr(UCase(sxAppCode), "FINALIZED") > 0 Then
					' Clearing the code means a finalized record is never flagged as a reversal
					' and prints no code line.
					sxAppCode = ""
					sEIRJournal = sEIRJournal & "f"
					bFinalized = True
					iFinalized += 1
				End If
				' The length guard keeps Substring(0, 8) in range. Only codes longer than 10
				' characters are checked for a REVERSAL prefix.
				If Len(sxAppCode) > 10 Then
					If UCase(sxAppCode.Substring(0, 8)) = "REVERSAL" Then
						bDoesTrialContainReversalRecords = True
					End If
				End If
				sAmAccountCode = samRecord(7)
				' A blank account code shows as "0". A blank or "-1" check number also shows as
				' "0".
				If Trim(sAmAccountCode) = "" Then
					sAmAccountCode = "0"
				End If
				Dim sCheckNumber As String = samRecord(28)
				If Trim(sCheckNumber) = "" Or Trim(sCheckNumber) = "-1" Then
					sCheckNumber = "0"
				End If
				Dim sMaturity As String = samRecord(14) 'EIRReCalc code
				' With the "$" format, the loan balance, payment and amount columns come from
				' daTotals(3, n), so samRecord(2) is discarded. Only the description, date,
				' journal, code, rates, account, check number and samRecord(3) are used as given.
				' AccFrom is the accrual month the loan streams put first in field 22 ("Dec'2024\interest\EIR interest").
				sLine = pfunTBABQCOMMONFormat("$", sLoanNumber, Split(samRecord(22), "\")(0), sEIRJournal, sMaturity, " ", samRecord(2), samRecord(1), samRecord(16), " ", " ", " ", " ", sAmAccountCode, sCheckNumber, " ", samRecord(3))
				salLines.Add(sLine)
				If sDo(3) <> "0" Then
					If Trim(sxAppCode) <> "" Then
						Dim sxAppCodeReduced As String = sxAppCode
						' The code line is cut to 150 characters and goes to both print and view,
						' only when detail lines are on.
						If Len(sxAppCodeReduced) > 150 Then
							sxAppCodeReduced = sxAppCode.Substring(0, 150)
						End If
						salLines.Add(sxAppCodeReduced)
						MLV.Add(sxAppCodeReduced)
					End If
				End If
				' Only an exact "E" or "I" counts as a loan. Only "ER" or "IR" adds to the reversal
				' count used for the net count footnote.
				If samRecord(6) = "E" Or samRecord(6) = "I" Then
					'Maturity loans
					Dim iMaturityCode As Integer = 1
					Select Case iMaturityCode
						Case 1 To 5
							daWorker(iMaturityCode) += 1
							'Subset maturity loans Insignificant [0] Maturity {[-1], [1]} and resting [2]
							'Will continue harvesting single code maturing loans on the same loan
							'9 saves indicate a change so cannot then harvest them on the next loan
							Select Case iMaturityCode
								Case 1 To 3
									Select Case Trim(samRecord(28))
										Case "0"
											iMaturityCount(2) += 1
										Case "-1"
											iMaturityCount(1) += 1
										Case "1"
											iMaturityCount(3) += 1
									End Select
							End Select
					End Select
				ElseIf samRecord(6) = "ER" Or samRecord(6) = "IR" Then
					iActualReversalRecordCount += 1 'These are just income or expense reversal records
				End If
			Case 4 To 8 'Four subtotals possible - Forced of EXPEnse - Forced of Income - The Subtotalby, Finalize, Begin
				If iSubs(iSubTotal) > 0 Then
					Dim iSubX As Integer = iSubs(iSubTotal)
					Select Case iSubX
						Case 9, 10
							If sIorEJournalCode = "I" Then
								'Under $IBS field cannot distinguish income from expense
								If iSubX = 9 Then
									iSubX = 10
								ElseIf iSubX = 10 Then
									iSubX = 9
								End If
							End If
					End Select

					' Fields past imMaxFields index into imMyReportSubtotals starting at 0. If
					' imMaxFields is 40, field 41 maps to element 0. On failure iSubX keeps its
					' value.
					If iSubX > imMaxFields Then
						Try
							iSubX = imMyReportSubtotals(iSubX - (imMaxFields + 1))
						Catch
						End Try
					End If

					sXAPPDescription = ""
					' sXAPPDescription was cleared on the line above, so subtotal field 30 always
					' shows the loan number from the last detail line saved at
					' sIDNumberDescription.
					If iSubX = 30 And InStr(UCase(sXAPPDescription), "PARTIAL") = 0 Then
						sXAPPDescription &= sIDNumberDescription
					ElseIf iSubX = 6 Then
						Select Case UCase(sTotalBreak(iSubTotal))
							Case "I"
								sXAPPDescription = "I for Income"
							Case "E"
								sXAPPDescription = "E for Expense"
							Case "IR"
								sXAPPDescription = "IR for Income Reversal"
								bDoesTrialContainReversalRecords = True
							Case "ER"
								sXAPPDescription = "ER for Expense Reversal"
								bDoesTrialContainReversalRecords = True
							Case "Z"
								sXAPPDescription = "Z for zero deferral"
						End Select
					Else
						sXAPPDescription &= qfunXApp(iSubX, sTotalBreak(iSubTotal))
					End If
					' Each level adds one smdiamond before "ST" and the level. Subtotal 2 without
					' matrix output gives two diamonds then "ST2".
					Dim iT As Integer = iSubTotal
					If bIsOutputMatrix Then iT = iT - 1
					Dim sTotalLevel As String = Nothing
					For iL As Integer = 1 To iT
						sTotalLevel &= smdiamond
					Next
					'14100501 Secondary fix - double ST's when Recap Matrix within subs
					sTotalLevel &= "ST" & iT 'The heirarchy of the subtotal
					psubTBABQCOMMONTotals(sTotalLevel) 'Subtotal level

					Dim sSubtotalLine As String = saFName(iSubX) & ": " & sXAPPDescription
					salLines.Add(sSubtotalLine)
					Dim bSuppressPrint As Boolean = False

					'Why are the MLViews different on detail reports versus summary reports?
					'There doesn't appear to be any rhyme or reason.
					Dim ssubTItleMLVString As String = ""
					Dim sViewLineString As String = ""
					' Detail reports prefix the view row with iSection - 3, so section 4 gets "1".
					' Summary reports use iSection - 4 and give section 4 no prefix.
					If bmReportDetail Then
						sViewLineString = CStr(iSection - 3) & cmfullRow 'Discrepency between range on detail reports versus summary reports.
						ssubTItleMLVString = sViewLineString & sSubtotalLine
						sViewLineString = CStr(iSection - 3) & cmfullRow 'Discrepency between range on detail reports versus summary reports.
						bSuppressPrint = True 'Descriptive output otherwise blah blah
					Else
						If iSection = 4 Then
							ssubTItleMLVString = sSubtotalLine
						Else
							sViewLineString = CStr(iSection - 4) & cmfullRow 'Discrepency between range on detail reports versus summary reports.
							ssubTItleMLVString = sViewLineString & sSubtotalLine
							bSuppressPrint = True 'Descriptive output otherwise blah blah
						End If
					End If
					MLV.Add(ssubTItleMLVString)

					'Output original balance and/or new loan deferral
					Dim sOriginalBalanceTotal As String = ""
					' The original balance line prints when the option is on, or when new-loan
					' deferral (column 12) is nonzero.
					If bFASBPrintOriginalBalance Or daTotals(iSection, 12) <> 0 Then
						sOriginalBalanceTotal = pfunNewLoanDeferralTotals(iSection)
						salLines.Add(sOriginalBalanceTotal & pfunImportTotal(iSection))
						MLV.Add(Trim(sViewLineString & sOriginalBalanceTotal))
					End If

					'Fixup to better view other "non-detail" columns
					If bSuppressPrint And imSTPixels >= 10 Then bNewTBAddExtraLine = True
				Else
					' With no subtotal field at this level, marking the section "0" stops
					' pfunTBABQCOMMONFormat from adding its view row.
					sDo(iSection) = "0"
				End If
			Case 10 'snFASBAmortize
				salLines.Add(" ")
				psubTBABQCOMMONTotals("Report")
				Dim sOriginalBalanceTotal As String = pfunNewLoanDeferralTotals(iSection)
				salLines.Add(sOriginalBalanceTotal & pfunImportTotal(iSection))
				MLV.Add(sOriginalBalanceTotal)
				' This marks where the footnotes start. Everything added from here through
				' psubEndOfTrial is copied into MLVText. The column-shift note is added after the
				' copy, so it goes to print only.
				Dim iReportLineIsDelimitedAbove As Integer = salLines.Count
				salLines.Add(" ")
				sOriginalBalanceTotal = sFASBReportLoanHeader & " is the lower of actual loan balance (if imported) or what balance should be as of the Accrue From Date (AccDate)."
				salLines.Add(sOriginalBalanceTotal)
				sOriginalBalanceTotal = "     " & "Deferral recognition incorporates accrued interest for " & sFASBReportLoanHeader & " from AccDate."
				salLines.Add(sOriginalBalanceTotal)
				If bFASBImportAllLoans = False Then
					sOriginalBalanceTotal = "Only loans with a Deferral amount were imported."
					salLines.Add(sOriginalBalanceTotal)
				End If
				If bFinalized Then
					salLines.Add(CStr(iFinalized) & modfunPlural(iFinalized, " (f) record was ", " (f) records were ") &
					" Finalized by system due to being in History file but not in import file.")
				End If
				' The net count subtracts reversals. For example, 120 records with 4 reversals
				' reports 116.
				If iActualReversalRecordCount <> 0 Then salLines.Add("Report count of records includes " & iActualReversalRecordCount & " ER/IR reversal " & modfunPlural(iActualReversalRecordCount, "record", "records") & ".  Net count = " & iaIDCount(iSection) - iActualReversalRecordCount & ".")
				salLines.Add("At Sub and Report levels: LRate and EffRate are " & sFASBReportLoanHeader & " $Dollar weighted averages (rates are for non-zero rate loans only).")
				Dim sMonth As String = "the month"
				If iExportCalculateMonths > 1 Then sMonth = iExportCalculateMonths & " months"
				salLines.Add("Column " & modfunThisPeriod("ThisPer", sFASBFutureFromDate, amCF(1)) & ": Deferral recognition for " & sMonth & ".  Normally a positive value for both Expense and Income.")
				salLines.Add(" ")
				psubEndOfTrial()
				If salLines.Count > iReportLineIsDelimitedAbove Then 'salline count increases for each one added using salline
					For iVC As Integer = iReportLineIsDelimitedAbove To salLines.Count - 1
						MLVText &= salLines(iVC) & smFeed
					Next
				End If

				If bColumnsShifted Then
					salLines.Add(" ")
					salLines.Add("Note:  Column totals have shifted position to the left due to size.")
					salLines.Add(" ")
				End If
		End Select
	End Sub
	Private Sub psubTBABQCOMMONTotals(ByVal sDescription As String)
		'Calculate totals and place on MLV
		sDescription = sDescription & ": " & iaIDCount(iSection) & modfunPlural(iaIDCount(iSection), " record", " records")
		Dim sType As String = "3" & cmBox
		Dim sBeginSpace As String = " "
		Dim sLRate As String = ""
		Dim sEffRate As String = ""
		Dim sTermText As String = ""
		Dim sToGoText As String = ""
		' Rates are dollar weighted: the column 3 and 4 totals are divided by the column 2 total.
		' For example, 12,500 / 250,000 prints 0.05000. A rate stays blank when either total is
		' zero.
		If daTotals(iSection, 2) <> 0 Then
			If daTotals(iSection, 3) <> 0 Then
				Try
					sLRate = Format(daTotals(iSection, 3) / daTotals(iSection, 2), "0.00000")
				Catch
					sLRate = ""
				End Try
			End If
			If daTotals(iSection, 4) <> 0 Then
				Try
					sEffRate = Format(daTotals(iSection, 4) / daTotals(iSection, 2), "0.00000")
				Catch
					sEffRate = ""
				End Try
			End If
		End If
		sLine = pfunTBABQCOMMONFormat("$", sDescription, sBeginSpace, " ", " ", " ", " ", Trim(sLRate), Trim(sEffRate), " ", " ", " ", " ", sTermText, sToGoText, " ", " ")
		' Box depth shrinks by 3 per level. Section 4 gives 5, section 5 gives 2, and from section
		' 6 on (including the report total in section 10) it is clamped to 0.
		Dim iLength As Integer = 5 - ((iSection - 4) * 3)
		If iLength < 0 Then iLength = 0
		Dim bAddOn As Boolean = True
		' Matrix output subtotalled by field 30 is added without box markup.
		If bIsOutputMatrix And iSubs(iSubTotal) = 30 Then
			bAddOn = False
		End If
		If Not bAddOn Then
			salLines.Add(sLine)
		Else
			salLines.Add(sType & sLine & cmBox & iLength)
		End If
		'Fixup - no space between subtotals on Account Amortize
		If iSection = 10 Then salLines.Add("  ")
	End Sub

	Private Function pfunTBABQCOMMONFormat(ByVal iFormat As String, ByVal sDesc As String,
										   ByVal sBegin As String, ByVal sMethod As String, ByVal sF14 As String, ByVal sLoanBal As String,
										   ByVal sPay As String, ByVal sRate As String, ByVal sEIR As String, ByVal sAmount As String,
										   ByVal sThisPeriod As String, ByVal sAccumulated As String, ByVal sBalance As String, ByVal sTerm As String,
										   ByVal sTogo As String, ByVal sTheirBal As String, ByVal sTheirDate As String) As String

		'Columnize Eop, W.O., Accrue, Accumulate, A tb with Other.  All gl accounts.
		'If empty use line else fmttl so empty records do not appear on TB (balance sheet especially)

		If Len(sDesc) > 50 Then sDesc = sDesc.Substring(0, 50)

		sTerm = modFormatRight(sTerm, 4)
		sTogo = modFormatRight(sTogo, 4)

		' Text mode pads whatever is passed. "$" mode takes the amounts from daTotals(iSection,
		' n): 2 loan balance, 10 payment, 1 amount, 5 this period, 6 accumulated, 7 balance, 13
		' import balance.
		If iFormat <> "$" Then
			sLoanBal = modFormatRight(sLoanBal, 13)
			sPay = modFormatRight(sPay, 11)
			sRate = modFormatRight(sRate, 8)
			sEIR = modFormatRight(sEIR, 8)
			sAmount = modFormatRight(sAmount, 13)
			sThisPeriod = modFormatRight(sThisPeriod, 13)
			sAccumulated = modFormatRight(sAccumulated, 13)
			sBalance = modFormatRight(sBalance, 13)
		Else
			sLoanBal = modFieldRight(daTotals(iSection, 2), 13)
			sPay = modFieldRight(daTotals(iSection, 10), 13)
			sRate = modFormatRight(sRate, 8)
			sEIR = modFormatRight(sEIR, 8)
			sAmount = modFieldRight(daTotals(iSection, 1), 13)
			sThisPeriod = modFieldRight(daTotals(iSection, 5), 13)
			sAccumulated = modFieldRight(daTotals(iSection, 6), 13)
			sBalance = modFieldRight(daTotals(iSection, 7), 13)
			sTheirBal = modFieldRight(daTotals(iSection, 13), 13)
		End If

		' Every value in sBuildPrint is preceded by its own layout code. Codes and values must
		' stay paired and in the same order as the header line.
		Dim sC As String = "L18"
		Dim sN As String = "R13"

		'Print or display if available
		Dim sBuildPrint As String
		'Primary SuxXAPEXpense and sxXAPIncome AccountCode parms allow very wide amount fields if present
		sBuildPrint = sC & LB & sDesc & LB & "L4" & LB & sMethod & LB & "L3" & LB & sF14 & LB  'and Begin Account Balance with Loan Number.
		sBuildPrint = sBuildPrint & sN & LB & Trim(sLoanBal) & LB & "R09" & LB & Trim(sPay) & LB & "R8" & LB & Trim(sRate) & LB & "R8" & LB & Trim(sEIR) & LB & sN & LB & Trim(sAmount) & LB & "R12" & LB & Trim(sThisPeriod) & LB
		sBuildPrint = sBuildPrint & "R12" & LB & Trim(sAccumulated) & LB & sN & LB & Trim(sBalance) & LB & "R5" & LB & Trim(sTerm) & LB & "R5" & LB & Trim(sTogo) & LB & "R9" & LB & sBegin

		' The header goes to MLVColumns. Later sections reach the view only when not marked "0",
		' but the print line is always returned.
		If iSection = 1 Then
			MLVColumns.Add(sBuildPrint & LB & "R12" & LB & sTheirBal & LB & "R9" & LB & sTheirDate)
		Else
			If sDo(iSection) <> "0" Then
				'Output Details
				Dim sTabView As String

				If (iSection > 3 And iSection < 10) Then
					'Add a row
					Dim sFullRow As String = cmfullRow
					If bmReportDetail Then
						sTabView = CStr(iSection - 3) & sFullRow & sDesc
					Else
						' On summary reports, only section 4 rows take sDesc with no level prefix.
						If iSection = 4 Then
							sTabView = sDesc
						ElseIf Not bmReportDetail Then
							sTabView = CStr(iSection - 4) & cmfullRow & sDesc
						Else
							sTabView = CStr(iSection - 4) & cmfullRow & sDesc
						End If
					End If
					sDesc = sTabView
				End If

				' The view row keeps the same column order as the header sent to MLVColumns.
				sTabView = sDesc & cmChar & sMethod & cmChar & sF14 & cmChar & Trim(sLoanBal) & cmChar & Trim(sPay) & cmChar & Trim(sRate) & cmChar & Trim(sEIR) & cmChar & Trim(sAmount) & cmChar & Trim(sThisPeriod) & cmChar & Trim(sAccumulated) & cmChar & Trim(sBalance) & cmChar & Trim(sTerm) & cmChar & Trim(sTogo) & cmChar & sBegin
				sTabView = sTabView & cmChar & sTheirBal & cmChar & sTheirDate
				MLV.Add(sTabView)
			End If
		End If

		Return sBuildPrint
	End Function

End Class
