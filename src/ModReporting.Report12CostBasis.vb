Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Math

Partial Module ModReporting
	Private salWorkRecords As ArrayList
	Private iSubTotal As Integer
	Private svariable1 As String
	Private iSubTotalRunningCount As Integer
	Private sDetail1 As String
	Private iSubs() As Integer
	Private sTotalBreak() As String
	Private sReportTitleLine As String
	Private sReportTitleLine2 As String


#Region "VALREREL1, VALREREL2, VALREREL12, Interest.  Amort, Cost Basis"
	' I expect to see 4 types of subtotals: ID, PriceType, Maturity Year, Bucket
	Private Sub psubVALREREL12INTERESTAMONETcostbasis(ByVal isection As Integer)
		'====================================================================================================
		Dim ielementcounter As Integer = 0
		Dim sDetailLineLeft40 As String = ""
		Dim bVisibleDetailLines As Boolean = True
		Dim bDetailLineBuild As Boolean = False
		' A detail line shows the count unless it is replaced by the tag below.
		Dim sDetailLineLeft41 As String = ("ST count " & VB.Format(iaIDCount(isection), "#,##0"))
		Dim sDetailLineCol1 As String = ""
		Dim sDetailLineCol2 As String = ""
		Dim sDetailLineCol3 As String = ""
		Dim sDetailLineCol8 As String = ""
		Select Case isection
			Case 1 ' Report Title
				svariable1 = ""
				' Rows are indexed by section, with row 3 for the current detail and rows 4 to 10
				' for subtotals and the grand total. Column 9 holds the gain or loss on sale.
				daTotals = New Decimal(10, 9) {}
				alMLVColumnNames = New ArrayList
				MLVColumns = New ArrayList
				MLV = New ArrayList
				MLVText = modfunUSCname(smUSCchoice) & smFeed

				Dim sTitleColumns As String = "Columns: " & sReportTitleLine & " Earned Interest during the period.    " _
				 & sReportTitleLine & " Recognition of Premium/Discount.      NET= Interest-Premium or Interest+Discount."
				MLVText = MLVText & sTitleColumns & smFeed

				MLVText = MLVText & smFeed
				Dim sTitleMaturity As String = "For records with ""*"", Maturity date column is earliest of Maturity, Sale/EarlyRedemption, Call Date or Paid off date."
				MLVText = MLVText & sTitleMaturity & smFeed

				MLVText = MLVText & "Calculated as of " & sReportTitleLine & smFeed
				salPage = New ArrayList
				salPage.Add(cmLineOne)
				salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
				salPage.Add(sTitleMaturity)
				imTitleLines = 5
				' imTitleLines must grow by one for each optional title line added to salPage.
				If sReportTitleLine2 <> "" Then
					MLVText = MLVText & sReportTitleLine2 & smFeed
					salPage.Add(sReportTitleLine2)
					imTitleLines = imTitleLines + 1
				End If
				salPage.Add(sTitleColumns)
				imTitleLines = imTitleLines + 1

				salPage.Add("<Underline>")
				ReDim RF(10)
				ReDim RD(10)
				RF(0) = "L16" 'C1 prints at left 16
				RD(0) = "ID   For: " & sReportTitleLine
				RF(1) = "R14" 'C2 prints each column right 14
				RD(1) = "Interest"
				RF(2) = "R14" 'C3 prints right 14
				RD(2) = "PD Recognition"
				RF(3) = "R13" 'C4 prints right 13
				RD(3) = "NET:I-P,I+D"
				RF(4) = "R13" 'C5 prints right 13
				RD(4) = "Par"
				RF(5) = "R15" 'C6 prints each column right 15
				RD(5) = "Cost Basis"
				If bmVALREREL72BusinessVersion Then RD(5) = "Book Value"
				RF(6) = "R15" 'C7  prints right 15
				RD(6) = "Par-CostBasis"
				If bmVALREREL72BusinessVersion Then RD(6) = "Par-BookValue"
				RF(7) = "R09" 'C8 prints each column right 9
				RD(7) = "Begin"
				RF(8) = "R09"
				RD(8) = "Mature"
				RF(9) = "R09"
				RD(9) = "Rate"
				RF(10) = "R02" 'C11 prints right 2
				RD(10) = "PD"

				salPage.Add(modfunListViewJoin("C"))
				' If there are no columns, the index is -1 and the error is ignored, so the header
				' keeps its short labels.
				Try
					Dim ilast As Integer = MLVColumns.Count - 1
					Dim slast As String = CStr(MLVColumns.Item(ilast))
					slast = slast.Replace("PD Recognition", "-Premium, +Discount Recognition") _
					 .Replace("Interest", "Earned Interest") _
					 .Replace("NET:I-P,I+D", "NET= I-Prem or I+Disc")
					MLVColumns.Item(ilast) = slast
				Catch : End Try

			Case 3 ' Detail
				Dim saParsed() As String = Split(samRecord(13), smDot, -1, CompareMethod.Text)
				sDetail1 = saParsed(7) ' G '= Type
				daTotals(3, 1) = CDec(saParsed(5)) ' F 'Earned interest day
				daTotals(3, 2) = CDec(samRecord(24)) ' X 'Amortization for day
				daTotals(3, 3) = CDec(saParsed(5)) ' Net interest
				Select Case UCase(samRecord(11)) ' K "P or D"
					Case "D"
						daTotals(3, 3) = CDec(saParsed(5)) + CDec(samRecord(24)) ' F + X Net interest
					Case "P"
						' For a premium the amortization is kept negative, so the Recognition
						' column shows it as a reduction. Example: interest 100 and amortization
						' 20 give -20 and NET 80 for P, or 20 and NET 120 for D.
						daTotals(3, 2) *= -1
						daTotals(3, 3) = CDec(saParsed(5)) - CDec(samRecord(24)) ' F - X Net interest
				End Select
				daTotals(3, 4) = CDec(samRecord(42)) ' AP ' Principal recieved
				daTotals(3, 5) = CDec(samRecord(29)) ' AC Par
				' The difference is forced to zero when column 4 is zero.
				If daTotals(3, 4) <> 0 Then
					daTotals(3, 6) = daTotals(3, 4) - daTotals(3, 5) ' AC Cost Basis
				Else
					daTotals(3, 6) = 0
				End If
				' Calculate MATURITY DATE 
				Dim sMatDate As String = samRecord(12) 'Maturity Date
				' An early redemption date replaces the maturity date even when it is later.
				If samRecord(31) <> "" Then sMatDate = samRecord(31) ' early redemption date
				Try
					' A paid-off date replaces the maturity only when it is earlier. If a date
					' cannot be read, the date chosen so far is kept.
					If samRecord(43) <> "" AndAlso modDateYYYY(samRecord(43)) < modDateYYYY(sMatDate) Then
						sMatDate = samRecord(43) ' Paid Off Date
					End If
				Catch : End Try
				Try
					daTotals(3, 9) = CDec(samRecord(36)) ' AJ Interest Accrual for reversal on sale net
					If daTotals(3, 9) <> 0 Then ' there is a Gain-Loss on Sale, set an annotation
						If CDbl(samRecord(46)) = 0 Then
							' The annotation stays set until a sale row prints it and clears it.
							svariable1 = "(from spreadshet column M, Gain/-Loss on sale = " & samRecord(36) & ")"
						Else
							If bmBondTakeFinalBalanceIfSold Then
								svariable1 = "(from spreadshet column O, Sale Proceeds of " & samRecord(46) & " minus Cost Basis of " & samRecord(29) & ")"
							Else
								svariable1 = "(from spreadshet column O, Sale Proceeds of " & samRecord(46) & " minus Par)"
							End If
						End If
					End If
				Catch : End Try
				If samRecord(30) <> "" Then ' bond is not sold, not called, not maturity today 
					' Tags ending in "*" are left out of the weighted average. The outer check
					' guarantees a non-empty tag, so Substring has a last character to read.
					If samRecord(30).Substring(Len(samRecord(30)) - 1, 1) <> "*" Then
						Try 'avg cost
							daTotals(3, 7) = daTotals(3, 4) * CDec(samRecord(15)) ' AA Total of Bal * MB
							daTotals(3, 8) += daTotals(3, 4) 'AP Total Bal 
						Catch : End Try
					End If
				End If
				' Row 3 must be fully filled before this call.
				psubaddtotals()
				If bmReportDetail = False Then
					bVisibleDetailLines = False
				Else
					sDetailLineLeft41 = samRecord(30) ' Tag
					If smUSCchoice = "44" AndAlso bmVALREREL53IsActive AndAlso samRecord(59) <> "" Then
						sDetailLineLeft41 = sDetailLineLeft41 & " " & samRecord(60) & " " & ShowAnyDate(samRecord(59))
					End If
					sDetailLineCol1 = ShowAnyDate(samRecord(3)) ' B Date
					sDetailLineCol2 = ShowAnyDate(sMatDate) ' L maturity date
					sDetailLineCol3 = samRecord(15) ' p MB beginning market value
					sDetailLineCol8 = samRecord(11) ' K Tage strategy
				End If

			Case 4, 5 ' ID/PriceType

				If iSubs(iSubTotal) > 0 Then ' This Break Type is requested

					bDetailLineBuild = True
					iSubTotalRunningCount = iSubTotalRunningCount + 1

					sDetailLineLeft40 = Trim(sTotalBreak(iSubTotal))
					If UCase(sDetailLineLeft40) = ("<BLANK VALUE>") Then
						sDetailLineLeft40 = ""
						' A blank subtotal that covers every work record is hidden, and the
						' running count is reset.
						If iaIDCount(isection) = salWorkRecords.Count Then
							'=== Lazy coding in order to bypass the blank line between Grand Total line and report.
							' There can be but one set of records being read from fileshare.
							bVisibleDetailLines = False
							iSubTotalRunningCount = 0
						End If
					End If
					sDetailLineLeft41 = ("ST" & iSubTotalRunningCount) & " Count=" & VB.Format(iaIDCount(isection), "#,##0")
					' Only break types 9 and 10 produce journal entries.
					If iSubs(iSubTotal) = 9 Or iSubs(iSubTotal) = 10 Then ' Create JV/LE for Interest Accrual & Interest adjustment 

						' Added 11/22/2006 to create Journal entries in TI
						Dim sTransToCode As String = ""
						Dim sAcct As String = ""
						sTransToCode = "I"
						Dim sRefDesc As String = "Interest Accrual"
						' Section 4 posts to the credit accrual account and every other section
						' posts to the debit one.
						If isection = 4 Then ' 4/18/07 added because when interest was positive, it was not finding any 4 amounts and was always reporting 5
							sAcct = "AccrualCredit"
							sRefDesc = sRefDesc & " Credit"
						Else
							sAcct = "AccrualDebit"
							sRefDesc = sRefDesc & " Debit"
						End If
						Dim dAmount As Decimal = 0
						' Type "1" posts amortization and type "2" posts interest income. Any
						' other type, or a zero amount, makes no entry.
						If sDetail1 = "1" Then dAmount = daTotals(isection, 2) ' Amortization
						If sDetail1 = "2" Then dAmount = daTotals(isection, 3) ' Interest Income
						If dAmount <> 0 Then
							psubMakeJV(isection, sTransToCode, sDetailLineLeft40, sRefDesc, dAmount, iSubTotalRunningCount)
						End If
						sAcct = sAcct & ": " & sDetailLineLeft40 ' Local LE account
					End If
				Else
					bVisibleDetailLines = False
				End If
			Case 6 ' P or D adjustment

				If iSubs(iSubTotal) > 0 Then

					sDetailLineLeft41 = "Total count=" & VB.Format(iaIDCount(isection), "#,##0")
					bDetailLineBuild = True
					If iSubs(iSubTotal) = 11 Then
						Select Case UCase(sDetail1)
							Case "D"
								sDetailLineLeft40 = "Discounts"
							Case "P"
								sDetailLineLeft40 = "Premiums"
							Case "N"
								sDetailLineLeft40 = "Neither"
							Case Else
								sDetailLineLeft40 = Trim(sTotalBreak(iSubTotal))
						End Select
					Else
						sDetailLineLeft40 = Trim(sTotalBreak(iSubTotal))
					End If
				Else
					bVisibleDetailLines = False
				End If
			Case 7, 8, 9 ' Strategy, Bucket, Maturity Year
				' Unlike sections 4 and 5, the running count increases here even when this break
				' is not requested.
				iSubTotalRunningCount = iSubTotalRunningCount + 1
				sDetailLineLeft41 = ("ST" & iSubTotalRunningCount) & " Count=" & VB.Format(iaIDCount(isection), "#,##0")
				If iSubs(iSubTotal) > 0 Then ' This Break Type is requested
					sDetailLineLeft40 = Trim(sTotalBreak(iSubTotal))
				Else
					bVisibleDetailLines = False
				End If
			Case 10
				sDetailLineLeft41 = ("Report Totals  Count:" & VB.Format(iaIDCount(isection), "#,##0"))

		End Select
		'==========

		If isection > 2 Then
			If isection > 3 Then ' weighted average cost needs special calculation

				Try
					' Either zero total prints 0.00000 instead of dividing.
					If daTotals(isection, 7) = 0 Or daTotals(isection, 8) = 0 Then
						sDetailLineCol3 = "0.00000"
					Else
						' Weighted beginning value is the balance-weighted mean. Example: 1000 at
						' 98 and 3000 at 102 give (98000 + 306000) / 4000 = 101.00000.
						sDetailLineCol3 = VB.Format(daTotals(isection, 7) / daTotals(isection, 8), "#0.00000")
					End If
					sDetailLineCol2 = "$Weighted:"
				Catch
					sDetailLineCol3 = ""
				End Try
			End If
			' Set the detail lines
			RD(0) = sDetailLineLeft41
			RD(1) = VB.Format(daTotals(isection, 1), "#,##0.00")
			RD(2) = VB.Format(daTotals(isection, 2), "#,##0.00")
			RD(3) = VB.Format(daTotals(isection, 3), "#,##0.00")
			RD(4) = VB.Format(daTotals(isection, 4), "#,##0.00")
			RD(5) = VB.Format(daTotals(isection, 5), "#,##0.00")
			RD(6) = VB.Format(daTotals(isection, 6), "#,##0.00")
			RD(7) = sDetailLineCol1
			RD(8) = sDetailLineCol2
			RD(9) = sDetailLineCol3
			RD(10) = sDetailLineCol8

			' The grand total is hidden when exactly one subtotal was printed.
			If bVisibleDetailLines AndAlso Not (isection = 10 And iSubTotalRunningCount = 1) Then

				Dim iSaleLine As Integer = 0

				salPage.Add(ModListView.modfunListViewJoin("Y"))
				' The ID goes on a line by itself, then the full row follows with a blank ID.
				' RD(0) is restored afterwards so the sale row and later code still see the tag.
				If isection = 3 Then
					' this causes an extra copy of the ID row when we are going to have a sale row
					salPage.Item(salPage.Count - 1) = (RD(0)) ' replace the row with the first one in the list instead of the 1st RD value
					Dim sSavedId As String = RD(0)
					RD(0) = "" ' this line would change the id value, so make it a blank space for the extra copy.
					salPage.Add(ModListView.modfunListViewJoinSalPageOnly(0, UBound(RD)))
					RD(0) = sSavedId
				End If

				If daTotals(isection, 9) <> 0 Then
					If isection > 3 And isection < 9 Then
						' Add the ID and Strategy name to the salPage list
						' We only need to do it for the strategy 
						psubAddColorOneRow(isection)
						iSaleLine += 1

					End If
					If isection = 10 Then
						psubAddColorOneRow(5)
					End If
					RD(0) = "     Sale with new NET " & svariable1
					RD(1) = VB.Format(daTotals(isection, 9), "#,##0.00")
					RD(2) = ""
					' The sale NET adds the gain or loss to the period NET. Example: NET 80 with a
					' gain of 15 prints 95.
					RD(3) = VB.Format(daTotals(isection, 3) + daTotals(isection, 9), "#,##0.00")
					RD(4) = ""
					RD(5) = ""
					RD(6) = ""
					RD(7) = ""
					RD(8) = ""
					RD(9) = ""
					RD(10) = ""
					salPage.Add(ModListView.modfunListViewJoin("Y"))
					If isection = 3 Then salPage.Add(RD(0))
					svariable1 = ""
				End If
				' The row is cleared so the subtotal label rows that follow carry no amounts.
				If isection > 3 Then
					For ielementcounter = 0 To UBound(RD)
						RD(ielementcounter) = ""
					Next
					If isection > 3 And isection < 9 Then
						' Add the ID and Strategy name to the salPage list
						' We only need to do it for the strategy 
						psubAddColorOneRow(isection)
						iSaleLine += 1

						RD(0) = sDetailLineLeft40
						ModListView.modfunListViewJoin("Y")

						psubAddColorOneRow(isection)
						iSaleLine += 1

						salPage.Add(RD(0))
						RD(0) = " "

						salPage = moddata.moddatasubInsertBox(salPage, iSaleLine, 0)

					End If
					If isection = 10 Then
						' Add the Report Grand total line for the Report Totals line
						isection = 5 : psubAddColorOneRow(isection)
						isection = 10 : RD(1) = sReportTitleLine & " Interest"
						RD(2) = sReportTitleLine & " Recognition"
						RD(3) = "NET= Interest -Premium or +Discount"
						RD(4) = "" : RD(5) = ""
						ModListView.modfunListViewJoin("Y")
						salPage.Add(" ")
					End If
					If bDetailLineBuild = True Then

						ModListView.modfunListViewJoin("Y")
						salPage.Add(" ")
					End If
				End If
			End If

			' The closing note on how sale amounts are derived appears only at report end, and
			' only if some sale was totalled.
			If isection = 10 And daTotals(isection, 9) <> 0 Then ' only if a sale was present in this bucket
				For ielementcounter = 0 To UBound(RD)
					RD(ielementcounter) = ""
				Next
				If smUSCchoice = "44" AndAlso bmVALREREL53IsActive Then
					For ielementcounter = 0 To 1
						Select Case ielementcounter
							Case 0
								RD(0) = "Sale with new NET = any Gain or -Loss based on either spreadsheet column M, Gain on Sale value, or"
							Case 1
								RD(0) = "      spreadsheet column O, Sale Proceeds minus Cost Basis/Book Value"
								If bmVALREREL72BusinessVersion Then RD(0) = "      spreadsheet column O, Sale Proceeds minus Book Value"
						End Select

						salPage.Add(ModListView.modfunListViewJoin("Y"))
						salPage.Item(salPage.Count - 1) = (RD(0)) ' replace the row with the first one in the list instead of the 1st RD value
						MLVText = MLVText & RD(0) & smFeed
					Next
				End If
			End If
		End If

	End Sub
#End Region


End Module
