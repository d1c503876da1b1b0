Partial Public Class FormReport

    Inherits MasterForm

    ''' <summary>
    ''' Builds one part of the report for each call: 1 is the title and headings, 3 is one ID line,
    ''' 4 to 9 are subtotal breaks from inner to outer, and 10 is the grand total with its warnings.
    ''' </summary>
    Private Sub psubTBPPQOLD(iAmSection As Integer)
        Dim saTemp As String
        Dim iSecondAcct As Integer
        Dim iAssistUBound As Integer
        ' The section is stored in the shared field before any branch runs.
        iSection = iAmSection

        Select Case iSection
            Case 1 'Title
                psubTitle(1)
                If bAuditReport Then
                    saTemp = "Sub and Grand Totals represent NET +/- activity and, for " & saFName(4) & ", should agree with net journal debit and credit activity to each balance sheet account."
                    salLines.Add(saTemp)
                    ModListView.MLVText = ModListView.MLVText & saTemp
                End If

                Dim saullDescription As String  'description of ID
                Dim saullBuyMonth As String     'buy date month
                Dim saullTerm As String         'term
                Dim saullTermToGo As String     'how many months to go after maturity
                Dim saullSubLeader As String    'what is above barred or under totals
                Dim saullTBP As String          'cost or remaining total book value DETAIL
                Dim saullAmort As String        'amortization for the month
                Dim saullTransfers As String    'transfers 
                Dim saullAzc As String          'Accumulated amortization change
                Dim saullMaturityDate As String 'When the ID matures

                saullDescription = "ID)          Description"
                ' smAPPU must not be empty, or Substring throws.
                If smAPPU.Substring(0, 1) = "U" Then
                    saullDescription = "Row and Description"
                End If

                saullBuyMonth = saShortFName(3)     'buy date month
                saullTerm = "M"     'term
                saullTermToGo = "Term"     'how many months to go after maturity
                saullSubLeader = "ToGo"    'what is above barred or under totals
                saullTBP = saShortFName(12)   'cost or remaining total book value DETAIL
                If bCreateMultipleExportRecords Then
                    saullTermToGo = ""
                    saullSubLeader = ""
                End If

                ' When sDo(3) is "0", the report shows totals only, so the per-ID headings are
                ' blanked.
                If sDo(3) = "0" Then
                    saullDescription = "Item"
                    saullBuyMonth = " "
                    saullTerm = " "
                    saullTBP = " Totals Only"   'cost or remaining total book value DETAIL
                End If

                saullAmort = saShortFName(4)
                saullAzc = saShortFName(24)
                ' Except for multiple export records, the heading text is built from the period
                ' bounds amCF(2) and amCF(1).
                If Not bCreateMultipleExportRecords Then
                    saullAzc = modfunThisPeriod("ThisPeriod", amCF(2), amCF(1))
                End If

                saullTransfers = saShortFName(25)

                saullMaturityDate = saShortFName(26)
                'Matrix will not follow the RecordFromMonth, beginning with ThisPeriod, just show running remaining TBP balance
                If bmReportDetail Or (bIsOutputMatrix And iSubs(2) = 30) Then
                    salLines.Add("<Underline>")
                    If bIsOutputMatrix Then
                        saullTBP = "Recap"
                    End If
                End If
                sLine = pfunTBPPQOLDFormat("Text", saullDescription, saullBuyMonth, saullTerm, saullAmort, saullAzc, saullTransfers, saullMaturityDate, saullTermToGo, saullSubLeader, saullTBP)
                salLines.Add(sLine)


            Case 2 'Column Headings
                Dim lIDNumberCount As Integer


            Case 3 'ID line
                If iaIDCount(4) = 1 Then 'beginning of 3rd+ level
                    If CBExportReport.Checked Then
                        'lets set up the date for all these guys...
                        'We want the "Current/Target date" IF it is populated
                        If Len(samRecord(23)) = 10 Then
                            ' A 10-character MM/DD/YYYY value becomes YYYY-MM. Any other length
                            ' leaves the export date empty.
                            sExportCalcDate = samRecord(23).Substring(6, 4) & "-" & samRecord(23).Substring(0, 2)
                        Else
                            sExportCalcDate = ""
                        End If
                    End If
                    If iaIDCount(10) > 1 Then 'we have more than 1 worker file
                        'determine beginning of upper break and display both
                        If sDo(3) <> "0" And iSubs(1) <> 0 Or iSubs(2) <> 0 Then
                            saTemp = "Start " & saFName(iSubs(1)) & " "
                            Select Case iSubs(1)   'this is item #1
                                Case 3 'Buy Date

                                Case 8 'Product code

                                Case 12 'Name Ascending

                                Case 18

                                Case 21 'R3 Risk Category description

                            End Select
                            salLines.Add(" ")
                        End If
                    End If
                End If
                ''above needs to be before the code below, which inserts totals into the initial begins loop


                '====================================================================================
                'these are worker records

                Dim sslDescrptLine As String
                Dim sslIDTotalSpacer As String
                Dim sslMaturityDate As String
                Dim sslMaturityDateForExport As String
                Dim iMaturityCode As Integer
                Dim sslTakePriorColumn As String
                'this is just once... start of record...

                Dim sslDescriptionLine As String
                Dim ssiDescriptionSalvage As Decimal
                Dim sslCostCol As String
                Dim sslSalvageCol As String
                Dim sslDaysColumn As String
                Dim iThisTimeSubscript As Integer

                If bAuditReport Then
                    Dim iIDCostMultiplier As Decimal = 1
                    'this is the start on the first ID, once done, add in data from each ID to the TOTALS digit

                    If Len(samRecord(1)) > 1 AndAlso samRecord(1).Substring(1, 1) = "-" Then
                        iIDCostMultiplier = -1
                    End If
                    dAudit(3, 1) += daTotals(iSection, 1) * iIDCostMultiplier
                    dAudit(3, 2) += daTotals(iSection, 5) * iIDCostMultiplier
                    dAudit(3, 3) += daTotals(iSection, 6) * iIDCostMultiplier
                    dAudit(3, 4) += daTotals(iSection, 7) * iIDCostMultiplier
                    dAudit(3, 5) += daTotals(iSection, 2) * iIDCostMultiplier
                End If

                'did this get changed?  YES... we want the ID#
                sslDescrptLine = samRecord(30) & ") " & samRecord(1)
                If Trim(samRecord(2)) <> "" Then
                    sslDescrptLine &= " " & samRecord(2)
                End If
                ' The ID description is saved here because sslDescrptLine is later reused to hold
                ' the salvage figure.
                sIDNumberDescription = sslDescrptLine

                'Display month sold excl procs or complete
                'get the Month number from data, to determine where it goes on the report
                sslMaturityDate = samRecord(7)
                ' In Visual Basic a string equals Nothing when it is Nothing or empty, so empty,
                ' Nothing and a single space all become "0".
                If sslMaturityDate = Nothing Or sslMaturityDate = " " Then
                    sslMaturityDate = "0"
                End If

                sslMaturityDateForExport = samRecord(28)  'this is the Mvalue... assumes no data...
                If sslMaturityDateForExport = Nothing Or sslMaturityDateForExport = " " Then
                    sslMaturityDateForExport = "0"
                End If
                sLine = pfunTBPPQOLDFormat("$", sslDescrptLine, ShowAnyDate(samRecord(3)), modGetSam6, " ", " ", " ", " ", sslMaturityDate, sslMaturityDateForExport, ShowAnyDate(samRecord(12)))
                salLines.Add(sLine)
                sTakePriorColumn = ""
                If bDisplayAlternates Then 'give us a line between for Salvage/D2
                    If Trim(samRecord(18)) <> "" Or Trim(samRecord(8)) <> "" Then 'alternate end or begin date
                        If Trim(samRecord(8)) <> "" Then 'alternate begin date
                            sTakePriorColumn = ShowAnyDate(samRecord(8))
                        End If
                        sslDescriptionLine = "^^Alt"
                        Try
                            ' A missing or non-numeric alternate salvage is shown as zero.
                            ssiDescriptionSalvage = CDec(samRecord(19))
                        Catch
                            ssiDescriptionSalvage = 0
                        End Try
                        sslCostCol = modFieldRight(ssiDescriptionSalvage, 13)
                        sslDaysColumn = samRecord(20)
                        ' With no amount in column 3, the cost and days columns of the alternate
                        ' line are left blank.
                        If daTotals(iSection, 3) = 0 Then
                            sslCostCol = " "
                            sslDaysColumn = " "
                        End If

                        If daTotals(iSection, 2) = 0 Then
                            sLine = pfunTBPPQOLDFormat("Text", sslDescriptionLine, ShowAnyDate(samRecord(18)), " ", sslCostCol, " ", " ", " ", sslDaysColumn, " ", " ")
                            salLines.Add(sLine)
                        Else
                            sslDescrptLine = modFieldRight(daTotals(iSection, 2), 13)
                            sLine = pfunTBPPQOLDFormat("Text", sslDescriptionLine, ShowAnyDate(samRecord(18)), " ", sslCostCol, " ", "Salvage:", sslDescrptLine, sslDaysColumn, " ", " ")
                            salLines.Add(sLine)
                        End If
                    Else
                        If daTotals(iSection, 2) <> 0 Then
                            sslDescrptLine = modFieldRight(daTotals(iSection, 2), 13)
                            sLine = pfunTBPPQOLDFormat("Text", " ", " ", " ", " ", " ", "ID Salvage:", sslDescrptLine, " ", " ", " ")
                            salLines.Add(sLine)
                        End If
                    End If
                End If

                sTakePriorColumn = ""

                'afyi NOTE:  -dAudit = Audit totals

                If sDo(iSection) <> "0" AndAlso
            bmMorePPQMethodsAreInUse AndAlso
             dUnitTotals(iSection, 1) <> 0 Then
                    Dim s As String = "TotalUnits " & Format(dUnitTotals(iSection, 1), "#,##0.00000")
                    s += "     UnitsThisMonth " & Format(dUnitTotals(iSection, 2), "#,##0.00000")
                    s += "     AccumulatedUnits " & Format(dUnitTotals(iSection, 3), "#,##0.00000")
                    s += "     RemainingUnits " & Format(dUnitTotals(iSection, 4), "#,##0.00000")
                    salLines.Add(s)
                End If

                'Add output for id KE for matrix for each line...
                If bDisplayNotes Then
                    If sDo(iSection) <> "0" Then
                        smmodIDNotesForOneId = modIDfunNotesGetANote(samRecord(30))
                        If Trim(smmodIDNotesForOneId) <> "" Then
                            salLines.AddRange(modIDfunNotesPrintArray(smmodIDNotesForOneId))
                        End If
                    End If
                End If
                Dim siSam6MO As Integer
                Try
                    ' A non-numeric code becomes 0, which falls outside the 1 to 8 range at 255
                    ' and skips the maturity tally.
                    siSam6MO = CInt(modGetSam6())
                Catch
                    siSam6MO = 0
                End Try


                '9Nov9 
                'Was an alternate begin date affected in the range?
                If Trim(samRecord(18)) <> "" Then
                    ' Any date or amount that fails to parse is ignored and leaves the warning
                    ' flag unchanged. The flag is read at 618.
                    Try
                        If modDateYYMM(samRecord(18)) > modDateYYMM(tboxCalcFrom.Text) Then
                            If CDec(samRecord(19)) <> 0 Then
                                If CDec(samRecord(19)) <> CDec(samRecord(4)) Then
                                    If Not (bAuditRecapWasTrue Or bAuditRecapDetail) Then
                                        bAlternateBeginDateMayCauseProblem = True
                                    End If
                                End If
                            End If

                        End If
                    Catch
                    End Try
                End If


                'lets tabulate the maturity code
                If siSam6MO > 0 And siSam6MO < 9 Then 'valid month
                    ' Codes 4 and 5 are only counted here. For the other codes, a samRecord(28)
                    ' value other than "0" or "1" adds to no maturity count but is still dollar
                    ' weighted.
                    daWorker(siSam6MO) += 1D
                    Select Case siSam6MO
                        Case 1, 2, 3, 6, 7, 8
                            'if it is a purchase date, count/if half or full maturity, put into a separate total
                            If samRecord(28) = "0" Then
                                If samRecord(29) = "0" Then
                                    iMaturityCount(2) += 1
                                Else
                                    iMaturityCount(1) += 1
                                End If
                            ElseIf samRecord(28) = "1" Then
                                iMaturityCount(3) += 1
                            End If
                            psubAddDollarWeighted()
                    End Select
                End If

                If bCreateMultipleExportRecords Then
                    ' Both dates are read as MM/DD/YYYY and counted in months from 2000, so the
                    ' counter is 1 when both fall in the same month. For example, month 9 and
                    ' month 1 of the same year give 225 - 217 + 1 = 9. Strings shorter than 10
                    ' characters throw here.
                    iMatrixCounter = (CInt(samRecord(23).Substring(6, 4)) - 2000) * 12 + CInt(samRecord(23).Substring(0, 2))
                    iMatrixCounter -= (CInt(amCF(2).Substring(6, 4)) - 2000) * 12 + CInt(amCF(2).Substring(0, 2))
                    iMatrixCounter += 1  'if 9-31-18 to 1-31-18, counter = 5
                    psubFillIDColumnData()

                    'Span totals...
                    'Get both totals before incrementing occurs
                    'SetupCounter first 
                    iThisTimeSubscript = 1
                    ' Odd subscripts collect IDs with zero or positive cost and even subscripts
                    ' collect negative cost. Each +2 step moves to the next pair: 1/2 drop to
                    ' zero, 3/4 first month of life, 5/6 alternate end month, 7/8 alternate begin
                    ' month. Column 1 counts IDs and column 2 sums daTotals(3, 1).
                    If daTotals(3, 1) < 0 Then
                        iThisTimeSubscript = 2
                    End If

                    'We now are looking at ID being BOUGHT, SOLD, DESTROYED, put a ZERO into it..., OR DROP TO ZERO after amFC1(.1.)
                    If daTotals(3, 5) <> 0 And
                        daTotals(3, 7) = 0 AndAlso
                        modDateYYMM(samRecord(23)) <> modDateYYMM(amCF(1)) Then
                        dSpanTotals(iThisTimeSubscript, 1) += 1D
                        dSpanTotals(iThisTimeSubscript, 2) += daTotals(3, 1)
                    End If
                    iThisTimeSubscript += 2

                    If modDateYYMM(samRecord(3)) = modDateYYMM(samRecord(23)) Then 'get id in on its first day of life
                        dSpanTotals(iThisTimeSubscript, 1) += 1
                        dSpanTotals(iThisTimeSubscript, 2) += daTotals(3, 1)
                    End If
                    iThisTimeSubscript += 2
                    If Trim(samRecord(18)) <> "" AndAlso
                        modDateYYMM(samRecord(18)) = modDateYYMM(samRecord(23)) Then
                        dSpanTotals(iThisTimeSubscript, 1) += 1
                        dSpanTotals(iThisTimeSubscript, 2) += daTotals(3, 1)
                    End If
                    iThisTimeSubscript += 2
                    If Trim(samRecord(8)) <> "" AndAlso
                        modDateYYMM(samRecord(8)) = modDateYYMM(samRecord(23)) Then
                        dSpanTotals(iThisTimeSubscript, 1) += 1
                        dSpanTotals(iThisTimeSubscript, 2) += daTotals(3, 1)
                    End If
                End If
            Case 4 To 9 'Subsection Stuff
                'test to see if sub is greater than ZERO
                If iSubs(iSubTotal) > 0 Then
                    Dim iITotalSubscript As Integer

                    If bAuditReport Then
                        ' At the innermost break, the finished ID sums in row 3 are added to every
                        ' level 4 to 10 at once, and then row 3 is cleared. This must happen
                        ' before the copy below, or section 4 would copy stale totals.
                        If iSection = 4 Then
                            For iITotalSubscript = 4 To 10
                                dAudit(iITotalSubscript, 1) += dAudit(3, 1)
                                dAudit(iITotalSubscript, 2) += dAudit(3, 2)
                                dAudit(iITotalSubscript, 3) += dAudit(3, 3)
                                dAudit(iITotalSubscript, 4) += dAudit(3, 4)
                                dAudit(iITotalSubscript, 5) += dAudit(3, 5)
                            Next
                            For iITotalSubscript = 1 To 5
                                dAudit(3, iITotalSubscript) = 0
                            Next
                        End If
                        ' Each section replaces its printed totals with its own audit row and then
                        ' zeroes that row, so the next group at this level starts from zero.
                        daTotals(iSection, 1) = dAudit(iSection, 1)
                        daTotals(iSection, 5) = dAudit(iSection, 2)
                        daTotals(iSection, 6) = dAudit(iSection, 3)
                        daTotals(iSection, 7) = dAudit(iSection, 4)
                        'dTotals(iSub +1,2) is always 0 for non-TotalsOnly
                        daTotals(iSection, 2) = dAudit(iSection, 5)

                        ' This also clears column 0 of the audit row.
                        For iSecondAcct = 0 To UBound(dAudit, 2)
                            dAudit(iSection, iSecondAcct) = 0
                        Next


                        If iSection = 4 Then
                            'one less line on buy acct section, since sum of id's using 2 accounts through day 4 is 2 lines and now becomes 1 line, reduce strsm 2 to 1, detail lines
                            If iaIDCount(iSection) = 2 Then
                                For iSecondAcct = 4 To 10
                                    iaIDCount(iSecondAcct) -= 1
                                Next
                                If bmReportDetail Then
                                    'this is the trailing sub-sub line...
                                    psubTBPPQOLDTotals(" ")
                                End If
                            End If
                            If bmReportDetail AndAlso Not bUseNewTBFormat Then
                                MLV.Add(" ")
                            End If
                            ' In audit mode, section 4 jumps past all subtotal printing and past
                            ' the clear at 563.
                            GoTo LineTest

                        End If
                    End If

                    ' A short file whose single blank-value break covers every work record would
                    ' only repeat the grand total, so that subtotal is skipped.
                    If bShortFile AndAlso iSection = 6 And iSubs(iSubTotal) = 11 AndAlso
                    iaIDCount(iSection) = alWork.Count AndAlso UCase(Trim(sTotalBreak(iSubTotal))) = "<BLANK VALUE>" Then
                        GoTo LineTest
                    End If

                    Dim siSubTemp As Integer
                    siSubTemp = iSubs(iSubTotal)
                    ' Codes above imMaxFields index imMyReportSubtotals from zero. For example,
                    ' with imMaxFields 30, code 31 reads entry 0. If the lookup fails, the raw
                    ' code is kept.
                    If siSubTemp > imMaxFields Then
                        Try
                            siSubTemp = imMyReportSubtotals(siSubTemp - (1 + imMaxFields)) '1-based
                        Catch
                        End Try
                    End If


                    sXAPPDescription = ""

                    ' sXAPPDescription was just emptied, so code 30 always takes the last ID
                    ' description saved at 153. Other codes get their text from qfunXApp.
                    If siSubTemp = 30 And InStr(UCase(sXAPPDescription), "PARTIAL") = 0 Then
                        sXAPPDescription += sIDNumberDescription
                    Else
                        sXAPPDescription += qfunXApp(siSubTemp, sTotalBreak(iSubTotal))
                    End If

                    If smAPPU = "U02" AndAlso (siSubTemp = 9 Or siSubTemp = 10) Then 'all utility accounts start with name
                        Dim saUAName As String = "Account number: " & sXAPPDescription
                        sXAPPDescription = saUAName
                    End If

                    Dim siSTDepth As Integer
                    siSTDepth = iSubTotal

                    'research, this was put in for block4 and new subsection stuff
                    If bIsOutputMatrix Then
                        ' Matrix output is indented one level less than the subtotal depth.
                        siSTDepth -= 1
                    End If
                    saTemp = Nothing
                    ' Depth 2 gives two smdiamond marks followed by "ST2 <field name>: ".
                    For iITotalSubscript = 1 To siSTDepth
                        saTemp &= smdiamond
                    Next
                    saTemp &= "ST" & siSTDepth & " " & saFName(iSubs(iSubTotal)) & ": "

                    If bCreateMultipleExportRecords And
                    iSection = 4 AndAlso iSubs(iSubTotal) = 23 Then
                        'This is just the end of the year
                        If Not bIsOutputMatrix Then
                            Dim s As String = "For "
                            If bAuditRecap Then
                                s = "History for "
                            Else
                                imRVWidthReportNumber = 3
                            End If
                            psubTBPPQOLDTotals(s & sTotalBreak(iSubTotal))

                        Else
                            'we have a matrix record, and subsection number subscript of 23
                            'insert id information into each row of table for this ID only 
                            Dim iMatrixstarter As Integer = iMatrixCounter
                            ' Adds this ID's section-4 totals to all seven matrix rows for the
                            ' month found at 274. Each row is cleared per section at 522.
                            For iITotalSubscript = 1 To 7
                                dMatrixTotals(iITotalSubscript, iMatrixstarter) += daTotals(iSection, 5)
                                dMatrixTotalsAccum(iITotalSubscript, iMatrixstarter) += daTotals(iSection, 6)
                                dmatrixTotalsBal(iITotalSubscript, iMatrixstarter) += daTotals(iSection, 7)
                                dMatrixTotalsCost(iITotalSubscript, iMatrixstarter) += daTotals(iSection, 1)
                            Next
                        End If
                    Else
                        'show totals subsection only 17Oct8
                        'note, this is sort of a ID/Product routine now for matrix, ID as well as Category. 
                        'also for A-F and G-L above, and for the recap code for that routine
                        If bIsOutputMatrix AndAlso
                        iSubs(iSubTotal) = 30 Then
                            psubTBPPQOLDTotals(sXAPPDescription)
                            If bDisplayNotes Then 'put in the id description for the matrix table
                                smmodIDNotesForOneId = modIDfunNotesGetANote(sTotalBreak(iSubTotal))
                                If Trim(smmodIDNotesForOneId) <> "" Then
                                    salLines.AddRange(modIDfunNotesPrintArray(smmodIDNotesForOneId))
                                    smmodIDNotesForOneId = ""
                                End If
                            End If

                        ElseIf bIsOutputMatrix AndAlso
                        bIsOutputMatrixOneLine Then
                            psubTBPPQOLDTotals(sXAPPDescription & "  ")
                            salLines.Add(" ")
                        Else
                            psubTBPPQOLDTotals(saTemp)
                            salLines.Add(sXAPPDescription)

                            'Recap Section
                            Dim saRecord6 As String = modfunGetSSColumn(iSection) & modFormatRight(salpageRecaps.Count + 1, 5)
                            salpageRecaps.Add(saRecord6 & sXAPPDescription)

                            If iSubs(iSubTotal) = 30 Then
                                If bDisplayNotes Then 'put in the id description for the REGULAR TB files
                                    smmodIDNotesForOneId = modIDfunNotesGetANote(sTotalBreak(iSubTotal))
                                    If Trim(smmodIDNotesForOneId) <> "" Then
                                        salLines.AddRange(modIDfunNotesPrintArray(smmodIDNotesForOneId))
                                    End If
                                End If
                            End If
                        End If

                        Dim bDetailHasShownSomething = False
                        If bIsOutputMatrix Then 'only if not 30
                            If iSubs(iSubTotal) <> 30 AndAlso
                                    Not bIsOutputMatrixOneLine Then
                                Dim sa As String
                                If iSection > 5 Then
                                    sa = CStr(iSection - 5) & moddata.cmfullRow & sXAPPDescription
                                    bDetailHasShownSomething = True
                                Else
                                    sa = sXAPPDescription
                                End If
                                If Not bIsOutputMatrixOneLine AndAlso
                                   Not bUseNewTBFormat Then
                                    MLV.Add(sa)
                                End If
                            End If
                        Else
                            Dim sa As String
                            If bCreateMultipleExportRecords OrElse
                            (bmReportDetail AndAlso Not bAuditReport) Then
                                'not showing counters...
                                'pull out section from here down, we want to remove header and subtotal recaps as well
                                'section counter is confusing in summary
                                sa = CStr(iSection - 3) & moddata.cmfullRow & sXAPPDescription
                                bDetailHasShownSomething = True
                            ElseIf iSection = 4 OrElse
                            (bAuditReport AndAlso (iSection = 5) AndAlso Not bmReportDetail) Then
                                'drop beginning item
                                sa = sXAPPDescription
                            Else
                                If bAuditReport AndAlso Not bmReportDetail Then
                                    sa = CStr(iSection - 5) & moddata.cmfullRow & sXAPPDescription
                                Else
                                    sa = CStr(iSection - 4) & moddata.cmfullRow & sXAPPDescription
                                End If
                                bDetailHasShownSomething = True
                            End If
                            If Not bUseNewTBFormat Then
                                MLV.Add(sa)
                                If bDisplayNotes Then
                                    'add DescriptionNotes
                                    If smmodIDNotesForOneId <> "" Then
                                        MLV.Add("Notes: " & smmodIDNotesForOneId)
                                    End If
                                    smmodIDNotesForOneId = ""
                                End If
                            End If
                        End If

                        If bDetailHasShownSomething AndAlso
                            imSTPixels >= 10 AndAlso
                        Not bUseNewTBFormat Then
                            MLV.Add(" ")
                        End If

                    End If

                    If bIsOutputMatrix AndAlso
                        Not bUseNewTBFormat Then '9Nov19
                        ' Clears this section's matrix row (iSection - 3, so rows 1 to 6) for
                        ' every month, so the next group does not inherit these sums.
                        For iITotalSubscript = 1 To iExportCalculateMonths
                            dMatrixTotals(iSection - 3, iITotalSubscript) = 0    '7.  Cost
                            dMatrixTotalsAccum(iSection - 3, iITotalSubscript) = 0  '8.  Acc Amort
                            dmatrixTotalsBal(iSection - 3, iITotalSubscript) = 0     '9.  TBP
                            dMatrixTotalsCost(iSection - 3, iITotalSubscript) = 0 'Resale/ Cost
                        Next
                    End If

                Else
                    ' A zero break code turns off this level. This also suppresses the units and
                    ' funded lines below and any later checks of sDo for this section.
                    sDo(iSection) = "0" 'turn off this section totaling
                End If

                If sDo(iSection) <> "0" AndAlso
                    bmMorePPQMethodsAreInUse AndAlso
                     dUnitTotals(iSection, 1) <> 0 Then

                    Dim iOneSection = iSubs(iSubTotal)
                    If iSection = 4 And bIsOutputMatrix And
                        iSubs(iSubTotal) = 23 Then
                        'skip this display.... not necessary in end of year record 20Oct8
                    Else
                        Dim s As String = "TotalUnits " & Format(dUnitTotals(iSection, 1), "#,##0.00000")
                        s += "     UnitsThisMonth " & Format(dUnitTotals(iSection, 2), "#,##0.00000")
                        s += "     AccumulatedUnits " & Format(dUnitTotals(iSection, 3), "#,##0.00000")
                        s += "     RemainingUnits " & Format(dUnitTotals(iSection, 4), "#,##0.00000")
                        salLines.Add(s)
                    End If
                End If

                'get total funded.  TBP-AccumAmort-Salvage
                If sDo(iSection) <> "0" AndAlso
                    smAPPU = "ACR" AndAlso
                        iSubs(iSubTotal) = 10 Then
                    Dim dUnfundedTBP As Decimal
                    ' The funded line is added only when the result is positive. Zero or a deficit
                    ' prints nothing.
                    dUnfundedTBP = daTotals(iSection, 1) - (daTotals(iSection, 6) + daTotals(iSection, 7)) 'remaining TBP less accum amort and salvage
                    If dUnfundedTBP > 0 Then
                        salLines.Add("Funded " & saShortFName(25) & "=" & Format(dUnfundedTBP, "#,##0.00"))
                    End If
                End If


                ' In detail mode, an ID-level innermost break throws away every line collected so
                ' far for this report.
                If bmReportDetail And iSection = 4 And iSubs(iSubTotal) = 30 Then
                    salLines.Clear() 'get rid of buy detail, blank category detail, and any notes accrued in pt 1 21Oct26
                End If
                Exit Select 'quits whole thingy
LineTest:

            Case 10 'completion stuff
                Dim iITotalSubscript As Integer
                'If we are in audit mode, for every category complete add up audit and put an extra audit line in
                If bAuditReport Then
                    'this is for block4 (ACR/Current/SBF) 12Oct17 
                    psubR101()
                End If
                salLines.Add(" ") '11Aug5
                psubTBPPQOLDTotals("GrandTotal: ")
                If sDo(iSection) <> "0" AndAlso
                    bmMorePPQMethodsAreInUse AndAlso
                     dUnitTotals(iSection, 1) <> 0 Then
                    Dim s As String = "TotalUnits " & Format(dUnitTotals(iSection, 1), "#,##0.00000")
                    s += "     UnitsThisMonth " & Format(dUnitTotals(iSection, 2), "#,##0.00000")
                    s += "     AccumulatedUnits " & Format(dUnitTotals(iSection, 3), "#,##0.00000")
                    s += "     RemainingUnits " & Format(dUnitTotals(iSection, 4), "#,##0.00000")
                    salLines.Add(s)
                End If

                'get total funded.  TBP-AccumAmort-Salvage
                If smAPPU = "ACR" Then
                    Dim dUnfundedTBP As Decimal
                    dUnfundedTBP = daTotals(iSection, 1) - (daTotals(iSection, 6) + daTotals(iSection, 7)) 'remaining TBP less accum amort and salvage
                    If dUnfundedTBP > 0 Then
                        salLines.Add("Funded " & saShortFName(25) & "=" & Format(dUnfundedTBP, "#,##0.00"))
                    End If
                End If

                'add each subtotal to the page so problems on this page can be addressed at the top of the page
                If bmReportDetail Then
                    If salpageRecaps.Count > 0 Then
                        salpageRecaps.Sort()
                        salLines.Add("Subtotals Recap:")
                        For iITotalSubscript = 0 To salpageRecaps.Count - 1
                            ' Strips the 6-character sort key added at 450 and leaves only the
                            ' break description.
                            Dim sa As String = salpageRecaps(iITotalSubscript).ToString.Substring(6)
                            salLines.Add(sa)
                        Next
                    End If
                End If
                ' Starts a fresh recap list so the next total does not repeat these lines.
                salpageRecaps = New ArrayList
                Dim KickOutIsA6Salary As Integer
                ' Marks where the warning lines start, so only lines added from here on are copied
                ' into MLVText.
                KickOutIsA6Salary = salLines.Count
                salLines.Add(" ")
                'Columns off page  14apr11
                If Not bAuditReport AndAlso
                        Not bWasFileExpanded AndAlso
                         Not bCreateMultipleExportRecords Then 'We KNOW, that column data is off the page and can not be used!!!! 15June4
                    psubR102()
                End If
                If bAlternateBeginDateMayCauseProblem Then
                    psubR103()
                End If
                If bCreateMultipleExportRecords And
                   Not bAuditRecap AndAlso
                   Not bmReportDetail Then
                    psubR104()
                End If
                psubR105()
                ' Nothing is copied when the warning routines added no lines.
                If salLines.Count > KickOutIsA6Salary Then
                    For iITotalSubscript = KickOutIsA6Salary To salLines.Count - 1
                        MLVText &= CStr(salLines(iITotalSubscript)) & smFeed
                    Next
                End If
                ' This note is added after the copy above, so it appears only in salLines and not
                ' in MLVText.
                If bColumnsShifted Then
                    salLines.Add(" ")
                    salLines.Add("Note:  Column totals have shifted position to the left due to size.")
                    salLines.Add(" ")
                End If
        End Select

    End Sub

End Class
