' Builds a bond trial-balance report in two parallel forms: rows for a list view, sent through
' psubmodListViewCreateICorD and MLV, and printable text lines collected in salLines. The caller
' passes a section number: 1 for the headers, 3 for each record, 4 to 8 for subtotal levels and 10
' for the report total, while 2 and 9 add nothing. psubTBABQCOMMON writes the list-view output for
' a section and then always hands the same section to psubTBABQCOMMONold for the text output. The
' two share form-level state such as iSection, daTotals, bNewTBAddExtraLine and the journal code
' and ID of the latest record, which the record section sets and the later subtotal sections read.
Imports System.Data.Odbc
Imports InterfaceRoutines
Partial Public Class FormReportFASBbond
    Inherits MasterForm

    '   Fill list view with what would have displayed in trial form.
    Private Sub psubTBABQCOMMON(ByVal iAmSection As Integer)
        '   Called only from modListView
        Dim iColumns As Integer = 17

        ' Every row this method sends to the list view carries 19 cells, one per format entry
        ' registered in section 1. This holds for the header, record, subtotal and report-total
        ' rows alike, so a column added to one list must be added to all of them in the same
        ' position.
        Dim iColumn As Integer
        Dim s As String
        Dim salTList As ArrayList

        ' Section 1 starts a new report: it clears the pending blank-line flag and resizes
        ' sIDColumn, so it must come before any record or subtotal section.
        If iAmSection = 1 Then
            bNewTBAddExtraLine = False
            ReDim sIDColumn(iColumns)
        End If
        iSection = iAmSection
        iColumn = 0
        salTList = New ArrayList
        s = ""
        ' The column format list is sent with "I" on the first section and again whenever
        ' RDReformat is set, so the list view learns the layout before any header or data row
        ' arrives.
        If iSection = 1 Or RDReformat Then   'For listview
            With salTList
                'NOTE, these should have twice as many than are on the form. So sections below of type we use. Form uses: L4|L4|R08|R8|R15|etc.
                .Add("L15")
                .Add("L4")
                .Add("L4") 'Run trantypes
                .Add("R09") 'Start Carr Bal
                .Add("R09") 'Start Carr Bal (dCarryingBalance)
                .Add("R09") 'Start Carr Bal (dCarryingBalance2)
                .Add("R09") 'Start Carr Bal (Status)
                .Add("R15") 'Payment added or This Trans Acc Int
                .Add("R15") 'Payment added or This Trans Acc Int
                .Add("R15") 'Payment added or This Trans Acc Int
                .Add("R15") 'TDebits TCredits or PPB
                .Add("R15") 'TDebits TCredits or PPB
                .Add("R15") 'TDebits TCredits or PPB
                .Add("R15") 'Payment added or This Trans Acc Int
                .Add("R15") 'Payment added or This Trans Acc Int
                .Add("R15") 'Payment added or This Trans Acc Int
                .Add("R6") 'Status
                .Add("R10") 'Mat Date
                .Add("R10") 'eDate
            End With
            smFormReportViewSortStuff = "" 'Can be used as <*RECORD*> sorting.
            For iColumn = 0 To salTList.Count - 1
                smFormReportViewSortStuff = smFormReportViewSortStuff & salTList(iColumn) & cmChar
            Next
            smFormReportViewSortStuff = smFormReportViewSortStuff & s  'telling it what to display when subtotal
            smFormReportViewSortStuff = ""
            ' The "I" call registers the 19 formats. salTList is then replaced so the section's
            ' own rows start from an empty list.
            psubmodListViewCreateICorD(salTList, "I")
            salTList = New ArrayList
        End If

        Select Case iSection
            Case 1
                Dim sColumn As String
                sColumn = "dThisPeriod"
                ' The deferral column header is the fixed "dThisPeriod" when several export
                ' records are being created. Otherwise it is "d" followed by the period label that
                ' modfunThisPeriod builds from amCF(2) and amCF(1).
                If bCreateMultipleExportRecords = False Then
                    sColumn = "d" & modfunThisPeriod("ThisPeriod", amCF(2), amCF(1))
                End If

                With salTList
                    .Add(saFName(30))
                    .Add("EI")
                    .Add("M")
                    .Add(saFName(3)) 'Desc
                    .Add(saFName(22))    'Mat Date
                    .Add(saFName(1)) 'Rate
                    .Add(saFName(16)) 'EIR
                    .Add(saFName(2)) 'Dol Rate
                    .Add(saFName(27)) 'Dollar EIR
                    .Add(saFName(8)) 'Carry Bal
                    .Add(sColumn)
                    .Add(saFName(25)) 'Status
                    .Add(saFName(26)) 'eDate
                    .Add("$CarryBal.")
                    .Add("$Par*Rate%")
                    .Add("Prior$CBal.*EIR%")
                    .Add("PPY")
                    .Add("Term:Days")
                    .Add("Term:Months")
                End With
                ' "C" sends the header captions; their order matches the data cells added in
                ' sections 3, 4 to 8 and 10.
                psubmodListViewCreateICorD(salTList, "C")
                salTList = New ArrayList
            Case 2, 9
            Case 3
                ' A subtotal that ended with a spacer leaves this flag set, so the first record
                ' after it gets one more blank list-view line before its row.
                If bNewTBAddExtraLine Then
                    MLV.Add(" ")
                    bNewTBAddExtraLine = False
                End If
                ' A record whose sDo entry is "0" gets no list-view row, though psubTBABQCOMMONold
                ' still writes its text lines.
                If sDo(iSection) <> "0" Then
                    With salTList
                        .Add(samRecord(30))
                        .Add(pfunEIcodeAdditions(False))
                        .Add(samRecord(14))
                        .Add(ShowAnyDate(samRecord(3)))
                        .Add(ShowAnyDate(samRecord(22)))
                        .Add(samRecord(1)) 'Rate
                        .Add(samRecord(16)) 'EIR
                        ' Amount cells come from this section's row of daTotals and are shown with
                        ' thousands separators and two decimals, e.g. 1234567.891 becomes
                        ' "1,234,567.89".
                        .Add(Format(daTotals(iSection, 2), "#,##0.00")) 'Dollar Rate
                        .Add(Format(daTotals(iSection, 10), "#,##0.00")) 'Dollar EIR
                        .Add(Format(daTotals(iSection, 1), "#,##0.00")) 'Carry Bal ONLY
                        .Add(Format(daTotals(iSection, 5), "#,##0.00")) 'Status
                        .Add(Format(daTotals(iSection, 6), "#,##0.00")) 'eDate
                        .Add(Format(daTotals(iSection, 7), "#,##0.00")) 'cbal;
                        .Add(Format(daTotals(iSection, 16), "#,##0.00")) 'Par*Rate process accum Inc or Exp;
                        .Add(Format(daTotals(iSection, 14), "#,##0.00")) '(dCarryingBalance * dDollarEIR);
                        .Add(Format(daTotals(iSection, 15), "#,##0.00")) '(precalculated variable) ((dMonths - 1) / 12) * (dPar * dRate)
                        .Add(samRecord(20))
                        Dim sTerm As String
                        Dim sTerm2 As String
                        sTerm = samRecord(7)
                        sTerm2 = ""
                        ' Field 7 holds the term as days/months, so "360/12" splits into "360" and
                        ' "12". Without a slash, reading sa(1) throws. The catch then keeps the
                        ' whole value as the days cell and leaves the months cell empty, so the
                        ' row still has its 19 cells.
                        Try
                            Dim sa() As String
                            sa = Split(samRecord(7), "/", -1, CompareMethod.Text)
                            sTerm = sa(0)
                            sTerm2 = sa(1)
                        Catch
                            sTerm = samRecord(7)
                        End Try

                        .Add(sTerm)
                        .Add(sTerm2)
                    End With
                    psubmodListViewCreateICorD(salTList, "D")
                    salTList = New ArrayList
                End If
            Case 4 To 8  'The sub and one more option Report detail= "report"
                ' A subtotal level whose iSubs entry is zero or less writes nothing and marks its
                ' section "0" in sDo.
                If iSubs(iSubTotal) > 0 Then
                    Dim x As Integer   'So we don't confuse the total with an iSubs value
                    x = iSubs(iSubTotal) 'Only set it if you are about to put a value in it
                    If x = 9 Or x = 10 Then
                        If sIorEJournalCode = "I" Then   '20210616Added
                            If x = 9 Then 'Changed them 20210616
                                x = 10
                            ElseIf x = 10 Then
                                x = 9
                            End If
                        End If
                    End If
                    ' Numbers above imMaxFields point into imMyReportSubtotals, with imMaxFields +
                    ' 1 mapping to entry 0. If the lookup throws, x keeps its value.
                    If x > imMaxFields Then
                        Try
                            x = imMyReportSubtotals(x - (imMaxFields + 1))
                        Catch
                        End Try
                    End If
                    sXAPPDescription = ""
                    ' Subtotals on field 30 are described by the ID of the latest record, and
                    ' field 6 subtotals by a fixed text for each break code. Every other field is
                    ' described by qfunXApp from the field and its break value.
                    If x = 30 And InStr(UCase(sXAPPDescription), "PARTIAL", vbBinaryCompare) = 0 Then
                        sXAPPDescription = sXAPPDescription & sIDNumberDescription
                    ElseIf x = 6 Then
                        ' Only the codes I, E, IR, ER and Z get a text; any other break value
                        ' leaves the description empty. IR and ER also record that the trial holds
                        ' reversal records.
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
                        sXAPPDescription = sXAPPDescription & qfunXApp(x, sTotalBreak(iSubTotal))
                    End If
                    Dim iST As Integer
                    iST = iSubTotal
                    ' For matrix output the subtotal level shown is one less, so level 3 is
                    ' labelled ST2 and gets two diamonds.
                    If bIsOutputMatrix Then
                        iST = iST - 1
                    End If
                    Dim ts As String
                    Dim i As Integer
                    ' The label starts with the section number minus three before cmfullRow, then
                    ' one smdiamond per level. For example, section 5 at level 2 with seven
                    ' records gives "2", cmfullRow, two diamonds, then "ST2:  7 records".
                    ts = iSection - 3 & cmfullRow
                    For i = 1 To iST
                        ts = ts & smdiamond
                    Next
                    ' The weighted rates must be calculated for this section before sDollarRate
                    ' and sDollarEIR are read into the row below.
                    psubCalculateWeightedRates(iSection)
                    ts = ts & "ST" & iST & ":  " & iaIDCount(iSection) & modfunPlural(iaIDCount(iSection), " record", " records")
                    With salTList
                        .Add(ts)
                        .Add(" ")
                        .Add(" ")
                        .Add(" ")
                        .Add(" ")
                        .Add(Format(sDollarRate, ""))
                        .Add(Format(sDollarEIR, ""))

                        .Add(Format(daTotals(iSection, 2), "#,##0.00"))
                        .Add(Format(daTotals(iSection, 10), "#,##0.00"))
                        .Add(Format(daTotals(iSection, 1), "#,##0.00"))
                        .Add(Format(daTotals(iSection, 5), "#,##0.00"))
                        .Add(Format(daTotals(iSection, 6), "#,##0.00"))
                        .Add(Format(daTotals(iSection, 7), "#,##0.00"))
                        .Add(Format(daTotals(iSection, 16), "#,##0.00"))
                        .Add(Format(daTotals(iSection, 14), "#,##0.00"))
                        .Add(Format(daTotals(iSection, 15), "#,##0.00"))
                        .Add(" ")
                        .Add(" ")
                        .Add(" ")
                    End With
                    psubmodListViewCreateICorD(salTList, "D")
                    salTList = New ArrayList
                    Dim sDesc As String
                    Dim s1 As String
                    Dim sID As String
                    Dim bb As Boolean
                    ' Below the totals row a description line goes to MLV, prefixed by a row ID
                    ' unless it is section 4 without report detail. With detail the ID is the
                    ' section minus three; without it, sections 5 to 8 use the section minus four,
                    ' so section 5 gets "1".
                    sDesc = saFName(x) & ": " & sXAPPDescription
                    bb = False
                    s1 = ""
                    sID = ""
                    If bmReportDetail Then
                        sID = iSection - 3 & cmfullRow
                        s1 = sID & sDesc
                        sID = iSection - 3 & cmfullRow
                        bb = True
                    ElseIf iSection = 4 Then
                        s1 = sDesc 'Don't add id for bond, xapp total
                    Else
                        'XAPP IDs tp output
                        sID = iSection - 4 & cmfullRow
                        s1 = sID & sDesc
                        bb = True
                    End If
                    MLV.Add(s1)

                    '   Only add New Loans total if there is one. Seeing no difference between immediate or end of month.
                    If daTotals(iSection, 12) <> 0 Then
                        Dim sNewLoan As String
                        sNewLoan = pfunNewLoanDeferralTotals(iSection)
                        MLV.Add(Trim(sID & sNewLoan))
                    End If
                    ' A spacer line is added only after prefixed description lines and only when
                    ' imSTPixels is at least 10. The flag makes the next record add another blank
                    ' line before its row.
                    If bb And imSTPixels >= 10 Then
                        bNewTBAddExtraLine = True
                        MLV.Add(" ")
                    End If
                Else
                    sDo(iSection) = "0"
                End If
            Case 10
                ' As for subtotals, weighted rates are refreshed for the report-total section
                ' before sDollarRate and sDollarEIR are formatted.
                psubCalculateWeightedRates(iSection) '20140212 removed this entire sub and put it into one sub. for cleanliness in every form.
                With salTList
                    .Add("Report Total")

                    .Add(" ")
                    .Add(" ")
                    .Add(" ")
                    .Add(" ")
                    .Add(Format(sDollarRate, ""))
                    .Add(Format(sDollarEIR, ""))


                    .Add(Format(daTotals(iSection, 2), "#,##0.00"))
                    .Add(Format(daTotals(iSection, 10), "#,##0.00"))

                    .Add(Format(daTotals(iSection, 1), "#,##0.00"))
                    .Add(Format(daTotals(iSection, 5), "#,##0.00"))
                    .Add(Format(daTotals(iSection, 6), "#,##0.00"))
                    .Add(Format(daTotals(iSection, 7), "#,##0.00"))
                    .Add(Format(daTotals(iSection, 16), "#,##0.00"))
                    .Add(Format(daTotals(iSection, 14), "#,##0.00"))

                    .Add(Format(daTotals(iSection, 15), "#,##0.00"))
                    .Add(" ")
                    .Add(" ")
                    .Add(" ")
                End With
                psubmodListViewCreateICorD(salTList, "D")
                salTList = New ArrayList
        End Select
        ' The text version of the same section is always built after the list-view rows. Any state
        ' it sets, such as the journal code and record ID, therefore applies to the next call
        ' here, not to this one.
        psubTBABQCOMMONold(iAmSection)
    End Sub

    ''' <summary>
    ''' Writes the printable text for each section into salLines and keeps the per-record tallies.
    ''' At section 10 it also adds the legend, copies that legend to MLVText and saves the collected
    ''' alFASBErrors.
    ''' </summary>
    Private Sub psubTBABQCOMMONold(ByVal iAmSection As Integer)
        '   Called only from modListView
        iSection = iAmSection
        Select Case iSection
            Case 1
                ' Section 1 starts a fresh alFASBErrors list and section 10 saves and replaces it,
                ' so its entries belong to one report run.
                alFASBErrors = New ArrayList
                bNewTBAddExtraLine = False
                psubTitle(1)
                salLines.Add("Records are grouped within general ledger accounts within EI subtotals, where E=Expense/premium and I=Income/discount.")
                salLines.Add("     'd' column headers are the deferrals, Expense and Income.")
                Dim sa(8) As String
                sa(0) = saFName(30)
                sa(1) = "EI"
                sa(2) = saFName(2)
                sa(3) = saFName(1)
                sa(4) = saShortFName(8)
                sa(5) = "d" & modfunThisPeriod("ThisPeriod", amCF(2), amCF(1))
                sa(6) = saShortFName(25)
                sa(7) = saShortFName(26)
                sa(8) = saFName(3)
                ' Without report detail the ID, EI and description headings are dropped and the
                ' first heading reads "Totals only".
                If bmReportDetail = False Then
                    sa(0) = "Totals only"
                    sa(1) = ""
                    sa(8) = ""

                End If
                salLines.Add(pfunTBABQCOMMONFormat("T", 1, Join(sa, cmChar)))
                salLines.Add("<Underline>")
                sa(0) = ""
                sa(1) = "M"
                sa(2) = saFName(27)
                sa(3) = saFName(16)
                sa(4) = "PPY/" & saFName(7)
                sa(5) = "$CarryBal."
                sa(6) = "Par*Rate"
                sa(7) = "PriorCBal*EIR"
                sa(8) = saFName(22)
                If bmReportDetail = False Then
                    sa(1) = ""
                    sa(8) = ""
                End If
                salLines.Add(pfunTBABQCOMMONFormat("T", 2, Join(sa, cmChar)))
            Case 2, 9
            Case 3
                Dim sSubTitle As String
                Dim sID As String
                Dim sa(8) As String
                If bNewTBAddExtraLine Then
                    bNewTBAddExtraLine = False
                End If
                ' A blank separator line goes in before the record when the section-4 count is
                ' exactly one and the report count exceeds one. It also needs either sDo(3) not
                ' "0" with iSubs(1) nonzero, or iSubs(2) nonzero.
                If iaIDCount(4) = 1 Then 'Superfluous. These have a one record select for performance reasons. &&&999999
                    If iaIDCount(10) > 1 Then
                        If (sDo(3) <> "0") And (iSubs(1) <> 0) Or (iSubs(2) <> 0) Then       'Up to .ag lines, ONLY need considered.
                            sSubTitle = "Start " & saFName(iSubs(1)) & " "
                            Select Case iSubs(1)
                                Case 3
                                Case Else
                            End Select
                            salLines.Add(" ")
                        End If
                    End If
                End If

                ' The journal code is the first character of field 6, so "IR" gives "I", and a
                ' blank field counts as "E". The subtotal sections read this value to decide
                ' whether to swap fields 9 and 10.
                If Trim(samRecord(6)) <> "" Then
                    sIorEJournalCode = samRecord(6).Substring(0, 1)
                Else
                    sIorEJournalCode = "E"
                End If
                ' The record ID is kept in sIDNumberDescription, which the next field-30 subtotal
                ' uses as its description.
                sID = samRecord(30)
                sIDNumberDescription = sID '   This was used in subcall

                Dim bPrintOriginalBalance As Boolean
                bPrintOriginalBalance = bFASBPrintOriginalBalance

                Dim sDataValueToIDColumns As String
                sDataValueToIDColumns = Trim(samRecord(7))
                If (sDataValueToIDColumns <> "") Then
                End If


                ' Each record prints as two "$" lines of nine cells. The second line shows field
                ' 20 ahead of the term, e.g. "12/360/12".
                sa(0) = sID
                sa(1) = sEICode
                sa(2) = ""
                sa(3) = samRecord(1)
                sa(4) = ""
                '13-boxes
                sa(5) = ""
                sa(6) = ""
                sa(7) = ""
                sa(8) = ShowAnyDate(samRecord(3))
                salLines.Add(pfunTBABQCOMMONFormat("$", 1, Join(sa, cmChar)))
                sa(0) = ""
                sa(1) = samRecord(14)
                sa(2) = ""
                '13-boxes
                sa(3) = samRecord(16)
                sa(4) = samRecord(20) & "/" & samRecord(7)
                sa(5) = ""
                sa(6) = ""
                sa(7) = ""
                sa(8) = ShowAnyDate(samRecord(22))
                salLines.Add(pfunTBABQCOMMONFormat("$", 2, Join(sa, cmChar)))

                ' The message prints only while sDo(3) isn't "0". It is cut to its first 150
                ' characters and goes both to the text lines and to the list view.
                If (sDo(3) <> "0") Then    'May have changed in detail sub
                    If Trim(sMSG) <> "" Then
                        Dim s2 As String
                        s2 = sMSG
                        If Len(s2) > 150 Then
                            s2 = sMSG.Substring(0, 150)
                        End If
                        salLines.Add(s2)
                        MLV.Add(s2)
                    End If
                End If
                ' Only exact "E" or "I" codes count toward daWorker and the maturity tallies.
                ' Only IR or ER codes count as reversal records instead.
                If samRecord(6) = "E" Or samRecord(6) = "I" Then
                    Dim i As Integer
                    'Add to Dn mod on total detail
                    i = 1
                    'worker stuff
                    If i > 0 And i < 6 Then
                        ' Each counted record adds one to daWorker(1). Field 28 then tallies it in
                        ' iMaturityCount slot 1 for "-1", slot 2 for "0" and slot 3 for "1"; other
                        ' values are not tallied.
                        daWorker(i) = daWorker(i) + 1
                        Select Case i
                            Case 1, 2, 3
                                If Trim(samRecord(28)) = "0" Then
                                    'good one
                                    iMaturityCount(2) = iMaturityCount(2) + 1
                                ElseIf Trim(samRecord(28)) = "-1" Then
                                    iMaturityCount(1) = iMaturityCount(1) + 1
                                ElseIf Trim(samRecord(28)) = "1" Then
                                    iMaturityCount(3) = iMaturityCount(3) + 1
                                End If
                        End Select
                    End If
                ElseIf samRecord(6) = "ER" Or samRecord(6) = "IR" Then
                    iActualReversalRecordCount = iActualReversalRecordCount + 1
                End If
            Case 4 To 8  'The sub and one more option Report detail= "report"
                ' Uses the same field choice, 9/10 swap, mapping and description as the list-view
                ' subtotal. Here the label is only the diamonds and the "ST" level, with no
                ' section number or record count, and psubTBABQCOMMONTotals writes the totals
                ' line.
                If iSubs(iSubTotal) > 0 Then
                    Dim x As Integer   'So we don't confuse the total with a iSubs value
                    x = iSubs(iSubTotal) 'Only set it if you are about to put a value in it
                    If x = 9 Or x = 10 Then
                        If sIorEJournalCode = "I" Then   '20210616Added
                            If x = 9 Then 'Changed them 20210616
                                x = 10
                            ElseIf x = 10 Then
                                x = 9
                            End If
                        End If
                    End If
                    If x > imMaxFields Then
                        Try
                            x = imMyReportSubtotals(x - (imMaxFields + 1))
                        Catch
                        End Try
                    End If
                    sXAPPDescription = ""
                    If x = 30 And InStr(UCase(sXAPPDescription), "PARTIAL", vbBinaryCompare) = 0 Then
                        sXAPPDescription = sXAPPDescription & sIDNumberDescription
                    ElseIf x = 6 Then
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
                        sXAPPDescription = sXAPPDescription & qfunXApp(x, sTotalBreak(iSubTotal))
                    End If
                    Dim iST As Integer
                    iST = iSubTotal
                    If bIsOutputMatrix Then
                        iST = iST - 1
                    End If
                    ' ts starts as Nothing, which & treats as empty, so at level 2 the label is
                    ' two diamonds followed by "ST2".
                    Dim ts As String = Nothing
                    Dim i As Integer
                    For i = 1 To iST
                        ts = ts & smdiamond
                    Next
                    ts = ts & "ST" & iST
                    psubTBABQCOMMONTotals(ts)
                    Dim sDesc As String
                    Dim s1 As String
                    Dim sID As String
                    Dim bb As Boolean
                    sDesc = saFName(x) & ": " & sXAPPDescription
                    ' The text output always gets the description without an ID prefix.
                    salLines.Add(sDesc)
                    bb = False
                    'Add include only WACCOLS
                    If bmReportDetail Then 'report detail shows wacols
                        s1 = ""
                        sID = iSection - 3 & cmfullRow
                        s1 = sID & sDesc
                        sID = iSection - 3 & cmfullRow
                        bb = True
                    ElseIf iSection = 4 Then
                        s1 = sDesc
                    Else
                        'XAPP IDs tp output
                        s1 = ""
                        sID = iSection - 4 & cmfullRow
                        s1 = sID & sDesc
                        bb = True
                    End If

                    '   Only add New Loans total if there is one. Seeing no difference between immediate or end of month.
                    If daTotals(iSection, 12) <> 0 Then    '20240717added or removed new loans option
                        Dim s As String
                        s = pfunNewLoanDeferralTotals(iSection)
                        salLines.Add(s & pfunImportTotal(iSection))

                    End If
                    ' Only the flag is set here; the blank lines themselves are written to the
                    ' list view by psubTBABQCOMMON.
                    If bb And imSTPixels >= 10 Then
                        bNewTBAddExtraLine = True
                    End If
                Else
                    sDo(iSection) = "0"
                End If
            Case 10
                Dim sNewDeferid As String
                sNewDeferid = ""

                ' Report totals are written by psubTBABQCOMMONTotals with the label "Report",
                ' after a blank line. The new-loan line follows when column 12 is nonzero, and
                ' that line also goes to MLV.
                salLines.Add(" ")
                psubTBABQCOMMONTotals("Report")

                If daTotals(iSection, 12) <> 0 Then
                    sNewDeferid = pfunNewLoanDeferralTotals(iSection)
                    salLines.Add(sNewDeferid & pfunImportTotal(iSection))
                    MLV.Add(sNewDeferid)
                End If
                Dim iRememberToComeBack As Integer
                ' The line count is saved before the legend so that everything from here through
                ' psubEndOfTrial can be copied into MLVText afterwards.
                iRememberToComeBack = salLines.Count
                salLines.Add(" ")

                salLines.Add("Records are grouped within general ledger accounts within EI subtotals, where E=Expense/premium and I=Income/discount.")
                salLines.Add("     'd' column headers are the deferrals, Expense and Income.")
                salLines.Add("PPY=Payments per year.  During a payment month, $CarryingBalance is increased by accumulated for Income, decreased for Expense.")
                salLines.Add(saFName(7) & " is Term in days / Term in months.")
                ' When only records with a deferral were imported, the legend says so.
                If Not bFASBImportAllLoans Then
                    sNewDeferid = "Only records having a Deferral amount were imported."
                    salLines.Add(sNewDeferid)
                End If
                'Summary of finalized and source code used for FR 
                If bFinalized Then
                    salLines.Add(iFinalized & modfunPlural(iFinalized, " (f) record was ", " (f) records were ") & " Finalized by system due to being in History file but not in import file.")
                End If
                ' A nonzero reversal count adds a line with the net count; e.g. 50 records with 4
                ' reversals gives "Net count = 46.". iaIDCount(iSection) here is the section-10
                ' total.
                If iActualReversalRecordCount Then
                    salLines.Add("Report count of records includes " & iActualReversalRecordCount & " " & "ER/IR reversal " & "" & modfunPlural(iActualReversalRecordCount, "record", "records") & ".  Net count = " & iaIDCount(iSection) - iActualReversalRecordCount & ".")
                End If
                salLines.Add("At general ledger Subtotal and Report levels:")
                salLines.Add("     " & saFName(1) & "= $Dollar weighted Rate average using " & saFName(2) & ".")
                salLines.Add("     " & saFName(16) & "= $Dollar weighted Effective Interest Rate average using " & saFName(27) & ".")
                salLines.Add("         Both exclude a rate of zero.")
                Dim sExportCal As String
                ' The deferral legend names the span: 3 export months gives "3 months", and 1 or
                ' less gives "the month".
                If iExportCalculateMonths > 1 Then
                    sExportCal = iExportCalculateMonths & " months"
                Else
                    sExportCal = "the month"
                End If
                salLines.Add("Column d" & modfunThisPeriod("ThisPer", amCF(2), amCF(1)) & ": Deferral recognition for " & sExportCal & ".  Normally a positive value for both Expense and Income.")
                Dim iEIRRecalcCode As Integer
                iEIRRecalcCode = iEIRRecalcCodes(0) '20240523siEIRrecalcCode
                salLines.Add(" ")

                psubEndOfTrial()

                ' Each line from the saved index onward is appended to MLVText, followed by
                ' smFeed. The column-shift note is added after this step, so it appears only in
                ' the text lines.
                If salLines.Count > iRememberToComeBack Then
                    Dim i As Integer
                    For i = iRememberToComeBack To salLines.Count - 1
                        MLVText = MLVText & salLines(i) & smFeed
                    Next
                End If

                If bColumnsShifted Then
                    salLines.Add(" ")
                    salLines.Add("Note:  Column totals have shifted position to the left due to size.")
                    salLines.Add(" ")
                End If
                ' When that flag is set, modDatasubSaveAnyFile writes the alFASBErrors lines to a
                ' file whose name includes imCompanyNumber. The list is emptied afterwards either
                ' way.
                If bFASBisforKen Then
                    modDatasubSaveAnyFile("FASBbondreports" & imCompanyNumber & ".txt", "FASB report", alFASBErrors, True)
                End If
                alFASBErrors = New ArrayList
        End Select
    End Sub

End Class
