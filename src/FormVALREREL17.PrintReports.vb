' Builds the printed reports for this form and supplies per-record helpers used while report rows
' are produced. The F2 menu fills alFormOptionArray with report choices and reads back the chosen
' index. It then sends control to one of four report builders: a records listing, a trial balance,
' a journal voucher, or a subtotal report. Around each report, alGraph is set aside and restored
' afterward. The trial balance copies ListView1 rows into RD, joins them into salPage and MLV, and
' opens the report view. The helpers work on the shared samRecord array: one reverses a cancelled
' record's amounts, and others add percentage and column text driven by the bCanceled and
' bTermCouldBeExcelColumnLetter flags.
Partial Public Class FormVALREREL17
    Inherits MasterForm

    ''' <summary>
    ''' Read only by the journal voucher choice, and only together with a non-empty
    ''' alCancellationRecords.
    ''' </summary>
    Dim bCancellationsFileShouldExist As Boolean
    ''' <summary>
    ''' Only its Count is consulted here, to block a journal voucher over a multi-month period.
    ''' </summary>
    Dim alCancellationRecords As New ArrayList
    ''' <summary>
    ''' When True, pfunReverseCancellationAmount reverses the record and pfunTackOnPercentage
    ''' returns no text.
    ''' </summary>
    Dim bCanceled As Boolean
    ''' <summary>
    ''' Chooses whether a cancellation amount is returned as this period's reversal or parked in
    ''' dCancellationPriorAmountSubroutine.
    ''' </summary>
    Dim bCanceledThisMonth As Boolean
    ''' <summary>
    ''' Cleared on every call to pfunReverseCancellationAmount, so it only holds the reversal of a
    ''' record cancelled in an earlier month.
    ''' </summary>
    Private dCancellationPriorAmountSubroutine As Double
    ''' <summary>
    ''' Used as the first line of MLVText and, with cmPageNumber appended, as the repeating page
    ''' title.
    ''' </summary>
    Private sCellTitle As String
    ''' <summary>
    ''' Its Text, with "&amp;" removed, is put into the journal voucher option, so it must be
    ''' assigned before the F2 menu is built.
    ''' </summary>
    Private mMenuF6 As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Refreshes samRecord first and returns 0 for a record that is not cancelled. For a cancelled
    ''' record, it takes column 24 out of 25 and then zeroes 24 and 26. Example: 24=300, 25=1000,
    ''' 26=700, dneg=-1, cancelled this month: 25 becomes 700.00 and the function returns -1000.
    ''' </summary>
    Private Function pfunReverseCancellationAmount(ByVal dneg As Double, ByVal scanceldate As String) As Double

        'Param dneg:  1 = Original data, -1 = Reversing amounts
        '  which at this point in the code has already been flipped if this record cancelled.

        qsubUpdateSamRecord()
        Dim dcancelrecordamount As Double = 0.0
        ' Reset before the early return so a value left by the previous record cannot carry over.
        dCancellationPriorAmountSubroutine = 0.0

        If Not bCanceled Then
            Return dcancelrecordamount
        End If
        ' Must run while column 24 still holds its amount; it is zeroed below.
        samRecord(25) = Format(CDbl(samRecord(25)) - CDbl(samRecord(24)), "#,##0.00")
        If bCanceledThisMonth Then
            dcancelrecordamount = CDbl(samRecord(24)) + CDbl(samRecord(26))
            dcancelrecordamount *= dneg
        Else
            ' For an earlier-month cancellation the function itself returns 0, and the amount is
            ' only available through this field.
            dCancellationPriorAmountSubroutine = CDbl(samRecord(24)) + CDbl(samRecord(26))
            dCancellationPriorAmountSubroutine *= dneg
        End If
        samRecord(24) = "0.00" 'Accumulated to Date
        samRecord(26) = "0.00" 'Final Book Value
        Return dcancelrecordamount
    End Function
    ''' <summary>
    ''' Appends the percentage column letter from samRecord(11) only when the term may name a
    ''' spreadsheet column and that cell is not empty. Otherwise the term comes back unchanged.
    ''' </summary>
    Private Function pfunDisplayTerm(ByVal sTerm As String) As String
        If bTermCouldBeExcelColumnLetter Then
            If Not samRecord(11) = "" Then
                sTerm = sTerm & "  %Column " & samRecord(11)

            End If
        End If
        Return sTerm
    End Function
    ''' <summary>
    ''' Only when this is True does pfunOkayToDoABigReport ask before a report of more than 10,000
    ''' records.
    ''' </summary>
    Dim bAlwaysDoTotalsOnly As Boolean
    ''' <summary>
    ''' Returns an empty string when the record is cancelled, the letter is blank, the flag is off,
    ''' or irow is outside 1 to the term. Otherwise it converts the letter to an index into
    ''' alVALREREL17Percentages, splits that entry on cmChar and takes element irow as a fraction.
    ''' Example: 0.0125 becomes "1.25", giving " ColumnB  Book=1.25%".
    ''' </summary>
    Private Function pfunTackOnPercentage(ByVal scolletter As String, ByVal irow As Integer, ByVal sTerm As String) As String
        Dim sreturn As String = ""
        If bCanceled Then
            Return sreturn
        End If
        If Not Trim(scolletter) = "" Then
            If bTermCouldBeExcelColumnLetter Then
                If irow > 0 And irow <= CInt(sTerm) Then
                    ' Any failure from here on is swallowed and the text built so far is returned,
                    ' possibly empty.
                    Try
                        Dim isplit() As String
                        Dim iscolumn As Integer
                        Dim spercent As String
                        iscolumn = modfunGetSSColumnNumber(Trim(scolletter))
                        ' The column number has to index an existing entry in alVALREREL17Percentages.
                        ' Otherwise no percentage is added.
                        If iscolumn <= alVALREREL17Percentages.Count - 1 Then
                            isplit = Split(alVALREREL17Percentages.Item(iscolumn), cmChar, -1, CompareMethod.Text)
                            spercent = isplit(irow)
                            spercent = Format(CDbl(spercent) * 100, "#0.#####")
                            If Not bCalculateTaxes Then
                                sreturn = " Column" & scolletter & "  Book=" & spercent & "%"
                            Else
                                sreturn = " Column" & scolletter & "  Tax=" & spercent & "%"
                            End If
                            'Long term
                            If CInt(sTerm) > iLongTermMonthsOriginal Then
                                If irow <= CInt(sTerm) - iLongTermMonthsOriginal Then
                                    spercent = isplit(irow + iLongTermMonthsOriginal)
                                    spercent = Format(CDbl(spercent) * 100, "#0.#####")
                                    If Not bCalculateTaxes Then
                                        sreturn &= "  LT=" & spercent & "%"
                                    End If
                                End If
                            End If
                        End If
                    Catch
                    End Try
                End If
            End If
        End If
        Return sreturn
    End Function
    ''' <summary>
    ''' Option positions define the Select Case values below: 0 records only, 1 trial balance, 2
    ''' journal voucher, 3 to 6 the four code columns, 7 to 12 the date and field subtotals.
    ''' </summary>
    Private Sub psubF2PrintAReport()
        'F2 Change Report

        bRecordsAndSubTotals = True

        moddata.alFormOptionArray = New ArrayList
        With moddata.alFormOptionArray
            .Add("Records only.  Enlarged view of current screen with print and sort options")
            .Add("Trial Balance with calculations and subtotals by SD, SC general ledger accounts")
            .Add("Journal Voucher and general ledger posting (Change level of detail using File menu: " & mMenuF6.Text.Replace("&", "") & ")")
            ' Reads sCodeColumnNames(1) through (4), so that array needs at least five entries.
            For i As Integer = 1 To 4
                .Add("Records and subtotals by " & sCodeColumnNames(i))
            Next i
            .Add("Records with subtotals by " & saFName(3) & " Year")
            .Add("Records with subtotals by " & saFName(3) & " Year and Month, within Term in Months")
            .Add("Records with subtotals by " & saFName(7))
            .Add("Records with subtotals by " & saFName(28))
            .Add("Records with subtotals by " & saFName(12) & " Year")
            .Add("Records with subtotals by " & saFName(12) & " Year and Month")
        End With

        Dim smsg As String
        Dim sanswer As String
        smsg = smFeed
        smsg &= "Please double click desired report." & smFeed
        smsg &= smFeed
        smsg &= cmChar
        smsg &= "Report"
        ' The caller's "C" means the box was cancelled.
        sanswer = ModForm.qfunOptionBox(Me, smsg, "Report Selection", "C", "C", "", True)
        Me.Refresh()

        Dim iselect As Integer = -1
        If sanswer = "C" Then

        Else
            ' The chosen row index is taken from smHelpDescription by implicit conversion from
            ' String, then cleared so it cannot leak into a later selection. A cancel leaves -1,
            ' which falls to Case Else.
            iselect = smHelpDescription
        End If
        smHelpDescription = ""

        Select Case iselect

            Case 1
                bRecordsAndSubTotals = True

                smsg = "This report can display all records and SubTotals" & smFeed
                smsg = smsg & "or SubTotals Only (a shorter report)." & smFeed
                smsg &= smFeed
                smsg = smsg & "R = Records and SubTotals" & smFeed
                smsg = smsg & "S = SubTotals Only" & smFeed
                smsg &= smFeed

                ' "N" means subtotals only, "C" abandons the report, and any other answer keeps
                ' records and subtotals.
                sanswer = qfunMsgBox(smsg, "Records and SubTotals or SubTotals Only", "YNC-R-S", "Y", "")

                If sanswer = "C" Then
                    ModForm.qsubMoveCursor(alMoveCursorArray)
                    Me.Cursor = Cursors.Default
                    Exit Sub
                ElseIf sanswer = "N" Then
                    bRecordsAndSubTotals = False
                End If

                ' alGraph is emptied while the report runs and refilled from the copy afterward.
                ' If it was empty to begin with, it ends as a new empty list.
                Dim alGraphTemp As New ArrayList
                If alGraph.Count > 0 Then
                    alGraphTemp.AddRange(alGraph)
                    alGraph = New ArrayList
                End If
                psubPrintListView(1)
                imRVWidthReportNumber = 1
                If alGraphTemp.Count > 0 Then
                    alGraph = New ArrayList
                    alGraph.AddRange(alGraphTemp)
                Else
                    alGraph = New ArrayList
                End If


            Case 0
                Dim alGraphTemp As New ArrayList
                If alGraph.Count > 0 Then
                    alGraphTemp.AddRange(alGraph)
                    alGraph = New ArrayList
                End If
                psubPrintListView(2)
                imRVWidthReportNumber = 1
                If alGraphTemp.Count > 0 Then
                    alGraph = New ArrayList
                    alGraph.AddRange(alGraphTemp)
                Else
                    alGraph = New ArrayList
                End If


            Case 2
                'Prepare a Journal Voucher

                If iSecondPeriodMonths > 1 AndAlso bCancellationsFileShouldExist Then
                    If alCancellationRecords.Count > 0 Then
                        smsg = smFeed
                        smsg &= "A Journal Voucher and posting file can not be prepared when a Cancellations File exists and the calculation period spans more than one month." & smFeed
                        smsg &= smFeed
                        smsg &= "The system needs to compare monthly Cancellation Dates with a single calculation month in order to differentiate between monthly recognition transfers between Short Term and Long Term accounts versus a same record which might also be reversing within the period due to a cancellation." & smFeed
                        smsg &= smFeed

                        qsubOK(smsg, "Unable to create a Journal Voucher")
                        Exit Sub
                    End If
                End If

                Dim alGraphTemp As New ArrayList
                If alGraph.Count > 0 Then
                    alGraphTemp.AddRange(alGraph)
                    alGraph = New ArrayList
                End If
                psubF8PrintJournal()
                imRVWidthReportNumber = 1
                If alGraphTemp.Count > 0 Then
                    alGraph = New ArrayList
                    alGraph.AddRange(alGraphTemp)
                Else
                    alGraph = New ArrayList
                End If



            ' The report number passed on is the option index minus 2. Example: option 3, the
            ' first code column, calls psubSTReport(1), and option 12 calls psubSTReport(10).
            Case 3, 4, 5, 6, 7, 8, 9, 10, 11, 12
                'STReport
                bRecordsAndSubTotals = True
                smsg = "This report can display all records and SubTotals" & smFeed
                smsg = smsg & "or SubTotals Only (a shorter report)." & smFeed
                smsg &= smFeed
                smsg = smsg & "R = Records and SubTotals" & smFeed
                smsg = smsg & "S = SubTotals Only" & smFeed
                smsg &= smFeed

                sanswer = qfunMsgBox(smsg, "Records and SubTotals or SubTotals Only", "YNC-R-S", "Y", "")

                If sanswer = "C" Then
                    ModForm.qsubMoveCursor(alMoveCursorArray)
                    Me.Cursor = Cursors.Default
                    Exit Sub
                ElseIf sanswer = "N" Then
                    bRecordsAndSubTotals = False
                End If

                Dim alGraphTemp As New ArrayList

                If alGraph.Count > 0 Then
                    alGraphTemp.AddRange(alGraph)
                    alGraph = New ArrayList
                End If
                ' Uses the selected menu text as an extra title for the subtotal report.
                sExtraReportTitle = alFormOptionArray.Item(iselect)
                psubSTReport(iselect - 2)
                imRVWidthReportNumber = 1
                If alGraphTemp.Count > 0 Then
                    alGraph = New ArrayList
                    alGraph.AddRange(alGraphTemp)
                Else
                    alGraph = New ArrayList
                End If

            Case Else
                ModForm.qsubMoveCursor(alMoveCursorArray)
                Me.Cursor = Cursors.Default

                Exit Sub
        End Select
    End Sub
    ''' <summary>
    ''' Returns True without asking when there are 10,000 records or fewer, or when
    ''' bAlwaysDoTotalsOnly is False. Otherwise it asks, adds a red caution above 200,000 records,
    ''' and returns False only on "C".
    ''' </summary>
    Private Function pfunOkayToDoABigReport() As Boolean
        pfunOkayToDoABigReport = True

        If iActualImportedRecords <= 10000 Then
            Exit Function
        End If
        If bAlwaysDoTotalsOnly Then
            'Do it
        Else
            Exit Function
        End If
        Dim smsg As String
        smsg = smFeed
        smsg &= cmBold
        smsg &= "Note:" & smFeed
        smsg &= smFeed
        smsg &= "This will be a large report consisting of " & Format(iActualImportedRecords, "#,##0") & " records (rows)." & smFeed
        If iActualImportedRecords > 200000 Then
            smsg &= smFeed
            smsg &= cmBold & cmRed
            smsg &= "Caution:" & smFeed
            smsg &= "Running this report with more than 200,000 records might generate computer memory issues or error messages from the operating system." & smFeed
        End If
        smsg &= smFeed
        smsg &= "Continue?" & smFeed

        Dim sAns As String = qfunMsgBox(smsg & qfunPadForBiggerMsgBox(300), "Large report question", "YC", "C", "")
        If sAns = "C" Then
            Return False
        End If
    End Function
    Private iActualImportedRecords As Integer

    ''' <summary>
    ''' Resets the report buffers and builds the page header: line marker, title with page number,
    ''' an optional multi-month note that raises imTitleLines from 4 to 5, and an underline marker.
    ''' Option 1 runs the trial balance and 2 the records report; any other value adds no rows. The
    ''' buffers are reset again afterward so the next report starts empty.
    ''' </summary>
    Private Sub psubPrintListView(ByVal iOption As Integer)

        bmCancelPBar = False 'don't cancel progress bar

        salPage = New ArrayList
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = ""

        MLVText = sCellTitle & smFeed
        salPage = New ArrayList
        salPage.Add(cmLineOne)
        salPage.Add(sCellTitle & cmPageNumber)
        imTitleLines = 4
        Dim smessage As String
        If iSecondPeriodMonths > 1 Then
            smessage = "Calculation period spans " & iSecondPeriodMonths & " months.  Accumulated and Balances are ""as of"" ending month."
            MLVText = MLVText & smessage & smFeed
            salPage.Add(smessage)
            imTitleLines += 1
        End If

        salPage.Add("<Underline>")

        Select Case iOption


            Case 1

                Call psubTrialBalance()


            Case 2

                Call psubRecordsReport()


        End Select

        'Cleanup

        smFormReportViewSortStuff = ""
        smFormReportViewSalPageStuff = ""
        bmCancelPBar = False 'don't cancel progress bar

        salPage = New ArrayList
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = ""
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Passed to qsubMoveCursor whenever a report finishes or is abandoned.
    ''' </summary>
    Private alMoveCursorArray As ArrayList
    ''' <summary>
    ''' Runs once, since the loop bound is 1 to 1. It copies list view rows into eight report
    ''' columns: 0 to 5 from the same list columns, 6 from column 8 and 7 from column 20. The "(a)",
    ''' "(b)" and "(a-b)" markers are stripped from the headers of columns 6 and 7.
    ''' </summary>
    Private Sub psubTrialBalance()

        Dim ircount As Integer
        qsubDoing(True, "Preparing report")
        Dim isumstarted As Boolean = False
        For ircount = 1 To 1

            Try

                Dim icolumn As Integer = 7
                ReDim RF(icolumn)
                ReDim RD(icolumn)
                RF(0) = "L15"
                RF(1) = "R17"
                RF(2) = "R17"
                RF(3) = "R16"
                RF(4) = "R16"
                RF(5) = "R16"
                RF(6) = "R17"
                RF(7) = "R17"
                Dim isctf As String
                isctf = samRecord(6)
                ' A samRecord(6) value of "3" switches column 0 to "L33" and column 3 to "R11".
                If isctf = "3" Then RF(0) = "L33" : RF(3) = "R11"
                Dim iNumberOfColumns As Integer
                Dim iCount As Integer
                Dim isubscript As Integer
                For iNumberOfColumns = 0 To icolumn
                    Select Case iNumberOfColumns
                        Case 6
                            RD(iNumberOfColumns) = Trim(ListView1.Columns.Item(8).Text.Replace("(b)", "").Replace("(a-b)", "").Replace("(a)", ""))
                        Case 7
                            RD(iNumberOfColumns) = Trim(ListView1.Columns.Item(20).Text.Replace("(b)", "").Replace("(a-b)", "").Replace("(a)", ""))
                        Case Else
                            RD(iNumberOfColumns) = Trim(ListView1.Columns.Item(iNumberOfColumns).Text)
                    End Select

                Next
                salPage.Add(modListView.modfunListViewJoin("C"))
                Dim smessage As String
                ' Each row's first cell is upper-cased and tested. Once a row begins "RECAP: SD
                ' BALANCE", isumstarted stays True for all later rows. A row beginning "RECAP:
                ' SD,LD" is printed even in subtotals-only mode. The length test keeps the
                ' 17-character Substring in range.
                For iCount = 0 To ListView1.Items.Count - 1
                    Dim bdorecord As Boolean = False
                    smessage = UCase(ListView1.Items.Item(iCount).SubItems(0).Text)
                    If Len(smessage) > 16 Then
                        If UCase(smessage.Substring(0, 17)) = "RECAP: SD BALANCE" Then
                            isumstarted = True
                        End If
                        If UCase(smessage.Substring(0, 12)) = "RECAP: SD,LD" Then
                            bdorecord = True
                        End If
                    End If
                    If Not isumstarted Then
                        ' Rows with more than 19 cells use the 8 and 20 mapping. Shorter rows copy
                        ' only as many cells as they have, up to column 7.
                        If ListView1.Items.Item(iCount).SubItems.Count > 19 Then
                            For iNumberOfColumns = 0 To icolumn
                                Select Case iNumberOfColumns
                                    Case 6
                                        RD(iNumberOfColumns) = Trim(ListView1.Items.Item(iCount).SubItems.Item(8).Text)
                                    Case 7
                                        RD(iNumberOfColumns) = Trim(ListView1.Items.Item(iCount).SubItems.Item(20).Text)
                                    Case Else
                                        RD(iNumberOfColumns) = Trim(ListView1.Items.Item(iCount).SubItems.Item(iNumberOfColumns).Text)
                                End Select
                            Next
                        Else
                            isubscript = icolumn
                            If isubscript > ListView1.Items.Item(iCount).SubItems.Count - 1 Then isubscript = ListView1.Items.Item(iCount).SubItems.Count - 1
                            For iNumberOfColumns = 0 To isubscript
                                RD(iNumberOfColumns) = Trim(ListView1.Items.Item(iCount).SubItems.Item(iNumberOfColumns).Text)
                            Next
                        End If
                    Else
                        For iNumberOfColumns = 0 To icolumn
                            RD(iNumberOfColumns) = Trim(ListView1.Items.Item(iCount).SubItems.Item(iNumberOfColumns).Text)
                        Next
                    End If

                    If Len(smessage) > 1 Then

                        ' Rows starting SC, SD, ST, GT or LD are always printed. The just-joined
                        ' last MLV entry gets a level digit and cmfullRow in front: SD 1, SC 2, LD
                        ' 3, ST 4, GT 5. Other rows print only when records were requested, after
                        ' the recap starts, or when flagged.
                        Select Case UCase(smessage.Substring(0, 2))
                            Case "SC", "SD", "ST", "GT", "LD"
                                salPage.Add(modListView.modfunListViewJoin("Y"))
                                smessage = MLV.Item(MLV.Count - 1)
                                Select Case UCase(smessage.Substring(0, 2))
                                    Case "SD"
                                        MLV.Item(MLV.Count - 1) = "1" & cmfullRow & smessage
                                    Case "SC"
                                        MLV.Item(MLV.Count - 1) = "2" & cmfullRow & smessage
                                    Case "ST"
                                        MLV.Item(MLV.Count - 1) = "4" & cmfullRow & smessage
                                    Case "LD"
                                        MLV.Item(MLV.Count - 1) = "3" & cmfullRow & smessage
                                    Case "GT"
                                        MLV.Item(MLV.Count - 1) = "5" & cmfullRow & smessage
                                End Select
                            Case Else
                                If bRecordsAndSubTotals Or isumstarted Or bdorecord Then
                                    salPage.Add(modListView.modfunListViewJoin("Y"))
                                End If
                        End Select
                    End If
                Next iCount

                ' MLVColumns is cleared and the header row rebuilt and joined again after the data
                ' rows. The join's return value is not added to salPage.
                MLVColumns = New ArrayList
                For iNumberOfColumns = 0 To icolumn
                    Select Case iNumberOfColumns
                        Case 6
                            RD(iNumberOfColumns) = Trim(ListView1.Columns.Item(8).Text.Replace("(b)", "").Replace("(a-b)", "").Replace("(a)", ""))
                        Case 7
                            RD(iNumberOfColumns) = Trim(ListView1.Columns.Item(20).Text.Replace("(b)", "").Replace("(a-b)", "").Replace("(a)", ""))
                        Case Else
                            RD(iNumberOfColumns) = Trim(ListView1.Columns.Item(iNumberOfColumns).Text)
                    End Select

                Next
                modfunListViewJoin("C")
                'This changes the format of stuff
                Dim bholdpswc As Boolean = bmReportPrinter
                bmReportPrinter = False
                imRVWidthReportNumber = 2
                qsubDoing(False, "")
                qfunOpenAForm(Me, "REPORTVIEW")
                imRVWidthReportNumber = 1
                bmReportPrinter = bholdpswc
            Catch ex As Exception
                Dim smshow As String
                smshow = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                qsubOK(smshow & qfunPadForBiggerMsgBox(100), "An error occurred")
            End Try
        Next ircount
        ' Resets the width setting and reapplies font sizes to ListView1 alone once the report has
        ' closed.
        imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(Me.ListView1)
        ModColor.psubModColorSetFontSizes()
        qsubDoing(False, "")
    End Sub
    ''' <summary>
    ''' Set by the records-or-subtotals prompt. False limits the trial balance to subtotal rows,
    ''' recap rows and flagged rows.
    ''' </summary>
    Private bRecordsAndSubTotals As Boolean
    ''' <summary>
    ''' Month offset used both as the long-term threshold and as the shift into the percentage list.
    ''' </summary>
    Private iLongTermMonthsOriginal As Integer
    ''' <summary>
    ''' Selects the "Tax=" label over "Book=" and suppresses the long-term part.
    ''' </summary>
    Private bCalculateTaxes As Boolean
    ''' <summary>
    ''' Gates both the "%Column" text and the percentage text.
    ''' </summary>
    Private bTermCouldBeExcelColumnLetter As Boolean
    Private sExtraReportTitle As String



    ''' <summary>
    ''' A value above 1 adds the "as of" header line and can block the journal voucher.
    ''' </summary>
    Private iSecondPeriodMonths As Integer
    Private sCodeColumnNames() As String

End Class
