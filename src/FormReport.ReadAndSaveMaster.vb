#Region "Imports statements"

Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports PdfSharp
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing

#End Region

Partial Public Class FormReport
    Inherits MasterForm

#Region " Windows Form Designer generated code "

#End Region

    Private Sub psubReadMaster()

        ' Only a non-EOM history run with the history panel showing and RB2 checked reads a
        ' history file. Every other case reads the current master.
        Dim bCurrentAllocFlag As Boolean = True
        If bmCreateHistory Then
            If Not bEOM Then
                If PanelHistory.Visible Then
                    If RB2.Checked Then
                        bCurrentAllocFlag = False
                    End If
                End If
            End If
        End If

        If bCurrentAllocFlag Then
            qsubReadMasterFile(-1)
            ' Here the cost center and method names point at the master files. psubSaveMaster
            ' replaces them with the history paths when it writes those files.
            sHistoryFileName = ""
            sHistoryCostCenterFileName = smMasterCostCenters
            sHistoryMethodsFileName = smMasterMethodNames
        Else
            qsubReadRENLAVOile(-1, sHistoryFileName, "History file")
        End If

        If bmCancelPBar = False Then
            ' The check below reads almRecords(1), so at least two entries are needed. With fewer,
            ' nothing is calculated and bOkayToSaveMaster keeps whatever value it had before.
            If imTotalRecords > 1 Then
                Try
                    imError = 0
                    ' Only the first data record, at index 1, is checked for its field count. A
                    ' mismatch gives 102 for the master and 101 for a history file, and an unpack
                    ' failure always gives 101.
                    modUnpack(almRecords(1))
                    If UBound(samRecord) <> imMaxFields Then
                        If bCurrentAllocFlag Then
                            imError = 102
                        Else
                            imError = 101
                        End If
                    End If
                Catch
                    imError = 101
                End Try

                If imError <= 0 Then
                    Dim iCalcRPTNO As Integer = 0
                    'save the live filter values
                    Dim sSaveFromDate As String = amCF(1)
                    Dim sSaveToDate As String = amCF(2)
                    If bCreateMultipleExportRecords Then
                        'we are currently reporting selected periods
                        'which is causing issues with the depreciation calculations
                        'so borrow the to date and calculate against from to to date
                        If bFinalMonthWasCalculated Then
                            ' When the final month is already calculated, the to date collapses
                            ' onto the from date, so the master is calculated only through that
                            ' month. Otherwise both dates move one month before the saved to date,
                            ' and the from-date month is calculated afterwards over the work file.
                            amCF(2) = amCF(1)
                        Else
                            'reset the to date to the prior calendar month end to calc with the methods
                            'when reporting selected periods
                            Dim dTemp As Date = modGetDate(sSaveToDate, True)
                            dTemp = modAddTime(dTemp, -1, 1)
                            amCF(2) = ChangeDateToMDY(dTemp)
                            'put the from date equal to the adjusted to date
                            'so we dont recalc the current month
                            amCF(1) = amCF(2)
                            'now the records will calc through the After from date.
                        End If
                    End If

                    'Set the calc record to the most current month of reporting
                    'set the from back before the system inception

                    If imReportNumber = 97 = False And bAuditReport = False Then
                        ' The condition reads as (imReportNumber = 97) = False, so report 97 and
                        ' audit reports skip the master calculation.
                        qsubCalculateMasterFile(amCF(2), amCF(1), "")
                    End If

                    'put the live filter settings back
                    amCF(1) = sSaveFromDate
                    ' The shifted dates were only for the calculation above. Everything after this
                    ' point sees the user's own filter dates again.
                    amCF(2) = sSaveToDate

                    If bmCancelPBar = False Then

                        If bCreateMultipleExportRecords Then
                            psubCreateWork(0)
                            'now I need to move from the calculated from to month 
                            'to the work file and calculate each record through the work file

                            If iWorkCount = 0 Then
                                imError = 103
                                sReportError = "No records meet the Filter value selection criteria"
                                bmCancelPBar = True
                                Exit Sub
                            Else
                                If imError > 0 Then
                                    psubReportError("Problem creating the work file.")
                                    bmCancelPBar = True
                                    Exit Sub
                                Else
                                    If bFinalMonthWasCalculated = False Then

                                        amCF(1) = sSaveFromDate
                                        amCF(2) = amCF(1)

                                        For i As Integer = 0 To alWork.Count - 1
                                            modUnpack(alWork(i))
                                            'Expand the work record values into the extended reporting fields
                                            qsubCalcOneRecord(i + 1)
                                            'put the updated report fields back into the live sam record fields
                                            qsubUpdateSamRecord()
                                            'change the sam record into a delimited string to save to the almrecords
                                            alWork(i) = modPack()
                                            ' Progress updates every qfunBumpPbar(count) records
                                            ' and skips record 0. Cancelling here returns with
                                            ' only part of alWork recalculated.
                                            If i Mod ModForm.qfunBumpPbar(alWork.Count) = 0 Then
                                                If i > 0 Then
                                                    qsubPBar(i, 0, "")
                                                    If bmCancelPBar = True Then
                                                        Exit Sub
                                                    End If
                                                End If
                                            End If
                                        Next

                                    End If

                                    Dim dFromDate As Date

                                    'if multiple are requested the data is calc'd at the from date
                                    'second loop to handle each of the prior months data
                                    'this is held in the almRecords table
                                    'after processing for the current month
                                    amCF(1) = sSaveFromDate
                                    amCF(2) = sSaveToDate
                                    almRecords = New ArrayList
                                    almRecords.AddRange(alWork)

                                    dFromDate = modGetDate(amCF(1), True)
                                    If Not bIsOutputMatrixBookValues Then
                                        ' saFName(24) must be at least three characters long or
                                        ' Substring throws.
                                        sMatrixHeadings(iExportCalculateMonths) = modfunGetAlphaMonthTick(amCF(1)) + " " + saFName(24).Substring(0, 3)
                                    Else
                                        Select Case smAPPU
                                            Case "DEQ"
                                                sMatrixHeadings(iExportCalculateMonths) = modfunGetAlphaMonthTick(amCF(1)) + " Bal"
                                            Case Else
                                                sMatrixHeadings(iExportCalculateMonths) = modfunGetAlphaMonthTick(amCF(1)) + " BV"
                                        End Select
                                    End If

                                    sMatrixGraphHeadings(iExportCalculateMonths) = modfunCalendarMonthShort(23, amCF(1).Substring(6, 4) & amCF(1).Substring(0, 2) & amCF(1).Substring(2, 2))

                                    ' Headings fill from index iExportCalculateMonths down to 1.
                                    ' Index 0 is never set here, so both heading arrays need at
                                    ' least iExportCalculateMonths + 1 slots.
                                    For i As Integer = iExportCalculateMonths - 1 To 1 Step -1
                                        qsubPBar(-1, almRecords.Count, "Expanding File: Adding calculations for prior month " & i & " of " & iExportCalculateMonths)
                                        dFromDate = modAddTime(dFromDate, -1, 1)

                                        amCF(1) = ChangeDateToMDY(dFromDate)
                                        amCF(2) = amCF(1)
                                        If Not bIsOutputMatrixBookValues Then
                                            sMatrixHeadings(i) = modfunGetAlphaMonthTick(amCF(1)) + " " + saFName(24).Substring(0, 3)
                                        Else
                                            Select Case smAPPU
                                                Case "DEQ"
                                                    sMatrixHeadings(i) = modfunGetAlphaMonthTick(amCF(1)) + " Bal"
                                                Case Else
                                                    sMatrixHeadings(i) = modfunGetAlphaMonthTick(amCF(1)) + " BV"
                                            End Select
                                        End If

                                        sMatrixGraphHeadings(i) = modfunCalendarMonthShort(23, amCF(1).Substring(6, 4) & amCF(1).Substring(0, 2) & amCF(1).Substring(2, 2))

                                        For j As Integer = 0 To almRecords.Count - 1
                                            modUnpack(almRecords(j))
                                            'Expand the work record values into the extended reporting fields
                                            qsubCalcOneRecord(j + 1)
                                            'put the updated report fields back into the live sam record fields
                                            qsubUpdateSamRecord()
                                            'change the sam record into a delimited string to save to the almrecords
                                            almRecords(j) = modPack()
                                            If j Mod ModForm.qfunBumpPbar(almRecords.Count) = 0 Then
                                                If j > 0 Then
                                                    qsubPBar(j, 0, "")
                                                    If bmCancelPBar = True Then
                                                        ' Cancelling here returns before amCF(1) and amCF(2)
                                                        ' are put back, so they stay on the month being
                                                        ' calculated.
                                                        Exit Sub
                                                    End If
                                                End If
                                            End If
                                        Next
                                        ' Entries in almRecords are replaced with new strings, not
                                        ' changed, so the copies already appended to alWork keep
                                        ' each earlier month's values. Each pass starts from the
                                        ' month just calculated. With 4 months and 100 records,
                                        ' alWork ends at 400 entries: the latest month first, then
                                        ' each prior month in descending order.
                                        alWork.AddRange(almRecords)
                                        qsubPBar(almRecords.Count, 0, "")
                                    Next

                                    'put the filter values back to the from date
                                    amCF(1) = sSaveFromDate
                                    amCF(2) = sSaveToDate

                                    iTaskNumber += 1
                                    ' From here on, iWorkCount counts every month's copies, not
                                    ' the filtered record count. almRecords is emptied because its
                                    ' records now live in alWork.
                                    iWorkCount = alWork.Count
                                    almRecords = New ArrayList
                                End If
                            End If

                        End If

                        If bEOM Then
                            'Not currently worrying about the EOM reporting
                        Else
                            If bmAllocate Then
                                ' Formerly OK to call this for all reports - no longer so!'
                                Select Case imReportNumber
                                    Case 97, 98, 99
                                        psubExpandSamRecords()
                                End Select
                            End If
                        End If

                        ' The save flag is set only on a run that was not cancelled. A history
                        ' read clears it, so psubSaveMaster never writes history values over the
                        ' master.
                        If bmCancelPBar = False Then
                            If bCurrentAllocFlag Then
                                'This flag means that we're not doing a history report,
                                'so the values are going to be updated directly into the master
                                'to be resaved
                                bOkayToSaveMaster = True
                            Else
                                'No need to save changes
                                bOkayToSaveMaster = False
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub psubSaveMaster()

        If bOkayToSaveMaster Then
            qsubSaveMasterFile(2)

            ' Cleared right after the save, so a second call does not save the master again until
            ' psubReadMaster sets the flag.
            bOkayToSaveMaster = False

            If bEOM AndAlso bmCreateHistory AndAlso (modCalcTime(modGetDate(smDate, True), modGetDate(amCF(2), True), 1) <= 0) AndAlso RB1.Checked Then
                'prior month report change
                Dim sTempYear = amCF(2).Substring(6, 4)
                ' With company 5, the folder is "EOM", then the four-digit year of the to date,
                ' then "File5". File names inside it start with that year followed by the
                ' two-digit month.
                Dim MonthFolderName As String = "EOM" & sTempYear & "File" & imCompanyNumber
                Dim sOldFilename As String = sTempYear & amCF(2).Substring(0, 2) & sqFileMaster
                Dim sMessage As String = "History file for Monthly Posting: " & modFunGetAlphaFullMonth(amCF(2)) & ", " & amCF(2).Substring(6)

                If qfunCreateNewSubFolder(MonthFolderName) Then

                    ' Once qfunCreateNewSubFolder succeeds, sqFullFileName holds the month folder.
                    ' That path is kept here because the next line turns sqFullFileName into the
                    ' master history file name.
                    Dim sHistoryFilePath = sqFullFileName & "\"

                    sqFullFileName &= "\" & sOldFilename

                    qsubPBar(0, almRecords.Count, "Saving History File")

                    Dim swWrite As System.IO.StreamWriter
                    Dim i, iCount As Integer
                    iCount = 0

                    'Code comes from MonthlyPost.vb - make changes there & incorporate them here

                    Try

                        ' The archive step has to come before CreateText, because CreateText
                        ' truncates any file already at that path.
                        ModForm.qsubArchive(sqFullFileName, 0)
                        imError = 0
                        swWrite = System.IO.File.CreateText(sqFullFileName)
                        For i = 0 To almRecords.Count - 1
                            swWrite.WriteLine(almRecords(i))
                            iCount += 1
                            If iCount Mod ModForm.qfunBumpPbar(almRecords.Count) = 0 Then
                                qsubPBar(iCount, 0, " ")
                            End If
                        Next
                        swWrite.Flush()
                        swWrite.Close()
                        qsubPBar(almRecords.Count + 1, 0, " ")
                        ' History files are only added to the list when the history panel is
                        ' hidden.
                        If PanelHistory.Visible = False Then
                            alHistoryFiles.Add(sqFullFileName)
                        End If

                        'Save the notes file at this point because the user may not have gotten to the point of saving and the notes will be gone.
                        If bmAdditionalReporting AndAlso System.IO.File.Exists(smmodIDNotesFileName) Then
                            Dim sTempNotesFile As String = sHistoryFilePath & sTempYear & amCF(2).Substring(0, 2) & smmodIDNotesFileName
                            Try
                                ' This local alWork hides the class field, so reading the notes
                                ' leaves the work list untouched. Any failure while saving notes
                                ' is swallowed and the rest of the history save carries on.
                                Dim alWork As New ArrayList
                                qsubPBar(0, 99, "Saving Notes")
                                alWork = modDataFunReadAnyFile(smmodIDNotesFileName, "Notes file")
                                If alWork.Count > 0 Then
                                    modDatasubSaveAnyFile(sTempNotesFile, "History Notes", alWork, True)
                                End If
                                qsubPBar(100, 0, " ")
                            Catch
                            End Try
                        End If

                        ' Only write one file for Cost Centers and Methods
                        ' Not to be repeated for each type of depreciation '
                        ' Need to be the "History" versions of these files '
                        If bmAllocate Then
                            ' Read the ID Cost Centers Checklist
                            modAllocateReadCostCenters()

                            ' Save the Cost Centers History Checklist for those who want them
                            If almCostCenters.Count > 0 AndAlso qfunCreateNewSubFolder(MonthFolderName) Then
                                sHistoryCostCenterFileName = sqFullFileName & "\" & sTempYear & amCF(2).Substring(0, 2) & smMasterCostCenters
                                ModForm.qsubArchive(sHistoryCostCenterFileName, 0)
                                imError = 0
                                swWrite = System.IO.File.CreateText(sHistoryCostCenterFileName)
                                For i = 0 To almCostCenters.Count - 1
                                    swWrite.WriteLine(almCostCenters.Item(i))
                                Next
                                swWrite.Flush()
                                swWrite.Close()
                            End If


                            ' Master Methods Checklist
                            modAllocateReadMasterMethods()

                            ' Save the Master Methods History Checklist for those who want them
                            If almMethods.Count > 0 AndAlso qfunCreateNewSubFolder(MonthFolderName) Then
                                ' This depends on the same reset as the cost center block:
                                ' qfunCreateNewSubFolder must run again in the condition before
                                ' sqFullFileName is used as the folder.
                                sHistoryMethodsFileName = sqFullFileName & "\" & sTempYear & amCF(2).Substring(0, 2) & smMasterMethodNames
                                ModForm.qsubArchive(sHistoryMethodsFileName, 0)
                                imError = 0
                                swWrite = System.IO.File.CreateText(sHistoryMethodsFileName)
                                For i = 0 To almMethods.Count - 1
                                    swWrite.WriteLine(almMethods.Item(i))
                                Next
                                swWrite.Flush()
                                swWrite.Close()
                            End If
                        End If

                    Catch ex As Exception
                        sReportError = "Problem saving records into " & sMessage & smFeed
                        sReportError &= "File name: " & sqFullFileName & smFeed
                        sReportError &= smFeed 'blank line
                        sReportError &= "Processing will continue but the error condition needs to be addressed and another Monthly Posting processed in order to create the file for future reporting." & smFeed
                        sReportError &= "(creating this file is not a system requirement)." & smFeed
                        sReportError &= smFeed & smFeed & ex.ToString 'Blank line
                        qfunMsgBox(sReportError, "Error creating History file", "K", "K", "1")
                        sReportError = ""
                    End Try

                End If

            End If

        End If

    End Sub

End Class
