' Turns the schedule shown in ListView1 into three outputs: a printed or report-view schedule,
' data rows for the graph input form, and a copy saved to a file and put on the Clipboard. Each
' routine fills buffers shared with other modules (ModListView's MLV lists, sort and totals
' strings and alGraph, and ModCustomer.salPage) before handing off. Each one resets those buffers
' afterward so the next run starts clean. Printing loads RD with the headers, and then with each
' row's cells, right before each modfunListViewJoin call. Graph rows come from almRecords, one
' record at a time unpacked into samRecord, and alGraph is put back from a saved copy once the
' graph form closes.
Partial Public Class FormVALREREL49
    Inherits MasterForm
    ''' <summary>
    ''' Builds the schedule report: a title block and header line in salPage, then one joined line
    ''' per ListView1 row, then either the report view form or a landscape print run. The progress
    ''' bar opened here with the row count is closed by the call near the end that passes count + 1.
    ''' </summary>
    Private Sub psubPrintListViewThread()
        Dim i1PrintCounter As Integer = ListView1.Items.Count
        qsubPBar(-1, i1PrintCounter, "Formatting " & i1PrintCounter & " rows ....")
        ModListView.alMLVColumnNames = New ArrayList()
        ModListView.MLVColumns = New ArrayList
        ModListView.MLV = New ArrayList
        ModListView.MLVText = ModDocVALREREL.modfunUSCname(ModDocVALREREL.smUSCchoice) & moddata.smFeed
        ModListView.MLVText &= "Calculation, Accumulated and Balances as of " & ListView1.Columns(3).Text & moddata.smFeed
        ModCustomer.salPage = New ArrayList
        ModCustomer.salPage.Add(moddata.cmLineOne)
        ModCustomer.salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
        ' Matches the four title lines salPage holds once the header is joined below: cmLineOne,
        ' the name with page number, "<Underline>" and the column header line.
        imTitleLines = 4
        ModCustomer.salPage.Add("<Underline>") 'underline
        Try
            ' RF holds one format code per column for the twelve columns 0 to 11, and each code is
            ' sent on in smFormReportViewSortStuff followed by cmChar.
            ReDim RF(11)
            ReDim RD(11)
            RF(0) = "L17"
            RF(1) = "R07"
            RF(2) = "R13"
            RF(3) = "R13"
            RF(4) = "R13" 'row from csv file
            RF(5) = "R13"
            RF(6) = "R14" 'amort
            RF(7) = "R14" 'amort
            RF(8) = "R08"
            RF(9) = "R08" 'anual cost
            RF(10) = "R07"
            RF(11) = "R02"
            ModListView.smFormReportViewSortStuff = ""
            ' This first pass fills RD with the column headers so the "C" join produces the header
            ' line, so ListView1 must have at least twelve columns.
            For i1ColIndex As Integer = 0 To 11
                RD(i1ColIndex) = Trim(ListView1.Columns(i1ColIndex).Text)
                ModListView.smFormReportViewSortStuff &= RF(i1ColIndex) & cmChar
            Next
            salPage.Add(modfunListViewJoin("C"))
            Dim s4Sort As String = "9,4,5,8,24,25,26,27,3,22,29,10" '22=customer, 29=product$
            ' The sort field list goes after the twelve format codes, giving one string of codes
            ' followed by the sort fields.
            ModListView.smFormReportViewSortStuff &= s4Sort
            ModListView.smFormReportViewTotals = sScheduleTotalLines

            For i1RowIndex As Integer = 0 To ListView1.Items.Count - 1
                ' Progress updates and the cancel check happen only at rows 25, 50, 75 and so on.
                ' Exit Try leaves the outer Try, skipping the trimming and printing, while the
                ' cleanup after End Try still runs.
                If (i1RowIndex + 1) Mod 25 = 0 Then
                    qsubPBar(i1RowIndex + 1, 0, " ")
                    If bmCancelPBar Then Exit Try
                End If
                ' Each row overwrites RD from slot 0 up to its own subitem count, so a row with
                ' fewer subitems keeps earlier text in its higher slots.
                For i1ColIndex As Integer = 0 To ListView1.Items(i1RowIndex).SubItems.Count - 1
                    RD(i1ColIndex) = Trim(ListView1.Items(i1RowIndex).SubItems(i1ColIndex).Text)
                Next
                salPage.Add(modfunListViewJoin("Y"))
            Next
            Try
                ' Drops the last iAmScheduleTotalLines entries of MLV. For example, with 2 total
                ' lines and 10 entries, entries 10 and 9 go and 8 remain. Nothing is removed when
                ' MLV has that many entries or fewer, and any error here is ignored.
                If iAmScheduleTotalLines > 0 Then
                    If MLV.Count > iAmScheduleTotalLines Then
                        For i1RowIndex As Integer = 0 To iAmScheduleTotalLines - 1
                            MLV.RemoveAt(MLV.Count - 1)
                        Next
                    End If
                End If
            Catch
            End Try

            ' The report is forced to landscape and off the report printer, and the Finally puts
            ' both flags back even if printing throws.
            Dim bSaveReportPrinter As Boolean = ModCustomer.bmReportPrinter
            Dim bSaveLandscape As Boolean = bmLandscape
            bmLandscape = True
            bmReportPrinter = False
            Try
                If bUseReportView Then
                    ' The width number is 10 only while the report view opens. The cancel flag is
                    ' cleared afterward so a later run does not start cancelled.
                    ModListView.imRVWidthReportNumber = 10
                    qfunOpenAForm(moddata.FPBarForm, "REPORTVIEW")
                    ModListView.imRVWidthReportNumber = 1
                    moddata.bmCancelPBar = False
                Else
                    qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
                End If
            Finally
                bmReportPrinter = bSaveReportPrinter
                bmLandscape = bSaveLandscape
            End Try
        Catch ex As Exception
            ' The message shows both Err.Description and the full exception text.
            Dim msg As String = Err.Description & moddata.smFeed & moddata.smFeed & ex.ToString & moddata.smFeed
            qsubOK(msg & qfunPadForBiggerMsgBox(100), "An error occurred")
        End Try
        ' This cleanup runs after success, cancel or error alike. It clears the shared report
        ' strings and lists and resets ListView1's font sizes.
        ModListView.smFormReportViewSortStuff = ""
        ModListView.smFormReportViewTotals = ""
        ModColor.alModColorChangeFontsForTheseForms = New ArrayList
        ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)
        ModColor.psubModColorSetFontSizes()
        qsubPBar(i1PrintCounter + 1, 0, " ") 'close it
        ModListView.alMLVColumnNames = New ArrayList()
        ModListView.MLVColumns = New ArrayList
        ModListView.MLV = New ArrayList
        ' Appending an empty string leaves MLVText as it is, while the lists beside it are
        ' replaced.
        ModListView.MLVText = ModListView.MLVText & ""
        ModCustomer.salPage = New ArrayList
    End Sub
    ''' <summary>
    ''' Builds the graph input rows from almRecords and then opens FormGraphInput modally. The built
    ''' rows are kept after the form closes, so a later call skips the build.
    ''' </summary>
    Private Sub psubF11()
        'From ScheduleLV, the variables are:
        'Maturity Month\Begin Monthe\D/P code\GL Income Acct\GL Expense Acct\Net Income/Expense\GL Liability Acct\GL Asset Acct\Net Liability/Asset\ID Record
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Dim i1 As Integer = 0
        psubInitializealProgressBar()
        ModListView.imGraphInputLV2Highlight = 4
        ' Graph data is built only when alGraph is empty, and later calls reuse it; VALREREL choices
        ' other than 13, 40, 44 and 49 open the graph form with no rows built.
        If ModListView.alGraph.Count = 0 Then
            qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Initializing Graph data ....", 0, almRecords.Count)
            Dim s2 As String = ""
            Dim sUSCname As String = smUSCchoice
            Select Case sUSCname
                ' For these choices alGraph gets one "C" header line, one line per record that is
                ' not skipped, and a closing "T" totals line.
                Case "13", "40", "44", "49" 'thrifty's
                    s2 = "C"
                    '1444ZZZ ID Record should already exist and thus, the program should not get here
                    'NOTE: These titles are duplicated in the psubLV for loop to add more data....
                    s2 &= cmChar & "Maturity Month"
                    s2 &= "\Begin Month"
                    s2 &= "\D/P codes"
                    s2 &= "\GL Income Account"
                    s2 &= "\GL Expense Account"
                    s2 &= "\Net Income/Expense"
                    s2 &= "\GL Liability Account"
                    s2 &= "\GL Asset Account"
                    s2 &= "\Net Liability/Asset"
                    s2 &= "\ID Record"
                    s2 &= "\Coupon Rate"
                    s2 &= "\Coupon Rate, rounded .25"
                    s2 &= "\RH-Row Headger Group"
                    s2 &= "\Group"
                    s2 &= cmChar & "Desc" & cmChar & "Count"
                    ' These eight value headers line up with Group(1) to Group(8) and with the
                    ' eight values written per record.
                    s2 &= cmChar & ListView1.Columns(1).Text
                    Dim sPeriodMonth As String = ListView1.Columns(2).Text.Substring(0, 6)
                    ' With more than one second-period month, the column 2 header is used as is.
                    ' Otherwise its first six characters are followed by " Inc/Exp".
                    If iSecondPeriodMonths > 1 Then
                        s2 &= cmChar & ListView1.Columns(2).Text
                    Else
                        s2 &= cmChar & sPeriodMonth & " Inc/Exp"
                    End If
                    s2 &= cmChar & sPeriodMonth & " Accumulated"
                    s2 &= cmChar & sPeriodMonth & saFName(26)
                    s2 &= cmChar & ListView1.Columns(5).Text
                    s2 &= cmChar & sPeriodMonth & "BookValue"
                    s2 &= cmChar & "$Weighted Coupon Rate"
                    ModListView.alGraph.Add(s2)

                    Dim iiTemp As Integer
                    Dim Group(8) As Double
                    Dim iIndex As Integer

                    For i1 = 0 To almRecords.Count - 1
                        'ACTUAL DATA
                        Dim i2 As Integer = 1
                        ' This loop runs once per record, so Exit Do works as "skip this record".
                        Do While i2 <= 1
                            If (i1 + 1) Mod 50 = 0 Then
                                ModListView.psubmodLVUpdatePbar(2, "", i1, 1)
                            End If
                            moddata.modUnpack(almRecords(i1))
                            If RB9.Checked Then
                                ' With RB9 checked, records whose begin month (field 3) falls
                                ' after sParAmortizeThruDate get no graph line.
                                If (modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate)) Then
                                    Exit Do
                                End If
                            End If
                            s2 = "1" 'scheduleLV - currently not used
                            sPeriodMonth = samRecord(22)
                            ' A nonblank field 31 takes the place of field 22 as the maturity
                            ' month.
                            If Trim(samRecord(31)) <> "" Then sPeriodMonth = Trim(samRecord(31)) 'maturity month in IDLV variables 
                            If sPeriodMonth <> "" Then
                                ' Takes characters 7 to 10 as the year and 1 to 2 as the month,
                                ' then adds the month name, so a nonblank value must be at least
                                ' ten characters long.
                                sPeriodMonth = sPeriodMonth.Substring(6, 4) & "-" & sPeriodMonth.Substring(0, 2) & " " & modFunGetAlphaMonth(sPeriodMonth)
                            Else
                                sPeriodMonth = "<blank value>"
                            End If
                            s2 &= cmChar & sPeriodMonth
                            sPeriodMonth = samRecord(3) ' "Begin Month"
                            If sPeriodMonth <> "" Then
                                sPeriodMonth = sPeriodMonth.Substring(6, 4) & "-" & sPeriodMonth.Substring(0, 2) & " " & modFunGetAlphaMonth(sPeriodMonth)
                            Else
                                sPeriodMonth = "<blank value>"
                            End If
                            s2 &= "\" & sPeriodMonth
                            s2 &= "\" & UCase(samRecord(6)) 'd/p code
                            ' D records fill the income and liability slots with fields 9 and 10.
                            ' Other codes fill the expense and asset slots, and the unused slots
                            ' get "SKIP".
                            If UCase(samRecord(6)) = "D" Then 'd/p code
                                s2 &= "\" & samRecord(9)
                                s2 &= "\SKIP"
                                s2 &= "\Net Income"
                                s2 &= "\" & samRecord(10)
                                s2 &= "\SKIP"
                                s2 &= "\Net Liability"
                            Else
                                s2 &= "\SKIP"
                                s2 &= "\" & samRecord(9)
                                s2 &= "\Net Expense"
                                s2 &= "\SKIP"
                                s2 &= "\" & samRecord(10)
                                s2 &= "\Net Asset"
                            End If
                            s2 &= "\" & samRecord(30)
                            s2 &= "\" & samRecord(1)
                            s2 &= "\"  'RH-Row Header group
                            s2 &= "\" & samRecord(32)
                            s2 &= "\" & samRecord(41)
                            s2 &= cmChar
                            ' Each record puts 1 in the Count column, one field after an empty
                            ' Desc; the totals line puts the number of records graphed there instead.
                            s2 &= cmChar & "1"  'saFName(9)
                            'NOTE THIS DATA WILL HAVE TO BE REPEATED FOR THE UBND(1) LINE TOTALS ABOVE
                            Dim dTemp As Decimal = 1.0
                            ' D records have their converted values negated. For example, field 8
                            ' of "100" is written as "-100.00" and lowers Group(1) by 100.
                            If UCase(samRecord(6)) = "D" Then dTemp = -1
                            iiTemp = 0
                            ' Group here is the local Group(8), not the field of the same name,
                            ' so the running totals start at zero on every build and feed only the
                            ' "T" line.
                            For iIndex = 1 To UBound(Group) 'iIndex = "1" below should start with this number
                                Dim bCONVERT As Boolean = True
                                Select Case iIndex
                                    Case 1 : iiTemp = 8
                                    Case 2 : iiTemp = 24
                                    Case 3 : iiTemp = 25
                                    Case 4 : iiTemp = 26
                                    Case 5 : iiTemp = 42 : bCONVERT = False
                                    Case 6 : iiTemp = 29
                                    Case 7 : iiTemp = 1 : bCONVERT = False
                                    Case 8 : iiTemp = 16 : bCONVERT = False
                                        'saFName(9).  Old saFName(19)
                                End Select
                                ' Indexes 7 and 8 append the field text unformatted and add it to
                                ' the total by implicit conversion.
                                If iIndex = 7 Or iIndex = 8 Then
                                    s2 &= cmChar & samRecord(iiTemp)
                                    Group(iIndex) += samRecord(iiTemp)
                                ElseIf bCONVERT Then
                                    'if iiTemp doesn't reference a number, an error will asue ... 
                                    s2 &= cmChar & Format((CDec(samRecord(iiTemp)) * dTemp), "#,##0.00") 'ACTUAL DATA
                                    Group(iIndex) += CDec(samRecord(iiTemp)) * dTemp
                                Else
                                    s2 &= cmChar & Format(CDec(samRecord(iiTemp)), "#,##0.00") 'ACTUAL DATA
                                    Group(iIndex) += CDec(samRecord(iiTemp))
                                End If
                            Next
                            ModListView.alGraph.Add(s2)
                            i2 += 1
                        Loop
                    Next
                    'Totals
                    s2 = "T" & cmChar & cmChar & cmChar & (ModListView.alGraph.Count - 1)
                    Dim iend As Integer = UBound(Group)
                    For i1 = 1 To iend
                        If i1 = 7 Or i1 = 8 Then
                            ' Totals 7 and 8 keep five decimals without separators, and the rest
                            ' use two decimals with thousands separators.
                            s2 &= cmChar & Format((Group(i1)), "#0.00000")
                        Else
                            s2 &= cmChar & Format((Group(i1)), "#,##0.00")
                        End If
                    Next
                    ModListView.alGraph.Add(s2)
                    ModListView.imGraphInputLV2Highlight = 4
                    ModListView.psubmodLVUpdatePbar(2, "", almRecords.Count, 1) 'cLB2_Active needed to be set to LB1
            End Select
        End If
        qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Opening Graph Input screen ....", 0, 50)
        ' A copy of alGraph is taken so the rows can be put back whatever the graph form does with
        ' the shared list.
        Dim alOldGraph As New ArrayList
        alOldGraph.AddRange(ModListView.alGraph)
        ModListView.bmGraphIsTHRIFTYPstuff = False 'This prevents the VALREREL10 choices from being overwritten
        ModListView.bmGraphisFASBBondsLoans = True 'This forces the customer data set selection
        ModListView.bmGraphCountIsZero = False
        Dim frm As New FormGraphInput
        Try
            frm.ShowDialog(Me)
        Catch ex As Exception
            Dim i1count As Integer = ModListView.alGraph.Count
            Dim sMsg As String = ex.ToString & smFeed
            qsubOK(sMsg & qfunPadForBiggerMsgBox(100), "An error occurred")
        Finally
            ' Runs even when the graph form throws. It disposes the form, hides the progress box,
            ' flips the two mode flags back and restores alGraph from the copy.
            frm.Dispose()
            qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100)
            qBoxGraph.Visible = False
            ModListView.bmGraphisFASBBondsLoans = False
            ModListView.bmGraphIsTHRIFTYPstuff = True
            Try
                ModListView.alGraph = New ArrayList
                ModListView.alGraph.AddRange(alOldGraph)
            Catch
                LabelF6.Visible = False
            End Try
            smHelpDescription = ""
            imError = 0
        End Try
        Try
            ' Closing the progress bar list is best-effort, and any error here is ignored.
            ModListView.psubmodLVUpdatePbar(3, "", 0, 0)
            ModListView.alProgressBar = New ArrayList
        Catch
        End Try
        ' After the graph, the width number, ListView1 font sizes, cursor position and cursor are
        ' reset.
        ModListView.imRVWidthReportNumber = 1
        ModColor.alModColorChangeFontsForTheseForms = New ArrayList
        ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)
        ModColor.psubModColorSetFontSizes()
        qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Asks whether to copy the schedule as shown or with rows and columns switched, then saves the
    ''' lines to smUSCcopyfile, loads the Clipboard from that file and reports the line count.
    ''' </summary>
    Private Sub psubCopyListView()
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Dim s2 As String
        s2 = "The report can be copied in its current format or columns and rows can be switched." & smFeed
        s2 &= smFeed
        s2 &= "Yes = Current format" & smFeed
        s2 &= "No  = Switch columns and rows" & smFeed
        s2 &= smFeed
        Dim s1 As String = qfunMsgBox(s2, "Output format?", "YNC", "Y", "")
        Me.Refresh()
        ' Cancel does nothing here but still reaches the cleanup below.
        If s1 = "C" Then 'Format("YNC") button C CANCEL 
        Else
            qsubDoing(True, "Copying schedule")
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            salPage = New ArrayList
            If s1 = "Y" Then
                salPage = ModListView.modfunListViewCopyRegular(ListView1, False)
            Else
                salPage = ModListView.modfunListViewCopySwitch(ListView1, 2, False)
            End If
            ' bLVwasCopied is set only when ListView1 holds more than 30 items.
            If ListView1.Items.Count > 30 Then bLVwasCopied = True Else bLVwasCopied = False
            Try
                ' The file is written first, because the Clipboard is loaded from that saved file.
                moddata.modDatasubSaveAnyFileNew(ModDocVALREREL.smUSCcopyfile, "Schedule", salPage, True)
                qsubSetDataObjectFromAFile(smUSCcopyfile)
                ' The count reported is the number of lines in salPage, not ListView1's item
                ' count.
                Dim i1 As Integer = salPage.Count
                s2 = i1 & moddata.modfunPlural(i1, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed
                s2 &= smFeed
                s2 &= "The same data was also saved in this tab delimited file:" & smFeed
                s2 &= moddata.ModdataFunGetOurFolderPathAndFileName(smUSCcopyfile) & smFeed
                s2 &= smFeed
                s2 &= smFeed
                qsubOK(s2 & qfunPadForBiggerMsgBox(100), "Copy complete")
            Catch ex As Exception
                Dim msg As String = Err.Description & moddata.smFeed & moddata.smFeed & ex.ToString & moddata.smFeed
                qsubOK(msg & qfunPadForBiggerMsgBox(100), "An error occurred")
            End Try
            qsubDoing(False, "")
        End If
        ' salPage is emptied on every path, including cancel and error.
        salPage = New ArrayList
        ' The list takes the keyboard back from the copy's question and note, so F8 and F3 are heard again.
        ListView1.Focus()
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
End Class
