' Imports pasted bond records, runs the bond calculation on a worker thread behind a progress bar,
' and then reports the outcome on the form. psubF6 resets the per-import state and cuts the pasted
' rows at any row whose first cell starts with STOP. It may ask how to treat a non-zero cost
' column, then starts psubF6ThreadForBonds. Afterwards it restores labels, menus and focus, and
' shows the cancel, demo, CashInterest, matured and excluded-record notes. psubF8ThreadForJV wraps
' psubF8ThreadSub in the same progress-bar begin and end calls. The fields carry flags across
' imports, so some notes are not repeated and one import's month count is reused by the next.
Partial Public Class FormVALREREL78
    Inherits MasterForm

    ''' <summary>
    ''' Read after the import to place the RTB2 caret: with errors the caret returns to the start
    ''' instead of scrolling to the last imported line.
    ''' </summary>
    Private bThereWereErrors As Boolean
    ''' <summary>
    ''' Cleared at the start of each pasted import; when set, it blocks the post-import month
    ''' reselection and the CashInterest note.
    ''' </summary>
    Private bErrorWithImport As Boolean
    ''' <summary>
    ''' Survives psubF6 only if it was already True, cost-basis accounting is on, and smDate's month
    ''' is not January but matches DP1's month and year; every other path clears it.
    ''' </summary>
    Private bCostBasisInitialFileImportGenerateYTD As Boolean
    ''' <summary>
    ''' Copied from iSecondPeriodMonths at the end of every psubF6 call; when above 1, the next
    ''' pasted import reselects that many months in CBFontSize, so 3 selects index 2.
    ''' </summary>
    Private iWasNumberOfCalendarMonthsToCalculate As Integer
    Private dFileNetInterestYTD As Double
    ''' <summary>
    ''' Gates the CashInterest note; for non-cost-basis accounting psubF6 clears it after the note
    ''' is shown once.
    ''' </summary>
    Private bOkayToDisplayNetYTDMessage As Boolean
    ''' <summary>
    ''' After a cancel, chooses between the generic cancel message and the message about missing
    ''' CashInterest and PurchasedInterest columns.
    ''' </summary>
    Private bExcelColumnHeaderError As Boolean
    ''' <summary>
    ''' Once True, the excluded-records note is not shown again by psubF6.
    ''' </summary>
    Private bIToldThemAboutExcludedRecords As Boolean
    Private iTotalRecordsExcluded As Integer
    Private alIDNumbers As ArrayList
    Private alIDindex As ArrayList
    Private sImportHeader As String
    ''' <summary>
    ''' iMatured and iMaturedEarly are zeroed at the start of psubF6, and their sum becomes the
    ''' LabelMaturedRecords text.
    ''' </summary>
    Private iMatured As Integer
    Private iMaturedEarly As Integer
    ''' <summary>
    ''' Set True only when the user answers N to the cost-column question; while True, GroupBox2
    ''' stays hidden.
    ''' </summary>
    Private bDoingIssueCosts As Boolean
    ''' <summary>
    ''' Once True, the trial demo note is not repeated.
    ''' </summary>
    Private bIShowedDemoMessage As Boolean
    Private alPass1Interest As ArrayList
    Private sExcelReportFileName As String
    ''' <summary>
    ''' Copied into sExcelReportFileName only when the import left mMenuF2 enabled.
    ''' </summary>
    Private sExcelReportFileNameOpened As String
    ''' <summary>
    ''' Reset to False at each import; if True afterwards, the user is warned that the first pasted
    ''' row looks like a record rather than a header.
    ''' </summary>
    Private bFirstRowPastedOkay As Boolean
    ''' <summary>
    ''' One string per pasted row, split on cmChar into columns; row 0 is treated as the header. It
    ''' is emptied at the end of psubF6.
    ''' </summary>
    Private alPastedArray As ArrayList
    ''' <summary>
    ''' Replaced with an empty list at each pasted import and again after the missing-column
    ''' message.
    ''' </summary>
    Private alReDoArray As ArrayList
    ''' <summary>
    ''' Characters 6 to 9 supply the four-digit year used in the missing-column header names.
    ''' </summary>
    Private sWasDate As String
    ''' <summary>
    ''' Defaults to True. When False, psubF6 skips the per-import resets, STOP trimming, the
    ''' cost-column question and the post-import month reselection.
    ''' </summary>
    Private bTheyPasted As Boolean = True

    Friend WithEvents LabelF3 As System.Windows.Forms.Label
    Friend WithEvents LabelF2 As System.Windows.Forms.Label
    Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

#Region "Function ImportData"

    ''' <summary>
    ''' Touches form controls directly before and after handing the calculation to
    ''' psubF6ThreadForBonds. The later steps read state the import leaves behind, such as
    ''' mMenuF2.Enabled, bmCancelPBar and Label1.Visible.
    ''' </summary>
    Private Sub psubF6()
        ' PURPOSE:   To import records

        '*************************************************************
        Dim sMsg As String

        '*************************************************************

        '
        ' if user wants to RE-IMPORT, import arrays must be empty or, if not, the array values will be re-imported too
        ' Therefore record within an array must have a unique identifiers (not a good idea in general anyway )
        '
        '*************************************************************

        alIDindex = New ArrayList       ' private:  one of two arrays needed for import validation
        alIDNumbers = New ArrayList     ' private:  one of two arrays needed for import validation

        bFirstRowPastedOkay = False

        almRecords = New ArrayList      ' public
        sImportHeader = ""              ' need re-initialization or counts added to counts
        iMatured = 0
        iMaturedEarly = 0

        Dim sTemp As String
        Dim sLoanNumber As String
        Dim bAmortizePremiumsDiscounts As Boolean
        Dim bFound As Boolean

        If bTheyPasted Then

            bErrorWithImport = False

            If bmCostBasisAccounting Then

                If bCostBasisInitialFileImportGenerateYTD Then

                    ' smDate is read as month in characters 0 to 1 and year in 6 to 9. For month 6
                    ' in DP1's year and month, DP1 moves to January of that year, and the YTD step
                    ' later selects six months.
                    If CInt(smDate.Substring(0, 2)) <> 1 Then
                        If CInt(smDate.Substring(6, 4)) = DP1.Value.Year Then
                            If CInt(smDate.Substring(0, 2)) = DP1.Value.Month Then

                                sTemp = "01/01/" & smDate.Substring(6, 4)
                                DP1.Value = modGetDate(sTemp, True)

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

            '
            ' for FASB loan records, the paydown and rate change arrays are re-initialized each time through importing
            '

            alFASBLoanPaydownNumbers = New ArrayList
            alFASBLoanPaydownAmounts = New ArrayList
            alFASBLoanRateChangeNumbers = New ArrayList         ' public array is used everywhere ' refinanced loans have a caption not rate change so these are different
            alFASBLoanRateChangeRates = New ArrayList

            bDoingIssueCosts = False

            alReDoArray = New ArrayList

            ' bIAmLoaded is False while CBFontSize is reset to one month and the period state is
            ' cleared, and it is set back to True afterwards.
            bIAmLoaded = False  ' for CBFontSize

            CBFontSize.Text = "1"

            '**************************************************************
            '
            '   Re-Initialize Privates, Publics  &  Static variables here
            '
            '**************************************************************

            iSecondPeriodMonths = 0
            alPass1Interest = New ArrayList
            bIAmLoaded = True
            '
            '   Populating ListView ...
            '
        End If

        ' Hidden before the import; the demo, YTD, excluded-record and related steps below need
        ' Label1 to be visible again once the import finishes.
        Label1.Visible = False
        Cursor = Cursors.WaitCursor

        LabelF2.Visible = False
        LabelF8.Visible = False
        LabelF3.Visible = False
        LabelF11.Visible = False

        mMenuF2.Enabled = False
        mMenuFP.Enabled = False
        mMenuF3.Enabled = False

        mMenuNETReport.Enabled = False
        mMenuNETReport2.Enabled = False

        CBFontSize.Visible = False
        CBQuickCalcs.Visible = False
        LabelMonthsToCalculate.Visible = False


        RTB2.Text = pfunRTB2Text()
        psubSetLV1ColumnNames()

        sMsg = ""
        sLoanNumber = ""
        bAmortizePremiumsDiscounts = False

        ' When pfunPasteData returns False, nothing is imported or started, but the label, focus,
        ' cursor and month-count steps below still run.
        If pfunPasteData() Then

            Dim iRow As Integer = 0
            Dim sArray() As String

            'NOTETEXT:
            ' if STOP CAPTION on row n, remove rows n to the end

            If bTheyPasted Then
                ' More than one row means at least one data row follows the header. Rows 0 to n-1
                ' before a STOP row at n are kept. The For bound was fixed before trimming, so the
                ' next read past the shortened list throws and the empty Catch ends the scan; with
                ' 10 rows and STOP at row 4, rows 0 to 3 remain.
                If alPastedArray.Count > 1 Then
                    Try
                        For iRow = 0 To CInt(alPastedArray.Count) - 1
                            sArray = Split(CStr(alPastedArray(iRow)), cmChar, -1, CompareMethod.Text)
                            If Trim(sArray(0)) <> "" Then
                                sTemp = Trim(sArray(0))
                                ' The length check keeps Substring(0, 4) from throwing on short
                                ' cells; UCase makes the match case-insensitive, so any first cell
                                ' beginning with "stop" counts.
                                If Len(sTemp) > 3 AndAlso UCase(sTemp.Substring(0, 4)) = "STOP" Then
                                    Dim alTemp As ArrayList = New ArrayList
                                    For iImport As Integer = 0 To iRow - 1
                                        alTemp.Add(alPastedArray(iImport))
                                    Next
                                    alPastedArray = New ArrayList
                                    alPastedArray.AddRange(alTemp)
                                    alTemp = New ArrayList
                                    ' ok now have a whole array without whatever came after the stop row's caption
                                End If
                            End If
                        Next iRow
                    Catch
                    End Try
                End If
            End If

            bFound = False

            bmCancelPBar = False

            ' The cost column question is asked only for pasted data and never while VALREREL53 is
            ' active.
            If Not bmVALREREL53IsActive Then
                If bTheyPasted Then ' imported from Outlook or from Excel notebook

                    'NOTETEXT: if the cost column (15th column) has a non-zero value on any row, asks which to amortize
                    If alPastedArray.Count > 1 Then     ' then not just the header

                        Try
                            ' Data rows are scanned only if the header row has at least 15 columns
                            ' and its 15th header is not blank.
                            sArray = Split(CStr(alPastedArray(0)), cmChar, -1, CompareMethod.Text)
                            If UBound(sArray) > 13 Then
                                If Trim(sArray(14)) <> "" Then
                                    Try
                                        iRow = 0
                                        For iRow = 1 To CInt(alPastedArray.Count) - 1
                                            sArray = Split(CStr(alPastedArray(iRow)), cmChar, -1, CompareMethod.Text)
                                            If UBound(sArray) > 13 Then
                                                If sArray(14) <> "" Then  ' if trailing tabs and leading tabs then total count may be enough columns but actual entry have no value
                                                    Try
                                                        ' A non-numeric cell makes CDbl throw, and the inner
                                                        ' Catch skips that row instead of ending the scan;
                                                        ' the first non-zero value stops it with bFound
                                                        ' True.
                                                        If CDbl(sArray(14)) <> 0 Then
                                                            bFound = True
                                                            Exit For
                                                        End If
                                                    Catch
                                                    End Try
                                                End If
                                            End If
                                        Next iRow
                                    Catch
                                        bFound = False
                                        bDoingIssueCosts = False
                                    End Try
                                End If
                            End If
                        Catch
                            bFound = False
                            bDoingIssueCosts = False
                        End Try
                    End If
                End If
            End If

            If bFound Then
                ' Answer C cancels the import and sets bAmortizePremiumsDiscounts so no cancel
                ' message follows. Answer N treats the cost column as issue costs, and any other
                ' answer imports normally. sLoanNumber is reused here to hold the chosen button
                ' letter.
                sMsg = pfunModDocFASBPasteCost()

                sLoanNumber = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(150), _
                                                    "Amortize which?", "YNC-P-O", "Y", "")
                Refresh()

                If sLoanNumber = "C" Then
                    bmCancelPBar = True
                    bAmortizePremiumsDiscounts = True
                ElseIf sLoanNumber = "N" Then   ' Issue Costs and consider the paste from Outlook or Notebook as negative numbers
                    bDoingIssueCosts = True
                Else
                    bDoingIssueCosts = False
                End If

            End If

            If Not bmCancelPBar Then
                ' The worker is created only when the cost question was not cancelled;
                ' qsubPBarStartoThread receives the form and the caption for the progress bar.
                oThread = New Threading.Thread(New Threading.ThreadStart(AddressOf psubF6ThreadForBonds))
                qsubPBarStartoThread(Me, "Importing")
            End If


        End If


        ListView1.Refresh()
        Refresh()                       ' To ensure user sees the Import Done or Error message


        If mMenuF2.Enabled Then 'was a report generated?

            LabelF8.Visible = True
            LabelF3.Visible = True
            CBFontSize.Visible = True
            CBQuickCalcs.Visible = True
            LabelMonthsToCalculate.Visible = True
            LabelF11.Visible = False
            ' LabelF11 appears only when almRecords holds more than one record and smUSCchoice is
            ' 13, 40, 44 or 49.
            If almRecords.Count > 1 Then
                Select Case smUSCchoice
                    Case "13", "40", "44", "49"
                        LabelF11.Visible = True
                End Select
            End If
            sExcelReportFileName = sExcelReportFileNameOpened   ' (rather than an Import subfolder name)
        End If


        ' GroupBox2 holds the Income or Expense choice. It is shown only for choices 13, 44 and
        ' 49, and never for issue costs or while VALREREL53 is active.
        If bDoingIssueCosts Then
            GroupBox2.Visible = False
        Else
            Select Case smUSCchoice
                Case "13", "44", "49"
                    If Not bmVALREREL53IsActive Then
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

        ' Emptied so the next call starts from a fresh paste rather than these rows.
        alPastedArray = New ArrayList

        Try                             ' scroll down enough to display the last line imported
            RTB2.SelectionStart = RTB2.TextLength - 1 ' cause scroll to bottom when not enough rows for scroll bar
            RTB2.SelectionLength = 1

            ' With errors, the caret is moved back to position 0 instead of scrolling to the end.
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
        ' Captured before bmCancelPBar is reset below; the YTD and CashInterest steps use this
        ' copy.
        Dim bCancelled As Boolean = bmCancelPBar

        If bmCancelPBar Then
            bmCancelPBar = False    ' must reinitialize to start the thread
            ' No message is shown when the cancel came from answer C, since the user chose it.
            If Not bAmortizePremiumsDiscounts Then
                If Not bExcelColumnHeaderError Then
                    qsubOK("Operation was canceled or errors occurred which will be displayed for review." & smFeed & "All bonds may not be accounted for.", "Operation canceled")
                Else
                    sMsg = smFeed & "Could not find required Cash Basis column(s) in worksheet." & smFeed & smFeed
                    sMsg = sMsg & "If Calendar is incorrect, please change Calendar date Year and import again." & smFeed
                    sMsg = sMsg & smFeed
                    sMsg = sMsg & "Otherwise, please import a file having these two header columns on Row 1:" & smFeed
                    sMsg = sMsg & "     CashInterest" & sWasDate.Substring(6, 4) & smFeed
                    sMsg = sMsg & "     PurchasedInterest" & sWasDate.Substring(6, 4) & smFeed
                    sMsg = sMsg & cmItalic & cmFont08 & "     (other rows do not have to contain values but columns must exist for selected Calendar date Year)" & smFeed
                    qsubOK(sMsg & qfunPadForBiggerMsgBox(300), "Column(s) missing")
                    Try
                        ' Cleared so a re-import after fixing the column headers starts with empty
                        ' lists.
                        alReDoArray = New ArrayList
                        alPastedArray = New ArrayList
                    Catch
                    End Try
                End If
            End If


        Else
            If bFirstRowPastedOkay Then
                qsubOK(modfunVALRERELFirstPastedRow(), "First row appears to be a record")
            End If

            If Label1.Visible Then
                ' Shown for trial demo sessions without cost-basis accounting, and only until
                ' bIShowedDemoMessage is set.
                If qfunTrialDemo() AndAlso (Not bIShowedDemoMessage And Not bmCostBasisAccounting) Then
                    sMsg = "Note ...." & smFeed
                    sMsg = sMsg & "The system has:" & smFeed
                    sMsg = sMsg & "     Imported bond records" & smFeed
                    sMsg = sMsg & "     Calculated recognition and balances for the selected calendar month" & smFeed
                    sMsg = sMsg & smFeed
                    sMsg = sMsg & "You can now" & smFeed
                    sMsg = sMsg & "Double click a row to view lifetime recognition for a bond." & smFeed
                    sMsg = sMsg & "Change the calendar date and calculate ""as of"" a different month." & smFeed
                    sMsg = sMsg & "     Set to the end of your fiscal year for a projection." & smFeed

                    If Not bmVALREREL53IsActive Then
                        sMsg = sMsg & "Click """ & Trim(LabelF8.Text) & """ and generate reports." & smFeed
                        If GroupBox2.Visible Then
                            sMsg = sMsg & "     First verify the correct """ & Trim(GroupBox2.Text) & """ Income or Expense button is selected." & smFeed
                            sMsg = sMsg & "     (located above the schedule, to the right)" & smFeed
                        End If
                    End If

                    sMsg = sMsg & "Set ""Number of Months to Calculate"" (to the right of the Calendar) to span multiple months (a period)." & smFeed
                    sMsg = sMsg & "Export screen contents:" & smFeed
                    sMsg = sMsg & "     Click """ & Trim(LabelF3.Text) & """ and paste the calculated file elsewhere." & smFeed
                    sMsg = sMsg & smFeed

                    sMsg = sMsg & "To calculate a quarter, year-to-date or an entire year:" & smFeed
                    sMsg = sMsg & "     Select a period from the Quick Dates dropdown box" & smFeed
                    sMsg = sMsg & "     or" & smFeed
                    sMsg = sMsg & "     Set calendar date to beginning of a future or prior period and" & smFeed
                    sMsg = sMsg & "          set ""Months to Calculate"" to 3 or 12 or ...." & smFeed
                    sMsg = sMsg & smFeed
                    sMsg = sMsg & smFeed

                    sLoanNumber = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(400), "Done with import", "O", "O", "")

                    Refresh()
                    bIShowedDemoMessage = True
                End If

                Dim bDoingYTD As Boolean = False
                ' Month reselection runs only for a pasted import that had no import error, was
                ' not cancelled, and left Label1 visible.
                If Not bErrorWithImport Then
                    If Not bCancelled AndAlso bTheyPasted AndAlso Label1.Visible Then
                        If iWasNumberOfCalendarMonthsToCalculate > 1 Then
                            'Label1.Visible is used rather than bIAmLoaded because this code could run during a "Resume()"
                            Try
                                ' The change handler is called directly, as if the user had picked
                                ' the entry. If the previous import used 3 months, index 2 is
                                ' selected, and bDoingYTD makes the CashInterest note mention the
                                ' retained month count.
                                CBFontSize.SelectedIndex = iWasNumberOfCalendarMonthsToCalculate - 1 'auto one month so reset
                                CBFontSize_SelectionChangeCommitted(CBFontSize, New System.EventArgs())
                                bDoingYTD = True
                            Catch
                            End Try
                        End If
                        ' If both this step and the one above run, this selection replaces the one
                        ' above.
                        If bCostBasisInitialFileImportGenerateYTD Then
                            'NOTE:
                            ' calendar date is now set to January of the import year rather than the date of the initial import
                            Dim iMonth As Integer = CInt(smDate.Substring(0, 2))
                            Try
                                ' The index is months minus one. Starting from January, this covers
                                ' the year through the month of the calendar date that was set
                                ' before the import.
                                CBFontSize.SelectedIndex = iMonth - 1 'YTD
                                CBFontSize_SelectionChangeCommitted(CBFontSize, New System.EventArgs())
                            Catch
                                ' Clearing the flag when the selection fails stops the
                                ' CashInterest note from claiming a year-to-date run from January.
                                bCostBasisInitialFileImportGenerateYTD = False
                            End Try
                        Else
                            bCostBasisInitialFileImportGenerateYTD = False
                        End If
                    End If
                End If

                ' Shown when the file had non-zero net YTD interest or cost-basis accounting is
                ' on. Only non-cost-basis showings clear bOkayToDisplayNetYTDMessage, so
                ' cost-basis users see it on each qualifying import while the flag stays set.
                If dFileNetInterestYTD <> 0 Or bmCostBasisAccounting Then
                    If (bOkayToDisplayNetYTDMessage And bTheyPasted) And Not bErrorWithImport AndAlso Not bCancelled Then
                        sMsg = ""
                        If Not bmCostBasisAccounting Then
                            bOkayToDisplayNetYTDMessage = False
                            'Tell them one time and after that it just might annoy
                            sMsg = cmItalic & cmFont08 & "This message will be displayed only once per session." & smFeed
                        End If

                        sMsg = sMsg & smFeed
                        sMsg = sMsg & cmBold & "About importing  ""CashInterestYYYY""  from a worksheet, where YYYY = a calendar year ...." & smFeed
                        sMsg = sMsg & "Worksheet columns  ""CashInterestYYYY""  typically contain coupon interest as received during the applicable year." & smFeed
                        sMsg = sMsg & "     But the system does not know ""how much"" of the year you may have entered into the worksheet." & smFeed
                        sMsg = sMsg & cmItalic & cmFont08 & "       Perhaps you haven't entered anything yet.  Or through the first quarter only.  Or maybe regularly on a monthly basis." & smFeed
                        sMsg = sMsg & cmItalic & cmFont08 & "       Many people enter CashInterest received off their annual statements (for a static file, you could simply enter a total for all bonds in one cell)." & smFeed

                        If bCostBasisInitialFileImportGenerateYTD Then
                            sMsg = sMsg & cmItalic & cmRed & "     (for this initial import, the system set Calendar date to January and calculated the file "
                            ' With 6 months the text reads "for 6 months, Year-to-Date"; with 12
                            ' it reads "for 12 months, the entire year"; with 1 only
                            ' "Year-to-Date" is added.
                            If iSecondPeriodMonths > 1 Then
                                sMsg = sMsg & "for " & CStr(iSecondPeriodMonths) & " months,"
                            End If
                            If iSecondPeriodMonths < 12 Then
                                sMsg = sMsg & " Year-to-Date." & smFeed
                            ElseIf iSecondPeriodMonths = 12 Then
                                sMsg = sMsg & " the entire year." & smFeed
                                If qfunTrialDemo() Then
                                    sMsg = sMsg & cmItalic & cmRed & "     Demo worksheets exemplify year end reporting, after annual coupon CashInterest has been entered (even if not entered until the following year)." & smFeed
                                End If
                            End If
                        End If
                        If bDoingYTD Then
                            sMsg = sMsg & cmItalic & cmRed & "     (for this import, the system has retained the Calendar month and performed calculations for " & CStr(iWasNumberOfCalendarMonthsToCalculate) & " months)" & smFeed
                        End If
                        sMsg = sMsg & smFeed
                        sMsg = sMsg & "For accurate reporting, the premium, discount Calculation period must coincide with the period for which CashInterest has been entered." & smFeed
                        sMsg = sMsg & smFeed
                        sMsg = sMsg & cmBold & "About Calculation periods ...." & smFeed
                        sMsg = sMsg & "The Quick Dates dropdown box in the upper right section of the screen help define calculation periods." & smFeed
                        sMsg = sMsg & "     To obtain Year-to-Date premium and discount recognition, click" & smFeed
                        sMsg = sMsg & "          Quick Dates dropdown box" & smFeed
                        sMsg = sMsg & "          Select: Current Year-to-Date  (or other applicable period coinciding with the worksheet  ""CashInterestYYYY""  period)." & smFeed
                        sMsg = sMsg & cmItalic & cmFont08 & "     The dropdown Calendar and dropdown ""Months to Calculate"" will also establish a period." & smFeed
                        sMsg = sMsg & smFeed
                        sMsg = sMsg & cmItalic & cmFont08 & "Some people maintain multiple worksheets (or files) for each YYYY and import the applicable YYYY worksheet for reporting." & smFeed
                        sMsg = sMsg & cmItalic & cmFont08 & "Others maintain multiple worksheets having the same YYYY, wherein CashInterest in each might be 6 months only.  Or 3 months." & smFeed
                        sMsg = sMsg & cmItalic & cmFont08 & "   Tip!  Worksheet CashInterestYYYY cell can be a calculated sum of multiple interest entries.  For a bond on row 25, the cell might be" & smFeed
                        sMsg = sMsg & cmItalic & cmFont08 & "         ""=Sum(W25:X25)"" where ""W25"" might be interest received during first 6 months and ""X25"" is interest during final 6 months." & smFeed
                        sMsg = sMsg & cmItalic & cmFont08 & "         or ""=Sum(W25:AH25)"" where each of the 12 columns is interest received by month." & smFeed

                        sMsg = sMsg & smFeed
                        sMsg = sMsg & cmBold & "About importing  ""PurchasedInterestYYYY""  from a worksheet, where YYYY = a calendar year ...." & smFeed
                        sMsg = sMsg & "Worksheet columns ""PurchasedInterestYYYY"" generally contain Purchased Interest for bonds obtained during the YYYY year." & smFeed
                        sMsg = sMsg & "     The schedule will display Purchased Interest totals as a ""Receivable Amount""." & smFeed

                        sMsg = sMsg & "If CashInterest is imported for the same YYYY," & smFeed
                        sMsg = sMsg & "     the schedule will display Purchased Interest as a negative amount, signifying it has been received (as a portion of CashInterest) and" & smFeed
                        sMsg = sMsg & "     will be excluded from Purchased Interest column ""Receivable Amount"" totals." & smFeed

                        sMsg = sMsg & "If no CashInterest is received during the YYYY year, Purchased Interest should be entered into worksheet column next year's PurchasedInterest YYYY column so as to carry over the receivable into the next year." & smFeed

                        sMsg = sMsg & smFeed
                        sMsg = sMsg & "CashInterestYYYY and PurchasedInterestYYYY can be any column to the right of ""SaleProceeds"" (maximum rightmost column is ""EZ"")." & smFeed
                        sMsg = sMsg & smFeed

                        qsubOK(sMsg & qfunPadForBiggerMsgBox(2000), "CashInterestYYYY")
                    End If
                End If
            End If


            LabelMaturedRecords.Text = ""
            If iMatured > 0 Or iMaturedEarly > 0 Then
                ' With 2 matured and 1 matured early, the label starts with "* = 3" and uses the
                ' plural wording.
                LabelMaturedRecords.Text = "* = " & CStr(iMatured + iMaturedEarly) & modfunPlural(iMatured + iMaturedEarly, " matured record", " matured records")
            End If
            ToolTip1.SetToolTip(LabelMaturedRecords, " See Help Topics about Matured records. ")

            ' Needs a visible Label1, at least one excluded record, and no earlier showing.
            If Label1.Visible AndAlso iTotalRecordsExcluded > 0 AndAlso Not bIToldThemAboutExcludedRecords Then
                qsubOK(pfunModDocBondRecordsWereExcluded() & qfunPadForBiggerMsgBox(200), "About records that appear to be missing")
                bIToldThemAboutExcludedRecords = True
                Refresh()
            End If

            Try
                ' Resets Quick Dates to its first entry; an empty item list throws, and the
                ' exception is ignored.
                CBQuickCalcs.Text = CStr(CBQuickCalcs.Items(0))

            Catch

            End Try

        End If
        ' Runs on every call, even when nothing was pasted, so the next import reuses this run's
        ' month count.
        iWasNumberOfCalendarMonthsToCalculate = iSecondPeriodMonths

        ' The list takes the keyboard back from the import's notes, so F8 and F3 are heard.
        ListView1.Focus()
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Everything runs inside Try so that an exception on the worker thread is reported through
    ''' qsubThreadExError instead of going unhandled on that thread.
    ''' </summary>
    Private Sub psubF6ThreadForBonds()

        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            ' Cleared before the fill so an earlier cancel does not stop this run; it is checked
            ' again after the fill, so a cancel during the fill skips the graph export.
            bmCancelPBar = False
            psubFillListViewForBonds()
            If Not bmCancelPBar AndAlso imGraphPeriodInMonths > 1 Then
                Dim alGraphData As New ArrayList
                ' If the total at index 0 is negative, every written amount is multiplied by -1. A
                ' total of -1500 and a month of -125 are then written as 1,500.00 and 125.00,
                ' keeping their relative signs.
                Dim iFlip As Double = 1

                Dim sInterestHeading As String = "Interest + Discount - Premium: "
                If imGraphMonthlyAmounts(0) < 0 Then
                    iFlip = -1
                    imGraphMonthlyAmounts(0) *= iFlip
                End If
                ' The heading row starts with cmChar, so its text falls in the second column,
                ' while each month row has its description, then cmChar, then the amount.
                alGraphData.Add(cmChar & sInterestHeading & Format(imGraphMonthlyAmounts(0), "#,##0.00"))
                ' Reads indices 1 to imGraphPeriodInMonths, so both graph arrays must hold at
                ' least that many elements plus index 0.
                For i As Integer = 1 To imGraphPeriodInMonths
                    alGraphData.Add(smGraphRowDescriptions(i) & cmChar & _
                                    Format(imGraphMonthlyAmounts(i) * iFlip, "#,##0.00"))
                Next
                Dim sSDFNameForExcel As String = samCompanies(0, 15)

                ' The file name comes from samCompanies(0, 15); the same file is then loaded with
                ' qsubSetDataObjectFromAFile before the graph instructions are shown.
                modDatasubSaveAnyFileNew(sSDFNameForExcel, "ReportView", alGraphData, True)
                ModForm.qsubSetDataObjectFromAFile(sSDFNameForExcel)
                Dim sMsg As String = moddatafunHowToCreateAGraph()
                ModForm.qsubOK(sMsg & ModForm.qfunPadForBiggerMsgBox(200), "Open Excel and view a graph")
                ' Graph collection state is cleared after export; ReDim(1) leaves two zero-valued
                ' elements, ready for the next accumulation.
                bmGraphAccumulateData = False
                imGraphPeriodInMonths = 0
                ReDim imGraphMonthlyAmounts(1)  ' initialized to 0.00 when declared
                ReDim smGraphRowDescriptions(1)

            End If

            qsubPBarEndoThread()
            ' Horizontal bar needs to be set whenever new columns are added
            ModListView.psubListViewSetHorizontalBar(ListView1, LBar2)

        Catch pException As Exception
            qsubThreadExError(pException.Message, pException.ToString)
        End Try

        ' imError is zeroed on both the success and the exception path.
        imError = 0

    End Sub
    Private Sub psubF6ThreadForLoans()
        '***************************   LOOK:  BONDS ONLY  ********************************
    End Sub

#End Region

#Region "Function Accrue Interest"


    Private Sub psubF8ThreadForJV()

        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            ' On success, bmCalculatingBondInterestAccrual is cleared below. After an exception
            ' the Catch sets bmCancelPBar to True, and its Exit Sub leaves that accrual flag
            ' unchanged.
            psubF8ThreadSub()
            qsubPBarEndoThread()

        Catch pException As Exception
            qsubThreadExError(pException.Message, pException.ToString)
            imError = 0
            bmCancelPBar = True
            Exit Sub
        End Try
        bmCalculatingBondInterestAccrual = False
        imError = 0

    End Sub

#End Region


End Class
