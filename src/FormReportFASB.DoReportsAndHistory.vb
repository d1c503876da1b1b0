' Runs a report as a chain of tasks read from a space-separated task string. In each token, the
' first two characters pick the task type and the rest give a preset number or sub-selector. The
' loop gets records from an import routine or a saved history file, then builds, sorts and prints
' a work list, and can also run allocation, journal and upload steps. Tasks pass results through
' shared fields such as imError, sReportError, alWork, almRecords and bmCancelPBar, so each task
' relies on earlier ones having filled them. The loop stops at the first reported error or a
' cancel.
Imports System.IO
Imports RENLAVO.ModFASB
Imports RENLAVO.ModFASBICOMMON
Imports RENLAVO.ModFASBoldIMPORT
Imports RENLAVO.ModPDQ

Partial Public Class FormReportFASB
    Inherits MasterForm

    Friend Sub psubDoReports()

        ' ReDim gives indices 0 to 14, but only 1 and 2 are set here. Index 2 holds the from date,
        ' which psubReadMaster may replace in future mode and psubSaveLoanHistory uses to name the
        ' history file.
        ReDim amCF(14)
        amCF(1) = Me.tboxCalcThru.Text
        amCF(2) = Me.tboxCalcFrom.Text

        Dim sa() As String
        ' The task string is upper-cased, and ER00 is appended when exporting. For example "RE00
        ' CW01 SW02 PW03" becomes "RE00 CW01 SW02 PW03 ER00".
        Dim sTasks As String = UCase(samReports(0, 2))
        If CBExportReport.Checked Then sTasks &= " ER00"
        sa = Split(sTasks, " ", -1, CompareMethod.Text)
        iTaskNumber = 0

        For iTaskNumber = 0 To UBound(sa)
            ' Each token needs at least two characters. "SW02" gives type "SW" and sWhich "02",
            ' which CInt turns into preset 2.
            Dim sTaskType As String = sa(iTaskNumber).Substring(0, 2)
            Dim sWhich As String = sa(iTaskNumber).Substring(2)
            bColumnsShifted = False
            Dim iPreset As Integer
            ' A non-numeric remainder such as "BONYD" makes CInt throw, so the preset falls back
            ' to 0. The CP task reads sWhich directly instead.
            Try
                iPreset = CInt(sWhich)
            Catch
                iPreset = 0
            End Try

            bFinalized = False
            iFinalized = 0
            Select Case sTaskType

                Case "ER" 'ER00 'Select Case sWhich 'at this point which is used as ER00

                ' RE fills almRecords and imTotalRecords. Codes 101 and 102 write their own
                ' message, 103 leaves sReportError as it is, and any other code puts a generic
                ' message ahead of the existing detail. Any error, or zero records, ends the task
                ' loop.
                Case "RE"
                    psubReadMaster()
                    If bmCancelPBar Then Exit For
                    If imError > 0 Then
                        Select Case imError
                            Case 101
                                sReportError = "There was a problem unpacking the number of fields in the first record."
                            Case 102
                                sReportError = "The number of fields in your Master Records should be: " & imMaxFields & smFeed
                                sReportError &= "The current field count is: " & UBound(samRecord) & smFeed
                                sReportError &= "Please close this window and go into the Records screen (Create/Edit/Delete)." & smFeed
                                sReportError &= "Doing so will automatically update your records, afterwhich you can run this report." & smFeed
                            Case 103
                            Case Else
                                psubReportError("A problem occurred during the Read Master File routine.")
                        End Select
                        Exit For
                    Else
                        If imTotalRecords = 0 Then
                            ' An empty history is marked as imError 1 with its own message, so it
                            ' ends the run like an error.
                            imError = 1 'exit the reports

                            sReportError = "There are no records in the History file."
                            Exit For
                        End If
                    End If

                Case "CP"
                    If qfunIsEitherThreadAlive() Then qsubPBar(-1, alWork.Count, "Creating partial field Subtotals: Task " & iTaskNumber)
                    ' An unrecognised sub-selector leaves alWork unchanged.
                    Select Case UCase(sWhich)
                        Case "BONYD"
                            alWork = modProgramfunBONYDebit(alWork)
                        Case "BONYC"
                            alWork = modProgramfunBONYCredit(alWork)
                        Case "MYREPORT"
                            alWork = modprogramfunMYREPORT(alWork)
                    End Select

                Case "CW"
                    psubCreateWork(iPreset)

                    ' A zero count is tested before imError, so "No records meet the selection
                    ' criteria" is the message even if an error code was also set.
                    If iWorkCount = 0 Then
                        imError = 1 'exit reports
                        sReportError = "No records meet the selection criteria"
                        Exit For
                    Else
                        If imError > 0 Then
                            psubReportError("Problem creating the work file.")
                            Exit For
                        End If

                        qsubShrink()
                    End If

                Case "SW"
                    ' For SW, PW, UW and EW, a code from 1 to 99 is reported as a failure. A code
                    ' of 100 or more is cleared to 0 but still ends the loop, so the remaining
                    ' tasks stop without a message.
                    psubSortWork(iPreset)
                    If imError > 0 Then
                        If imError < 100 Then
                            psubReportError("Problem with Sort Work Preset Number " & iPreset)
                            Exit For
                        End If
                        imError = 0
                        Exit For
                    End If

                Case "PW" 'based on the report format

                    ' PW passes True and both UW and EW pass False to the same print routine. Only
                    ' the error text differs between them.
                    psubPrintWork(iPreset, True)
                    If imError > 0 Then
                        If imError < 100 Then
                            psubReportError("Problem with Print Work Preset Number " & iPreset)
                            Exit For
                        End If
                        imError = 0
                        Exit For
                    End If

                Case "UW"

                    psubPrintWork(iPreset, False)
                    If imError > 0 Then
                        If imError < 100 Then
                            psubReportError("Problem creating the Upload file.  Preset Number " & iPreset)
                            Exit For
                        End If
                        imError = 0
                        Exit For
                    End If

                Case "EW"

                    psubPrintWork(iPreset, False)
                    If imError > 0 Then
                        If imError < 100 Then
                            psubReportError("Problem creating the Export File. Preset Number " & iPreset)
                            Exit For
                        End If
                        imError = 0
                        Exit For
                    End If
                Case "AQ"
                    ' The error check sits outside the bmAllocate test, so it runs even when
                    ' allocation is skipped. The method and cost-center lists are reset only after
                    ' an allocation runs.
                    If bmAllocate Then
                        psubALLOCATE()
                        almMethods = New ArrayList
                        almCostCenters = New ArrayList
                    End If
                    If imError > 0 Then
                        psubReportError("Problem with Allocating.  Preset# " & iPreset)
                        Exit For
                    End If

                Case "JA"
                    If bmAllocate Then
                        ' The second journal voucher is printed only when allocation is on and at
                        ' least one allocation happened.
                        If bmDidAnyAllocationsOccur Then
                            psubJVPRINTARRAY()
                            If imError > 0 Then
                                psubReportError("Problem with Second Journal Voucher for Allocations.")
                                Exit For
                            End If
                        End If
                    End If


                ' UC and UN share setup and differ only in the flag: True for UC, False for UN.
                ' sWhich is passed as the file id.
                Case "UC", "UN" 'was UN but must change for 1.7 in feed but upload control file
                    modListViewInitializePrint()
                    If bmUpload Then
                        Select Case sTaskType
                            Case "UC" 'Custom upload
                                psubUCUNCustomUploadFile(sWhich, True) 'sFileID as string
                            Case "UN" 'UPload control
                                psubUCUNCustomUploadFile(sWhich, False) 'sFileID as string
                        End Select

                        If imError > 0 Then
                            psubReportError("Problem creating the Upload File.")
                            Exit For
                        End If
                    End If

                ' These task types are accepted and do nothing, so they neither fail nor stop the
                ' loop.
                Case "FP"
                Case "FE" 'AUTO reply to export file
                Case "AR"
                Case "A2" 'not used after 2019
            End Select

            ' Cancel is checked after every task, including tasks that do nothing.
            If bmCancelPBar Then Exit For

        Next iTaskNumber

        ' Exit For lands here, so the work lists are released whether the loop finished or stopped
        ' early.
        qsubShrink()

        alWork = New ArrayList
        sList = New ArrayList
        almJVArray = New ArrayList

    End Sub

    ''' <summary>
    ''' Puts the generic message ahead of any specific detail. For example, a default of "Problem
    ''' creating the work file." with sReportError "Disk full" gives the default, then smFeed, then
    ''' "Disk full". A blank detail leaves just the default.
    ''' </summary>
    Private Sub psubReportError(ByVal sDefault As String)
        If Trim(sReportError) <> "" Then
            sDefault &= smFeed & sReportError
        End If
        sReportError = sDefault
    End Sub

    ''' <summary>
    ''' Loads almRecords by one of two paths. On end-of-month or future runs it imports records,
    ''' prints any import errors and may save a history file. Otherwise it reads the existing
    ''' history file. imTotalRecords is then set from almRecords.
    ''' </summary>
    Private Sub psubReadMaster()
        imTotalRecords = 0

        ' The single-pass loop lets Exit For jump to the shared ending code after it. Exit Sub in
        ' the history branch skips that ending code.
        For esl As Integer = 1 To 1
            If bEOM Or bFASBFuture Then

                ' The date text is read as MM/DD/YYYY, so "03/31/2024" gives year "2024" from
                ' positions 6 to 9.
                Dim sListingHeader As String = modFunGetAlphaFullMonth(tboxCalcFrom.Text) & ", " & tboxCalcFrom.Text.Substring(6, 4)
                alFASBErrors = New ArrayList
                ' The first entry is a heading, which is why the test below needs more than one
                ' entry to mean there were real errors.
                alFASBErrors.Add("Error Exception listing for " & sListingHeader & "  Import file: " & sFASBImportFileName)

                ' An smAPPU value other than ABQ or PDQ imports nothing and leaves almRecords as
                ' it was.
                Select Case smAPPU
                    Case "ABQ"
                        If bFASBFuture Then amCF(2) = sFASBFutureFromDate

                        ' STANDARD1, STANDARD and AIRFORCECU use the PDQ reader. COMMON,
                        ' COMMONBALLOON and any other name use modsubFASBbondCommon, which is the
                        ' only reader given bFASBFuture.
                        Select Case UCase(ModFASB.sFASBImportTableName)
                            Case "STANDARD1" 'apr24 hardcoded XX-XXXXXXX-0Y
                                modsubPDQReadImportFile(Me, sHistoryFileName, sHistoryFileNamePriorMonth, Me.tboxCalcThru.Text)

                            Case "STANDARD", "AIRFORCECU"
                                modsubPDQReadImportFile(Me, sHistoryFileName, sHistoryFileNamePriorMonth, Me.tboxCalcThru.Text)
                            Case "COMMON", "COMMONBALLOON"

                                modsubFASBbondCommon(Me, sHistoryFileName, sHistoryFileNamePriorMonth, Me.tboxCalcThru.Text, bFASBFuture)

                            Case Else
                                modsubFASBbondCommon(Me, sHistoryFileName, sHistoryFileNamePriorMonth, Me.tboxCalcThru.Text, bFASBFuture)
                        End Select

                    Case "PDQ"
                        modsubPDQReadImportFile(Me, sHistoryFileName, sHistoryFileNamePriorMonth, Me.tboxCalcThru.Text)
                End Select

                If bmCancelPBar Then
                    salPage = New ArrayList
                    almRecords = New ArrayList
                    Exit For
                End If

                If alFASBErrors.Count > 1 Then
                    salPage = New ArrayList
                    salPage.Add(cmLineOne)
                    salPage.Add("<Underline>")
                    salPage.AddRange(alFASBErrors)
                    alFASBErrors = New ArrayList
                    imTitleLines = 2

                    salPage.Add(" ")                                   '102
                    sReportFormat = "Import Error Exception Listing"
                    imTitleLines = 1
                    ' bmReportPrinter is false only while the error listing prints and is restored
                    ' right after, so later report output keeps the user's setting.
                    Dim bReportPrinter As Boolean = bmReportPrinter
                    bmReportPrinter = False
                    psubPrintit()
                    bmReportPrinter = bReportPrinter

                    qsubPBar(-1, 100, "Please wait ....")

                    Dim sLoanAnswer As String = ""
                    ' With no imported records the answer is "C" without asking. An answer of "C"
                    ' cancels the run, and any other answer continues.
                    If almRecords.Count > 0 Then
                        Dim sMsg As String = almRecords.Count & modfunPlural(almRecords.Count, " record was", " records were") & " imported." & smFeed
                        sMsg &= smFeed
                        sMsg &= "Continue processing?" & smFeed
                        sLoanAnswer = qfunMsgBox(sMsg, "Response to Error Listing", "YC", "C", "")
                    Else
                        sLoanAnswer = "C"
                    End If
                    If sLoanAnswer = "C" Then
                        imTotalRecords = 0
                        bmCancelPBar = True

                        salPage = New ArrayList
                        Exit For
                    End If
                End If

                salPage = New ArrayList

                If almRecords.Count > 0 Then
                    ' Future-mode runs never save history. If the save fails, bmCancelPBar is set
                    ' and the imported records are dropped.
                    If bFASBFuture = False Then psubSaveLoanHistory()
                    If bmCancelPBar Then
                        almRecords = New ArrayList
                    End If
                End If
            Else 'get copy of History File
                If bmCancelPBar Then
                    Exit Sub
                Else
                    qsubPBar(-1, 100, "Reading History file")
                    ' No history file for the month leaves nothing to read (an empty name would read the file
                    ' named last).
                    If Trim(sHistoryFileName) = "" Then almRecords = New ArrayList Else almRecords = modDataFunReadAnyFileNew(sHistoryFileName, "History File")
                    qsubPBar(102, 0, "")
                End If
            End If
        Next esl

        alFASBErrors = New ArrayList

        imTotalRecords = almRecords.Count

        ' imError is cleared only when the read was not canceled. A canceled run keeps whatever
        ' code was already there.
        If bmCancelPBar = False Then
            imError = 0

            bOkayToSaveMaster = False
        End If

    End Sub

    ''' <summary>
    ''' Writes almRecords one line at a time to a monthly history file inside a per-year,
    ''' per-company subfolder. The new file then becomes the current history file.
    ''' </summary>
    Private Sub psubSaveLoanHistory()
        bOkayToSaveMaster = False

        If bFASBFuture = False Then
            If modCalcTime(modGetDate(smDate, True), modGetDate(amCF(2), True), 1) > 0 Then Exit Sub
            Dim sYear As String = amCF(2).Substring(6, 4)
            Dim sHistoryFileLocation As String = "EOM" & sYear & "File" & imCompanyNumber
            ' With amCF(2) = "03/31/2024", the folder is "EOM2024File" plus the company number and
            ' the file name is "202403" followed by sqFileMaster.
            Dim sNewFileName As String = sYear & amCF(2).Substring(0, 2) & sqFileMaster

            Dim sMsg As String = "History file for: " & modFunGetAlphaFullMonth(amCF(2)) & ", " & amCF(2).Substring(6)


            If qfunCreateNewSubFolder(sHistoryFileLocation) = False Then
                Exit Sub
            End If

            ' The name is appended to sqFullFileName rather than assigned, so the full path
            ' depends on what that field holds after the folder call.
            sqFullFileName &= "\" & sNewFileName

            qsubPBar(0, almRecords.Count, "Saving History File")

            Dim iProgress As Integer = 0

            Try
                ' qsubArchive runs on the target path before CreateText, which replaces any
                ' existing file there.
                moddata.ModForm.qsubArchive(sqFullFileName, 0)
                imError = 0 'this may not need to be done

                Using oWriter As IO.StreamWriter = IO.File.CreateText(sqFullFileName)

                    For esl As Integer = 0 To almRecords.Count - 1
                        oWriter.WriteLine(almRecords(esl))

                        iProgress += 1
                        ' The progress bar is updated every 200 records, for example at 200, 400
                        ' and 600.
                        If iProgress Mod 200 = 0 Then
                            qsubPBar(iProgress, 0, " ")
                        End If
                    Next esl

                    oWriter.Flush()
                    oWriter.Close()
                End Using

                qsubPBar(almRecords.Count + 1, 0, " ")

                ' The saved file becomes sHistoryFileName and is added to alHistoryFiles only if
                ' it is not already listed.
                sHistoryFileName = sqFullFileName
                If alHistoryFiles.IndexOf(sHistoryFileName) < 0 Then
                    alHistoryFiles.Add(sHistoryFileName)
                End If
            Catch ex As Exception
                sReportError = "Error when saving Loan records in " & sMsg & smFeed
                sReportError &= "File name: " & sqFullFileName & smFeed
                sReportError &= smFeed & smFeed
                sReportError &= "Processing is canceled." & smFeed
                sReportError &= smFeed & smFeed & ex.ToString

                qfunMsgBox(sReportError, "Error creating Loan History file", "K", "K", "1")
                sReportError = ""
                bmCancelPBar = True
            End Try
        End If
    End Sub


End Class
