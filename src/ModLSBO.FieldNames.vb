Partial Module ModLSBO

    ''' <summary>
    ''' Field names, short names, types (A alpha, D date, M money, N number, R rate) and lengths of
    ''' the 66-field LSBO pool record, as the field help (pfunModLSBOFieldHelp) describes them;
    ''' field 30 is the ID. saFNameDetail holds the names a Detail Loan record reports under (the
    ''' columns of the Detail Loans worksheet, PfunModLSQDocD); ModsFieldType gets one type digit
    ''' a field after its leading "9".
    ''' </summary>
    Friend Sub psubModLSBOGetFieldNames()
        ' The record holds 66 fields at indexes 1 to 66; ReDim without Preserve clears every
        ' array, so each field must be set after these lines. The name, type and length arrays get
        ' 5 spare slots (67 to 71) that this routine leaves empty.
        imMaxFields = 66
        ReDim samRecord(0 To imMaxFields)
        ReDim saShortFName(0 To imMaxFields)
        ReDim saShortFNameDetail(0 To imMaxFields)
        ReDim saFName(0 To imMaxFields + 5)
        ReDim saFNameDetail(0 To imMaxFields + 5)
        ReDim saFType(0 To imMaxFields + 5)
        ReDim iaFLen(0 To imMaxFields + 5)
        ' Index 0 is no field: it only gets type A and a one-space record value, and the loops
        ' below start at 1.
        saFType(0) = "A"
        samRecord(0) = " "

        ' Each call writes index i of the four parallel arrays, so the name, short name, type and
        ' length at one index always describe the same field.
        psubModLSBOField(1, "Servicer", "Servicer", "A", 30)
        psubModLSBOField(2, "Servicer Information", "SvcInfo", "A", 60)
        psubModLSBOField(3, "Servicer Address", "Address", "A", 40)
        psubModLSBOField(4, "Servicer City/State", "CityState", "A", 30)
        psubModLSBOField(5, "Servicer Zip", "Zip", "A", 10)
        psubModLSBOField(6, "Pool Number", "Pool", "A", 20)
        psubModLSBOField(7, "Pool Description", "PoolDesc", "A", 40)
        psubModLSBOField(8, "Detail Loan Updated", "DLUpdated", "A", 2)
        psubModLSBOField(9, "Asset Account", "AssetGL", "A", 20)
        psubModLSBOField(10, "Interest Income Account", "IncomeGL", "A", 20)
        psubModLSBOField(11, "Accrual Account", "AccrualGL", "A", 20)
        psubModLSBOField(12, "Maturity Date", "Maturity", "D", 10)
        psubModLSBOField(13, "Type", "Type", "A", 10)
        psubModLSBOField(14, "SubType", "SubType", "A", 10)
        psubModLSBOField(15, "MR Box", "MRBox", "A", 5)
        psubModLSBOField(16, "State", "State", "A", 2)
        psubModLSBOField(17, "MR Index", "MRIndex", "A", 10)
        psubModLSBOField(18, "CMR Box", "CMRBox", "A", 5)
        psubModLSBOField(19, "Purchase Date", "Purchased", "D", 10)
        psubModLSBOField(20, "Original Balance", "OrigBal", "M", 16)
        psubModLSBOField(21, "Pool Rate", "PoolRate", "R", 10)
        psubModLSBOField(22, "Servicing Fee", "SvcFee", "R", 10)
        psubModLSBOField(23, "Percent Owned", "%Owned", "R", 10)
        psubModLSBOField(24, "Paid To Date", "PaidTo", "D", 10)
        psubModLSBOField(25, "Current Balance", "CurrBal", "M", 16)
        psubModLSBOField(26, "Calculate P&I", "CalcP&I", "A", 1)
        psubModLSBOField(27, "P&I", "P&I", "M", 16)
        psubModLSBOField(28, "Adjust Interest by Servicing Fee", "AdjFee", "A", 1)
        psubModLSBOField(29, "Adjust Interest by Percent Owned", "Adj%Owned", "A", 1)
        psubModLSBOField(30, "ID", "ID", "A", 12)
        psubModLSBOField(31, "Calculate Accrual", "CalcAccrual", "A", 1)
        psubModLSBOField(32, "Accrual", "Accrual", "M", 16)
        psubModLSBOField(33, "Calculate Maturity Date", "CalcMaturity", "A", 1)
        psubModLSBOField(34, "Last Remittance", "LastRemit", "D", 10)
        psubModLSBOField(35, "Loan Count", "Loans", "N", 6)
        psubModLSBOField(36, "Accrual Days", "Days", "A", 7)
        psubModLSBOField(37, "Repricing Date", "Reprice", "D", 10)
        psubModLSBOField(38, "Repricing Months", "RepriceMos", "N", 4)
        psubModLSBOField(39, "Lifetime Cap", "LifeCap", "R", 10)
        psubModLSBOField(40, "Margin", "Margin", "R", 10)
        psubModLSBOField(41, "Periodic Rate Cap", "PerCap", "R", 10)
        psubModLSBOField(42, "Periodic Rate Floor", "PerFloor", "R", 10)
        psubModLSBOField(43, "Lifetime Rate Floor", "LifeFloor", "R", 10)
        psubModLSBOField(44, "ARM or MBS", "ARM", "A", 1)
        psubModLSBOField(45, "FHA/VA Percent", "FHAVA%", "R", 10)
        psubModLSBOField(46, "Delinquent Count", "DelCount", "N", 6)
        psubModLSBOField(47, "Delinquent Amount", "DelAmount", "M", 16)
        ' Fields 48 to 57: the count and principal amount of each delinquency bucket.
        Dim saDays() As String = {"30", "60", "90", "120", "150+"}
        ' Fields alternate count then amount per bucket: i = 0 gives 48 "30 Day Count" (30Count,
        ' N, 6) and 49 "30 Day Amount" (M, 16); i = 4 gives 56 and 57 for "150+".
        For i As Integer = 0 To 4
            psubModLSBOField(48 + i * 2, saDays(i) & " Day Count", saDays(i) & "Count", "N", 6)
            psubModLSBOField(49 + i * 2, saDays(i) & " Day Amount", saDays(i) & "Amount", "M", 16)
        Next
        ' Field 58 follows straight on from the last bucket amount, field 57.
        psubModLSBOField(58, "Delinquency Date", "DelDate", "D", 10)
        psubModLSBOField(59, "Unpaid Interest", "UnpaidInt", "M", 16)
        psubModLSBOField(60, "Prepaid Interest", "PrepaidInt", "M", 16)
        psubModLSBOField(61, "Disputed Interest", "Disputed", "M", 16)
        psubModLSBOField(62, "90Day Delinquent Interest", "90DayInt", "M", 16)
        psubModLSBOField(63, "Unpaid Principal", "UnpaidPrin", "M", 16)
        psubModLSBOField(64, "Prepaid Principal", "PrepaidPrin", "M", 16)
        psubModLSBOField(65, "Net Accrual", "NetAccrual", "M", 16)
        psubModLSBOField(66, "Accrual Rate", "AccrualRate", "R", 10)

        ' A Detail Loan reports some fields under another name (Detail Loans worksheet columns).
        For i As Integer = 1 To imMaxFields
            ' The copy must come before the psubModLSBODetailField calls, since they overwrite
            ' only the listed fields. Every other field keeps its pool name. Index 0 is not
            ' copied.
            saFNameDetail(i) = saFName(i)
            saShortFNameDetail(i) = saShortFName(i)
        Next
        ' Each detail entry sets the full and the short detail name to the same text, so "Loan
        ' Number" is also field 8's detail short name.
        psubModLSBODetailField(1, "Servicer Short Name")
        psubModLSBODetailField(2, "Description1")
        psubModLSBODetailField(3, "Description2")
        psubModLSBODetailField(8, "Loan Number")
        psubModLSBODetailField(9, "PMI Code")
        psubModLSBODetailField(10, "Review Code")
        psubModLSBODetailField(11, "Original Rate")
        psubModLSBODetailField(12, "Review Date")
        psubModLSBODetailField(21, "Current Rate")
        psubModLSBODetailField(26, "Update Loan Count")
        psubModLSBODetailField(31, "Update Pool Rate")

        ' The result is "9" plus one digit per field: 67 characters, with field i's digit at
        ' 0-based position i. For example, field 12 (D) puts "2" at position 12, and field 20 (M)
        ' puts "3" at position 20.
        ModsFieldType = "9"
        For i As Integer = 1 To imMaxFields
            ' A type other than the five listed would add no digit and shift every later field's
            ' position. All 66 fields set above use one of the five.
            Select Case saFType(i)
                Case "A"
                    ModsFieldType = ModsFieldType & "1"
                Case "D"
                    ModsFieldType = ModsFieldType & "2"
                Case "M"
                    ModsFieldType = ModsFieldType & "3"
                Case "N"
                    ModsFieldType = ModsFieldType & "5"
                Case "R"
                    ModsFieldType = ModsFieldType & "6"
            End Select
        Next
        ' Zeroing picks each field's empty value by its type, so it follows the types.
        psubModLSBOzeroSam()
    End Sub

    ''' <summary>
    ''' There is no range check: an index above the array bounds throws, and calling the same index
    ''' twice keeps only the last values.
    ''' </summary>
    Private Sub psubModLSBOField(ByVal i As Integer, ByVal sName As String, ByVal sShortName As String, ByVal sType As String, ByVal iLength As Integer)
        saFName(i) = sName
        saShortFName(i) = sShortName
        saFType(i) = sType
        iaFLen(i) = iLength
    End Sub

    ''' <summary>
    ''' Changes only the detail arrays, so saFName and saShortFName keep the pool names.
    ''' </summary>
    Private Sub psubModLSBODetailField(ByVal i As Integer, ByVal sName As String)
        saFNameDetail(i) = sName
        saShortFNameDetail(i) = sName
    End Sub

End Module
