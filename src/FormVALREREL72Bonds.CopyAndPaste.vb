' Copies the bond schedule out to the clipboard and imports pasted bond rows back into the form,
' with shared form fields carrying state between the two and across repeated imports.
' psubCopyListView pulls ListView1's rows into salPage. Unless bmWeb is set, it writes them to the
' smUSCcopyfile file, loads that file onto the clipboard, and reports the row count. psubF6 resets
' the import state, reads the paste through pfunPasteData, drops rows from any STOP row onward,
' and may ask how to treat issue costs. It then runs a CHANGES check thread and a bond import
' thread through qsubPBarStartoThread, and finally shows or hides controls and one-time notes
' depending on the outcome.
Imports System.Drawing.Printing
Imports System.Threading

Partial Public Class FormVALREREL72Bonds
    Inherits MasterForm

    ''' <summary>
    ''' When True, psubF6 hides RTB2 and sends it behind the other controls instead of positioning
    ''' its caret.
    ''' </summary>
    Dim bListViewIsBigger As Boolean
    ''' <summary>
    ''' Decides where psubF6 leaves the RTB2 caret: scrolled to the end when False, moved to the
    ''' start when True.
    ''' </summary>
    Dim bThereWereErrors As Boolean
    Dim bErrorWithImport As Boolean
    ''' <summary>
    ''' Set by the user elsewhere and checked at the start of each pasted import; it stays True only
    ''' for a cost-basis import whose calendar month equals DP1 and is not January, which then
    ''' triggers the year-to-date recalculation.
    ''' </summary>
    Dim bCostBasisInitialFileImportGenerateYTD As Boolean
    ''' <summary>
    ''' Month count remembered from the previous import, copied from iSecondPeriodMonths at the end
    ''' of psubF6; when above 1, the next import restores it into CBFontSize.
    ''' </summary>
    Dim iWasNumberOfCalendarMonthsToCalculate As Integer
    ''' <summary>
    ''' A nonzero value is one of the ways to let the CashInterestYYYY note appear after an import.
    ''' </summary>
    Dim dFileNetInterestYTD As Double
    ''' <summary>
    ''' Cleared after the CashInterestYYYY note is shown outside cost-basis accounting, so that case
    ''' shows it only once; under cost-basis accounting the note repeats.
    ''' </summary>
    Dim bOkayToDisplayNetYTDMessage As Boolean
    ''' <summary>
    ''' When an import is canceled, selects the missing Cash Basis columns message over the generic
    ''' cancel message.
    ''' </summary>
    Dim bExcelColumnHeaderError As Boolean
    ''' <summary>
    ''' Paired with iTotalRecordsExcluded so the excluded-records note is shown only once.
    ''' </summary>
    Dim bIToldThemAboutExcludedRecords As Boolean
    Dim iTotalRecordsExcluded As Integer
    Dim alIDNumbers As ArrayList
    Dim sImportHeader As String
    ''' <summary>
    ''' Matured counts, reset at the start of psubF6; their sum is shown in LabelMaturedRecords.
    ''' </summary>
    Dim iMatured As Integer
    Dim iMaturedEarly As Integer
    ''' <summary>
    ''' Set True only when the user answers No in the issue-cost dialog; while True, GroupBox2 stays
    ''' hidden.
    ''' </summary>
    Dim bDoingIssueCosts As Boolean
    Dim bIShowedDemoMessage As Boolean
    ''' <summary>
    ''' Reset to 0 only for a pasted import; it feeds the YTD note wording and becomes
    ''' iWasNumberOfCalendarMonthsToCalculate at the end of psubF6.
    ''' </summary>
    Dim iSecondPeriodMonths As Integer
    Dim sExcelReportFileName As String
    Dim sExcelReportFileNameOpened As String
    Dim bFirstRowPastedOkay As Boolean
    ''' <summary>
    ''' Pasted rows as strings split on cmChar; row 0 is read as the header row (its column 14 is
    ''' checked for the issue-cost heading), and the list is emptied after each import.
    ''' </summary>
    Dim alPastedArray As ArrayList
    ''' <summary>
    ''' Characters 6 to 9 are read as the year, so a value like "12/31/2023" gives
    ''' "CashInterest2023" in the missing-column message.
    ''' </summary>
    Dim sWasDate As String
    Dim bTheyPasted As Boolean
    ''' <summary>
    ''' True when the copied ListView1 held more than 30 items: 31 items gives True and 30 gives
    ''' False.
    ''' </summary>
    Dim bLVwasCopied As Boolean
    ''' <summary>
    ''' Passed to ModForm.qsubMoveCursor at the end of both routines.
    ''' </summary>
    Dim alMoveCursorArray As ArrayList
    ''' <summary>
    ''' Cleared while psubF6 sets CBFontSize.Text to "1" during the reset, then set True again.
    ''' </summary>
    Dim bIAmLoaded As Boolean
    ''' <summary>
    ''' psubF6 disables these menu items before importing and then reads mMenuF2.Enabled to decide
    ''' whether the import produced a schedule.
    ''' </summary>
    Dim mMenuNETReport As MenuItem
    Dim mMenuNETReport2 As MenuItem
    Dim mMenuFP As MenuItem
    Dim mMenuF2 As MenuItem
    Dim mMenuF3 As MenuItem

    ''' <summary>
    ''' Builds the copy from ListView1. Because smChoice is fixed at "Y", the current-format copy
    ''' runs, and the smNote text first built here is replaced before it is shown.
    ''' </summary>
    Private Sub psubCopyListView()
        Me.Cursor = Cursors.WaitCursor
        Dim smNote As String = "The report can be copied in its current format or columns and rows can be switched." & smFeed
        smNote = smNote & smFeed
        smNote = smNote & "Yes = Current format" & smFeed
        smNote = smNote & "No  = Switch columns and rows" & smFeed
        smNote = smNote & smFeed
        Dim smChoice As String = "Y"
        If smChoice <> "C" Then
            qsubDoing(True, "Copying schedule")
            Me.Cursor = Cursors.WaitCursor
            ' salPage is a shared list; it is reset here before it is filled and again at the end.
            salPage = New ArrayList
            If smChoice = "Y" Then
                salPage = modfunListViewCopyRegular(ListView1, False)
            Else
                ' The switched layout would go through modfunListViewCopySwitch with argument 2.
                salPage = modfunListViewCopySwitch(ListView1, 2, False)
            End If
            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True
            Else
                bLVwasCopied = False
            End If
            Try
                ' On the web, nothing is written to the file or the clipboard, but the completion
                ' note is still shown.
                If Not bmWeb Then
                    modDatasubSaveAnyFileNew(ModDocVALREREL.smUSCcopyfile, "Schedule", salPage, True)
                    ' The clipboard is filled from the saved file, so it holds the same rows that
                    ' the note says were saved.
                    qsubSetDataObjectFromAFile(ModDocVALREREL.smUSCcopyfile)
                End If
                Dim iCount As Integer = salPage.Count
                ' modfunPlural picks the phrase by count: 1 gives "1 row was copied" and 40 gives
                ' "40 rows were copied".
                smNote = iCount & modfunPlural(iCount, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed
                smNote = smNote & ModDocumentation.modDocfunHowToPaste()
                smNote = smNote & smFeed
                smNote = smNote & "The same data was also saved in this tab delimited file:" & smFeed
                smNote = smNote & ModdataFunGetOurFolderPathAndFileName(ModDocVALREREL.smUSCcopyfile) & smFeed
                smNote = smNote & smFeed
                smNote = smNote & smFeed
                qsubOK(smNote & qfunPadForBiggerMsgBox(100), "Copy complete")
            Catch ex As Exception
                ' The error text joins Err.Description with the exception's full ToString output.
                Dim smError As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                qsubOK(smError & qfunPadForBiggerMsgBox(100), "An error occurred")
            End Try
            qsubDoing(False, "")
        End If
        ' The copied rows are released so salPage does not keep the schedule in memory between
        ' copies.
        salPage = New ArrayList
        ' The list takes the keyboard back from the copy's note, so F8 and F3 are heard again.
        ListView1.Focus()
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs one import. It clears the collections and counters, validates and trims the pasted
    ''' rows, runs the CHANGES check and the bond import on progress-bar threads, and then settles
    ''' the labels, menus and messages from mMenuF2.Enabled, bmCancelPBar and Label1.Visible.
    ''' </summary>
    Private Sub psubF6()
        alIDindex = New ArrayList
        alIDNumbers = New ArrayList
        bFirstRowPastedOkay = False
        almRecords = New ArrayList
        sImportHeader = ""
        iMatured = 0
        iMaturedEarly = 0
        ' The per-import collections and FASB change lists are rebuilt only when the user pasted,
        ' so they carry nothing over from the last run.
        If bTheyPasted Then
            bErrorWithImport = False
            If bmCostBasisAccounting Then
                If bCostBasisInitialFileImportGenerateYTD Then
                    ' smDate is read as MM/dd/yyyy. For "03/15/2024" with DP1 in March 2024, DP1
                    ' becomes 01/01/2024 and the YTD flag stays set; a January date, or DP1 in a
                    ' different month or year, clears it.
                    If CInt(smDate.Substring(0, 2)) <> 1 Then
                        If CInt(smDate.Substring(6, 4)) = DP1.Value.Year Then
                            If CInt(smDate.Substring(0, 2)) = DP1.Value.Month Then
                                Dim smTempDate As String = "01/01/" & smDate.Substring(6, 4)
                                DP1.Value = modGetDate(smTempDate, True)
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
            alFASBLoanIncreaseNumbers = New ArrayList
            alFASBLoanIncreaseAmounts = New ArrayList
            bDoingIssueCosts = False
            alReDoArray = New ArrayList
            bIAmLoaded = False
            CBFontSize.Text = "1"
            iSecondPeriodMonths = 0
            alPass1Interest = New ArrayList
            bIAmLoaded = True
        End If
        ' Labels, menus and combo boxes are hidden or disabled first; only the post-import checks
        ' make them visible again.
        Label1.Visible = False
        Dim smMsg As String
        Dim smChoice As String
        Dim bCancelPBarWasTrue As Boolean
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
        RTB2.Text = pfunRTB2Text()
        ' RTB2 text and the ListView1 column names are refreshed before the paste is read.
        psubSetLV1ColumnNames()
        smMsg = ""
        smChoice = ""
        ' Records a cancel chosen in the issue-cost dialog, so the generic "Operation was
        ' canceled" message is skipped later.
        bCancelPBarWasTrue = False '2023-02-28
        If pfunPasteData() Then
            Dim i As Integer = 0
            ' The scan runs only when there is more than one row, that is, a header plus at least
            ' one record.
            If bTheyPasted AndAlso alPastedArray.Count > 1 Then
                Try 'Omit rows physically beyond any STOP row
                    ' A row whose first cell starts with "STOP" in any case (so "stop" or
                    ' "STOPPED" too) cuts the list there. With header, A, B, STOP, C, the STOP row
                    ' has index 3, so header, A and B are kept.
                    For i = 0 To alPastedArray.Count - 1
                        ' Any exception raised during the scan is swallowed by the empty Catch,
                        ' which ends the scan with the list as it stood.
                        Dim smData() As String = Split(alPastedArray(i), cmChar, -1, CompareMethod.Text)
                        If Trim(smData(0)) <> "" Then
                            Dim s As String = Trim(smData(0))
                            If Len(s) > 3 AndAlso
                                UCase(s.Substring(0, 4)) = "STOP" Then
                                Dim alTemp As New ArrayList
                                Dim j As Integer
                                For j = 0 To i - 1
                                    alTemp.Add(alPastedArray(j))
                                Next j
                                alPastedArray = New ArrayList
                                alPastedArray.AddRange(alTemp)
                                alTemp = New ArrayList
                            End If
                        End If
                    Next
                Catch
                End Try
            End If
            '=====
            '2024-08-26 Pre-dialog to ask whether to amortize issue costs
            '=====
            Dim bCostsFound As Boolean = False
            ' The shared cancel flag is cleared before the dialogs, because both import steps
            ' check it.
            moddata.bmCancelPBar = False
            ' Issue costs are looked for only while VALREREL53 is inactive and only when header
            ' cell 14 is not blank.
            If Not ModDocVALREREL.bmVALREREL53IsActive AndAlso
               bTheyPasted AndAlso alPastedArray.Count > 1 Then
                Try
                    Dim smData() As String = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text)
                    If UBound(smData) > 13 AndAlso Trim(smData(14)) <> "" Then 'Issue costs column is strategically placed N:O  13:14
                        Try
                            i = 0
                            ' Data rows are scanned from index 1; a cell that is not numeric, such
                            ' as "n/a", is skipped by the inner Catch, "0" is ignored, and the
                            ' first nonzero value such as "125.50" ends the scan.
                            For i = 1 To alPastedArray.Count - 1
                                smData = Split(alPastedArray(i), cmChar, -1, CompareMethod.Text)
                                If UBound(smData) > 13 AndAlso smData(14) <> "" Then
                                    Try
                                        If CDbl(smData(14)) <> 0 Then
                                            bCostsFound = True
                                            Exit For
                                        End If
                                    Catch
                                    End Try
                                End If
                            Next
                        Catch
                            bCostsFound = False 'On Error, bCostsFound will be False
                            bDoingIssueCosts = False
                        End Try
                    End If
                Catch
                    bCostsFound = False 'On Error, bCostsFound will be False
                    bDoingIssueCosts = False
                End Try
            End If
            ' Dialog answers: "C" cancels both import steps, "N" turns on issue-cost amortization,
            ' and any other answer leaves it off.
            If bCostsFound Then
                smMsg = ModDocVALREREL.pfunModDocFASBPasteCost()
                smChoice = qfunMsgBox(smMsg & qfunPadForBiggerMsgBox(150), "Amortize which?", "YNC-P-O", "Y", "")
                If smChoice = "C" Then '2024-08-30 Escape, do nothing
                    moddata.bmCancelPBar = True
                    bCancelPBarWasTrue = True
                ElseIf smChoice = "N" Then
                    bDoingIssueCosts = True
                Else
                    bDoingIssueCosts = False
                End If
            End If
            '=====
            '=====
            'at least two bonds (two rows beside header row)
            If Not moddata.bmCancelPBar AndAlso alPastedArray.Count > 1 AndAlso ModFASBClients.bmBondsCanHaveCHANGES Then
                ModFASBClients.alBondCHANGESerrorList = New ArrayList
                moddata.oThread = New Thread(AddressOf psubThreadForChanges)
                qsubPBarStartoThread(Me, "Importing")
                If ModFASBClients.alBondCHANGESerrorList.Count > 0 Then
                    smMsg = smFeed
                    smMsg = smMsg & cmBold & cmRed & "Error(s) detected within ""CHANGES"" rows:" & smFeed & smFeed
                    Dim i2 As Integer = 0
                    For i2 = 0 To ModFASBClients.alBondCHANGESerrorList.Count - 1
                        smMsg = smMsg & ModFASBClients.alBondCHANGESerrorList(i2)
                        smMsg = smMsg & smFeed
                    Next
                    smMsg = smMsg & "Import process will terminate." & smFeed
                    qfunMsgBox(smMsg & qfunPadForBiggerMsgBox(1500), "Error with CHANGES", "O", "O", "")
                    ModFASBClients.alBondCHANGESerrorList = New ArrayList
                    moddata.bmCancelPBar = True
                End If
            End If
            ' The bond import is skipped whenever an earlier step set bmCancelPBar.
            If Not moddata.bmCancelPBar Then
                moddata.oThread = New Thread(AddressOf psubF6ThreadForBonds)
                qsubPBarStartoThread(Me, "Importing")
            End If
        End If
        ' mMenuF2.Enabled was cleared before the import, so True here is taken to mean the import
        ' produced a schedule.
        If mMenuF2.Enabled = True Then
            ' LabelF8 stays hidden when ModFASB.bmNoBondReports is set, while the report label and
            ' combo boxes are shown.
            If Not ModFASB.bmNoBondReports Then
                LabelF8.Visible = True
            End If
            LabelF3.Visible = True 'Report
            CBFontSize.Visible = True
            CBQuickCalcs.Visible = True
            LabelMonthsToCalculate.Visible = True
            LabelF11.Visible = False
            ' LabelF11 needs more than one record and one of VALREREL choices 13, 40 or 44.
            If almRecords.Count > 1 Then
                Select Case smUSCchoice '03/13/2014
                    Case "13", "40", "44"
                        LabelF11.Visible = True
                End Select
            End If
            ' The Excel report name goes back to the one last opened.
            sExcelReportFileName = sExcelReportFileNameOpened
        End If 'mMenuF2.Enabled = True
        ' Issue-cost amortization always hides GroupBox2. Otherwise it shows only for choices 13
        ' and 44 while VALREREL53 is inactive.
        If bDoingIssueCosts Then
            GroupBox2.Visible = False
        Else
            Select Case smUSCchoice '03/13/2014
                Case "13", "44"
                    If Not bmVALREREL53IsActive Then
                        GroupBox2.Visible = True
                    Else
                        GroupBox2.Visible = False
                    End If
                Case Else
                    GroupBox2.Visible = False
            End Select
        End If
        ' The pasted rows are cleared after use, whatever the outcome.
        alPastedArray = New ArrayList

        'FORMDEF, MUST USE THIS IN EVERY FUNCTION

        Try
            If Not bListViewIsBigger Then
                ' The last character of RTB2 is selected so ScrollToCaret can bring the end into
                ' view; the selection length is reset to zero afterwards.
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
            ' Finally hands focus to ListView1 even if an RTB2 call fails.
            ListView1.Focus()
        End Try
        'FORMDEF, MUST USE THIS IN EVERY FUNCTION

        Dim blah As Boolean = bmCancelPBar
        ' blah captured the cancel state just before bmCancelPBar is reset here, so the later
        ' checks still know this import was canceled.
        If bmCancelPBar Then
            bmCancelPBar = False
            ' No message is shown when the user canceled in the issue-cost dialog, since that
            ' choice was their own.
            If Not bCancelPBarWasTrue Then '2024-08-30 Else no need
                If Not bExcelColumnHeaderError Then
                    qsubOK("Operation was canceled or errors occurred." & smFeed & "All bonds may not be accounted for.", "Operation canceled")
                Else
                    Dim sMsg1 As String = smFeed & "Could not find required Cash Basis column(s) in worksheet." & smFeed & smFeed
                    sMsg1 = sMsg1 & "If Calendar is incorrect, please change Calendar date Year and import again." & smFeed
                    sMsg1 = sMsg1 & smFeed
                    sMsg1 = sMsg1 & "Otherwise, please import a file having these two header columns on Row 1:" & smFeed
                    sMsg1 = sMsg1 & "     CashInterest" & sWasDate.Substring(6, 4) & smFeed
                    sMsg1 = sMsg1 & "     PurchasedInterest" & sWasDate.Substring(6, 4) & smFeed
                    sMsg1 = sMsg1 & cmItalic & cmFont08 & "     (other rows do not have to contain values but columns must exist for selected Calendar date Year)" & smFeed
                    qsubOK(sMsg1 & qfunPadForBiggerMsgBox(300), "Column(s) missing")
                    Try
                        alReDoArray = New ArrayList
                        alPastedArray = New ArrayList
                    Catch
                    End Try
                End If
            End If
        Else
            ' This branch runs only for an import that was not canceled.
            If bFirstRowPastedOkay Then
                qsubOK(modfunVALRERELFirstPastedRow(), "First row appears to be a record")
            End If

            ' Label1 was hidden at the start of this routine, so these notes appear only when the
            ' import made it visible again.
            If Label1.Visible Then 'account for .NET and CostBasis options each being set to "No" to see worksheet
                ' The demo summary is shown once, only in the trial and only outside cost-basis
                ' accounting.
                If qfunTrialDemo() AndAlso Not bIShowedDemoMessage And Not bmCostBasisAccounting Then
                    smMsg = "Note ...." & smFeed
                    smMsg = smMsg & "The system has:" & smFeed
                    smMsg = smMsg & "     Imported bond records" & smFeed
                    smMsg = smMsg & "     Calculated an effective interest rate for each bond" & smFeed
                    smMsg = smMsg & "     Calculated recognition and balances for the selected calendar month" & smFeed
                    smMsg = smMsg & smFeed
                    smMsg = smMsg & "You can now" & smFeed
                    smMsg = smMsg & "Double click a row to view lifetime recognition for a bond." & smFeed
                    smMsg = smMsg & "Change the calendar date and calculate ""as of"" a different month." & smFeed
                    smMsg = smMsg & "     Set to the end of your fiscal year for a projection." & smFeed
                    If ModDocVALREREL.bmVALREREL53IsActive Then
                        smMsg = smMsg & "Click """ & Trim(LabelF8.Text) & """ and generate reports." & smFeed
                        If GroupBox2.Visible Then
                            smMsg = smMsg & "     First verify the correct """ & Trim(GroupBox2.Text) & """ Income or Expense button is selected." & smFeed
                            smMsg = smMsg & "     (located above the schedule, to the right)" & smFeed
                        End If
                    End If
                    smMsg = smMsg & "Set ""Number of Months to Calculate"" (to the right of the Calendar) to span multiple months (a period)." & smFeed
                    smMsg = smMsg & "Export screen contents:" & smFeed
                    smMsg = smMsg & "     Click """ & Trim(LabelF3.Text) & """ and paste the calculated file elsewhere." & smFeed
                    If bmTheyHaveExcel Then
                        smMsg = smMsg & "     Click """ & Trim(LabelF5.Text) & """ and automatically populate an Excel worskheet with results." & smFeed
                    End If
                    smMsg = smMsg & smFeed
                    smMsg = smMsg & "To calculate a quarter, year-to-date or an entire year:" & smFeed
                    smMsg = smMsg & "     Select a period from the Quick Dates dropdown box" & smFeed
                    smMsg = smMsg & "     or" & smFeed
                    smMsg = smMsg & "     Set the Calendar Month date to the beginning of a future or prior period and" & smFeed
                    smMsg = smMsg & "          set ""Months to Calculate"" to 3 or 12 or ...." & smFeed
                    smMsg = smMsg & smFeed
                    smChoice = qfunMsgBox(smMsg & qfunPadForBiggerMsgBox(400), "Done with import", "O", "O", "")
                    bIShowedDemoMessage = True
                End If

                Dim bTookHit As Boolean = False
                ' Setting SelectedIndex in code does not raise SelectionChangeCommitted in
                ' WinForms, so the handler is called directly. For example, a remembered count of
                ' 3 selects index 2.
                If Not bErrorWithImport AndAlso Not blah AndAlso bTheyPasted AndAlso Label1.Visible Then
                    If iWasNumberOfCalendarMonthsToCalculate > 1 Then
                        Try
                            CBFontSize.SelectedIndex = iWasNumberOfCalendarMonthsToCalculate - 1
                            Dim eventArgs As New EventArgs
                            CBFontSize_SelectionChangeCommitted(CBFontSize, eventArgs)
                            bTookHit = True
                        Catch
                        End Try
                    End If
                    ' A failure in the YTD pass clears the flag, which also leaves out the YTD
                    ' sentence of the note below.
                    If bCostBasisInitialFileImportGenerateYTD Then
                        Dim iMonth As Integer = CInt(smDate.Substring(0, 2))
                        Try
                            ' Index iMonth - 1 is January through the calendar month. This runs after
                            ' the restore above, so the YTD pass overrides the remembered month count.
                            CBFontSize.SelectedIndex = iMonth - 1
                            Dim eventArgs As New EventArgs
                            CBFontSize_SelectionChangeCommitted(CBFontSize, eventArgs)
                        Catch
                            bCostBasisInitialFileImportGenerateYTD = False
                        End Try
                    Else
                        bCostBasisInitialFileImportGenerateYTD = False 'Suppress the YTD text below
                    End If
                End If

                '2021-12-13
                If (dFileNetInterestYTD <> 0 Or bmCostBasisAccounting) AndAlso bOkayToDisplayNetYTDMessage And bTheyPasted And Not bErrorWithImport AndAlso Not blah Then
                    ' Shown for a completed, uncanceled, error-free pasted import when net YTD
                    ' interest is nonzero or cost-basis accounting is on.
                    smMsg = ""
                    If Not bmCostBasisAccounting Then
                        bOkayToDisplayNetYTDMessage = False
                        smMsg = cmItalic & cmFont08 & "This message will be displayed only once per session." & smFeed
                    End If
                    smMsg = smMsg & smFeed
                    smMsg = smMsg & cmBold & "About importing  ""CashInterestYYYY""  from a worksheet, where YYYY = a calendar year ...." & smFeed
                    smMsg = smMsg & "Worksheet columns  ""CashInterestYYYY""  typically contain coupon interest as received during the applicable year." & smFeed
                    smMsg = smMsg & "     But the system does not know ""how much"" of the year you may have entered into the worksheet." & smFeed
                    smMsg = smMsg & cmItalic & cmFont08 & "       Many people enter CashInterest received off their annual statements (for a static file, you could simply enter a total for all bonds in one cell)." & smFeed
                    ' The wording follows iSecondPeriodMonths: 3 gives "for 3 months,
                    ' Year-to-Date.", 1 gives only " Year-to-Date.", 12 gives "the entire year.",
                    ' and above 12 nothing is added.
                    If bCostBasisInitialFileImportGenerateYTD Then
                        smMsg = smMsg & cmItalic & cmRed & "     For this initial import, the system set Calendar date to January and calculated the file "
                        If iSecondPeriodMonths > 1 Then smMsg = smMsg & "for " & iSecondPeriodMonths & " months,"
                        If iSecondPeriodMonths < 12 Then
                            smMsg = smMsg & " Year-to-Date." & smFeed
                        ElseIf iSecondPeriodMonths = 12 Then
                            smMsg = smMsg & " the entire year." & smFeed
                            If ModCustomer.bShortFile Then
                                smMsg = smMsg & cmItalic & cmRed & "     Demo worksheets exemplify year end reporting, after annual coupon CashInterest has been entered (even if not entered until the following year)." & smFeed
                            End If
                        End If
                    End If
                    ' bTookHit is True only when the remembered month count was restored without
                    ' error.
                    If bTookHit = True Then
                        smMsg = smMsg & cmItalic & cmRed & "     (for this import, the system has retained the Calendar month and performed calculations for " & iWasNumberOfCalendarMonthsToCalculate & " months)" & smFeed
                    End If
                    smMsg = smMsg & smFeed
                    smMsg = smMsg & "For accurate reporting, the premium, discount Calculation period must coincide with the period for which CashInterest has been entered." & smFeed
                    smMsg = smMsg & smFeed
                    smMsg = smMsg & cmBold & "About Calculation periods ...." & smFeed
                    smMsg = smMsg & "The Quick Dates dropdown box in the upper right section of the screen help define calculation periods." & smFeed
                    smMsg = smMsg & "     To obtain Year-to-Date premium and discount recognition, click" & smFeed
                    smMsg = smMsg & "          Quick Dates dropdown box" & smFeed
                    smMsg = smMsg & "          Select: Current Year-to-Date  (or other applicable period coinciding with the worksheet  ""CashInterestYYYY""  period)." & smFeed
                    smMsg = smMsg & cmItalic & cmFont08 & "     The dropdown Calendar and dropdown ""Months to Calculate"" will also establish a period." & smFeed
                    smMsg = smMsg & smFeed
                    smMsg = smMsg & cmItalic & cmFont08 & "Some people maintain multiple worksheets (or files) for each YYYY and import the applicable YYYY worksheet for reporting." & smFeed
                    smMsg = smMsg & cmItalic & cmFont08 & "Others maintain multiple worksheets having the same YYYY, wherein CashInterest in each might be 6 months only.  Or 3 months." & smFeed
                    smMsg = smMsg & cmItalic & cmFont08 & "   Tip!  Worksheet CashInterestYYYY cell can be a calculated sum of multiple interest entries.  For a bond on row 25, the cell might be" & smFeed
                    smMsg = smMsg & cmItalic & cmFont08 & "         ""=Sum(W25:X25)"" where ""W25"" might be interest received during first 6 months and ""X25"" is interest during final 6 months." & smFeed
                    smMsg = smMsg & cmItalic & cmFont08 & "         or ""=Sum(W25:AH25)"" where each of the 12 columns is interest received by month." & smFeed
                    smMsg = smMsg & smFeed
                    smMsg = smMsg & cmBold & "About importing  ""PurchasedInterestYYYY""  from a worksheet, where YYYY = a calendar year ...." & smFeed
                    smMsg = smMsg & "Worksheet columns ""PurchasedInterestYYYY"" generally contain Purchased Interest for bonds obtained during the YYYY year." & smFeed
                    smMsg = smMsg & "     The schedule will display Purchased Interest totals as a ""Receivable Amount""." & smFeed
                    smMsg = smMsg & "If CashInterest is imported for the same YYYY," & smFeed
                    smMsg = smMsg & "     the schedule will display Purchased Interest as a negative amount, signifying it has been received (as a portion of CashInterest) and" & smFeed
                    smMsg = smMsg & "     will be excluded from Purchased Interest column ""Receivable Amount"" totals." & smFeed
                    smMsg = smMsg & "If no CashInterest is received during the YYYY year, Purchased Interest should be entered into worksheet column next year's PurchasedInterest YYYY column so as to carry over the receivable into the next year." & smFeed
                    smMsg = smMsg & smFeed
                    smMsg = smMsg & "CashInterestYYYY and PurchasedInterestYYYY can be any column to the right of ""SaleProceeds"" (maximum rightmost column is ""EZ"")." & smFeed
                    smMsg = smMsg & smFeed
                    qsubOK(smMsg & qfunPadForBiggerMsgBox(2000), "CashInterestYYYY")
                End If
            End If 'Label1.Visible
            LabelMaturedRecords.Text = ""
            ' The two counts are added for display: 2 matured and 1 matured early gives "* = 3
            ' Finalized records".
            If iMatured > 0 Or iMaturedEarly > 0 Then 'show matuing
                LabelMaturedRecords.Text = "* = " & (iMatured + iMaturedEarly) & modfunPlural(iMatured + iMaturedEarly, " Finalized record", " Finalized records")
            End If
            ToolTip1.SetToolTip(LabelMaturedRecords, " See Help Topics about Matured records. ")

            ' The excluded-records note needs a visible Label1 and at least one excluded record,
            ' and is shown only once.
            If Label1.Visible AndAlso iTotalRecordsExcluded > 0 AndAlso Not bIToldThemAboutExcludedRecords Then
                qsubOK(ModDocVALREREL.pfunModDocBondRecordsWereExcluded() & qfunPadForBiggerMsgBox(200), "About records that appear to be missing")
                bIToldThemAboutExcludedRecords = True
            End If
            Try
                ' Resets Quick Dates to its first entry; if the list is empty, the error is
                ' ignored.
                CBQuickCalcs.Text = CBQuickCalcs.Items.Item(0)
            Catch
            End Try
        End If
        ' Runs after canceled imports too, so the next import may restore this month count.
        iWasNumberOfCalendarMonthsToCalculate = iSecondPeriodMonths
        ' The list takes the keyboard back from the import's notes, so F8 and F3 are heard.
        ListView1.Focus()
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub
End Class
