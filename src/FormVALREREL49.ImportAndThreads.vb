' Imports pasted bond records into the form's list view on a worker thread, and then sets up the
' screen from the results. psubF6 resets the import state, cuts the pasted rows off at a STOP row,
' and scans column 14 to decide whether to ask which costs to amortize. It then hands
' psubF6ThreadForBonds to the progress-bar runner. Afterwards it reveals menus, labels and
' GroupBox2 according to what the import produced. The thread procedures share form fields with
' psubF6, mainly bmCancelPBar, imError and bDoingIssueCosts. Each wraps its work between
' progress-bar begin and end calls and passes any exception to qsubThreadExError.
Partial Public Class FormVALREREL49
    Inherits MasterForm

    ''' <summary>
    ''' Every import starts by clearing the ID lists, the record list and the matured counters. The
    ''' loan paydown, issue cost and interest state is cleared only when the data came from a paste.
    ''' </summary>
    Private Sub psubF6()
        alIDindex = New ArrayList
        alIDNumbers = New ArrayList
        bFirstRowPastedOkay = False
        almRecords = New ArrayList
        sImportHeader = ""
        iMatured = 0
        iMaturedEarly = 0

        If bTheyPasted Then
            alFASBLoanPaydownNumbers = New ArrayList
            alFASBLoanPaydownAmounts = New ArrayList
            bDoingIssueCosts = False
            alReDoArray = New ArrayList
            ' bIAmLoaded is lowered while the font size is reset to 1 and raised again afterward,
            ' so code that consults the flag sees the form as not loaded during the reset.
            bIAmLoaded = False
            CBFontSize.Text = "1"
            iSecondPeriodMonths = 0
            alPass1Interest = New ArrayList
            bIAmLoaded = True
        End If

        ' Result labels and report menus stay hidden or disabled until an import succeeds. They
        ' are shown again only if mMenuF2 has been enabled by the time control returns here.
        Label1.Visible = False
        Cursor = Cursors.WaitCursor
        LabelF2.Visible = False
        LabelF8.Visible = False
        LabelF3.Visible = False
        LabelF11.Visible = False
        mMenuF2.Enabled = False
        mMenuFP.Enabled = False
        mMenuF3.Enabled = False
        mMenuNETReport.Enabled = False
        mMenuNETReport2.Enabled = False
        CBFontSize.Visible = False
        CBQuickCalcs.Visible = False
        LabelMonthsToCalculate.Visible = False
        RTB2.Text = pfunRTB2Text()
        psubSetLV1ColumnNames()
        Dim sMsg As String = ""
        Dim sAnswer As String = ""
        Dim bDidShortcut As Boolean = False

        ' Everything down to the thread start runs only when pfunPasteData reports usable data;
        ' otherwise the form just refreshes and restores focus.
        If pfunPasteData() = True Then
            If bTheyPasted Then
                'Format for loan paydowns:
                'Process Stop & Start rows - 17091
                If alPastedArray.Count > 1 Then
                    Dim sFields As String()
                    Dim i As Integer = 0
                    Try
                        ' Rows from the first STOP row onward are dropped. For example, with five
                        ' rows where row 3 starts with "stop", rows 0 to 2 remain. The For bound
                        ' keeps the original count, so the next Item call after the cut raises an
                        ' out-of-range exception, which the empty Catch absorbs, ending the scan.
                        For i = 0 To alPastedArray.Count - 1
                            sFields = Split(alPastedArray.Item(i), cmChar, -1, CompareMethod.Text)
                            If Trim(sFields(0)) <> "" Then
                                Dim str As String = Trim(sFields(0))
                                ' The length check keeps Substring(0, 4) from throwing on short
                                ' text. Only the first four characters are compared in upper case,
                                ' so "Stopped" also matches.
                                If Len(str) > 3 Then
                                    If UCase(str.Substring(0, 4)) = "STOP" Then
                                        'Main app will remove all of the stopped records because they
                                        '  were OK already (worked properly by themselves)
                                        Dim alTempArray As ArrayList = New ArrayList
                                        Dim ii As Integer
                                        For ii = 0 To i - 1
                                            alTempArray.Add(alPastedArray.Item(ii))
                                        Next ii
                                        alPastedArray = New ArrayList
                                        alPastedArray.AddRange(alTempArray)
                                        alTempArray = New ArrayList
                                    End If
                                End If
                            End If
                        Next i
                    Catch
                    End Try
                End If
                '/Format for loan paydowns
            End If
            Dim sCols() As String
            Dim bDoIt As Boolean = False
            bmCancelPBar = False
            ' The amortize question is asked only outside VALREREL53 mode, for pasted data with at
            ' least two rows, when row 0 has a non-blank column 14. For example, if row 0 has
            ' "Cost" there and row 2 has "125.50", bDoIt becomes True. Text that CDbl cannot
            ' convert is skipped by the inner Catch.
            If Not bmVALREREL53IsActive AndAlso bTheyPasted AndAlso alPastedArray.Count > 1 Then
                'Do we even need to ask about amortizing?
                Try
                    sCols = Split(alPastedArray.Item(0), cmChar, -1, CompareMethod.Text)
                    If UBound(sCols) > 13 Then
                        If Trim(sCols(14)) <> "" Then
                            Try
                                Dim i As Integer = 0
                                For i = 1 To alPastedArray.Count - 1
                                    sCols = Split(alPastedArray.Item(i), cmChar, -1, CompareMethod.Text)
                                    If UBound(sCols) > 13 Then
                                        If sCols(14) <> "" Then
                                            Try
                                                If CDbl(sCols(14)) <> 0 Then
                                                    bDoIt = True
                                                    Exit For
                                                End If
                                            Catch
                                            End Try
                                        End If
                                    End If
                                Next i
                            Catch
                                bDoIt = False
                                bDoingIssueCosts = False
                            End Try
                        End If
                    End If
                Catch
                    bDoIt = False
                    bDoingIssueCosts = False
                End Try
            End If
            If bDoIt Then
                ' Answer "C" cancels the import, and "N" switches the calculation to issue costs.
                ' Any other answer, including the default "Y", leaves bDoingIssueCosts False.
                sMsg = pfunModDocFASBPasteCost()
                sAnswer = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(150), _
                   "Amortize which?", "YNC-P-O", "Y", "")
                Refresh()
                If sAnswer = "C" Then
                    bmCancelPBar = True
                    ' bDidShortcut marks a cancel chosen here, so the "Operation canceled" notice
                    ' below is not shown for it.
                    bDidShortcut = True
                Else
                    If sAnswer = "N" Then
                        bDoingIssueCosts = True
                    Else
                        bDoingIssueCosts = False
                    End If
                End If
            End If
            If Not bmCancelPBar Then
                ' The bond filler runs on oThread; qsubPBarStartoThread receives the form and the
                ' "Import" caption.
                oThread = New System.Threading.Thread(AddressOf psubF6ThreadForBonds)
                qsubPBarStartoThread(Me, "Import")
            End If
        End If
        ListView1.Refresh()
        Refresh()
        ' An enabled mMenuF2 is taken as the sign that records were loaded, so the F8, F3 and
        ' month controls appear only then.
        If mMenuF2.Enabled Then
            LabelF8.Visible = True
            LabelF3.Visible = True
            CBFontSize.Visible = True
            CBQuickCalcs.Visible = True
            LabelMonthsToCalculate.Visible = True
            LabelF11.Visible = False
            ' LabelF11 needs more than one record and a smUSCchoice of 13, 40, 44 or 49.
            If almRecords.Count > 1 Then
                Select Case smUSCchoice
                    Case "13", "40", "44", "49"
                        LabelF11.Visible = True
                End Select
            End If
            sExcelReportFileName = sExcelReportFileNameOpened
        End If
        ' The income or expense choice in GroupBox2 is offered only for choices 13, 44 and 49,
        ' never while issue costs are being amortized, and never in VALREREL53 mode.
        If bDoingIssueCosts Then
            GroupBox2.Visible = False
        Else
            Select Case smUSCchoice
                Case "13", "44", "49"
                    If Not bmVALREREL53IsActive Then
                        GroupBox2.Visible = True
                    Else
                        GroupBox2.Visible = False
                    End If
                Case Else
                    GroupBox2.Visible = False
            End Select
        End If
        ' VALREREL53 mode hides LabelF8 and LabelF11 whatever the steps above decided.
        If bmVALREREL53IsActive Then
            LabelF8.Visible = False
            LabelF11.Visible = False
        End If
        ' The pasted rows are discarded after each import, so a later F6 depends on pfunPasteData
        ' refilling them.
        alPastedArray = New ArrayList
        Try
            ' This scrolls RTB2 to its last character. With empty text, SelectionStart becomes -1
            ' and throws; the Catch ignores it, and Finally still moves focus to ListView1.
            RTB2.SelectionStart = RTB2.TextLength - 1
            RTB2.SelectionLength = 1
            RTB2.ScrollToCaret()
            RTB2.Focus()
            RTB2.SelectionLength = 0
        Catch
        Finally
            ListView1.Focus()
        End Try
        ' The cancel flag is reset here so that the next import starts uncanceled.
        If bmCancelPBar Then
            bmCancelPBar = False
            If Not bDidShortcut Then
                sMsg = "All records may not be accounted for."
                qsubOK(sMsg, "Operation canceled")
            End If
        Else
            'bmCancelPBar False
            If bFirstRowPastedOkay Then
                qsubOK(modfunVALRERELFirstPastedRow(), "First row appears to be a record")
            End If
            ' The demo walkthrough appears only for a short file, when Label1 was made visible,
            ' and at most once per form while bIShowedDemoMessage stays True.
            If Label1.Visible Then
                If bShortFile Then
                    If Not bIShowedDemoMessage Then
                        sMsg = "Demo note" & smFeed
                        sMsg = sMsg & "The system has:" & smFeed
                        sMsg = sMsg & "     Imported bond records" & smFeed
                        sMsg = sMsg & "     Calculated recognition and balances for the selected calendar month" & smFeed
                        sMsg = sMsg & smFeed
                        sMsg = sMsg & "You can now" & smFeed
                        sMsg = sMsg & "Double click a row to view lifetime recognition for a bond." & smFeed
                        sMsg = sMsg & "Change the calendar date and calculate ""as of"" a different month." & smFeed
                        sMsg = sMsg & "     Set to the end of your fiscal year for a projection." & smFeed
                        ' The report step differs by mode: normal mode points to the LabelF8
                        ' action and, if shown, GroupBox2, while VALREREL53 mode points to the NET
                        ' report.
                        If Not bmVALREREL53IsActive Then
                            sMsg = sMsg & "Click """ & Trim(LabelF8.Text) & """ and generate reports." & smFeed
                            If GroupBox2.Visible Then
                                sMsg = sMsg & "     First verify the correct """ & Trim(GroupBox2.Text) & """ Income or Expense button is selected." & smFeed
                                sMsg = sMsg & "     (located above the schedule, to the right)" & smFeed
                            End If
                        Else
                            'bmVALREREL53IsActive True - NET only
                            sMsg = sMsg & "Run the NET report (accessible through File or Reports)" & smFeed
                        End If
                        sMsg = sMsg & "Set ""Number of months to calculate"" (to the right of the yellow label) to span multiple months (a period)." & smFeed
                        sMsg = sMsg & "Export screen contents:" & smFeed
                        sMsg = sMsg & "     Click """ & Trim(LabelF3.Text) & """ and paste the calculated file elsewhere." & smFeed
                        sMsg = sMsg & smFeed
                        sMsg = sMsg & "To calculate a quarter or an entire year:" & smFeed
                        sMsg = sMsg & "     Select a period from the Quick Dates dropdown box or" & smFeed
                        sMsg = sMsg & "     Set calendar date to beginning of a future or prior period and" & smFeed
                        sMsg = sMsg & "          set ""Months to calculate"" to 3 or 12 or ...." & smFeed
                        sMsg = sMsg & smFeed
                        sMsg = sMsg & smFeed
                        sAnswer = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(400), _
                           "Done with import", "O", "O", "")
                        Refresh()
                        bIShowedDemoMessage = True
                    End If
                End If
            End If
            LabelMaturedRecords.Text = ""
            ' Early and regular maturities are shown together under one asterisk note; with no
            ' matured records the label stays empty.
            If iMatured > 0 Or iMaturedEarly > 0 Then
                ' The total adds both counts, and the plural wording is chosen from that total.
                LabelMaturedRecords.Text = "* = " & iMatured + iMaturedEarly & _
                    modfunPlural(iMatured + iMaturedEarly, " matured record", " matured records")
            End If
            ToolTip1.SetToolTip(LabelMaturedRecords, " See Help Topics about Matured records. ")
            If Label1.Visible Then
                ' The excluded-records explanation is shown once, guarded by
                ' bIToldThemAboutExcludedRecords, and only after a visible import with exclusions.
                If iTotalRecordsExcluded > 0 Then
                    If Not bIToldThemAboutExcludedRecords Then
                        qsubOK(pfunModDocBondRecordsWereExcluded() & qfunPadForBiggerMsgBox(200), _
                            "About records that appear to be missing")
                        bIToldThemAboutExcludedRecords = True
                        Refresh()
                    End If
                End If
            End If
        End If
        ' The list takes the keyboard back from the import's notes, so F8 and F3 are heard.
        ListView1.Focus()
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Runs on the worker thread. It clears imError and the cancel flag before filling the list, so
    ''' a cancel left over from before does not stop it at once.
    ''' </summary>
    Private Sub psubF6ThreadForBonds()
        Try
            'could separate out the METHODS in this thread with IF.THENS :)
            'but let's try single threading it for now 7/10/14
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            psubFillListViewForBonds()
            qsubPBarEndoThread()
        Catch ex As Exception
            ' Exceptions on the worker are passed as message and full text to qsubThreadExError,
            ' and the progress bar's End call is skipped.
            qsubThreadExError(ex.Message, ex.ToString)
        End Try
        ' imError is cleared on both the normal and the exception path.
        imError = 0
    End Sub
    Private Sub psubF6ThreadForLoans()
    End Sub
    ''' <summary>
    ''' The JV worker follows the same begin, work, end pattern as the bond worker, around
    ''' psubF8ThreadSub.
    ''' </summary>
    Private Sub psubF8ThreadForJV()
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            psubF8ThreadSub()
            qsubPBarEndoThread()
        Catch ex As Exception
            ' After an error, bmCancelPBar is set True so that later code reading the flag treats
            ' this run as canceled; Exit Sub skips the final reset, which imError has already
            ' received.
            qsubThreadExError(ex.Message, ex.ToString)
            imError = 0
            bmCancelPBar = True
            Exit Sub
        End Try
        imError = 0
    End Sub
End Class
