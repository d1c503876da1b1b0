' Validates the Report Options screen, walks the user through a chain of confirmation and
' display-option dialogs, then runs the chosen report stream on a worker thread and shows, graphs,
' exports or closes afterward. psubF4 first clears shared report state. It then runs a series of
' checks, each of which lets processing continue only while imError stays 0; a nonzero value sends
' control to the final Else branch, which refocuses the input that failed. The main work sits
' inside a single-pass For loop, so any Cancel answer can Exit For straight to the EndOfReports
' cleanup. Choices made on a first run are copied into the b2 and 07Sep fields so that a rerun
' (bmIamRerunningaReport) can skip the dialogs and reuse them.
Imports System.IO
Imports System.Threading
Imports System.Drawing.Printing

Partial Public Class FormReport
    Inherits MasterForm

    ''' <summary>
    ''' Entry point for running a report. It gets its result by validating inputs, collecting
    ''' options into form and module flags, starting psubThreadDoReports, and then handling the
    ''' viewer, clipboard, graph and "run again" steps in that order. When bmIamRerunningaReport is
    ''' True, the option dialogs are skipped and the earlier answers are restored from the b2
    ''' copies.
    ''' </summary>
    Private Sub psubF4()
        ' Per-run collections and formatting strings are recreated empty here, so rows, recaps,
        ' errors and column colors from a previous report cannot carry into this one. Several of
        ' them live in moddata, ModFormatExcel and ModListView, so they are reset here as well as
        ' on the form.
        alHistoryFirstDateIDs = New ArrayList
        alHistoryFirstDateDates = New ArrayList
        salpageRecaps = New ArrayList
        alMLVRecaps = New ArrayList
        alFASBErrors = New ArrayList
        iHistoryReconFiscalYearBeginMonth = 0
        bHistoryReconExcludesRecordsWithZeroBeginningBalance = False
        moddata.sAlvoniaIntercompanyReruns = New ArrayList
        moddata.sAlvoniaAllIntercompanyNames = New ArrayList
        bDoQuarterlyReconColumns = False
        moddata.iAlvoniaFileNumber = 0
        ModFormatExcel.smPopulateExcelWithColorColumnFormats = ""
        ModFormatExcel.smPopulateExcelWithColumnColors = ""
        ModFormatExcel.smPopulateExcelWithHeaderColors = ""
        moddata.bmFormReportViewCanPrint = True
        ' ReDim without Preserve discards the old matrix, leaving sMTX with two empty slots,
        ' indexes 0 and 1.
        ReDim sMTX(1)
        moddata.smReportViewBigTitle = ""

        ' On a first run, the current audit-recap flag and report stream are remembered so that
        ' EndOfReports can put them back. On a rerun, a stream that was rewritten by the "Each
        ' History file" choice is applied again, and the History-exists warning state saved during
        ' the first run is restored.
        If Not bmIamRerunningaReport Then
            bHistoryExistsWarningWasDisplayed = False
            b07SepOriginalbAuditRecap = bAuditRecap
            s07SepOriginalReportStream = samReports(0, 2)
        Else
            If b07SepTheyChoseAuditRecap Then
                samReports(0, 2) = s07SepModifiedReportStream
            End If
            bHistoryExistsWarningWasDisplayed = b2HistoryExistsWarningWasDisplayed
        End If

        ' ReDim zero-fills the totals, giving 8 by 7 cells because VB bounds are inclusive; iSubs
        ' likewise gets imMaxSubtotals + 1 zeroed slots.
        ReDim dAuditReconTotals(7, 6)

        ReDim iSubs(moddata.imMaxSubtotals)

        bFXQMySubtotalsUseFXQDisp = False

        bmMySubtotalsSplitField2 = False

        ModListView.alGraph = New ArrayList
        ModListView.bmDoTheGraph = False
        ModListView.imGraphMultipleMonths = 0
        ModListView.imRVWidthReportNumber = 0

        bmOkayToEditAReportRecord = False
        imOkayToEditIDColumn = 0

        bmEditingAReportRecord = False
        smEditingAReportID = ""

        ' Keeps the detail flag as it was before report 97's subtotal parsing below can set
        ' bmReportDetail to False or True.
        bIWasbmReportDetail = bmReportDetail
        Dim sError As String = ""
        lblError.Visible = False
        ' These helpers commit the field and box edits, and psubTestTag sets imError. A nonzero
        ' imError is later used as an index into balBoxes to focus the box that failed, and it is
        ' also copied into iTbox here.
        psubHelpdouse()
        psubLeaveFields()
        lboxFields.SelectedIndex = -1
        psubleaveBoxes()
        psubTestTag()
        If imError > 0 Then
            iTbox = imError
        End If

        ' The date test runs only when no box failed, so imError is 0 at this point. If creation
        ' is not allowed, (0 * 2) - 1 gives -1, a nonzero value that blocks every later imError =
        ' 0 gate.
        If imError = 0 Then
            psubTestDates()
            If Not bOkayToCreate Then
                imError = (imError * 2) - 1
            End If
        End If

        If imError = 0 Then
            ' A whitespace-only subtotal entry is normalised to "" before validation. Any nonzero
            ' result from modfunTHRIFTYTestMySubtotalValues is collapsed to 999, which the Else
            ' branch at the end recognises and uses to focus TBoxMySubtotals instead of a balBoxes
            ' entry.
            If bmMySubtotals Then
                If Trim(TBoxMySubtotals.Text) = "" Then
                    TBoxMySubtotals.Text = ""
                End If

                imError = modfunTHRIFTYTestMySubtotalValues(Me, TBoxMySubtotals.Text, "")

                If imError <> 0 Then
                    imError = 999
                End If
            End If
        End If

        If imError = 0 Then
            If Not bEOM Then
                ' Outside EOM, a Begin Date filter is considered set when either bound in
                ' saDates(2, 1..2) differs from its literal. The warning is shown only if field 30
                ' (ID Number) has no filter value yet.
                If (saDates(2, 1) <> "00000000") Or (saDates(2, 2) <> "21991231") Then
                    If Trim(saFValues(30)) = "" Then
                        sError = smFeed
                        sError = sError & cmBold & "About Begin Dates ...." & smFeed
                        sError = sError & smFeed
                        sError = sError & "A Begin Date filter has been selected." & smFeed
                        sError = sError & "If all records have a Begin Date equal to the month in which they were added to the system, click ""R"" to Run the report now." & smFeed
                        sError = sError & smFeed
                        sError = sError & "If any records have a Begin Date earlier than the month in which they were added to the system, such as" & smFeed
                        sError = sError & "a Begin Date of a previous month for which an Alternate Begin Date or Take Prior Thru Date should have been entered," & smFeed
                        sError = sError & "or records were added with a future Begin Date, the system may be unable to include them within a Begin Date filter." & smFeed
                        sError = sError & "To determine which records you want to include:" & smFeed
                        sError = sError & "     Click ""U"".  The system will delete the Begin Date Filters and return to Report Options screen where you can" & smFeed
                        sError = sError & "     Click Field Filter ""30  ID Number""." & smFeed
                        sError = sError & "     Click ""Select a value,  F7""." & smFeed
                        sError = sError & "          A list of all records will appear." & smFeed
                        sError = sError & "          Sort the list by clicking column ""ID Number""." & smFeed
                        sError = sError & "     Click the ID number matching the first record added during the desired month and" & smFeed
                        sError = sError & "          Select a range of ID numbers or" & smFeed
                        sError = sError & "          Select that ID number and when it appears in the filter box, append: ""-999999""" & smFeed
                        sError = sError & "          Ex:  657-999999 will select all ID Numbers from 657 through the highest ID number." & smFeed
                        sError = sError & smFeed
                        sError = sError & "U = Use ID numbers." & smFeed
                        sError = sError & "R = Run the report using current filters." & smFeed
                        sError = sError & "C = Cancel the report" & smFeed
                        sError = sError & smFeed

                        ' The buttons show U and R, but the code receives Y and N. Y (U) clears
                        ' both Begin Date boxes and saDates bounds and stops with imError 1 so the
                        ' user can add an ID filter instead. C cancels. N (R) falls through and
                        ' the report runs with the current filters.
                        Dim sClicked As String = qfunMsgBox(sError & qfunPadForBiggerMsgBox(500), "Begin Date Filter", "YNC-U-R", "Y", "")
                        If sClicked = "C" Then
                            imError = 1
                        End If
                        If sClicked = "Y" Then
                            tboxAcqFrom.Text = "Any Date"
                            tboxAcqThru.Text = "Any Date"
                            saDates(2, 1) = ""
                            saDates(2, 2) = ""
                            imError = 1
                        End If
                    End If
                End If
            End If
        End If

        ' An audit recap needs a History file for the Calculate From month. This test is not gated
        ' on imError, so it can add a second error. The extra hint appears only for monthly recon
        ' when From is not earlier than the current month.
        If bAuditRecap Then
            If File.Exists(modDataFunFullHistoryFilePath("H", tboxCalcFrom.Text)) = False Then
                sError = smFeed
                sError = sError & "Please select a Calculate From month that has a History File." & smFeed
                If bHistoryReconIsMonthly Then
                    If modDateYYMM(tboxCalcFrom.Text) >= modDateYYMM(smDate) Then
                        sError = sError & smFeed
                        sError = sError & "You might want to change the From month to a previous month and" & smFeed
                        sError = sError & "set Through month to the desired month." & smFeed
                    End If
                End If
                qfunMsgBox(sError, "History File required for From month", "O", "O", "1")
                imError = 1
            End If
        End If

        ' Applies only to EOM runs that create history for the current month. The day is taken
        ' from characters 3 to 4 of smDate, the same MM/DD/YYYY layout that other Substring calls
        ' here use for the month (0, 2) and year (6, 4). A day part of 14 is below 21, so the
        ' caution appears; C stops the run.
        If imError = 0 Then
            If bEOM Then
                If bmCreateHistory Then
                    If modDateYYMM(tboxCalcFrom.Text) = modDateYYMM(smDate) Then
                        If CInt(smDate.Substring(3, 2)) < 21 Then
                            sError = smFeed
                            sError = sError & cmBold & "Monthly Posting Caution" & smFeed
                            sError = sError & smFeed
                            sError = sError & "Monthly Posting is typically run near the end of the month or during the first few days of the following month." & smFeed
                            sError = sError & "Today's date is less than the 21st.  Perhaps this report was selected in error." & smFeed
                            sError = sError & smFeed
                            sError = sError & "Are you sure you want to run Monthly Posting and create a History File?"
                            sError = sError & smFeed

                            Dim sClicked As String = qfunMsgBox(sError & qfunPadForBiggerMsgBox(200), "Run Monthly Posting this early in the month?",
                                                               "YC", "C", "1")
                            If sClicked = "C" Then
                                imError = 1

                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' This check is not limited to EOM. It fires when a History file already exists for a From
        ' month that is not later than the current month while RB1 is checked. The reply sets RB1
        ' and RB2 directly: Y (H) checks RB2, N (M) checks RB1, and C stops the run.
        If imError = 0 Then
            If bmCreateHistory Then
                If bReportShouldUseAHistoryFile Then
                    If modDateYYMM(tboxCalcFrom.Text) <= modDateYYMM(smDate) Then
                        If RB1.Checked Then
                            ' The month comes from modFunGetAlphaFullMonth and the year from
                            ' characters 6 to 9 of the box text, forming the "Month, Year" label
                            ' used in every line of the message.
                            Dim sMonthYear As String = modFunGetAlphaFullMonth(tboxCalcFrom.Text) & ", " & tboxCalcFrom.Text.Substring(6, 4)
                            If File.Exists(modDataFunFullHistoryFilePath("H", tboxCalcFrom.Text)) Then
                                sError = smFeed
                                sError = sError & cmBold & "Just a reminder ...." & smFeed
                                sError = sError & smFeed
                                sError = sError & "A History File exists for the Calculate From month: " & sMonthYear & " and" & smFeed
                                sError = sError & "the ""Master File"" button is selected." & smFeed
                                sError = sError & "Records from the Master File will be reported, which may or may not be the same as records in the History File." & smFeed
                                sError = sError & "     Records in the History File consist of Master File records as of Monthly Posting for " & sMonthYear & "." & smFeed
                                sError = sError & "     Records in the History File may have been deleted after Monthly Posting for " & sMonthYear & "." & smFeed
                                sError = sError & "     Records in the Master File may have been added after Monthly Posting for " & sMonthYear & " Or edited." & smFeed
                                sError = sError & smFeed
                                ' Wording depends on whether From is the current month. For an
                                ' older From month, the extra lines about spanned months appear
                                ' only when From and Thru differ.
                                If modDateYYMM(tboxCalcFrom.Text) = modDateYYMM(smDate) Then
                                    sError = sError & "In this case, both files are the current calendar month yet may contain different records, in which case you might want to" & smFeed
                                    sError = sError & "use the Master File in the event changes have been made since Monthly Posting.  You want to see those changes before running another Monthly Posting." & smFeed
                                    sError = sError & "(to view only records added this month, use Begin Date From and Through filters for " & sMonthYear & ")" & smFeed
                                Else
                                    sError = sError & "When going ""back"" in time, reporting should generally consist of History File records ""as of"" the From date." & smFeed
                                    If modDateYYMM(tboxCalcFrom.Text) <> modDateYYMM(tboxCalcThru.Text) Then
                                        sError = sError & modAmoType & " calculations for the period will be based on the History File records for " & sMonthYear & " only." & smFeed
                                        sError = sError & "To view actual Month by Month calculations for each History File month, run ""History Audit - Posting Activity""." & smFeed
                                    End If
                                End If
                                sError = sError & smFeed
                                sError = sError & "H = History file records should be used." & smFeed
                                sError = sError & "M = Master File records should be used." & smFeed
                                sError = sError & "C = Cancel and return to Report Options screen." & smFeed
                                sError = sError & smFeed

                                Dim sClicked As String = qfunMsgBox(sError & qfunPadForBiggerMsgBox(300), "File selection",
                                                        "YNC-H-M", "Y", "")

                                If sClicked = "C" Then
                                    imError = 1
                                End If

                                If sClicked = "Y" Then
                                    RB1.Checked = False
                                    RB2.Checked = True
                                End If

                                If sClicked = "N" Then
                                    RB1.Checked = True
                                    RB2.Checked = False
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Monthly history recon compares consecutive months, so a From and Thru in the same YYMM
        ' is rejected with imError 1.
        If imError = 0 Then
            If bHistoryReconIsMonthly Then
                If modDateYYMM(tboxCalcFrom.Text) = modDateYYMM(tboxCalcThru.Text) Then
                    sError = smFeed
                    sError = sError & "Report period must span at least 2 months." & smFeed
                    qfunMsgBox(sError, "Recon period", "O", "O", "1")
                    imError = 1
                End If
            End If
        End If

        ' Output-shape flags are reset before the option dialogs below set them; on a rerun they
        ' are overwritten again from the b2 copies.
        If imError = 0 Then
            bmReverseJournal = False
            If CBRP.Checked Then
                bmReverseJournal = True
            End If
            bIsOutputMatrix = False
            bIsOutputMatrixOneLine = False
            bIsOutputMatrixBookValues = False
            iMatrixCounter = 0
            bFinalMonthWasCalculated = True
            bAuditRecapWasTrue = False
            bAuditRecapDetail = False
            ' For report 97, tboxReportName holds up to three two-digit field numbers used as
            ' subtotal levels, and bmReportDetail becomes True only if at least one of them is
            ' nonzero. A blank or "0" entry becomes "00", meaning no subtotals.
            If imReportNumber = 97 Then
                bmReportDetail = False
                Dim sTest As String = Trim(tboxReportName.Text)
                Dim iTest As Integer
                Dim iSubCount As Integer = 0
                isubtotals(1) = 0
                isubtotals(2) = 0
                isubtotals(3) = 0
                If sTest = "" Or sTest = "0" Then
                    sTest = "00"
                    tboxReportName.Text = sTest
                End If
                ' The assignment relies on implicit String to Integer conversion, so any
                ' non-numeric text throws and is turned into imError 1.
                Try
                    iTest = sTest
                Catch
                    imError = 1
                End Try
                If imError = 0 Then
                    ' Only lengths 2, 4 and 6 are accepted. For example, "0910" gives
                    ' isubtotals(1) = 9 and isubtotals(2) = 10. "091" has length 3 and fails.
                    If Len(sTest) = 2 Or Len(sTest) = 4 Or Len(sTest) = 6 Then
                        For Subtotals As Integer = 0 To Len(sTest) - 1 Step 2
                            Try
                                iTest = sTest.Substring(Subtotals, 2)
                            Catch
                                imError = 1
                                Exit For
                            End Try
                            ' Each pair must be between 0 and imMaxFields, and a nonzero field
                            ' must have a nonzero iaFLen entry; otherwise the entry is rejected.
                            If iTest < 0 Or iTest > imMaxFields Then
                                imError = 1
                                Exit For
                            End If
                            If iTest > 0 And iaFLen(iTest) = 0 Then
                                imError = 1
                                Exit For
                            End If
                            iSubCount = iSubCount + 1
                            isubtotals(iSubCount) = iTest
                            If iTest > 0 Then
                                bmReportDetail = True
                            End If

                            ' A "00" pair ends the list. In "000910", isubtotals(1) becomes 0 and
                            ' the later pairs are never read.
                            If iTest = 0 Then
                                Exit For
                            End If
                        Next
                    Else
                        imError = 1
                    End If
                End If

                ' Every parse failure is reported with the same message and then converted to 13,
                ' which the final Else branch uses as the balBoxes index to focus.
                If imError <> 0 Then
                    sError = "Invalid two digit Field number for Subtotal: " & tboxReportName.Text

                    qfunMsgBox(sError, "Invalid Subtotal", "K", "K", "1")
                    imError = 13
                End If
            End If
        End If
        ' The allocation GL choice is copied here and restored after the thread has run, so the
        ' next run starts from the value held before the reports ran.
        Dim sSWhichGLtoAllocateAndExpandSaveToRerun As String = sWhichGLtoAllocateAndExpand
        If imError = 0 Then
            If bEOM Then
                psubSaveNotes()
            End If

            If smAPPU = "U02" And Not bEOM Then
                psubU02FutureDates(False)
            End If
            ' This loop runs exactly once. It exists so that every Cancel below can use Exit For
            ' to jump past the rest of the report run to the EndOfReports cleanup.
            For iSub As Integer = 0 To 0
                Dim sDisposeWarningMessage As String
                ' For FXQ with My Subtotals and a Disposal Through date other than its default
                ' text, the user picks the report layout. N (D) sets bFXQMySubtotalsUseFXQDisp, Y
                ' (T) leaves the trial-balance layout, and C abandons the run.
                If smAPPU = "FXQ" Then
                    If bmMySubtotals Then
                        If tboxDisposedThru.Text <> "01/01/1901" Then
                            sError = "The Disposal Through Date filter indicates you are reporting on disposed records." & smFeed
                            sError = sError & "If so, an option exists with respect to which report can be used to display selected records." & smFeed
                            sError = sError & smFeed
                            sError = sError & "T = Trial Balance format, no disposal fields" & smFeed
                            sError = sError & "D = Disposal Report format with disposal fields" & smFeed
                            sError = sError & smFeed
                            sDisposeWarningMessage = qfunMsgBox(sError,
                                                                "Which report format?",
                                                                    "YNC-T-D", "Y", "")

                            If sDisposeWarningMessage = "C" Then
                                Exit For
                            End If
                            If sDisposeWarningMessage = "N" Then
                                bFXQMySubtotalsUseFXQDisp = True
                            End If
                        End If
                    End If
                End If
                ' This informational note appears only when bShortFile is set for report 1 on a
                ' first, non-printer run of PPQ, DEQ or FXQ. The allocation paragraph is added
                ' only when bmAllocate is on.
                If bShortFile Then
                    If imReportNumber = 1 Then
                        If Not bmIamRerunningaReport Then
                            If Not bmReportPrinter Then
                                Select Case smAPPU
                                    Case "PPQ", "DEQ", "FXQ"
                                        sError = "Demo note ...." & smFeed
                                        sError = sError & "Monthly Posting consists of more than one report." & smFeed
                                        sError = sError & smFeed
                                        sError = sError & cmBold & "Trial Balance:" & smFeed
                                        sError = sError & "     Records will be sorted and grouped by general ledger accounts." & smFeed
                                        sError = sError & smFeed
                                        sError = sError & cmBold & "Journal Voucher:" & smFeed
                                        sError = sError & "     Postings can be subtotals or a single posting for each record." & smFeed
                                        sError = sError & smFeed
                                        sError = sError & cmBold & "General ledger posting file:" & smFeed
                                        sError = sError & "     Columns and formats for any upload layout are available." & smFeed
                                        If bmAllocate Then
                                            sError = sError & smFeed
                                            sError = sError & cmBold & "Allocating:" & smFeed
                                            sError = sError & "If any records are being allocated, two additional reports will be created following the Journal Voucher:" & smFeed
                                            sError = sError & "     Allocation report, showing percentages and distribution" & smFeed
                                            sError = sError & "     A second Journal Voucher reflecting allocation results which will constitute the general ledger posting file" & smFeed
                                            sError = sError & smFeed
                                        End If
                                        sError = sError & smFeed
                                        sError = sError & "After viewing a report, click ""Finished F4"" to continue." & smFeed
                                        sError = sError & smFeed
                                        qsubOK(sError & qfunPadForBiggerMsgBox(600), "Viewing a report stream")
                                End Select
                            End If
                        End If
                    End If
                End If

                Select Case smAPPU
                    Case "PPQ", "FXQ", "DEQ"
                        If bEOM Then
                            If bmCreateHistory Then
                                ' The Calculate From date is shifted by -1 in unit 1 and
                                ' reformatted as MM/DD/YYYY. Its year and month then build a
                                ' search key; for example, text starting "04/" with year YYYY
                                ' gives "YYYY04" followed by sqFileMaster.
                                Dim dTempDate As Date = modGetDate(tboxCalcFrom.Text, True)
                                dTempDate = modAddTime(dTempDate, -1, 1)
                                sError = ChangeDateToMDY(dTempDate)
                                Dim sMmm As String = sError.Substring(6, 4) + sError.Substring(0, 2) + sqFileMaster
                                Dim inn As Integer
                                Dim sHistoryFile As String = ""
                                ' The first alHistoryFiles entry containing the key, compared
                                ' case-insensitively, is used. If none matches, the verification
                                ' prompt is skipped entirely.
                                For inn = 0 To alHistoryFiles.Count - 1
                                    sError = alHistoryFiles(inn)
                                    If InStr(sError, sMmm, CompareMethod.Text) > 0 Then
                                        sHistoryFile = sError
                                        Exit For
                                    End If
                                Next inn
                                If sHistoryFile <> "" Then
                                    sError = smFeed
                                    sError = sError & cmBold & "Have new records and changes been verified?" & smFeed
                                    sError = sError & smFeed
                                    sError = sError & "Prior to running Monthly Posting, it is a good idea to verify new records and other changes which may have occurred during the current month will reconcile correctly." & smFeed
                                    sError = sError & smFeed
                                    sError = sError & "If you have not already done so, ""Cancel"" this report and exit the Report Options screen.  Then:" & smFeed
                                    sError = sError & "     Run report: ""History Audit Report: Posting activity for a range of months.  Reconciliation for each month.""" & smFeed
                                    sError = sError & "     Set Begin Month to: " & modfunMonthYearDateShort(ChangeDateToMDY(dTempDate)) & smFeed
                                    sError = sError & "     Set Through Month to: " & modfunMonthYearDateShort(tboxCalcFrom.Text) & smFeed
                                    sError = sError & "     Select ""Master File"" if asked." & smFeed
                                    sError = sError & "The system will compare records in last month's History File to records in the current Master File and provide any potential errors so they can be addressed prior to running Monthly Posting." & smFeed
                                    sError = sError & smFeed
                                    sError = sError & "Y = Run Monthly Posting" & smFeed
                                    sError = sError & "C = Cancel Monthly Posting" & smFeed
                                    sError = sError & smFeed
                                    Dim sClicked As String = qfunMsgBox(sError & qfunPadForBiggerMsgBox(250),
                                                    "First verify records are correct", "YC", "C", "")
                                    ' Cancelling here abandons Monthly Posting before any files
                                    ' are touched; Y continues.
                                    If sClicked = "C" Then
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                End Select

                ' When the history panel is hidden, RB1 is forced on, so later tests of RB2 cannot
                ' pick up a stale History choice.
                If Not PanelHistory.Visible Then
                    RB1.Checked = True
                Else
                    If bEOM Then
                        ' This runs only for EOM when a history file name is set, RB1 is checked
                        ' and this is not a rerun. Both warning flags are set so that a rerun
                        ' (restored at the top of the method) knows the warning was already shown.
                        If Trim(sHistoryFileName) <> "" Then
                            If RB1.Checked = True Then
                                If Not bmIamRerunningaReport Then
                                    bHistoryExistsWarningWasDisplayed = True
                                    b2HistoryExistsWarningWasDisplayed = True
                                    Dim sPostingMonth As String
                                    Dim sMonthRecon As String
                                    sPostingMonth = smYear & smDate.Substring(0, 2)
                                    sMonthRecon = tboxCalcFrom.Text.Substring(6, 4) & tboxCalcFrom.Text.Substring(0, 2)
                                    If sPostingMonth <> "AXOLOTL" Then
                                        sMonthRecon = modFunGetAlphaFullMonth(sMonthRecon.Substring(4, 2)) & ", " & sMonthRecon.Substring(0, 4)
                                        sError = cmBold & cmRed & "Caution:  " & cmSplit & cmBold & "A Monthly Posting History file for " & sMonthRecon & " already exists." & smFeed
                                        ' iElapsedTime is the modCalcTime gap in unit 1 between
                                        ' Calculate From and smDate, which the message reports as
                                        ' months. A gap of 0 adds no warning, 1 adds the first
                                        ' warning, and 3 adds both, the second naming 3.
                                        Dim iElapsedTime As Long = modCalcTime(modGetDate(tboxCalcFrom.Text, True), modGetDate(smDate, True), 1)
                                        If iElapsedTime > 0 Then
                                            sError = sError & cmBold & cmRed & "WARNING:  " & cmSplit & cmBold &
                                            "It is unusual to be running Monthly Posting again for a previous month.  Reports that rely on History Files could produce inaccurate results.  Please be certain your intention is to post " & modAmoType &
                                            " for " & sMonthRecon & " before proceeding." & smFeed

                                            If iElapsedTime > 1 Then
                                                sError = sError & cmBold & cmRed & "WARNING:  " & cmSplit & cmBold & "The Monthly Posting History file is " & iElapsedTime &
                                                " months ago.  If you proceed, you should also rerun Monthly Postings for the month(s) afterward." & smFeed
                                            End If
                                        End If
                                        sError = sError & smFeed
                                        sError = sError & "In order for Histories to reflect accurate activity:" & smFeed
                                        sError = sError & "   1) Each History File should consist of Master File records as they existed at the time Monthly Posting was run for that month." & smFeed
                                        sError = sError & "   2) The general ledger had to be updated with Monthly Posting " & modAmoType & " calculations so it would balance with this system as of the time Monthly Posting was run." & smFeed
                                        sError = sError & "Both the general ledger and this system must balance with one another as a result of Monthly Posting in order for the process to be considered complete and, therefore, the History File for a given month accurate." & smFeed
                                        sError = sError & smFeed
                                        sError = sError & "If you are running another Monthly Posting for " & sMonthRecon & " because the general ledger was not updated or errors were detected with previously calculated " & modAmoType & ", AND you plan to update the general ledger this time so that records in the current Master File are in balance with the general ledger as of " & sMonthRecon & ", then select ""Yes""." & smFeed
                                        sError = sError & "(the existing History file will be replaced by records in the current Master File)" & smFeed
                                        sError = sError & smFeed
                                        sError = sError & "Otherwise, it is likely the Calculation date is wrong or that Monthly Posting was erroneously selected from the System Menu Report listing." & smFeed
                                        sError = sError & "     If either is true, please ""Cancel""." & smFeed
                                        sError = sError & smFeed
                                        sError = sError & "To continue Monthly Posting and not Replace the History file, select ""No""." & smFeed
                                        sError = sError & "(an unusual response which should be chosen only when the general ledger is not being updated)" & smFeed
                                        sError = sError & smFeed
                                        sError = sError & smFeed & "Do you want to Replace the existing Monthly Posting History file for " & sMonthRecon & " with records in the current Master File which should, after general ledger entries are posted, place the general ledger in balance with this system?" & smFeed
                                        If bmAdditionalReporting Then
                                            sError = sError & cmItalic & cmFont08 & "(the Notes History file will also be replaced with current Notes)" & smFeed
                                        End If
                                        sError = sError & smFeed

                                        ' The prompt is skipped only when the gap is 0 and
                                        ' bShortFile is set. Y keeps RB1 so the existing History
                                        ' file is replaced, N switches to RB2, and C also clears
                                        ' the rerun flag before leaving.
                                        If Not (iElapsedTime = 0 And bShortFile) Then
                                            Dim sClicked As String = qfunMsgBox(sError & qfunPadForBiggerMsgBox(250), "Monthly Posting History exists",
                                                                    "YNC", "C", "1")
                                            Me.Refresh()
                                            If sClicked = "N" Then
                                                RB1.Checked = False
                                                RB2.Checked = True
                                            End If
                                            If sClicked = "C" Then
                                                bmIamRerunningaReport = False
                                                Exit For
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' bRunReportAgain starts True when more than one month is exported, which later
                ' leads to the "use the Report Options screen again?" question instead of closing.
                bWasFileExpanded = False
                bRunReportAgain = False
                smCalculationThruDate = tboxCalcThru.Text
                bCreateMultipleExportRecords = False
                bIncludeMultipleExportBalances = False
                bCreateMultipleRows = False
                If iExportCalculateMonths > 1 Then
                    bRunReportAgain = True
                End If
                ' On a rerun, the option dialogs further down are skipped, so the output flags are
                ' restored from the b2 copies that were saved just before the thread started on
                ' the previous run.
                If bmIamRerunningaReport Then
                    bFinalMonthWasCalculated = b2FinalMonthWasCalculated
                    bCreateMultipleExportRecords = b2CreateMultipleExportRecords
                    bIsOutputMatrix = b2isOutputMatrix
                    bIsOutputMatrixBookValues = b2isOutputMatrixBookValues
                    bCreateMultipleRows = b2CreateMultipleRows
                    bAuditRecapDetail = b2AuditRecapDetail
                    bAuditRecapRecordsOnly = b2AuditRecapRecordsOnly
                    bAuditRecapWasTrue = b2AuditRecapWasTrue
                    bIncludeMultipleExportBalances = b2IncludeMultipleExportBalances
                End If

                bReadExtractFile = False
                bAddToExtractFile = False
                ' With no date or field filters active, the extract list is discarded, because
                ' only filtered runs build it.
                If iDateFieldsToTest + iFieldsToSearch = 0 Then
                    bExtractFileIsActive = False
                    alWorkExtract = New ArrayList
                    alIDsExtract = New ArrayList
                End If
                ' When a filtered first run already left records in alWorkExtract, the user
                ' chooses how to use them. The Try/Catch swallows any exception from this block.
                If Not bmIamRerunningaReport Then
                    If Not bEOM Then
                        If smAPPU.Substring(0, 1) <> "U" Then 'Not Sales
                            Try
                                If alWorkExtract.Count > 0 Then
                                    sError = "You previously used a filter(s) to create an Extract file containing " & alWorkExtract.Count & " records.  Please double click an option:" & smFeed

                                    sError = sError & "   - IGNORE the Extract file.  Continue as if applying current filters as you did before." & smFeed
                                    sError = sError & cmBold & "          IMPORTANT: " & cmSplit & " For the following to produce desired results, make certain you removed or modified the ""previous"" filter(s) and applied a new filter(s).  Close this dialog box to change filters." & smFeed
                                    sError = sError & "   - ADD To:" & smFeed
                                    sError = sError & "     Perhaps you just created a report using a " & saFName(3) & " value of the current month.  Now you want to add records with a " & saFName(8) & " value of this month because they have an earlier " & saFName(3) & " date but were most likely added to the system this month." & smFeed
                                    sError = sError & "   - READ:" & smFeed
                                    sError = sError & "     Perhaps you just created a report using both of the above date filters and now want a report consisting of only those records with a " & saFName(4) & " greater than $1,000.00." & smFeed
                                    sError = sError & smFeed
                                    alFormOptionArray = New ArrayList
                                    alFormOptionArray.Add("IGNORE - Do not use the existing Extract file containing previously selected records in any way.")
                                    alFormOptionArray.Add("ADD To - Apply filter(s) to original file, add new selections to the Extract file (result is typically a larger report file).")
                                    alFormOptionArray.Add("READ - Apply filter(s) to records in the Extract file (result is typically a smaller report file).")
                                    Dim sOption As String = ""
                                    ' The return value of qfunOptionBox is not used for the
                                    ' choice. The chosen row index is taken from smHelpDescription
                                    ' and converted to Integer, and text that is not a number
                                    ' becomes -1.
                                    sOption = ModForm.qfunOptionBox(Me, sError, "Extract file options", "C", "C", "", False)
                                    Me.Refresh()
                                    alFormOptionArray = New ArrayList
                                    sOption = smHelpDescription
                                    Dim iOption As Integer
                                    Try
                                        iOption = sOption
                                    Catch
                                        iOption = -1
                                    End Try
                                    ' 0 (IGNORE) empties the extract, 1 (ADD To) appends new
                                    ' selections, and 2 (READ) filters within the extract. Any
                                    ' other value, such as -1 from a closed box, skips the run
                                    ' through GoTo EndOfReports.
                                    Select Case iOption
                                        Case 0
                                            bExtractFileIsActive = False
                                            alWorkExtract = New ArrayList
                                            alIDsExtract = New ArrayList
                                        Case 1
                                            bAddToExtractFile = True
                                            bExtractFileIsActive = True
                                        Case 2
                                            bReadExtractFile = True
                                            bExtractFileIsActive = True

                                        Case Else
                                            GoTo EndOfReports
                                    End Select
                                End If
                            Catch
                            End Try

                        End If
                    End If
                End If
                ' This question appears only for a multi-month, non-audit, non-97 run that reads
                ' the From month's History file (panel visible, RB2 checked) for a From month
                ' earlier than the current month.
                If bmCreateHistory Then
                    If Not bAuditReport Then
                        If Not bAuditRecap Then
                            If iExportCalculateMonths > 1 Then
                                If imReportNumber <> 97 Then
                                    If PanelHistory.Visible = True And RB2.Checked Then
                                        If modDateYYMM(tboxCalcFrom.Text) < modDateYYMM(smDate) Then
                                            sError = "The reporting period spans multiple months." & smFeed
                                            sError = sError & smFeed
                                            sError = sError & "The system can:" & smFeed
                                            sError = sError & "Read records in the first History file and calculate " & modAmoType & " for subsequent months." & smFeed
                                            sError = sError & "   Select ""F"" for First History file." & smFeed
                                            sError = sError & smFeed
                                            sError = sError & "or" & smFeed
                                            sError = sError & smFeed
                                            sError = sError & "Read records in each History file and report actual " & modAmoType & " for each month which will also include the [R] Reconciliation columns." & smFeed
                                            sError = sError & "   Select ""E"" for Each History file." & smFeed
                                            sError = sError & smFeed
                                            Dim s01 As String = qfunMsgBox(sError & qfunPadForBiggerMsgBox(300), "Calculate forward or each History file?",
                                                                           "YNC-First-Each", "N", "")
                                            sError = ""
                                            If s01 = "C" Then
                                                Exit For
                                            End If
                                            ' N (Each) turns the run into an audit recap. The
                                            ' stream is split on spaces and its first two tokens
                                            ' are replaced by "A2RECAP", so "a b c d" becomes
                                            ' "A2RECAP c d". Y (First) keeps the stream unchanged.
                                            If s01 = "N" Then
                                                Try
                                                    Dim sSplit As String() = Split(samReports(0, 2))
                                                    sError = "A2RECAP"
                                                    If UBound(sSplit) > 1 Then
                                                        For i As Integer = 2 To UBound(sSplit)
                                                            sError = sError & " " & sSplit(i)
                                                        Next
                                                    End If
                                                    samReports(0, 2) = sError
                                                    ' The rewritten stream and the flag are stored so
                                                    ' that a rerun reapplies them at the top of the
                                                    ' method. EndOfReports restores the original stream
                                                    ' on a first run.
                                                    s07SepModifiedReportStream = sError
                                                    b07SepTheyChoseAuditRecap = True
                                                    bAuditRecap = True
                                                    sError = ""
                                                    Dim dTemp As Date = modGetDate(tboxCalcFrom.Text, True)
                                                    Dim dTemp2 As Date = modGetDate(tboxCalcThru.Text, True)
                                                    ' The month count includes both ends. A modCalcTime
                                                    ' gap of 2 between From and Thru gives
                                                    ' imProjectionMonths = 3.
                                                    Dim iTemp As Long = modCalcTime(dTemp, dTemp2, 1) + 1
                                                    imProjectionMonths = iTemp
                                                Catch
                                                End Try
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

                ' The display-options list is built row by row, and the row index the user picks
                ' drives the Select Case below. Rows 2 and later are added only when the report
                ' view is used instead of the printer.
                If bMultipleColumnOutputIsOkay Then
                    If Not bAuditReport Then
                        If iExportCalculateMonths > 1 Or bHistoryReconIsMonthly Then
                            If imReportNumber <> 97 Then
                                alFormOptionArray = New ArrayList
                                alFormOptionArray.Add("Same as Trial Balance but with " & saFName(24) & " as the sum of all monthly " & saFName(24) & ".")
                                Dim sWarning As String = ""
                                alFormOptionArray.Add(saFName(24) & ", " & saFName(25) & " and " & saFName(26) & " are separate rows, one for each month.")
                                ' With bmReportDetail on, each multi-column row is followed by a
                                ' "no subtotals" twin. The rows are then 0 sum, 1 separate rows, 2
                                ' field 24 columns, 3 its twin, 4 field 26 columns, 5 its twin, 6
                                ' all columns and 7 its twin.
                                If Not bmReportPrinter And bmUseReportView Then
                                    sWarning = "Monthly " & saFName(24) & " in multiple columns. " & saFName(25) & " and " & saFName(26) & " in single columns ""as of"" end of period."
                                    If bAuditRecap And iExportCalculateMonths > 1 Then
                                        sWarning = sWarning & "  Reconciliation Columns."
                                    End If
                                    alFormOptionArray.Add(sWarning)
                                    If bmReportDetail Then
                                        sWarning = "     Same as above, except:  No subtotals"
                                        If bmAdditionalReporting And smAPPU.Substring(0, 1) <> "U" Then
                                            sWarning = sWarning & ", include Additional Reporting fields"
                                        End If
                                        sWarning = sWarning & " (normally to copy records and paste elsewhere)."
                                        alFormOptionArray.Add(sWarning)
                                    End If

                                    sWarning = "Monthly " & saFName(26) & " in multiple columns. " & saFName(24) & " and " & saFName(25) & " in single columns ""as of"" end of period."
                                    If bAuditRecap And iExportCalculateMonths > 1 Then
                                        sWarning = sWarning & "  Reconciliation Columns."
                                    End If
                                    alFormOptionArray.Add(sWarning)
                                    If bmReportDetail Then
                                        sWarning = "     Same as above, except:  No subtotals"
                                        If bmAdditionalReporting And smAPPU.Substring(0, 1) <> "U" Then
                                            sWarning = sWarning & ", include Additional Reporting fields"
                                        End If
                                        sWarning = sWarning & " (normally to copy records and paste elsewhere)."
                                        alFormOptionArray.Add(sWarning)
                                    End If
                                    Dim sWarningAll As String = ""
                                    sWarningAll = "Monthly " & saFName(24) & ", " & saFName(25) & " and " & saFName(26) & " are all in multiple columns, one set for each month."
                                    If bAuditRecap And iExportCalculateMonths > 1 Then
                                        sWarningAll = sWarningAll & "  Reconciliation Columns."
                                    End If
                                    alFormOptionArray.Add(sWarningAll)
                                    If bmReportDetail Then
                                        alFormOptionArray.Add(sWarning)
                                    End If
                                End If

                                ' The prompt text is rebuilt from scratch here, and the row list
                                ' built above is what the option box shows.
                                sError = "The calculation period spans " & iExportCalculateMonths & " months." & smFeed
                                Dim sMonthHistory As String = ""

                                If PanelHistory.Visible = True And RB2.Checked = True Then
                                    sMonthHistory = modFunGetAlphaFullMonth(tboxCalcFrom.Text) & ", " & tboxCalcFrom.Text.Substring(6)
                                    sError = sError & "Calculations will be performed using record values as they exist in the History File for " & sMonthHistory & "." & smFeed
                                End If
                                sError = sError & "Please double click a display option in the Items list." & smFeed
                                ' For a non-recap run with an earlier From month, the note
                                ' explains which file supplies the records. After the "Each"
                                ' choice (b07SepTheyChoseAuditRecap), the note says History files
                                ' instead.
                                If bmCreateHistory Then
                                    If bAuditRecap = False Then
                                        If modDateYYMM(tboxCalcFrom.Text) < modDateYYMM(smDate) Then
                                            Dim sFileDef As String = "current Master"
                                            Dim bUseHistory As Boolean = False
                                            If RB2.Checked Then
                                                bUseHistory = True
                                                sFileDef = "From month History"
                                                If sMonthHistory <> "" Then
                                                    sFileDef = sMonthHistory & " History"
                                                End If
                                            End If
                                            sError = sError & smFeed
                                            If Not b07SepTheyChoseAuditRecap Then
                                                sError = sError & cmBold & "Note: " & cmSplit & "This report will be comprised of records in the " & sFileDef & " File." & smFeed
                                                sError = sError & cmRed & cmBold & "           " & modAmoType & " for spanned months will be calculated, NOT actual." & smFeed
                                                If bUseHistory Then
                                                    sError = sError & "           By design, this allows you to view what ""would have happened"" had no file changes occurred." & smFeed
                                                End If
                                                sError = sError & "           To obtain actual monthly historical activity:  Close this message, " &
                                                        " then click Escape and" & smFeed
                                                sError = sError & "                on the System Menu click ""History Audit Report: Posting Activity for a range of months""" & smFeed

                                            Else
                                                sError = sError & cmBold & "Note: " & cmSplit & "This report will be comprised of records in the History files." & smFeed

                                            End If
                                        End If
                                    End If
                                End If
                                sError = sError & smFeed
                                ' These tips are added only when smAPPU does not start with "U".
                                ' The zero-balance tip appears only if field 26 has no filter yet.
                                If smAPPU.Substring(0, 1) <> "U" Then
                                    If Trim(saFValues(26)) = "" Then
                                        sError = sError & "Tip: To eliminate records that will have a zero " & saFName(26) & " as of the final month, create a Field Filter:  >0" & smFeed
                                    End If
                                    If iFieldsToSearch > 0 And bAuditRecap = True Then
                                        sError = sError & cmItalic & cmFont08 & "(a Field Filter is applied to records in each file)" & smFeed
                                    End If
                                    sError = sError & smFeed
                                    sError = sError & "Tip: When displaying multiple columns, the system uses the most recently saved column width for " & saFName(4) & " to set the width of subsequent monetary columns." & smFeed
                                    sError = sError & cmItalic & cmFont08 & "     (to set the same width for all monetary columns quickly, set " & saFName(4) & ", Escape and rerun the report)" & smFeed
                                    sError = sError & smFeed
                                End If
                                Dim sDisplayOption As String = ""
                                If Not bmIamRerunningaReport Then
                                    Dim iOpt As Integer
                                    ' Monthly history recon replaces the display-options box with
                                    ' a subtotal picker and a zero-balance question. It then fixes
                                    ' the display choice by setting smHelpDescription to "6".
                                    If bHistoryReconIsMonthly Then
                                        sHistoryReconMonthlySubtotals = ""
                                        Select Case smAPPU
                                            Case "PPQ", "FXQ", "DEQ"
                                                alFormOptionArray = New ArrayList
                                                Dim sDefaultSubs As String = ""
                                                sDefaultSubs = "     select ""09,10,11"""
                                                ' The default subtotal depends on smAPPU: field 10
                                                ' for PPQ and FXQ, field 09 for DEQ. Each row is
                                                ' "codes" + cmChar + description, and the first row
                                                ' holds the default.
                                                Select Case smAPPU
                                                    Case "PPQ", "FXQ"
                                                        sError = sError & "This report defaults to providing a SubTotal for each Field 10, " & saFName(10) & "." & smFeed
                                                        alFormOptionArray.Add("10" & cmChar & saFName(10))
                                                        alFormOptionArray.Add("09" & cmChar & saFName(9))
                                                        alFormOptionArray.Add("11" & cmChar & saFName(11))
                                                        alFormOptionArray.Add("09,10" & cmChar & saFName(9) & " within " & saFName(10))
                                                        alFormOptionArray.Add("09,10,11" & cmChar & saFName(9) & " within " & saFName(10) & " within " & saFName(11))
                                                        sHistoryReconMonthlySubtotals = "10"
                                                    Case "DEQ"
                                                        sError = sError & "This report defaults to providing a SubTotal for each Field 09, " & saFName(9) & "." & smFeed
                                                        alFormOptionArray.Add("09" & cmChar & saFName(9))
                                                        alFormOptionArray.Add("10" & cmChar & saFName(10))
                                                        alFormOptionArray.Add("11" & cmChar & saFName(11))
                                                        alFormOptionArray.Add("10,09" & cmChar & saFName(10) & " within " & saFName(9))
                                                        alFormOptionArray.Add("10,09,11" & cmChar & saFName(10) & " within " & saFName(9) & " within " & saFName(11))
                                                        sDefaultSubs = """10,09,11"""
                                                        sHistoryReconMonthlySubtotals = "09"
                                                End Select
                                                sError = smFeed
                                                ' The reminder to pick the three-level subtotal is
                                                ' added only for a two-month span.
                                                If iExportCalculateMonths = 2 Then
                                                    sError = sError & cmBold & cmRed & "When reconciling newly added records and other changes during the current processing month to the prior month's History File:" & smFeed
                                                    sError = sError & "Always select:" & smFeed
                                                    sError = sError & sDefaultSubs & smFeed
                                                    sError = sError & "in order to obtain any exceptions to/for ALL general ledger accounts." & smFeed
                                                    sError = sError & smFeed
                                                End If
                                                sError = sError & cmBold & "Subtotal options:" & smFeed
                                                sError = sError & "     Double click the first row to continue with the default." & smFeed
                                                sError = sError & "Other subtotal(s) can be provided by double clicking a different selection:" & smFeed
                                                sError = sError & smFeed
                                                sError = sError & cmBold & cmGreen & "Tip!" & smFeed
                                                sError = sError & "When reconciling large files, considerable time can be saved by using Filter values to exclude unnecessary records." & smFeed
                                                If bmAdditionalReporting Then
                                                    ' With additional reporting, fields 13 to 17 are
                                                    ' offered as extra single subtotal rows, formatted
                                                    ' as two digits, for example "13".
                                                    For iFieldNo As Integer = 13 To 17
                                                        alFormOptionArray.Add(Format(iFieldNo, "00") & cmChar & saFName(iFieldNo))
                                                    Next
                                                End If
                                                sError = sError & cmChar
                                                sError = sError & "Field numbers" & cmChar
                                                sError = sError & "100" & cmChar
                                                sError = sError & "Field names" & cmChar
                                                sError = sError & "10"
                                                sDisplayOption = ModForm.qfunOptionBox(Me, sError, "Subtotal options", "C", "C", "", False)

                                                If sDisplayOption = "C" Then
                                                    Exit For
                                                End If
                                                ' The row index comes from smHelpDescription, and
                                                ' the code part has its commas removed, so
                                                ' "09,10,11" is stored as "091011". Any failure
                                                ' leaves the default "10" or "09" in place.
                                                Try
                                                    sDisplayOption = smHelpDescription
                                                    Dim iRow As Integer = sDisplayOption
                                                    Dim sSplit1() As String = Split(alFormOptionArray(iRow), cmChar)
                                                    sHistoryReconMonthlySubtotals = Trim(sSplit1(0)).Replace(",", "")
                                                Catch ex As Exception
                                                End Try
                                                sError = smFeed
                                                sError = sError & "Records having a balance of 0.00 at the beginning of the period can be excluded." & smFeed
                                                sError = sError & smFeed
                                                sError = sError & "Yes = Exclude records with a beginning balance of zero." & smFeed
                                                sError = sError & "No = Include all records." & smFeed
                                                sDisplayOption = qfunMsgBox(sError & qfunPadForBiggerMsgBox(200), "Exclude records with a beginning balance of zero",
                                                                           "YNC", "Y", "")
                                                If sDisplayOption = "C" Then
                                                    Exit For
                                                End If
                                                ' Exclusion is the default; only an explicit N
                                                ' includes records whose beginning balance is zero.
                                                ' C abandons the run.
                                                bHistoryReconExcludesRecordsWithZeroBeginningBalance = True
                                                If sDisplayOption = "N" Then
                                                    bHistoryReconExcludesRecordsWithZeroBeginningBalance = False
                                                End If

                                        End Select
                                        ' Forcing "6" makes iOpt 6 below, so monthly recon
                                        ' produces the all-columns matrix with balances. The remap
                                        ' step leaves 6 unchanged.
                                        smHelpDescription = "6"
                                    Else
                                        sDisplayOption = ModForm.qfunOptionBox(Me, sError, "Display options", "C", "C", "", False)
                                        Me.Refresh()
                                    End If
                                    ' On every path the choice is read from smHelpDescription, and
                                    ' non-numeric text becomes -1, which lands in Case Else and
                                    ' cancels.
                                    alFormOptionArray = New ArrayList
                                    sDisplayOption = smHelpDescription

                                    Try
                                        iOpt = sDisplayOption
                                    Catch
                                        iOpt = -1
                                    End Try
                                    ' Without detail, the "no subtotals" rows are never added to
                                    ' the list. The second multi-column choice therefore sits at
                                    ' row 3 instead of row 4, and is moved to 4 so it reaches the
                                    ' book-value case; the all-columns choice at row 4 moves to 6.
                                    If Not bmReportDetail Then
                                        If iOpt = 4 Then iOpt = 6
                                        If iOpt = 3 Then iOpt = 4
                                    End If
                                    ' 0 marks recap detail when auditing, and 1 gives one row per
                                    ' month. 2 to 5 produce a matrix, with 3 and 5 records-only
                                    ' and 4 and 5 book values. 6 and 7 add balances, with 7
                                    ' records-only.
                                    Select Case iOpt

                                        Case 0
                                            If bAuditRecap = True Then
                                                bAuditRecapDetail = True
                                            End If
                                        Case 1
                                            bCreateMultipleExportRecords = True
                                            bCreateMultipleRows = True
                                        Case 2, 3, 4, 5
                                            bCreateMultipleExportRecords = True
                                            bIsOutputMatrix = True
                                            If iOpt = 3 Or iOpt = 5 Then
                                                bAuditRecapRecordsOnly = True
                                            End If
                                            If iOpt = 4 Or iOpt = 5 Then
                                                bIsOutputMatrixBookValues = True
                                            End If
                                        Case 6, 7
                                            bIncludeMultipleExportBalances = True
                                            bCreateMultipleExportRecords = True
                                            bIsOutputMatrix = True
                                            If iOpt = 7 Then
                                                bAuditRecapRecordsOnly = True
                                            End If
                                        Case 99
                                            bCreateMultipleExportRecords = True
                                            bIsOutputMatrix = True
                                            bIsOutputMatrixOneLine = True
                                            If iOpt = 4 Then
                                                bAuditRecapRecordsOnly = True
                                            End If
                                        Case Else
                                            bmIamRerunningaReport = False
                                            GoTo EndOfReports
                                    End Select
                                End If 'Not bmIamRerunningaReport

                                ' Matrix arrays are redimensioned and zero-filled with one column
                                ' per month index from 0 to iExportCalculateMonths and 8 total
                                ' rows.
                                If bCreateMultipleExportRecords Then
                                    ReDim sMatrixHeadings(iExportCalculateMonths)
                                    ReDim sMatrixGraphHeadings(iExportCalculateMonths)
                                    ReDim dMatrixTotals(7, iExportCalculateMonths)
                                    ReDim dMatrixTotalsAccum(7, iExportCalculateMonths)
                                    ReDim dmatrixTotalsBal(7, iExportCalculateMonths)
                                    ReDim dMatrixTotalsCost(7, iExportCalculateMonths)
                                    ' The timing question is asked only when a field filter is
                                    ' active, one of the calculated fields 24 to 29 has a value,
                                    ' and the run is not an audit recap.
                                    If iFieldsToSearch > 0 Then
                                        Dim bHasValues As Boolean = False
                                        For iFld As Integer = 24 To 29
                                            If Trim(saFValues(iFld)) <> "" Then
                                                bHasValues = True
                                                Exit For
                                            End If
                                        Next
                                        If bHasValues And Not bAuditRecap Then
                                            sError = "A Calculated field is being used as a Filter." & smFeed
                                            sError = sError & smFeed
                                            sError = sError & "Normally, the Filter would be applied to Calculated field values as of the Calculate Through Date." & smFeed
                                            sError = sError & "However, because a range of dates is involved, an option exists as to when to apply the Filter:" & smFeed
                                            sError = sError & "    Yes =  As of the Calculate Through Date" & smFeed
                                            sError = sError & "    No  =  As of the month prior to the Calculate From Date" & smFeed
                                            sError = sError & smFeed
                                            sError = sError & "Assume the following:" & smFeed
                                            sError = sError & "A report is to consist of records with " & saFName(26) & " > 0 (greater than zero)." & smFeed
                                            sError = sError & "Calculate From Date is January of next year." & smFeed
                                            sError = sError & "Calculate Through Date is December of next year." & smFeed
                                            sError = sError & cmBold & "   Yes " & cmSplit & "applies the Filter using calculated values as of December next year." & smFeed
                                            sError = sError & "        Report consists of records with " & saFName(26) & " >0 at end of range." & smFeed
                                            sError = sError & cmBold & "   No " & cmSplit & "applies the Filter using calculated values as of the month prior to the Calculate From Date (which happens to be December of this year)." & smFeed
                                            sError = sError & "        Report consists of records with " & saFName(26) & " >0 prior to date range." & smFeed
                                            sError = sError & "        In other words, records that will have already completed their " & modAmoType & " term are excluded." & smFeed
                                            sError = sError & smFeed
                                            sError = sError & smFeed
                                            ' Y applies the filter as of the Thru date, N applies
                                            ' it as of the month before From, and C abandons the
                                            ' run. On a rerun, the value restored from
                                            ' b2FinalMonthWasCalculated is kept.
                                            If Not bmIamRerunningaReport Then
                                                sDisplayOption = qfunMsgBox(sError & qfunPadForBiggerMsgBox(200), "Calculate field values as of which date?",
                                                                    "YNC", "Y", "")
                                                Me.Refresh()
                                                If sDisplayOption = "Y" Then
                                                    bFinalMonthWasCalculated = True
                                                ElseIf sDisplayOption = "N" Then
                                                    bFinalMonthWasCalculated = False
                                                Else
                                                    bmIamRerunningaReport = False
                                                    Exit For
                                                End If
                                            End If
                                            sError = ""
                                        End If 'something in Calculated field value
                                    End If
                                End If
                            End If
                        End If
                    End If 'Not bAuditReport
                End If
                ' Notes flags are reset every run, and monthly history recon clears both Notes
                ' boxes, so notes are never combined with that report.
                bDisplayNotes = False
                bOnlyIncludeNotes = False
                bmmodIDNotesWereSentToReportView = False
                If bHistoryReconIsMonthly Then
                    CBNotes.Checked = False
                    CBOnlyIncludeNotes.Checked = False
                End If
                If CBNotes.Checked Or CBOnlyIncludeNotes.Checked Then
                    Dim sExplain As String = ""
                    Dim sEnough As String = ""
                    If bmReportDetail Then
                        ' Asking to include only records with notes without displaying them offers
                        ' to tick CBNotes as well. Y ticks it, N keeps only the filter, and C
                        ' abandons the run.
                        If CBNotes.Checked = False And CBOnlyIncludeNotes.Checked Then
                            sExplain = "You have selected to only include records with Notes." & smFeed
                            sExplain = sExplain & "But you have not selected to display Notes." & smFeed
                            sExplain = sExplain & smFeed
                            sExplain = sExplain & "Display Notes, too?" & smFeed
                            sEnough = qfunMsgBox(sExplain, "Display Notes?", "YNC", "Y", "")
                            If sEnough = "C" Then
                                Exit For
                            End If
                            If sEnough = "Y" Then CBNotes.Checked = True
                        End If
                        bmmodIDNotesWereSentToReportView = True
                        ' sDateYYMM selects which Notes file to open. "C" is used unless the
                        ' history panel is active with RB2 or an audit recap, in which case the
                        ' From text is used, or the Thru text for an audit recap.
                        Dim sDateYYMM As String = "C"
                        If PanelHistory.Visible = True Then
                            If RB2.Checked Or bAuditRecap = True Then
                                sDateYYMM = tboxCalcFrom.Text
                                If bAuditRecap Then
                                    sDateYYMM = tboxCalcThru.Text
                                End If
                            End If
                        End If

                        ' The Notes file is opened at most once even when both boxes are ticked,
                        ' because each branch checks bmmodIDNotesIsOpen first.
                        If CBNotes.Checked Then
                            bDisplayNotes = True
                            If bmmodIDNotesIsOpen = False Then
                                qsubDoing(True, "Opening Notes file")
                                modIDsubNotesOpen(sDateYYMM)
                                qsubDoing(False, "")
                            End If
                        End If
                        If CBOnlyIncludeNotes.Checked Then
                            bOnlyIncludeNotes = True
                            If bmmodIDNotesIsOpen = False Then
                                qsubDoing(True, "Opening Notes file")
                                modIDsubNotesOpen(sDateYYMM)
                                qsubDoing(False, "")
                            End If
                        End If
                    End If
                    ' On a first run, the user is told which Notes file is in use. Cancelling
                    ' closes the Notes file before leaving, so it is not left open for the next
                    ' run.
                    If Not bmIamRerunningaReport Then
                        sExplain = ""
                        Dim sWhat As String = "Notes file being displayed"
                        If Not bAuditRecap Then
                            If bmNotesDoesNotEqualHistoryMonth Then
                                sExplain = "A corresponding Notes File for the selected History from month could not be found (not unusual because the History option for saving Monthly Posting records was offered a few years prior to Notes becoming available)." & smFeed
                                sExplain = sExplain & "     The current Notes file will be used instead." & smFeed
                                sExplain = sExplain & "     Bear in mind, though, comparing current Notes to History field values could be misleading so it might be better to cancel and uncheck the box for Notes before running this report." & smFeed
                                sWhat = "Notes History File not found"
                            Else
                                If RB2.Checked Then
                                    sExplain = "Displayed Notes will consist of those in the History From Date Notes File." & smFeed
                                    sExplain = sExplain & "Month = " & smmodIDNotesFileDate & smFeed
                                End If
                            End If
                        Else
                            If bmNotesDoesNotEqualHistoryMonth Then
                                sExplain = "Displayed Notes will consist of current Notes." & smFeed
                            Else
                                sExplain = "Displayed Notes will consist of those in the History Through Date Notes File." & smFeed
                                sExplain = sExplain & "Month = " & smmodIDNotesFileDate & smFeed
                            End If
                        End If
                        If sExplain <> "" Then
                            sExplain = sExplain & smFeed
                            sExplain = sExplain & "Continue with report?" & smFeed
                            sEnough = qfunMsgBox(sExplain, sWhat, "YC", "Y", "")
                            If sEnough = "C" Then
                                modIDNotesCloseNotes()
                                Exit For
                            End If
                        End If

                    End If
                End If

                ' This intercompany step runs only for EOM when smSSJournalCustomUploadCreate
                ' matches its literal, ignoring case. The chosen row sets the company file name
                ' and the rerun bookkeeping in moddata.
                If UCase(smSSJournalCustomUploadCreate) = "ALVONIA" Then
                    If bEOM Then
                        ' The stored intercompany name is cleared only when no reruns are pending,
                        ' so a pending sequence keeps its current name.
                        If moddata.sAlvoniaIntercompanyReruns.Count = 0 Then
                            moddata.sAlvoniaIntercompanyName = ""
                        End If

                        moddata.alFormOptionArray = New ArrayList
                        Dim sFileName3 As String = "Intercompany.txt"
                        ModForm.qsubFullFileName(sFileName3)
                        Dim sAux1 As String = sqModFullFileName
                        ' Intercompany.txt is read into alFormOptionArray. An empty list stops the
                        ' run with a critical message.
                        moddata.alFormOptionArray = modDataFunReadAnyFile(sAux1, "Corporate names")
                        If moddata.alFormOptionArray.Count = 0 Then
                            MsgBox("Unable to find Corporate Names file:" & smFeed & sAux1, MsgBoxStyle.Critical)
                            Exit For
                        End If
                        sError = smFeed & "All processing applies to the most recently imported file." & smFeed
                        moddata.sAlvoniaAllIntercompanyNames = New ArrayList

                        If moddata.alFormOptionArray.Count > 1 Then
                            Dim sPrimary As String = ""
                            Dim isP1 As Integer
                            Dim ssplitX() As String
                            Dim ex As Exception

                            ' With more than one row, the second master record's field 11 is
                            ' appended to the first dot-separated part of each row.
                            ' "Corp1|File1.iif" with value P becomes "Corp1|File1-P.iif"; only the
                            ' first two dot parts are rejoined.
                            qsubReadMasterFile(-1)
                            If almRecords.Count > 1 Then
                                Try
                                    modUnpack(almRecords(1))
                                    sPrimary = samRecord(11)
                                    almRecords = New ArrayList
                                    Dim iii As Integer = 0
                                    For iii = 0 To moddata.alFormOptionArray.Count - 1
                                        ssplitX = Split(moddata.alFormOptionArray(iii), ".")
                                        If UBound(ssplitX) > 0 Then
                                            ssplitX(0) &= "-" & sPrimary
                                            moddata.alFormOptionArray(iii) = ssplitX(0) & "." & ssplitX(1)
                                        End If
                                    Next
                                Catch ex
                                    qsubOK("Error:" & smFeed & ex.ToString, "Error while Appending column C value")
                                End Try
                            End If

                            ' Row 0 is skipped. Each later row contributes the trimmed text before
                            ' its first "|" to the list of all intercompany names.
                            For isP1 = 1 To moddata.alFormOptionArray.Count - 1
                                ssplitX = Split(moddata.alFormOptionArray(isP1), "|")
                                moddata.sAlvoniaAllIntercompanyNames.Add(Trim(ssplitX(0)))

                            Next

                        End If

                        ' When reruns are pending, the message names the first one and says how
                        ' many more remain.
                        If moddata.sAlvoniaIntercompanyReruns.Count > 0 Then
                            sError = sError & cmBold & cmFont10 & cmRed & moddata.sAlvoniaIntercompanyReruns.Count & " Intercompany " & modfunPlural(moddata.sAlvoniaIntercompanyReruns.Count, "transaction needs", "transactions need") & " to be processed." & smFeed
                            sError = sError & "Please rerun the report by double clicking Intercompany:" & smFeed
                            sError = sError & cmBold & "     " & moddata.sAlvoniaIntercompanyReruns(0) & smFeed

                            If moddata.sAlvoniaIntercompanyReruns.Count > 1 Then
                                sError = sError & "     Afterward, you will be asked to run Intercompany again " & Format(moddata.sAlvoniaIntercompanyReruns.Count - 1, "#0") & " more time(s)." & smFeed

                                sError = sError & "     If you Cancel or Escape, you can rerun each individually or start with the Allocation report." & smFeed
                            End If
                            sError = sError & smFeed
                        End If
                        Dim iSpecial As Integer = moddata.alFormOptionArray.Count
                        sError = sError & smFeed & "Please double click a row." & smFeed
                        sError = sError & smFeed & "The following list of items are in file:" & smFeed
                        sError = sError & "    " & sAux1 & smFeed
                        sError = sError & "Rows 2 and beyond MUST MATCH values in the file in order to be selected for processing." & smFeed
                        sError = sError & "You can edit the file and even add additional rows to process additional Intercompany items." & smFeed

                        If moddata.sAlvoniaIntercompanyReruns.Count = 0 Then
                            sError = sError & "Normal beginning choice for the process is:" & smFeed
                            sError = sError & cmBold & moddata.alFormOptionArray(0) & smFeed
                            sError = sError & "(if any Intercompany accounts are found, the system will return to this screen for further processing)" & smFeed
                            sError = sError & smFeed
                        End If

                        ' The rows are copied into ModFASB.alFASBErrors before alFormOptionArray
                        ' is cleared, so the chosen row can still be looked up afterward.
                        Dim sClicked As String = ModForm.qfunOptionBox(Me, sError, "Output choice", "C", "C", "", False)

                        Me.Refresh()

                        ModFASB.alFASBErrors = New ArrayList
                        ModFASB.alFASBErrors.AddRange(moddata.alFormOptionArray)

                        moddata.alFormOptionArray = New ArrayList

                        ' Cancelling drops all pending reruns as well as the current run.
                        If sClicked = "C" Then
                            moddata.sAlvoniaIntercompanyReruns = New ArrayList
                            Exit For
                        End If

                        sClicked = moddata.smHelpDescription
                        Dim ii As Integer
                        Try
                            ' smHelpDescription holds a 0-based row, and ii turns it into a
                            ' 1-based number. Anything outside 1 to iSpecial, including -1 from
                            ' bad text, ends the run.
                            ii = sClicked
                            ii += 1
                        Catch
                            ii = -1
                        End Try
                        If ii < 1 Or ii > iSpecial Then
                            Exit For
                        End If
                        Try
                            Dim sSplit As String() = Split(ModFASB.alFASBErrors(ii - 1), "|")
                            moddata.sAlvoniaIntercompanyName = Trim(sSplit(0))

                            ' While reruns are pending, only the first pending name may be chosen;
                            ' any other choice sounds an error and stops.
                            If moddata.sAlvoniaIntercompanyReruns.Count > 0 Then
                                If moddata.sAlvoniaIntercompanyName <> moddata.sAlvoniaIntercompanyReruns(0) Then
                                    qsubSoundError("1")
                                    Exit For
                                End If
                            End If

                            ' The text after "|" becomes the company's output file name. Without a
                            ' "|", a name is built from the row number, so row 3 gives
                            ' "Quick3.iif".
                            If UBound(sSplit) > 0 Then
                                samCompanies(0, 17) = Trim(sSplit(1))
                            Else
                                samCompanies(0, 17) = "Quick" & Format(ii, "#0") & ".iif"
                            End If
                            moddata.iAlvoniaFileNumber = ii
                            ' Choosing row 1 starts a fresh sequence, so the pending rerun list is
                            ' cleared.
                            If moddata.iAlvoniaFileNumber = 1 Then
                                moddata.sAlvoniaIntercompanyReruns = New ArrayList
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                End If

                ' For report 97, a single line joined with cmChar is written to
                ' sProjectionDatesFile: the From and Thru text run together, then F or T from RB3,
                ' the subtotal codes, then T or F for expand, then the renew code.
                If imReportNumber = 97 Then
                    bRunReportAgain = True
                    smReportTitle = "Future Projections Report"
                    Dim sWriteDates As String = tboxCalcFrom.Text & tboxCalcThru.Text
                    If RB3.Checked Then
                        sWriteDates = sWriteDates & cmChar & "F"
                        bAlternateExportFormat = False
                    Else
                        sWriteDates = sWriteDates & cmChar & "T"
                        bAlternateExportFormat = True
                    End If
                    sWriteDates = sWriteDates & cmChar & tboxReportName.Text
                    sError = "F"
                    ' "T" is written only when allocation is on and RBExpandYes is checked;
                    ' otherwise the value is "F".
                    If bmAllocate Then
                        If RBExpandYes.Checked Then
                            sError = "T"
                        End If
                    End If
                    sWriteDates = sWriteDates & cmChar & sError
                    bRolloverFutureAmounts = False
                    dRolloverInflation = 0
                    ' The renew code must start with an upper-case "R", which turns on rollover;
                    ' the rest is converted to the inflation rate. "R3.5" gives 3.5, "R" gives 0,
                    ' and blank or "X" becomes "N". The normalised code is written back to the
                    ' box.
                    sError = Trim(tboxRenewRecords.Text)
                    If sError = "" Then
                        sError = "N"
                    End If
                    If sError.Substring(0, 1) <> "R" Then
                        sError = "N"
                    Else
                        bRolloverFutureAmounts = True
                        If Len(sError) > 1 Then
                            Try
                                dRolloverInflation = sError.Substring(1)
                            Catch
                                dRolloverInflation = 0

                            End Try
                        End If
                    End If
                    tboxRenewRecords.Text = sError
                    sWriteDates = sWriteDates & cmChar & sError
                    ' False makes the StreamWriter overwrite the file. A write failure is
                    ' swallowed, and the report still runs.
                    Try
                        Dim sw As New StreamWriter(sProjectionDatesFile, False)
                        sw.WriteLine(sWriteDates)
                        sw.Flush()
                        sw.Close()
                    Catch
                    End Try
                End If
                sReportError = ""
                ' Snapshot of the output flags chosen in this run. The restore block near the top
                ' of the loop copies them back when this report is rerun.
                b2FinalMonthWasCalculated = bFinalMonthWasCalculated
                b2CreateMultipleExportRecords = bCreateMultipleExportRecords
                b2isOutputMatrix = bIsOutputMatrix
                b2CreateMultipleRows = bCreateMultipleRows
                b2isOutputMatrixBookValues = bIsOutputMatrixBookValues
                b2AuditRecapDetail = bAuditRecapDetail
                b2AuditRecapRecordsOnly = bAuditRecapRecordsOnly
                b2AuditRecapWasTrue = bAuditRecapWasTrue
                b2IncludeMultipleExportBalances = bIncludeMultipleExportBalances

                ' And binds tighter than Or, so this reads (panel visible And RB2) Or bAuditRecap;
                ' an audit recap alone marks editable records as coming from history.
                If PanelHistory.Visible And RB2.Checked Or bAuditRecap Then
                    bmOkayToEditARecordWasFromHistory = True
                Else
                    bmOkayToEditARecordWasFromHistory = False
                End If

                bAddMoreTBStuff = False
                ' Additional Trial Balance fields are included only with detail, and only for My
                ' Reports, My Subtotals, records-only recaps, alpha reports or any report that is
                ' not EOM.
                If bmMyReportsIsActive Or bmMySubtotals Or bAuditRecapRecordsOnly Or bIamAlphaReport Or Not bEOM Then
                    bAddMoreTBStuff = bmAdditionalReporting
                    If Not bmReportDetail Then
                        bAddMoreTBStuff = False
                    End If
                End If

                ' The menus are blanked and the form darkened while reports run. They are restored
                ' near the end, but only on a first run.
                With MainMenu1
                    .MenuItems(0).Text = "~"
                    .MenuItems(1).Visible = False
                    .MenuItems(2).Visible = False
                    .MenuItems(3).Visible = False
                End With
                qsubDarken(Me, True)
                ' Output accumulators for this run are reset just before the thread is created.
                bmDidAnyAllocationsOccur = False
                imodPrintedReports = 0
                modPrintDocSettings = New PageSettings
                alReportExport = New ArrayList

                ReDim dSpanTotals(8, 2)
                iExpandedRecords = 0
                bAlternateBeginDateMayCauseProblem = False
                MLV = New ArrayList
                MLVColumns = New ArrayList
                MLVText = ""
                bIToldThemAboutDetailUpload = False
                alFutureKeys = New ArrayList

                ' The lines after qsubPBarStartoThread read values such as bmThreadError,
                ' sReportError and salPage, so they depend on the work psubThreadDoReports does.
                oThread = New Thread(AddressOf psubThreadDoReports)

                qsubPBarStartoThread(Me, "Reports")

                moddata.smReportViewBigTitle = ""
                ' A recap that was turned into detail or was in progress is folded back into
                ' bAuditRecap, so the flag is set again for a later run.
                If bAuditRecapWasTrue Or bAuditRecapDetail Then
                    bAuditRecapWasTrue = False
                    bAuditRecapDetail = False
                    bAuditRecap = True
                End If
                ' Options 4 and 5 are copied back over 0 and 1, and an index error is ignored.
                If bmMyReportsIsActive Then
                    Try
                        smMyReportOptions(0) = smMyReportOptions(4)
                        smMyReportOptions(1) = smMyReportOptions(5)
                    Catch
                    End Try
                End If

                ' Restores the allocation GL choice saved before the run, along with clearing the
                ' per-run records-only and notes-sent flags.
                sWhichGLtoAllocateAndExpand = sSWhichGLtoAllocateAndExpandSaveToRerun
                bAuditRecapRecordsOnly = False
                bmmodIDNotesWereSentToReportView = False
                Me.Refresh() 'before viewing list

                ' A failed or cancelled run is marked as having produced no upload file.
                If imError > 0 Or bmCancelPBar Then
                    bmWasAnUploadFileCreated = False
                End If
                ' A thread error is reported with the form name, the form is cleaned up, and
                ' qsubThrowError is called.
                If bmThreadError Then
                    qsubInternalError(Me.Name & ": Reports Thread routine", smThreadErrorMessage)
                    psubCleanUp()
                    qsubThrowError()
                    bmWasAnUploadFileCreated = False
                End If

                ' The viewer opens only for a non-printer run that was not cancelled, had no error
                ' or report error, and produced at least one page.
                If Not bmReportPrinter And Not bmCancelPBar Then
                    If imError = 0 Then
                        If sReportError = "" Then
                            If salPage.Count > 0 Then
                                qsubPrintDocument(imTitleLines, "Report Viewer", False)
                                Me.Refresh()
                            End If
                        End If
                    End If
                End If
                ' For clipboard output, the viewer width number and big title depend on the run: 7
                ' with "General Ledger Postings" for EOM, or 8 with "Export" for report 99. A
                ' cancel inside the viewer drops pending intercompany reruns.
                If bmClipboardActive Then
                    If Not bmCancelPBar Then
                        If sReportError = "" Then
                            imRVWidthReportNumber = 0
                            If bEOM Then
                                imRVWidthReportNumber = 7
                                moddata.smReportViewBigTitle = "General Ledger Postings"
                            End If
                            If imReportNumber = 99 Then
                                moddata.smReportViewBigTitle = "Export"
                                imRVWidthReportNumber = 8
                            End If

                            qsubViewClipboard()
                            If bmCancelPBar Then
                                moddata.sAlvoniaIntercompanyReruns = New ArrayList
                            End If
                            imRVWidthReportNumber = 0
                            Me.Refresh() 'before viewing list
                        End If
                    End If
                End If
                ' A report error is shown only when imError is also nonzero.
                If imError <> 0 And sReportError <> "" Then
                    qfunMsgBox(sReportError, "Report error", "K", "K", "1")
                End If

                ' The graph dialog opens only when rows were collected and graphing was requested.
                ' Answering CANCEL sets bRunReportAgain; any other answer clears bmCancelPBar.
                ' Either way, imError is reset and the graph list emptied.
                If alGraph.Count > 0 Then
                    If bmDoTheGraph Then
                        Dim FormHelpGraph As New FormGraphInput

                        Try
                            FormHelpGraph.ShowDialog(Me)
                        Catch
                        Finally

                            Me.Refresh()
                            FormHelpGraph.Dispose()
                            If UCase(smHelpDescription) = "CANCEL" Then
                                bRunReportAgain = True
                            Else
                                bmCancelPBar = False
                            End If
                            smHelpDescription = ""
                            imError = 0
                        End Try
                    End If
                    alGraph = New ArrayList
                End If
                imRVWidthReportNumber = 0
                bmDoTheGraph = False
                imGraphMultipleMonths = 0

                ' When called from setup edit with an ID to edit, errors, cancel and the rerun
                ' flag are cleared, so the run-again prompt is skipped and control continues to
                ' psubClose.
                If bmIWasCalledFromSetUpEdit Then
                    If Trim(smIWasCalledFromSetUpEditIDtoEdit) <> "" Then
                        imError = 0
                        bmCancelPBar = False
                        bRunReportAgain = False
                    End If
                End If
                ' sError starts as "N", so without bRunReportAgain the form closes unless My
                ' Reports is active. With it, Y returns to the options screen. The extract note is
                ' added only when extract records remain.
                If Not bmIamRerunningaReport Then
                    Try
                        If imError = 0 And Not bmCancelPBar Then
                            psubCleanUp()
                            sError = "N"
                            If bRunReportAgain Then
                                sError = "Do you want to use the Report Options screen again?" & smFeed
                                sError = sError & smFeed
                                sError = sError & "Yes = Report Options screen" & smFeed
                                sError = sError & "No = Exit" & smFeed
                                If alWorkExtract.Count > 0 Then
                                    sError = sError & smFeed
                                    sError = sError & "Note:" & smFeed
                                    sError = sError & "This report was created using one or more filters.  The system has temporarily saved the " & alWorkExtract.Count & " records in an Extract file." & smFeed
                                    sError = sError & smFeed
                                    sError = sError & "You can return to the Report Options screen and run another report." & smFeed
                                    sError = sError & "If you run another report using any filters, the system will furnish options:" & smFeed
                                    sError = sError & "    - IGNORE the existing Extract file (system will create a new Extract file using new or the existing filter(s))." & smFeed
                                    sError = sError & "      or" & smFeed
                                    sError = sError & "    - ADD new selections to the Extract file and create a report for previous and newly selected records - typically when you want to add other records meeting different filter criteria to the same report.  Produces a larger report.  And a larger Extract file in case you want to again apply new filters." & smFeed
                                    sError = sError & "      or" & smFeed
                                    sError = sError & "    - READ the Extract file and apply filters against records in the Extract file - typically when you want to retain some of the originally selected records by applying a new filter(s).  Produces a smaller report.  And a smaller Extract file in case you want to again apply new filters." & smFeed
                                    sError = sError & smFeed
                                    sError = sError & "More information about the above will be provided if you run another report using a filter(s)." & smFeed
                                    sError = sError & cmBold & "Important" & smFeed
                                    sError = sError & "If you plan on ADDing to or READing the Extract file:  REMOVE existing filters.  APPLY NEW filters." & smFeed
                                    sError = sError & smFeed
                                    sError = qfunMsgBox(sError & qfunPadForBiggerMsgBox(400), "Run again?", "YN", "Y", "")
                                Else
                                    sError = sError & smFeed
                                    sError = qfunMsgBox(sError, "Run another report?", "YN", "Y", "")
                                End If
                            End If
                            Me.Refresh()
                            If sError = "N" And Not bmMyReportsIsActive Then
                                psubClose()
                            End If
                        End If
                    Catch
                    End Try
                Else 'if rerunning a report from Edit menu
                    ' A rerun started from the edit menu returns to setup edit after cleanup,
                    ' instead of asking whether to run again.
                    If bmEditingAReportRecord Then
                        psubCleanUp()
                        psubOpenSetupEdit()
                    End If
                End If

                ' Edit-record state is reset whatever the outcome, so the next run starts with
                ' editing disabled.
                bmOkayToEditAReportRecord = False
                imOkayToEditIDColumn = 0
                bmEditingAReportRecord = False
                smEditingAReportID = ""
                bmMySubtotalsSplitField2 = False

                psubCleanUp()

                ' Menus, darkening, cursor and focus are restored only on a first run; a rerun
                ' leaves them for the caller.
                If Not bmIamRerunningaReport Then
                    ModForm.qsubMoveCursor(alMoveCursorArray)
                    With MainMenu1
                        .MenuItems(0).Text = sFileMenuText
                        .MenuItems(1).Visible = True
                        .MenuItems(2).Visible = True
                        .MenuItems(3).Visible = True
                    End With

                    qsubDarken(Me, False)

                    With tboxReportName
                        .Focus()
                        .SelectionLength = 0
                        .SelectionStart = Len(.Text)
                    End With
                    If Not bEOM Then psubHelpdouse()
                End If
            Next
        Else
            ' Validation failed. The rerun flag is cleared, and focus moves to the input that
            ' caused the error.
            bmIamRerunningaReport = False
            lboxFields.Focus()

            ' 999 (bad My Subtotals) focuses the subtotal box. Any other code is used as the
            ' balBoxes index, and psubEnter is called for it with bUpdatingTBoxValues set.
            If bmMySubtotals And imError = 999 Then
                ActiveControl = TBoxMySubtotals
            Else
                Dim atbBox As TextBox = balBoxes(imError)
                bUpdatingTBoxValues = True
                psubEnter(imError)
                ActiveControl = atbBox
            End If

            Me.Focus()
        End If

' Every cancel path arrives here through Exit For or GoTo. The cursor is moved and the big title
' cleared on every path.
EndOfReports:
        bmMySubtotalsSplitField2 = False

        qsubMoveCursor(alMoveCursorArray)

        moddata.smReportViewBigTitle = ""

        ' On a first run, the audit-recap flag and report stream that may have been rewritten by
        ' the "Each History file" choice are put back, so the next report starts from the
        ' originals.
        If Not bmIamRerunningaReport Then
            bAuditRecap = b07SepOriginalbAuditRecap
            samReports(0, 2) = s07SepOriginalReportStream
            b07SepTheyChoseAuditRecap = False
            s07SepModifiedReportStream = ""
        End If

    End Sub

End Class
