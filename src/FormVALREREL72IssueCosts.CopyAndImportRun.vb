' Copies the schedule shown in ListView1 to a tab delimited file and the Clipboard, and runs the
' import of a pasted worksheet of bond records. The import, psubF6, resets its per-import state,
' trims the pasted rows and asks whether issue costs or premium/discount are amortized. It then
' hands psubF6ThreadForBonds, as a new thread, to qsubPBarStartoThread; that thread fills the list
' through psubFillListViewForBonds. When the call returns, psubF6 restores labels and menus, may
' recalculate for a saved month count or a year-to-date span, and shows one-time notes. The steps
' share form-level fields such as alPastedArray, bmCancelPBar, bDoingIssueCosts,
' iSecondPeriodMonths and almRecords.
Partial Public Class FormVALREREL72IssueCosts
    Inherits MasterForm


    ''' <summary>
    ''' Builds the copy rows from ListView1 into salPage, saves them to smUSCcopyfile and loads the
    ''' Clipboard from that file, then reports the row count; the list and cursor are restored
    ''' whether or not the save fails.
    ''' </summary>
    Private Sub psubCopyListView()

        Me.Cursor = Cursors.WaitCursor

        Dim sMsg As String = "The report can be copied in its current format or columns and rows can be switched." & smFeed
        sMsg &= smFeed
        sMsg &= "Yes = Current format" & smFeed
        sMsg &= "No  = Switch columns and rows" & smFeed
        sMsg &= smFeed

        Dim sAns As String = "Y"

        Me.Refresh()


        If sAns <> "C" Then

            qsubDoing(True, "Copying schedule")

            Me.Cursor = Cursors.WaitCursor

            ' salPage is form-level and is replaced here and again after the copy, so rows from an
            ' earlier copy never mix into this one.
            salPage = New ArrayList

            If sAns = "Y" Then

                'current
                salPage = modfunListViewCopyRegular(ListView1, False)

            Else

                'switched
                salPage = modfunListViewCopySwitch(ListView1, 2, False)

            End If 'sAns = "Y"

            ' Flags the copy only when the list holds more than 30 items, so 30 rows leaves it
            ' False and 31 sets it True.
            bLVwasCopied = False

            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True

            End If 'ListView1.Items.Count > 30

            Try

                ' The file save and the Clipboard load happen only outside web mode, yet the
                ' row-count message below is still shown in web mode.
                If bmWeb = False Then
                    modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)
                    ' The Clipboard is loaded from the saved file, not from salPage, so it must
                    ' run after the save has written the file.
                    qsubSetDataObjectFromAFile(smUSCcopyfile)
                End If 'bmWeb = False

                Dim iCount As Integer = salPage.Count

                ' The count is the number of copied lines in salPage, which can differ from
                ' ListView1.Items.Count; 12 lines give "12 rows were copied".
                sMsg = iCount & modfunPlural(iCount, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed
                sMsg &= modDocfunHowToPaste()
                sMsg &= smFeed
                sMsg &= "The same data was also saved in this tab delimited file:" & smFeed
                sMsg &= ModdataFunGetOurFolderPathAndFileName(smUSCcopyfile) & smFeed
                sMsg &= smFeed
                sMsg &= smFeed

                qsubOK(sMsg & qfunPadForBiggerMsgBox(100), "Copy complete")

            Catch ex As Exception

                ' Both Err.Description and the full exception text go into the message body, so a
                ' save or Clipboard failure is shown to the user and the method goes on to clear
                ' salPage and restore the cursor.
                Dim sTitle As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed

                qsubOK(sTitle & qfunPadForBiggerMsgBox(100), "An error occurred")

            End Try

            qsubDoing(False, "")

        End If 'sAns <> "C"

        salPage = New ArrayList 'clear this as we can consume a lot of memory

        ' The list takes the keyboard back from the copy's note, so F8 and F3 are heard again.
        ListView1.Focus()
        ModForm.qsubMoveCursor(alMoveCursorArray)

        Me.Cursor = Cursors.Default

    End Sub 'psubCopyListView


    ''' <summary>
    ''' Runs the pasted-worksheet import. It resets the per-import fields and may move DP1 to
    ''' January for a year-to-date first import. It hides the F-key labels and menus, trims and
    ''' scans the pasted rows, then starts the threaded fill, and afterwards restores the screen and
    ''' shows the follow-up notes.
    ''' </summary>
    Private Sub psubF6()
        'import

        alIDindex = New ArrayList
        alIDNumbers = New ArrayList
        bFirstRowPastedOkay = False
        almRecords = New ArrayList
        sImportHeader = ""

        iMatured = 0 'this is mainly to keep it from being greater than 1 erroneously
        iMaturedEarly = 0

        ' Import state below is reset only for a paste; without a paste, the earlier arrays, flags
        ' and CBFontSize text are left as they were.
        If bTheyPasted = True Then

            bErrorWithImport = False

            ' The year-to-date first-import flag survives only under cost basis accounting when
            ' smDate is not in month 01 and its year and month digits both match DP1. Example:
            ' month digits 05 and year digits equal to DP1's year and month 5 move DP1 to 01/01 of
            ' that year. Any mismatch clears the flag.
            If bmCostBasisAccounting Then
                If bCostBasisInitialFileImportGenerateYTD Then
                    ' smDate is read as MM/dd/yyyy: characters 0-1 are the month and 6-9 the year,
                    ' so a shorter string makes Substring throw here.
                    If CInt(smDate.Substring(0, 2)) <> 1 Then
                        If CInt(smDate.Substring(6, 4)) = DP1.Value.Year Then
                            If CInt(smDate.Substring(0, 2)) = DP1.Value.Month Then
                                Dim sYTDdate As String = "01/01/" & smDate.Substring(6, 4)
                                DP1.Value = modGetDate(sYTDdate, True)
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

                End If 'bCostBasisInitialFileImportGenerateYTD
            Else
                bCostBasisInitialFileImportGenerateYTD = False
            End If 'bmCostBasisAccounting Then

            ' The FASB paydown, rate-change and increase lists are rebuilt empty for every paste,
            ' so changes collected by an earlier import do not carry into this one.
            alFASBLoanPaydownNumbers = New ArrayList
            alFASBLoanPaydownAmounts = New ArrayList
            alFASBLoanRateChangeNumbers = New ArrayList
            alFASBLoanRateChangeRates = New ArrayList
            alFASBLoanIncreaseNumbers = New ArrayList
            alFASBLoanIncreaseAmounts = New ArrayList

            alFASBUSCPar2PaydownNumbers = New ArrayList
            alFASBUSCPar2PaydownAmounts = New ArrayList
            alFASBUSCPar2RateChangeNumbers = New ArrayList
            alFASBUSCPar2RateChangeRates = New ArrayList

            ' Issue-cost mode starts off on each paste and is switched on below only when the user
            ' picks N at the "Amortize which?" prompt.
            bDoingIssueCosts = False ' set upor each pass so we dont cross perform
            alReDoArray = New ArrayList

            ' bIAmLoaded is cleared while CBFontSize is reset to 1 and the period month count is
            ' zeroed, then set again.
            bIAmLoaded = False

            CBFontSize.Text = "1"
            iSecondPeriodMonths = 0
            alPass1Interest = New ArrayList

            bIAmLoaded = True

        End If 'bTheyPasted = True

        ' Label1 is hidden here; later branches test Label1.Visible, so they run only if the
        ' import shows it again.
        Label1.Visible = False

        Me.Cursor = Cursors.WaitCursor

        LabelF2.Visible = False
        LabelF8.Visible = False
        LabelF3.Visible = False
        LabelF11.Visible = False

        ' mMenuF2 is disabled here, so the block that restores the F-key labels after the import
        ' runs only if the import enabled it again.
        mMenuFP.Enabled = False
        mMenuF2.Enabled = False
        mMenuF3.Enabled = False
        mMenuNETReport.Enabled = False
        mMenuNETReport2.Enabled = False

        CBFontSize.Visible = False
        CBQuickCalcs.Visible = False
        LabelMonthsToCalculate.Visible = False

        ' RTB2 and the ListView1 column names are set up before the paste is read, so the headers
        ' are in place before the list is filled.
        RTB2.Text = pfunRTB2Text()

        psubSetLV1ColumnNames()

        Dim sAns As String = ""
        Dim sMsg As String = ""
        Dim bCancel As Boolean = False

        If pfunPasteData() Then

            Dim i As Integer = 0
            Dim sFields() As String
            Dim bIssueCostColumnHasValues As Boolean

            ' Needs at least two pasted rows, which the code treats as a header plus one record.
            If bTheyPasted AndAlso alPastedArray.Count > 1 Then
                'drop everything from a row beginning with STOP
                Try
                    ' The loop bound is fixed when the loop starts. After a STOP row cuts the list
                    ' down to rows 0 through i-1, the next pass indexes past the new end and the
                    ' empty Catch ends the scan. Example: STOP in row 5 of 9 keeps rows 0-4.
                    For i = 0 To alPastedArray.Count - 1
                        sFields = Split(CStr(alPastedArray(i)), cmChar, -1, CompareMethod.Text)
                        If Trim(sFields(0)) <> "" Then
                            Dim sFirst As String = Trim(sFields(0))
                            ' Matches any first field of four or more characters whose first four
                            ' letters are STOP in any case, so "Stop here" and "STOPPED" both end
                            ' the rows.
                            If Len(sFirst) > 3 AndAlso UCase(sFirst.Substring(0, 4)) = "STOP" Then
                                Dim alKeep As New ArrayList
                                For j As Integer = 0 To i - 1
                                    alKeep.Add(alPastedArray(j))
                                Next
                                alPastedArray = New ArrayList
                                alPastedArray.AddRange(alKeep)
                                alKeep = New ArrayList
                            End If 'STOP
                        End If 'Trim(sFields(0)) <> ""
                    Next
                Catch ex As Exception

                End Try
            End If 'bTheyPasted

            bIssueCostColumnHasValues = False
            bmCancelPBar = False

            ' The issue-cost scan is skipped when VALREREL53 is active. It also needs a non-blank
            ' header in the 15th field (index 14) of row 0 and at least one data row whose
            ' index-14 value parses as a nonzero number.
            If Not bmVALREREL53IsActive AndAlso bTheyPasted AndAlso alPastedArray.Count > 1 Then
                Try
                    sFields = Split(CStr(alPastedArray(0)), cmChar, -1, CompareMethod.Text)
                    If UBound(sFields) > 13 AndAlso Trim(sFields(14)) <> "" Then
                        Try
                            i = 0
                            For i = 1 To alPastedArray.Count - 1
                                sFields = Split(CStr(alPastedArray(i)), cmChar, -1, CompareMethod.Text)
                                If UBound(sFields) > 13 AndAlso sFields(14) <> "" Then
                                    Try
                                        ' A non-numeric cost value throws in CDbl, and the inner
                                        ' Catch skips that row, so text or blanks never count as
                                        ' costs; a row with 0 does not count either.
                                        If CDbl(sFields(14)) <> 0 Then
                                            bIssueCostColumnHasValues = True
                                            Exit For
                                        End If
                                    Catch ex As Exception

                                    End Try
                                End If
                            Next
                        Catch ex As Exception
                            bIssueCostColumnHasValues = False
                            bDoingIssueCosts = False
                        End Try
                    End If 'issue cost column header
                Catch ex As Exception
                    bIssueCostColumnHasValues = False
                    bDoingIssueCosts = False
                End Try
            End If 'Not bmVALREREL53IsActive

            If bIssueCostColumnHasValues Then
                sMsg = pfunModDocFASBPasteCost()
                ' The reply decides the mode: C cancels the import, N sets issue-cost
                ' amortization, and any other answer leaves premium/discount.
                sAns = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(150), "Amortize which?", "YNC-P-O", "Y", "")
                If sAns = "C" Then
                    ' bCancel records that the user chose cancel at this prompt, which later
                    ' suppresses the "Operation was canceled" message that bmCancelPBar alone
                    ' would trigger.
                    bmCancelPBar = True
                    bCancel = True
                ElseIf sAns = "N" Then
                    bDoingIssueCosts = True
                Else
                    bDoingIssueCosts = False
                End If 'sAns
            End If 'bIssueCostColumnHasValues

            If Not bmCancelPBar Then
                ' The fill runs in psubF6ThreadForBonds, which is handed to qsubPBarStartoThread
                ' with the caption "Importing"; nothing is started when the prompt was canceled.
                oThread = New Threading.Thread(AddressOf psubF6ThreadForBonds)
                qsubPBarStartoThread(Me, "Importing")
            End If 'Not bmCancelPBar

        End If 'pfunPasteData

        If mMenuF2.Enabled Then
            LabelF8.Visible = True
            LabelF3.Visible = True
            CBFontSize.Visible = True
            CBQuickCalcs.Visible = True
            LabelMonthsToCalculate.Visible = True
            LabelF11.Visible = False

            ' The F11 label needs more than one imported record and VALREREL choice 13, 40 or 44.
            If almRecords.Count > 1 Then
                Select Case smUSCchoice
                    Case "13", "40", "44"
                        LabelF11.Visible = True
                End Select
            End If 'almRecords.Count > 1

            ' The name of the opened Excel report file is copied into sExcelReportFileName only
            ' when the import left the menus enabled.
            sExcelReportFileName = sExcelReportFileNameOpened
        End If 'mMenuF2.Enabled

        ' GroupBox2 is shown only for premium/discount under choices 13 or 44 when VALREREL53 is not
        ' active. The demo message below refers to it only when visible.
        If bDoingIssueCosts Then
            GroupBox2.Visible = False
        Else
            Select Case smUSCchoice
                Case "13", "44"
                    If Not bmVALREREL53IsActive Then
                        GroupBox2.Visible = True
                    Else
                        GroupBox2.Visible = False
                    End If
                Case Else
                    GroupBox2.Visible = False
            End Select
        End If 'bDoingIssueCosts

        ' The pasted rows are dropped once the fill has used them, so a later F6 without a fresh
        ' paste finds an empty list.
        alPastedArray = New ArrayList

        Try
            If Not bListViewIsBigger Then
                ' Selecting the last character and scrolling to it shows the end of RTB2's text;
                ' when bThereWereErrors is set, the caret moves to the start instead.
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
            End If 'Not bListViewIsBigger
        Catch ex As Exception

        Finally
            ' Runs even after RTB2.Focus, so the keyboard always ends on ListView1.
            ListView1.Focus()
        End Try

        ' Captures the cancel state before bmCancelPBar is reset just below; the later
        ' year-to-date and CashInterest steps test this copy.
        Dim bWasCanceled As Boolean = bmCancelPBar

        If bmCancelPBar Then

            bmCancelPBar = False
            If Not bCancel Then
                ' bExcelColumnHeaderError picks between a general cancel notice and a list of the
                ' two required year columns built from sWasDate.
                If bExcelColumnHeaderError = False Then
                    qsubOK("Operation was canceled or errors occurred which will be displayed for review." & smFeed _
                          & "All bonds may not be accounted for.", "Operation canceled")
                Else
                    sMsg = smFeed & "Could not find required Cash Basis column(s) in worksheet." & smFeed & smFeed
                    sMsg &= "If Calendar is incorrect, please change Calendar date Year and import again." & smFeed
                    sMsg &= smFeed
                    sMsg &= "Otherwise, please import a file having these two header columns on Row 1:" & smFeed
                    ' sWasDate characters 6-9 give the year, so the required headers read
                    ' CashInterest and PurchasedInterest followed by that year.
                    sMsg &= "     CashInterest" & sWasDate.Substring(6, 4) & smFeed
                    sMsg &= "     PurchasedInterest" & sWasDate.Substring(6, 4) & smFeed
                    sMsg &= cmItalic & cmFont08 & "     (other rows do not have to contain values but columns must exist for selected Calendar date Year)" & smFeed

                    qsubOK(sMsg & qfunPadForBiggerMsgBox(300), "Column(s) missing")

                    Try
                        ' Both work arrays are emptied so the next import starts from a fresh
                        ' paste, not from the rejected one.
                        alReDoArray = New ArrayList
                        alPastedArray = New ArrayList

                    Catch ex As Exception

                    End Try

                End If 'bExcelColumnHeaderError = False

            End If 'bCancel = False

        Else

            ' This note is shown only when bFirstRowPastedOkay was set during the import; it is
            ' cleared at the start of every F6.
            If bFirstRowPastedOkay Then
                qsubOK(modfunVALRERELFirstPastedRow(), "First row appears to be a record")
            End If 'bFirstRowPastedOkay

            If Label1.Visible = True Then

                If qfunTrialDemo() = True Then
                    ' The demo note is shown once per session, only in trial demo mode, and only
                    ' without cost basis accounting.
                    If bIShowedDemoMessage = False And bmCostBasisAccounting = False Then
                        sMsg = "Note ...." & smFeed
                        sMsg &= "The system has:" & smFeed
                        sMsg &= "     Imported bond records" & smFeed
                        sMsg &= "     Calculated an effective interest rate for each bond" & smFeed
                        sMsg &= "     Calculated recognition and balances for the selected calendar month" & smFeed
                        sMsg &= smFeed
                        sMsg &= "You can now" & smFeed
                        sMsg &= "Double click a row to view lifetime recognition for a bond." & smFeed
                        sMsg &= "Change the calendar date and calculate ""as of"" a different month." & smFeed
                        sMsg &= "     Set to the end of your fiscal year for a projection." & smFeed

                        If bmVALREREL53IsActive Then

                            sMsg &= "Click """ & Trim(LabelF8.Text) & """ and generate reports." & smFeed
                            ' GroupBox2's visibility was set just above from the mode and
                            ' smUSCchoice, so the button hint appears only for premium/discount
                            ' under choice 13 or 44.
                            If GroupBox2.Visible Then
                                sMsg &= "     First verify the correct """ & Trim(GroupBox2.Text) & """ Income or Expense button is selected." & smFeed
                                sMsg &= "     (located above the schedule, to the right)" & smFeed
                            End If 'GroupBox2.Visible
                        End If 'bmVALREREL53IsActive

                        sMsg &= "Set ""Number of Months to Calculate"" (to the right of the Calendar) to span multiple months (a period)." & smFeed

                        sMsg &= "Export screen contents:" & smFeed
                        sMsg &= "     Click """ & Trim(LabelF3.Text) & """ and paste the calculated file elsewhere." & smFeed

                        If bmTheyHaveExcel Then
                            sMsg &= "     Click """ & Trim(LabelF5.Text) & """ and automatically populate an Excel worskheet with results." & smFeed

                        End If 'bmTheyHaveExcel

                        sMsg &= smFeed
                        sMsg &= "To calculate a quarter, year-to-date or an entire year:" & smFeed
                        sMsg &= "     Select a period from the Quick Dates dropdown box" & smFeed
                        sMsg &= "     or" & smFeed
                        sMsg &= "     Set the Calendar Month date to the beginning of a future or prior period and" & smFeed
                        sMsg &= "          set ""Months to Calculate"" to 3 or 12 or ...." & smFeed
                        sMsg &= smFeed

                        sAns = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(400), "Done with import", "O", "O", "")

                        bIShowedDemoMessage = True

                    End If 'bIShowedDemoMessage = False 

                End If 'qfunTrialDemo() = True

                Dim bDidQuickCalcToOneTime As Boolean = False

                ' The saved month count is applied again only after a pasted import that finished
                ' without errors and was not canceled.
                If Not bErrorWithImport Then
                    If Not bWasCanceled Then
                        If bTheyPasted Then
                            If Label1.Visible Then

                                If iWasNumberOfCalendarMonthsToCalculate > 1 Then
                                    'If customer selected to calculate greater than 1 month, prior to import, attempt an automatic replacement of that number
                                    Try
                                        ' The dropdown index is the month count minus one, so a
                                        ' prior 3-month setting selects index 2. The commit
                                        ' handler is then called directly to recalculate.
                                        CBFontSize.SelectedIndex = iWasNumberOfCalendarMonthsToCalculate - 1 'replace their prior selection from before the import

                                        Dim e As New EventArgs

                                        CBFontSize_SelectionChangeCommitted(CBFontSize, e)

                                        bDidQuickCalcToOneTime = True

                                    Catch ex As Exception

                                    End Try
                                End If 'iWasNumberOfCalendarMonthsToCalculate > 1

                                If bCostBasisInitialFileImportGenerateYTD Then
                                    ' Month digits from smDate pick the span; for month 05, index
                                    ' 4 is chosen, giving January through May when the calendar
                                    ' sits on January.
                                    Dim iMonth As Integer = CInt(smDate.Substring(0, 2))
                                    Try
                                        ' Index iMonth - 1 is January through the calendar month. If
                                        ' selecting it fails, the flag is cleared so the CashInterest
                                        ' message does not claim a year-to-date run.
                                        CBFontSize.SelectedIndex = iMonth - 1
                                        Dim e As New EventArgs
                                        CBFontSize_SelectionChangeCommitted(CBFontSize, e)

                                    Catch ex As Exception
                                        bCostBasisInitialFileImportGenerateYTD = False

                                    End Try

                                Else
                                    bCostBasisInitialFileImportGenerateYTD = False

                                End If 'bCostBasisInitialFileImportGenerateYTD 

                            End If 'Label1.Visible
                        End If 'bTheyPasted

                    End If 'Not bWasCanceled
                End If 'bErrorWithImport = False

                ' The CashInterest note needs a pasted import without errors and
                ' bOkayToDisplayNetYTDMessage still set. It also needs either nonzero
                ' dFileNetInterestYTD or cost basis accounting.
                If (dFileNetInterestYTD <> 0 Or bmCostBasisAccounting = True) AndAlso (bOkayToDisplayNetYTDMessage = True And bTheyPasted = True And bErrorWithImport = False) Then
                    If bWasCanceled = False Then
                        sMsg = ""
                        ' Only outside cost basis accounting is the note limited to one showing,
                        ' by clearing bOkayToDisplayNetYTDMessage; under cost basis it appears
                        ' after every qualifying import.
                        If bmCostBasisAccounting = False Then
                            bOkayToDisplayNetYTDMessage = False
                            sMsg = cmItalic & cmFont08 & "This message will be displayed only once per session." & smFeed
                        End If 'bmCostBasisAccounting = False
                        sMsg &= smFeed
                        sMsg &= cmBold & "About importing  ""CashInterestYYYY""  from a worksheet, where YYYY = a calendar year ...." & smFeed
                        sMsg &= "Worksheet columns  ""CashInterestYYYY""  typically contain coupon interest as received during the applicable year." & smFeed
                        sMsg &= "     But the system does not know ""how much"" of the year you may have entered into the worksheet." & smFeed
                        sMsg &= cmItalic & cmFont08 & "       Many people enter CashInterest received off their annual statements (for a static file, you could simply enter a total for all bonds in one cell)." & smFeed

                        If bCostBasisInitialFileImportGenerateYTD Then
                            sMsg &= cmItalic & cmRed & "     For this initial import, the system set Calendar date to January and calculated the file "
                            ' iSecondPeriodMonths picks the wording. For example, 5 gives "for 5
                            ' months, Year-to-Date" and 12 gives "for 12 months, the entire year".
                            If iSecondPeriodMonths > 1 Then
                                sMsg &= "for " & iSecondPeriodMonths & " months,"
                            End If 'iSecondPeriodMonths > 1

                            If iSecondPeriodMonths < 12 Then
                                sMsg &= " Year-to-Date." & smFeed

                            ElseIf iSecondPeriodMonths = 12 Then
                                sMsg &= " the entire year." & smFeed

                                If bShortFile Then
                                    sMsg &= cmItalic & cmRed & "     Demo worksheets exemplify year end reporting, after annual coupon CashInterest has been entered (even if not entered until the following year)." & smFeed
                                End If 'bShortFile
                            End If 'iSecondPeriodMonths < 12
                        End If 'bCostBasisInitialFileImportGenerateYTD

                        If bDidQuickCalcToOneTime Then
                            sMsg &= cmItalic & cmRed & "     (for this import, the system has retained the Calendar month and performed calculations for " & iWasNumberOfCalendarMonthsToCalculate & " months)" & smFeed
                        End If 'bDidQuickCalcToOneTime

                        sMsg &= smFeed
                        sMsg &= "For accurate reporting, the premium, discount Calculation period must coincide with the period for which CashInterest has been entered." & smFeed
                        sMsg &= smFeed
                        sMsg &= cmBold & "About Calculation periods ...." & smFeed
                        sMsg &= "The Quick Dates dropdown box in the upper right section of the screen help define calculation periods." & smFeed
                        sMsg &= "     To obtain Year-to-Date premium and discount recognition, click" & smFeed
                        sMsg &= "          Quick Dates dropdown box" & smFeed
                        sMsg &= "          Select: Current Year-to-Date  (or other applicable period coinciding with the worksheet  ""CashInterestYYYY""  period)." & smFeed
                        sMsg &= cmItalic & cmFont08 & "     The dropdown Calendar and dropdown ""Months to Calculate"" will also establish a period." & smFeed
                        sMsg &= smFeed
                        sMsg &= cmItalic & cmFont08 & "Some people maintain multiple worksheets (or files) for each YYYY and import the applicable YYYY worksheet for reporting." & smFeed
                        sMsg &= cmItalic & cmFont08 & "Others maintain multiple worksheets having the same YYYY, wherein CashInterest in each might be 6 months only.  Or 3 months." & smFeed

                        sMsg &= cmItalic & cmFont08 & "   Tip!  Worksheet CashInterestYYYY cell can be a calculated sum of multiple interest entries.  For a bond on row 25, the cell might be" & smFeed
                        sMsg &= cmItalic & cmFont08 & "         ""=Sum(W25:X25)"" where ""W25"" might be interest received during first 6 months and ""X25"" is interest during final 6 months." & smFeed

                        sMsg &= cmItalic & cmFont08 & "         or ""=Sum(W25:AH25)"" where each of the 12 columns is interest received by month." & smFeed

                        sMsg &= smFeed
                        sMsg &= cmBold & "About importing  ""PurchasedInterestYYYY""  from a worksheet, where YYYY = a calendar year ...." & smFeed
                        sMsg &= "Worksheet columns ""PurchasedInterestYYYY"" generally contain Purchased Interest for bonds obtained during the YYYY year." & smFeed

                        sMsg &= "     The schedule will display Purchased Interest totals as a ""Receivable Amount""." & smFeed
                        sMsg &= "If CashInterest is imported for the same YYYY," & smFeed
                        sMsg &= "     the schedule will display Purchased Interest as a negative amount, signifying it has been received (as a portion of CashInterest) and" & smFeed
                        sMsg &= "     will be excluded from Purchased Interest column ""Receivable Amount"" totals." & smFeed
                        sMsg &= "If no CashInterest is received during the YYYY year, Purchased Interest should be entered into worksheet column next year's PurchasedInterest YYYY column so as to carry over the receivable into the next year." & smFeed
                        sMsg &= smFeed
                        sMsg &= "CashInterestYYYY and PurchasedInterestYYYY can be any column to the right of ""SaleProceeds"" (maximum rightmost column is ""EZ"")." & smFeed

                        sMsg &= smFeed
                        qsubOK(sMsg & qfunPadForBiggerMsgBox(2000), "CashInterestYYYY")

                    End If 'bWasCanceled = False
                End If 'bmCostBasisAccounting = True . . . and success

            End If 'Label1.Visible

            LabelMaturedRecords.Text = ""

            ' Matured and early-matured counts are added. Example: 2 and 1 give "* = 3 Finalized
            ' records", and with both zero the label stays empty.
            If iMatured > 0 Or iMaturedEarly > 0 Then LabelMaturedRecords.Text = "* = " & iMatured + iMaturedEarly & modfunPlural(iMatured + iMaturedEarly, " Finalized record", " Finalized records")


            ToolTip1.SetToolTip(LabelMaturedRecords, " See Help Topics about Matured records. ")

            ' The excluded-records note is shown at most once, guarded by
            ' bIToldThemAboutExcludedRecords.
            If Label1.Visible AndAlso iTotalRecordsExcluded > 0 AndAlso bIToldThemAboutExcludedRecords = False Then
                qsubOK(pfunModDocBondRecordsWereExcluded() & qfunPadForBiggerMsgBox(200), "About records that appear to be missing")
                bIToldThemAboutExcludedRecords = True
                Me.Refresh()
            End If 'iTotalRecordsExcluded > 0

            Try
                ' Puts the first quick-date entry back as the shown text; with an empty item list
                ' the exception is swallowed.
                CBQuickCalcs.Text = CBQuickCalcs.Items(0)
            Catch ex As Exception
            End Try

        End If 'bmCancelPBar

        ' Saves this import's period length so the next F6 can reselect it. Because it runs after
        ' a cancel too, the value then is whatever iSecondPeriodMonths held.
        iWasNumberOfCalendarMonthsToCalculate = iSecondPeriodMonths


        ' The list takes the keyboard back from the import's notes, so F8 and F3 are heard.
        ListView1.Focus()
        ModForm.qsubMoveCursor(alMoveCursorArray) 'leave this at end of import so we can backtrack

        Me.Cursor = Cursors.Default

    End Sub 'F6

    ''' <summary>
    ''' Body of the import thread. It opens the progress bar, resets imError and the cancel flag,
    ''' and fills the list. It then closes the progress bar and sets the list's horizontal bar. Any
    ''' exception is passed to qsubThreadExError.
    ''' </summary>
    Private Sub psubF6ThreadForBonds()
        ' this is a threaded procedure

        Try

            qsubPBarBeginoThread(Me)

            imError = 0
            ' The cancel flag is cleared at the start of the fill. A cancel seen by psubF6
            ' afterward therefore comes from during the fill or from later code.
            bmCancelPBar = False

            psubFillListViewForBonds()

            If Not bmCancelPBar Then

                Dim bDoIt As Boolean = False

                If imGraphPeriodInMonths > 1 Then
                    If bmCostBasisAccounting Then
                        bDoIt = False
                    End If 'bmCostBasisAccounting
                End If 'imGraphPeriodInMonths > 1

                If bDoIt Then
                    'create the monthly data here

                    Dim sMonthlyAmounts As New ArrayList

                    Dim dMultiplier As Double = 1
                    Dim sTitleForAmount As String = "Coupon Interest + Discount - Premium: "
                    If bIssueCostsAreGreaterThanZero = True Then sTitleForAmount = "Interest + Discount - Premium + Issue Cost: "

                    If imGraphMonthlyAmounts(0) < 0 Then
                        dMultiplier = -1
                        imGraphMonthlyAmounts(0) *= dMultiplier
                    End If

                    sMonthlyAmounts.Add(cmChar & sTitleForAmount & Format(imGraphMonthlyAmounts(0), "#,##0.00"))  'add the grand total

                    Dim i As Integer = 0
                    For i = 1 To imGraphPeriodInMonths
                        sMonthlyAmounts.Add(smGraphRowDescriptions(i) & cmChar & Format((imGraphMonthlyAmounts(i) * dMultiplier), "#,##0.00"))
                    Next

                    Dim sFile As String = samCompanies(0, 15)

                    If bmWeb = False Then
                        modDatasubSaveAnyFileNew(sFile, "ReportView", sMonthlyAmounts, True)
                        ModForm.qsubSetDataObjectFromAFile(sFile)
                    End If 'bmWeb = False

                    Dim sMsg As String = moddatafunHowToCreateAGraph()

                    ModForm.qsubOK(sMsg & ModForm.qfunPadForBiggerMsgBox(200), "Open Excel or another spreadsheet and view a graph")

                    bmGraphAccumulateData = False
                    imGraphPeriodInMonths = 0
                    imGraphMonthlyAmounts = New Double(1) {}
                    smGraphRowDescriptions = New String(1) {}

                End If 'bDoIt
            End If 'bmCancelPBar = False

            ' The progress bar is closed and the horizontal bar set only on the normal path; after
            ' an exception, the Catch reports the error instead.
            qsubPBarEndoThread()
            psubListViewSetHorizontalBar(ListView1, LBar2)


        Catch ex As Exception

            ' The exception is sent to qsubThreadExError, not rethrown, because it would otherwise
            ' escape the thread's top-level method.
            qsubThreadExError(ex.Message, ex.ToString)

        End Try 'Primary error trapping

        ' imError is reset after the Try block, so it is zero when the thread ends whether or not
        ' an exception occurred.
        imError = 0

    End Sub 'psubF6ThreadForBonds

End Class
