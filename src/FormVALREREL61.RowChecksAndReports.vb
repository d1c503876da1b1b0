' Checks one delimited row of pasted asset data and loads it into the shared samRecord array, then
' offers and runs the printable reports built from the list view. pfunIsSamRecordOkayForPPQ splits
' the row and sorts it into a subtotal marker, a skipped line, an error or an OK record. It
' validates the begin date, value, salvage and term or calc-to date, and calls qsubCalcOneRecord
' and qsubUpdateSamRecord only when validation raised no error. Error text builds up in sRTB2.
' psubF2PrintAReport maps the chosen menu index either to psubPrintListView (trial balance or
' records), to the journal, or to psubSTReport, which runs subtotal reports on a background thread
' through psubSTReportThreadStart.
Partial Public Class FormVALREREL61
    Inherits MasterForm

    ''' <summary>
    ''' Report number that psubSTReport stores for the background thread, since the thread entry
    ''' point takes no arguments.
    ''' </summary>
    Private ibSTnumber As Integer
    Private sExtraReportTitle As String

    ''' <summary>
    ''' Error report text built up across rows; each failing row adds a red bold heading followed by
    ''' its messages.
    ''' </summary>
    Private sRTB2 As String
    Private sCodeColumnNames() As String

    ''' <summary>
    ''' Only the counts of these lists are used here; they are copied into samRecord(9) and
    ''' samRecord(10) for each checked row.
    ''' </summary>
    Private alDebit As ArrayList
    Private alCredit As ArrayList

    Private sCellTitle As String

    ''' <summary>
    ''' Unsigned starting value of the current row, kept so the salvage value can be checked against
    ''' it.
    ''' </summary>
    Private dprincipal As Double    '20120501
    Private dsalvage As Double          ' 20120409

    ''' <summary>
    ''' Always returns True; the result is carried in samRecord(1), which ends as SKIP, a subtotal
    ''' code (GT, SC, SD, ST), ERROR or OK. Any error text is appended to sRTB2.
    ''' </summary>
    Private Function pfunIsSamRecordOkayForPPQ(ByVal idorow As Integer, ByVal sRow As String) As Boolean
        Dim sError As String
        ' test sam record that has been read fom file
        sError = ""
        ' Row label starts as the row number, and the first cell is appended to it later, so error
        ' headings can name the row.
        samRecord(30) = idorow
        samRecord(1) = "SKIP"
        ' Sign multiplier: it becomes -1 when the value column is negative, so all calculations
        ' run on the absolute value and the sign is restored at the end.
        Dim dl As Double = 1

        Dim iError As Integer

        Dim sCheck As String
        Try
            ' A row that is empty after removing delimiters stays SKIP and reports nothing.
            If Trim(sRow.Replace(cmChar, "")) = "" Then GoTo SkipIt

            'EXPECT!!!!
            'year or month or ST
            'begin date
            'original value

            'term
            'salvage value
            'calc to date

            'description
            Dim saRow() As String
            saRow = Split(sRow, cmChar, -1, CompareMethod.Text)

            Try
                samRecord(30) &= " " & saRow(0)
            Catch
            End Try

            ' A two-character cell is used whole. A longer one is tested by its first three
            ' characters trimmed, so "SD 100" gives "SD", while "SD100" gives "SD1" and is not
            ' treated as a subtotal.
            sCheck = "" 'test date for gt or subtotal
            If Len(saRow(0)) = 2 Then
                sCheck = UCase(saRow(0))
            ElseIf Len(saRow(0)) > 2 Then
                sCheck = Trim(UCase(saRow(0).Substring(0, 3)))
            End If

            If Len(sCheck) = 2 Then
                Select Case sCheck
                    Case "GT", "SC", "SD", "ST"
                        samRecord(2) = "" 'j/v code
                        samRecord(15) = ""
                        samRecord(1) = sCheck
                        If Len(saRow(0)) > 2 Then
                            ' Text after the two-letter code may hold two codes split by "/".
                            ' Example: "SD 100/200" gives samRecord(2)="100" and
                            ' samRecord(15)="200"; without a "/" the untrimmed remainder stays in
                            ' samRecord(2).
                            samRecord(2) = saRow(0).Substring(2) 'gather j/v code
                            Try
                                Dim xas() As String = Split(samRecord(2), "/", -1, CompareMethod.Text)
                                If UBound(xas) > 0 Then
                                    samRecord(2) = Trim(xas(0))
                                    samRecord(15) = Trim(xas(1))
                                End If
                            Catch
                            End Try
                        End If
                        samRecord(30) = idorow & " " & UCase(sCheck) & " " & saRow(0)
                        samRecord(14) = idorow
                        GoTo SkipIt
                End Select
            End If


            '.............
            ' read records
            '.............
            'error checking

            If UBound(saRow) < 3 Then
                ' Rows with fewer than four columns, or with a blank term column, are skipped
                ' silently rather than reported as errors.
                GoTo SkipIt
            End If
            If Trim(saRow(3)) = "" Then 'blank term
                GoTo SkipIt
            End If

            ' Status is set to ERROR before the checks, so any early failure leaves the record
            ' marked ERROR; it only becomes OK at the end if sError is still empty.
            samRecord(1) = "ERROR"
            samRecord(2) = ""
            samRecord(3) = ""
            samRecord(4) = "0.00"
            samRecord(5) = "0.00"
            ' The calculation mode follows the user selection: "14" gives mode 2, "16" gives mode
            ' 3 (column D read as a calc-to date), and anything else gives mode 1.
            Select Case smUSCchoice
                Case "14"
                    samRecord(6) = "2"
                Case "16"
                    samRecord(6) = "3"
                Case Else
                    samRecord(6) = "1"
            End Select 'user selection 14 or 16
            samRecord(7) = "0"
            samRecord(8) = ""

            samRecord(9) = CStr(alDebit.Count)
            samRecord(10) = CStr(alCredit.Count)
            samRecord(12) = ""
            samRecord(13) = ""

            samRecord(15) = ""
            samRecord(18) = ""
            samRecord(19) = "0.00"
            samRecord(20) = "0"
            samRecord(21) = ""
            samRecord(22) = "0.00"
            samRecord(23) = ""
            samRecord(24) = "0.00"
            samRecord(25) = "0.00"
            samRecord(26) = "0.00"
            samRecord(27) = "0"
            samRecord(28) = "0"
            samRecord(29) = "0"
            dsalvage = 0
            samRecord(3) = modTestDate(saRow(1))
            ' modTestDate signals failure through the shared imError, so the code copies it for
            ' the message and then clears it so later calls start clean.
            iError = imError 'modTestDate reports an error in imError
            If imError <> 0 Then
                imError = 0 '' regardless
                sError &= "Column B Invalid Begin Month Date: " & saRow(1) & smFeed & "   " & modErrorMessage(iError) & smFeed
            Else
                samRecord(3) = ChangeToMDY(samRecord(3))
            End If

            Dim dVal As Double
            dVal = 0 'calc value field
            Try
                ' The cell goes through an implicit conversion to Double; non-numeric text throws
                ' and is caught below. Example: "-500" sets dl=-1 and dVal=500, and samRecord(4)
                ' becomes "500.00" until the sign is restored.
                dVal = CStr(saRow(2))
                If dVal < 0 Then
                    dl *= -1
                    dVal *= dl
                End If
                samRecord(4) = Format(dVal, "#,##0.00")   'starting value
            Catch
                dVal = 0
                sError &= "Column C invalid " & ListView1.Columns(2).Text & ":" & saRow(2) & smFeed
            End Try
            dprincipal = dVal
            dsalvage = 0
            ' Salvage is optional. It falls back to 0 with an error when it is negative, when it
            ' is positive on a negative-value row, or when it exceeds the starting value. A blank
            ' cell is simply ignored.
            If UBound(saRow) > 3 Then
                Dim sSalv As String
                sSalv = Trim(saRow(4))
                If sSalv = "" Then
                    ' ignore
                Else
                    Try
                        dsalvage = CDbl(sSalv)
                        If dsalvage < 0 Then
                            dsalvage = 0
                            sError &= "Column E Invalid Salvage Value: " & sSalv & " can't be negative" & smFeed
                        ElseIf dsalvage > 0 Then
                            If dl < 0 Then
                                dsalvage = 0
                                sError &= "Can't have Column E Salvage Value: " & sSalv & " with negative " & ListView1.Columns(2).Text & smFeed
                            ElseIf dsalvage > dprincipal Then
                                dsalvage = 0
                                sError &= "Column E Salvage Value: " & sSalv & " can't exceed" & ListView1.Columns(2).Text & smFeed
                            End If
                        End If
                    Catch
                        dsalvage = 0
                        sError &= "Column E Invalid Salvage Value: " & sSalv & smFeed
                    End Try
                End If
            End If
            samRecord(5) = Format(dsalvage, "#,##0.00")   '20120410 salvage value


            Select Case samRecord(6)
                Case "3"    'calc to date
                    ' In mode 3 column D is a calc-to date, which must be later than the begin
                    ' date; the term in months is then derived from the two dates.
                    samRecord(12) = modTestDate(saRow(3))
                    iError = imError
                    If imError <> 0 Then
                        imError = 0 ''
                        sError &= "Invalid Calc TO date: " & saRow(3) & smFeed & "   " & modErrorMessage(iError) & smFeed
                    Else
                        samRecord(12) = ChangeToMDY(samRecord(12))
                        samRecord(2) = samRecord(12)
                        'calc to > begindate

                        If modDateYYYY(samRecord(12)) <= modDateYYYY(samRecord(3)) Then

                            sError &= "Calc TO date: " & saRow(3) & " must be greater than " & saRow(1) & "." & smFeed
                        Else
                            dVal = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(12), True), 1)
                            ' When characters 4–5 of the converted begin date are not "01", one
                            ' extra period is added to the computed count.
                            If samRecord(3).Substring(3, 2) <> "01" Then
                                dVal += 1
                            End If
                            samRecord(7) = Format(dVal, "#0") 'term
                        End If
                    End If
                Case Else
                    ' In other modes column D is a numeric term made positive. Terms over 999 are
                    ' reported as errors, but the value is still stored in samRecord(7).
                    Try

                        dVal = CStr(saRow(3))
                        If dVal < 0 Then
                            dVal *= -1
                        End If
                        samRecord(7) = Format(dVal, "#0") 'term
                        samRecord(2) = samRecord(7)
                        If dVal > 999 Then
                            sError &= "Term " & saRow(3) & " can not exceed 999." & smFeed
                        End If
                        ' The end date is derived only when no error has been recorded so far; if
                        ' that derivation fails, samRecord(12) stays blank and no message is
                        ' added.
                        If sError = "" Then
                            Try
                                Dim d As Date = modGetDate(samRecord(3), True)
                                d = modAddTime(d, CInt(samRecord(7)), 1)
                                samRecord(12) = ChangeDateToMDY(d) 'calc to  end date
                            Catch
                            End Try
                        End If
                    Catch
                        dVal = 0
                        sError &= "Invalid Term: " & saRow(3) & smFeed
                    End Try
            End Select


            ' The balance calculation runs only for rows that passed every check. The counter goes
            ' up before the call, so each calculation gets its own number.
            If sError = "" Then
                '.................
                'calculate balance
                '.................

                iCalcCounter += 1 'keep track of calc num
                qsubCalcOneRecord(iCalcCounter)
                If imError = 0 Then
                    qsubUpdateSamRecord()
                    ' Negative-value rows get their sign back on the starting value and on fields
                    ' 24–26 after the calculation, which worked on the absolute value.
                    If dl < 0 Then
                        samRecord(4) = Format(CDbl(samRecord(4)) * dl, "#,##0.00")  'change to negative
                        samRecord(24) = Format(CDbl(samRecord(24)) * dl, "#,##0.00")
                        samRecord(25) = Format(CDbl(samRecord(25)) * dl, "#,##0.00")
                        samRecord(26) = Format(CDbl(samRecord(26)) * dl, "#,##0.00")
                    End If


                    ' Columns F through I, where present, are joined with backslashes into an
                    ' asset type path. Example: "Bldg", "East" gives "Bldg\East".
                    If UBound(saRow) > 4 Then
                        samRecord(13) = saRow(5) 'asset type
                        If UBound(saRow) > 5 Then
                            samRecord(13) &= "\" & saRow(6)
                            If UBound(saRow) > 6 Then
                                samRecord(13) &= "\" & saRow(7)
                                If UBound(saRow) > 7 Then
                                    samRecord(13) &= "\" & saRow(8)
                                End If
                            End If
                        End If
                    End If

                Else
                    imError = 0 ''
                    sError &= "Error detected in calculation routine." & smFeed
                End If
            End If
            If Trim(sError) = "" Then
                samRecord(1) = "OK"
                ' For an OK row, samRecord(2) is overwritten with the first cell (the
                ' description), replacing the term or calc-to date stored there during the checks.
                samRecord(2) = saRow(0) 'description goes in move later

                samRecord(16) = idorow
            End If
        Catch
            sError &= "Unable to calculate this record" & smFeed
        End Try


' All skip paths and normal completion arrive here. Errors are written only for positive row
' numbers, so internal calls made with row 0 or -1 stay silent.
SkipIt:
        'sError if any for this line were returned
        '-----------------------------------------

        If sError <> "" And idorow > 0 Then
            'ie not a -1 or 0
            sRTB2 &= cmRed & cmBold & "ERROR " & cmSplit & "on Row " & samRecord(30) & smFeed
            ' When the header row may have been copied as data, the first copied row's error gets
            ' a hint about the "Copy from row" setting. A non-numeric setting is ignored.
            If Trim(TboxCopyRow.Text) <> "1" Then
                'first row is a header row
                Try
                    'this gives error message to be effective 
                    'for all lines and is easier to interpret
                    Dim irow As Integer
                    irow = CInt(TboxCopyRow.Text)
                    If idorow = irow Then
                        sRTB2 &= "     NOTE: If the first copied row is a column header row, ""Copy from row"" (above) must be set to ""1"" in order for the system to treat as text." & smFeed
                    End If
                Catch
                End Try
            End If
            sRTB2 &= sError
        End If


        Return True

    End Function


    ''' <summary>
    ''' Builds 13 report choices, indexed 0–12: records, trial balance, journal, four code-column
    ''' subtotals, and six date or value subtotals. The selected index is read back from
    ''' smHelpDescription.
    ''' </summary>
    Private Sub psubF2PrintAReport()
        alFormOptionArray = New ArrayList
        With alFormOptionArray
            .Add("Records only.  Enlarged view of current screen with print and sort options")
            .Add("Trial Balance with calculations and subtotals by SD, SC general ledger accounts")
            .Add("Journal Voucher and general ledger posting (Change level of detail using File menu: " & mMenuF6.Text.Replace("&", "") & ")")

            ' Uses code column names 1–4 only, so sCodeColumnNames must have at least five
            ' entries.
            For i As Integer = 1 To 4
                .Add("Records with subtotals by " & sCodeColumnNames(i))
            Next
            .Add("Records with subtotals by " & saFName(3) & " Year")
            .Add("Records with subtotals by " & saFName(3) & " Year and Month")
            .Add("Records with subtotals by " & saFName(7)) 'accumulated value
            .Add("Records with subtotals by " & saFName(28))
            .Add("Records with subtotals by " & saFName(12) & " Year") 'calc to date
            .Add("Records with subtotals by " & saFName(12) & " Year and Month") 'calc to date
        End With
        Dim x As String
        x = smFeed
        x &= "Please double click desired report." & smFeed
        x &= smFeed
        x &= cmChar
        x &= "Report"
        Dim sReport As String = ModForm.qfunOptionBox(Me, x, "Report Selection", "C", "C", "", True)
        Me.Refresh()
        Dim iOption As Integer = -1
        ' "C" means the option box was cancelled; iOption then stays -1 and falls to Case Else,
        ' which only restores the cursor.
        If sReport <> "C" Then
            iOption = smHelpDescription
        End If
        smHelpDescription = ""
        Select Case iOption
            ' Index 1 (trial balance) maps to psubPrintListView(1), and index 0 (records) maps to
            ' psubPrintListView(2).
            Case 1

                ' Each branch moves the graph list aside before reporting and then restores it,
                ' because the list view printing code would otherwise reset it. alGraph ends as a
                ' new list in both outcomes.
                Dim alGraphSaved As New ArrayList 'stop graphs from being reset in listview code
                If alGraph.Count > 0 Then
                    alGraphSaved.AddRange(alGraph)
                    alGraph = New ArrayList
                End If

                psubPrintListView(1)
                imRVWidthReportNumber = 1
                If alGraphSaved.Count > 0 Then
                    alGraph = New ArrayList
                    alGraph.AddRange(alGraphSaved)
                Else
                    alGraph = New ArrayList
                End If

            Case 0

                Dim alGraphSaved As New ArrayList 'stop graphs from being reset in listview code
                If alGraph.Count > 0 Then
                    alGraphSaved.AddRange(alGraph)
                    alGraph = New ArrayList
                End If

                psubPrintListView(2)
                imRVWidthReportNumber = 1
                If alGraphSaved.Count > 0 Then
                    alGraph = New ArrayList
                    alGraph.AddRange(alGraphSaved)
                Else
                    alGraph = New ArrayList
                End If
            Case 2

                Dim alGraphSaved As New ArrayList 'stop graphs from being reset in listview code
                If alGraph.Count > 0 Then
                    alGraphSaved.AddRange(alGraph)
                    alGraph = New ArrayList
                End If


                psubF8PrintJournal()
                imRVWidthReportNumber = 1
                If alGraphSaved.Count > 0 Then
                    alGraph = New ArrayList
                    alGraph.AddRange(alGraphSaved)
                Else
                    alGraph = New ArrayList
                End If

            ' Menu indexes 3–12 become report numbers 1–10 for psubSTReport, and the chosen menu
            ' text becomes the extra report title.
            Case 3 To 12
                Dim alGraphSaved As New ArrayList 'stop graphs from being reset in listview code
                If alGraph.Count > 0 Then
                    alGraphSaved.AddRange(alGraph)
                    alGraph = New ArrayList
                End If

                sExtraReportTitle = alFormOptionArray(iOption)
                psubSTReport(iOption - 2)
                imRVWidthReportNumber = 1
                If alGraphSaved.Count > 0 Then
                    alGraph = New ArrayList
                    alGraph.AddRange(alGraphSaved)
                Else
                    alGraph = New ArrayList
                End If

            Case Else
                ModForm.qsubMoveCursor(alMoveCursorArray)
                Me.Cursor = Cursors.Default

        End Select
        ListView1.Focus()

    End Sub
    ''' <summary>
    ''' Resets the shared report buffers, then builds the title lines in both MLVText and salPage
    ''' before dispatching: option 1 gives the trial balance and option 2 gives the records report.
    ''' The buffers are cleared again afterwards so the next report starts empty.
    ''' </summary>
    Private Sub psubPrintListView(ByVal iOption As Integer)
        bmCancelPBar = False
        salPage = New ArrayList
        alMLVColumnNames = New ArrayList 'column headings
        MLVColumns = New ArrayList  'x locations for print headings for multiple columns
        MLV = New ArrayList 'listview
        MLVText = ""
        MLVText = sCellTitle & smFeed
        MLVText &= "Note: To copy and paste the three calculated columns only, close this screen and use the Copy option on the screen you pasted to." & smFeed
        salPage = New ArrayList
        salPage.Add(cmLineOne)
        salPage.Add(sCellTitle & cmPageNumber)

        ' The title line count starts at 4 and grows by one for each extra note line added to
        ' salPage, so the report viewer knows how many lines form the heading.
        imTitleLines = 4
        If iSecondPeriodMonths > 1 Then
            Dim s As String = "Calculation period spans " & iSecondPeriodMonths & " months.  Accumulated and Book Values are ""as of"" ending month."
            MLVText &= s & smFeed
            salPage.Add(s)
            imTitleLines += 1
        End If
        MLVText &= "Any Salvage Value is included within Book Value" & smFeed
        salPage.Add("Any Salvage Value is included within Book Value")
        imTitleLines += 1
        salPage.Add("<Underline>")
        Select Case iOption
            Case 1
                psubTrialBalance()
            Case 2
                psubRecordsReport()
        End Select

        smFormReportViewSortStuff = ""
        smFormReportViewSalPageStuff = ""
        bmCancelPBar = False
        salPage = New ArrayList
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = ""
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default

    End Sub


    ''' <summary>
    ''' Single-pass loop that copies every list view row into the report buffers, tags subtotal
    ''' lines with a sort prefix, and then opens the report viewer with a second set of column
    ''' formats.
    ''' </summary>
    Private Sub psubTrialBalance()
        qsubDoing(True, "Preparing")

        For i As Integer = 1 To 1
            Dim iUBNum As Integer = 7 'number of fields
            Try
                ReDim RF(7)
                ReDim RD(7)

                RF(0) = "L43"
                RF(1) = "R09"
                RF(2) = "R16"
                RF(3) = "R06"
                RF(4) = "R14"
                RF(5) = "R14"
                RF(6) = "R14"
                RF(7) = "R14"
                ' The column formats depend on samRecord(6), which still holds the mode set by the
                ' most recent row check.
                Select Case samRecord(6)
                    Case "3" 'calc to
                        RF(0) = "L39"
                        RF(3) = "R11"
                        RF(4) = "R18"
                End Select
                Dim c As Integer
                Dim r As Integer
                For c = 0 To iUBNum
                    RD(c) = Trim(ListView1.Columns(c).Text) 'get column headings

                Next
                ' Headings are joined with "C" and data rows with "Y"; only the first eight
                ' columns are copied.
                salPage.Add(modfunListViewJoin("C"))

                For r = 0 To ListView1.Items.Count - 1

                    For c = 0 To 7
                        RD(c) = Trim(ListView1.Items(r).SubItems(c).Text)
                    Next
                    salPage.Add(modfunListViewJoin("Y"))
                    Dim sCell As String
                    sCell = UCase(ListView1.Items(r).SubItems(0).Text) 'account code  

                    If Len(sCell) > 1 Then
                        Dim sCode As String = UCase(sCell.Substring(0, 2)) 'yes get code
                        ' For subtotal rows, the last MLV entry is prefixed with a sort code and
                        ' cmfullRow, based on the first two characters of that entry: SD→1, SC→2,
                        ' GT→3, ST→4.
                        If sCode = "SC" Or sCode = "SD" Or sCode = "ST" Or sCode = "GT" Then
                            'add a change code before it so can sort sd first, GT last and be done with it.


                            sCell = MLV(MLV.Count - 1)
                            Dim sT As String = UCase(sCell.Substring(0, 2))
                            Select Case sT
                                Case "SD" 'last title
                                    MLV(MLV.Count - 1) = "1" & cmfullRow & sCell  'replace it with a code
                                Case "SC"
                                    MLV(MLV.Count - 1) = "2" & cmfullRow & sCell
                                Case "ST"
                                    MLV(MLV.Count - 1) = "4" & cmfullRow & sCell
                                Case "GT"
                                    MLV(MLV.Count - 1) = "3" & cmfullRow & sCell
                            End Select


                        End If
                    End If

                Next


                'now print report

                RF(0) = "L25"
                RF(1) = "R10"
                RF(2) = "R14"
                RF(3) = "R05"
                RF(4) = "R14"
                RF(5) = "R14"
                RF(6) = "R14"
                RF(7) = "R14"

                Select Case samRecord(6)
                    Case "3" 'calc to
                        RF(0) = "L21"
                        RF(3) = "R09"
                End Select
                ' MLVColumns is cleared and the headings are joined again, so the column positions
                ' follow the second format set.
                MLVColumns = New ArrayList    'force dates for reports
                For c = 0 To iUBNum
                    RD(c) = Trim(ListView1.Columns(c).Text) 'get column headings

                Next
                modfunListViewJoin("C")

                ' Printing on open is turned off while the viewer runs with width setting 2; both
                ' settings are restored after the viewer returns.
                Dim bReportPrinter As Boolean = bmReportPrinter
                bmReportPrinter = False 'do not print report viewed
                imRVWidthReportNumber = 2

                qfunOpenAForm(Me, "REPORTVIEW")
                imRVWidthReportNumber = 1
                bmReportPrinter = bReportPrinter

            Catch ex As Exception
                ' Any failure while building or showing the report appears in a message box
                ' instead of propagating.
                Dim s As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                qsubOK(s & qfunPadForBiggerMsgBox(100), "An error occurred")
            End Try
        Next
        imRVWidthReportNumber = 1
        ' After the report, the list view is registered again for font sizing and the fonts are
        ' reapplied.
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()


        qsubDoing(False, "")
    End Sub


    ''' <summary>
    ''' Stores the report number in a field for the thread, then passes the new thread to
    ''' qsubPBarStartoThread together with the progress bar setup.
    ''' </summary>
    Private Sub psubSTReport(ByVal ioption As Integer)

        'begin thread
        ibSTnumber = ioption
        oThread = New System.Threading.Thread(AddressOf psubSTReportThreadStart)
        qsubPBarStartoThread(Me, "Report")
        bmCancelPBar = False
        bmMoreReportsAreComing = False



        imRVWidthReportNumber = 1

        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        Me.Refresh()

    End Sub
    ''' <summary>
    ''' Thread body: it wraps the report work in progress bar begin/end calls. On an exception it
    ''' reports the error and sets the cancel flag. imError is cleared on every exit path.
    ''' </summary>
    Private Sub psubSTReportThreadStart()
        'place call within form and set module where needed

        Try
            qsubPBarBeginoThread(Me)

            imError = 0
            bmCancelPBar = False
            psubSTReportThreadDoit()
            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
            imError = 0
            bmCancelPBar = True
            Exit Sub
        End Try
        imError = 0

    End Sub

End Class
