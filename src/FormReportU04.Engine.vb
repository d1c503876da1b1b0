Option Strict Off
Option Explicit On

Partial Public Class FormReportU04
    Inherits MasterForm

    ' The report engine of the daily (date-to-date) report screen, as the Report Options screen
    ' (FormReport) runs it: work file, sort, print work presets, allocation, the journal voucher
    ' and the upload file. The print work formats here are the journal voucher (JVSYS) and the
    ' system upload (UWSYS) this screen posts with.

    Dim sSortSetPrintWork As String = ""
    Dim sNormalPrint As String = "091011"

    ''' <summary>
    ''' Task CW: the work file, every master record (record 0 is not one) that passes the date
    ''' ranges and the Field Filters; sList keeps each one's place in it, alIDs their IDs.
    ''' </summary>
    Private Sub psubCreateWork(ByVal iPreset As Integer)
        imError = 0
        alWork = New ArrayList
        sList = New ArrayList
        alIDs = New ArrayList
        iMin = 1
        iMax = Math.Min(UBound(saFValues), imMaxFields)
        Dim iCount As Integer = almRecords.Count - 1
        qsubPBar(-1, iCount, "Selecting records")
        Dim i As Integer
        For i = 1 To almRecords.Count - 1
            modUnpack(almRecords(i))
            If pfunRecordMeetsFilters() Then
                alWork.Add(almRecords(i))
                sList.Add(modFieldRight(alWork.Count - 1, 6))
                Dim dID As Decimal
                If Decimal.TryParse(Trim(samRecord(30)), dID) Then alIDs.Add(CLng(dID))
            End If
            If i Mod qfunBumpPbar(iCount) = 0 Then
                qsubPBar(i, 0, "")
                If bmCancelPBar Then Exit For
            End If
        Next
        alIDs.Sort()
        iWorkCount = alWork.Count
    End Sub

    ''' <summary>
    ''' Date ranges: pair 2 Begin (field 3), 3 Review (12), 4 Alternate Begin (18), 5 Take Prior
    ''' Thru (8), 6 Disposal (21, FXQ only); then the Field Filters of every field that has one.
    ''' </summary>
    Private Function pfunRecordMeetsFilters() As Boolean
        Dim iaDateFields() As Integer = {0, 0, 3, 12, 18, 8, 21}
        Dim iPair As Integer
        For iPair = 2 To 6
            If iPair = 6 And smAPPSubU <> "FXQ" Then Exit For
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
    ''' Task SW: sorts the work file on the subtotal fields, listed inner first (sNormalPrint, the
    ''' My Subtotals fields, or the fields of My Reports with its extra sort order), then the ID.
    ''' </summary>
    Private Sub psubSortWork(ByVal iPreset As Integer)
        imError = 0
        Dim sFields As String = sNormalPrint
        Dim sInside As String = ""
        If bmMyReportsIsActive Then
            sFields = smMyReportOptions(0)
            sInside = smMyReportOptions(1)
        ElseIf bmMySubtotals Then
            Dim sSplitFields As String = ""
            Dim k As Integer
            For k = 1 To imMySubtotalsSplitMaximum + 1
                sSplitFields &= modZeroFill(imMaxFields + k, 2)
            Next
            sFields = smMySubtotalFields.Replace("2\", sSplitFields)
        End If
        sSortSetPrintWork = sFields
        Dim alKeyFields As New ArrayList
        Dim i As Integer
        For i = Len(sFields) - 2 To 0 Step -2
            alKeyFields.Add(CInt(sFields.Substring(i, 2)))
        Next
        For i = 0 To Len(sInside) - 2 Step 2
            alKeyFields.Add(CInt(sInside.Substring(i, 2)))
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
    ''' Tasks PW (print) and UW (upload file): preset line iPreset of the Print Work Presets file
    ''' (the format, one print code a section 1 to 10, the subtotal fields inner first). The work
    ''' file runs through psubDoFormat: 1 the title, 3 each record, 4 to 9 the subtotal breaks
    ''' from inner to outer, 10 the report total; then PW prints it.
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
        Dim sFields As String = ""
        If Len(sPreset) > 17 Then sFields = Split(sPreset.Substring(17) & " ", " ")(0)
        If Trim(sFields) = "" Or sFields = "00" Then sFields = sSortSetPrintWork
        Dim iLevels As Integer = 0
        iSubs = New Integer(6) {}
        For i = 0 To Len(sFields) - 2 Step 2
            If iLevels < 6 AndAlso IsNumeric(sFields.Substring(i, 2)) AndAlso CInt(sFields.Substring(i, 2)) > 0 Then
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
        daTotals = New Decimal(10, 11) {}
        iaIDCount = New Integer(10) {}
        daWorker = New Decimal(50) {}
        sTotalBreak = New String(6) {}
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
            If r Mod qfunBumpPbar(alWork.Count) = 0 Then
                qsubPBar(r, 0, "")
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
    ''' One section of the report in sReportFormat, its lines moved to salPage, then that section's
    ''' count and totals cleared.
    ''' </summary>
    Private Sub psubDoFormat(ByVal idoFormat As Integer)
        iSection = idoFormat
        salLines = New ArrayList
        If iSection = 3 Then psubAddTotals()

        Select Case sReportFormat
            Case "JVSYS"
                psubJVSYS(iSection)
            Case "UWSYS"
                If bmUpload Then psubUWSYS(iSection)
            Case Else
                If iSection = 10 Then
                    Dim sMsg As String = smFeed & "Processing Error:" & smFeed
                    sMsg &= "The requested print work option failed to execute." & smFeed & smFeed
                    sMsg &= "Reason:  psubDoFormat could not find: " & sReportFormat
                    qsubQuickError("", sMsg, "")
                End If
        End Select

        If iSection = 1 Then imTitleLines = salLines.Count

        If sDo(iSection) <> "0" AndAlso salLines.Count > 0 Then
            salPage.AddRange(salLines)
            salLines = New ArrayList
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
    ''' Row 3 of daTotals from the record: 1 amount (field 4), 2 units (5), 3 GL (19), 4 AD (22),
    ''' 5 this period (24), 6 AU (25), 7 CU (26), added to every total row; each row counts it.
    ''' </summary>
    Private Sub psubAddTotals()
        Dim iaFields() As Integer = {0, 4, 5, 19, 22, 24, 25, 26}
        Dim iId, liid As Integer
        For iId = 1 To 7
            Dim dAmount As Decimal = 0
            If IsNumeric(samRecord(iaFields(iId))) Then dAmount = CDec(samRecord(iaFields(iId)))
            daTotals(3, iId) = dAmount
            For liid = 4 To 10
                daTotals(liid, iId) += dAmount
            Next
        Next
        For liid = 4 To 10
            iaIDCount(liid) += 1
        Next
    End Sub

    ''' <summary>
    ''' Sends the page lines to the printer, or to the screen.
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
    ''' The report's title lines into salLines: the line-one marker, then the report name (the
    ''' short name for the title) with the page number.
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
        MLVText &= (sRepName & smFeed)
        If bmLandscape = False AndAlso Len(sRepName) > 112 Then sRepName = sRepName.Substring(0, 112)
        salLines.Add(sRepName & cmPageNumber)
        If bmReverseJournal Then
            MLVText &= "Reversing entries: Debits and Credits are reversed." & smFeed
            salLines.Add("Reversing entries: Debits and Credits are reversed.")
        End If
        If iDo > 0 AndAlso bAuditReport = False Then
            Dim sPeriodDescription As String = pfunGetThisPeriodDescription(iDo)
            salLines.Add(sPeriodDescription)
            MLVText &= sPeriodDescription & smFeed
        End If
    End Sub

    ''' <summary>
    ''' "Calculated ... is for n months: month, year  through  month, year" of the calculation
    ''' dates; the journal (iam 2) says what its debits and credits represent.
    ''' </summary>
    Private Function pfunGetThisPeriodDescription(ByVal iam As Integer) As String
        Dim sDateBegin As String = modFunGetAlphaFullMonth(saDatesPrint(1, 1).Substring(0, 2)) & ", " & saDatesPrint(1, 1).Substring(6, 4)
        Dim sDateEnd As String = modFunGetAlphaFullMonth(saDatesPrint(1, 2).Substring(0, 2)) & ", " & saDatesPrint(1, 2).Substring(6, 4)
        Dim sCalculated As String = "Calculated " & modAmoType & " is for "
        If iam = 2 Then sCalculated = "Debits & Credits represent "
        Dim lTotalAmoMonths As Long = modCalcTime(modGetDate(saDatesPrint(1, 1), True), modGetDate(saDatesPrint(1, 2), True), 1) + 1
        Dim sReturn As String = sCalculated & lTotalAmoMonths & modfunPlural(CInt(lTotalAmoMonths), " month", " months") & ": " & sDateBegin
        If lTotalAmoMonths <> 1 Then sReturn &= "  through  " & sDateEnd
        Return sReturn
    End Function

    ''' <summary>
    ''' The side of a subtotal's posting: section 4 the debit posting, 5 its credit offset; a
    ''' negative net swaps the side. Sets smJournalDorC, smJournalDescription, dmJournalAmount.
    ''' </summary>
    Private Sub psubDebitOrCredit()
        smJournalDescription = UCase(modFunGetAlphaMonth(saDatesPrint(1, 1))) & " "
        If iSection = 4 Then
            If smAPPSubU <> "DEQ" Then
                smJournalDorC = "D"
                smJournalDescription &= "Debit Posting"
            Else
                smJournalDorC = "C"
                smJournalDescription &= "Credit Posting"
            End If
        ElseIf iSection = 5 Then
            If smAPPSubU <> "DEQ" Then
                smJournalDorC = "C"
                smJournalDescription &= "Credit Offset"
            Else
                smJournalDorC = "D"
                smJournalDescription &= "Debit Offset"
            End If
        End If
        dmJournalAmount = daTotals(iSection, 5)
        If dmJournalAmount < 0 Then
            dmJournalAmount *= -1
            dJournalSwitches += dmJournalAmount
            If smJournalDorC = "D" Then smJournalDorC = "C" Else smJournalDorC = "D"
        End If
    End Sub

    ''' <summary>
    ''' The subtotal break value without a trailing "-" when the company's GL setting uses one.
    ''' </summary>
    Private Function pfunGetGLNameNegative() As String
        Dim b2 As String = sTotalBreak(iSubTotal)
        If InStr(samCompanies(0, 9), "-", CompareMethod.Text) > 0 AndAlso Len(b2) > 0 AndAlso b2.EndsWith("-") Then
            b2 = If(Len(b2) > 1, b2.Substring(0, Len(b2) - 1), " ")
        End If
        Return b2
    End Function

    ''' <summary>
    ''' Format JVSYS: the journal voucher, one posting a subtotal of the GL fields (section 4 the
    ''' debits, 5 the credits), each also packed into almJVArray for the upload and allocation.
    ''' </summary>
    Private Sub psubJVSYS(ByVal iAmSection As Integer)
        iSection = iAmSection
        Select Case iSection
            Case 1
                imRVWidthReportNumber = 4
                psubTitle(2)
                salLines.Add("<Underline>")
                salLines.Add(pfunJVCommonFormat("Text", "Tx#", "GL Account", "GL Name", "Posting Description", "Debit", "Credit"))
                almJVArray = New ArrayList
                smJVLineDebits = ""
                smjvlineCredits = ""
                almJVLineAmounts = New ArrayList
                dJournalSwitches = 0
            Case 3
                If bmAllocate AndAlso IsNumeric(samRecord(24)) AndAlso CDec(samRecord(24)) <> 0 Then
                    smJVLineDebits &= samRecord(24) & smdot
                    smjvlineCredits &= samRecord(24) & smdot
                End If
            Case 4, 5
                If iSubs(iSubTotal) > 0 Then
                    If daTotals(iSection, 5) <> 0 Then
                        daWorker(1) += 1
                        Dim sGL As String = sTotalBreak(iSubTotal)
                        ' The description file gives the account's name after the account.
                        Dim sName As String = qfunXApp(iSubs(iSubTotal), sGL)
                        If Len(sName) <= Len(sGL) Then
                            sName = " "
                        Else
                            sName = Trim(sName.Substring(Len(sGL)))
                            If sName = "" Then sName = " "
                        End If
                        psubDebitOrCredit()
                        daTotals(iSection, 5) = dmJournalAmount
                        Dim sDescription As String = samCompanies(0, 2) & " " & smJournalDescription
                        salLines.Add(pfunJVCommonFormat("$", CStr(daWorker(1)), sGL, sName, sDescription, smJournalDorC, " "))
                        almJVArray.Add(modfunAllocatePackJVArray(pfunGetGLNameNegative(), sName, sDescription, smJournalDorC, dmJournalAmount, ""))
                        If bmAllocate Then
                            If iSection = 4 Then
                                almJVLineAmounts.Add(smJVLineDebits)
                                smJVLineDebits = ""
                            Else
                                almJVLineAmounts.Add(smjvlineCredits)
                                smjvlineCredits = ""
                            End If
                        End If
                    End If
                Else
                    sDo(iSection) = "0"
                End If
            Case 10
                Dim iSL As Integer = salLines.Count
                If daWorker(1) > 0 Then
                    salLines.Add(" ")
                    salLines.Add(pfunJVCommonFormat("$", " ", " ", " ", "Journal Totals:", " ", " "))
                    iSL = salLines.Count
                    salLines.Add(" ")
                    qsubFullFileName(samCompanies(0, 17))
                    If bEOM And bmUpload Then
                        salLines.Add("General Ledger posting records are in Upload File:")
                        salLines.Add(sqFullFileName)
                    End If
                    smPopulateExcelWithColorColumnFormats = "A,GL,A,A,M,M"
                Else
                    salLines.Add("Nothing for Journal Voucher")
                End If
                salLines.Add(" ")
                psubAllocationTrail()
                For v As Integer = iSL To salLines.Count - 1
                    MLVText &= CStr(salLines(v)) & smFeed
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Format UWSYS: the system upload layout, one line a posting (A, posting number, account, D
    ''' or C, the amount in cents, the date, the description), saved to the upload file at the end.
    ''' </summary>
    Private Sub psubUWSYS(ByVal iAmSection As Integer)
        iSection = iAmSection
        Select Case iSection
            Case 4, 5
                If iSubs(iSubTotal) <= 0 Then
                    sDo(iSection) = "0"
                    Exit Sub
                End If
                If daTotals(iSection, 5) <> 0 Then
                    daWorker(1) += 1
                    psubDebitOrCredit()
                    sLine = "A" & modZeroFill(CStr(daWorker(1)), 5) & modFormatLeft(pfunGetGLNameNegative(), 15) & smJournalDorC &
                            modZeroFill(CStr(Convert.ToInt32(dmJournalAmount * 100)), 11) & smShortDate & " " &
                            modFormatLeft(samCompanies(0, 2) & " " & smJournalDescription, 35) & "   " & smFeed
                    salLines.Add(sLine)
                End If
            Case 10
                psubSaveUpLoadFile()
        End Select
    End Sub

    ''' <summary>
    ''' Task AQ: allocates the journal postings with the Allocation Methods and Recipients and
    ''' prints the allocation audit trail when anything was allocated.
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
        sReportError = ModFunGetCostCentersToUse(sHistoryMethodsFileName, sHistoryCostCenterFileName)
        If imError = 0 Then
            sReportError = ""
            almJVArray = modfunAllocateAllocate(almJVArray, True, True)
            almJVLineAmounts = New ArrayList
            smJVLineDebits = ""
            smjvlineCredits = ""
            If imError > 0 AndAlso almJVArray.Count > 0 Then sReportError = almJVArray(0)
        End If
        salLines = New ArrayList
        If imError > 0 Or bmCancelPBar Then Exit Sub
        sReportFormat = "ALLOCATE"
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
        imRVWidthReportNumber = 4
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
                If smJournalDorC = "D" Then
                    daWorker(2) += dmJournalAmount
                Else
                    daWorker(3) += dmJournalAmount
                End If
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
            qsubFullFileName(samCompanies(0, 17))
            If bEOM Then
                salLines.Add("General Ledger posting records are in Upload File:")
                salLines.Add(sqFullFileName)
            End If
        Else
            salLines.Add("Nothing for Journal Voucher")
        End If
        salLines.Add(" ")
        sReportFormat = "JVPRINTARRAY"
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
    ''' Expands the master records whose debit (9) then credit (10) general ledger field holds an
    ''' Allocation Method Name into one record a Recipient (asked for by
    ''' sWhichGLtoAllocateAndExpand "B", "D" or "C").
    ''' </summary>
    Private Sub psubExpandSamRecords()
        bmDidAnyAllocationsOccur = False
        iExpandedRecords = 0
        Dim s As String = sWhichGLtoAllocateAndExpand
        sWhichGLtoAllocateAndExpand = "N"
        Select Case UCase(s)
            Case "B", "D", "C"
                If bCreateMultipleExportRecords Then
                    almRecords = New ArrayList
                    almRecords.AddRange(alWork)
                End If
                If almRecords.Count < 1 Or Not bmAllocate Then Exit Sub
                ModFunGetCostCentersToUse(sHistoryMethodsFileName, sHistoryCostCenterFileName)
                If imError > 0 Then Exit Sub
                sReportError = ""
                Dim iLastRecord As Integer = almRecords.Count
                modsubAllocateSamRecords(9)
                If bmDidAnyAllocationsOccur Then bWasFileExpanded = True
                modsubAllocateSamRecords(10)
                If bmDidAnyAllocationsOccur Then
                    bWasFileExpanded = True
                    If bCreateMultipleExportRecords Then
                        alWork = New ArrayList
                        alWork.AddRange(almRecords)
                        almRecords = New ArrayList
                        iWorkCount = alWork.Count
                    Else
                        iExpandedRecords = almRecords.Count - iLastRecord
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Expands the records whose general ledger field iGLField holds a Method Name into one
    ''' record a Recipient: the Recipient takes the Method Name's place ("77*999" puts 999 at the
    ''' end), the money fields are shared by the Recipients' Units and the last one takes the
    ''' rounding remainder.
    ''' </summary>
    Private Sub modsubAllocateSamRecords(ByVal iGLField As Integer)
        Dim alNames As New ArrayList
        For Each sLine As String In almMethods
            modAllocateUnpackMethod(sLine)
            Dim sName As String = UCase(Trim(samMethod(1)))
            If sName <> "" AndAlso Not alNames.Contains(sName) Then alNames.Add(sName)
        Next
        Dim saNames() As String = CType(alNames.ToArray(GetType(String)), String())
        Array.Sort(saNames, Function(a As String, b As String) Len(b).CompareTo(Len(a)))
        Dim alOut As New ArrayList
        For Each sRecord As String In almRecords
            modUnpack(sRecord)
            Dim sGL As String = samRecord(iGLField)
            Dim sMethod As String = ""
            Dim iPos As Integer = 0
            For Each sName As String In saNames
                iPos = InStr(1, sGL, sName, CompareMethod.Text)
                If iPos > 0 Then sMethod = sName : Exit For
            Next
            Dim alRecipients As New ArrayList
            Dim dTotalUnits As Decimal = 0
            If sMethod <> "" Then
                For Each sCenter As String In almCostCenters
                    modAllocateUnpackCostCenter(sCenter)
                    If UCase(Trim(samCostCenter(1))) = sMethod AndAlso IsNumeric(samCostCenter(4)) AndAlso CDec(samCostCenter(4)) <> 0 Then
                        alRecipients.Add(sCenter)
                        dTotalUnits += CDec(samCostCenter(4))
                    End If
                Next
            End If
            If alRecipients.Count = 0 Or dTotalUnits = 0 Then
                alOut.Add(sRecord)
                Continue For
            End If
            bmDidAnyAllocationsOccur = True
            Dim saOriginal() As String = CType(samRecord.Clone(), String())
            Dim daDone(UBound(saOriginal)) As Decimal
            Dim iR, f As Integer
            For iR = 0 To alRecipients.Count - 1
                modAllocateUnpackCostCenter(alRecipients(iR))
                Dim sRecipient As String = Trim(samCostCenter(2))
                Dim sAfter As String = ""
                If InStr(sRecipient, "*") > 0 Then
                    sAfter = sRecipient.Substring(InStr(sRecipient, "*"))
                    sRecipient = sRecipient.Substring(0, InStr(sRecipient, "*") - 1)
                End If
                samRecord = CType(saOriginal.Clone(), String())
                samRecord(iGLField) = sGL.Substring(0, iPos - 1) & sRecipient & sGL.Substring(iPos - 1 + Len(sMethod)) & sAfter
                For f = 1 To Math.Min(imMaxFields, UBound(samRecord))
                    If saFType(f) = "M" AndAlso IsNumeric(saOriginal(f)) Then
                        Dim dPart As Decimal
                        If iR = alRecipients.Count - 1 Then
                            dPart = CDec(saOriginal(f)) - daDone(f)
                        Else
                            dPart = Math.Round(CDec(saOriginal(f)) * CDec(samCostCenter(4)) / dTotalUnits, 2, MidpointRounding.AwayFromZero)
                        End If
                        daDone(f) += dPart
                        samRecord(f) = Format(dPart, "0.00")
                    End If
                Next
                alOut.Add(modPack())
            Next
        Next
        almRecords = alOut
    End Sub

    ''' <summary>
    ''' Tasks UC (custom upload, in the layout smSSJournalCustomUploadCreate names) and UN (the
    ''' system upload layout of format UWSYS): the journal postings of the run (almJVArray, after
    ''' any allocation) saved to the upload file samCompanies(0, 17). sFileID is the task's suffix.
    ''' </summary>
    Private Sub psubUCUNCustomUploadFile(ByVal sFileID As String, ByVal bCustom As Boolean)
        imError = 0
        If almJVArray Is Nothing OrElse almJVArray.Count = 0 Then Exit Sub
        salPage = New ArrayList
        If bCustom Then
            salPage = modfunJVCreateUploadFile(smSSJournalCustomUploadCreate, almJVArray)
        Else
            Dim iPosting As Integer = 0
            For Each sPosting As String In almJVArray
                modsubAllocateUnpackJVArray(sPosting)
                iPosting += 1
                salPage.Add("A" & modZeroFill(iPosting, 5) & modFormatLeft(smJVGLNumber, 15) & smJournalDorC &
                            modZeroFill(Convert.ToInt32(dmJournalAmount * 100), 11) & smShortDate & " " &
                            modFormatLeft(samCompanies(0, 2) & " " & smJournalDescription, 35) & "   " & smFeed)
            Next
        End If
        If bmCancelPBar Then Exit Sub
        psubSaveUpLoadFile()
    End Sub

End Class
