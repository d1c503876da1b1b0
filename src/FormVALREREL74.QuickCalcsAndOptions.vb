' Opens a per-bond schedule screen from the list, either for the double-clicked record or directly
' from a button, and reruns the list calculation when the date picker, the second-period month
' count or a quick-calc preset changes. The double-click path unpacks the chosen record and, under
' cost basis accounting, may ask for a Cash or Lifetime schedule and check whether the bond was
' sold, matured or called before the year. It then temporarily switches smUSCchoice, the working
' file names, saFName(47), alGraph and ibShortCount around qfunOpenAForm, and restores each
' afterwards. Date and month changes funnel into btnf6_Click after moving alReDoArray into
' alPastedArray, with bTheyPasted False only during that call. The option handlers only show
' explanatory messages, and they stay silent while bIAmLoaded is False.
Partial Public Class FormVALREREL74
    Inherits MasterForm

    ''' <summary>
    ''' Only read in this file: a non-empty value turns off the cash basis checks and the CashBasis
    ''' file name in ListView1_DoubleClick.
    ''' </summary>
    Dim sColumnHeaderError As String
    ''' <summary>
    ''' True only while btnSecondPass_Click runs btnf6_Click; nothing in this file reads it.
    ''' </summary>
    Dim bThisIsSecondPass As Boolean


    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        ' qsubGetListViewIndex leaves the clicked row in qIndex, and alIDindex maps that row to a
        ' position in almRecords; header and group rows hold "RH" or "Group" and are ignored.
        qsubGetListViewIndex(ListView1)
        Dim ii As Integer = qIndex '- 1 was line 1 Now we keep top lines and column headers so 3 extra
        Try

            If CStr(alIDindex(ii)) = "RH" Or CStr(alIDindex(ii)) = "Group" Then
                Return 'Abort, and stay

            Else
                Try
                    ' A non-numeric entry makes CInt throw, so the click is ignored instead of
                    ' failing.
                    ii = CInt(alIDindex(ii))
                Catch
                    Return
                End Try
            End If
        Catch
            Return
        End Try
        ' Both bounds are checked so that almRecords(ii) below cannot go out of range.
        If ii < 0 Then
            Return
        End If
        If ii >= almRecords.Count Then
            Return
        End If
        Try
            ' modUnpack fills samRecord, and every samRecord index used below refers to that
            ' unpacked record.
            modUnpack(almRecords(ii))
            Dim sCashBasis As String = ""
            ' Dates are taken as MM/DD/YYYY, with the year at offset 6; a shorter string throws,
            ' the outer Catch swallows it and no schedule opens.
            Dim sWasYear As String = sWasDate.Substring(6, 4)
            Dim sThruYear As String = sParAmortizeThruDate.Substring(6, 4)


            ' Defaults to "Y" so that, without cost basis accounting, no question is asked and the
            ' later checks stay off, because they also test bmCostBasisAccounting.
            Dim sCB As String = "Y"
            'CostBasis accounting selection of schedule type
            Dim bContinueWithSchedule As Boolean
            If Not bmCostBasisAccounting Then
            Else
                Dim sMsg As String = smFeed
                sMsg &= "The system can provide two different schedules:" & smFeed
                sMsg &= "     Cash Basis with Recap through " & modFunGetAlphaFullMonth(sParAmortizeThruDate) & ", " & sParAmortizeThruDate.Substring(6, 4) & "." & smFeed
                If sWasYear <> sThruYear Then
                    sMsg &= cmItalic & cmFont08 & "        Bearing in mind any Cash and Purchased Interest were set to zero due to calculation period spanning two years." & smFeed

                End If
                sMsg &= "     Lifetime premium and discount recognition only." & smFeed
                sMsg &= smFeed
                sMsg &= "Please select:" & smFeed
                sMsg &= "  Cash" & smFeed
                sMsg &= "  Lifetime" & smFeed
                sMsg &= smFeed


                ' The button spec pairs Y with Cash and N with Lifetime; the code treats "C" as
                ' cancel and leaves before anything has changed.
                sCB = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(400), "Type of schedule", "YNC-Cash-Lifetime", "Y", "")
                Me.Refresh()
                If sCB = "C" Then
                    Return
                ElseIf sCB = "N" Then
                    'just make sure 45 and 47 of record is zero
                    samRecord(45) = "0.00" 'purchased interest.  
                    samRecord(47) = "0.00" 'purchased discount premium
                End If
            End If
            ' Reassigned after the message is built, so the comparison at the file-name step uses
            ' smDate's year, not the amortize-through year.
            sThruYear = smDate.Substring(6, 4) 'just in case it is recap version since 46 keep smdate year
            bContinueWithSchedule = True
            ' The sale, maturity and call checks run only when the Cash schedule was chosen and no
            ' column header error is recorded.
            If bmCostBasisAccounting And sColumnHeaderError = "" And sCB = "Y" Then
                'Have to check that it was year of maturity, call, or issue
                Dim sWhyNo As String = ""

                ' The checks run in the order sale (31), maturity (22), call (43), and each runs
                ' only if no earlier one failed, so sWhyNo names one reason at most.
                If Trim(samRecord(31)) <> "" Or Trim(samRecord(22)) <> "" Or Trim(samRecord(43)) <> "" Then
                    ' Example: sWasDate 03/31/2023 gives 01/01/2023, so a sale dated 11/15/2022
                    ' sorts earlier and ends the checks.
                    Dim sFirstDayOfYear As String = "01/01/" & sWasDate.Substring(6, 4)
                    If Trim(samRecord(31)) <> "" Then
                        If modDateYYMM(samRecord(31)) < modDateYYMM(sFirstDayOfYear) Then
                            'this bond sold in an earlier year
                            sWhyNo = smFeed & "This bond was sold in " & samRecord(31).Substring(6, 4) & smFeed
                            bContinueWithSchedule = False
                        End If
                    End If
                    If bContinueWithSchedule Then
                        If Trim(samRecord(22)) <> "" Then
                            If modDateYYMM(samRecord(22)) < modDateYYMM(sFirstDayOfYear) Then
                                'maturity
                                sWhyNo = sWhyNo & "This bond matured in " & samRecord(22).Substring(6, 4) & smFeed
                                bContinueWithSchedule = False
                            End If
                        End If
                    End If
                    If bContinueWithSchedule Then
                        If Trim(samRecord(43)) <> "" Then
                            If modDateYYMM(samRecord(43)) < modDateYYMM(sFirstDayOfYear) Then
                                'call
                                sWhyNo = sWhyNo & "This bond had a call date in " & samRecord(43).Substring(6, 4) & smFeed
                                bContinueWithSchedule = False
                            End If
                        End If
                    End If

                    ' A failed check does not block the schedule: the flag is set True again and
                    ' "NORECAP" is later appended to the schedule file name.
                    If Not bContinueWithSchedule Then
                        bContinueWithSchedule = True 'initialize for next bond
                        sCashBasis = "NORECAP"
                        sWhyNo &= smFeed
                        sWhyNo &= "The schedule Recap is based upon the Import screen Calendar date Year." & smFeed
                        sWhyNo &= "     Therefore, a Recap for this bond will be for the year " & sParAmortizeThruDate.Substring(6, 4) & smFeed
                        sWhyNo &= "     This allows a bond which was finalized near year end to have CashInterest in the subsequent year." & smFeed
                        sWhyNo &= smFeed
                        sWhyNo &= cmItalic & cmFont08 & "To view a Cash Basis with Recap for this Bond for its final year, change the Calendar date Year accordingly which, depending upon how you maintain worksheets, may require importing the appropriate worksheet." & smFeed
                        qsubOK(sWhyNo & qfunPadForBiggerMsgBox(300), "Recap is Calendar date Year")
                        Me.Refresh()
                    End If
                End If
            End If
            If bContinueWithSchedule Then
                ' sKeep holds the list's own choice so it can be restored after the schedule
                ' screen closes.
                Dim sKeep As String = smUSCchoice 'us not DocVALREREL.
                ' Choices 9, 10 and 11 all clear field 15 and copy field 23 into field 19 before
                ' the schedule choice is picked.
                Select Case smUSCchoice
                    Case "9"
                        samRecord(15) = ""
                        samRecord(19) = samRecord(23)
                    Case "10"
                        samRecord(15) = ""
                        samRecord(19) = samRecord(23)
                    Case "11"
                        samRecord(15) = ""
                        samRecord(19) = samRecord(23)
                End Select
                ' Maps the list choice to a schedule choice: 44 becomes 71 or 54 depending on
                ' bmUseCostBasis; 13 and 40 become 52; 10 becomes 2; 11 becomes 3; and all others,
                ' 9 included, become 1.
                Select Case sKeep
                    Case "44"
                        If bmUseCostBasis Then
                            ' With cost basis on, fields 34, 40 and 33 replace fields 16, 1 and 29
                            ' before choice 71 is used.
                            samRecord(16) = samRecord(34)
                            samRecord(1) = samRecord(40)
                            samRecord(29) = samRecord(33)

                            smUSCchoice = "71"
                        Else

                            smUSCchoice = "54"
                        End If
                        If Not bmVALREREL53IsActive Then
                            If bDoingIssueCosts Then
                                ' The label is added only for issue costs while VALREREL53 is inactive.
                                samRecord(30) &= " for Column O Costs"
                            Else
                            End If
                        End If
                    Case "13", "40"
                        smUSCchoice = "52"
                    Case "10"
                        smUSCchoice = "2"
                    Case "11"
                        smUSCchoice = "3"
                    Case Else
                        smUSCchoice = "1"
                End Select
                ' The working file names must follow the temporary choice; they are set back from
                ' sKeep once the screen returns.
                modsetVALRERELWorkingFileNames(smUSCchoice)
                ' Set only for the time the schedule screen is open; the reset after the Try runs
                ' even when something inside throws.
                bmUSCcrossapp = True
                ' The list's graph data is moved aside so the schedule starts with an empty
                ' alGraph; it is put back afterwards.
                Dim alKeepGraph As New ArrayList
                If alGraph.Count > 0 Then
                    alKeepGraph.AddRange(alGraph)
                    alGraph = New ArrayList
                End If
                ' saFName(47) gets a temporary CashBasis name and is restored once qfunOpenAForm
                ' returns.
                Dim sRecapcap As String = saFName(47)
                If bmCostBasisAccounting And sColumnHeaderError = "" And sCB = "Y" Then
                    saFName(47) = "CashBasis"

                    ' Compares the four-digit years as strings. Example: sWasDate in 2023, smDate
                    ' in 2024 and a through date of 06/30/2024 give "CashBasis" & "2024" & "12";
                    ' when the years match, modDateYYMM of the through date is appended instead.
                    If sWasYear >= sThruYear Then
                        saFName(47) &= modDateYYMM(sParAmortizeThruDate)
                    Else
                        saFName(47) &= sParAmortizeThruDate.Substring(6, 4) & "12"
                    End If
                    If sCashBasis <> "" Then
                        saFName(47) &= sCashBasis
                    End If
                End If

                ' ibShortCount is saved and restored around the screen, so any change the schedule
                ' makes to it is undone.
                Dim iwas As Integer = ibShortCount
                qfunOpenAForm(Me, "VALREREL")
                ' The list takes the keyboard back from the closed schedule, so F8 and F3 are heard again.
                ListView1.Focus()
                ibShortCount = iwas
                saFName(47) = sRecapcap
                If alKeepGraph.Count > 0 Then
                    alGraph = New ArrayList
                    alGraph.AddRange(alKeepGraph)
                Else
                    alGraph = New ArrayList
                End If


                smUSCchoice = sKeep
                modsetVALRERELWorkingFileNames(smUSCchoice)
                'end aux screen
                imRVWidthReportNumber = 1
                alModColorChangeFontsForTheseForms = New ArrayList
                alModColorChangeFontsForTheseForms.Add(ListView1)
                psubModColorSetFontSizes()
                ModForm.qsubMoveCursor(alMoveCursorArray)
                Me.Cursor = Cursors.Default
            End If
        Catch
        End Try
        ' Placed after the Try block so the flag is cleared on every path that gets this far.
        bmUSCcrossapp = False
    End Sub

    ''' <summary>
    ''' Has no Handles clause in this file, and CBQuickCalcs calls it directly. It returns when
    ''' there is no earlier date, nothing to redo, or when the new date falls in the same month as
    ''' sWasDate.
    ''' </summary>
    Private Sub DP1_CloseUp(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Refresh()
        If sWasDate = "" Then Return
        If alReDoArray.Count = 0 Then Return
        Dim sDate As String = ChangeToMDY(DP1.Value.ToShortDateString)
        If modDateYYMM(sWasDate) = modDateYYMM(sDate) Then Return
        ' bIAmLoaded is False while the month count is reset, so handlers gated on it ignore these
        ' changes.
        bIAmLoaded = False
        CBFontSize.Text = "1"
        iSecondPeriodMonths = 0
        alPass1Interest = New ArrayList
        bIAmLoaded = True
        ' The saved rows are replayed through btnf6_Click as if pasted, with bTheyPasted False
        ' only for that call.
        alPastedArray = New ArrayList
        alPastedArray.AddRange(alReDoArray)
        alReDoArray = New ArrayList
        bTheyPasted = False
        Dim eee As New System.EventArgs
        btnf6_Click(sender, eee)
        bTheyPasted = True

    End Sub
    Private Sub btnSecondPass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Reruns the calculation on the saved rows in the same way as DP1_CloseUp, but marked as a
        ' second pass, and clears alGraph afterwards.
        bThisIsSecondPass = True
        alPastedArray = New ArrayList
        alPastedArray.AddRange(alReDoArray)
        alReDoArray = New ArrayList
        bTheyPasted = False
        Dim eee As New System.EventArgs
        btnf6_Click(sender, eee)
        bTheyPasted = True
        bThisIsSecondPass = False
        alGraph = New ArrayList

    End Sub

    Private Sub LabelF8_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelF8.VisibleChanged
        ' The menu item is enabled exactly when the matching label is visible.
        mmenuF8.Enabled = LabelF8.Visible
    End Sub
    Private Sub LabelF11_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelF11.VisibleChanged
        mmenuF11.Enabled = LabelF11.Visible
    End Sub

    Private Sub CBFontSize_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBFontSize.SelectionChangeCommitted
        Try
            ' The list is closed first, and a failure to close it is ignored so the recalculation
            ' still runs.
            CBFontSize.DroppedDown = False
        Catch ex As Exception

        End Try

        psubCalculateMonths()
        ' A month count of 0 is shown as "1"; any other count is shown as the number itself.
        If iSecondPeriodMonths = 0 Then CBFontSize.Text = "1" Else CBFontSize.Text = iSecondPeriodMonths
        CBFontSize.Refresh()
    End Sub
    Private Sub psubCalculateMonths()
        ' Skipped during loading, so setting up the combo does not start a second pass.
        If Not bIAmLoaded Then Return

        Dim iSelect As Integer
        Try
            iSelect = CBFontSize.SelectedIndex
        Catch
            iSelect = 1
        End Try
        ' Index 0 with no second period already set does nothing; otherwise the index plus one
        ' becomes the month count, for example index 2 gives 3 months, and the second pass reruns.
        If iSecondPeriodMonths = 0 And iSelect = 0 Then

        Else
            iSelect += 1
            iSecondPeriodMonths = iSelect
            Dim eee As New System.EventArgs
            btnSecondPass_Click(New Button, eee)


        End If
    End Sub
    Private Sub RB1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Shows the explanatory text for the chosen option and does not recalculate.
        If bIAmLoaded = False Then Return
        Dim sMsg As String = pfunModDocFASBDiscount()
        qsubOK(sMsg & qfunPadForBiggerMsgBox(200), Trim(GroupBox2.Text))
    End Sub
    Private Sub RB8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB8.CheckedChanged
        If bIAmLoaded = False Then Return
        Dim sMsg As String = pfunModDocFASBIncludeFutureBegin()
        qsubOK(sMsg & qfunPadForBiggerMsgBox(200), Trim(GroupBoxBeginDate.Text))
    End Sub
    Private Sub CBQuickCalcs_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBQuickCalcs.SelectionChangeCommitted
        If Not bIAmLoaded Then Return

        Try
            Dim istart As Integer
            Try
                istart = CBQuickCalcs.SelectedIndex
            Catch
                istart = 0
            End Try
            Dim sDescription As String = CBQuickCalcs.Items(istart)
            Dim iMonths As Integer = 1
            ' Index mapping: 1–4 are the quarters of this year (3 months each), 5 is this whole
            ' year (12 months), 6–10 are the same for last year, and 12 starts in January of
            ' smDate's year.
            Select Case istart 'starts with 1 for first one  to keep same as program created fusing variable
                Case 5, 10
                    iMonths = 12
                Case 1 To 4, 6 To 9
                    iMonths = 3
                Case 12
                    ' For index 12 the month count is smDate's month number, so an smDate of
                    ' 09/30/2024 gives 01/01/2024 with 9 months.
                    iMonths = smDate.Substring(0, 2)
                Case Else
                    iMonths = 0
            End Select
            Dim sYear As String
            Select Case istart
                Case 1 To 5
                    sYear = sThisYearQC
                Case 6 To 10
                    sYear = sLastYearQC
                Case 12
                    sYear = smDate.Substring(6, 4)
                Case Else
                    sYear = sThisYearQC
            End Select
            Dim sMonth As String
            Select Case istart
                Case 1, 5, 6, 10
                    sMonth = "01" 'january
                Case 2, 7
                    sMonth = "04" 'april
                Case 3, 8
                    sMonth = "07" 'july
                Case 4, 9
                    sMonth = "10" 'oct
                Case 12
                    sMonth = "01" 'january
                Case Else
                    ' Any other index uses smDate's month in sThisYearQC with one month, which
                    ' overrides the 0 set above.
                    iMonths = 1
                    sMonth = smDate.Substring(0, 2)
            End Select
            Try
                ' After the picker is set, DP1_CloseUp reruns the calculation if the month
                ' changed, and then the month handler applies the second period from CBFontSize's
                ' selected index.
                DP1.Value = modGetDate(sMonth & "/" & "01" & "/" & sYear, True)
                Dim eee As New DateTimePicker
                Dim uuu As New System.EventArgs
                DP1_CloseUp(eee, uuu)
                CBFontSize.Text = iMonths
                If iMonths > 0 Then
                    Dim eee3 As New System.EventArgs
                    Dim eee4 As New ComboBox
                    CBFontSize_SelectionChangeCommitted(eee4, eee3)
                    If iMonths = 1 Then CBFontSize.Text = "1"
                End If
                ' Writes the chosen description back into the combo after the handlers above have
                ' run.
                CBQuickCalcs.Text = sDescription
            Catch
            End Try

        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Opens the VALREREL screen without unpacking a list record; the choice is always 71 or 54, and
    ''' bmUSCcrossapp stays False.
    ''' </summary>
    Private Sub CalculateOneBond_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The list's choice is restored after the screen closes, as in the double-click path, but
        ' no record is unpacked and saFName(47) is left unchanged.
        Dim sKeep As String = smUSCchoice 'us not DocVALREREL.
        If bmUseCostBasis Then
            smUSCchoice = "71"
        Else
            smUSCchoice = "54"
        End If
        'added Dec 2018 for cost basis (removing value over par column) we began tracking costs separate from premium discount so this is for back to FASB style.

        modsetVALRERELWorkingFileNames(smUSCchoice)
        bmUSCcrossapp = False
        ' The graph data and ibShortCount are kept aside and restored around the screen, in the
        ' same way as in ListView1_DoubleClick.
        Dim alKeepGraph As New ArrayList
        If alGraph.Count > 0 Then
            alKeepGraph.AddRange(alGraph)
            alGraph = New ArrayList
        End If
        Dim iwas As Integer = ibShortCount
        qfunOpenAForm(Me, "VALREREL")
        ibShortCount = iwas
        If alKeepGraph.Count > 0 Then
            alGraph = New ArrayList
            alGraph.AddRange(alKeepGraph)
        Else
            alGraph = New ArrayList
        End If


        smUSCchoice = sKeep
        modsetVALRERELWorkingFileNames(smUSCchoice)
        'end aux screen
        imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
        bmUSCcrossapp = False
        Return

    End Sub
    Private Sub Label1_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Six menu items follow Label1's visibility; this Sub has no Handles clause in this file.
        mMenuF2.Enabled = Label1.Visible
        mmenuF11.Enabled = Label1.Visible
        mMenuNETReport.Enabled = Label1.Visible
        mMenuNETReport2.Enabled = Label1.Visible
        mMenuF3.Enabled = Label1.Visible
        mMenuFP.Enabled = Label1.Visible
    End Sub

    Private Sub RBPremiumIsPlus_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBPremiumIsPlus.CheckedChanged
        ' Only explains the setting; the wording says it takes effect on the next import, and
        ' nothing is recalculated here.
        If Not bIAmLoaded Then Return
        Dim sMsg As String = smFeed
        sMsg &= "The next time a file is imported, Premium recognition will be displayed as " & smFeed
        If RBPremiumIsPlus.Checked Then
            sMsg &= "a positive value." & smFeed
        Else
            sMsg &= "a negative value." & smFeed
        End If
        sMsg &= smFeed
        sMsg &= "Note:  Recap and total rows always show Recognition column amount as Discount minus Premium." & smFeed

        qsubOK(sMsg & qfunPadForBiggerMsgBox(300), "Premium recognition as positive or negative amount")
    End Sub

End Class
