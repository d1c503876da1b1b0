' Builds the record set for a multi-month audit recap or history reconciliation report. It turns
' the From date and the projection month count into a list of month-end dates, then checks that
' the needed History files exist. Each month is read from its History file or, from the first
' month lacking one, from the Master file after recalculating it. Each month's records pass
' through psubCreateWork, are filtered against IDs excluded in the first month, are optionally
' expanded for allocation, and are appended to one list that ends in alWork with its count in
' iWorkCount. Form-level lists record the first month each record ID appeared and prior-month
' amounts. When a detail recap is requested, records are then merged by ID and coding.
Imports System.IO
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

Partial Public Class FormReport
    Inherits MasterForm

    ''' <summary>
    ''' Every early Exit Sub in this routine happens with bmCancelPBar set to True. Some exits set
    ''' it after a Cancel answer, and others follow a check of it. A caller can therefore test
    ''' bmCancelPBar before using alWork.
    ''' </summary>
    Private Sub psubAuditRecap()

        Dim igo As Integer
        Dim bProblem As Boolean
        Dim sProblemMessage As String
        Dim sMasterFileMonthYYMM As String

        ' amCF(1) and amCF(2) are saved here and written back near the end. Any change made to
        ' them while months are read and calculated therefore does not last past a run that
        ' reaches that point.
        Dim sscSaveFirstRdMonth As String = amCF(1)
        Dim sscSaveLastRdMonth As String = amCF(2)

        ' These two lists pair by index: the n-th ID was first seen in the month at the n-th
        ' position of the dates list. An ID is added only once, so the earliest month read wins,
        ' and the prior-month file is read first when enabled.
        alHistoryFirstDateIDs = New ArrayList
        alHistoryFirstDateDates = New ArrayList
        Dim bExpandHistoryFileNOW As Boolean = False
        ' This text labels the data source; it becomes the mixture text once a later month is
        ' found without a History file.
        bMixedRecapStuff = "actual (from History)"

        bAuditRecap = False
        ' The flag is only ever set here, never cleared. Once a non-detail run sets it, the
        ' prior-month read below stays enabled.
        If bAuditRecapDetail = False Then bAuditRecapWasTrue = True

        Dim iFirstPass As Integer
        Dim sMsg As String = ""

        Dim alToBeReconciledtoCurrentMasterFile As New ArrayList

        Dim sAllMonths As New ArrayList
        ' This value also marks the first month index read from the Master file: months at that
        ' index or later are calculated instead of read from History.
        Dim lMonthsSpanned As Integer = 10000          'A high number which means file does not have any dates from History folder
        Dim sDate As String

        bSwitchedToMaster = False
        smReportTitle = tboxReportName.Text

        ' The single pass lets any validation failure use Exit For to jump straight to the shared
        ' cleanup and message code after the loop.
        For iFirstPass = 1 To 1
            ' A negative count means the Through month precedes the From month. Both 0 and 1 still
            ' produce a single month, the From date.
            If imProjectionMonths < 0 Then
                bProblem = True
                sProblemMessage = "Date Range error." & smFeed _
                                   & "Please set From date to a prior month and Through date to a later date." & smFeed
                sProblemMessage = sProblemMessage & smFeed
                sProblemMessage = sProblemMessage & "Tip:  To view a History File for one month only, use the Trial Balance report." & smFeed
                Exit For
            End If

            qsubDoing(True, "Verifying all History files exist ...")

            sProblemMessage = "Report canceled." & smFeed
            sProblemMessage = sProblemMessage & "Can not find:" & smFeed

            ' Dates are MM/DD/YYYY text. The Substring calls rely on characters 0-1 holding the
            ' month and 6-9 the year.
            sAllMonths.Add(tboxCalcFrom.Text)
            Dim iMonthYearBeg(3) As Integer
            iMonthYearBeg(1) = CInt(tboxCalcFrom.Text.Substring(0, 2))
            iMonthYearBeg(3) = CInt(tboxCalcFrom.Text.Substring(6, 4))

            Dim lMonths As Integer = 0
            sDate = tboxCalcFrom.Text
            If imProjectionMonths > 0 Then
                ' Each pass builds the next month-end from the previous entry, so
                ' imProjectionMonths months yield that many entries. Month 12 rolls to month 1 of
                ' the next year, and the day is set to the month's length; for example, month 2 of
                ' a leap year gives day 29.
                For lMonths = 1 To imProjectionMonths - 1
                    iMonthYearBeg(1) = CInt(sDate.Substring(0, 2))
                    iMonthYearBeg(3) = CInt(sDate.Substring(6, 4))

                    iMonthYearBeg(1) += 1
                    If iMonthYearBeg(1) > 12 Then
                        iMonthYearBeg(1) = 1
                        iMonthYearBeg(3) += 1
                    End If
                    iMonthYearBeg(2) = Date.DaysInMonth(iMonthYearBeg(3), iMonthYearBeg(1))
                    sDate = modZeroFill(iMonthYearBeg(1), 2) & "/" & modZeroFill(iMonthYearBeg(2), 2) & "/" & iMonthYearBeg(3)
                    sAllMonths.Add(sDate)
                Next lMonths
            End If

            ' Only a missing History file for the first month is an error. A later gap stores its
            ' index in lMonthsSpanned once, so that month and every month after it come from the
            ' Master file, even if later History files exist.
            For lMonths = 0 To sAllMonths.Count - 1
                sDate = sAllMonths(lMonths)
                If File.Exists(modDataFunFullHistoryFilePath("H", sDate)) = False Then

                    If lMonths > 0 Then
                        If lMonthsSpanned = 10000 Then
                            lMonthsSpanned = lMonths
                            If lMonthsSpanned <> 0 Then bMixedRecapStuff = "mixture of History and Calculated"
                        End If
                    Else
                        sProblemMessage = sProblemMessage & "History File for " & modFunGetAlphaFullMonth(sDate) & ", " & sDate.Substring(6, 4) & smFeed
                        bProblem = True
                    End If
                End If

                'Silent message for Matrix.
                If bIsOutputMatrix = True Then
                    ' The matrix heading arrays are filled from index 1, hence lMonths + 1. Each
                    ' heading is the short month name, an apostrophe, the two-digit year and a
                    ' suffix: either the first three characters of saFName(24) or BV for book
                    ' values.
                    Dim sMatrixHeadingBoxSuffix As String = saFName(24).Substring(0, 3)
                    If bIsOutputMatrixBookValues = True Then sMatrixHeadingBoxSuffix = "BV"
                    sMatrixHeadings(lMonths + 1) = modFunGetAlphaMonth(sDate) & "'" & sDate.Substring(8, 2) & " " & sMatrixHeadingBoxSuffix
                    sMatrixGraphHeadings(lMonths + 1) = modfunCalendarMonthShort(23, sDate.Substring(6, 4) & sDate.Substring(0, 2) & sDate.Substring(2, 2))
                End If

                ' Allocation files are required only for months read from History. Because
                ' lMonthsSpanned may have just been set to this same index above, the month whose
                ' History file is missing is not checked here.
                If bmAllocate And lMonths < lMonthsSpanned AndAlso RBExpandYes.Checked Then
                    If File.Exists(modDataFunFullHistoryFilePath("M", sDate)) = False Then
                        sProblemMessage = sProblemMessage & "Allocation Methods for " & sDate & "." & smFeed
                        bProblem = True
                    End If

                    If File.Exists(modDataFunFullHistoryFilePath("R", sDate)) = False Then
                        sProblemMessage = sProblemMessage & "Recipients for " & sDate & "." & smFeed
                        bProblem = True
                    End If
                End If
            Next lMonths

            qsubDoing(False, "")
            ' Every missing file is collected into one message before this exit, so the user sees
            ' the whole list at once.
            If bProblem Then Exit For

            ' alHISTORY accumulates the kept records of every month and becomes alWork after the
            ' loop.
            Dim alHISTORY As New ArrayList
            alHistoryRecapIDs = New ArrayList
            alHistoryRecapAmounts = New ArrayList
            alHistoryReconMethod5BegBalances = New ArrayList

            'Prior month Recap 
            If bAuditRecapWasTrue Then
                ' The prior month is the one before the date in amCF(2). Field 30 serves as the
                ' record ID throughout the routine.
                almRecords = New ArrayList
                Try
                    Dim sFileMonth As String = ChangeDateToMDY(modAddTime(modGetDate(amCF(2), True), -1, 1))
                    almRecords = modDataFunReadAnyFileNew(modDataFunFullHistoryFilePath("H", sFileMonth), "History File - prior month ")
                    If almRecords.Count > 0 Then
                        ' Unpacking starts at index 1, so element 0 of the read list is not added
                        ' to the recap lists.
                        For igo = 1 To almRecords.Count - 1
                            modUnpack(almRecords(igo))
                            'Save report ID
                            alHistoryRecapIDs.Add(samRecord(30))
                            alHistoryRecapAmounts.Add(samRecord(4))        'Most versatile .. to use CF total
                            alHistoryReconMethod5BegBalances.Add(samRecord(26))
                            If alHistoryFirstDateIDs.IndexOf(samRecord(30)) < 0 Then
                                alHistoryFirstDateIDs.Add(samRecord(30))
                                alHistoryFirstDateDates.Add(sFileMonth)
                            End If
                        Next igo

                    End If
                Catch
                    ' Any read or unpack failure empties the three recap lists together, keeping
                    ' them aligned by index. IDs already added to the first-date lists remain
                    ' there.
                    alHistoryRecapIDs = New ArrayList
                    alHistoryRecapAmounts = New ArrayList
                    almRecords = New ArrayList
                    alHistoryReconMethod5BegBalances = New ArrayList
                End Try
            End If

            ' The Master-or-History question is asked only for a monthly reconciliation in which
            ' every month has a History file. Otherwise the Master file is already in use for the
            ' later months.
            If bHistoryReconIsMonthly = True AndAlso lMonthsSpanned = 10000 Then
                Dim sNextMonthHistoryFile As String = ""

                ' If the month after amCF(1) has no History file, amCF(1) is treated as the
                ' current month, whose History file may lag behind the Master file.
                sNextMonthHistoryFile = ChangeDateToMDY(modAddTime(modGetDate(amCF(1), True), 1, 1)) 'Next Month
                If File.Exists(modDataFunFullHistoryFilePath("H", sNextMonthHistoryFile)) = False Then
                    Dim sPrompt As String = ""
                    sPrompt = smFeed
                    sPrompt = sPrompt & "Use Master File or History File for " & modfunMonthYearDate(amCF(1)) & "?" & smFeed

                    sPrompt = sPrompt & smFeed
                    sPrompt = sPrompt & "A History file for NEXT month, " & modfunMonthYearDate(sNextMonthHistoryFile) & " does not exist." & smFeed
                    sPrompt = sPrompt & "     This indicates reconciliation is for the ""current"" month of " & modfunMonthYearDate(amCF(1)) & " (as opposed to a previous month for which Monthly Posting has been completed)." & smFeed

                    sPrompt = sPrompt & smFeed
                    sPrompt = sPrompt & "A History file for " & modfunMonthYearDate(amCF(1)) & " already exists, meaning a Monthly Posting has been run." & smFeed
                    sPrompt = sPrompt & "However, additional records and other changes may have occurred to the Master File which are not yet reflected in the " & modfunMonthYearDate(amCF(1)) & " History file (and, if so, another Monthly Posting reflecting those changes needs to be run) ." & smFeed
                    sPrompt = sPrompt & smFeed
                    sPrompt = sPrompt & "When in doubt, always select ""M"" for Master file which will contain all current records as well as records added this month with a Future Begin Date (typically an error and will be included in an exceptions listing)." & smFeed

                    sPrompt = sPrompt & smFeed
                    sPrompt = sPrompt & "M = Reconcile records in the Master file." & smFeed
                    sPrompt = sPrompt & "H = Reconcile records in the History file." & smFeed
                    sPrompt = sPrompt & smFeed
                    Dim sWhichFile As String
                    sWhichFile = qfunMsgBox(sPrompt & qfunPadForBiggerMsgBox(300), "Master File or History File?", "YNC-M-H", "Y", "")

                    ' A C answer cancels. A Y answer moves lMonthsSpanned to the last index, so
                    ' only the final month is read from the Master file and calculated, while
                    ' earlier months still use History.
                    If sWhichFile = "C" Then
                        bmCancelPBar = True
                        Exit Sub
                    ElseIf sWhichFile = "Y" Then
                        lMonthsSpanned = sAllMonths.Count - 1   'Treats Master file as if it were a History File.
                        bSwitchedToMaster = True
                    End If
                End If
                ' The restriction question is asked only when iExportCalculateMonths is 2. A Y
                ' answer sets bExpandHistoryFileNOW, which drives the ID collection in the first
                ' month and the field comparison in the second.
                If iExportCalculateMonths = 2 Then
                    bExpandHistoryFileNOW = False
                    Dim sHistoryMonth As String = ""
                    sHistoryMonth = ChangeDateToMDY(modGetDate(amCF(1), True))
                    sHistoryMonth = modfunMonthYearDateShort(sHistoryMonth)
                    Dim sMasterMonth As String = ""
                    sMasterMonth = ChangeDateToMDY(modGetDate(amCF(2), True))
                    sMasterMonth = modfunMonthYearDateShort(sMasterMonth)
                    Dim sPrompt As String = ""
                    sPrompt = smFeed
                    sPrompt = sPrompt & "Records can be further restricted to:" & smFeed
                    sPrompt = sPrompt & "     Records in the " & sHistoryMonth & " file but NOT in the " & sMasterMonth & " file" & smFeed
                    sPrompt = sPrompt & "           Generally ""new"" records only and a smaller report." & smFeed
                    sPrompt = sPrompt & "     Records which are in both files for which a field value change(s) occurred that would affect " & modAmoType & "." & smFeed
                    sPrompt = sPrompt & smFeed
                    sPrompt = sPrompt & "Yes = Restrict records on the report to only those meeting the above conditions." & smFeed
                    sPrompt = sPrompt & "No = Do not exclude records meeting the above conditions." & smFeed
                    sPrompt = sPrompt & smFeed
                    Dim sWhichWay As String
                    sWhichWay = qfunMsgBox(sPrompt & qfunPadForBiggerMsgBox(300), "Restrict records appearing on the report?", "YNC", "Y", "")

                    If sWhichWay = "C" Then
                        bmCancelPBar = True
                        Exit Sub
                    ElseIf sWhichWay = "Y" Then
                        bExpandHistoryFileNOW = True
                    End If
                End If
            End If

            ' The JUNK placeholder keeps the list non-empty, so Count > 1 below means at least one
            ' real ID was excluded in the first month.
            alHistoryReconDuplicateRecords = New ArrayList
            alHistoryReconDuplicateRecords.Add("JUNK")
            bHistoryReconRecordsWithFutureBeginDatesWereExcluded = False
            For igo = 0 To sAllMonths.Count - 1
                sDate = sAllMonths(igo)
                sMasterFileMonthYYMM = modfunMonthYearDateShort(sDate)

                qsubPBar(-1, sAllMonths.Count, "Reading  " & sMasterFileMonthYYMM & " File")

                almRecords = New ArrayList
                ' Months from lMonthsSpanned onward read the Master file and recalculate it for
                ' that month-end. Earlier months read the stored History file.
                If igo >= lMonthsSpanned Then
                    almRecords = modDataFunReadAnyFileNew(sqFileMaster, "Master File")
                    qsubCalculateMasterFile(sDate, sDate, "Calculating records for " & sMasterFileMonthYYMM)
                    If bmCancelPBar Then Exit Sub
                Else
                    almRecords = modDataFunReadAnyFileNew(modDataFunFullHistoryFilePath("H", sDate), "History File " & (igo + 1))
                End If


                ' After psubCreateWork(0) runs, almRecords is rebuilt from alWork, and the first
                ' month each ID appears in is recorded along the way.
                Call psubCreateWork(0)
                almRecords = New ArrayList
                If alWork.Count > 0 Then
                    Dim iWorks As Integer = 0
                    For iWorks = 0 To alWork.Count - 1
                        modUnpack(alWork(iWorks))
                        If alHistoryFirstDateIDs.IndexOf(samRecord(30)) < 0 Then
                            alHistoryFirstDateIDs.Add(samRecord(30))
                            alHistoryFirstDateDates.Add(sDate)
                        End If
                        almRecords.Add(alWork(iWorks))
                    Next iWorks
                End If

                Dim sDeleteZeroBeginningBalancesNotice As String = "Removing records with beginning balance of zero, building keys for "
                If bHistoryReconExcludesRecordsWithZeroBeginningBalance = False Then
                    sDeleteZeroBeginningBalancesNotice = "Building keys for "
                End If

                qsubPBar(-1, almRecords.Count, sDeleteZeroBeginningBalancesNotice & sMasterFileMonthYYMM)

                ' In the first month with zero-balance exclusion on, a record whose field 29
                ' converts to an integer above zero is dropped, and its ID is saved in
                ' alHistoryReconDuplicateRecords so later months drop that ID too. When the
                ' restriction is on, the IDs of kept records also go to
                ' alToBeReconciledtoCurrentMasterFile.
                If igo = 0 Then
                    'First Month: 
                    'Remove "duplicate" records
                    If bHistoryReconExcludesRecordsWithZeroBeginningBalance = True Then
                        If almRecords.Count > 0 Then
                            Dim iDup As Integer = 0
                            Dim alDupWork As New ArrayList
                            For iDup = 0 To almRecords.Count - 1
                                ' Progress and the cancel flag are checked only every
                                ' qfunBumpPbar(count) records, which keeps screen updates rare on
                                ' large files.
                                If iDup Mod ModForm.qfunBumpPbar(almRecords.Count) = 0 Then
                                    Call qsubPBar(iDup + 1, 0, " ")
                                    If bmCancelPBar = True Then Exit Sub
                                End If
                                modUnpack(almRecords(iDup))
                                If CInt(samRecord(29)) > 0 Then
                                    If alHistoryReconDuplicateRecords.IndexOf(samRecord(30)) < 0 Then alHistoryReconDuplicateRecords.Add(samRecord(30))
                                Else
                                    If alHistoryFirstDateIDs.IndexOf(samRecord(30)) < 0 Then
                                        alHistoryFirstDateIDs.Add(samRecord(30))
                                        alHistoryFirstDateDates.Add(sDate)
                                    End If
                                    alDupWork.Add(almRecords(iDup))
                                    If bExpandHistoryFileNOW Then     'It also imposes a condition on the first month.
                                        alToBeReconciledtoCurrentMasterFile.Add(samRecord(30))

                                    End If
                                End If
                            Next iDup
                            Call qsubPBar(almRecords.Count + 1, 0, " ")
                            ' The filtered list replaces almRecords. If nothing was kept,
                            ' almRecords stays empty and the month adds nothing to alHISTORY.
                            almRecords = New ArrayList
                            If alDupWork.Count > 0 Then
                                almRecords.AddRange(alDupWork)
                                alDupWork = New ArrayList
                            End If
                        End If
                    ElseIf bExpandHistoryFileNOW Then          'Restriction on History file
                        'It also imposes a condition on the first month.
                        If almRecords.Count > 0 Then
                            ' Without zero-balance exclusion, every first-month ID is collected
                            ' for the second-month comparison, in record order.
                            Dim iHFile As Integer
                            For iHFile = 0 To almRecords.Count - 1
                                modUnpack(almRecords(iHFile))
                                alToBeReconciledtoCurrentMasterFile.Add(samRecord(30))
                            Next iHFile
                        End If
                    End If
                Else            'Not first month.  Delete all|only keys found in the earliest History File.
                    If almRecords.Count > 0 Then        'Note unusual if field consolidation selected.

                        ' Later months drop any record whose ID was excluded in the first month.
                        ' IDs not seen before get their first-date entry here.
                        If alHistoryReconDuplicateRecords.Count > 1 Then   'Note unusual if field consolidation selected.
                            Dim iDup As Integer = 0
                            Dim alDupWork As New ArrayList
                            For iDup = 0 To almRecords.Count - 1
                                If iDup Mod ModForm.qfunBumpPbar(almRecords.Count) = 0 Then
                                    Call qsubPBar(iDup + 1, 0, " ")
                                    If bmCancelPBar = True Then Exit Sub
                                End If
                                modUnpack(almRecords(iDup))
                                If alHistoryReconDuplicateRecords.IndexOf(samRecord(30)) < 0 Then
                                    If alHistoryFirstDateIDs.IndexOf(samRecord(30)) < 0 Then
                                        alHistoryFirstDateIDs.Add(samRecord(30))
                                        alHistoryFirstDateDates.Add(sDate)
                                    End If
                                    alDupWork.Add(almRecords(iDup))
                                End If
                            Next iDup
                            Call qsubPBar(almRecords.Count + 1, 0, " ")
                            FPBarForm.PbarProgress.Refresh()

                            almRecords = New ArrayList
                            If alDupWork.Count > 0 Then
                                almRecords.AddRange(alDupWork)
                                alDupWork = New ArrayList
                            End If
                        End If

                        ' Only the second month (igo = 1) is compared, and at that point alHISTORY
                        ' holds just the first month's kept records. iFind is used as an index
                        ' into alHISTORY, so this step requires
                        ' alToBeReconciledtoCurrentMasterFile to have been filled in the same
                        ' order as those records.
                        If bExpandHistoryFileNOW = True AndAlso igo = 1 Then
                            If alHISTORY.Count > 0 Then
                                Dim alDupWork0 As New ArrayList
                                Dim alDupWork As New ArrayList
                                Dim iDup As Integer = 0
                                qsubPBar(-1, 1, "Comparing and removing records from prior month")
                                For iDup = 0 To almRecords.Count - 1
                                    If iDup Mod 5 = 0 Then Call qsubPBar(iDup + 1, 0, " ") : If bmCancelPBar = True Then Exit Sub
                                    modUnpack(almRecords(iDup))
                                    ' A negative iFind means the ID was not in the first month, so
                                    ' the record counts as new and is kept outright.
                                    Dim iFind As Integer = alToBeReconciledtoCurrentMasterFile.IndexOf(samRecord(30))

                                    'Determine current record does not exist (any longer)
                                    If iFind < 0 Then
                                        alDupWork.Add(almRecords(iDup))
                                    Else
                                        ' Fields 1 to 20 of the current record are copied into
                                        ' sHRC before the first-month record is unpacked over
                                        ' samRecord. Fields 3 to 20 are then compared.
                                        ReDim sHRC(20)
                                        Dim igo5 As Integer = 0
                                        For igo5 = 1 To UBound(sHRC)
                                            sHRC(igo5) = samRecord(igo5)
                                        Next igo5
                                        modUnpack(alHISTORY(iFind))
                                        igo5 = 0
                                        ' bIsSame is set True when any of fields 3 to 20 differs;
                                        ' the matching first-month record and the current record
                                        ' are then both kept. For example, an ID whose fields 3 to
                                        ' 20 are equal in both months is dropped from both lists
                                        ' and does not appear on the report.
                                        Dim bIsSame As Boolean = False
                                        For igo5 = 3 To UBound(sHRC)
                                            If samRecord(igo5) <> sHRC(igo5) Then
                                                bIsSame = True
                                                Exit For
                                            End If
                                        Next igo5
                                        If bIsSame = True Then
                                            alDupWork0.Add(alHISTORY(iFind))
                                            alDupWork.Add(almRecords(iDup))
                                        End If
                                    End If
                                Next iDup
                                ' When nothing is kept, alHISTORY and almRecords are left
                                ' empty.
                                alHISTORY = New ArrayList
                                If alDupWork0.Count > 0 Then
                                    alHISTORY.AddRange(alDupWork0)
                                    alDupWork0 = New ArrayList
                                End If
                                almRecords = New ArrayList
                                If alDupWork.Count > 0 Then
                                    almRecords.AddRange(alDupWork)
                                    alDupWork = New ArrayList
                                End If
                            End If
                        End If
                    End If
                End If
                ' A month with no records left clears alWork, so nothing is appended to alHISTORY
                ' for it.
                If almRecords.Count > 0 Then           'Note unusual if field consolidation selected.
                    alWork = New ArrayList
                    If almRecords.Count > 0 Then
                        alWork.AddRange(almRecords)
                    End If

                    If bmCancelPBar Then Exit Sub
                    If alWork.Count > 0 Then
                        ' From the second month on this flag is set. The only place this routine
                        ' clears it is the detail consolidation below.
                        If igo > 0 Then     'Create AUDIT classes (2nd month or higher)
                            bCreateMultipleExportRecords = True
                        End If

                        ' Months read from the Master file expand using the Master cost centers
                        ' and method names. History months use that month's M and R files, which
                        ' is why their existence was checked at the start.
                        If bmAllocate AndAlso RBExpandYes.Checked = True Then
                            If igo >= lMonthsSpanned Then
                                sHistoryCostCenterFileName = smMasterCostCenters
                                sHistoryMethodsFileName = smMasterMethodNames
                            Else
                                sHistoryMethodsFileName = modDataFunFullHistoryFilePath("M", sDate)         'Assume audit
                                sHistoryCostCenterFileName = modDataFunFullHistoryFilePath("R", sDate)
                            End If
                            psubExpandSamRecords()
                            sWhichGLtoAllocateAndExpand = "B"           'Allocate both CF and PY all the time
                        End If
                    End If

                    ' On the last month of a monthly reconciliation, each record's ID and field 1
                    ' value are stored in two lists paired by index. A record that fails in
                    ' modUnpack is skipped and adds to neither list.
                    If igo = sAllMonths.Count - 1 Then
                        If bHistoryReconIsMonthly Then
                            If alWork.Count > 0 Then
                                qsubPBar(-1, alWork.Count, "Creating a common Description Field value")

                                alFASBPaymentChangeNumbers = New ArrayList
                                alFASBPaymentChangeAmounts = New ArrayList

                                'Create keys by unpacking alWork
                                Dim iAccount As Integer = 0
                                For iAccount = 0 To alWork.Count - 1
                                    If iAccount Mod 5 = 0 Then Call qsubPBar(iAccount + 1, 0, " ") : If bmCancelPBar = True Then Exit Sub
                                    Try
                                        modUnpack(alWork(iAccount))
                                        alFASBPaymentChangeNumbers.Add(samRecord(30))
                                        alFASBPaymentChangeAmounts.Add(samRecord(1))
                                    Catch ex As Exception

                                    End Try
                                Next iAccount
                                Call qsubPBar(alWork.Count + 1, 0, "")
                            End If
                        End If
                    End If

                Else
                    alWork = New ArrayList
                End If


                If alWork.Count > 0 Then
                    alHISTORY.AddRange(alWork)
                End If

            Next igo

            ' The exclusion list is discarded once all months are read, and alWork then receives
            ' every kept record of every month.
            alHistoryReconDuplicateRecords = New ArrayList
            alWork = New ArrayList
            If alHISTORY.Count > 0 Then
                alWork.AddRange(alHISTORY)
            End If
            iWorkCount = alWork.Count
            ' An empty result is treated as a problem. Its text is appended to the message that
            ' was started before the file checks.
            If iWorkCount = 0 Then
                bProblem = True
                sProblemMessage = sProblemMessage & "No records were found." & smFeed
                Exit For
            End If
        Next iFirstPass

        ' This list is cleared on every path that reaches here, including failed runs.
        alToBeReconciledtoCurrentMasterFile = New ArrayList

        If bProblem = False Then
            qsubPBar(-1, 1, "Done extracting records and building keys")
            qsubPBar(alWork.Count, 0, "")
        End If
        'Restore flag where user wants an audit recap shown LAST month of History Recon but not the LAST month of the report.
        amCF(1) = sscSaveFirstRdMonth
        amCF(2) = sscSaveLastRdMonth

        ' Nothing is shown if the user already canceled. A problem displays the collected message
        ' and sets the cancel flag for the caller.
        If bmCancelPBar = False Then
            If bProblem Then
                qfunMsgBox(sProblemMessage, "Audit Posting Report error", "O", "O", "1")
                bmCancelPBar = True
            Else
                'Will User want to see Master File transactions as-is, or History File plus Master File changes ?
                'Ask question only if we are expanding the month-end or only one month requested .. not after Shift-R has subsequent months.
                If bSwitchedToMaster = False AndAlso lMonthsSpanned < 10000 Then
                    sMsg = sAllMonths(lMonthsSpanned)
                    Dim sNote As String = smFeed
                    sNote = sNote & "Note:" & smFeed
                    sNote = sNote & "Selected date range spans one or more months that do not have a History File." & smFeed
                    sNote = sNote & "Commencing with " & modFunGetAlphaFullMonth(sMsg) & ", " & sMsg.Substring(6, 4) & ", " & modAmoType & " was calculated using records in the Master File." & smFeed
                    sNote = sNote & smFeed
                    sNote = sNote & cmItalic & "Total Keys = the sum of selected Records for all months: " & Format(alWork.Count, "#0") & smFeed
                    sNote = sNote & smFeed
                    sNote = sNote & "Continue?" & smFeed
                    sNote = sNote & smFeed
                    If bmIamRerunningaReport = False Then
                        If qfunMsgBox(sNote & qfunPadForBiggerMsgBox(300), "Master File also being used", "YC", "Y", "") = "C" Then
                            bmCancelPBar = True
                            Exit Sub
                        End If
                    End If
                End If

                ' Detail consolidation walks alWork backwards and merges records that share one
                ' key, summing field 24. The key is the ID plus the upper-cased fields 9, 10 and
                ' 11.
                If bAuditRecapDetail = True Then
                    bCreateMultipleExportRecords = False
                    qsubPBar(-1, alWork.Count, "Consolidating History records")

                    Dim iTaxCodeTotal As Integer : iTaxCodeTotal = alWork.Count
                    Dim iTaxCodeCounter As Decimal : iTaxCodeCounter = 0
                    almRecords = New ArrayList
                    Dim alTC As New ArrayList
                    Dim lWhere As Integer
                    ' The loop counter here is ModJVCustomUpload.igo, not the local igo used
                    ' earlier.
                    For ModJVCustomUpload.igo = alWork.Count - 1 To 0 Step -1
                        iTaxCodeCounter += 1
                        If iTaxCodeCounter Mod ModForm.qfunBumpPbar(alWork.Count) = 0 Then Call qsubPBar(iTaxCodeCounter, 0, " ") : If bmCancelPBar = True Then Exit Sub
                        modUnpack(alWork(ModJVCustomUpload.igo))
                        'This logic will generate a new "tax coded" item only when the address or coding is different.
                        Dim sTC As String = samRecord(30) & "/" & UCase(samRecord(9)) & "/" & UCase(samRecord(10)) & "/" & UCase(samRecord(11))
                        ' alTC and almRecords grow together, so the position of a key in alTC is
                        ' also the position of its merged record.
                        lWhere = alTC.IndexOf(sTC)
                        If lWhere < 0 Then      'Not found in the local list
                            alTC.Add(sTC)

                            modUnpack(alWork(ModJVCustomUpload.igo))

                            'Flip depreciation, amortization and accumulated depreciation
                            If Len(samRecord(9)) > 0 AndAlso samRecord(9).Substring(Len(samRecord(9)) - 1, 1) = "-" Then
                                'sign is negative
                                Dim mA As Decimal = CDec(samRecord(24))
                                ' When field 9 ends in a minus sign, field 24 is negated before
                                ' being stored or added. For example, 100.00 and 50.00 under the
                                ' same key with such a field 9 give -150.00.
                                mA *= -1 'flip sign
                                samRecord(24) = Trim(modFieldRight(mA, 16))
                            End If

                            'Silent adjustments: CF or PY is different for the same month
                            If modDateYYMM(amCF(1)) <> modDateYYMM(samRecord(23)) Then
                                samRecord(4) = "0.00"                                       'CF: Can not compare to To 1108 since method may be different.
                                samRecord(5) = "0.00"
                                samRecord(25) = "0.00"                                      'PY: But we can compare to 9801 to balance to other PY total.
                                samRecord(26) = "0.00"
                            End If

                            ' Only the first record of a key is packed with all its fields,
                            ' including the zeroing applied when its field 23 month differs from
                            ' the amCF(1) month. Later records under the same key contribute only
                            ' field 24.
                            almRecords.Add(modPack())
                        Else
                            'Add these to it
                            Dim mA As Decimal = CDec(samRecord(24))
                            'Flip depreciation, amortization and accumulated depreciation
                            If Len(samRecord(9)) > 0 AndAlso samRecord(9).Substring(Len(samRecord(9)) - 1, 1) = "-" Then
                                'sign is negative
                                mA *= -1 'flip sign
                            End If

                            ' lWhere, found in alTC, points to the merged record in almRecords
                            ' because both lists are appended at the same time.
                            modUnpack(almRecords(lWhere))
                            mA += CDec(samRecord(24))
                            samRecord(24) = Trim(modFieldRight(mA, 16))
                            almRecords(lWhere) = modPack()

                        End If
                    Next


                    ' The consolidated list replaces alWork, and iWorkCount is updated to its
                    ' count, so later code sees one record per key.
                    alWork = New ArrayList
                    alWork.AddRange(almRecords)
                    iWorkCount = alWork.Count
                    almRecords = New ArrayList
                    Call qsubPBar(iTaxCodeTotal + 1, 0, " ")
                End If
            End If
        End If

    End Sub
End Class
