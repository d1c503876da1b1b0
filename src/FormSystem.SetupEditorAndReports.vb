' Opens the setup editor, descriptions, report and utility dialogs from the main system form, each
' in the same pattern: take a named lock ("M", "D" or "E"), treat a nonzero imError as failure,
' show the dialog modally, pass any exception to qsubInternalError, then dispose the dialog and
' release the lock. psubF5 and psubF6 also coordinate shared form-level state. smAPPU picks which
' editor or report screen opens, iAmReport is a one-based index into ListView2, and slot 0 of
' samReports holds the working copy of the chosen report's title and settings string. Flags raised
' while a dialog is open are reset after it closes, so later calls start clean.
Imports System.IO
Imports System.Threading

Partial Public Class FormSystem
    Inherits MasterForm

    ''' <summary>
    ''' Opens the record editor for the current app code under the "M" lock. If a leftover backup
    ''' copy of the master file exists, it first warns and asks before opening. It ends by clearing
    ''' per-session state and refreshing the reports box when report codes have changed.
    ''' </summary>
    Friend Sub psubF5()
        Dim smShort As String
        ' The code reads imError right after the lock call as its success flag; when it is
        ' nonzero, the editor is skipped entirely and only the cleanup after the outer If runs.
        qsubLock("M")
        If imError = 0 Then

            ' smShort defaults to "Y", so only the listed app codes can be stopped by the leftover
            ' Temp file; for other codes the editor opens even when that file exists.
            smShort = "Y"
            If File.Exists("Temp" & sqFileMaster) Then
                Select Case smAPPU
                    Case "PPQ", "DEQ", "FXQ", "ACR", "LSQ", "FDS", "GLQ"
                        ' The box offers Yes/No with "N" as the default. Any answer other than "Y"
                        ' takes the Else branch below, which just releases the lock.
                        smShort = qfunMsgBox(smFeed &
                                             cmBold & cmRed & "Warning" & smFeed &
                                             "The temporary backup file Temp" & sqFileMaster & " still exists." & smFeed &
                                             "     When the Master File is saved, the above file is first created as a backup copy.  After the Master File has been successfully saved, the backup file Temp" & sqFileMaster & " is deleted.  The fact that it still exists indicates a problem of some sort." & smFeed &
                                             smFeed &
                                             "Because file Temp" & sqFileMaster & " exists, the system will not save any changes to the Master File.  You can view records but changes will be ignored.  Attempting to save changes will generate an error message." & smFeed &
                                             smFeed &
                                             "You should notify us of this situation.  Email support@helpdesk.example" & smFeed &
                                             "     The file Temp" & sqFileMaster & " must be deleted but we strongly suggest you contact us before doing so to determine what may have led to the file's existence and to ensure the integrity of the Master File." & smFeed &
                                             smFeed &
                                             "Do you still want to open the Record Listing screen?" & smFeed &
                                             smFeed & qfunPadForBiggerMsgBox(200), "Temporary file Temp" & sqFileMaster & " should not exist", "YN", "N", "2")
                        ' Repaints the main form where the message box covered it before the
                        ' editor dialog is shown.
                        Me.Refresh()
                End Select
            End If

            If smShort = "Y" Then
                ' Starts as a plain Form so IT is never Nothing; for "LSQ", "SLQ" and "RTQ" no
                ' case replaces it, and that plain form is what gets shown.
                Dim IT As New Form()
                Select Case smAPPU
                    Case "FDS"
                        ' The flag is true only when the first company's second column reads
                        ' "RENTALS AND LEASES" in any letter case. It is cleared again after the
                        ' dialog closes, so it holds only while this editor is open.
                        bmClientsAreRentalsAndLeases = False
                        If UCase(samCompanies(0, 2)) = "RENTALS AND LEASES" Then bmClientsAreRentalsAndLeases = True
                        IT = New SetupEditBELTERA
                    Case "LSQ"
                    Case "GLQ"
                        IT = New SetupEditGL
                    Case "SLQ", "RTQ"
                    Case Else
                        IT = New SetupEdit
                End Select

                Try
                    ' Raised for as long as the modal editor is open and cleared in Finally, so it
                    ' drops even when the dialog throws.
                    bIAmEditingFields = True
                    Cursor = Cursors.WaitCursor
                    IT.ShowDialog(Me)
                Catch ex As Exception
                    Dim sErrorString As String
                    Dim sMessage As String

                    ' Joins the VB Err description with the full exception text so the internal
                    ' error report carries both.
                    sErrorString = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                    sMessage = "An error occurred trying to open (or while operating within) module: " & IT.Name & smFeed

                    qsubInternalError(sMessage, sErrorString)
                Finally
                    bIAmEditingFields = False
                    Cursor = Cursors.Default
                    ' Dispose runs before the unlock, and the unlock has its own empty Catch so a
                    ' failing release cannot escape the Finally block.
                    If Not IT Is Nothing Then
                        IT.Dispose()
                    End If

                    Try
                        QSubUnlock("M")
                    Catch
                    End Try
                End Try
            Else
                ' The user declined at the Temp-file warning, so the lock taken above is released
                ' without opening anything.
                QSubUnlock("M")
            End If

            ' Starts a fresh, empty column-letter list after every editor session.
            almColumnLetters = New System.Collections.ArrayList
        End If

        '    Get rid of ID Notes if it is open
        If bmmodIDNotesIsOpen = True Then modIDNotesCloseNotes()
        ' Cleared whether or not the editor opened, so this flag never leaks from an FDS session
        ' into later code.
        bmClientsAreRentalsAndLeases = False

        ' Another screen sets this flag when report codes change. The report list is rebuilt only
        ' then, and the flag is cleared so the rebuild happens once.
        If bmSLQReportCodesHaveChanged = True Then
            psubFillReportsBox()
            bmSLQReportCodesHaveChanged = False
        End If

        bmodSS = False
        psubFocus()
        qsubShrink()

        ' Starts a fresh, empty list after each editor session.
        aGLArrayList = New ArrayList
    End Sub

    Private Sub psubOpenFormJournal()
        Dim sMessage As String

        Dim oForm As New Form
        ' The local is pointed at the project's default instance of the form, replacing the new
        ' Form created on the line above, and that instance is what gets shown and then disposed.
        oForm = My.Forms.FormVALREREL65

        Try
            Cursor = Cursors.WaitCursor
            oForm.ShowDialog(Me)
        Catch ex As Exception
            Dim sErrorString As String
            sErrorString = Err.Description & smFeed & smFeed & ex.ToString & smFeed

            sMessage = "An error occurred trying to open (or while operating within) module: " & oForm.Name & smFeed

            qsubInternalError(sMessage, sErrorString)

        Finally
            Cursor = Cursors.Default
            If Not oForm Is Nothing Then
                oForm.Dispose()
            End If
        End Try

    End Sub

    Private Sub StartAThread08222014()
    End Sub

    ''' <summary>
    ''' Runs the report chosen in ListView2 using print mode iPrintmode. For some app codes it first
    ''' explains the "Multiple Months" and "Special Reports" entries and can redirect to the third
    ''' report. It then loads slot 0 of samReports, takes locks, opens the report screen for the app
    ''' code, and resets report-editing state.
    ''' </summary>
    Private Sub psubF6(iPrintmode As Integer)

        Dim smInformation As String
        Dim imResponse As String


        qsubTestSystemDate()
        '    There are different selections for the three types of app users

        Select Case UCase(samCompanies(0, 1))
            Case "PPQ", "DEQ", "FXQ", "ACR"
                Try

                    ' Both label checks compare the first 15 characters, which is the exact length
                    ' of "MULTIPLE MONTHS" and "SPECIAL REPORTS". A label shorter than 15
                    ' characters, or an iAmReport below 1, makes this line throw, and the empty
                    ' Catch then skips both notices.
                    If UCase(Me.ListView2.Items(iAmReport - 1).Text).Substring(0, 15) = "MULTIPLE MONTHS" Then
                        smInformation = smFeed
                        smInformation += cmBold & cmGreen & "Multiple Months" & smFeed
                        smInformation += "The system can calculate " & modAmoType & " for a period covering more than a single month." & smFeed
                        If bmAdditionalReporting Then smInformation += cmFont08 & cmItalic & "(reports can also be exported to Excel or another spreadsheet)" & smFeed
                        smInformation += smFeed
                        smInformation += "Except for Monthly Posting, virtually all reports offer a date range selection in the upper left corner of the Report Options screen." & smFeed
                        smInformation += smFeed
                        smInformation += cmBold & cmGreen & "     From Date:  " & cmSplit & "Set to desired beginning month." & smFeed
                        smInformation += cmBold & cmGreen & "     Through Date:  " & cmSplit & "Set to the ending month." & smFeed
                        smInformation += "          " & modAmoType & " will be calculated for and include all months." & smFeed
                        smInformation += "          January through December would include 12 months.  August through October, 3 months." & smFeed
                        If bmCreateHistory Then
                            smInformation += smFeed
                            smInformation += cmBold & cmGreen & "History:  " & cmSplit & "A ""From Date"" for a prior month can read the History file(s) and incorporate actual " & modAmoType & " instead of calculating it.  More about this History feature can be found on the Report Options screen." & smFeed
                        End If
                        smInformation += smFeed
                        smInformation += "When From and Through dates cover more than a single month, you will be presented with several different report and column formats after clicking a display option." & smFeed
                        smInformation += smFeed
                        smInformation += smFeed
                        smInformation += """Yes"" to open the Report Options screen for the third report, ""Trial Balance Subsidiary Listing""" & smFeed
                        smInformation += "or Cancel to select a different report." & smFeed
                        smInformation += smFeed
                        smInformation += smFeed
                        imResponse = qfunMsgBox(smInformation & qfunPadForBiggerMsgBox(300), "Creating a report for periods other than monthly", "YC", "C", "")
                        ' Yes redirects the run to the third list item by selecting Items(2) and
                        ' setting iAmReport to 3. The short sleep comes after the selection
                        ' change. Cancel clears the selection and ends the whole run.
                        If imResponse <> "C" Then
                            Me.Refresh()
                            Me.ListView2.Items(2).Selected = True
                            iAmReport = 3
                            Thread.Sleep(100)
                        Else
                            Me.ListView2.SelectedItems.Clear()
                            Exit Sub
                        End If

                    End If

                    ' This check runs after any redirect above, so it then reads the label of the
                    ' third item rather than the original choice.
                    If UCase(Me.ListView2.Items(iAmReport - 1).Text).Substring(0, 15) = "SPECIAL REPORTS" Then
                        smInformation = smFeed
                        smInformation += cmBold & cmGreen & "Special Reports using filters" & smFeed
                        If bmAdditionalReporting Then smInformation += cmFont08 & cmItalic & "(reports can also be exported to Excel or another spreadsheet)" & smFeed
                        smInformation += smFeed
                        smInformation += "Except for Monthly Posting, virtually all reports offer the ability to create the report by applying one or more date and other field value filters so as to only include records meeting the filter criteria." & smFeed
                        smInformation += smFeed
                        smInformation += "The Report Options screen contains more documentation regarding these features but briefly:" & smFeed
                        smInformation += smFeed
                        smInformation += cmBold & cmGreen & cmFont12 & "Date fields " & cmSplit & "are listed down the left side of the Report Options screen." & smFeed
                        smInformation += "          From Date:  Only include records having a date equal or later than this date." & smFeed
                        smInformation += "          Through Date:  Only include records having a date less than or equal to this date." & smFeed
                        smInformation += "          If you wanted a report of new records for the year, select " & saFName(3) & " and enter a ""From Date"" of January 1st and an applicable ""Through Date""." & smFeed
                        smInformation += smFeed
                        smInformation += cmBold & cmGreen & cmFont12 & "Non date fields " & cmSplit & "are listed in the center of the screen." & smFeed
                        smInformation += "          Click a field to view the type of values which can be used." & smFeed
                        smInformation += "          Enter one or more values which a record must have in order to be included on the report." & smFeed
                        smInformation += "          If you wanted a report of records having " & saFName(4) & " of $1,000 or more, enter "">1000"" as the filter value." & smFeed
                        smInformation += "          You could also use the above date example to further restrict selections to only new records with $1,000 or more." & smFeed
                        smInformation += smFeed
                        smInformation += cmBold & cmGreen & cmFont12 & "MySubtotals report" & smFeed
                        smInformation += "Reports typically generate subtotals utilizing general ledger accounts." & smFeed
                        smInformation += "The report ""MySubtotals"" includes the ability to use filters plus select other fields on which to subtotal." & smFeed
                        smInformation += smFeed
                        smInformation += smFeed
                        smInformation += """Yes"" to open the Report Options screen for the third report, ""Trial Balance Subsidiary Listing""" & smFeed
                        smInformation += "or Cancel to select a different report." & smFeed
                        imResponse = qfunMsgBox(smInformation & qfunPadForBiggerMsgBox(400), "Using filters to create a report containing specific records", "YC", "C", "")
                        If imResponse <> "C" Then
                            Me.Refresh()
                            Me.ListView2.Items(2).Selected = True
                            iAmReport = 3
                            Thread.Sleep(100)
                        Else
                            Me.ListView2.SelectedItems.Clear()
                            Exit Sub

                        End If
                    End If

                Catch

                End Try

        End Select

        Me.ListView2.Refresh()

        ' Print mode sets two flags: 6 means printer with detail, 7 means no printer with detail,
        ' 8 means printer without detail, and 9 means neither. Any other value ends the method
        ' here, before any lock is taken.
        Select Case iPrintmode
            Case 6
                bmReportPrinter = True
                bmReportDetail = True
            Case 7
                bmReportPrinter = False
                bmReportDetail = True
            Case 8
                bmReportPrinter = True
                bmReportDetail = False
            Case 9
                bmReportPrinter = False
                bmReportDetail = False
            Case Else
                Exit Sub
        End Select

        ' This runs after the notices, so a missing selection is only reported here; iAmReport is
        ' one-based, and 0 means nothing is chosen.
        If iAmReport < 1 Then
            qsubOK("Please select/click a report", "Choose a Report")
            Exit Sub
        End If

        ' Two alternative paths replace the normal report run: viewing an output file (only for
        ' report numbers below 90) or launching a pending shell program. In either case nothing is
        ' locked here.
        If bmViewOutFile And iAmReport < 90 Then
            modsubDisplayOutFile()
        ElseIf Trim(sShellProgramName) <> "" Then
            qsubShell("", sShellProgramName, True)
            sShellProgramName = ""
        Else

            imReportNumber = iAmReport

            ' Slot 0 of samReports is the working entry for this run. Report 97 gets a fixed title
            ' and settings string, report 99 takes both from smExportReportStuff, and any other
            ' number copies its own row; for example, report 5 copies samReports(5, 1) and
            ' samReports(5, 2).
            Select Case imReportNumber
                Case 97
                    bEOMonth = False
                    samReports(0, 1) = "Future Projections Report"
                    samReports(0, 2) = "READ CW00 FP00 SW01 PW97 FE00"
                Case 99
                    bEOMonth = False
                    samReports(0, 1) = smExportReportStuff(0)
                    samReports(0, 2) = smExportReportStuff(1)
                Case Else
                    samReports(0, 1) = samReports(imReportNumber, 1)
                    samReports(0, 2) = samReports(imReportNumber, 2)
            End Select


            ' For LSQ, a title containing "(Both)", or report 99, asks which record set to use.
            ' Per the message, the Y button means LSBO records and N means Detail Loan records,
            ' and the matching text replaces "(Both)" in the working title. Cancel ends the run;
            ' an answer other than Y, N or C leaves the title as it is.
            If smAPPU = "LSQ" Then
                If InStr(samReports(0, 1), "(Both)") > 0 Or imReportNumber = 99 Then

                    Dim sMessage As String
                    Dim smAns As String

                    sMessage = ""
                    sMessage = "This selection can be run for LSBO records and Detail Loan records." & smFeed &
                            smFeed &
                            "Please select which records to process:" & smFeed &
                            "L = LSBO records" & smFeed &
                            "D = Detail Loan records" & smFeed &
                            smFeed

                    smAns = moddata.ModForm.qfunMsgBox(sMessage & moddata.ModForm.qfunPadForBiggerMsgBox(200), "Which set of records?", "YNC-L-D", "Y", "")
                    Me.Refresh()
                    If smAns <> "C" Then
                        If smAns = "Y" Then samReports(0, 1) = samReports(0, 1).Replace("(Both)", "LSBO records")

                        If smAns = "N" Then samReports(0, 1) = samReports(0, 1).Replace("(Both)", "Detail Loan records")
                    Else
                        Exit Sub
                    End If

                End If

            End If

            ' bEOMonth is cleared only for 97 and 99 above, so for other reports it keeps whatever
            ' value it had before this call. When it is false, imError is reset so the check below
            ' passes without the "M" lock.
            If bEOMonth Then
                QSubLock("M")
            Else
                imError = 0
            End If

            Dim ipar As Boolean
            ipar = True
            ' Reports 97 and 99 take the "E" lock and clear ipar, so psubSetMyText is skipped
            ' before and after the report screen.
            If imReportNumber = 97 Or imReportNumber = 99 Then
                'Future Projections and Export button cad file needs to use EPX pointer only, therefore do not do the temp files
                qsubLock("E")
                ipar = False
            End If

            If imError = 0 Then
                If ipar Then psubSetMyText(True)
                '    There are different selections for the three types of app users

                Select Case smAPPU
                    Case "PDQ", "ABQ"
                        qfunOpenAForm(Me, "REPORTSFASB")
                    Case "LSQ"
                        qfunOpenAForm(Me, "REPORTSLSBO")
                    Case "FDS"
                    Case "GLQ"
                        ' For GLQ, report numbers 1 to 3 set bEOM true and higher numbers set it
                        ' false; for example, report 3 gives true and report 4 gives false.
                        If imReportNumber < 4 Then
                            bEOM = True
                        Else
                            bEOM = False
                        End If
                        qfunOpenAForm(Me, "REPORTSGL")
                    Case "SLQ"
                        qfunOpenAForm(Me, "REPORTSSLQ")
                    Case "RTQ"
                        qfunOpenAForm(Me, "REPORTSRTQ")
                    Case Else
                        qfunOpenAForm(Me, "REPORTS")
                End Select

                QSubUnlock("M")
                If ipar Then psubSetMyText(False)
            End If
        End If

        sShellProgramName = ""
        bmMySubtotals = False

        ' Reselects the item that was run when iAmReport still fits the list. For example, report
        ' 97 with fewer than 97 items instead falls to qsubDouseListViewIndex.
        If iAmReport - 1 < Me.ListView2.Items.Count Then
            Me.ListView2.Items(iAmReport - 1).Selected = True
        Else
            qsubDouseListViewIndex(Me.ListView2)
        End If

        If bmMaintainALogOnNotes Then psubNotesLOG("Report #" & iAmReport)


        ' Resets the report number and every report-record editing flag, so the next run or edit
        ' starts from a clean state.
        imReportNumber = 1
        qsubShrink()
        bmOkayToEditAReportRecord = False
        imOkayToEditIDColumn = 0
        bmEditingAReportRecord = False
        smEditingAReportID = ""

        ' History refill of the first rich text box happens only after a run where bEOMonth was
        ' set and history creation is on.
        If bEOMonth Then
            If bmCreateHistory Then
                psubFillRTB1()
            End If
        End If

        '   Get rid of ID Notes if it is open
        If bmmodIDNotesIsOpen = True Then modIDNotesCloseNotes()


        psubSetFonts()
        psubSetLVFontSizes()
        PanelReports.Focus()
        Me.Refresh()

        Exit Sub
    End Sub


    ''' <summary>
    ''' Opens the descriptions dialog for file number ifile under the "D" lock.
    ''' </summary>
    Private Sub psubDescriptions(ifile As Integer)

        ' Stored before the lock attempt, so the shared field changes even when the lock fails.
        imDescriptionFile = ifile
        qsubLock("D")
        ' When the lock fails, the method restores the main form and returns without calling the
        ' unlock.
        If imError Then
            qsubShrink()
            psubFocus()
            Me.Refresh()
            Exit Sub
        End If

        Dim Form5 As New FormDescriptions

        Try
            Cursor = Cursors.WaitCursor
            Form5.ShowDialog(Me)
        Catch ex As Exception
            Dim sErrorString As String
            Dim sMessage As String

            sErrorString = Err.Description & smFeed & smFeed & ex.ToString & smFeed
            sMessage = "An error occurred trying to open (or while operating within) module: " & Form5.Name & smFeed

            qsubInternalError(sMessage, sErrorString)

        Finally
            ' Unlock and Dispose share one Try, so if the unlock throws, the empty Catch skips the
            ' Dispose as well.
            Try
                QSubUnlock("D")
                Form5.Dispose()

            Catch

            End Try
        End Try

        qsubShrink()
        psubFocus()

        Me.Refresh()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Shows the spreadsheet allocation dialog under the "M" lock. If the lock fails, it only
    ''' shrinks and refocuses the main form.
    ''' </summary>
    Private Sub psubAllocateASpreadsheet()

        QSubLock("M")
        If imError Then
            qsubShrink()
            psubFocus()
            Exit Sub
        End If

        Dim Form5 As New FormVALREREL65

        Try
            Form5.ShowDialog(Me)
        Catch ex As Exception
            Dim sErrorString As String
            Dim sMessage As String

            sErrorString = Err.Description & smFeed & smFeed & ex.ToString & smFeed
            sMessage = "An error occurred trying to open (or while operating within) module: " & Form5.Name & smFeed

            qsubInternalError(sMessage, sErrorString)

        Finally
            ' Dispose runs before the guarded refresh and unlock, so the dialog is released even
            ' if the unlock fails.
            Form5.Dispose()

            Try
                Me.Refresh()
                QSubUnlock("M")

            Catch

            End Try
        End Try

        qsubShrink()
        psubFocus()
        Exit Sub

    End Sub

    ''' <summary>
    ''' Sends navigation target "24" to psubGoto.
    ''' </summary>
    Private Sub psubUstuff()
        psubGoto("24")

    End Sub

    ''' <summary>
    ''' Shows the allocation dialog under the "M" lock. Unlike psubAllocateASpreadsheet, a failed
    ''' lock returns at once without shrinking or refocusing the form.
    ''' </summary>
    Private Sub psubU01Allocate()
        QSubLock("M")
        If imError Then Exit Sub

        Dim Form5 As New FormU01Allocate
        Try
            Form5.ShowDialog(Me)
        Catch ex As Exception
            Dim sErrorString As String
            Dim sMessage As String

            sErrorString = Err.Description & smFeed & smFeed & ex.ToString & smFeed
            sMessage = "An error occurred trying to open (or while operating within) module: " & Form5.Name & smFeed

            qsubInternalError(sMessage, sErrorString)

        Finally
            Form5.Dispose()
            Try
                Me.Refresh()
                QSubUnlock("M")
            Catch

            End Try
        End Try

        Exit Sub
    End Sub

    ''' <summary>
    ''' Shows the amortize dialog with the same "M" lock, error-report, dispose and unlock pattern
    ''' as psubU01Allocate.
    ''' </summary>
    Private Sub psubU02Amortize()
        QSubLock("M")
        If imError Then Exit Sub

        Dim Form5 As New FormVALREREL15
        Try
            Form5.ShowDialog(Me)
        Catch ex As Exception
            Dim sErrorString As String
            Dim sMessage As String

            sErrorString = Err.Description & smFeed & smFeed & ex.ToString & smFeed
            sMessage = "An error occurred trying to open (or while operating within) module: " & Form5.Name & smFeed

            qsubInternalError(sMessage, sErrorString)

        Finally
            Form5.Dispose()
            Try
                Me.Refresh()
                QSubUnlock("M")
            Catch

            End Try
        End Try

        Exit Sub
    End Sub

    ''' <summary>
    ''' Shows the daily dialog with the same "M" lock, error-report, dispose and unlock pattern as
    ''' psubU01Allocate; a failed lock returns silently.
    ''' </summary>
    Private Sub psubU04Daily()
        QSubLock("M")
        If imError Then Exit Sub

        Dim Form5 As New FormVALREREL20New
        Try
            Form5.ShowDialog(Me)
        Catch ex As Exception
            Dim sErrorString As String
            Dim sMessage As String

            sErrorString = Err.Description & smFeed & smFeed & ex.ToString & smFeed
            sMessage = "An error occurred trying to open (or while operating within) module: " & Form5.Name & smFeed

            qsubInternalError(sMessage, sErrorString)

        Finally
            Form5.Dispose()
            Try
                Me.Refresh()
                QSubUnlock("M")
            Catch

            End Try
        End Try

        Exit Sub
    End Sub


End Class
