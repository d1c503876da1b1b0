Option Strict Off
Option Explicit On

Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports System.IO

Partial Public Class FormReportFASBbond
    Inherits MasterForm

    Friend Sub psubDoReports()
        'Dates
        ReDim amCF(14)
        ' amCF(1) holds the thru date and amCF(2) the from date. Other routines read these
        ' slots, and a future run replaces amCF(2).
        amCF(1) = tboxCalcThru.Text
        amCF(2) = tboxCalcFrom.Text

        Dim asTasks() As String
        Dim sReportCode As String
        Dim L As Integer
        Dim sPresetNumber As String

        ' The code is upper-cased so it matches the upper-case prefixes in the Select below.
        sReportCode = UCase(samReports(0, 2)) 'these are inputted on the Edit Preset & Campaigns screen.
        If CBExportReport.Checked Then sReportCode += " ER00"

        asTasks = Split(sReportCode, " ", -1, CompareMethod.Text)

        'Each element is a report production instruction. Here is how they are formatted:
        '**Two letters indicate the action to be performed
        '**The next letter is the letter for the section menu # (AD=A,R=D).
        '**The following number, blank for now, will be the Submenu # if that is needed.
        '** VERY IMPORTANT that all TASKS have the same number of characters!!!!!!
        Dim sPrefix As String
        ' Every task is split into a two-letter prefix and the rest. A task shorter than two
        ' characters makes Substring throw, and so does an empty entry from doubled spaces.
        ' For example, "PW12" gives prefix "PW" and preset "12", while "CPBONYD" gives "CP"
        ' and "BONYD".
        For iTaskNumber = 0 To UBound(asTasks)
            sPrefix = asTasks(iTaskNumber).Substring(0, 2)
            sPresetNumber = asTasks(iTaskNumber).Substring(2)
            ' Reset for each task, so one task's shift does not carry into the next.
            bColumnsShifted = False 'We shift some columns for some monthly's due to leap year.
            Try
                ' Text presets such as "BONYD" fail CInt and leave L at 0. The CP task reads
                ' sPresetNumber as text instead.
                L = CInt(sPresetNumber)
            Catch
                L = 0
            End Try

            bFinalized = False
            iFinalized = 0

            Select Case sPrefix
                Case "ER", "FP", "FE", "AR", "A2" 'sPrefix consists of two letters. Do these instructions "as per the 3-character code. Note some don't need the number part. These tasks are "away" from the normal work flow, so they are not counted in the %'s.
                    'IF it is "ER", "FP", "FE", "AR", just disregard.

                Case "RE" 'Read Loan File (History File)
                    psubReadMaster()
                    ' Leaving the Select here lets the cancel check after the Select end the
                    ' loop.
                    If bmCancelPBar Then Exit Select
                    If imError > 0 Then
                        Select Case imError
                            Case 101
                                sReportError = "There was a problem unpacking the number of fields in the first record."
                            Case 102
                                sReportError = "The number of fields in your Master Records should be: " & CStr(imMaxFields) & smFeed
                                sReportError += "The current field count is: " & CStr(UBound(samRecord)) & smFeed
                                sReportError += "Please close this window and go into the Records screen (Create/Edit/Delete)." & smFeed
                                sReportError += "Doing so will automatically update your records, afterwhich you can run this report." & smFeed
                            Case 103
                            Case Else
                                psubReportError("A problem occurred during the Read Master File routine.")
                        End Select
                        ' Any error from reading ends the task list. Code 103 sets no message
                        ' of its own here.
                        Exit For
                    ElseIf imTotalRecords = 0 Then
                        ' A read that finds no records is treated as error 1, so no later task
                        ' runs on an empty file.
                        imError = 1 : sReportError = "There are no records in the History file." : Exit For
                    End If

                Case "CP"
                    If qfunIsEitherThreadAlive() Then
                        qsubPBar(-1, alWork.Count, "Creating partial field Subtotals: Task " & iTaskNumber)
                    End If
                    'Selected from Create and Print Transition tape verification list: show field totals.
                    Select Case UCase(sPresetNumber)
                        Case "BONYD"
                            alWork = modProgramfunBONYDebit(alWork)
                        Case "BONYC"
                            alWork = modProgramfunBONYCredit(alWork)
                        Case "MYREPORT"
                            alWork = modprogramfunMYREPORT(alWork)
                    End Select

                Case "CW" 'Create Work
                    psubCreateWork(L)
                    ' The empty-selection check comes before the imError check, so an empty
                    ' work file gets its own message instead of the generic one.
                    If iWorkCount = 0 Then
                        imError = 1
                        sReportError = "No records meet the selection criteria"
                        Exit For
                    ElseIf imError > 0 Then
                        psubReportError("Problem creating the work file.")
                        Exit For
                    End If
                    qsubShrink()

                Case "SW" 'Sort Work
                    psubSortWork(L)
                    ' Error codes: zero or below means carry on. Codes 1 to 99 are reported
                    ' with the preset number and stop the run. Codes of 100 and above also
                    ' stop the remaining tasks, but imError is reset to 0, so no error reaches
                    ' the caller.
                    If imError <= 0 Then
                        'Do nothing
                    ElseIf imError < 100 Then
                        psubReportError("Problem with Sort Work Preset Number " & CStr(L))
                        Exit For
                    Else
                        imError = 0
                        Exit For
                    End If

                Case "PW" 'Print Work
                    psubPrintWork(L, True)
                    If imError <= 0 Then
                        'Do nothing
                    ElseIf imError < 100 Then
                        psubReportError("Problem with Print Work Preset Number " & CStr(L))
                        Exit For
                    Else
                        imError = 0
                        Exit For
                    End If

                Case "UW" 'Create Upload File
                    psubPrintWork(L, False)
                    If imError <= 0 Then
                        'Do nothing
                    ElseIf imError < 100 Then
                        psubReportError("Problem creating the Upload file.  Preset Number " & CStr(L))
                        Exit For
                    Else
                        imError = 0
                        Exit For
                    End If

                Case "EW" 'create Export File
                    psubPrintWork(L, False)
                    If imError <= 0 Then
                        'Do nothing
                    ElseIf imError < 100 Then
                        psubReportError("Problem creating the Export File. Preset Number " & CStr(L))
                        Exit For
                    Else
                        imError = 0
                        Exit For
                    End If

                Case "AQ"
                    If bmAllocate Then
                        psubALLOCATE()
                        ' The method and cost-center lists are cleared after each allocation
                        ' pass.
                        almMethods = New ArrayList
                        almCostCenters = New ArrayList
                    End If
                    If imError <= 0 Then
                        'Do nothing
                    Else
                        psubReportError("Problem with Allocating.  Preset# " & CStr(L))
                        Exit For
                    End If

                Case "JA"
                    If bmAllocate Then
                        ' The second journal voucher is only printed when allocations actually
                        ' happened.
                        If bmDidAnyAllocationsOccur Then
                            psubJVPRINTARRAY()
                            If imError <= 0 Then
                                'Do nothing
                            Else
                                psubReportError("Problem with Second Journal Voucher for Allocations.")
                                Exit For
                            End If
                        End If
                    End If

                Case "UC", "UN"
                    modListViewInitializePrint()

                    If bmUpload Then
                        If sPrefix = "UC" Then
                            psubUCUNCustomUploadFile(sPresetNumber, True)
                        ElseIf sPrefix = "UN" Then
                            psubUCUNCustomUploadFile(sPresetNumber, False)
                        End If
                        If imError > 0 Then
                            psubReportError("Problem creating the Upload File.")
                            Exit For
                        End If
                    End If

            End Select
            ' This is checked after every task, so a cancel during any task skips all the
            ' tasks after it.
            If bmCancelPBar Then Exit For
        Next

        ' The work lists are cleared however the loop ended, whether it finished, failed or
        ' was cancelled.
        qsubShrink()
        alWork = New ArrayList
        sList = New ArrayList
        almJVArray = New ArrayList

    End Sub

    Private Sub psubReportError(ByVal sDefault As String)
        'End the report with the most specific error message.
        Dim sNewError As String

        sNewError = sDefault
        ' The default message goes first and any specific message follows it. For example,
        ' "Problem creating the work file." becomes that line, then smFeed, then the stored
        ' detail.
        If Not Trim(sReportError) = "" Then sNewError = sNewError & smFeed & sReportError

        sReportError = sNewError

    End Sub

    Private Sub psubReadMaster()

        Dim ihistoryfiles As Integer
        Dim iMaxPP As Integer

        imTotalRecords = 0
        ' With iMaxPP at 1 the loop runs once. Exit For still reaches the closing lines after
        ' the loop, but Exit Sub does not.
        iMaxPP = 1

        For ihistoryfiles = 1 To iMaxPP

            If bEOM Or bFASBFuture Then

                'This is Bonds FASB ONLY
                'publish errors or report, then check for errors. 
                'Keep UBER and LM1E the same for File. Change to Common to \History\ folder on report.
                Dim sReportDate As String = modFunGetAlphaFullMonth(tboxCalcFrom.Text) & ", " & tboxCalcFrom.Text.Substring(6, 4)

                alFASBErrors = New ArrayList
                ' This header is always the first entry. A count above 1 later on therefore
                ' means at least one import error was added.
                alFASBErrors.Add("Error Exception listing for " & sReportDate & "  Import file: " & sFASBImportFileName)

                Select Case smAPPU
                    Case "ABQ"
                        'FOR FUTURE PROCESSING.
                        If bFASBFuture Then
                            ' A future run calculates from sFASBFutureFromDate instead of the
                            ' screen's from date.
                            amCF(2) = sFASBFutureFromDate
                        End If

                        Try

                            Select Case UCase(sFASBImportTableName)
                                Case "COMMON"
                                    modsubFASBbondCommon(Me, sHistoryFileName, sHistoryFileNamePriorMonth, tboxCalcThru.Text, bFASBFuture)
                                Case Else
                                    modsubFASBbondCommon(Me, sHistoryFileName, sHistoryFileNamePriorMonth, tboxCalcThru.Text, bFASBFuture)

                            End Select
                        Catch ex As Exception
                            Dim sEx As String = "The following error occurred in the Calculation module for " & sFASBImportTableName & "." & smFeed
                            sEx += smFeed
                            sEx += ex.Message.ToString & smFeed & ex.ToString & smFeed
                            qfunMsgBox(sEx, "Error in Calculation module", "O", ")", "1")
                            ' A calculation failure cancels the whole run with no records.
                            imTotalRecords = 0
                            bmCancelPBar = True
                            salPage = New ArrayList
                            Exit For
                        End Try

                    Case Else

                End Select

                If bmCancelPBar Then
                    salPage = New ArrayList
                    almRecords = New ArrayList
                    Exit For

                ElseIf alFASBErrors.Count > 1 Then 'if so then you know there are records to report on. Ask the use if they want to cancel processing to review them.
                    salPage = New ArrayList
                    salPage.Add(cmLineOne)
                    salPage.Add("<Underline>")
                    salPage.AddRange(alFASBErrors)
                    alFASBErrors = New ArrayList
                    imTitleLines = 2
                    salPage.Add(" ")
                    sReportFormat = "Import Error Exception Listing"
                    imTitleLines = 1
                    ' The printer setting is switched off only for this error listing and is
                    ' restored afterwards.
                    Dim bPrinter As Boolean = bmReportPrinter
                    bmReportPrinter = False
                    psubPrintit()
                    bmReportPrinter = bPrinter
                    qsubPBar(-1, 100, "Please wait ....")
                    Dim sResponse As String = ""
                    ' With no records there is nothing to continue with, so the answer is
                    ' forced to "C" and the run is cancelled without asking.
                    If almRecords.Count > 0 Then
                        Dim sMessage As String = almRecords.Count & modfunPlural(almRecords.Count, " record is", " records are") & " in the file." & smFeed
                        sMessage += smFeed
                        sMessage += "Continue processing?" & smFeed
                        sResponse = qfunMsgBox(sMessage, "Response to Error Listing", "YC", "C", "")
                    Else
                        sResponse = "C"
                    End If
                    If sResponse = "C" Then
                        imTotalRecords = 0 'Clear out the array list.
                        bmCancelPBar = True
                        salPage = New ArrayList
                        Exit For
                    End If
                End If

                salPage = New ArrayList
                'ok so everything is OK so far. Save that History file!

                If almRecords.Count > 0 Then
                    ' Future months are never written to the history file.
                    If Not bFASBFuture Then
                        psubSaveLoanHistory()
                    End If

                    ' If saving was cancelled, the records are dropped so later tasks don't
                    ' run on an unsaved file.
                    If bmCancelPBar Then almRecords = New ArrayList
                End If

            Else 'not end of the month

                If bmCancelPBar Then Exit Sub 'If user pushed ESC, drop everything.

                qsubPBar(-1, 100, "Reading History.  Please wait ....  Task " & iTaskNumber + 1)

                ' No history file for the month leaves nothing to read (an empty name would read the file
                ' named last).
                If Trim(sHistoryFileName) = "" Then almRecords = New ArrayList Else almRecords = modDataFunReadAnyFileNew(sHistoryFileName, "History File")
                qsubPBar(102, 0, "")

            End If
        Next ihistoryfiles

        alFASBErrors = New ArrayList
        imTotalRecords = almRecords.Count
        ' imError and bOkayToSaveMaster are only cleared when the run was not cancelled.
        If bmCancelPBar = False Then imError = 0 : bOkayToSaveMaster = False
    End Sub

    Private Sub psubSaveLoanHistory()

        bOkayToSaveMaster = False
        If bFASBFuture Then  'future months should never be posted
            Exit Sub
        End If

        Dim lDateDifference As Long
        lDateDifference = modCalcTime(modGetDate(smDate, True), modGetDate(amCF(2), True), 1)
        If lDateDifference > 0 Then Exit Sub 'Posting Date is earlier or same month as the report's ending date. Don't save it.
        ' The year comes from positions 6 to 9 of amCF(2) and the month from positions 0 and
        ' 1. The file name is the year, then the month, then sqFileMaster. The folder is
        ' "EOM", then the year, then "File", then the company number.
        Dim sFolder As String = amCF(2).Substring(6, 4)

        Dim sFoldersub = "EOM" & sFolder & "File" & CStr(imCompanyNumber)
        Dim sFileName As String = sFolder & amCF(2).Substring(0, 2) & sqFileMaster
        Dim sDescription As String = "History file for: " & modFunGetAlphaFullMonth(amCF(2)) & ", " & amCF(2).Substring(6)
        If qfunCreateNewSubFolder(sFoldersub) = False Then Exit Sub
        ' This appends to sqFullFileName rather than assigning it, so it relies on the folder
        ' path already being in sqFullFileName when this line runs.
        sqFullFileName += "\" & sFileName
        'just process the unload the same as upload file.

        'FIRST write the History file. 
        Dim swWriter As StreamWriter
        Dim I As Integer
        Dim iRecordCount As Integer
        qsubPBar(0, almRecords.Count, "Saving History File")
        iRecordCount = 0
        Try
            ' The archive call runs before CreateText, which overwrites any file of the same
            ' name.
            ModForm.qsubArchive(sqFullFileName, 0)
            imError = 0
            swWriter = File.CreateText(sqFullFileName)
            For I = 0 To almRecords.Count - 1
                swWriter.WriteLine(almRecords.Item(I))
                iRecordCount += 1
                ' The progress bar is updated every 200 records.
                If iRecordCount Mod 200 = 0 Then qsubPBar(iRecordCount, 0, " ")
            Next
            swWriter.Flush()
            swWriter.Close()
            qsubPBar(almRecords.Count + 1, 0, " ")
            sHistoryFileName = sqFullFileName 'this is like qsubSaveCommon. we want to store the file name of the most recently first mashed up History File file name for use in other processes.
            ' The file name is only added once, no matter how often the same month is saved.
            If alHistoryFiles.IndexOf(sHistoryFileName) < 0 Then
                alHistoryFiles.Add(sHistoryFileName)
            End If
        Catch ex As Exception
            If swWriter IsNot Nothing Then
                Try
                    swWriter.Close()
                Catch
                End Try
            End If
            sReportError = "Error when saving records in " & sDescription & smFeed
            sReportError += "File name: " & sqFullFileName & smFeed
            sReportError += smFeed & smFeed
            sReportError += "Processing is canceled." & smFeed
            sReportError += smFeed & smFeed & ex.ToString
            qfunMsgBox(sReportError, "Error creating History file", "K", "K", "1")
            ' The message is shown here and then cleared, so psubReportError won't append it
            ' to a later message. The cancel flag stops the remaining tasks.
            sReportError = ""
            bmCancelPBar = True
            Exit Sub
        End Try

    End Sub

End Class
