' Runs the F6 import: it resets the form's import state, takes the pasted rows, cuts them off at a
' row whose first field starts with "STOP", and checks the cost column for any non-zero value.
' When costs are found it asks how to amortize them, then starts psubF6ThreadForBonds under the
' progress bar to fill ListView1. Afterwards it shows or hides labels, menus and GroupBox2 from
' the outcome, shows one-time notes guarded by form fields, and restores focus and the cursor. The
' worker entry points share moddata.bmCancelPBar and imError with the UI code. psubF8ThreadForJV
' repeats the worker pattern for the calculate step.
Imports System.Threading

Partial Public Class FormVALREREL44

    Inherits MasterForm

    ''' <summary>
    ''' Set once the excluded-records notice has been shown, so later imports on this form instance
    ''' skip it.
    ''' </summary>
    Dim bIToldThemAboutExcludedRecords As Boolean

    ''' <summary>
    ''' Set once the demo note has been shown, so it appears at most once per form instance.
    ''' </summary>
    Dim bIShowedDemoMessage As Boolean              'cold
    ''' <summary>
    ''' Copied from sExcelReportFileNameOpened only after an import that left mMenuF2 enabled.
    ''' </summary>
    Dim sExcelReportFileName As String              'warm, saved

    '***********************

    Friend WithEvents LabelF2 As System.Windows.Forms.Label

    ''' <summary>
    ''' Menus are disabled and labels hidden before the import, and later code reads mMenuF2.Enabled
    ''' and Label1.Visible to learn whether the import re-enabled them. A Cancel answer to the cost
    ''' prompt skips the worker thread entirely.
    ''' </summary>
    Private Sub psubF6()
        '*******************************************************************
        '****** F6 - IMPORT DATA DOWN AND CALCULATE **********************

        Dim sPasted As String

        ' Record lists, the header and the matured counters are rebuilt on every F6, pasted or
        ' not, so results from an earlier import never carry over.
        alIDindex = New ArrayList
        alIDNumbers = New ArrayList

        bFirstRowPastedOkay = False         'this variable is only true if first row may be okay & not records

        moddata.almRecords = New ArrayList
        sImportHeader = ""
        iMatured = 0
        iMaturedEarly = 0

        ' Paste-only resets. bIAmLoaded is False while CBFontSize is set back to "1" and True
        ' again right after, so any code testing the flag sees that change happen while unloaded.
        If bTheyPasted Then
            ModFASBClients.alFASBLoanPaydownNumbers = New ArrayList     'prevent out of range error
            ModFASBClients.alFASBLoanPaydownAmounts = New ArrayList     'prevent out of range error

            bDoingIssueCosts = False        'used when 44 gets costs
            alReDoArray = New ArrayList
            bIAmLoaded = False
            CBFontSize.Text = "1"
            iSecondPeriodMonths = 0         'meant to be set by F7
            alPass1Interest = New ArrayList
            bIAmLoaded = True
        End If

        Label1.Visible = False
        Me.Cursor = Cursors.WaitCursor
        LabelF2.Visible = False
        LabelF8.Visible = False
        LabelF3.Visible = False
        LabelF11.Visible = False
        mMenuFP.Enabled = False
        mMenuF2.Enabled = False
        mMenuF3.Enabled = False
        mMenuNETReport.Enabled = False
        mMenuNETReport2.Enabled = False

        CBFontSize.Visible = False
        CBQuickCalcs.Visible = False
        LabelMonthsToCalculate.Visible = False

        RTB2.Text = pfunRTB2Text()
        psubSetLV1ColumnNames()
        Dim sDirections As String = ""
        Dim sAns As String = ""
        Dim bClientCanceled As Boolean = False

        ' Only a True result leads on to the STOP scan, cost check and worker thread; otherwise
        ' the method goes straight to restoring the screen.
        If pfunPasteData() Then
            'they pasted data or first pasted row may be okay

            'CONFIRM a STOP
            Dim s As Integer = 0
            Dim sArray() As String
            If bTheyPasted Then
                ' Each row's first field is tested in upper case, so "stop", "Stop" or "STOPPED"
                ' all match. Example: rows hdr, a, b, "STOP x", c give s = 3, and only rows 0 to 2
                ' are kept.
                If alPastedArray.Count > 1 Then
                    Try
                        ' The For limit is fixed when the loop starts, so after a cut the next
                        ' Item call runs past the shorter list and the empty Catch is what ends
                        ' the scan.
                        For s = 0 To (alPastedArray.Count - 1)
                            sArray = Split(alPastedArray.Item(s), cmChar, -1, CompareMethod.Text)
                            If Not Trim(sArray(0)) = "" Then
                                sPasted = Trim(sArray(0))
                                ' The length test keeps Substring(0, 4) from throwing on first
                                ' fields shorter than four characters.
                                If Len(sPasted) > 3 Then
                                    If UCase(sPasted.Substring(0, 4)) = "STOP" Then
                                        'stop here
                                        Dim alStoppedPasteArray As New ArrayList
                                        For r As Integer = 0 To s - 1
                                            alStoppedPasteArray.Add(alPastedArray.Item(r))
                                        Next
                                        alPastedArray = New ArrayList
                                        alPastedArray.AddRange(alStoppedPasteArray)
                                        alStoppedPasteArray = New ArrayList
                                    End If
                                End If
                            End If
                        Next
                    Catch
                        'do nothing
                    End Try
                End If
            End If

            'CONFIRM AMORTIZATION OF COSTS
            Dim bHasIssueCosts As Boolean
            ' The cancel flag is cleared here so that only a Cancel answer below can stop the
            ' worker from starting.
            bHasIssueCosts = False
            moddata.bmCancelPBar = False
            ' With VALREREL53 active the cost prompt is never shown, and bDoingIssueCosts keeps its
            ' earlier value.
            If Not ModDocVALREREL.bmVALREREL53IsActive Then
                If bTheyPasted Then
                    If alPastedArray.Count > 1 Then
                        Try
                            Dim sarray2() As String
                            sarray2 = Split(alPastedArray.Item(0), cmChar, -1, CompareMethod.Text)
                            ' Row 0 must have at least 15 fields and a non-blank field 14 before
                            ' the data rows are examined.
                            If UBound(sarray2) > 13 Then
                                If Not Trim(sarray2(14)) = "" Then
                                    'lets copy down the rows and get the cost value from the first row with a number
                                    Try
                                        s = 0
                                        ' Scanning starts at row 1 and stops at the first field 14
                                        ' that converts to a non-zero number; text CDbl cannot
                                        ' read is skipped by the inner Catch. Example: "0" in row
                                        ' 1 and "125.50" in row 2 set bHasIssueCosts at row 2.
                                        For s = 1 To (alPastedArray.Count - 1)
                                            sArray = Split(alPastedArray.Item(s), cmChar, -1, CompareMethod.Text)
                                            If UBound(sArray) > 13 Then
                                                If Not sArray(14) = "" Then
                                                    Try
                                                        If CDbl(sArray(14)) <> 0 Then
                                                            bHasIssueCosts = True
                                                            Exit For
                                                        End If
                                                    Catch
                                                        'nothing
                                                    End Try
                                                End If
                                            End If
                                        Next
                                    Catch
                                        bHasIssueCosts = False
                                        bDoingIssueCosts = False
                                    End Try
                                End If
                            End If
                        Catch
                            bHasIssueCosts = False
                            bDoingIssueCosts = False
                        End Try
                    End If
                End If
            End If
            If bHasIssueCosts Then
                sDirections = ModDocVALREREL.pfunModDocFASBPasteCost()
                ' "C" cancels and also marks the cancel as the user's own, so the "Operation
                ' canceled" note is not shown. "N" turns bDoingIssueCosts on; "Y" or any other
                ' answer turns it off.
                sAns = qfunMsgBox(sDirections & qfunPadForBiggerMsgBox(150), "Amortize which?", "YNC-P-O", "Y", "")

                Me.Refresh()
                If sAns = "C" Then
                    moddata.bmCancelPBar = True
                    bClientCanceled = True
                ElseIf sAns = "N" Then
                    bDoingIssueCosts = True
                Else
                    'all other cases
                    bDoingIssueCosts = False
                End If
            End If

            If Not moddata.bmCancelPBar Then
                ' The worker's entry point is stored in oThread before the progress-bar start
                ' call, which is given no thread of its own.
                oThread = New System.Threading.Thread(AddressOf psubF6ThreadForBonds)
                qsubPBarStartoThread(Me, "Import")
                ' The import names column 6 (sPrincipal) after psubSetLV1ColumnNames headed it.
                ListView1.Columns(6).Text = sPrincipal
            End If

        Else
            'nothing to import
        End If

        ListView1.Refresh()
        Me.Refresh()
        ' This block runs only when the import re-enabled mMenuF2. LabelF11 needs more than one
        ' record and a choice of 13, 40 or 44.
        If mMenuF2.Enabled Then
            LabelF8.Visible = True
            LabelF3.Visible = True
            CBFontSize.Visible = True
            CBQuickCalcs.Visible = True
            LabelMonthsToCalculate.Visible = True
            LabelF11.Visible = False
            If almRecords.Count > 1 Then
                Select Case ModDocVALREREL.smUSCchoice
                    'these guys have the PAYDOWNS button
                    Case "13", "40", "44"
                        LabelF11.Visible = True
                End Select
            End If
            sExcelReportFileName = sExcelReportFileNameOpened         'for subsequent saves
        End If

        ' GroupBox2 shows only when costs are not being amortized, the choice is 13 or 44, and
        ' VALREREL53 is inactive.
        If bDoingIssueCosts Then
            GroupBox2.Visible = False
        Else
            Select Case ModDocVALREREL.smUSCchoice
                Case "13", "44"
                    If ModDocVALREREL.bmVALREREL53IsActive = False Then
                        GroupBox2.Visible = True
                    Else
                        GroupBox2.Visible = False
                    End If
                Case Else
                    GroupBox2.Visible = False
            End Select
        End If
        ' Applied after the block above, so with VALREREL53 active LabelF8 and LabelF11 stay
        ' hidden whatever that block set.
        If ModDocVALREREL.bmVALREREL53IsActive Then
            LabelF8.Visible = False
            LabelF11.Visible = False
        End If

        ' Emptied so the next F6 does not reuse rows from this paste.
        alPastedArray = New ArrayList

        Try
            ' On an empty RTB2, TextLength - 1 is -1, the setter throws, and the Catch skips the
            ' scroll; Finally still gives ListView1 the focus.
            RTB2.SelectionStart = RTB2.TextLength - 1
            RTB2.SelectionLength = 1
            RTB2.ScrollToCaret()
            RTB2.Focus()
            RTB2.SelectionLength = 0
        Catch
            '---n/m---
        Finally
            ListView1.Focus()
        End Try

        ' The flag is cleared so the next run starts uncanceled. The note appears only when the
        ' cancel did not come from the cost prompt.
        If moddata.bmCancelPBar Then
            moddata.bmCancelPBar = False
            If Not bClientCanceled Then
                'sometimes thread may have canceled on it's own
                qsubOK("All records may not be accounted for.", "Operation canceled")
            End If
        Else

            If bFirstRowPastedOkay Then
                qsubOK(ModDocVALREREL.modfunVALRERELFirstPastedRow(), "First row appears to be a record")
            End If

            ' Label1 was hidden at the start, so it is visible here only if the import showed it
            ' again. The demo note also needs bShortFile and is shown once.
            If Label1.Visible Then
                If bShortFile Then
                    If bIShowedDemoMessage Then
                        'skip this message
                    Else
                        '***
                        sDirections = "Demo note" & smFeed
                        sDirections = sDirections & "The system has:" & smFeed
                        sDirections = sDirections & "     Imported bond records" & smFeed
                        sDirections = sDirections & "     Calculated an effective interest rate for each bond" & smFeed
                        sDirections = sDirections & "     Calculated recognition and balances for the selected calendar month" & smFeed
                        sDirections = sDirections & smFeed
                        sDirections = sDirections & "You can now" & smFeed
                        sDirections = sDirections & "Double click a row to view lifetime recognition for a bond." & smFeed
                        sDirections = sDirections & "Change the calendar date and calculate ""as of"" a different month." & smFeed
                        sDirections = sDirections & "     Set to the end of your fiscal year for a projection." & smFeed
                        If ModDocVALREREL.bmVALREREL53IsActive = False Then
                            ' The labels' current texts are used, so the note names the keys
                            ' exactly as the screen shows them.
                            sDirections = sDirections & "Click """ & Trim(LabelF8.Text) & """ and generate reports." & smFeed
                            If GroupBox2.Visible Then
                                sDirections = sDirections & "     First verify the correct """ & Trim(GroupBox2.Text) & """ Income or Expense button is selected." & smFeed
                                sDirections = sDirections & "     (located above the schedule, to the right)" & smFeed
                            End If
                        Else
                            sDirections = sDirections & "Run the NET report (accessible through File or Reports)" & smFeed
                        End If
                        sDirections = sDirections & "Set ""Number of months to calculate"" (to the right of the yellow label) to span multiple months (a period)." & smFeed

                        sDirections = sDirections & "Export screen contents:" & smFeed
                        sDirections = sDirections & "     Click """ & Trim(LabelF3.Text) & """ and paste the calculated file elsewhere." & smFeed

                        sDirections = sDirections & smFeed
                        sDirections = sDirections & "To calculate a quarter or an entire year:" & smFeed
                        sDirections = sDirections & "     Select a period from the Quick Dates dropdown box or" & smFeed
                        sDirections = sDirections & "     Set calendar date to beginning of a future or prior period and" & smFeed
                        sDirections = sDirections & "          set ""Months to calculate"" to 3 or 12 or ...." & smFeed
                        sDirections = sDirections & smFeed
                        sAns = qfunMsgBox(sDirections & qfunPadForBiggerMsgBox(400), "Done with import", "O", "O", "")

                        Me.Refresh()
                        bIShowedDemoMessage = True
                    End If
                End If
            End If

            LabelMaturedRecords.Text = ""
            ' Because + binds tighter than &, the two counts are added before joining. Example: 2
            ' matured and 1 matured early give "* = 3" followed by the text modfunPlural returns
            ' for 3.
            If iMatured > 0 Or iMaturedEarly > 0 Then
                LabelMaturedRecords.Text = "* = " & iMatured + iMaturedEarly & moddata.modfunPlural(iMatured + iMaturedEarly, " matured record", " matured records")
            End If
            ToolTip1.SetToolTip(LabelMaturedRecords, " See Help Topics about Matured records. ")

            If Label1.Visible Then
                ' Needs Label1 visible and a positive iTotalRecordsExcluded; the flag limits the
                ' notice to the first such import on this form.
                If iTotalRecordsExcluded > 0 Then
                    If bIToldThemAboutExcludedRecords Then
                        'avoids telling them more than once
                    Else
                        'only when loading from F6 or F7 button more results, not when loading from file
                        qsubOK(ModDocVALREREL.pfunModDocBondRecordsWereExcluded() & qfunPadForBiggerMsgBox(200), "About records that appear to be missing")
                        bIToldThemAboutExcludedRecords = True
                        Me.Refresh()
                    End If
                End If
            End If
        End If

        ' Runs on every path, including a canceled one, before the normal cursor is restored.
        ' The list takes the keyboard back from the import's notes, so F8 and F3 are heard.
        ListView1.Focus()
        ModForm.qsubMoveCursor(alMoveCursorArray)

        ' Restored last, after every message box, so the wait cursor covers the whole F6 run.
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Worker entry for the bond import. The error counter and cancel flag are reset before the
    ''' list view is filled; if the fill throws, qsubPBarEndoThread is skipped and the exception is
    ''' passed to qsubThreadExError instead.
    ''' </summary>
    Private Sub psubF6ThreadForBonds()      'NON-REENTRANT CODE LATER

        Try
            qsubPBarBeginoThread(Me)
            imError = 0                                '!!1 error at a time only
            moddata.bmCancelPBar = False               'reset

            psubFillListViewForBonds()          'sub, FILL LISTVIEW FOR BONDS

            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
        End Try

        ' Reached after both the normal path and the Catch, so the error counter is always left at
        ' zero.
        imError = 0        'just in case
    End Sub

    ''' <summary>
    ''' Has an empty body; nothing in this file calls it.
    ''' </summary>
    Private Sub psubF6ThreadForLoans()      'NON-REENTRANT CODE LATER
        '------------------------------
        'reserved for later
        '------------------------------
    End Sub

    '*****************************************************************************
    '   F8 CALCULATE
    '*****************************************************************************

    Private Sub psubF8ThreadForJV()      'NON-REENTRANT CODE LATER

        ' Worker entry for the calculate step, following the same begin, work and end pattern as
        ' the bond import.
        Try
            qsubPBarBeginoThread(Me)
            imError = 0                                '!!1 error at a time only
            moddata.bmCancelPBar = False               'reset

            psubF8ThreadSub()           'sub, CALCULATE

            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
            imError = 0                                '!!1 error at a time only
            ' On an exception the cancel flag is left True, so code that checks it after the
            ' thread sees the run as canceled; Exit Sub skips the final reset, which the line
            ' above has already done.
            moddata.bmCancelPBar = True
            Exit Sub
        End Try

        imError = 0        'just in case
    End Sub

End Class
