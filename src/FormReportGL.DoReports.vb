' Runs a report job as a chain of tasks read from a space-separated list, where each token's first
' two letters pick the task and the remaining characters give a preset number or name. The tasks
' share form-level state: amCF holds the thru and from values, alWork holds the work records that
' the CP tasks transform, and imError and sReportError carry failures back to the loop. The loop
' stops on a reported failure or when bmCancelPBar is set. psubReadMaster reloads and updates the
' master records before later tasks use them, and psubReportError builds the message shown for a
' failed task.
Partial Public Class FormReportGL
    Inherits MasterForm

#Region "Variable declarations"

#End Region

#Region "Reports"

    Friend Sub psubDoReports()
        Dim iSort As Integer
        Dim sReportType As String
        Dim asAllReports() As String
        Dim bJustProcessedAReportRecord As Boolean

        ' ReDim without Preserve gives a fresh array of fifteen elements (0 to 14), so no values
        ' survive from an earlier run; only slots 1 and 2 are filled here.
        ReDim amCF(14)
        amCF(1) = tboxCalcThru.Text 'THIS RUN TIME
        amCF(2) = tboxCalcFrom.Text
        ' Upper-casing the list lets tokens typed in any case match the upper-case labels in the
        ' Select Case below.
        Dim sReportList As String = UCase(samReports(0, 2))
        ' Appending the no-op ER task means the last real task no longer ends the list, so it runs
        ' with bmMoreReportsAreComing set to True.
        If CBExportReport.Checked Then sReportList &= " ER00" '0 digits ... alternate report
        asAllReports = Split(sReportList, " ", -1, CompareMethod.Text)
        For iTaskNumber = 0 To UBound(asAllReports)
            bmMoreReportsAreComing = False
            bJustProcessedAReportRecord = False
            ' For a token such as "SW03", this gives the type "SW" and the position "03", and the
            ' position parses to the sort preset 3.
            sReportType = asAllReports(iTaskNumber).Substring(0, 2)
            Dim sPosition As String = asAllReports(iTaskNumber).Substring(2)
            bColumnsShifted = False

            Try
                ' Positions that are not numbers, such as "MYREPORT" in a CP token, fail CInt and
                ' fall back to preset 0.
                iSort = CInt(sPosition)
            Catch
                iSort = 0
            End Try

            If iTaskNumber < UBound(asAllReports) Then bmMoreReportsAreComing = True

            Select Case sReportType
                Case "ER"

                Case "RE"
                    psubReadMaster()
                    ' psubReadMaster leaves imError above 0 when reading fails. Codes 101 to 103
                    ' get their own handling: for 103 the user has already been told, so no
                    ' further message is added.
                    If imError > 0 Then
                        If imError = 101 Then
                            sReportError = "There was a problem unpacking the number of fields in the first record."
                        ElseIf imError = 102 Then
                            sReportError = modDatafunMasterRecordsLackFields()
                        ElseIf imError = 103 Then
                            'User elected to cancel from being warned about inconsistencies in the master file. Has been handled already.
                        Else
                            psubReportError("A problem occurred during the Read Master File routine.")
                        End If
                        bmIamRerunningaReport = False
                        Exit For
                    ElseIf imTotalRecords < 2 Then
                        imError = 1
                        bmIamRerunningaReport = False
                        sReportError = "There are no records in the Master File."
                        Exit For
                    End If
                Case "SA"
                    psubSaveMaster()
                Case "CP"
                    ' The progress bar is only updated while a worker thread is running.
                    If qfunIsEitherThreadAlive() Then
                        qsubPBar(-1, alWork.Count, "Creating partial field Subtotals: Task " & iTaskNumber)
                    End If
                    Select Case UCase(sPosition)
                        Case "MYREPORT"
                            alWork = modprogramfunMYREPORT(alWork)
                        Case "MYSUBTOTALS"
                            If bmMySubtotalsSplitField2 Then
                                alWork = modSortfunAddExtraDescFields(alWork, imMaxFields + 1)
                            End If
                        Case Else
                    End Select
                Case "CW"
                    psubCreateWork(iSort)
                    ' An empty work set is checked before imError, so "no records match the
                    ' filter" wins over a generic work-file error.
                    If iWorkCount = 0 Then
                        imError = 1
                        bmIamRerunningaReport = False
                        sReportError = "No records meet the Filter value selection criteria"
                        Exit For
                    ElseIf imError > 0 Then
                        bmIamRerunningaReport = False
                        psubReportError("Problem creating the work file.")
                        Exit For
                    Else
                        qsubShrink()
                    End If
                Case "SW"
                    psubSortWork(iSort)
                    If imError > 0 Then
                        ' For the SW, PW, UW and EW tasks, codes of 100 and above are cleared
                        ' without a message, but the chain still stops.
                        If imError < 100 Then
                            psubReportError("Problem with Sort Work Preset Number " & CStr(iSort))
                        Else
                            imError = 0
                        End If
                        Exit For
                    End If
                Case "PJ"
                    psubModLSBOcalcCreateJVPrintFile("Accrual " & "Journal Voucher for " & modFunGetAlphaFullMonth(amCF(1)) & ", " & amCF(1).Substring(6), "Created, Purpose", False)
                    If almJVArray.Count > 0 Then
                        ' Leaving the Select with bmCancelPBar set lets the cancel check after it
                        ' end the loop.
                        If bmCancelPBar = True Then
                            Exit Select
                        Else
                            qfunOpenAForm(FPBarForm, "REPORTVIEW")
                        End If
                    Else
                        Dim sMsg As String = "No journal entries were created." & smFeed
                        sMsg &= smFeed
                        ModForm.qsubOK(sMsg, "No journal records")
                        ' Setting the cancel flag here stops all remaining tasks once this one
                        ' finishes.
                        bmCancelPBar = True
                    End If
                Case "PW"
                    psubPrintWork(iSort, True)
                    If imError > 0 Then
                        If imError < 100 Then
                            psubReportError("Problem with Print Work Preset Number " & CStr(iSort))
                        Else
                            imError = 0
                        End If
                        bmIamRerunningaReport = False
                        Exit For
                    ElseIf bmOkayToEditAReportRecord = True AndAlso bmIamRerunningaReport = True Then
                        bJustProcessedAReportRecord = True
                    End If
                Case "UW"
                    ' UW and EW share the non-printing call to psubPrintWork and differ only in
                    ' their error text.
                    psubPrintWork(iSort, False)
                    If imError > 0 Then
                        If imError < 100 Then
                            psubReportError("Problem creating the Upload file.  Preset Number " & CStr(iSort))
                        Else
                            imError = 0
                        End If
                        Exit For
                    End If
                Case "EW"
                    psubPrintWork(iSort, False)
                    If imError > 0 Then
                        If imError < 100 Then
                            psubReportError("Problem creating the Export File. Preset Number " & CStr(iSort))
                        Else
                            imError = 0
                        End If
                        Exit For
                    End If
                Case "AQ"
                    If bmAllocate Then
                    End If
                    If imError > 0 Then
                        psubReportError("Problem with Allocating.  Preset# " & CStr(iSort))
                        Exit For
                    End If
                Case "JA" 'Create the journal entries for the allocation
                    If bmAllocate Then
                    End If
                Case "UC", "UN"
                    ' Upload tasks are skipped without error unless bmUpload is set. UC and UN
                    ' pass the same position to psubUCUNCustomUploadFile and differ only in the
                    ' Boolean flag.
                    If bmUpload Then
                        Select Case sReportType
                            Case "UC"
                                psubUCUNCustomUploadFile(sPosition, True)
                            Case "UN"
                                psubUCUNCustomUploadFile(sPosition, False)
                        End Select
                        If imError > 0 Then
                            psubReportError("Problem creating the Upload File.")
                            Exit For
                        End If
                    End If
                Case "AR", "A2"

            End Select

            ' These two values apply only to the task just run, so they are cleared before the
            ' next token is handled.
            imRVWidthReportNumber = 0
            bmOkayToEditAReportRecord = False
            If bmCancelPBar = True Then
                ' A cancel normally ends rerun mode, except right after a PW task has processed a
                ' report record for editing.
                If Not bJustProcessedAReportRecord Then
                    bmIamRerunningaReport = False
                End If
                bmMoreReportsAreComing = False
                Exit For
            End If
        Next iTaskNumber
        imRVWidthReportNumber = 0
        bmMoreReportsAreComing = False
        ' New, empty lists replace the work, list and journal collections, so the next run starts
        ' without this run's data.
        qsubShrink()

        'ARRAY LIST
        alWork = New ArrayList
        sList = New ArrayList
        almJVArray = New ArrayList
    End Sub

    ''' <summary>
    ''' Puts the task's own message first, then any detail already held in sReportError on the next
    ''' line. For example, a prior detail "X" becomes sDefault, smFeed, "X"; a blank detail leaves
    ''' just sDefault.
    ''' </summary>
    Private Sub psubReportError(ByVal sDefault As String)
        Dim sMsg As String = sDefault
        If Trim(sReportError) <> "" Then
            sMsg = sMsg & smFeed & sReportError
        End If
        sReportError = sMsg
    End Sub

    Private Sub psubReadMaster()

        'MASTER FILE WILL BE REFRESHED
        Dim bMasterFileShouldBeUsed As Boolean = True
        ' When a history run is active, this is not end of month, and RB2 is selected on the
        ' visible history panel, the records already loaded are kept instead of being replaced
        ' from the master file.
        If bmCreateHistory AndAlso Not bEOM AndAlso PanelHistory.Visible = True AndAlso RB2.Checked = True Then
            'DO NOT replace imp_Master with the imp_History, even for the 1st report with History
            bMasterFileShouldBeUsed = False
        End If
        If bMasterFileShouldBeUsed = True Then
            qsubReadMasterFile(-1)
            sHistoryFileName = "" 'allow default name in OpenDataFile if needed in modUnpack
            sHistoryCostCenterFileName = smMasterCostCenters
            sHistoryMethodsFileName = smMasterMethodNames
        End If

        Dim sThisThru As String = amCF(1)
        Dim sThisFrom As String = amCF(2)

        If almRecords.Count > 1 Then 'ARRAY LIST
            qsubPBar(-1, almRecords.Count, "Reading Histories ")
            ' Index 0 is skipped. Each record is unpacked into the shared fields, updated by
            ' psubModGLSetThreeYears from field 30 and the thru value, then packed back into the
            ' same slot.
            For i As Integer = 1 To almRecords.Count - 1
                ' The progress bar and the cancel check run only on every tenth record, to keep
                ' the cost of refreshing the bar low.
                If i Mod 10.0 = 0 Then
                    qsubPBar(i, 0, " ")
                    If bmCancelPBar = True Then Exit For
                End If
                modUnpack(almRecords.Item(i))
                psubModGLSetThreeYears(samRecord(30), amCF(1))
                almRecords.Item(i) = modPack() 'ARRAY LIST
            Next i
        End If

        '2nd
        qsubPBar(almRecords.Count + 1, 0, " ")

        If bmCancelPBar = False AndAlso imTotalRecords > 1 Then
            ' Clearing imError after a successful read lets the caller's imError > 0 test pass.
            imError = 0
            If bmCancelPBar = False Then
                bOkayToSaveMaster = False
                If bMasterFileShouldBeUsed = True AndAlso imReportNumber = 1 Then
                    bOkayToSaveMaster = False 'SEE ABOVE 
                End If
            End If
        End If
    End Sub

    Private Sub psubSaveMaster()                     '13
        bOkayToSaveMaster = False
        If bOkayToSaveMaster Or bmCancelPBar = True Then
        End If
    End Sub

#End Region


End Class
