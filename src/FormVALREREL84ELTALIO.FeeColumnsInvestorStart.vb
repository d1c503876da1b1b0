' Reads the fee-column layout from the first row of pasted worksheet data, asks which fee set to
' amortize, copies clipboard text into alPastedArray, saves form inputs to the presets file, and
' starts the investor report on a background thread. psubGetMultipleFeeColumns reads the rows that
' pfunPasteData leaves in alPastedArray. The fee choice is kept in
' imVALREREL10ImportMultipleFeesColumnNumber, and psubEltaLioBeginReport checks it later to refuse
' the report for fee sets 1 to 4. Both dialogs get their answer from ModForm.qfunOptionBox through
' smHelpDescription, which is cleared before or after each use.
Option Strict Off
Option Explicit On

Partial Public Class FormVALREREL84ELTALIO
    Inherits MasterForm
    ''' <summary>
    ''' When True, the first fee label becomes "FV - Proceeds", option texts lose their column
    ''' ranges and quotes, and a shorter prompt is shown.
    ''' </summary>
    Dim bImportFileIsEltaLioMasterSheet As Boolean
    ''' <summary>
    ''' Filled from smHelpDescription after the report dialog, with the reset and the "6" rule
    ''' applied in psubEltaLioBeginReport.
    ''' </summary>
    Dim sInvestorNumberString As String
    ''' <summary>
    ''' Cleared at the start of each clipboard paste.
    ''' </summary>
    Dim bThisIsSecondPass As Boolean
    ''' <summary>
    ''' Builds the participant names, fee labels, ledger headings and fee-set options from the
    ''' header row, then asks the user to pick one set or all of them. Every failure inside is
    ''' swallowed, so callers always get either the defaults or the chosen values.
    ''' </summary>
    Private Sub psubGetMultipleFeeColumns()
        Try
            ' Slot 0 is a fixed total label. Slots 1 to 5 come from fields 31 to 35 of the first
            ' pasted row.
            ReDim sEltaLioParticipantNames(5)

            Dim sEachRowArray() As String
            ' Each pasted row is one string of cmChar-separated fields.
            sEachRowArray = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text)


            sEltaLioParticipantNames(0) = "Sum of all Investors"
            Dim m As Integer
            m = 0
            ' Raised only while the participant names are cleaned, then lowered after the loop.
            bmImportFileReplaceQuotes = True
            For m = 1 To 5
                sEltaLioParticipantNames(m) = ""
                ' Short rows leave a name empty instead of reading past the end. For example, a
                ' row of 33 fields (UBound 32) fills names 1 and 2 only.
                If UBound(sEachRowArray) >= 30 + m Then
                    sEltaLioParticipantNames(m) = Trim(modfunRemoveExcelCharacters(sEachRowArray(30 + m)))
                End If
            Next
            bmImportFileReplaceQuotes = False
        Catch

        End Try
        ' Defaults are restored on every call, before any exit: one record per fee, and the
        ' cancellation box shown.
        bmVALREREL10CreateMultipleRecordsForMultipleFees = False
        bShowImportErrorCancellationBox = True
        ' Needs a header row plus at least one data row, and the multiple-fees import option
        ' switched on.
        If alPastedArray.Count <= 1 Then Exit Sub
        If bmVALREREL10ImportMultipleFees = False Then Exit Sub
        Dim sEach As String
        sEach = ""
        Dim i, j As Integer
        i = 0
        ' Index 0 is also the first option, columns B-F, so these defaults stand whenever the
        ' prompt is skipped.
        imVALREREL10ImportMultipleFeesColumnNumber = 0 ' Not using multiple
        smVALREREL10ImportMultipleFeesTheirColumnHeaders = "Deferral = Net of Columns B) " + smVALREREL80FaceValue + ",  F) " + smVALREREL80BookValue
        ' Slots 1 to 10 receive the ledger headings of the five column pairs. Slot 0 is not filled
        ' here.
        ReDim smVALREREL10GeneralLedgerColumnHeaderNames(10)
        Try
            Dim sEachRowArray() As String
            sEachRowArray = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text)
            ' Fewer than 16 fields keeps the defaults silently, and 16 to 30 fields warns and
            ' keeps them. The reads below go up to field 30, so they need a UBound of at least 30.
            If UBound(sEachRowArray) < 15 Then
                sEach = ""
                Exit Sub
            End If
            If UBound(sEachRowArray) < 30 Then
                sEach = smFeed
                sEach = sEach + "Caution:" + smFeed
                sEach = sEach + "The system is expecting at least 30 columns (A thru AE) to be imported." + smFeed
                ' Columns are counted as UBound + 1. For example, UBound 24 is reported as 25
                ' columns.
                sEach = sEach + "     Only " + (UBound(sEachRowArray) + 1).ToString + " columns were found in the first worksheet." + smFeed
                sEach = sEach + "     (Were any columns closed?  Excel omits a closed column from import.)" + smFeed
                sEach = sEach + smFeed
                sEach = sEach + "As such, the system will default to and report:" + smFeed
                sEach = sEach + smVALREREL10ImportMultipleFeesTheirColumnHeaders + smFeed
                sEach = sEach + smFeed
                qsubOK(sEach, "Insufficient columns were imported")
                sEach = ""
                Exit Sub
            End If
            i = 0
            Dim iPlace As Integer
            iPlace = 0
            ' Each fee set's label comes from its first field: 5, 15, 19, 23 and 27, zero-based,
            ' which are columns F, P, T, X and AB.
            ReDim smVALREREL10ColumnHeadersPTX(5)
            Try
                For i = 1 To 5
                    Select Case i
                        Case 1
                            iPlace = 5
                        Case 2
                            iPlace = 15
                        Case 3
                            iPlace = 19
                        Case 4
                            iPlace = 23
                        Case 5
                            iPlace = 27
                    End Select


                    smVALREREL10ColumnHeadersPTX(i) = "Fee " + i.ToString
                    Try
                        Dim sHold As String
                        sHold = Trim(sEachRowArray(iPlace))
                        Dim bUseDefault As Boolean
                        bUseDefault = True
                        ' The Len check guards Substring(0, 4). A heading that still starts with
                        ' "Fee " keeps the label "Fee n". Any other heading replaces it, a blank
                        ' one included: "Origination" gives "Origination" and "" gives "".
                        If Len(sHold) > 3 Then
                            If UCase(sHold.Substring(0, 4)) = "FEE " Then bUseDefault = False
                        End If
                        If bUseDefault = True Then
                            ' On the master sheet the first set is always labelled "FV -
                            ' Proceeds", whatever its heading.
                            If bImportFileIsEltaLioMasterSheet = True And i = 1 Then
                                sHold = "FV - Proceeds"
                            End If
                            smVALREREL10ColumnHeadersPTX(i) = sHold
                        End If
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception

            End Try
            Try
                ' The ledger headings sit two and three fields after each fee label: a label at n
                ' gives headings at n+2 and n+3. For example, 15 gives 17 and 18, and 27 gives 29
                ' and 30.
                For i = 1 To 10
                    Select Case i
                        Case 1
                            iPlace = 7
                        Case 2
                            iPlace = 8
                        Case 3
                            iPlace = 17
                        Case 4
                            iPlace = 18
                        Case 5
                            iPlace = 21
                        Case 6
                            iPlace = 22
                        Case 7
                            iPlace = 25
                        Case 8
                            iPlace = 26
                        Case 9
                            iPlace = 29
                        Case 10
                            iPlace = 30
                    End Select
                    smVALREREL10GeneralLedgerColumnHeaderNames(i) = Trim(sEachRowArray(iPlace))
                Next
            Catch ex As Exception

            End Try
            ' Options are added in order, so option i sits at zero-based index i - 1, and the
            ' index returned by the dialog reads straight back from this list.
            alFormOptionArray = New ArrayList
            Dim sOption(6) As String
            i = 0
            For i = 1 To 6
                iPlace = 0
                Dim sColumnRange As String
                sColumnRange = ""
                Select Case i
                    Case 1
                        iPlace = 5
                        sColumnRange = "Columns B-F "
                    Case 2
                        iPlace = 15
                        sColumnRange = "Columns P-Q "
                    Case 3
                        iPlace = 19
                        sColumnRange = "Columns T-U "
                    Case 4
                        iPlace = 23
                        sColumnRange = "Columns X-Y "
                    Case 5
                        iPlace = 27
                        sColumnRange = "Columns AB-AC "
                    Case 6
                End Select
                If i = 6 Then
                    sOption(i) = "ALL fees.  Create multiple records, one for each fee"
                Else
                    ' This is always true once the 31-field check has passed, since the largest
                    ' iPlace + 1 is 28.
                    If UBound(sEachRowArray) > iPlace + 1 Then
                        ' A blank heading is still offered as an option, with a warning text in
                        ' place of the deferral description.
                        If Trim(sEachRowArray(iPlace)) = "" Then
                            sOption(i) = "Caution:  Column " + sColumnRange + " header on Row 1 is a blank value, indicating this set of columns is not in use"
                        Else
                            sOption(i) = "Deferral = " + Trim(sEachRowArray(iPlace)) + ":  Net of " + sColumnRange
                            ' On the master sheet the text drops the column range and quotes, and
                            ' the first set is fixed as face value minus proceeds.
                            If bImportFileIsEltaLioMasterSheet = True Then
                                sOption(i) = "Deferral = " + Trim(sEachRowArray(iPlace).Replace(cmCharQuote, ""))
                                If i = 1 Then
                                    sOption(i) = "Deferral = Face Value - Proceeds"
                                End If
                            End If
                        End If
                    End If
                End If
                alFormOptionArray.Add(sOption(i))
            Next
            If bImportFileIsEltaLioMasterSheet = False Then
                sEach = smFeed + "Please select which set of fee columns to amortize." + smFeed
                sEach = sEach + "     If both columns in a set contain values, the system will subtract one from the other and amortize the net result as either income or expense." + smFeed
                sEach = sEach + smFeed
                sEach = sEach + "Fee column headings on row 1 in the worksheet can be changed to descriptions more meaningful to your operation, bearing in mind the first column in a set will be considered income and the second column expense." + smFeed
                sEach = sEach + smFeed
                sEach = sEach + "Column F, P, T, X and AB headings become each fee description." + smFeed

            Else
                sEach = smFeed + "Please select which fee to amortize." + smFeed
                sEach = sEach + "     When doing the Investor Report, ""All fees"" should be selected." + smFeed
            End If
            sEach = sEach + smFeed
            sEach = sEach + "ALL fees:  The system will create multiple records, one for each net fee amount.  Doing so allows all fees to be included in monthly accounting and reporting at the same time." + smFeed
            sEach = sEach + smFeed
            ' Two more cmChar-separated fields follow the prompt text and are passed to
            ' qfunOptionBox with it.
            sEach = sEach & cmChar
            sEach = sEach & "Fee columns" & cmChar
            sEach = sEach & "1000"
            If alFormOptionArray.Count > 0 Then
                Dim sHold As String
                ' "C" is returned on cancel. Otherwise the chosen zero-based index comes back in
                ' smHelpDescription.
                sHold = ModForm.qfunOptionBox(Me, sEach, "Amortize which fees", "C", "C", "", True)
                Me.Refresh()
                ' On cancel, index 0 is forced, the progress bar is flagged to cancel, and the
                ' error cancellation box is suppressed.
                If sHold = "C" Then
                    smHelpDescription = "0"  'Should still be ""
                    bmCancelPBar = True
                    bShowImportErrorCancellationBox = False
                End If
                ' Picking "Columns P-Q" gives index 1. Picking "ALL fees" gives 5, which turns on
                ' one record per fee. A non-numeric reply makes CInt throw, and the catch leaves
                ' the defaults set above.
                imVALREREL10ImportMultipleFeesColumnNumber = CInt(smHelpDescription)
                smVALREREL10ImportMultipleFeesTheirColumnHeaders = alFormOptionArray(imVALREREL10ImportMultipleFeesColumnNumber)
                If imVALREREL10ImportMultipleFeesColumnNumber = 5 Then bmVALREREL10CreateMultipleRecordsForMultipleFees = True
            End If
        Catch ex As Exception

        Finally
            ' Cleared whatever the outcome, so the next dialog starts with no leftover options or
            ' reply.
            alFormOptionArray = New ArrayList
            smHelpDescription = ""
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when there is nothing to paste: no paste was made, or the data came from a file
    ''' import. Otherwise it saves clipboard text to smUSCcopyfile and reads that file back into
    ''' alPastedArray. When the clipboard holds no text or the save fails, it returns False and adds
    ''' a message to sRTB2.
    ''' </summary>
    Private Function pfunPasteData() As Boolean


        If bTheyPasted = False Then Return True

        If bTheFileWasImported = True Then Return True

        ' State from an earlier paste is discarded before the clipboard is read.
        alExcelFileNamesAndSheets = New ArrayList
        bThisIsSecondPass = False
        alPastedArray = New ArrayList


        Dim sHold As String
        Dim bLocalDoStandard As Boolean
        bLocalDoStandard = True

        Dim iCountClipboardFormats As Integer
        ' Runs exactly once.
        For iCountClipboardFormats = 1 To 1
            sHold = ""

            Try
                Dim iData As IDataObject
                iData = Clipboard.GetDataObject()

                ' Non-text clipboard content, or an exception while reading the clipboard, stops
                ' the paste and keeps the reason in sHold.
                If iData.GetDataPresent(DataFormats.Text) = False Then
                    sHold = "Clipboard contains other than text data." + smFeed
                    sHold = sHold + "(one Clipboard serves ALL copy functions)" + smFeed
                    bLocalDoStandard = False
                End If
            Catch ex As Exception
                sHold = ex.Message + smFeed
                bLocalDoStandard = False
            End Try

            If bLocalDoStandard = True Then
                ' The save's own result decides the return value. On success the file is read back
                ' at once and the function returns True.
                bLocalDoStandard = modDatafunGetClipboardAndSaveToPasteFile(smUSCcopyfile)
                If bLocalDoStandard = True Then
                    alPastedArray = modDataFunReadAnyFile(smUSCcopyfile, "Importing data")
                    Return bLocalDoStandard
                End If
            End If

            If bLocalDoStandard = True Then
                Dim iData As IDataObject
                iData = Clipboard.GetDataObject()
                Try
                    Dim oWrite As System.IO.StreamWriter
                    oWrite = System.IO.File.CreateText(modDataFunGetUserFolder(smUSCcopyfile, False))
                    oWrite.Write(CStr(iData.GetData(DataFormats.StringFormat)))
                    oWrite.Flush()
                    oWrite.Close()
                    alPastedArray = modDataFunReadAnyFile(smUSCcopyfile, "Pasted date")

                Catch ex As Exception
                    bLocalDoStandard = False
                    Dim sReturnError As String
                    sReturnError = Err.Description + smFeed + ex.ToString + smFeed

                    Dim sError As String
                    sError = "Problem pasting clipboard data to disk." + smFeed + smFeed
                    sError = sError + "File: " + smUSCcopyfile + smFeed + smFeed + sReturnError + smFeed
                    ModForm.qsubFileError(sError)
                End Try
                qsubDoing(False, "")
            Else
                alPastedArray = New ArrayList
                sHold = sHold & smFeed & "Please copy data and paste again." & smFeed
                sRTB2 += sHold
                qsubDoing(False, "")
                Me.Refresh()


            End If
        Next
        ' Makes sure the busy panel is hidden before returning.
        If ModForm.qPanelDoing.Visible = True Then qsubDoing(False, "")
        Return bLocalDoStandard
    End Function
    ''' <summary>
    ''' Copies the form controls into samRecord slots 2, 3, 4 and 6, storing each check as "T" or
    ''' "F", then writes the packed record as the only line of the presets file.
    ''' </summary>
    Private Sub psubSaveInputData()
        samRecord(2) = TboxCopyRow.Text
        If RB1.Checked = True Then
            samRecord(3) = "T"
        Else
            samRecord(3) = "F"
        End If
        If RB8.Checked = True Then
            samRecord(4) = "T"
        Else
            samRecord(4) = "F"
        End If

        If CBReconDisplay.Checked = True Then
            samRecord(6) = "T"
        Else
            samRecord(6) = "F"
        End If


        Dim alOutput As New ArrayList
        alOutput.Add(modPack())
        Call modDatasubSaveAnyFileNew(smVALRERELPresets, "Input Data", alOutput, True)
    End Sub

    ''' <summary>
    ''' The two report handlers differ only in the bIncludeDetail value they set before calling the
    ''' shared start routine.
    ''' </summary>
    Private Sub psubNerEraInvestorReportWithDetail_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        bIncludeDetail = True
        psubEltaLioBeginReport()
    End Sub
    Private Sub psubNerEraInvestorReportTotalsOnly_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        bIncludeDetail = False
        psubEltaLioBeginReport()
    End Sub
    ''' <summary>
    ''' Validates the imported fee choice, lets the user pick investors, and hands the report to a
    ''' background thread with a progress bar.
    ''' </summary>
    Private Sub psubEltaLioBeginReport()
        Dim sEach As String
        sEach = smFeed
        ' Stops only when both investor lists are empty. Entries in either list are enough to
        ' continue.
        If alVALREREL80InvestorSam.Count = 0 And alVALREREL80InvestorRenewals.Count = 0 Then
            sEach = smFeed
            sEach = sEach + "Investor reporting file is empty." + smFeed + smFeed
            qsubOK(sEach, "Empty file")
            Me.Refresh()
            Exit Sub
        End If

        ' Options 1 to 4 (columns P-Q through AB-AC) net other fees instead of proceeds, so the
        ' report is refused for them.
        Select Case imVALREREL10ImportMultipleFeesColumnNumber
            Case 1, 2, 3, 4
                sEach = smFeed
                sEach = sEach & cmRed & cmBold & "Caution:" + smFeed
                ' The +1 maps the zero-based option back to smVALREREL10ColumnHeadersPTX, which is
                ' filled from 1 to 5. Option 1 shows header 2, the field-15 (column P) heading.
                sEach = sEach + "Imported fees are for " + smVALREREL10ColumnHeadersPTX(imVALREREL10ImportMultipleFeesColumnNumber + 1) + smFeed
                sEach = sEach + "     Net proceeds on the report is calculated using those fees, NOT Proceeds." + smFeed
                sEach = sEach + "The report will NOT be correct." + smFeed
                sEach = sEach + smFeed
                sEach = sEach + "Please import ""Deferral = Proceeds"" or ""all fees"" and try again." + smFeed
                sEach = sEach + smFeed
                qsubOK(sEach, "Report can not be run")
                Exit Sub
            Case 5
                sEach = smFeed
                sEach = sEach + smFeed
                sEach = sEach + "This report can not be run when importing all fees." + smFeed
                sEach = sEach + smFeed
                sEach = sEach + "Please import ""Deferral = Proceeds"" and try again."
                sEach = sEach + smFeed
        End Select
        Dim alBadDebt As New ArrayList
        Dim sBadDebt As String
        sBadDebt = "0.00"
        Dim sManagementFee As String
        sManagementFee = "5"
        Dim sReportPeriod As String 'how many months to next 1st of the year, or 12 if that is month
        sReportPeriod = "12"

        Dim sBadDebtFileName As String
        sBadDebtFileName = "FileBadDebt.txt"
        alBadDebt = modDataFunReadAnyFileNew(sBadDebtFileName, "Getting debt %")

        If alBadDebt.Count > 0 Then
            Try
                Dim sItems() As String
                sItems = Split(alBadDebt(0), "/", -1, CompareMethod.Text)
                sBadDebt = sItems(0)
                If UBound(sItems) > 0 Then
                    sManagementFee = sItems(1)
                    If UBound(sItems) > 1 Then
                        sReportPeriod = sItems(2)
                    End If
                End If
            Catch ex As Exception

            End Try
        End If

        ' The report period comes from iSecondPeriodMonths, with zero replaced by 1 so the period
        ' is never zero.
        dVALREREL80InvestorReportPeriod = iSecondPeriodMonths
        If dVALREREL80InvestorReportPeriod = 0 Then dVALREREL80InvestorReportPeriod = 1

        ' Both rates start at zero for each run.
        dusc80InvestorManagementFee = 0
        dusc80InvestorBadDebtRatio = 0

        sInvestorNumberString = "" 'default for havg a separate report for each investor
        sEach = ""
        smHelpDescription = ""
        ' pfunGetInvestorsForReport builds the option text for the multi-choice ("M") dialog. The
        ' selection comes back through smHelpDescription, which is cleared just before.
        sEach = pfunGetInvestorsForReport()
        Dim sHold As String
        sHold = ModForm.qfunOptionBox(Me, sEach, "Report Selection", "M", "C", "", True)
        Me.Refresh()
        If sHold <> "C" Then
            sInvestorNumberString = smHelpDescription
            ' A selection whose text contains "6" anywhere is replaced by "6" alone.
            If InStr(sInvestorNumberString, "6") > 0 Then
                sInvestorNumberString = "6"
            End If
            ' The report runs on oThread through psubThreadForInvestorReport. qsubPBarStartoThread
            ' receives the form and the progress title.
            oThread = New System.Threading.Thread(AddressOf psubThreadForInvestorReport)
            qsubPBarStartoThread(Me, "Investor Report")
        End If
        ' Reset after the dialog, whether it was cancelled or the report was handed to the thread.
        bmCancelPBar = False
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Thread body: it opens the progress bar, runs the report worker, and closes the bar. imError
    ''' ends at 0 on both the success and failure paths.
    ''' </summary>
    Private Sub psubThreadForInvestorReport()
        Try
            ' Lets the user cancel from the progress bar while the report runs.
            bmAllowPBarToCancel = True
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False 'allow business Review print to continue

            psubThreadForInvestorReportSub()

            qsubPBarEndoThread()
        Catch ex As Exception
            ' On failure the print flag is set, the error goes to qsubThreadExError, and the bar
            ' is flagged as cancelled before leaving.
            bmFormReportViewCanPrint = True
            qsubThreadExError(ex.Message, ex.ToString)
            imError = 0
            bmCancelPBar = True
            Exit Sub
        End Try
        imError = 0
    End Sub

End Class
