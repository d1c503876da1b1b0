' Handles the screen's actions and the work they start. The F-labels route to help, copy, the
' import (psubF6), printing and the report stream. Long jobs run on oThread between
' qsubPBarBeginoThread and qsubPBarEndoThread and report through the shared bmCancelPBar and
' imError flags. An import fills ListView1. Printing turns its rows into salPage and the MLV
' lists. The report stream (psubF8PrintJournal, then psubF8ThreadSub) repacks almRecords into
' report records, then runs allocation, journal voucher and posting file in turn, each skipped
' once bmCancelPBar is set. pfunCreatePaydownList, pfunCHANGES and pfunBALANCECHANGES turn
' delimited paydown, rate and balance rows into modsubFASBChangesIntoArray calls and return error
' text rather than throwing.
Partial Class FormVALREREL501Retro

    ''' <summary>
    ''' Closes the form, as btnf4_Click does, which is the one the F4 label calls.
    ''' </summary>
    Private Sub btnEscape_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub btnPrintPrefs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubPrintPrefs()
    End Sub

    Private Sub btnf1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The wait cursor covers the help window; afterwards the cursor returns to the F-labels
        ' and the normal pointer.
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        moddata.ModForm.qsubQuickHelp(pfunRTB1Text)
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub btnf2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim alScreenGraph As New ArrayList
        ' alGraph holds this screen's graph; it is kept aside while the report runs and put back.
        If alGraph.Count > 0 Then
            alScreenGraph.AddRange(alGraph)
            alGraph = New ArrayList
        End If
        ' True sends the schedule to the report view rather than straight to the printer;
        ' imRVWidthReportNumber is put back to 1 afterwards because that path changes it.
        psubPrintListView(True)
        imRVWidthReportNumber = 1
        alGraph = New ArrayList
        If alScreenGraph.Count > 0 Then alGraph.AddRange(alScreenGraph)
    End Sub

    Private Sub btnf4_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub btnf7_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF7()
    End Sub

    ' The F-labels run what their menu items run, as 500's and 502's do; Methods F9 (shown with
    ' Allocate) the allocation methods setup.
    Private Sub LabelF_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LabelF1.MouseUp, LabelF3.MouseUp, LabelF4.MouseUp, LabelF6.MouseUp, LabelF7.MouseUp, LabelF8.MouseUp, LabelF9.MouseUp
        ' Only the left button acts, so a right or middle click on an F-label does nothing.
        If e.Button <> MouseButtons.Left Then Exit Sub
        Select Case True
            Case sender Is LabelF1 : btnf1_Click(sender, e)
            Case sender Is LabelF3 : btnf3_Click(sender, e)
            Case sender Is LabelF4 : btnf4_Click(sender, e)
            Case sender Is LabelF6 : btnf6_Click(sender, e)
            Case sender Is LabelF7 : btnf7_Click(sender, e)
            Case sender Is LabelF8 : btnf8_Click(sender, e)
            ' F9 has no button handler of its own and goes straight to the methods setup.
            Case sender Is LabelF9 : psubF9LoadSetupEditPMethods()
        End Select
    End Sub

    Private Sub psubShowMarketing_click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The window is modal, and it is disposed as soon as it closes.
        Dim frm As New FormMarketingRTB
        frm.ShowDialog(Me)
        frm.Dispose()
    End Sub


    Private Sub SetTotalsOnly_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Passes 0 where psubF6 passes the number of pasted rows.
        psubAskTotalsOnlyOption(0)
    End Sub

    ''' <summary>
    ''' With the next import, expense shows as negative; append A is then no longer offered.
    ''' </summary>
    Private Sub DisplayExpenseNegative_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        bDisplayExpenseAsNegative = True
        ' The item is disabled so the choice is made once; append B stays available.
        mMenuDisplayExpenseAsNegative.Enabled = False
        menuFileAppendA.Enabled = False
        menuFileAppendB.Enabled = True
    End Sub

    ''' <summary>
    ''' Copy (F3): all rows of the list, tab-delimited, saved to the copy file and put on the
    ''' clipboard for pasting elsewhere.
    ''' </summary>
    Private Sub btnf3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Only "Y" copies; "N" or cancel skip to the cleanup below.
        Dim sAns As String = qfunMsgBox("Copy all rows for pasting elsewhere, such as to Excel?" & smFeed & smFeed & qfunPadForBiggerMsgBox(200), "Copy rows?", "YNC", "Y", "")
        Refresh()
        If sAns = "Y" Then
            Cursor = Cursors.WaitCursor
            ' The row count reported in the done message is salPage.Count.
            salPage = modfunListViewCopyRegular(ListView1, False)
            Try
                ' The file is written first because the clipboard is then loaded from that file,
                ' not from salPage.
                modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)
                qsubSetDataObjectFromAFile(smUSCcopyfile)
                Dim sMsg As String = salPage.Count & modfunPlural(salPage.Count, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed
                sMsg &= "The same data was also saved in this tab delimited file:" & smFeed
                sMsg &= ModdataFunGetOurFolderPathAndFileName(smUSCcopyfile) & smFeed
                qsubOK(sMsg & qfunPadForBiggerMsgBox(300), "Copy complete")
            Catch ex As Exception
                ' A failure while saving or loading the clipboard shows both the error description
                ' and the full exception text.
                qsubOK(Err.Description & smFeed & smFeed & ex.ToString & smFeed & qfunPadForBiggerMsgBox(300), "An error occurred")
            End Try
        End If
        ' salPage is emptied on every path so the next copy or print starts from an empty buffer.
        salPage = New ArrayList
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub


    ' Shared with screen 502, whose import reads the same CHANGES rows.
    Private Function pfunCreatePaydownList(ByVal alin As ArrayList) As ArrayList
        'this should never fire because the loans will have PDF's and ratechanges array built during LoadFormat.  however
        'before the array is built, someone could choose to run a schedule
        'this paydown functionality is only for FASB client (at least for now)
        'otherwise these will appear on a schedule and not be calculated on the next schedule

        pfunCreatePaydownList = New ArrayList

        ' Turns on at the first row whose column A reads CHANGES; from then on each later row with
        ' a non-empty column A goes to pfunCHANGES instead of the P and R logic below.
        Dim bCHANGESDetected As Boolean = False
        ' With paydowns not allowed, or with no row after row 0, the result is an empty list,
        ' which callers read as no errors.
        If bAllowFASBLoanPaydown = False Then Return pfunCreatePaydownList
        Try
            If alin.Count <= 1 Then Return pfunCreatePaydownList
            qsubPBar(-1, alin.Count, "Creating Changes file " & Format(alin.Count, "#,##0") & " rows ....")
            Dim dProgress As Double = 0
            Dim imLoopCount As Integer
            Dim imLoopCount2 As Integer
            Dim sCusip As String = ""
            Dim saPDF() As String

            ' Row 0 supplies the starting ID: its column A becomes sCusip, the ID used for P and R
            ' rows until a later plain row replaces it.
            saPDF = Split(alin(0), cmChar, -1, CompareMethod.Text)
            sCusip = UCase(Trim(saPDF(0)))

            ' Rows are numbered from 1 in messages, so index 1 is reported as Row 2.
            For imLoopCount = 1 To alin.Count - 1
                dProgress += 1
                ' The bar moves, and cancel is checked, only every 100 rows; a cancel leaves the
                ' outer loop and is reported at the end.
                If dProgress Mod 100 = 0 Then
                    moddata.ModForm.qsubPBar(CInt(dProgress), 0, " ")
                    If bmCancelPBar = True Then Exit For
                End If
                Dim sRow As String = "Row " & imLoopCount + 1
                ' This one-pass loop gives each row its own exit: every Exit For below leaves only
                ' this loop. After an error the row ends, the error count is checked and the next
                ' row is read.
                For imLoopCount2 = 1 To 1
                    Dim sDate As String = "" ' if it's a rate change
                    Try
                        saPDF = Split(alin(imLoopCount), cmChar, -1, CompareMethod.Text)
                        ' The CHANGES marker row itself stores nothing.
                        If UCase(Trim(saPDF(0))) = "CHANGES" Then
                            bCHANGESDetected = True
                            saPDF(0) = ""
                            GoTo nextr  'next row
                        End If
                        If bCHANGESDetected = True Then
                            ' After the marker, a row with an empty column A is skipped silently.
                            ' An error from pfunCHANGES is prefixed with CHANGES and the row
                            ' number.
                            If saPDF(0) <> "" Then
                                Dim sResult As String = pfunCHANGES(alin(imLoopCount))
                                If sResult <> "" Then
                                    pfunCreatePaydownList.Add("CHANGES - " & sRow & " " & sResult)
                                End If
                            End If
                            GoTo nextr
                        End If
                        ' Rows that start with # carry no type letter. They become a rate change,
                        ' or a paydown when column H (index 7) holds a nonzero number. Text in H
                        ' that does not parse leaves the row a rate change.
                        If Len(saPDF(0)) > 0 AndAlso Trim(saPDF(0)).Substring(0, 1) = "#" Then
                            saPDF(0) = "R" 'assume this is next cusip.  old PDF creation formula that has no R
                            If UBound(saPDF) > 6 AndAlso Trim(saPDF(7)) <> "" Then
                                'new format uses R and P.  if there is an H column with a nonzero amount, this row is a paydown
                                Try
                                    If CDbl(saPDF(7)) <> 0 Then saPDF(0) = "P"
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                        Select Case Trim(UCase(saPDF(0)))
                            Case "P"
                                ' A paydown needs at least 8 columns, since its amount is in
                                ' column H (index 7).
                                If UBound(saPDF) <= 6 Then

                                    pfunCreatePaydownList.Add(sRow & " " & "Paydown detected with invalid number of columns.")
                                    Exit For
                                End If
                                sDate = Trim(saPDF(1))
                                saPDF(0) = ""
                                GoTo PaydownString
                            Case "R"
                                ' A rate change needs at least 7 columns, since its new rate is in
                                ' column G (index 6).
                                If UBound(saPDF) <= 5 Then

                                    pfunCreatePaydownList.Add(sRow & " " & "Rate change detected with invalid number of columns.")
                                    Exit For
                                End If
                                sDate = Trim(saPDF(1))
                                saPDF(0) = ""
                                GoTo RateChangeString
                        End Select
                        ' Any other row with a value in column A sets the ID for the P and R rows
                        ' that follow it; a blank column A keeps the current one.
                        If Trim(saPDF(0)) <> "" Then sCusip = saPDF(0)
                        GoTo EndRowLoop
PaydownString:
                        Try
                            ' Assigning the text to a Decimal throws on a non-numeric column H,
                            ' which lands in the outer Catch as an invalid amount. For example
                            ' 2340.2 is stored as "2,340.20".
                            Dim dCorrectionAmount As Decimal = saPDF(7)
                            Dim sAmount As String = Format(dCorrectionAmount, "#,##0.00")
                            Try
                                ' The date check is read from imError after the call, so it is
                                ' cleared first to keep an earlier failure from counting against
                                ' this row; an empty column B is flagged the same way.
                                imError = 0
                                If sDate <> "" Then
                                    sDate = moddata.ModDataTestImportDate(sDate)
                                Else : imError = 1
                                End If
                                If imError <> 0 Then
                                    imError = 0
                                    pfunCreatePaydownList.Add(sRow & " " & "Paydown detected with invalid Column B Paydown date= " & sDate)
                                    Exit For
                                End If
                                ' The paydown is stored before the optional rate, so a row with
                                ' both adds a P entry and then an R entry for the same ID and
                                ' date.
                                Call modsubFASBChangesIntoArray("P", sCusip, sDate, sAmount)
                                Try
                                    ' Column G on a paydown row is optional. Only a positive rate
                                    ' is stored, to five decimals, so 4.5 becomes "4.50000"; a
                                    ' blank, zero, negative or unreadable value is passed over
                                    ' without an error.
                                    If Trim(saPDF(6)) <> "" Then
                                        dCorrectionAmount = saPDF(6)
                                        If dCorrectionAmount > 0 Then
                                            sAmount = Format(dCorrectionAmount, "#0.00000")
                                            Call modsubFASBChangesIntoArray("R", sCusip, sDate, sAmount)
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try
                            Catch ex As Exception
                                pfunCreatePaydownList.Add(sRow & " " & "Paydown detected with invalid Column B Paydown date= " & saPDF(1))
                                Exit For
                            End Try
                        Catch ex As Exception
                            pfunCreatePaydownList.Add(sRow & " " & "Paydown detected with invalid Column H Paydown amount= " & saPDF(7))
                            Exit For
                        End Try

                        GoTo EndRowLoop
RateChangeString:
                        Try
                            ' The new rate must be a positive number. Zero or less adds an error
                            ' and ends the row; non-numeric text throws into the outer Catch with
                            ' the same message.
                            Dim dNewInt As Decimal = saPDF(6)
                            Dim sNewInt As String = Format(dNewInt, "#0.00000")
                            If dNewInt <= 0 Then
                                pfunCreatePaydownList.Add(sRow & " " & "Rate change detected with invalid Column G new Rate = " & saPDF(6))
                                Exit For
                            End If
                            Try
                                imError = 0
                                If sDate <> "" Then
                                    sDate = moddata.ModDataTestImportDate(sDate)
                                Else : imError = 1
                                End If
                                If imError <> 0 Then
                                    imError = 0
                                    pfunCreatePaydownList.Add(sRow & " " & "Rate change detected with invalid Column B rate change date= " & sDate)
                                    Exit For
                                End If
                                Call modsubFASBChangesIntoArray("R", sCusip, sDate, sNewInt)
                                Try
                                    'can be both in one row
                                    If UBound(saPDF) > 6 AndAlso Trim(saPDF(7)) <> "" Then
                                        dNewInt = saPDF(7)
                                        If dNewInt > 0 Then
                                            sNewInt = Format(dNewInt, "#0.00000")
                                            Call modsubFASBChangesIntoArray("P", sCusip, sDate, sNewInt)
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try
                            Catch ex As Exception
                                pfunCreatePaydownList.Add(sRow & " " & "Rate change detected with invalid Column B rate change date " & saPDF(1))
                                Exit For
                            End Try

                        Catch ex As Exception
                            pfunCreatePaydownList.Add(sRow & " " & "Rate change detected with invalid Column G new Rate = " & saPDF(6))
                            Exit For

                        End Try
                        GoTo EndRowLoop

EndRowLoop:
                    Catch ex As Exception

                    End Try
nextr:
                Next
                ' Checked after every row. When the list exceeds imMaxFASBimporterrors (200, set
                ' in Load), a closing line is added and the outer loop stops, so the 201st error
                ' ends the import.
                If pfunCreatePaydownList.Count > imMaxFASBimporterrors Then
                    pfunCreatePaydownList.Add("More than " & Format(imMaxFASBimporterrors, "#0") & " errors.  Canceling process.")
                    Exit For
                End If
            Next
            ' The bar is moved past the row count to finish it, and a cancel is reported as the
            ' last entry.
            moddata.ModForm.qsubPBar(alin.Count + 3, 0, "")
            If bmCancelPBar = True Then pfunCreatePaydownList.Add("Canceled ...")
        Catch ex As Exception
            ' Anything not caught per row ends the whole list with one general message.
            pfunCreatePaydownList.Add("Unknown error while trying to create Paydowns and Rate Change list")
        End Try
        Return pfunCreatePaydownList
    End Function
    Private Function pfunCHANGES(ByVal sInput As String) As String
        pfunCHANGES = ""
        Dim saPDF(), sPaydownDate As String
        'list the 7 columns changes after the overall import and before you create a new array.
        'columns: =,PaydownDate,NewInterestRate,CurrentBalance,PaydownAmount,Math(BxCount),Code

        saPDF = Split(sInput, cmChar, -1, CompareMethod.Text)
        Try
            ' Rows with fewer than 7 columns, and rows with an empty column B, return "" and store
            ' nothing.
            If UBound(saPDF) <= 5 Then GoTo CHANGESEndChangeRow
            'gather paydown date and rate change date from column B
            sPaydownDate = ""
            ' Every Exit For leaves this one-pass loop for the labels below, with pfunCHANGES
            ' holding the first error or still "".
            For imLoop2 As Integer = 1 To 1 'dummy loop for a 1 line do loop  for easy exit this nested line loop
                If Trim(saPDF(1)) = "" Then Exit For
                sPaydownDate = Trim(saPDF(1))
                imError = 0
                If sPaydownDate <> "" Then
                    sPaydownDate = moddata.ModDataTestImportDate(sPaydownDate)
                Else : imError = 1
                End If
                If imError <> 0 Then
                    imError = 0
                    pfunCHANGES = "CHANGES detected with invalid Column B Paydown date= " & sPaydownDate
                    Exit For
                End If
                'check for 29th of the month etc. now
                sPaydownDate = modfunFASBcheckfor28th(sPaydownDate)
                'OK NOW WE HAVE DATE AND RATE CHANGE
                'now, rate change in their G column
                Dim sAccount As String = Trim(saPDF(0))
                If Trim(saPDF(6)) <> "" Then
                    Dim dRateChange As Decimal
                    Try
                        ' For example, G = 3.25 stores R with "3.25000". G = 0 or less returns the
                        ' invalid rate message, and column H is then not read.
                        dRateChange = saPDF(6)
                        Dim sRateChange As String = Format(dRateChange, "#0.00000")
                        If dRateChange <= 0 Then
                            pfunCHANGES = "Rate change detected with invalid Column G new Rate = " & saPDF(6)
                            Exit For 'get out of the scary loop 
                        End If
                        Try
                            ' A failure while storing returns "Error: " with the exception's
                            ' message.
                            Call modsubFASBChangesIntoArray("R", sAccount, sPaydownDate, sRateChange)
                        Catch ex As Exception
                            pfunCHANGES = "Error: " & ex.Message.ToString
                            GoTo CHANGESEndReleaseArrayIndex
                        End Try
                    Catch ex As Exception
                        pfunCHANGES = "Rate change detected with invalid Column G new Rate = " & saPDF(6)
                        Exit For 'get out of the scary loop
                    End Try
                End If
                'now the paydown amount in their h column.  I have seen this combined in the same row..   INPUT: +2340.20EAL0
                If UBound(saPDF) > 6 AndAlso Trim(saPDF(7)) <> "" Then
                    Dim dPaydownAmount As Decimal
                    Try
                        dPaydownAmount = saPDF(7)
                        Dim sAmount As String = Format(dPaydownAmount, "#,##0.00")
                        ' A zero amount in H is accepted and stored nowhere. Any nonzero amount,
                        ' positive or negative, is stored as P with two decimals.
                        If dPaydownAmount = 0 Then
                            ' ---doesn't make client sense to do anything with remove here ---
                        Else
                            Try
                                Call modsubFASBChangesIntoArray("P", sAccount, sPaydownDate, sAmount)
                            Catch ex As Exception
                                pfunCHANGES = "Error: " & ex.Message.ToString
                                GoTo CHANGESEndReleaseArrayIndex
                            End Try
                        End If
                        GoTo CHANGESEndChangeRow
                    Catch ex As Exception
                        pfunCHANGES = "Paydown detected with invalid Column H Paydown amount= " & saPDF(7)
                        Exit For 'get out of the scary loop 
                    End Try

                End If
            Next
' Both labels lead to the normal exit, with pfunCHANGES already holding "" or the message.
CHANGESEndChangeRow:
CHANGESEndReleaseArrayIndex:
            GoTo CHANGESEndChangeSub
        Catch ex As Exception
            pfunCHANGES = "Unknown error with CHANGES on this row."
        End Try
CHANGESEndChangeSub:
    End Function

    Private Sub psubOpenExcelThreadStart()
        ' Runs on oThread. It opens the progress bar, clears imError and the cancel flag, does the
        ' work and closes the bar; an exception goes to qsubThreadExError instead of escaping the
        ' thread. The print and report starters follow the same steps.
        Try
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
        ' An empty result means success. Otherwise entry 0 is skipped and entries 1 onward are
        ' shown one per line in an error box.
        Dim alReturn As ArrayList = modExcelFormulas.modExcelVALREREL501(samRecord, sParOrPrincipal, iRetroViewWhichSchedule)
        If alReturn.Count > 0 Then
            Dim saError As String = smFeed
            For i As Integer = 1 To alReturn.Count - 1
                saError &= alReturn(i) & smFeed
            Next
            qsubOK(saError, "Error")
        End If
        alReturn = New ArrayList
        ' The bar is set past the retro array's upper bound, and cancelling is allowed only while
        ' the workbook is built.
        qsubPBar(UBound(dRetroArray) + 11, 0, " ")
        bmAllowPBarToCancel = False
    End Sub

    ''' <summary>
    ''' A BALANCE change row (ID, date, new balance in slot 2) into the CHANGES lists as the loan's
    ''' balance for that month. Returns "" when stored, otherwise the error.
    ''' </summary>
    Private Function pfunBALANCECHANGES(ByVal sInput As String) As String
        Dim saBalance() As String = Split(sInput, cmChar, -1, CompareMethod.Text)
        ' Fewer than three columns, or a blank date, is not an error: nothing is stored and "" is
        ' returned.
        If UBound(saBalance) < 2 OrElse Trim(saBalance(1)) = "" Then Return ""
        imError = 0
        Dim sBalanceDate As String = moddata.ModDataTestImportDate(Trim(saBalance(1)))
        If imError <> 0 Then
            imError = 0
            Return "BALANCE change detected with invalid date = " & saBalance(1)
        End If
        ' The date goes through modfunFASBcheckfor28th, as the CHANGES rows' dates do.
        sBalanceDate = modfunFASBcheckfor28th(sBalanceDate)
        Dim dBalance As Decimal
        Try
            dBalance = CDec(Trim(saBalance(2)))
        Catch ex As Exception
            Return "BALANCE change detected with invalid balance = " & saBalance(2)
        End Try
        ' Zero is accepted and only a negative balance is refused. For example 12345.6 is stored
        ' as B with "12,345.60".
        If dBalance < 0 Then Return "BALANCE change detected with invalid balance = " & saBalance(2)
        Try
            modsubFASBChangesIntoArray("B", Trim(saBalance(0)), sBalanceDate, Format(dBalance, "#,##0.00"))
        Catch ex As Exception
            Return "Error: " & ex.Message.ToString
        End Try
        Return ""
    End Function


    ' The F6 calculation, its thread, the print and report streams: as screen 502's.
    Private Sub psubF6()
        ' Each run starts with an empty almRecords, which the report stream later reads record by
        ' record.
        iMaturedEarly = 0
        bFirstRowPastedOkay = False
        almRecords = New ArrayList
        Dim sMsg As String = ""
        ' A fresh paste resets the period: the months box goes back to 1, and the second period
        ' and pass-one interest are cleared. bIAmLoaded is False only while the box text changes.
        If bTheyPasted Then

            bDoingIssueCosts = False

            alReDoArray = New ArrayList

            bIAmLoaded = False
            CBFontSize.Text = "1"
            iSecondPeriodMonths = 0
            alPass1Interest = New ArrayList
            bIAmLoaded = True
        End If

        Label1.Visible = False
        Label8.Visible = False
        Cursor = Cursors.WaitCursor

        ' Print, reports and copy stay hidden during the import. They come back below only when
        ' mMenuF2 is enabled again by the end of the run.
        LabelF2.Visible = False
        LabelF8.Visible = False
        LabelF3.Visible = False
        mMenuF2.Enabled = False
        mMenuF3.Enabled = False

        CBFontSize.Visible = False

        ' RTB2 is refilled before each import.
        RTB2.Text = pfunRTB2Text()

        Call psubSetLV1ColumnNames()

        sMsg = ""
        Dim bUserCancellled As Boolean = False

        ' Nothing below the column names runs unless pfunPasteData returns True.
        If pfunPasteData() Then
            Call qfunIsEitherThreadAlive()
            If bTheyPasted Then
                ' psubGetMultipleFeeColumns sets bmCancelPBar when the fee choice is cancelled;
                ' that is kept as a user cancel so no extra cancelled message appears later.
                Call psubGetMultipleFeeColumns()
                If bmCancelPBar Then
                    bUserCancellled = True
                End If
            End If

            If Not bmCancelPBar Then

                ' With bAlwaysDoTotalsOnly off, a paste of 1,500 rows against a threshold of 1,000
                ' asks the totals-only question, and 800 rows do not. With it on, the question
                ' comes only at or below the threshold, whether or not the rows were pasted.
                If Not bAlwaysDoTotalsOnly Then
                    If bTheyPasted Then
                        If alPastedArray.Count > dSubtotalsOnlyThresholdCount Then
                            psubAskTotalsOnlyOption(alPastedArray.Count)
                        End If
                    End If
                Else
                    If alPastedArray.Count <= dSubtotalsOnlyThresholdCount Then
                        psubAskTotalsOnlyOption(alPastedArray.Count)
                    End If
                End If

                ' The import runs psubF6ThreadForLoans on oThread, started by qsubPBarStartoThread
                ' under an "Importing" bar.
                oThread = New Threading.Thread(AddressOf psubF6ThreadForLoans)
                qsubPBarStartoThread(Me, "Importing")

            End If

        End If


        ListView1.Refresh()
        If mMenuF2.Enabled Then
            LabelF8.Visible = True 'new 7/26/12 - even if user has pressed OK, he may later want to run reports.
            LabelF3.Visible = True
            ' When loan fees are instead principal, Label8 and the months box stay hidden, as does
            ' the multi-month line of the done message below.
            If Not bmFASBLoanFeesAreInsteadPrincipal Then
                CBFontSize.Visible = True
                Label8.Visible = True

                Label8.BringToFront()
                Label8.Refresh()
            End If

            sExcelReportFileName = sExcelReportFileNameOpened
        End If

        bDoingIssueCosts = False
        If bDoingIssueCosts Then
            GroupBox2.Visible = False
        Else
            ' GroupBox2 shows only for choice "13", and only when VALREREL53 is not active.
            Select Case smUSCchoice
                Case "13" 'removed for retro FAS "40"
                    If Not bmVALREREL53IsActive Then
                        GroupBox2.Visible = True
                    Else
                        GroupBox2.Visible = False
                    End If
                Case Else
                    GroupBox2.Visible = False
            End Select
        End If

        ' When VALREREL53 is active the report list is never offered, even after a successful
        ' import.
        If bmVALREREL53IsActive Then
            LabelF8.Visible = False
        End If

        ' The pasted rows are released once they have been imported.
        alPastedArray = New ArrayList

        Try
            'something's causing problems with the last line of RTB2; 
            'I beieve it to be this scrolltocaret
            RTB2.SelectionStart = RTB2.TextLength - 1
            RTB2.SelectionLength = 1
            ' After errors the text is left at its start instead of scrolled to the end. Any
            ' failure here is ignored, and ListView1 ends up with the focus either way.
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

        ' The flag is cleared only while the message shows and is set again afterwards, so later
        ' code still sees the cancel. A cancel made at the fee choice shows no message.
        If bmCancelPBar Then
            bmCancelPBar = False
            If Not bUserCancellled Then
                qsubOK("All records may not be accounted for.", "Operation canceled")
            End If
            bmCancelPBar = True
        Else
            ' bFirstRowPastedOkay was cleared at the start of the run, so this warning comes only
            ' from the current import.
            If bFirstRowPastedOkay Then
                qsubOK(modfunVALRERELFirstPastedRow(), "First row appears to be a record")
            End If

            If Label1.Visible Then
                'Label1.Visible only really appears at the end of retrieving a Master file or an import file.
                'extra info when importing a loan file:
                If imPurgedLoansWhichWereNotPaidOff > 0 Then
                    sMsg = smFeed
                    sMsg = sMsg & "Note:" & smFeed
                    sMsg = sMsg & imPurgedLoansWhichWereNotPaidOff & modfunPlural(imPurgedLoansWhichWereNotPaidOff, " record was ", " records were ") & "in the prior month Master File but not in the current Import file." & smFeed
                    sMsg = sMsg & "The system assumes these record(s) were deliberately purged and, as such, will:" & smFeed
                    sMsg = sMsg & "     Flag the record as being paid off." & smFeed
                    sMsg = sMsg & "          The effective import date will become the record's Early Payoff Date unless the record already has an Early Payoff Date." & smFeed
                    sMsg = sMsg & "     Recognize any remaining deferral (for which there normaly would not be any to take)." & smFeed
                    sMsg = sMsg & "     Add the record at the bottom of the list with "" (Missing)*"" following the ID number." & smFeed
                    sMsg = sMsg & smFeed
                    sMsg = sMsg & "It is recommended you review these records to ensure they are not missing due to other reasons." & smFeed
                    sMsg = sMsg & smFeed
                    qsubOK(sMsg & qfunPadForBiggerMsgBox(400), "Records(s) missing from Import file")
                    ' The counter is cleared once shown, so the next import does not repeat the
                    ' note.
                    imPurgedLoansWhichWereNotPaidOff = 0
                End If
                ' The trial summary appears once per session and only for a pasted file.
                If qfunTrialDemo() Then
                    If Not bIShowedDemoMessage Then 'only when we paste entire file, not on the graph screen where demolines and graphs can be copied into the rtb2 which re-initiates F6

                        If bTheyPasted Then
                            sMsg = smFeed
                            sMsg = sMsg & cmBold & cmGreen & "The system has:" & smFeed
                            sMsg = sMsg & "     Imported records (and changed the Calendar to coincide with the file import month and year (day is not relevant))." & smFeed
                            If Not bmFASBLoanFeesAreInsteadPrincipal Then
                                sMsg = sMsg & "     Calculated an effective interest rate for each record" & smFeed
                            End If
                            sMsg = sMsg & "     Calculated par/principal balances for the month" & smFeed
                            If Not bmFASBLoanFeesAreInsteadPrincipal Then
                                sMsg = sMsg & "     Calculated fee income and expense recognition and deferral balances for the month" & smFeed
                            End If
                            sMsg = sMsg & smFeed
                            sMsg = sMsg & "If a Master File existed for the previous month, the system compared records in the current import file to those which were imported last month, making necessary updates.  Please see ""System Overview"", below)." & smFeed
                            sMsg = sMsg & smFeed
                            sMsg = sMsg & cmBold & "You can now:" & smFeed
                            If Not bAlwaysDoTotalsOnly Then
                                sMsg = sMsg & "     Double click a row and view a lifetime recognition schedule." & smFeed
                            Else
                                sMsg = sMsg & "     Double click the first row and view lifetime recognition for the first record in the file." & smFeed
                            End If

                            If Not bmVALREREL53IsActive Then
                                sMsg = sMsg & "     Click """ & Trim(LabelF8.Text) & """ and generate monthly accounting reports and create a general ledger posting file." & smFeed
                            End If
                            sMsg = sMsg & "     Export the display:" & smFeed
                            sMsg = sMsg & "          Click """ & Trim(LabelF3.Text) & """ and then paste elsewhere, such as to Excel." & smFeed
                            sMsg = sMsg & "          Click """ & Trim(LabelF5.Text) & """ and automatically populate an Excel worksheet." & smFeed
                            sMsg = sMsg & "     Import a Master File (now or any time in the future)." & smFeed
                            sMsg = sMsg & smFeed
                            sMsg = sMsg & "You can also ...." & smFeed
                            sMsg = sMsg & "Change the calendar date and calculate this file ""as of"" a different month." & smFeed
                            sMsg = sMsg & "     If this is a current file, set calendar to the end of your fiscal year for income, expense projection." & smFeed
                            If Not bmFASBLoanFeesAreInsteadPrincipal Then
                                sMsg = sMsg & "Set dropdown ""Number of months to calculate"" to span multiple months (a period)." & smFeed
                                sMsg = sMsg & "     Deferral recognition column will represent the sum of all months." & smFeed
                            End If
                            sMsg = sMsg & smFeed
                            sMsg = sMsg & smFeed
                            ' The long description of the system is taken from
                            ' pfunVALREREL502Overview.
                            sMsg = sMsg & pfunVALREREL502Overview("") & smFeed
                            qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(600), "Done with import", "O", "O", "")
                            bIShowedDemoMessage = True
                        End If
                    End If
                End If
            End If
        End If 'not cancel pbar

        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default


    End Sub

    Private Sub psubF6ThreadForLoans()
        Try
            Call qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False

            ' Fills the list from the imported records; the graph below is built only if that was
            ' not cancelled.
            Call psubFillListViewForLoans()

            If Not bmCancelPBar Then
                ' Graph data is written only while accumulating and for periods longer than one
                ' month; a one-month period leaves the accumulators as they are.
                If bmGraphAccumulateData Then
                    If imGraphPeriodInMonths > 1 Then
                        Dim alData As New ArrayList
                        Dim iSwitch As Double = 1
                        Dim sPrefix As String = "Net fee income: "
                        Dim sPrefixTHREE As String = "+ " & sPrefix
                        ' A negative total in slot 0 flips the sign of that series. A total of
                        ' -120 becomes "Net fee expense: 120.00", and each monthly amount of the
                        ' first series is multiplied by -1 too.
                        If imGraphMonthlyAmounts(0) < 0 Then
                            iSwitch = -1
                            sPrefix = "Net fee expense: "
                            sPrefixTHREE = "- fee expense: "
                            imGraphMonthlyAmounts(0) = imGraphMonthlyAmounts(0) * iSwitch
                        End If

                        ' Heading rows start with cmChar and have an empty first field; month rows
                        ' are the month description, cmChar, then the amount.
                        alData.Add(cmChar & sPrefix & Format(imGraphMonthlyAmounts(0), "#,##0.00"))

                        Dim i As Integer = 0
                        For i = 1 To imGraphPeriodInMonths
                            alData.Add(smGraphRowDescriptions(i) & cmChar & Format(imGraphMonthlyAmounts(i) * iSwitch, "#,##0.00"))
                        Next


                        ' The other two series have no stored total, so each is summed from months
                        ' 1 to the period length.
                        Dim dTot As Double = 0
                        For i = 1 To imGraphPeriodInMonths
                            dTot = dTot + imGraphMonthlyAmountsTHREE(i)
                        Next

                        alData.Add(cmChar & "")
                        alData.Add(cmChar & "Interest " & sPrefixTHREE & Format(dTot, "#,##0.00"))
                        For i = 1 To imGraphPeriodInMonths
                            alData.Add(smGraphRowDescriptions(i) & cmChar & Format(imGraphMonthlyAmountsTHREE(i), "#,##0.00"))
                        Next

                        dTot = 0
                        For i = 1 To imGraphPeriodInMonths
                            dTot = dTot + imGraphMonthlyAmountsTWO(i)
                        Next

                        alData.Add(cmChar & "")
                        alData.Add(cmChar & "Cash flow principal and interest: " & Format(dTot, "#,##0.00"))
                        For i = 1 To imGraphPeriodInMonths
                            alData.Add(smGraphRowDescriptions(i) & cmChar & Format(imGraphMonthlyAmountsTWO(i), "#,##0.00"))
                        Next

                        ' The rows are saved to the company's file in column 15 and loaded onto
                        ' the clipboard from that file.
                        Dim sFile As String = samCompanies(0, 15)
                        Call modDatasubSaveAnyFileNew(sFile, "ReportView", alData, True)
                        ModForm.qsubSetDataObjectFromAFile(sFile)

                        ModForm.qsubOK(moddatafunHowToCreateAGraph() & ModForm.qfunPadForBiggerMsgBox(200), "Open Excel and view a graph")
                        ' Accumulation ends here, and the first series and the descriptions are
                        ' cut back to two slots.
                        bmGraphAccumulateData = False
                        imGraphPeriodInMonths = 0
                        ReDim imGraphMonthlyAmounts(1)
                        ReDim smGraphRowDescriptions(1)
                    End If
                End If
            End If

            Call qsubPBarEndoThread()

            ' Screen 501 lists the pasted records only; the list gets its horizontal bar.
            ModInvokeDelegates.ModInvokeFormStep(Me, Sub() If Label1.Visible Then Call psubListViewSetHorizontalBar(ListView1, LBar2))
        Catch ex As Exception

            Call qsubThreadExError(ex.Message, ex.ToString)

        End Try
        ' Flags are cleared on every exit, including after an exception.
        imError = 0
        bmCancelPBar = False
    End Sub

    Private Sub psubPrintListView(ByVal buseRV As Boolean)

        ' The thread reads bUseReportView to choose between the report view and a direct print.
        bUseReportView = buseRV
        Me.Cursor = Cursors.WaitCursor
        bmCancelPBar = False
        oThread = New Threading.Thread(AddressOf psubPrintListViewThreadStart)
        qsubPBarStartoThread(Me, "Reports")
        ' imRVWidthReportNumber is 1 after every print, whichever path ran.
        imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(Me.ListView1)
        psubModColorSetFontSizes()
        ' While a PDF is being made the page buffer is left filled for it; otherwise it is
        ' emptied.
        If bDoingPDF = False Then salPage = New ArrayList
        bmCancelPBar = False
        qsubDoing(False, "")
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub psubPrintListViewThreadStart()
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            psubPrintListViewThread()
            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
        End Try
        imError = 0
    End Sub
    Private Sub psubPrintListViewThread()

        Dim imLoopCount As Integer
        Dim imListCount As Integer = ListView1.Items.Count
        ' The bar is sized to the list's row count.
        qsubPBar(-1, imListCount, "Formatting " & Format(imListCount, "#,##0") & " rows for the next display")
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        ' The report text starts with the choice's name and the "as of" caption taken from list
        ' column 3.
        MLVText = modfunUSCname(smUSCchoice) & smFeed
        MLVText = MLVText & "Calculation, Accumulated and Balances as of " & ListView1.Columns(3).Text & smFeed
        salPage = New ArrayList
        salPage.Add(cmLineOne)
        salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
        imTitleLines = 4 'total guess used for schedule print with title lines and spaces etc at top of page to print page 2 + lines down.. could go smaller
        '3/7/2012 if bButOnlyOnceAMultipleFeesColumnForHeaders has been set in advance to populate their multiple fees into ClientDaily.  reset it back and give me back my old headers when working on a schedule
        If bmVALREREL10ImportMultipleFees = True AndAlso smVALREREL10ImportMultipleFeesTheirColumnHeaders <> "" Then
            MLVText = MLVText & smVALREREL10ImportMultipleFeesTheirColumnHeaders & smFeed
            salPage.Add(smVALREREL10ImportMultipleFeesTheirColumnHeaders)
            imTitleLines += 1
        End If
        salPage.Add("<Underline>")
        Try
            ReDim RF(12)
            ReDim RD(12)
            RF(0) = "L19"
            RF(1) = "R07"
            RF(2) = "R13"
            RF(3) = "R13"
            RF(4) = "R13"
            RF(5) = "R13"
            RF(6) = "R14" 'was L14 which did not work and the line itself would not print but no errors
            RF(7) = "R14" '  "
            RF(8) = "R08"
            RF(9) = "R03"
            RF(10) = "R06"
            RF(11) = "R02"
            RF(12) = "R04"
            ' Ends as the thirteen column codes, each followed by cmChar, then the sort list, so
            ' the report view gets both in one string.
            smFormReportViewSortStuff = ""
            Dim imLoop As Integer = 0
            For imLoop = 0 To 12
                RD(imLoop) = Trim(ListView1.Columns(imLoop).Text)
                smFormReportViewSortStuff = smFormReportViewSortStuff & RF(imLoop) & cmChar
            Next
            salPage.Add(modfunListViewJoin("C")) 'make the column header to print every page
            Dim sSortColumns As String = "30,4,5,8,24,25,26,27,3,7,29,30,30"
            smFormReportViewSortStuff = smFormReportViewSortStuff & sSortColumns
            smFormReportViewTotals = sScheduleTotalLines
            ' The bar moves and cancel is checked every 25 rows; a cancel jumps to the cleanup at
            ' EndPrintListView.
            For imLoopCount = 0 To ListView1.Items.Count - 1
                If (imLoopCount + 1) Mod 25 = 0 Then
                    qsubPBar(imLoopCount + 1, 0, " ")
                    If bmCancelPBar = True Then GoTo EndPrintListView
                End If
                Dim iMaxColumns As Integer = 12 ' smaller definitely not, larger possibly.  Any more than 12 and the pdf would need to go landscape.
                ' Rows are cut to 13 cells. A row with 10 cells gets slots 0 to 9 from its cells
                ' and slots 10 to 12 cleared, so nothing from the previous row is carried over.
                If ListView1.Items(imLoopCount).SubItems.Count < 13 Then iMaxColumns = ListView1.Items(imLoopCount).SubItems.Count - 1
                For imRowIndex As Integer = iMaxColumns + 1 To 12
                    RD(imRowIndex) = ""
                Next
                For imRowIndex As Integer = 0 To iMaxColumns
                    RD(imRowIndex) = Trim(ListView1.Items(imLoopCount).SubItems(imRowIndex).Text)
                Next
                salPage.Add(modfunListViewJoin("Y"))
            Next
            Try
                'need to remove the correct number of totals lines above because the DO NOT PRINT will not remove the total lines always
                If iAmScheduleTotalLines > 0 AndAlso MLV.Count > iAmScheduleTotalLines Then
                    For imLoopCount = 0 To iAmScheduleTotalLines - 1
                        MLV.RemoveAt(MLV.Count - 1)
                    Next
                End If
            Catch
            End Try
            ' Both printer settings are forced to landscape and no report printer for this output,
            ' then restored afterwards.
            Dim bSave As Boolean = bmReportPrinter
            Dim bSave2 As Boolean = bmLandscape
            bmLandscape = True
            bmReportPrinter = False
            If bUseReportView = False Then
                ' No direct print is made while a PDF is being produced.
                If bDoingPDF = False Then qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
            Else
                bmAllowPBarToCancel = True
                imRVWidthReportNumber = 10
                bmAllowPBarToCancel = True

                ' One format letter for each of the 13 columns.
                smPopulateExcelWithColorColumnFormats = "A,R,M,M,M,M,M,M,D,N,R,A,N"

                qfunOpenAForm(FPBarForm, "REPORTVIEW")
                bmAllowPBarToCancel = False
                imRVWidthReportNumber = 1
                bmCancelPBar = False
            End If
            bmReportPrinter = bSave
            bmLandscape = bSave2
        Catch ex As Exception
            qsubOK(Err.Description & smFeed & smFeed & ex.ToString & smFeed & qfunPadForBiggerMsgBox(300), "An error occurred")
        End Try
' Reached on normal completion and on cancel alike, so the shared report state is always cleared.
EndPrintListView:
        bmAllowPBarToCancel = False
        smFormReportViewSortStuff = ""
        smFormReportViewTotals = ""
        'back to original because showing all the results now takes so long that people want to see them, canceling a showing it all was worthless for them
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(Me.ListView1)
        psubModColorSetFontSizes()
        ' The bar is moved past the row count to finish it.
        qsubPBar(imListCount + 1, 0, " ")
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        If MLVText Is Nothing Then MLVText = ""
        If bDoingPDF = False Then salPage = New ArrayList

    End Sub



    Private Sub psubF8ThreadForJV()
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            psubF8ThreadSub()
            qsubPBarEndoThread()
        Catch ex As Exception
            ' Unlike the other starters, an error leaves bmCancelPBar True, so the run is treated
            ' as stopped.
            qsubThreadExError(ex.Message, ex.ToString)
            imError = 0
            bmCancelPBar = True
            Exit Sub
        Finally
        End Try
        imError = 0
    End Sub

    Private Sub psubF8ThreadSub()

        ' Every report run starts with empty journal, method and cost center lists, so the
        ' allocation step below reads methods and cost centers again.
        almJVLineAmounts = New System.Collections.ArrayList
        almJVArray = New System.Collections.ArrayList
        almMethods = New System.Collections.ArrayList
        almCostCenters = New System.Collections.ArrayList
        imError = 0
        salPage = New System.Collections.ArrayList
        bmCancelPBar = False

        Me.Cursor = Cursors.WaitCursor

        Dim saSystemFile As String = saFName(4)
        Dim saSystemDefaultGLFile As String = saFName(5)
        Dim saEditPMethodsFile As String = saFName(19)
        ' smAPPU and imMaxFields are set to PPQ and 30 only for psubModCustomerPPQ and restored
        ' right after.
        Dim smHoldAPPU As String = smAPPU
        Dim iiHoldMaxFields As Integer = imMaxFields
        imMaxFields = 30
        smAPPU = "PPQ"
        psubModCustomerPPQ()
        smAPPU = smHoldAPPU
        imMaxFields = iiHoldMaxFields

        qsubPBar(-1, almRecords.Count, "Building report records ....")

        'needed by MVP Loader input!
        If bmVALREREL501Retro Then
            ' The three file names saved above are written back only for retro runs, undoing any
            ' change psubModCustomerPPQ made to them.
            saFName(4) = saSystemFile
            saFName(5) = saSystemDefaultGLFile
            saFName(19) = saEditPMethodsFile
        End If

        Dim siex As Integer = 0
        Dim alNewArray As New System.Collections.ArrayList

        ' Par and accrual reports run with amCF(2) set to sWasDate and amCF(1) to the
        ' amortize-through date; for the par report, amCF(2) is set back from amCF(1) at the end.
        If bParAmortizationReport Or bInterestAccrualReport Then
            amCF(2) = sWasDate
            amCF(1) = sParAmortizeThruDate
        End If

        For siex = 0 To almRecords.Count - 1
            If (siex + 1) Mod 25 = 0 Then
                qsubPBar(siex + 1, 0, " ")
                If bmCancelPBar = True Then
                    Exit For
                End If
            End If
            ' Each stored record is unpacked into samRecord, changed there, and packed again into
            ' alNewArray.
            modUnpack(almRecords(siex))

            If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                ' With one record per fee, field 30 is passed through modfunRemoveDiamondsFromID
                ' before reporting.
                samRecord(30) = modfunRemoveDiamondsFromID(samRecord(30), False)
            End If

            If bParAmortizationReport = False Then
                Select Case smUSCchoice
                    Case "13", "40"
                        ' For accrual, field 13 holds smdot-separated parts. Part 0 goes into
                        ' field 3 while the payment stream is computed, and field 3 is restored
                        ' afterwards.
                        If bInterestAccrualReport Then
                            Dim smaFix As String() = Split(samRecord(13), smdot, -1, CompareMethod.Text)
                            Dim smSaveContract As String = samRecord(3)
                            samRecord(3) = smaFix(0)
                            Dim smPack As String = modPack()
                            Dim iNumberOfMonthsForComputedAmortization As Integer = iSecondPeriodMonths
                            ' The number of months summed is iSecondPeriodMonths, at least 1. With
                            ' 3 months and a 12-entry stream, entries 9 to 11 are summed; when the
                            ' stream is shorter, the negative indexes are skipped.
                            If iNumberOfMonthsForComputedAmortization < 2 Then iNumberOfMonthsForComputedAmortization = 1
                            Dim curSumForAccrualAmortization As Decimal = 0
                            Dim alTemp As System.Collections.ArrayList = modfunFASBBondPaymentStream(False, amCF(2), "")
                            Dim smaString() As String = Nothing
                            For ii = alTemp.Count - iNumberOfMonthsForComputedAmortization To alTemp.Count - 1
                                If ii >= 0 Then
                                    smaString = Split(alTemp(ii), cmChar, -1, CompareMethod.Text)
                                    curSumForAccrualAmortization += CDec(smaString(2))
                                End If
                            Next ii
                            ' Unpacking the record packed before the stream call brings samRecord
                            ' back to its state at that point, contract part included.
                            modUnpack(smPack)
                            ' Field 13 gains the summed amount, field 10 of the last stream entry
                            ' and sAccrualJVisFor, each after smdot. Fields 9 and 10 then take
                            ' parts 1 and 2 of the original field 13.
                            samRecord(13) &= smdot & Format(curSumForAccrualAmortization, "#,##0.00") & smdot & smaString(10) & smdot & sAccrualJVisFor
                            samRecord(9) = smaFix(1)
                            samRecord(10) = smaFix(2)
                            samRecord(3) = smSaveContract
                        End If
                        ' Choices 13 and 40 map fields 2, 29 and 22 into 14, 17 and 12; other
                        ' choices map 19 and 27 and leave 12 empty.
                        samRecord(14) = samRecord(2)
                        samRecord(17) = samRecord(29)
                        samRecord(12) = samRecord(22)
                    Case Else
                        samRecord(14) = samRecord(19)
                        samRecord(17) = samRecord(27)
                        samRecord(12) = ""
                End Select

                ' Field 8 moves to 4 and is then cleared; 6 is copied to 11 and 1 to 15.
                samRecord(4) = samRecord(8)
                samRecord(8) = ""
                samRecord(11) = samRecord(6)
                samRecord(15) = samRecord(1)

                ' Fields 9 and 10 hold backslash-separated pairs, and each record becomes two.
                ' With field 9 "100\25", a principal record with 100 is packed here. A record
                ' typed "E" with 25, its field 24 taken from the second part of field 22 or
                ' "0.00", is packed below.
                If bmFASBLoanFeesAreInsteadPrincipal Then
                    Dim smOne() As String = Split(samRecord(9), "\", -1, CompareMethod.Text)
                    Dim smTwo() As String = Split(samRecord(10), "\", -1, CompareMethod.Text)
                    samRecord(9) = smOne(0)
                    samRecord(10) = smTwo(0)
                    alNewArray.Add(modPack())
                    'two records.  One is for principal, other is for fees....
                    samRecord(11) = "E"
                    samRecord(9) = smOne(1)
                    samRecord(10) = smTwo(1)
                    Dim smaString() As String = Split(samRecord(22), "\", -1, CompareMethod.Text)
                    If UBound(smaString, 1) > 0 Then
                        samRecord(24) = smaString(1)
                    Else
                        samRecord(24) = "0.00"
                    End If
                End If 'bmFASBLoanFeesAreInsteadPrincipal

            Else
                ' The par report sets fixed values, takes fields 9 and 10 from parts 3 and 4 of
                ' field 13, then recalculates the record by its 1-based position.
                samRecord(6) = 3
                samRecord(12) = samRecord(22)
                samRecord(4) = samRecord(2)
                samRecord(17) = samRecord(29)
                samRecord(5) = "0.00"
                samRecord(15) = samRecord(1)
                samRecord(18) = ""
                samRecord(19) = "0.00"
                samRecord(20) = "0"
                samRecord(8) = ""
                Dim smaString() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text)
                samRecord(9) = smaString(3)
                samRecord(10) = smaString(4)
                qsubCalcOneRecord(siex + 1)
                qsubUpdateSamRecord()
            End If

            alNewArray.Add(modPack())
        Next siex
        qsubPBar(almRecords.Count + 1, 0, " ")

        If bmCancelPBar = False Then
            ' The filters apply in this order, each to the output of the one before.
            If bNewRecordsReport Then
                alNewArray = pfunModReportNewRecordsOnly(alNewArray, sCalcDate)
            End If
            If bZeroBalanceReport Then
                alNewArray = pfunModReportZeroBalanceRecordsOnly(alNewArray)
            End If
            If bTakeAllThisMonth Then
                alNewArray = pfunModReportTakeAllThisMonth(alNewArray)
            End If
            imRVWidthReportNumber = 2
            Try
                bmAllowPBarToCancel = True
                ' When nothing is left, the bar is stepped to its end, the user is told, and
                ' cancel is set so no report, allocation, journal or posting file follows.
                If alNewArray.Count = 0 Then
                    psubmodLVUpdatePbar(1, "Reading records ...", 1, 10)
                    psubmodLVUpdatePbar(3, "", 11, 0)
                    Dim smMessage As String = ""
                    smMessage = "No records meet the requirements." & smFeed
                    qsubOK(smMessage, "Nothing to report")
                    bmCancelPBar = True

                Else
                    ' Par and accrual reports sort by fields 3, 9 and 10. The others sort by 3, 9,
                    ' 10 and 11 and add a title suffix for choice 13.
                    If bInterestAccrualReport Or bParAmortizationReport Then
                        If bParAmortizationReport Then
                            modReportingSortWork(alNewArray, "3,9,10", "9,10", "USCPARAMORTIZATION", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                            imRVWidthReportNumber = 3
                        Else
                            modReportingSortWork(alNewArray, "3,9,10", "9,10", "USCBONDACCRUAL", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                            imRVWidthReportNumber = 4
                        End If
                    Else 'ends bInterestAccrualReport = True
                        Select Case smUSCchoice
                            Case "13" 'fasbtb
                                If RB6.Checked = True Then
                                    If bDoingIssueCosts = False Then
                                        bFASBDiscountIsIncome = False
                                    End If
                                End If
                                If bDoingIssueCosts Then
                                    sExtraReportTitle &= "  Column O, Costs"
                                Else
                                    sExtraReportTitle &= "  Premiums and Discounts"
                                End If
                        End Select
                        ' One format letter for each of the 12 report columns.
                        smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,D,N,R,R,A"
                        modReportingSortWork(alNewArray, "3,9,10,11", "9,10,11", "USCFASBTB", bIncludeDetail,
                       ListView1.Columns(3).Text, sExtraReportTitle)
                    End If

                End If

            Catch ex As System.Exception
                qsubInternalError("An error occurred while building the report." & smFeed, ex.ToString & smFeed)
                bmCancelPBar = True
            End Try
        End If
        bmAllowPBarToCancel = False

        alNewArray = New System.Collections.ArrayList

        If bmCancelPBar = False Then
            ' The report view is shown landscape without the report printer; both settings are
            ' restored afterwards.
            Dim bFormPrinterHold As Boolean = bmReportPrinter
            Dim bSaveLandscape As Boolean = bmLandscape
            bmLandscape = True
            bmReportPrinter = False
            qfunOpenAForm(FPBarForm, "REPORTVIEW")
            imRVWidthReportNumber = 1
            bmReportPrinter = bFormPrinterHold
            bmLandscape = bSaveLandscape
        End If
        modReportingClear()

        ' Setting the cancel flag here is how the new-records and zero-balance reports stop before
        ' allocation, journal voucher and posting file, since each of those steps tests it.
        If bIncludeTheJournal = False Then
            bmCancelPBar = True
        End If

        If (bmCancelPBar = False) And (bmAllocate = True) Then
            If bNewRecordsReport = False Then
                ' Methods and cost centers are read only when their lists are empty, and cost
                ' centers only if the methods read set no error.
                If almMethods.Count = 0 Then modAllocateReadMasterMethods()
                If (imError = 0) And (almCostCenters.Count = 0) Then modAllocateReadCostCenters()
                If imError = 0 Then
                    bmDidAnyAllocationsOccur = False
                    smJVLineDebits = "" 'used in accumulating each JV line.amount
                    salPage.Add(samCompanies(0, 4))
                    salPage.Add("As of: " & System.DateTime.Now)
                    salPage.Add("In, Out = counters for system purposes only.")
                    imTitleLines = 3 'valrerel15 starting point for jv allocation = fifth line
                    ' The allocation page begins with the company name, a time stamp and a
                    ' counters note, and imTitleLines is 3. The page is shown only if an
                    ' allocation occurred and columns were built.
                    almJVArray = modfunAllocateAllocate(almJVArray, False, True)  'False = Journal Voucher is not being created...emerging use of system.
                    If bmDidAnyAllocationsOccur Then
                        salPage.Add(" ")
                        Dim bAllocPrinterHold As Boolean = bmReportPrinter
                        bmReportPrinter = False
                        salPage.Add(" ")
                        If MLVColumns.Count > 0 Then
                            imRVWidthReportNumber = 9
                            qfunOpenAForm(FPBarForm, "REPORTVIEW")
                            imRVWidthReportNumber = 1
                        End If
                        bmReportPrinter = bAllocPrinterHold
                        salPage = New System.Collections.ArrayList
                    End If
                End If  'check for imError=0
            End If  'bNewRecordsReport
        End If 'check if allocate = true
        ' Any error left by the allocation step is cleared so the journal voucher still runs.
        imError = 0

        If bmCancelPBar = False Then
            ' The journal voucher is built and shown only when the run has not been cancelled, and
            ' again only if building it did not cancel.
            modJVCreateALittleJournalVoucher(sExtraReportTitle)
            If bmCancelPBar = False Then
                smReportViewBigTitle = "Monthly Report Stream: Journal Voucher"
                Call qfunOpenAForm(Me, "REPORTVIEW")
                imRVWidthReportNumber = 1
            End If

        End If

        smReportViewBigTitle = ""
        ' samRecord is set back to the layout for the current choice after the report changes.
        modsubUSCsetSamRecord(smUSCchoice)

        If bParAmortizationReport Then
            amCF(2) = amCF(1)
            bParAmortizationReport = False
        End If

        salPage = New System.Collections.ArrayList
        alMLVColumnNames = New System.Collections.ArrayList
        MLVColumns = New System.Collections.ArrayList
        MLV = New System.Collections.ArrayList
        MLVText = ""
        smFormReportViewSortStuff = ""

        If bmCancelPBar = False Then
            Dim sSaveDate As String = amCF(1)
            Dim dTempdate As Date = modGetDate(sCalcDate, True)
            ' amCF(1) is set to the calculation month's last day: the first three characters and
            ' everything from the sixth are kept, and characters four and five become the month's
            ' day count as two digits (28 to 31). amCF(1) is restored after the posting file.
            amCF(1) = sCalcDate.Substring(0, 3) & Format(System.DateTime.DaysInMonth(dTempdate.Year, dTempdate.Month), "00") & sCalcDate.Substring(5)
            salPage = modfunJVCreateUploadFile(smSSJournalCustomUploadCreate, almJVArray)
            If (bmCancelPBar = False) Then
                If salPage.Count > 0 Then
                    modDatasubSaveAnyFile(samCompanies(0, 17), "Posting file", salPage, False)
                    Dim alTemp As New System.Collections.ArrayList
                    For siex = 0 To salPage.Count - 1
                        ' The clipboard copy has smFeed removed from each line; the file keeps the
                        ' lines as built.
                        alTemp.Add(CStr(salPage(siex)).Replace(smFeed, ""))
                    Next
                    qsubCopyToClipboard(alTemp, True, samCompanies(0, 17))
                    smReportViewBigTitle = "General Ledger Postings"
                    qsubViewClipboard()
                    smReportViewBigTitle = ""
                    Me.Refresh()
                End If
            End If
            amCF(1) = sSaveDate
        End If
    End Sub


    Private Sub psubGetMultipleFeeColumns()
        ' Cleared on every call, so only a new ALL fees choice turns it on.
        bmVALREREL10CreateMultipleRecordsForMultipleFees = False
        ' Needs a header row plus at least one record, with multiple fee import switched on.
        If alPastedArray.Count > 1 And bmVALREREL10ImportMultipleFees Then
            Dim smMessageString As String = ""
            imVALREREL10ImportMultipleFeesColumnNumber = 0
            ' The default header that stays in use if the columns are too few or an error occurs.
            smVALREREL10ImportMultipleFeesTheirColumnHeaders = "Deferral = Net of Columns D) FeeIncome,  E) FeeExpense"
            ReDim smVALREREL10GeneralLedgerColumnHeaderNames(8)

            Try
                Dim smaString() As String = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text)
                ' Row 0 must reach index 26 (column AA). With 20 columns found, the caution
                ' reports 20 and the routine ends with the default header and no fee choice.
                If UBound(smaString, 1) < 26 Then
                    smMessageString = smFeed
                    smMessageString = smMessageString & "Caution:" & smFeed
                    smMessageString = smMessageString & "The system is expecting at least 27 columns (A thru AA) to be imported." & smFeed
                    smMessageString = smMessageString & "     Only " & (UBound(smaString, 1) + 1) & " columns were found in the first worksheet." & smFeed
                    smMessageString = smMessageString & "     (Were any columns closed?  Excel omits a closed column from import.)" & smFeed
                    smMessageString = smMessageString & smFeed
                    smMessageString = smMessageString & "As such, the system will default to and report:" & smFeed
                    smMessageString = smMessageString & smVALREREL10ImportMultipleFeesTheirColumnHeaders & smFeed
                    smMessageString = smMessageString & smFeed
                    qsubOK(smMessageString, "Insufficient columns were imported")
                    smMessageString = ""
                    Exit Sub
                End If

                'Fees
                Dim iiIndex As Integer = 0
                Dim iiColumnNumber As Integer = 0
                ReDim smVALREREL10ColumnHeadersPTX(4)
                Try
                    ' Fee names come from the headers in D, P, T and X (indexes 3, 15, 19, 23).
                    ' Each defaults to "Fee n" and is replaced by a header longer than 4
                    ' characters that does not start with "FEE ". "Origination" replaces it; "Fee
                    ' income" and "Fee" keep "Fee 1".
                    For iiIndex = 1 To 4
                        Select Case iiIndex
                            Case 1
                                iiColumnNumber = 3
                            Case 2
                                iiColumnNumber = 15
                            Case 3
                                iiColumnNumber = 19
                            Case 4
                                iiColumnNumber = 23
                        End Select
                        smVALREREL10ColumnHeadersPTX(iiIndex) = "Fee " & iiIndex
                        Try
                            Dim smDummy As String = Trim(smaString(iiColumnNumber))
                            If Len(smDummy) > 4 Then
                                If UCase(smDummy.Substring(0, 4)) <> "FEE " Then
                                    smVALREREL10ColumnHeadersPTX(iiIndex) = smDummy
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Next iiIndex
                Catch ex As Exception
                End Try

                Try
                    ' The ledger header names come from K, L, R, S, V, W, Z and AA (indexes 10,
                    ' 11, 17, 18, 21, 22, 25, 26), into slots 1 to 8.
                    For iiIndex = 1 To 8
                        Select Case iiIndex
                            Case 1
                                iiColumnNumber = 10
                            Case 2
                                iiColumnNumber = 11
                            Case 3
                                iiColumnNumber = 17
                            Case 4
                                iiColumnNumber = 18
                            Case 5
                                iiColumnNumber = 21
                            Case 6
                                iiColumnNumber = 22
                            Case 7
                                iiColumnNumber = 25
                            Case 8
                                iiColumnNumber = 26
                        End Select
                        Dim smTwo As String = smaString(iiColumnNumber)
                        smVALREREL10GeneralLedgerColumnHeaderNames(iiIndex) = Trim(smaString(iiColumnNumber))
                    Next iiIndex
                Catch ex As Exception
                End Try

                alFormOptionArray = New System.Collections.ArrayList

                Dim smaFormOptionArrays() As String
                ReDim smaFormOptionArrays(5)
                iiIndex = 0
                ' Five options, added in order, so list index 0 is columns D-E and index 4 is ALL
                ' fees. Because rows with fewer than 27 columns have already returned, the column
                ' test below always passes.
                For iiIndex = 1 To 5
                    iiColumnNumber = 0
                    Dim smColumnNames As String = ""
                    Select Case iiIndex
                        Case 1
                            iiColumnNumber = 3
                            smColumnNames = "Columns D-E "
                        Case 2
                            iiColumnNumber = 15
                            smColumnNames = "Columns P-Q "
                        Case 3
                            iiColumnNumber = 19
                            smColumnNames = "Columns T-U "
                        Case 4
                            iiColumnNumber = 23
                            smColumnNames = "Columns X-Y "
                        Case 5
                    End Select
                    If iiIndex = 5 Then
                        smaFormOptionArrays(iiIndex) = "ALL fees.  Create multiple records, one for each fee"
                    Else
                        If UBound(smaString, 1) > iiColumnNumber + 1 Then
                            If Trim(smaString(iiColumnNumber)) = "" Then
                                smaFormOptionArrays(iiIndex) = "Caution:  Column " & smColumnNames & " header on Row 1 is a blank value, indicating this set of columns is not in use"
                            Else
                                smaFormOptionArrays(iiIndex) = "Deferral = " & Trim(smaString(iiColumnNumber)) & ":  Net of " & smColumnNames
                            End If
                        End If
                    End If
                    alFormOptionArray.Add(smaFormOptionArrays(iiIndex))
                Next iiIndex

                smMessageString = smFeed & "Please select which set of fee columns to amortize." & smFeed
                smMessageString = smMessageString & "     If both columns in a set contain values, the system will subtract one from the other and amortize the net result as either income or expense." & smFeed
                smMessageString = smMessageString & smFeed
                smMessageString = smMessageString & "Fee column headings on row 1 in the worksheet can be changed to descriptions more meaningful to your operation, bearing in mind the first column in a set will be considered income and the second column expense.  When importing multiple worksheets at the same time, column headings from the first worksheet will be selected." & smFeed
                smMessageString = smMessageString & smFeed
                smMessageString = smMessageString & "Column D, P, T and X headings become each fee description." & smFeed
                smMessageString = smMessageString & smFeed
                smMessageString = smMessageString & "ALL fees:  The system will create multiple records, one for each net fee amount.  Doing so allows all fees to be included in monthly accounting and reporting at the same time." & smFeed
                smMessageString = smMessageString & smFeed
                smMessageString = smMessageString & cmChar
                smMessageString = smMessageString & "Fee columns" & cmChar
                smMessageString = smMessageString & "1000"
                If alFormOptionArray.Count > 0 Then
                    ' A cancel sets the choice to "0" as well as the cancel flag, so the header
                    ' then comes from the first option.
                    If ModForm.qfunOptionBox(Me, smMessageString, "Amortize which fees", "C", "C", "", True) = "C" Then
                        smHelpDescription = "0"
                        bmCancelPBar = True
                    End If
                    ' The choice is read back from smHelpDescription as a zero-based index.
                    ' Picking the P-Q option gives 1 and the header "Deferral = <P header>:  Net
                    ' of Columns P-Q"; index 4 turns on one record per fee.
                    imVALREREL10ImportMultipleFeesColumnNumber = smHelpDescription
                    smVALREREL10ImportMultipleFeesTheirColumnHeaders = alFormOptionArray(imVALREREL10ImportMultipleFeesColumnNumber)
                    If imVALREREL10ImportMultipleFeesColumnNumber = 4 Then
                        bmVALREREL10CreateMultipleRecordsForMultipleFees = True
                    End If
                End If
            Catch e As System.Exception
            Finally
                ' The options and smHelpDescription are cleared on every path, including after an
                ' error, which is otherwise ignored.
                alFormOptionArray = New System.Collections.ArrayList
                smHelpDescription = ""
            End Try
        End If
    End Sub

    Private Sub btnf6_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF6()
    End Sub


    ''' <summary>
    ''' Reports - Accounting Reports List: asks which report (pfunModReportSetReportQuestions:
    ''' 0 the enlarged schedule, then each report as records and subtotals or subtotals only: the
    ''' monthly stream of trial balance, journal voucher and posting file, new records, zero deferral
    ''' balance, then disposed records or, with gross fees, the fees distribution), sets the report
    ''' flags and runs the report stream under the progress bar.
    ''' </summary>
    Private Sub psubF8PrintJournal()
        ' Every report flag is reset first so a previous choice cannot carry into this one.
        bNewRecordsReport = False
        bZeroBalanceReport = False
        bTakeAllThisMonth = False
        bInterestAccrualReport = False
        bParAmortizationReport = False
        bIncludeDetail = True
        bIncludeTheJournal = True
        sAccrualJVisFor = ""
        sExtraReportTitle = ""

        ' The reminder appears only for multi-month periods and not while VALREREL53 is active.
        If iSecondPeriodMonths > 1 AndAlso bmVALREREL53IsActive = False Then
            qsubOK("Reminder ..." & smFeed & "Calculation month is a period spanning " & iSecondPeriodMonths & " months." & smFeed & "Balances are ""as of"" ending month." & smFeed, "Multiple months")
        End If

        Dim sAns As String = ModForm.qfunOptionBox(Me, pfunModReportSetReportQuestions(False), "Report Selection", "C", "C", "", True)
        Refresh()
        Dim iChoice As Integer = -1
        ' A cancel leaves iChoice at -1, so nothing runs; otherwise the chosen row comes back
        ' through smHelpDescription.
        If sAns <> "C" Then iChoice = CInt(smHelpDescription)
        smHelpDescription = ""
        alFormOptionArray = New ArrayList
        smReportViewBigTitle = ""

        ' Choice 0 runs the F2 schedule print under the "Record listing" title.
        If iChoice = 0 Then
            smReportViewBigTitle = "Record listing"
            btnf2_Click(New System.Windows.Forms.Button, New System.EventArgs)
        ElseIf iChoice > 0 Then
            ' Even entries are the subtotals-only version of the report before them.
            If iChoice Mod 2 = 0 AndAlso Not (bmFASBGrossFees AndAlso iChoice = 7) Then bIncludeDetail = False
            ' For example, choice 4 is even, so detail is off: a new records report with subtotals
            ' only and no journal.
            Select Case iChoice
                Case 1, 2
                    ' Trial balance, journal voucher and posting file.
                Case 3, 4
                    bNewRecordsReport = True
                    bIncludeTheJournal = False
                    sExtraReportTitle = "New records"
                Case 5, 6
                    bZeroBalanceReport = True
                    bIncludeTheJournal = False
                    sExtraReportTitle = "Zero deferral balance records"
                Case Else
                    If Not bmFASBGrossFees Then
                        ' Disposed: the journal takes the whole deferral balance of the month.
                        bTakeAllThisMonth = True
                        sExtraReportTitle = "Disposed records"
                    End If
            End Select
            If bmFASBGrossFees AndAlso iChoice = 7 Then sExtraReportTitle = "Fees Distribution"
            ' The chosen report then runs psubF8ThreadForJV on oThread under a "Journal Voucher"
            ' bar.
            oThread = New System.Threading.Thread(AddressOf psubF8ThreadForJV)
            qsubPBarStartoThread(Me, "Journal Voucher")
        End If

        ' Titles, width number and flags are reset whether or not a report ran.
        smReportViewBigTitle = ""
        imRVWidthReportNumber = 1
        bmCancelPBar = False
        imError = 0
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub btnf8_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim alScreenGraph As New ArrayList
        ' alGraph holds this screen's graph; it is kept aside while the report runs and put back.
        If alGraph.Count > 0 Then
            alScreenGraph.AddRange(alGraph)
            alGraph = New ArrayList
        End If
        psubF8PrintJournal()
        ' Reset because the report stream changes the width number as it runs.
        imRVWidthReportNumber = 1
        alGraph = New ArrayList
        If alScreenGraph.Count > 0 Then alGraph.AddRange(alScreenGraph)
    End Sub


    ''' <summary>
    ''' The disclaimer shown in the help of the client sClientCode's imports: the results are those
    ''' of the records as imported by that client's import table.
    ''' </summary>
    Private Function modfunFASBDisclaimer(ByVal sClientCode As String) As String
        Dim sText As String = "Deferral recognition, balances and effective rates are calculated from the records as imported"
        ' A code of " abc " adds " using the ABC import table"; a blank code adds nothing.
        If Trim(sClientCode) <> "" Then sText &= " using the " & UCase(Trim(sClientCode)) & " import table"
        sText &= "." & smFeed
        sText &= "Paydowns, balance changes and rate changes are only those the file lists.  Please review the results before posting them." & smFeed
        Return sText
    End Function

    ''' <summary>
    ''' Checks the calculator's entries before they are used: the effective rate and the override
    ''' must be numbers, the two dates must be dates. Returns "" or the problems, one a line.
    ''' </summary>
    Private Function pfuntesttextboxes() As String
        Dim sErrors As String = ""
        ' Blank boxes pass. With "abc" as the override and a blank term, the result is "Invalid
        ' Override Rate: abc" followed by smFeed.
        If Trim(TboxEIRC.Text) <> "" AndAlso Not IsNumeric(TboxEIRC.Text) Then sErrors &= "Invalid Effective Rate: " & TboxEIRC.Text & smFeed
        If Trim(TBoxOverride.Text) <> "" AndAlso Not IsNumeric(TBoxOverride.Text) Then sErrors &= "Invalid Override Rate: " & TBoxOverride.Text & smFeed
        If Trim(TboxTerm.Text) <> "" AndAlso Not IsDate(TboxTerm.Text) Then sErrors &= "Invalid date: " & TboxTerm.Text & smFeed
        If Trim(TboxIncome.Text) <> "" AndAlso Not IsDate(TboxIncome.Text) Then sErrors &= "Invalid date: " & TboxIncome.Text & smFeed
        Return sErrors
    End Function

End Class
