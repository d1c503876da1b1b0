' Imports pasted bond records into the list and builds reports and a journal voucher from them.
' psubF6 resets the import state, scans the pasted rows for nonzero issue costs and asks what to
' amortize, then hands psubF6ThreadForBonds to a progress-bar thread that fills the list.
' psubF8ThreadForJV runs psubF8ThreadSub on a thread. That sub reshapes each record into report
' fields, filters and sorts them into a report view, optionally allocates, and then writes the
' journal voucher. psubF9LoadSetupEditPMethods opens a setup dialog while preserving form state.
' These routines coordinate through shared flags such as bmCancelPBar and imError and through the
' samRecord buffer filled by modUnpack and read back by modPack.
Option Strict Off
Option Explicit On
Partial Public Class FormVALREREL13
	Inherits MasterForm

	Friend WithEvents LabelF3 As System.Windows.Forms.Label
	Friend WithEvents LabelF2 As System.Windows.Forms.Label
	Friend WithEvents LabelF8 As System.Windows.Forms.Label

	Private bInterestAmoNETreport As Boolean
	Private bDoingRowHeaderReport As Boolean
	Private bIShowedDemoMessage As Boolean
	Private bIncludeTheJournal As Boolean
	Private bNewRecordsReport As Boolean
	Private bZeroBalanceReport As Boolean
	Private bTakeAllThisMonth As Boolean
	Private bInterestAccrualReport As Boolean
	''' <summary>
	''' Appended as the last dot-separated piece of field 13 on each record in the interest accrual
	''' report.
	''' </summary>
	Private sAccrualJVisFor As String
	''' <summary>
	''' Extended with the premium/discount or cost wording in psubF8ThreadSub, then passed to the
	''' report sort and to the journal voucher.
	''' </summary>
	Private sExtraReportTitle As String
	Private bParAmortizationReport As Boolean
	Private sExcelReportFileName As String
	''' <summary>
	''' Copied into sExcelReportFileName only after an import that leaves menu F2 enabled.
	''' </summary>
	Private sExcelReportFileNameOpened As String
	Private bIncludeDetail As Boolean
	''' <summary>
	''' Starts True, so each psubF6 run also resets the issue-cost choice, the second-period months
	''' and the pass-1 interest list.
	''' </summary>
	Private bTheyPasted As Boolean = True

	''' <summary>
	''' Runs a paste import; the bond worker thread does the actual list filling, and the rest of
	''' this sub sets up the screen before it and reports on the result after it.
	''' </summary>
	Private Sub psubF6()

		' Clears the per-import collections and counters; the worker thread refills them and the
		' maturity note below reads iMatured and iMaturedEarly.
		alIDindex = New ArrayList
		bFirstRowPastedOkay = False
		almRecords = New ArrayList
		sImportHeader = ""
		iMatured = 0
		iMaturedEarly = 0

		If bTheyPasted Then
			bDoingIssueCosts = False
			alReDoArray = New ArrayList
			' bIAmLoaded is False only while the font-size text is reset to 1, and is True again
			' once that is done.
			bIAmLoaded = False
			CBFontSize.Text = "1"
			iSecondPeriodMonths = 0
			alPass1Interest = New ArrayList
			bIAmLoaded = True

		End If

		'valrerel13
		Label1.Visible = False
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		LabelF2.Visible = False
		LabelF8.Visible = False
		LabelF3.Visible = False
		LabelF11.Visible = False
		' Menus F2 and F3 are disabled here, so the mMenuF2.Enabled test after the import is True
		' only if the import turned F2 back on.
		mMenuF2.Enabled = False
		mMenuF3.Enabled = False
		CBFontSize.Visible = False

		RTB2.Text = pfunRTB2Text()
		psubSetLV1ColumnNames()

		LabelMonthsToCalculate.Visible = False

		Dim smMsg As String = ""
		Dim smAns As String = ""
		Dim bWasCancel As Boolean = False

		' The issue-cost scan needs a header row in item 0 with a non-blank field 14, plus at
		' least one data row.
		If pfunPasteData() Then ' "Index", "ID", "Issue", "Maturity", "Name"

			Dim bWasIssueCost As Boolean = False

			bmCancelPBar = False
			If Not bmVALREREL53IsActive Then
				If bTheyPasted Then
					If alPastedArray.Count > 1 Then
						Try
							Dim L0() As String = Split(alPastedArray.Item(0), cmChar, -1, CompareMethod.Text)
							If UBound(L0) > 13 Then
								If Trim(L0(14)) <> "" Then
									Try

										' Data rows are searched for the first nonzero numeric
										' field 14; a blank or non-numeric value is skipped by the
										' inner Catch. Example: rows with "0" and then "125.50"
										' set bWasIssueCost at the second row.
										For L = 1 To alPastedArray.Count - 1
											L0 = Split(alPastedArray.Item(L), cmChar, -1, CompareMethod.Text)
											If UBound(L0) > 13 Then
												If L0(14) <> "" Then
													Try
														If CDbl(L0(14)) <> 0 Then
															bWasIssueCost = True
															Exit For
														End If
													Catch
													End Try
												End If
											End If
										Next

									Catch
										bWasIssueCost = False
										bDoingIssueCosts = False
									End Try

								End If
							End If
						Catch
							bWasIssueCost = False
							bDoingIssueCosts = False
						End Try
					End If
				End If
			End If

			If bWasIssueCost Then
				smMsg = pfunModDocFASBPasteCost()
				' "C" cancels and marks the cancel as the user's own, so no "Operation canceled"
				' notice follows; "N" amortizes issue costs; any other answer amortizes premiums
				' and discounts.
				smAns = qfunMsgBox(smMsg & qfunPadForBiggerMsgBox(300), "Amortize which?", "YNC-P-O", "Y", "")
				Me.Refresh()
				If smAns = "C" Then
					bmCancelPBar = True
					bWasCancel = True
				ElseIf smAns = "N" Then
					bDoingIssueCosts = True
				Else
					bDoingIssueCosts = False
				End If
			End If


			If Not bmCancelPBar Then
				' The thread is created here and passed, with the progress bar, to
				' qsubPBarStartoThread; psubF6ThreadForBonds does the importing.
				oThread = New Threading.Thread(AddressOf psubF6ThreadForBonds)
				qsubPBarStartoThread(Me, "Importing")
			End If
		End If

		ListView1.Refresh()
		Me.Refresh()

		If mMenuF2.Enabled Then
			LabelF8.Visible = True
			LabelF3.Visible = True
			CBFontSize.Visible = True
			LabelF11.Visible = False
			LabelMonthsToCalculate.Visible = True

			' The F11 label appears only when more than one record was loaded and the choice is 13
			' or 40.
			If almRecords.Count > 1 Then

				Select Case smUSCchoice
					Case "13", "40"
						LabelF11.Visible = True
				End Select

			End If

			sExcelReportFileName = sExcelReportFileNameOpened
		End If

		' The Income or Expense choice applies only to premiums and discounts under choice 13
		' without VALREREL53.
		If bDoingIssueCosts Then
			GroupBox2.Visible = False
		Else
			Select Case smUSCchoice
				Case "13"
					If bmVALREREL53IsActive Then
						GroupBox2.Visible = False
					Else
						GroupBox2.Visible = True
					End If
				Case Else
					GroupBox2.Visible = False
			End Select

		End If

		If bmVALREREL53IsActive Then
			LabelF8.Visible = False
			LabelF11.Visible = False
		End If

		' Pasted rows are discarded once imported.
		alPastedArray = New ArrayList

		Try
			' On empty text the start becomes -1 and throws; the empty Catch ignores it, and
			' Finally still gives focus to the list.
			RTB2.SelectionStart = RTB2.TextLength - 1
			RTB2.SelectionLength = 1
			RTB2.ScrollToCaret()
			RTB2.Focus()
			RTB2.SelectionLength = 0
		Catch
		Finally
			ListView1.Focus()
		End Try


		' The flag is cleared here so the next run starts uncanceled; the warning appears only for
		' a progress-bar cancel, not for answering "C" above.
		If bmCancelPBar Then
			bmCancelPBar = False
			If Not bWasCancel Then
				qsubOK("All records may not be accounted for.", "Operation canceled")
			End If
		Else
			If bFirstRowPastedOkay Then
				qsubOK(modfunVALRERELFirstPastedRow, "First row appears to be a record")
			End If

			If Label1.Visible Then
				If bShortFile Then
					' The demo explanation is shown at most once for each form instance.
					If Not bIShowedDemoMessage Then
						smMsg = ("Demo note" & smFeed)
						smMsg = smMsg & ("The system has:" & smFeed)
						smMsg = smMsg & ("     Imported bond records" & smFeed)
						smMsg = smMsg & ("     Calculated an effective interest rate for each bond" & smFeed)
						smMsg = smMsg & ("     Calculated recognition and balances for the selected calendar month" & smFeed)
						smMsg = smMsg & (smFeed)
						smMsg = smMsg & ("You can now" & smFeed)
						smMsg = smMsg & ("Double click a row to view lifetime recognition for a bond." & smFeed)
						smMsg = smMsg & ("Change the calendar date and calculate ""as of"" a different month." & smFeed)
						smMsg = smMsg & ("     Set to the end of your fiscal year for a projection." & smFeed)
						If Not bmVALREREL53IsActive Then
							smMsg = smMsg & ("Click """ & Trim(LabelF8.Text) & """ and generate reports." & smFeed)
							If GroupBox2.Visible Then
								smMsg = smMsg & ("     First verify the correct """ & Trim(GroupBox2.Text) & """ Income or Expense button is selected." & smFeed)
								smMsg = smMsg & ("     (located above the schedule, to the right)" & smFeed)
							End If
						End If
						smMsg = smMsg & ("Set ""Number of months to calculate"" (to the right of the yellow label) to span multiple months (a period)." & smFeed)
						smMsg = smMsg & ("Export screen contents:" & smFeed)
						smMsg = smMsg & ("     Click """ & Trim(LabelF3.Text) & """ and paste the calculated file elsewhere." & smFeed)
						smMsg = smMsg & (smFeed)
						smMsg = smMsg & ("To calculate a quarter or an entire year:" & smFeed)
						smMsg = smMsg & ("     Set calendar date to beginning of the period." & smFeed)
						smMsg = smMsg & ("     Set ""Number of months to calculate"" to 3 or 12." & smFeed)
						smMsg = smMsg & (smFeed)
						smAns = qfunMsgBox(smMsg & qfunPadForBiggerMsgBox(600), "Done with import", "O", "O", "")
						Me.Refresh()
						bIShowedDemoMessage = True
					End If
				End If
			End If


			If Label1.Visible AndAlso (iMatured > 0 Or iMaturedEarly > 0) Then
				smMsg = ("Note:  Based on the selected Calendar Month," & smFeed)
				If iMatured > 0 Then
					smMsg = smMsg & ("     " & iMatured & modfunPlural(iMatured, " record has", " records have") & " reached or exceeded Column D Maturity date." & smFeed)
				End If
				If iMaturedEarly > 0 Then
					smMsg = smMsg & ("     " & iMaturedEarly & modfunPlural(iMaturedEarly, " record has", " records have") & " reached or exceeded Column R Early Maturity date." & smFeed)
					smMsg = smMsg & ("          Full Amortization will be recognized ""as of"" the Early Maturity month." & smFeed)
				End If
				If Not bmVALREREL53IsActive Then
					smMsg = smMsg & ("          Interest accruals will be ""TO"" this date and thereafter cease." & smFeed)
				End If
				smMsg = smMsg & ("          Matured records will not be included in $Weighted rate calculations." & smFeed)
				smMsg = smMsg & ("Records meeting the above condition have been flagged with ""*"" in column " & ListView1.Columns.Item(0).Text & "." & smFeed)
				smMsg = smMsg & (smFeed)

				' For a multi-month period, or when the first calculation date's month is after
				' smDate, only padding is added; otherwise the matured-bond text is appended.
				If iSecondPeriodMonths > 1 Then
					smMsg = smMsg & qfunPadForBiggerMsgBox(200)
				Else
					If modDateYYMM(amCF(1)) > modDateYYMM(smDate) Then
						smMsg = smMsg & (qfunPadForBiggerMsgBox(200))
					Else
						smMsg = smMsg & (pfunModDocFASBBondHasMatured)
					End If
				End If

				qsubOK(smMsg, "Maturity notification")
				Me.Refresh()
			End If
		End If

		' The list takes the keyboard back from the import's notes, so F8 and F3 are heard.
		ListView1.Focus()
		moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
		Me.Cursor = System.Windows.Forms.Cursors.Default

	End Sub

	''' <summary>
	''' Runs on the worker thread; any exception is reported through qsubThreadExError, and imError
	''' is cleared on both the success and failure paths.
	''' </summary>
	Private Sub psubF6ThreadForBonds()
		Try
			qsubPBarBeginoThread(Me)

			imError = 0
			bmCancelPBar = False
			psubFillListViewForBonds()

			qsubPBarEndoThread()
		Catch ex As Exception
			qsubThreadExError(ex.Message, ex.ToString)
		End Try
		imError = 0
	End Sub

	Private Sub psubF6ThreadForLoans()
	End Sub

	''' <summary>
	''' Unlike the bond thread, an exception here also sets bmCancelPBar before the sub returns.
	''' </summary>
	Private Sub psubF8ThreadForJV()
		Try
			qsubPBarBeginoThread(Me)

			imError = 0
			bmCancelPBar = False
			psubF8ThreadSub()

			qsubPBarEndoThread()
		Catch ex As Exception
			qsubThreadExError(ex.Message, ex.ToString)
			imError = 0
			bmCancelPBar = True
			Exit Sub
		End Try
		imError = 0
	End Sub

	''' <summary>
	''' Builds the report rows from almRecords, shows the report view, optionally allocates, and
	''' creates the journal voucher and its posting file. Each step after the loop is skipped once
	''' bmCancelPBar is set.
	''' </summary>
	Private Sub psubF8ThreadSub()

		almJVLineAmounts = New ArrayList
		almJVArray = New ArrayList
		almMethods = New ArrayList
		almCostCenters = New ArrayList

		imError = 0

		salPage = New ArrayList
		bmCancelPBar = False
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		' smAPPU and imMaxFields are switched to "PPQ" and 30 only for psubModCustomerPPQ, then
		' put back.
		Dim smWasAPPU As String = smAPPU
		Dim imWasMaxFields As Integer = imMaxFields
		imMaxFields = 30
		smAPPU = "PPQ"

		psubModCustomerPPQ()
		smAPPU = smWasAPPU ' set back
		imMaxFields = imWasMaxFields ' set back
		modsubInitializeExtraBondFields()

		qsubPBar(-1, almRecords.Count, "Building report records ....")
		Dim L As Integer
		Dim alF6Records As New ArrayList
		' For these two reports the calculation window runs from sWasDate (amCF(2)) to
		' sParAmortizeThruDate (amCF(1)).
		If bParAmortizationReport Or bInterestAccrualReport Then
			amCF(2) = sWasDate
			amCF(1) = sParAmortizeThruDate
		End If

		Dim sTestTo As String = modDateYYMM(sParAmortizeThruDate)
		Dim sTestFrom As String = modDateYYMM(sWasDate)


		For L = 0 To almRecords.Count - 1
			' The progress bar and the cancel flag are checked only every 25 records. With 60
			' records this happens at 25 and 50.
			If (L + 1) Mod 25 = 0 Then
				qsubPBar(L + 1, 0, " ")
				If bmCancelPBar Then Exit For
			End If

			modUnpack(almRecords(L))

			If Not bParAmortizationReport Then
				'reporting first
				Select Case smUSCchoice
					Case "13", "40"
						If bInterestAccrualReport Then
							' Field 13 holds dot-separated days information: piece 0 replaces the
							' issue date unless this is the NET report, and pieces 1 and 2 become
							' the day count and days basis.
							Dim sDaysInfo() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text)
							Dim smWasDate0 As String = samRecord(3)
							Dim smValueFrom As String = amCF(2)
							If bInterestAmoNETreport Then
								smValueFrom = sParAmortizeThruDate
							Else
								smValueFrom = sParAmortizeThruDate
								samRecord(3) = sDaysInfo(0)
							End If

							' The record is packed before the payment stream is built and unpacked
							' afterwards, so it is what the report fields below are copied from.
							Dim sHoldSamRecord As String = modPack()
							Dim imInterest As Decimal = 0
							Dim smRate As String = samRecord(31)
							Dim alAccrualCollection As ArrayList

							' The plain payment stream is used only for a non-NET report whose
							' from and to dates fall in the same month; otherwise the
							' NET-reporting stream is used.
							If bInterestAmoNETreport Then
								alAccrualCollection = modfunFASBBondPaymentStreamForNETreporting(False, smValueFrom, smRate)
							ElseIf modDateYYMM(amCF(1)) = modDateYYMM(amCF(2)) Then
								alAccrualCollection = modfunFASBBondPaymentStream(False, smValueFrom, smRate)
							Else
								alAccrualCollection = modfunFASBBondPaymentStreamForNETreporting(False, smValueFrom, smRate)
							End If
							Dim sParseThis() As String = Nothing
							Try
								If alAccrualCollection.Count > 0 Then
									' Field 2 is summed over stream rows dated from the from month
									' through the to month; the loop stops at the first later row.
									' Rows for Dec, Jan, Feb, Mar, Apr with a Jan–Mar window give
									' Jan+Feb+Mar. Any parse failure keeps the partial sum.
									For ac = 0 To alAccrualCollection.Count - 1
										sParseThis = Split(alAccrualCollection(ac), cmChar, -1, CompareMethod.Text)
										If modDateYYMM(sParseThis(0)) >= sTestFrom Then
											If modDateYYMM(sParseThis(0)) > sTestTo Then Exit For
											imInterest = imInterest + CDec(sParseThis(2))
										End If
									Next
								End If
							Catch
							End Try

							modUnpack(sHoldSamRecord)

							Dim sLastCol10 As String = ""
							' Field 10 comes from the last row parsed, which may be the first row
							' past the window.
							If sParseThis IsNot Nothing AndAlso UBound(sParseThis) >= 10 Then sLastCol10 = sParseThis(10)
							samRecord(13) &= smdot & Format(imInterest, "#,##0.00") & smdot & sLastCol10 & smdot & sAccrualJVisFor
							samRecord(9) = sDaysInfo(1) 'number of days
							samRecord(10) = sDaysInfo(2) 'days basis
							samRecord(3) = smWasDate0
						End If
						'valrerel13
						samRecord(14) = samRecord(2) ' creating type
						samRecord(17) = samRecord(29) 'reporting period
						samRecord(12) = samRecord(22)
					Case Else
						' For choices other than 13 and 40, the creating type and reporting period
						' come from fields 19 and 27, and field 12 is left blank.
						samRecord(14) = samRecord(19)
						samRecord(17) = samRecord(27)
						samRecord(12) = ""
				End Select
				'valrerel
				samRecord(4) = samRecord(8)  'carrying value
				samRecord(8) = "" ' clear here to avoid problems later
				samRecord(11) = samRecord(6) 'original maturity
				samRecord(15) = samRecord(1)

			Else
				' Par amortization rebuilds the record with zeroed amounts, restores the day count
				' and basis from pieces 3 and 4 of field 13, and recalculates it.
				samRecord(6) = "3"
				samRecord(12) = samRecord(22) 'activemat
				samRecord(4) = samRecord(2) ' creating type
				samRecord(17) = samRecord(29) 'reporting period
				samRecord(5) = "0.00"
				samRecord(15) = samRecord(1)
				samRecord(18) = ""
				samRecord(19) = "0.00"
				samRecord(20) = "0"

				samRecord(8) = ""
				Dim asAmort() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text) 'take my days info
				samRecord(9) = asAmort(3)  'put back in 9
				samRecord(10) = asAmort(4)  'put back in 10 to correct amo schedule
				qsubCalcOneRecord(L + 1)

				Try
					' When field 30 ends in "*", the record is recalculated as of amCF(2). Any
					' amCR(3) is moved into amCR(1) and the total, and amCR(1) is zeroed when the
					' field 31 date is before amCF(2), or the field 12 date if field 31 is blank.
					If samRecord(30) <> "" AndAlso samRecord(30).Substring(Len(samRecord(30)) - 1, 1) = "*" Then
						Dim smWasCF1 As String = amCF(1)
						amCF(1) = amCF(2)
						qsubCalcOneRecord(L + 1)
						amCF(1) = smWasCF1
						If amCR(3) > 0 Then
							amCR(1) += amCR(3)
							amCR(2) += amCR(3) ' total
							amCR(3) = 0
							amCR(5) = 0
							amCR(6) = 0
							If samRecord(31) <> "" Then
								If modDateYYMM(samRecord(31)) < modDateYYMM(amCF(2)) Then
									amCR(1) = 0
								End If
							Else
								If modDateYYMM(samRecord(12)) < modDateYYMM(amCF(2)) Then
									amCR(1) = 0

								End If
							End If
						End If
					End If
				Catch
				End Try

				qsubUpdateSamRecord()
			End If

			alF6Records.Add(modPack)
		Next

		qsubPBar(almRecords.Count + 1, 0, " ")

		If Not bmCancelPBar Then
			' Filters run in this order on the packed rows, and each keeps only the rows its
			' report needs.
			If bNewRecordsReport Then alF6Records = pfunModReportNewRecordsOnly(alF6Records, sCalcDate)
			If bZeroBalanceReport Then alF6Records = pfunModReportZeroBalanceRecordsOnly(alF6Records)
			If bTakeAllThisMonth Then alF6Records = pfunModReportTakeAllThisMonth(alF6Records)

			imRVWidthReportNumber = 2

			Try
				' With no rows left, a notice is shown and the cancel flag stops the report view,
				' allocation and journal steps.
				If alF6Records.Count = 0 Then
					psubmodLVUpdatePbar(1, "Reading records ...", 1, 10)
					psubmodLVUpdatePbar(3, "", 11, 0)
					Dim smMsg As String = "No records meet the requirements." & smFeed
					qsubOK(smMsg, "Nothing to report")
					bmCancelPBar = True
				ElseIf bInterestAccrualReport Or bParAmortizationReport Then
					If bParAmortizationReport Then
						' imRVWidthReportNumber tells the report view which layout to use; it is
						' reset to 1 once the view has been opened.
						modReportingSortWork(alF6Records, "3,9,10", "9,10", "USCPARAMORTIZATION", bIncludeDetail, ListView1.Columns.Item(3).Text, sExtraReportTitle)
						imRVWidthReportNumber = 3
					ElseIf bInterestAmoNETreport Then
						imRVWidthReportNumber = 5
						modReportingSortWork(alF6Records, "41,32", "41,32", "VALREREL12INTERESTAMONET", bIncludeDetail, ListView1.Columns.Item(3).Text, sExtraReportTitle)
					Else
						modReportingSortWork(alF6Records, "3,9,10", "9,10", "USCBONDACCRUAL", bIncludeDetail, ListView1.Columns.Item(3).Text, sExtraReportTitle)
						imRVWidthReportNumber = 4
					End If
				Else
					Select Case smUSCchoice
						Case "13"
							' This sub only ever clears bFASBDiscountIsIncome, and only when RB6
							' is checked for premiums and discounts.
							If RB6.Checked And Not bDoingIssueCosts Then
								bFASBDiscountIsIncome = False
							End If

							If bDoingIssueCosts Then
								sExtraReportTitle &= "  Column O, Costs"
							Else
								sExtraReportTitle &= "  Premiums and Discounts"
							End If

					End Select


					If Not bDoingRowHeaderReport Then
						modReportingSortWork(alF6Records, "3,9,10,11", "9,10,11", "USCFASBTB", bIncludeDetail, ListView1.Columns.Item(3).Text, sExtraReportTitle)
					Else
						modReportingSortWork(alF6Records, "32", "32", "USCFASBTB", bIncludeDetail, ListView1.Columns.Item(3).Text, sExtraReportTitle)
						' The row-header report never produces a journal voucher.
						bIncludeTheJournal = False
					End If
				End If
			Catch ex As Exception
				Dim smMsg As String = ex.ToString & smFeed
				qsubOK(smMsg, "Report canceled")
				bmCancelPBar = True
			End Try
		End If

		' open printer
		alF6Records = New ArrayList


		If Not bmCancelPBar Then
			'registry purposes here
			Dim bWasReportPrinter As Boolean = bmReportPrinter
			Dim bWasLandscape As Boolean = bmLandscape
			' Landscape mode and the report printer are overridden only while the report view
			' opens; Finally restores them even if opening fails.
			bmLandscape = True
			bmReportPrinter = False
			Try
				qfunOpenAForm(FPBarForm, "REPORTVIEW")
				imRVWidthReportNumber = 1 ' good here. goes after 1 is open
			Finally
				bmReportPrinter = bWasReportPrinter
				bmLandscape = bWasLandscape
			End Try
		End If

		modReportingClear()
		' Without the journal, the cancel flag stops allocation and voucher creation.
		If Not bIncludeTheJournal Then bmCancelPBar = True

		If Not bmCancelPBar And bmAllocate Then
			' Methods and cost centers are read only when their lists are empty;
			' psubF9LoadSetupEditPMethods empties them so edits are reread. A read error stops the
			' rest of allocation.
			If almMethods.Count = 0 Then modAllocateReadMasterMethods()
			If imError = 0 Then
				If almCostCenters.Count = 0 Then modAllocateReadCostCenters()
			End If

			If imError = 0 Then
				bmDidAnyAllocationsOccur = False
				smJVLineDebits = ""
				' These three title lines match imTitleLines = 3.
				salPage.Add(samCompanies(0, 4))
				salPage.Add("As of: " & Date.Now)
				salPage.Add("In, Out = counters for system purposes only.")
				imTitleLines = 3
				almJVArray = modfunAllocateAllocate(almJVArray, False, True)
				If bmDidAnyAllocationsOccur Then
					salPage.Add(" ")
					Dim bAllocPrinterHold As Boolean = bmReportPrinter
					bmReportPrinter = False
					salPage.Add(" ")
					If MLVColumns.Count > 0 Then
						imRVWidthReportNumber = 9
						qfunOpenAForm(FPBarForm, "REPORTVIEW")
						imRVWidthReportNumber = 1
					End If
					bmReportPrinter = bAllocPrinterHold
					salPage = New ArrayList
				End If
			End If
		End If
		imError = 0


		If Not bmCancelPBar Then
			' Creating the voucher can itself set the cancel flag, so the flag is tested again
			' before the voucher is shown.
			modJVCreateALittleJournalVoucher(sExtraReportTitle)
			If Not bmCancelPBar Then
				qfunOpenAForm(FPBarForm, "REPORTVIEW")
				imRVWidthReportNumber = 1
			End If
		End If
		' The posting file of the journal voucher is saved, then copied to the clipboard.
		If Not bmCancelPBar Then qsubSaveJVPostingFile()

		modsubUSCsetSamRecord(smUSCchoice)

		' Par amortization is a one-shot report: the flag is cleared and amCF(2) is made equal to
		' amCF(1) again.
		If bParAmortizationReport Then
			amCF(2) = amCF(1)
			bParAmortizationReport = False
		End If

		' Shared report buffers are emptied so the next report starts clean.
		salPage = New ArrayList
		alMLVColumnNames = New ArrayList
		MLVColumns = New ArrayList
		MLV = New ArrayList
		MLVText = ""
		smFormReportViewSortStuff = ""

	End Sub

	''' <summary>
	''' Opens the setup dialog modally, but only when label F9 is visible. bmChanged, imCurrent and
	''' imWhat are saved beforehand and restored afterwards. The "T" lock is released in Finally,
	''' and if the lock fails, imError is cleared without opening the dialog.
	''' </summary>
	Private Sub psubF9LoadSetupEditPMethods()
		If LabelF9.Visible Then
			'column O is printable. so this needs to be too.
			Dim bWasChanged As Boolean = bmChanged
			Dim iWasCurrent As Integer = imCurrent
			Dim iWasWhat As Integer = imWhat
			Dim alGraphTempSaver As New ArrayList
			' The graph data is parked while the dialog is open and put back afterwards.
			If alGraph.Count > 0 Then
				alGraphTempSaver.AddRange(alGraph)
				alGraph = New ArrayList
			End If
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			qsubLock("T")
			If imError = 0 Then
				Dim FormReport As System.Windows.Forms.Form = New SetupEditPMethods
				bmWasSetupEditCalledFromFieldsScreen = True
				Try
					FormReport.ShowDialog(Me)
				Catch ex As Exception
					Dim smMsg As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
					Dim smMsg0 As String = "An error occurred trying to open (or while operating within) module: " & FormReport.Name & smFeed
					qsubInternalError(smMsg0, smMsg)
				Finally
					FormReport.Dispose()
					Try
						qsubUnLock("T")
					Catch
					End Try
				End Try
			Else
				imError = 0
			End If
			bmWasSetupEditCalledFromFieldsScreen = False
			Me.Refresh()
			' Cleared so the next allocation rereads the methods and cost centers that may have
			' been edited.
			almMethods = New ArrayList
			almCostCenters = New ArrayList

			If alGraphTempSaver.Count > 0 Then
				alGraph = New ArrayList
				alGraph.AddRange(alGraphTempSaver)
			Else
				alGraph = New ArrayList
			End If
			bmChanged = bWasChanged
			imCurrent = iWasCurrent
			imWhat = iWasWhat
			imRVWidthReportNumber = 1
			' Only ListView1 has its font sizes reapplied after the dialog closes.
			alModColorChangeFontsForTheseForms = New ArrayList
			alModColorChangeFontsForTheseForms.Add(ListView1)
			psubModColorSetFontSizes()

			alGraph = New ArrayList
			Me.Cursor = System.Windows.Forms.Cursors.Default

			qsubMoveCursor(alMoveCursorArray) 'same routine, now for this form.
		End If
	End Sub

End Class
