' Builds the lines of a tabular report one section at a time, both as text lines in salLines and
' as desktop rows in MLV, with optional export records and grapher records in alGraph. psubTBDIS
' takes a section number (1 heading, 2 blank, 3 detail, 4 to 8 subtotal levels, 10 grand total)
' and stores it in the shared iSection, which pfunTBTAGFormat and psubTPDISTotals then read.
' Subtotal and grand total sections produce their totals lines through psubTPDISTotals.
' pfunTBTAGFormat turns one set of column values into a layout string of width codes and values
' joined by LB, and adds the matching desktop row as a side effect. Form-level state such as
' daTotals, iaIDCount, samRecord, sGrapher, sXAPPDescription and bColumnsShifted carries values
' between calls, so iSection must be set before any formatting runs.
Partial Public Class FormReport
    Inherits MasterForm

    'FUNCTIONAL DESCRIPTION: FUNCTION pfunTBTAGFormat FORMATS THE REPORT LINES
    Private Function pfunTBTAGFormat(iFormat As String,
sDesc As String,
    sBegin As String,
    sMethod As String,
    sAmount As String,
    sTag As String,
    sLocation As String,
    sBalance As String,
    sTerm As String,
    sTogo As String,
    sReview As String) As String
        ' FUNCTIONAL DESCRIPTION: PFUNTBTAGFORMAT IS THE REPORT FORMATTER FOR THE TBTAG REPORTS.  IT FORMATS THE REPORT LINE AND THE DESKTOP LINE.

        Dim sReport As String

        ' The "^^Alt" marker is replaced by an indented fixed label, and the field name from
        ' saFName(4) is added only when an amount was passed; any other description over 70
        ' characters is cut to its first 70.
        If sDesc = "^^Alt" Then
            sDesc = "     Alternate Begin Date"
            If Trim(sAmount) <> "" Then
                sDesc &= ", " & saFName(4) & ", Term"
            End If
        ElseIf Len(sDesc) > 70 Then
            sDesc = sDesc.Substring(0, 70)
        End If

        ' Fixes the width of the date, term and to-go columns: 10 for the two dates and 4 for term
        ' and to-go.
        sBegin = modFormatLeft(sBegin, 10)
        sTerm = modFormatRight(sTerm, 4)
        sTogo = modFormatRight(sTogo, 4)
        sReview = modFormatLeft(sReview, 10)

        ' For text rows such as headings, the amount and balance strings passed in are used. For
        ' "$" rows those arguments are ignored, and the figures come from columns 1 and 7 of
        ' daTotals for the current section.
        If iFormat <> "$" Then
            sAmount = modFormatRight(sAmount, 13)
            sTag = modFormatLeft(sTag, 15)
            sLocation = modFormatLeft(sLocation, 15)
            sBalance = modFormatRight(sBalance, 13)
        Else
            sAmount = modFieldRight(daTotals(iSection, 1), 13)
            sTag = modFormatLeft(sTag, 15)
            sLocation = modFormatLeft(sLocation, 15)
            sBalance = modFieldRight(daTotals(iSection, 7), 13)
        End If

        ' Writes at most one export record per call, and the record type depends on the section.
        ' Headings use "C" with "RecordCount" as the count column, detail uses "R", subtotals use
        ' "ST1" to "ST5", and the grand total uses "T".
        If cbExportReport.Checked Then
            Select Case iSection
                Case 1   'heading
                    Dim sUse As String
                    sUse = sDesc
                    ' A blank heading description would leave the export column unnamed, so
                    ' "Description" is used instead.
                    If Trim(sUse) = "" Then
                        sUse = "Description"
                    End If
                    psubExportReportFormat(sUse, sAmount, sTag, sLocation, sBalance, "RecordCount", "C", "")

                Case 3    'detail
                    ' In section 3, only "$" rows are exported, and only when detail is shown.
                    ' Text rows such as alternate-date lines are not exported.
                    If iFormat = "$" Then
                        If bmReportDetail Then
                            psubExportReportFormat(sDesc, sAmount, sTag, sLocation, sBalance,
                                                "", "R", sExportCalcDate)
                        End If
                    End If
                Case 4, 5, 6, 7, 8   'sts
                    If iFormat = "$" Then
                        Dim iSubtotalOccurance As Integer
                        ' iSubs(iSubTotal) selects the subtotal field. Values above imMaxFields
                        ' index imMyReportSubtotals with an offset of imMaxFields + 1; for
                        ' example, with imMaxFields = 30 a value of 33 reads entry 2. If that
                        ' lookup fails, the unmapped value is kept.
                        iSubtotalOccurance = iSubs(iSubTotal)
                        If iSubtotalOccurance > imMaxFields Then
                            Try
                                iSubtotalOccurance = imMyReportSubtotals(iSubtotalOccurance - (imMaxFields + 1))
                            Catch
                            End Try
                        End If
                        Dim sSubtotalType As String
                        ' The label is "ST", the level number, the short field name, and then
                        ' sXAPPDescription with its leading field name removed. psubTBDIS sets
                        ' sXAPPDescription for the same subtotal before its totals are formatted.
                        sSubtotalType = "ST" & iSubTotal & " " & saShortFName(iSubtotalOccurance) & " " &
                                    sXAPPDescription.Replace(saFName(iSubs(iSubTotal)) & " ", "")
                        ' The record type is "ST" plus iSection - 3, so sections 4 to 8 give "ST1"
                        ' to "ST5". The record count is formatted with thousands separators.
                        psubExportReportFormat(sSubtotalType, sAmount, sTag, sLocation, sBalance,
                                           Format(iaIDCount(iSection), "#,##0"), "ST" & iSection - 3, sExportCalcDate)
                        ' When detail is shown, an empty "Z" record follows each subtotal record
                        ' in the export.
                        If bmReportDetail Then
                            psubExportReportFormat("", "", "", "", "", "", "Z", "")
                        End If
                    End If

                Case 10     'total
                    If iFormat = "$" Then
                        psubExportReportFormat("Total Report", sAmount, sTag, sLocation, sBalance,
                                            Format(iaIDCount(iSection), "#,##0"), "T", "")
                    End If
            End Select
        End If

        'MAXIMIZE VIEWING OF DATA
        Dim iDescLen As Integer
        ' Default widths are 38 for the description and 13 for the amount and balance columns.
        ' They are narrowed or widened below when totals are large.
        iDescLen = 38
        Dim iRVWidth As Integer
        iRVWidth = 13

        Dim DWhatTotalShouldBeToFitWithinRVWidth As Decimal = 99999999.99D
        ' And binds tighter than Or, so the shift happens when the total exceeds 99,999,999.99, or
        ' when it exceeds 9,999,999.99 with a font above 11 in portrait. For example, 12,000,000
        ' at font 12 in portrait gives a description width of 30 and amount width of 15.
        ' bColumnsShifted stays set so the grand total section can print a note.
        If daTotals(iSection, 1) > DWhatTotalShouldBeToFitWithinRVWidth Or CDbl(daTotals(iSection, 1)) > 9999999.99# And modFontSize > 11 And Not bmLandscape Then
            bColumnsShifted = True
            iDescLen = iDescLen - 8
            iRVWidth = iRVWidth + 2

            DWhatTotalShouldBeToFitWithinRVWidth = 999999999.99D
            ' This is a second step with a ten times larger limit. A total over 999,999,999.99, or
            ' over 99,999,999.99 with a large font in portrait, ends at a description width of 18
            ' and amount width of 19.
            If daTotals(iSection, 1) > DWhatTotalShouldBeToFitWithinRVWidth Or CDbl(daTotals(iSection, 1)) > 99999999.99# And modFontSize > 11 And Not bmLandscape Then
                iDescLen = iDescLen - 12
                iRVWidth = iRVWidth + 4
            End If
        End If

        ' The layout string alternates a code of a letter plus a width with the value for that
        ' column, all joined by LB. The same computed widths are used for both the amount and
        ' balance columns, so they stay aligned.
        Dim sDescLen As String = "L" & iDescLen
        Dim sRVWidthForAmountHeadings As String = "R" & iRVWidth
        sReport = sDescLen &
                LB & sDesc &
                LB & "R9" &
                LB & sBegin &
                LB & "R2" &
                LB & sMethod &
                LB & sRVWidthForAmountHeadings &
                LB & Trim(sAmount) &
                LB & "L18" &
                LB & Trim(sTag) &
                LB & "L18" &
                LB & Trim(sLocation) &
                LB & sRVWidthForAmountHeadings &
                LB & Trim(sBalance) &
                LB & "R5" &
                LB & Trim(sTerm) &
                LB & "R4" &
                LB & Trim(sTogo) &
                LB & "R9" &
                LB & sReview

        'DESKTOP OUTPUT
        If iSection = 1 Then
            ' The heading row goes to MLVColumns instead of MLV. An extra Notes column of width
            ' 150 is added only when notes and detail are both on.
            If bDisplayNotes And
                bmReportDetail Then
                MLVColumns.Add(sReport &
                    LB & "L150" &
                    LB & "Notes")
            Else
                MLVColumns.Add(sReport)
            End If
        ElseIf iSection <> 3 Or (iSection = 3 And bmReportDetail) Then
            ' Subtotal rows (sections 4 to 8) are prefixed with their level, 1 to 5, and
            ' cmHalfRow.
            If iSection > 3 And iSection < 10 Then
                sDesc = iSection - 3 & cmHalfRow & sDesc
            End If
            ' Notes for the current record are added as an extra desktop field after the review
            ' column, on detail rows only.
            If iSection = 3 And bDisplayNotes Then

                sReview &= cmChar & smmodIDNotesForOneId

            End If
            ' Desktop fields are joined with cmChar in the same column order as the layout string.
            ' Amount-type fields are trimmed of their padding.
            MLV.Add(sDesc _
                    & cmChar & sBegin _
                    & cmChar & sMethod _
                    & cmChar & Trim(sAmount) _
                    & cmChar & Trim(sTag) _
                    & cmChar & Trim(sLocation) _
                    & cmChar & Trim(sBalance) _
                    & cmChar & Trim(sTerm) _
                    & cmChar & Trim(sTogo) _
                    & cmChar & sReview)
        End If
        ' Returns the layout string; the desktop row has already been added above.
        Return sReport
    End Function

    'FUNCTIONAL DESCRIPTION: THIS SUB CREATES THE CONTENT OF THE REPORT SECTIONS
    Private Sub psubTBDIS(ByVal iAmSection As Integer)
        ' FUNCTIONAL DESCRIPTION: PSUBTBDIS CONTROLS THE CREATION OF THE CONTENT OF THE REPORT.

        iSection = iAmSection
        Dim iIDsInGroup As Integer
        Dim iArrayPosition As Integer
        Select Case iSection
            Case 1
                ' The heading section resets sGrapher through the end-of-call clear, so the
                ' grapher header starts empty here.
                imRVWidthReportNumber = 10
                bSaveGrapher = False 'dont do header for grapher
                psubTitle(0)
                Dim sLevel1Value As String = "ID)          " & saShortFName(1)
                Dim sLevel1Value2 As String = saShortFName(3) 'cost
                Dim sMethod As String = "M"
                Dim sTermHeading As String = "Term"
                Dim sToGoHeading As String = "ToGo"
                Dim sDisposedHeading As String = "Disposed"

                ' When sDo(3) is "0", the column headings are blanked and the last heading becomes
                ' " Totals Only".
                If sDo(3) = "0" Then
                    sLevel1Value = " "
                    sLevel1Value2 = " "
                    sMethod = " "
                    sTermHeading = " "
                    sToGoHeading = " "
                    sDisposedHeading = " Totals Only"
                End If

                ' CREATE GRAPHER COLUMN MAJOR NAMES FOR 1 SUBTOTAL
                If iSubs(1) = 0 Then
                    bSaveGrapher = False
                Else
                    ' The grapher header holds "C", then the first subtotal field name, then later
                    ' subtotal names separated by "\" from index 2 + iFirstSTReducer through 5,
                    ' skipping unused levels, followed by fixed column names.
                    bSaveGrapher = True
                    sGrapher &= "C" & cmChar & saFName(iSubs(1))
                    For iTemp As Integer = 2 + iFirstSTReducer To 5
                        If iSubs(iTemp) <> 0 Then
                            sGrapher &= "\" & saFName(iSubs(iTemp))
                        End If
                    Next
                    ' NOW THAT ARE THROUGH MAKING LEVEL DESCRIPTIONS, SO PUT THE MEAT OF THE DESCRIPTION IN THE LEVEL AND...
                    sGrapher &= cmChar & "More Desc"
                    sGrapher &= cmChar & "Count "
                    sGrapher &= cmChar & saShortFName(4)
                    sGrapher &= cmChar & "Gain -Loss"
                    sGrapher &= cmChar & saShortFName(25)
                    sGrapher &= cmChar & saShortFName(26)
                End If

                ' The underline marker is added only when detail lines follow.
                If bmReportDetail Then
                    salLines.Add("<Underline>")
                End If

                sLine = pfunTPDISFormat("Text",
                                sLevel1Value,
                                sLevel1Value2,
                                sMethod,
                                saShortFName(4), saShortFName(22), saShortFName(25), saShortFName(26),
                                sTermHeading,
                                sToGoHeading,
                                sDisposedHeading)


                salLines.Add(sLine)
                ' One format letter per report column, ten entries in all.
                smPopulateExcelWithColorColumnFormats = "A,D,A,M,M,M,M,N,N,D"

            Case 2 'blank
            Case 3                          'print detail line
                ' Operator precedence makes the last part (sDo(3) <> "0" And iSubs(1) <> 0) Or
                ' iSubs(2) <> 0. A blank separator line goes before a record whose level-one group
                ' count is 1, when the report holds more than one record.
                If iaIDCount(4) = 1 _
                    AndAlso iaIDCount(10) > 1 _
                    AndAlso (sDo(3) <> "0" _
                         And iSubs(1) <> 0 Or iSubs(2) <> 0) _
                    Then
                    Dim sRunStart As String = "Start " & saFName(iSubs(1)) & " "
                    Select Case iSubs(1)
                        Case 3, 8, 12, 18, 21 'add the ability to add more of the more important fields to go into headings
                    End Select
                    salLines.Add(" ")
                End If
                Dim sLine1stCol As String
                ' The first column holds samRecord(30), ") ", samRecord(1), and samRecord(2) when
                ' that field is not blank.
                sLine1stCol = samRecord(30) & ") " & samRecord(1)
                If Trim(samRecord(2)) <> "" Then
                    sLine1stCol &= " " & samRecord(2)
                End If
                Dim sCost As String
                sCost = samRecord(7)
                ' In VB a string equal to Nothing also matches "", so an empty, missing or
                ' single-space cost, and below salvage, prints as "0".
                If sCost = Nothing Or sCost = " " Then
                    sCost = "0"
                End If
                Dim sSalvage As String
                sSalvage = samRecord(28)
                If sSalvage = Nothing Or sSalvage = " " Then
                    sSalvage = "0"
                End If

                If bDisplayNotes = True Then
                    ' Notes are fetched once per record here and cleared after printing, so they
                    ' never carry over to the next record.
                    smmodIDNotesForOneId = modIDfunNotesGetANote(samRecord(30))
                End If

                sLine = pfunTPDISFormat("$",
                           sLine1stCol,
                           ShowAnyDate(samRecord(3)),
                           modGetSam6(),
                           " ",
                           " ",
                           " ",
                           " ",
                           sCost,
                           sSalvage,
                           ShowAnyDate(samRecord(21)))

                salLines.Add(sLine) 'print item

                ' A nonblank samRecord(18) adds an alternate begin date row under the item.
                If Trim(samRecord(18)) <> "" Then
                    Dim sLine1stCol2 As String
                    sLine1stCol2 = "^^Alt"
                    Dim dSalvage2 As Decimal
                    Try
                        ' A salvage value that cannot be converted becomes 0 instead of stopping
                        ' the report.
                        dSalvage2 = CDec(samRecord(19))
                    Catch
                        dSalvage2 = 0D
                    End Try
                    Dim sAlternateSalvage As String
                    sAlternateSalvage = modFieldRight(dSalvage2, 13)
                    Dim sAlternateTogo As String
                    sAlternateTogo = samRecord(20)

                    ' When column 3 of the detail totals is zero, the alternate salvage and to-go
                    ' values are blanked.
                    If daTotals(iSection, 3) = 0 Then
                        sAlternateSalvage = " "
                        sAlternateTogo = " "
                    End If
                    ' A zero salvage total gives a plain alternate row. Otherwise the same row
                    ' also carries the salvage amount with its label.
                    If daTotals(iSection, 2) = 0 Then
                        sLine = pfunTPDISFormat("Text",
                            sLine1stCol2,
                            ShowAnyDate(samRecord(18)),
                            " ",
                            sAlternateSalvage,
                            " ",
                            " ",
                            " ",
                            sAlternateTogo,
                            " ",
                            " ")
                        salLines.Add(sLine) 'print item
                    Else
                        sLine1stCol = modFieldRight(daTotals(iSection, 2), 13)
                        sLine = pfunTPDISFormat("Text",
                            sLine1stCol2,
                            ShowAnyDate(samRecord(18)),
                            " ",
                            sAlternateSalvage,
                            " ",
                            "123 ID Salvage:",
                            sLine1stCol,
                            sAlternateTogo,
                            " ",
                                " ")
                        salLines.Add(sLine) 'print item
                    End If
                Else
                    ' With no alternate date, a nonzero salvage total still gets its own row.
                    If daTotals(iSection, 2) <> 0 Then
                        sLine1stCol = modFieldRight(daTotals(iSection, 2), 13)
                        sLine = pfunTPDISFormat("Text",
                            " ",
                            " ",
                            " ",
                            " ",
                            " ",
                            "456 ID Salvage:",
                            sLine1stCol,
                            " ",
                            " ",
                            " ")
                        salLines.Add(sLine) 'print item
                    End If
                End If

                If bDisplayNotes = True Then
                    If Trim(smmodIDNotesForOneId) <> "" Then
                        salLines.AddRange(modIDfunNotesPrintArray(smmodIDNotesForOneId))
                    End If
                    smmodIDNotesForOneId = ""
                End If

                Dim iActionCode As Integer
                Try
                    ' A non-numeric action code becomes 0, and only codes 1 to 7 are counted in
                    ' daWorker.
                    iActionCode = CInt(modGetSam6())
                Catch
                    iActionCode = 0
                End Try
                If iActionCode > 0 And iActionCode < 8 Then
                    daWorker(iActionCode) += 1
                End If

                If cbExportReport.Checked Then
                    ' Only a 10-character value is used. Its last four characters and first two
                    ' characters are joined with "-" into the export date, and any other length
                    ' leaves it empty.
                    If Len(samRecord(23)) = 10 Then
                        sExportCalcDate = samRecord(23).Substring(6, 4) & "-" & samRecord(23).Substring(0, 2)
                    Else
                        sExportCalcDate = ""
                    End If
                End If

            Case 4, 5, 6, 7, 8                          'subtotals
                ' SOMETIMES WE ARE DealING WITH DESCRIPTIONS IMPLIED BY THE VALUE OF TH ID WHICH SHOULD NOT BE EMPTY.  THIS INCLUDES FROMAPP
                ' IN SUCH A CASE, WE DON't WANT TO include THIS implied DESCRIPTION VALUE AS SUBTOTAL IF IT HAS NO VALUE
                If iSubs(iSubTotal) > 0 Then
                    ' For a short file, a section 6 group that covers every work item and has a
                    ' break value of "<BLANK VALUE>" (ignoring case) is skipped entirely.
                    If bShortFile AndAlso iSection = 6 AndAlso iaIDCount(iSection) = alWork.Count Then
                        If UCase(Trim(sTotalBreak(iSubTotal))) = "<BLANK VALUE>" Then
                            GoTo SkipSection
                        End If
                    End If

                    Dim iSubtotalOccurance As Integer
                    iSubtotalOccurance = iSubs(iSubTotal)
                    If iSubtotalOccurance > imMaxFields Then
                        Try
                            iSubtotalOccurance = imMyReportSubtotals(iSubtotalOccurance - (imMaxFields + 1))
                        Catch
                        End Try
                    End If
                    Dim sSubNameAndData As String
                    ' sXAPPDescription stays set after this call, because the subtotal export
                    ' label in pfunTBTAGFormat reads it.
                    sSubNameAndData = qfunXApp(iSubtotalOccurance, sTotalBreak(iSubTotal))
                    sXAPPDescription = saFName(iSubs(iSubTotal)) & " " & sSubNameAndData

                    If sDo(iSection) = "0" Then
                        bSaveGrapher = False
                    Else
                        bSaveGrapher = True
                        ' The subtotal grapher record holds the level, description, break value,
                        ' count, and totals columns 1, 4, 6 and 7.
                        sGrapher = iSubTotal & cmChar & sSubNameAndData & cmChar & sTotalBreak(iSubTotal) & cmChar & Format(iaIDCount(iSection), "#,##0")
                        sGrapher &= cmChar & Format(daTotals(iSection, 1), "#,##0.00")
                        sGrapher &= cmChar & Format(daTotals(iSection, 4), "#,##0.00")
                        sGrapher &= cmChar & Format(daTotals(iSection, 6), "#,##0.00")
                        sGrapher &= cmChar & Format(daTotals(iSection, 7), "#,##0.00")
                    End If
                    Dim sTemp As String
                    sTemp = Nothing
                    ' One smdiamond is added per level, so level 2 gives two diamonds followed by
                    ' "Subtotal2:  ".
                    For iIDsInGroup = 1 To iSubTotal
                        sTemp &= smdiamond
                    Next
                    sTemp &= "Subtotal" & iSubTotal & ":  "
                    ' The totals lines come first, then the description line. The desktop gets the
                    ' description prefixed with the level and cmfullRow.
                    psubTPDISTotals(sTemp)
                    salLines.Add(sXAPPDescription)
                    MLV.Add(iSection - 3 & cmfullRow & sXAPPDescription)
                Else
                    ' A level with no subtotal field is switched off through sDo, so later checks
                    ' of this section treat it as not printed.
                    sDo(iSection) = "0"
                End If

SkipSection:
            Case 10 'total
                salLines.Add(" ")
                psubTPDISTotals("GrandTotal:  ")
                ' Lines that psubEndOfTrial adds after this count are also copied into MLVText,
                ' each followed by smFeed.
                iArrayPosition = salLines.Count
                psubEndOfTrial()
                If salLines.Count > iArrayPosition Then
                    For iIDsInGroup = iArrayPosition To salLines.Count - 1
                        MLVText &= CStr(salLines(iIDsInGroup)) & smFeed
                    Next
                End If
                If bColumnsShifted Then
                    salLines.Add(" ")
                    salLines.Add("Note:  Some column totals have shifted position to the left due to size.")
                    salLines.Add(" ")
                End If

                ' Whether a grand total grapher record is saved depends on sDo(4).
                If sDo(4) = "0" Then
                    bSaveGrapher = False
                Else
                    bSaveGrapher = True
                    sGrapher = "T" & cmChar & "Totals"
                    sGrapher &= cmChar & "Totals"
                    sGrapher &= cmChar & Format(iaIDCount(iSection), "#,##0")
                    sGrapher &= cmChar & Format(daTotals(iSection, 1), "#,##0.00")
                    sGrapher &= cmChar & Format(daTotals(iSection, 4), "#,##0.00")
                    sGrapher &= cmChar & Format(daTotals(iSection, 6), "#,##0.00")
                    sGrapher &= cmChar & Format(daTotals(iSection, 7), "#,##0.00")
                End If
        End Select

        ' A grapher record is saved only for additional reporting outside EOM, with a first
        ' subtotal, a nonblank record, and an smAPPU that does not start with "U".
        If bSaveGrapher Then
            If bmAdditionalReporting And Not bEOM Then
                If iSubs(1) <> 0 Then
                    If Not smAPPU.Substring(0, 1) = "U" Then
                        If Trim(sGrapher) <> "" Then
                            alGraph.Add(sGrapher)
                        End If
                    End If
                End If
            End If
        End If
        ' sGrapher is cleared after every call, so no section's grapher text leaks into the next
        ' one.
        sGrapher = ""
    End Sub

    'FUNCTIONAL DESCRIPTION: PSUBTPDISTOTALS PUTS THE TOTALS LINES IN THE REPORT ARRAY
    Private Sub psubTPDISTotals(ByVal sDescription As String)
        ' The count text is singular only for exactly one; for example, 1 gives "1 record for" and
        ' 5 gives "5 records for". The grand total adds " Report".
        sDescription &= iaIDCount(iSection) & " record"
        If iaIDCount(iSection) <> 1 Then
            sDescription &= "s"
        End If
        sDescription &= " for"
        Dim sLC1 As String
        ' The line prefix is "2" plus cmBox, or "3" when a salvage total exists, that is, when a
        ' second line follows.
        sLC1 = "2" & cmBox
        If daTotals(iSection, 2) <> 0 Then
            sLC1 = "3" & cmBox
        End If
        Dim sTogo As String
        sTogo = " "
        If iSection = 10 Then
            sDescription &= " Report"
            sTogo = " "
        End If

        Dim sSalvageBackUp As String
        sSalvageBackUp = ""
        ' With a nonzero salvage total, the description moves to the salvage line and the totals
        ' line is printed without it.
        If daTotals(iSection, 2) <> 0 Then
            sSalvageBackUp = sDescription
            sDescription = ""
        End If

        sLine = pfunTPDISFormat("$",
                         sDescription,
                         sTogo,
                         " ",
                         " ",
                         " ",
                         " ",
                         " ",
                         " ",
                         " ",
                         " ")
        Dim iStyle As Integer
        ' The style steps down by 4 per level: section 4 gives 16 and section 8 gives 0. Section
        ' 10 would give -8, so it is clamped to 0.
        iStyle = 16 - (iSection - 4) * 4
        If iStyle < 0 Then
            iStyle = 0
        End If

        salLines.Add(sLC1 & sLine & cmBox & iStyle)

        If daTotals(iSection, 2) <> 0 Then
            Dim sAmount As String
            ' The salvage line shows the column 2 total of daTotals with a label in the seventh
            ' column.
            sAmount = modFieldRight(daTotals(iSection, 2), 13)
            Dim sLocation As String
            sLocation = "789" & "Salvage:"
            sLine = pfunTPDISFormat("Text",
                           sSalvageBackUp,
                           " ",
                           " ",
                           " ",
                           " ",
                       sLocation,
                           sAmount,
                           " ",
                           " ",
                           " ")
            salLines.Add(sLine)
        End If

        ' A blank line closes the grand total block.
        If iSection = 10 Then
            salLines.Add(" ")
        End If

    End Sub

End Class
