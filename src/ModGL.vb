''' <summary>
''' Defines a 66-field general-ledger account record in shared arrays and keeps each account's
''' posting history in its own text file. psubModGLGetFieldNames must run first, because it sizes
''' and fills samRecord and saFType, which the other routines read. psubModGLSetThreeYears reads an
''' account's history file and writes 36 running month-end balances into record columns 31 to 66.
''' The MTD, YTD and beginning-of-month functions then take differences of those columns.
''' alLSBOHistoryPH is a shared work list that each history routine refills from the file, so every
''' caller must finish with it before the next history call.
''' </summary>
Module ModGL
    ''' <summary>
    ''' The offsetting posting FieldsGL's F4 leaves for the Record Listing (SetupEditGL) to post to
    ''' the offset account: "offset account, date, -amount, description, check number, account".
    ''' </summary>
    Friend smLSBOFieldChangeBySystem As String = ""
	'In visit folder we have what we want
	Friend Sub psubModGLGetFieldNames()
        ' Builds the layout: 1 Description, 2 Additional, 3 Date Opened, 4 Current Balance, 5
        ' HiOrder, 8 Date Last Active, 9 to 11 group and line numbers, 30 ID, and 31 to 66 as 36
        ' money columns "Mo:1" to "Mo:36"; the name and type arrays get 5 spare slots past
        ' imMaxFields.
        imMaxFields = 66
        ReDim samRecord(0 To imMaxFields)
        ReDim saShortFName(0 To imMaxFields)
        ReDim saShortFNameDetail(0 To imMaxFields)
        ReDim iaFLen(0 To imMaxFields)
        ReDim saFName(0 To imMaxFields + 5)
        ReDim saFNameDetail(0 To imMaxFields + 5)
        ReDim saFType(0 To imMaxFields + 5)
		saFType(0) = "A"
		ReDim iaFLen(0 To imMaxFields + 5)
		samRecord(0) = " "
		Dim ii As Integer = 0
        ii = ii + 1
        saFName(ii) = "Description"
        saShortFName(ii) = saFName(ii)
        saFType(ii) = "A"
        iaFLen(ii) = 90
        ii = ii + 1
        saFName(ii) = "Additional"
        saShortFName(ii) = saFName(ii)
        saFType(ii) = "A"
        iaFLen(ii) = 90
        ii = ii + 1
        saFName(ii) = "Date Opened"
        saShortFName(ii) = saFName(ii)
        saFType(ii) = "D"
        iaFLen(ii) = 10
        ii = ii + 1
        saFName(ii) = "Current Balance"
        saShortFName(ii) = saFName(ii)
        saFType(ii) = "M"
        iaFLen(ii) = 16
        ii = ii + 1
        saFName(ii) = "HiOrder"
        saShortFName(ii) = saFName(ii)
        saFType(ii) = "A"
        iaFLen(ii) = 1
        ii = ii + 1
        saFName(ii) = "Open"
        saShortFName(ii) = saFName(ii)
        saFType(ii) = "A"
        iaFLen(ii) = 10
        ii = ii + 1
        saFName(ii) = "Open"
        saShortFName(ii) = saFName(ii)
        saFType(ii) = "A"
        iaFLen(ii) = 10
        ii = ii + 1
        saFName(ii) = "Date Last Active"
        saShortFName(ii) = saFName(ii)
        saFType(ii) = "D"
        iaFLen(ii) = 10
        ii = ii + 1
        saFName(ii) = "TB Group Description"
        saShortFName(ii) = saFName(ii)
        saFType(ii) = "A"
        iaFLen(ii) = 10
        ii = ii + 1
        saFName(ii) = "Balance Sheet Line #"
        saShortFName(ii) = saFName(ii)
        saFType(ii) = "A"
        iaFLen(ii) = 10
        ii = ii + 1
        saFName(ii) = "P&L Line #"
        saShortFName(ii) = saFName(ii)
        saFType(ii) = "A"
        iaFLen(ii) = 10
        ' Columns 12 to 29 are unused placeholders, so the ID lands at 30 and the month columns
        ' start at 31.
        For ii = 12 To 29
            saFName(ii) = "Open"
            saShortFName(ii) = saFName(ii)
            saFType(ii) = "A"
            iaFLen(ii) = 10
        Next ii
        ii = 30
        saFName(ii) = "ID"
        saShortFName(ii) = saFName(ii)
        saFType(ii) = "A"
        iaFLen(ii) = 12
        For ii = 31 To imMaxFields
            saFName(ii) = "Mo:" & CStr(ii - 30)
            saShortFName(ii) = saFName(ii)
            saFType(ii) = "M"
            iaFLen(ii) = 16
        Next ii
        ' The type code string is "9" followed by one digit per field (A=1, D=2, M=3, N=5, R=6),
        ' so with this layout it starts "911231" and is 67 characters long.
        ModsFieldType = "9"
        For ii = 1 To imMaxFields
            saFNameDetail(ii) = saFName(ii)
            saShortFNameDetail(ii) = saShortFName(ii)
            Select Case saFType(ii)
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
        Next ii
        ' Puts every field at its type's empty value, so routines that apply CDbl to the money
        ' columns meet "0.00" rather than an empty string.
        psubModGLzeroSam()
        Dim imTest As Integer = 0
        Dim bSaveHistories As Boolean = False
        If imTest Then
            Dim alLSBOPoss As New ArrayList
            alLSBOPoss.Add(modPack())
            Dim alLines As New ArrayList
            alLines = modDataFunReadAnyFile("JoeGL.prn", "Conversion")
            For igo = 0 To alLines.Count - 1
                Dim sData As String() = Split(" " & cmChar & CStr(alLines(igo)), cmChar, -1, CompareMethod.Text)
                If sData(4) = "00/00/00" Then sData(4) = ""
                If sData(8) = "00/00/00" Then sData(8) = ""
                samRecord(30) = Trim(sData(1))
                samRecord(1) = Trim(sData(2))
                samRecord(2) = Trim(sData(3))
                samRecord(3) = Trim(sData(4))
                samRecord(4) = Trim(sData(14))
                samRecord(5) = ""
                If samRecord(30) <> "" Then samRecord(5) = samRecord(30).Substring(0, 1)
                samRecord(9) = Trim(sData(5))
                samRecord(10) = Trim(sData(6))
                samRecord(11) = Trim(sData(7))
                samRecord(8) = Trim(sData(8))
                For ii = 3 To 8
                    'SetSSTToAnyDateType
                    If saFType(ii) = "D" Then
                        If samRecord(ii) <> "" Then
                            If Len(samRecord(ii)) <> 10 Then
                                'Check that it is not a year too high
                                Dim sDate As String = samRecord(ii).Substring(0, 3)
                                sDate = sDate & samRecord(ii).Substring(3, 3)
                                If samRecord(ii).Substring(6, 2) > "70" Then
                                    sDate = sDate & "19"
                                Else
                                    sDate = sDate & "20"
                                End If
                                sDate = sDate & samRecord(ii).Substring(6, 2)
                                samRecord(ii) = ChangeToMDY(sDate)
                            End If
                        End If
                    End If
                Next ii
                alLSBOPoss.Add(modPack())
                If bSaveHistories Then
                    Dim dRunningHistory As Double = 0
                    Dim dDate As Date = modGetDate("12/15/2007", True)
                    Dim alLSBOHistory As New ArrayList
                    Dim imMoCol As Integer = 41
                    Dim dNewBal As Double = 0
                    Dim dOldBal As Double = 0
                    For ii = 1 To 28
                        Select Case ii
                            Case 1 To 12
                                imMoCol = imMoCol + 1
                            Case 13
                                imMoCol = 23
                            Case 14 To 24
                                imMoCol = imMoCol + 1
                            Case 25
                                imMoCol = 11
                            Case 26 To 28
                                imMoCol = imMoCol + 1
                        End Select
                        Dim dColBal As Double = CDbl(sData(imMoCol))
                        dNewBal = dColBal - dOldBal
                        dOldBal = dColBal
                        dDate = modAddTime(dDate, 1, 1)
                        Dim sVal As String
                        sVal = samRecord(30) & cmChar
                        sVal = sVal & ChangeDateToMDY(dDate) & cmChar
                        sVal = sVal & Format(dNewBal, "#,##0.00") & cmChar
                        sVal = sVal & "Conversion May, 2010" & cmChar & cmChar & "Offset"
                        alLSBOHistory.Add(sVal)
                        dRunningHistory = dRunningHistory + dNewBal
                    Next ii
                    dNewBal = CDbl(samRecord(4))
                    If Format(dNewBal, "#,##0.00") <> Format(dRunningHistory, "#,##0.00") Then
                        'we need to help the balance fix it.
                        Dim ss As String
                        ss = samRecord(30)
                    End If

                    modDatasubSaveAnyFile(pfunmodGLGetHistoryFileName(samRecord(30)), "GL History", alLSBOHistory, True)
                End If
            Next igo
            modDatasubSaveAnyFile(sqFileMaster, "GL Conversion", alLSBOPoss, True)
        End If
	End Sub
	''' <summary>
	''' Resets the current record: text and date fields become "", N becomes "0", R becomes
	''' "0.00000" and M becomes "0.00"; Current Balance and all 36 month columns therefore read
	''' "0.00".
	''' </summary>
	Friend Sub psubModGLzeroSam()
		Dim ii As Integer
		For ii = 1 To imMaxFields
			Select Case saFType(ii)
				Case "A"
					samRecord(ii) = ""
				Case "N"
					samRecord(ii) = "0"
				Case "D"
					samRecord(ii) = ""
				Case "R"
					samRecord(ii) = "0.00000"
				Case "M"
					samRecord(ii) = "0.00"
			End Select
		Next
		samRecord(30) = ""
    End Sub
    ''' <summary>
    ''' Rebuilds columns 31 to 66 as cumulative balances for the 36 months that end at sMonth, using
    ''' the account's history file; if the file is empty, every column becomes 0.00.
    ''' </summary>
    Friend Sub psubModGLSetThreeYears(ByVal sID As String, ByVal sMonth As String)
        Dim dBuckets(0 To 37) As Double
        Dim dEndingBucket As Double = pfunModGLGetMonthBucket(sMonth)
        'Read History File
        psubmodGLReadHistoryFile(sID, False)
        Dim ii As Integer
        Dim imi As Integer = 0
        If alLSBOHistoryPH.Count > 0 Then
            For ii = 0 To alLSBOHistoryPH.Count - 1
                ' The single-pass loop lets Exit For skip just this one posting while the outer
                ' loop goes on to the next posting.
                For imi = 1 To 1
                    Dim sExp As String() = Split(CStr(alLSBOHistoryPH(ii)), cmChar, -1, CompareMethod.Text)
                    Dim ia As Double = pfunModGLGetMonthBucket(Trim(sExp(1)))
                    ' ia is how many months the posting lies before the ending month; for example,
                    ' ending 03/15/2010 gives bucket 123, a posting dated 01/05/2010 gives 121, so
                    ' ia = 2.
                    ia = dEndingBucket - ia
                    If ia < 0 Then
                        'current or future
                        Exit For
                    End If
                    ' Postings 35 or more months back all fall into bucket 1, so they are carried
                    ' in the opening balance of the window.
                    If ia > 35 Then ia = 35
                    Dim iq As Integer = ia
                    ' Bucket 36 holds the ending month and bucket 1 the oldest; in the example, ia
                    ' 2 goes to bucket 34, which is later written to column 64.
                    dBuckets(36 - iq) += CDbl(sExp(2))
                Next imi
            Next ii
            'Accumulate
            For ii = 2 To 36
                ' The running sum turns monthly movements into month-end balances, so bucket n is
                ' the total of every posting up to that month.
                dBuckets(ii) = dBuckets(ii) + dBuckets(ii - 1)
            Next ii
        End If
        ' Releases the shared list so that a later history call starts empty.
        alLSBOHistoryPH = New ArrayList
        For ii = 31 To 66
            samRecord(ii) = Format(dBuckets(ii - 30), "#,##0.00")
        Next ii
    End Sub
    ''' <summary>
    ''' Returns a month number equal to the two-digit year times 12 plus the month, taken from fixed
    ''' positions of an "MM/DD/YYYY" string: "03/15/2010" gives 10*12+3 = 123. Consecutive months
    ''' differ by 1 across a year end, for example 12/2009 gives 120 and 01/2010 gives 121.
    ''' </summary>
    Friend Function pfunModGLGetMonthBucket(ByVal sdate As String) As Double
        Dim ii As Double
        ii = CDbl(sdate.Substring(8, 2)) * 12
        Dim io As Double = CDbl(sdate.Substring(0, 2))
        pfunModGLGetMonthBucket = ii + io
    End Function
    ''' <summary>
    ''' Month-to-date works on the columns set by psubModGLSetThreeYears, where 66 is the ending
    ''' month and 65 the month before; with 66 = 1,500.00 and 65 = 1,200.00 the movement is 300.
    ''' </summary>
    Friend Function pfunModGLgetMTD(ByVal sID As String, ByVal sHiOrder As String, ByVal sDate As String) As Double
        pfunModGLgetMTD = 0
        pfunModGLgetMTD = CDbl(samRecord(66))
        'If HiOrder<>1 or 2 and If Not First Month, then MTD = This Month-Last Month
        Select Case UCase(sHiOrder)
            ' HiOrder 1 and 2 always take the one-month difference; account ID 2990 returns 0.
            Case "1", "2"
                pfunModGLgetMTD = CDbl(samRecord(66)) - CDbl(samRecord(65))
                If sID = "2990" Then
                    pfunModGLgetMTD = 0
                End If
            Case Else
                ' For other HiOrder values in January, the full column 66 balance is returned
                ' rather than a difference.
                If CInt(sDate.Substring(0, 2)) > 1 Then
                    pfunModGLgetMTD = CDbl(samRecord(66)) - CDbl(samRecord(65))
                End If
        End Select
    End Function
    ''' <summary>
    ''' For HiOrder values other than 1 and 2, the result is simply the column 66 balance.
    ''' </summary>
    Friend Function pfunModGLgetYTD(ByVal sID As String, ByVal sHiOrder As String, ByVal sDate As String) As Double
        pfunModGLgetYTD = 0
        pfunModGLgetYTD = CDbl(samRecord(66))
        Select Case UCase(sHiOrder)
            Case "1", "2"
                ' The month number picks the column that many months before the ending month: a
                ' March date subtracts column 63, and December subtracts column 54.
                Dim imiCol As Integer = CInt(sDate.Substring(0, 2))
                pfunModGLgetYTD = pfunModGLgetYTD - CDbl(samRecord(66 - imiCol))
                If sID = "2990" Then
                    pfunModGLgetYTD = 0
                End If
            Case Else
                'just active month
        End Select
    End Function
    ''' <summary>
    ''' The opening balance for the month is column 65, the prior month's ending balance. For other
    ''' HiOrder values in January it is 0, and for account 2990 it is column 66.
    ''' </summary>
    Friend Function pfunModGLgetBOM(ByVal sID As String, ByVal sHiOrder As String, ByVal sDate As String) As Double
        pfunModGLgetBOM = 0
        pfunModGLgetBOM = CDbl(samRecord(65))
        Select Case UCase(sHiOrder)
            Case "1", "2"
                If sID = "2990" Then
                    pfunModGLgetBOM = CDbl(samRecord(66))
                End If
            Case Else
                If CInt(sDate.Substring(0, 2)) = 1 Then
                    pfunModGLgetBOM = 0
                End If
        End Select
    End Function
    ''' <summary>
    ''' The result is column 54, the balance twelve months before the ending month held in column
    ''' 66.
    ''' </summary>
    Friend Function pfunModGLgetYearAgoBalance(ByVal sID As String, ByVal sHiOrder As String, ByVal sDate As String) As Double
        pfunModGLgetYearAgoBalance = 0
        pfunModGLgetYearAgoBalance = CDbl(samRecord(54))
        Select Case UCase(sHiOrder)
            Case "1", "2"
                If sID = "2990" Then
                End If
            Case Else
                Dim imMonth As Integer = CInt(sDate.Substring(0, 2))
        End Select
    End Function
    ''' <summary>
    ''' Returns "" when bShortFile is set. Otherwise it returns "GLHistory" plus the company number,
    ''' and if qfunCreateNewSubFolder reports success it returns sqModFullFileName instead.
    ''' </summary>
    Friend Function pfunmodGLGetHistoryFolderName() As String
        pfunmodGLGetHistoryFolderName = ""
        If bShortFile = False Then
            pfunmodGLGetHistoryFolderName = "GLHistory" & imCompanyNumber
            If ModForm.qfunCreateNewSubFolder(pfunmodGLGetHistoryFolderName) Then
                pfunmodGLGetHistoryFolderName = sqModFullFileName
            End If
        End If
    End Function
    ''' <summary>
    ''' With an empty folder, ID 1000 gives "GLHID1000.txt"; otherwise the folder and a backslash
    ''' are put in front of that name.
    ''' </summary>
    Friend Function pfunmodGLGetHistoryFileName(ByVal sID As String) As String
        Dim sDir As String = pfunmodGLGetHistoryFolderName()
        If sDir <> "" Then
            sDir = sDir & "\"
        End If
        pfunmodGLGetHistoryFileName = sDir & "GLHID" & sID & ".txt"
    End Function
    ''' <summary>
    ''' bReverse loads the lines last to first, so the most recently appended postings come first.
    ''' </summary>
    Friend Sub psubmodGLReadHistoryFile(ByVal sID As String, ByVal bReverse As Boolean)
        'sets alLSBOHistoryPH to contents of history file, any order
        alLSBOHistoryPH = New ArrayList
        Dim sFile As String = pfunmodGLGetHistoryFileName(sID)
        Dim alData As New ArrayList
        alData = modDataFunReadAnyFile(sFile, "Reading GL History for ID:" & sID)
        If alData.Count > 0 Then
            If bReverse Then
                For ii As Integer = alData.Count - 1 To 0 Step -1
                    alLSBOHistoryPH.Add(alData(ii))
                Next ii
            Else
                alLSBOHistoryPH.AddRange(alData)
            End If
        End If
    End Sub

	''' <summary>
	''' Appends one cmChar-separated posting line, read as ID, date, amount, description, check
	''' number and offset, by rereading the whole file, adding the line and saving the full list
	''' back. Blank input writes nothing.
	''' </summary>
	Friend Sub psubmodGLSaveOneHistory(ByVal sID As String, ByVal sHistory As String)
		If Trim(sHistory) = "" Then
			Exit Sub
		End If
		psubmodGLReadHistoryFile(sID, False)
		alLSBOHistoryPH.Add(sHistory)
		modDatasubSaveAnyFile(pfunmodGLGetHistoryFileName(sID), "Saving GL History for ID:" & sID, alLSBOHistoryPH, True)
		alLSBOHistoryPH = New ArrayList
	End Sub
    ''' <summary>
    ''' Returns, newest first, the postings whose date falls between sDateBeg and sDateEnd
    ''' inclusive, compared by the modDateYYMM value of each date.
    ''' </summary>
    Friend Function pfunmodGLGetHistoryRange(ByVal sID As String, ByVal sDateBeg As String, ByVal sDateEnd As String) As ArrayList
        psubmodGLReadHistoryFile(sID, True)
        pfunmodGLGetHistoryRange = New ArrayList
        If alLSBOHistoryPH.Count > 0 Then
            For ii As Integer = 0 To alLSBOHistoryPH.Count - 1
                Dim sa As String() = Split(CStr(alLSBOHistoryPH(ii)), cmChar, -1, CompareMethod.Text)
                'check is sa(1) is in range
                If modDateYYMM(sa(1)) < modDateYYMM(sDateBeg) Or modDateYYMM(sa(1)) > modDateYYMM(sDateEnd) Then
                Else
                    pfunmodGLGetHistoryRange.Add(alLSBOHistoryPH(ii))
                End If
            Next ii
        End If
    End Function
    ''' <summary>
    ''' Builds a report page of an account's postings, newest first, and adds debit, credit, net and
    ''' balance figures on the last row of each month.
    ''' </summary>
    Friend Sub psubmodGLDisplayHistory(ByVal sID As String)
        salPage = New ArrayList
        MLV = New ArrayList
        MLVText = ""
        MLVColumns = New ArrayList
        psubmodGLReadHistoryFile(sID, True)

        ' Ten column specs, one for each RD slot from Date to the blank tenth column. They are
        ' joined with cmChar into the sort settings, followed by the column list in sLine.
        RF = Split("L10\R12\L40\L10\L10\R10\R10\R10\R10\R01", "\", -1, CompareMethod.Text)
        ReDim RD(UBound(RF))
        RDReformat = False
        smFormReportViewSortStuff = ""
        For ik As Integer = 0 To 9
            smFormReportViewSortStuff = smFormReportViewSortStuff & RF(ik) & cmChar
        Next ik
        Dim sLine As String = "3,1,2,4,31,32,33,34,35,5"
        smFormReportViewSortStuff = smFormReportViewSortStuff & sLine
        salPage.Add(cmLineOne)
        salPage.Add("Posting History for:" & cmPageNumber)
        MLVText = MLVText & "Posting History for:" & smFeed
        Dim sHeading As String = samRecord(30) & "   " & samRecord(1) & "   Balance:" & samRecord(4)
        salPage.Add(sHeading)
        MLVText = MLVText & sHeading & smFeed
        RD(0) = "Date"
        RD(1) = "Amount"
        RD(2) = "Description"
        RD(3) = "Check#"
        RD(4) = "Offset"
        RD(5) = "Debits"
        RD(6) = "Credits"
        RD(7) = "Net"
        RD(8) = "Balance"
        RD(9) = " "
        salPage.Add("<Underline>")
        salPage.Add(modfunListViewJoin("C"))
        ' Records how many heading lines come before the first data row.
        imTitleLines = salPage.Count + 1
        'add each history month, with subtotals
        Dim dDebit As Double = 0
        Dim dCredit As Double = 0
        Dim dNet As Double = 0
        Dim sMonth As String = ""
        ' The balance starts at the account's current balance and is walked backward one month at
        ' a time, which relies on the newest-first order.
        Dim dBalance As Double = CDbl(samRecord(4))
        Dim ii As Integer
        If alLSBOHistoryPH.Count > 0 Then
            Dim dTotal As Double = 0
            For ii = 0 To alLSBOHistoryPH.Count - 1
                Dim sExp As String() = Split(CStr(alLSBOHistoryPH(ii)), cmChar, -1, CompareMethod.Text)
                If sMonth = "" Then
                    sMonth = sExp(1)
                End If
                RD(0) = ShowAnyDate(sExp(1))
                RD(1) = sExp(2)
                dTotal += CDbl(sExp(2))
                RD(2) = sExp(3)
                RD(3) = sExp(4)
                RD(4) = sExp(5)

                RD(5) = "" 'debit
                RD(6) = "" 'credits
                RD(7) = "" 'net
                RD(8) = "" 'balances
                RD(9) = ""

                Dim bSet As Boolean = False
                ' A month group closes on the last line or when the next line's modDateYYMM
                ' differs; sMonth then moves on to that next month.
                If ii = alLSBOHistoryPH.Count - 1 Then
                    bSet = True
                Else
                    Dim sNext As String() = Split(CStr(alLSBOHistoryPH(ii + 1)), cmChar, -1, CompareMethod.Text)
                    If modDateYYMM(sMonth) <> modDateYYMM(sNext(1)) Then
                        bSet = True
                        sMonth = sNext(1)
                    End If
                End If
                Dim dMove As Double = CDbl(sExp(2))
                ' Negative amounts add to credits and positive ones to debits, so credits display
                ' as negative; zero amounts change neither total.
                If dMove < 0 Then
                    dCredit += dMove
                    dNet += dMove
                ElseIf dMove > 0 Then
                    dDebit += dMove
                    dNet += dMove
                End If
                ' Example: with a balance of 1,000.00, if the newest month holds +300 and -50, its
                ' last row shows 300.00, -50.00, 250.00 and 1,000.00, and the next older month
                ' starts from 750.00.
                If bSet Then
                    RD(5) = Format(dDebit, "#,##0.00")
                    RD(6) = Format(dCredit, "#,##0.00")
                    RD(7) = Format(dNet, "#,##0.00")
                    RD(8) = Format(dBalance, "#,##0.00")
                    dBalance -= dNet
                    dCredit = 0
                    dDebit = 0
                    dNet = 0
                End If
                salPage.Add(modfunListViewJoin("Y"))
                If dMove > 0 Then
                End If
            Next ii
            'Ending Balance
            RD(0) = "Net:"
            ' The total of all postings is compared as formatted text with the Current Balance
            ' field, so the two match only when samRecord(4) uses the same "#,##0.00" form.
            RD(1) = Format(dTotal, "#,##0.00")
            If RD(1) = samRecord(4) Then
                RD(2) = ""
            Else
                RD(2) = "** DOES NOT=BALANCE: " & samRecord(4)
            End If
            RD(3) = ""
            RD(4) = ""
            RD(5) = ""
            RD(6) = ""
            RD(7) = ""
            RD(8) = ""
            RD(9) = ""
            salPage.Add(modfunListViewJoin("Y"))
        End If

        ' Clears the shared list once the page is built.
        alLSBOHistoryPH = New ArrayList
    End Sub
End Module
