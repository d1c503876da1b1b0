' Reads a pasted worksheet from the clipboard, lets the user pick which set of fee columns to
' amortize, saves the form's input choices, and starts the investor report on a background thread.
' pfunPasteData fills alPastedArray. psubGetMultipleFeeColumns splits its first row (the headers)
' on cmChar to name investors, fees and general ledger columns, and stores the chosen fee option
' in imVALREREL10ImportMultipleFeesColumnNumber. psubEltaLioBeginReport later reads that option
' number and smVALREREL10ColumnHeadersPTX, stops for a single fee other than option 0, and hands
' off to psubThreadForInvestorReport. Shared fields such as smHelpDescription carry option-box
' answers back, so they are read straight after each box.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading
Imports PdfSharp.Drawing
Imports RENLAVO.ModFASB
Imports RENLAVO.ModMain
Imports RENLAVO.moddata

Partial Public Class FormVALREREL84
    Inherits MasterForm

    ''' <summary>
    ''' Read only in psubGetMultipleFeeColumns. When True, the option texts use quote-stripped
    ''' headers, option 1 gets a fixed Face Value text, and the prompt uses the shorter single-fee
    ''' wording.
    ''' </summary>
    Dim bImportFileIsEltaLioMasterSheet As Boolean
    ''' <summary>
    ''' Investor selection returned by the Report Selection box. Any answer containing 6 is reduced
    ''' to just "6" before the report thread starts.
    ''' </summary>
    Dim sInvestorNumberString As String
    ''' <summary>
    ''' Reset to False on each fresh paste in pfunPasteData.
    ''' </summary>
    Dim bThisIsSecondPass As Boolean

    ''' <summary>
    ''' Runs on every import because it resets the multiple-record flag and the column choice each
    ''' time. Row 1 fields are addressed by zero-based index, so index 5 is column F and index 30 is
    ''' column AE.
    ''' </summary>
    Private Sub psubGetMultipleFeeColumns()
        '***********************************************************************
        'Choose which fees to include in amortization or create multiple records, one for each fee.
        'Refer to Row 1 and use column headers to provide information.
        '***********************************************************************
        Try
            ' Slot 0 is the fixed total label. Slots 1 to 5 take participant names from fields 31
            ' to 35 (columns AF to AJ) and stay empty when row 1 is shorter. For example, a row
            ' with 33 fields fills slots 1 and 2 only.
            ReDim sEltaLioParticipantNames(5)
            Dim iValue As Integer
            Dim sValues() As String
            ' Errors anywhere in this name block are swallowed, so the fee selection below still
            ' runs.
            sValues = Split(alPastedArray.Item(0), moddata.cmChar, , CompareMethod.Text)
            sEltaLioParticipantNames(0) = "Sum of all Investors"
            iValue = 0
            ' The replace-quotes flag is raised only around the name cleanup and lowered straight
            ' after, so later callers of the shared cleanup see it False again.
            moddata.bmImportFileReplaceQuotes = True
            For iValue = 1 To 5
                sEltaLioParticipantNames(iValue) = ""
                If UBound(sValues) >= (30 + iValue) Then
                    sEltaLioParticipantNames(iValue) = Trim(moddata.modfunRemoveExcelCharacters(sValues(30 + iValue)))
                End If
            Next
            moddata.bmImportFileReplaceQuotes = False
        Catch ex As Exception

        End Try
        ' Reset before the multiple-fees test, so an earlier ALL-fees choice does not carry into
        ' an import that skips the option box.
        bmVALREREL10CreateMultipleRecordsForMultipleFees = False
        bShowImportErrorCancellationBox = True
        'This has to be done EVERY TIME!
        '****************************************
        If alPastedArray.Count > 1 And bmVALREREL10ImportMultipleFees Then
            'Column header titles may vary in capitalization,
            'so the "Fee " test below is done in upper case.
            Dim sValue As String = ""
            Dim iNumber As Integer = 0
            ' Defaults used when the header row is too short or the box fails: option 0, described
            ' as the net of the face value and book value columns.
            imVALREREL10ImportMultipleFeesColumnNumber = 0
            smVALREREL10ImportMultipleFeesTheirColumnHeaders = "Deferral = Net of Columns B) " & smVALREREL80FaceValue & ",  F) " & smVALREREL80BookValue
            ReDim smVALREREL10GeneralLedgerColumnHeaderNames(10)
            Try
                Dim sValueArray = Split(alPastedArray.Item(0), moddata.cmChar, , CompareMethod.Text)
                ' Rows with fewer than 16 fields keep the defaults without any message. Rows with
                ' 16 to 30 fields show a warning and also keep the defaults.
                If UBound(sValueArray) < 15 Then
                    sValue = ""
                    Exit Sub
                End If
                If UBound(sValueArray) < 30 Then
                    sValue = smFeed
                    sValue = sValue & "Caution:" & smFeed
                    sValue = sValue & "The system is expecting at least 30 columns (A thru AE) to be imported." & smFeed
                    sValue = sValue & "     Only " & (UBound(sValueArray) + 1) & " columns were found in the first worksheet." & smFeed
                    sValue = sValue & "     (Were any columns closed?  Excel omits a closed column from import.)" & smFeed
                    sValue = sValue & smFeed
                    sValue = sValue & "As such, the system will default to and report:" & smFeed
                    sValue = sValue & smVALREREL10ImportMultipleFeesTheirColumnHeaders & smFeed
                    sValue = sValue & smFeed
                    qsubOK(sValue, "Insufficient columns were imported")
                    sValue = ""
                    Exit Sub
                End If
                iNumber = 0
                Dim iColumn As Integer = 0
                ' Fee headers come from F, P, T, X and AB (indexes 5, 15, 19, 23, 27). A header
                ' starting with "Fee " in any case keeps the generic "Fee n" label, and any other
                ' text replaces it. For example, "fee 3" in T gives "Fee 3", while "Origination"
                ' in T gives "Origination". Fee 1 with any other text, blank included, becomes "FV
                ' - Proceeds".
                ReDim smVALREREL10ColumnHeadersPTX(5)
                Try
                    For iNumber = 1 To 5
                        Select Case iNumber
                            Case 1
                                iColumn = 5
                            Case 2
                                iColumn = 15
                            Case 3
                                iColumn = 19
                            Case 4
                                iColumn = 23
                            Case 5
                                iColumn = 27
                        End Select
                        smVALREREL10ColumnHeadersPTX(iNumber) = "Fee " & iNumber
                        '*********************************************************
                        Try
                            ' Each fee column has its own Try, so a bad cell leaves only that fee
                            ' at its "Fee n" default.
                            Dim sTheirFeeHeader As String = Trim(sValueArray(iColumn))
                            Dim bUseCellValue As Boolean = True
                            ' The length test guards Substring(0, 4), which would throw on text
                            ' shorter than four characters.
                            If Len(sTheirFeeHeader) > 3 AndAlso UCase(sTheirFeeHeader.Substring(0, 4)) = "FEE " Then '0,1,2,3
                                bUseCellValue = False
                            End If
                            If bUseCellValue Then
                                If iNumber = 1 Then
                                    sTheirFeeHeader = "FV - Proceeds"
                                End If
                                smVALREREL10ColumnHeadersPTX(iNumber) = sTheirFeeHeader
                            End If
                        Catch exc As Exception

                        End Try
                    Next
                Catch exc As Exception
                End Try

                ' Ten general ledger header names sit in pairs beside the fee headers: H-I, R-S,
                ' V-W, Z-AA and AD-AE. They are stored in slots 1 to 10, and slot 0 stays empty.
                ' All ten indexes exist once the 31-field check above has passed.
                Try
                    For iNumber = 1 To 10
                        Select Case iNumber
                            Case 1
                                iColumn = 7
                            Case 2
                                iColumn = 8
                            Case 3
                                iColumn = 17
                            Case 4
                                iColumn = 18
                            Case 5
                                iColumn = 21
                            Case 6
                                iColumn = 22
                            Case 7
                                iColumn = 25
                            Case 8
                                iColumn = 26
                            Case 9
                                iColumn = 29
                            Case 10
                                iColumn = 30
                        End Select
                        ' Stored trimmed, so a blank cell gives an empty name.
                        smVALREREL10GeneralLedgerColumnHeaderNames(iNumber) = Trim(sValueArray(iColumn))
                    Next
                Catch exc As Exception
                End Try
                '*********************************************************
                alFormOptionArray = New ArrayList
                ' Options 1 to 6 are added in order, so the list index the user picks is one less.
                ' Index 0 is columns B-F and index 5 is ALL fees.
                Dim sValues(6) As String
                iNumber = 0
                Dim sText As String
                For iNumber = 1 To 6
                    iColumn = 0
                    sText = ""
                    Select Case iNumber
                        Case 1
                            iColumn = 5
                            sText = "Columns B-F "
                        Case 2
                            iColumn = 15
                            sText = "Columns P-Q "
                        Case 3
                            iColumn = 19
                            sText = "Columns T-U "
                        Case 4
                            iColumn = 23
                            sText = "Columns X-Y "
                        Case 5
                            iColumn = 27
                            sText = "Columns AB-AC "
                        Case 6
                    End Select
                    If iNumber = 6 Then
                        sValues(iNumber) = "ALL fees.  Create multiple records, one for each fee"
                    Else
                        ' Always true here, since row 1 has at least 31 fields and the highest
                        ' field tested is 28. A blank header still adds a caution entry, which
                        ' keeps list positions aligned with the option numbers.
                        If UBound(sValueArray) > (iColumn + 1) Then
                            If Trim(sValueArray(iColumn)) = "" Then
                                sValues(iNumber) = "Caution:  Column " & sText & " header on Row 1 is a blank value, indicating this set of columns is not in use"
                            Else
                                sValues(iNumber) = "Deferral = " & Trim(sValueArray(iColumn)) & ":  Net of " & sText
                                ' For the master sheet the text drops quote characters and the
                                ' "Net of" column range. Option 1 reads Face Value - Proceeds
                                ' whatever its header says.
                                If bImportFileIsEltaLioMasterSheet Then
                                    sValues(iNumber) = "Deferral = " & Trim(sValueArray(iColumn).Replace(moddata.cmCharQuote, ""))
                                    If iNumber = 1 Then
                                        sValues(iNumber) = "Deferral = Face Value - Proceeds"
                                    End If
                                End If
                            End If
                        End If
                        '****************
                    End If
                    alFormOptionArray.Add(sValues(iNumber))
                Next
                '*******
                If Not bImportFileIsEltaLioMasterSheet Then
                    ' The general-sheet prompt explains that the first column of a pair counts as
                    ' income and the second as expense.
                    sValue = smFeed & "Please select which set of fee columns to amortize." & smFeed
                    sValue = sValue & "     If both columns in a set contain values, the system will subtract one from the other and amortize the net result as either income or expense." & smFeed
                    sValue = sValue & smFeed

                    sValue = sValue & "Fee column headings on row 1 in the worksheet can be changed to descriptions more meaningful to your operation, bearing in mind the first column in a set will be considered income and the second column expense." & smFeed
                    sValue = sValue & smFeed

                    sValue = sValue & "Column F, P, T, X and AB headings become each fee description." & smFeed
                Else
                    sValue = smFeed & "Please select which fee to amortize." & smFeed
                    sValue = sValue & "     When doing the Investor Report, ""All fees"" should be selected." & smFeed
                End If

                sValue = sValue & smFeed
                sValue = sValue & "ALL fees:  The system will create multiple records, one for each net fee amount.  Doing so allows all fees to be included in monthly accounting and reporting at the same time." & smFeed
                sValue = sValue & smFeed
                ' The prompt ends with cmChar-separated extra fields, a caption and 1000, passed
                ' to qfunOptionBox in that layout.
                sValue = sValue & cmChar
                sValue = sValue & "Fee columns" & cmChar
                sValue = sValue & "1000"
                ' On reaching here the list holds all six entries, so the box is shown.
                If alFormOptionArray.Count > 0 Then
                    Dim sAns = moddata.ModForm.qfunOptionBox(Me, sValue, "Amortize which fees", "C", "C", "", True)
                    Me.Refresh()
                    ' Cancelling still goes on with option 0 (columns B-F), but it raises
                    ' bmCancelPBar and turns off the import error cancellation box.
                    If sAns = "C" Then
                        smHelpDescription = "0"
                        bmCancelPBar = True
                        bShowImportErrorCancellationBox = False
                    End If
                    ' smHelpDescription holds the zero-based pick. If it does not parse as an
                    ' integer, the Catch keeps the defaults set earlier. Picking index 5 flags one
                    ' record per fee.
                    imVALREREL10ImportMultipleFeesColumnNumber = CInt(smHelpDescription)
                    smVALREREL10ImportMultipleFeesTheirColumnHeaders = alFormOptionArray.Item(imVALREREL10ImportMultipleFeesColumnNumber)
                    If imVALREREL10ImportMultipleFeesColumnNumber = 5 Then 'create new record for EACH fee
                        bmVALREREL10CreateMultipleRecordsForMultipleFees = True
                    End If
                End If
            Catch ex As Exception
            Finally
                ' Cleared whether or not the box ran, so the shared option list and answer do not
                ' leak into the next dialog.
                alFormOptionArray = New ArrayList
                smHelpDescription = ""
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Returns True without touching the clipboard when nothing was pasted or the file was already
    ''' imported, so callers treat both cases as success. Otherwise it writes the clipboard text to
    ''' smUSCcopyfile and reads it back into alPastedArray.
    ''' </summary>
    Private Function pfunPasteData() As Boolean
        If Not bTheyPasted Then
            Return True
        End If
        '**************************************************************
        'Jan. 10, 2023  Stop importing a file that has already been imported.
        '*****************************
        If bTheFileWasImported Then
            Return True
        End If
        ' Sheet names, the second-pass flag and pasted rows are cleared before any check, so a
        ' failed paste leaves alPastedArray empty.
        moddata.alExcelFileNamesAndSheets = New ArrayList
        bThisIsSecondPass = False
        alPastedArray = New ArrayList
        Dim iround As Integer
        Dim bContinue As Boolean = True
        ' The single-pass loop groups the steps, and success returns from inside it.
        For iround = 1 To 1
            Dim sTempError As String = ""
            ' Non-text clipboard content, or any exception while reading the clipboard, becomes a
            ' message and stops the paste.
            Try
                'Make sure the clipboard holds text
                If Not Clipboard.GetDataObject().GetDataPresent(DataFormats.Text) Then
                    sTempError = "Clipboard contains other than text data." & smFeed
                    sTempError = sTempError & "(one Clipboard serves ALL copy functions)" & smFeed
                    bContinue = False
                End If
            Catch ex As Exception
                sTempError = ex.Message & smFeed
                bContinue = False
            End Try
            If bContinue Then
                ' On a successful save the file is read back and True is returned at once. A
                ' failed save falls through to the paste-again message below.
                bContinue = moddata.modDatafunGetClipboardAndSaveToPasteFile(smUSCcopyfile)
                If bContinue Then
                    alPastedArray = moddata.modDataFunReadAnyFile(smUSCcopyfile, "Importing data")
                    Return bContinue
                End If
            End If
            If bContinue Then
                Dim iData As IDataObject = Clipboard.GetDataObject
                Try
                    Dim swintialfile As StreamWriter = File.CreateText(moddata.modDataFunGetUserFolder(smUSCcopyfile, False))
                    swintialfile.Write(CStr(iData.GetData(DataFormats.StringFormat)))
                    swintialfile.Flush()
                    swintialfile.Close()
                    alPastedArray = moddata.modDataFunReadAnyFile(smUSCcopyfile, "Pasted date")
                Catch ex As Exception
                    bContinue = False
                    Dim sMsg1 As String = ""
                    Dim sMsg2 As String = ""
                    sMsg1 = Err.Description & smFeed & ex.ToString & smFeed
                    sMsg2 = "Problem pasting clipboard data to disk." & smFeed & smFeed
                    sMsg2 = sMsg2 & "File: " & smUSCcopyfile & smFeed & smFeed
                    sMsg2 = sMsg2 & sMsg1 & smFeed
                    moddata.ModForm.qsubFileError(sMsg2)
                End Try
                qsubDoing(False, "")
            Else
                ' Failure path: the reason and a request to copy and paste again are appended to
                ' sRTB2, and the pasted rows stay empty.
                alPastedArray = New ArrayList
                sTempError = sTempError & smFeed & "Please copy data and paste again." & smFeed
                sRTB2 = sRTB2 & sTempError
                qsubDoing(False, "")
                Me.Refresh()
            End If
        Next
        ' Hides the busy panel if any step left it showing, then returns the outcome.
        If moddata.ModForm.qPanelDoing.Visible Then
            qsubDoing(False, "")
        End If
        Return bContinue
    End Function

    ''' <summary>
    ''' Writes the current control states into samRecord slots 2, 3, 4 and 6, using "T" or "F" for
    ''' each check. It then saves modPack as the single item of the presets file under Input Data.
    ''' Other slots keep their existing values.
    ''' </summary>
    Private Sub psubSaveInputData()
        samRecord(2) = TboxCopyRow.Text
        If RB1.Checked Then
            samRecord(3) = "T"
        Else
            samRecord(3) = "F"
        End If
        If RB8.Checked Then
            samRecord(4) = "T"
        Else
            samRecord(4) = "F"
        End If
        If CBReconDisplay.Checked Then
            samRecord(6) = "T"
        Else
            samRecord(6) = "F"
        End If
        Dim alArray As New ArrayList
        alArray.Add(modPack)
        moddata.modDatasubSaveAnyFileNew(smVALRERELPresets, "Input Data", alArray, True)
    End Sub
    ''' <summary>
    ''' bIncludeDetail must be set before psubEltaLioBeginReport, because that routine may start the
    ''' report thread at once.
    ''' </summary>
    Private Sub psubNerEraInvestorReportWithDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        bIncludeDetail = True
        psubEltaLioBeginReport()
    End Sub
    ''' <summary>
    ''' Totals-only twin of the handler above: same order, with the flag False.
    ''' </summary>
    Private Sub psubNerEraInvestorReportTotalsOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        bIncludeDetail = False
        psubEltaLioBeginReport()
    End Sub
    ''' <summary>
    ''' Checks that investor data exists and that the imported fee choice suits the report, reads
    ''' stored defaults from FileBadDebt.txt, asks which investors to include, then starts the
    ''' report thread. It exits without a thread if both investor lists are empty, if options 1 to 4
    ''' were imported, or if the selection box is cancelled.
    ''' </summary>
    Private Sub psubEltaLioBeginReport()
        Dim sMsg As String = smFeed
        If alVALREREL80InvestorSam.Count = 0 And alVALREREL80InvestorRenewals.Count = 0 Then
            sMsg = smFeed
            sMsg = sMsg & "Investor reporting file is empty." & smFeed & smFeed
            qsubOK(sMsg, "Empty file")
            Me.Refresh()
            Exit Sub
        End If
        ' Option 0 (proceeds) passes straight through. Options 1 to 4 stop here because the
        ' report's net proceeds would be calculated from that fee.
        Select Case imVALREREL10ImportMultipleFeesColumnNumber
            Case 1, 2, 3, 4
                sMsg = smFeed
                sMsg = sMsg & cmRed & cmBold & "Caution:" & smFeed
                ' The chosen option is zero-based but smVALREREL10ColumnHeadersPTX is filled from 1,
                ' hence the +1. For example, option 2 (Columns T-U) reads header 3, the T column
                ' text.
                sMsg = sMsg & "Imported fees are for " & smVALREREL10ColumnHeadersPTX(imVALREREL10ImportMultipleFeesColumnNumber + 1) & smFeed
                sMsg = sMsg & "     Net proceeds on the report is calculated using those fees, NOT Proceeds." & smFeed
                sMsg = sMsg & "The report will NOT be correct." & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & "Please import ""Deferral = Proceeds"" or ""all fees"" and try again." & smFeed
                sMsg = sMsg & smFeed
                qsubOK(sMsg, "Report can not be run")
                Exit Sub
            Case 5
                sMsg = smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & "This report can not be run when importing all fees." & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & "Please import ""Deferral = Proceeds"" and try again."
                sMsg = sMsg & smFeed
        End Select
        '********************************************************
        'Get the bad debt file with default values
        Dim alResults As New ArrayList
        ' Defaults used when the file is missing or short: ratio 0.00, fee 5, period 12.
        Dim sResult As String = "0.00"
        Dim iTemp As String = "5"
        Dim iYears As String = "12"
        Dim sFileBadDebtRatio As String = "FileBadDebt.txt"
        Dim Values() As String

        alResults = moddata.modDataFunReadAnyFileNew(sFileBadDebtRatio, "Getting debt %")
        If alResults.Count > 0 Then
            Try
                ' The first line is split on "/". For example, "9.37/5/12" gives ratio 9.37, fee 5
                ' and period 12, while "2.5/7" keeps the period at 12. Parse errors are swallowed
                ' and keep whatever was read so far.
                Values = Split(alResults(0), "/", , CompareMethod.Text)
                sResult = Values(0)
                If UBound(Values) > 0 Then
                    iTemp = Values(1)
                    If UBound(Values) > 1 Then
                        iYears = Values(2)
                    End If
                End If
            Catch ex As Exception
            End Try
        End If
        If 1 = 0 Then 'not doing this
            'Add Dialog box to receive default values
            sMsg = smFeed
            sMsg = sMsg & "Enter 3 Investor Reporting values separated by ""/""" & smFeed
            sMsg = sMsg & "       Example:  9.37/5/12" & smFeed
            sMsg = sMsg & smFeed
            sMsg = sMsg & "1)  Enter 0 or other Bad Debt percentage.  (0 means do not show any Bad Debt on the report)." & smFeed
            sMsg = sMsg & "            Example:  If Bad Debt ratio is 9.37, enter 9.37" & smFeed
            sMsg = sMsg & "       An invalid entry will be changed to 0" & smFeed
            sMsg = sMsg & smFeed
            sMsg = sMsg & "2)  If Excel column X is blank, a default Management Fee can be used.  (0 means do not assign a Management Fee if column X is blank))." & smFeed
            sMsg = sMsg & "       Enter default Management Fee as dollar amount or percentage.  " & smFeed
            sMsg = sMsg & "       100 or over is a dollar amount" & smFeed
            sMsg = sMsg & "            Example:  500.00  (or 0 to not use a default fee when column X is blank)" & smFeed
            sMsg = sMsg & "       Less than 100 is a percent which will be applied against Net Proceeds" & smFeed
            sMsg = sMsg & "            Example:  4.90 will result in (Net Proceeds * .0490)" & smFeed
            sMsg = sMsg & "       An invalid entry will be changed to 5 (5%)" & smFeed
            sMsg = sMsg & "As of January 4, 2017, either will be reduced by your percentage and investor percentages." & smFeed
            sMsg = sMsg & "       Accordingly, numbers or % should be entered on a GROSS basis with no reduction for column E or Investor percentages." & smFeed
            sMsg = sMsg & smFeed
            sMsg = sMsg & "3)  Reporting period in months from and including Calendar dropdown month of " & modFunGetAlphaFullMonth(sCalcDate) & ", " & sCalcDate.Substring(6, 4) & smFeed
            sMsg = sMsg & "            Example:  12 means the report will span twelve months" & smFeed
            sMsg = sMsg & "            If 12 and Calendar month is January, report includes new records and renewals/modifications for January through December" & smFeed
            sMsg = sMsg & "       An invalid entry will be changed to 12" & smFeed
            sMsg = sMsg & smFeed

            Dim sDefaultOldValues As String = sResult & "/" & iTemp & "/" & iYears
            smHelpDescription = sMsg & cmChar & "Previous entry: " & sDefaultOldValues & smdot & sDefaultOldValues

            Dim bOk As Boolean = qfunOpenAForm(Me, "GETONEVALUE")
            Me.Refresh()
            Dim sRecord As String = ""
            If bOk And moddata.modDialogResult = DialogResult.OK And smHelpDescription <> smsquare Then
                sRecord = smHelpDescription
                smHelpDescription = ""
                alResults = New ArrayList
                alResults.Add(sRecord)
                moddata.modDatasubSaveAnyFileNew(sFileBadDebtRatio, "Getting debt %", alResults, True)
                'also set the values here from the returned values
                sResult = "0"
                iTemp = "5"
                iYears = "12"
                Try
                    Values = Split(sRecord, "/", , CompareMethod.Text)
                    sResult = Values(0)
                    If UBound(Values) > 0 Then
                        iTemp = Values(1)
                        If UBound(Values) > 1 Then
                            iYears = Values(2)
                        End If
                    End If
                Catch
                End Try
                Try
                    dusc80InvestorBadDebtRatio = CDbl(sResult) '1
                Catch
                    dusc80InvestorBadDebtRatio = 0.0#
                End Try
                Try
                    dusc80InvestorManagementFee = CDbl(iTemp) '5
                Catch
                    dusc80InvestorManagementFee = 5.0#
                End Try
                Try
                    dVALREREL80InvestorReportPeriod = CInt(iYears)
                Catch
                    dVALREREL80InvestorReportPeriod = 12
                End Try
            Else
                Exit Sub
            End If
            '********************************************************
            'End Add Dialog Box to receive default values
        End If
        '*********************************************************
        dVALREREL80InvestorReportPeriod = iSecondPeriodMonths
        ' The period comes from iSecondPeriodMonths, and a zero becomes 1, so the report spans at
        ' least one month.
        If dVALREREL80InvestorReportPeriod = 0 Then
            dVALREREL80InvestorReportPeriod = 1
        End If
        ' Both report values start at zero for this run.
        dusc80InvestorManagementFee = 0.0#
        dusc80InvestorBadDebtRatio = 0.0#
        ' The selection, message and shared answer are cleared so a stale pick cannot reach the
        ' report.
        sInvestorNumberString = ""
        sMsg = ""
        smHelpDescription = ""
        sMsg = pfunGetInvestorsForReport()
        ' The investor list comes from pfunGetInvestorsForReport. The chosen entries come back in
        ' smHelpDescription, and "C" means the box was cancelled.
        Dim sAns = moddata.ModForm.qfunOptionBox(Me, sMsg, "Report Selection", "M", "C", "", True)
        Me.Refresh()
        If sAns <> "C" Then
            sInvestorNumberString = smHelpDescription
            ' Any selection containing the character 6 is reduced to "6". For example, "2,6"
            ' becomes "6".
            If InStr(sInvestorNumberString, "6") > 0 Then
                sInvestorNumberString = "6"
            End If
            '**********************
            oThread = New Thread(AddressOf psubThreadForInvestorReport)
            ' oThread is assigned just above, before this call, which receives only the form and a
            ' caption.
            qsubPBarStartoThread(Me, "Investor Report")
        End If
        ' Reset after the start call returns, whether or not a report was started.
        bmCancelPBar = False
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Runs the report body between the progress-bar begin and end calls. Any exception goes to
    ''' qsubThreadExError and also sets bmCancelPBar and allows printing. imError is set to 0 before
    ''' the body and on both exits.
    ''' </summary>
    Private Sub psubThreadForInvestorReport()
        Try
            ' Progress-bar cancelling is enabled and bmCancelPBar is cleared before the body, so a
            ' cancel left over from setup does not stop the run at once.
            ModListView.bmAllowPBarToCancel = True
            qsubPBarBeginoThread(Me)
            moddata.imError = 0
            bmCancelPBar = False
            psubThreadForInvestorReportSub()
            qsubPBarEndoThread()

        Catch ex As Exception
            bmFormReportViewCanPrint = True
            qsubThreadExError(ex.Message, ex.ToString)
            moddata.imError = 0
            bmCancelPBar = True
            Exit Sub
        End Try
        moddata.imError = 0
    End Sub
End Class
