Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class FormReport
	Inherits RENLAVO.MasterForm
	
	'4/4/18 for MLV Column layout.

	Private Sub psubTBPPQOLDTotals(ByVal sDescription As String)
		'6/14/22 $CE row changes byType to PP before Net
		Dim sAccumulate As String
		Dim sBalance As String
		Dim sDesc As String
        Dim sEnd As String
		Dim iPageValue As Integer
		Dim bIncludeInSS As Boolean
		sDesc = sDescription
	    ' Export section 4 with money types emits only this line. The values still come from
	    ' daTotals through "$". No recap cell, bold prefix or salvage line is produced.
	    If bCreateMultipleExportRecords = True And iSection = 4 And iSubs(1) = 23 Then
	        '5/6/21 no PP currently only OLD (72h) vs. Qtr
	        If bAuditRecap = True Then
	            sDescription = sDescription & " " & iaIDCount(iSection) & modfunPlural(iaIDCount(iSection), " record", " records")
	        End If
	        salLines.Add(pfunTBPPQOLDFormat("$", sDescription, " ", " ", " ", " ", " ", " ", " ", " ", " "))
	        Exit Sub '4/8/18
	    Else
	        If bAuditRecap = False Then
	            ' Unlike the audit branch, no space separates the description from the count here.
	            sDescription = sDescription & iaIDCount(iSection) & modfunPlural(iaIDCount(iSection), " record", " records")
	            If InStr(sDescription, smdiamond) > 0 Then
	                Dim iSPos As Integer
	                ' This moves the first word and its space to the end. "AB rest" becomes "rest
	                ' AB ". With no space, iSPos is 0 and the text is kept with a trailing space.
	                iSPos = InStr(sDescription, " ")
	                If iSPos + 2 < Len(sDescription) Then
	                    sDescription = Mid(sDescription, iSPos + 1) & " " & Mid(sDescription, 1, iSPos)
	                End If

	                If iaIDCount(iSection) = 1 AndAlso iSubs(iSubTotal) = 30 Then
	                    sDescription = "ID) Description"
	                    sDesc = sDescription
	                    smmodIDNotesForOneId = modIDfunNotesGetANote(sTotalBreak(iSubTotal))
	                End If
	            End If
	        End If
	    End If
	    '1/29/21 moved so we can find first NOT ZERO section to create box/shade.
	    '        Section 1 is Cost Budget to check and Section 2 is Cost Amounts to Check.
	    'We want to make first section that is NOT zero activity have the box and shade. Could be ZERO AP and NORMAL 5 sections code gets put in Section 3 but is BOLD like other sections.
	    Dim sBold As String
	    ' Prefix "2" is the default and "3" marks a section with salvage. The audit section 4
	    ' override below picks "1" or "2" instead.
	    sBold = "2" & cmBox
	    If bCreateMultipleExportRecords = False Then
	        If daTotals(iSection, 2) <> 0 Then '1/29/21
	            sBold = "3" & cmBox
	        End If
	    End If
	    If iSection < 9 Then '+9/18/17
	        ' Matrix rows subtotalled on field 30 lose the bold prefix and go back to the
	        ' description without the record count.
	        If bIsOutputMatrix = True And iSubs(iSubTotal) = 30 Then
	            sBold = ""
	            sDescription = sDesc
	        End If
	    End If
	    'Row 10 is WHOLE REPORT (ID or Net change ID).
	    'Row 3 is Over/Under? This has "Cumulative to Date" values. What does it have in rows 4-7 'ThisPeriod' values?
        sEnd = " " '6/22/16
	    If iSection = 10 Then
		    sDescription = sDescription & " for this Report"
	    End If
	    If bAuditReport = True Then
	        If iSection = 4 Then
	            'Audit report has NET +/- activity without detail of recap lines.
	            If daTotals(iSection, 2) = 0 Then
	                sBold = "1" & cmBox
	            Else
	                sBold = "2" & cmBox
	            End If
	        Else
	            ' This appends on every call outside section 4, and nothing here resets it.
	            sXAPPDescription = sXAPPDescription & " NET +/- Activity"
	        End If
	    End If
	    sAccumulate = pfunWeightedTerm()
	    sBalance = pfunWeightedToGo()
	    If bCreateMultipleExportRecords = True Then '5/13/20 Moved from below pfunFormats.
	        sAccumulate = ""
	        sBalance = ""
	    End If
	    Dim sDesc2nd As String: sDesc2nd = ""
	    '5/11/22 add RV.
	    If bCreateMultipleExportRecords = False AndAlso daTotals(iSection, 2) <> 0 Then
	        'Handle before calling format function.
	        sDesc2nd = sDescription
	        sDescription = ""
	    End If
	    '============================================================================
	    'note the use of the function instead is new- must keep this all in synch!!!
	    '6/1/21 call with sTakePriorColumn blanked.
	    sLine = pfunTBPPQOLDFormat("$", sDescription, sEnd, " ", " ", " ", " ", " ", sAccumulate, sBalance, " ")
		'+9/19/17
		iPageValue = (7 - ((iSection - 4) * 3))
		If iPageValue < 0 Then
			iPageValue = 0
		End If
		'-9/19/17
		bIncludeInSS = True
	    'Exclude rows in OUTPUT LINES and SWITCHES from translation table and scrubber sub
	    If bIsOutputMatrix = True And iSubs(iSubTotal) = 30 Then
	        bIncludeInSS = False
	    End If
	    If iSection < 10 Then
	        '1/19/19 Breaking the mold. sLine is 1010 length but start cells with 000559 instead of 00559 space, required for Alerts but only rows 1 - 9 because row 10 and sublines sDescription can have 000 and bother.
	        Dim sCell As String
	        ' The row number is the next 1-based recap index padded to 5. Salvage lines take a
	        ' number of their own, so numbering counts lines, not sections.
	        sCell = modfunGetSSColumn(iSection) & modFormatRight(salpageRecaps.Count + 1, 5)
	        salpageRecaps.Add(sCell & sLine)
	    End If
        'Always add sLine?
        If bIncludeInSS = False Then
            salLines.Add(sLine)
        Else
            ' The screen line carries the bold/box prefix, then cmBox and the page value. Rows
            ' excluded from the SS table are stored bare.
            salLines.Add(sBold & sLine & cmBox & iPageValue)
        End If
        '1/29/21 add SALVAGE line if sDescription greater than 0. At same time as 'NET'.
        'Section 4 is Recap which has "Cumulative to Date" values.
        If daTotals(iSection, 2) <> 0 AndAlso bCreateMultipleExportRecords = False Then
            'This handles Recap totals AND OLD NET-. Is it run twice for Recap?
            ' 4/21/24 added AND bCreateMultipleExportRecords = False. ALERT for extra export Salvage lines.
            Dim sSalv As String = modFieldRight(daTotals(iSection, 2), 13) '6/28/24 make variables for clarity.
            Dim sSalvDesc As String = "Salvage:"
            ' "Text" pads the passed strings, so "Salvage:" sits in the accumulated column and the
            ' amount in the balance column. In section 1 this call also writes another export row
            ' and another MLVColumns line.
            sLine = pfunTBPPQOLDFormat("Text", sDesc2nd, " ", " ", " ", " ", sSalvDesc, sSalv, " ", " ", " ")
            salLines.Add(sLine)
            If iSection < 10 Then
                Dim sCell As String
                sCell = modfunGetSSColumn(iSection) & modFormatRight(salpageRecaps.Count + 1, 5)
                salpageRecaps.Add(sCell & sLine)
            End If
        End If
	    If iSection = 10 Then
            ' A blank row follows the whole-report total.
            salLines.Add("  ") '6/10/15
	    End If
	End Sub
			Private Function pfunTBPPQOLDFormat(ByVal iFormat As String, ByVal sDesc As String, ByVal sBegin As String, ByVal sMethod As String, ByVal sAmount As String, ByVal sThisPeriod As String, ByVal sAccumulated As String, ByVal sBalance As String, ByVal sTerm As String, ByVal sTogo As String, ByVal sReview As String) As String
		'note that sBegin is already in the modfunformat format
        Dim sLine As String
        Dim iCol As Integer
        Dim iSections As Integer
		If sDesc = "^^Alt" Then '19, 7/8/16
		    If sTakePriorColumn = "" Then
		        sDesc = "            Alternate Begin Date"
		        If Trim(sAmount) <> "" Then
		            sDesc = sDesc & ", " & saFName(4) & ", Term"
		        End If
		    Else
		        sDesc = "  TakePrior=" & sTakePriorColumn
		        If Trim(sBegin) <> "" Then
		            sDesc = sDesc & "   Alternate Begin Date"
		        End If
		        If Trim(sAmount) <> "" Then
		            sDesc = sDesc & ", " & saFName(4) & ", Term"
		        End If
		    End If
		ElseIf Len(sDesc) > 100 Then
		    ' Descriptions are cut to 100 characters. The "^^Alt" marker is replaced instead and
		    ' skips this limit.
		    sDesc = Mid(sDesc, 1, 100)
		End If
		
		sTerm = modFormatRight(sTerm, 4)
		sTogo = modFormatRight(sTogo, 4)
        'only unformatted outputs are subtotals
        If iFormat <> "$" Then
            sAmount = modFormatRight(sAmount, 13)
            sThisPeriod = modFormatRight(sThisPeriod, 13)
            sAccumulated = modFormatRight(sAccumulated, 13)
            sBalance = modFormatRight(sBalance, 13)
        Else
            ' With the "$" format the amount, period, accumulated and balance arguments are
            ' ignored. They are read from daTotals columns 1, 5, 6 and 7 of the current iSection,
            ' so callers may pass blanks.
            sAmount = modFieldRight(daTotals(iSection, 1), 13)
            sThisPeriod = modFieldRight(daTotals(iSection, 5), 13)
            sAccumulated = modFieldRight(daTotals(iSection, 6), 13)
            sBalance = modFieldRight(daTotals(iSection, 7), 13)
        End If

        ' The export runs before the column shift and before the audit title replacement below, so
        ' it always sees the caller's description.
        If CBExportReport.Checked = True Then 'logic to prepare an export report taken out of here for readability
            Select Case iSection
                Case 1
                    Dim sExportDesc As String = sDesc
                    If Trim(sExportDesc) = "" Then sExportDesc = "Description"
                    psubExportReportFormat(sExportDesc, sAmount, sThisPeriod, sAccumulated, sBalance, "RecordCount", "C", "")
                Case 3
                    'ST1 preceded by ST0 that is on the screen but not report (print).
                    If bmReportDetail = True And iFormat = "$" Then
                        psubExportReportFormat(sDesc, sAmount, sThisPeriod, sAccumulated, sBalance, "", "R", sExportCalcDate) '3/2/23 add date.
                    End If
                Case 4 To 8
                    If iFormat = "$" Then
                        Dim iSubField As Integer
                        iSubField = iSubs(iSubTotal)
                        If iSubField > imMaxFields Then
                            Try
                                ' Field numbers above imMaxFields index imMyReportSubtotals from
                                ' 0. For example, imMaxFields + 1 maps to index 0. An out-of-range
                                ' lookup is swallowed and leaves iSubField unchanged.
                                iSubField = imMyReportSubtotals(iSubField - (imMaxFields + 1))
                            Catch
                            End Try
                        End If
                        Dim sSubTotalLevel As String
                        If iSubField <> 23 Then '1/18/23 Money Types go Section 5,6,7
                            ' The short name uses the mapped iSubField, but the text removed from
                            ' sXAPPDescription uses the unmapped iSubs(iSubTotal).
                            sSubTotalLevel = "ST" & iSubTotal & " " & saShortFName(iSubField) & " " & sXAPPDescription.Replace(saFName(iSubs(iSubTotal)) & " ", "")
                        Else '1/18/23
                            sSubTotalLevel = "For " & sXAPPDescription.Replace(saFName(iSubs(iSubTotal)) & " ", "")
                        End If
                        'Take model from EXPENSE budget.
                        psubExportReportFormat(sSubTotalLevel, sAmount, sThisPeriod, sAccumulated, sBalance, Format(iaIDCount(iSection), "#,##0"), "ST" & iSection - 3, sExportCalcDate) '3/2/23 this is where to change date.
                        If bmReportDetail = True Then '3/24/19
                            psubExportReportFormat("", "", "", "", "", "", "Z", "")
                        End If
                    End If
                Case 10
                    If iFormat = "$" Then
                        psubExportReportFormat("Total Report", sAmount, sThisPeriod, sAccumulated, sBalance, Format(iaIDCount(iSection), "#,##0"), "T", "")
                        
                        ' 3/22/19 DETAIL export lines.
                        '5/13/20 Add date line.
                        If bCreateMultipleExportRecords = False Then
                            Dim sDateRange As String
                            sDateRange = "ThisPeriod = " & moddata.ShowAnyDate(tboxCalcFrom.Text) & " thru " & moddata.ShowAnyDate(tboxCalcThru.Text)
                            psubExportReportFormat(sDateRange, "", "", "", "", "", "Z", "")
                        End If
                    End If
                Case Else
            End Select
        End If

        iCol = 47 '9/5/18
        iSections = 13 '4/3/16
        ' In VB, And binds tighter than Or, so bmLandscape = False only guards the font-size test.
        ' Any amount above 99,999,999.99 shifts columns in every orientation. One shift moves iCol
        ' from 47 to 39 and iSections from 13 to 15. The nested shift brings them to 27 and 19.
        ' Nothing here resets bColumnsShifted.
        If daTotals(iSection, 1) > 99999999.99D Or (daTotals(iSection, 1) > 9999999.99 And modFontSize > 11) And bmLandscape = False Then
            bColumnsShifted = True
            '1/6/10 shifting number columns to the left.
            iCol = iCol - 8
            iSections = iSections + 2
            If daTotals(iSection, 1) > 999999999.99D Or (daTotals(iSection, 1) > 99999999.99 And modFontSize > 11) And bmLandscape = False Then
                iCol = iCol - 12
                iSections = iSections + 4
            End If
        End If
        'Add ST1 Title as a new row 2 when your have moved ID codes to the right hand side.
        If bAuditReport = True And iSection = 4 Then
            ' This runs after export and after sLine's inputs are padded. Only the screen line
            ' gets the NET title and blank term, to-go and review cells.
            sDesc = smdiamond & "ST1: NET change to ID " & Trim(sTotalBreak(iSubTotal))
            sTerm = ""
            sTogo = ""
            sReview = ""
        End If
	    '4/4/18 for MLV Column layout.
	    Dim sHeadL As String
	    Dim sHeadR As String
	    sHeadL = "L" & iCol
	    sHeadR = "R" & iSections
	    ' Each value is preceded by a layout token such as "L47", "R9" or "R13". Shifting changes
	    ' only the L and R widths of the description and money columns.
	    sLine = sHeadL & LB & sDesc & LB & "R9" & LB & sBegin & LB & "R2" & LB & sMethod & LB & sHeadR & LB & Trim(sAmount) & LB '8/15/14 top break
	    sLine = sLine & sHeadR & LB & Trim(sThisPeriod) & LB '8/15/14 top break
	    sLine = sLine & sHeadR & LB & Trim(sAccumulated) & LB & sHeadR & LB & Trim(sBalance) & LB & "R5" & LB & Trim(sTerm) & LB & "R5" & LB & Trim(sTogo) & LB & "R9" & LB & sReview
	    If bUseNewTBFormat = False Then
            ' Only section 1 builds header lines. Other sections with sDo not "0" add data rows.
            If iSection = 1 Then 'BUDGET COLUMNS-1/21/19 legacy code returns single longest MLV listview header line
                If bCreateMultipleExportRecords = False Then
                    If bUseNewTBFormat = False Then '5/17/21 this first one executes.
                        MLVColumns.Add(sLine)
                    End If
                Else
                    'Used for bmCreateMultipleExportRecords = True Then calculate through 12 months 4/18/18
                    Dim sLineMatrix As String
                    If bIsOutputMatrix = False Then '1/4/19
                        sLineMatrix = sHeadL & LB & "Month" & LB & sHeadR & LB & Trim(sAmount) & LB & sHeadR & LB
                        sLineMatrix = sLineMatrix & Trim(sThisPeriod) & LB & sHeadR & LB
                    Else
                        sLineMatrix = sHeadL & LB & "Item" & LB & sHeadR & LB & Trim(sAmount) & LB & sHeadR & LB
                        '3/27/22 replacing months columns with matrix headings.
                        Dim iHead As Integer
                        ' The header and data rows both loop to iExportCalculateMonths, so their
                        ' column counts match. sMatrixHeadings must hold entries from index 1 to
                        ' that count.
                        For iHead = 1 To iExportCalculateMonths
                            sLineMatrix = sLineMatrix & sMatrixHeadings(iHead) & LB & sHeadR & LB
                        Next iHead '1/11/22 try adding a monthly total.
                        sLineMatrix = sLineMatrix & "MonthlyTotal" & LB & sHeadR & LB
                    End If
                    sLineMatrix = sLineMatrix & Trim(sAccumulated) & LB & sHeadR & LB & Trim(sBalance)
                    If bUseNewTBFormat = False Then
                        MLVColumns.Add(sLineMatrix)
                    End If
                End If
            ElseIf sDo(iSection) <> "0" Then
                If iSection > 3 And iSection < 10 Then
                    Dim sTerminator As String = cmHalfRow
                    If bIsOutputMatrixOneLine = True Then sTerminator = cmfullRow '1/17/19 first attempt was 6.
                    ' Section 4 in multiple-export mode always uses the half-row terminator, even
                    ' for one-line matrix output.
                    If bCreateMultipleExportRecords = True AndAlso iSection = 4 Then sTerminator = cmHalfRow
                    Dim sTwoDigit As String
                    If bIsOutputMatrix = True Then
                        If iSection > 5 Then
                            ' Matrix numbering starts at section 6 = 1. Sections 4 and 5 carry no
                            ' number.
                            sTwoDigit = CStr(iSection - 5) & sTerminator & sDesc
                        Else
                            sTwoDigit = sDesc
                        End If
                    ElseIf bCreateMultipleExportRecords = True Or (bmReportDetail = True And bAuditReport = False) Then
                        ' Numbering starts at section 4 = 1.
                        sTwoDigit = CStr(iSection - 3) & sTerminator & sDesc
                    Else
                        If iSection = 4 Or (bAuditReport = True And iSection = 5 And bmReportDetail = False) Then
                            sTwoDigit = sDesc
                        ElseIf bAuditReport = True And bmReportDetail = False Then
                            sTwoDigit = CStr(iSection - 5) & cmHalfRow & sDesc
                        Else
                            ' Numbering starts at section 5 = 1. Section 4 has no number.
                            sTwoDigit = CStr(iSection - 4) & cmHalfRow & sDesc
                        End If
                    End If
                    sDesc = sTwoDigit
                End If
                Dim sTemp As String
                sTemp = sDesc & cmChar & sBegin & cmChar & sMethod & cmChar
                sTemp = sTemp & Trim(sAmount) & cmChar & Trim(sThisPeriod) & cmChar & Trim(sAccumulated) & cmChar & Trim(sBalance) & cmChar & Trim(sTerm) & cmChar & Trim(sTogo) & cmChar & sReview

                If bCreateMultipleExportRecords = False Then
                    '2/2/22 legacy
                    sTemp = sDesc & cmChar & sBegin & cmChar & sMethod & cmChar & Trim(sAmount) & cmChar & Trim(sThisPeriod) & cmChar & Trim(sAccumulated) & cmChar & Trim(sBalance) & cmChar & Trim(sTerm) & cmChar & Trim(sTogo) & cmChar & sReview
                Else
                    sTemp = sDesc & cmChar & Trim(sAmount) & cmChar
                    If bIsOutputMatrix = False Then
                        sTemp = sTemp & Trim(sThisPeriod) & cmChar
                    Else
                        'Adds delimited list of dollars starting in Column 4 of MLV as if they are a massive number with no total column D value.
                        Dim iSub As Integer
                        Dim decTotal As Decimal = 0
                        For iSub = 1 To iExportCalculateMonths
                            ' Section 4 reads dMatrixTotals row 1. The summed value fills the
                            ' MonthlyTotal column named in the header.
                            sTemp = sTemp & Format(dMatrixTotals(iSection - 3, iSub), "#,###0.00") & cmChar
                            decTotal += dMatrixTotals(iSection - 3, iSub)
                        Next iSub
                        sTemp = sTemp & Format(decTotal, "#,###0.00") & cmChar
                    End If
                    sTemp = sTemp & Trim(sAccumulated) & cmChar
                    sTemp = sTemp & Trim(sBalance)
                End If

                If bUseNewTBFormat = False Then
                    MLV.Add(sTemp)
                End If
            End If
        End If
        pfunTBPPQOLDFormat = sLine
    End Function
End Class
