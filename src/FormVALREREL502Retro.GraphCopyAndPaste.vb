' Builds graph input rows from the loaded records, copies the list view out to the clipboard and a
' file, and runs the paste-and-load step, whose list fill happens on a worker thread. psubF11
' builds alGraph from almRecords only once, as a heading row, one row per record and a totals row.
' It then shows FormGraphInput, steering it through shared mode flags, and puts the same rows back
' after the dialog closes. psubCopyListView saves the ListView1 rows to smUSCcopyfile and loads
' the clipboard from that file. psubF6 resets the paste state, reads the pasted data and starts
' psubF6ThreadForLoans, which fills ListView1, can write a monthly fee, interest and cash flow
' summary for graphing, and updates the file name label through an invoke helper.
Partial Class FormVALREREL502Retro
    Inherits MasterForm

    Friend WithEvents LabelF3 As System.Windows.Forms.Label
    Friend WithEvents LabelF2 As System.Windows.Forms.Label
    Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents LabelF5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox

    ''' <summary>
    ''' Chooses whether the file label reads "Loan Import file" or "Master File", and gates the
    ''' trial demo message at the end of psubF6.
    ''' </summary>
    Private bImportFileIsLoanFile As Boolean
    Private sLabelFileNameText As String
    ''' <summary>
    ''' Read as year in characters 0 to 3 and month in characters 4 to 5; the label suffix is added
    ''' only when it has at least 6 characters.
    ''' </summary>
    Private sCalendarRestrictionDate As String
    Private bThereWereErrors As Boolean
    Private iMaturedEarly As Integer
    Private bDoingIssueCosts As Boolean
    ''' <summary>
    ''' Set once the trial demo message has been shown, so later F6 runs on this form do not show it
    ''' again.
    ''' </summary>
    Private bIShowedDemoMessage As Boolean
    ''' <summary>
    ''' Replaced with an empty list at each pasted load in psubF6.
    ''' </summary>
    Private alPass1Interest As ArrayList

    ''' <summary>
    ''' Above 1, the graph heading keeps the full text of ListView1 column 3; otherwise it uses the
    ''' column's first six characters plus " Inc/Exp". psubF6 resets it to 0 on each pasted load.
    ''' </summary>
    Private iSecondPeriodMonths As Integer

    Private sExcelReportFileName As String
    ''' <summary>
    ''' psubF6 copies this into sExcelReportFileName when the load leaves mMenuF2 enabled.
    ''' </summary>
    Private sExcelReportFileNameOpened As String

    ''' <summary>
    ''' Cleared at the start of psubF6; when it is True after the load, the user is told that the
    ''' first pasted row looks like a record.
    ''' </summary>
    Private bFirstRowPastedOkay As Boolean
    ''' <summary>
    ''' Its Count drives the totals-only prompt in psubF6, and it is emptied once psubF6 is done
    ''' with it.
    ''' </summary>
    Private alPastedArray As ArrayList
    Private alReDoArray As ArrayList

    ''' <summary>
    ''' Selects the paste path in psubF6: the state resets, the fee column step and the totals-only
    ''' prompt apply only when this is True.
    ''' </summary>
    Private bTheyPasted As Boolean
    ''' <summary>
    ''' True only when the last copy had more than 30 list rows.
    ''' </summary>
    Private bLVwasCopied As Boolean

#Region " F11 "

    Private Sub psubF11()
        Cursor = Cursors.WaitCursor
        Dim iRows As Integer = 0
        psubInitializealProgressBar()

        ' Set here and again after the rows are built, so the dialog opens with the same highlight
        ' setting either way.
        imGraphInputLV2Highlight = 4

        ' alGraph is built only when empty, so a second F11 reuses the rows from the first.
        If alGraph.Count = 0 Then 'this code was previously in button press "Open Graph" 
            qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Initializing Graph data ....", 0, almRecords.Count)

            Dim sOut As String = ""
            ' Rows are built only for choices "13" and "40"; for any other choice the dialog opens
            ' with whatever alGraph already holds.
            Select Case smUSCchoice
                Case "13", "40"

                    'get heading
                    sOut = "C"

                    sOut = sOut & cmChar & "Maturity Month"
                    sOut = sOut & "\Begin Month"
                    sOut = sOut & "\D/P codes"
                    sOut = sOut & "\GL Income Account"
                    sOut = sOut & "\GL Expense Account"
                    sOut = sOut & "\Net Income/Expense"
                    sOut = sOut & "\GL Liability Account"
                    sOut = sOut & "\GL Asset Account"
                    sOut = sOut & "\Net Liability/Asset"
                    sOut = sOut & "\ID Record"
                    sOut = sOut & "\Coupon Rate"
                    sOut = sOut & "\Effective (EIR) Rate"
                    sOut = sOut & "\Coupon Rate, rounded .25"
                    sOut = sOut & "\Effective (EIR) Rate, rounded .25"
                    sOut = sOut & cmChar & "Desc" & cmChar & "Count"
                    sOut = sOut & cmChar & ListView1.Columns(2).Text
                    ' Substring(0, 6) needs the column 3 heading to be at least six characters
                    ' long; that prefix is reused to label the later columns.
                    Dim sMonth As String = ListView1.Columns(3).Text.Substring(0, 6)
                    If iSecondPeriodMonths > 1 Then
                        sOut = sOut & cmChar & ListView1.Columns(3).Text
                    Else
                        sOut = sOut & cmChar & sMonth & " Inc/Exp"
                    End If
                    sOut = sOut & cmChar & sMonth & " Accumulated"
                    sOut = sOut & cmChar & sMonth & " Deferral Balance"
                    sOut = sOut & cmChar & ListView1.Columns(6).Text
                    sOut = sOut & cmChar & sMonth & " Book Value"
                    sOut = sOut & cmChar & "$Weighted Coupon Rate"
                    sOut = sOut & cmChar & "$Weighted EIR"

                    alGraph.Add(sOut)

                    ' Indexes 0 to 8. Index 0 is never used; slots 1 to 8 line up with the
                    ' Select Case positions below and with the totals row.
                    Dim alTotals(8) As Double 'to get totals if need to display them on the first row (cumulative)

                    For iRows = 0 To almRecords.Count - 1
                        ' Updates the progress bar every 50th record: at iRows 49, 99 and so on.
                        If ((iRows + 1) Mod 50) = 0 Then psubmodLVUpdatePbar(2, "", iRows, 1)
                        ' modUnpack fills samRecord from the packed record; every field read below
                        ' comes from that array.
                        Call modUnpack(almRecords(iRows))
                        sOut = "1" 'Begin record
                        sMonth = samRecord(22)
                        If sMonth <> "" Then
                            ' Takes characters 6 to 9 as the year and 0 to 1 as the month, so a
                            ' value laid out as MM?DD?YYYY becomes "YYYY-MM " followed by the
                            ' month name.
                            sMonth = sMonth.Substring(6, 4) & "-" & sMonth.Substring(0, 2) & " " & modFunGetAlphaMonth(sMonth)
                        Else
                            sMonth = "<blank value>"
                        End If
                        sOut = sOut & cmChar & sMonth
                        sMonth = samRecord(3)
                        If sMonth <> "" Then
                            sMonth = sMonth.Substring(6, 4) & "-" & sMonth.Substring(0, 2) & " " & modFunGetAlphaMonth(sMonth)
                        Else
                            sMonth = "<blank value>"
                        End If
                        sOut = sOut & "\" & sMonth
                        sOut = sOut & "\" & UCase(samRecord(6))
                        ' For "D" records the two GL accounts go into the income and liability
                        ' slots, otherwise into the expense and asset slots; the unused slot holds
                        ' "SKIP", and the net column holds a text label.
                        If UCase(samRecord(6)) = "D" Then
                            sOut = sOut & "\" & samRecord(9)  'subsequent to maturity
                            sOut = sOut & "\SKIP"
                            sOut = sOut & "\Net Income" 'placeholder
                            sOut = sOut & "\" & samRecord(10)   'subsequent to maturity
                            sOut = sOut & "\SKIP"
                            sOut = sOut & "\Net Liability" 'placeholder
                        Else
                            sOut = sOut & "\SKIP" 'for income
                            sOut = sOut & "\" & samRecord(9) 'subsequent to maturity
                            sOut = sOut & "\Net Expense" 'placeholder
                            sOut = sOut & "\SKIP" 'for liability
                            sOut = sOut & "\" & samRecord(10) 'subsequent to maturity
                            sOut = sOut & "\Net Asset" 'placeholder
                        End If
                        sOut = sOut & "\" & samRecord(30) 'keep
                        sOut = sOut & "\" & samRecord(1) 'keep
                        sOut = sOut & "\" & samRecord(16) 'keep
                        ' These two empty subfields hold the rounded coupon and EIR columns from
                        ' the heading, left blank here.
                        sOut = sOut & "\" 'weighting calcs will be later
                        sOut = sOut & "\"
                        ' Leaves the Desc field empty and sets Count to 1 for each record, so
                        ' totals can count records.
                        sOut = sOut & cmChar
                        sOut = sOut & cmChar & "1" 'by that 1 then put the weighted amounts here.
                        ' A "D" record flips the sign of the formatted amounts. For example,
                        ' samRecord(24) of 150 is written as -150.00 and lowers alTotals(2) by
                        ' 150. Positions 2, 1 and 16 are never flipped.
                        Dim sSwitch As Decimal = 1  'you multiply this default amount only for loan interest income, which is stored as negative. 
                        If UCase(samRecord(6)) = "D" Then
                            sSwitch = -1
                        End If

                        Dim iPosition As Integer = 0
                        ' Runs i from 1 to 8. Each i picks one samRecord field, and the output
                        ' order follows the eight value columns in the heading: column 2, month,
                        ' accumulated, deferral balance, column 6, book value, weighted coupon,
                        ' weighted EIR.
                        For i As Integer = 1 To UBound(alTotals)
                            Dim bToFormat As Boolean = True
                            Select Case i
                                'these have to match the loan weighting calculations below
                                Case 1
                                    iPosition = 8 'changed after retro fas
                                Case 2
                                    iPosition = 24
                                Case 3
                                    iPosition = 25
                                Case 4
                                    iPosition = 26
                                Case 5
                                    iPosition = 2
                                    bToFormat = False
                                Case 6
                                    iPosition = 29
                                Case 7
                                    iPosition = 1
                                    bToFormat = False
                                Case 8  'eir
                                    iPosition = 16
                                    bToFormat = False
                            End Select

                            Select Case i
                                ' Coupon (position 1) and EIR (position 16) are written exactly as
                                ' stored and summed as Double, with no "#,##0.00" rounding, so the
                                ' total keeps their decimals.
                                Case 7, 8
                                    sOut = sOut & cmChar & samRecord(iPosition)
                                    alTotals(i) += samRecord(iPosition) 'have to use this; too many decimal places get lost.
                                Case Else
                                    If bToFormat Then  'used for flipping ID records for debit type loans
                                        sOut = sOut & cmChar & Format(CDec(samRecord(iPosition)) * sSwitch, "#,##0.00")
                                        alTotals(i) += CDec(samRecord(iPosition)) * sSwitch
                                    Else
                                        sOut = sOut & cmChar & Format(CDec(samRecord(iPosition)), "#,##0.00")
                                        alTotals(i) += CDec(samRecord(iPosition))
                                    End If
                            End Select
                        Next
                        alGraph.Add(sOut)
                    Next

                    ' The totals row starts with "T" and carries the record count, then one
                    ' value per alTotals slot from 1 to 8.
                    sOut = "T" & cmChar & cmChar & cmChar & almRecords.Count
                    For i = 1 To UBound(alTotals)
                        Select Case i
                            Case 7, 8
                                ' The two rate totals are shown to five decimals; the other six
                                ' use two decimals with thousands separators.
                                sOut = sOut & cmChar & Format(alTotals(i), "#0.00000")
                            Case Else
                                sOut = sOut & cmChar & Format(alTotals(i), "#,##0.00")
                        End Select
                    Next

                    alGraph.Add(sOut)

                    imGraphInputLV2Highlight = 4 'so we don't highlight the first box

                    psubmodLVUpdatePbar(2, "", almRecords.Count, 1)
            End Select
        End If
        qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Opening Graph Input screen ....", 0, 50)

        ' Keeps its own copy of the rows while the dialog is open; the Finally block rebuilds
        ' alGraph from it, so the rows survive whatever the dialog does to alGraph.
        Dim alHoldArraySinceDisposing As New ArrayList
        alHoldArraySinceDisposing.AddRange(alGraph)

        ' These shared flags put the graph form into bonds/loans mode; Finally turns them back the
        ' other way, whether the dialog closes normally or throws.
        bmGraphIsPRILETECstuff = False
        bmGraphisFASBBondsLoans = True
        bmGraphCountIsZero = False
        Dim ff As New FormGraphInput
        Try
            ff.ShowDialog(Me)

        Catch ex As Exception
            Dim i As Integer = alGraph.Count

            Dim sMsg As String = ex.ToString & smFeed
            qsubOK(sMsg & qfunPadForBiggerMsgBox(300), "An error occurred")
        Finally
            ff.Dispose()
            qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100)
            qBoxGraph.Visible = False
            bmGraphisFASBBondsLoans = False
            bmGraphIsPRILETECstuff = True
            Try
                ' A fresh list is filled from the held copy, so alGraph again has the rows built
                ' above for the next F11.
                alGraph = New ArrayList
                alGraph.AddRange(alHoldArraySinceDisposing)
            Catch
            End Try

            smHelpDescription = "" 'to make sure F1 help doesn't get remembered
            imError = 0
        End Try

        Try
            Call psubmodLVUpdatePbar(3, "", 0, 0)
            ' Clears the progress bar list that psubInitializealProgressBar set up; any failure
            ' here is ignored.
            alProgressBar = New ArrayList
        Catch
        End Try
        imRVWidthReportNumber = 1
        'reset the font style to this form or next time
        'it appears, it will appear smaller
        alModColorChangeFontsForTheseForms = New ArrayList
        ' ListView1 is the only control passed to the font resize routine.
        alModColorChangeFontsForTheseForms.Add(ListView1)
        Call psubModColorSetFontSizes()


        qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub

#End Region 'F11

#Region " Copy "


    Private Sub psubCopyListView()
        Cursor = Cursors.WaitCursor

        Dim sMsg As String = "Copy all rows for pasting elsewhere, such as to Excel?" & smFeed & smFeed
        sMsg = sMsg & "Yes = Copy rows for pasting elsewhere" & smFeed & smFeed

        ' Only a "Y" answer copies; "N" or cancel skip straight to the cleanup at the end.
        Dim sAns As String = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(200), "Copy rows?", "YNC", "Y", "")

        Refresh()

        If sAns = "Y" Then
            Call qsubDoing(True, "Copying schedule")
            Cursor = Cursors.WaitCursor


            'freshen up the array with current column positions.

            salPage = New ArrayList
            If sAns = "Y" Then
                ' Reads the rows in the current column order of ListView1, so columns the user has
                ' rearranged come out in that order.
                salPage = modfunListViewCopyRegular(ListView1, False)
            Else
                salPage = modfunListViewCopySwitch(ListView1, 2, False)
            End If

            ' More than 30 list rows sets bLVwasCopied, which is used to suggest pasting at cell
            ' A1.
            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True 'to suggest paste into the first cell of 1st row (cell A1) so it fits the screen (easier to read)
            Else
                bLVwasCopied = False
            End If
            Try
                ' The rows are saved to smUSCcopyfile first, and the clipboard is then loaded from
                ' that saved file, so the file and the clipboard hold the same data.
                Call modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)
                qsubSetDataObjectFromAFile(smUSCcopyfile)
                ' The message reports salPage.Count, the number of lines produced by the copy.
                Dim iRows As Integer = salPage.Count

                sMsg = iRows & modfunPlural(iRows, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed
                sMsg = sMsg & modDocfunHowToPaste() & smFeed
                sMsg = sMsg & "The same data was also saved in this tab delimited file:" & smFeed
                sMsg = sMsg & ModdataFunGetOurFolderPathAndFileName(smUSCcopyfile) & smFeed & smFeed & smFeed

                qsubOK(sMsg & qfunPadForBiggerMsgBox(300), "Copy complete")
            Catch exx As Exception
                ' Errors while saving or loading the clipboard are shown to the user and do not
                ' stop the method; the cleanup below still runs.
                Dim sError As String = Err.Description & smFeed & smFeed & exx.ToString & smFeed
                qsubOK(sError & qfunPadForBiggerMsgBox(300), "An error occurred")
            End Try

            qsubDoing(False, "")
        End If


        ' Empties the shared page list once the copy is done.
        salPage = New ArrayList

        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default


    End Sub

#End Region 'copy

#Region " F6 "

    Private Sub psubF6()
        ' Per-load state is cleared first so values from a previous file do not carry into this
        ' one.
        iMaturedEarly = 0
        bFirstRowPastedOkay = False
        almRecords = New ArrayList
        Dim sMsg As String = ""
        If bTheyPasted Then

            bDoingIssueCosts = False

            alReDoArray = New ArrayList

            ' bIAmLoaded is False only while CBFontSize.Text is reset to "1", then set back to
            ' True.
            bIAmLoaded = False
            CBFontSize.Text = "1"
            iSecondPeriodMonths = 0
            alPass1Interest = New ArrayList
            bIAmLoaded = True
        End If

        Label1.Visible = False
        LabelFileName.Visible = False
        Label8.Visible = False
        Cursor = Cursors.WaitCursor

        LabelF2.Visible = False
        LabelF8.Visible = False
        LabelF3.Visible = False
        ' F2 and F3 start disabled; the labels below show only if the load enables mMenuF2 again.
        mMenuF2.Enabled = False
        mMenuF3.Enabled = False

        CBFontSize.Visible = False

        RTB2.Text = pfunRTB2Text()

        Call psubSetLV1ColumnNames()

        sMsg = ""
        Dim bUserCancellled As Boolean = False

        ' pfunPasteData decides whether anything is loaded; when it returns False, no thread
        ' starts and the method only restores the display.
        If pfunPasteData() Then
            Call qfunIsEitherThreadAlive()
            If bTheyPasted Then
                Call psubGetMultipleFeeColumns()
                ' A cancel during the fee column step is recorded here, so the "may not be
                ' accounted for" message is skipped for a cancel the user chose.
                If bmCancelPBar Then
                    bUserCancellled = True
                End If
            End If

            If Not bmCancelPBar Then

                ' With totals-only off, the prompt appears only for pasted counts above
                ' dSubtotalsOnlyThresholdCount; with it always on, only for counts at or below the
                ' threshold. With a threshold of 1,000, for example, 1,200 pasted rows trigger the
                ' prompt in the first case and not in the second.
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

                ' The list fill runs in psubF6ThreadForLoans; this thread object is passed to
                ' qsubPBarStartoThread together with the progress bar caption.
                oThread = New Threading.Thread(AddressOf psubF6ThreadForLoans)
                qsubPBarStartoThread(Me, "Importing")

            End If

        End If


        ListView1.Refresh()
        If mMenuF2.Enabled Then
            LabelF8.Visible = True 'new 7/26/12 - even if user has pressed OK, he may later want to run reports.
            LabelF3.Visible = True
            ' The font size box and Label8 stay hidden when loan fees are treated as principal.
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

        ' When VALREREL53 is active, LabelF8 stays hidden even if the block above showed it.
        If bmVALREREL53IsActive Then
            LabelF8.Visible = False
        End If

        alPastedArray = New ArrayList

        Try
            'something's causing problems with the last line of RTB2; 
            'I beieve it to be this scrolltocaret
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

        If bmCancelPBar Then
            ' The cancel flag is cleared only while the message is shown and then set again, so
            ' the canceled state is still there after this method.
            bmCancelPBar = False
            If Not bUserCancellled Then
                qsubOK("All records may not be accounted for.", "Operation canceled")
            End If
            bmCancelPBar = True
        Else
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
                    imPurgedLoansWhichWereNotPaidOff = 0
                End If
                If qfunTrialDemo() Then
                    ' Shown only in trial demo mode, for a loan import file, and once per form
                    ' instance.
                    If Not bIShowedDemoMessage Then 'only when we paste entire file, not on the graph screen where demolines and graphs can be copied into the rtb2 which re-initiates F6

                        If bImportFileIsLoanFile Then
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
                            ' The double-click hint depends on totals-only mode, since only the
                            ' first row can be opened in that mode.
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

#End Region 'F6

#Region " F6 thread for loans "

    Private Sub psubF6ThreadForLoans()
        Try
            ' Everything from here to the end of the Try runs on the worker thread, between the
            ' progress bar begin and end calls.
            Call qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False

            ' psubFillListViewForLoans does the actual load; the graph summary below is written
            ' only if the fill was not canceled.
            Call psubFillListViewForLoans()

            If Not bmCancelPBar Then
                If bmGraphAccumulateData Then
                    ' The summary is written only when graph accumulation was requested for a
                    ' period longer than one month.
                    If imGraphPeriodInMonths > 1 Then
                        Dim alData As New ArrayList
                        Dim iSwitch As Double = 1
                        Dim sPrefix As String = "Net fee income: "
                        Dim sPrefixTHREE As String = "+ " & sPrefix
                        ' Index 0 holds the fee total. When it is negative, the total and every
                        ' monthly fee amount are shown with the sign flipped, under expense
                        ' wording: a total of -1,200 appears as "Net fee expense: 1,200.00".
                        ' Interest and cash flow amounts are never flipped; only the interest
                        ' heading text changes.
                        If imGraphMonthlyAmounts(0) < 0 Then
                            iSwitch = -1
                            sPrefix = "Net fee expense: "
                            sPrefixTHREE = "- fee expense: "
                            imGraphMonthlyAmounts(0) = imGraphMonthlyAmounts(0) * iSwitch
                        End If

                        ' The data has three blocks, for fees, interest and cash flow. Each block
                        ' is a heading row with its total, then one row per month from index 1 to
                        ' imGraphPeriodInMonths, each split on cmChar into a month description and
                        ' an amount.
                        alData.Add(cmChar & sPrefix & Format(imGraphMonthlyAmounts(0), "#,##0.00"))

                        Dim i As Integer = 0
                        For i = 1 To imGraphPeriodInMonths
                            alData.Add(smGraphRowDescriptions(i) & cmChar & Format(imGraphMonthlyAmounts(i) * iSwitch, "#,##0.00"))
                        Next


                        ' The interest and cash flow totals are summed here from months 1 to the
                        ' period, while the fee total comes ready-made from index 0.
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

                        ' The summary goes to the file named in samCompanies(0, 15), and the
                        ' clipboard is loaded from that file, ready to paste into Excel.
                        Dim sFile As String = samCompanies(0, 15)
                        Call modDatasubSaveAnyFileNew(sFile, "ReportView", alData, True)
                        ModForm.qsubSetDataObjectFromAFile(sFile)

                        Dim sMsg As String = moddatafunHowToCreateAGraph()
                        ModForm.qsubOK(sMsg & ModForm.qfunPadForBiggerMsgBox(200), "Open Excel and view a graph")
                        ' Clears the accumulation request and shrinks the fee and description
                        ' arrays to indices 0 and 1, so the next load starts without old monthly
                        ' values.
                        bmGraphAccumulateData = False
                        imGraphPeriodInMonths = 0
                        ReDim imGraphMonthlyAmounts(1)
                        ReDim smGraphRowDescriptions(1)
                    End If
                End If
            End If

            Call qsubPBarEndoThread()

            ' Control updates go through ModInvokeFormStep instead of touching the controls
            ' directly from this worker thread.
            ModInvokeDelegates.ModInvokeFormStep(Me, Sub()
                If Label1.Visible Then

                    If bImportFileIsLoanFile Then
                        LabelFileName.Text = "Loan Import file: " & sLabelFileNameText
                    Else
                        LabelFileName.Text = "Master File: " & sLabelFileNameText
                    End If

                    Dim sDate As String = ""
                    ' The Try skips the month suffix if the date text cannot be read, and the file
                    ' name part of the label is kept.
                    If Len(sCalendarRestrictionDate) >= 6 Then
                        Try
                            sDate = " for " & modFunGetAlphaFullMonth(sCalendarRestrictionDate.Substring(4, 2))
                            sDate = sDate & ", " & sCalendarRestrictionDate.Substring(0, 4)
                            LabelFileName.Text += sDate
                        Catch

                        End Try
                    End If


                    ' In marketing mode the file name label is filled in but left hidden.
                    If Not bmMarketing Then
                        LabelFileName.Visible = True
                        LabelFileName.BringToFront()
                        LabelFileName.Refresh()
                    End If

                    Call psubListViewSetHorizontalBar(ListView1, LBar2)
                Else
                    LabelFileName.Text = ""
                End If
            End Sub)
        Catch ex As Exception

            ' Any exception in the load is passed to qsubThreadExError and is not rethrown.
            Call qsubThreadExError(ex.Message, ex.ToString)

        End Try
        ' These two resets run after the Try whether the load finished, canceled or threw.
        imError = 0
        bmCancelPBar = False
    End Sub

#End Region 'F6 thread for loans


End Class
