' Runs the Audit Report, which compares records in one History File with those in a later History
' File or in the current Master File, in three phases chosen by istep. Each phase relies on form
' fields left by the one before. amCF and saDatesPrint hold the working dates, while
' sAuditDateFrom and sAuditDateThru keep the user's original ones. alReportExport holds the first
' file's records and alWork the second's. A phase that gives up sets bmCancelPBar; steps 2 and 3
' restore the original dates when they stop early, and step 3 also restores them when it finishes.
Imports System
Imports System.Windows.Forms
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports sdf = System.Drawing.Font
Imports sdi = System.Drawing.Icon
Imports ssc = System.Collections.Specialized.StringCollection
Imports PdfSharp.Drawing
Imports PdfSharp
Partial Public Class FormReport
    Inherits MasterForm

    ''' <summary>
    ''' An istep other than 1, 2 or 3 does nothing. A failed step reports back only through
    ''' bmCancelPBar, since the Sub returns no value.
    ''' </summary>
    Private Sub psubAuditReport(ByVal istep As Integer)
        'future enhancement: 8 scenarios.
        'M <-> M (single month), Same history, two months with only one record state.
        'H <-> M Same as above, but there is an extra state (Current Master)! pay atten
        'H <-> H Lots more possibilities.
        'Read the DirectoryFile.ManagementName subdirectory

        Dim sMsg As String = ""
        ' Only set when the From and Through months differ; it stays False otherwise and is not
        ' read in that case.
        Dim bHistoryFileIsAvailableForCalcFromOrThroughDate As Boolean

        Dim sMaxMMFrom As String = modDateYYMM(amCF(2))
        Dim sMaxMMThru As String = modDateYYMM(amCF(1))

        Select Case istep
            Case 1

                If Not PanelHistory.Visible Then
                    sMsg = smFeed
                    sMsg &= "Please select a Calculate From month that has a History File." & smFeed
                    ' The YYMM values are compared as strings, so the hint appears only when the
                    ' From month is not earlier than smDate's month.
                    If bHistoryReconIsMonthly AndAlso modDateYYMM(amCF(2)) >= modDateYYMM(smDate) Then
                        sMsg &= smFeed
                        sMsg &= "You might want to change the From month to a previous month and" & smFeed
                        sMsg &= "set Through month to the desired month." & smFeed
                    End If
                Else
                    'don't show the user the option unless history files got populated in subcheckhistoryavailable
                    bHistoryFileIsAvailableForCalcFromOrThroughDate = False
                    ' With different months, the Through month must also have a History File. It
                    ' is found by a case-insensitive substring search for the Through month joined
                    ' to the master file name in each alHistoryFiles entry.
                    If sMaxMMFrom <> sMaxMMThru Then
                        Dim sFt As String = sMaxMMThru & sqFileMaster
                        For i As Integer = 0 To alHistoryFiles.Count - 1
                            If InStr(CStr(alHistoryFiles.Item(i)), sFt, CompareMethod.Text) > 0 Then
                                bHistoryFileIsAvailableForCalcFromOrThroughDate = True
                                Exit For
                            End If
                        Next i
                        If Not bHistoryFileIsAvailableForCalcFromOrThroughDate Then
                            sMsg = "The Calculate Through date does not have a History File." & smFeed
                            sMsg &= "Either:" & smFeed
                            sMsg &= "1) Set Calculate Through to a month that does have a History File." & smFeed
                            sMsg &= "   or" & smFeed
                            sMsg &= "2) Set to the same date as Calculate From in order to compare records in that month's History to records in the current Master File." & smFeed
                        End If
                    End If
                End If

                ' Any message built above stops step 1 before amCF is touched, so nothing needs
                ' restoring here.
                If sMsg <> "" Then
                    sMsg &= smFeed
                    sMsg &= "Note: History Files are created during the Monthly Posting process." & smFeed
                    sMsg &= smFeed
                    ' The demo instructions are added only when no History panel is shown and
                    ' neither month is later than smDate's month.
                    If bShortFile AndAlso Not PanelHistory.Visible Then
                        If sMaxMMThru <= modDateYYMM(smDate) And sMaxMMFrom <= modDateYYMM(smDate) Then
                            'repeats the next paragraph
                            sMsg &= "Demo note:  A History File needs to be created." & smFeed
                            sMsg &= "Click OK, then Escape, which returns you to the System Menu." & smFeed
                            sMsg &= "Run either of the first two System reports for Monthly Posting." & smFeed
                            sMsg &= "     Monthly Posting will create a History File for this month." & smFeed
                            sMsg &= "Then select the Record Listing screen." & smFeed
                            sMsg &= "     Edit a few fields in an existing record.  Add a record." & smFeed
                            sMsg &= "Run this Audit Report again.  Record activity (field changes and new record) will be displayed." & smFeed
                        End If
                    End If
                    qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(200), "Unable to continue", "O", "O", "1")
                    bmCancelPBar = True
                    Exit Sub
                End If

                If Not RB2.Checked Then
                    RB2.Checked = True
                End If

                'save so we can restore amCF after the report is run
                sAuditDateFrom = amCF(2) 'original caculate from date
                sAuditDateThru = amCF(1) 'original caculate through date

                ' Same month for From and Through means the comparison is that month's History
                ' against the Master, so both dates become smDate. Otherwise both ends collapse to
                ' the Through date, because amCF(2) is set equal to amCF(1).
                If (sMaxMMFrom = sMaxMMThru) Then
                    'audit current Master file and the last History file
                    amCF(1) = smDate
                    saDatesPrint(1, 2) = smDate
                    amCF(2) = smDate
                    saDatesPrint(1, 1) = smDate
                Else
                    amCF(2) = amCF(1)
                End If

                smAuditCalcDate = amCF(1)
            ' File 1's records are the alWork built after step 1. They are copied into
            ' alReportExport before alWork is rebuilt for file 2.
            Case 2
                'Set File 1:  audit File from History - only from sAuditDateFrom
                sAuditPath1 = sHistoryFileName

                'alReportExport may be changed in ModCaseI by decreasing function, else =alWork
                alReportExport = New ArrayList
                alReportExport.AddRange(alWork)

                'File 2:  audit File from History - only from sAuditDateThru
                If modDateYYMM(sAuditDateFrom) = modDateYYMM(sAuditDateThru) Then
                    'File 2 is now the current Master
                    RB2.Checked = False
                    amCF(1) = smDate
                    amCF(2) = smDate
                    saDatesPrint(1, 1) = smDate
                    saDatesPrint(1, 2) = smDate
                    sAuditPath2 = sqFileMaster
                Else
                    ' If no entry in alHistoryFiles matches, sHistoryFileName keeps the bare
                    ' month-plus-master name and sAuditPath2 keeps its prior value.
                    sHistoryFileName = sMaxMMThru & sqFileMaster
                    For i As Integer = 0 To alHistoryFiles.Count - 1
                        Dim s As String = CStr(alHistoryFiles.Item(i))
                        If InStr(s, sHistoryFileName, CompareMethod.Text) > 0 Then
                            sHistoryFileName = s
                            sAuditPath2 = s
                            Exit For
                        End If
                    Next i
                    amCF(1) = sAuditDateThru
                    amCF(2) = sAuditDateThru
                    saDatesPrint(1, 1) = sAuditDateThru
                    saDatesPrint(1, 2) = sAuditDateThru
                End If

                ' bAuditReport is cleared only when file 2 is the Master, so psubReadMaster runs
                ' with the flag off for that read; it is set True again right after in either
                ' case.
                If sAuditPath2 = sqFileMaster Then
                    bAuditReport = False
                End If

                'read hard/master file each time
                psubReadMaster()
                bAuditReport = True
                RB2.Checked = True 'set control record filter off
                bOkayToSaveMaster = False
                psubCreateWork(0)
                ' An empty second file ends the run. The message names file 2 and restores the
                ' user's original dates, since the later restore in step 3 will not be reached.
                If alWork.Count <= 0 Then

                    Dim sString As String
                    ' The four characters from index 6 of the date string are used as the year
                    ' text.
                    sString = modFunGetAlphaFullMonth(amCF(2)) & ", " & amCF(2).Substring(6, 4) & " History File"
                    Dim sFile2 As String
                    If modDateYYMM(sAuditDateFrom) = modDateYYMM(sAuditDateThru) Then
                        sFile2 = "Master File"
                    Else
                        sFile2 = modFunGetAlphaFullMonth(sAuditDateThru) & ", " & sAuditDateThru.Substring(6, 4) & " History File"
                    End If

                    sMsg = sFile2 & " contains no records "
                    ' bRunReportAgain chooses the wording that blames the filter values rather
                    ' than an empty file.
                    If bRunReportAgain Then
                        sMsg = sMsg & "meeting Filter values."
                    Else
                        sMsg = sMsg & "." & smFeed
                    End If
                    qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(200), "Unable to continue", "O", "O", "1")
                    amCF(2) = sAuditDateFrom
                    amCF(1) = sAuditDateThru
                    saDatesPrint(1, 1) = sAuditDateFrom
                    saDatesPrint(1, 2) = sAuditDateThru
                    bmCancelPBar = True
                    Exit Sub
                End If

                iWorkCount = alWork.Count

            Case 3
                Dim sSaveReportTitle As String = smReportTitle

                For iDoubleReport As Integer = 1 To 1 '(1,1) case did not contain dates
                    'Note: alWork is created once per page in ModStuff.psubPsuedoPage -- better be empty or less than 100 items or less!

                    sAuditFile1 = modFunGetAlphaFullMonth(sAuditDateFrom) & ", " & sAuditDateFrom.Substring(6, 4) & " History File"
                    If modDateYYMM(sAuditDateFrom) = modDateYYMM(sAuditDateThru) Then
                        sAuditFile2 = "current Master File"
                        amCF(1) = smDate
                        amCF(2) = smDate
                        saDatesPrint(1, 1) = smDate
                        saDatesPrint(1, 2) = smDate
                    Else
                        sAuditFile2 = modFunGetAlphaFullMonth(sAuditDateThru) & ", " & sAuditDateThru.Substring(6, 4) & " History File"
                        amCF(1) = sAuditDateThru
                        amCF(2) = sAuditDateThru
                        saDatesPrint(1, 1) = sAuditDateThru
                        saDatesPrint(1, 2) = sAuditDateThru

                    End If

                    salPage = New ArrayList
                    salLines = New ArrayList

                    sShortReportName = "Listing"
                    'Print Title
                    psubTitle(0)
                    salLines.Add("<Underline>")
                    salLines.Add("Comparing records in the " & sAuditFile1 & "(#1)  to records in the " & sAuditFile2 & "(#2)")
                    ' imTitleLines counts the psubTitle output plus the underline marker and the
                    ' comparison line.
                    imTitleLines = salLines.Count

                    For i As Integer = 0 To salLines.Count - 1
                        salPage.Add(salLines.Item(i))
                    Next
                    'salLines is the current page output

                    bmChanged = False 'false for Trial Balance
                    Try
                        salLines = New ArrayList
                        ' The comparison receives both record lists, the display names and the
                        ' file paths. Any exception it raises is turned into an error page rather
                        ' than stopping the report.
                        ModAuditReport.ModAuditCompareTheFiles(sAuditFile1, alReportExport, sAuditFile2, alWork, bRunReportAgain, sAuditPath1, sAuditPath2)
                        ' salLines is cleared again, so only what psubOmitSearchFields adds is
                        ' appended to the page between the two blank lines.
                        salLines = New ArrayList
                        psubOmitSearchFields(False) 'print changed control record filters
                        salPage.Add(" ")
                        'salLines contains all output
                        For i As Integer = 0 To salLines.Count - 1
                            salPage.Add(salLines.Item(i))
                        Next
                        salPage.Add(" ")
                        salLines = New ArrayList

                    Catch ex As Exception
                        almRecords = New ArrayList
                        salPage = New ArrayList
                        salPage.Add("A system error occurred during the Audit Report")
                        salPage.Add(" ")
                        salPage.Add(ex.ToString)
                    End Try
                    ' File 1's records are dropped once the comparison has used them.
                    alReportExport = New ArrayList 'reinitialize for next loop

                    If bmCancelPBar Then
                        Exit For
                    End If

                    psubPrintit()

                    ' An empty almRecords leaves nothing to display. When bmChanged became True
                    ' during the comparison or printing, the user is told why no Trial Balance
                    ' follows.
                    If almRecords.Count = 0 Then
                        If bmChanged Then
                            sMsg = "A Trial Balance will not be provided for the displayed changes inasmuch as " & saFName(26) & " or general ledger subtotals were not impacted."
                            qfunMsgBox(sMsg, "No changes to report", "O", "O", "")
                        End If
                        bmCancelPBar = True
                        Exit For
                    End If

                    'This is the display work file.
                    Dim iC As Integer
                    'prepare for display of Audit
                    alWork = New ArrayList
                    ' dCounter is 1-based, so the Mod test fires on the Nth copied record. For
                    ' example, if qfunBumpPbar returns 50, the bar updates at records 50, 100 and
                    ' so on.
                    Dim dCounter As Decimal = 0
                    iC = almRecords.Count
                    ModForm.qsubPBar(-1, iC, "Copying records to display file")
                    For i As Integer = 0 To iC - 1
                        dCounter += 1
                        ' The progress bar and the cancel check are updated only every
                        ' qfunBumpPbar(iC) records. A cancel leaves both loops, so the dates
                        ' and title are still restored.
                        If dCounter Mod ModForm.qfunBumpPbar(iC) = 0 Then
                            ModForm.qsubPBar(CInt(dCounter), 0, " ")
                            If bmCancelPBar Then
                                Exit For
                            End If
                        End If
                        alWork.Add(almRecords.Item(i))
                    Next i
                    If bmCancelPBar Then Exit For
                    ModForm.qsubPBar(iC + 1, 0, " ")
                    almRecords = New ArrayList
                    MLVText = ""
                    smReportTitle = "Audit Report of non-" & modAmoType & " activity during the period."
                    iWorkCount = alWork.Count
                    If iWorkCount > 0 Then
                        ' Sorting and printing happen only when records were copied; an empty
                        ' alWork skips straight to the restore.
                        psubSortWork(1)
                        sShortReportName = "Listing"
                        'don't show all changed records in separate columns.
                        psubPrintWork(1, True)
                    End If
                Next
                ' amCF(1) is the Through slot and amCF(2) the From slot, matching how step 1 saved
                ' them. This undoes every date rewrite made in steps 1 to 3.
                amCF(1) = sAuditDateThru
                amCF(2) = sAuditDateFrom
                saDatesPrint(1, 1) = sAuditDateFrom
                saDatesPrint(1, 2) = sAuditDateThru
                smReportTitle = sSaveReportTitle
        End Select
    End Sub

End Class
