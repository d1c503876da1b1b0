' Holds schedule-form routines that turn loaded deferral records and the ListView1 grid into other
' outputs: a paged report or printout, an Excel workbook built on a worker thread, graph input
' rows, and a clipboard and file copy. It also holds the paste-import entry point. The routines
' share module-level state rather than passing data: salPage collects page lines, alGraph holds
' graph rows, almRecords holds packed records that modUnpack expands into samRecord, and
' bmCancelPBar carries a cancel request from the progress bar. psubOpenExcelThreadStart wraps
' psubOpenExcelThread between qsubPBarBeginoThread and qsubPBarEndoThread. psubF6 creates a thread
' over psubF6ThreadForLoans and then calls qsubPBarStartoThread.
Imports System.Threading


Partial Public Class FormVALREREL584RetroMCA
    Inherits MasterForm


    Private Sub psubPrintListViewThreadHistories()
        Dim ii As Integer
        Dim iLineCount As Integer
        Dim bOrig As Boolean
        Dim bOrig2 As Boolean

        ' The row count is taken once and used three times: as the progress-bar maximum, in the
        ' status text, and as iLineCount + 1 in the final progress call.
        iLineCount = ListView1.Items.Count
        qsubPBar(-1, iLineCount, "Formatting " & Format(iLineCount, "#,##0") & " rows for the next display")

        ' The MLV lists are emptied here and again at the end, so nothing from an earlier display
        ' reaches this one or outlives it.
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList

        MLVText = modfunUSCname(smUSCchoice) & smFeed
        MLVText &= "Accumulated and Balances as of " & sFileCalculationMonth


        ' salPage gets lines in this order: first line, title with page number, optional
        ' multiple-fee header, underline marker, column header line, then one line per row.
        ' imTitleLines starts at 4 and rises to 5 when the fee header is added, and
        ' qsubPrintDocument receives it below.
        salPage = New ArrayList
        salPage.Add(cmLineOne)
        salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)

        imTitleLines = 4

        If bmVALREREL10ImportMultipleFees Then 'put them in rows on the screen
            If smVALREREL10ImportMultipleFeesTheirColumnHeaders <> "" Then
                MLVText &= smVALREREL10ImportMultipleFeesTheirColumnHeaders & smFeed
                salPage.Add(smVALREREL10ImportMultipleFeesTheirColumnHeaders)
                imTitleLines += 1
            End If
        End If

        salPage.Add("<Underline>")

        Try

            ' Both arrays run from 0 to 13, giving one entry for each of the 14 columns read
            ' below. RF holds one format code per column, and RD is refilled with text before each
            ' modfunListViewJoin call.
            ReDim RF(13)
            ReDim RD(13)

            RF(0) = "L15"
            RF(1) = "R09"
            RF(2) = "R06"
            RF(3) = "R12"
            RF(4) = "R09"
            RF(5) = "R12"
            RF(6) = "R12"
            RF(7) = "R12"
            RF(8) = "R12"
            RF(9) = "R08"
            RF(10) = "R08"
            RF(11) = "R02"
            RF(12) = "R04"
            RF(13) = "R05"


            smFormReportViewSortStuff = "" 'change this if you want something specific from the user'
            ' The first pass puts the 14 header texts into RD for the "C" line. It also builds the
            ' sort string as each RF code followed by cmChar. ListView1 must have at least 14
            ' columns, or the index fails and the outer Catch shows the error.
            For ii = 0 To 13
                RD(ii) = Trim(ListView1.Columns(ii).Text)
                smFormReportViewSortStuff &= RF(ii) & cmChar
            Next ii
            salPage.Add(modfunListViewJoin("C"))

            Dim sJunk As String

            sJunk = "25,4,5,4,23,24,25,26,27,3,22,29,30,30,23"

            ' The comma list is appended after the 14 per-column codes, completing the sort string
            ' passed to the report view.
            smFormReportViewSortStuff &= sJunk

            smFormReportViewTotals = sScheduleTotalLines

            For ii = 0 To ListView1.Items.Count - 1
                ' Progress is reported every 25 rows, for example at index 24 with value 25. A
                ' cancel exits the Try before the printer flags are changed and skips the display,
                ' going straight to cleanup.
                If (ii + 1) Mod 25 = 0 Then
                    qsubPBar(ii + 1, 0, " ")
                    If bmCancelPBar Then Exit Try
                End If
                Dim ij As Integer
                ij = 13
                ' A row with fewer than 14 sub-items fills only as many RD entries as it has, so
                ' SubItems is never indexed past its end.
                If ListView1.Items(ii).SubItems.Count < 14 Then
                    ij = ListView1.Items(ii).SubItems.Count - 1
                End If
                For iii = 0 To ij
                    RD(iii) = Trim(ListView1.Items(ii).SubItems(iii).Text)
                Next iii
                salPage.Add(modfunListViewJoin("Y"))
            Next ii

            Try
                If iAmScheduleTotalLines > 0 Then
                    If MLV.Count > iAmScheduleTotalLines Then
                        For ii = 0 To iAmScheduleTotalLines - 1
                        Next ii
                    End If
                End If
            Catch ex As Exception

            End Try

            ' The printer and landscape flags are forced to landscape, not printer, for the
            ' output, and the saved values are put back afterwards.
            bOrig = bmReportPrinter
            bOrig2 = bmLandscape
            bmLandscape = True
            bmReportPrinter = False

            If bUseReportView Then
                ' The report view opens with cancel allowed and width report number 10. The Excel
                ' format string has 14 letters, one per column. All three values are reset once
                ' the form returns.
                bmAllowPBarToCancel = True
                imRVWidthReportNumber = 10
                bmAllowPBarToCancel = True
                smPopulateExcelWithColorColumnFormats = "A,R,M,M,M,M,M,M,M,D,D,A,A,M"

                qfunOpenAForm(FPBarForm, "REPORTVIEW")

                bmAllowPBarToCancel = False
                imRVWidthReportNumber = 1
                bmCancelPBar = False

            ElseIf Not bDoingPDF Then
                ' In PDF mode neither a report view nor a printout is produced here. At the end,
                ' salPage is also left filled in that mode, so the collected lines remain
                ' available.
                qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)

            End If

            bmReportPrinter = bOrig
            bmLandscape = bOrig2

        Catch ex As Exception
            ' The message shows both Err.Description and the full exception text.
            Dim sError As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed

            qsubOK(sError & qfunPadForBiggerMsgBox(300), "An error occurred")
        End Try

        bmAllowPBarToCancel = False
        smFormReportViewSortStuff = ""
        smFormReportViewTotals = ""

        ' Font sizes are reapplied to ListView1 after the report work.
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        qsubPBar(iLineCount + 1, 0, " ")

        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = MLVText & ""
        If Not bDoingPDF Then salPage = New ArrayList

    End Sub


    Private Sub psubOpenExcelThreadStart()
        Try
            ' imError is cleared both before and after the export. Any exception goes to
            ' qsubThreadExError instead of escaping the thread.
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False

            psubOpenExcelThread()

            qsubPBarEndoThread()

        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
        End Try
        imError = 0
    End Sub


    Private Sub psubOpenExcelThread()

        bmAllowPBarToCancel = True
        Dim alJunk As ArrayList

        ' The Excel builder returns a list of messages. An empty list means there is nothing to
        ' report.
        alJunk = modExcelFormulas.modExcelVALREREL584(samRecord, sParOrPrincipal, iRetroViewWhichSchedule, smVALREREL502FileImportDate, sCalcDate)

        If alJunk.Count > 0 Then
            Dim sJunk As String = smFeed
            ' Messages are joined starting at index 1, so entry 0 is never shown. For example, a
            ' list of three shows entries 1 and 2, and a list of one shows only a line feed.
            For iii = 1 To alJunk.Count - 1
                sJunk &= CStr(alJunk(iii)) & smFeed
            Next iii
            qsubOK(sJunk, "Error")
        End If

        alJunk = New ArrayList
        ' The closing progress value is the top index of dRetroArray plus 11.
        qsubPBar(UBound(dRetroArray) + 11, 0, " ")

        bmAllowPBarToCancel = False
    End Sub


    Private Sub psubF11()
        Me.Cursor = Cursors.WaitCursor

        Dim ii As Integer = 0

        psubInitializealProgressBar()

        ' Graph rows are built only when alGraph is empty and only for USC choices "13" and "40".
        ' For any other choice, FormGraphInput opens with whatever alGraph already holds.
        imGraphInputLV2Highlight = 4

        If alGraph.Count = 0 Then
            qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Initializing Graph data ....", 0, almRecords.Count)
            Dim sGraph As String = ""

            Select Case smUSCchoice
                Case "13", "40"
                    sGraph = "C"
                    sGraph &= cmChar & "Maturity Month"
                    sGraph &= "\Begin Month"
                    sGraph &= "\D/P codes"
                    sGraph &= "\GL Income Account"
                    sGraph &= "\GL Expense Account"
                    sGraph &= "\Net Income/Expense"
                    sGraph &= "\GL Liability Account"
                    sGraph &= "\GL Asset Account"
                    sGraph &= "\Net Liability/Asset"
                    sGraph &= "\ID Record"
                    sGraph &= "\Coupon Rate"
                    sGraph &= "\Effective (EIR) Rate"
                    sGraph &= "\Coupon Rate, rounded .25"
                    sGraph &= "\Effective (EIR) Rate, rounded .25"
                    sGraph &= cmChar & "Desc" & cmChar & "Count"
                    sGraph &= cmChar & ListView1.Columns(3).Text
                    ' This assumes the column 3 title has at least six characters, since
                    ' Substring(0, 6) fails otherwise. Those first six characters prefix several
                    ' titles.
                    Dim sJunk As String = ListView1.Columns(3).Text.Substring(0, 6)
                    ' When the second period spans more than one month, the full column 3 title is
                    ' used. Otherwise the six-character prefix plus " Inc/Exp" is used.
                    If iSecondPeriodMonths > 1 Then
                        sGraph &= cmChar & ListView1.Columns(3).Text
                    Else
                        sGraph &= cmChar & sJunk & " Inc/Exp"
                    End If
                    sGraph &= cmChar & sJunk & " Accumulated"
                    sGraph &= cmChar & sJunk & " Deferral Balance"

                    sGraph &= cmChar & ListView1.Columns(6).Text
                    sGraph &= cmChar & sJunk & " Book Value"
                    sGraph &= cmChar & "$Weighted Coupon Rate"
                    sGraph &= cmChar & "$Weighted EIR"


                    alGraph.Add(sGraph)
                    ' Slots 1 to 8 are used and slot 0 is not.
                    Dim daGraph(8) As Double
                    For ii = 0 To almRecords.Count - 1
                        If (ii + 1) Mod 50 = 0 Then
                            psubmodLVUpdatePbar(2, "", ii, 1)
                        End If
                        ' Each record is unpacked into samRecord, which the following lines read
                        ' by index.
                        modUnpack(almRecords(ii))
                        sGraph = "1"
                        sJunk = samRecord(22)
                        ' Date fields are reshaped by position: characters 7 to 10 become the
                        ' year, the first two become the month, then a space and the month name
                        ' from modFunGetAlphaMonth. A blank field becomes "<blank value>".
                        If sJunk <> "" Then
                            sJunk = sJunk.Substring(6, 4) & "-" & sJunk.Substring(0, 2) & " " & modFunGetAlphaMonth(sJunk)
                        Else
                            sJunk = "<blank value>"
                        End If

                        sGraph &= cmChar & sJunk

                        sJunk = samRecord(3)
                        If sJunk <> "" Then
                            sJunk = sJunk.Substring(6, 4) & "-" & sJunk.Substring(0, 2) & " " & modFunGetAlphaMonth(sJunk)
                        Else
                            sJunk = "<blank value>"
                        End If

                        sGraph &= "\" & sJunk
                        sGraph &= "\" & UCase(samRecord(6))
                        ' A "D" record puts field 9 under income and field 10 under liability. Any
                        ' other code puts them under expense and asset. The unused slots get
                        ' "SKIP", so every row keeps the same 14 slots as the header.
                        If UCase(samRecord(6)) = "D" Then
                            sGraph &= "\" & samRecord(9)
                            sGraph &= "\SKIP"
                            sGraph &= "\Net Income"
                            sGraph &= "\" & samRecord(10)
                            sGraph &= "\SKIP"
                            sGraph &= "\Net Liability"
                        Else
                            sGraph &= "\SKIP"
                            sGraph &= "\" & samRecord(9)
                            sGraph &= "\Net Expense"
                            sGraph &= "\SKIP"
                            sGraph &= "\" & samRecord(10)
                            sGraph &= "\Net Asset"
                        End If
                        ' Fields 30, 1 and 16 fill the ID, coupon and EIR slots. The two
                        ' rounded-rate slots are left empty.
                        sGraph &= "\" & samRecord(30)
                        sGraph &= "\" & samRecord(1)
                        sGraph &= "\" & samRecord(16)
                        sGraph &= "\"
                        sGraph &= "\"
                        ' Next come an empty Desc field and a count of 1 for this record.
                        sGraph &= cmChar

                        sGraph &= cmChar & "1"

                        Dim dForSign As Decimal = 1

                        ' For "D" records the sign is flipped on slots 1 to 4 and 6 only.
                        If UCase(samRecord(6)) = "D" Then dForSign = -1

                        Dim iSub As Integer = 0
                        ' Slots map to record fields as 1→8, 2→24, 3→25, 4→26, 5→2, 6→29, 7→1 and
                        ' 8→16. For example, a "D" record with field 8 of 100 writes -100.00 and
                        ' adds -100 to daGraph(1).
                        For iii = 1 To UBound(daGraph)
                            Dim bPutInGraph As Boolean = True

                            Select Case iii
                                Case 1
                                    iSub = 8
                                Case 2
                                    iSub = 24
                                Case 3
                                    iSub = 25
                                Case 4
                                    iSub = 26
                                Case 5
                                    iSub = 2
                                    bPutInGraph = False
                                Case 6
                                    iSub = 29
                                Case 7
                                    iSub = 1
                                    bPutInGraph = False
                                Case 8
                                    iSub = 16
                                    bPutInGraph = False
                            End Select

                            ' Slots 7 and 8 are copied unformatted and added to the totals as
                            ' stored. Slot 5 is formatted but keeps its sign.
                            If iii = 8 Or iii = 7 Then
                                sGraph &= cmChar & samRecord(iSub)
                                daGraph(iii) += samRecord(iSub)
                            Else
                                If bPutInGraph Then
                                    sGraph &= cmChar & Format(CDec(samRecord(iSub)) * dForSign, "#,##0.00")
                                    daGraph(iii) += CDec(samRecord(iSub)) * dForSign
                                Else
                                    sGraph &= cmChar & Format(CDec(samRecord(iSub)), "#,##0.00")
                                    daGraph(iii) += CDec(samRecord(iSub))
                                End If
                            End If
                        Next iii
                        alGraph.Add(sGraph)
                    Next ii

                    ' The totals row puts "T" in the type field, leaves descriptors and Desc
                    ' empty, and uses the record count as the count.
                    sGraph = "T" & cmChar & cmChar & cmChar & almRecords.Count

                    For iii = 1 To UBound(daGraph)
                        If iii = 8 Or iii = 7 Then
                            ' Slot 7 and 8 totals are written with five decimals, and the other
                            ' totals with two decimals and thousands separators.
                            sGraph &= cmChar & Format(daGraph(iii), "#0.00000")
                        Else
                            sGraph &= cmChar & Format(daGraph(iii), "#,##0.00")
                        End If
                    Next iii

                    alGraph.Add(sGraph)

                    imGraphInputLV2Highlight = 4

                    psubmodLVUpdatePbar(2, "", almRecords.Count, 1)

            End Select
        End If

        qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Opening Graph Input screen ....", 0, 50)
        Dim alGraphSaved As ArrayList

        ' A copy of the graph rows is taken before the dialog. The Finally block restores alGraph
        ' from it, so changes made to alGraph during the dialog are dropped and the next F11
        ' reuses the rows without rebuilding them.
        alGraphSaved = New ArrayList
        alGraphSaved.AddRange(alGraph)

        bmGraphIsTHRIFTYPstuff = False
        ' These flags hold only while FormGraphInput is open and are set back in the Finally
        ' block.
        bmGraphisFASBBondsLoans = True
        bmGraphCountIsZero = False

        Dim fGraphInput As Form = New FormGraphInput()
        Try

            fGraphInput.ShowDialog(Me)

        Catch ex As System.Exception
            Dim iCount As Integer = alGraph.Count
            Dim sError As String = ex.ToString & smFeed

        Finally
            fGraphInput.Dispose()
            qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100)
            qBoxGraph.Visible = False
            bmGraphisFASBBondsLoans = False
            bmGraphIsTHRIFTYPstuff = True

            Try
                alGraph = New ArrayList
                alGraph.AddRange(alGraphSaved)
            Catch
            End Try
            smHelpDescription = ""
            imError = 0
        End Try

        Try
            psubmodLVUpdatePbar(3, "", 0, 0)
            ' The progress list is emptied after the final progress update.
            alProgressBar = New ArrayList
        Catch
        End Try
        imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub


    Private Sub psubCopyListView()
        Me.Cursor = Cursors.WaitCursor

        Dim sMsg As String
        Dim sAnswer As String

        sMsg = "Copy all rows for pasting elsewhere, such as to Excel?" & smFeed

        sMsg &= smFeed
        sMsg &= "Yes = Copy rows for pasting elsewhere" & smFeed

        sMsg &= smFeed
        ' The dialog offers Yes and Cancel, with Yes as the default. Only "Y" leads to copying.
        sAnswer = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(200), "Copy rows?", "YC", "Y", "")
        Refresh()
        If sAnswer = "Y" Then
            qsubDoing(True, "Copying schedule")
            Me.Cursor = Cursors.WaitCursor

            salPage = New ArrayList

            If sAnswer = "Y" Then
                salPage = modfunListViewCopyRegular(ListView1, False)
            Else
                salPage = modfunListViewCopySwitch(ListView1, 2, False)
            End If

            ' bLVwasCopied is set when the grid has more than 30 rows.
            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True
            Else
                bLVwasCopied = False
            End If

            Try

                ' The lines are first saved to smUSCcopyfile, and the clipboard is then loaded
                ' from that file, so the saved file and the pasted text come from the same save.
                modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)

                qsubSetDataObjectFromAFile(smUSCcopyfile)

                Dim iCount As Integer = salPage.Count

                ' modfunPlural picks the wording, so 1 gives "1 row was " and 40 gives "40 rows
                ' were ". The count is the number of entries in salPage.
                sMsg = iCount & modfunPlural(iCount, " row was ", " rows were ") _
                            & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed

                sMsg &= modDocfunHowToPaste()

                sMsg &= smFeed
                sMsg &= "The same data was also saved in this tab delimited file:" & smFeed
                sMsg &= ModdataFunGetOurFolderPathAndFileName(smUSCcopyfile) & smFeed
                sMsg &= smFeed & smFeed
                qsubOK(sMsg & qfunPadForBiggerMsgBox(300), "Copy complete")

            Catch ex As Exception
                Dim sError As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed

                qsubOK(sError & qfunPadForBiggerMsgBox(300), "An error occurred")
            End Try

            qsubDoing(False, "")
        End If

        salPage = New ArrayList
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub


    Private Sub psubF6()
        iMaturedEarly = 0
        bFirstRowPastedOkay = False
        almRecords = New ArrayList
        Dim sMsg As String = ""
        If bTheyPasted Then
            bDoingIssueCosts = False

            alReDoArray = New ArrayList
            ' bIAmLoaded is cleared while CBFontSize.Text is set, then set back.
            bIAmLoaded = False
            CBFontSize.Text = "1"
            iSecondPeriodMonths = 0
            alPass1Interest = New ArrayList
            bIAmLoaded = True
        End If

        Label1.Visible = False
        LabelFileName.Visible = False
        Label8.Visible = False

        Me.Cursor = Cursors.WaitCursor
        LabelF2.Visible = False
        LabelF8.Visible = False
        LabelF3.Visible = False
        mMenuF2.Enabled = False
        mMenuF3.Enabled = False
        menuFileCopy.Enabled = mMenuF3.Enabled

        CBFontSize.Visible = False

        RTB2.Text = pfunRTB2Text()
        psubSetLV1ColumnNames()

        sMsg = ""

        Dim bKillMe As Boolean = False

        ' Nothing is imported unless pfunPasteData returns True.
        If pfunPasteData() Then

            qfunIsEitherThreadAlive()
            If bTheyPasted Then
                ' A cancel during fee-column selection sets bKillMe, which later suppresses the
                ' "may not be accounted for" message.
                psubGetMultipleFeeColumns()
                If bmCancelPBar Then
                    bKillMe = True
                End If
            End If
            If Not (bmCancelPBar) Then
                ' Normally the totals-only prompt appears only for pasted data above the
                ' threshold. When totals-only is always on, it appears at or below the threshold
                ' instead. With a threshold of 1000, 1500 pasted rows prompt in the first mode and
                ' 800 rows prompt in the second.
                If Not bAlwaysDoTotalsOnly Then
                    If bTheyPasted Then
                        If alPastedArray.Count > dSubtotalsOnlyThresholdCount Then psubAskTotalsOnlyOption(alPastedArray.Count)
                    End If
                Else
                    If alPastedArray.Count <= dSubtotalsOnlyThresholdCount Then
                        psubAskTotalsOnlyOption(alPastedArray.Count)
                    End If
                End If

                ' The import thread is created over psubF6ThreadForLoans and passed to the
                ' progress-bar routine under the label "Importing".
                oThread = New Thread(AddressOf psubF6ThreadForLoans)

                qsubPBarStartoThread(Me, "Importing")

            End If

        End If

        ListView1.Refresh()
        If mMenuF2.Enabled Then
            LabelF8.Visible = True
            LabelF3.Visible = True

            sExcelReportFileName = sExcelReportFileNameOpened
        End If

        bDoingIssueCosts = False
        If bDoingIssueCosts Then
            GroupBox2.Visible = False
        Else
            ' GroupBox2 is shown only for USC choice "13" when VALREREL53 is not active.
            Select Case smUSCchoice
                Case "13"
                    If bmVALREREL53IsActive = False Then
                        GroupBox2.Visible = True
                    Else
                        GroupBox2.Visible = False
                    End If

                Case Else
                    GroupBox2.Visible = False

            End Select
        End If

        If bmVALREREL53IsActive Then
            LabelF8.Visible = False
        End If

        ' The pasted rows are kept only when another fee is being calculated.
        If Not bCalculatingAnotherFee Then
            alPastedArray = New ArrayList
        End If

        Try
            ' With no errors, the caret goes to the last character and RTB2 scrolls there. With
            ' errors, the selection is moved to the start. An empty RTB2 makes the start -1 and
            ' throws, and the empty Catch ignores that. ListView1 receives focus either way.
            RTB2.SelectionStart = RTB2.TextLength - 1
            RTB2.SelectionLength = 1
            If Not bThereWereErrors Then
                RTB2.ScrollToCaret()
            Else
                RTB2.SelectionStart = 0
            End If
            RTB2.Focus()
            RTB2.SelectionLength = 0
        Catch
        Finally
            ListView1.Focus()
        End Try

        ' The cancel flag is cleared while the message shows and set again afterwards, so the
        ' canceled state remains after this method ends.
        If bmCancelPBar Then
            bmCancelPBar = False
            If Not bKillMe Then
                qsubOK("All records may not be accounted for.", "Operation canceled")
            End If
            bmCancelPBar = True
        Else
            If bFirstRowPastedOkay Then qsubOK(modfunVALRERELFirstPastedRow(), "First row appears to be a record")
            If Label1.Visible Then
                ' The double-click tip appears only when more than one fee was imported, and only
                ' once per form. Because sMsg starts empty, the tip begins with a line feed.
                If imVALREREL584FeesToImportTotalCount > 1 Then
                    If bIShowedDoubleClickMessage = False Then
                        sMsg = sMsg & smFeed
                        sMsg = sMsg & "Double click any deal to Generate a GAAP amortization schedule." & smFeed
                        sMsg = sMsg & smFeed
                        sMsg = sMsg & "Right click any Deal to:" & smFeed
                        sMsg = sMsg & "    Amortize a different deferral or" & smFeed
                        sMsg = sMsg & "    Amortize ALL deferrals and export Deferral balances to Excel." & smFeed
                        sMsg = sMsg & smFeed
                        qsubOK(sMsg, "Amortizing another deferral or all deferrals")
                    End If
                    bIShowedDoubleClickMessage = True
                End If
                If imPurgedLoansWhichWereNotPaidOff > 0 Then
                    imPurgedLoansWhichWereNotPaidOff = 0
                End If

                ' The trial summary appears once, and only for loan import files. The lines about
                ' effective rates and deferral balances are dropped when loan fees are instead
                ' principal.
                If qfunTrialDemo() Then
                    If bIShowedDemoMessage Then

                    ElseIf bImportFileIsLoanFile Then
                        sMsg = smFeed
                        sMsg = sMsg & cmBold & cmGreen & "The system has:" & smFeed
                        sMsg = sMsg & "     Imported records" & smFeed
                        If Not bmFASBLoanFeesAreInsteadPrincipal Then
                            sMsg = sMsg & "     Calculated an effective interest rate for each record" & smFeed
                        End If
                        If Not bmFASBLoanFeesAreInsteadPrincipal Then
                            sMsg = sMsg & "     Calculated Deferral Balances for the month" & smFeed
                        End If
                        sMsg = sMsg & smFeed
                        sMsg = sMsg & cmBold & "You can now:" & smFeed
                        If Not bAlwaysDoTotalsOnly Then
                            sMsg = sMsg & "     Double click a row and view a lifetime recognition schedule." & smFeed
                        Else
                            sMsg = sMsg & "     Double click the first row and view lifetime recognition for the first record in the file." & smFeed
                        End If
                        If bmVALREREL53IsActive = False Then
                            sMsg = sMsg & "     Click """ & Trim(LabelF8.Text) & """ and generate different reports." & smFeed
                        End If
                        sMsg = sMsg & "     Export the display:" & smFeed
                        sMsg = sMsg & "          Click """ & Trim(LabelF5.Text) & """ and automatically populate an Excel worksheet." & smFeed
                        sMsg = sMsg & smFeed & smFeed & smFeed & smFeed
                        qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(600), "Done with import", "O", "O", "")
                        bIShowedDemoMessage = True

                    End If

                End If

            End If

        End If
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default

    End Sub


End Class
