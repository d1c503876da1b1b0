' Imports pasted bond rows into the form's schedule and then sets the screen and the user's notes
' to match the result. psubF6 clears the state of the last import and reads the rows through
' pfunPasteData. It drops everything from the first STOP row onward. If column 14 holds non-zero
' amounts, it asks how they are to be amortized. It then hands the calculation to
' psubF6ThreadForBonds through the progress-bar helper, and afterwards shows or hides controls,
' reports a cancel or missing columns, and reapplies the month count saved from the previous
' import. psubF8ThreadForJV runs psubF8ThreadSub under the same progress-bar and cancel flags.
Imports System.Threading

Partial Public Class FormVALREREL74
    Inherits RENLAVO.MasterForm

    ''' <summary>
    ''' Read only to choose how RTB2 is left: scrolled to its end when false, caret at the start
    ''' when true.
    ''' </summary>
    Dim bThereWereErrors As Boolean
    ''' <summary>
    ''' Cleared at the start of each paste; when true after the fill, it blocks the month-count
    ''' restore and the CashInterest notes.
    ''' </summary>
    Dim bErrorWithImport As Boolean

    ''' <summary>
    ''' Stays true only under cost basis accounting when the import date's month is not January and
    ''' both its month and year match DP1; otherwise psubF6 clears it before the fill.
    ''' </summary>
    Dim bCostBasisInitialFileImportGenerateYTD As Boolean
    ''' <summary>
    ''' Month count of the previous import, copied from iSecondPeriodMonths at the end of psubF6 and
    ''' reapplied after the next successful paste when above one.
    ''' </summary>
    Dim iWasNumberOfCalendarMonthsToCalculate As Integer
    ''' <summary>
    ''' A non-zero value here, or cost basis accounting, is one of the conditions for the
    ''' CashInterestYYYY message.
    ''' </summary>
    Dim dFileNetInterestYTD As Double
    ''' <summary>
    ''' For non-cost-basis imports this is cleared the first time the CashInterestYYYY message is
    ''' built, so later imports skip it unless it is set again.
    ''' </summary>
    Dim bOkayToDisplayNetYTDMessage As Boolean
    ''' <summary>
    ''' When a cancelled import has this set, the missing CashInterest and PurchasedInterest column
    ''' message replaces the generic cancel warning.
    ''' </summary>
    Dim bExcelColumnHeaderError As Boolean

    ''' <summary>
    ''' Makes the excluded-records note appear once; psubF6 sets it and never clears it.
    ''' </summary>
    Dim bIToldThemAboutExcludedRecords As Boolean
    ''' <summary>
    ''' A value above zero after a successful import triggers the excluded-records note.
    ''' </summary>
    Dim iTotalRecordsExcluded As Integer
    Dim alIDNumbers As ArrayList
    Dim sImportHeader As String
    ''' <summary>
    ''' Both matured counters are zeroed per import, and their sum is shown in LabelMaturedRecords.
    ''' </summary>
    Dim iMatured As Integer
    Dim iMaturedEarly As Integer
    ''' <summary>
    ''' Set true only by the N answer to the amortization question; while true, GroupBox2 stays
    ''' hidden.
    ''' </summary>
    Dim bDoingIssueCosts As Boolean
    Dim bIShowedDemoMessage As Boolean

    Friend WithEvents LabelF3 As System.Windows.Forms.Label
    Friend WithEvents LabelF2 As System.Windows.Forms.Label
    Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

    ''' <summary>
    ''' Takes the value of sExcelReportFileNameOpened only when the import left mMenuF2 enabled.
    ''' </summary>
    Dim sExcelReportFileName As String
    Dim sExcelReportFileNameOpened As String

    ''' <summary>
    ''' Cleared before each import; if it ends true, the user is warned that the first row looks
    ''' like a record rather than a header.
    ''' </summary>
    Dim bFirstRowPastedOkay As Boolean
    ''' <summary>
    ''' Rows as single strings split on cmChar, with row 0 as the header; psubF6 empties it once the
    ''' import is done.
    ''' </summary>
    Dim alPastedArray As ArrayList
    ''' <summary>
    ''' Characters from offset 6 for four are taken as the year in the missing-column message, so
    ''' the value must be at least ten characters long.
    ''' </summary>
    Dim sWasDate As String
    ''' <summary>
    ''' Starts true; when false, the paste-only resets, the STOP scan and the amortization question
    ''' are all skipped.
    ''' </summary>
    Dim bTheyPasted As Boolean = True

    ''' <summary>
    ''' Runs one complete import on the UI thread, from the reset through the thread start to the
    ''' closing messages and focus.
    ''' </summary>
    Private Sub psubF6()
        ' alIDNumbers = loan IDs as submitted to ensure that paste does not contain duplicate IDs.
        ' alIDIndex = array row numbers as pasted, entered or as moved later in program operation.
        '**** This sub is also called from subs that contain clipboard data.

        alIDindex = New ArrayList
        ' Per-import lists and counters are renewed before anything is read, so IDs, records and
        ' matured counts from an earlier import cannot carry into this one.
        alIDNumbers = New ArrayList
        bFirstRowPastedOkay = False
        almRecords = New ArrayList
        sImportHeader = ""
        iMatured = 0
        iMaturedEarly = 0
        ' Only a paste resets the import-error flag, the FASB paydown and rate-change lists, and
        ' the month-count controls.
        If bTheyPasted Then
            bErrorWithImport = False
            If bmCostBasisAccounting Then
                If bCostBasisInitialFileImportGenerateYTD Then
                    ' smDate is read as two month digits at offset 0 and a four-digit year at
                    ' offset 6. Example: month 4 in the same year and month as DP1 moves DP1 to
                    ' January 1 of that year, and the flag survives.
                    If CInt(smDate.Substring(0, 2)) <> 1 Then
                        If CInt(smDate.Substring(6, 4)) = DP1.Value.Year Then
                            If CInt(smDate.Substring(0, 2)) = DP1.Value.Month Then
                                DP1.Value = modGetDate("01/01/" & smDate.Substring(6, 4), True)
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
            alFASBLoanPaydownNumbers = New ArrayList
            alFASBLoanPaydownAmounts = New ArrayList
            alFASBLoanRateChangeNumbers = New ArrayList
            alFASBLoanRateChangeRates = New ArrayList
            bDoingIssueCosts = False
            alReDoArray = New ArrayList
            bIAmLoaded = False
            ' CBFontSize holds the number of months to calculate; it is forced to one month and
            ' iSecondPeriodMonths to zero, which is why the prior count is saved separately.
            CBFontSize.Text = "1"
            iSecondPeriodMonths = 0
            alPass1Interest = New ArrayList
            bIAmLoaded = True
        End If
        ' Label1 is later read as the mark of a successful import, so it must be hidden before the
        ' fill can show it.
        Label1.Visible = False
        Me.Cursor = Cursors.WaitCursor

        LabelF2.Visible = False
        LabelF8.Visible = False
        LabelF3.Visible = False
        LabelF11.Visible = False

        ' mMenuF2 starts disabled here, so finding it enabled after the fill shows that a schedule
        ' was produced.
        mMenuFP.Enabled = False
        mMenuF2.Enabled = False
        mMenuF3.Enabled = False
        mMenuNETReport.Enabled = False
        mMenuNETReport2.Enabled = False

        CBFontSize.Visible = False
        CBQuickCalcs.Visible = False
        LabelMonthsToCalculate.Visible = False

        ' The notes box is refilled before any import messages can be appended to it.
        RTB2.Text = pfunRTB2Text()

        psubSetLV1ColumnNames()

        Dim sBig As String = ""

        Dim sDBEntry As String = ""
        Dim sResponse As String = ""

        Dim bZeroPurchasedTotalOkay As Boolean = False

        ' When pfunPasteData returns false, no rows are processed, but the control and focus
        ' handling after this block still runs.
        If pfunPasteData() Then

            Dim iRowCount As Integer = 0
            Dim sArrayRow() As String

            If bTheyPasted Then
                ' More than one row means a header plus at least one record; a header alone is
                ' left as is.
                If alPastedArray.Count > 1 Then
                    Try
                        'check for STOP row and remove it and all records following it.
                        ' there may not be a STOP row.
                        iRowCount = 0
                        ' The loop bound is fixed when the loop starts. After a truncation the
                        ' next index reads past the shortened list and throws, and the empty Catch
                        ' ends the scan, so only the first STOP row takes effect.
                        For iRowCount = 0 To alPastedArray.Count - 1
                            sArrayRow = Split(alPastedArray(iRowCount), cmChar, -1, CompareMethod.Text)
                            If Trim(sArrayRow(0)) <> "" Then
                                Dim sID As String = Trim(sArrayRow(0))
                                If Len(sID) > 3 Then
                                    ' Matches any trimmed first field whose first four letters are
                                    ' STOP in any case, so STOPHERE also matches; the STOP row
                                    ' itself is not kept.
                                    If UCase(Mid((sID), 1, 4)) = "STOP" Then
                                        'found STOP row, new array receives only rows until STOP row
                                        Dim alNew As New ArrayList
                                        ' Copies rows 0 through iRowCount - 1, which keeps the
                                        ' header first and drops the STOP row and all rows after
                                        ' it.
                                        For j As Integer = 0 To iRowCount - 1
                                            alNew.Add(alPastedArray(j))
                                        Next
                                        alPastedArray = New ArrayList
                                        alPastedArray.AddRange(alNew)
                                        alNew = New ArrayList
                                    End If
                                End If
                            End If
                        Next
                    Catch
                    End Try
                End If
            End If

            Dim bOpenSingleResponseBox As Boolean = False

            ' The cancel flag is cleared so that only the answer below, or the thread, can set it
            ' for this import.
            moddata.bmCancelPBar = False
            ' The purchase-cost question is never asked while VALREREL53 is active.
            If Not ModDocVALREREL.bmVALREREL53IsActive Then
                If bTheyPasted Then
                    If alPastedArray.Count > 1 Then
                        Try
                            ' The question is considered only when the header row has a non-blank
                            ' 15th column, index 14.
                            sArrayRow = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text)
                            If UBound(sArrayRow) > 13 Then
                                If Trim(sArrayRow(14)) <> "" Then

                                    Try
                                        iRowCount = 0
                                        ' loop
                                        For iRowCount = 1 To alPastedArray.Count - 1
                                            sArrayRow = Split(alPastedArray(iRowCount), cmChar, -1, CompareMethod.Text)
                                            If UBound(sArrayRow) > 13 Then
                                                If sArrayRow(14) <> "" Then
                                                    Try
                                                        If CDbl(sArrayRow(14)) <> 0 Then

                                                            bOpenSingleResponseBox = True

                                                            Exit For
                                                        End If
                                                    Catch

                                                    End Try
                                                End If
                                            End If
                                        Next
                                    Catch
                                        ' Any failure while scanning means no question is asked
                                        ' and issue-cost treatment stays off.
                                        bOpenSingleResponseBox = False
                                        bDoingIssueCosts = False
                                    End Try
                                End If

                            End If
                        Catch
                            bOpenSingleResponseBox = False
                            bDoingIssueCosts = False
                        End Try
                    End If
                End If

            End If

            If bOpenSingleResponseBox Then
                ' if there are non-zero preliminary discount amounts, ask if the transactions are to be considered as Cash Payment Issuance or as Retro Purchased Bond Costs 
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
                sBig = ModDocVALREREL.pfunModDocFASBPasteCost()
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
                ' The answer letter decides the path. C cancels and sets bZeroPurchasedTotalOkay,
                ' so the later cancel warning is skipped. N selects issue costs. Any other letter,
                ' including the default Y, goes to the Else branch.
                sResponse = qfunMsgBox(sBig & qfunPadForBiggerMsgBox(150), "Amortize which?", "YNC-P-O", "Y", "")

                Refresh()

                If sResponse = "C" Then
                    'no
                    bmCancelPBar = True
                    bZeroPurchasedTotalOkay = True
                ElseIf sResponse = "N" Then
                    'Cash payment
                    bDoingIssueCosts = True
                Else
                    bDoingIssueCosts = False
                    'continue, but exclude records with non-zero " -Purchased" amounts
                End If

            End If

            ' The thread sub fills the list and may set bmCancelPBar, which is read again further
            ' down through bHold06.
            If Not bmCancelPBar Then

                oThread = New Thread(AddressOf psubF6ThreadForBonds)
                qsubPBarStartoThread(Me, "Importing")

            End If

        End If
        ListView1.Refresh()
        Refresh()

        ' Only an import that enabled mMenuF2 brings back the month, quick-date and export
        ' controls and adopts the opened report file name.
        If mMenuF2.Enabled Then
            LabelF8.Visible = True

            LabelF3.Visible = True
            CBFontSize.Visible = True
            CBQuickCalcs.Visible = True
            LabelMonthsToCalculate.Visible = True

            LabelF11.Visible = False
            ' LabelF11 needs more than one record and one of the choices 13, 40 or 44; it was
            ' hidden just before this check.
            If almRecords.Count > 1 Then
                Select Case ModDocVALREREL.smUSCchoice

                    Case "13", "40", "44"
                        LabelF11.Visible = True

                End Select
            End If
            sExcelReportFileName = sExcelReportFileNameOpened

        End If

        ' The income/expense choice is hidden for issue costs and under VALREREL53, and is shown only
        ' for choices 13 and 44.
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
            LabelF8.Visible = False
        End If

        ' Releases the pasted rows so a later import cannot reuse them.
        alPastedArray = New ArrayList
        Try
            ' The caret goes to the last character so the newest notes are scrolled into view.
            ' With empty text the start would be -1 and throw; Finally still gives focus to
            ' ListView1.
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

        'bmCancelPBar determined earlier whether to import yes/no/cancel
        Dim bHold06 As Boolean
        ' The cancel state is copied before the flag is reset below, so the month-count and
        ' message steps still know the import was cancelled.
        bHold06 = bmCancelPBar

        If bmCancelPBar Then
            bmCancelPBar = False
            ' A cancel chosen with the C answer is silent; any other cancel gets either the
            ' generic warning or the missing-column message.
            If Not bZeroPurchasedTotalOkay Then
                If Not bExcelColumnHeaderError Then
                    qsubOK("Operation was canceled or errors occurred which will be displayed for review." & smFeed & "All bonds may not be accounted for.", "Operation canceled")
                Else
                    'Field header error: Accounting method Cash Basis
                    sBig = smFeed & "Could not find required Cash Basis column(s) in worksheet." & smFeed & smFeed
                    sBig = sBig & "If Calendar is incorrect, please change Calendar date Year and import again." & smFeed
                    sBig = sBig & smFeed
                    sBig = sBig & "Otherwise, please import a file having these two header columns on Row 1:" & smFeed
                    ' The required header names are CashInterest and PurchasedInterest followed by
                    ' the four-digit year from sWasDate.
                    sBig = sBig & "     CashInterest" & sWasDate.Substring(6, 4) & smFeed
                    sBig = sBig & "     PurchasedInterest" & sWasDate.Substring(6, 4) & smFeed
                    sBig = sBig & cmItalic & cmFont08 & "     (other rows do not have to contain values but columns must exist for selected Calendar date Year)" & smFeed
                    qsubOK(sBig & qfunPadForBiggerMsgBox(300), "Column(s) missing")
                    Try
                        ' Both arrays are renewed so a corrected import starts without the rows of
                        ' the failed one.
                        alReDoArray = New ArrayList
                        alPastedArray = New ArrayList
                    Catch
                    End Try
                End If
            End If
        Else
            If bFirstRowPastedOkay Then
                ' The warning text comes from the module, and it does not stop the import.
                qsubOK(ModDocVALREREL.modfunVALRERELFirstPastedRow(), "First row appears to be a record")
            End If

            If Label1.Visible Then
                'successful import
                If qfunTrialDemo() Then
                    ' The demo guide appears once per form and never under cost basis accounting.
                    ' Its button names are read from LabelF8, LabelF3 and GroupBox2, so they
                    ' follow any change to those captions.
                    If Not bIShowedDemoMessage And Not bmCostBasisAccounting Then
                        sDBEntry = "Note ...." & smFeed
                        sDBEntry = sDBEntry & "The system has:" & smFeed
                        sDBEntry = sDBEntry & "     Imported bond records" & smFeed
                        sDBEntry = sDBEntry & "     Calculated an effective interest rate for each bond" & smFeed
                        sDBEntry = sDBEntry & "     Calculated recognition and balances for the selected calendar month" & smFeed
                        sDBEntry = sDBEntry & smFeed
                        sDBEntry = sDBEntry & "You can now" & smFeed
                        sDBEntry = sDBEntry & "Double click a row to view lifetime recognition for a bond." & smFeed
                        sDBEntry = sDBEntry & "Change the calendar date and calculate ""as of"" a different month." & smFeed
                        sDBEntry = sDBEntry & "     Set to the end of your fiscal year for a projection." & smFeed

                        If Not ModDocVALREREL.bmVALREREL53IsActive Then
                            sDBEntry = sDBEntry & "Click """ & Trim(LabelF8.Text) & """ and generate reports." & smFeed
                            If GroupBox2.Visible Then
                                sDBEntry = sDBEntry & "     First verify the correct """ & Trim(GroupBox2.Text) & """ Income or Expense button is selected." & smFeed
                                sDBEntry = sDBEntry & "     (located above the schedule, to the right)" & smFeed
                            End If
                        End If

                        sDBEntry = sDBEntry & "Set ""Number of Months to Calculate"" (to the right of the Calendar) to span multiple months (a period)." & smFeed
                        sDBEntry = sDBEntry & "Export screen contents:" & smFeed
                        sDBEntry = sDBEntry & "     Click """ & Trim(LabelF3.Text) & """ and paste the calculated file elsewhere." & smFeed
                        sDBEntry = sDBEntry & smFeed
                        sDBEntry = sDBEntry & "To calculate a quarter, year-to-date or an entire year:" & smFeed
                        sDBEntry = sDBEntry & "     Select a period from the Quick Dates dropdown box" & smFeed
                        sDBEntry = sDBEntry & "     or" & smFeed
                        sDBEntry = sDBEntry & "     Set calendar date to beginning of a future or prior period and" & smFeed
                        sDBEntry = sDBEntry & "          set ""Months to Calculate"" to 3 or 12 or ...." & smFeed
                        sDBEntry = sDBEntry & smFeed
                        sResponse = qfunMsgBox(sDBEntry & qfunPadForBiggerMsgBox(400), "Done with import", "O", "O", "")
                        Refresh()
                        bIShowedDemoMessage = True
                    End If
                End If

                Dim bDidChangeFontSize As Boolean = False
                ' The month count is restored only after an error-free, uncancelled, pasted import
                ' that made Label1 visible.
                If Not bErrorWithImport Then
                    If Not bHold06 Then
                        If bTheyPasted Then
                            If Label1.Visible Then

                                If iWasNumberOfCalendarMonthsToCalculate > 1 Then
                                    ' month count is saved and set back to its original (ANY month count) if import is cancelled, tab is clicked etc.. 
                                    Try
                                        ' The index is the count minus one, so a saved count of 6
                                        ' selects index 5. Setting SelectedIndex in code does not
                                        ' raise SelectionChangeCommitted, so the handler is called
                                        ' directly to recalculate. An index out of range is
                                        ' ignored and leaves bDidChangeFontSize false.
                                        CBFontSize.SelectedIndex = iWasNumberOfCalendarMonthsToCalculate - 1
                                        CBFontSize_SelectionChangeCommitted(CBFontSize, New System.EventArgs)
                                        bDidChangeFontSize = True
                                    Catch
                                    End Try
                                End If

                                ' This runs after the restore above, so when both apply, the
                                ' year-to-date month count is the one that remains.
                                If bCostBasisInitialFileImportGenerateYTD Then
                                    Dim iMonth As Integer
                                    iMonth = CInt(smDate.Substring(0, 2))
                                    Try
                                        ' The index is the month count minus one, so iMonth - 1
                                        ' calculates from the January date set above through the
                                        ' import month. If the selection fails, the year-to-date
                                        ' flag is dropped so the message below does not claim it.
                                        CBFontSize.SelectedIndex = iMonth - 1
                                        CBFontSize_SelectionChangeCommitted(CBFontSize, New System.EventArgs)

                                    Catch
                                        bCostBasisInitialFileImportGenerateYTD = False
                                    End Try
                                Else
                                    bCostBasisInitialFileImportGenerateYTD = False
                                End If
                            End If
                        End If
                    End If
                End If

                Dim dHold1 As Double
                dHold1 = dFileNetInterestYTD

                ' The message needs net YTD interest or cost basis accounting, the message flag
                ' still set, a pasted import without errors, and no cancel.
                If (dHold1 <> 0 Or bmCostBasisAccounting) AndAlso (bOkayToDisplayNetYTDMessage And bTheyPasted And Not bErrorWithImport) AndAlso Not bHold06 Then
                    sDBEntry = ""

                    If Not bmCostBasisAccounting Then
                        'The premium, discount Calculation is controlled by the Quick Dates dropdown.
                        'The premium, discount Calculation should coincide with the Year YYYY worksheet has with the CashInterestYYYY and PurchasedInterestYYYY columns.
                        bOkayToDisplayNetYTDMessage = False
                        sDBEntry = cmItalic & cmFont08 & "This message will be displayed only once per session." & smFeed
                    End If

                    sDBEntry = sDBEntry & smFeed
                    sDBEntry = sDBEntry & cmBold & "About importing  ""CashInterestYYYY""  from a worksheet, where YYYY = a calendar year ...." & smFeed
                    sDBEntry = sDBEntry & "Worksheet columns  ""CashInterestYYYY""  typically contain coupon interest as received during the applicable year." & smFeed
                    sDBEntry = sDBEntry & "     But the system does not know ""how much"" of the year you may have entered into the worksheet." & smFeed
                    sDBEntry = sDBEntry & cmItalic & cmFont08 & "       Many people enter CashInterest received off their annual statements (for a static file, you could simply enter a total for all bonds in one cell)." & smFeed

                    If bCostBasisInitialFileImportGenerateYTD Then
                        sDBEntry = sDBEntry & cmItalic & cmRed & "     For this initial import, the system set Calendar date to January and calculated the file "
                        ' iSecondPeriodMonths is read after the recalculation. A value of 4 gives
                        ' "for 4 months, Year-to-Date", 12 gives "for 12 months, the entire year",
                        ' and 1 gives only "Year-to-Date".
                        If iSecondPeriodMonths > 1 Then
                            sDBEntry = sDBEntry & "for " & iSecondPeriodMonths & " months,"
                        End If
                        If iSecondPeriodMonths < 12 Then
                            sDBEntry = sDBEntry & " Year-to-Date." & smFeed
                        ElseIf iSecondPeriodMonths = 12 Then
                            sDBEntry = sDBEntry & " the entire year." & smFeed
                            If bShortFile Then
                                sDBEntry = sDBEntry & cmItalic & cmRed & "     Demo worksheets exemplify year end reporting, after annual coupon CashInterest has been entered (even if not entered until the following year)." & smFeed
                            End If
                        End If
                    End If

                    ' Tells the user that the saved month count, not one month, was used for this
                    ' import.
                    If bDidChangeFontSize Then
                        'note if changed to be < year to date
                        sDBEntry = sDBEntry & cmItalic & cmRed & "     (for this import, the system has retained the Calendar month and performed calculations for " & iWasNumberOfCalendarMonthsToCalculate & " months)" & smFeed
                    End If
                    sDBEntry = sDBEntry & smFeed

                    sDBEntry = sDBEntry & "For accurate reporting, the premium, discount Calculation period must coincide with the period for which CashInterest has been entered." & smFeed

                    sDBEntry = sDBEntry & smFeed
                    sDBEntry = sDBEntry & cmBold & "About Calculation periods ...." & smFeed
                    sDBEntry = sDBEntry & "The Quick Dates dropdown box in the upper right section of the screen help define calculation periods." & smFeed

                    sDBEntry = sDBEntry & "     To obtain Year-to-Date premium and discount recognition, click" & smFeed
                    sDBEntry = sDBEntry & "          Quick Dates dropdown box" & smFeed
                    sDBEntry = sDBEntry & "          Select: Current Year-to-Date  (or other applicable period coinciding with the worksheet  ""CashInterestYYYY""  period)." & smFeed
                    sDBEntry = sDBEntry & cmItalic & cmFont08 & "     The dropdown Calendar and dropdown ""Months to Calculate"" will also establish a period." & smFeed

                    sDBEntry = sDBEntry & smFeed
                    sDBEntry = sDBEntry & cmItalic & cmFont08 & "Some people maintain multiple worksheets (or files) for each YYYY and import the applicable YYYY worksheet for reporting." & smFeed
                    sDBEntry = sDBEntry & cmItalic & cmFont08 & "Others maintain multiple worksheets having the same YYYY, wherein CashInterest in each might be 6 months only.  Or 3 months." & smFeed
                    sDBEntry = sDBEntry & cmItalic & cmFont08 & "   Tip!  Worksheet CashInterestYYYY cell can be a calculated sum of multiple interest entries.  For a bond on row 25, the cell might be" & smFeed
                    sDBEntry = sDBEntry & cmItalic & cmFont08 & "         ""=Sum(W25:X25)"" where ""W25"" might be interest received during first 6 months and ""X25"" is interest during final 6 months." & smFeed
                    sDBEntry = sDBEntry & cmItalic & cmFont08 & "         or ""=Sum(W25:AH25)"" where each of the 12 columns is interest received by month." & smFeed
                    sDBEntry = sDBEntry & smFeed
                    sDBEntry = sDBEntry & cmBold & "About importing  ""PurchasedInterestYYYY""  from a worksheet, where YYYY = a calendar year ...." & smFeed

                    sDBEntry = sDBEntry & "Worksheet columns ""PurchasedInterestYYYY"" generally contain Purchased Interest for bonds obtained during the YYYY year." & smFeed
                    sDBEntry = sDBEntry & "     The schedule will display Purchased Interest totals as a ""Receivable Amount""." & smFeed
                    sDBEntry = sDBEntry & "If CashInterest is imported for the same YYYY," & smFeed
                    sDBEntry = sDBEntry & "     the schedule will display Purchased Interest as a negative amount, signifying it has been received (as a portion of CashInterest) and" & smFeed
                    sDBEntry = sDBEntry & "     will be excluded from Purchased Interest column ""Receivable Amount"" totals." & smFeed
                    sDBEntry = sDBEntry & "If no CashInterest is received during the YYYY year, Purchased Interest should be entered into worksheet column next year's PurchasedInterest YYYY column so as to carry over the receivable into the next year." & smFeed
                    sDBEntry = sDBEntry & smFeed
                    sDBEntry = sDBEntry & "CashInterestYYYY and PurchasedInterestYYYY can be any column to the right of ""SaleProceeds"" (maximum rightmost column is ""EZ"")." & smFeed
                    sDBEntry = sDBEntry & smFeed

                    ' The padding widens the message box to fit this long text.
                    qsubOK(sDBEntry & qfunPadForBiggerMsgBox(2000), "CashInterestYYYY")

                End If
            End If

            LabelMaturedRecords.Text = ""
            If iMatured > 0 Or iMaturedEarly > 0 Then
                ' Example: 2 matured plus 1 matured early gives "* = 3" with the wording
                ' modfunPlural returns for that count.
                LabelMaturedRecords.Text = "* = " & iMatured + iMaturedEarly & modfunPlural(iMatured + iMaturedEarly, " matured/finalized record", " matured/finalized records")
            End If
            ToolTip1.SetToolTip(LabelMaturedRecords, " See Help Topics about Matured records. ")

            If Label1.Visible Then
                If iTotalRecordsExcluded > 0 Then
                    ' The note appears once for this form, and only after a successful import that
                    ' excluded records.
                    If Not bIToldThemAboutExcludedRecords Then
                        qsubOK(ModDocVALREREL.pfunModDocBondRecordsWereExcluded() & qfunPadForBiggerMsgBox(200), "About records that appear to be missing")
                        bIToldThemAboutExcludedRecords = True
                        Refresh()
                    End If
                End If
            End If
            Try
                ' The Quick Dates box goes back to its first entry; an empty item list throws and
                ' is ignored.
                CBQuickCalcs.Text = CBQuickCalcs.Items(0)

            Catch
            End Try
        End If

        ' Saved here so that the next import, which forces one month, can restore this count.
        iWasNumberOfCalendarMonthsToCalculate = iSecondPeriodMonths

        ' The list takes the keyboard back from the import's notes, so F8 and F3 are heard.
        ListView1.Focus()
        ' Runs on every path, including a cancel or a failed paste, so the wait cursor is always
        ' removed.
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs on the thread created in psubF6. It clears imError and the cancel flag before the fill,
    ''' and builds graph output only when the fill did not cancel.
    ''' </summary>
    Private Sub psubF6ThreadForBonds()
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            moddata.bmCancelPBar = False
            psubFillListViewForBonds()
            If Not bmCancelPBar Then
                Dim bGraphData As Boolean = False
                ' Graph output needs a period longer than one month and is never made under cost
                ' basis accounting.
                If imGraphPeriodInMonths > 1 Then
                    bGraphData = True
                    If bmCostBasisAccounting Then
                        bGraphData = False
                    End If
                End If
                If bGraphData Then
                    Dim alData As New ArrayList
                    Dim dMult As Double = 1
                    Dim sDesc As String = "Interest + Discount - Premium: "
                    ' If the period total at index 0 is negative, every month is multiplied by -1
                    ' as well, so a total of -1,200.00 is shown as 1,200.00 and its months flip
                    ' sign alike.
                    If imGraphMonthlyAmounts(0) < 0 Then
                        dMult = -1
                        imGraphMonthlyAmounts(0) *= dMult
                    End If
                    ' The first row begins with the separator, which leaves its first column
                    ' empty. The monthly rows put the description first and then the amount,
                    ' formatted with thousands separators and two decimals.
                    alData.Add(cmChar & sDesc & Format(imGraphMonthlyAmounts(0), "#,##0.00"))
                    'imGraphMonthlyAmounts(row) = Interest + amortization
                    Dim i As Integer = 0
                    ' Months run from index 1 to imGraphPeriodInMonths, so both arrays must hold
                    ' at least period + 1 entries.
                    For i = 1 To imGraphPeriodInMonths
                        alData.Add(smGraphRowDescriptions(i) & cmChar & Format(imGraphMonthlyAmounts(i) * dMult, "#,##0.00"))
                    Next

                    ' The graph rows are written to the path in samCompanies(0, 15) and placed on
                    ' the clipboard only when not running under bmWeb; the how-to message appears
                    ' either way.
                    Dim sFile As String = samCompanies(0, 15)

                    If Not bmWeb Then

                        modDatasubSaveAnyFileNew(sFile, "ReportView", alData, True)
                        ModForm.qsubSetDataObjectFromAFile(sFile)

                    End If

                    Dim sGraphHowTo As String = moddata.moddatafunHowToCreateAGraph()

                    ModForm.qsubOK(sGraphHowTo & ModForm.qfunPadForBiggerMsgBox(200), "Open Excel and view a graph")

                    ' The accumulators are cleared after each use. New Double(1) {} has two
                    ' elements, indexes 0 and 1.
                    bmGraphAccumulateData = False
                    imGraphPeriodInMonths = 0
                    imGraphMonthlyAmounts = New Double(1) {}
                    smGraphRowDescriptions = New String(1) {}

                End If
            End If
            ' The progress bar is ended and the horizontal bar set only when no exception occurs;
            ' an exception skips both and goes to qsubThreadExError.
            qsubPBarEndoThread()
            psubListViewSetHorizontalBar(ListView1, LBar2)
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
        End Try
        ' imError is cleared after both the normal path and the error path.
        imError = 0
    End Sub
    ''' <summary>
    ''' Runs psubF8ThreadSub under the progress bar. On an exception it reports the error, sets
    ''' bmCancelPBar and returns early, so only the normal path clears
    ''' bmCalculatingBondInterestAccrual.
    ''' </summary>
    Private Sub psubF8ThreadForJV()
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            moddata.bmCancelPBar = False
            psubF8ThreadSub()
            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
            imError = 0
            bmCancelPBar = True
            Return
        End Try
        ModFASBConvertibleCostBasis.bmCalculatingBondInterestAccrual = False
        imError = 0
    End Sub

End Class
