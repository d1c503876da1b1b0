' Runs the bond import for this form. psubF6 clears the per-import state, reads the pasted
' worksheet rows in alPastedArray and cuts them off at a STOP row. When the 15th column holds a
' nonzero amount, it asks how to treat issue costs. It then creates a thread for
' psubF6ThreadForBonds and passes it to qsubPBarStartoThread under an "Importing" progress bar.
' The code after that call decides which controls to show and which messages to raise from the
' state the import leaves behind: mMenuF2's enabled state, Label1's visibility,
' moddata.bmCancelPBar, the error flags and the counters. Form fields carry values from one import
' to the next, such as the month span to restore and the once-per-session message flags.
Partial Public Class FormVALREREL72CyleVia
    Inherits MasterForm

    ''' <summary>
    ''' When True, the end of psubF6 hides RTB2 and sends it to the back instead of scrolling it.
    ''' </summary>
    Dim bListViewIsBigger As Boolean

    Dim bIssueCostsAreGreaterThanZero As Boolean
    Dim bThereWereErrors As Boolean
    Dim bErrorWithImport As Boolean
    ''' <summary>
    ''' Stays True only when cost-basis accounting is on and the calendar checks at the start of
    ''' psubF6 pass. When it survives, the month span is later set so the calculation runs from
    ''' January, and the CashInterest message says so.
    ''' </summary>
    Dim bCostBasisInitialFileImportGenerateYTD As Boolean
    ''' <summary>
    ''' Month span from the previous import. It is copied from iSecondPeriodMonths at the end of
    ''' psubF6 and, when above 1, restored into CBFontSize after the next successful import.
    ''' </summary>
    Dim iWasNumberOfCalendarMonthsToCalculate As Integer
    Dim dFileNetInterestYTD As Double
    ''' <summary>
    ''' Gates the CashInterestYYYY message. Outside cost-basis accounting it is cleared the first
    ''' time the message is shown.
    ''' </summary>
    Dim bOkayToDisplayNetYTDMessage As Boolean
    Dim bExcelColumnHeaderError As Boolean
    Dim bIToldThemAboutExcludedRecords As Boolean
    Dim iTotalRecordsExcluded As Integer
    ''' <summary>
    ''' Recreated empty at the start of every psubF6 call.
    ''' </summary>
    Dim _
            alIDNumbers As ArrayList
    Dim sImportHeader As String
    Dim iMatured As Integer
    Dim iMaturedEarly As Integer
    Dim bDoingIssueCosts As Boolean
    Dim bIShowedDemoMessage As Boolean

    Dim iSecondPeriodMonths As Integer
    Dim sExcelReportFileName As String
    Dim sExcelReportFileNameOpened As String
    Dim bFirstRowPastedOkay As Boolean
    ''' <summary>
    ''' One cmChar-delimited string per pasted row, with row 0 treated as the header. psubF6
    ''' replaces it with an empty list near its end, whatever the outcome.
    ''' </summary>
    Dim alPastedArray As ArrayList
    ''' <summary>
    ''' Characters 7 to 10 of this value (Substring(6, 4)) are appended to the required column names
    ''' in the missing-column message, so it must hold at least 10 characters whenever
    ''' bExcelColumnHeaderError is set.
    ''' </summary>
    Dim sWasDate As String

    ''' <summary>
    ''' Starts True. When False, psubF6 skips the state reset, the STOP trimming, the issue-cost
    ''' check and the later messages that require pasted data.
    ''' </summary>
    Dim bTheyPasted As Boolean = True

    ''' <summary>
    ''' All five are disabled at the start of each import. Afterwards, mMenuF2 being enabled is the
    ''' test for whether the load completed.
    ''' </summary>
    Dim _
                mMenuNETReport As System.Windows.Forms.MenuItem, _
                mMenuNETReport2 As System.Windows.Forms.MenuItem, _
                mMenuFP As System.Windows.Forms.MenuItem, _
                mMenuF2 As System.Windows.Forms.MenuItem, _
                mMenuF3 As System.Windows.Forms.MenuItem

    Friend WithEvents LabelF3 As System.Windows.Forms.Label
    Friend WithEvents LabelF2 As System.Windows.Forms.Label
    Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LabelF5 As System.Windows.Forms.Label

    ''' <summary>
    ''' Entry point for an import. Order matters: state is reset before the thread runs, and the
    ''' outcome checks below rely on the import work re-enabling mMenuF2 and showing Label1.
    ''' </summary>
    Private Sub psubF6()

        Dim iAmortizeWhich As String
        Dim sJournalString As String

        Dim bIssueCosts As Boolean

        alIDindex = New ArrayList
        alIDNumbers = New ArrayList
        bFirstRowPastedOkay = False

        moddata.almRecords = New ArrayList
        sImportHeader = ""
        iMatured = 0
        iMaturedEarly = 0

        If bTheyPasted Then
            ' 580 changes
            bErrorWithImport = False
            ' Example: the month in smDate is 6, its year equals DP1's year and DP1's month is
            ' also 6, so DP1 moves to January of that year and the flag stays set. A month of 1, a
            ' different year or a different DP1 month clears the flag instead.
            If moddata.bmCostBasisAccounting Then
                If bCostBasisInitialFileImportGenerateYTD Then
                    ' smDate is read positionally, with the month at characters 1 and 2 and the
                    ' year at characters 7 to 10, so it must be at least 10 characters long or
                    ' CInt/Substring throws here.
                    If CInt(moddata.smDate.Substring(0, 2)) <> 1 Then
                        If CInt(moddata.smDate.Substring(6, 4)) = DP1.Value.Year Then
                            If CInt(moddata.smDate.Substring(0, 2)) = DP1.Value.Month Then
                                Dim sDate As String = "01/01/" & moddata.smDate.Substring(6, 4)
                                DP1.Value = moddata.modGetDate(sDate, True)
                            Else
                                bCostBasisInitialFileImportGenerateYTD = False
                            End If
                        Else
                            bCostBasisInitialFileImportGenerateYTD = False
                        End If
                    Else
                        bCostBasisInitialFileImportGenerateYTD = False
                    End If
                Else
                    bCostBasisInitialFileImportGenerateYTD = False
                End If
            Else
                bCostBasisInitialFileImportGenerateYTD = False
            End If
            ' The FASB paydown, rate-change and increase lists are recreated empty so that entries
            ' from a previous import are not applied to this one.
            ModFASBClients.alFASBLoanPaydownNumbers = New ArrayList
            ModFASBClients.alFASBLoanPaydownAmounts = New ArrayList

            ModFASBClients.alFASBLoanRateChangeNumbers = New ArrayList
            ModFASBClients.alFASBLoanRateChangeRates = New ArrayList

            ModFASBClients.alFASBLoanIncreaseNumbers = New ArrayList
            ModFASBClients.alFASBLoanIncreaseAmounts = New ArrayList

            bDoingIssueCosts = False

            alReDoArray = New ArrayList
            ' bIAmLoaded is False only while CBFontSize is reset to "1" and the second-period
            ' state is cleared. Any code that checks bIAmLoaded therefore sees the form as not
            ' loaded during this reset.
            bIAmLoaded = False
            CBFontSize.Text = "1" ' 731
            iSecondPeriodMonths = 0
            alPass1Interest = New ArrayList
            bIAmLoaded = True
        End If

        Label1.Visible = False
        Me.Cursor = Cursors.WaitCursor

        LabelF2.Visible = False
        LabelF8.Visible = False
        LabelF3.Visible = False
        LabelF11.Visible = False

        mMenuFP.Enabled = False
        mMenuF2.Enabled = False
        mMenuF3.Enabled = False
        mMenuNETReport.Enabled = False
        mMenuNETReport2.Enabled = False

        CBFontSize.Visible = False
        CBQuickCalcs.Visible = False
        LabelMonthsToCalculate.Visible = False

        ' The results panel text is rebuilt and the list view columns renamed before any data is
        ' read, so both are current even if the paste fails.
        RTB2.Text = pfunRTB2Text()

        psubSetLV1ColumnNames()

        ' 466

        iAmortizeWhich = ""
        sJournalString = ""
        bIssueCosts = False

        If pfunPasteData() Then

            ' 735 corrects for row with STOP but no tab is in column S (R in lotus)

            Dim iRowNumber As Integer = 0
            Dim sValues() As String
            ' Scans every row, header included, for a first cell starting with STOP and keeps only
            ' the rows above it. Example: with 10 rows and STOP in row 4, rows 0 to 3 remain. A
            ' STOP in row 0 leaves the list empty.
            If bTheyPasted AndAlso alPastedArray.Count > 1 Then

                Try
                    ' The For bound is fixed when the loop starts. After a truncation, the next
                    ' index is past the shortened list, so Item throws and the empty Catch ends
                    ' the scan.
                    For iRowNumber = 0 To alPastedArray.Count - 1
                        sValues = Split(CStr(alPastedArray.Item(iRowNumber)), cmChar, -1, CompareMethod.Text)
                        ' 735
                        If Not Trim(sValues(0)) = "" Then
                            Dim sRow As String = Trim(sValues(0))
                            If Len(sRow) > 3 Then
                                ' Only the first four characters are compared, ignoring case, so
                                ' "stop" and "STOPHERE" both end the data.
                                If UCase(sRow.Substring(0, 4)) = "STOP" Then
                                    Dim al As New ArrayList
                                    For iRowNumber2 As Integer = 0 To iRowNumber - 1
                                        al.Add(alPastedArray.Item(iRowNumber2))
                                    Next
                                    alPastedArray = New ArrayList
                                    alPastedArray.AddRange(al)
                                    al = New ArrayList
                                End If
                            End If
                        End If

                    Next
                Catch
                End Try

            End If

            Dim bDoIssueCostMessage As Boolean = False
            moddata.bmCancelPBar = False
            ' Issue-cost detection runs only without VALREREL53 and only when there is at least
            ' one data row after the header.
            If Not ModDocVALREREL.bmVALREREL53IsActive AndAlso bTheyPasted AndAlso alPastedArray.Count > 1 Then ' code added in V4
                Try
                    sValues = Split(CStr(alPastedArray.Item(0)), cmChar, -1, CompareMethod.Text)
                    ' The header's 15th column (index 14) must be non-blank before any data row is
                    ' examined. A short header row skips the check entirely.
                    If UBound(sValues) > 13 AndAlso Trim(sValues(14)) <> "" Then
                        Try
                            iRowNumber = 0
                            ' Starts at 1 to skip the header. A cell that CDbl cannot parse is
                            ' skipped by the inner Catch, and the first nonzero amount is enough
                            ' to raise the prompt.
                            For iRowNumber = 1 To alPastedArray.Count - 1
                                sValues = Split(CStr(alPastedArray.Item(iRowNumber)), cmChar, -1, CompareMethod.Text)
                                If UBound(sValues) > 13 AndAlso sValues(14) <> "" Then
                                    Try
                                        Dim iAmount As Double = CDbl(sValues(14))
                                        If iAmount <> 0 Then
                                            bDoIssueCostMessage = True
                                            Exit For
                                        End If
                                    Catch
                                    End Try
                                End If
                            Next
                        Catch
                            bDoIssueCostMessage = False
                            bDoingIssueCosts = False
                        End Try
                    End If
                Catch
                    bDoIssueCostMessage = False
                    bDoingIssueCosts = False

                End Try

            End If
            If bDoIssueCostMessage Then
                sJournalString = pfunModDocFASBPasteCost()
                ' "C" cancels the whole import by setting moddata.bmCancelPBar, so the thread
                ' below is never created. bIssueCosts records that the cancel came from this
                ' prompt, so the generic cancel message is not shown. "N" sets bDoingIssueCosts;
                ' any other answer clears it.
                iAmortizeWhich = qfunMsgBox(sJournalString & qfunPadForBiggerMsgBox(150), "Amortize which?", "YNC-P-O", "Y", "")
                If iAmortizeWhich = "C" Then
                    moddata.bmCancelPBar = True
                    bIssueCosts = True
                ElseIf iAmortizeWhich = "N" Then
                    bDoingIssueCosts = True
                Else
                    bDoingIssueCosts = False
                End If
            End If

            ' Skipped when the issue-cost prompt was canceled. Otherwise the import work runs
            ' through the progress-bar routine, and the code below reads what that work left
            ' behind.
            If Not moddata.bmCancelPBar Then
                moddata.oThread = New Threading.Thread(AddressOf psubF6ThreadForBonds)
                ' 392
                qsubPBarStartoThread(Me, "Importing")
            End If

        End If

        ' 466
        If mMenuF2.Enabled Then

            ' mMenuF2 was disabled above, so reaching this block means something during the import
            ' re-enabled it. The controls hidden at the start are then shown again, except
            ' LabelF11.
            LabelF8.Visible = True
            LabelF3.Visible = True
            CBFontSize.Visible = True
            CBQuickCalcs.Visible = True
            LabelMonthsToCalculate.Visible = True

            LabelF11.Visible = False

            If moddata.almRecords.Count > 1 Then
                Select Case ModDocVALREREL.smUSCchoice

                    Case "13", "40"

                    Case "44"

                End Select
            End If

            ' Remembers the report file name from the opened workbook once the import completed.
            sExcelReportFileName = sExcelReportFileNameOpened

        End If

        ' GroupBox2 shows only for choices "13" and "44" without VALREREL53, and never when issue costs
        ' were chosen with "N".
        If bDoingIssueCosts Then
            GroupBox2.Visible = False
        Else

            Select Case ModDocVALREREL.smUSCchoice

                Case "13", "44"

                    If Not ModDocVALREREL.bmVALREREL53IsActive Then
                        GroupBox2.Visible = True
                    Else
                        GroupBox2.Visible = False
                    End If

                Case Else
                    GroupBox2.Visible = False

            End Select
        End If

        If ModDocVALREREL.bmVALREREL53IsActive Then

        End If

        ' The pasted rows are discarded whether the import succeeded, failed or was canceled, so
        ' the next import must supply fresh data.
        alPastedArray = New ArrayList
        Try
            ' Moves the caret to the last character and scrolls there. When errors were reported,
            ' the caret goes back to the start so the first messages stay in view. The Finally
            ' block gives focus to ListView1 in every case.
            If Not bListViewIsBigger Then
                RTB2.SelectionStart = RTB2.TextLength - 1
                RTB2.SelectionLength = 1
                If Not bThereWereErrors Then
                    RTB2.ScrollToCaret()
                Else
                    RTB2.SelectionStart = 0
                End If
                RTB2.Focus()
                RTB2.SelectionLength = 0

            Else
                RTB2.Visible = False
                RTB2.SendToBack()

            End If

        Catch
        Finally
            ListView1.Focus()
        End Try

        ' The cancel flag is captured before being reset below, because the later month-restore
        ' and CashInterest message checks still need to know that this import was canceled.
        Dim bWasCanceled As Boolean = moddata.bmCancelPBar

        If moddata.bmCancelPBar Then
            moddata.bmCancelPBar = False

            ' A cancel chosen at the issue-cost prompt shows no further message.
            If bIssueCosts Then

            Else
                ' bExcelColumnHeaderError selects the missing-column message over the generic
                ' cancel message.
                If Not bExcelColumnHeaderError Then
                    qsubOK("Operation was canceled or errors occurred which will be displayed for review." & moddata.smFeed & _
                    "All bonds may not be accounted for.", "Operation canceled")
                Else
                    Dim sMsgX As String
                    sMsgX = moddata.smFeed & "Could not find required Cash Basis column(s) in worksheet." & moddata.smFeed & moddata.smFeed
                    sMsgX = sMsgX & "If Calendar is incorrect, please change Calendar date Year and import again." & moddata.smFeed
                    sMsgX = sMsgX & moddata.smFeed
                    sMsgX = sMsgX & "Otherwise, please import a file having these two header columns on Row 1:" & moddata.smFeed
                    ' The year from sWasDate completes the required column names, e.g.
                    ' CashInterest followed by the four year characters.
                    sMsgX = sMsgX & "     CashInterest" & sWasDate.Substring(6, 4) & moddata.smFeed
                    sMsgX = sMsgX & "     PurchasedInterest" & sWasDate.Substring(6, 4) & moddata.smFeed
                    sMsgX = sMsgX & cmItalic & cmFont08 & "     (other rows do not have to contain values but columns must exist for selected Calendar date Year)" & moddata.smFeed
                    qsubOK(sMsgX & qfunPadForBiggerMsgBox(300), "Column(s) missing")
                    Try
                        ' Both lists are cleared so a re-import starts without rows from the
                        ' workbook that lacked the columns.
                        alReDoArray = New ArrayList
                        alPastedArray = New ArrayList
                    Catch
                    End Try
                End If
            End If
        Else
            ' Warns when the import work decided the first pasted row looks like data rather than
            ' a header.
            If bFirstRowPastedOkay Then
                qsubOK(ModDocVALREREL.modfunVALRERELFirstPastedRow(), "First row appears to be a record")
            End If
            ' Label1 is hidden at the start, so it is visible here only if the import work showed
            ' it. The post-import messages and the month restore depend on that.
            If Label1.Visible Then
                ' CustomerDemo 027
                If qfunTrialDemo() AndAlso (Not bIShowedDemoMessage _
                    And Not moddata.bmCostBasisAccounting) Then

                    ' The demo guidance is shown at most once per session (bIShowedDemoMessage),
                    ' only for a trial demo and never under cost-basis accounting.
                    sJournalString = "Note ...." & moddata.smFeed

                    sJournalString = sJournalString & "The system has:" & moddata.smFeed
                    sJournalString = sJournalString & "     Imported bond records" & moddata.smFeed
                    sJournalString = sJournalString & "     Calculated an effective interest rate for each bond" & moddata.smFeed
                    sJournalString = sJournalString & "     Calculated recognition and balances for the selected calendar month" & moddata.smFeed
                    sJournalString = sJournalString & moddata.smFeed
                    sJournalString = sJournalString & "You can now" & moddata.smFeed
                    sJournalString = sJournalString & "Double click a row to view lifetime recognition for a bond." & moddata.smFeed
                    sJournalString = sJournalString & "Change the calendar date and calculate ""as of"" a different month." & moddata.smFeed
                    sJournalString = sJournalString & "     Set to the end of your fiscal year for a projection." & moddata.smFeed
                    ' The report and income/expense guidance is added only with VALREREL53, and
                    ' the GroupBox2 lines only when that box is visible.
                    If ModDocVALREREL.bmVALREREL53IsActive Then

                        sJournalString = sJournalString & "Click """ & Trim(LabelF8.Text) & """ and generate reports." & moddata.smFeed

                        If GroupBox2.Visible Then
                            sJournalString = sJournalString & "     First verify the correct " & """" & Trim(GroupBox2.Text) & """" & " Income or Expense button is selected." & moddata.smFeed
                            sJournalString = sJournalString & "     (located above the schedule, to the right)" & moddata.smFeed
                        End If

                    End If

                    sJournalString = sJournalString & "Set ""Number of Months to Calculate"" (to the right of the Calendar) to span multiple months (a period)." & moddata.smFeed
                    sJournalString = sJournalString & "Export screen contents:" & moddata.smFeed
                    sJournalString = sJournalString & "     Click """ & Trim(LabelF3.Text) & """ and paste the calculated file elsewhere." & moddata.smFeed
                    If bmTheyHaveExcel Then
                        sJournalString = sJournalString & "     Click """ & Trim(LabelF5.Text) & """ and automatically populate an Excel worskheet with results." & moddata.smFeed
                    End If
                    sJournalString = sJournalString & moddata.smFeed

                    sJournalString = sJournalString & "To calculate a quarter, year-to-date or an entire year:" & moddata.smFeed
                    sJournalString = sJournalString & "     Select a period from the Quick Dates dropdown box" & moddata.smFeed
                    sJournalString = sJournalString & "     or" & moddata.smFeed
                    sJournalString = sJournalString & "     Set the Calendar Month date to the beginning of a future or prior period and" & moddata.smFeed
                    sJournalString = sJournalString & "          set ""Months to Calculate"" to 3 or 12 or ...." & moddata.smFeed

                    sJournalString = sJournalString & moddata.smFeed

                    iAmortizeWhich = qfunMsgBox(sJournalString & qfunPadForBiggerMsgBox(400), "Done with import", "O", "O", "")
                    bIShowedDemoMessage = True
                End If
                Dim bIHandledTheMessage As Boolean = False
                ' The previous month span and the YTD span are applied only after an error-free,
                ' uncanceled import of pasted data.
                If Not bErrorWithImport Then
                    If Not bWasCanceled Then
                        ' 525
                        If bTheyPasted AndAlso Label1.Visible Then
                            If iWasNumberOfCalendarMonthsToCalculate > 1 Then
                                Try
                                    ' Example: a previous span of 3 selects index 2. Setting
                                    ' SelectedIndex in code does not raise
                                    ' SelectionChangeCommitted in Windows Forms, so the handler is
                                    ' called directly to recalculate.
                                    CBFontSize.SelectedIndex = iWasNumberOfCalendarMonthsToCalculate - 1
                                    Dim ea As New System.EventArgs
                                    CBFontSize_SelectionChangeCommitted(CBFontSize, ea)
                                    ' Set only when the restore ran without an exception; it adds
                                    ' the "retained the Calendar month" line to the CashInterest
                                    ' message.
                                    bIHandledTheMessage = True
                                Catch
                                End Try
                            End If
                            ' 560c
                            If bCostBasisInitialFileImportGenerateYTD Then
                                Dim iIforMonth As Integer = CInt(moddata.smDate.Substring(0, 2))
                                Try
                                    ' Index iIforMonth - 1 is January, the date set above, through
                                    ' the calendar month. If this fails, the YTD flag is cleared so
                                    ' the message below does not claim a YTD calculation.
                                    CBFontSize.SelectedIndex = iIforMonth - 1
                                    Dim ea As New System.EventArgs
                                    CBFontSize_SelectionChangeCommitted(CBFontSize, ea)
                                Catch
                                    bCostBasisInitialFileImportGenerateYTD = False
                                End Try
                            Else
                                ' The flag is cleared here so the CashInterest message does not
                                ' describe a YTD calculation that was not requested.
                                bCostBasisInitialFileImportGenerateYTD = False
                            End If

                        End If
                    End If
                End If

                ' 525
                If (Not dFileNetInterestYTD = 0 _
                    Or moddata.bmCostBasisAccounting) AndAlso (bOkayToDisplayNetYTDMessage _
                                And bTheyPasted And Not bErrorWithImport) AndAlso Not bWasCanceled _
                    Then

                    ' Shown when the file's net YTD interest is nonzero or cost-basis accounting
                    ' is on, and only after an uncanceled, error-free pasted import while the
                    ' gating flag allows it.
                    sJournalString = ""
                    ' 510
                    If Not moddata.bmCostBasisAccounting Then
                        ' Outside cost-basis accounting the message is limited to once per
                        ' session. Under cost-basis accounting the flag stays set, so the message
                        ' repeats on each import.
                        bOkayToDisplayNetYTDMessage = False
                        sJournalString = cmItalic & cmFont08 & "This message will be displayed only once per session." & moddata.smFeed

                    End If

                    sJournalString = sJournalString & moddata.smFeed

                    sJournalString = sJournalString & cmBold & "About importing  " & """" & "CashInterest" & "YYYY" & """" & "  from a worksheet, where YYYY = a calendar year ...." & moddata.smFeed
                    sJournalString = sJournalString & "Worksheet columns  " & """" & "CashInterest" & "YYYY" & """" & "  typically contain coupon interest as received during the applicable year." & moddata.smFeed
                    sJournalString = sJournalString & "     But the system does not know ""how much"" of the year you may have entered into the worksheet." & moddata.smFeed
                    sJournalString = sJournalString & cmItalic & cmFont08 & "       Many people enter CashInterest received off their annual statements (for a static file, you could simply enter a total for all bonds in one cell)." & moddata.smFeed

                    If bCostBasisInitialFileImportGenerateYTD Then
                        sJournalString = sJournalString & cmItalic & cmRed & "     For this initial import, the system set Calendar date to January and calculated the file "
                        ' Example: iSecondPeriodMonths 6 gives "for 6 months, Year-to-Date", 12
                        ' gives "for 12 months, the entire year", and 1 gives only "
                        ' Year-to-Date". Above 12, neither ending is added.
                        If iSecondPeriodMonths > 1 Then
                            sJournalString = sJournalString & "for " & CStr(iSecondPeriodMonths) & " months,"
                        End If
                        If iSecondPeriodMonths < 12 Then
                            sJournalString = sJournalString & " Year-to-Date." & moddata.smFeed
                        ElseIf iSecondPeriodMonths = 12 Then
                            sJournalString = sJournalString & " the entire year." & moddata.smFeed

                            If ModCustomer.bShortFile Then
                                sJournalString = sJournalString & cmItalic & cmRed & _
                                    "     Demo worksheets exemplify year end reporting, after annual coupon CashInterest has been entered (even if not entered until the following year)." & moddata.smFeed
                            End If
                        End If
                    End If

                    ' Reports the month span restored above from
                    ' iWasNumberOfCalendarMonthsToCalculate.
                    If bIHandledTheMessage Then
                        sJournalString = sJournalString & cmItalic & cmRed & "     (for this import, the system has retained the Calendar month and performed calculations for " & _
                            CStr(iWasNumberOfCalendarMonthsToCalculate) & " months)" & moddata.smFeed
                    End If

                    sJournalString = sJournalString & moddata.smFeed

                    sJournalString = sJournalString & "For accurate reporting, the premium, discount Calculation period must coincide with the period for which CashInterest has been entered." & moddata.smFeed

                    sJournalString = sJournalString & moddata.smFeed

                    sJournalString = sJournalString & cmBold & "About Calculation periods ...." & moddata.smFeed

                    sJournalString = sJournalString & "The Quick Dates dropdown box in the upper right section of the screen help define calculation periods." & moddata.smFeed

                    sJournalString = sJournalString & "     To obtain Year-to-Date premium and discount recognition, click" & moddata.smFeed

                    sJournalString = sJournalString & "          Quick Dates dropdown box" & moddata.smFeed

                    ' 523
                    sJournalString = sJournalString & "          Select: Current Year-to-Date  (or other applicable period coinciding with the worksheet  " & """" & "CashInterest" & "YYYY" & """" & "  period)." & moddata.smFeed
                    sJournalString = sJournalString & cmItalic & cmFont08 & "     The dropdown Calendar and dropdown ""Months to Calculate"" will also establish a period." & moddata.smFeed

                    sJournalString = sJournalString & moddata.smFeed

                    sJournalString = sJournalString & cmItalic & cmFont08 & "Some people maintain multiple worksheets (or files) for each YYYY and import the applicable YYYY worksheet for reporting." & moddata.smFeed
                    sJournalString = sJournalString & cmItalic & cmFont08 & "Others maintain multiple worksheets having the same YYYY, wherein CashInterest in each might be 6 months only.  Or 3 months." & moddata.smFeed

                    sJournalString = sJournalString & cmItalic & cmFont08 & _
                        "   Tip!  Worksheet CashInterestYYYY cell can be a calculated sum of multiple interest entries.  For a bond on row 25, the cell might be" & moddata.smFeed
                    sJournalString = sJournalString & cmItalic & cmFont08 & "         " & """" & "=Sum(W25:X25)" & """" & " where ""W25"" might be interest received during first 6 months and ""X25"" is interest during final 6 months." & moddata.smFeed
                    sJournalString = sJournalString & cmItalic & cmFont08 & "         or " & """" & "=Sum(W25:AH25)" & """" & " where each of the 12 columns is interest received by month." & moddata.smFeed

                    sJournalString = sJournalString & moddata.smFeed
                    sJournalString = sJournalString & cmBold & "About importing  " & """" & "PurchasedInterest" & "YYYY" & """" & "  from a worksheet, where YYYY = a calendar year ...." & moddata.smFeed
                    sJournalString = sJournalString & "Worksheet columns " & """" & "PurchasedInterest" & "YYYY" & """" & " generally contain Purchased Interest for bonds obtained during the YYYY year." & moddata.smFeed

                    sJournalString = sJournalString & _
                        "     The schedule will display Purchased Interest totals as a ""Receivable Amount""." & moddata.smFeed

                    sJournalString = sJournalString & "If CashInterest is imported for the same YYYY," & moddata.smFeed
                    sJournalString = sJournalString & "     the schedule will display Purchased Interest as a negative amount, signifying it has been received (as a portion of CashInterest) and" & moddata.smFeed
                    sJournalString = sJournalString & "     will be excluded from Purchased Interest column ""Receivable Amount"" totals." & moddata.smFeed
                    sJournalString = sJournalString & _
                          "If no CashInterest is received during the YYYY year, Purchased Interest should be entered into worksheet column next year's PurchasedInterest YYYY column so as to carry over the receivable into the next year." & moddata.smFeed

                    sJournalString = sJournalString & moddata.smFeed

                    sJournalString = sJournalString & "CashInterestYYYY and PurchasedInterestYYYY can be any column to the right of ""SaleProceeds"" (maximum rightmost column is ""EZ"")." & moddata.smFeed

                    sJournalString = sJournalString & moddata.smFeed

                    ' The large padding argument widens the message box to fit the long guidance
                    ' text.
                    qsubOK(sJournalString & qfunPadForBiggerMsgBox(2000), "CashInterestYYYY")

                End If

            End If ' If Label1.Visible Then

            LabelMaturedRecords.Text = ""

            ' Example: 2 matured and 1 matured early give "* = 3 Finalized records". With both at
            ' zero, the label stays empty.
            If iMatured > 0 Or iMaturedEarly > 0 Then
                LabelMaturedRecords.Text = "* = " & CStr(iMatured + iMaturedEarly) & modfunPlural(iMatured + iMaturedEarly, " Finalized record", " Finalized records")
            End If
            ToolTip1.SetToolTip(LabelMaturedRecords, " See Help Topics about Matured records. ")

            ' Explains excluded records once per session, and only after a load that showed
            ' Label1.
            If Label1.Visible AndAlso iTotalRecordsExcluded > 0 AndAlso Not bIToldThemAboutExcludedRecords Then
                qsubOK(ModDocVALREREL.pfunModDocBondRecordsWereExcluded() & qfunPadForBiggerMsgBox(200), "About records that appear to be missing")
                bIToldThemAboutExcludedRecords = True
                Me.Refresh()

            End If

            ' 523
            Try
                ' Resets Quick Dates to its first entry. The empty Catch covers a list with no
                ' items.
                CBQuickCalcs.Text = CStr(CBQuickCalcs.Items.Item(0))

            Catch
            End Try
            If Label1.Visible Then ' 027

            End If

        End If
        ' Saved for the next import, whose month-restore step reads it. This runs on every path,
        ' including failed and canceled imports.
        iWasNumberOfCalendarMonthsToCalculate = iSecondPeriodMonths
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Body of the import thread. It fills the list view and, when bShowMessage is set, writes the
    ''' accumulated monthly graph data to a file for the user to chart.
    ''' </summary>
    Private Sub psubF6ThreadForBonds()
        Try
            qsubPBarBeginoThread(Me)
            ' Errors and cancellation are reset before the work starts so that values from an
            ' earlier run do not stop this one.
            moddata.imError = 0
            moddata.bmCancelPBar = False
            psubFillListViewForBonds()
            If Not moddata.bmCancelPBar Then
                ' 525
                Dim bShowMessage As Boolean = False
                ' 510

                If moddata.imGraphPeriodInMonths > 1 AndAlso moddata.bmCostBasisAccounting Then
                    ' The graph export below depends on bShowMessage, which is False at this
                    ' point.
                    bShowMessage = False
                    If bOkayToDisplayNetYTDMessage AndAlso bTheyPasted Then
                    End If
                End If

                If bShowMessage Then
                    Dim als As New ArrayList
                    Dim dMul As Double = 1
                    Dim smMsg As String = "Coupon Interest + Discount - Premium: "
                    If bIssueCostsAreGreaterThanZero Then
                        smMsg = "Interest + Discount - Premium + Issue Cost: "
                    End If

                    ' Example: a first amount of -500 becomes 500, and dMul of -1 turns each
                    ' monthly amount such as -40 into 40. The whole series flips sign together.
                    If moddata.imGraphMonthlyAmounts(0) < 0 Then
                        dMul = -1
                        moddata.imGraphMonthlyAmounts(0) *= dMul
                    End If

                    als.Add(cmChar & smMsg & Format(moddata.imGraphMonthlyAmounts(0), "#,##0.00"))
                    Dim iIncomeLine As Integer = 0
                    ' Rows 1 to imGraphPeriodInMonths pair each month description with its amount
                    ' after the header line, so both arrays need at least imGraphPeriodInMonths +
                    ' 1 entries.
                    For iIncomeLine = 1 To moddata.imGraphPeriodInMonths
                        als.Add(moddata.smGraphRowDescriptions(iIncomeLine) & cmChar & Format(moddata.imGraphMonthlyAmounts(iIncomeLine) * dMul, "#,##0.00"))
                    Next

                    Dim sFile As String = ModCustomer.samCompanies(0, 15)
                    ' The file is written and loaded through qsubSetDataObjectFromAFile only when
                    ' ModCustomer.bmWeb is False.
                    If Not ModCustomer.bmWeb Then
                        moddata.modDatasubSaveAnyFileNew(sFile, "ReportView", als, True)
                        moddata.ModForm.qsubSetDataObjectFromAFile(sFile)
                    End If

                    Dim sg As String = moddata.moddatafunHowToCreateAGraph()
                    moddata.ModForm.qsubOK(sg & moddata.ModForm.qfunPadForBiggerMsgBox(200), "Open Excel or another spreadsheet and view a graph")

                    ' Graph accumulation is reset and both arrays shrink to two elements so the
                    ' next run starts empty.
                    moddata.bmGraphAccumulateData = False
                    moddata.imGraphPeriodInMonths = 0
                    ReDim moddata.imGraphMonthlyAmounts(1)
                    ReDim moddata.smGraphRowDescriptions(1)

                End If

            End If

            ' The progress bar is ended and the horizontal bar laid out only on the non-exception
            ' path. A failure goes to qsubThreadExError instead.
            qsubPBarEndoThread()
            ModListView.psubListViewSetHorizontalBar(ListView1, LBar2)
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString())
        End Try
        ' Runs after both the success and the caught-exception paths, so moddata.imError is always
        ' 0 when the thread returns.
        moddata.imError = 0

    End Sub
End Class
