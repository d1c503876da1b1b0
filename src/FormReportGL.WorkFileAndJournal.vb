Partial Public Class FormReportGL
    Inherits MasterForm

#Region "Work file, listing, journal voucher and upload file"

    ''' <summary>
    ''' Task CW: the work file, every account of the master file (record 0, the Default, is not
    ''' one) whose Date Opened (field 3) falls within the Begin range of the Report Options screen
    ''' and whose fields hold one of their Field Filter values (one a line, case ignored).
    ''' </summary>
    Private Sub psubCreateWork(ByVal iPreset As Integer)
        imError = 0
        alWork = New ArrayList
        sList = New ArrayList
        Dim iCount As Integer = almRecords.Count - 1
        qsubPBar(-1, iCount, "Selecting records")
        For i As Integer = 1 To almRecords.Count - 1
            modUnpack(almRecords(i))
            If pfunGLRecordMeetsFilters() Then
                alWork.Add(almRecords(i))
                sList.Add(modFieldRight(alWork.Count - 1, 6))
            End If
            If i Mod qfunBumpPbar(iCount) = 0 Then
                qsubPBar(i, 0, "")
                If bmCancelPBar Then Exit For
            End If
        Next
        iWorkCount = alWork.Count
    End Sub

    Private Function pfunGLRecordMeetsFilters() As Boolean
        If Not (saDatesPrint(2, 1) = "Any Date" And saDatesPrint(2, 2) = "Any Date") Then
            If saDates(2, 1) IsNot Nothing And saDates(2, 2) IsNot Nothing Then
                Dim sDate As String = modDateYYYY(samRecord(3))
                If sDate < saDates(2, 1) Or sDate > saDates(2, 2) Then Return False
            End If
        End If
        For iFld As Integer = 1 To Math.Min(UBound(saFValues), imMaxFields)
            If Trim(saFValues(iFld)) = "" Then Continue For
            Dim bFound As Boolean = False
            For Each sValue As String In Split(Replace(saFValues(iFld), vbLf, ""), vbCr)
                If Trim(sValue) <> "" AndAlso String.Compare(Trim(samRecord(iFld)), Trim(sValue), True) = 0 Then bFound = True
            Next
            If Not bFound Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Task SW: the work file in account order, by HiOrder (field 5) and then the account ID.
    ''' </summary>
    Private Sub psubSortWork(ByVal iPreset As Integer)
        imError = 0
        sSortSetPrintWork = "05"
        Dim saKeys(alWork.Count - 1) As String
        Dim oaWork(alWork.Count - 1) As Object
        For i As Integer = 0 To alWork.Count - 1
            modUnpack(alWork(i))
            saKeys(i) = pfunModSort(5, samRecord(5), saFType(5), iaFLen(5)) & cmChar & pfunModSort(30, samRecord(30), saFType(30), iaFLen(30)) & cmChar & Format(i, "0000000000")
            oaWork(i) = alWork(i)
        Next
        Array.Sort(saKeys, oaWork, StringComparer.Ordinal)
        alWork = New ArrayList(oaWork)
    End Sub

    ''' <summary>
    ''' Tasks PW (print or screen) and EW (export file): preset iPreset of the Print Work Presets
    ''' file names the format. TBGLQ is the general ledger listing: for each account its
    ''' beginning-of-month balance, month-to-date and year-to-date activity, ending balance and the
    ''' balance a year ago as of the Calculate Thru month (ModGL, from the month balances
    ''' psubReadMaster set), with a total line. PW prints it or leaves it for the report view; EW
    ''' writes it, tab delimited, to the export file samCompanies(0, 15).
    ''' </summary>
    Private Sub psubPrintWork(ByVal iPreset As Integer, ByVal bPrint As Boolean)
        imError = 0
        Dim sPreset As String
        Try
            sPreset = modDataGetPrintWorkPreset(iPreset)
        Catch ex As Exception
            sPreset = ""
        End Try
        If Len(sPreset) < 5 Then
            imError = 1
            Exit Sub
        End If
        sReportFormat = Trim(sPreset.Substring(0, 5))
        If sReportFormat <> "TBGLQ" Then
            imError = 100
            qsubQuickError("", smFeed & "Processing Error:" & smFeed & "The requested print work option failed to execute." & smFeed & smFeed & "Reason:  psubDoFormat could not find: " & sReportFormat, "")
            Exit Sub
        End If

        salPage = New ArrayList
        MLV = New ArrayList
        MLVColumns = New ArrayList
        MLVText = ""
        RF = Split("L12\L40\R16\R16\R16\R16\R16", "\", -1, CompareMethod.Text)
        ReDim RD(UBound(RF))
        RDReformat = False
        Dim sTitle As String = Trim(tboxReportName.Text)
        If sTitle = "" Then sTitle = smReportTitle
        salPage.Add(cmLineOne)
        salPage.Add(sTitle & " as of " & modFunGetAlphaFullMonth(amCF(1)) & ", " & amCF(1).Substring(6) & cmPageNumber)
        MLVText = sTitle & " as of " & amCF(1) & smFeed
        salPage.Add("<Underline>")
        RD(0) = saShortFName(30)
        RD(1) = saFName(1)
        RD(2) = "Beginning"
        RD(3) = "MTD"
        RD(4) = "YTD"
        RD(5) = "Balance"
        RD(6) = "Year Ago"
        salPage.Add(modfunListViewJoin("C"))
        imTitleLines = salPage.Count + 1

        Dim alExport As New ArrayList
        alExport.Add(Join(RD, vbTab))
        Dim daTotal(4) As Double
        qsubPBar(-1, alWork.Count, "Formatting " & sReportFormat)
        For r As Integer = 0 To alWork.Count - 1
            modUnpack(alWork(r))
            Dim sID As String = samRecord(30)
            Dim sHiOrder As String = samRecord(5)
            Dim daLine() As Double = {pfunModGLgetBOM(sID, sHiOrder, amCF(1)), pfunModGLgetMTD(sID, sHiOrder, amCF(1)),
                                      pfunModGLgetYTD(sID, sHiOrder, amCF(1)), CDbl(samRecord(66)), pfunModGLgetYearAgoBalance(sID, sHiOrder, amCF(1))}
            RD(0) = sID
            RD(1) = samRecord(1)
            For k As Integer = 0 To 4
                RD(2 + k) = Format(daLine(k), "#,##0.00")
                daTotal(k) += daLine(k)
            Next
            salPage.Add(modfunListViewJoin("Y"))
            alExport.Add(Join(RD, vbTab))
            If r Mod qfunBumpPbar(alWork.Count) = 0 Then
                qsubPBar(r, 0, "")
                If bmCancelPBar Then Exit Sub
            End If
        Next
        RD(0) = "Total"
        RD(1) = CStr(alWork.Count) & modfunPlural(alWork.Count, " account", " accounts")
        For k As Integer = 0 To 4
            RD(2 + k) = Format(daTotal(k), "#,##0.00")
        Next
        salPage.Add(modfunListViewJoin("Y"))
        alExport.Add(Join(RD, vbTab))

        If Not bPrint Then
            modDatasubSaveAnyFile(samCompanies(0, 15), "Export file", alExport, True)
            salPage = New ArrayList
        ElseIf bmReportPrinter Then
            qsubPrintDocument(imTitleLines, sReportFormat, True)
            salPage = New ArrayList
        End If
    End Sub

    ''' <summary>
    ''' Tasks UC and UN: the posting (upload) file of the journal voucher almJVArray, written to
    ''' the upload file samCompanies(0, 17); UC in the customer's own upload layout
    ''' (smSSJournalCustomUploadCreate), UN in the fixed-width system layout.
    ''' </summary>
    Private Sub psubUCUNCustomUploadFile(ByVal sFileID As String, ByVal bCustom As Boolean)
        imError = 0
        bmWasAnUploadFileCreated = False
        Dim sLayout As String = "SYS"
        If bCustom Then sLayout = smSSJournalCustomUploadCreate
        Dim alUpload As ArrayList = modfunJVCreateUploadFile(sLayout, almJVArray)
        If alUpload.Count = 0 Then Exit Sub
        modDatasubSaveAnyFile(samCompanies(0, 17), "Upload file", alUpload, False)
        bmWasAnUploadFileCreated = True
    End Sub

    ''' <summary>
    ''' Task PJ: the accrual Journal Voucher of the work file's pool records: each Net Accrual
    ''' (field 65) debits its Accrual Account (field 11) and credits its Interest Income Account
    ''' (field 10), as the LSBO field help describes them. The voucher lines go to almJVArray and
    ''' the page, with Debit and Credit totals, to salPage and the report view.
    ''' </summary>
    Private Sub psubModLSBOcalcCreateJVPrintFile(ByVal sTitle As String, ByVal sPurpose As String, ByVal bAllocate As Boolean)
        almJVArray = New ArrayList
        For r As Integer = 0 To alWork.Count - 1
            modUnpack(alWork(r))
            Dim dAccrual As Decimal = 0
            If IsNumeric(samRecord(65)) Then dAccrual = CDec(samRecord(65))
            If dAccrual = 0 Then Continue For
            Dim sDescription As String = sPurpose & " " & samRecord(30) & " " & samRecord(6)
            Dim sDebit As String = "D"
            Dim sCredit As String = "C"
            If dAccrual < 0 Then
                sDebit = "C"
                sCredit = "D"
            End If
            almJVArray.Add(modfunAllocatePackJVArray(samRecord(11), "", sDescription, sDebit, Math.Abs(dAccrual), samRecord(30)))
            almJVArray.Add(modfunAllocatePackJVArray(samRecord(10), "", sDescription, sCredit, Math.Abs(dAccrual), samRecord(30)))
        Next
        If bAllocate And bmAllocate And almJVArray.Count > 0 Then almJVArray = modfunAllocateAllocate(almJVArray, True, True)

        salPage = New ArrayList
        MLV = New ArrayList
        MLVColumns = New ArrayList
        MLVText = sTitle & smFeed
        RF = Split("L20\L30\L40\R16\R16", "\", -1, CompareMethod.Text)
        ReDim RD(UBound(RF))
        RDReformat = False
        salPage.Add(cmLineOne)
        salPage.Add(sTitle & cmPageNumber)
        salPage.Add("<Underline>")
        RD(0) = "GL Account"
        RD(1) = "GL Name"
        RD(2) = "Posting Description"
        RD(3) = "Debit"
        RD(4) = "Credit"
        salPage.Add(modfunListViewJoin("C"))
        imTitleLines = salPage.Count + 1
        Dim dDebits As Decimal = 0
        Dim dCredits As Decimal = 0
        For Each sJV As String In almJVArray
            modsubAllocateUnpackJVArray(sJV)
            RD(0) = smJVGLNumber
            RD(1) = smJVGLName
            If Trim(RD(1)) = "" Then RD(1) = qfunXApp(9, smJVGLNumber)
            RD(2) = smJournalDescription
            RD(3) = ""
            RD(4) = ""
            If smJournalDorC = "D" Then
                RD(3) = Format(dmJournalAmount, "#,##0.00")
                dDebits += dmJournalAmount
            Else
                RD(4) = Format(dmJournalAmount, "#,##0.00")
                dCredits += dmJournalAmount
            End If
            salPage.Add(modfunListViewJoin("Y"))
        Next
        RD(0) = "Totals"
        RD(1) = ""
        RD(2) = ""
        RD(3) = Format(dDebits, "#,##0.00")
        RD(4) = Format(dCredits, "#,##0.00")
        salPage.Add(modfunListViewJoin("Y"))
    End Sub

#End Region

End Class
