' Turns the main list view into printable page lines or a report view, and builds the row data for
' the graph input screen. psubPrintListView records the report-view choice and hands a new thread
' to qsubPBarStartoThread; the thread body, psubPrintListViewThread, copies every list view row
' into salPage and then either prints or opens the report view. Shared module-level lists and
' flags (salPage, MLV, the sort and totals strings, the landscape and printer flags) are set for
' that run and cleared afterwards, unless bDoingPDF keeps salPage. psubF11 fills alGraph once with
' a header row, one row per record and a totals row, then shows FormGraphInput modally and puts
' the cached rows back afterwards.
Partial Public Class FormVALREREL40Omnibus : Inherits MasterForm

#Region " Windows Form Designer generated code "

    Friend WithEvents LabelF6 As Label

#End Region

#Region " do ListView print "

    ''' <summary>
    ''' When True, the thread also skips qsubPrintDocument and the report view form, so the page
    ''' lines it built are left for the caller.
    ''' </summary>
    Dim bDoingPDF As Boolean ' dont clear the Page array if doing pdf.

    ''' <summary>
    ''' Copied from the parameter because the thread start method takes no arguments and reads this
    ''' field to pick between printing and the report view.
    ''' </summary>
    Dim bUseReportView As Boolean
    ''' <summary>
    ''' Everything after qsubPBarStartoThread runs once that call returns, resetting fonts, the
    ''' report width number and the cursor for the form.
    ''' </summary>
    Private Sub psubPrintListView(ByVal buseRV As Boolean)

        bUseReportView = buseRV
        Me.Cursor = Cursors.WaitCursor
        bmCancelPBar = False
        oThread = New Threading.Thread(AddressOf psubPrintListViewThreadStart)
        qsubPBarStartoThread(Me, "Printing")

        imRVWidthReportNumber = 1
        ' 25AD: create print format for using main list view.
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        If bDoingPDF = False Then salPage = New ArrayList

        bmCancelPBar = False
        qsubDoing(False, "")

        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Thread entry point; any exception is routed to qsubThreadExError instead of escaping the
    ''' thread, and imError is zeroed on both paths.
    ''' </summary>
    Private Sub psubPrintListViewThreadStart()
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            psubPrintListViewThread()
            qsubPBarEndoThread()
        Catch Exception As Exception
            qsubThreadExError(Exception.Message, Exception.ToString)
        End Try
        imError = 0
    End Sub

    ''' <summary>
    ''' Requires ListView1 to have at least 13 columns and every item at least 13 subitems, because
    ''' RF and RD are indexed 0 to 12 against them.
    ''' </summary>
    Private Sub psubPrintListViewThread()

        Dim iMax As Integer = ListView1.Items.Count
        qsubPBar(-1, iMax, "Formatting " & iMax & " rows ....")

        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList

        ' The heading text reuses the column 3 header as the "as of" label.
        MLVText = modfunUSCname(smUSCchoice) & smFeed


        MLVText = MLVText & "Calculation, Accumulated and Balances as of " & ListView1.Columns(3).Text & smFeed

        salPage = New ArrayList
        salPage.Add(cmLineOne)
        salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
        ' Four title lines: cmLineOne, the name with page number, the underline marker and the
        ' column heading line added after the loop below.
        imTitleLines = 4
        salPage.Add("<Underline>")

        Try

            ' RF holds one format code per column and RD the current row's cell texts;
            ' modfunListViewJoin is called right after RD is filled each time, with "C" for the
            ' heading and "Y" for data rows.
            ReDim RF(12)
            ReDim RD(12)
            RF(0) = "L17"
            RF(1) = "R07"
            RF(2) = "R13"
            RF(3) = "R12"
            RF(4) = "R13"
            RF(5) = "R13"
            RF(6) = "R13"
            RF(7) = "R13"
            RF(8) = "R08"
            RF(9) = "R08"
            RF(10) = "R07"
            RF(11) = "R02"
            RF(12) = "R05"

            smFormReportViewSortStuff = ""

            ' Each format code is followed by cmChar, and the 13 widths are appended after the
            ' last one, so the codes and widths line up column for column.
            For i As Integer = 0 To UBound(RF)
                RD(i) = Trim(ListView1.Columns(i).Text)
                smFormReportViewSortStuff = smFormReportViewSortStuff & RF(i) & cmChar
            Next i

            salPage.Add(modfunListViewJoin("C"))

            Dim RFwidths As String = "30,4,4,4,4,4,4,4,3,3,4,30,12"
            smFormReportViewSortStuff &= RFwidths

            smFormReportViewTotals = sScheduleTotalLines

            ' Progress is reported on every 25th row (rows 25, 50, 75 ...), and cancel is checked
            ' only then; Exit Try skips the remaining rows and all printing but still runs the
            ' cleanup after the outer Try.
            For i As Integer = 0 To ListView1.Items.Count - 1
                If (i + 1) Mod 25 = 0 Then
                    qsubPBar(i + 1, 0, " ")
                    If bmCancelPBar = True Then Exit Try
                End If

                For j As Integer = 0 To UBound(RD)
                    RD(j) = Trim(ListView1.Items(i).SubItems(j).Text)
                Next j

                salPage.Add(modfunListViewJoin("Y"))


            Next i

            ' Drops that many entries from the end of MLV; if MLV holds fewer, RemoveAt throws and
            ' the outer Catch shows the message box.
            If iAmScheduleTotalLines > 0 Then
                For i As Integer = 1 To iAmScheduleTotalLines
                    MLV.RemoveAt(MLV.Count - 1)
                Next
            End If

            ' Landscape and the report-printer flag are forced for this output only; the Finally
            ' below puts the caller's values back even if printing throws.
            Dim bPreviousReportPrinter As Boolean = bmReportPrinter
            Dim bPreviousLandscape As Boolean = bmLandscape

            bmLandscape = True
            bmReportPrinter = False

            Try
                If bUseReportView = False Then
                    ' do PDF.
                    If bDoingPDF = False Then
                        qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
                    End If
                Else
                    ' The width number stays 10 only while the report view form is open and
                    ' returns to 1 afterwards.
                    imRVWidthReportNumber = 10
                    bmAllowPBarToCancel = True
                    ' Thirteen letters, one per column, in the same order as RF.
                    smPopulateExcelWithColorColumnFormats = "A,R,M,M,M,M,M,M,D,D,R,A,N"

                    If bDoingPDF = False Then qfunOpenAForm(FPBarForm, "REPORTVIEW")

                    imRVWidthReportNumber = 1
                    bmCancelPBar = False
                End If
            Finally
                bmReportPrinter = bPreviousReportPrinter
                bmLandscape = bPreviousLandscape
            End Try

        Catch Exception As Exception
            Dim q As String = Err.Description & smFeed & smFeed & Exception.ToString & smFeed
            qsubOK(q & qfunPadForBiggerMsgBox(200), "An error occurred")
        End Try

        ' Cleanup runs after success, cancel or a caught error, so the next print starts from
        ' empty shared lists.
        bmAllowPBarToCancel = False
        smFormReportViewSortStuff = ""
        smFormReportViewTotals = ""

        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        qsubPBar(iMax + 1, 0, " ")
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = MLVText & ""

        If bDoingPDF = False Then salPage = New ArrayList

    End Sub

    ''' <summary>
    ''' alGraph is built only when empty, so later calls reuse the cached rows; for USC choices
    ''' other than "13" or "40" it stays empty and the graph input screen still opens.
    ''' </summary>
    Private Sub psubF11()

        Me.Cursor = Cursors.WaitCursor
        Dim irow As Integer = 0
        psubInitializealProgressBar()

        imGraphInputLV2Highlight = 4

        If alGraph.Count = 0 Then

            qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Initializing Graph data ....", 0, almRecords.Count)


            ' Header row: "C", then 14 backslash-separated category labels, then "Desc", "Count"
            ' and eight value titles, matching val(1) to val(8) below.
            Dim sPlug As String = ""
            Select Case smUSCchoice
                Case "13", "40"
                    sPlug = "C"
                    sPlug = sPlug & cmChar & saShortFName(22) & " Month"
                    sPlug = sPlug & "\" & saShortFName(3) & " Month"
                    sPlug = sPlug & "\Discount/Premium codes"
                    sPlug = sPlug & "\GL Income Account"
                    sPlug = sPlug & "\GL Expense Account"
                    sPlug = sPlug & "\Net Income/Expense"
                    sPlug = sPlug & "\GL Liability Account"
                    sPlug = sPlug & "\GL Asset Account"
                    sPlug = sPlug & "\Net Liability/Asset"
                    sPlug = sPlug & "\" & saShortFName(30)
                    sPlug = sPlug & "\Rate"
                    sPlug = sPlug & "\Effective (EIR) Rate"
                    sPlug = sPlug & "\Rate"
                    sPlug = sPlug & "\Effective (EIR) Rate, rounded .25"
                    sPlug = sPlug & cmChar & "Desc" & cmChar & "Count"
                    sPlug = sPlug & cmChar & ListView1.Columns(2).Text

                    Dim s As String = ListView1.Columns(3).Text
                    ' With more than one month in the second period the column 3 header is used as
                    ' it is; otherwise " Income/Expense" is appended to it.
                    If iSecondPeriodMonths > 1 Then sPlug = sPlug & cmChar & ListView1.Columns(3).Text Else sPlug = sPlug & cmChar & s & " Income/Expense"
                    sPlug = sPlug & cmChar & s & " Accumulated"
                    sPlug = sPlug & cmChar & s & " Deferral Balance"
                    sPlug = sPlug & cmChar & s & " " & ListView1.Columns(6).Text
                    sPlug = sPlug & cmChar & s & " Carrying Amount"
                    sPlug = sPlug & cmChar & "$Weighted Rate"
                    sPlug = sPlug & cmChar & "$Weighted EIR"

                    alGraph.Add(sPlug)

                    Dim val(8) As Double
                    For irow = 0 To almRecords.Count - 1

                        If (irow + 1) Mod 50 = 0 Then psubmodLVUpdatePbar(2, "", irow, 1)
                        modUnpack(almRecords(irow))

                        ' Data rows start with "1"; each carries 14 backslash-separated categories
                        ' in the same order as the header labels.
                        sPlug = "1"
                        Dim sFirst As String = samRecord(22)
                        ' Expects at least 10 characters laid out as MM?DD?YYYY, so "MM/DD/YYYY"
                        ' becomes "YYYY-MM" plus the month name; a non-empty shorter value throws.
                        If sFirst <> "" Then sFirst = sFirst.Substring(6, 4) & "-" & sFirst.Substring(0, 2) & " " & modFunGetAlphaMonth(sFirst) Else sFirst = "<blank value>"

                        sPlug = sPlug & cmChar & sFirst
                        Dim sPresent As String = samRecord(3)
                        If sPresent <> "" Then sPresent = sPresent.Substring(6, 4) & "-" & sPresent.Substring(0, 2) & " " & modFunGetAlphaMonth(sPresent) Else sPresent = "<blank value>"

                        sPlug = sPlug & "\" & sPresent
                        sPlug = sPlug & "\" & UCase(samRecord(6))
                        ' Code "D" places field 9 under income and field 10 under liability, with
                        ' SKIP in the expense and asset slots; any other code does the reverse.
                        If UCase(samRecord(6)) = "D" Then

                            sPlug = sPlug & "\" & samRecord(9)
                            sPlug = sPlug & "\" & "SKIP"
                            sPlug = sPlug & "\" & "Net Income"
                            sPlug = sPlug & "\" & samRecord(10)
                            sPlug = sPlug & "\" & "SKIP"
                            sPlug = sPlug & "\" & "Net Liability"

                        Else

                            sPlug = sPlug & "\" & "SKIP"
                            sPlug = sPlug & "\" & samRecord(9)
                            sPlug = sPlug & "\" & "Net Expense"
                            sPlug = sPlug & "\" & "SKIP"
                            sPlug = sPlug & "\" & samRecord(10)
                            sPlug = sPlug & "\" & "Net Asset"

                        End If
                        sPlug = sPlug & "\" & samRecord(30)
                        sPlug = sPlug & "\" & samRecord(1)
                        sPlug = sPlug & "\" & samRecord(16)
                        sPlug = sPlug & "\" & ""
                        sPlug = sPlug & "\" & ""

                        ' An empty Desc field, then a count of 1 for this record.
                        sPlug = sPlug & cmChar
                        sPlug = sPlug & cmChar & "1"

                        Dim dMultiplyer As Decimal = 1
                        ' For "D" records the multiplied amounts are negated, e.g. a net amount
                        ' "100" in column 8 is written as "-100.00" and adds -100 to val(1).
                        If UCase(samRecord(6)) = "D" Then dMultiplyer = -1
                        Dim bMultiply As Boolean
                        Dim iColumn As Integer = 0
                        For i As Integer = 1 To UBound(val)
                            bMultiply = True

                            Select Case i
                                Case 1 : iColumn = 8 'iCalColumnNetAmount
                                Case 2 : iColumn = 24 'iCalColumExpense
                                Case 3 : iColumn = 25 'iCalColumnExpenseAccrual
                                Case 4 : iColumn = 26 'iCalColumnExpensePrepaid
                                Case 5 : iColumn = 2 'iCalColumnDiscPrem
                                    bMultiply = False
                                Case 6 : iColumn = 29 'iCalColumnBeginBalance
                                Case 7 : iColumn = 1 'iCalColumnCarryingAmount
                                    bMultiply = False
                                Case 8 : iColumn = 16 'iCalColumnRate
                                    bMultiply = False
                            End Select
                            ' Carrying amount and rate are appended as raw text and summed without
                            ' the sign change or formatting.
                            If i = 7 OrElse i = 8 Then
                                sPlug = sPlug & cmChar & samRecord(iColumn)
                                val(i) += samRecord(iColumn)
                                Continue For
                            End If
                            If bMultiply = True Then
                                sPlug = sPlug & cmChar & Format((CDec(samRecord(iColumn)) * dMultiplyer), "#,##0.00")
                                val(i) += CDec(samRecord(iColumn)) * dMultiplyer
                            Else
                                sPlug = sPlug & cmChar & Format(CDec(samRecord(iColumn)), "#,##0.00")
                                val(i) += CDec(samRecord(iColumn))
                            End If
                        Next i
                        alGraph.Add(sPlug)
                    Next irow
                    ' Totals row: "T", two empty fields for categories and Desc, the record count,
                    ' then the eight sums, with carrying amount and rate shown to five decimals.
                    sPlug = "T" & cmChar & cmChar & cmChar & almRecords.Count
                    For pix As Integer = 1 To UBound(val)
                        If pix = 7 OrElse pix = 8 Then
                            sPlug = sPlug & cmChar & Format(val(pix), "#0.00000")
                            Continue For
                        End If
                        sPlug = sPlug & cmChar & Format(val(pix), "#,##0.00")
                    Next pix
                    alGraph.Add(sPlug)
                    imGraphInputLV2Highlight = 4

                    psubmodLVUpdatePbar(2, "", almRecords.Count, 1)

            End Select
        End If

        qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Opening Graph Input screen ....", 0, 50)
        ' Snapshot of the cached rows, taken before the dialog opens.
        Dim al As New ArrayList
        al.AddRange(alGraph)

        bmGraphIsTHRIFTYPstuff = False
        bmGraphisFASBBondsLoans = True
        bmGraphCountIsZero = False

        Dim Form As FormGraphInput = New FormGraphInput
        Try
            Form.ShowDialog(Me)
        Catch ex As Exception
            Dim iNumRows As Integer = alGraph.Count

            Dim e As String = ex.ToString & smFeed
            qsubOK(e & qfunPadForBiggerMsgBox(200), "An error occurred")
        Finally
            ' Runs whether or not the dialog throws: the form is disposed, the progress box
            ' hidden, both graph flags set back, and alGraph rebuilt from the snapshot, so any
            ' change made to it while the dialog was open is replaced.
            Form.Dispose()
            qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100)
            qBoxGraph.Visible = False
            bmGraphisFASBBondsLoans = False
            bmGraphIsTHRIFTYPstuff = True
            Try
                alGraph = New ArrayList
                alGraph.AddRange(al)
            Catch
                ' Hides the F6 label if rebuilding alGraph fails.
                LabelF6.Visible = False
            End Try
            smHelpDescription = ""
            imError = 0
        End Try

        Try
            ' Clearing the progress bar list is allowed to fail silently.
            psubmodLVUpdatePbar(3, "", 0, 0)
            alProgressBar = New ArrayList
        Catch : End Try

        imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        qsubMoveCursor(alMoveCursorArray)

        Me.Cursor = Cursors.Default

    End Sub

#End Region

End Class
