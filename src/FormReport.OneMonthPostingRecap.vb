' Builds the list-view report for a one-month posting recap, one section per call. Each call first
' runs psubTBPPQOLD, then does more only when section 1 chose the new trial-balance layout.
' Section 1 (or a reformat) sends column format codes with mode "I" and headings with mode "C".
' Section 3 writes an ID total row, sections 4 to 9 write subtotal rows for the level in
' iSubTotal, and section 10 writes the report total, each with mode "D". The format list, the
' headings and every data row test the same flags in the same order, so any optional column group
' must be added or skipped identically in all of them or later columns shift. Meanwhile sGrapher
' builds one cmChar-separated graph line per section for alGraph, and dAuditReconTotals carries
' audit amounts from each ID up through the subtotal levels to the total.
Imports RENLAVO.ModCustomer
Imports RENLAVO.moddata
Imports System.Data.SqlClient
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing
Imports PdfSharp.Internal

Partial Public Class FormReport
    Inherits MasterForm
    ''' <summary>
    ''' Works on form-level state set elsewhere (iSubTotal, iSubs, daTotals, sDo and many flags).
    ''' bUseNewTBFormat and the per-report counters are reset only when iAmSection is 1, so later
    ''' sections reuse what that call decided.
    ''' </summary>
    Private Sub psubTBOneMonthPostingRecap(ByVal iAmSection As Integer)
        If iAmSection = 1 Then
            bmGraphDidNegativeAmountsExist = False
            imSameColumnWidthCount = 0
            bNewTBAddExtraLine = False
            bUseNewTBFormat = False
            ' The new layout is used only when export is unchecked, the report is not an audit and
            ' multiple rows are off. Otherwise the flag stays False, and every section of this
            ' report does nothing beyond psubTBPPQOLD.
            If CBExportReport.Checked = False And bAuditReport = False And bCreateMultipleRows = False Then bUseNewTBFormat = True
        End If

        ' Runs for every section whichever layout is in use, before any of the new-layout work
        ' below.
        Call psubTBPPQOLD(iAmSection)
        If bUseNewTBFormat Then
            ' The rest of the method reads the shared iSection, not the parameter, so this copy
            ' must happen before any branch.
            iSection = iAmSection

            Dim X As Integer
            X = 0

            ' Starts False on each call; only branches that set it True let sGrapher reach alGraph
            ' at the end.
            bSaveGrapher = False

            Dim astList As New ArrayList

            Dim sWidthspacing As String = ""

            ' Column formats are rebuilt on section 1 and whenever RDReformat is set, but headings
            ' are written only on section 1.
            If iSection = 1 Or RDReformat Then
                ' Counts leading subtotal levels that are printed without being graphed. It stays
                ' 0 unless matrix output applies.
                iFirstSTReducer = 0
                iTriggerGraph = 0
                ' Counts first-level subtotal groups that reach the graph. Seeding it with
                ' iExportCalculateMonths for multiple export records means two or more months
                ' already pass the check at section 10, so the graph survives even with a single
                ' group.
                If bCreateMultipleExportRecords = True Then iTriggerGraph = iExportCalculateMonths

                ' For applications whose code starts with U, alternate columns are turned off and
                ' no graph header is built.
                If smAPPU.Substring(0, 1) = "U" Then
                    bDisplayAlternates = False
                ElseIf iSubs(1) <> 0 Then
                    Try
                        ' With matrix output the first subtotal levels are skipped for graphing:
                        ' two when the second subtotal field is 30, otherwise one.
                        If bIsOutputMatrix = True Then
                            iFirstSTReducer = 2
                            If iSubs(2) <> 30 Then
                                iFirstSTReducer = 1
                            End If
                        End If
                        bSaveGrapher = True
                        ' The graph header starts with C and the name of the first subtotal field
                        ' past the skipped levels. For example, with iFirstSTReducer 1 it names
                        ' iSubs(2), and each later nonzero subtotal field follows after a
                        ' backslash.
                        sGrapher &= "C" & cmChar & saFName(iSubs(1 + iFirstSTReducer))
                        Try
                            ' The loop runs to the upper bound of iSubs. The empty Catch stops
                            ' quietly if a field index has no name, keeping the names already
                            ' appended.
                            For X = 2 + iFirstSTReducer To UBound(iSubs, 1)
                                If iSubs(X) <> 0 Then sGrapher &= "\" & saFName(iSubs(X))
                            Next
                        Catch
                        End Try
                        ' These header fields line up with the description, break value and record
                        ' count that each subtotal graph line writes after its level number.
                        sGrapher &= cmChar & "More Desc"
                        sGrapher &= cmChar & "Count "
                    Catch
                        ' Any failure while building the header discards the whole header.
                        sGrapher = ""
                    End Try
                End If

                ' Stays 1 for the single-month layout and becomes 2 in the matrix branch below.
                imRVWidthReportNumber = 1

                ' Example: a non-U, non-matrix report with every optional flag off gets L30, L20,
                ' L06, R09, R13, R13, R13, R13, R05, R05. That is ten columns, and the heading
                ' list and the ID row below also produce ten entries under the same flags.
                With astList
                    ' Each code is a letter and a number, one per column in display order; the
                    ' code's own notes read L as left. This first column holds the ID description
                    ' in every data row.
                    astList.Add("L30")
                    ' The class column exists only outside U applications, and the heading and
                    ' data lists test the same prefix.
                    If smAPPU.Substring(0, 1) <> "U" Then astList.Add("L20")
                    astList.Add("L06")
                    astList.Add("R09")

                    If smAPPU.Substring(0, 1) <> "U" Then
                        sWidthspacing = "1,1,30,3"
                    Else
                        sWidthspacing = "1,30,3"
                    End If

                    ' The fifth column receives the cost total (daTotals column 1) in every data
                    ' row.
                    astList.Add("R13")
                    sWidthspacing &= ",4"

                    ' Matrix layout: one amount column per calculated month, three per month when
                    ' balances are included, then one accumulated total. For example, 3 months
                    ' without balances adds 4 columns here, and 3 months with balances adds 10.
                    If bIsOutputMatrix = True Then
                        'R/V matrix
                        imRVWidthReportNumber = 2
                        imGraphMultipleMonths = 1
                        For iForMultipleExportMonthbalances = 1 To iExportCalculateMonths
                            astList.Add("R13")
                            imSameColumnWidthCount += 1
                            sWidthspacing &= ",4"

                            ' With balances each month also gets accumulated and balance columns,
                            ' and imGraphMultipleMonths becomes 2.
                            If bIncludeMultipleExportBalances Then
                                imGraphMultipleMonths = 2
                                astList.Add("R13")
                                imSameColumnWidthCount += 1
                                sWidthspacing &= ",4"
                                astList.Add("R13")
                                imSameColumnWidthCount += 1
                                sWidthspacing &= ",4"
                            End If
                        Next
                        ' This column receives dRSUBTotal, the sum of the month totals, in
                        ' subtotal and report rows.
                        astList.Add("R13") 'is this an accumlated total? sure is!
                        imSameColumnWidthCount += 1
                        sWidthspacing &= ",4"

                    Else
                        'rvom
                        astList.Add("R13")
                        sWidthspacing &= ",4"
                    End If

                    ' Added in both layouts whenever balances are excluded. Data rows fill these
                    ' with daTotals columns 6 and 7, and imSameColumnWidthCount rises by 2, so a
                    ' non-matrix report ends with a count of 2.
                    If bIncludeMultipleExportBalances = False Then
                        astList.Add("R13")
                        astList.Add("R13")
                        imSameColumnWidthCount += 2
                        sWidthspacing &= ",4,4"
                    End If
                    ' These two pair with the Term and ToGo headings.
                    astList.Add("R05") 'units
                    astList.Add("R05") 'accum units
                    sWidthspacing &= ",7,7"
                    ' Detail reports add the life and MR columns. The heading and data branches
                    ' test bIWasbmReportDetail in the same way.
                    If bIWasbmReportDetail = True Then
                        astList.Add("R09") 'posting recap
                        astList.Add("R02") 'txn count
                        sWidthspacing &= ",3,6"
                    End If

                    ' Salvage appears only for the FXQ application; the four further columns need
                    ' a detail report as well.
                    If bDisplayAlternates = True Then
                        If smAPPU = "FXQ" Then
                            astList.Add("R10") 'salvage
                            sWidthspacing &= ",4"
                        End If
                        If bIWasbmReportDetail = True Then
                            astList.Add("R09") 'depreciation expense
                            astList.Add("R10") 'accum depreciationlist
                            astList.Add("R08") 'book value
                            sWidthspacing &= ",18,19,20"
                            astList.Add("R09") 'remaining term
                            sWidthspacing &= ",8"
                        End If

                    End If

                    ' Nine audit columns, matching the [R1] to [R9] headings and the nine values
                    ' each data row adds before calling psubPostRecap.
                    If bAuditRecapWasTrue Then
                        astList.Add("L15") 'DESCRIPOTR left 15!                                    term
                        sWidthspacing &= ",9"
                        astList.Add("R17") 'month in Alpha 2003 6
                        sWidthspacing &= ",4"
                        astList.Add("R15") 'beginning balance 2003 6
                        sWidthspacing &= ",4"
                        astList.Add("R15") 'new records
                        sWidthspacing &= ",4"
                        astList.Add("R15")  'adjustments
                        sWidthspacing &= ",4"
                        astList.Add("R15")  'amortization
                        sWidthspacing &= ",4"
                        astList.Add("R17") 'ending balence
                        sWidthspacing &= ",4"
                        astList.Add("R15")   '2003 7
                        sWidthspacing &= ",4"
                        astList.Add("R15")  'ending balence
                        sWidthspacing &= ",4"
                    End If

                    ' Extra trial-balance columns: three, then two more when field 16 has a
                    ' positive length, then six. That gives 11 or 9 columns, and the headings and
                    ' rows test iaFLen(16) the same way.
                    If bAddMoreTBStuff = True Then
                        astList.Add("L10") 'bg
                        astList.Add("L10") 'other cost basis
                        astList.Add("L08")
                        sWidthspacing &= ",13,14,15"
                        If iaFLen(16) > 0 Then
                            astList.Add("L09")
                            astList.Add("L10")
                            sWidthspacing &= ",16,17"
                        End If
                        sWidthspacing &= ",2,2,2"
                        astList.Add("L10")
                        astList.Add("L10") 'next yearsadj
                        astList.Add("L10") '11
                        sWidthspacing &= ",2,2,2"
                        astList.Add("L10")
                        astList.Add("L10")
                        astList.Add("L10")
                    End If

                    ' Four unit columns, paired with TotalUnits, UnitsThisPeriod, AccumulatedUnits
                    ' and RemainingUnits.
                    If bmMorePPQMethodsAreInUse = True Then
                        astList.Add("R10")
                        astList.Add("R10")
                        astList.Add("R10")
                        astList.Add("R10")
                    End If

                    If bDisplayNotes = True Then
                        astList.Add("L125") 'notes
                    End If
                End With

                smFormReportViewSortStuff = ""
                smFormReportViewSalPageStuff = ""
                For X = 0 To astList.Count - 1
                    smFormReportViewSortStuff &= astList(X) & cmChar
                Next
                smFormReportViewSortStuff &= sWidthspacing
                smFormReportViewSortStuff = ""
                psubmodListViewCreateICorD(astList, "I")
                astList = New ArrayList
            End If
            If iSection = 1 Then
                Dim sDescrip As String
                ' The period column heading is the generic field 24 name for multiple export
                ' records; otherwise it is a period name built from amCF(2) and amCF(1).
                sDescrip = saFName(24)
                If bCreateMultipleExportRecords = False Then
                    sDescrip = modfunThisPeriodFullName("ThisPeriod", amCF(2), amCF(1))
                End If
                Dim sID As String
                sID = "ID"
                ' The third heading is Row for U applications and ID otherwise. Summary reports
                ' replace it and the type heading with ST and Records.
                If smAPPU.Substring(0, 1) = "U" Then
                    sID = "Row"
                End If
                Dim sType As String
                sType = saShortFName(3)
                Dim sCLife As String
                sCLife = saShortFName(12)
                Dim sMRcolumn As String
                sMRcolumn = "M"
                If bIWasbmReportDetail = False Then
                    sID = "ST"
                    sType = "Records" 'records or term time
                End If

                With astList
                    'group by column, maybe just a left of 15...
                    Dim sIDHeading As String
                    sIDHeading = saFName(1)
                    ' Double-click editing is enabled only for non-U detail reports without an
                    ' active extract file, with the ID column recorded as 2. The hint text is left
                    ' off when the record came from history.
                    If smAPPU.Substring(0, 1) <> "U" AndAlso bIWasbmReportDetail = True AndAlso bExtractFileIsActive = False Then
                        bmOkayToEditAReportRecord = True
                        imOkayToEditIDColumn = 2
                        If bmOkayToEditARecordWasFromHistory = False Then
                            sIDHeading &= " (double click row to edit record)"
                        End If
                    End If
                    astList.Add(sIDHeading) 'id
                    If smAPPU.Substring(0, 1) <> "U" Then 'add for RVTOMR
                        If bAddMoreTBStuff = True Then
                            astList.Add(saShortFName(2) & " #1")
                        Else
                            astList.Add(saFName(2))
                        End If
                    End If
                    astList.Add(sID)    'columns human soort of
                    astList.Add(sType)    'structure
                    astList.Add(saFName(4)) 'cal. method
                    ' Takes the heading just added, so the graph header's next field is the fifth
                    ' column's name. Each later graph header field follows the same pattern.
                    sGrapher &= cmChar & astList(astList.Count - 1)
                    Dim sWhen As String
                    sWhen = ""
                    If bIsOutputMatrix Then
                        For X = 1 To iExportCalculateMonths
                            ' One heading per calculated month, in the same order as the R13 month
                            ' columns in the format list.
                            astList.Add(sMatrixHeadings(X))
                            Try
                                ' Substring throws when the heading is shorter than six
                                ' characters, and the Catch then leaves sWhen empty.
                                sWhen = CStr(astList(astList.Count - 1)).Substring(0, 6)
                            Catch
                                sWhen = ""
                            End Try
                            ' Graph headings come from sMatrixGraphHeadings. With balances each
                            ' month gets four graph fields but only three list columns, because
                            ' subtotal graph lines also carry a monthly cost value that has no
                            ' list column.
                            sGrapher &= cmChar & sMatrixGraphHeadings(X) & " " & saShortFName(24)
                            If bIncludeMultipleExportBalances = True Then
                                sGrapher &= cmChar & sMatrixGraphHeadings(X) & " " & saShortFName(4)
                                astList.Add(saShortFName(25))
                                sGrapher &= cmChar & sMatrixGraphHeadings(X) & " " & saShortFName(25)
                                astList.Add(saShortFName(26))
                                sGrapher &= cmChar & sMatrixGraphHeadings(X) & " " & saShortFName(26)
                            End If
                        Next
                        ' Example: with 12 months the heading is 12Month followed by the first
                        ' three characters of short name 24. Substring(0, 3) requires that name to
                        ' have at least three characters.
                        astList.Add(iExportCalculateMonths & "Month" & saShortFName(24).Substring(0, 3))
                        sGrapher &= cmChar & iExportCalculateMonths & "Month" & saFName(24)
                    Else
                        astList.Add(sDescrip)
                        sGrapher &= cmChar & astList(astList.Count - 1)
                        ' The first six characters of the period name, with hyphens turned into
                        ' apostrophes, become the prefix of the next two graph headings. Substring
                        ' requires at least six characters here, and no Try surrounds it.
                        sWhen = sDescrip.Substring(0, 6).Replace("-", "'")
                        'maybe a YYYY'M desc.
                    End If

                    If bIncludeMultipleExportBalances = False Then
                        If bIsOutputMatrix = True Then
                            astList.Add(saShortFName(25)) 'adj bg
                            astList.Add(saShortFName(26)) 'nub
                            ' In the matrix layout both graph headings are prefixed with the last
                            ' matrix graph heading, taken at the upper bound of sMatrixHeadings.
                            sGrapher &= cmChar & sMatrixGraphHeadings(UBound(sMatrixHeadings, 1)) & " " & saShortFName(25)
                            sGrapher &= cmChar & sMatrixGraphHeadings(UBound(sMatrixHeadings, 1)) & " " & saShortFName(26)
                        Else

                            astList.Add(saFName(25)) 'adj bg
                            sGrapher &= cmChar & sWhen & astList(astList.Count - 1)
                            astList.Add(saShortFName(26)) 'nub
                            sGrapher &= cmChar & sWhen & astList(astList.Count - 1)
                        End If
                    End If

                    ' These headings sit over the weighted term and weighted to-go values.
                    astList.Add("Term")
                    astList.Add("ToGo")
                    If bIWasbmReportDetail = True Then
                        astList.Add(sCLife) 'LIFE IN MONTHS
                        astList.Add(sMRcolumn) 'MR
                    End If

                    If bDisplayAlternates = True Then
                        If smAPPU = "FXQ" Then
                            astList.Add("Salvage") 'salvage
                        End If
                        If bIWasbmReportDetail = True Then
                            astList.Add(saShortFName(18)) 'DEP EXPENSE (YTD)
                            astList.Add(saShortFName(19)) 'ACCUM DEP
                            astList.Add(saShortFName(20)) 'BOOK VALUE/ NET BOOK
                            astList.Add(saShortFName(8)) 'Remaining Term
                        End If
                    End If

                    If bAuditRecapWasTrue Then
                        ' The R1 heading uses field 9 for DEQ and field 10 otherwise. The R1 to R9
                        ' tags number the recap values in the order each data row adds them.
                        If smAPPU = "DEQ" Then
                            astList.Add("[R1]" & saFName(9)) 'row1 BOY
                        Else
                            astList.Add("[R1]" & saFName(10)) 'row1 beginning date
                        End If
                        ' The begin balance is labelled from amCF(2) and the reconciled balance
                        ' from amCF(1), the same pair used for the period name.
                        astList.Add("[R2]" & modfunGetAlphaMonthTick(amCF(2)) & "BeginBalance")
                        astList.Add("[R3]+NewRecords")
                        astList.Add("[R4]+Adjustments")
                        astList.Add("[R5]-" & modAmoType)
                        astList.Add("[R6]=NetChange")
                        astList.Add("[R7]" & modfunGetAlphaMonthTick(amCF(1)) & "ReconBalance")
                        astList.Add("[R8]-ActualBalance")
                        astList.Add("[R9]=Variance")
                    End If

                    If bAddMoreTBStuff = True Then
                        'more tb stuff
                        'trailing stuff
                        'columns to add
                        'prior year end balance
                        '000019 Your Other Cost Basis
                        '000020 Next Years Amortization
                        '000045 Adjusted Life of investment in months
                        'programmatic below
                        '000016 DEFERRED ?Custom Field 1
                        '000017 DEFERRED ?Custom Field 2?
                        'Var5 adjusted basis
                        'value used by pqm to caclulate amo
                        'var^ of item #11 on wksht "custom field 3"
                        'this is the 'monthly rate or term' used in straight line and other
                        'methods in fact adjusted basis is the only thing needed 
                        'B/G
                        'cost pca am amo ytdadj adj basis
                        '0000013 Cost
                        '0000014 Premium ? Cost Adjustments
                        '000015 Purchased ?Life of Obligation (months)

                        astList.Add(saShortFName(13)) 'B/G
                        astList.Add(saShortFName(14))  'other cost basis  (BasisRecovery) ((OC))
                        astList.Add(saShortFName(15)) 'life of oblig ((OC))
                        ' Same field 16 length test as the format list, so the two optional
                        ' headings appear exactly when their format codes do.
                        If iaFLen(16) > 0 Then
                            astList.Add(saShortFName(16)) '?custom field1(BasisRecovery)
                            astList.Add(saShortFName(17)) '?custom field2?(BasisRecovery)
                        End If

                        astList.Add(saShortFName(2) & " #2") 'acc am
                        astList.Add(saShortFName(2) & " #3") 'YTD amo
                        astList.Add(saShortFName(2) & " #4") 'adj basis
                        astList.Add(saShortFName(9)) 'Recovery
                        astList.Add(saShortFName(10)) 'bu  'next yearsadj
                        astList.Add(saShortFName(11)) 'Monthly Rate or Term
                    End If

                    If bmMorePPQMethodsAreInUse = True Then
                        astList.Add("TotalUnits")
                        astList.Add("UnitsThisPeriod")
                        astList.Add("AccumulatedUnits")
                        astList.Add("RemainingUnits")
                    End If

                    'add notes field
                    If bDisplayNotes = True Then
                        astList.Add("Notes")
                    End If
                End With

                ' Mode C posts the heading list built above.
                Call psubmodListViewCreateICorD(astList, "C")
                astList = New ArrayList
            ElseIf iSection = 3 Then 'this is for our total id section , section 3
                ' ID total rows are never added to the graph.
                bSaveGrapher = False
                ' Set by a nested subtotal row when imSTPixels is at least 10. It puts one blank
                ' line in MLV before this ID total and is cleared so that only one blank is added.
                If bNewTBAddExtraLine = True Then
                    MLV.Add(" ")
                    bNewTBAddExtraLine = False
                End If
                ' Kept for the audit description below and for field-30 subtotal graph labels that
                ' follow this ID.
                sSaveIDName = samRecord(1)
                ' The amortization cell of the ID recap takes daTotals(3, 5).
                dAuditReconTotals(2, 4) = daTotals(iSection, 5)
                ' Reconciled balance = begin + new + (column 5 minus column 3) − amortization.
                ' Example: 100, 20, 5, 2 and 10 give 100 + 20 + 3 − 10 = 113.
                dAuditReconTotals(2, 6) = dAuditReconTotals(2, 1) + dAuditReconTotals(2, 2) + (dAuditReconTotals(2, 5) - dAuditReconTotals(2, 3)) - dAuditReconTotals(2, 4)
                ' Each ID's six amounts are added into rows 3 to 7, the running totals for the
                ' subtotal levels and the report. This happens even when the audit recap is off,
                ' but only an audit recap clears row 2 afterwards at NextSection.
                For X = 3 To 7
                    For Y = 1 To 6
                        dAuditReconTotals(X, Y) += dAuditReconTotals(2, Y)
                    Next
                Next
                ' When sDo(3) is 0 no ID row is shown, although the accumulation above has already
                ' run.
                If sDo(iSection) = "0" Then GoTo NextSection
                ' Fills sIDColumn, which this row reads by index.
                Call psubFillIDColumnData()

                With astList
                    astList.Add(sIDColumn(1))
                    If smAPPU.Substring(0, 1) <> "U" Then 'add for RVTOMR
                        astList.Add(sIDColumn(2)) 'Class
                    End If
                    astList.Add(sIDColumn(3)) 'Human life
                    astList.Add(sIDColumn(4)) 'columns structure 'if struct = 0 then "LOTSA ROWS FORMAT"
                    ' The #,##0.00 format shows zero as 0.00. The audit amounts below use
                    ' #,###.00, which shows zero as .00.
                    astList.Add(Format(daTotals(iSection, 1), "#,##0.00")) 'COST
                    astList.Add(Format(daTotals(iSection, 5), "#,##0.00")) 'ACQ AM
                    astList.Add(Format(daTotals(iSection, 6), "#,##0.00")) 'CURR AM
                    astList.Add(Format(daTotals(iSection, 7), "#,##0.00")) 'RECOVERY
                    ' Term and ToGo cells come straight from the current record fields 7 and 28.
                    astList.Add(samRecord(7)) 'cal method (term)
                    astList.Add(samRecord(28)) 'cal method (togo)

                    If bIWasbmReportDetail = True Then
                        astList.Add(sIDColumn(5)) 'LIFE IN MONTHS
                        astList.Add(sIDColumn(6)) 'MR
                    End If

                    If bDisplayAlternates = True Then
                        If smAPPU = "FXQ" Then
                            astList.Add(Format(daTotals(iSection, 2), "#,##0.00")) 'SALVAGE
                        End If
                        If bIWasbmReportDetail = True Then
                            astList.Add(sIDColumn(7)) 'DEP EXPENSE
                            astList.Add(sIDColumn(8)) 'ACC DEP
                            astList.Add(sIDColumn(9)) 'BV
                            astList.Add(sTakePriorColumn) 'NET BOOK
                        End If
                    End If

                    If bAuditRecapWasTrue Then 'this is IDTOTALS
                        astList.Add(sSaveIDName) 'descrip income
                        ' Continuing the example: 100, 20, adjustments 3, amortization 10, net
                        ' change 13, reconciled 113, then the actual balance from daTotals(3, 7)
                        ' and the variance of 113 minus that actual.
                        astList.Add(Format(dAuditReconTotals(2, 1), "#,###.00")) 'add current month
                        astList.Add(Format(dAuditReconTotals(2, 2), "#,###.00")) '= add recon month
                        astList.Add(Format(dAuditReconTotals(2, 5) - dAuditReconTotals(2, 3), "#,###.00"))
                        astList.Add(Format(dAuditReconTotals(2, 4), "#,###.00")) '= ab
                        astList.Add(Format(dAuditReconTotals(2, 2) + (dAuditReconTotals(2, 5) - dAuditReconTotals(2, 3)) - dAuditReconTotals(2, 4), "#,###.00"))
                        astList.Add(Format(dAuditReconTotals(2, 6), "#,###.00"))
                        astList.Add(Format(daTotals(3, 7), "#,###.00"))
                        astList.Add(Format(dAuditReconTotals(2, 6) - daTotals(3, 7), "#,###.00"))
                        ' psubPostRecap receives the list after the nine audit values and before
                        ' the remaining column groups are added.
                        Call psubPostRecap(astList)
                    End If
                    If bAddMoreTBStuff = True Then
                        astList.Add(sIDColumn(12)) 'BG
                        astList.Add(sIDColumn(13))
                        astList.Add(sIDColumn(14)) 'other cost basis  
                        If iaFLen(16) > 0 Then
                            astList.Add(sIDColumn(15))  'DEF1
                            astList.Add(sIDColumn(16))      'DEF2
                        End If

                        astList.Add(sIDColumn(17))
                        astList.Add(sIDColumn(18))
                        astList.Add(sIDColumn(19))
                        astList.Add(sIDColumn(20))
                        astList.Add(sIDColumn(21))
                        astList.Add(sIDColumn(22))
                    End If

                    If bmMorePPQMethodsAreInUse = True Then
                        ' Unit values appear only when the total units are nonzero. Otherwise four
                        ' blanks keep the column count.
                        If dUnitTotals(iSection, 1) <> 0 Then
                            astList.Add(Format(dUnitTotals(iSection, 1), "#,##0.00000"))
                            astList.Add(Format(dUnitTotals(iSection, 2), "#,##0.00000"))
                            astList.Add(Format(dUnitTotals(iSection, 3), "#,##0.00000"))
                            astList.Add(Format(dUnitTotals(iSection, 4), "#,##0.00000"))
                        Else
                            astList.Add(" ")
                            astList.Add(" ")
                            astList.Add(" ")
                            astList.Add(" ")
                        End If
                    End If

                    'add notes field
                    If bDisplayNotes = True Then
                        ' The ID's notes are shown, then cleared so they do not carry over to the
                        ' next ID.
                        sIDColumn(23) = smmodIDNotesForOneId
                        astList.Add(sIDColumn(23))
                        smmodIDNotesForOneId = ""
                    End If

                End With

                ' Mode D adds the ID total as a data row.
                Call psubmodListViewCreateICorD(astList, "D")
            ElseIf iSection >= 4 And iSection <= 9 Then
                ' iSubTotal names the subtotal level being closed. A zero field there means the
                ' level is unused: the Else sets sDo for this section to 0, so later calls for it
                ' skip output.
                If iSubs(iSubTotal) > 0 Then 'this later becomes (iSection - 3)
                    'these are individual SUBTOTAL lines
                    Dim bDidAlreadyAddARow As Boolean
                    bDidAlreadyAddARow = False
                    ' For multiple export records, a first-level subtotal on field 23 is neither
                    ' printed nor graphed.
                    If bCreateMultipleExportRecords = True And iSection = 4 And iSubs(iSubTotal) = 23 Then
                        bSaveGrapher = False
                    ElseIf sDo(iSection) = "0" Then
                        bSaveGrapher = False
                    Else

                        bSaveGrapher = True
                        Dim bDoSectionUse As Boolean
                        If bShortFile = True Then
                            ' In a short file, a section 6 subtotal on field 11 that covers every
                            ' record and whose break value is blank (case and spaces ignored) is
                            ' dropped by jumping to NextSection.
                            If iSection = 6 And iSubs(iSubTotal) = 11 AndAlso iaIDCount(iSection) = alWork.Count Then
                                If UCase(Trim(sTotalBreak(iSubTotal))) = "<BLANK VALUE>" Then
                                    GoTo NextSection
                                End If
                            End If
                        End If

                        ' A negative cost total anywhere in the subtotals raises the flag for the
                        ' graph.
                        If daTotals(iSection, 1) < 0 Then bmGraphDidNegativeAmountsExist = True

                        Dim iWorkingSection As Integer
                        iWorkingSection = iSubs(iSubTotal)
                        ' Field numbers beyond imMaxFields index into imMyReportSubtotals. For
                        ' example, with imMaxFields 50 a field of 52 maps to
                        ' imMyReportSubtotals(1). A failed lookup keeps the original number.
                        If iWorkingSection > imMaxFields Then
                            Try
                                iWorkingSection = imMyReportSubtotals(iWorkingSection - (imMaxFields + 1))
                            Catch
                            End Try
                        End If
                        sXAPPDescription = ""
                        bDoSectionUse = True

                        ' Levels at or below iFirstSTReducer are printed without being graphed and
                        ' without rebuilding sIDColumn. The first graphed level adds one to
                        ' iTriggerGraph, so two first-level groups make it 2 and keep the graph at
                        ' section 10.
                        If iSubTotal > iFirstSTReducer Then
                            bSaveGrapher = True
                            bDoSectionUse = True
                            If iSubTotal = (iFirstSTReducer + 1) Then iTriggerGraph += 1
                        Else
                            bSaveGrapher = False
                            bDoSectionUse = False
                        End If

                        Dim sXAPP As String
                        sXAPP = ""

                        ' Runs before the ReDim below, so the sIDColumn(20) or sIDColumn(21)
                        ' fallback reads values left by the previous fill. Any error leaves sXAPP
                        ' empty, and it is used only in the audit cell of this row.
                        Try
                            Select Case smAPPU
                                Case "DEQ"
                                    If iWorkingSection = 9 Then
                                        sXAPP = qfunXApp(iWorkingSection, sTotalBreak(iSubTotal))
                                    ElseIf bAddMoreTBStuff = True Then
                                        sXAPP = sIDColumn(20)
                                    End If
                                Case "PPQ", "FXQ"
                                    If iWorkingSection = 10 Then
                                        'this is sawsalv
                                        sXAPP = qfunXApp(iWorkingSection, sTotalBreak(iSubTotal))
                                    ElseIf bAddMoreTBStuff = True Then
                                        sXAPP = sIDColumn(21)
                                    End If
                            End Select
                        Catch
                        End Try

                        If bDoSectionUse Then
                            ' ReDim without Preserve resets all 24 entries to Nothing. Entries not
                            ' assigned below therefore show empty in this subtotal row.
                            ReDim sIDColumn(23) 'for graph module

                            ' sXAPPDescription was cleared above, so this is just the description
                            ' of the break value for this level.
                            sXAPPDescription &= qfunXApp(iWorkingSection, sTotalBreak(iSubTotal))
                            sIDColumn(1) = sXAPPDescription

                            sIDColumn(2) = saFName(iSubs(iSubTotal))
                            ' Weighted term and to-go are computed for the group being closed and
                            ' fill the Term and ToGo cells.
                            sIDColumn(10) = pfunWeightedTerm()
                            sIDColumn(11) = pfunWeightedToGo()
                            Dim sSaveGraph As String
                            sSaveGraph = sIDColumn(1)
                            ' For field 30 the graph label becomes ID, the break value, a space
                            ' and the ID name saved in section 3.
                            If iWorkingSection = 30 Then sSaveGraph = "ID" & sTotalBreak(iSubTotal) & " " & sSaveIDName
                            ' The graph line is rebuilt, not appended: the level relative to
                            ' iFirstSTReducer, the label, the break value and the formatted count.
                            ' The amounts follow as the row cells are added.
                            sGrapher = (iSubTotal - iFirstSTReducer) & cmChar & sSaveGraph & cmChar & sTotalBreak(iSubTotal) & cmChar & Format(iaIDCount(iSection), "#,##0")
                            Dim iLoop As Integer
                            Dim iUseTheP As Integer
                            iUseTheP = iSubTotal
                            ' Matrix output drops one level. For example, iSubTotal 3 gives three
                            ' diamonds and ST3 normally, but two diamonds and ST2 in a matrix.
                            If bIsOutputMatrix Then
                                iUseTheP -= 1
                            End If
                            Dim sdiammyspot As String
                            sdiammyspot = Nothing
                            For iLoop = 1 To iUseTheP
                                sdiammyspot &= smdiamond
                            Next
                            Dim sMRData As String
                            sMRData = sdiammyspot & "ST" & iUseTheP
                            ' Marketing output leaves the marker cell blank.
                            If bmMarketing = True Then
                                sMRData = ""
                            End If
                            sIDColumn(3) = sMRData
                            sdiammyspot &= "ST" & iUseTheP & " " & saFName(iSubs(iSubTotal)) & ": " 'ORRR JUST GO THRU THE ST!
                            If bIWasbmReportDetail = True Then
                                ' Detail reports show the count with a record or records word
                                ' chosen by modfunPlural; summary reports show the number alone.
                                sIDColumn(4) = Format(iaIDCount(iSection), "#,##0") & modfunPlural(iaIDCount(iSection), " record", " records")
                            Else
                                sIDColumn(4) = Format(iaIDCount(iSection), "#,##0")
                            End If

                            Dim sDepth As String
                            sDepth = "LLL"

                            ' The depth text puts a level number and cmfullRow before nested
                            ' descriptions. For example, in a matrix section 7 gives 2, while
                            ' sections 4 and 5 stay plain. Each prefixed row marks
                            ' bDidAlreadyAddARow.
                            If bIsOutputMatrix = True Then
                                If iSection > 5 Then
                                    sDepth = CStr(iSection - 5) & cmfullRow & sXAPPDescription
                                    bDidAlreadyAddARow = True 'do not set to false here...
                                Else
                                    sDepth = sXAPPDescription
                                End If
                            ElseIf bCreateMultipleExportRecords = True Or ModCustomer.bmReportDetail = True And bAuditReport = False Then
                                sDepth = CStr(iSection - 3) & cmfullRow & sXAPPDescription
                                bDidAlreadyAddARow = True
                            ElseIf iSection = 4 Or (bAuditReport = True And iSection = 5 And bmReportDetail = False) Then
                                sDepth = sXAPPDescription
                            Else
                                If bAuditReport = True And bmReportDetail = False Then
                                    sDepth = CStr(iSection - 5) & cmfullRow & sXAPPDescription
                                Else
                                    sDepth = CStr(iSection - 4) & cmfullRow & sXAPPDescription
                                End If
                                bDidAlreadyAddARow = True
                            End If

                            sIDColumn(1) = sDepth

                        End If

                        With astList
                            ' U applications merge description and field name into one cell,
                            ' matching the missing class column.
                            If smAPPU.Substring(0, 1) <> "U" Then 'add for RVTOMR
                                astList.Add(sIDColumn(1))
                                astList.Add(sIDColumn(2))
                            Else
                                astList.Add(sIDColumn(1) & " " & sIDColumn(2))
                            End If

                            astList.Add(sIDColumn(3))
                            astList.Add(sIDColumn(4))
                            'cost
                            astList.Add(Format(daTotals(iSection, 1), "#,##0.00"))
                            sGrapher &= cmChar & astList(astList.Count - 1)
                            ' Section 4 uses matrix row 1 and section 9 row 6. dRSUBTotal sums the
                            ' months for the final column. Example: 10, 20 and 30 give 60.
                            If bIsOutputMatrix Then
                                Dim dRSUBTotal As Decimal
                                dRSUBTotal = 0
                                For yy = 1 To iExportCalculateMonths
                                    astList.Add(Format(dMatrixTotals(iSection - 3, yy), "#,###0.00"))
                                    sGrapher &= cmChar & astList(astList.Count - 1)
                                    dRSUBTotal += dMatrixTotals(iSection - 3, yy)
                                    If bIncludeMultipleExportBalances = True Then
                                        ' The monthly cost goes only to the graph, matching the
                                        ' extra per-month graph heading. Accumulated and balance
                                        ' values go to both.
                                        sGrapher &= cmChar & Format(dMatrixTotalsCost(iSection - 3, yy), "#,###0.00")
                                        astList.Add(Format(dMatrixTotalsAccum(iSection - 3, yy), "#,###0.00"))
                                        sGrapher &= cmChar & astList(astList.Count - 1)
                                        astList.Add(Format(dmatrixTotalsBal(iSection - 3, yy), "#,###0.00"))
                                        sGrapher &= cmChar & astList(astList.Count - 1)
                                    End If
                                Next

                                astList.Add(Format(dRSUBTotal, "#,###0.00"))
                                sGrapher &= cmChar & astList(astList.Count - 1)
                            Else
                                astList.Add(Format(daTotals(iSection, 5), "#,##0.00"))
                                sGrapher &= cmChar & astList(astList.Count - 1)
                            End If
                            If bIncludeMultipleExportBalances = False Then
                                astList.Add(Format(daTotals(iSection, 6), "#,##0.00"))
                                sGrapher &= cmChar & astList(astList.Count - 1)
                                astList.Add(Format(daTotals(iSection, 7), "#,##0.00"))
                                sGrapher &= cmChar & astList(astList.Count - 1)
                            End If
                            astList.Add(sIDColumn(10)) 'term
                            astList.Add(sIDColumn(11)) 'wtg
                            If bIWasbmReportDetail = True Then
                                astList.Add(sIDColumn(5)) 'class
                                astList.Add(sIDColumn(6))
                            End If

                            If bDisplayAlternates = True Then
                                If smAPPU = "FXQ" Then
                                    astList.Add(Format(daTotals(iSection, 2), "#,##0.00"))
                                    sGrapher &= cmChar & astList(astList.Count - 1)
                                End If
                                If bIWasbmReportDetail = True Then
                                    astList.Add(sIDColumn(7))
                                    astList.Add(sIDColumn(8))
                                    astList.Add(sIDColumn(9))
                                    ' This blank fills the remaining-term column, since subtotal
                                    ' rows have no value for it.
                                    astList.Add(" ")
                                End If
                            End If

                            ' Audit values for section n come from dAuditReconTotals row n − 1,
                            ' which receives every ID's amounts for that level. The arithmetic
                            ' matches the ID row.
                            If bAuditRecapWasTrue Then  'this is for section 5 really
                                astList.Add(sXAPP)
                                astList.Add(Format(dAuditReconTotals(iSection - 1, 1), "#,###.00"))
                                astList.Add(Format(dAuditReconTotals(iSection - 1, 2), "#,###.00"))
                                astList.Add(Format(dAuditReconTotals(iSection - 1, 5) - dAuditReconTotals(iSection - 1, 3), "#,###.00"))
                                astList.Add(Format(dAuditReconTotals(iSection - 1, 4), "#,###.00"))
                                astList.Add(Format(dAuditReconTotals(iSection - 1, 2) + (dAuditReconTotals(iSection - 1, 5) - dAuditReconTotals(iSection - 1, 3)) - dAuditReconTotals(iSection - 1, 4), "#,###.00"))
                                astList.Add(Format(dAuditReconTotals(iSection - 1, 6), "#,###.00"))
                                astList.Add(Format(daTotals(iSection, 7), "#,###.00"))
                                astList.Add(Format(dAuditReconTotals(iSection - 1, 6) - daTotals(iSection, 7), "#,###.00"))
                                Call psubPostRecap(astList)
                            End If
                            If bAddMoreTBStuff = True Then
                                astList.Add(sIDColumn(12)) 'BG
                                astList.Add(sIDColumn(13))
                                astList.Add(sIDColumn(14)) 'other cost basis
                                If iaFLen(16) > 0 Then
                                    astList.Add(sIDColumn(15)) '?custom1
                                    astList.Add(sIDColumn(16))
                                End If

                                astList.Add(sIDColumn(17))
                                astList.Add(sIDColumn(18))
                                astList.Add(sIDColumn(19))
                                astList.Add(sIDColumn(20))
                                astList.Add(sIDColumn(21))
                                astList.Add(sIDColumn(22))
                            End If

                            If bmMorePPQMethodsAreInUse = True Then
                                If dUnitTotals(iSection, 1) <> 0 Then
                                    astList.Add(Format(dUnitTotals(iSection, 1), "#,##0.00000"))
                                    astList.Add(Format(dUnitTotals(iSection, 2), "#,##0.00000"))
                                    astList.Add(Format(dUnitTotals(iSection, 3), "#,##0.00000"))
                                    astList.Add(Format(dUnitTotals(iSection, 4), "#,##0.00000"))
                                Else
                                    astList.Add(" ")
                                    astList.Add(" ")
                                    astList.Add(" ")
                                    astList.Add(" ")
                                End If
                            End If

                            'add notes field
                            If bDisplayNotes = True Then
                                ' The note is looked up by the level marker in sIDColumn(3), with
                                ' smFeed occurrences replaced by spaces so it stays on one line.
                                sIDColumn(23) = modIDfunNotesGetANote(sIDColumn(3)).Replace(smFeed, " ")
                                astList.Add(sIDColumn(23))
                                smmodIDNotesForOneId = ""
                            End If

                            ' Detail reports never add a first-level subtotal row on field 30.
                            If bmReportDetail = True And iSection = 4 And iSubs(iSubTotal) = 30 Then
                                'do not add this is case below...
                            Else
                                Call psubmodListViewCreateICorD(astList, "D")
                                'resetting row spacing logic to add exta space after each .
                                If bDidAlreadyAddARow = True And imSTPixels >= 10 Then
                                    bNewTBAddExtraLine = True
                                End If
                            End If
                        End With

                    End If

                    ' Month totals for this level are zeroed after each group, even when the row
                    ' itself was suppressed, so the next group starts from zero.
                    If bIsOutputMatrix Then
                        For Y = 1 To iExportCalculateMonths
                            dMatrixTotals(iSection - 3, Y) = 0
                            dMatrixTotalsAccum(iSection - 3, Y) = 0
                            dmatrixTotalsBal(iSection - 3, Y) = 0
                            dMatrixTotalsCost(iSection - 3, Y) = 0
                        Next
                    End If
                Else
                    ' Runs only when this level has no subtotal field, so later calls for this
                    ' section see 0 and skip.
                    sDo(iSection) = "0" 'you get this only one time...
                End If
            ElseIf iSection = 10 Then
                bSaveGrapher = True 'everything gets saved now.
                'this is for the total Report data.

                sGrapher = "T" & cmChar & "Report Totals"
                ' The report total has no break value, so that graph field is a single space.
                sGrapher &= cmChar & " "
                ' The record count uses the section 10 counter, covering the whole report.
                sGrapher &= cmChar & Format(iaIDCount(iSection), "#,##0")

                With astList
                    ' The first cells are fixed labels rather than sIDColumn values.
                    astList.Add("Report Total")
                    If smAPPU.Substring(0, 1) <> "U" Then 'add for RVTOMR
                        If bmMarketing = False Then
                            ' Non-marketing output puts the processing time in the class column;
                            ' marketing output leaves it blank.
                            astList.Add(modfunTodayTime) 'processed on
                        Else
                            astList.Add(" ")
                        End If
                    End If
                    ' GT fills the marker column that holds the diamond and ST level in subtotal
                    ' rows.
                    astList.Add("GT") 'RANGE icon column
                    If bIWasbmReportDetail = True Then
                        'GT MEANS WE ARE AFTER 1000 in count column, no subtotal and block colum total max..
                        astList.Add(Format(iaIDCount(iSection), "#,##0") & modfunPlural(iaIDCount(iSection), " record", " records")) 'number of trxs
                    Else
                        astList.Add(Format(iaIDCount(iSection), "#,##0")) 'number of trxs
                    End If
                    astList.Add(Format(daTotals(iSection, 1), "#,##0.00")) 'cost

                    sGrapher &= cmChar & astList(astList.Count - 1)

                    If bIsOutputMatrix Then
                        Dim dRSUBTotal As Decimal
                        dRSUBTotal = 0
                        For yy = 1 To iExportCalculateMonths
                            ' Here iSection − 3 is 7, so the report uses matrix row 7 for its
                            ' month totals.
                            astList.Add(Format(dMatrixTotals(iSection - 3, yy), "#,###0.00"))
                            sGrapher &= cmChar & astList(astList.Count - 1)
                            dRSUBTotal += dMatrixTotals(iSection - 3, yy)
                            If bIncludeMultipleExportBalances = True Then
                                sGrapher &= cmChar & Format(dMatrixTotalsCost(iSection - 3, yy), "#,###0.00")
                                astList.Add(Format(dMatrixTotalsAccum(iSection - 3, yy), "#,###0.00"))
                                sGrapher &= cmChar & astList(astList.Count - 1)
                                astList.Add(Format(dmatrixTotalsBal(iSection - 3, yy), "#,###0.00"))
                                sGrapher &= cmChar & astList(astList.Count - 1)
                            End If
                        Next

                        astList.Add(Format(dRSUBTotal, "#,###0.00"))
                        sGrapher &= cmChar & astList(astList.Count - 1)
                    Else
                        astList.Add(Format(daTotals(iSection, 5), "#,##0.00")) 'amortization
                        sGrapher &= cmChar & astList(astList.Count - 1)
                    End If

                    If bIncludeMultipleExportBalances = False Then
                        astList.Add(Format(daTotals(iSection, 6), "#,##0.00")) 'currnet amortizatioj
                        sGrapher &= cmChar & astList(astList.Count - 1)
                        astList.Add(Format(daTotals(iSection, 7), "#,##0.00")) 'recovery
                        sGrapher &= cmChar & astList(astList.Count - 1)
                    End If
                    ' Weighted term and to-go are computed again here, now for the whole report.
                    astList.Add(pfunWeightedTerm())    'term
                    astList.Add(pfunWeightedToGo())    'wtg
                    If bIWasbmReportDetail = True Then
                        ' Blanks stand in for the detail-only life and MR cells.
                        astList.Add(" ")
                        astList.Add(" ")
                    End If
                    If bDisplayAlternates = True Then
                        If smAPPU = "FXQ" Then
                            astList.Add(Format(daTotals(iSection, 2), "#,##0.00")) 'salvage
                            sGrapher &= cmChar & astList(astList.Count - 1)
                        End If
                        If bIWasbmReportDetail = True Then
                            ' Blanks keep the four detail alternate columns aligned.
                            astList.Add(" ")
                            astList.Add(" ")
                            astList.Add(" ")
                            astList.Add(" ")
                        End If
                    End If

                    If bAuditRecapWasTrue Then  'this is for section 3
                        astList.Add("Totals")
                        ' Row 7 has received every ID's amounts, so these are report-wide
                        ' reconciliation figures.
                        astList.Add(Format(dAuditReconTotals(iSection - 3, 1), "#,###.00"))
                        astList.Add(Format(dAuditReconTotals(iSection - 3, 2), "#,###.00"))
                        astList.Add(Format(dAuditReconTotals(iSection - 3, 5) - dAuditReconTotals(iSection - 3, 3), "#,###.00"))
                        astList.Add(Format(dAuditReconTotals(iSection - 3, 4), "#,###.00"))
                        astList.Add(Format(dAuditReconTotals(iSection - 3, 2) + (dAuditReconTotals(iSection - 3, 5) - dAuditReconTotals(iSection - 3, 3)) - dAuditReconTotals(iSection - 3, 4), "#,###.00"))
                        astList.Add(Format(dAuditReconTotals(iSection - 3, 6), "#,###.00"))
                        astList.Add(Format(daTotals(iSection, 7), "#,###.00"))
                        astList.Add(Format(dAuditReconTotals(iSection - 3, 6) - daTotals(iSection, 7), "#,###.00"))
                        Call psubPostRecap(astList)
                    End If
                    If bAddMoreTBStuff = True Then
                        ' Blanks match the extra trial-balance column count, including the two
                        ' optional field 16 columns.
                        astList.Add(" ")
                        astList.Add(" ")
                        astList.Add(" ")
                        If iaFLen(16) > 0 Then
                            astList.Add(" ")
                            astList.Add(" ")
                        End If
                        astList.Add(" ")
                        astList.Add(" ")
                        astList.Add(" ")
                        astList.Add(" ")
                        astList.Add(" ")
                        astList.Add(" ")
                    End If

                    If bmMorePPQMethodsAreInUse = True Then
                        If dUnitTotals(iSection, 1) <> 0 Then
                            astList.Add(Format(dUnitTotals(iSection, 1), "#,##0.00000"))
                            astList.Add(Format(dUnitTotals(iSection, 2), "#,##0.00000"))
                            astList.Add(Format(dUnitTotals(iSection, 3), "#,##0.00000"))
                            astList.Add(Format(dUnitTotals(iSection, 4), "#,##0.00000"))
                        Else
                            astList.Add(" ")
                            astList.Add(" ")
                            astList.Add(" ")
                            astList.Add(" ")
                        End If
                    End If

                    'add notes field
                    If bDisplayNotes = True Then
                        ' The report total has no notes, but the column still needs a cell.
                        astList.Add(" ")
                    End If

                End With
                ' Mode D adds the report total as the final data row.
                Call psubmodListViewCreateICorD(astList, "D") 'add data row

                ' With fewer than two first-level groups, for example a single group and no
                ' export-month seed, the collected graph lines are discarded and the total line is
                ' not added.
                If bSaveGrapher And iTriggerGraph < 2 Then
                    bSaveGrapher = False
                    alGraph = New ArrayList
                End If

            End If

NextSection:
            ' After each audit section from 3 on, the level's running row is cleared so the next
            ' group starts at zero. Section 10 clears row 7, sections 3 to 8 clear row iSection −
            ' 1, and section 9 clears nothing.
            If bAuditRecapWasTrue Then
                If iSection > 2 Then
                    Try
                        For Y = 1 To 6
                            If iSection = 10 Then
                                dAuditReconTotals(7, Y) = 0
                            Else
                                If iSection < 9 Then
                                    dAuditReconTotals(iSection - 1, Y) = 0
                                End If
                            End If
                        Next
                    Catch
                    End Try
                End If
            End If

            If bSaveGrapher Then
                If smAPPU.Substring(0, 1) <> "U" Then 'add for RVTOMR
                    ' A graph line is kept only outside U applications, when additional reporting
                    ' is on outside end of month, when subtotals or matrix output exist, and when
                    ' the line is not blank.
                    If (bmAdditionalReporting And bEOM = False) AndAlso (iSubs(1) > 0 Or bIsOutputMatrix) AndAlso Trim(sGrapher) <> "" Then
                        alGraph.Add(sGrapher)
                    End If
                End If
            End If

            ' Cleared after every call, so each section starts its graph line afresh.
            sGrapher = ""
        End If

    End Sub

End Class
