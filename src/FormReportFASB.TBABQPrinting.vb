' Builds the TBA/BQ deferral trial report one section at a time, writing text rows to salLines and
' list-view rows to MLV. psubTBABQ is called with a section number: 1 for the heading, 3 for each
' detail record, 4 to 8 for subtotal breaks and 10 for the report total. Every row goes through
' pfunTBABQFormat, which lays out fourteen columns behind layout tokens and, for money rows, reads
' the amounts from daTotals for the current iSection rather than from its arguments.
' psubTBABQTotals turns a section's totals into a row with a record count and weighted rates.
' Shared fields such as iSection, sLine, sIorEJournalCode, bNewTBAddExtraLine and the counters
' carry state from detail calls into later subtotal and report calls.
Imports System.Math
Imports Microsoft.VisualBasic.FileIO.FileSystem
Partial Public Class FormReportFASB
    Inherits MasterForm

#Region "TBA/BQ printing"


    ''' <summary>
    ''' Writes the output for one report section, chosen by iAmSection; sections 2 and 9 produce
    ''' nothing.
    ''' </summary>
    Private Sub psubTBABQ(ByVal iAmSection As Integer)
        ' Stored first because pfunTBABQFormat and psubTBABQTotals read iSection to pick the
        ' daTotals row and the indent level.
        iSection = iAmSection

        Select Case iSection
            Case 1
                bNewTBAddExtraLine = False
                psubTitle(1)

                Dim sFASB14 As String = "LNumber"
                Dim sIoE As String = "Begin"
                Dim sEI As String = "EI"
                Dim sLine7 As String = sFASBReportLoanHeader
                Dim sLine8 As String = "P&I"
                Dim sLine9 As String = "LRate"
                Dim sLine10 As String = "EffRate"
                Dim sTerm As String = "Term"
                Dim sToGo As String = "ToGo"
                Dim sMethod As String = "M"
                ' In a subtotal-only report, where sDo(3) is "0", the per-loan heading columns are
                ' blanked and the first heading becomes Subtotal.
                If sDo(3) = "0" Then
                    'Subtotal report
                    sFASB14 = "Subtotal"
                    sIoE = " "
                    sTerm = " "
                    sEI = " "
                    sMethod = " "
                End If
                Dim sLine11 As String = saShortFName(8) 'get prepaid term
                Dim sLine12 As String = modfunThisPeriod("ThisPeriod", amCF(2), amCF(1))
                Dim sLine13 As String = saShortFName(25)
                Dim sLine14 As String = saShortFName(26)
                If bmReportDetail Then salLines.Add("<Underline>")

                ' Headings are passed in pfunTBABQFormat's parameter order, so sIoE lands in the
                ' last (Begin) column, sEI in the method column and sMethod in the F14 column; a
                ' format other than "$" keeps these strings as given.
                sLine = pfunTBABQFormat("Text", sFASB14, sIoE, sEI, sMethod, sLine7, sLine8, sLine9, sLine10, sLine11, sLine12, sLine13, sLine14, sTerm, sToGo)
                salLines.Add(sLine)

            Case 2,
                9
            Case 3
                'Add extra line if next record is a new month
                If bNewTBAddExtraLine Then
                    MLV.Add(" ")
                    bNewTBAddExtraLine = False
                End If
                ' True when this record is the first counted at level 4 but not the first in the
                ' report; in a detail report with a subtotal field set, a blank separator goes to
                ' salLines.
                If iaIDCount(4) = 1 AndAlso iaIDCount(10) > 1 Then
                    'If printing a subtotal then no month change lines
                    If (sDo(3) <> "0") And (iSubs(1) <> 0 Or iSubs(2) <> 0) Then
                        Dim sStartLine As String = "Start " & saFName(iSubs(1)) & " "
                        Select Case iSubs(1)
                            Case 3
                            Case 8
                            Case 12
                            Case 18
                            Case 21
                        End Select
                        salLines.Add(" ")
                    End If
                End If

                'Interest rate totals
                Try
                    ' For example "3" adds to iEIRRecalcCodes(3), while "7", "0" or non-numeric
                    ' text such as "abc" (CInt throws) all add to slot 0.
                    Dim iEIRRecalcCode As Integer = CInt(samRecord(14))
                    If iEIRRecalcCode > 0 And iEIRRecalcCode < 5 Then
                        iEIRRecalcCodes(iEIRRecalcCode) += 1
                    Else
                        iEIRRecalcCodes(0) += 1
                    End If
                Catch
                    'not a number
                    iEIRRecalcCodes(0) += 1
                End Try

                ' Keeps the first character of field 6, or "E" when it is blank; sections 4 to 8
                ' use it to swap fields 9 and 10.
                If Trim(samRecord(6)) <> "" Then
                    sIorEJournalCode = samRecord(6).Substring(0, 1)
                Else
                    sIorEJournalCode = "E"
                End If

                Dim sFASB14 As String = samRecord(30)  ' 9 digit customer # followed by 5 (sometimes longer) loan number
                sIDNumberDescription = sFASB14
                Dim sCustomer As String = samRecord(18)
                Dim sIODE7 As String = samRecord(6)
                If bFASBPrintOriginalBalance Then
                    'session rule setup allows user to print the original balance beside the Loan number
                    sFASB14 &= " @" & Format(daTotals(iSection, 11), "#,##0.00")
                End If

                ' Each marker word found in the customer text is removed and becomes a
                ' one-character flag on the method column: * for an effective-rate change, n for a
                ' new loan, f for finalized. The counters feed the section 10 footnotes.
                If InStr(UCase(sCustomer), "EIRCHANGE") > 0 Then
                    sCustomer = sCustomer.Replace("EIRCHANGE", "")
                    sIODE7 &= "*"
                    iEffectiveRateChangeCount += 1
                End If

                If InStr(UCase(sCustomer), "NEWLOAN") > 0 Then
                    sCustomer = sCustomer.Replace("NEWLOAN", "")
                    sIODE7 &= "n"
                    iNewLoanCount += 1
                    ' A new loan copies the detail row's column 1 total into column 12.
                    daTotals(3, 12) = daTotals(3, 1)
                End If

                If InStr(UCase(sCustomer), "FINALIZED") > 0 Then
                    ' Finalized records lose their customer text entirely, so no extra description
                    ' line follows them.
                    sCustomer = ""
                    sIODE7 &= "f"
                    bFinalized = True
                    iFinalized += 1
                End If

                ' Counts as a reversal only when the text is longer than 10 characters and its
                ' first eight spell REVERSAL.
                If Len(sCustomer) > 10 Then
                    If UCase(sCustomer.Substring(0, 8)) = "REVERSAL" Then
                        bDoesTrialContainReversalRecords = True
                    End If
                End If

                Dim sBegin As String = samRecord(7)
                ' A blank Begin prints as "0"; below, a blank or "-1" balance also prints as "0".
                If Trim(sBegin) = "" Then sBegin = "0"

                Dim sBalance As String = samRecord(28)
                If (Trim(sBalance) = "") Or (Trim(sBalance) = "-1") Then sBalance = "0"

                Dim sF4 As String = samRecord(14)
                ' The date goes to the last (Begin) column, samRecord(7) to the Term column and
                ' samRecord(28) to the ToGo column. With the "$" format the money columns come
                ' from daTotals(3, ...), so samRecord(2) is replaced and only the rate and
                ' effective-rate text are kept.
                sLine = pfunTBABQFormat("$", sFASB14, ShowAnyDate(samRecord(3)), sIODE7, sF4, " ", samRecord(2), samRecord(1), samRecord(16), " ", " ", " ", " ", sBegin, sBalance)
                salLines.Add(sLine)
                Dim sExtra As String
                ' The customer text line appears only in detail reports, is cut to 150 characters,
                ' and goes to both outputs.
                If sDo(3) <> "0" Then
                    If Trim(sCustomer) <> "" Then
                        sExtra = sCustomer
                        If Len(sExtra) > 150 Then
                            sExtra = sCustomer.Substring(0, 150)
                        End If
                        salLines.Add(sExtra)
                        MLV.Add(sExtra)
                    End If
                End If

                'Interest rate totals
                If (samRecord(6) = "E") Or (samRecord(6) = "I") Then
                    Dim iInterestCode As Integer = 1
                    If iInterestCode > 0 And iInterestCode < 6 Then
                        daWorker(iInterestCode) += 1
                        If iInterestCode >= 1 AndAlso iInterestCode <= 3 Then
                            ' Field 28 "-1" counts in slot 1, "0" in slot 2 and "1" in slot 3; any
                            ' other value is not counted.
                            If Trim(samRecord(28)) = "0" Then
                                iMaturityCount(2) += 1
                            ElseIf Trim(samRecord(28)) = "-1" Then
                                iMaturityCount(1) += 1
                            ElseIf Trim(samRecord(28)) = "1" Then
                                iMaturityCount(3) += 1
                            End If
                        End If
                    End If
                ElseIf (samRecord(6) = "ER") Or (samRecord(6) = "IR") Then
                    ' Reversal records are counted so that section 10 can print a net record
                    ' count.
                    iActualReversalRecordCount += 1
                End If

            Case 4, 5, 6, 7, 8
                ' The field number for this subtotal level; 0 means there is no subtotal here, so
                ' the else branch marks the section as off and later rows skip MLV.
                If iSubs(iSubTotal) > 0 Then
                    Dim iSortParseFieldNumber As Integer = iSubs(iSubTotal)
                    ' For income journals fields 9 and 10 trade places, so a break on 9 shows
                    ' field 10's name and description and the reverse.
                    If (iSortParseFieldNumber = 9 Or iSortParseFieldNumber = 10) AndAlso sIorEJournalCode = "I" Then
                        'Deferral is checked and journal is I
                        'swap 9 & 10
                        If iSortParseFieldNumber = 9 Then
                            iSortParseFieldNumber = 10
                        ElseIf iSortParseFieldNumber = 10 Then
                            iSortParseFieldNumber = 9
                        End If
                    End If
                    ' Numbers past imMaxFields index the custom subtotal list. For example, with
                    ' imMaxFields 30, field 32 reads imMyReportSubtotals(1); if that lookup fails,
                    ' the number is left unchanged.
                    If iSortParseFieldNumber > imMaxFields Then
                        Try
                            iSortParseFieldNumber = imMyReportSubtotals(iSortParseFieldNumber - (imMaxFields + 1))
                        Catch
                        End Try
                    End If

                    'get totals break description
                    sXAPPDescription = ""
                    ' Field 30 breaks show the loan ID text saved from the last detail record.
                    If iSortParseFieldNumber = 30 And InStr(UCase(sXAPPDescription), "PARTIAL") = 0 Then
                        sXAPPDescription &= sIDNumberDescription
                    ElseIf iSortParseFieldNumber = 6 Then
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
                        sXAPPDescription &= qfunXApp(iSortParseFieldNumber, sTotalBreak(iSubTotal))
                    End If

                    'get total format
                    Dim iPrintST As Integer = iSubTotal
                    ' Matrix output starts its subtotal levels one lower.
                    If bIsOutputMatrix Then iPrintST -= 1
                    Dim sSTNumber As String = Nothing
                    For js As Integer = 1 To iPrintST
                        sSTNumber &= smdiamond
                    Next

                    ' For example, iSubTotal 2 without matrix output gives two smdiamond marks
                    ' followed by "ST2".
                    sSTNumber &= "ST" & iPrintST  'six char format: <diamonds>ST9

                    ' The totals row is written before the break description line, in both
                    ' salLines and MLV.
                    psubTBABQTotals(sSTNumber)

                    'print total description
                    Dim s As String = saFName(iSortParseFieldNumber) & ": " & sXAPPDescription

                    salLines.Add(s)

                    Dim bNotColumnOne As Boolean = False
                    Dim sLine3 As String = ""
                    Dim sSpacer As String = ""
                    ' The list-view indent is a level number plus cmfullRow. In detail reports
                    ' section 6 gets "3"; otherwise section 4 gets no prefix and section 6 gets
                    ' "2".
                    If bmReportDetail Then
                        sSpacer = CStr(iSection - 3) & cmfullRow
                        sLine3 = sSpacer & s
                        sSpacer = CStr(iSection - 3) & cmfullRow

                        bNotColumnOne = True
                    Else
                        If iSection <> 4 Then
                            sSpacer = CStr(iSection - 4) & cmfullRow
                            sLine3 = sSpacer & s
                            bNotColumnOne = True
                        Else
                            sLine3 = s
                        End If
                    End If
                    MLV.Add(sLine3)

                    'new loan and/or deferral totals
                    Dim s1 As String = pfunNewLoanDeferralTotals(iSection)
                    salLines.Add(s1)
                    MLV.Add(Trim(sSpacer & s1))

                    ' Only indented rows ask for the blank line, and only when rows are at least
                    ' 10 pixels apart; the next section 3 call uses and clears the flag.
                    If bNotColumnOne And (imSTPixels >= 10) Then
                        'add extra line so that formatted FASBtoFASTBABatch file can be sorted by subtotal without losing months on each subtotal
                        'do not do this if not enough pixels between lines
                        bNewTBAddExtraLine = True
                    End If

                Else
                    'iSubs(iSubTotal) = 0
                    sDo(iSection) = "0"
                End If
            Case 10
                salLines.Add(" ")
                ' Recomputes the report-level row so LRate and EffRate are weighted over all
                ' records.
                psubTBABQTotals("Report")    'recalc this section total to get LRate and EffRate

                Dim s As String = pfunNewLoanDeferralTotals(iSection)
                salLines.Add(s)
                MLV.Add(s)

                ' Marks where the footnotes start so they can be copied to MLVText after
                ' psubEndOfTrial.
                Dim iStartfooternotes As Integer = salLines.Count
                'add report level footnotes here
                salLines.Add(" ")

                s = "Begin date, if not imported from the file, is the initial Import month."
                ' The import note is added only when not all loans were imported.
                If Not bFASBImportAllLoans Then
                    s &= "  Only loans with a Deferral amount were imported."
                End If
                salLines.Add(s)

                If bFASBCalculateCurrentBalance Then
                    'Begin from Import
                End If

                If bFinalized Then
                    salLines.Add(CStr(iFinalized) & modfunPlural(iFinalized, " (f) record was ", " (f) records were ") & " Finalized by system due to being in History file but not in import file.")
                End If

                ' Any nonzero count prints the note. For example, 120 records with 4 reversals
                ' gives a net count of 116.
                If iActualReversalRecordCount Then
                    salLines.Add("Report count of records includes " & CStr(iActualReversalRecordCount) & " ER/IR reversal " & modfunPlural(iActualReversalRecordCount, "record", "records") & ".  Net count = " & CStr(iaIDCount(iSection) - iActualReversalRecordCount) & ".")
                End If

                salLines.Add("At Sub and Report levels: LRate and EffRate are " & sFASBReportLoanHeader & " $Dollar weighted averages (rates are for non-zero rate loans only).")
                salLines.Add("Column " & modfunThisPeriod("ThisPer", amCF(2), amCF(1)) & ": Deferral recognition for the month.  Normally a positive value for both Expense and Income.")

                Dim iEIRRecalcs As Integer = iEIRRecalcCodes(0)
                salLines.Add(" ")

                psubEndOfTrial()
                ' Copies every line added since the footnotes began, including those added by
                ' psubEndOfTrial, into MLVText, each followed by smFeed.
                If salLines.Count > iStartfooternotes Then
                    For x As Integer = iStartfooternotes To salLines.Count - 1
                        MLVText &= CStr(salLines(x)) & smFeed
                    Next
                End If
                ' Added after the copy, so this note appears in salLines but not in MLVText.
                If bColumnsShifted Then
                    salLines.Add(" ")
                    salLines.Add("Note:  Column totals have shifted position to the left due to size.")
                    salLines.Add(" ")
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Writes a totals row for the current iSection, labelled with sDescription and its record
    ''' count, with weighted rates in the rate columns; amounts come from daTotals through
    ''' pfunTBABQFormat.
    ''' </summary>
    Private Sub psubTBABQTotals(ByVal sDescription As String)
        ' For example, "Report" with 120 records becomes "Report: 120 records".
        sDescription &= ": " & CStr(iaIDCount(iSection)) & modfunPlural(iaIDCount(iSection), " record", " records")
        Dim sColors As String = "3" & cmBox 'varies
        Dim sFASB14 As String = " "
        Dim sF9 As String = ""
        Dim sF11 As String = ""
        Dim sXRate As String = ""
        Dim sEffRate As String = ""

        ' Rates are computed only when the column 2 total is nonzero, and each only when its own
        ' numerator is nonzero; otherwise the rate stays blank.
        If CBool(daTotals(iSection, 2)) Then
            If CBool(daTotals(iSection, 3)) Then
                Try
                    ' The rate is column 3 divided by column 2. For example, 9000 over 200000
                    ' formats as "0.04500".
                    sF9 = Format(daTotals(iSection, 3) / daTotals(iSection, 2), "0.00000")
                Catch
                    sF9 = ""
                End Try
            End If
            If daTotals(iSection, 4) Then
                Try
                    sF11 = Format(daTotals(iSection, 4) / daTotals(iSection, 2), "0.00000")
                Catch
                    sF11 = ""
                End Try
            End If

        End If

        sLine = pfunTBABQFormat("$", sDescription, sFASB14, " ", " ", " ", " ", Trim(sF9), Trim(sF11), " ", " ", " ", " ", sXRate, sEffRate)
        ' Section 4 gets 5 spaces and section 5 gets 2; section 6 and higher, including 10, would
        ' go negative and so get 0.
        Dim iDaySpaces As Integer = 5 - ((iSection - 4) * 3)

        If iDaySpaces < 0 Then iDaySpaces = 0

        Dim bPrintToMatrix As Boolean = True
        ' Matrix output with a loan-number (field 30) subtotal writes the row without the colour
        ' and box wrapper.
        If bIsOutputMatrix And (iSubs(iSubTotal) = 30) Then bPrintToMatrix = False

        If Not bPrintToMatrix Then
            'skip row in matrix output
            salLines.Add(sLine)
        Else
            ' The row is wrapped as "3", cmBox, the row, cmBox, then the space count.
            salLines.Add(sColors & sLine & cmBox & iDaySpaces)
        End If

        ' The report total row is followed by a blank line.
        If iSection = 10 Then
            salLines.Add("  ")
        End If

    End Sub

    ''' <summary>
    ''' Formats one report row as layout-token and value pairs joined by LB, and also adds the row
    ''' to MLVColumns or MLV depending on the section. iFormat "$" marks money rows; any other value
    ''' marks the heading.
    ''' </summary>
    Private Function pfunTBABQFormat(ByVal iFormat As String, ByVal sDesc As String, ByVal sBegin As String,
                                     ByVal sMethod As String, ByVal sF14 As String,
                                     ByVal sLoanBal As String, ByVal sPay As String, ByVal sRate As String,
                                     ByVal sEIR As String, ByVal sAmount As String, ByVal sThisPeriod As String,
                                     ByVal sAccumulated As String, ByVal sBalance As String,
                                     ByVal sTerm As String, ByVal sTogo As String) As String

        ' Descriptions longer than 50 characters are cut to their first 50.
        If Len(sDesc) > 50 Then sDesc = sDesc.Substring(0, 50)

        sTerm = modFormatRight(sTerm, 4)
        sTogo = modFormatRight(sTogo, 4)
        ' Heading text is right-aligned to each column's width. On "$" rows the loan balance,
        ' payment, amount, this-period, accumulated and balance arguments are ignored and read
        ' from daTotals columns 2, 10, 1, 5, 6 and 7 for iSection.
        If iFormat <> "$" Then  'on the heading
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
            sRate = modFormatRight(sRate, 8)  ' weighted average doesn't change from one period to the next
            sEIR = modFormatRight(sEIR, 8)    ' weighted average doesn't change from one period to the next
            sAmount = modFieldRight(daTotals(iSection, 1), 13)
            sThisPeriod = modFieldRight(daTotals(iSection, 5), 13)
            sAccumulated = modFieldRight(daTotals(iSection, 6), 13)
            sBalance = modFieldRight(daTotals(iSection, 7), 13)
        End If

        Dim sLead As String = "L18"
        Dim sNarrow As String = "R13"
        ' Each value is preceded by its layout token, in this order: description, method, F14,
        ' loan balance, payment, rate, effective rate, amount, this period, accumulated, balance,
        ' term, to-go and begin.
        Dim s As String = sLead & LB & sDesc & LB & "L4" & LB & sMethod & LB & "L3" & LB & sF14 & LB & sNarrow & LB & Trim(sLoanBal) & LB & "R09" & LB & Trim(sPay) & LB & "R8" & LB & Trim(sRate) & LB & "R8" & LB & Trim(sEIR) & LB & sNarrow & LB & Trim(sAmount) & LB & "R12" & LB & Trim(sThisPeriod) & LB
        s &= "R12" & LB & Trim(sAccumulated) & LB & sNarrow & LB & Trim(sBalance) & LB & "R5" & LB & Trim(sTerm) & LB & "R5" & LB & Trim(sTogo) & LB & "R9" & LB & sBegin
        ' The section 1 row becomes the list-view column headings instead of a data row.
        If iSection = 1 Then
            MLVColumns.Add(s)
        Else
            ' Sections switched off, such as detail rows in a subtotal-only report, are not added
            ' to the list view.
            If sDo(iSection) <> "0" Then
                ' Subtotal rows get the same level-number-plus-cmfullRow indent used for their
                ' description lines, so each level lines up.
                If iSection > 3 And iSection < 10 Then
                    'Hierarchy: moving to far left column adds a space
                    Dim sFullRow As String = CStr(cmfullRow)
                    Dim sLine3 As String
                    If bmReportDetail Then
                        sLine3 = CStr(iSection - 3) & sFullRow & sDesc
                    ElseIf iSection = 4 Then
                        sLine3 = sDesc
                    ElseIf bmReportDetail = False Then
                        sLine3 = CStr(iSection - 4) & cmfullRow & sDesc
                    Else
                        sLine3 = CStr(iSection - 4) & cmfullRow & sDesc
                    End If
                    sDesc = sLine3
                End If

                'add row to ReportListview.MLV from s
                Dim s3 As String = sDesc & cmChar & sMethod & cmChar & sF14 & cmChar & Trim(sLoanBal) & cmChar & Trim(sPay) & cmChar & Trim(sRate) & cmChar & Trim(sEIR) & cmChar & Trim(sAmount) & cmChar & Trim(sThisPeriod) & cmChar & Trim(sAccumulated) & cmChar & Trim(sBalance) & cmChar & Trim(sTerm) & cmChar & Trim(sTogo) & cmChar & sBegin
                ' The list-view row holds the same values as s, joined by cmChar without layout
                ' tokens.
                MLV.Add(s3)
            End If
        End If

        ' The formatted row is returned even when it was not added to the list view.
        Return s
    End Function

#End Region

End Class
