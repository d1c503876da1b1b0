' Runs a report job as a chain of task codes, and opens the setup editor as a modal dialog; both
' rely on form-level shared state. psubDoReports splits the report's task string into tokens and
' sends each one to a read, work-file, sort, print, upload, allocation or audit routine. It stops
' the chain on the first error or cancel, and psubReportError builds the message left in
' sReportError. The work-file step calls psubExtractNewRecordsFromWork to narrow alWork to records
' the user chooses. Steps pass results through imError, bmCancelPBar and alWork, and the cleanup
' at the end resets them.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports PdfSharp
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing
Imports System.IO
Imports Microsoft.VisualBasic
Imports System
Imports System.windows.forms.clipboard
Imports System.Runtime.InteropServices

Partial Public Class FormReport
	Inherits MasterForm


#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Opens the SetupEdit dialog under the "M" lock unless bEOM is set, then waits for the
    ''' background thread and resets shared report state. bEOM is saved before the dialog and
    ''' restored in both Catch and Finally, so the later unlock decision uses the value from before
    ''' the dialog, whatever the dialog did to it.
    ''' </summary>
    Private Sub psubOpenSetupEdit()

        ' When bEOM is set, no lock is taken and imError is forced to 0 so the dialog still opens;
        ' otherwise the imError value after qsubLock decides whether it opens.
        If Not bEOM Then qsubLock("M") Else imError = 0

        If imError = 0 Then

            bmCancelPBar = False
            Dim FormSetupEdit As Form = New SetupEdit
            With FormSetupEdit
                Dim bHoldbEOM As Boolean = bEOM
                Try
                    bIAmEditingFields = True 'variable used only to update bh form during hte editing of FIELDS in SetupEdit
                    Me.Cursor = Cursors.WaitCursor
                    ' ShowDialog blocks until the editor closes; bIAmEditingFields stays True for
                    ' that whole time and is cleared in Finally even if the dialog throws.
                    .ShowDialog(Me)
                Catch ex As Exception
                    bEOM = bHoldbEOM
                    Dim sResume As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                    Dim sMessage As String = "An error occurred trying to open (or while operating within) module: " & .Name & smFeed
                    qsubInternalError(sMessage, sResume)

                Finally
                    bEOM = bHoldbEOM
                    bIAmEditingFields = False
                    Me.Cursor = Cursors.Default
                    ' The form is disposed here and almColumnLetters is rebuilt empty, so column
                    ' letters from the editing session do not carry into the next report.
                    FormSetupEdit.Dispose()
                    almColumnLetters = New ArrayList
                    If Not bEOM Then

                        ' Unlock failures are swallowed, so Finally always completes with the
                        ' cursor and flags already reset.
                        Try
                            qsubUnLock("M")
                        Catch
                        End Try
                    End If

                End Try
            End With

        End If

        ' Polls every 500 ms until the thread checked by qfunIs2014NthreadAlive has ended, so the
        ' cleanup below does not reset state that thread may still use; any exception from the
        ' check ends the wait.
        Try 'wait for thread 2014 to die
            Do Until qfunIs2014NthreadAlive() = False
                Call System.Threading.Thread.Sleep(500)

            Loop


        Catch
        End Try

        ' Cleared after the wait so a cancel or error from the editor session does not stop the
        ' next report run.
        bmCancelPBar = False
        imError = 0
        aGLArrayList = New ArrayList
        Call psubCleanUp()
	End Sub
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths


    ''' <summary>
    ''' Runs the report's task chain. The string in samReports(0, 2) is upper-cased and split on
    ''' spaces, and each token is a two-letter task code followed by a suffix. For example "SW03"
    ''' gives task SW, sZZ "03" and report number 3, while "CPBONYD" gives task CP, sZZ "BONYD" and
    ''' report number 0 because CInt fails. Most failures set sReportError and leave imError nonzero
    ''' for the caller, then Exit For skips the remaining tasks.
    ''' </summary>
    Friend Sub psubDoReports()
        Dim bOkayToEditReportRecord As Boolean = False
        ' amCF has indices 0 to 14; only 1 (calc-through) and 2 (calc-from) are filled here, and
        ' the CR cases pass calc-from then calc-through to modfunThisPeriodFullName.
        amCF = New String(14) {}
        amCF(1) = tboxCalcThru.Text
        amCF(2) = tboxCalcFrom.Text
        Dim samTasks() As String
        Dim smReportsCombined As String = UCase(samReports(0, 2))


        ' The export task is appended last, so it runs only if every earlier task finished without
        ' ending the loop.
        If CBExportReport.Checked = True Then
            smReportsCombined += " ER00"
        End If

        samTasks = Split(smReportsCombined, " ", -1, CompareMethod.Text)
        ' iTaskNumber is a shared field rather than a local, so the routines called from the loop
        ' can see which task is current.
        iTaskNumber = 0
        Dim smTask As String
        Dim iReportNumber As Integer
        Dim sZZ As String

#Disable Warning BC42016 ' Implicit conversion from 'Integer' to 'Integer'.
        For iTaskNumber = 0 To UBound(samTasks)
            bmMoreReportsAreComing = False
            bOkayToEditReportRecord = False
            smTask = samTasks(iTaskNumber).Substring(0, 2)
            sZZ = samTasks(iTaskNumber).Substring(2)
            bColumnsShifted = False
            Try
                iReportNumber = CInt(sZZ)
            Catch
                iReportNumber = 0
            End Try
            ' Tells called routines whether another task follows this one; the last token leaves
            ' it False.
            If iTaskNumber < UBound(samTasks) Then bmMoreReportsAreComing = True
            Select Case smTask
                Case "ER"
                    ' Skips the export when an earlier task left a nonzero imError without ending
                    ' the loop.
                    If imError <> 0 Then Exit Select
                    If alReportExport.Count > 0 Then
                        Call psubExportTheReport()
                    End If
                Case "RE"
                    Call psubReadMaster()
                    If imError > 0 Then
                        ' Code 103 sets no message here and keeps whatever sReportError already
                        ' holds; any code other than 101 to 103 gets the generic message added in
                        ' front by psubReportError.
                        If imError = 101 Then
                            sReportError = "There was a problem unpacking the number of fields in the first record."
                        ElseIf imError = 102 Then
                            sReportError = modDatafunMasterRecordsLackFields()
                        ElseIf imError = 103 Then
                        Else
                            psubReportError("A problem occurred during the Read Master File routine.")
                        End If
                        bmIamRerunningaReport = False
                        Exit For
                    End If
                    ' The 101 message shows the first record carries the field count, so a file
                    ' with fewer than two records is treated as having no data records.
                    If imTotalRecords < 2 Then
                        imError = 1
                        bmIamRerunningaReport = False
                        sReportError = smFeed & "Master File has no records." & smFeed
                        Exit For
                    End If
                Case "SA"
                    Call psubSaveMaster()
                Case "CP"
                    ' The progress bar is only driven while a worker thread is running; CR below
                    ' does the same.
                    If qfunIsEitherThreadAlive() Then Call qsubPBar(-1, alWork.Count, "Creating Partial field Subtotals")
                    ' sZZ selects a named routine that replaces alWork with its result; an unknown
                    ' name leaves alWork unchanged.
                    Select Case UCase(sZZ)
                        Case "BONYD"
                            alWork = modPrograms.modProgramfunBONYDebit(alWork)
                        Case "BONYC"
                            alWork = modPrograms.modProgramfunBONYCredit(alWork)
                        Case "MYREPORT"
                            alWork = modprogramfunMYREPORT(alWork)
                        Case "MYSUBTOTALS"
                            ' Extra description fields are added starting at position imMaxFields
                            ' + 1, and only when bmMySubtotalsSplitField2 is set.
                            If bmMySubtotalsSplitField2 = True Then
                                alWork = modSortfunAddExtraDescFields(alWork, imMaxFields + 1)
                            End If
                    End Select
                Case "CR"
                    If qfunIsEitherThreadAlive() Then Call qsubPBar(-1, alWork.Count, "Creating partial field Subtotals")
                    Dim bDisplayReportView As Boolean = True
                    ' imRVWidthReportNumber is saved here and restored after the view, so the
                    ' value 39 set by a named report applies only to this report's view.
                    Dim iHoldRVReportNumber As Integer = imRVWidthReportNumber
                    Select Case UCase(sZZ)
                        Case "VALREREL1520CODES"
                            Call modReportingSortWork(alWork, "09,10", "09,10", "VALREREL1520CODES", bIWasbmReportDetail, modfunThisPeriodFullName("ThisPeriod", amCF(2), amCF(1)), "Trial balance testing for VALREREL1520Codes")
                            imRVWidthReportNumber = 39
                        Case "SMARTSHEET"
                            Call modReportingSortWork(alWork, "10,09,11", "10,09,11", "SMARTSHEET", bIWasbmReportDetail, modfunThisPeriodFullName("ThisPeriod", amCF(2), amCF(1)), tboxReportName.Text)
                            imRVWidthReportNumber = 39
                            bmFormReportViewCanPrint = False
                            bmFormReportViewShowOkayToGraphMessage = True
                    End Select

                    ' The report view opens only if nothing cancelled during the sort; landscape
                    ' is forced on and the printer flag off for the view, and both are restored
                    ' right after.
                    If bmCancelPBar = False Then
                        If bDisplayReportView Then
                            Dim bHoldPrinter As Boolean = bmReportPrinter
                            Dim bHoldbmLandscape As Boolean = bmLandscape
                            bmLandscape = True
                            bmReportPrinter = False
                            bmAllowPBarToCancel = True
                            Try
                                Call qfunOpenAForm(FPBarForm, "REPORTVIEW")
                            Catch
                            End Try
                            bmReportPrinter = bHoldPrinter
                            bmLandscape = bHoldbmLandscape
                            ' salPage is emptied after the view so its pages are not reused by a
                            ' later report.
                            salPage = New ArrayList
                        End If

                    End If
                    imRVWidthReportNumber = iHoldRVReportNumber
                    ' These two flags return to their defaults after every CR task, undoing what
                    ' SMARTSHEET set.
                    bmFormReportViewCanPrint = True
                    bmFormReportViewShowOkayToGraphMessage = False
                Case "CW"
                    Call psubCreateWork(iReportNumber)
                    ' An empty work file ends the chain with a filter message before imError is
                    ' checked, so an iWorkCount of 0 takes priority over any error code.
                    If iWorkCount = 0 Then
                        imError = 1
                        bmIamRerunningaReport = False
                        sReportError = "No records meet the Filter value selection criteria"
                        Exit For
                    End If
                    If imError > 0 Then 'this is only here to protect the work file from error during the add date back routine.
                        bmIamRerunningaReport = False
                        psubReportError("Problem creating the work file.")
                        Exit For
                    End If
                    qsubShrink()
                    'create alvonia file
                    If UCase(smSSJournalCustomUploadCreate) = "ALVONIA-DONOTDOTHISANYMORE" Then
                        ' This branch needs iAlvoniaFileNumber above 0, and it ends the chain if
                        ' the rebuilt work file comes back empty.
                        If iAlvoniaFileNumber > 0 Then
                            alWork = modfunALVONIAcreatefile(alWork)
                            iWorkCount = alWork.Count
                            If iWorkCount = 0 Then
                                imError = 1
                                bmIamRerunningaReport = False
                                sReportError = "No records meet the selection criteria"
                                Exit For
                            End If
                        End If
                    End If
                    ' Narrowing to new records happens only in end-of-month runs that create
                    ' history, and only when all of these hold: the calc-from month is earlier
                    ' than the month in smDate, the work file is not empty, the history warning
                    ' has been shown, and the custom upload setting is "QUANTA".
                    If bmCreateHistory AndAlso bEOM Then
                        If modDateYYMM(tboxCalcFrom.Text) < modDateYYMM(smDate) Then
                            If alWork.Count > 0 Then
                                If bHistoryExistsWarningWasDisplayed = True Then
                                    Select Case smSSJournalCustomUploadCreate
                                        Case "QUANTA"
                                            Call psubExtractNewRecordsFromWork()
                                    End Select
                                End If

                            End If
                        End If
                    End If

                Case "SW"
                    Call psubSortWork(iReportNumber)
                    If imError > 0 Then
                        ' Codes below 100 are reported as errors; codes of 100 and above are
                        ' cleared and end the chain with no message. PW, UW, EW, FP and FE use the
                        ' same split.
                        If imError < 100 Then
                            Call psubReportError("Problem with Sort Work Preset Number " & iReportNumber)
                            Exit For
                        End If
                        imError = 0
                        Exit For
                    End If
                Case "PW"
                    Call psubPrintWork(iReportNumber, True)
                    ' Cleared after every print so colour column formats do not carry into the
                    ' next print task.
                    smPopulateExcelWithColorColumnFormats = ""
                    If imError > 0 Then
                        If imError < 100 Then
                            psubReportError("Problem with Print Work Preset Number " & iReportNumber)
                        Else
                            imError = 0
                        End If
                        bmIamRerunningaReport = False
                        Exit For
                    Else
                        ' Records that this print succeeded during a rerun that allows editing a
                        ' report record; the cancel handling at the bottom of the loop then keeps
                        ' bmIamRerunningaReport set.
                        If bmOkayToEditAReportRecord = True Then
                            If bmIamRerunningaReport = True Then
                                bOkayToEditReportRecord = True
                            End If
                        End If

                    End If
                Case "UW"
                    ' UW and EW call the same print routine as PW but pass False as the second
                    ' argument.
                    Call psubPrintWork(iReportNumber, False)
                    If imError > 0 Then
                        If imError < 100 Then
                            psubReportError("Problem creating the Upload file.  Preset Number " & iReportNumber)
                        Else
                            imError = 0
                        End If
                        Exit For
                    End If
                Case "EW"
                    Call psubPrintWork(iReportNumber, False)
                    If imError > 0 Then
                        If imError < 100 Then
                            psubReportError("Problem creating the Export File. Preset Number " & iReportNumber)
                        Else
                            imError = 0
                        End If
                        Exit For
                    End If
                Case "AQ"
                    If bmAllocate Then
                        Call psubALLOCATE()
                        almMethods = New ArrayList
                        almCostCenters = New ArrayList
                    End If
                    ' Checked even when bmAllocate is False, so an imError left by an earlier task
                    ' stops the chain here.
                    If imError > 0 Then
                        psubReportError("Problem with Allocating.  Preset# " & iReportNumber)
                        Exit For
                    End If
                    Select Case smSSJournalCustomUploadCreate
                        Case "ALVONIA"
                            almJVArray = modfunALVONIA()
                            If almJVArray.Count = 0 Then
                                ' An empty result cancels the rest of the chain only when the
                                ' Alvonia file number is above 1.
                                If iAlvoniaFileNumber > 1 Then
                                    bmCancelPBar = True
                                    qsubOK(smFeed & "No records found for: " & sAlvoniaIntercompanyName & smFeed, "No records found")
                                End If
                            End If
                    End Select
                Case "JA"
                    ' The second journal voucher is printed only when allocation is enabled and at
                    ' least one allocation happened.
                    If bmAllocate = True AndAlso bmDidAnyAllocationsOccur = True Then
                        Call psubJVPRINTARRAY()
                        If imError > 0 Then
                            psubReportError("Problem with Second Journal Voucher for Allocations.")
                            Exit For
                        End If
                    End If
                ' sZZ names the custom upload; UC passes True and UN passes False as the second
                ' argument.
                Case "UC", "UN"
                    If bmUpload Then
                        If smTask = "UC" Then
                            Call psubUCUNCustomUploadFile(sZZ, True)
                        ElseIf smTask = "UN" Then
                            Call psubUCUNCustomUploadFile(sZZ, False)
                        End If
                        If imError > 0 Then
                            psubReportError("Problem creating the Upload File.")
                            Exit For
                        End If
                    End If
                Case "FP"
                    Call psubFutureBegin()
                    If imError > 0 Then
                        If imError < 100 Then
                            psubReportError("Problem encountered with Future Projections during calculations.")
                            Exit For
                        Else
                            imError = 0
                            Exit For
                        End If
                    End If
                Case "FE"
                    Call psubFutureCreateExportFile()
                    If imError > 0 Then
                        If imError < 100 Then
                            psubReportError("Problem encountered with Future Projections while creating Export File.")
                            Exit For
                        Else
                            imError = 0
                            Exit For
                        End If
                    End If
                Case "AR"
                    Call psubAuditReport(iReportNumber)
                    ' Audit errors and cancels end the chain with imError cleared, so these tasks
                    ' never hand an error code to the caller.
                    If imError > 0 Or bmCancelPBar Then
                        imError = 0
                        Exit For
                    End If
                Case "A2"
                    Call psubAuditRecap()
                    If imError > 0 Or bmCancelPBar Then
                        imError = 0
                        Exit For
                    End If
            End Select
            ' Reset after every task so a width number or edit permission set for one task does
            ' not apply to the next.
            imRVWidthReportNumber = 0
            bmOkayToEditAReportRecord = False
            ' A cancel from any task ends the chain. The rerun flag survives only when a PW task
            ' in this pass set bOkayToEditReportRecord, and the Alvonia rerun list is emptied.
            If bmCancelPBar = True Then
                If bOkayToEditReportRecord = False Then bmIamRerunningaReport = False
                If bmCancelPBar = True Then
                    sAlvoniaIntercompanyReruns = New ArrayList
                End If
                bmMoreReportsAreComing = False
                Exit For
            End If
        Next
#Enable Warning BC42016 ' Implicit conversion from 'Integer' to 'Integer'.
        ' The shared work lists are emptied after the chain, whether it finished or stopped early,
        ' so no records remain for the next run.
        imRVWidthReportNumber = 0
        bmMoreReportsAreComing = False
        Call qsubShrink()
        alWork = New ArrayList
        sList = New ArrayList
        almJVArray = New ArrayList
    End Sub

    ''' <summary>
    ''' Narrows alWork to records whose field 3 date falls in the calc-from month, optionally
    ''' letting the user choose among them. If no record, or every record, falls in that month,
    ''' alWork is left as is and no question is asked. Otherwise an option box lists the matching
    ''' records. Choosing C sets bmCancelPBar, the first row keeps the full alWork, and any other
    ''' choice replaces alWork with just the chosen records and updates iWorkCount.
    ''' </summary>
    Private Sub psubExtractNewRecordsFromWork()


        Dim alTemp As New ArrayList
        Dim iCount As Integer = 0

        Dim sPosDate As String
        Dim slist2 As ArrayList = New ArrayList


        Call qsubPBar(-1, alWork.Count, "Reading History File and extracting new records for that month")
        Dim iRecordCount As Integer = 0

        For iCount = 0 To alWork.Count - 1

            Call modUnpack(alWork(iCount))
            If modDateYYMM(samRecord(3)) = modDateYYMM(tboxCalcFrom.Text) Then

                alTemp.Add(alWork(iCount))
                ' Each key is field 30 formatted to 7 characters by modFormatRight, followed by
                ' the record's position in alTemp formatted the same way. Sorting therefore orders
                ' records by field 30, and Substring(7) reads back the 7-character position, which
                ' CInt turns into the index into alTemp.
                slist2.Add(modFormatRight(samRecord(30), 7) & modFormatRight(iRecordCount, 7))
                iRecordCount += 1
            End If
            If iCount > 1 Then Call qsubPBar(iCount, alWork.Count)

        Next

        Call qsubPBar(alWork.Count)

        If alTemp.Count > 0 Then

            Try
                ' A sort failure is ignored, which leaves the keys in the order they were
                ' gathered.
                slist2.Sort()
            Catch ex As Exception

            End Try


            ' The question is asked only when some, but not all, records match the month.
            If alTemp.Count < alWork.Count Then

                alFormOptionArray = New ArrayList
                ' The year is taken from the four characters starting at index 6 of tboxCalcFrom,
                ' so that text must be at least ten characters long.
                sPosDate = modFunGetAlphaMonth(tboxCalcFrom.Text) & ", " & tboxCalcFrom.Text.Substring(6, 4)
                Dim sQuestion As String = "You are rerunning a Monthly Posting for a prior month: " & sPosDate & "." & smFeed
                sQuestion &= "A new History File consisting of ALL records has been updated for " & sPosDate & "." & smFeed
                sQuestion &= smFeed
                sQuestion &= "However, because a prior month is being reported, options exist regarding new records having Begin dates for that month." & smFeed
                sQuestion &= cmItalic & cmFont08 & "      (perhaps you have since added new records for " & sPosDate & " which were not included in the " & sPosDate & " History File and" & smFeed
                sQuestion &= cmItalic & cmFont08 & "       those are the only records which should appear on the Journal Voucher)" & smFeed
                sQuestion &= "The records listed below contain a Begin Date falling with the Monthly Posting date of " & sPosDate & "." & smFeed
                sQuestion &= "     If you want subsequent reporting only for one or more records on the list, select those records." & smFeed
                sQuestion &= smFeed
                sQuestion &= "Choices:" & smFeed
                sQuestion &= "     Select the first row.  ALL records will be included on subsequent reports (even if other rows are selected)." & smFeed
                sQuestion &= "     Select one or more records to limit subsequent reporting to those records only." & smFeed
                sQuestion &= "     C = Cancel subsequent reporting (bearing in mind the History File has already been created)." & smFeed
                ' The question ends with column headings separated by cmChar, for the option box.
                sQuestion &= cmChar & "ID" & cmChar & "50" & cmChar & "Begin Date and Description" & cmChar
                sQuestion &= "10"
                ' Row 0 carries the value "0", which is what the check on the first returned
                ' selection looks for.
                alFormOptionArray.Add("0" & cmChar & "Select this row to include ALL records (other selections will be ignored).")
                ' Rows are added in sorted key order; each shows field 30 as its ID and the date
                ' and description as its text.
                For iCount = 0 To alTemp.Count - 1
                    Dim iRecordNumber As Integer = CInt(slist2(iCount).ToString.Substring(7))

                    Call modUnpack(alTemp.Item(iRecordNumber))
                    Dim sSelect As String = samRecord(3) & "  " & samRecord(1)
                    alFormOptionArray.Add(samRecord(30) & cmChar & sSelect)

                Next

                Dim s As String = ModForm.qfunOptionBox(Me, sQuestion, "Create reports for ALL or selected records only", "M", "C", "", True)
                Me.Refresh()
                alFormOptionArray = New ArrayList
                If s = "C" Then
                    bmCancelPBar = True
                Else
                    ' The selections come back in smHelpDescription separated by cmChar. If the
                    ' first one is "0", the full alWork is kept even when other rows were also
                    ' selected.
                    Dim sList() As String = Split(smHelpDescription, cmChar, -1, CompareMethod.Text)
                    If Trim(sList(0)) = "0" Then
                        'no sorting needed.
                    Else
                        alWork = New ArrayList
                        Call qsubPBar(-1, UBound(sList), "Extracting selected records")
                        For iCount = 0 To UBound(sList)
                            ' Each returned value minus one is used as a position in the sorted
                            ' keys, so a selection of 3 reads slist2(2); the position stored at
                            ' the tail of that key then picks the record from alTemp.
                            Dim iRec As Integer = CInt(sList.GetValue(iCount)) - 1
                            Dim iRecordNumber As Integer = CInt(slist2(iRec).ToString.Substring(8))
                            alWork.Add(alTemp(iRecordNumber))
                            If iCount > 1 Then Call qsubPBar(iCount, UBound(sList))
                        Next

                        alTemp = New ArrayList
                        iWorkCount = alWork.Count
                        Call qsubPBar(UBound(sList))

                    End If
                End If
                ' smHelpDescription and the option list are cleared so a later option box does not
                ' read these selections.
                smHelpDescription = ""
                alFormOptionArray = New ArrayList

            End If
        End If
        alFormOptionArray = New ArrayList
    End Sub

    ''' <summary>
    ''' Puts sDefault in front of any message already in sReportError, joined by smFeed, and stores
    ''' the result back. For example, with sDefault "Problem creating the work file." and an
    ''' existing message "Bad field", sReportError becomes the default, then smFeed, then "Bad
    ''' field". If the existing message is blank or only spaces, the result is just sDefault.
    ''' </summary>
    Private Sub psubReportError(ByVal sDefault As String)
        Dim sHold As String = sDefault
        If Trim(sReportError) <> "" Then
            sHold = sHold & smFeed & sReportError
        End If
        sReportError = sHold
    End Sub


End Class
