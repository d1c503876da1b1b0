Imports VB = Microsoft.VisualBasic

''' <summary>
''' Allocation Methods and their Recipients (cost/revenue centers), and the Journal Voucher lines
''' they allocate. A Method line holds Name, Description; a Recipient line holds Method Name,
''' Recipient, Recipient name, Units. Both files are TAB separated, read whole into almMethods and
''' almCostCenters, and unpacked like a master record: element 0 is a dummy " ".
''' </summary>
Module ModAllocate

    Friend smMasterMethodNames As String = "MasterMethods1.alq"
    Friend smMasterCostCenters As String = "MasterCostCenters1.alq"
    Friend almMethods As New ArrayList
    Friend almCostCenters As New ArrayList
    Friend samMethod() As String = New String() {" ", "", "", ""}
    Friend samCostCenter() As String = New String() {" ", "", "", "", ""}

    ' One Journal Voucher line: GL number, GL name, description, D or C, amount, misc.
    Friend almJVArray As New ArrayList
    Friend almJVLineAmounts As New ArrayList
    Friend smJournalDorC As String = ""
    Friend dmJournalAmount As Decimal = 0
    Friend smJournalDescription As String = ""
    Friend bmDidAnyAllocationsOccur As Boolean = False
    Friend bmWasSetupEditCalledFromFieldsScreen As Boolean = False

#Region "Methods and Recipients"

    Friend Sub modAllocateReadMasterMethods()
        imError = 0
        almMethods = modDataFunReadAnyFile(smMasterMethodNames, "Allocation Methods")
    End Sub

    Friend Sub modAllocateReadCostCenters()
        imError = 0
        almCostCenters = modDataFunReadAnyFile(smMasterCostCenters, "Allocation Recipients")
    End Sub

    ''' <summary>
    ''' Fields 1 to 3 always exist after the unpack, so a line written before more fields were
    ''' added (or a bare name) still reads.
    ''' </summary>
    Friend Sub modAllocateUnpackMethod(ByVal sLine As String)
        samMethod = VB.Split(" " & cmChar & sLine, cmChar, -1, CompareMethod.Text)
        If UBound(samMethod) < 3 Then ReDim Preserve samMethod(3)
        For i As Integer = 1 To UBound(samMethod)
            If samMethod(i) Is Nothing Then samMethod(i) = ""
        Next
    End Sub

    Friend Function modAllocatePackMethod() As String
        Return Join(samMethod, cmChar).Substring(2)
    End Function

    Friend Sub modAllocateUnpackCostCenter(ByVal sLine As String)
        samCostCenter = VB.Split(" " & cmChar & sLine, cmChar, -1, CompareMethod.Text)
        If UBound(samCostCenter) < 4 Then ReDim Preserve samCostCenter(4)
        For i As Integer = 1 To UBound(samCostCenter)
            If samCostCenter(i) Is Nothing Then samCostCenter(i) = ""
        Next
    End Sub

    Friend Function modAllocatePackCostCenter() As String
        Return Join(samCostCenter, cmChar).Substring(2)
    End Function

#End Region

#Region "Journal Voucher lines"

    Friend Function modfunAllocatePackJVArray(ByVal sGLNumber As String, ByVal sGLName As String, ByVal sDescription As String, ByVal sDorC As String, ByVal dAmount As Decimal, ByVal sMisc As String) As String
        Return sGLNumber & cmChar & sGLName & cmChar & sDescription & cmChar & sDorC & cmChar & CStr(dAmount) & cmChar & sMisc
    End Function

    Friend Sub modsubAllocateUnpackJVArray(ByVal sLine As String)
        Dim a() As String = VB.Split(sLine & cmChar & cmChar & cmChar & cmChar & cmChar, cmChar, -1, CompareMethod.Text)
        smJVGLNumber = a(0)
        smJVGLName = a(1)
        smJournalDescription = a(2)
        smJournalDorC = a(3)
        dmJournalAmount = 0
        If IsNumeric(a(4)) Then dmJournalAmount = CDec(a(4))
        smJournalMisc = a(5)
    End Sub

    ''' <summary>Packs the journal line last unpacked (and perhaps changed) back into one string.</summary>
    Friend Function modfunAllocateReturnNormalPackedStuff() As String
        Return modfunAllocatePackJVArray(smJVGLNumber, smJVGLName, smJournalDescription, smJournalDorC, dmJournalAmount, smJournalMisc)
    End Function

#End Region

#Region "Allocate"

    ''' <summary>
    ''' Returns the journal lines with every line whose GL number holds a Method Name (any case,
    ''' anywhere) replaced by one line per Recipient. A Recipient takes the Method Name's place;
    ''' "77*999" puts 77 in its place and 999 at the end. Amounts follow the Recipients' Units,
    ''' the last Recipient taking the rounding remainder. Each allocated line is listed on salPage
    ''' (and MLV) as the audit trail; In and Out count the lines before and after.
    ''' </summary>
    Friend Function modfunAllocateAllocate(ByVal alJV As ArrayList, ByVal bJournalReport As Boolean, ByVal bListTheTrail As Boolean) As ArrayList
        Dim alOut As New ArrayList
        bmDidAnyAllocationsOccur = False
        imError = 0
        If almMethods.Count = 0 Then modAllocateReadMasterMethods()
        If almCostCenters.Count = 0 Then modAllocateReadCostCenters()

        ' Method names, longest first, so that SQUARE is found before SQ.
        Dim alNames As New ArrayList
        For Each sLine As String In almMethods
            modAllocateUnpackMethod(sLine)
            Dim sName As String = UCase(Trim(samMethod(1)))
            If sName <> "" AndAlso Not alNames.Contains(sName) Then alNames.Add(sName)
        Next
        alNames.Sort(New ModAllocateLengthComparer)

        If bListTheTrail Then
            If MLVColumns Is Nothing Then MLVColumns = New ArrayList
            If MLV Is Nothing Then MLV = New ArrayList
            MLVColumns.Add("L6" & LB & "In" & LB & "L6" & LB & "Out" & LB & "L18" & LB & "GL Account" & LB & "L12" & LB & "Method" & LB & "L25" & LB & "Description" & LB & "R14" & LB & "Amount")
        End If

        Dim iIn As Integer = 0
        For Each sJV As String In alJV
            iIn += 1
            modsubAllocateUnpackJVArray(sJV)
            Dim sMethod As String = ""
            Dim iPos As Integer = 0
            For Each sName As String In alNames
                iPos = InStr(1, smJVGLNumber, sName, CompareMethod.Text)
                If iPos > 0 Then sMethod = sName : Exit For
            Next
            Dim alRecipients As New ArrayList
            Dim dTotalUnits As Decimal = 0
            If sMethod <> "" Then
                For Each sCenter As String In almCostCenters
                    modAllocateUnpackCostCenter(sCenter)
                    If UCase(Trim(samCostCenter(1))) = sMethod AndAlso IsNumeric(samCostCenter(4)) Then
                        If CDec(samCostCenter(4)) <> 0 Then
                            alRecipients.Add(sCenter)
                            dTotalUnits += CDec(samCostCenter(4))
                        End If
                    End If
                Next
            End If
            If alRecipients.Count = 0 Or dTotalUnits = 0 Then
                alOut.Add(sJV)
            Else
                bmDidAnyAllocationsOccur = True
                Dim sGL As String = smJVGLNumber
                Dim sName As String = smJVGLName
                Dim sDescription As String = smJournalDescription
                Dim sDorC As String = smJournalDorC
                Dim sMisc As String = smJournalMisc
                Dim dAmount As Decimal = dmJournalAmount
                Dim dDone As Decimal = 0
                For iR As Integer = 0 To alRecipients.Count - 1
                    modAllocateUnpackCostCenter(alRecipients(iR))
                    Dim sRecipient As String = Trim(samCostCenter(2))
                    Dim sAfter As String = ""
                    If InStr(sRecipient, "*") > 0 Then
                        sAfter = sRecipient.Substring(InStr(sRecipient, "*"))
                        sRecipient = sRecipient.Substring(0, InStr(sRecipient, "*") - 1)
                    End If
                    Dim sNewGL As String = sGL.Substring(0, iPos - 1) & sRecipient & sGL.Substring(iPos - 1 + Len(sMethod)) & sAfter
                    Dim dPart As Decimal
                    If iR = alRecipients.Count - 1 Then
                        dPart = dAmount - dDone
                    Else
                        dPart = Math.Round(dAmount * CDec(samCostCenter(4)) / dTotalUnits, 2, MidpointRounding.AwayFromZero)
                    End If
                    dDone += dPart
                    Dim sNewName As String = sName
                    If Trim(samCostCenter(3)) <> "" Then sNewName = Trim(samCostCenter(3))
                    alOut.Add(modfunAllocatePackJVArray(sNewGL, sNewName, sDescription, sDorC, dPart, sMisc))
                    If bListTheTrail Then
                        Dim sAmount As String = modFieldRight(dPart, 14)
                        If sDorC = "C" Then sAmount = modFieldRight(-dPart, 14)
                        salPage.Add("L6" & LB & CStr(iIn) & LB & "L6" & LB & CStr(alOut.Count) & LB & "L18" & LB & sNewGL & LB & "L12" & LB & sMethod & LB & "L25" & LB & sDescription & LB & "R14" & LB & sAmount)
                        MLV.Add(CStr(iIn) & cmChar & CStr(alOut.Count) & cmChar & sNewGL & cmChar & sMethod & cmChar & sDescription & cmChar & sAmount)
                    End If
                Next
            End If
        Next
        If bJournalReport And Not bmDidAnyAllocationsOccur Then salPage.Add("No records were allocated.")
        Return alOut
    End Function

    Private Class ModAllocateLengthComparer
        Implements IComparer
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Return Len(CStr(y)).CompareTo(Len(CStr(x)))
        End Function
    End Class

    ''' <summary>
    ''' A Journal Voucher of almJVArray on salPage (and MLV for the screen): one line a posting,
    ''' debits and credits apart, with their totals. True when the voucher holds a posting.
    ''' </summary>
    Friend Function modJVCreateALittleJournalVoucher(ByVal sExtraTitle As String) As Boolean
        salPage = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        salPage.Add(samCompanies(0, 4))
        salPage.Add(Trim("Journal Voucher " & sExtraTitle))
        salPage.Add("As of: " & Date.Now)
        imTitleLines = 3
        MLVColumns.Add("L6" & LB & "Tx#" & LB & "L18" & LB & "GL Account" & LB & "L23" & LB & "GL Name" & LB & "L25" & LB & "Posting Description" & LB & "R14" & LB & "Debit" & LB & "R14" & LB & "Credit")
        Dim dDebits As Decimal = 0
        Dim dCredits As Decimal = 0
        Dim iTx As Integer = 0
        For Each sJV As String In almJVArray
            iTx += 1
            modsubAllocateUnpackJVArray(sJV)
            Dim sDebit As String = ""
            Dim sCredit As String = ""
            If smJournalDorC = "C" Then
                sCredit = modFieldRight(dmJournalAmount, 14)
                dCredits += dmJournalAmount
            Else
                sDebit = modFieldRight(dmJournalAmount, 14)
                dDebits += dmJournalAmount
            End If
            salPage.Add("L6" & LB & CStr(iTx) & LB & "L18" & LB & smJVGLNumber & LB & "L23" & LB & smJVGLName & LB & "L25" & LB & smJournalDescription & LB & "R14" & LB & sDebit & LB & "R14" & LB & sCredit)
            MLV.Add(CStr(iTx) & cmChar & smJVGLNumber & cmChar & smJVGLName & cmChar & smJournalDescription & cmChar & sDebit & cmChar & sCredit)
        Next
        Dim sTotalDebits As String = modFieldRight(dDebits, 14)
        Dim sTotalCredits As String = modFieldRight(dCredits, 14)
        salPage.Add("L6" & LB & " " & LB & "L18" & LB & "Totals" & LB & "L23" & LB & " " & LB & "L25" & LB & " " & LB & "R14" & LB & sTotalDebits & LB & "R14" & LB & sTotalCredits)
        MLV.Add(" " & cmChar & "Totals" & cmChar & " " & cmChar & " " & cmChar & sTotalDebits & cmChar & sTotalCredits)
        Return iTx > 0
    End Function

    ''' <summary>
    ''' Help for the Expand Allocation Records question of Future Projections (F), Trial Balance
    ''' (T) and Export (E).
    ''' </summary>
    Friend Function modfunDocAllocateExpand(ByVal sReport As String) As String
        Dim sTitle As String = ""
        Select Case UCase(sReport)
            Case "F" : sTitle = "Future Projections"
            Case "T" : sTitle = "Trial Balance"
            Case "E" : sTitle = "Export Records"
        End Select
        Return cmBold & sTitle & smFeed & PfunModDoc("A20")
    End Function

#End Region

End Module
