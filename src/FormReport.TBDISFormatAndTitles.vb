' Builds the text of a report: detail, subtotal and total rows, dollar-weighted averages, title
' and period lines, and the trailing notes on methods, filters, dates and IDs. Per-section sums
' live in the shared daTotals array, indexed by the current iSection. Printed lines go to
' salLines, header and data rows to MLVColumns and MLV, and on-screen title text to MLVText.
' psubAddDollarWeighted must fill columns 8 to 11 before pfunWeightedTerm and pfunWeightedToGo
' read them. psubEndOfTrial writes its own notes, then calls psubOmitSearchFields and then
' psubReportFormat, so the trailer always ends with the ID range and format.
Partial Public Class FormReport
    Inherits MasterForm

    ''' <summary>
    ''' Pads each field to a fixed width and returns one layout line in which every value follows an
    ''' alignment-and-width token. As side effects it may write an export row, a header row to
    ''' MLVColumns, or a data row to MLV.
    ''' </summary>
    Private Function pfunTPDISFormat(ByVal iFormat As String, ByVal sDesc As String, ByVal sBegin As String, ByVal sMethod As String, ByVal sAmount As String,
                                     ByVal sGainLoss As String, ByVal sAccumulated As String, ByVal sBalance As String, ByVal sTerm As String,
                                     ByVal sTogo As String, ByVal sDisposed As String) As String
        ' "^^Alt" is a marker value, not text. It becomes an indented label, and field name 4 plus
        ' "Term" are added only when an amount was passed. Any other description is cut to 60
        ' characters.
        If sDesc = "^^Alt" Then
            sDesc = "            Alternate Begin Date"
            If Trim(sAmount) <> "" Then
                sDesc += ", " & saFName(4) & ", Term"
            End If
        ElseIf Len(sDesc) > 60 Then
            sDesc = sDesc.Substring(0, 60)
        End If

        sBegin = modFormatLeft(sBegin, 10)
        sTerm = modFormatRight(sTerm, 4)
        sTogo = modFormatRight(sTogo, 4)
        sDisposed = modFormatLeft(sDisposed, 10)

        ' For "$" rows the caller's money strings are ignored. The current section's running
        ' totals are printed instead: column 1 as amount, 4 as gain/loss, 6 as accumulated and 7
        ' as balance.
        If iFormat <> "$" Then
            sAmount = modFormatRight(sAmount, 13)
            sGainLoss = modFormatRight(sGainLoss, 13)
            sAccumulated = modFormatRight(sAccumulated, 13)
            sBalance = modFormatRight(sBalance, 13)
        Else
            sAmount = modFieldRight(daTotals(iSection, 1), 13)
            sGainLoss = modFieldRight(daTotals(iSection, 4), 13)
            sAccumulated = modFieldRight(daTotals(iSection, 6), 13)
            sBalance = modFieldRight(daTotals(iSection, 7), 13)
        End If

        ' Export rows are written only when the checkbox is on, and their kind depends on the
        ' section. Section 1 is the column heading ("C"), 3 is a detail row ("R"), 4 to 8 are
        ' subtotal levels, and 10 is the report total ("T"). Sections 3 to 10 export only "$"
        ' rows.
        If CBExportReport.Checked = True Then
            Select Case iSection
                Case 1
                    Dim sDescChk As String = sDesc
                    ' A blank heading description is exported as "Description", so the header row
                    ' always has a label.
                    If Trim(sDescChk) = "" Then sDescChk = "Description"
                    psubExportReportFormat(sDescChk, sAmount, sGainLoss, sAccumulated, sBalance, "RecordCount", "C", "")
                Case 3
                    If iFormat <> "$" Then Exit Select
                    If bmReportDetail = True Then
                        psubExportReportFormat(sDesc, sAmount, sGainLoss, sAccumulated, sBalance, "", "R", "")
                    End If
                Case 4, 5, 6, 7, 8
                    If iFormat <> "$" Then Exit Select
                    ' A subtotal code above imMaxFields points into the MyReport subtotal list,
                    ' offset by imMaxFields + 1. For example, with imMaxFields = 40, code 43 reads
                    ' entry 2. If that lookup throws, the original code is kept.
                    Dim iPickUpCode As Integer = iSubs(iSubTotal)
                    If iPickUpCode > imMaxFields Then
                        Try
                            iPickUpCode = imMyReportSubtotals(iPickUpCode - (imMaxFields + 1))
                        Catch
                        End Try
                    End If
                    ' The label is "ST", the subtotal number, the short field name, and then
                    ' sXAPPDescription with the full field name and its trailing space removed.
                    Dim sDescChk As String = "ST" & iSubTotal & " " & saShortFName(iPickUpCode) & " " & sXAPPDescription.Replace(saFName(iSubs(iSubTotal)) & " ", "")
                    ' The row kind is ST1 to ST5, taken from iSection - 3. The ID count is
                    ' formatted with thousands separators.
                    psubExportReportFormat(sDescChk, sAmount, sGainLoss, sAccumulated, sBalance, Format(iaIDCount(iSection), "#,##0"), "ST" & (iSection - 3), "")
                    If bmReportDetail = True Then
                        ' In detail mode an empty "Z" row follows each subtotal, separating it
                        ' from the next group's detail rows.
                        psubExportReportFormat("", "", "", "", "", "", "Z", "")
                    End If
                Case 10
                    If iFormat = "$" Then
                        psubExportReportFormat("Total Report", sAmount, sGainLoss, sAccumulated, sBalance, Format(iaIDCount(iSection), "#,##0"), "T", "")
                    End If
            End Select
        End If

        ' Default layout is description width 46 and money columns 13. A section amount over
        ' 99,999,999.99 moves the description in by 8 and widens each money column by 2, giving
        ' L38/R15. The same happens above 9,999,999.99 in portrait with a font larger than 11. The
        ' next tier removes 12 more and adds 4, giving L26/R19.
        Dim iStart As Integer = 46
        Dim iFinish As Integer = 13
        If daTotals(iSection, 1) > 99999999.99D Or (modFontSize > 11 And daTotals(iSection, 1) > 9999999.99 And bmLandscape = False) Then
            ' bColumnsShifted is only ever set to True here and is left as it is otherwise.
            bColumnsShifted = True
            iStart = iStart - 8
            iFinish = iFinish + 2
            If daTotals(iSection, 1) > 999999999.99D Or (modFontSize > 11 And daTotals(iSection, 1) > 99999999.99 And bmLandscape = False) Then
                iStart = iStart - 12
                iFinish = iFinish + 4
            End If
        End If

        Dim sStart As String = "L" & iStart
        Dim sfinish As String = "R" & iFinish

        ' Fixed tokens set the other widths: begin date and disposed 9, method 2, term and to-go
        ' 5. The money values are trimmed so the width token alone controls alignment.
        Dim sLine As String = sStart & LB & sDesc & LB & "R9" & LB & sBegin & LB & "R2" & LB & sMethod _
                            & LB & sfinish & LB & Trim(sAmount) & LB & sfinish & LB & Trim(sGainLoss) _
                            & LB & sfinish & LB & Trim(sAccumulated) _
                            & LB & sfinish & LB & Trim(sBalance) _
                            & LB & "R5" & LB & Trim(sTerm) _
                            & LB & "R5" & LB & Trim(sTogo) _
                            & LB & "R9" & LB & sDisposed
        ' Section 1 defines the column headers. In detail mode with notes shown, a wide "Notes"
        ' column (L150) is added at the end.
        If iSection = 1 Then
            If bDisplayNotes = True And bmReportDetail = True Then
                MLVColumns.Add(sLine & LB & "L150" & LB & "Notes")
            Else
                MLVColumns.Add(sLine)
            End If
        ElseIf iSection <> 3 Or (iSection = 3 And bmReportDetail = True) Then
            If iSection > 3 And iSection < 10 Then
                ' Subtotal rows (sections 4 to 9) get their level number and cmHalfRow in front,
                ' so level 1 starts with "1".
                sDesc = (iSection - 3) & cmHalfRow & sDesc
            End If
            If iSection = 3 And bDisplayNotes = True Then
                ' Detail rows carry the current record's notes as one more field after the
                ' disposed date.
                sDisposed = sDisposed & cmChar & smmodIDNotesForOneId
            End If
            MLV.Add(sDesc & cmChar _
                  & sBegin & cmChar & sMethod _
                  & cmChar & Trim(sAmount) _
                  & cmChar & Trim(sGainLoss) _
                  & cmChar & Trim(sAccumulated) _
                  & cmChar & Trim(sBalance) _
                  & cmChar & Trim(sTerm) _
                  & cmChar & Trim(sTogo) _
                  & cmChar & sDisposed)
        End If
        ' The layout line is returned even when no row was added to MLV.
        Return sLine
    End Function

    ''' <summary>
    ''' Builds dollar-weighted term and to-go sums for one record in section 3, then adds them to
    ''' sections 4 to 10. Column 10 collects weights and column 8 weight times term; columns 11 and
    ''' 9 do the same for to-go. Example: value 4 of -12,000, value 5 of 2,000 and term 60 give
    ''' weight 10,000 and product 600,000.
    ''' </summary>
    Private Sub psubAddDollarWeighted()
        daTotals(3, 8) = modfunSamDec(4)
        ' Negative amounts are made positive, so a credit weighs the same as a debit of equal
        ' size.
        If daTotals(3, 8) < 0 Then daTotals(3, 8) *= -1
        Dim decRecords As Decimal
        ' A zero term zeroes both the product and section 3's weight, so the record adds nothing
        ' to the average.
        If modfunSamDec(7) <> 0 Then
            daTotals(3, 10) += daTotals(3, 8) - modfunSamDec(5)
            daTotals(3, 8) = (daTotals(3, 8) - modfunSamDec(5)) * modfunSamDec(7)
        Else
            daTotals(3, 10) = 0
            daTotals(3, 8) = 0
        End If
        decRecords = modfunSamDec(28)
        ' A negative to-go count is clamped to zero, which then zeroes that record's to-go weight
        ' and product.
        If decRecords < 0 Then decRecords = 0
        daTotals(3, 9) = modfunSamDec(26)
        If daTotals(3, 9) < 0 Then daTotals(3, 9) *= -1
        If decRecords <> 0 Then
            daTotals(3, 11) += daTotals(3, 9) - modfunSamDec(5)
            daTotals(3, 9) = (daTotals(3, 9) - modfunSamDec(5)) * decRecords
        Else
            daTotals(3, 11) = 0
            daTotals(3, 9) = 0
        End If

        Dim lx As Decimal
        ' Rolls this record's section 3 figures into every subtotal level and the grand total
        ' (sections 4 to 10).
        For lx = 4 To 10
            daTotals(lx, 8) += daTotals(3, 8)
            daTotals(lx, 9) += daTotals(3, 9)
            daTotals(lx, 10) += daTotals(3, 10)
            daTotals(lx, 11) += daTotals(3, 11)
        Next
    End Sub

    ''' <summary>
    ''' Weighted average term = product sum / weight sum, rounded to a whole number by "##0". From
    ''' the example above, 600,000 / 10,000 prints "60". When either sum is zero it returns "0".
    ''' </summary>
    Private Function pfunWeightedTerm() As String
        pfunWeightedTerm = "0"
        If daTotals(iSection, 8) <> 0 And daTotals(iSection, 10) <> 0 Then
            Try
                pfunWeightedTerm = Format(daTotals(iSection, 8) / daTotals(iSection, 10), "##0")
            Catch
                pfunWeightedTerm = "0"
            End Try
        End If
    End Function

    ''' <summary>
    ''' Same as the weighted term, using columns 9 (product) and 11 (weight) for the remaining
    ''' months.
    ''' </summary>
    Private Function pfunWeightedToGo() As String
        pfunWeightedToGo = "0"
        If daTotals(iSection, 9) <> 0 And daTotals(iSection, 11) <> 0 Then
            Try
                pfunWeightedToGo = Format(daTotals(iSection, 9) / daTotals(iSection, 11), "##0")
            Catch
                pfunWeightedToGo = "0"
            End Try
        End If
    End Function

    ''' <summary>
    ''' Writes the title block: the header line, the report name with page number, an optional
    ''' reversal message and, when iDo &gt; 0, the period line. The on-screen title text is built
    ''' alongside in MLVText.
    ''' </summary>
    Private Sub psubTitle(ByVal iDo As Integer)
        smReportViewBigTitle = ""
        Try 'Siren Server not handle ":"? in custom folder name - or do we need QMark in client
            ' The big title is the text before the first colon, or the whole title if there is
            ' none.
            smReportViewBigTitle = Split(smReportTitle, ":", -1, CompareMethod.Text)(0)
            If bEOM Then smReportViewBigTitle &= " - " & sShortReportName
        Catch ex As Exception
        End Try
        If iDo > 0 Then
            salLines.Add(cmLineOne)
        Else
            salLines.Add(cmLineOne)
        End If

        'CR17219
        Dim sRepName As String
        ' Joins short name and title, then removes "Listing for". Example: "Listing" and "Dept 10"
        ' become "Dept 10".
        sRepName = sShortReportName & " for " & smReportTitle
        Dim sValidate As String = Trim(sRepName.Replace("Listing for", ""))
        sRepName = sValidate

        'END   CR17219

        Dim sValidateShortRepName = sShortReportName
        ' When the title already starts with the short name (case ignored), the title is used
        ' alone so the name is not repeated. Example: short name "Trial Balance" with title "Trial
        ' Balance Report: X" gives "Trial Balance Report: X".
        If Len(sValidateShortRepName) > 0 AndAlso Len(sValidateShortRepName) < Len(smReportTitle) Then
            If UCase(sValidateShortRepName) = UCase(smReportTitle.Substring(0, Len(sShortReportName))) Then
                sRepName = smReportTitle
            End If

        End If
        If bCreateMultipleExportRecords = True Or bAuditReport = True Then
            sRepName = sRepName.Replace("Trial Balance for ", "").Replace("Trial Balance Report: ", "")
        End If
        ' The screen text gets the full name, while the printed line below may be cut.
        MLVText &= (sRepName & smFeed)

        ' In portrait, the printed name is cut to 112 characters so the page number added next
        ' still fits.
        If bmLandscape = False Then
            If Len(sRepName) > 112 Then
                sRepName = sRepName.Substring(0, 112)
            End If
        End If

        salLines.Add(sRepName & cmPageNumber)
        If bmReverseJournal Then
            MLVText &= (modfunJVReversalMessage() & smFeed)
            salLines.Add(modfunJVReversalMessage)
        End If
        ' iDo is passed on unchanged, and the value 2 switches the period wording to debits and
        ' credits.
        If iDo > 0 AndAlso bAuditReport = False Then
            Dim sPeriodDescription As String = pfunGetThisPeriodDescription(iDo)
            salLines.Add(sPeriodDescription)
            MLVText &= sPeriodDescription & smFeed
        End If

    End Sub

    ''' <summary>
    ''' Describes the period covered. The print dates are read as a two-digit month at position 0
    ''' and a four-digit year at position 6, so each must be at least 10 characters.
    ''' </summary>
    Private Function pfunGetThisPeriodDescription(ByVal iam As Integer) As String
        Dim sReturn As String = ""
        Dim sDateBegin As String = modFunGetAlphaFullMonth(saDatesPrint(1, 1).Substring(0, 2)) & ", " & saDatesPrint(1, 1).Substring(6, 4)
        Dim sDateEnd As String = modFunGetAlphaFullMonth(saDatesPrint(1, 2).Substring(0, 2)) & ", " & saDatesPrint(1, 2).Substring(6, 4)
        Dim sCalculated As String = "Calculated " & modAmoType & " is for "
        If iam = 2 Then
            sCalculated = "Debits & Credits represent "
        End If
        ' The month count is one more than modCalcTime returns. A count of exactly 1 gives the
        ' singular "month" and leaves out the "through" end date.
        Dim lTotalAmoMonths As Long = modCalcTime(modGetDate(saDatesPrint(1, 1), True), modGetDate(saDatesPrint(1, 2), True), 1) + 1
        Dim sMonthCount As String = " month"
        If lTotalAmoMonths <> 1 Then sMonthCount &= "s"
        sMonthCount &= ": "
        sReturn = sCalculated & lTotalAmoMonths & sMonthCount & sDateBegin
        If lTotalAmoMonths <> 1 Then
            sReturn &= "  through  " & sDateEnd
        End If
        ' Export and audit-recap reports replace the whole sentence, using iExportCalculateMonths
        ' for the month count instead of the count worked out above.
        If bCreateMultipleExportRecords = True Or bAuditRecapWasTrue = True Or bAuditRecapDetail = True Then
            sReturn = "Sub and Grand Total "
            Dim saLastToken As String = "calculated"
            If bAuditRecapWasTrue = True Or bAuditRecapDetail = True Then
                ' For audit recaps, the recap text takes the place of "calculated". Recap detail
                ' also drops the "Sub and Grand Total" prefix.
                saLastToken = bMixedRecapStuff
                If bAuditRecapDetail = True Then sReturn = ""
            End If
            ' Matrix output drops the prefix and describes monthly columns instead of field 24.
            If bIsOutputMatrix Then sReturn = ""
            If bIsOutputMatrix = False Then
                sReturn &= saFName(24) & " is "
            Else
                sReturn &= "Monthly columns are "
            End If
            sReturn &= saLastToken & " " & modAmoType & " for " & iExportCalculateMonths & modfunPlural(iExportCalculateMonths, " month", " months") & " from " & sDateBegin & " thru " & sDateEnd
        End If
        Return sReturn
    End Function

    ''' <summary>
    ''' Adds the end-of-report notes for the current section: salvage, dollar weighting, calculation
    ''' methods or the expansion warning, and the MyReport sort fields.
    ''' </summary>
    Private Sub psubEndOfTrial()
        Dim ix As Integer = 0
        ' The salvage note appears only when the section has salvage (column 2) and the report is
        ' not a multi-record export.
        If daTotals(iSection, 2) <> 0 AndAlso bCreateMultipleExportRecords = False Then
            salLines.Add(" ")
            salLines.Add("Salvage is a memo item.  " & saShortFName(26) & " includes Salvage.")
        End If
        If bWasFileExpanded = False Then
            If bCreateMultipleExportRecords = False Then
                Dim sDollarWeighted As String = ""
                ' The weighting note appears only when weighted term products exist (column 8 >
                ' 0).
                If daTotals(iSection, 8) > 0 Then
                    sDollarWeighted = "At Sub and Grand Total levels, Term and ToGo are $Dollar weighted averages"
                    If daTotals(iSection, 2) <> 0 Then
                        sDollarWeighted &= " (Weighting excludes Salvage)."
                    Else
                        sDollarWeighted &= "."
                    End If
                    salLines.Add(sDollarWeighted)
                End If

                salLines.Add(" ")
                salLines.Add("Records comprising this report use the following (M) Calculation Method(s):")

                Dim iW As Integer = 0
                Dim sMethod As String = Nothing
                ' daWorker(1..8) holds how many records use each calculation method. Only methods
                ' used at least once are listed, each with its count.
                For iW = 1 To 8
                    If daWorker(iW) > 0 Then
                        Select Case iW
                            Case 1
                                sMethod = "1=Straight Line"
                            Case 2
                                sMethod = "2=Sum of the Years Digits"
                            Case 3
                                sMethod = "3=Date to Date, interim months are actual days"
                            Case 4
                                sMethod = "4=Take entire " & saFName(4) & " with nothing to This Period"
                            Case 5
                                sMethod = "5=No Calculations - use figures you entered"
                            Case 6
                                sMethod = "6=Units consumed each month"
                            Case 7
                                sMethod = "7=Date to date, interim months are constant average"
                            Case 8
                                sMethod = "8=Units consumed each month from a Units table"
                        End Select
                        sMethod &= " count: " & CInt(daWorker(iW))
                        salLines.Add(sMethod)
                    End If
                Next iW
            End If
        Else
            salLines.Add(" ")
            salLines.Add("This report is comprised of Allocating records which have been expanded to Recipient general ledger accounts.")
            salLines.Add("The expansion procedure creates multiple records, one for each recipient, per record.")
            salLines.Add("As such, some report totals have not been provided because they would be inflated due to an increased record count.")
        End If

        ' Each MyReport option is a run of two-digit field numbers. For example, "0412" lists
        ' field names 4 and 12. A bad pair stops the listing for that option, and the lines
        ' already added stay.
        If bmMyReportsIsActive = True Then
            If Trim(smMyReportOptions(1)) <> "" Then
                Try
                    salLines.Add(" ")
                    salLines.Add("MyReport sorted records by:")
                    Dim iLen As Integer = Len(smMyReportOptions(1))
                    ix = 1
                    Do While ix <= iLen
                        salLines.Add(saFName(CInt(smMyReportOptions(1).Substring(ix - 1, 2))))
                        ix += 2
                    Loop
                Catch
                End Try
            End If

            If Trim(smMyReportOptions(0)) <> "" Then
                Try
                    salLines.Add(" ")
                    salLines.Add("MyReport sorted records by and created Subtotals for:")
                    Dim iLen As Integer = Len(smMyReportOptions(0))
                    ix = 1
                    Do While ix <= iLen
                        salLines.Add(saFName(CInt(smMyReportOptions(0).Substring(ix - 1, 2))))
                        ix += 2
                    Loop
                Catch
                End Try
            End If
        End If

        ' Filter notes must come before the report format block, which ends the trailer.
        psubOmitSearchFields(bEOM)
        psubReportFormat()
    End Sub

    ''' <summary>
    ''' Lists the filters records had to pass: MySubtotal fields, date ranges, notes rules and field
    ''' criteria. It runs only when the argument is False and the application code does not start
    ''' with "U".
    ''' </summary>
    Private Sub psubOmitSearchFields(ByVal bTrueOrFalse As Boolean)

        If bTrueOrFalse = False And smAPPU.Substring(0, 1) <> "U" Then
            Dim index As Integer = 0
            Dim sTempValue As String = Nothing
            salLines.Add(" ")
            If bmMySubtotals = True Then
                Try
                    ' The text box holds comma-separated field numbers. If any entry is not
                    ' numeric, the raw text is printed on one line instead.
                    Dim sTempArray As String() = Split(Me.TBoxMySubtotals.Text, ",", -1, CompareMethod.Text)
                    Dim ix As Integer = 0
                    ' The singular or plural word is chosen from the length of smMySubtotalFields
                    ' minus one, not from how many entries the text box holds.
                    salLines.Add("MySubtotal " & modfunPlural(Len(smMySubtotalFields) - 1, "Field", "Fields") & ":")
                    For ix = 0 To UBound(sTempArray)
                        salLines.Add("Field " & sTempArray(ix) & "  " & saFName(CInt(sTempArray(ix))))
                    Next
                Catch ex As Exception
                    salLines.Add("MySubtotal " & modfunPlural(Len(smMySubtotalFields) - 1, "Field", "Fields") & ": " & Me.TBoxMySubtotals.Text)
                End Try
            End If
            salLines.Add("Records comprising this report met the following date field tests:")
            salLines.Add("Begin Date range: From " & tboxAcqFrom.Text & " Through " & tboxAcqThru.Text)
            salLines.Add("Review/Maturity Date range: From " & tboxReviewFrom.Text & " Through " & tboxReviewThru.Text)
            salLines.Add("Alternate Begin Date range: From " & tboxAltBeginFrom.Text & " Through " & tboxAltBeginThru.Text)
            salLines.Add("Take Prior Thru Date range: From " & tboxTakePriorFrom.Text & " Through " & tboxTakePriorThru.Text)
            ' The disposal date range is shown only for subapplication "FXQ".
            If smAPPSubU = "FXQ" Then
                salLines.Add("Disposal Date range: From " & tboxDisposedFrom.Text & " Through " & tboxDisposedThru.Text)
            End If

            If bOnlyIncludeNotes = True Then
                salLines.Add(" ")
                salLines.Add("Records comprising this report had to have Notes")
            End If
            If bOnlyIncludeNotes = True Or bDisplayNotes = True Then
                If bmNotesDoesNotEqualHistoryMonth Then salLines.Add("Bear in mind, a corresponding Notes File could not be found for the selected History month so reporting is based on current Notes.")
                salLines.Add("Notes are from the " & smmodIDNotesFileDate)
            End If

            If iFieldsToSearch <> 0 Then
                Dim bEnrollRecords As Boolean = False
                Dim lSearch As Integer = 0
                ' For each field from iMin to iMax with a stored value, the criteria are listed
                ' under the field number and name. The explanatory header is printed once, before
                ' the first field.
                For lSearch = iMin To iMax
                    If saFValues(lSearch) <> Nothing Then
                        sTempValue = saFValues(lSearch)
                        ' Every copy of smFeed's second character is removed first, and the value
                        ' is then split on its first character. For example, "A", sep1, sep2, "B"
                        ' becomes "A", sep1, "B", giving criteria "A" and "B".
                        Do While InStr(sTempValue, smFeed.Substring(1, 1), CompareMethod.Text) > 0
                            index = InStr(sTempValue, smFeed.Substring(1, 1), CompareMethod.Text)

                            If Len(sTempValue) > index Then
                                sTempValue = sTempValue.Substring(0, index - 1) & sTempValue.Substring(index)
                            Else
                                sTempValue = sTempValue.Substring(0, index - 1)
                            End If
                        Loop
                        Dim saCriteria() As String = Split(sTempValue, smFeed.Substring(0, 1))
                        If UBound(saCriteria) >= 0 Then
                            If bEnrollRecords = False Then
                                salLines.Add(" ")
                                salLines.Add("Records comprising this report also met the following Field Filters: (# indicates partial field value test using #Start.Length)")
                                salLines.Add("Field equaled, was >greater than or <less than value.  ?Contained value.  -Excluded because: Alpha contained value, Numeric equaled value.")
                                bEnrollRecords = True
                            End If

                            salLines.Add("Field " & lSearch & " " & saFName(lSearch))

                            ' Empty pieces from adjacent or trailing separators are skipped.
                            For index = 0 To UBound(saCriteria)
                                If saCriteria(index) <> "" Then
                                    salLines.Add(saCriteria(index))
                                End If
                            Next

                        End If

                    End If

                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Closes the trailer with the ID range and count, the report format, and where the records
    ''' came from.
    ''' </summary>
    Private Sub psubReportFormat()
        If alIDs.Count > 0 And bAuditRecap = False And smAPPU.Substring(0, 1) <> "U" Then
            salLines.Add(" ")
            ' A monthly reconciliation report prints only its title here and returns early,
            ' skipping the ID lines and the format line.
            If bHistoryReconIsMonthly = True Then
                salLines.Add("Reconciliation Report")
                Return
            End If

            Dim lLowestID, lHighestID As Long
            Try
                ' The first and last list entries are shown as lowest and highest ID, which holds
                ' only if alIDs is in ascending order.
                lLowestID = CType(alIDs.Item(0), Long)
                lHighestID = CType(alIDs.Item(alIDs.Count - 1), Long)
                salLines.Add("Records comprising this report represent:")
                salLines.Add("ID Range: Lowest ID = " & lLowestID & "   Highest ID = " & lHighestID)
            Catch
            End Try
            ' Unless this is a multi-record export, expanded records are subtracted, so the count
            ' matches the original IDs.
            Dim ldName As Decimal = alIDs.Count
            If bCreateMultipleExportRecords = False Then ldName -= iExpandedRecords
            salLines.Add("ID Count = " & ldName)
        End If
        salLines.Add(" ")
        salLines.Add("Report Format: " & sReportFormat)
        If bEOM = True Then salLines.Add("Monthly Posting Report")

        If smAPPU.Substring(0, 1) <> "U" Then
            If bAuditRecapWasTrue = False And bAuditRecapDetail = False Then
                If Trim(sHistoryFileName) <> "" Then
                    ' The history month and year are read from the calc-from box using the same
                    ' month-at-0, year-at-6 layout as the print dates.
                    salLines.Add("Comprised of History records supporting Monthly Posting for " & modFunGetAlphaFullMonth(tboxCalcFrom.Text.Substring(0, 2)) & ", " & tboxCalcFrom.Text.Substring(6, 4) & " in file:")
                    salLines.Add(sHistoryFileName)
                ElseIf bmCreateHistory = True Then 'inventory copying old to new
                    salLines.Add("Comprised of Master File records")
                End If
            Else
                salLines.Add("Comprised of History File records.")
            End If

        End If
    End Sub
End Class
