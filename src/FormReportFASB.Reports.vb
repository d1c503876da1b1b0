Option Strict Off
Option Explicit On

Partial Public Class FormReportFASB
    Inherits MasterForm

    ' Subtotal fields of the last Sort Work preset, for a Print Work preset that names none.
    Private sSortSetPrintWork As String = ""

    ''' <summary>
    ''' Task CW: the work file, every imported (or history) record that passes the date ranges and
    ''' the Field Filters of the Report Options screen; sList keeps each one's place in it. alIDs
    ''' gets the numeric IDs (field 30) in ascending order for the report footnote.
    ''' </summary>
    Private Sub psubCreateWork(ByVal iPreset As Integer)
        imError = 0
        alWork = New ArrayList
        sList = New ArrayList
        alIDs = New ArrayList
        iMin = 1
        iMax = Math.Min(UBound(saFValues), imMaxFields)
        Dim iCount As Integer = almRecords.Count
        qsubPBar(-1, iCount, "Selecting records")
        Dim i As Integer
        For i = 0 To almRecords.Count - 1
            modUnpack(almRecords(i))
            If pfunRecordMeetsFilters() Then
                alWork.Add(almRecords(i))
                sList.Add(modFieldRight(alWork.Count - 1, 6))
                Dim dID As Decimal
                If Decimal.TryParse(Trim(samRecord(30)), dID) Then alIDs.Add(CLng(dID))
            End If
            If (i + 1) Mod qfunBumpPbar(iCount) = 0 Then
                qsubPBar(i + 1, 0, "")
                If bmCancelPBar Then Exit For
            End If
        Next
        alIDs.Sort()
        iWorkCount = alWork.Count
    End Sub

    ''' <summary>
    ''' Date ranges of the FASB records: pair 2 Begin (field 3) and pair 3 Maturity (field 22);
    ''' "Any Date" on both sides tests nothing. Then the Field Filters of every field that has one.
    ''' </summary>
    Private Function pfunRecordMeetsFilters() As Boolean
        Dim iaDateFields() As Integer = {0, 0, 3, 22}
        Dim iPair As Integer
        For iPair = 2 To 3
            If saDatesPrint(iPair, 1) = "Any Date" And saDatesPrint(iPair, 2) = "Any Date" Then Continue For
            If saDates(iPair, 1) Is Nothing Or saDates(iPair, 2) Is Nothing Then Continue For
            Dim sDate As String = modDateYYYY(samRecord(iaDateFields(iPair)))
            If sDate < saDates(iPair, 1) Or sDate > saDates(iPair, 2) Then Return False
        Next
        Dim iFld As Integer
        For iFld = iMin To iMax
            If Trim(saFValues(iFld)) <> "" Then
                If Not pfunFieldMeetsFilter(iFld, samRecord(iFld), saFValues(iFld)) Then Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Task SW: sorts the work file on the subtotal fields of preset iPreset, outer first, then on
    ''' the ID (field 30). The field list is kept in sSortSetPrintWork for a Print Work preset that
    ''' names none.
    ''' </summary>
    Private Sub psubSortWork(ByVal iPreset As Integer)
        imError = 0
        Dim sFields As String = pfunPresetSubtotalFields(iPreset)
        sSortSetPrintWork = sFields
        Dim alKeyFields As New ArrayList
        Dim i As Integer
        For i = Len(sFields) - 2 To 0 Step -2
            If IsNumeric(sFields.Substring(i, 2)) Then alKeyFields.Add(CInt(sFields.Substring(i, 2)))
        Next
        alKeyFields.Add(30)
        Dim saKeys(alWork.Count - 1) As String
        Dim oaWork(alWork.Count - 1) As Object
        For i = 0 To alWork.Count - 1
            modUnpack(alWork(i))
            Dim sKey As String = ""
            For Each iFld As Integer In alKeyFields
                If iFld > 0 And iFld <= UBound(samRecord) Then
                    sKey &= pfunModSort(iFld, samRecord(iFld), saFType(iFld), iaFLen(iFld)) & cmChar
                End If
            Next
            saKeys(i) = sKey & Format(i, "0000000000")
            oaWork(i) = alWork(i)
        Next
        Array.Sort(saKeys, oaWork, StringComparer.Ordinal)
        alWork = New ArrayList(oaWork)
    End Sub

    ''' <summary>
    ''' Tasks PW (print), UW and EW: preset line iPreset of the Print Work Presets file (the format,
    ''' a space, one print code a section 1 to 10 for sDo, a space, the subtotal fields as two
    ''' digits inner first, a space and the name). The work file is run through psubDoFormat: 1 the
    ''' title, 3 each record, 4 to 8 the subtotal breaks from inner to outer, 10 the report total;
    ''' then PW prints it.
    ''' </summary>
    Private Sub psubPrintWork(ByVal iPreset As Integer, ByVal bPrint As Boolean)
        imError = 0
        Dim sPreset As String
        Try
            sPreset = modDataGetPrintWorkPreset(iPreset)
        Catch ex As Exception
            sPreset = ""
        End Try
        If Len(sPreset) < 16 Then
            imError = 1
            Exit Sub
        End If
        sReportFormat = Trim(sPreset.Substring(0, 5))
        Dim i As Integer
        For i = 1 To 10
            sDo(i) = sPreset.Substring(5 + i, 1)
        Next
        Dim sFields As String = pfunPresetSubtotalFields(iPreset)
        If Trim(sFields) = "" Then sFields = sSortSetPrintWork
        Dim iLevels As Integer = 0
        iSubs = New Integer(5) {}
        For i = 0 To Len(sFields) - 2 Step 2
            If iLevels < 5 AndAlso IsNumeric(sFields.Substring(i, 2)) AndAlso CInt(sFields.Substring(i, 2)) > 0 Then
                iLevels += 1
                iSubs(iLevels) = CInt(sFields.Substring(i, 2))
            End If
        Next
        iSubsCount = iLevels

        salPage = New ArrayList
        salLines = New ArrayList
        MLV = New ArrayList
        MLVColumns = New ArrayList
        MLVText = ""
        daTotals = New Decimal(10, 13) {}
        iaIDCount = New Integer(10) {}
        daWorker = New Decimal(50) {}
        sTotalBreak = New String(6) {}
        iEIRRecalcCodes = New Integer(4) {}
        iMaturityCount = New Integer(3) {}
        iEffectiveRateChangeCount = 0
        iNewLoanCount = 0
        iActualReversalRecordCount = 0
        bDoesTrialContainReversalRecords = False
        iSubTotal = 0

        qsubPBar(-1, alWork.Count, "Formatting " & sReportFormat)
        psubDoFormat(1)
        Dim L As Integer
        Dim r As Integer
        For r = 0 To alWork.Count - 1
            modUnpack(alWork(r))
            If r > 0 Then
                Dim iBreak As Integer = 0
                For L = iLevels To 1 Step -1
                    If UCase(Trim(samRecord(iSubs(L)))) <> UCase(sTotalBreak(L)) Then
                        iBreak = L
                        Exit For
                    End If
                Next
                If iBreak > 0 Then
                    ' The subtotal lines name and total the group just ended, so its last record
                    ' is current while they are built.
                    modUnpack(alWork(r - 1))
                    For L = 1 To iBreak
                        iSubTotal = L
                        psubDoFormat(3 + L)
                    Next
                    modUnpack(alWork(r))
                End If
            End If
            For L = 1 To iLevels
                sTotalBreak(L) = Trim(samRecord(iSubs(L)))
            Next
            iSubTotal = 0
            psubDoFormat(3)
            If (r + 1) Mod qfunBumpPbar(alWork.Count) = 0 Then
                qsubPBar(r + 1, 0, "")
                If bmCancelPBar Then Exit Sub
            End If
        Next
        If alWork.Count > 0 Then
            For L = 1 To iLevels
                iSubTotal = L
                psubDoFormat(3 + L)
            Next
        End If
        iSubTotal = 0
        psubDoFormat(10)
        If bPrint And imError = 0 And Not bmCancelPBar Then psubPrintit()
    End Sub

    ''' <summary>
    ''' Builds one section of the report in sReportFormat and moves its lines to salPage, then
    ''' clears that section's record count and totals. The record's amounts are set in row 3
    ''' before the format routine runs, and added to rows 4 to 10 after it, because the format
    ''' routine itself sets the new loan deferral (column 12) of a NEWLOAN record.
    ''' </summary>
    Private Sub psubDoFormat(ByVal idoFormat As Integer)
        iSection = idoFormat
        salLines = New ArrayList
        If iSection = 3 Then psubAddTotals()

        Select Case sReportFormat
            Case "TBABQ"
                psubTBABQ(iSection)
            Case "TBPDQ"
                psubTBABQCOMMON(iSection)
            Case Else
                If iSection = 10 Then
                    Dim sMsg As String = smFeed & "Processing Error:" & smFeed
                    sMsg &= "The requested print work option failed to execute." & smFeed & smFeed
                    sMsg &= "Reason:  psubDoFormat could not find: " & sReportFormat
                    qsubQuickError("", sMsg, "")
                End If
        End Select

        If iSection = 3 Then
            Dim iRow, iCol As Integer
            For iRow = 4 To 10
                For iCol = 1 To UBound(daTotals, 2)
                    daTotals(iRow, iCol) += daTotals(3, iCol)
                Next
            Next
        End If

        If iSection = 1 Then imTitleLines = salLines.Count

        If sDo(iSection) <> "0" AndAlso salLines.Count > 0 Then
            salPage.AddRange(salLines)
            salLines = New ArrayList
            If iSection > 3 And iSection < 10 Then
                If UCase(sDo(iSection)) <> "T" AndAlso Not (bIsOutputMatrix And iSubs(iSubTotal) = 30) Then
                    salPage.Add("<STPIXELS>")
                End If
            ElseIf iSection = 3 Then
                Select Case sDo(iSection)
                    Case "1", "2", "3"
                        For i As Integer = 1 To CInt(sDo(iSection))
                            salPage.Add(" ")
                        Next
                End Select
            End If
        End If
        If sDo(iSection) = "T" Or sDo(iSection) = "M" Then
            If bmReportDetail Or sDo(iSection) = "M" Then
                salPage.Add("<Top>")
            Else
                salPage.Add(" ")
            End If
        End If

        iaIDCount(iSection) = 0
        For iCol As Integer = 1 To UBound(daTotals, 2)
            daTotals(iSection, iCol) = 0
        Next
    End Sub

    ''' <summary>
    ''' Row 3 of daTotals from the current loan record, in the columns the trial balance prints:
    ''' 1 deferral (field 8), 2 calculated loan balance (19), 3 and 4 the balance weighted by the
    ''' loan rate (1) and the effective rate (16) for the dollar weighted averages, 5 this period
    ''' (24), 6 accumulated (25), 7 balance (26), 10 payment (2), 11 original balance (27),
    ''' 13 imported balance (46). Every level counts the record.
    ''' </summary>
    Private Sub psubAddTotals()
        For iCol As Integer = 1 To UBound(daTotals, 2)
            daTotals(3, iCol) = 0
        Next
        Dim dBalance As Decimal = modfunSamDec(19)
        daTotals(3, 1) = modfunSamDec(8)
        daTotals(3, 2) = dBalance
        daTotals(3, 3) = modfunSamDec(1) * dBalance
        daTotals(3, 4) = modfunSamDec(16) * dBalance
        daTotals(3, 5) = modfunSamDec(24)
        daTotals(3, 6) = modfunSamDec(25)
        daTotals(3, 7) = modfunSamDec(26)
        daTotals(3, 10) = modfunSamDec(2)
        daTotals(3, 11) = modfunSamDec(27)
        daTotals(3, 13) = modfunSamDec(46)
        For iRow As Integer = 4 To 10
            iaIDCount(iRow) += 1
        Next
    End Sub

    ''' <summary>
    ''' The original balance (when the session prints it) and the new loan deferral of a total.
    ''' </summary>
    Private Function pfunNewLoanDeferralTotals(ByVal iAmSection As Integer) As String
        Dim s As String = ""
        If bFASBPrintOriginalBalance Then
            s = "Original balance: " & Format(daTotals(iAmSection, 11), "#,##0.00")
        End If
        If daTotals(iAmSection, 12) <> 0 Then
            If s <> "" Then s &= "   "
            s &= "New loan deferral: " & Format(daTotals(iAmSection, 12), "#,##0.00")
        End If
        Return s
    End Function

    ''' <summary>
    ''' The imported loan balance of a total (column 13), when any was imported.
    ''' </summary>
    Private Function pfunImportTotal(ByVal iAmSection As Integer) As String
        If daTotals(iAmSection, 13) = 0 Then Return ""
        Return "   Imported balance: " & Format(daTotals(iAmSection, 13), "#,##0.00")
    End Function

    ''' <summary>
    ''' Sends the finished page lines to the printer, or to the screen: the report view when it
    ''' has columns and the print preferences ask for it, the print preview otherwise.
    ''' </summary>
    Private Sub psubPrintit()
        If bmReportPrinter Then
            qsubPrintDocument(imTitleLines, sReportFormat, True)
        Else
            qsubDisplayReport(FPBarForm, sReportFormat)
        End If
        salPage = New ArrayList
    End Sub

    ''' <summary>
    ''' The title lines: the report name with the page number, the reversal note, and for iDo
    ''' 1 (calculated) or 2 (debits and credits) the period the figures cover.
    ''' </summary>
    Private Sub psubTitle(ByVal iDo As Integer)
        smReportViewBigTitle = ""
        Try
            smReportViewBigTitle = Split(smReportTitle, ":", -1, CompareMethod.Text)(0)
            If bEOM Then smReportViewBigTitle &= " - " & sShortReportName
        Catch ex As Exception
        End Try
        salLines.Add(cmLineOne)
        Dim sRepName As String = Trim((sShortReportName & " for " & smReportTitle).Replace("Listing for", ""))
        If Len(sShortReportName) > 0 AndAlso Len(sShortReportName) < Len(smReportTitle) Then
            If UCase(sShortReportName) = UCase(smReportTitle.Substring(0, Len(sShortReportName))) Then
                sRepName = smReportTitle
            End If
        End If
        MLVText &= (sRepName & smFeed)
        If bmLandscape = False AndAlso Len(sRepName) > 112 Then sRepName = sRepName.Substring(0, 112)
        salLines.Add(sRepName & cmPageNumber)
        If bmReverseJournal Then
            MLVText &= (modfunJVReversalMessage() & smFeed)
            salLines.Add(modfunJVReversalMessage())
        End If
        If iDo > 0 Then
            Dim sPeriodDescription As String = pfunGetThisPeriodDescription(iDo)
            salLines.Add(sPeriodDescription)
            MLVText &= sPeriodDescription & smFeed
        End If
    End Sub

    Private Function pfunGetThisPeriodDescription(ByVal iam As Integer) As String
        Dim sFrom As String = amCF(2)
        If bFASBFuture Then sFrom = sFASBFutureFromDate
        Dim sThru As String = amCF(1)
        Dim sDateBegin As String = modFunGetAlphaFullMonth(sFrom) & ", " & sFrom.Substring(6, 4)
        Dim sDateEnd As String = modFunGetAlphaFullMonth(sThru) & ", " & sThru.Substring(6, 4)
        Dim sCalculated As String = "Calculated " & modAmoType & " is for "
        If iam = 2 Then sCalculated = "Debits & Credits represent "
        Dim lTotalAmoMonths As Long = modCalcTime(modGetDate(sFrom, True), modGetDate(sThru, True), 1) + 1
        Dim sReturn As String = sCalculated & lTotalAmoMonths & modfunPlural(lTotalAmoMonths, " month", " months") & ": " & sDateBegin
        If lTotalAmoMonths <> 1 Then sReturn &= "  through  " & sDateEnd
        Return sReturn
    End Function

    ''' <summary>
    ''' Title line of a reversing journal (Report Options "reverse posting").
    ''' </summary>
    Private Function modfunJVReversalMessage() As String
        Return "Reversing entries: Debits and Credits are reversed."
    End Function

    ''' <summary>
    ''' The closing notes of a trial balance: the counts of the marked records (*, n) and of the
    ''' effective rate recalculation codes (M), then the filters and the report format.
    ''' </summary>
    Private Sub psubEndOfTrial()
        If iEffectiveRateChangeCount > 0 Then
            salLines.Add("(*) " & iEffectiveRateChangeCount & modfunPlural(iEffectiveRateChangeCount, " record had its", " records had their") & " Effective Interest Rate changed.")
        End If
        If iNewLoanCount > 0 Then
            salLines.Add("(n) " & iNewLoanCount & modfunPlural(iNewLoanCount, " new record", " new records") & " this period.")
        End If
        Dim bHeading As Boolean = False
        For iW As Integer = 0 To UBound(iEIRRecalcCodes)
            If iEIRRecalcCodes(iW) > 0 Then
                If Not bHeading Then
                    salLines.Add(" ")
                    salLines.Add("Records comprising this report use the following (M) effective rate codes:")
                    bHeading = True
                End If
                Dim sCode As String = CStr(iW)
                If iW = 0 Then sCode = "other"
                salLines.Add("M=" & sCode & " count: " & iEIRRecalcCodes(iW))
            End If
        Next
        psubOmitSearchFields(bEOM)
        psubReportFormat()
    End Sub

    ''' <summary>
    ''' The date ranges and Field Filters the records met, except on a monthly posting.
    ''' </summary>
    Private Sub psubOmitSearchFields(ByVal bTrueOrFalse As Boolean)
        If bTrueOrFalse Then Exit Sub
        salLines.Add(" ")
        salLines.Add("Records comprising this report met the following date field tests:")
        salLines.Add("Begin Date range: From " & tboxAcqFrom.Text & " Through " & tboxAcqThru.Text)
        salLines.Add("Maturity Date range: From " & tboxReviewFrom.Text & " Through " & tboxReviewThru.Text)
        If iFieldsToSearch = 0 Then Exit Sub
        Dim bHeading As Boolean = False
        For lSearch As Integer = iMin To iMax
            If Trim(saFValues(lSearch)) = "" Then Continue For
            If Not bHeading Then
                salLines.Add(" ")
                salLines.Add("Records comprising this report also met the following Field Filters: (# indicates partial field value test using #Start.Length)")
                salLines.Add("Field equaled, was >greater than or <less than value.  ?Contained value.  -Excluded because: Alpha contained value, Numeric equaled value.")
                bHeading = True
            End If
            salLines.Add("Field " & lSearch & " " & saFName(lSearch))
            For Each sCriterion As String In Split(Replace(saFValues(lSearch), vbLf, ""), vbCr)
                If Trim(sCriterion) <> "" Then salLines.Add(sCriterion)
            Next
        Next
    End Sub

    ''' <summary>
    ''' The ID range and count of the records, the report format and the history file.
    ''' </summary>
    Private Sub psubReportFormat()
        If alIDs.Count > 0 Then
            salLines.Add(" ")
            Try
                salLines.Add("Records comprising this report represent:")
                salLines.Add("ID Range: Lowest ID = " & CLng(alIDs(0)) & "   Highest ID = " & CLng(alIDs(alIDs.Count - 1)))
            Catch
            End Try
            salLines.Add("ID Count = " & alIDs.Count)
        End If
        salLines.Add(" ")
        salLines.Add("Report Format: " & sReportFormat)
        If bEOM Then salLines.Add("Monthly Posting Report")
        If Trim(sHistoryFileName) <> "" Then
            salLines.Add("Comprised of History records supporting Monthly Posting for " & modFunGetAlphaFullMonth(tboxCalcFrom.Text.Substring(0, 2)) & ", " & tboxCalcFrom.Text.Substring(6, 4) & " in file:")
            salLines.Add(sHistoryFileName)
        End If
    End Sub

    ''' <summary>
    ''' The note under the journal totals when negative amounts were posted to the other side.
    ''' </summary>
    Private Sub psubJournalNegativeThisPeriod()
        If dJournalSwitches > 0 Then
            salLines.Add("Negative amounts of " & Format(dJournalSwitches, "#,##0.00") & " were posted to the opposite side (Debits and Credits switched).")
        End If
    End Sub

    ''' <summary>
    ''' The journal postings of the work file: each record's This Period recognition (field 24)
    ''' debits field 9 (the fee expense) and credits field 10 (its prepaid); an income fee (field 6
    ''' "I") credits its income and debits its unearned fees, as DEQ's deferred revenue posts; a
    ''' negative amount switches the two sides.
    ''' </summary>
    Private Function pfunWorkJournal() As ArrayList
        Dim alJV As New ArrayList
        dJournalSwitches = 0
        Dim sMonth As String = UCase(modFunGetAlphaMonth(amCF(1))) & " "
        For Each sRecord As String In alWork
            modUnpack(sRecord)
            Dim dAmount As Decimal = modfunSamDec(24)
            If dAmount = 0 Then Continue For
            Dim sDebit As String = "D"
            Dim sCredit As String = "C"
            If InStr(UCase(samRecord(6)), "I") > 0 Then
                sDebit = "C"
                sCredit = "D"
            End If
            If dAmount < 0 Then
                dAmount *= -1
                dJournalSwitches += dAmount
                Dim sSide As String = sDebit
                sDebit = sCredit
                sCredit = sSide
            End If
            Dim sDescription As String = sMonth & samRecord(6) & " " & samRecord(30)
            alJV.Add(modfunAllocatePackJVArray(Trim(samRecord(9)), "", sDescription, sDebit, dAmount, samRecord(30)))
            alJV.Add(modfunAllocatePackJVArray(Trim(samRecord(10)), "", sDescription, sCredit, dAmount, samRecord(30)))
        Next
        Return alJV
    End Function

    ''' <summary>
    ''' Task AQ: allocates the journal postings with the Allocation Methods and Recipients (of
    ''' the history month) and prints the allocation audit trail when anything was allocated.
    ''' </summary>
    Private Sub psubALLOCATE()
        salPage = New ArrayList
        salLines = New ArrayList
        smReportTitle = "Allocation Report"
        If bEOM Then smReportTitle = "Monthly Posting - Allocation Report"
        sShortReportName = "Audit trail for allocated Journal records"
        psubTitle(0)
        salPage.AddRange(salLines)
        salPage.Add("    Tx#=Journal Voucher Transaction Numbers.  In=the first Journal.  Out=the second Journal, after Allocations.")
        imTitleLines = salPage.Count
        If almJVArray.Count = 0 Then almJVArray = pfunWorkJournal()
        sReportError = ModFunGetCostCentersToUse(sHistoryMethodsFileName, sHistoryCostCenterFileName)
        If imError = 0 Then
            sReportError = ""
            almJVArray = modfunAllocateAllocate(almJVArray, True, True)
            If imError > 0 AndAlso almJVArray.Count > 0 Then sReportError = almJVArray(0)
        End If
        salLines = New ArrayList
        If imError > 0 Or bmCancelPBar Then Exit Sub
        sReportFormat = "ALLOCATE"
        psubReportFormat()
        psubAllocationTrail()
        salPage.AddRange(salLines)
        salLines = New ArrayList
        If bmDidAnyAllocationsOccur Then
            smPopulateExcelWithColorColumnFormats = "AAAAAN"
            psubPrintit()
            smPopulateExcelWithColorColumnFormats = ""
        Else
            salPage = New ArrayList
        End If
    End Sub

    ''' <summary>
    ''' The allocation Methods and Recipients to use into almMethods and almCostCenters. Returns
    ''' the reason, with imError set, when either file has nothing.
    ''' </summary>
    Private Function ModFunGetCostCentersToUse(ByVal sMethodsFile As String, ByVal sCostCentersFile As String) As String
        imError = 0
        almMethods = modDataFunReadAnyFile(sMethodsFile, "Allocation Methods")
        almCostCenters = modDataFunReadAnyFile(sCostCentersFile, "Allocation Recipients")
        If almMethods.Count = 0 Or almCostCenters.Count = 0 Then
            imError = 1
            Return "Allocation Methods (" & sMethodsFile & ") and Recipients (" & sCostCentersFile & ") are both needed to allocate."
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Names the Allocation Methods files the allocation used.
    ''' </summary>
    Private Sub psubAllocationTrail()
        If Not bmAllocate Then Exit Sub
        If sHistoryMethodsFileName <> smMasterMethodNames Then
            salLines.Add("Comprised of Allocation Methods in History Files:")
            salLines.Add(sHistoryMethodsFileName)
            salLines.Add(sHistoryCostCenterFileName)
        Else
            salLines.Add("Comprised of Current Allocation Methods")
        End If
    End Sub

    ''' <summary>
    ''' Task JA: the journal voucher of the postings after the allocation.
    ''' </summary>
    Private Sub psubJVPRINTARRAY()
        salPage = New ArrayList
        salLines = New ArrayList
        daWorker(1) = 0
        daWorker(2) = 0
        daWorker(3) = 0
        sShortReportName = "Expanded Journal Voucher"
        smReportTitle = ""
        If bEOM Then smReportTitle = "Monthly Posting - "
        smReportTitle &= "After the Allocation process"
        psubTitle(2)
        salLines.Add("<Underline>")
        iSection = 1
        salLines.Add(pfunJVCommonFormat("Text", "Tx#", "GL Account", "GL Name", "Posting Description", "Debit", "Credit"))
        imTitleLines = salLines.Count
        iSection = 4
        If almJVArray.Count > 0 Then
            qsubPBar(-1, almJVArray.Count, "Creating Journal Voucher")
            For iLine As Integer = 0 To almJVArray.Count - 1
                daWorker(1) += 1
                If CInt(daWorker(1)) Mod qfunBumpPbar(almJVArray.Count) = 0 Then
                    qsubPBar(CInt(daWorker(1)), 0, "")
                    If bmCancelPBar Then Exit Sub
                End If
                modsubAllocateUnpackJVArray(CStr(almJVArray(iLine)))
                daTotals(iSection, 5) = dmJournalAmount
                salLines.Add(pfunJVCommonFormat("$", CStr(daWorker(1)), smJVGLNumber, smJVGLName, smJournalDescription, smJournalDorC, " "))
            Next
            qsubPBar(almJVArray.Count + 1, 0, "")
        End If
        iSection = 10
        Dim iSaveJVeLine As Integer = salLines.Count
        If daWorker(1) > 0 Then
            salLines.Add(" ")
            salLines.Add(pfunJVCommonFormat("$", " ", " ", " ", "Journal Totals:", " ", " "))
            iSaveJVeLine = salLines.Count
            salLines.Add(" ")
            psubJournalNegativeThisPeriod()
            qsubFullFileName(samCompanies(0, 17))
            If bEOM Then
                salLines.Add("General Ledger posting records are in Upload File:")
                salLines.Add(sqFullFileName)
            End If
        Else
            salLines.Add("Nothing for Journal Voucher")
        End If
        psubOmitSearchFields(bEOM)
        salLines.Add(" ")
        sReportFormat = "JVPRINTARRAY"
        psubReportFormat()
        psubAllocationTrail()
        For iLine As Integer = iSaveJVeLine To salLines.Count - 1
            MLVText &= CStr(salLines(iLine)) & smFeed
        Next
        salPage.AddRange(salLines)
        salLines = New ArrayList
        smPopulateExcelWithColorColumnFormats = "A,GL,A,A,M,M"
        psubPrintit()
        smPopulateExcelWithColorColumnFormats = ""
    End Sub

    ''' <summary>
    ''' Tasks UC (custom upload, in the layout smSSJournalCustomUploadCreate names) and UN
    ''' (the fixed-width system layout SYS: A, posting number, account, D or C, the amount in
    ''' cents, the date and the description): the journal postings of the work file (after any allocation),
    ''' consolidated when the user agrees, saved to the upload file samCompanies(0, 17).
    ''' sFileID is the task's suffix.
    ''' </summary>
    Private Sub psubUCUNCustomUploadFile(ByVal sFileID As String, ByVal bCustom As Boolean)
        imError = 0
        If almJVArray.Count = 0 Then almJVArray = pfunWorkJournal()
        If almJVArray.Count = 0 Then Exit Sub
        Dim alPostings As ArrayList = pfunJVDuplicates(almJVArray)
        If bmCancelPBar Then Exit Sub
        If bCustom Then
            salPage = modfunJVCreateUploadFile(smSSJournalCustomUploadCreate, alPostings)
        Else
            salPage = modfunJVCreateUploadFile("SYS", alPostings)
        End If
        If bmCancelPBar Then Exit Sub
        psubSaveUpLoadFile()
    End Sub

End Class
