Option Strict Off
Option Explicit On

Partial Public Class FormReport
    Inherits MasterForm

    ' Columns of a matrix or multiple-month report that share one width.
    Dim imSameColumnWidthCount As Integer = 0
    Dim smjvlineCredits As String = ""
    ' Field number + 100 of the description file picked from the field list.
    Dim imdescriptionFileField As Integer = 0
    Dim smCalculationThruDate As String = ""

    ''' <summary>
    ''' Task CW: the work file, every master record (record 0 is not one) that passes the date
    ''' ranges and the Field Filters of the Report Options screen; sList keeps each one's place in
    ''' it. alIDs gets their IDs (field 30) in ascending order for the report footnote.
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
    ''' Thru (8), 6 Disposal (21, FXQ only); "Any Date" on both sides tests nothing. Then the
    ''' Field Filters of every field that has one, and a note when only records with Notes count.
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
        If bOnlyIncludeNotes AndAlso modIDfunNotesGetANote(samRecord(30)) = "" Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Task SW: sorts the work file on the subtotal fields, listed inner first (sNormalPrint
    ''' "091011", the fields of a future projection, the My Subtotals fields, or the fields of My
    ''' Reports with its extra sort order inside them), then on the ID. The subtotal list is kept in sSortSetPrintWork for the print.
    ''' </summary>
    Private Sub psubSortWork(ByVal iPreset As Integer)
        imError = 0
        Dim sFields As String = sNormalPrint
        Dim sInside As String = ""
        If imReportNumber = 97 Then
            ' Future projections subtotal on the fields of isubtotals (from the report name box).
            sFields = ""
            For Each iFld As Integer In isubtotals
                If iFld > 0 Then sFields &= modZeroFill(iFld, 2)
            Next
        ElseIf bmMyReportsIsActive Then
            sFields = smMyReportOptions(0)
            sInside = smMyReportOptions(1)
        ElseIf bmMySubtotals Then
            ' "2\" stands for the fields split out of field 2, added after the last field.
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
    ''' Tasks PW (print), UW (upload file) and EW (export file): preset line iPreset of the Print
    ''' Work Presets file (modDataGetPrintWorkPreset: the format, a space, one print code a
    ''' section 1 to 10 for sDo, a space, the subtotal fields as two digits inner first, a space
    ''' and the name). The work file is run through psubDoFormat: 1 the title, 3 each record, 4 to
    ''' 9 the subtotal breaks from inner to outer, 10 the report total; then PW prints it.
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
                    ' The subtotal lines name and total the group just ended, so its last
                    ' record is current while they are built.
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
    ''' Writes the upload lines of the page (each ends with its own line feed) to the upload file
    ''' samCompanies(0, 17).
    ''' </summary>
    Private Sub psubSaveUpLoadFile()
        bmWasAnUploadFileCreated = False
        ModInvokeChangeProgressBarText(FPBarForm, FPBarForm.GboxProgression, "Saving Upload file")
        If salPage.Count = 0 Then
            salPage = New ArrayList
            salPage.Add("")
        End If
        imError = 0
        If salPage.Count >= 2 Then bmWasAnUploadFileCreated = True
        modDatasubSaveAnyFile(samCompanies(0, 17), "Upload file", salPage, False)
        salPage = New ArrayList
    End Sub

    ''' <summary>
    ''' Future projections: record iRecord of the work file into samRecord.
    ''' </summary>
    Private Sub psubGetRecord(ByVal iRecord As Integer)
        modUnpack(alWork.Item(iRecord))
    End Sub

    ''' <summary>
    ''' Future projections: a record whose amount is negative is calculated on its amounts and
    ''' gets the minus sign back on its amount fields (4, 5, 19 and the calculated 24 to 26)
    ''' before its figures are added to the projection.
    ''' </summary>
    Private Sub psubGetRecordNegatives()
        For Each iFld As Integer In New Integer() {4, 5, 19, 24, 25, 26}
            If iFld <= UBound(samRecord) AndAlso IsNumeric(samRecord(iFld)) Then
                Dim dAmount As Decimal = CDec(samRecord(iFld))
                If dAmount > 0 Then samRecord(iFld) = Format(dAmount * -1, "#,###0.00")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Future projections: one block of month rows for the key sKey (the subtotal values after
    ''' each diamond, as psubFutureBegin keyed them; not used for the report totals, iLevel 0),
    ''' under the headings sLineOne to sLineThree. Every month row also goes to the YearMonth
    ''' export rows (tab-delimited, with the plain-text keys). The report totals also work out the
    ''' dollar-weighted averages printed after them.
    ''' </summary>
    Private Sub psubTBFUTTotals(ByVal iLevel As Integer, ByVal sKey As String, ByVal sLineOne As String, ByVal sLineTwo As String, ByVal sLineThree As String, ByVal sTransferKey As String, ByVal sFirstPaymentDate As String, ByVal sNum As String)
        If iLevel = 0 Then
            If dCalcDollarsRemainBegin <> 0 Then dDollarWtdPctBegin = dDollarWeightedRemainingBegin / dCalcDollarsRemainBegin
            If dCalcDollarsRemainEnd <> 0 Then dDollarWtdPctEnd = dDollarWeightedRemainingEnd / dCalcDollarsRemainEnd
            If dCalcDollarsTermBegin <> 0 Then dAmountWtdPctBegin = dAmountWeightedTermBegin / dCalcDollarsTermBegin
            If dCalcDollarsTermEnd <> 0 Then dAmountWtdPctEnd = dAmountWeightedTermEnd / dCalcDollarsTermEnd
        End If
        salLines.Add(" ")
        salLines.Add(CStr(iLevel + 1) & cmfullRow & Trim(sLineOne))
        If Trim(sLineTwo) <> "" Then salLines.Add("   " & Trim(sLineTwo))
        If Trim(sLineThree) <> "" Then salLines.Add("   " & Trim(sLineThree))
        salLines.Add("<Underline>")
        salLines.Add(modFormatLeft("YearMonth", 10) & pfunRightText(saShortFName(4)) & pfunRightText(saShortFName(24)) &
                     pfunRightText(saShortFName(25)) & pfunRightText(saShortFName(26)) & pfunRightText(saShortFName(5)) & pfunRightText("Ended"))
        Dim sSuffix As String = ""
        If iLevel > 0 Then sSuffix = sKey
        Dim j As Integer
        For j = 0 To imProjectionMonths
            Dim iKey As Integer = alFutureKeys.IndexOf(smFutureDates(j) & sSuffix)
            If iKey < 0 Then Continue For
            Dim sYearMonth As String = smFutureDates(j).Substring(6, 4) & " " & modFunGetAlphaMonth(smFutureDates(j))
            Dim daRow() As Decimal = {CDec(alFAmount(iKey)), CDec(alFThisPeriod(iKey)), CDec(alFAccum(iKey)), CDec(alFBalance(iKey)), CDec(alFSalvage(iKey)), CDec(alFEndedTerm(iKey))}
            Dim sLine As String = modFormatLeft(sYearMonth, 10)
            Dim sExport As String = sYearMonth & vbTab & Trim(sTransferKey) & vbTab & Trim(sFirstPaymentDate) & vbTab & Trim(sNum)
            For Each d As Decimal In daRow
                sLine &= modFieldRight(d, 16)
                sExport &= vbTab & Format(d, "0.00")
            Next
            salLines.Add(sLine)
            alFutureExportRecords.Add(sExport)
        Next
    End Sub

    Private Function pfunRightText(ByVal sText As String) As String
        Return Space(Math.Max(0, 16 - Len(sText))) & sText
    End Function

    ''' <summary>
    ''' Future projections: the column legend under a block.
    ''' </summary>
    Private Sub psubTBFUTLegend()
        salLines.Add("Ended = " & saFName(4) & " of the records whose term ended in the month.  " & saShortFName(26) & " is as of the end of each month.")
    End Sub

    ''' <summary>
    ''' Task FE: the YearMonth rows of the future projection (a heading row first) go to the export
    ''' file samCompanies(0, 15) and to the clipboard.
    ''' </summary>
    Private Sub psubFutureCreateExportFile()
        imError = 0
        If alFutureExportRecords Is Nothing OrElse alFutureExportRecords.Count = 0 Then Exit Sub
        Dim alExport As New ArrayList
        alExport.Add("YearMonth" & vbTab & "Key1" & vbTab & "Key2" & vbTab & "Key3" & vbTab & saShortFName(4) & vbTab & saShortFName(24) & vbTab &
                     saShortFName(25) & vbTab & saShortFName(26) & vbTab & saShortFName(5) & vbTab & "Ended")
        alExport.AddRange(alFutureExportRecords)
        Dim sFile As String = modDataFunGetUserFolder(samCompanies(0, 15), True)
        modDatasubSaveAnyFileNew(sFile, "Export File", alExport, True)
        If bmCancelPBar = False Then qsubCopyToClipboard(alExport, True, sFile)
        alFutureExportRecords = New ArrayList
    End Sub

    ''' <summary>
    ''' Export format EWSYS (and EW6DD): one row a record of the export fields samCompanies(0, 16)
    ''' (comma separated, or two digits each), cells split by cmChar, under a row of field names
    ''' when bmExportFieldNames; section 10 saves the export file as every export format does
    ''' (psubEWMETABROW01).
    ''' </summary>
    Private Sub psubEWSYS(ByVal iAmSection As Integer)
        iSection = iAmSection
        Dim alFields As New ArrayList
        Dim sFieldList As String = Trim(samCompanies(0, 16))
        If InStr(sFieldList, ",") > 0 Or Len(sFieldList) < 3 Then
            For Each s As String In Split(sFieldList, ",")
                If IsNumeric(Trim(s)) Then alFields.Add(CInt(s))
            Next
        Else
            Dim i As Integer
            For i = 0 To Len(sFieldList) - 2 Step 2
                If IsNumeric(sFieldList.Substring(i, 2)) Then alFields.Add(CInt(sFieldList.Substring(i, 2)))
            Next
        End If
        Dim saCells(alFields.Count - 1) As String
        Dim k As Integer
        Select Case iSection
            Case 1
                If bmExportFieldNames Then
                    For k = 0 To alFields.Count - 1
                        saCells(k) = saFName(alFields(k))
                    Next
                    salLines.Add(Join(saCells, cmChar))
                End If
            Case 3
                For k = 0 To alFields.Count - 1
                    saCells(k) = samRecord(alFields(k))
                Next
                salLines.Add(Join(saCells, cmChar))
            Case 10
                psubEWMETABROW01(iAmSection)
        End Select
    End Sub

    ''' <summary>
    ''' Title line of a reversing journal (Report Options "reverse posting").
    ''' </summary>
    Private Function modfunJVReversalMessage() As String
        Return "Reversing entries: Debits and Credits are reversed."
    End Function

    ''' <summary>
    ''' The allocation Methods and Recipients to use (the master's, or those saved with the history
    ''' month being reported) into almMethods and almCostCenters. Returns the reason, with imError
    ''' set, when either file has nothing.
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
    ''' Expands the records whose general ledger field iGLField (9 debit, 10 credit) holds a Method
    ''' Name into one record a Recipient, as modfunAllocateAllocate does for journal lines: the
    ''' Recipient takes the Method Name's place ("77*999" puts 999 at the end), the money fields
    ''' are shared by the Recipients' Units and the last one takes the rounding remainder.
    ''' </summary>
    Private Sub modsubAllocateSamRecords(ByVal iGLField As Integer, ByVal iPass As Integer, ByVal bMultipleExportRecords As Boolean)
        Dim alNames As New ArrayList
        For Each sLine As String In almMethods
            modAllocateUnpackMethod(sLine)
            Dim sName As String = UCase(Trim(samMethod(1)))
            If sName <> "" AndAlso Not alNames.Contains(sName) Then alNames.Add(sName)
        Next
        ' Longest names first, so that SQUARE is found before SQ.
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
    ''' Upload format UWEXC (UWEXC2 for the demonstration files): the UWSYS postings as
    ''' spreadsheet rows, cells split by cmChar: line number, general ledger account, D or C,
    ''' amount, date and description.
    ''' </summary>
    Private Sub psubUWEXC(ByVal iAmSection As Integer)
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
                    salLines.Add(CStr(daWorker(1)) & cmChar & pfunGetGLNameNegative() & cmChar & smJournalDorC & cmChar &
                                 Format(dmJournalAmount, "0.00") & cmChar & smShortDate & cmChar & samCompanies(0, 2) & " " & smJournalDescription & smFeed)
                End If
            Case 10
                psubSaveUpLoadFile()
        End Select
    End Sub
End Class
