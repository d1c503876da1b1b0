' Fills the results list view from pasted text rows and prepares the data that later steps read.
' Each row is checked by pfunIsSamRecordOkayForPPQ, which leaves its fields in samRecord. Accepted
' rows go to alReDoArray (raw text) and almRecords (packed record), and are shown as detail,
' blank, error or subtotal marker (SC, SD, ST, GT) rows. Running totals in v2 and d1/d2 feed the
' subtotal rows and the journal entries in alKeepJV1/alkeepJV2. A later pass over almRecords turns
' GL debit and credit indexes into account text, builds the alGraph lines and rewrites the journal
' GL numbers. sCalcDate and amCF(1..2) are restored at the end to the sCalcDate value on entry.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Diagnostics
Imports System.Drawing.Printing
Imports RENLAVO.ModListView
Partial Public Class FormVALREREL61
	Inherits MasterForm
	
	Private Sub psubFillListViewForPPQ()
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		' Set back to True below whenever a SKIP, ST or GT row is shown.
		bBlankRowsWerePasted = False
		
		' Local flag, set by any ERROR row or by reaching the demo limit; it controls the closing
		' "Error(s)" row and the "note above error(s)" text.
		Dim bAmImportErrorCountExceeded As Boolean = False
		
		Dim i As Integer = 0
		Dim ist As Integer = 0
		
		' sCodeColumnNames is used from index 1 to 4, with index 0 unused; MyCode1..MyCode4 are
		' defaults that header cells may replace.
		ReDim sCodeColumnNames(4)
		For i = 1 To 4
			sCodeColumnNames(i) = "MyCode" & CStr(i)
		Next i
		
		' This BeginUpdate is paired with the EndUpdate at the end of the method; the progress bar
		' is sized to the pasted row count.
		ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)
		qsubPBar(-1, alPastedArray.Count, "Calculating " & alPastedArray.Count & " rows ....")
		
		almJVLineAmounts = New ArrayList
		almJVArray = New ArrayList
		almMethods = New ArrayList
		almCostCenters = New ArrayList
		
		Dim d1 As Double = 0
		Dim d2 As Double = 0
		Dim dNetBook As Double = 0
		
		alKeepJV1 = New ArrayList
		alkeepJV2 = New ArrayList
		
		Dim sKeep As String = ""
		sRTB2 = ""
		
		Dim o As ListViewItem
		' Totals grid: the first index is a bucket (0 = SC, 1 = SD, 2 = ST, 3 = GT); the second is
		' 0 count, 1 field 4, 2 field 24, 3 field 25, 4 field 26, 5 field 5.
		Dim v2(3, 7) As Double 'totals
		
		'Set Cellheadder
		Dim keeparray As New ArrayList
		sCellTitle = "Pasted rows"
		irecordscount = 0
		iAmImportErrorCount = 0
		' Keeps the entry value of sCalcDate so that the second-pass date shift made below can be
		' undone at the end.
		Dim s As String = sCalcDate
		Dim i1 As Integer
		Dim i3 As Integer
		
		
		Dim j As Integer
		
		
		If alPastedArray.Count > 0 Then
			
			'Get Calcdate
			sCalcDate = ChangeToMDY(Me.DP1.Value.ToShortDateString)
			
			'This is for cust gens
			sWasDate = sCalcDate
			s = sCalcDate
			
			Me.ListView1.Columns.Item(4).Text = modfunGetAlphaMonthTickYear(sCalcDate)
			
			If bThisIsSecondPass = False Then
				alPass1Interest = New ArrayList
			Else
				' Replaces the day with 15 by keeping the first three characters and everything
				' from index 5 on, e.g. "06/30/2024" becomes "06/15/2024", then offsets it by
				' iSecondPeriodMonths - 1 through modAddTime.
				Dim dDate As Date = modAddTime(modGetDate(sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5), True), iSecondPeriodMonths - 1, 1)
				sCalcDate = ChangeDateToMDY(dDate)
				amCF(1) = sCalcDate
				amCF(2) = sCalcDate
				
				Dim scol As String = modfunGetAlphaMonthTickYear(sCalcDate)
				scol = scol & "(" & iSecondPeriodMonths & "Months)"
				' The "(N Months)" suffix is shown in the heading only when the second period is
				' longer than one month.
				If iSecondPeriodMonths > 1 Then
					Me.ListView1.Columns.Item(4).Text = scol
				End If
			End If
			
			sRTB2 = "Rows pasted count: " & alPastedArray.Count & smFeed
			
			' i1 is added to each row index to give the row number passed to the validator; a
			' non-numeric TboxCopyRow falls back to 1.
			Try
				i1 = CInt(Me.TboxCopyRow.Text)
			Catch 
				i1 = 1
			End Try
			i3 = 0
			
			' With "1" and more than one row, row 0 is treated as headings: i3 = 1 makes the main
			' loop start at row 1. Row 0 still goes into alReDoArray, and on the first pass "0.00"
			' goes into alPass1Interest, so both lists stay index-aligned for the lookup at
			' alReDoArray.Count - 1.
			If Trim(Me.TboxCopyRow.Text) = "1" Then
				If alPastedArray.Count > 1 Then
					i3 = 1 'i3 is one if copied first row is column headings
					i1 = 1
					'21809 disallows the row 0 to be skipped,
					'but conditions need to be placed for row 0 for documentaion & column headers
					'and, alReArray consistency.
					alReDoArray.Add(alPastedArray.Item(0))
					If bThisIsSecondPass = False Then
						alPass1Interest.Add("0.00")
					End If
					' If row 0 validates as a real record (neither ERROR nor SKIP),
					' bFirstRowPastedOkay is set and the header parsing below is skipped.
					If pfunIsSamRecordOkayForPPQ(0, CType(alPastedArray.Item(0), String)) Then
						Select Case UCase(samRecord(1))
							Case "ERROR", "SKIP"
							Case Else
								bFirstRowPastedOkay = True
						End Select
					End If
				End If
				' Splits row 0 on cmChar: cell 0 becomes the title, and cells 1 to 3 rename list
				' columns 1 to 3 together with their saFName/saShortFName slots. Empty or missing
				' cells keep the defaults, and any exception leaves the remaining names as they
				' were.
				If Not bFirstRowPastedOkay Then
					Try
						Dim aa() As String = Split(CStr(alPastedArray.Item(0)), cmChar, -1, CompareMethod.Text)
						If Not aa(0) = "" Then
							sCellTitle = "Header: " & Trim(aa(0))
						End If
						saFName(9) = "GL Debit"
						saFName(10) = "GL Credit"
						saFName(26) = "BookValue"
						saShortFName(26) = saFName(26)
						saFName(5) = "Salvage"
						saShortFName(5) = "Salvage"
						saFName(24) = Me.ListView1.Columns.Item(4).Text
						saShortFName(24) = saFName(24)
						saFType(24) = "M"
						Dim sSpecial As String = "Begin Date"
						If UBound(aa) > 0 Then
							If Not aa(1) = "" Then
								sSpecial = aa(1)
							End If
						End If
						Me.ListView1.Columns.Item(1).Text = sSpecial
						saFName(3) = sSpecial
						saShortFName(3) = sSpecial
						saFType(3) = "D"
						sSpecial = "Amount"
						If UBound(aa) > 1 Then
							If Not aa(2) = "" Then
								sSpecial = aa(2)
							End If
						End If
						Me.ListView1.Columns.Item(2).Text = sSpecial
						saFName(4) = sSpecial
						saShortFName(4) = sSpecial
						saFType(4) = "M"
						sSpecial = "Term"
						' With choice "16", the third column names a date (field 12, default
						' "CalcTO") instead of the term (field 7).
						If smUSCchoice = "16" Then
							sSpecial = "CalcTO"
						End If
						If UBound(aa) > 2 Then
							If Not aa(3) = "" Then
								sSpecial = aa(3)
							End If
						End If
						Me.ListView1.Columns.Item(3).Text = sSpecial
						saFName(12) = "Matures"
						saFType(12) = "D"
						saFName(7) = "Term"
						saFType(7) = "N"
						If smUSCchoice = "16" Then
							saFName(12) = sSpecial
						Else
							saFName(7) = sSpecial
						End If
						saShortFName(12) = saFName(12)
						saShortFName(7) = saFName(7)
						
						' Cells 5 to 8 name up to four code columns, shown in list columns 8 to
						' 11, and cell 4 is not used here. Each nesting level needs one more cell:
						' e.g. 7 cells (UBound 6) give iCodeColumns = 2. A blank cell keeps the
						' default name but still blanks the heading.
						iCodeColumns = 0
						If UBound(aa) > 4 Then
							iCodeColumns += 1
							If Not Trim(aa(4 + iCodeColumns)) = "" Then
								sCodeColumnNames(iCodeColumns) = aa(4 + iCodeColumns)
							End If
							Me.ListView1.Columns.Item(7 + iCodeColumns).Text = aa(4 + iCodeColumns)
							
							If UBound(aa) > 5 Then
								iCodeColumns += 1
								If Not Trim(aa(4 + iCodeColumns)) = "" Then
									sCodeColumnNames(iCodeColumns) = aa(4 + iCodeColumns)
								End If
								Me.ListView1.Columns.Item(7 + iCodeColumns).Text = aa(4 + iCodeColumns)
								
								If UBound(aa) > 6 Then
									iCodeColumns += 1
									If Not Trim(aa(4 + iCodeColumns)) = "" Then
										sCodeColumnNames(iCodeColumns) = aa(4 + iCodeColumns)
									End If
									Me.ListView1.Columns.Item(7 + iCodeColumns).Text = aa(4 + iCodeColumns)
									
									If UBound(aa) > 7 Then
										iCodeColumns += 1
										If Not Trim(aa(4 + iCodeColumns)) = "" Then
											sCodeColumnNames(iCodeColumns) = aa(4 + iCodeColumns)
										End If
										Me.ListView1.Columns.Item(7 + iCodeColumns).Text = aa(4 + iCodeColumns)
									End If
								End If
							End If
						End If
					Catch 
					End Try
				End If
			End If
			' j counts SKIP rows seen since the last non-SKIP row when a header is present; after
			' the loop that many trailing rows are removed from the list.
			j = 0
			
			' SD and SC marker descriptions are collected here in order; their positions are the
			' indexes that detail fields 9 and 10 refer to in the second pass.
			alDebit = New ArrayList
			alCredit = New ArrayList
			
			For ist = i3 To alPastedArray.Count - 1
				' Progress updates and the cancel check happen only every 25th row.
				If (ist + 1) Mod 25 = 0 Then
					qsubPBar(ist + 1, 0, " ")
					If bmCancelPBar Then
						Exit For
					End If
				End If
				If pfunIsSamRecordOkayForPPQ(ist + i1, CType(alPastedArray.Item(ist), String)) Then
					alReDoArray.Add(alPastedArray.Item(ist))
					almRecords.Add(modPack)
					' First pass stores field 25 minus field 24 for this row, or "0.00" if either
					' is not numeric. Second pass sets field 24 to field 25 minus that stored
					' value and repacks the record. Example: pass one 1200 - 100 stores 1100; pass
					' two field 25 = 1500 gives field 24 = 400.00.
					If bThisIsSecondPass = False Then
						Try
							alPass1Interest.Add(CDec(samRecord(25)) - CDec(samRecord(24)))
						Catch 
							alPass1Interest.Add("0.00")
						End Try
					Else
						Dim dN As Decimal
						Try
							dN = CType(alPass1Interest.Item(alReDoArray.Count - 1), Decimal)
							dN = CDec(samRecord(25)) - dN
							samRecord(24) = Format(dN, "#,##0.00")
							almRecords(almRecords.Count - 1) = modPack()
						Catch 
						End Try
					End If
					
					Select Case UCase(samRecord(1))
						' A blank row keeps only its label; it counts toward j only when a header
						' row is present.
						Case "SKIP"
							
							bBlankRowsWerePasted = True
							o = New ListViewItem(samRecord(30))
							With o
								.SubItems.Add("")
								.SubItems.Add("")
								.SubItems.Add("")
								.SubItems.Add("")
								.SubItems.Add("")
								.SubItems.Add("")
								.SubItems.Add("")
							End With
							ModInvokeDelegates.ModInvokeListViewAddItem(Me.ListView1, o)
							If i3 = 1 Then
								j += 1
							End If
						' The first cell is coloured as an error and column 4 reads "ERROR see
						' list"; any error also resets j.
						Case "ERROR"
							o = New ListViewItem(samRecord(30))
							
							'	'mark above first sub as error too!
							With o
								.UseItemStyleForSubItems = False
								.SubItems.Item(0).BackColor = FColors.LblError.BackColor
								.SubItems.Add("")
								.SubItems.Add("")
								.SubItems.Add("")
								.SubItems.Add(samRecord(1) & " see list")
								.SubItems.Add("")
								.SubItems.Add("")
								.SubItems.Add("")
							End With
							ModInvokeDelegates.ModInvokeListViewAddItem(Me.ListView1, o)
							iAmImportErrorCount += 1
							bAmImportErrorCountExceeded = True
							j = 0
						' ii picks the totals bucket and the row colour for the marker type.
						Case "ST", "GT", "SC", "SD"
							Dim ii As Integer = 0
							Dim rowColor As Color = Color.White
							Select Case UCase(samRecord(1))
								Case "SC"
									ii = 0
									rowColor = ModColorST2
								Case "SD"
									ii = 1
									rowColor = ModColorST1
								Case "ST"
									ii = 2
									rowColor = ModColorST4
								Case "GT"
									ii = 3
									rowColor = ModColorST3
							End Select
							
							Select Case UCase(samRecord(1))
								Case "SD"
									' Stored as field 2, a space, field 15, smdot, then field 2
									' again; later code keeps only the part after smdot.
									alDebit.Add(samRecord(2) & " " & samRecord(15) & smdot & samRecord(2))
								Case "SC"
									alCredit.Add(samRecord(2) & " " & samRecord(15) & smdot & samRecord(2))
							End Select
							' ST and GT show their bucket's count and sums, then zero that bucket,
							' so each shows totals since the previous marker of the same type.
							' Buckets 0 and 1 are not reset here.
							Select Case UCase(samRecord(1))
								Case "ST", "GT"
									Dim sCount As String
									bBlankRowsWerePasted = True
									sCount = "Count: " & v2(ii, 0)
									o = New ListViewItem(Trim(samRecord(1)) & " " & Trim(samRecord(2)) & " " & Trim(samRecord(15)))
									With o
										.BackColor = rowColor
										.SubItems.Add(sCount)
										.SubItems.Add(Format(v2(ii, 1), "#,##0.00"))
										.SubItems.Add("")
										.SubItems.Add(Format(v2(ii, 2), "#,##0.00"))
										.SubItems.Add(Format(v2(ii, 3), "#,##0.00"))
										.SubItems.Add(Format(v2(ii, 4), "#,##0.00"))
										.SubItems.Add(Format(v2(ii, 5), "#,##0.00"))
									End With
									ModInvokeDelegates.ModInvokeListViewAddItem(Me.ListView1, o)
							End Select
							Select Case UCase(samRecord(1))
								Case "ST"
									v2(ii, 0) = 0
									v2(ii, 1) = 0
									v2(ii, 2) = 0
									v2(ii, 3) = 0
									v2(ii, 4) = 0
									v2(ii, 5) = 0
								Case "GT"
									v2(ii, 0) = 0
									v2(ii, 1) = 0
									v2(ii, 2) = 0
									v2(ii, 3) = 0
									v2(ii, 4) = 0
									v2(ii, 5) = 0
							End Select
							' On upload, SC posts the negated d1 and SD posts d2; each zeroes its
							' accumulator and adds the amount to dNetBook. A nonzero amount
							' becomes a journal entry with the sign turned into D/C and a positive
							' amount: d1 = 250 gives -250, posted as "C" 250.00.
							If bmUpload Then
								'where you do it here.
								Dim daTempVal As Double = 0
								If UCase(samRecord(1)) = "SC" Or UCase(samRecord(1)) = "SD" Then
									daTempVal = 0
									Select Case UCase(samRecord(1))
										Case "SC"
											daTempVal = d1 * -1
											d1 = 0
											dNetBook += daTempVal
										Case "SD"
											daTempVal = d2
											d2 = 0
											dNetBook += daTempVal
										Case "ST", "GT"
											daTempVal = dNetBook
											dNetBook = 0
									End Select
									If daTempVal <> 0 Then
										Dim sc As String = "D"
										If daTempVal < 0 Then
											sc = "C"
											daTempVal *= -1
										End If
										Dim sAccount As String = Trim(samRecord(2))
										Dim sCostCenter As String = samRecord(14)
										Dim sMethodCode As String = samRecord(15)
										Dim sMonthlyID As String = samRecord(1)
										alKeepJV1.Add(Format(daTempVal, "#0.00"))
										alkeepJV2.Add(modfunAllocatePackJVArray(sAccount, sCostCenter, sMethodCode, sc, CDec(daTempVal), sMonthlyID))
									End If
								End If
							End If
							j = 0
						' Detail row: label, begin date, amount, then term (or the field-12 date
						' for choice "16"), then fields 24, 25, 26 and 5, then code values.
						Case Else
							'Counter and Monthly is counter
							j = 0
							Try
								o = New ListViewItem(samRecord(30))
								With o
									.SubItems.Add(ShowAnyDate(samRecord(3)))
									.SubItems.Add(samRecord(4))
									Select Case smUSCchoice
										Case "16"
											.SubItems.Add(ShowAnyDate(samRecord(12)))
										Case Else
											.SubItems.Add(samRecord(7))
									End Select
									.SubItems.Add(samRecord(24))
									.SubItems.Add(samRecord(25))
									.SubItems.Add(samRecord(26))
									.SubItems.Add(samRecord(5))
									If iCodeColumns > 0 Then
										' Field 13 holds backslash-separated code values; each one
										' is added only while both a value and a named code column
										' remain.
										Dim bb() As String = Split(samRecord(13), "\", -1, CompareMethod.Text)
										.SubItems.Add(bb(0))
										If UBound(bb) > 0 And iCodeColumns > 1 Then
											.SubItems.Add(bb(1))
											If UBound(bb) > 1 And iCodeColumns > 2 Then
												.SubItems.Add(bb(2))
												If UBound(bb) > 2 And iCodeColumns > 3 Then
													.SubItems.Add(bb(3))
												End If
											End If
										End If
									End If
								End With
								
								ModInvokeDelegates.ModInvokeListViewAddItem(Me.ListView1, o)
								irecordscount += 1
								
								Dim ill As Integer
								' 5 - 2 = 3, so all four buckets get every detail row. Under
								' Option Strict Off the strings convert implicitly; a non-numeric
								' field throws, and the Catch skips the rest of this row after it
								' was already listed and counted.
								For ill = 0 To 5 - 2
									v2(ill, 0) += 1
									v2(ill, 1) += samRecord(4)
									v2(ill, 2) += samRecord(24)
									v2(ill, 3) += samRecord(25)
									v2(ill, 4) += samRecord(26)
									v2(ill, 5) += samRecord(5)
								Next ill
								
								' Both accumulators take field 24; sJVChoice decides which of
								' them, if any, is posted and zeroed per row.
								d2 += samRecord(24)
								d1 += samRecord(24)
								
								' The journal entries use the first space-separated word of the
								' row label.
								Dim sAcct As String = Split(samRecord(30), " ", -1, CompareMethod.Text)(0)
								
								Dim sAcct2 As String
								' "1" posts nothing per row, so d1 and d2 keep growing until an
								' SC/SD marker on upload. "2" posts debits to the placeholder "SD"
								' plus field 9, "3" posts credits to "SC" plus field 10, and
								' "4"/"5" post both. A negative total flips D/C and is posted
								' positive; the placeholders are resolved after the loop.
								Select Case sJVChoice
									Case "1"
									Case "2"
										If d2 <> 0 Then
											sAcct2 = "SD" & Trim(samRecord(9))
											sKeep = sAcct
											Dim sc As String = "D"
											If d2 < 0 Then
												d2 *= -1
												sc = "C"
											End If
											alKeepJV1.Add(Format(d2, "#0.00"))
											alkeepJV2.Add(modfunAllocatePackJVArray(sAcct2, sKeep, samRecord(2), sc, CDec(d2), sc))
											d2 = 0
										End If
									Case "3"
										If d1 <> 0 Then
											sAcct2 = "SC" & Trim(samRecord(10))
											sKeep = sAcct
											Dim sc As String = "C"
											If d1 < 0 Then
												d1 *= -1
												sc = "D"
											End If
											alKeepJV1.Add(Format(d1, "#0.00"))
											alkeepJV2.Add(modfunAllocatePackJVArray(sAcct2, sKeep, samRecord(2), sc, CDec(d1), sc))
											d1 = 0
										End If
									Case "4", "5"
										'combined
										'debitfirst
										If d2 <> 0 Then
											sAcct2 = "SD" & Trim(samRecord(9))
											sKeep = sAcct
											Dim sc As String = "D"
											If d2 < 0 Then
												d2 *= -1
												sc = "C"
											End If
											alKeepJV1.Add(Format(d2, "#0.00"))
											alkeepJV2.Add(modfunAllocatePackJVArray(sAcct2, sKeep, samRecord(2), sc, CDec(d2), sc))
											d2 = 0
										End If
										'Credit Second
										If d1 <> 0 Then
											sAcct2 = "SC" & Trim(samRecord(10))
											sKeep = sAcct
											Dim sc As String = "C"
											If d1 < 0 Then
												d1 *= -1
												sc = "D"
											End If
											alKeepJV1.Add(Format(d1, "#0.00"))
											alkeepJV2.Add(modfunAllocatePackJVArray(sAcct2, sKeep, samRecord(2), sc, CDec(d1), sc))
											d1 = 0
										End If
								End Select
								
							Catch ex As Exception
								ex.ToString()
							End Try
					End Select
				End If
				' Checked after every row, including rejected ones: more than 99 error rows ends
				' the import.
				If iAmImportErrorCount > 99 Then
					qsubImportErrorCountExceeded(99)
					sRTB2 &= cmRed & cmBold & "ERROR COUNT EXCEEDED" & smFeed
					sRTB2 &= "Please fix problem and import again." & smFeed
					Exit For
				Else
					' Demo mode stops once irecordscount reaches ibShortCount; the limit message
					' is shown only if more rows were pasted than the limit.
					If bShortFile Then
						If irecordscount >= ibShortCount Then
							If alPastedArray.Count > ibShortCount Then
								sRTB2 &= cmRed & "Demo maximum count of " & ibShortCount & " records has been reached." & smFeed
								bAmImportErrorCountExceeded = True
							End If
							Exit For
						End If
					End If
				End If
			Next ist
			If bmCancelPBar = True Then
				sRTB2 &= "Process was canceled." & smFeed
			Else
				
				If iAmImportErrorCount <= 99 Then
					If iAmImportErrorCount > 0 Then
						sRTB2 &= smFeed
						sRTB2 &= cmRed & "Error rows count: " & iAmImportErrorCount & smFeed
						' Zeroing the count after it is reported makes the later "note above
						' error(s)" condition true and keeps the error count from being reported
						' twice.
						iAmImportErrorCount = 0
						sRTB2 &= smFeed
					End If
					
					sRTB2 &= "Recap:" & smFeed
					' Removes the trailing SKIP rows, but only if the list holds more items than
					' j.
					If i3 = 1 And j > 0 Then
						If Me.ListView1.Items.Count > j Then
							Do Until j < 1
								Me.ListView1.Items(Me.ListView1.Items.Count - 1).Remove()
								j -= 1
							Loop
						End If
					End If
					' Runs once, for bucket 1 (SD); shown code never resets it, so it covers every
					' detail row. The totals row appears only if the field-25 sum is positive.
					For i = 1 To 1
						Dim skeep2 As String = "Totals"
						If v2(i, 3) > 0 Then
							
							o = New ListViewItem(skeep2 & " " & ListView1.Columns.Item(4).Text)
							Dim sRecords As String = "OK Records: " & v2(i, 0)
							With o
								.SubItems.Add(sRecords)
								.SubItems.Add(Format(v2(i, 1), "#,##0.00"))
								.SubItems.Add("")
								.SubItems.Add(Format(v2(i, 2), "#,##0.00"))
								.SubItems.Add(Format(v2(i, 3), "#,##0.00"))
								.SubItems.Add(Format(v2(i, 4), "#,##0.00"))
								.SubItems.Add(Format(v2(i, 5), "#,##0.00"))
							End With
							ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, o)
						End If
					Next i
					
					If irecordscount > 0 Then
						' The stored rows are cmChar-split into eight cells and appended only when
						' there are two or more; the list is then emptied in either case.
						If alSTarray.Count > 1 Then
							For ist = 0 To alSTarray.Count - 1
								Dim aa() As String = Split(CStr(alSTarray.Item(ist)), cmChar, -1, CompareMethod.Text)
								o = New ListViewItem(aa(0))
								With o
									.SubItems.Add(aa(1))
									.SubItems.Add(aa(2))
									.SubItems.Add(aa(3))
									.SubItems.Add(aa(4))
									.SubItems.Add(aa(5))
									.SubItems.Add(aa(6))
									.SubItems.Add(aa(7))
								End With
								ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, o)
							Next ist
						End If
						alSTarray = New ArrayList
						sRTB2 &= "Total OK Records Count: " & irecordscount & smFeed
						If iSecondPeriodMonths > 1 Then
							sRTB2 &= "Accumulated and Book Values are " & Chr(34) & "as of" & Chr(34) & " ending month." & smFeed
						End If
						sRTB2 &= "Double click any row record to view its entire schedule." & smFeed
						If bAmImportErrorCountExceeded = True And iAmImportErrorCount = 0 Then
							sRTB2 &= cmRed & "Please note above error(s)." & smFeed
						End If
						
						' An "Error(s)" marker row with blank cells for every column, its first
						' cell coloured as an error.
						If bAmImportErrorCountExceeded = True Then
							o = New ListViewItem("Error(s)")
							For istl = 1 To Me.ListView1.Columns.Count - 1
								o.SubItems.Add(Chr(32))
							Next istl
							With o
								.UseItemStyleForSubItems = False
								.SubItems.Item(0).BackColor = FColors.LblError.BackColor
							End With
							
							ModInvokeDelegates.ModInvokeListViewAddItem(Me.ListView1, o)
						End If
						
						Me.Label1.Visible = True
						Me.Label1.BringToFront()
						Me.Label1.Refresh()
						
					Else
						sRTB2 &= cmRed & "No records detected." & smFeed
					End If
					
					If iAmImportErrorCount > 0 Then
						sRTB2 &= cmRed & "Error rows count: " & iAmImportErrorCount & smFeed
					End If
					' The follow-up menus are enabled only when at least one record was accepted.
					If irecordscount > 0 Then
						mMenuF2.Enabled = True
						mMenuF3.Enabled = True
					End If
				End If
			End If
		Else
			sRTB2 &= "No records were imported." & smFeed
		End If
		
		qsubPBar(alPastedArray.Count + 1, 0, " ")
		
		alGraph = New ArrayList
		
		'SECOND pass thru almRecords puts them AS GC1\\\\.....
		If bmCancelPBar = False Then
			If almRecords.Count > 0 Then
				qsubPBar(-1, almRecords.Count, "Creating Graph values ....")
				Dim keepGC As String = "C" & cmChar
				If smUSCchoice = "16" Then
					keepGC = keepGC & Me.ListView1.Columns.Item(3).Text & " (mmyy)"
				Else
					keepGC = keepGC & "Matures (mmyy)"
				End If
				saFName(27) = "MonthsTaken"
				saShortFName(27) = saFName(27)
				saFType(27) = "N"
				saFName(28) = "MonthsToGo"
				saShortFName(28) = saFName(28)
				saFType(28) = "N"
				saFName(29) = "MonthsPast"
				saShortFName(29) = saFName(29)
				saFType(29) = "N"
				keepGC = keepGC & "\" & saFName(3) & " (mmyy)"
				keepGC = keepGC & "\" & "Description"
				keepGC = keepGC & "\" & "GL Debit" & "\" & "GL Credit" & "\" & "Row"
				keepGC = keepGC & "\" & saFName(27)
				keepGC = keepGC & "\" & saFName(28)
				keepGC = keepGC & "\" & saFName(29)
				keepGC = keepGC & "\" & saFName(7)
				Try
					If iCodeColumns > 0 Then
						For iGC = 1 To iCodeColumns
							keepGC = keepGC & "\" & sCodeColumnNames(iGC)
						Next iGC
					End If
				Catch 
				End Try
				keepGC = keepGC & cmChar & "Desc" & cmChar & "Count" & cmChar
				keepGC = keepGC & saFName(4)
				keepGC = keepGC & cmChar & Me.ListView1.Columns.Item(4).Text
				keepGC = keepGC & cmChar & Me.ListView1.Columns.Item(5).Text
				keepGC = keepGC & cmChar & Me.ListView1.Columns.Item(6).Text
				keepGC = keepGC & cmChar & Me.ListView1.Columns.Item(7).Text
				alGraph.Add(keepGC)
				
				For ist = 0 To almRecords.Count - 1
					If (ist + 1) Mod 25 = 0 Then
						qsubPBar(ist + 1, 0, " ")
						If bmCancelPBar Then
							Exit For
						End If
					End If
					' Loads samRecord from the stored record; marker, blank and error records are
					' passed over.
					modUnpack(CStr(almRecords.Item(ist)))
					Select Case UCase(samRecord(1))
					Case "SG", "ST", "SD", "SC", "GT", "SKIP", "ERROR"
					Case Else
						Try
							' Fields 9 and 10 hold indexes into alDebit/alCredit. They become that
							' description, or the literal "GL Debit"/"GL Credit" when the list is
							' empty or the index is out of range. A non-numeric index throws and
							' the row is skipped. The record is repacked so that almRecords keeps
							' the resolved text.
							Dim iTemp As Integer = samRecord(9)
							samRecord(9) = "GL Debit"
							If alDebit.Count > 0 Then
								If iTemp < alDebit.Count Then
									samRecord(9) = alDebit.Item(iTemp)
								End If
							End If
							iTemp = samRecord(10)
							samRecord(10) = "GL Credit"
							If alCredit.Count > 0 Then
								If iTemp < alCredit.Count Then
									samRecord(10) = alCredit.Item(iTemp)
								End If
							End If
							
							almRecords(ist) = modPack()
							
							' Detail line: "1", then backslash-joined key fields. Backslashes
							' inside fields 2, 9 and 10 are replaced by smsquare so they cannot
							' split the key. Then "More Desc", a count of 1, and the five money
							' fields.
							keepGC = "1" & cmChar
							keepGC = keepGC & samRecord(12)
							keepGC = keepGC & "\" & samRecord(3)
							keepGC = keepGC & "\" & samRecord(2).Replace("\", smsquare)
							keepGC = keepGC & "\" & samRecord(9).Replace("\", smsquare)
							keepGC = keepGC & "\" & samRecord(10).Replace("\", smsquare)
							keepGC = keepGC & "\" & samRecord(16)
							keepGC = keepGC & "\" & samRecord(27)
							keepGC = keepGC & "\" & samRecord(28)
							keepGC = keepGC & "\" & samRecord(29)
							
							Select Case smUSCchoice
								Case "16"
									keepGC = keepGC & "\" & samRecord(7)
								Case Else
									keepGC = keepGC & "\" & samRecord(7)
							End Select
							
							If iCodeColumns > 0 Then
								Dim abc() As String = Split(samRecord(13), "\", -1, CompareMethod.Text)
								
								Try
									For idc = 0 To iCodeColumns - 1
										If idc <= UBound(abc) Then
											' Blank code values show as "<blank value>"; values
											' missing past the end of field 13 are left out.
											If abc(idc) = "" Then abc(idc) = "<blank value>"
											keepGC = keepGC & "\" & abc(idc)
										End If
									Next idc
								Catch 
								End Try
							End If
							
							keepGC = keepGC & cmChar & "More Desc" & cmChar & "1" & cmChar
							keepGC = keepGC & samRecord(4)
							keepGC = keepGC & cmChar & samRecord(24)
							keepGC = keepGC & cmChar & samRecord(25)
							keepGC = keepGC & cmChar & samRecord(26)
							keepGC = keepGC & cmChar & samRecord(5)
							alGraph.Add(keepGC)
						Catch 
						End Try
					End Select
				Next ist
				' Journal GL numbers that start with "SD" or "SC" and are longer than two
				' characters use the rest as an index into alDebit/alCredit. The text after smdot
				' is then kept, e.g. "SD1" with alDebit(1) = "6100 M1" & smdot & "6100" gives
				' "6100". An exception stops the remaining entries.
				If sJVChoice <> "1" Then
					If alkeepJV2.Count > 0 Then
						Try
							For ist = 0 To alkeepJV2.Count - 1
								modsubAllocateUnpackJVArray(CStr(alkeepJV2.Item(ist)))
								If Len(smJVGLNumber) > 2 Then
									Dim ilen As Integer = 0
									If smJVGLNumber.Substring(0, 2) = "SD" Then
										ilen = smJVGLNumber.Substring(2)
										If alDebit.Count > 0 Then
											If ilen < alDebit.Count Then
												smJVGLNumber = alDebit.Item(ilen)
											End If
										End If
									ElseIf smJVGLNumber.Substring(0, 2) = "SC" Then
										ilen = smJVGLNumber.Substring(2)
										If alCredit.Count > 0 Then
											If ilen < alCredit.Count Then
												smJVGLNumber = alCredit.Item(ilen)
											End If
										End If
									End If
									Dim acree() As String = Split(smJVGLNumber, smdot, -1, CompareMethod.Text)
									If UBound(acree) > 0 Then
										smJVGLNumber = acree(1)
									End If
									alkeepJV2.Item(ist) = modfunAllocateReturnNormalPackedStuff()
								End If
							Next ist
						Catch 
						End Try
					End If
				End If
				' Needs the header plus at least two detail lines. The totals line's count is the
				' line count minus the header: header plus 3 details gives 3. Otherwise no graph
				' data is kept.
				If alGraph.Count > 2 Then
					keepGC = String.Concat("T", cmChar, "Totals", cmChar)
					keepGC = keepGC & cmChar & alGraph.Count - 1 & cmChar
					alGraph.Add(keepGC)
				Else
					'525
					alGraph = New ArrayList
				End If
				
				qsubPBar(almRecords.Count + 1, 0, " ")
			End If
			' The debit/credit lookups are emptied after use, but only when the process was not
			' canceled.
			alDebit = New ArrayList
			alCredit = New ArrayList
		End If
		
		ModInvokeDelegates.ModInvokeCreateRichTextBox(RTB2, True, sRTB2)
		
		' Undoes the second-pass date change so that later code sees the picker-based date again.
		sCalcDate = s
		amCF(1) = s
		amCF(2) = s
		
		ModInvokeDelegates.ModInvokeListViewEndUpdate(Me.ListView1)
		ModInvokeDelegates.ModInvokeFormStep(Me, AddressOf Me.ListView1.Refresh)
	End Sub
End Class
