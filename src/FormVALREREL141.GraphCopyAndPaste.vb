' Builds and shows graph input for the loan schedule, copies ListView1 to the Clipboard, and runs
' the paste import that fills ListView1 on a worker thread. psubF11 turns each record in
' almRecords into a delimited row in ModListView.alGraph and opens FormGraphInput. Afterward it
' puts back a copy of those rows, so a later F11 reuses them instead of rebuilding. psubF6 resets
' form state, pastes data, may ask about totals only, then starts psubF6ThreadForLoans. That
' thread fills the list view and, for a multi-month period, saves graph rows to a file and the
' Clipboard. The fields carry state shared by these steps: paste and error flags, the pasted rows,
' and one-time message flags.
Partial Public Class FormVALREREL141
    Inherits MasterForm

    ''' <summary>
    ''' True when the imported file is a loan file. It picks the "Loan Import file:" label prefix
    ''' over "Master File:" and is required before the demo completion message can show.
    ''' </summary>
    Private bImportFileIsLoanFile As Boolean
    Private sLabelFileNameText As String
    Private sCalendarRestrictionDate As String
    Private bThereWereErrors As Boolean
    ''' <summary>
    ''' Reset to 0 at the start of every psubF6 import.
    ''' </summary>
    Private iMaturedEarly As Integer
    Private bDoingIssueCosts As Boolean
    Private bIShowedDemoMessage As Boolean
    ''' <summary>
    ''' Replaced with an empty list only when bTheyPasted is True at the start of psubF6.
    ''' </summary>
    Private alPass1Interest As ArrayList
    ''' <summary>
    ''' When above 1, the graph header uses column 3's caption as it stands; otherwise it builds an
    ''' "Inc/Exp" caption from the month prefix. Reset to 0 on a pasted import.
    ''' </summary>
    Private iSecondPeriodMonths As Integer
    Private sExcelReportFileName As String
    Private sExcelReportFileNameOpened As String
    ''' <summary>
    ''' Cleared before each import. If it is True afterward, psubF6 shows the first-row message from
    ''' modfunVALRERELFirstPastedRow.
    ''' </summary>
    Private bFirstRowPastedOkay As Boolean
    ''' <summary>
    ''' Its count is compared with dSubtotalsOnlyThresholdCount to decide whether to ask the
    ''' totals-only question. psubF6 replaces it with an empty list once the import thread has been
    ''' started.
    ''' </summary>
    Private alPastedArray As ArrayList
    Private alReDoArray As ArrayList
    ''' <summary>
    ''' When True, psubF6 resets pass state, reads multiple fee columns and may ask the totals-only
    ''' question.
    ''' </summary>
    Private bTheyPasted As Boolean
    ''' <summary>
    ''' Set by psubCopyListView to whether ListView1 held more than 30 rows at the time of the copy.
    ''' </summary>
    Private bLVwasCopied As Boolean

#Region " "
#Region " F11 "
    Private Sub psubF11()

        Cursor = Cursors.WaitCursor
        Dim iRowUBound, iRow As Integer

        psubInitializealProgressBar()
        ModListView.imGraphInputLV2Highlight = 4

        ' Rows are built only while the list is empty. Because the Finally block restores them,
        ' later F11 presses go straight to the dialog. Choices other than "13" and "40" add
        ' nothing, so the dialog opens with an empty list.
        If ModListView.alGraph.Count = 0 Then
            qsubDoingPBar(qBoxGraph, qBoxPB, 1, "Initializing Graph data ....", 0, almRecords.Count)
            Dim sLine As String = ""

            Select Case ModDocVALREREL.smUSCchoice
                Case "13", "40"

                    ' The header is "C", then one field of backslash-separated grouping choices,
                    ' then Desc, Count and eight amount captions. Each detail row fills these
                    ' positions in the same order.
                    sLine = "C"
                    sLine &= cmChar & "Maturity Month"
                    sLine &= "\Begin Month"
                    sLine &= "\D/P codes"
                    sLine &= "\GL Income Account"
                    sLine &= "\GL Expense Account"
                    sLine &= "\Net Income/Expense"
                    sLine &= "\GL Liability Account"
                    sLine &= "\GL Asset Account"
                    sLine &= "\Net Liability/Asset"
                    sLine &= "\ID Record"
                    sLine &= "\Coupon Rate"
                    sLine &= "\Effective (EIR) Rate"
                    sLine &= "\Coupon Rate, rounded .25"
                    sLine &= "\Effective (EIR) Rate, rounded .25"
                    sLine &= cmChar & "Desc" & cmChar & "Count"
                    sLine &= cmChar & ListView1.Columns(2).Text

                    Dim sMonthCaption As String
                    ' The first six characters of column 3's caption become the month prefix for
                    ' several captions, so that caption must be at least six characters long.
                    sMonthCaption = ListView1.Columns(3).Text.Substring(0, 6)

                    If iSecondPeriodMonths > 1 Then
                        sLine &= cmChar & ListView1.Columns(3).Text
                    Else
                        sLine &= cmChar & sMonthCaption & " Inc/Exp"
                    End If

                    sLine &= cmChar & sMonthCaption & " Accumulated"
                    sLine &= cmChar & sMonthCaption & " Deferral Balance"
                    sLine &= cmChar & ListView1.Columns(6).Text
                    sLine &= cmChar & sMonthCaption & " Book Value"
                    sLine &= cmChar & "$Weighted Coupon Rate"
                    sLine &= cmChar & "$Weighted EIR"

                    ModListView.alGraph.Add(sLine)
                    Dim dTotals As Double()
                    ' Indices 1 to 8 are summed per row; index 0 is never used. Columns 1 to 8
                    ' map to record fields 8, 24, 25, 26, 2, 29, 1 and 16.
                    ReDim dTotals(8)
                    Dim iCol As Integer

                    iRowUBound = almRecords.Count - 1

                    For iRow = 0 To iRowUBound

                        ' The progress bar updates after every 50th record, at indices 49, 99, 149
                        ' and so on.
                        If (iRow + 1) Mod 50 = 0 Then
                            psubmodLVUpdatePbar(2, "", iRow, 1)
                        End If

                        ' modUnpack loads the record into samRecord, and every field below is read
                        ' from there.
                        modUnpack(almRecords(iRow))
                        ' Detail rows start with "1". Their backslash-separated values line up
                        ' one-for-one with the header's grouping choices.
                        sLine = "1"

                        Dim sData As String
                        sData = samRecord(22) '"Status Month")

                        If sData <> "" Then
                            ' Characters 7-10 are read as the year and 1-2 as the month to form a
                            ' sortable year-month prefix, followed by the alphabetic month. The
                            ' value needs at least ten characters.
                            sData = sData.Substring(6, 4) & "-" & sData.Substring(0, 2) & " " & modFunGetAlphaMonth(sData)
                        Else
                            sData = "<blank value>"
                        End If

                        sLine &= cmChar & sData

                        sData = samRecord(3) '"Begin Date")

                        If sData <> "" Then
                            sData = sData.Substring(6, 4) & "-" & sData.Substring(0, 2) & " " & modFunGetAlphaMonth(sData)
                        Else
                            sData = "<blank value>"
                        End If

                        sLine &= "\" & sData

                        sLine &= "\" & UCase(samRecord(6)) '"D/P Code"
                        ' Deferral ("D") records fill the income and liability account slots and
                        ' put SKIP in the expense and asset slots. Other codes do the reverse.
                        ' Both branches add six values, so later positions stay aligned with the
                        ' header.
                        If UCase(samRecord(6)) = "D" Then

                            sLine &= "\" & samRecord(9) '"GL Income Account"
                            sLine &= "\SKIP"
                            sLine &= "\Net Income"
                            sLine &= "\" & samRecord(10) '"GL Liability Account"
                            sLine &= "\SKIP"
                            sLine &= "\Net Liability"
                        Else
                            sLine &= "\SKIP"
                            sLine &= "\" & samRecord(9) ' "GL Expense Account"
                            sLine &= "\Net Expense"
                            sLine &= "\SKIP"
                            sLine &= "\" & samRecord(10) '"GL Asset Account"
                            sLine &= "\Net Asset"
                        End If

                        sLine &= "\" & samRecord(30) '"ID Record"

                        sLine &= "\" & samRecord(1) '"Coupon Yield"

                        sLine &= "\" & samRecord(16) '"Effective Yield"
                        ' These two empty values fill the slots for the rounded coupon and rounded
                        ' effective rate choices. The empty Desc field and a Count of "1" follow.
                        sLine &= "\"
                        sLine &= "\"
                        sLine &= cmChar
                        sLine &= cmChar & "1"

                        ' Deferral records are negated in columns 1-4 and 6, so deferral and other
                        ' records carry opposite signs there. Columns 5, 7 and 8 keep the stored
                        ' sign. For example, a "D" record with field 8 of 250 shows -250.00 and
                        ' lowers the column 1 total by 250.
                        Dim dDCmultiplier As Decimal = 1
                        If UCase(samRecord(6)) = "D" Then ' "LIAB"
                            dDCmultiplier = -1
                        End If

                        Dim iFN As Integer = 0
                        For iCol = 1 To UBound(dTotals)
                            Dim bAddThis As Boolean = True
                            Select Case iCol
                                Case 1 : iFN = 8
                                Case 2 : iFN = 24
                                Case 3 : iFN = 25
                                Case 4 : iFN = 26
                                Case 5 : iFN = 2 : bAddThis = False
                                Case 6 : iFN = 29
                                Case 7 : iFN = 1 : bAddThis = False
                                Case 8 : iFN = 16 : bAddThis = False
                            End Select
                            ' The two rate fields are appended unformatted and summed as Double.
                            ' Every other field goes through CDec, so it must hold a numeric
                            ' string or the conversion throws.
                            If iCol = 7 OrElse iCol = 8 Then
                                sLine &= cmChar & samRecord(iFN)
                                dTotals(iCol) += CDbl(samRecord(iFN))
                            ElseIf bAddThis = True Then
                                sLine &= cmChar & Format(CDec(samRecord(iFN)) * dDCmultiplier, "#,##0.00")
                                dTotals(iCol) += CDec(samRecord(iFN)) * dDCmultiplier
                            Else
                                sLine &= cmChar & Format(CDec(samRecord(iFN)), "#,##0.00")
                                dTotals(iCol) += CDec(samRecord(iFN))
                            End If
                        Next
                        ModListView.alGraph.Add(sLine)
                    Next
                    '^ Totals Row
                    sLine = "T" & cmChar & cmChar & cmChar & almRecords.Count
                    For iCol = 1 To UBound(dTotals)
                        If iCol = 7 OrElse iCol = 8 Then
                            sLine &= cmChar & Format(dTotals(iCol), "#0.00000")
                        Else
                            sLine &= cmChar & Format(dTotals(iCol), "#,##0.00")
                        End If
                    Next
                    ModListView.alGraph.Add(sLine)
                    ModListView.imGraphInputLV2Highlight = 4

                    psubmodLVUpdatePbar(2, "", almRecords.Count, 1)
            End Select

        End If

        qsubDoingPBar(qBoxGraph, qBoxPB, 1, "Opening Graph Input screen ....", 0, 50)

        Dim alGraphtemp As ArrayList

        alGraphtemp = New ArrayList
        ' The copy is taken before the dialog so the rows can be put back afterward, whatever the
        ' dialog leaves in alGraph.
        alGraphtemp.AddRange(ModListView.alGraph)

        ' Both graph-type flags hold these values only for the dialog; the Finally block sets them
        ' the other way round.
        ModListView.bmGraphIsTHRIFTYPstuff = False
        ModListView.bmGraphisFASBBondsLoans = True
        ModListView.bmGraphCountIsZero = False
        Dim FGI As New FormGraphInput
        Try
            FGI.ShowDialog(Me)
        Catch ex As Exception
            Dim gg As System.Exception
            gg = ex
            Dim iutslaflag666 As Integer = ModListView.alGraph.Count()
            Dim sAnyError As String = gg.ToString & smFeed
            ' Dialog errors are shown with the full exception text, and the Finally block still
            ' disposes the form and restores state.
            qsubOK(sAnyError & qfunPadForBiggerMsgBox(200), "An error occurred")
        Finally
            FGI.Dispose()

            qsubDoingPBar(qBoxGraph, qBoxPB, 3, "", 1, 100)
            qBoxGraph.Visible = False
            ModListView.bmGraphisFASBBondsLoans = False
            ModListView.bmGraphIsTHRIFTYPstuff = True
            Try
                ' This restores the rows copied before the dialog. Any failure here is ignored.
                ModListView.alGraph = New ArrayList
                ModListView.alGraph.AddRange(alGraphtemp)
            Catch ex As Exception

            End Try
            smHelpDescription = ""
            imError = 0

        End Try
        Try
            psubmodLVUpdatePbar(3, "", 0, 0)
            ' The progress bar list is cleared here; errors from this cleanup are swallowed.
            ModListView.alProgressBar = New ArrayList
        Catch

        End Try
        ModListView.imRVWidthReportNumber = 1
        ' Font sizing is reapplied to ListView1 alone.
        ModColor.alModColorChangeFontsForTheseForms = New ArrayList
        ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)
        ModColor.psubModColorSetFontSizes()
        qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default

    End Sub
#End Region

#Region " CopyListView "
    Private Sub psubCopyListView()

        Cursor = Cursors.WaitCursor
        Dim sMsg As String
        sMsg = "Copy all rows for pasting elsewhere, such as to Excel?" & smFeed
        sMsg &= smFeed
        sMsg &= "Yes = Copy rows for pasting elsewhere" & smFeed
        sMsg &= smFeed

        ' Only the "Y" answer copies. Any other answer skips to clearing salPage and restoring the
        ' cursor.
        Dim sAns As String = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(200), "Copy rows?", "YC", "Y", "")
        Refresh()

        If sAns = "Y" Then

            qsubDoing(True, "Copying schedule")
            Cursor = Cursors.WaitCursor

            salPage = New ArrayList
            If sAns = "Y" Then
                salPage = modfunListViewCopyRegular(ListView1, False)
            Else
                salPage = modfunListViewCopySwitch(ListView1, 2, False)
            End If
            ' A copy of more than 30 rows sets bLVwasCopied to True; a smaller one sets it to
            ' False.
            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True
            Else
                bLVwasCopied = False
            End If
            Try

                ' The rows are saved to the copy file first, and the Clipboard data object is then
                ' set from that file. This keeps the file named in the message in step with what
                ' gets pasted.
                modDatasubSaveAnyFileNew(ModDocVALREREL.smUSCcopyfile, "Schedule", salPage, True)

                qsubSetDataObjectFromAFile(ModDocVALREREL.smUSCcopyfile)
                Dim iCount As Integer
                iCount = salPage.Count
                ' The reported count is the number of lines in salPage.
                sMsg = iCount & modfunPlural(iCount, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed

                sMsg &= modDocfunHowToPaste()

                sMsg &= smFeed
                sMsg &= "The same data was also saved in this tab delimited file:" & smFeed
                sMsg &= ModdataFunGetOurFolderPathAndFileName(ModDocVALREREL.smUSCcopyfile) & smFeed
                sMsg &= smFeed
                sMsg &= smFeed
                qsubOK(sMsg & qfunPadForBiggerMsgBox(300), "Copy complete")
            Catch ex As Exception
                ' On failure the message shows both Err.Description and the full exception text.
                ' qsubDoing(False) still runs afterward.
                Dim sRegularMessage As String = Err.Description & smFeed & smFeed
                sRegularMessage &= ex.ToString & smFeed

                qsubOK(sRegularMessage & qfunPadForBiggerMsgBox(300), "An error occurred")
            End Try
            qsubDoing(False, "")
        End If

        ' salPage is released at the end whether or not a copy took place.
        salPage = New ArrayList

        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub
#End Region

#Region " IMPORT "

    Private Sub psubF6()
        ' Paste some data.
        iMaturedEarly = 0
        bFirstRowPastedOkay = False

        ' almRecords is emptied before each import, so a failed or canceled paste leaves none of
        ' the previous records behind.
        almRecords = New ArrayList
        Dim sMessage As String = ""
        If bTheyPasted = True Then
            bDoingIssueCosts = False
            alReDoArray = New ArrayList
            ' bIAmLoaded is False while CBFontSize.Text changes, so code that tests the flag
            ' treats the change as happening during load.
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
        mMenuF2.Enabled = False
        mMenuF3.Enabled = False

        DP1.Visible = False
        CBFontSize.Visible = False

        RTB2.Text = pfunRTB2Text()

        psubSetLV1ColumnNames()
        sMessage = ""

        Dim bCancel As Boolean = False
        ' Nothing else in the import runs unless pfunPasteData returns True.
        If pfunPasteData() = True Then
            qfunIsEitherThreadAlive()
            If bTheyPasted = True Then

                psubGetMultipleFeeColumns()

                ' A cancel during the fee-column step is recorded in bCancel, which later
                ' suppresses the "Operation canceled" message.
                If bmCancelPBar = True Then
                    bCancel = True
                End If
            End If

            ' Bug 20181218-1375.  The ask about totals-only used to occur in the fill listview subroutine.
            ' Then came BugID 735 and all the reading of all the data before the immediate page was done.
            ' That subroutine might not actually run any more as a thread.  Rather
            ' than just ask a question down there, just move the question here.

            If bmCancelPBar = False Then
                ' When totals-only is not forced, the question is asked only for pasted data above
                ' the threshold. When it is forced, the question is asked only at or below the
                ' threshold. With a threshold of 1000 and 1500 pasted rows, only the first mode
                ' asks.
                If bAlwaysDoTotalsOnly = False Then
                    If bTheyPasted = True AndAlso alPastedArray.Count > dSubtotalsOnlyThresholdCount Then
                        psubAskTotalsOnlyOption(alPastedArray.Count)
                    End If
                Else
                    If alPastedArray.Count <= dSubtotalsOnlyThresholdCount Then
                        psubAskTotalsOnlyOption(alPastedArray.Count)
                    End If
                End If

                ' The fill runs on oThread and is started through qsubPBarStartoThread under the
                ' caption "Importing".
                oThread = New System.Threading.Thread(AddressOf psubF6ThreadForLoans)
                qsubPBarStartoThread(Me, "Importing")
            End If
        End If
        If mMenuF2.Enabled = True Then
            LabelF8.Visible = True
            LabelF3.Visible = True
            If ModFASB.bmFASBLoanFeesAreInsteadPrincipal = False AndAlso ModCustomer.bmMarketing = True Then
            ElseIf almRecords.Count > 1 Then
                Select Case ModDocVALREREL.smUSCchoice
                    Case "13"
                    Case "40"

                End Select
            End If
            ' Once the import has enabled F2, the opened Excel report name becomes the current
            ' report name.
            sExcelReportFileName = sExcelReportFileNameOpened
        End If

        '^ conditions from LoadLV2
        bDoingIssueCosts = False
        If bDoingIssueCosts = True Then
            GroupBox2.Visible = False

        Else
            ' GroupBox2 shows only for choice "13" when VALREREL53 is inactive.
            Select Case ModDocVALREREL.smUSCchoice
                Case "13"
                    If ModDocVALREREL.bmVALREREL53IsActive = False Then
                        GroupBox2.Visible = True
                    Else
                        GroupBox2.Visible = False
                    End If

                Case Else
                    GroupBox2.Visible = False
            End Select
        End If

        If ModDocVALREREL.bmVALREREL53IsActive = True Then

            LabelF8.Visible = False

        End If

        ' The pasted rows are dropped after the import has been started.
        alPastedArray = New ArrayList

        Try
            ' The last character is selected. With no errors RTB2 scrolls to the end; with errors
            ' the caret moves to the start. If RTB2 is empty, SelectionStart becomes -1 and
            ' throws, the Catch skips the rest, and Finally still focuses ListView1.
            RTB2.SelectionStart = RTB2.TextLength - 1
            RTB2.SelectionLength = 1

            If bThereWereErrors = False Then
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

        ' The cancel flag is cleared only while the message box shows, then set back to True so
        ' later code still sees the import as canceled.
        If bmCancelPBar = True Then
            bmCancelPBar = False
            If bCancel = False Then
                qsubOK("All records may not be accounted for.", "Operation canceled")
            End If
            bmCancelPBar = True
        Else

            If bFirstRowPastedOkay = True Then
                qsubOK(modfunVALRERELFirstPastedRow(), "First row appears to be a record")
            End If

            ' Label1 being visible signals that the import produced a display; the follow-up
            ' messages depend on it.
            If Label1.Visible = True Then
                If iPoolsWithEarlyBeginDatesAndNoHistory > 0 Then
                    sMessage = smFeed
                    sMessage &= cmBold & cmRed & "Action may be required on your part:" & smFeed
                    sMessage &= smFeed
                    sMessage &= iPoolsWithEarlyBeginDatesAndNoHistory & modfunPlural(iPoolsWithEarlyBeginDatesAndNoHistory, " record was", " records were") & " imported with a Begin Month earlier than the File Import month for which Histories could not be found." & smFeed
                    sMessage &= smFeed
                    sMessage &= "The system is designed to recognize a deferral from the record's Begin Month." & smFeed
                    sMessage &= "For each applicable record, the system has appended ""No History for the first number of months"" to the Identifier column." & smFeed
                    sMessage &= "     A recognition schedule will display amortization as it should have occurred, starting with the record's Begin Month." & smFeed
                    sMessage &= smFeed
                    sMessage &= "Additionally, the system has set ""THIS MONTH'S RECOGNITION"" to ACCUMULATED (original deferral minus current balance).  The ACCUMULATED amount will be included in the journal voucher for this month." & smFeed
                    sMessage &= smFeed
                    sMessage &= "IF YOU HAVE ALREADY POSTED recognition for these ""missing months"", you will have to make an adjustment to the general ledger for the difference between this month's postings by the system and what was actually posted." & smFeed
                    sMessage &= smFeed
                    sMessage &= "Or, if you have already posted prior month recognition for these records, you could instead set their Begin Month to the current month and import the file again, in which case no general ledger adjustments would have to be made." & smFeed
                    sMessage &= smFeed
                    qsubOK(sMessage & qfunPadForBiggerMsgBox(600), "record(s) missing Histories")
                    Refresh()
                    ' The counter is reset after its message so a later import does not report the
                    ' same records again.
                    iPoolsWithEarlyBeginDatesAndNoHistory = 0
                End If
                If imPurgedLoansWhichWereNotPaidOff > 0 Then
                    sMessage = smFeed
                    sMessage &= "Note:" & smFeed
                    sMessage &= imPurgedLoansWhichWereNotPaidOff & modfunPlural(imPurgedLoansWhichWereNotPaidOff, " record was ", " records were ") & "in the prior month Master History File but not in the current Import file." & smFeed
                    sMessage &= "The system assumes these loan(s) were deliberately purged and, as such, will:" & smFeed
                    sMessage &= "     Flag the loan as being paid off." & smFeed
                    sMessage &= "          The effective import date will become the loans Early Payoff Date unless the loan already has an Early Payoff Date." & smFeed
                    sMessage &= "     Recognize any remaining deferral (for which there normaly would not be any to take)." & smFeed
                    sMessage &= "     Add the loan at the bottom of the list with "" (Missing)*"" following the loan number." & smFeed
                    sMessage &= smFeed
                    sMessage &= "It is recommended you review these loans to ensure they are not missing due to other reasons." & smFeed
                    sMessage &= smFeed
                    qsubOK(sMessage & qfunPadForBiggerMsgBox(400), "record(s) missing from Loan Import file")
                    Refresh()
                    ' This counter is reset after its message for the same reason.
                    imPurgedLoansWhichWereNotPaidOff = 0
                End If

                ' The demo summary appears at most once per form instance, and only in trial mode
                ' after importing a loan file.
                If qfunTrialDemo() = True AndAlso bIShowedDemoMessage = False AndAlso bImportFileIsLoanFile = True Then
                    sMessage = smFeed
                    sMessage &= cmBold & cmGreen & "The system has:" & smFeed
                    sMessage &= "     Imported Excel records." & smFeed
                    If ModFASB.bmFASBLoanFeesAreInsteadPrincipal = False Then
                        sMessage &= "     Calculated an IRR effective interest rate for each pool." & smFeed
                    End If
                    sMessage &= "     Calculated principal balances for the month" & smFeed

                    If ModFASB.bmFASBLoanFeesAreInsteadPrincipal = False Then
                        sMessage &= "     Calculated deferral recognition and deferral balances for the month." & smFeed
                    End If
                    sMessage &= smFeed & smFeed

                    sMessage &= cmBold & "You can now:" & smFeed
                    If bAlwaysDoTotalsOnly = False Then
                        sMessage &= "     Double click a row and view a lifetime recognition schedule." & smFeed
                    Else
                        sMessage &= "     Double click the first row and view lifetime recognition for the first record in the file." & smFeed
                    End If
                    If ModDocVALREREL.bmVALREREL53IsActive = False Then
                        sMessage &= "     Click """ & Trim(LabelF8.Text) & """ and generate monthly accounting reports and create a general ledger posting file." & smFeed

                        If GroupBox2.Visible = True Then
                        End If
                    End If
                    sMessage &= "     Export the display:" & smFeed
                    sMessage &= "          Click """ & Trim(LabelF3.Text) & """ and then paste elsewhere, such as to Excel." & smFeed
                    sMessage &= "          Click """ & Trim(LabelF5.Text) & """ and automatically populate an Excel worksheet." & smFeed
                    sMessage &= smFeed

                    qfunMsgBox(sMessage & qfunPadForBiggerMsgBox(400), "Done with import", "O", "O", "")
                    bIShowedDemoMessage = True

                End If
            End If
        End If

        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Runs on the import thread. It fills the list view, optionally writes a three-section graph
    ''' file, then updates the file label through ModInvokeFormStep.
    ''' </summary>
    Private Sub psubF6ThreadForLoans()
        Try

            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            psubFillListViewForLoans()
            If bmCancelPBar = False Then

                ' A graph is produced only when the accumulated period spans more than one month.
                If imGraphPeriodInMonths > 1 Then
                    ' do a graph
                    Dim alGraph As New ArrayList
                    Dim dAmount As Double = 1.0
                    Dim sLabel As String = "Net fee income: "
                    Dim sAmtAs As String = "+ " & sLabel
                    ' A negative total fee amount switches the labels to expense and flips the
                    ' sign of element 0 and of each monthly fee row. For example, a total of -1200
                    ' prints "Net fee expense: 1,200.00", and a month of -100 prints 100.00.
                    If imGraphMonthlyAmounts(0) < 0 Then
                        dAmount = -1.0
                        sLabel = "Net fee expense: "
                        sAmtAs = "- fee expense: "
                        imGraphMonthlyAmounts(0) *= dAmount
                    End If


                    ' Section headers start with cmChar, so their text lands in the second column.
                    ' Month rows are description, cmChar, amount. The arrays must reach index
                    ' imGraphPeriodInMonths.
                    alGraph.Add(cmChar & sLabel & Format(imGraphMonthlyAmounts(0), "#,##0.00"))


                    Dim i As Integer = 0
                    For i = 1 To imGraphPeriodInMonths
                        alGraph.Add(smGraphRowDescriptions(i) & cmChar & Format(imGraphMonthlyAmounts(i) * dAmount, "#,##0.00"))
                    Next

                    ' The interest section sums the THREE amounts without the sign flip. Its
                    ' header reuses sAmtAs, so it reads "Interest + Net fee income:" or "Interest
                    ' - fee expense:".
                    dAmount = 0
                    For i = 1 To imGraphPeriodInMonths
                        dAmount += imGraphMonthlyAmountsTHREE(i)
                    Next

                    alGraph.Add(cmChar)

                    alGraph.Add(cmChar & "Interest " & sAmtAs & Format(dAmount, "#,##0.00"))


                    For i = 1 To imGraphPeriodInMonths
                        alGraph.Add(smGraphRowDescriptions(i) & cmChar & Format(imGraphMonthlyAmountsTHREE(i), "#,##0.00"))
                    Next

                    ' The cash flow section repeats the same layout using the TWO amounts.
                    dAmount = 0
                    For i = 1 To imGraphPeriodInMonths
                        dAmount += imGraphMonthlyAmountsTWO(i)
                    Next

                    alGraph.Add(cmChar)

                    alGraph.Add(cmChar & "Cash flow principal and interest: " & Format(dAmount, "#,##0.00"))


                    For i = 1 To imGraphPeriodInMonths
                        alGraph.Add(smGraphRowDescriptions(i) & cmChar & Format(imGraphMonthlyAmountsTWO(i), "#,##0.00"))
                    Next


                    Dim sFileName As String
                    ' The file name comes from row 0, column 15 of ModCustomer.samCompanies. The
                    ' Clipboard is then set from the saved file.
                    sFileName = ModCustomer.samCompanies(0, 15)
                    modDatasubSaveAnyFileNew(sFileName, "ReportView", alGraph, True)
                    ModForm.qsubSetDataObjectFromAFile(sFileName)

                    Dim [sTop] As String
                    [sTop] = moddatafunHowToCreateAGraph()

                    ModForm.qsubOK([sTop] & ModForm.qfunPadForBiggerMsgBox(200), "Open Excel and view a graph")

                    ' The graph globals are reset to period 0 and two-element arrays, so a later
                    ' import writes no graph unless they are set up again.
                    moddata.bmGraphAccumulateData = False
                    moddata.imGraphPeriodInMonths = 0
                    moddata.imGraphMonthlyAmounts = New Double(1) {}
                    moddata.smGraphRowDescriptions = New String(1) {}


                End If
            End If

            qsubPBarEndoThread()

            ' The label updates touch form controls, so they are passed to ModInvokeFormStep
            ' instead of running directly on this worker thread.
            ModInvokeDelegates.ModInvokeFormStep(Me, Sub()
                If Label1.Visible = True Then
                    If bImportFileIsLoanFile = True Then
                        LabelFileName.Text = "Loan Import file: " & sLabelFileNameText

                    Else
                        LabelFileName.Text = "Master File: " & sLabelFileNameText
                    End If

                    If Len(sCalendarRestrictionDate) > 0 AndAlso ModCustomer.bmMarketing = False Then
                    End If
                    ModListView.psubListViewSetHorizontalBar(ListView1, LBar2)
                Else
                    LabelFileName.Text = ""
                End If
            End Sub)
        Catch ex As Exception
            ' Any exception in the thread, including one in the graph step, is reported through
            ' qsubThreadExError.
            qsubThreadExError(ex.Message, ex.ToString)
        End Try
        ' The error and cancel flags are cleared on every exit from the thread, including after an
        ' exception or a cancel.
        imError = 0
        bmCancelPBar = False
    End Sub

#End Region

#End Region

End Class
