' Writes the new-format TB report grid one section at a time, where each call of psubTBPPQ gets a
' section number: 1 sets up the column layout and header row, 3 writes one ID row, 4 to 9 write
' subtotal rows and 10 writes the report total. Audit recaps outside matrix mode and monthly
' history reconciliations are handed to other routines at the top. Every other call runs
' psubTBPPQOLD, and the grid rows here are added only when section 1 set bUseNewTBFormat. Each row
' is gathered in salWork and passed to psubmodListViewCreateICorD with "I", "C" or "D", while a
' parallel cmChar-delimited line in sGrapher may be added to alGraph. Form fields such as
' iFirstSTReducer, iTriggerGraph, alMLVRecaps, sMTX and the matrix and audit accumulators carry
' values from one section call to the next, so section 1 has to run first for each report.
Partial Public Class FormReport
    Inherits MasterForm

    ''' <summary>
    ''' iAmSection picks what this call writes: 1 header and columns, 3 one ID's row, 4 to 9 one
    ''' subtotal level, 10 grand totals, while 2 writes nothing. Nothing is returned; results go out
    ''' through psubmodListViewCreateICorD, MLV, alGraph and shared form fields.
    ''' </summary>
    Private Sub psubTBPPQ(ByVal iAmSection As Integer)
        'This subroutine outputs the TB for PPQ and has subroutines under it called and referenced throughout the whole program
        Dim iHvHit As Integer
        Dim salWork As ArrayList
        Dim sHDR As String
        Dim I As Integer
        Dim I2 As Integer
        Dim sDescription As String
        Dim scsv As String
        Dim iUpBack As Integer


        ' Audit recap outside matrix mode goes entirely to psubTBOneMonthPostingRecap and returns
        ' before the section 1 resets below, so none of this routine's state is touched on that
        ' path.
        If bAuditRecapWasTrue Then
            If bIsOutputMatrix = False Then
                Call psubTBOneMonthPostingRecap(iAmSection)
                Exit Sub
            End If
        End If
        ' Monthly history reconciliation also leaves early: the customer upload setting "QUANTA"
        ' picks the QUANTA routine and any other value goes to the BELTERA routine.
        If bHistoryReconIsMonthly Then
            Select Case ModCustomer.smSSJournalCustomUploadCreate
                Case "QUANTA"
                    Call psubMonthlyReconQUANTA(iAmSection)
                Case Else
                    psubMonthlyReconBELTERA(iAmSection)
            End Select
            Exit Sub
        End If
        ' These flags are reset only on section 1 and are read by the later section calls of the
        ' same report. New format is switched on only when the report is not exported, not an
        ' audit report and not creating multiple rows.
        If iAmSection = 1 Then
            bmGraphDidNegativeAmountsExist = False
            imSameColumnWidthCount = 0
            bNewTBAddExtraLine = False
            bUseNewTBFormat = False
            If CBExportReport.Checked = False And bAuditReport = False And bCreateMultipleRows = False Then
                bUseNewTBFormat = True
            End If
        End If
        ' The older routine runs on every call that gets this far, whichever format is chosen; the
        ' grid built below is extra output that happens only when bUseNewTBFormat is True.
        Call psubTBPPQOLD(iAmSection)
        If bUseNewTBFormat = True Then
            ' The section number is copied into the form-level iSection, which the rest of this
            ' routine uses to index daTotals, sDo, iaIDCount and the matrix and recon arrays.
            iSection = iAmSection
            I = 0
            ' Each new-format call starts with bSaveGrapher False; only paths that build a
            ' complete sGrapher line set it True, and only then can the end of the routine add
            ' that line to alGraph.
            bSaveGrapher = False
            salWork = New ArrayList 'Initializes the Report
            sHDR = ""

            ' The column layout and the graph header are built on section 1, or again whenever
            ' RDReformat is set; recap lists start empty here and iFirstSTReducer and
            ' iTriggerGraph go back to their starting values.
            If iSection = 1 Or RDReformat = True Then
                salpageRecaps = New ArrayList
                alMLVRecaps = New ArrayList
                iFirstSTReducer = 0
                iTriggerGraph = 0
                ' With multiple export records the trigger starts at the month count, so with two
                ' or more months the graph survives the report-total check even with few subtotal
                ' groups; otherwise it starts at 0 and must reach 2 from subtotal rows.
                If bCreateMultipleExportRecords = True Then
                    iTriggerGraph = iExportCalculateMonths
                Else
                End If

                ' Codes starting with "U" turn alternates off. Substring(0, 1) needs smAPPU to
                ' have at least one character, a precondition shared by every such test in this
                ' routine.
                If smAPPU.Substring(0, 1) = "U" Then
                    bDisplayAlternates = False
                Else
                    ' iSubs(1) = 0 means no subtotal field is set, so no graph header is started
                    ' and bSaveGrapher stays False.
                    If iSubs(1) = 0 Then
                    Else
                        Try 'This determines if there are multiple subtotals and exactly what the subtotals are.
                            '     it has to handle the pre-programmed ones and the custom ones, comma delimited here
                            If bIsOutputMatrix = True Then
                                iFirstSTReducer = 2
                                If iSubs(2) = 30 And iSubs(3) = 0 Then
                                End If
                                If iSubs(2) <> 30 Then
                                    iFirstSTReducer = 1
                                End If
                            End If
                            Dim sSubs As String = iSubs(1) & "+" & iSubs(2) & "+" & iSubs(3)
                            bSaveGrapher = True
                            ' Graph header is "C", then the subtotal field names joined by "\",
                            ' then "More Desc" and "Count ". An index error on this first lookup
                            ' reaches the outer Catch, which empties sGrapher; errors inside the
                            ' loop are swallowed and keep the names gathered so far.
                            sGrapher = sGrapher & "C" & cmChar & saFName(iSubs(1 + iFirstSTReducer))
                            Try
                                For I = 2 + iFirstSTReducer To UBound(iSubs)
                                    If iSubs(I) <> 0 Then
                                        sGrapher = sGrapher & "\" & saFName(iSubs(I))
                                    End If
                                Next I

                            Catch 'nothing needs to be done here.
                            End Try
                            sGrapher = sGrapher & cmChar & "More Desc"
                            sGrapher = sGrapher & cmChar & "Count "

                        Catch
                            sGrapher = ""
                        End Try
                    End If
                End If
                ' imRVWidthReportNumber is 1 for the normal layout and is raised to 2 further down
                ' when matrix output is on.
                imRVWidthReportNumber = 1
                Dim scolorColumn As String = ""
                ' One spec per grid column, each an L or R with a number. The order here must
                ' match the header row in section 1 and every data row in sections 3, 4 to 9 and
                ' 10, or every later cell lands under the wrong heading. sHDR collects a comma
                ' list of codes and scolorColumn a comma list with "lg" marks.
                With salWork
                    .Add("L30")

                    ' Codes starting with "U" get no second column; their header leaves it out and
                    ' their subtotal rows merge the first two cells into one.
                    If smAPPU.Substring(0, 1) <> "U" Then
                        .Add("L20")
                    End If

                    .Add("L06")

                    .Add("R09")

                    If smAPPU.Substring(0, 1) <> "U" Then
                        sHDR = "1,1,30,3"
                        scolorColumn = ",,,"
                    Else
                        sHDR = "1,30,3"
                        scolorColumn = ",,"
                    End If


                    .Add("R13")
                    sHDR = sHDR & ",4"
                    scolorColumn = scolorColumn & ","
                    ' Matrix mode adds one column per month from 1 to iExportCalculateMonths,
                    ' three per month with bIncludeMultipleExportBalances, then one total column.
                    ' Example: 12 months with balances gives 36 month columns plus the total, so
                    ' imSameColumnWidthCount grows by 37.
                    If bIsOutputMatrix = True Then
                        imRVWidthReportNumber = 2
                        imGraphMultipleMonths = 1
                        For I = 1 To iExportCalculateMonths
                            .Add("R13")
                            imSameColumnWidthCount = imSameColumnWidthCount + 1
                            sHDR = sHDR & ",4"
                            scolorColumn = scolorColumn & ","
                            If bIncludeMultipleExportBalances Then
                                imGraphMultipleMonths = 2
                                .Add("R13")
                                imSameColumnWidthCount = imSameColumnWidthCount + 1
                                sHDR = sHDR & ",4"
                                .Add("R13")
                                imSameColumnWidthCount = imSameColumnWidthCount + 1
                                sHDR = sHDR & ",4"
                                scolorColumn = scolorColumn & ",,lg"
                            End If
                        Next I
                        .Add("R13")
                        imSameColumnWidthCount = imSameColumnWidthCount + 1
                        sHDR = sHDR & ",4"
                        scolorColumn = scolorColumn & ","
                        If bIncludeMultipleExportBalances = False Then
                        Else
                        End If
                    Else
                        .Add("R13")
                        sHDR = sHDR & ",4"
                        scolorColumn = scolorColumn & ","
                    End If
                    ' Without multiple balances two amount columns follow; with them, the
                    ' per-month triples above take their place and these two are left out.
                    If bIncludeMultipleExportBalances = False Then
                        .Add("R13")
                        .Add("R13")
                        imSameColumnWidthCount = imSameColumnWidthCount + 2
                        sHDR = sHDR & ",4,4"
                        scolorColumn = scolorColumn & ",,lg"
                    End If
                    ' These two narrow columns line up with the Term and ToGo headers.
                    .Add("R05")
                    .Add("R05")
                    sHDR = sHDR & ",7,7"
                    ' Detail reports get two more columns, which line up with the sST2 and
                    ' sST2Type headers.
                    If bIWasbmReportDetail = True Then
                        .Add("R09")
                        .Add("R02")
                        sHDR = sHDR & ",3,6"
                    End If
                    ' Alternates add a Salvage column for FXQ, and four more columns for detail
                    ' reports.
                    If bDisplayAlternates = True Then
                        If smAPPU = "FXQ" Then
                            .Add("R10")
                            sHDR = sHDR & ",4"
                        End If
                        If bIWasbmReportDetail = True Then


                            .Add("R09")
                            .Add("R10")
                            .Add("R08")
                            sHDR = sHDR & ",18,19,20"

                            .Add("R09")
                            sHDR = sHDR & ",8"
                        End If
                    End If
                    ' Nine recon columns appear only when an audit recap runs in matrix mode; the
                    ' header and the rows of sections 4 to 10 each add exactly nine cells to
                    ' match.
                    If (bAuditRecapWasTrue And bIsOutputMatrix) Then
                        .Add("L15")
                        sHDR = sHDR & ",9"
                        .Add("R17")
                        sHDR = sHDR & ",4"
                        .Add("R15")
                        sHDR = sHDR & ",4"
                        .Add("R15")
                        sHDR = sHDR & ",4"
                        .Add("R15")
                        sHDR = sHDR & ",4"
                        .Add("R15")
                        sHDR = sHDR & ",4"
                        .Add("R17")
                        sHDR = sHDR & ",4"
                        .Add("R15")
                        sHDR = sHDR & ",4"
                        .Add("R15")
                        sHDR = sHDR & ",4"
                    End If
                    ' Extra TB columns come as three, then two more when iaFLen(16) > 0, then six;
                    ' the header, ID rows, subtotal rows and total row repeat the same 3 + 2 + 6
                    ' pattern.
                    If bAddMoreTBStuff Then
                        .Add("L10")
                        .Add("L10")
                        .Add("L08")
                        sHDR = sHDR & ",13,14,15"
                        If iaFLen(16) > 0 Then
                            .Add("L09")
                            .Add("L10")
                            sHDR = sHDR & ",16,17"
                        End If
                        sHDR = sHDR & ",2,2,2"
                        .Add("L10")
                        .Add("L10")
                        .Add("L10")
                        sHDR = sHDR & ",2,2,2"
                        .Add("L10")
                        .Add("L10")
                        .Add("L10")
                    End If
                    ' Four unit columns, filled from dUnitTotals or with blanks in every row type.
                    If bmMorePPQMethodsAreInUse Then
                        .Add("R10")
                        .Add("R10")
                        .Add("R10")
                        .Add("R10")
                    End If

                    If bDisplayNotes Then
                        .Add("L125")
                    End If
                End With
                ' The comma list of column marks is kept in a form field for the Excel output to
                ' use.
                smPopulateExcelWithColumnColors = scolorColumn
                smFormReportViewSortStuff = ""
                smFormReportViewSalPageStuff = ""

                For I = 0 To salWork.Count - 1
                    smFormReportViewSortStuff = smFormReportViewSortStuff & salWork(I) & cmChar
                Next
                smFormReportViewSortStuff = smFormReportViewSortStuff & sHDR
                smFormReportViewSortStuff = ""
                ' The spec list goes out with "I", and salWork gets a new ArrayList so the header
                ' row starts empty.
                Call psubmodListViewCreateICorD(salWork, "I") 'Receives this information (section and columns and salWork which is the header information)
                salWork = New ArrayList  'Initializes the Report
            End If
            Select Case iSection
                Case 1
                    ' The header row is built together with scsv, a comma list with one format
                    ' code per header cell (GL, A, N, D, M, R), stored in
                    ' smPopulateExcelWithColorColumnFormats once the row is complete.
                    scsv = "GL,"
                    Dim sdescript As String
                    sdescript = saFName(24)
                    ' Single-period reports title the amount column with the period name built
                    ' from amCF(2) and amCF(1); multiple-export runs keep saFName(24).
                    If bCreateMultipleExportRecords = False Then
                        sdescript = modfunThisPeriodFullName("ThisPeriod", amCF(2), amCF(1))
                    Else
                    End If
                    Dim sR As String = "ID"
                    If smAPPU.Substring(0, 1) = "U" Then
                        sR = "Row"
                    End If
                    Dim sST1 As String = ModCustomer.saShortFName(3)
                    Dim sST2 As String = ModCustomer.saShortFName(12)
                    Dim sST2Type As String = "M"

                    ' Summary reports title the third and fourth columns ST and Records, because
                    ' in those reports the columns hold the diamond subtotal label and the record
                    ' count that subtotal rows put in sIDColumn(3) and sIDColumn(4).
                    If bIWasbmReportDetail = False Then
                        sR = "ST"
                        sST1 = "Records"
                    End If
                    With salWork
                        Dim sColumn1Header As String
                        sColumn1Header = saFName(1)
                        If smAPPU.Substring(0, 1) <> "U" Then
                            ' Double-click editing, on column 2, is turned on only for detail
                            ' reports that don't come from an extract file. The hint joins the
                            ' heading only outside marketing mode and when the record did not come
                            ' from history.
                            If bIWasbmReportDetail = True And bExtractFileIsActive = False Then
                                bmOkayToEditAReportRecord = True
                                imOkayToEditIDColumn = 2
                                If bmMarketing = False And bmOkayToEditARecordWasFromHistory = False Then
                                    sColumn1Header = sColumn1Header & " (double click row to edit record)"
                                    imOkayToEditIDColumn = 2
                                End If
                            End If
                        End If

                        .Add(sColumn1Header)
                        scsv = "GL,"
                        If smAPPU.Substring(0, 1) <> "U" Then
                            If bAddMoreTBStuff = True Then
                                ' With bAddMoreTBStuff the second column is titled "#1" to pair
                                ' with the "#2" to "#4" columns added later, unless saFName(2)
                                ' already contains "#", in which case it is used as is.
                                If InStr(saFName(2), "#") = 0 Then
                                    .Add(saShortFName(2) & " #1")
                                Else
                                    .Add(saFName(2))
                                End If
                            Else
                                .Add(saFName(2))
                            End If
                            scsv = scsv & "A,"
                        End If

                        .Add(sR)
                        .Add(sST1)
                        .Add(saFName(4))
                        scsv = scsv & "N,D,M,"

                        ' The last heading added, saFName(4), joins the graph header, whose
                        ' entries must come in the same order as the values that subtotal and
                        ' total lines add to sGrapher.
                        sGrapher = sGrapher & cmChar & salWork(salWork.Count - 1)
                        Dim smonYR As String = ""
                        If bIsOutputMatrix = True Then
                            ' sMTX keeps each month's graph heading, indexed 1 to
                            ' iExportCalculateMonths, so section 10 can label the month totals it
                            ' writes to the ReportView file.
                            ReDim sMTX(iExportCalculateMonths)
                            For I = 1 To iExportCalculateMonths
                                .Add(sMatrixHeadings(I))
                                scsv = scsv & "A,"
                                Try
                                    smonYR = salWork(salWork.Count - 1).Substring(0, 6)
                                Catch
                                    smonYR = ""
                                End Try

                                ' The graph heading pairs the month with saShortFName(24), or with
                                ' saShortFName(26) when book values are shown.
                                If bIsOutputMatrixBookValues = False Then
                                    sGrapher = sGrapher & cmChar & sMatrixGraphHeadings(I) & " " & ModCustomer.saShortFName(24)
                                    sMTX(I) = sMatrixGraphHeadings(I) & " " & ModCustomer.saShortFName(24)
                                Else
                                    sGrapher = sGrapher & cmChar & sMatrixGraphHeadings(I) & " " & ModCustomer.saShortFName(26)
                                    sMTX(I) = sMatrixGraphHeadings(I) & " " & ModCustomer.saShortFName(26)
                                End If
                                ' With multiple balances the graph header gets four entries per
                                ' month (the amount heading, then fields 4, 25 and 26) while the
                                ' grid gets three. Subtotal and total lines match this by adding
                                ' dMatrixTotalsCost to sGrapher only.
                                If bIncludeMultipleExportBalances Then
                                    sGrapher = sGrapher & cmChar & sMatrixGraphHeadings(I) & " " & ModCustomer.saShortFName(4)

                                    .Add(ModCustomer.saShortFName(25))
                                    sGrapher = sGrapher & cmChar & sMatrixGraphHeadings(I) & " " & ModCustomer.saShortFName(25)
                                    .Add(ModCustomer.saShortFName(26))
                                    sGrapher = sGrapher & cmChar & sMatrixGraphHeadings(I) & " " & ModCustomer.saShortFName(26)
                                    scsv = scsv & "M,M,"
                                End If
                            Next
                            ' Total heading is the month count, "Month" and the first three
                            ' characters of saShortFName(24); 12 months gives "12Month" followed
                            ' by those three characters. Substring(0, 3) needs at least three
                            ' characters there.
                            .Add(iExportCalculateMonths & "Month" & ModCustomer.saShortFName(24).Substring(0, 3))
                            sGrapher = sGrapher & cmChar & iExportCalculateMonths & " Month" & saFName(24)
                            scsv = scsv & "M,"
                        Else
                            .Add(sdescript)
                            scsv = scsv & "M,"
                            sGrapher = sGrapher & cmChar & salWork(salWork.Count - 1)
                            ' smonYR is the first six characters of the period name with "-"
                            ' turned into "'", and it prefixes the two balance headings in the
                            ' graph header; the period name must be at least six characters long.
                            smonYR = sdescript.Substring(0, 6).Replace("-", "'")
                        End If
                        If bIncludeMultipleExportBalances = False Then
                            If bIsOutputMatrix = True Then
                                .Add(ModCustomer.saShortFName(25))
                                .Add(ModCustomer.saShortFName(26))
                                scsv = scsv & "M,M,"
                                ' In matrix mode both balance graph headings take the heading at
                                ' UBound(sMatrixHeadings), the last month.
                                sGrapher = sGrapher & cmChar & sMatrixGraphHeadings(UBound(sMatrixHeadings)) & " " & ModCustomer.saShortFName(25)
                                sGrapher = sGrapher & cmChar & sMatrixGraphHeadings(UBound(sMatrixHeadings)) & " " & ModCustomer.saShortFName(26)
                            Else
                                .Add(saFName(25))
                                sGrapher = sGrapher & cmChar & smonYR & salWork(salWork.Count - 1)
                                .Add(ModCustomer.saShortFName(26))
                                sGrapher = sGrapher & cmChar & smonYR & salWork(salWork.Count - 1)
                                scsv = scsv & "M,M,"
                            End If
                        End If
                        .Add("Term")
                        .Add("ToGo")
                        scsv = scsv & "N,N,"
                        If bIWasbmReportDetail = True Then
                            .Add(sST2)
                            .Add(sST2Type)
                            scsv = scsv & "D,N,"
                        End If
                        If bDisplayAlternates = True Then
                            If smAPPU = "FXQ" Then
                                .Add("Salvage")
                                scsv = scsv & "M,"
                            End If
                            If bIWasbmReportDetail = True Then
                                .Add(ModCustomer.saShortFName(18))
                                .Add(ModCustomer.saShortFName(19))
                                .Add(ModCustomer.saShortFName(20))
                                .Add(ModCustomer.saShortFName(8))
                                scsv = scsv & "D,M,N,D,"
                            End If
                        End If
                        ' Recon headings carry [R1] to [R9] prefixes except in marketing mode. The
                        ' signs show how the columns combine: begin balance plus new records plus
                        ' adjustments, minus the modAmoType column, gives the net change; recon
                        ' balance minus actual balance gives the variance. Begin balance takes its
                        ' month from amCF(2) and recon balance from amCF(1).
                        If (bAuditRecapWasTrue And bIsOutputMatrix) Then
                            If bmMarketing = False Then
                                If smAPPU = "DEQ" Then
                                    .Add("[R1]" & "Recon for")
                                    scsv = scsv & "A,"
                                Else
                                    .Add("[R1]" & "Recon for")
                                    scsv = scsv & "A,"
                                End If
                                .Add("[R2]" & modfunGetAlphaMonthTick(amCF(2)) & "BeginBalance")
                                .Add("[R3]+" & "NewRecords")
                                .Add("[R4]+" & "Adjustments")
                                .Add("[R5]-" & ModCustomer.modAmoType)
                                .Add("[R6]=" & "NetChange")
                                .Add("[R7]" & modfunGetAlphaMonthTick(amCF(1)) & "ReconBalance")
                                .Add("[R8]-" & "ActualBalance")
                                .Add("[R9]=" & "Variance")
                                scsv = scsv & "M,M,M,M,M,M,M,M,"
                            Else
                                If smAPPU = "DEQ" Then
                                    .Add("Recon for")
                                    scsv = scsv & "A,"
                                Else
                                    .Add("Recon for")
                                    scsv = scsv & "A,"
                                End If
                                .Add(modfunGetAlphaMonthTick(amCF(2)) & "BeginBalance")
                                .Add("+" & "NewRecords")
                                .Add("+" & "Adjustments")
                                .Add("-" & ModCustomer.modAmoType)
                                .Add("=" & "NetChange")
                                .Add(modfunGetAlphaMonthTick(amCF(1)) & "ReconBalance")
                                .Add("-" & "ActualBalance")
                                .Add("=" & "Variance")
                                scsv = scsv & "M,M,M,M,M,M,M,M,"
                            End If
                        End If
                        ' Extra TB headings in the same 3 + 2 + 6 order as their column specs.
                        If bAddMoreTBStuff = True Then
                            .Add(ModCustomer.saShortFName(13))
                            .Add(ModCustomer.saShortFName(14))
                            .Add(ModCustomer.saShortFName(15))
                            scsv = scsv & "A,A,A,"
                            If iaFLen(16) > 0 Then
                                .Add(ModCustomer.saShortFName(16))
                                .Add(ModCustomer.saShortFName(17))
                                scsv = scsv & "A,A,"
                            End If
                            .Add(saShortFName(2) & " #2")
                            .Add(saShortFName(2) & " #3")
                            .Add(saShortFName(2) & " #4")
                            .Add(ModCustomer.saShortFName(9))
                            .Add(ModCustomer.saShortFName(10))
                            .Add(ModCustomer.saShortFName(11))
                            scsv = scsv & "A,A,A,GL,GL,GL,"
                        End If
                        ' Unit headings; matrix mode and normal mode use the same text.
                        If bmMorePPQMethodsAreInUse Then
                            .Add("TotalUnits")
                            If bIsOutputMatrix = True Then
                                .Add("UnitsThisPeriod")
                            Else
                                .Add("UnitsThisPeriod")
                            End If
                            .Add("AccumulatedUnits")
                            .Add("RemainingUnits")
                            scsv = scsv & "R,R,R,R,"
                        End If
                        If bDisplayNotes Then
                            .Add("Notes")
                            scsv = scsv & "A,"
                        End If
                    End With
                    smPopulateExcelWithColorColumnFormats = scsv

                    ' The finished header row goes out with "C" and salWork is renewed for the
                    ' next row.
                    Call psubmodListViewCreateICorD(salWork, "C") 'Receives this information (section and columns and salWork which is the header information)
                    salWork = New ArrayList

                ' Section 2 writes nothing in this routine.
                Case 2
                    'only used by update/1x1 report. Has been made invalid with qsubOkayToChangeCriteriaField. No problem.

                Case 3
                    bSaveGrapher = False
                    ' A blank MLV line comes before this ID row when the last subtotal row asked
                    ' for spacing (bDoZero with imSTPixels of 10 or more); the flag is cleared so
                    ' only one blank line is added.
                    If bNewTBAddExtraLine = True Then
                        MLV.Add(" ")
                        bNewTBAddExtraLine = False
                    End If

                    ' The first record field is saved so that a following subtotal on field 30 can
                    ' name this ID in sXAPP and in its graph label.
                    sSaveIDName = samRecord(1)
                    ' sDo(iSection) = "0" turns this section's output off; the saved ID name above
                    ' is still updated.
                    If sDo(iSection) = "0" Then
                    Else
                        ' The row is built from sIDColumn right after psubFillIDColumnData runs,
                        ' with the amount cells taken from this section's daTotals columns 1, 5, 6
                        ' and 7, followed by samRecord(7) and samRecord(28).
                        Call psubFillIDColumnData()
                        With salWork
                            .Add(sIDColumn(1))
                            If smAPPU.Substring(0, 1) <> "U" Then
                                .Add(sIDColumn(2))
                                If daTotals(iSection, 1) > 0 Then
                                Else
                                End If
                            End If
                            .Add(sIDColumn(3))
                            .Add(sIDColumn(4))
                            .Add(Format(daTotals(iSection, 1), "#,##0.00"))

                            .Add(Format(daTotals(iSection, 5), "#,##0.00"))
                            .Add(Format(daTotals(iSection, 6), "#,##0.00"))
                            .Add(Format(daTotals(iSection, 7), "#,##0.00"))
                            .Add(samRecord(7))
                            .Add(samRecord(28))
                            If bIWasbmReportDetail = True Then
                                .Add(sIDColumn(5))
                                .Add(sIDColumn(6))
                            End If
                            If bDisplayAlternates = True Then
                                If smAPPU = "FXQ" Then
                                    .Add(Format(daTotals(iSection, 2), "#,##0.00"))
                                End If
                                If bIWasbmReportDetail = True Then
                                    .Add(sIDColumn(7))
                                    .Add(sIDColumn(8))
                                    .Add(sIDColumn(9))
                                    .Add(sTakePriorColumn)
                                Else
                                    'Do nothing
                                End If
                            End If
                            If bAddMoreTBStuff = True Then
                                .Add(sIDColumn(12))
                                .Add(sIDColumn(13))
                                .Add(sIDColumn(14))
                                If iaFLen(16) > 0 Then
                                    .Add(sIDColumn(15))
                                    .Add(sIDColumn(16))
                                End If
                                .Add(sIDColumn(17))
                                .Add(sIDColumn(18))
                                .Add(sIDColumn(19))
                                .Add(sIDColumn(20))
                                .Add(sIDColumn(21))
                                .Add(sIDColumn(22))
                            End If
                            If bmMorePPQMethodsAreInUse Then
                                ' Units show only when the first unit total is non-zero; otherwise
                                ' four blanks keep the column count.
                                If dUnitTotals(iSection, 1) <> 0 Then
                                    .Add(Format(dUnitTotals(iSection, 1), "#,##0.00000"))
                                    .Add(Format(dUnitTotals(iSection, 2), "#,##0.00000"))
                                    .Add(Format(dUnitTotals(iSection, 3), "#,##0.00000"))
                                    .Add(Format(dUnitTotals(iSection, 4), "#,##0.00000"))
                                Else
                                    .Add(" ")
                                    .Add(" ")
                                    .Add(" ")
                                    .Add(" ")
                                End If
                            End If

                            ' The pending note for this ID is used and then cleared, so it can't
                            ' show up on the next ID's row.
                            If bDisplayNotes Then
                                sIDColumn(23) = smmodIDNotesForOneId
                                .Add(sIDColumn(23))
                                smmodIDNotesForOneId = ""
                            End If
                        End With
                        Call psubmodListViewCreateICorD(salWork, "D") 'Receives this information (section and columns and salWork which is the header information)
                    End If
                Case 4, 5, 6, 7, 8, 9
                    Dim bDoZero As Boolean
                    ' A subtotal level with no field (iSubs(iSubTotal) = 0) is marked off in sDo
                    ' at the bottom, and later calls for that section skip their output.
                    If iSubs(iSubTotal) > 0 Then
                        bDoZero = False
                        ' Section 4 on field 23 during multiple export records writes no row, but
                        ' the matrix totals below are still reset.
                        If bCreateMultipleExportRecords = True And iSection = 4 And iSubs(iSubTotal) = 23 Then
                            bSaveGrapher = False
                        Else
                            If sDo(iSection) = "0" Then
                                bSaveGrapher = False
                            Else
                                bSaveGrapher = True
                                ' In short files, when section 6 subtotals on field 11, the group
                                ' count equals alWork.Count and the break value is blank, Exit
                                ' Select leaves the whole Select Case iSection, so no row, no ACR
                                ' line and no matrix reset happen on this call.
                                If bShortFile = True Then
                                    If iSection = 6 And iSubs(iSubTotal) = 11 Then
                                        If iaIDCount(iSection) = alWork.Count Then
                                            If UCase(Trim(sTotalBreak(iSubTotal))) = "<BLANK VALUE>" Then
                                                Exit Select
                                            End If
                                        End If
                                    End If
                                End If
                                If daTotals(iSection, 1) < 0 Then
                                    bmGraphDidNegativeAmountsExist = True
                                End If
                                ' Field numbers above imMaxFields are custom subtotals and are
                                ' mapped through imMyReportSubtotals; with imMaxFields 40, field
                                ' 42 reads index 1. A failed lookup keeps the raw number.
                                Dim iHv2 As Integer = iSubs(iSubTotal)
                                If iHv2 > imMaxFields Then
                                    Try
                                        iHv2 = imMyReportSubtotals(iHv2 - (imMaxFields + 1))
                                    Catch
                                    End Try
                                End If
                                sXAPPDescription = ""
                                Dim bDoOutput As Boolean = True
                                ' Only levels deeper than iFirstSTReducer rebuild sIDColumn and
                                ' the graph line; each pass at the first such level adds one to
                                ' iTriggerGraph, which section 10 needs to be at least 2 to keep
                                ' the graph.
                                If (iSubTotal > iFirstSTReducer) Then
                                    bSaveGrapher = True
                                    bDoOutput = True
                                    If iSubTotal = iFirstSTReducer + 1 Then
                                        iTriggerGraph += 1
                                    End If
                                Else
                                    bSaveGrapher = False 'Commented to remove grapher when sorting by subtotals.
                                    bDoOutput = False
                                End If
                                ' sXAPP feeds only the "Recon for" cell: the saved ID name for
                                ' field 30, qfunXApp's text for fields 9 and 10 under DEQ, PPQ and
                                ' FXQ, or an sIDColumn entry when bAddMoreTBStuff. Any error
                                ' leaves the value set before.
                                Dim sXAPP As String = ""
                                If iHv2 = 30 Then
                                    sXAPP = sSaveIDName
                                End If
                                Try
                                    Select Case smAPPU
                                        Case "DEQ"
                                            If iHv2 = 9 Or iHv2 = 10 Then
                                                sXAPP = qfunXApp(iHv2, sTotalBreak(iSubTotal))
                                            Else
                                                If bAddMoreTBStuff Then
                                                    sXAPP = sIDColumn(20)           'this is supposed to be sort code 2. can we do it for grapher, total the expense
                                                End If
                                            End If
                                        Case "PPQ", "FXQ"
                                            If iHv2 = 10 Or iHv2 = 9 Then
                                                sXAPP = qfunXApp(iHv2, sTotalBreak(iSubTotal))
                                            Else
                                                If bAddMoreTBStuff Then
                                                    sXAPP = sIDColumn(21)           'this is supposed to be sort code 2. can we do it for grapher, total the expense
                                                End If
                                            End If
                                    End Select
                                Catch
                                End Try
                                If bDoOutput = True Then
                                    ' ReDim without Preserve empties all 24 slots, so nothing from
                                    ' the last ID row carries into this subtotal row; slots 5 to 9
                                    ' and 12 to 22 stay empty.
                                    ReDim sIDColumn(23)
                                    sXAPPDescription = sXAPPDescription & qfunXApp(iHv2, sTotalBreak(iSubTotal))
                                    sIDColumn(1) = sXAPPDescription
                                    sIDColumn(2) = saFName(iSubs(iSubTotal))
                                    ' The weighted term and to-go values wait in slots 10 and 11
                                    ' and are written into the row after the balance amounts.
                                    sIDColumn(10) = pfunWeightedTerm()
                                    sIDColumn(11) = pfunWeightedToGo()
                                    Dim sdbName As String = sIDColumn(1)
                                    If iHv2 = 30 Then
                                        sdbName = "ID" & sTotalBreak(iSubTotal) & " " & sSaveIDName
                                    End If
                                    ' The graph line starts with the level counted from
                                    ' iFirstSTReducer, then the name, break value and record
                                    ' count; iSubTotal 3 with reducer 1 starts with "2". Field 30
                                    ' uses "ID", the break value and the saved ID name as its
                                    ' name.
                                    sGrapher = iSubTotal - iFirstSTReducer & cmChar & sdbName & cmChar & _
                                               sTotalBreak(iSubTotal) & cmChar & _
                                               Format(iaIDCount(iSection), "#,##0")
                                    ' The label repeats smdiamond once per level, then "ST" and
                                    ' the level, and matrix mode counts one level less. Example:
                                    ' iSubTotal 3 outside matrix mode gives three diamonds and
                                    ' "ST3". Marketing mode leaves the cell blank.
                                    Dim isub As Integer = iSubTotal
                                    If bIsOutputMatrix = True Then
                                        isub = isub - 1
                                    End If
                                    Dim sDiam As String = Nothing
                                    For I = 1 To isub
                                        sDiam = sDiam & smdiamond
                                    Next I
                                    Dim sDiam2 As String = sDiam & "ST" & isub
                                    If bmMarketing = True Then
                                        sDiam2 = ""
                                    End If
                                    sIDColumn(3) = sDiam2
                                    sDiam = sDiam & "ST" & isub & " " & saFName(iSubs(iSubTotal)) & ": "
                                    If bIWasbmReportDetail = True Then
                                        sIDColumn(4) = Format(iaIDCount(iSection), "#,##0") & modfunPlural(iaIDCount(iSection), " record", " records")
                                    Else
                                        sIDColumn(4) = Format(iaIDCount(iSection), "#,##0")
                                    End If
                                    ' The first cell may get a level number and cmfullRow in front
                                    ' of the description, and each branch that adds one sets
                                    ' bDoZero. Examples: matrix section 7 gives "2"; outside
                                    ' matrix with multiple export records, section 4 gives "1";
                                    ' outside matrix with neither audit nor detail, section 4 is
                                    ' plain text and section 6 gives "2".
                                    Dim slevelcolor As String = "LLL"
                                    If bIsOutputMatrix Then
                                        If iSection > 5 Then
                                            slevelcolor = (iSection - 5) & cmfullRow & sXAPPDescription
                                            bDoZero = True
                                        Else
                                            slevelcolor = sXAPPDescription
                                        End If
                                    Else
                                        If bCreateMultipleExportRecords = True Or (bmReportDetail = True And bAuditReport = False) Then
                                            slevelcolor = (iSection - 3) & cmfullRow & sXAPPDescription
                                            bDoZero = True
                                        Else
                                            If iSection = 4 Or (bAuditReport = True And iSection = 5 And bmReportDetail = False) Then
                                                slevelcolor = sXAPPDescription
                                            Else
                                                If bAuditReport = True And bmReportDetail = False Then
                                                    slevelcolor = (iSection - 5) & cmfullRow & sXAPPDescription
                                                Else
                                                    slevelcolor = (iSection - 4) & cmfullRow & sXAPPDescription
                                                End If
                                                bDoZero = True
                                            End If

                                        End If
                                    End If
                                    sIDColumn(1) = slevelcolor
                                Else

                                End If
                                With salWork
                                    ' "U" codes merge the first two cells into one, separated by a
                                    ' space, matching their header, which has no second column.
                                    If smAPPU.Substring(0, 1) <> "U" Then
                                        .Add(sIDColumn(1))
                                        .Add(sIDColumn(2))
                                    Else
                                        .Add(sIDColumn(1) & " " & sIDColumn(2))
                                    End If
                                    .Add(sIDColumn(3))
                                    .Add(sIDColumn(4))
                                    .Add(Format(daTotals(iSection, 1), "#,##0.00"))
                                    sGrapher = sGrapher & cmChar & salWork(salWork.Count - 1)
                                    ' Each month's cell comes from dMatrixTotals, or
                                    ' dmatrixTotalsBal with book values, at row iSection - 3
                                    ' (section 4 is row 1). The closing total sums dMatrixTotals
                                    ' in both modes, and with balances each month also gets
                                    ' accumulated and balance cells.
                                    If bIsOutputMatrix Then
                                        Dim dWork As Decimal = 0
                                        For I = 1 To iExportCalculateMonths
                                            If bIsOutputMatrixBookValues = False Then
                                                Dim dWorkdouble As Double
                                                dWorkdouble = System.Convert.ToDouble(dMatrixTotals(iSection - 3, I))
                                                .Add(Format(dMatrixTotals(iSection - 3, I), "#,###0.00"))
                                            Else
                                                .Add(Format(dmatrixTotalsBal(iSection - 3, I), "#,###0.00"))
                                            End If
                                            sGrapher = sGrapher & cmChar & salWork(salWork.Count - 1)
                                            dWork = dWork + dMatrixTotals(iSection - 3, I)
                                            If bIncludeMultipleExportBalances Then
                                                sGrapher = sGrapher & cmChar & Format(dMatrixTotalsCost(iSection - 3, I), "#,###0.00")
                                                .Add(Format(dMatrixTotalsAccum(iSection - 3, I), "#,###0.00"))
                                                sGrapher = sGrapher & cmChar & salWork(salWork.Count - 1)
                                                .Add(Format(dmatrixTotalsBal(iSection - 3, I), "#,###0.00"))
                                                sGrapher = sGrapher & cmChar & salWork(salWork.Count - 1)
                                            End If
                                        Next
                                        .Add(Format(dWork, "#,###0.00")) 'Total column
                                        sGrapher = sGrapher & cmChar & salWork(salWork.Count - 1)
                                        ' Under audit recap the section 5 total, the matrix sum or
                                        ' daTotals column 5, is stored as dAuditReconTotals(2, 4),
                                        ' the amount taken away in the recon.
                                        If bAuditRecapWasTrue = True Then
                                            If iSection = 5 Then
                                                dAuditReconTotals(2, 4) = dWork
                                            Else

                                            End If
                                        End If
                                    Else
                                        .Add(Format(daTotals(iSection, 5), "#,##0.00"))
                                        sGrapher = sGrapher & cmChar & salWork(salWork.Count - 1)
                                        If bAuditRecapWasTrue = True Then
                                            If iSection = 5 Then
                                                dAuditReconTotals(2, 4) = daTotals(iSection, 5)
                                            Else
                                            End If
                                        End If
                                    End If
                                    ' Balance cells appear only when the header left room for them
                                    ' (no multiple balances).
                                    If bIncludeMultipleExportBalances = False Then
                                        .Add(Format(daTotals(iSection, 6), "#,##0.00"))
                                        sGrapher = sGrapher & cmChar & salWork(salWork.Count - 1)
                                        .Add(Format(daTotals(iSection, 7), "#,##0.00"))
                                        sGrapher = sGrapher & cmChar & salWork(salWork.Count - 1)
                                    Else
                                    End If
                                    .Add(sIDColumn(10))
                                    .Add(sIDColumn(11))
                                    If bIWasbmReportDetail = True Then
                                        .Add(sIDColumn(5))
                                        .Add(sIDColumn(6))
                                    End If
                                    If bDisplayAlternates = True Then
                                        If smAPPU = "FXQ" Then
                                            .Add(Format(daTotals(iSection, 2), "#,##0.00"))
                                            sGrapher = sGrapher & cmChar & salWork(salWork.Count - 1)
                                        End If
                                        If bIWasbmReportDetail = True Then
                                            .Add(sIDColumn(7))
                                            .Add(sIDColumn(8))
                                            .Add(sIDColumn(9))
                                            ' sTakePriorColumn appears only on section 5 rows;
                                            ' other levels get a blank in that column.
                                            If iSection = 5 Then
                                                .Add(sTakePriorColumn)
                                            Else
                                                .Add(" ")
                                            End If
                                        Else
                                            'Do nothing
                                        End If
                                    End If
                                    ' For section 5 the recon balance is begin + new + adjustments
                                    ' - column 4. Example: 100, 20, adjustments 15 - 5 = 10 and 30
                                    ' give 100 and a net change of 0; an actual balance of 95
                                    ' shows a variance of 5.
                                    If (bAuditRecapWasTrue And bIsOutputMatrix) Then
                                        If iSection = 5 Then
                                            dAuditReconTotals(2, 6) = dAuditReconTotals(2, 1) + dAuditReconTotals(2, 2) + _
                                                                 (dAuditReconTotals(2, 5) - dAuditReconTotals(2, 3)) - dAuditReconTotals(2, 4)
                                        End If
                                        ' Row 2 is added into rows 3 to 7 for columns 1 to 6 each
                                        ' time a subtotal row passes here, so those rows build up
                                        ' running totals until they are zeroed after their own
                                        ' section.
                                        For I2 = 3 To 7
                                            For I = 1 To 6
                                                dAuditReconTotals(I2, I) += dAuditReconTotals(2, I)
                                            Next
                                        Next
                                        .Add(sXAPP)
                                        .Add(Format(dAuditReconTotals(iSection - 3, 1), "#,###.00"))
                                        .Add(Format(dAuditReconTotals(iSection - 3, 2), "#,###.00"))
                                        .Add(Format(dAuditReconTotals(iSection - 3, 5) - dAuditReconTotals(iSection - 3, 3), "#,###.00"))
                                        .Add(Format(dAuditReconTotals(iSection - 3, 4), "#,###.00"))
                                        .Add(Format((dAuditReconTotals(iSection - 3, 2) + (dAuditReconTotals(iSection - 3, 5) - dAuditReconTotals(iSection - 3, 3)) - dAuditReconTotals(iSection - 3, 4)), "#,###.00"))
                                        .Add(Format(dAuditReconTotals(iSection - 3, 6), "#,###.00"))
                                        .Add(Format(daTotals(iSection, 7), "#,###.00"))
                                        .Add(Format(dAuditReconTotals(iSection - 3, 6) - daTotals(iSection, 7), "#,###.00"))
                                        ' The finished recon row is passed to psubPostRecap before
                                        ' any later cells are added.
                                        Call psubPostRecap(salWork)
                                    Else

                                    End If
                                    ' Extra TB cells for the subtotal row come from sIDColumn,
                                    ' which the ReDim above left empty, so they keep the column
                                    ' count without values.
                                    If bAddMoreTBStuff = True Then
                                        .Add(sIDColumn(12))
                                        .Add(sIDColumn(13))
                                        .Add(sIDColumn(14))
                                        If iaFLen(16) > 0 Then
                                            .Add(sIDColumn(15))
                                            .Add(sIDColumn(16))
                                        End If
                                        .Add(sIDColumn(17))
                                        .Add(sIDColumn(18))
                                        .Add(sIDColumn(19))
                                        .Add(sIDColumn(20))
                                        .Add(sIDColumn(21))
                                        .Add(sIDColumn(22))
                                    Else
                                    End If
                                    If bmMorePPQMethodsAreInUse Then
                                        If dUnitTotals(iSection, 1) <> 0 Then
                                            .Add(Format(dUnitTotals(iSection, 1), "#,##0.00000"))
                                            .Add(Format(dUnitTotals(iSection, 2), "#,##0.00000"))
                                            .Add(Format(dUnitTotals(iSection, 3), "#,##0.00000"))
                                            .Add(Format(dUnitTotals(iSection, 4), "#,##0.00000"))
                                        Else
                                            .Add(" ")
                                            .Add(" ")
                                            .Add(" ")
                                            .Add(" ")
                                        End If
                                    End If

                                    ' Subtotal notes are looked up by the diamond label in
                                    ' sIDColumn(3), and smFeed is replaced by spaces so the note
                                    ' stays in one cell.
                                    If bDisplayNotes Then
                                        'Notes for the subtotals
                                        sIDColumn(23) = ModID.modIDfunNotesGetANote(sIDColumn(3)).Replace(moddata.smFeed, " ")
                                        .Add(sIDColumn(23))
                                        ModID.smmodIDNotesForOneId = ""
                                    End If
                                End With
                                ' Detail reports write no row for section 4 on field 30, so there
                                ' is also no recap entry and no spacing flag for it.
                                If bmReportDetail = True And iSection = 4 And iSubs(iSubTotal) = 30 Then
                                Else
                                    Call psubmodListViewCreateICorD(salWork, "D") 'Receives this information (section and columns and salWork which is the header information)
                                    ' Each recap entry is a prefix of modfunGetSSColumn(iSection)
                                    ' and a running count, then the last MLV entry. Section 10
                                    ' sorts these and drops the first six characters, so the
                                    ' prefix must be exactly six characters for the recap text to
                                    ' come out whole.
                                    Dim spageR As String = modfunGetSSColumn(iSection) & modFormatRight(alMLVRecaps.Count + 1, 5)
                                    alMLVRecaps.Add(spageR & MLV(MLV.Count - 1))
                                    If bDoZero = True And imSTPixels >= 10 Then 'added this new 3/18/2011 based on imSTPixels.
                                        bNewTBAddExtraLine = True
                                    End If
                                End If
                            End If
                        End If
                        If sDo(iSection) = "0" Then
                        Else
                            ' For ACR field 10 subtotals the funded amount is column 1 minus
                            ' columns 6 and 7; 1000 - (300 + 600) gives "Funded ...=100.00", while
                            ' zero or less adds no line.
                            If smAPPU = "ACR" Then
                                If iSubs(iSubTotal) = 10 Then
                                    Dim dDiff As Decimal
                                    dDiff = daTotals(iSection, 1) - (daTotals(iSection, 6) + daTotals(iSection, 7))
                                    If dDiff > 0 Then
                                        MLV.Add("Funded " & saShortFName(25) & "=" & Format(dDiff, "#,##0.00"))
                                    End If
                                End If
                            End If
                        End If
                        ' Matrix accumulators for this level are zeroed after every subtotal pass,
                        ' including ones with output turned off, so the next group starts from
                        ' zero.
                        If bIsOutputMatrix Then
                            For I = 1 To iExportCalculateMonths
                                dMatrixTotals(iSection - 3, I) = 0
                                dMatrixTotalsAccum(iSection - 3, I) = 0
                                dmatrixTotalsBal(iSection - 3, I) = 0
                                dMatrixTotalsCost(iSection - 3, I) = 0
                            Next

                        End If
                    Else
                        sDo(iSection) = "0"
                    End If
                Case 10
                    bmPopulateExcelWithMLVtext = False
                    Dim bsearchdidnotcause As Boolean = False
                    ' MLV text goes to Excel only outside EOM runs, and only when custom
                    ' subtotals, search fields or custom reports are active.
                    If bEOM = False Then
                        If bmMySubtotals Then
                            bsearchdidnotcause = True
                        End If

                        ' iFieldsToSearch is an integer used as a condition, so any non-zero value
                        ' counts as True.
                        If iFieldsToSearch Then
                            bsearchdidnotcause = True
                        End If

                        If bmMyReportsIsActive Then
                            bsearchdidnotcause = True
                        End If
                    End If
                    If bsearchdidnotcause = True Then
                        bmPopulateExcelWithMLVtext = True
                    End If
                    ' The total graph line starts with "T", the "Report Totals" label, a blank
                    ' break value and the overall record count.
                    bSaveGrapher = True
                    sGrapher = "T" & cmChar & "Report Totals"
                    sGrapher = sGrapher & cmChar & " "
                    sGrapher = sGrapher & cmChar & Format(iaIDCount(iSection), "#,##0")
                    With salWork
                        ' iSection - 5 gives level 5 for the grand-total row, which is labelled
                        ' "GT"; outside marketing mode its second cell shows the current time.
                        .Add((iSection - 5) & cmfullRow & "Report Total")
                        If smAPPU.Substring(0, 1) <> "U" Then
                            If bmMarketing = False Then
                                .Add(modfunTodayTime)
                            Else
                                .Add(" ")
                            End If
                        End If
                        .Add("GT")
                        If bIWasbmReportDetail = True Then
                            .Add(Format(iaIDCount(iSection), "#,##0") & modfunPlural(iaIDCount(iSection), " record", " records"))
                        Else
                            .Add(Format(iaIDCount(iSection), "#,##0"))
                        End If
                        .Add(Format(daTotals(iSection, 1), "#,##0.00"))
                        sGrapher = sGrapher & cmChar & salWork(salWork.Count - 1)
                        ' mLV2 starts with a label entry; in normal mode it shows the total of the
                        ' month amounts summed into dWork. One entry per month follows, each an
                        ' sMTX heading, cmChar and the value. The list is saved under
                        ' samCompanies(0, 15) and passed to qsubSetDataObjectFromAFile, but only
                        ' when Count > 1, meaning at least one month.
                        If bIsOutputMatrix Then
                            Dim mLV2 As New ArrayList
                            Dim dWork As Double = 0
                            For I = 1 To iExportCalculateMonths
                                If bIsOutputMatrixBookValues = False Then
                                    dWork = dWork + dMatrixTotals(iSection - 3, I)
                                Else
                                    dWork = dWork + dmatrixTotalsBal(iSection - 3, I)
                                End If
                            Next
                            If bIsOutputMatrixBookValues = False Then
                                mLV2.Add(CStr(cmChar) & "Total " & saFName(24) & " " & Format(dWork, "#,##0.00")) 'Total column
                            Else
                                mLV2.Add(CStr(cmChar) & saFName(26))
                            End If
                            Dim dWork5 As Decimal = 0
                            For I = 1 To iExportCalculateMonths
                                If bIsOutputMatrixBookValues = False Then
                                    .Add(Format(dMatrixTotals(iSection - 3, I), "#,###0.00"))
                                    mLV2.Add(sMTX(I) & cmChar & Format(dMatrixTotals(iSection - 3, I), "#,###0.00"))
                                Else
                                    .Add(Format(dmatrixTotalsBal(iSection - 3, I), "#,###0.00"))
                                    mLV2.Add(sMTX(I) & cmChar & Format(dmatrixTotalsBal(iSection - 3, I), "#,###0.00"))
                                End If
                                sGrapher = sGrapher & cmChar & salWork(salWork.Count - 1)
                                ' Like the subtotal rows, the closing total sums dMatrixTotals
                                ' even when the month cells show balances.
                                dWork5 = dWork5 + dMatrixTotals(iSection - 3, I)
                                If bIncludeMultipleExportBalances Then
                                    Dim dWorkdouble As Double
                                    dWorkdouble = System.Convert.ToDouble(dMatrixTotalsCost(iSection - 3, I))
                                    sGrapher = sGrapher & cmChar & Format(dMatrixTotalsCost(iSection - 3, I), "#,###0.00")
                                    .Add(Format(dMatrixTotalsAccum(iSection - 3, I), "#,###0.00"))
                                    sGrapher = sGrapher & cmChar & salWork(salWork.Count - 1)
                                    .Add(Format(dmatrixTotalsBal(iSection - 3, I), "#,###0.00"))
                                    sGrapher = sGrapher & cmChar & salWork(salWork.Count - 1)
                                End If
                            Next
                            .Add(Format(dWork5, "#,###0.00")) 'Total column
                            sGrapher = sGrapher & cmChar & salWork(salWork.Count - 1)
                            If mLV2.Count > 1 Then
                                Dim spageU7 As String = samCompanies(0, 15)
                                modDatasubSaveAnyFileNew(spageU7, "ReportView", mLV2, True)
                                Call ModForm.qsubSetDataObjectFromAFile(spageU7)
                                bmFormReportViewShowOkayToGraphMessage = False
                            End If
                        Else
                            .Add(Format(daTotals(iSection, 5), "#,##0.00"))
                            sGrapher = sGrapher & cmChar & salWork(salWork.Count - 1)
                        End If

                        If bIncludeMultipleExportBalances = False Then
                            .Add(Format(daTotals(iSection, 6), "#,##0.00"))
                            sGrapher = sGrapher & cmChar & salWork(salWork.Count - 1)
                            .Add(Format(daTotals(iSection, 7), "#,##0.00"))
                            sGrapher = sGrapher & cmChar & salWork(salWork.Count - 1)
                        Else

                        End If
                        ' The weighted term and to-go values go in the Term and ToGo columns; the
                        ' detail and alternate columns after them get blanks.
                        .Add(pfunWeightedTerm())
                        .Add(pfunWeightedToGo())
                        If bIWasbmReportDetail = True Then
                            .Add(" ")
                            .Add(" ")
                        End If
                        If bDisplayAlternates = True Then
                            If smAPPU = "FXQ" Then
                                .Add(Format(daTotals(iSection, 2), "#,##0.00"))
                                sGrapher = sGrapher & cmChar & salWork(salWork.Count - 1)
                            End If
                            If bIWasbmReportDetail = True Then
                                .Add(" ")
                                .Add(" ")
                                .Add(" ")
                                .Add(" ")
                            End If
                        End If
                        ' The grand-total recon cells use the same formulas as the subtotal rows,
                        ' on row iSection - 3 = 7, and that row is passed to psubPostRecap as
                        ' well.
                        If (bAuditRecapWasTrue And bIsOutputMatrix) Then
                            .Add("Totals")
                            .Add(Format(dAuditReconTotals(iSection - 3, 1), "#,###.00"))
                            .Add(Format(dAuditReconTotals(iSection - 3, 2), "#,###.00"))
                            .Add(Format(dAuditReconTotals(iSection - 3, 5) - dAuditReconTotals(iSection - 3, 3), "#,###.00"))
                            .Add(Format(dAuditReconTotals(iSection - 3, 4), "#,###.00"))
                            .Add(Format((dAuditReconTotals(iSection - 3, 2) + (dAuditReconTotals(iSection - 3, 5) - dAuditReconTotals(iSection - 3, 3)) - dAuditReconTotals(iSection - 3, 4)), "#,###.00"))
                            .Add(Format(dAuditReconTotals(iSection - 3, 6), "#,###.00"))
                            .Add(Format(daTotals(iSection, 7), "#,###.00"))
                            .Add(Format(dAuditReconTotals(iSection - 3, 6) - daTotals(iSection, 7), "#,###.00"))
                            Call psubPostRecap(salWork)
                        End If
                        ' Blanks keep the 3 + 2 + 6 extra TB columns in line with the header.
                        If bAddMoreTBStuff = True Then
                            .Add(" ")
                            .Add(" ")
                            .Add(" ")
                            If iaFLen(16) > 0 Then
                                .Add(" ")
                                .Add(" ")
                            End If
                            .Add(" ")
                            .Add(" ")
                            .Add(" ")
                            .Add(" ")
                            .Add(" ")
                            .Add(" ")
                        End If
                        If bmMorePPQMethodsAreInUse Then
                            If dUnitTotals(iSection, 1) <> 0 Then
                                .Add(Format(dUnitTotals(iSection, 1), "#,##0.00000"))
                                .Add(Format(dUnitTotals(iSection, 2), "#,##0.00000"))
                                .Add(Format(dUnitTotals(iSection, 3), "#,##0.00000"))
                                .Add(Format(dUnitTotals(iSection, 4), "#,##0.00000"))
                            Else
                                .Add(" ")
                                .Add(" ")
                                .Add(" ")
                                .Add(" ")
                            End If
                        End If

                        If bDisplayNotes Then
                            .Add(" ")
                        End If
                    End With
                    Call psubmodListViewCreateICorD(salWork, "D") 'Receives this information (section and columns and salWork which is the header information)
                    ' Detail reports end with the recap: entries sorted by their section prefix
                    ' and count, a "Subtotals Recap:" line, then each entry with its six-character
                    ' prefix removed.
                    If bmReportDetail = True Then
                        If alMLVRecaps.Count > 0 Then
                            Dim ikl As String
                            Dim iklTo As Integer
                            alMLVRecaps.Sort()
                            MLV.Add("Subtotals Recap:")
                            For iklTo = 0 To (alMLVRecaps.Count - 1)
                                Dim spageV As String = alMLVRecaps(iklTo)
                                ikl = spageV.Substring(6)
                                MLV.Add(ikl)
                            Next
                        End If
                    End If
                    ' The recap list is emptied after the totals so the next report starts fresh.
                    alMLVRecaps = New ArrayList
                    If sDo(iSection) = "0" Then
                    Else
                        ' The ACR funded line for the whole report uses the same formula as the
                        ' subtotal version.
                        If smAPPU = "ACR" Then
                            Dim dDiff As Decimal
                            dDiff = daTotals(iSection, 1) - (daTotals(iSection, 6) + daTotals(iSection, 7))
                            If dDiff > 0 Then
                                MLV.Add("Total Funded " & saShortFName(25) & "=" & Format(dDiff, "#,##0.00"))

                            End If
                        End If
                    End If
                    ' The graph is dropped, and alGraph replaced, unless iTriggerGraph reached 2
                    ' from first-level subtotal groups or from the month count it started with.
                    If bSaveGrapher Then
                        If iTriggerGraph >= 2 Then
                        Else
                            bSaveGrapher = False
                            alGraph = New ArrayList
                        End If
                    End If

            End Select
            ' In audit matrix mode the recon row for this section (iSection - 3) is zeroed for
            ' sections above 4; row 1, for section 4, is not cleared here.
            If (bAuditRecapWasTrue And bIsOutputMatrix) Then
                If iSection > 4 Then
                    For I = 1 To 6
                        dAuditReconTotals(iSection - 3, I) = 0
                    Next
                Else

                End If
            End If
            ' A graph line is kept only for codes not starting with "U", with additional reporting
            ' on outside EOM, with subtotals or matrix output, and with a non-blank sGrapher.
            If bSaveGrapher Then
                If smAPPU.Substring(0, 1) <> "U" Then
                    If bmAdditionalReporting = True And bEOM = False Then
                        If iSubs(1) > 0 Or bIsOutputMatrix = True Then
                            If Trim(sGrapher) = "" Then
                            Else
                                alGraph.Add(sGrapher)
                            End If
                        Else


                        End If
                    Else

                    End If
                End If
            End If
            ' sGrapher is cleared at the end of each new-format call so no partial line carries
            ' into the next section.
            sGrapher = ""
        End If
    End Sub
End Class
