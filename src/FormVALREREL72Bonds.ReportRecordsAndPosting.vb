' Builds the rows for one bond report from the loaded records and shows that report. Then, when
' the run is not cancelled and a journal is wanted, it runs cost-center allocation, shows a
' journal voucher and writes a posting file. Each packed record in almRecords is unpacked into the
' shared samRecord array, reshaped for the chosen report (mostly from rows returned by
' modfunFASBConvertibleBondPaymentStream), filtered, and packed into almT, which goes to
' modReportingSortWork with report-specific sort and total columns. Because the stream helpers
' work on samRecord, the code packs the record before such calls and unpacks it afterwards, and it
' sets flags like bmCalculatingBondInterestAccrual only around a call. bmCancelPBar is checked
' before each later stage, so a cancel, an empty result or a declined prompt skips the rest.
Option Strict Off
Option Explicit On
Partial Public Class FormVALREREL72Bonds
    Inherits MasterForm
	'*****************************************************************************************************************
	'   Part  12     Refer to VALREREL72 Bonds.frm
	'*****************************************************************************************************************
	Private Sub psubF8ThreadSub()
		' Resets the journal, allocation and page lists and the error counter, so nothing left
		' from an earlier run reaches this run's allocation, journal voucher or posting file.
		almJVLineAmounts = New ArrayList
		almJVArray = New ArrayList
		almMethods = New ArrayList
		almCostCenters = New ArrayList
		imError = 0
		salPage = New ArrayList
		' bmCancelPBar is the flag that gates every later stage. Clearing it here means that only
		' something that happens during this run can stop the pipeline.
		bmCancelPBar = False
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		' smAPPU and imMaxFields are switched to the values psubModCustomerPPQ runs under, and
		' both are put back right after the call.
		Dim saAppu As String = smAPPU
		Dim im As Integer = imMaxFields
		imMaxFields = 30
		smAPPU = "PPQ"
		psubModCustomerPPQ()
		smAPPU = saAppu
		imMaxFields = im
		' The short name of field 29 is set after the customer routine has run, so this value is
		' the one in effect for the report.
		saShortFName(29) = "BookValue"
		modsubInitializeExtraBondFields()
		bmAllowPBarToCancel = True
		' The first call passes -1 and the record count with a caption. The calls inside the loop
		' pass the running record number.
		qsubPBar(-1, almRecords.Count, "Building report records ....")
		Dim almT As New ArrayList
		Dim iRecordNumber As Integer
		Dim bPassedRecord As Boolean
		Dim iIndex As Integer
		Dim smJV As String
		Dim bINTaccRun As Boolean
		Dim alX As ArrayList
		Dim sBookValue As String
		Dim bDidINTaccr As Boolean
		Dim bSaveTakeFinalBalance As Boolean
		Dim dmTotalCash As Decimal
		Dim iImIndex As Integer
		' For these two reports, amCF(2) takes the span start and amCF(1) the thru date. At the
		' end, a par amortization run copies amCF(1) back into amCF(2).
		If bParAmortizationReport Or bInterestAccrualReport Then
			amCF(2) = sWasDate
			amCF(1) = sParAmortizeThruDate
		End If
		Dim sAccrualFromMonth As String
		' sWorkMonth and sAccrualFromMonth bound the payment-stream rows used in the scans below.
		' Rows before sWorkMonth are skipped, and the first row after sAccrualFromMonth ends the
		' scan. Both are compared as YYMM strings.
		sAccrualFromMonth = modDateYYMM(sParAmortizeThruDate)
		Dim sWorkMonth As String
		sWorkMonth = modDateYYMM(sWasDate)
		smVALREREL72ReportSpanBeginMonth = sWasDate
		' These two keep the original span, because report numbers 3, 6, 7 and 9 overwrite
		' sWorkMonth and sAccrualFromMonth while handling a record.
		Dim sAccruedThruMonth As String = sAccrualFromMonth
		Dim sAllFirstMonth As String = sWorkMonth
		' The bar is updated every tenth record, or every fifth for report 5. With 25 records and
		' a step of 10, it updates after records 10 and 20. A cancel is seen only at these points.
		Dim iProgBarSkipNumber As Integer = 10
		If imReportNumber = 5 Then
			iProgBarSkipNumber = 5
		End If
		For iRecordNumber = 0 To almRecords.Count - 1
			If (iRecordNumber + 1) Mod iProgBarSkipNumber = 0 Then
				qsubPBar(iRecordNumber + 1, 0, " ")
				If bmCancelPBar Then
					Exit For
				End If
			End If
			bPassedRecord = True
			dmTotalCash = 0
			' Loads the next packed record into samRecord. Fields 62 and 68 are then blanked so
			' that nothing from the previous record carries into them.
			modUnpack(almRecords.Item(iRecordNumber))
			samRecord(62) = "0.00"
			samRecord(68) = ""
			Dim strBondCode_Key As String
			' The bond key is the trimmed text of field 30 before the first "*". For example,
			' "AB12 * extra" gives "AB12".
			strBondCode_Key = samRecord(30)
			If InStr(strBondCode_Key, "*") > 0 Then
				Try
					strBondCode_Key = Trim(Split(strBondCode_Key, "*")(0))
				Catch
				End Try
			End If
			' Except for Omni projections, the key and the packed record (with field 53 blanked)
			' are appended to two parallel view lists. Report 10 later replaces the last entry of
			' the record list, which is the one appended here for the same record.
			If Not bOmniProjectionsReport Then
				alVALREREL72ReportViewBondKeys.Add(strBondCode_Key)
				samRecord(53) = ""
				alVALREREL72ReportViewBondSamRecords.Add(modPack())
				bmOkayToEditAReportRecord = True
			End If
			' In the business version, records whose field 6 is "P" have fields 9 and 10
			' exchanged.
			If bmVALREREL72BusinessVersion = True AndAlso samRecord(6) = "P" Then
				Dim swap As String
				swap = samRecord(9)
				samRecord(9) = samRecord(10)
				samRecord(10) = swap
			End If
			bDidINTaccr = False
			' A par amortization run skips all per-record reshaping and filtering below. Only the
			' final pack into almT applies to it.
			If bParAmortizationReport = False Then
				' Choices 13, 40, 44 and 49 take fields 14, 17 and 12 from fields 42, 29 and 22.
				' All other choices take them from fields 19 and 27, and field 12 is left blank.
				Select Case smUSCchoice
					Case "13", "40", "44", "49"
						If bInterestAccrualReport Or bFinalizedReport Then
							Dim saZZZCodeNamesToUse() As String
							Dim smDate As String
							Dim sRecordMonth As String
							Dim smZ As String
							' Parts 1 and 2 of field 13, split on smdot, later become fields 9 and
							' 10. For these reports, field 13 must therefore hold at least three
							' parts.
							saZZZCodeNamesToUse = Split(samRecord(13), smdot)
							smZ = samRecord(3)
							smDate = amCF(2)
							sRecordMonth = smDate
							' The value left in sRecordMonth is the thru date, not amCF(2). It is
							' also stored in smVALREREL72AccrualReportingMonth, which is the end
							' month of the report 3 loop below.
							sRecordMonth = sParAmortizeThruDate
							smVALREREL72AccrualReportingMonth = sRecordMonth
							' Field 36 becomes "0.00" when the month of field 31 lies outside the
							' original span. For example, with a span of "2401" to "2406" and
							' field 31 in "2408", it is zeroed. A blank field 31 is left alone.
							If Trim(samRecord(31)) <> "" Then
								If modDateYYMM(samRecord(31)) < sAllFirstMonth Then
									samRecord(36) = "0.00"
								ElseIf modDateYYMM(samRecord(31)) > sAccruedThruMonth Then
									samRecord(36) = "0.00"
								End If
							End If
							Dim saPaymentStream As New ArrayList
							Dim smO As String
							Dim smMatDate As String
							smO = "0.00"
							'  Get the Maturity Date
							smMatDate = samRecord(31)
							Dim saCalculationsLines() As String
							saCalculationsLines = Nothing
							Dim sRowKey As String
							Dim dmEA As Decimal
							Dim dmBalance As Decimal
							Dim dmBookValue As Decimal
							Dim dmDiscPrem As Decimal
							' Report 3 works out cash cleared in the span only for records with a
							' non-blank field 56 and a field 57 that is neither blank nor "0". The
							' record is packed first and unpacked at the end of the block, because
							' the helpers change samRecord.
							If imReportNumber = 3 Then
								If samRecord(56) <> "" Then
									Dim sO As String
									sO = samRecord(57)
									If sO <> "" Then
										If sO <> "0" Then
											Dim sSaveRecord As String
											Dim sBeginThruDate As String
											Dim sAccruedMonth As String
											Dim dmDailyAccrualmCashForTheMonth As Decimal
											Try
												sSaveRecord = modPack()
												' Starts one month before the span begin, which is
												' the same prior-month step used for report 12.
												sBeginThruDate = ChangeDateToMDY(modAddTime(modGetDate(smVALREREL72ReportSpanBeginMonth, True), -1, 1))
												pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate(sBeginThruDate)
												bmCalculatingBondInterestAccrual = True
												saPaymentStream = modfunFASBConvertibleBondPaymentStream(False, sBeginThruDate, samRecord(31))
												bmCalculatingBondInterestAccrual = False
												dmDailyAccrualmCashForTheMonth = 0
												sAccruedMonth = smVALREREL72ReportSpanBeginMonth
												' If the last stream row falls in that prior month,
												' its column 10 seeds the running amount. Otherwise
												' the amount starts at 0.
												If saPaymentStream.Count > 0 Then
													Dim saLastLine() As String
													saLastLine = Split(saPaymentStream(saPaymentStream.Count - 1), cmChar)
													If modDateYYMM(saLastLine(0)) = modDateYYMM(sBeginThruDate) Then
														dmDailyAccrualmCashForTheMonth = saLastLine(10)
													End If
												End If
												' Walks month by month from the span begin through
												' the reporting month, inclusive, adding each
												' month's earned-but-not-accrued interest to the
												' running amount. In a month where
												' bmVALREREL72CashPaymentWasMade is set after the
												' helper call, or where field 59 falls, the running
												' amount (this month included) goes into
												' dmTotalCash. The running amount then restarts from
												' dmVALREREL72CashPaymentCarryForward. Example: seed
												' 100, then 50 with no payment gives 150; 50 more in
												' a paid month adds 200 to dmTotalCash.
												Do While modDateYYMM(sAccruedMonth) <= modDateYYMM(smVALREREL72AccrualReportingMonth)
													pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate(sAccruedMonth)
													Dim dmThisMonthAccrual As Double
													dmThisMonthAccrual = modfunVALREREL72GetOneMonthEarnedButNotAccruedInterest(sAccruedMonth)
													Dim bDoClearingAdd As Boolean
													bDoClearingAdd = bmVALREREL72CashPaymentWasMade
													If samRecord(59) <> "" Then
														If modDateYYMM(samRecord(59)) = modDateYYMM(sAccruedMonth) Then
															bDoClearingAdd = True
														End If
													End If
													If bDoClearingAdd = True Then
														dmDailyAccrualmCashForTheMonth += CDec(dmThisMonthAccrual)
														dmTotalCash += dmDailyAccrualmCashForTheMonth
														dmDailyAccrualmCashForTheMonth = dmVALREREL72CashPaymentCarryForward
													Else
														dmDailyAccrualmCashForTheMonth += CDec(dmThisMonthAccrual)
													End If
													sAccruedMonth = ChangeDateToMDY(modAddTime(modGetDate(sAccruedMonth, True), 1, 1))
												Loop
												' Narrows the row scan below to the reporting month
												' alone, then restores the saved record.
												sWorkMonth = sAccrualFromMonth
												modUnpack(sSaveRecord)
											Catch ex As Exception
												ex.ToString()
											End Try
										End If
									End If
								End If
							End If
							If imReportNumber = 6 Then
								'  Display the accruals through prior month of the reporting month only as they can do adjusting entries
								'   for the current month's accrual later.
								Dim sSaveRecord As String
								Dim sBeginThruDate As String
								Dim dmTemp As Double
								sSaveRecord = modPack()
								sBeginThruDate = ChangeDateToMDY(modAddTime(modGetDate(sRecordMonth, True), -1, 1))
								pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate(sBeginThruDate)
								sWorkMonth = modDateYYMM(sBeginThruDate)
								sAccrualFromMonth = sWorkMonth
								bmCalculatingBondInterestAccrual = True
								saPaymentStream = modfunFASBConvertibleBondPaymentStream(False, sBeginThruDate, smMatDate)
								bmCalculatingBondInterestAccrual = False
								Try
									If saPaymentStream.Count > 0 Then
										'  Get the amount for the NEXT CF as of the requested month.
										'  I.e. the amount reported as of the start of the month
										For iIndex = 0 To saPaymentStream.Count - 1
											saCalculationsLines = Split(saPaymentStream(iIndex), cmChar)
											sRowKey = saPaymentStream(iIndex)
											If modDateYYMM(saCalculationsLines(0)) < sWorkMonth Then
											ElseIf modDateYYMM(saCalculationsLines(0)) > sAccrualFromMonth Then
												Exit For
											Else
												samRecord(62) = saCalculationsLines(10)
											End If
										Next
									End If
								Catch
								End Try
								' Field 62 still holds the "0.00" set at the top of the loop when
								' no row matched, so the result is then field 58 alone. For
								' example, "120.50" plus "-20.00" gives "100.50". The sum is read
								' before the record is restored and then written into the restored
								' record.
								dmTemp = samRecord(62) 'Accrued
								dmTemp += samRecord(58) 'DiscPrem
								modUnpack(sSaveRecord)
								samRecord(62) = Format$(dmTemp, "#,##0.00")
								' Puts the window back to the reporting month for the later scan.
								sWorkMonth = modDateYYMM(sRecordMonth)
								sAccrualFromMonth = sWorkMonth
							End If
							If imReportNumber = 9 Then
								'  Display the accruals through prior month of the reporting month only as they can do adjusting entries
								'   for the current month's accrual later.
								sRecordMonth = ChangeDateToMDY(modAddTime(modGetDate(sRecordMonth, True), -1, 1))
								pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate(sRecordMonth)
								sWorkMonth = modDateYYMM(sRecordMonth)
								sAccrualFromMonth = sWorkMonth
							End If

							If imReportNumber = 7 Then
								Try
									' Fields 40, 33 and 34 are copied into fields 1, 29 and 16
									' before a stream call. The same substitution is repeated
									' before the later stream calls.
									samRecord(1) = samRecord(40)
									samRecord(29) = samRecord(33)
									samRecord(16) = samRecord(34)
									Dim bsp As Boolean
									' Take-final-balance is switched off only for this call and
									' then put back.
									bsp = bmBondTakeFinalBalanceIfSold
									bmBondTakeFinalBalanceIfSold = False
									bmCalculatingBondInterestAccrual = True
									saPaymentStream = modfunFASBConvertibleBondPaymentStream(False, sRecordMonth, samRecord(31))
									'  Client wants the final Principal balance shown to be at the last day of the reporting month...
									bmCalculatingBondInterestAccrual = False
									bmBondTakeFinalBalanceIfSold = bsp

									' When the last row is in the reporting month and column 14 is
									' non-blank, the third backslash-separated part of column 14
									' becomes smO. For example, "a\b\1234.5" gives "1,234.50".
									If saPaymentStream.Count > 0 Then
										Dim waItems() As String
										waItems = Split(saPaymentStream(saPaymentStream.Count - 1), cmChar)
										If modDateYYMM(waItems(0)) = modDateYYMM(sRecordMonth) Then
											If Trim(waItems(14)) <> "" Then
												smO = Format$(CDbl(Split(waItems(14), "\")(2)), "#,##0.00")
											End If
										End If
									End If
								Catch ex As Exception
									ex.ToString()
								End Try
								' After smO is taken, report 7 moves the reporting month back one
								' month and narrows the window to it, like report 9.
								saPaymentStream = New ArrayList
								sRecordMonth = ChangeDateToMDY(modAddTime(modGetDate(sRecordMonth, True), -1, 1))
								pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate(sRecordMonth)
								sWorkMonth = modDateYYMM(sRecordMonth)
								sAccrualFromMonth = sWorkMonth
							End If

							' The record is packed before the substitution so that it can be
							' restored after the scan. Fields 1, 29 and 16 are also saved
							' individually for the non-report-4 path.
							smJV = modPack()
							Dim dmCompAccrual As Decimal
							Dim smSamRecordCopy4 As String
							Dim smSamRecordCopy29 As String
							Dim smSamRecordCopy16 As String
							dmCompAccrual = 0
							smSamRecordCopy4 = samRecord(1)
							smSamRecordCopy29 = samRecord(29)
							smSamRecordCopy16 = samRecord(16)
							samRecord(1) = samRecord(40)
							samRecord(29) = samRecord(33)
							samRecord(16) = samRecord(34)
							' Report 4 handles only records with field 59 set. It runs the whole
							' stream with an empty start and puts column 7 of the last row into
							' field 29. This path does not restore fields 1 and 16, leaves
							' bDidINTaccr false and does not extend field 13.
							If imReportNumber = 4 Then
								If samRecord(59) <> "" Then
									saPaymentStream = modfunFASBConvertibleBondPaymentStream(False, "", smMatDate)
									Try
										If saPaymentStream.Count > 0 Then
											saCalculationsLines = Split(saPaymentStream(saPaymentStream.Count - 1), cmChar)
											samRecord(29) = saCalculationsLines(7)
										End If
									Catch ex As Exception
									End Try
								End If
							Else
								' The accrual flag is raised around the call except for the net
								' report. In both cases, the saved fields 1, 29 and 16 are put
								' back before the scan.
								If bInterestAmoNETreport Then
									saPaymentStream = modfunFASBConvertibleBondPaymentStream(False, sRecordMonth, smMatDate)
								Else
									bmCalculatingBondInterestAccrual = True
									saPaymentStream = modfunFASBConvertibleBondPaymentStream(False, sRecordMonth, smMatDate)
									bmCalculatingBondInterestAccrual = False
								End If
								samRecord(1) = smSamRecordCopy4
								samRecord(29) = smSamRecordCopy29
								samRecord(16) = smSamRecordCopy16
								Dim SDtotalPurchased As String
								SDtotalPurchased = "0.00"
								Dim sLastCalcLine10 As String = "0.00"
								Dim sLastCalcLine2 As String = "0.00"
								' Scans rows whose month lies in the window and stops at the first
								' later row. With a window of "2405" to "2405" and rows for 2404,
								' 2405 and 2406, only the 2405 row is used. Report 3 assigns
								' dmTotalCash, report 5 sums column 2, and the others sum column
								' 17. Columns 10, 2 and 18 keep their values from the last row in
								' the window.
								Try
									If saPaymentStream.Count > 0 Then
										'  Get the amount for the NEXT CF as of the requested month.
										'  I.e. the amount reported as of the start of the month
										For iIndex = 0 To saPaymentStream.Count - 1
											saCalculationsLines = Split(saPaymentStream(iIndex), cmChar)
											sRowKey = saPaymentStream(iIndex)
											If modDateYYMM(saCalculationsLines(0)) < sWorkMonth Then
											ElseIf modDateYYMM(saCalculationsLines(0)) > sAccrualFromMonth Then
												Exit For
											Else
												dmEA = saCalculationsLines(2)
												dmBalance = saCalculationsLines(10)
												dmBookValue = saCalculationsLines(17)
												sLastCalcLine10 = saCalculationsLines(10)
												sLastCalcLine2 = saCalculationsLines(2)
												Select Case imReportNumber
													Case 3
														dmCompAccrual = dmTotalCash 'amt to clear balance
													Case 5
														dmCompAccrual += CDec(saCalculationsLines(2))
													Case Else
														dmCompAccrual += CDec(saCalculationsLines(17))
												End Select
												SDtotalPurchased = saCalculationsLines(18)
												If imReportNumber = 7 Then
													If samRecord(59) <> "" Then
														' Substring(3, 2) takes characters four and five of
														' field 59. For example, "05/01/24" gives "01".
														If samRecord(59).Substring(3, 2) = "01" Then
															If modDateYYMM(samRecord(59)) = modDateYYMM(sParAmortizeThruDate) Then
																Try
																	dmDiscPrem = saCalculationsLines(5)
																Catch ex As Exception
																End Try
															End If
														End If
													End If
												End If
											End If
										Next
									End If
								Catch
								End Try
								' Marks records that went through an accrual scan. The filter
								' below uses this mark to exclude later purchases for several
								' report types.
								bDidINTaccr = True
								modUnpack(smJV)
								' Columns 10 and 2 come from the last row in the span, or "0.00"
								' when no row is in the span. Field 13 gains six dot-separated
								' parts: accrual, column 10, sAccrualJVisFor, column 2, smO and
								' total purchased.
								samRecord(13) = samRecord(13) & smdot & Format$(dmCompAccrual, "#,##0.00") & smdot & sLastCalcLine10 & smdot & sAccrualJVisFor & smdot & sLastCalcLine2 & smdot & smO & smdot & SDtotalPurchased
								' Fields 9 and 10 come from parts 1 and 2 of the original field
								' 13, and field 3 is put back from the value saved before the
								' stream calls.
								samRecord(9) = saZZZCodeNamesToUse(1)
								samRecord(10) = saZZZCodeNamesToUse(2)
								samRecord(3) = smZ
							End If
						End If
						samRecord(14) = samRecord(42)
						samRecord(17) = samRecord(29)
						samRecord(12) = samRecord(22)
					Case Else
						samRecord(14) = samRecord(19)
						samRecord(17) = samRecord(27)
						samRecord(12) = ""
				End Select
				If imReportNumber = 12 Then
					'  Account Reconciliation Report
					'   If the record dates are after the end of the report month...
					If modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then
						'   Do not include any records for the report
						bPassedRecord = False
					End If
					' Records whose field 59 month is earlier than the calendar month are left out
					' of the reconciliation.
					If samRecord(59) <> "" Then
						Dim sListToDate As String
						sListToDate = ChangeToMDY(DP1.Value.ToShortDateString)
						If modDateYYMM(samRecord(59)) < modDateYYMM(sListToDate) Then
							bPassedRecord = False
						End If
					End If
					' Field 13 starts as fields 2, 8 and 33 followed by four zero parts. These are
					' replaced only when the prior-month stream returns rows.
					If bPassedRecord Then
						samRecord(13) = samRecord(2) & smdot & samRecord(8) & smdot & samRecord(33) & smdot & _
							"0.00" & smdot & "0.00" & smdot & "0.00" & smdot & "0.00"
						Dim sSaveThisRecord As String
						Dim dmInterestRevenueIncome As Double
						Dim dmInterestRevenuePremDisc As Double
						Dim dmInterestRevenueAccrual As Double
						Dim dmInterestAccrualCost As Double
						Dim alZ As New ArrayList
						Dim saKeepIt() As String
						Dim sPriorPeriodDate As String
						' The reshaped record is saved, and the original record is reloaded for
						' the stream calls. When done, the saved record is restored.
						sSaveThisRecord = modPack()
						modUnpack(almRecords.Item(iRecordNumber))
						samRecord(1) = samRecord(40)
						samRecord(29) = samRecord(33)
						samRecord(16) = samRecord(34)
						sPriorPeriodDate = ChangeDateToMDY(modAddTime(modGetDate(smVALREREL72ReportSpanBeginMonth, True), -1, 1))
						'  Retrieve the row for the prior month
						alZ = modfunFASBConvertibleBondPaymentStream(False, sPriorPeriodDate, samRecord(31))
						' Columns 5, 6 and 7 of the last prior-month row are the opening values.
						' The stream is then rerun through the thru date for the period totals.
						If alZ.Count > 0 Then
							Dim sPriorItem5 As String
							Dim sPriorItem6 As String
							Dim sPriorItem7 As String
							saKeepIt = Split(alZ(alZ.Count - 1), cmChar)
							sPriorItem5 = saKeepIt(5)
							sPriorItem6 = saKeepIt(6)
							sPriorItem7 = saKeepIt(7)
							samRecord(1) = samRecord(40)
							samRecord(29) = samRecord(33)
							samRecord(16) = samRecord(34)
							alZ = modfunFASBConvertibleBondPaymentStream(False, sParAmortizeThruDate, samRecord(31))
							dmInterestRevenueIncome = 0
							dmInterestRevenuePremDisc = 0
							dmInterestRevenueAccrual = 0
							dmInterestAccrualCost = 0
							' The last iSecondPeriodMonths rows are summed, using at least one.
							' With 10 rows and a value of 3, rows 7 to 9 are summed. With 0, only
							' the last row is used. With 12 months and 5 rows, all 5 rows are
							' used.
							Dim iWhich As Integer = iSecondPeriodMonths
							If iWhich = 0 Then
								iWhich = 1
							End If
							Dim iResult As Integer
							iResult = alZ.Count - iWhich
							If iResult < 0 Then
								iResult = 0
							End If
							' Column 2 sums into cost. The third backslash part of column 14 sums
							' into income, and the third and fourteenth parts of column 19 sum
							' into premium or discount and accrual. Each part is used only when
							' the row or part has enough elements.
							For iIndex = iResult To alZ.Count - 1
								saKeepIt = Split(alZ(iIndex), cmChar)
								dmInterestAccrualCost += saKeepIt(2)
								If UBound(saKeepIt) > 13 Then
									Dim smTempArray As String()
									smTempArray = Split(saKeepIt(14), "\")
									Try
										If UBound(smTempArray) > 1 Then
											dmInterestRevenueIncome += smTempArray(2)
										End If
									Catch ex As Exception
									End Try
								End If
								If UBound(saKeepIt) > 18 Then
									Dim smTempArray As String()
									smTempArray = Split(saKeepIt(19), "\")
									Try
										If UBound(smTempArray) > 1 Then
											dmInterestRevenuePremDisc += smTempArray(2)
										End If
										If UBound(smTempArray) > 12 Then
											dmInterestRevenueAccrual += smTempArray(13)
										End If
									Catch ex As Exception
									End Try
								End If
							Next
							modUnpack(sSaveThisRecord)
							' Field 13 becomes seven parts: the three opening values, then income,
							' premium or discount, accrual and cost.
							samRecord(13) = sPriorItem5 & smdot & sPriorItem6 & smdot & sPriorItem7 & smdot & Format$(dmInterestRevenueIncome, "#,##0.00") & smdot & Format$(dmInterestRevenuePremDisc, "#,##0.00") & smdot & Format$(dmInterestRevenueAccrual, "#,##0.00") & smdot & Format$(dmInterestAccrualCost, "#,##0.00")
						Else
							' With no prior-month rows, the record keeps the zero-filled field 13.
							modUnpack(sSaveThisRecord)
						End If
					End If
				End If
				' These moves apply to every record outside a par amortization run.
				samRecord(4) = samRecord(8)
				samRecord(8) = "" 'EARNED BUT NOT ACCRUED INTEREST
				samRecord(11) = samRecord(6)
				samRecord(15) = samRecord(1)
			End If
			' A single-pass loop, so each Exit For below drops the current record without adding
			' it to almT.
			For iImIndex = 1 To 1
				' With RB9 checked, records whose purchase month is after the thru month are
				' dropped.
				If RB9.Checked = True Then
					If modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then
						'   Only provide records where the purchase date is prior to the YYMM of the selected calendar month.
						Exit For
					End If
				End If
				If bDidINTaccr Then
					If modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then
						' Accrual-scanned records purchased after the thru month are dropped only
						' for these report types.
						If bInterestAccrualActualReport Or bInterestAccrualReversal Or bCashDueReport Or bCouponStatusReport Or bOmniProjectionsReport Then
							Exit For
						End If
					End If
				End If
				If bFinalizedReport Then  'Note: bFinalizedReport includes Premium and Discount Report.  Two different reports actually.
					If samRecord(59) = "" Then
						'  Only provide bonds that were finalized during the selected report month.
						Exit For
					End If
				End If
				Dim sCompareDate As String
				' Report 10 drops records with a blank field 64, records whose field 59 year is on
				' or before the calendar year, and records purchased in a later year.
				If imReportNumber = 10 Then
					sCompareDate = ChangeToMDY(DP1.Value.ToShortDateString)
					If Trim(samRecord(64)) = "" Then
						Exit For
					ElseIf Trim(samRecord(59)) <> "" Then
						If modDateYYYY(samRecord(59)) <= modDateYYYY(sCompareDate) Then
							Exit For
						End If
					End If
					If modDateYYYY(samRecord(3)) > modDateYYYY(sCompareDate) Then
						'   If the purchase date is after date date run thru then skip the record
						'                1/6/2019:   This test was not being done so Accruals for bonds purchased after 12/31/2018
						'                           were being shown on this report.
						Exit For
					End If
					' The original record is reloaded and its field 31 is set to the calendar
					' date. It then replaces the view-list entry appended earlier for this record,
					' so the earlier reshaping is discarded and the field moves are repeated
					' below.
					modUnpack(almRecords.Item(iRecordNumber))
					samRecord(31) = sCompareDate
					alVALREREL72ReportViewBondSamRecords(alVALREREL72ReportViewBondSamRecords.Count - 1) = modPack()
					samRecord(1) = samRecord(40)
					samRecord(29) = samRecord(33)
					samRecord(16) = samRecord(34)
					' Take-final-balance is forced on for a single stream call from and to the
					' calendar date, and then put back. Column 7 of the last row is read into
					' sBookValue.
					bSaveTakeFinalBalance = bmBondTakeFinalBalanceIfSold
					bmBondTakeFinalBalanceIfSold = True
					alX = modfunFASBConvertibleBondPaymentStream(False, sCompareDate, sCompareDate)
					bmBondTakeFinalBalanceIfSold = bSaveTakeFinalBalance
					Try
						If alX.Count > 0 Then
							sBookValue = Split(alX(alX.Count - 1), cmChar)(7)
						End If
					Catch ex As Exception
					End Try
					samRecord(14) = samRecord(42)   'Current balance
					samRecord(17) = samRecord(29)   'Pre-Pay discount (or premium)
					samRecord(12) = samRecord(22)
					samRecord(4) = samRecord(8)
					samRecord(8) = "" 'EARNED BUT NOT ACCRUED INTEREST
					samRecord(11) = samRecord(6)
					samRecord(15) = samRecord(1)
				End If

				'   Check if we are doing Accrual or PAR Amortization report
				'-------------------------------------------------------------------------------------------------------
				bINTaccRun = True
				' Omni projections drop records with field 59 set, and report 12 drops records
				' that failed its date checks.
				If bOmniProjectionsReport Then
					If samRecord(59) <> "" Then
						bINTaccRun = False
					End If
				End If
				If bINTaccRun And bPassedRecord Then
					almT.Add(modPack())
				End If
			Next
		Next
		' If the run was not cancelled, almT is optionally cut to new records, and reports 6 to 9
		' are cut to records with a coupon due date.
		qsubPBar(almRecords.Count + 1, 0, " ")
		If bmCancelPBar = False Then
			bmAllowPBarToCancel = True

			If bNewRecordsReport Then
				almT = pfunModReportNewRecordsOnly(almT, sCalcDate)
			End If

			Select Case imReportNumber
				Case 6, 7, 8, 9
					almT = pfunModReportCouponDueDateRequired(almT, sCalcDate, imReportNumber)
			End Select
			' Each report branch below picks its own imRVWidthReportNumber for the view, and it is
			' set back to 1 after the view closes.
			imRVWidthReportNumber = 2
			Try
				bmAllowPBarToCancel = True
				' When no rows are left, a message explains the likely cause for reports 8, 9 and
				' 10. Setting the cancel flag then skips the report view, allocation, journal and
				' posting file.
				If almT.Count = 0 Then
					psubmodLVUpdatePbar(1, "Reading records ...", 1, 10)
					psubmodLVUpdatePbar(3, "", 11, 0)
					Dim smFeedSending As String
					smFeedSending = smFeed
					smFeedSending = smFeedSending & "No records meet the requirements for this report." & smFeed
					Select Case imReportNumber
						Case 8
							smFeedSending = smFeedSending & smFeed & "Typically due to all Begin Dates being later than the selected Calendar month." & smFeed
						Case 9
							smFeedSending = smFeedSending & smFeed & "Typically due to no Coupon Payment Due dates, Maturity Dates or other finalization causes falling within the selected Calendar month." & smFeed
						Case 10
							smFeedSending = smFeedSending & smFeed & "Typically due to no bonds containing a value in spreadsheet column V." & smFeed
					End Select
					smFeedSending = smFeedSending & smFeed
					If qfunTrialDemo() = True Then
						If imReportNumber <> 10 Then
							smFeedSending = smFeedSending & "Tip:  Try setting the Calendar to a different month and running this report again." & smFeed
						End If
					End If
					qsubOK(smFeedSending, "Nothing to report")
					bmCancelPBar = True
				Else


					' For these report types, a par amortization run sorts on columns 3, 9 and 10.
					' Otherwise each set flag below runs its own modReportingSortWork call, so
					' more than one set flag produces more than one sorted report. Only the
					' accrual and reversal reports set bIncludeTheJournal.
					If bInterestAccrualReport Or bParAmortizationReport Or bFinalizedReport Or bOmniProjectionsReport Then
						If bParAmortizationReport Then
							imRVWidthReportNumber = 3
							modReportingSortWork(almT, "3,9,10", "9,10", "USCPARAMORTIZATION", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
						Else

							If bFinalizedReport Then
								bmMoreReportsAreComing = False
								'Finalized Report
								smPopulateExcelWithColorColumnFormats = "A,D,M,M,M,M,M,M,A"
								bIncludeTheJournal = False
								modReportingSortWork(almT, "", "41", "VALREREL72FINALIZEDREPORT", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
								imRVWidthReportNumber = 16
							End If

							If bInterestAmoNETreport Then
								imRVWidthReportNumber = 5
								Dim sSortBy As String
								sSortBy = ""
								Dim sColsToTot As String
								sColsToTot = "41"
								Select Case imReportNumber
									Case 3
										smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,D,D,R,A"
										modReportingSortWork(almT, sSortBy, sColsToTot, "VALREREL72CASHINTERESTAMONET", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
										imRVWidthReportNumber = 17
									Case Else
										smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,D,D,R,A"
										modReportingSortWork(almT, sSortBy, sColsToTot, "VALREREL12INTERESTAMONETcostbasis", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
										imRVWidthReportNumber = 5
								End Select
							Else
								If bCouponStatusReport Then
									bmMoreReportsAreComing = False
									'Coupon Status Report
									smPopulateExcelWithColorColumnFormats = "A,D,M,M,M,M,M,M,D,D,D,A"
									bIncludeTheJournal = False
									modReportingSortWork(almT, "9,10", "9,10", "VALREREL72COUPONSTATUSREPORT", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
									imRVWidthReportNumber = 15
								End If
								If bCashDueReport Then
									bmMoreReportsAreComing = False
									'Cash Due Report
									smPopulateExcelWithColorColumnFormats = "A,D,D,M,M,M,M,M,M,M,D,D,D,D,A"
									bIncludeTheJournal = False
									modReportingSortWork(almT, "9,10", "9,10", "VALREREL72CASHDUEREPORT", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
									imRVWidthReportNumber = 14
								End If
								If bInterestAccrualActualReport Then
									bmMoreReportsAreComing = True
									smPopulateExcelWithColorColumnFormats = "A,D,M,M,M,M,D,D,D,M,M,A"
									modReportingSortWork(almT, "9,10", "9,10", "VALREREL72INTERESTACCRUAL", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
									imRVWidthReportNumber = 12
									bIncludeTheJournal = True
								End If
								If bInterestAccrualReversal Then
									bmMoreReportsAreComing = True
									smPopulateExcelWithColorColumnFormats = "A,D,D,M,M,D,D,D,D,A"
									modReportingSortWork(almT, "9,10", "9,10", "VALREREL72INTERESTACCRUALREVERSAL", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
									bIncludeTheJournal = True
									imRVWidthReportNumber = 13
								End If

								' The prompt repeats until a valid entry or a cancel. The default
								' shown is 12 months. An entry such as "12/6.25" gives a 12-month
								' term with a CPR of 6.25. Terms must be 1 to 120 and CPR 0 to
								' 99.99, and an entry with no "/" resets the CPR to 0.
								If bOmniProjectionsReport Then
									Dim iTerms As Integer
									Dim sErrorMsg As String
									iTerms = 0

									Dim iL As Integer
									sErrorMsg = ""
									iL = 1
									Do While iL = 1
										If sErrorMsg <> "" Then
											qsubSoundError("1")
										End If
										'   If a CPR (Conditional Prepayment Rate) value is desired then.....
										'         Enter a term followed by "/" before the CPR value.    Ex. 12/6.26     'prints the csh flow projections without the CPR adjustment first
										If imVALREREL72OmniProjectionsMonths = 0 Then
											imVALREREL72OmniProjectionsMonths = 12
										End If
										Dim dmWork As Double
										dmWork = dmVALREREL72OmniProjectionsCPR
										Dim sMsgL As String
										sMsgL = smFeed
										sMsgL = sMsgL & "Enter a projection term of 1 to 120 months." & smFeed
										sMsgL = sMsgL & "     The system will calculate a P&I schedule for that period." & smFeed
										sMsgL = sMsgL & smFeed
										sMsgL = sMsgL & "To replace a P&I with a CPR (Conditional Prepayment Rate) value," & smFeed
										sMsgL = sMsgL & "enter the term followed by ""/"" and a CPR:" & smFeed
										sMsgL = sMsgL & "Ex:  12/6.25 means a 12 month term with a monthly 6.25% reduction to Par/Principal." & smFeed
										sMsgL = sMsgL & smFeed
										iTerms = imVALREREL72OmniProjectionsMonths
										Dim sHold As String
										sHold = Format$(imVALREREL72OmniProjectionsMonths, "0")
										If dmWork > 0 Then
											sHold = sHold & "/" & Format$(dmWork, "#,##0.00000")
										End If
										smHelpDescription = sErrorMsg & sMsgL & smFeed & cmChar & "Projection terms of 1 to 120 months" & smdot & sHold
										' The dialog must return OK with a value other than
										' smsquare. Any other result sets the term to 0 and
										' cancels the run.
										If qfunOpenAForm(Me, "GETONEVALUE") And modDialogResult = DialogResult.OK And Not smHelpDescription = smsquare Then
											sErrorMsg = "Invalid entry" & smFeed & smFeed
											Dim sCPR As String
											sCPR = ""
											If InStr(smHelpDescription, "/") > 0 Then
												Dim saT() As String
												saT = Split(smHelpDescription, "/")
												smHelpDescription = Trim(saT(0))
												If UBound(saT) > 0 Then
													sCPR = Trim(saT(1))
												End If
											End If
											Try
												iTerms = CInt(Trim(smHelpDescription))
												If iTerms > 0 And iTerms < 121 Then
													sErrorMsg = ""
												Else
													sErrorMsg = "Invalid term in months" & smFeed & smFeed
												End If
											Catch ex As Exception
												sErrorMsg = "Invalid term in months" & smFeed & smFeed
											End Try
											dmWork = 0
											If sErrorMsg = "" Then
												If sCPR <> "" Then
													Try
														dmWork = CDbl(sCPR)
														If dmWork < 0 Or dmWork > 99.99 Then
															sErrorMsg = "Invalid CPR rate" & smFeed & smFeed
														Else
															dmVALREREL72OmniProjectionsCPR = dmWork
														End If
													Catch ex As Exception
														sErrorMsg = "Invalid CPR rate" & smFeed & smFeed
													End Try
												Else
													dmWork = 0
													dmVALREREL72OmniProjectionsCPR = dmWork
												End If
											End If
										Else
											sErrorMsg = ""
											iTerms = 0
											bmCancelPBar = True
										End If
										If sErrorMsg = "" Then
											iL = 0
											If iTerms > 0 Then
												imVALREREL72OmniProjectionsMonths = iTerms
											End If
											dmVALREREL72OmniProjectionsCPR = dmWork
										End If
									Loop
									smHelpDescription = ""
									' ReDim sizes both graph arrays with upper bound iTerms, so 12
									' months gives 13 slots.
									If iTerms > 0 Then
										bmGraphAccumulateData = True
										imGraphPeriodInMonths = iTerms
										ReDim imGraphMonthlyAmounts(imGraphPeriodInMonths)
										ReDim smGraphRowDescriptions(imGraphPeriodInMonths)
										alVALREREL80InvestorGraph = New ArrayList
										alVALREREL80MerchantRenewalKeys = New ArrayList
										sExtraReportTitle = sExtraReportTitle & " for " & CStr(iTerms) & modfunPlural(iTerms, " month", " months")
										bIncludeDetail = True
										modReportingSortWork(almT, "", "", "USCOMNIBUSCASHFLOW", bIncludeDetail, sCalcDate & smdot & CStr(iTerms), sExtraReportTitle)
										alVALREREL80MerchantRenewalKeys = New ArrayList
										Dim alGraph As ArrayList
										If bmCancelPBar = False Then
											alGraph = New ArrayList
											' The graph file is saved and loaded only for
											' projections longer than one month and outside the
											' web build. Any failure switches graph accumulation
											' off.
											If imGraphPeriodInMonths > 1 Then
												Dim smFileName As String
												Dim iGraphIndex As Integer
												Try
													iGraphIndex = 0
													alGraph.Add(cmChar & "Cash flow projection report")
													For iGraphIndex = 0 To alVALREREL80InvestorGraph.Count - 1
														alGraph.Add(CStr(alVALREREL80InvestorGraph.Item(iGraphIndex)))
													Next

													If bmWeb = False Then
														smFileName = samCompanies(0, 15)
														modDatasubSaveAnyFileNew(smFileName, "Omni Cash Projection Report", alGraph, True)
														moddata.ModForm.qsubSetDataObjectFromAFile(smFileName)
													End If
													alVALREREL80InvestorGraph = New ArrayList
													bmFormReportViewShowOkayToGraphMessage = True
												Catch
													bmGraphAccumulateData = False
													imGraphPeriodInMonths = 0
												End Try
											End If
										End If

									End If

								End If
							End If

						End If

					Else
						' For choices 13 and 44, a title suffix is added. With RB6 checked,
						' outside issue costs, bFASBDiscountIsIncome is also turned off.
						Select Case smUSCchoice
							Case "13", "44"
								If RB6.Checked = True Then
									If bDoingIssueCosts = False Then
										bFASBDiscountIsIncome = False
									End If
								End If
								If bDoingIssueCosts Then
									sExtraReportTitle = sExtraReportTitle & "  Column O, Costs"
								Else
									sExtraReportTitle = sExtraReportTitle & "  Premiums and Discounts"
								End If
						End Select
						If bDoingRowHeaderReport = False Then
							Dim smColsToTot As String
							Dim smSort As String
							smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,D,D,R,R,A"
							smColsToTot = ""
							smSort = ""
							' When the calendar date is the last day of its month, for example 30
							' June, the user is asked to confirm. Any answer but "Y" cancels the
							' run.
							If imReportNumber = 10 Then   'This is the Bond Report of Marketable Securities.
								Dim sAlwaysEndOfAMonth As String
								Dim yDate As Date
								sAlwaysEndOfAMonth = "Y"
								yDate = DP1.Value
								Dim imLastDayOfMonth As Integer
								imLastDayOfMonth = Date.DaysInMonth(yDate.Year, yDate.Month)
								If DP1.Value.Day = imLastDayOfMonth Then
									Dim smMsgx As String
									smMsgx = smFeed
									smMsgx = smMsgx & "Calendar 'dd' day is the last day of the month." & smFeed
									smMsgx = smMsgx & "Premium, discount recognition is ""TO"" the 'dd' day (not including)." & smFeed
									smMsgx = smMsgx & smFeed
									smMsgx = smMsgx & "If you are creating a ""Mark to Market"" report as of End of Month, the calendar date should be set to the 1st of next month so that premium, discount recognition includes the final day of the current month." & smFeed
									smMsgx = smMsgx & smFeed
									smMsgx = smMsgx & "Continue?" & smFeed
									sAlwaysEndOfAMonth = qfunMsgBox(smMsgx, "Date is end of month", "YC", "Y", "")
								End If

								Dim sMarketDate As String
								sMarketDate = ChangeToMDY(DP1.Value.ToShortDateString)

								If sAlwaysEndOfAMonth = "Y" Then
									smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,D,D,R,R,A"
									modReportingSortWork(almT, "66", "66", "VALREREL72MARKETQUOTE", bIncludeDetail, sMarketDate, sExtraReportTitle)
								Else
									bmCancelPBar = True
								End If
								moddata.ModForm.psubProgressBarMessage(False, "")
								modExcelCloseVariables()
							Else
								' The user picks Y, N or C. C cancels. N drops the totals and
								' sort. Y outside the business version totals columns 3, 9 and 10
								' and sorts on 9 and 10.
								If imReportNumber = 12 Then
									smVALREREL72AccrualReportingMonth = sParAmortizeThruDate
									smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,M,M,M,M,M,M,M,M,D,D,R,R,A"
									Dim sColumnsToTotal As String
									Dim sSortBy As String
									Dim strReportFilename As String
									Dim strExplain As String
									Dim strWhich As String
									sColumnsToTotal = "3,9,10,11"
									sSortBy = "9,10,11"
									strReportFilename = "VALREREL72RECONCILIATIONREPORT"
									imRVWidthReportNumber = 18
									sExtraReportTitle = ""
									smReportViewBigTitle = "Reconciliation Report for the selected period"

									strExplain = smFeed
									strExplain = strExplain & "Report Period: " & ListView1.Columns(3).Text & smFeed
									strExplain = strExplain & cmItalic & cmFont08 & "(period can be from any calendar month for 1 to 60 months)" & smFeed
									strExplain = strExplain & smFeed
									strExplain = strExplain & "The Reconciliation Report can be run with or without subtotals" & smFeed
									If bmVALREREL72BusinessVersion Then
										strExplain = strExplain & "by general ledger Balance Sheet accounts." & smFeed
									Else
										strExplain = strExplain & "by column U values." & smFeed
									End If
									strExplain = strExplain & smFeed
									strExplain = strExplain & "Y = Yes, include subtotals" & smFeed
									strExplain = strExplain & "N = No subtotals (listing only with Report Totals)" & smFeed
									strExplain = strExplain & smFeed
									strWhich = qfunMsgBox(strExplain & qfunPadForBiggerMsgBox(400), "Which output format", "YNC", "N", "")
									If strWhich = "C" Then
										bmCancelPBar = True
									Else
										If strWhich = "N" Then
											sColumnsToTotal = ""
											sSortBy = ""
										ElseIf strWhich = "Y" And Not bmVALREREL72BusinessVersion Then
											sColumnsToTotal = "3,9,10"
											sSortBy = "9,10"
										End If

										modReportingSortWork(almT, sColumnsToTotal, sSortBy, strReportFilename, bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
									End If
								Else
									' Only report 2 in the business version carries a journal
									' onward. Outside the business version, the trial balance file
									' is used with columns 9 and 10.
									If imReportNumber = 2 Then
										smColsToTot = "3,9,10,11"
										smSort = "9,10,11"
										If bmVALREREL72BusinessVersion Then
											bIncludeTheJournal = True
											bmMoreReportsAreComing = True
										End If
									Else
										bIncludeTheJournal = False
										bmMoreReportsAreComing = False
									End If

									Dim sWorkFile As String
									sWorkFile = "USCFASBTB"
									If Not bmVALREREL72BusinessVersion Then
										sWorkFile = "VALREREL72TRIALBALANCE"
										smColsToTot = "9,10"
										smSort = "9,10"
									End If
									modReportingSortWork(almT, smColsToTot, smSort, sWorkFile, bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
								End If
							End If
						Else
							' When bmVALREREL53IsActive is off, the sort and totals also include
							' column 41.
							Dim sSortBy As String
							Dim sColsToTotal As String
							sSortBy = ""
							sColsToTotal = "32"
							If Not bmVALREREL53IsActive Then
								sSortBy = "41,32"
								sColsToTotal = "41,32"
							End If
							smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,D,D,R,R,A"
							Dim strWorkFile As String
							strWorkFile = "USCFASBTB"
							If Not bmVALREREL72BusinessVersion Then
								strWorkFile = "VALREREL72TRIALBALANCE"
							End If
							modReportingSortWork(almT, sSortBy, sColsToTotal, strWorkFile, bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
							bIncludeTheJournal = False
						End If
					End If
				End If

			Catch ex As Exception
				' Any exception while building the report is shown as an internal error and
				' cancels the remaining stages.
				Dim sErr As String
				sErr = ex.ToString
				sErr = sErr & smFeed
				qsubInternalError("An error occurred while building the report." & smFeed, sErr)
				bmCancelPBar = True
			End Try
		End If
		' If not cancelled, the report view opens in landscape with the printer flag off, and both
		' settings are put back afterwards.
		almT = New ArrayList
		bmAllowPBarToCancel = False
		If bmCancelPBar = False Then
			Dim bSaveVWrite As Boolean
			Dim bSaveVLandScape As Boolean
			bSaveVWrite = bmReportPrinter
			bSaveVLandScape = bmLandscape
			bmLandscape = True
			bmReportPrinter = False
			bmAllowPBarToCancel = True
			qfunOpenAForm(FPBarForm, "REPORTVIEW")
			imRVWidthReportNumber = 1
			bmReportPrinter = bSaveVWrite
			bmLandscape = bSaveVLandScape
		End If
		smPopulateExcelWithColorColumnFormats = ""
		bmAllowPBarToCancel = False
		modReportingClear()
		' Outside the business version, a journal is never produced.
		If bmVALREREL72BusinessVersion = False Then
			bIncludeTheJournal = False
		End If

		If bIncludeTheJournal = False Then
			'  The 0.00 valued journals in the spreadsheet file and Marketable Securities in the Journal Voucher can muddy the waters
			'   Another report will not include the Marketable Securities but will replace the Trial Balance in the Excel 0.00 valued bonds report.
			bmCancelPBar = True
		End If
		Dim bNewAlJV As Boolean
		If bmCancelPBar = False Then
			' Methods and cost centers are read only when their lists are empty, and imError stops
			' the allocation if either read fails. Three title lines go into salPage before
			' almJVArray is passed through modfunAllocateAllocate.
			If bmAllocate Then
				If almMethods.Count = 0 Then
					modAllocateReadMasterMethods()
				End If
				If imError = 0 AndAlso almCostCenters.Count = 0 Then
					modAllocateReadCostCenters()
				End If
				If imError = 0 Then
					'make sure only allocating once
					bDidAnyAllocationsOccur = False
					smJVLineDebits = ""
					salPage.Add(samCompanies(0, 4))
					salPage.Add("As of: " & CStr(DateTime.Now))
					salPage.Add("In, Out = counters for system purposes only.")
					imTitleLines = 3
					almJVArray = modfunAllocateAllocate(almJVArray, False, True)
					' An allocation view opens only when allocations occurred and MLVColumns has
					' entries.
					If bDidAnyAllocationsOccur Then
						salPage.Add(" ")
						Dim bAllocPrinterHold As Boolean = bmReportPrinter
						bmReportPrinter = False
						salPage.Add(" ")
						If MLVColumns.Count > 0 Then
							imRVWidthReportNumber = 9
							bmAllowPBarToCancel = True
							qfunOpenAForm(FPBarForm, "REPORTVIEW")
							bmAllowPBarToCancel = False
							imRVWidthReportNumber = 1
						End If
						bmReportPrinter = bAllocPrinterHold
						salPage = New ArrayList
					End If
				End If
			End If
		End If
		' imError is cleared before the journal voucher is built. The voucher is shown unless
		' building it set the cancel flag.
		imError = 0
		If bmCancelPBar = False Then
			bNewAlJV = modJVCreateALittleJournalVoucher(sExtraReportTitle)
			If bmCancelPBar = False Then
				bmAllowPBarToCancel = True
				smReportViewBigTitle = "Journal Voucher"
				qfunOpenAForm(Me, "REPORTVIEW")
				smReportViewBigTitle = ""
				imRVWidthReportNumber = 1
			End If
		End If
		' samRecord's layout is reset to the selected choice. A par amortization run also restores
		' amCF(2) and clears its flag.
		modsubUSCsetSamRecord(smUSCchoice)   'reset the samRecord to the selected report
		If bParAmortizationReport Then
			amCF(2) = amCF(1)
			bParAmortizationReport = False
		End If
		' The page and view lists are cleared so that the posting file starts empty.
		salPage = New ArrayList
		alMLVColumnNames = New ArrayList
		MLVColumns = New ArrayList
		MLV = New ArrayList
		MLVText = ""
		smFormReportViewSortStuff = ""
		If bmCancelPBar = False Then
			' The posting lines built from almJVArray are saved to the company's posting file.
			' They are then copied to the clipboard with smFeed removed from each line and shown.
			salPage = modfunJVCreateUploadFile(ModCustomer.smSSJournalCustomUploadCreate, almJVArray)
			If bmCancelPBar = False Then
				If salPage.Count > 0 Then
					modDatasubSaveAnyFile(samCompanies(0, 17), "Posting file", salPage, False)
					Dim salUpload As New ArrayList
					For iRecordNumber = 0 To salPage.Count - 1
						salUpload.Add(CStr(salPage(iRecordNumber)).Replace(smFeed, ""))
					Next
					qsubCopyToClipboard(salUpload, True, samCompanies(0, 17))
					bmAllowPBarToCancel = True
					smReportViewBigTitle = "General Ledger Postings"
					qsubViewClipboard()
					smReportViewBigTitle = ""
				End If
			End If
		End If
		bmAllowPBarToCancel = False
	End Sub
End Class
