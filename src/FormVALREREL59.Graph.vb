' Builds a graph data set from the loaded records, then opens the graph input screen over it.
' psubF11 fills the shared alGraph list with three kinds of row. First comes a "C" header row,
' then one "1" row per record in almRecords, then a closing "T" totals row. Fields in each row are
' joined by cmChar and sub-fields by a backslash. It then shows FormGraphInput modally with the
' graph flags set for that screen, and afterwards restores alGraph from a copy, resets the flags
' and progress bar, and restores fonts and cursor.
Partial Public Class FormVALREREL59
    Inherits MasterForm


#Region " ******** FormVALREREL59 "

    ''' <summary>
    ''' Chooses the fourth-column header: above 1 the full ListView1 column 3 header is used,
    ''' otherwise its six-character prefix plus " Inc/Exp".
    ''' </summary>
    Dim iSecondPeriodMonths As Integer


#Region "**** Private Sub psubF11 ************************************************************"

    ' Paint F11 into the screen.
    Private Sub psubF11()

        ' The wait cursor stays on through the dialog and is set back to default at the end of the
        ' method.
        Me.Cursor = Cursors.WaitCursor

        Dim iPaintF11 As Integer = 0

        ' ListView is updating.
        psubInitializealProgressBar()

        imGraphInputLV2Highlight = 4

        ' Draw Graph.

        If alGraph.Count = 0 Then

            ' Rows are built only while alGraph is empty, so a later F11 reuses the rows already
            ' built; the bar range runs from 0 to the record count.
            qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Initializing Graph data ....", 0, almRecords.Count)

            Dim sGraphData As String = ""

            ' Only choices "13" and "40" build rows; for any other value alGraph stays empty and
            ' the graph screen still opens.
            Select Case smUSCchoice

                Case "13", "40"

                    sGraphData = "C"

                    ' The grouping field lists, backslash-separated, the names of the sub-fields
                    ' each detail row writes in the same order. Desc, Count and one header per
                    ' subtotal column follow it.
                    sGraphData = (sGraphData & cmChar & saShortFName(22) & " Month")
                    ' Fwd month

                    sGraphData = (sGraphData & "\" & saShortFName(3) & " Month")
                    ' Orig Month

                    sGraphData = (sGraphData & "\D/P codes")
                    sGraphData = (sGraphData & "\GL Income Account")
                    sGraphData = (sGraphData & "\GL Expense Account")

                    sGraphData = (sGraphData & "\Net Income/Expense")

                    sGraphData = (sGraphData & "\GL Liability Account")
                    sGraphData = (sGraphData & "\GL Asset Account")


                    sGraphData = (sGraphData & "\Net Liability/Asset")


                    sGraphData = (sGraphData & "\" & saShortFName(30))
                    ' Date of Disbursement
                    sGraphData = (sGraphData & "\" & saShortFName(1))
                    ' Interest Rate

                    sGraphData = (sGraphData & "\Effective (EIR) Rate")

                    sGraphData = (sGraphData & "\" & saShortFName(1) & ", rounded .25")

                    sGraphData = (sGraphData & "\Effective (EIR) Rate, rounded .25")

                    sGraphData = (sGraphData & cmChar & "Desc" & cmChar & "Count")

                    sGraphData = (sGraphData & cmChar & ListView1.Columns(2).Text)

                    ' Takes the first six characters of the column 3 header as the prefix for the
                    ' period headers, so that header needs at least six characters.
                    Dim sOnePeriodMonths As String = ListView1.Columns(3).Text.Substring(0, 6)
                    If iSecondPeriodMonths > 1 Then

                        sGraphData = (sGraphData & cmChar & ListView1.Columns(3).Text)
                    Else
                        sGraphData = (sGraphData & cmChar & sOnePeriodMonths & " Inc/Exp")
                    End If
                    sGraphData = (sGraphData & cmChar & sOnePeriodMonths & " Accumulated")

                    sGraphData = (sGraphData & cmChar & sOnePeriodMonths & " Deferral Balance")

                    sGraphData = (sGraphData & cmChar & sOnePeriodMonths & ListView1.Columns(6).Text)

                    sGraphData = (sGraphData & cmChar & sOnePeriodMonths & " Carrying Amount")

                    sGraphData = (sGraphData & cmChar & "$Weighted " & saShortFName(1))
                    sGraphData = (sGraphData & cmChar & "$Weighted EIR")

                    alGraph.Add(sGraphData)

                    ' Indices 1 to 8 hold running totals in the same order as the eight value
                    ' columns of each detail row; index 0 is not used.
                    Dim adSubtotalArray(8) As Double

                    For iPaintF11 = 0 To almRecords.Count - 1

                        ' True at indices 49, 99, 149 and so on, so the bar moves once per 50
                        ' records.
                        If (iPaintF11 + 1) Mod 50 = 0 Then
                            ' We only update the ProgressBar every 50 records .....
                            psubmodLVUpdatePbar(2, "", iPaintF11, 1)

                        End If

                        ' Fills samRecord for the current record; every samRecord read below in
                        ' this pass refers to it.
                        modUnpack(almRecords(iPaintF11))


                        ' Unpack record into samrecord().


                        sGraphData = "1"

                        ' Reads the month from characters 0-1 and the year from 6-9, giving
                        ' year-month followed by the month name so values sort by period. An empty
                        ' value becomes "<blank value>" so the sub-field is never empty.
                        sOnePeriodMonths = samRecord(22)
                        If sOnePeriodMonths <> "" Then
                            sOnePeriodMonths = sOnePeriodMonths.Substring(6, 4) & "-" & sOnePeriodMonths.Substring(0, 2) & " " & modFunGetAlphaMonth(sOnePeriodMonths)
                        Else
                            sOnePeriodMonths = "<blank value>"
                        End If

                        sGraphData = sGraphData & cmChar & sOnePeriodMonths

                        sOnePeriodMonths = samRecord(3)
                        If sOnePeriodMonths <> "" Then
                            sOnePeriodMonths = sOnePeriodMonths.Substring(6, 4) & "-" & sOnePeriodMonths.Substring(0, 2) & " " & modFunGetAlphaMonth(sOnePeriodMonths)
                        Else
                            sOnePeriodMonths = "<blank value>"
                        End If

                        sGraphData = sGraphData & "\" & sOnePeriodMonths

                        sGraphData = (sGraphData & "\" & (UCase(samRecord(6))))

                        ' A "D" code fills the income and liability sub-fields and writes SKIP in
                        ' the expense and asset ones. Any other code does the reverse, so every
                        ' row keeps the header's sub-field positions.
                        If UCase(samRecord(6)) = "D" Then

                            sGraphData = (sGraphData & "\" & samRecord(9))

                            ' GL income
                            sGraphData = (sGraphData & "\SKIP")

                            sGraphData = (sGraphData & "\Net Income")

                            sGraphData = sGraphData & "\" & samRecord(10)

                            sGraphData = (sGraphData & "\SKIP")

                            sGraphData = (sGraphData & "\Net Liability")
                            ' Net liability

                        Else

                            sGraphData = (sGraphData & "\SKIP")
                            sGraphData = (sGraphData & "\" & samRecord(9))

                            ' GL expense
                            sGraphData = (sGraphData & "\Net Expense")
                            ' Net expense

                            sGraphData = (sGraphData & "\SKIP")
                            sGraphData = (sGraphData & "\" & samRecord(10))

                            ' GL asset 
                            sGraphData = (sGraphData & "\Net Asset")
                            ' Net asset

                        End If

                        sGraphData = sGraphData & "\" & samRecord(30)

                        sGraphData = sGraphData & "\" & samRecord(1)

                        ' samRecord(16) fills the EIR sub-field.
                        sGraphData = sGraphData & "\" & samRecord(16)

                        ' The two rounded-rate sub-fields are left empty.
                        sGraphData = sGraphData & "\"
                        sGraphData = sGraphData & "\"

                        ' Empty Desc field, then a Count of 1 per record so the count column adds
                        ' up to the record count.
                        sGraphData = (sGraphData & cmChar)

                        sGraphData = (sGraphData & cmChar & "1")
                        ' Count

                        ' Convert liability balances into credit amounts.
                        Dim deNegMult As Decimal = Decimal.One
                        ' Example: for a "D" record whose samRecord(8) reads 1,250.00, column 1 is
                        ' written as -1,250.00 and 1,250 is subtracted from its subtotal; other
                        ' codes keep the sign.
                        If UCase(samRecord(6)) = "D" Then
                            deNegMult = Decimal.MinusOne
                        End If

                        Dim iOffset As Integer = 0

                        Dim bUnformat As Boolean

                        ' Maps each value column to a record field: 1→8, 2→24, 3→25, 4→26 and 6→29
                        ' take the D/P sign, 5→2 keeps its own sign, and 7→1 and 8→16 are the rate
                        ' columns.
                        For iColumn As Integer = 1 To UBound(adSubtotalArray)
                            bUnformat = True
                            Select Case iColumn
                                Case 1
                                    iOffset = 8

                                Case 2
                                    iOffset = 24

                                Case 3
                                    iOffset = 25

                                Case 4
                                    iOffset = 26

                                Case 5
                                    iOffset = 2
                                    bUnformat = False

                                Case 6
                                    iOffset = 29

                                Case 7
                                    iOffset = 1
                                    bUnformat = False

                                Case 8
                                    iOffset = 16
                                    bUnformat = False
                            End Select

                            ' The two rate columns are written exactly as stored and summed as
                            ' Double, while the other columns are re-formatted and summed as
                            ' Decimal.
                            If iColumn = 7 OrElse iColumn = 8 Then

                                sGraphData = (sGraphData & cmChar & samRecord(iOffset))

                                adSubtotalArray(iColumn) = adSubtotalArray(iColumn) + CDbl(samRecord(iOffset))

                            Else
                                If bUnformat = True Then

                                    ' CDec reads the stored text, including thousands separators,
                                    ' and the signed value is written back with two decimals.
                                    sGraphData = sGraphData & cmChar & Format(CDec(samRecord(iOffset)) * deNegMult, "#,##0.00")

                                    adSubtotalArray(iColumn) = adSubtotalArray(iColumn) + _
                                        CDec(samRecord(iOffset)) * deNegMult
                                Else

                                    sGraphData = sGraphData & cmChar & Format(CDec(samRecord(iOffset)), "#,##0.00")

                                    adSubtotalArray(iColumn) = adSubtotalArray(iColumn) + _
                                        CDec(samRecord(iOffset))
                                End If
                            End If
                        Next
                        alGraph.Add(sGraphData)

                    Next iPaintF11


                    ' STORE IN alGraph() ARRAY.

                    sGraphData = ("T" & cmChar & cmChar & cmChar & almRecords.Count)

                    ' The totals row holds "T", empty grouping and Desc fields, the record count,
                    ' then the eight subtotals. The rate totals keep five decimals and the amounts
                    ' two.
                    For iPaintF11 = 1 To UBound(adSubtotalArray)
                        If iPaintF11 = 7 OrElse iPaintF11 = 8 Then
                            sGraphData = (sGraphData & cmChar & Format(adSubtotalArray(iPaintF11), "#0.00000"))
                        Else
                            sGraphData = (sGraphData & cmChar & Format(adSubtotalArray(iPaintF11), "#,##0.00"))

                        End If
                    Next iPaintF11

                    alGraph.Add(sGraphData)

                    imGraphInputLV2Highlight = 4

                    ' The final update sets the bar to the full record count.
                    psubmodLVUpdatePbar(2, "", almRecords.Count, 1)

            End Select

        End If

        qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Opening Graph Input screen ....", 0, 50)

        ' Graphing alGraph().
        Dim alTemp2 = New ArrayList()
        ' Snapshot of alGraph taken before the dialog; the Finally block rebuilds alGraph from it,
        ' so the rows built here are what remain once the graph screen closes.
        alTemp2.AddRange(alGraph)

        ' Graphing.
        bmGraphIsTHRIFTYPstuff = False
        ' bmGraphisFASBBondsLoans is True and bmGraphIsTHRIFTYPstuff False only while the dialog
        ' is open; the Finally block sets both back.
        bmGraphisFASBBondsLoans = True
        bmGraphCountIsZero = False

        ' Declare an instance of the form you will show modally.   
        Dim myForm As Form
        myForm = New FormGraphInput

        ' ShowDialog blocks until the graph screen closes; exceptions from it are caught, and the
        ' cleanup in Finally runs either way.
        Try

            ' Show the form modally.
            myForm.ShowDialog(Me)

        Catch ex As Exception

            Dim iCount = alGraph.Count

            Dim sError As String = ex.ToString & smFeed

        Finally

            ' NOW, RESTORE alGraph() AFTER COMPLETING FORM13.
            myForm.Dispose()

            ' Completes the graph progress box before hiding it.
            qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100)

            qBoxGraph.Visible = False
            bmGraphisFASBBondsLoans = False
            bmGraphIsTHRIFTYPstuff = True

            Try
                alGraph = New ArrayList
                ' A new list is built from the snapshot rather than reusing the list object the
                ' dialog saw.
                alGraph.AddRange(alTemp2)

            Catch

            End Try

            ' Clears the help description and the error code left over from the graph screen.
            smHelpDescription = ""
            imError = 0

        End Try

        Try

            ' Set ProgressBar to single line progress bar
            psubmodLVUpdatePbar(3, "", 0, 0)

            ' After the bar is switched back to a single line, its list is replaced with an empty
            ' one.
            alProgressBar = New ArrayList

        Catch
        End Try


        imRVWidthReportNumber = 1

        ' Restore fonts.
        alModColorChangeFontsForTheseForms = New ArrayList
        ' ListView1 is the only entry, so psubModColorSetFontSizes resets fonts for that control
        ' alone.
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        qsubMoveCursor(alMoveCursorArray)

        Me.Cursor = Cursors.Default

    End Sub

#End Region


#End Region

End Class
