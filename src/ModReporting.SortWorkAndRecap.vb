Option Strict Off
Option Explicit On

Partial Module ModReporting
    ''' <summary>
    ''' Field numbers of the GROUP and SUBGROUP descriptions in the VALREREL 574 records (the
    ''' import stamps the group name into field 41 and the subgroup name into field 75).
    ''' </summary>
    Friend Enum eopar2
        eoGROUPDESCRIPTION = 41
        eoSUBGROUPDESCRIPTION = 75
    End Enum
    Private Const vbText As CompareMethod = CompareMethod.Text

    ' Report-view columns of the cash projection rows: the "Row" column, and the same column
    ' once the no-print columns are dropped.
    Friend ReportViewRowToClick As Integer = 0
    Friend iFormReportViewNoPrintColumnClick As Integer = 0
    Friend bmCashFlowProjectionIsFourColumns As Boolean = False
    Friend smColumnHeadersForGraphs As String = ""

    ' Subtotal lines kept for the recap at the report total, one list a section.
    Private alSubPrint4 As New ArrayList
    Private alSubPrint5 As New ArrayList
    Private alSubPrint6 As New ArrayList
    Private alSubPrint7 As New ArrayList
    Private alSubPrint8 As New ArrayList
    Private alSubPrint9 As New ArrayList
    Private iSubTotalsCount(10) As Integer

    ''' <summary>
    ''' Runs one report of the portfolio screens: the records (packed samRecord lines) are sorted on
    ''' the fields in sSortFields, listed from the minor to the major key (as sNormalPrint
    ''' "091011" of the Report Options screen), then the report format sFormat is built section by
    ''' section: 1 the headings, 3 every record, 4 to 9 the subtotal breaks of the fields in
    ''' sSubtotalFields from inner to outer (the first field is section 4, the next 5 ...), 10 the
    ''' report total. sTitleLine is the period the report is for, sTitleLine2 the extra title.
    ''' </summary>
    Friend Sub modReportingSortWork(ByVal alRecords As ArrayList, ByVal sSortFields As String, ByVal sSubtotalFields As String, ByVal sFormat As String, ByVal bIncludeDetail As Boolean, ByVal sTitleLine As String, ByVal sTitleLine2 As String)
        bmReportDetail = bIncludeDetail
        sReportTitleLine = sTitleLine
        sReportTitleLine2 = sTitleLine2
        iSubTotalRunningCount = 0
        iSubTotal = 0
        iaIDCount = New Integer(10) {}
        iSubTotalsCount = New Integer(10) {}
        smSubDescriptionName = New String(10) {}
        daTotals = New Decimal(10, 9) {}
        iSubs = New Integer(6) {}
        sTotalBreak = New String(6) {}
        Dim iLevels As Integer = 0
        For Each s As String In Split(sSubtotalFields, ",")
            If Trim(s) <> "" AndAlso iLevels < 6 Then
                iLevels += 1
                iSubs(iLevels) = CInt(s)
            End If
        Next

        ' Sort: one key a record, the sort fields side by side, the record number last so equal
        ' keys keep their order.
        Dim iSortFields As New ArrayList
        For Each s As String In Split(sSortFields, ",")
            If Trim(s) <> "" Then iSortFields.Add(CInt(s))
        Next
        Dim saKeys(alRecords.Count - 1) As String
        Dim oaRecords(alRecords.Count - 1) As Object
        Dim r As Integer
        For r = 0 To alRecords.Count - 1
            modUnpack(alRecords(r))
            Dim sKey As String = ""
            Dim k As Integer
            For k = iSortFields.Count - 1 To 0 Step -1
                sKey &= pfunReportingSortKey(samRecord(iSortFields(k))) & cmChar
            Next
            saKeys(r) = sKey & Format(r, "0000000000")
            oaRecords(r) = alRecords(r)
        Next
        Array.Sort(saKeys, oaRecords, StringComparer.Ordinal)
        salWorkRecords = New ArrayList(oaRecords)

        Dim L As Integer
        psubdoFormat(1, sFormat)
        For r = 0 To salWorkRecords.Count - 1
            If bmCancelPBar Then Exit Sub
            modUnpack(salWorkRecords(r))
            If r > 0 Then
                ' The outermost level whose value changed closes with every level inside it.
                Dim iBreak As Integer = 0
                For L = iLevels To 1 Step -1
                    If pfunReportingBreakValue(samRecord(iSubs(L))) <> sTotalBreak(L) Then
                        iBreak = L
                        Exit For
                    End If
                Next
                If iBreak > 0 Then
                    ' The subtotals read the record of their group, so the one before the break
                    ' is unpacked while they are written.
                    modUnpack(salWorkRecords(r - 1))
                    For L = 1 To iBreak
                        iSubTotal = L
                        psubdoFormat(3 + L, sFormat)
                    Next
                    modUnpack(salWorkRecords(r))
                End If
            End If
            For L = 1 To iLevels
                sTotalBreak(L) = pfunReportingBreakValue(samRecord(iSubs(L)))
            Next
            psubdoFormat(3, sFormat)
        Next
        If salWorkRecords.Count > 0 Then
            For L = 1 To iLevels
                iSubTotal = L
                psubdoFormat(3 + L, sFormat)
            Next
        End If
        iSubTotal = 0
        psubdoFormat(10, sFormat)
    End Sub

    Private Function pfunReportingBreakValue(ByVal sValue As String) As String
        If Trim(sValue) = "" Then Return "<blank value>"
        Return Trim(sValue)
    End Function

    ''' <summary>
    ''' Sort key of one field: dates as yyyyMMdd, numbers offset so that negatives sort first and
    ''' padded to one width, anything else upper-cased.
    ''' </summary>
    Private Function pfunReportingSortKey(ByVal sValue As String) As String
        Dim s As String = Trim(sValue)
        If InStr(s, "/") > 0 AndAlso IsDate(s) Then
            Return "D" & Format(CDate(s), "yyyyMMdd")
        End If
        If s <> "" AndAlso IsNumeric(s) Then
            Return "N" & Format(CDec(s) + 1000000000000D, "0000000000000000.000000")
        End If
        Return "A" & UCase(s)
    End Function

    ''' <summary>
    ''' Clears what a sorted report leaves behind, so the next report starts empty.
    ''' </summary>
    Friend Sub modReportingClear()
        salWorkRecords = New ArrayList
        iSubs = New Integer(6) {}
        sTotalBreak = New String(6) {}
        iSubTotal = 0
        iSubTotalRunningCount = 0
        sReportTitleLine = ""
        sReportTitleLine2 = ""
        iaIDCount = New Integer(10) {}
        iSubTotalsCount = New Integer(10) {}
        alSubPrint4 = New ArrayList
        alSubPrint5 = New ArrayList
        alSubPrint6 = New ArrayList
        alSubPrint7 = New ArrayList
        alSubPrint8 = New ArrayList
        alSubPrint9 = New ArrayList
    End Sub

    ''' <summary>
    ''' Clears all that a report run leaves behind: the sorted work, its page and list lines and the
    ''' journal lines, so the next screen's report starts empty.
    ''' </summary>
    Friend Sub modReportingClearAll()
        modReportingClear()
        salPage = New ArrayList
        MLV = New ArrayList
        MLVColumns = New ArrayList
        almJVArray = New ArrayList
    End Sub

    ''' <summary>
    ''' Adds the record totals of section 3 to every subtotal and the report total.
    ''' </summary>
    Private Sub psubaddtotals()
        Dim i, j As Integer
        For j = 1 To UBound(daTotals, 2)
            For i = 4 To Math.Min(10, UBound(daTotals, 1))
                daTotals(i, j) += daTotals(3, j)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Colours the last screen row in the colour of its subtotal section (section 4 = 1, 5 = 2 ...).
    ''' </summary>
    Private Sub psubAddColorOneRow(ByVal isection As Integer)
        psubAddColorOneRowMyColor(CStr(isection - 3))
    End Sub

    ''' <summary>
    ''' Colours the last screen row with colour code sColor (the row marker of the report view).
    ''' </summary>
    Private Sub psubAddColorOneRowMyColor(ByVal sColor As String)
        If MLV.Count = 0 Then Exit Sub
        Dim sLine As String = CStr(MLV(MLV.Count - 1))
        If InStr(sLine, cmfullRow) > 0 Or InStr(sLine, cmHalfRow) > 0 Then Exit Sub
        MLV(MLV.Count - 1) = sColor & cmfullRow & sLine
    End Sub

    ''' <summary>
    ''' Colours the last two screen rows, a total row and the label row under it.
    ''' </summary>
    Private Sub psubAddColor(ByVal isection As Integer)
        If MLV.Count = 0 Then Exit Sub
        psubAddColorOneRow(isection)
        If MLV.Count > 1 Then
            Dim sLine As String = CStr(MLV(MLV.Count - 2))
            If InStr(sLine, cmfullRow) = 0 And InStr(sLine, cmHalfRow) = 0 Then
                MLV(MLV.Count - 2) = CStr(isection - 3) & cmfullRow & sLine
            End If
        End If
    End Sub

    ''' <summary>
    ''' Colours only the first cell of the last screen row with colour code iColor.
    ''' </summary>
    Private Sub psubAddColorFirstColumn(ByVal iColor As Integer)
        If MLV.Count = 0 Then Exit Sub
        Dim sLine As String = CStr(MLV(MLV.Count - 1))
        If InStr(sLine, cmfullRow) > 0 Or InStr(sLine, cmHalfRow) > 0 Then Exit Sub
        MLV(MLV.Count - 1) = CStr(iColor) & cmHalfRow & sLine
    End Sub

    ''' <summary>
    ''' One journal line of a subtotal. sIE is "I" (income) or "E" (expense): income posts a credit
    ''' on the profit-and-loss side (section 4) and a debit on the offset side (section 5),
    ''' expense the other way round; a negative amount swaps the side.
    ''' </summary>
    Private Sub psubMakeJV(ByVal isection As Integer, ByVal sIE As String, ByVal sGLAccount As String, ByVal sDescription As String, ByVal dAmount As Decimal, ByVal iSubtotalNumber As Integer)
        Dim sDC As String
        If (UCase(sIE) = "I") = (isection = 4) Then
            sDC = "C"
        Else
            sDC = "D"
        End If
        If dAmount < 0 Then
            dAmount = -dAmount
            If sDC = "C" Then sDC = "D" Else sDC = "C"
        End If
        If sDescription = "" Then sDescription = sReportTitleLine2
        almJVArray.Add(modfunAllocatePackJVArray(Trim(sGLAccount), "", sDescription, sDC, dAmount, "ST" & iSubtotalNumber))
    End Sub

    Private Function pfunSubPrintList(ByVal isection As Integer) As ArrayList
        Select Case isection
            Case 4 : Return alSubPrint4
            Case 5 : Return alSubPrint5
            Case 6 : Return alSubPrint6
            Case 7 : Return alSubPrint7
            Case 8 : Return alSubPrint8
            Case 9 : Return alSubPrint9
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Keeps a subtotal line of sections 4 to 9 for the recap at the report total.
    ''' </summary>
    Private Sub psubAddSubtotalsToEachArrayList(ByVal isection As Integer, ByVal sLine As String)
        Dim al As ArrayList = pfunSubPrintList(isection)
        If al Is Nothing Then Exit Sub
        al.Add(sLine)
        iSubTotalsCount(isection) += 1
    End Sub

    ''' <summary>
    ''' The recap of the kept subtotal lines, section by section under smSubDescriptionName. With
    ''' bScreenRows the lines are screen rows (cmChar between cells): they go to the screen as they
    ''' are and to the page with spaces between the cells; otherwise they are page lines.
    ''' </summary>
    Private Sub psubAddRecapTotalsToSalPage(ByVal bScreenRows As Boolean)
        Dim isection As Integer
        For isection = 4 To 9
            Dim al As ArrayList = pfunSubPrintList(isection)
            If al.Count = 0 Then Continue For
            Dim sHeading As String = Trim(smSubDescriptionName(isection))
            If sHeading = "" Then sHeading = "Subtotals"
            salPage.Add(" ")
            salPage.Add("Recap: " & sHeading)
            If bScreenRows Then
                MLV.Add(" ")
                MLV.Add("Recap: " & sHeading)
            End If
            For Each sLine As String In al
                If bScreenRows Then
                    MLV.Add(sLine)
                    salPage.Add(Replace(sLine, cmChar, "  "))
                Else
                    salPage.Add(sLine)
                End If
            Next
            al.Clear()
            iSubTotalsCount(isection) = 0
        Next
    End Sub
End Module
