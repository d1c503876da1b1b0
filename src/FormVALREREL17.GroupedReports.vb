' Builds two reports from almRecords, unpacking each record into samRecord with modUnpack and
' keeping only those whose field 1 is exactly "OK". The grouped report rewrites field 13 into a
' group key chosen by ibSTnumber, repacks the kept records, sorts them through
' modReportingSortWork and opens REPORTVIEW. The records report fills RF and RD to build salPage
' lines, then calls psubDoNewListFormat, which resets MLVColumns and MLV and passes layout codes,
' headers and rows to psubmodListViewCreateICorD. Shared settings such as bmReportPrinter,
' bmLandscape and imRVWidthReportNumber are overridden only while REPORTVIEW opens and are
' restored afterwards.
Partial Public Class FormVALREREL17
    Inherits MasterForm

    ''' <summary>
    ''' Count of backslash-separated code columns added after the 14 fixed columns in
    ''' psubDoNewListFormat; zero or less adds none, and sCodeColumnNames is read from index 1 up to
    ''' this count.
    ''' </summary>
    Private iCodeColumns As Integer

    ''' <summary>
    ''' Builds the grouped report: field 13 of each kept record becomes the key for grouping
    ''' ibSTnumber (1 to 10), the records are sorted on fields 3 then 13, and REPORTVIEW opens
    ''' unless the run was cancelled or nothing was kept.
    ''' </summary>
    Private Sub psubSTReportThreadDoit()
        Dim TempALM As New ArrayList()
        qsubPBar(-1, almRecords.Count, "Building report records ....")
        ' Field 13 is redefined as a 40-wide text column to hold the group key; groupings 7 and 8
        ' switch it to numeric below.
        saFType(13) = "A"
        iaFLen(13) = 40

        Dim l, iST, ixST As Integer
        Dim sSortString, sTypes As String
        iST = ibSTnumber
        ' The key column header follows the grouping: 1 to 4 take a code column name, 5/6 and 9/10
        ' build year and year-month labels from fields 3 and 12, and 7 and 8 reuse the names of
        ' fields 7 and 28; any other value leaves the name unchanged.
        Select Case iST
            Case 1, 2, 3, 4
                saFName(13) = sCodeColumnNames(ibSTnumber)
            Case 5
                saFName(13) = saFName(3) & " Year"
            Case 6
                saFName(13) = saFName(3) & " Year-Month"
            Case 7
                saFName(13) = saFName(7)
                saFType(13) = "N"
            Case 8
                saFName(13) = saFName(28)
                saFType(13) = "N"
            Case 9
                saFName(13) = saFName(12) & " Year"
            Case 10
                saFName(13) = saFName(12) & " Year-Month"
        End Select
        saFName(2) = "Description"  'instead of QuestionText'

        Dim iGoodCount As Integer = 0
        ' Zero-based grouping index, so ibSTnumber 1 selects case 0 below.
        ixST = iST - 1
        For l = 0 To almRecords.Count - 1
            ' Progress and the cancel flag are checked only every 25 records; a cancel stops the
            ' scan and also skips the sort and view below.
            If (l + 1) Mod 25 = 0 Then
                qsubPBar(l + 1, 0, " ")
                If bmCancelPBar Then Exit For
            End If
            modUnpack(almRecords(l))
            Dim bGood As Boolean = True
            Select Case UCase(samRecord(1))
                Case "ST", "GT", "SC", "SD", "SKIP", "ERROR", "NOCALC"
                    bGood = False
            End Select
            ' Only a status of exactly "OK" survives; this test alone already rejects the listed
            ' codes and any other value, including lower-case "ok".
            If samRecord(1) <> "OK" Then bGood = False
            If bGood Then
                iGoodCount += 1
                Select Case ixST
                    Case 0, 1, 2, 3
                        Try
                            ' Takes the segment at ixST, e.g. "A\B\C" with ixST 1 gives "B", while
                            ' ixST 3 gives an empty key because there are only three segments.
                            Dim cut() As String = Split(samRecord(13), "\", -1, CompareMethod.Text)
                            If UBound(cut) >= ixST Then
                                samRecord(13) = cut(ixST)
                            Else
                                samRecord(13) = ""
                            End If
                        Catch
                            samRecord(13) = ""
                        End Try
                    Case 4, 5
                        Dim s37 As String = ""
                        Try
                            ' The year key is field 3 from character 6 on, and the year-month key
                            ' appends its first two characters, so "01/15/2020" gives "2020" and
                            ' "2020-01"; a value shorter than 6 characters throws and leaves the
                            ' key empty.
                            If ixST = 4 Then
                                s37 = samRecord(3).Substring(6)
                            End If
                            If ixST = 5 Then
                                s37 = samRecord(3).Substring(6) & "-" & _
                                    samRecord(3).Substring(0, 2)
                            End If
                        Catch
                            s37 = ""
                        End Try
                        samRecord(13) = s37
                    Case 6, 7
                        Dim s As String = ""
                        Try
                            ' Numeric groupings copy field 7 or field 28 unchanged as the key.
                            If ixST = 6 Then
                                s = samRecord(7)
                            End If
                            If ixST = 7 Then
                                s = samRecord(28)
                            End If
                        Catch
                            s = ""
                        End Try
                        samRecord(13) = s
                    Case 8, 9
                        Dim s As String = ""
                        Try
                            ' Same year and year-month slicing as cases 4 and 5, applied to field
                            ' 12.
                            If ixST = 8 Then
                                s = samRecord(12).Substring(6)
                            End If
                            If ixST = 9 Then
                                s = samRecord(12).Substring(6) & "-" & _
                                    samRecord(12).Substring(0, 2)
                            End If
                        Catch
                            s = ""
                        End Try
                        samRecord(13) = s
                End Select
                ' Only kept records are repacked into TempALM; almRecords is not rewritten here.
                TempALM.Add(modPack())
            End If
        Next
        qsubPBar(almRecords.Count + 1, 0, " ")
        '------------DOC REPORT
        If iGoodCount = 0 Then bmCancelPBar = True
        ' With no kept records the cancel flag was set just above, so neither the sort nor the
        ' view runs; grouping by year-month of field 3 adds field 7 as a third sort key and type
        ' entry.
        sSortString = "3,13"
        sTypes = "13"
        If ixST = 5 Then
            sSortString &= ",7"
            sTypes &= ",7"
        End If

        ' bmMoreReportsAreComing is cleared and cancelling is allowed while modReportingSortWork
        ' runs.
        If Not bmCancelPBar Then
            bmAllowPBarToCancel = True
            bmMoreReportsAreComing = False
            modReportingSortWork(TempALM, sSortString, sTypes, "VALREREL1520CODES", bRecordsAndSubTotals, ListView1.Columns(4).Text, sExtraReportTitle)
        End If

        If Not bmCancelPBar Then
            Dim bRP As Boolean
            Dim bL As Boolean
            ' Printer and landscape flags are saved, forced to landscape screen output with width
            ' number 18 while REPORTVIEW opens, then restored so later reports see the caller's
            ' values.
            bRP = bmReportPrinter
            bL = bmLandscape
            bmLandscape = True
            bmReportPrinter = False
            imRVWidthReportNumber = 18
            Call qfunOpenAForm(FPBarForm, "REPORTVIEW")
            imRVWidthReportNumber = 1
            bmReportPrinter = bRP
            bmLandscape = bL
        End If

        ' Runs whether or not the report was cancelled, so cancel permission is withdrawn and
        ' modReportingClear is called before the next report.
        bmAllowPBarToCancel = False
        modReportingClear()

    End Sub

    ''' <summary>
    ''' Builds the records report: a nine-column salPage listing from RF layout codes and RD text,
    ''' then the full column list from psubDoNewListFormat, then REPORTVIEW; any exception is shown
    ''' in a message box instead of being raised.
    ''' </summary>
    Private Sub psubRecordsReport()
        Dim X As Integer
        qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Assembling ....", 1, almRecords.Count)
        Dim numcolumns As Integer
        Dim s38, s56 As String
        Dim iGoodCount As Integer = 0
        ' Single-pass loop that only wraps the Try block.
        For X = 1 To 1
            numcolumns = 9 - 1
            Try
                ' One layout code per column of the nine-column listing; the cmChar join becomes
                ' smFormReportViewSalPageStuff below.
                ReDim RF(8), RD(8)
                RF(0) = "L06"  '--- L06 or L11'
                RF(1) = "L31"  '--- L31 or L30'
                RF(2) = "R09"  '--- R09 or R07'
                RF(3) = "R18"  '--- R18 or R16'
                RF(4) = "R06"  '--- R06 or R05'
                RF(5) = "R16"  '--- R16 or R15'
                RF(6) = "R16"  '--- R16 or R15'
                RF(7) = "R16"  '--- R16 or R15'
                RF(8) = "R09"
                ' The layout choice reads field 6 of the first kept record. Each
                ' row below is switched on its own field 6.
                Dim iFirst As Integer
                ' If no record has status "OK", the loop ends with the last record unpacked, so
                ' its field 6 still decides the layout.
                For iFirst = 0 To almRecords.Count - 1
                    modUnpack(almRecords(iFirst))
                    If samRecord(1) = "OK" Then Exit For
                Next
                s56 = samRecord(6)
                ' Field 6 equal to "3" narrows column 1 and changes the codes of columns 4 and 8,
                ' whose contents swap in the rows below.
                Select Case s56
                    Case "3"
                        RF(1) = "L27"
                        RF(4) = "R11"
                        RF(8) = "R06"
                End Select


                RD(0) = "Row"
                RD(1) = "Description"  'instead of 1st quest text'
                Dim ii, iib As Integer
                iib = 1        'start column at number 1'
                ' Copies list view headers 1 to 7 into RD(2) to RD(8); RD(4) is reset to "Term" on
                ' each pass, and RD(8) is then replaced by the name of field 7 or 12.
                For ii = iib To iib + 6
                    '-----1234567890123456
                    RD(ii + 1) = Trim(ListView1.Columns(ii).Text)
                    RD(4) = "Term"
                Next
                ' samRecord still holds the record found above, so this header follows the same
                ' field 6 test as the layout.
                If samRecord(6) = "3" Then
                    RD(8) = saFName(7)
                Else
                    RD(8) = saFName(12)
                End If

                ' The header line is added with "C" before any row line added with "Y".
                salPage.Add(modfunListViewJoin("C"))
                smFormReportViewSortStuff = ""
                smFormReportViewSalPageStuff = Join(RF, cmChar)
                smFormReportViewSalPageStuff &= cmChar
                ' Progress is updated on record 0 and every 25th record after it.
                For igo = 0 To almRecords.Count - 1
                    If (igo Mod 25 = 0) Then
                        qsubDoingPBar(qBoxGraph, QBoxPB, 2, "", igo + 1, 1)
                    End If

                    Dim bGood As Boolean = True
                    modUnpack(almRecords(igo))
                    Select Case UCase(samRecord(1))
                        Case "ST", "GT", "SC", "SD", "LD", "SKIP", "ERROR", "NOCALC", "BLANK"
                            bGood = False
                    End Select
                    If samRecord(1) <> "OK" Then bGood = False
                    If bGood Then
                        iGoodCount += 1
                        RD(0) = samRecord(16)       '16
                        RD(1) = samRecord(2)       '0-2 QUESTION TEXT 1
                        RD(2) = ShowAnyDate(samRecord(3))       ''3-4 QUESTION DUE DATE 1
                        RD(3) = samRecord(4) ''4-5 QUESTION TYPE 1
                        ' For field 6 "3" column 4 shows the field 12 date and column 8 shows
                        ' field 7, otherwise the two swap; each row is tested on its own field 6,
                        ' so rows can differ from the header chosen above.
                        If samRecord(6) = "3" Then
                            RD(4) = ShowAnyDate(samRecord(12))
                        Else
                            RD(4) = samRecord(7)        '--- here ----
                        End If
                        RD(5) = samRecord(24)       '24
                        RD(6) = samRecord(25)       '1-2 INSTR 1
                        RD(7) = samRecord(26)       '2-3 HELP 1'
                        If samRecord(6) = "3" Then
                            RD(8) = samRecord(7)  '--- There ---
                        Else
                            RD(8) = ShowAnyDate(samRecord(12))       '---15-16 LAST UPDATE TIMESTAMP'
                        End If

                        salPage.Add(modfunListViewJoin("Y"))
                    End If
                Next
                '*********************************************'
                RF(0) = "L05"   '--- L05 or L04'
                RF(1) = "L25"   '--- L25 or L24'
                RF(2) = "R10"   '--- R10 or R09'
                RF(3) = "R12"   '--- R12 or R11'
                RF(4) = "R05"   '--- R05 or R04'
                RF(5) = "R12"   '--- R12 or R11'
                RF(6) = "R12"   '--- R12 or R11' LAST UPDATE
                RF(7) = "R12"   '--- R12 or R11'
                RF(8) = "R05"   '--- R05 or R04' TO GO

                Select Case s56
                    Case "3"
                        RF(1) = "L21"
                        RF(4) = "R09"
                End Select

                MLVColumns = New ArrayList
                RD(0) = "Row"
                RD(1) = "Description"  'instead of 1st quest text'
                ' numcolumns is 8, so headers 1 to 7 fill RD(2) to RD(8) before RD(8) is replaced.
                For ii = 1 To numcolumns - 1
                    '-----1234567890123456
                    RD(ii + 1) = Trim(ListView1.Columns(ii).Text)
                Next
                RD(8) = "ToGo"
                s38 = modfunListViewJoin("C")
                ' Rebuilds MLVColumns, MLV and smFormReportViewSortStuff, replacing the empty
                ' MLVColumns set above.
                psubDoNewListFormat()
                Dim icount = salPage.Count
                ' The printer flag is turned off with width number 10 only while REPORTVIEW opens,
                ' then restored.
                Dim bReportPrinter As Boolean = bmReportPrinter
                bmReportPrinter = False
                imRVWidthReportNumber = 10
                bmAllowPBarToCancel = True
                Call qfunOpenAForm(Me, "REPORTVIEW")
                imRVWidthReportNumber = 1
                bmReportPrinter = bReportPrinter
            Catch ex As Exception
                Dim Err As String
                ' The message joins the VB Err description with the full exception text.
                Err = Information.Err.Description & smFeed _
                    & smFeed & ex.ToString & smFeed
                qsubOK(Err & qfunPadForBiggerMsgBox(100), "An error occurred")
            End Try
        Next X
        ' Runs after success or a caught error: cancel permission and width are reset, ListView1
        ' fonts are re-sized, the shared report strings are emptied and the progress display gets
        ' step 3.
        bmAllowPBarToCancel = False
        imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        smFormReportViewSalPageStuff = ""
        smFormReportViewSortStuff = ""
        qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 1)
    End Sub

    ''' <summary>
    ''' Describes the full list in three stages, layout codes ("I"), headers ("C"), then one data
    ''' row ("D") per kept record, each with 14 fixed columns plus iCodeColumns code columns.
    ''' </summary>
    Private Sub psubDoNewListFormat()

        qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Assembling columns ....", 1, almRecords.Count)

        MLVColumns = New ArrayList()
        MLV = New ArrayList()
        smFormReportViewSortStuff = ""
        Dim MLVData As New ArrayList()
        Dim numcolumns As Integer = 15 - 1

        Dim H, I As Integer
        ' Fixed column codes: 0 is L05, 1 is L15, 2, 4 and 9 are R10, 12 and 13 are L15, the rest
        ' R15; each is also appended to smFormReportViewSortStuff followed by cmChar.
        For I = 0 To numcolumns - 1
            Select Case I
                Case 0
                    MLVData.Add("L05")
                Case 1
                    MLVData.Add("L15")
                Case 2, 4, 9
                    MLVData.Add("R10")
                Case 12, 13
                    MLVData.Add("L15")
                Case Else
                    MLVData.Add("R15")
            End Select
            smFormReportViewSortStuff &= MLVData(MLVData.Count - 1) & cmChar
        Next
        If iCodeColumns > 0 Then
            For I = 1 To iCodeColumns
                MLVData.Add("L09")
                smFormReportViewSortStuff &= MLVData(MLVData.Count - 1) & cmChar

            Next
        End If
        psubmodListViewCreateICorD(MLVData, "I")
        MLVData = New ArrayList()
        With MLVData
            .Add("Row")
            .Add("Description")  'instead of 1st quest text'
            For I = 1 To 6
                .Add(Trim(ListView1.Columns(I).Text))
            Next
            ' smUSCchoice "16" picks the field 7 name for this header, otherwise field 12, whereas
            ' each row below chooses by its own field 6.
            If smUSCchoice = "16" Then
                .Add(saFName(7))
            Else
                .Add(saFName(12))
            End If
            .Add(saFName(27))
            .Add(saFName(28))
            .Add(saFName(29))
            .Add(saFName(9))
            .Add(saFName(10))
        End With

        If iCodeColumns > 0 Then
            For I = 1 To iCodeColumns
                MLVData.Add(sCodeColumnNames(I))
            Next
        End If
        psubmodListViewCreateICorD(MLVData, "C")

        ' After the layout codes comes one comma-separated number per column: 4,2,3,4, then 3 or
        ' 7, then 4,4,4, then 7 or 3, then 4,4,4,2,2, making 14 entries, plus a 2 for each code
        ' column; the 3 and 7 slots swap with smUSCchoice.
        smFormReportViewSortStuff &= "4,2,3,4,"
        If smUSCchoice = "16" Then
            smFormReportViewSortStuff &= "3,"
        Else
            smFormReportViewSortStuff &= "7,"
        End If
        smFormReportViewSortStuff &= "4,4,4,"
        If smUSCchoice = "16" Then
            smFormReportViewSortStuff &= "7,"
        Else
            smFormReportViewSortStuff &= "3,"
        End If
        smFormReportViewSortStuff &= "4,4,4,2,2"
        If iCodeColumns > 0 Then
            For I = 1 To iCodeColumns
                smFormReportViewSortStuff &= ",2"
            Next
        End If

        For I = 0 To almRecords.Count - 1
            If (I Mod 25 = 0) Then
                qsubDoingPBar(qBoxGraph, QBoxPB, 2, "", I + 1, 1)
            End If

            Dim bGood As Boolean = True
            modUnpack(almRecords(I))
            Select Case UCase(samRecord(1))
                Case "ST", "GT", "SC", "SD", "LD", "SKIP", "ERROR", "NOCALC", "BLANK"
                    bGood = False
            End Select
            If samRecord(1) <> "OK" Then bGood = False
            ' Each row holds 12 record values with the same field 6 swap of columns 4 and 8 as
            ' psubRecordsReport, then fields 27 to 29.
            If bGood Then
                MLVData = New ArrayList
                With MLVData
                    .Add(samRecord(16))       '16
                    .Add(samRecord(2))       '0-2 QUESTION TEXT 1
                    .Add(ShowAnyDate(samRecord(3)))       ''3-4 QUESTION DUE DATE 1
                    .Add(samRecord(4)) ''4-5 QUESTION TYPE 1
                    If samRecord(6) = "3" Then
                        .Add(ShowAnyDate(samRecord(12)))       '--- There ---
                    Else
                        .Add(samRecord(7))        '--- here ----
                    End If
                    .Add(samRecord(24))       '24
                    .Add(samRecord(25))       '1-2 INSTR 1
                    .Add(samRecord(26))       '2-3 HELP 1'
                    If samRecord(6) = "3" Then
                        .Add(samRecord(7))  '--- There ---
                    Else
                        .Add(ShowAnyDate(samRecord(12)))       '---15-16 LAST UPDATE TIMESTAMP'
                    End If
                    .Add(samRecord(27)) 'TO GO
                    .Add(samRecord(28)) 'STERAND
                    .Add(samRecord(29)) 'CTERAND
                End With
                ' Fields 9 and 10 keep only the text before the first smdot; a value without it is
                ' kept whole.
                Dim tmpcut = Split(samRecord(9), smdot, -1, CompareMethod.Text)
                MLVData.Add(tmpcut(0))      '41,42,43,44,45-1 CODE, GROUP NUMBER, PARENT GROUP NUMBER TO FIX DOTTED'
                tmpcut = Split(samRecord(10), smdot, -1, CompareMethod.Text)
                MLVData.Add(tmpcut(0))       '42,43,44,45-NUMBER TO GO and to fix the dot'
                If iCodeColumns > 0 Then
                    ' Field 13 is split on backslashes and padded with empty strings, e.g. with
                    ' three code columns "A\B" gives "A", "B" and ""; extra segments are dropped.
                    Dim ibuMydata = Split(samRecord(13), "\", -1, CompareMethod.Text)
                    For H = 0 To iCodeColumns - 1
                        If H <= UBound(ibuMydata) Then
                            MLVData.Add(ibuMydata(H))  '13-1 Data: FORMAT STATEMENT 1'
                        Else
                            MLVData.Add("")
                        End If
                    Next
                End If
                psubmodListViewCreateICorD(MLVData, "D")
            End If
        Next I

        MLVData = New ArrayList()
    End Sub

End Class
