' Builds the loan screens and printed pages for this module: a field-by-field view of the current
' record, and a remittance posting history table read from a per-record text file. Every builder
' starts fresh lists in salPage, MLV and MLVText, splits column formats into RF, sizes RD to
' match, and then adds one row per modfunListViewJoin call, so RF must be set before RD is filled.
' The history display reads the record's history lines newest first and lays them out one column
' per history, with a running total column. Saving a history line rereads the whole file, appends
' the line and writes it all back. A final dispatcher routes documentation requests by their first
' letter.
Partial Module ModLSBO
    '====================================================================================================

    Friend Sub psubModLSBOGetDescriptionsPH()
        ' Index 0 is a filler so that entries 1 to 30 line up with the history display's row
        ' numbers and with the fields of each split history line. The blank entries are spacer
        ' rows between the three calculation blocks.
        alLSBODescriptionsPH = New ArrayList
        With alLSBODescriptionsPH
            .Add("Filler")
            .Add("Posting Date")
            .Add("Old Paid To Date")
            .Add("Old Balance")
            .Add("Old Unpaid Principal")
            .Add("Old Prepaid Principal")
            .Add("New Paid To Date")
            .Add("Payoff/Paydown Principal")
            .Add("Interest received")
            .Add("Principal received")
            .Add("Total Payment received")
            .Add("New Balance")
            .Add("P&I Payment")
            .Add("Maturity Date")
            .Add(" ")
            .Add("Calculated from")
            .Add("Old Balance - Old(Unpaid+Prepaid)")
            .Add("Accrual Rate")
            .Add("Interest due @ Accrual Rate")
            .Add("plus Old UnpaidInterest+")
            .Add("minus Old PrepaidInterest-")
            .Add("equals Interest Receivable=")
            .Add(" ")
            .Add("Interest received")
            .Add("plus New Unpaid Interest+")
            .Add("minus New Prepaid Interest-")
            .Add("equals Interest Accounted For=")
            .Add(" ")
            .Add("Receivable - Accounted For=")
            .Add("plus Old Disputed+")
            .Add("equals New Disputed=")
        End With
    End Sub
    ''' <summary>
    ''' Blanks every field of samRecord according to its type letter in saFType. Types other than A,
    ''' N, D, R and M keep their old value.
    ''' </summary>
    Friend Sub psubModLSBOzeroSam()
        Dim ix As Integer
            For ix = 1 To moddata.imMaxFields
                Select Case moddata.saFType(ix)
                    Case "A"
                        moddata.samRecord(ix) = ""
                    Case "N"
                        moddata.samRecord(ix) = "0"
                    Case "D"
                        moddata.samRecord(ix) = ""
                    Case "R"
                        moddata.samRecord(ix) = "0.00000"
                    Case "M"
                        moddata.samRecord(ix) = "0.00"
                End Select
            Next ix
            ' Field 30 is cleared last whatever its type, because the views show it as the record
            ' ID.
            moddata.samRecord(30) = ""
    End Sub
    '============================================================================================
    Friend Sub psubModLSBOCreateRecordView()
        '-------------------------------------------------------

        Try
            salPage = New ArrayList
            MLV = New ArrayList : MLVText = ""
            MLVColumns = New ArrayList
            ' Six column formats are defined here, but only the first two columns, field name and
            ' value, are filled below.
            RF = Split("L20\L99\R11\R11\R11\R06", "\", -1, CompareMethod.Text)
            ReDim RD(UBound(RF))
            RDReformat = False
            salPage.Add(cmLineOne)
            salPage.Add("Viewing record ID: " & samRecord(30))
            MLVText = "Viewing record ID: " & samRecord(30) & smFeed
            salPage.Add("<Underline>")
            ' Records how many lines the title block takes, counted after the underline marker has
            ' been added.
            imTitleLines = salPage.Count + 1
            '
            RD(0) = "Field"
            RD(1) = "Value"
            salPage.Add(modfunListViewJoin("C"))
            Dim ix As Integer
                For ix = 1 To moddata.imMaxFields
                    ' Fields whose length is zero are treated as unused and get no row.
                    If moddata.iaFLen(ix) = 0 Then Continue For
                    RD(0) = ix & ") " & moddata.saFName(ix)
                    If moddata.saFType(ix) = "D" Then
                        RD(1) = moddata.ShowAnyDate(moddata.samRecord(ix))
                    Else
                        RD(1) = ModForm.qfunXApp(ix, moddata.samRecord(ix))
                    End If
                    salPage.Add(modfunListViewJoin("Y"))
                Next

        Catch ex As Exception
            salPage.Add("Error building record view: " & ex.Message)
        End Try
        ' This runs even when the Try above failed, because the Catch handles any error.
        bmCancelPBar = False
    End Sub
    '============================================================================================
    Private Sub psubModLSBODoIt(ByVal s1 As String, ByVal s2 As String, ByVal s3 As String, ByVal s4 As String, ByVal s5 As String, ByVal s6 As String)
        ' Writes one six-column history row. When salPage.Count is a multiple of 60, including 0,
        ' the column header is repeated first; for example, at 60 entries the header goes in at
        ' index 60 and the data row at 61.
        If salPage.Count Mod 60 = 0 Then
            RD(0) = "Date" : RD(1) = "Activity" : RD(2) = moddata.saFName(24) : RD(3) = moddata.saFName(25)
            RD(4) = moddata.saFName(26) : RD(5) = "ToGo"

            salPage.Add(modfunListViewJoin("Y"))
            ' The MLV entry added last gets the prefix "1" and cmfullRow.
            Dim imPrevious As Integer = MLV.Count - 1
            Dim smHolder As String = "1" & cmfullRow & MLV(imPrevious)
            MLV(imPrevious) = smHolder
        End If
        RD(0) = s1
        RD(1) = s2
        RD(2) = s3
        RD(3) = s4
        RD(4) = s5
        RD(5) = s6
        salPage.Add(modfunListViewJoin("Y"))
    End Sub
    ''' <summary>
    ''' Gives one of five header lines built from record fields, picked by iwhich. Headers 3 to 5
    ''' start from an empty string, and fields 24 and 34 are passed through ShowAnyDate. Any other
    ''' iwhich returns an empty string.
    ''' </summary>
    Friend Function pfunmodLSBOgetReportHeaders(ByVal iwhich As Integer) As String
        Dim smout As String = ""
        Select Case iwhich
            Case 1
                smout = saShortFName(30) & ": " & moddata.samRecord(30) & "   " & moddata.samRecord(1)
            Case 2
                smout = saShortFName(6) & ": " & moddata.samRecord(6) & "   " & moddata.samRecord(7)
            Case 3
                smout &= saShortFName(24) & ": " & moddata.ShowAnyDate(moddata.samRecord(24))
                smout &= "   " & saShortFName(34) & ": " & moddata.ShowAnyDate(moddata.samRecord(34))
                smout &= "   " & moddata.saFName(25) & ": " & moddata.samRecord(25)
                smout &= "   " & moddata.saFName(21) & ": " & moddata.samRecord(21)
            Case 4
                smout &= moddata.saFName(28) & "=" & moddata.samRecord(28)
                smout &= "   " & moddata.saFName(29) & "=" & moddata.samRecord(29)
            Case 5
                smout &= moddata.saFName(63) & "=" & moddata.samRecord(63)
                smout &= "   " & moddata.saFName(64) & "=" & moddata.samRecord(64)
        End Select
        Return smout
    End Function
    '====================================================================================================
    Friend Function pfunmodLSBOGetFolderNamePH() As String
        Dim smFolderName As String = ""
        ' With bShortFile set, no folder is used, so the history file name has no path.
        If bShortFile Then Return "" '--- don't allow sub-folders
        smFolderName = "LSBOFilesPH" & imCompanyNumber
        ' The result becomes sqModFullFileName only when qfunCreateNewSubFolder returns True.
        ' Otherwise the bare folder name is returned.
        If ModForm.qfunCreateNewSubFolder(smFolderName) Then
            smFolderName = sqModFullFileName
        End If
        Return smFolderName
    End Function
    Friend Function pfunmodLSBOGetFileNamePH(ByVal sID As String) As String
        Dim smFolderName As String = pfunmodLSBOGetFolderNamePH()
        If smFolderName <> "" Then smFolderName &= "\"
        ' For example, with ID 123 and folder X this gives X\PHID123.txt, or PHID123.txt when the
        ' folder name is empty.
        Return smFolderName & "PHID" & sID & ".txt"
    End Function
    ''' <summary>
    ''' Replaces the shared alLSBOHistoryPH with the lines of this ID's history file. With bReverse
    ''' the last line comes first, so the newest history is first. A file with no lines leaves the
    ''' list empty.
    ''' </summary>
    Friend Sub psubmodLSBOReadFilePH(ByVal sID As String, ByVal bReverse As Boolean)
        alLSBOHistoryPH = New ArrayList
        Dim smName As String = pfunmodLSBOGetFileNamePH(sID)
        Dim alHolder As New ArrayList
        alHolder = modDataFunReadAnyFile(smName, "Reading LSBO HistoryPH for ID:" & sID)
        If alHolder.Count > 0 Then
            If bReverse = True Then
                For ix As Integer = alHolder.Count - 1 To 0 Step -1 '--- Reverse order
                    alLSBOHistoryPH.Add(alHolder(ix))
                Next
            Else
                alLSBOHistoryPH.AddRange(alHolder)
            End If
        End If
    End Sub
    Friend Sub psubLSBOSaveOneHistoryPH(ByVal sID As String, ByVal sHistory As String)
        If Trim(sHistory) = "" Then Exit Sub
        ' The existing lines are read in file order so that the new line is appended after the
        ' newest one.
        psubmodLSBOReadFilePH(sID, False) '--- Read in All for this ID 
        alLSBOHistoryPH.Add(sHistory)     '--- Add the new one on end
        modDatasubSaveAnyFile(pfunmodLSBOGetFileNamePH(sID), "Saving LSBO HistoryPH for ID:" & sID, alLSBOHistoryPH, True) '--- Seems appropriate we should add on the end
        ' The list is emptied after saving, so any history a caller had loaded into it is gone.
        alLSBOHistoryPH = New ArrayList
    End Sub
    Friend Sub psubmodLSBODisplayPH()
        '---------------------------------------------------------
        salPage = New ArrayList
        MLV = New ArrayList : MLVText = ""
        MLVColumns = New ArrayList
        psubModLSBOGetDescriptionsPH()
        psubmodLSBOReadFilePH(moddata.samRecord(30), True) '--- Reverse order
        Dim imHistories As Integer = alLSBOHistoryPH.Count
        ' Three fixed columns (Row, Description, RowTotals) are followed by imHistories+3 activity
        ' columns of width 13. Column 3 onward holds one history each.
        Dim smFormat As String = "L5\R34\R18" '--- start off
        For ix As Integer = 1 To imHistories + 3
            smFormat &= "\R13"
        Next ix
        RF = Split(smFormat, "\", -1, CompareMethod.Text)
        ReDim RD(UBound(RF))
        RDReformat = False
        salPage.Add(cmLineOne)
        salPage.Add("Remittance Posting History for:" & cmPageNumber) '--- Always at top of report
        MLVText = MLVText & "Remittance Posting History for:" & smFeed
        salPage.Add(pfunmodLSBOgetReportHeaders(1))
        MLVText = MLVText & pfunmodLSBOgetReportHeaders(1) & smFeed
        salPage.Add(pfunmodLSBOgetReportHeaders(2))
        MLVText = MLVText & pfunmodLSBOgetReportHeaders(2) & smFeed
        salPage.Add(pfunmodLSBOgetReportHeaders(3))
        MLVText = MLVText & pfunmodLSBOgetReportHeaders(3) & smFeed
        salPage.Add(pfunmodLSBOgetReportHeaders(4))
        MLVText = MLVText & pfunmodLSBOgetReportHeaders(4) & smFeed
        salPage.Add(pfunmodLSBOgetReportHeaders(5))
        MLVText = MLVText & pfunmodLSBOgetReportHeaders(5) & smFeed
        salPage.Add("<Underline>")
        imTitleLines = salPage.Count + 1
        '
        RD(0) = "Row" : RD(1) = "Description"
        ' The history columns get the header "Activity", and column 2 is then overwritten with
        ' "RowTotals".
        For ix As Integer = 2 To imHistories + 1
            RD(ix) = "Activity"
        Next ix
        RD(imHistories + 2) = "Activity"
        RD(2) = "RowTotals"
        salPage.Add(modfunListViewJoin("C"))
        '--------------------------------------------------------------------------------
        Dim daCrazy(30) As Double
        For ix As Integer = 1 To 30
            RD(0) = CStr(ix) : RD(1) = alLSBODescriptionsPH(ix)
            If imHistories = 0 Then
                '--- nothing to see here
                If ix = 1 Then RD(2) = "No history" Else RD(2) = ""
            Else
                Try
                    ' Histories are walked from last to first so that ik=0 comes last, which is
                    ' when the finished total is written to RD(2). History ik fills column ik+3,
                    ' so the newest history ends up in column 3.
                    For ik As Integer = imHistories - 1 To 0 Step -1
                        ' Each history line is split on cmChar, and its field ix belongs to
                        ' description row ix.
                        Dim saHolder() As String = Split(alLSBOHistoryPH(ik), cmChar, -1, CompareMethod.Text)
                        RD(ik + 3) = saHolder(ix)
                        Select Case ix
                            Case 6 '--- dont add leave the date alone

                            ' Only these rows are summed. Each field is converted from string to
                            ' Double as it is added.
                            Case 7, 8, 9, 10, 18, 19, 20, 21, 23, 24, 25, 26, 28, 29, 30 '--- all money fields
                                daCrazy(ix) += saHolder(ix)
                                If ik = 0 Then RD(2) = Format(daCrazy(ix), "#,##0.00")
                            Case Else
                                RD(2) = ""
                        End Select
                    Next ik
                Catch
                    ' A field that cannot be converted to a number, or a line with too few fields,
                    ' stops the filling of this row and puts this text in the total column.
                    RD(2) = "Error unpacking"
                End Try
            End If
            salPage.Add(modfunListViewJoin("Y"))
            Select Case ix
                ' Rows 21, 26 and 30 are the "equals" lines. The MLV entry at index ix-1 is given
                ' a "1" prefix, or "2" for row 30, joined with cmfullRow.
                Case 21, 26, 30
                    Dim imPrevious As Integer = ix - 1
                    Dim smHolder As String
                    If ix = 30 Then
                        smHolder = "2" & cmfullRow & MLV(imPrevious)
                    Else
                        smHolder = "1" & cmfullRow & MLV(imPrevious)
                    End If
                    MLV(imPrevious) = smHolder
            End Select
        Next ix
        '--------------------------------------------------------------------------------
        If imHistories > 1 Then imHistories += 1
        ' With more than one history, imHistories has just been raised by one, so this clears
        ' RD(0) through RD(imHistories+1) before the footer row with the ID and name fields is
        ' written.
        For ix As Integer = 0 To imHistories + 1
            RD(ix) = ""
        Next ix
        RD(0) = "ID " & moddata.samRecord(30) : RD(1) = moddata.samRecord(1) & "  " & moddata.samRecord(6)
        salPage.Add(modfunListViewJoin("Y"))
        '--------------------------------------------------------------------------------
        If imHistories > 5 Then
            ' Layouts too wide for one page are rebuilt from a copy of the pages in chunks. Each
            ' chunk repeats the first four split fields of every row and then takes the next block
            ' of fields.
            Dim alZZ As New ArrayList : alZZ.AddRange(salPage)
            salPage = New ArrayList
            ' Copies the title block, which is every line before the column header row.
            For ix As Integer = 0 To imTitleLines - 2
                salPage.Add(alZZ(ix))
            Next
            Dim imZ As Integer = -6
            ' Only the first chunk starts at the column header row. Later chunks start at
            ' imTitleLines and so leave the header out.
            Dim imStartPoint As Integer = imTitleLines - 1
            While imHistories > 0
                Dim dbNumber As Double = 0
                If imHistories > 5 Then dbNumber = 5 Else dbNumber = imHistories
                imZ += 10
                ' Each chunk takes dbNumber*2 split fields. For example, the first chunk takes
                ' fields 4 to 13 and the second takes fields from 14 onward, and a final chunk
                ' with 2 histories left takes fields 14 to 17.
                Dim imTop As Integer = imZ + (dbNumber * 2)
                For ix As Integer = imStartPoint To alZZ.Count - 1
                    Dim smRow As String = ""
                    Dim saFirst() As String = Split(alZZ(ix), LB, -1, CompareMethod.Text)
                    ' imTop is capped at UBound, so the last split field is never copied.
                    If UBound(saFirst) < imTop Then imTop = UBound(saFirst)
                    smRow = saFirst(0) & LB & saFirst(1) & LB & saFirst(2) & LB & saFirst(3)
                    For ikx As Integer = imZ To imTop - 1
                        smRow &= LB & saFirst(ikx)
                    Next ikx
                    ' Each rebuilt row ends with an extra R01 format field.
                    smRow &= LB & "R01" & LB
                    salPage.Add(smRow)
                Next ix
                imStartPoint = imTitleLines
                salPage.Add("<Top>")
                ' Every chunk ends with a "<Top>" marker and uses up five histories. For example,
                ' 7 histories give chunks of 5 and 2.
                imHistories -= 5
            End While
        End If
        '--------------------------------------------------------------------------------
        alLSBOHistoryPH = New ArrayList
    End Sub
    Friend Sub psubmodLSBOClearAll()
        alLSBODescriptionsPH = New ArrayList
        alLSBOHistoryPH = New ArrayList
    End Sub
    Friend Function pfunmodLSBOReadDetailLoansFile() As ArrayList
        Dim alHolder As New ArrayList
        ' Returns the whole content of the detail loans file that modDataFunReadAnyFile reads.
        pfunmodLSBOReadDetailLoansFile = modDataFunReadAnyFile(smLSBODetailLoansFileName, "Read Detail loans")
    End Function
    Friend Sub psubmodLSBOSaveDetailLoansFile(al As ArrayList)
        modDatasubSaveAnyFile(smLSBODetailLoansFileName, "Saving Detail loans", al, True)
    End Sub
    Friend Function pfunModdocLSQ(ByVal sName As String) As String
        ' sName must have at least one character, because Substring(0, 1) throws on an empty
        ' string. An unmatched letter falls through to the "not found" message.
        Dim smLetter As String = sName.Substring(0, 1)
        Select Case smLetter
            Case "C" : Return PfunModLSQDocC(sName)
            Case "D" : Return PfunModLSQDocD(sName)
            Case "E" : Return PfunModLSQDocE(sName)
            Case "F" : Return PfunModLSQDocF(sName)
            Case "H" : Return PfunModLSQDocH(sName)
            Case "M" : Return PfunModLSQDocM(sName)
            Case "R" : Return PfunModLSQDocR(sName)
            Case "S" : Return PfunModLSQDocS(sName)
            Case "T" : Return PfunModDocT(sName)
            Case "U" : Return PfunModDocU(sName)
        End Select
        Return "Documentation " & sName & " for LSBO not found"
    End Function
End Module
