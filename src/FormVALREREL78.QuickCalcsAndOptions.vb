' Handles this form's quick-calculation and option controls, and runs the VALREREL schedule for
' one bond as a round trip. A double-click on a bond row unpacks its record, may offer a cash or
' lifetime schedule, maps the screen's choice to a calculation choice and opens the VALREREL form.
' Around that call it saves and restores shared state: the choice and its working file names, the
' graph list, saFName(47) and ibShortCount. The quick-calc box turns a preset into a start date
' and a month count, then drives DP1_CloseUp and the month combo, which hand the saved rows back
' to the F6 handler, the second time flagged as a second pass. The other handlers tie menu items
' to label visibility and explain options when they change.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class FormVALREREL78
	Inherits MasterForm
	
	''' <summary>
	''' Only an empty value lets the double-click run the cash-basis date checks and build the
	''' cash-basis file name; nothing in this file sets it.
	''' </summary>
	Private sColumnHeaderError As String
	
	''' <summary>
	''' True only while btnSecondPass_Click runs the F6 handler, so that handler can tell a second
	''' pass from a first.
	''' </summary>
	Private bThisIsSecondPass As Boolean
	
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        ' qIndex is the selected row; alIDindex maps rows to record positions, and header rows
        ' hold "RH" or "Group" instead of a number, so they are ignored.
        qsubGetListViewIndex(ListView1)
        Dim iditem As Integer = qIndex
        Try
            If CStr(alIDindex(iditem)) = "RH" Or CStr(alIDindex(iditem)) = "Group" Then Exit Sub
            Try
                iditem = CInt(alIDindex(iditem))
            Catch
                Exit Sub
            End Try
        Catch
            Exit Sub
        End Try
        ' Guards against a row whose mapped position lies outside the loaded records.
        If iditem >= 0 AndAlso iditem < almRecords.Count Then
            Try
                modUnpack(CStr(almRecords.Item(iditem)))

                Dim ssub78Code As String = ""

                ' Both dates are read as mm/dd/yyyy, so characters 6 to 9 are the four-digit year;
                ' these are years despite the names.
                Dim iCBMonth As String = sWasDate.Substring(6, 4)
                Dim iPaMonth As String = sParAmortizeThruDate.Substring(6, 4)

                Dim sAns As String = "Y" 'normal response
                If bmCostBasisAccounting Then
                    'give the option of using cash basis
                    Dim msg As String = smFeed
                    msg &= "The system can provide two different schedules:" & smFeed
                    msg &= "     Cash Basis with Recap through " & _
                            modFunGetAlphaFullMonth(sParAmortizeThruDate) & ", " & _
                            sParAmortizeThruDate.Substring(6, 4) & "." & smFeed
                    ' When the record's date year and the amortize-through year differ, the
                    ' message adds the note about cash and purchased interest being zero.
                    If iCBMonth <> iPaMonth Then
                        msg &= cmItalic & cmFont08 & _
                            "        Bearing in mind any Cash and Purchased Interest were set to zero due to calculation period spanning two years." & _
                            smFeed
                    End If
                    msg &= "     Lifetime premium and discount recognition only." & smFeed
                    msg &= smFeed
                    msg &= "Please select:" & smFeed
                    msg &= "  Cash" & smFeed
                    msg &= "  Lifetime" & smFeed
                    msg &= smFeed
                    'SHOW MSG:
                    sAns = qfunMsgBox(msg & qfunPadForBiggerMsgBox(400), "Type of schedule", "YNC-Cash-Lifetime", "Y", "")
                    Refresh()
                    If sAns = "C" Then Exit Sub
                    'set to lifetime:
                    If sAns = "N" Then
                        ' The lifetime schedule is produced by zeroing these two record fields
                        ' before the form reads them.
                        samRecord(45) = "0.00"
                        samRecord(47) = "0.00"
                    End If
                End If

                ' From here iPaMonth holds the year of smDate, which the cash-basis file name
                ' below compares with the record's year.
                iPaMonth = smDate.Substring(6, 4)


                Dim soktocontinue As Boolean = True
                ' Checks run only for a cash choice; sale, maturity and call dates are tested in
                ' that order against January 1 of the record's year, and the first one earlier
                ' than that stops the rest.
                If bmCostBasisAccounting And sColumnHeaderError = "" And sAns = "Y" Then
                    Dim sConflict As String = ""
                    If Trim(samRecord(31)) <> "" Or Trim(samRecord(22)) <> "" Or Trim(samRecord(43)) <> "" Then
                        Dim sCompare As String = "01/01/" & sWasDate.Substring(6, 4)
                        'check dates only if CashBasis & no column header errors
                        If Trim(samRecord(31)) <> "" Then
                            If modDateYYMM(samRecord(31)) < modDateYYMM(sCompare) Then
                                sConflict = smFeed & "This bond was sold in " & samRecord(31).Substring(6, 4) & smFeed
                                soktocontinue = False
                            End If
                        End If
                        If soktocontinue Then
                            If Trim(samRecord(22)) <> "" Then
                                If modDateYYMM(samRecord(22)) < modDateYYMM(sCompare) Then
                                    sConflict &= "This bond matured in " & samRecord(22).Substring(6, 4) & smFeed
                                    soktocontinue = False
                                End If
                            End If
                        End If
                        If soktocontinue Then
                            If Trim(samRecord(43)) <> "" Then
                                If modDateYYMM(samRecord(43)) < modDateYYMM(sCompare) Then
                                    sConflict &= "This bond had a call date in " & samRecord(43).Substring(6, 4) & smFeed
                                    soktocontinue = False
                                End If
                            End If
                        End If
                        If soktocontinue = False Then
                            soktocontinue = True
                            ' A conflict does not stop the schedule: the flag is set back, and
                            ' "NORECAP" is added to the file name so the schedule runs without a
                            ' recap for this bond.
                            ssub78Code = "NORECAP"
                            Dim msg As String = sConflict & smFeed
                            msg &= "The schedule Recap is based upon the Import screen Calendar date Year." & smFeed
                            msg &= "     Therefore, a Recap for this bond will be for the year " & sParAmortizeThruDate.Substring(6, 4) & smFeed
                            msg &= "     This allows a bond which was finalized near year end to have CashInterest in the subsequent year." & smFeed
                            msg &= smFeed
                            msg &= cmItalic & cmFont08 & _
                                    "To view a Cash Basis with Recap for this Bond for its final year, change the Calendar date Year accordingly which, depending upon how you maintain worksheets, may require importing the appropriate worksheet." & _
                                    smFeed

                            qsubOK(msg & qfunPadForBiggerMsgBox(300), "Recap is Calendar date Year")
                            Refresh()
                        End If
                    End If
                End If
                'can only do CashBasis @ this time if there are no columnheaderrors
                If soktocontinue Then

                    Dim sThisVALREREL As String = smUSCchoice
                    Select Case sThisVALREREL
                        Case "9", "10", "11" 'undocumented and controlled bond extract,and supp schedule; not used to set column heads or sColumnHeaderError
                        Case Else
                    End Select

                    ' Map the screen's choice to the calculation choice. It is restored at the
                    ' end, after the VALREREL form returns.
                    Select Case sThisVALREREL
                        Case "49"
                            'multiperiod 48 or 76
                            If bmUseCostBasis Then
                                ' For cost basis, fields 40 and 33 are copied over fields 1 and 29
                                ' before choice 76 runs.
                                samRecord(1) = samRecord(40)
                                samRecord(29) = samRecord(33)
                                smUSCchoice = "76"
                            Else
                                smUSCchoice = "48"
                            End If
                            If Not bmVALREREL53IsActive Then
                                If bDoingIssueCosts Then
                                    samRecord(30) &= " for Column O Costs"
                                End If
                            End If

                        Case "13", "40"
                            smUSCchoice = "52"

                        Case "10"
                            smUSCchoice = "2"
                        Case "11"
                            smUSCchoice = "3"
                        Case Else
                            smUSCchoice = "48"
                    End Select

                    modsetVALRERELWorkingFileNames(smUSCchoice)

                    ' Stays True for the whole VALREREL call and is reset after the outer Try,
                    ' which runs on success or on any swallowed error.
                    bmUSCcrossapp = True
                    ' The graph list is emptied for the VALREREL form and then rebuilt from this copy
                    ' afterwards, so this screen's graph survives the call.
                    Dim altempGraph As New ArrayList
                    ' The list is replaced rather than cleared, so the copy keeps this screen's
                    ' entries.
                    If alGraph.Count > 0 Then
                        altempGraph.AddRange(alGraph)
                        alGraph = New ArrayList
                    End If

                    ' saFName(47) is changed only for the duration of the VALREREL form and is put back
                    ' afterwards.
                    Dim ssaveFilename As String = saFName(47)
                    If bmCostBasisAccounting And sColumnHeaderError = "" And sAns = "Y" Then
                        saFName(47) = "CashBasis"
                        ' Years compare as four-digit strings. Example: record year "2023", smDate
                        ' year "2024", thru date "06/30/2023" gives "CashBasis" & "2023" & "12" =
                        ' "CashBasis202312", or "CashBasis202312NORECAP" after a date conflict.
                        If iCBMonth >= iPaMonth Then
                            saFName(47) &= modDateYYMM(sParAmortizeThruDate)
                        Else
                            saFName(47) &= sParAmortizeThruDate.Substring(6, 4) & "12"
                        End If
                        If ssub78Code <> "" Then saFName(47) &= ssub78Code
                    End If

                    ' ibShortCount is saved and restored around the VALREREL form.
                    Dim iSaveCount As Integer = ibShortCount

                    'for any calculation set column (and maybe other) headers per bookid
                    qfunOpenAForm(Me, "VALREREL")
                    ' The list takes the keyboard back from the closed schedule, so F8 and F3 are heard again.
                    ListView1.Focus()

                    ibShortCount = iSaveCount
                    'set Filename back
                    saFName(47) = ssaveFilename

                    If altempGraph.Count > 0 Then
                        ' A new list is built either way, so alGraph never shares its list with
                        ' the temporary copy.
                        alGraph = New ArrayList
                        alGraph.AddRange(altempGraph)
                    Else
                        alGraph = New ArrayList
                    End If
                    ' The original choice and its file names are restored only after the form has
                    ' returned.
                    smUSCchoice = sThisVALREREL
                    modsetVALRERELWorkingFileNames(smUSCchoice)
                    ' Resets the report width number and reapplies font sizes to the list only.
                    imRVWidthReportNumber = 1
                    alModColorChangeFontsForTheseForms = New ArrayList
                    alModColorChangeFontsForTheseForms.Add(ListView1)
                    psubModColorSetFontSizes()

                    ModForm.qsubMoveCursor(alMoveCursorArray)
                    Cursor = Cursors.Default


                End If
            Catch
            End Try
            
            ' Not reached when the user cancels the schedule choice, because that path leaves the
            ' method inside the Try.
            bmUSCcrossapp = False
        End If
    End Sub
    
    ''' <summary>
    ''' Has no Handles clause; the quick-calc handler calls it directly after setting DP1.
    ''' </summary>
    Private Sub DP1_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Refresh()
        ' Nothing is recalculated unless there is a previous date, saved rows to replay, and a
        ' change of year-month.
        If sWasDate <> "" Then
            If alReDoArray.Count > 0 Then
                Dim sIsDate As String = ChangeToMDY(DP1.Value.ToShortDateString)
                If modDateYYMM(sWasDate) <> modDateYYMM(sIsDate) Then
                    ' bIAmLoaded is False while the month combo and the first-pass interest are
                    ' reset, so handlers gated on it ignore these changes.
                    bIAmLoaded = False
                    CBFontSize.Text = "1"
                    iSecondPeriodMonths = 0
                    alPass1Interest = New ArrayList

                    bIAmLoaded = True

                    ' The saved rows become the pasted rows and the F6 handler runs with
                    ' bTheyPasted False; the flag is set to True only after it returns.
                    alPastedArray = New ArrayList : alPastedArray.AddRange(alReDoArray) : alReDoArray = New ArrayList : bTheyPasted = False : Dim e1 As New System.EventArgs : btnf6_Click(sender, e1)
                    bTheyPasted = True
                End If
            End If
        End If
    End Sub

	''' <summary>
	''' Called from psubCalculateMonths with a dummy sender; replays the saved rows exactly as
	''' DP1_CloseUp does, but flagged as a second pass.
	''' </summary>
	Private Sub btnSecondPass_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		bThisIsSecondPass = True
		alPastedArray = New ArrayList  : alPastedArray.AddRange(alReDoArray) : alReDoArray = New ArrayList : bTheyPasted = False : Dim e1 As New System.EventArgs : btnF6_Click(sender, e1)
		bTheyPasted = True
        bThisIsSecondPass = False
        ' The graph list is emptied after every second pass.
        alGraph = New ArrayList
	End Sub

    Private Sub LabelF8_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF8.VisibleChanged
        ' The menu item is usable only while its label shows.
        mmenuF8.Enabled = LabelF8.Visible
    End Sub
    Private Sub LabelF11_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF11.VisibleChanged
        mmenuF11.Enabled = LabelF11.Visible
    End Sub
    Private Sub CBFontSize_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBFontSize.SelectionChangeCommitted
        Try
            ' Closes the list before the recalculation, which can take some time.
            CBFontSize.DroppedDown = False
        Catch ex As Exception
        End Try
        psubCalculateMonths()
        ' Shows the resulting month count, which can be "0" when the first entry is picked with no
        ' second period set.
        CBFontSize.Text = CStr(iSecondPeriodMonths)
        CBFontSize.Refresh()
    End Sub
    Private Sub psubCalculateMonths()
        If bIAmLoaded Then
            Dim iToIndex As Integer
            Try
                iToIndex = CBFontSize.SelectedIndex
            Catch
                iToIndex = 1
            End Try
            ' The first entry does nothing while no second period exists; otherwise the index plus
            ' one is the month count, so index 2 gives 3 months, and a failed read gives 2.
            If iSecondPeriodMonths = 0 And iToIndex = 0 Then
            Else
                iToIndex += 1
                iSecondPeriodMonths = iToIndex
                Dim e1 As New System.EventArgs : Dim sender1 As New System.Windows.Forms.Button : btnSecondPass_Click(sender1, e1)
            End If
        End If
	End Sub

	''' <summary>
	''' Has no Handles clause; when loaded, it shows the FASB discount text titled by its group box.
	''' </summary>
	Private Sub RB1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
		If bIAmLoaded Then
			Dim msg As String = ModDocVALREREL.pfunModDocFASBDiscount
			Call qsubOK(msg & qfunPadForBiggerMsgBox(200), Trim(GroupBox2.Text))
		End If
	End Sub
	
	''' <summary>
	''' CheckedChanged fires on both checking and unchecking, so the text shows on either change
	''' once the form is loaded.
	''' </summary>
	Private Sub RB8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB8.CheckedChanged
		If bIAmLoaded Then
			Dim msg As String = ModDocVALREREL.pfunModDocFASBIncludeFutureBegin
            Call qsubOK(msg & qfunPadForBiggerMsgBox(200), Trim(GroupBoxBeginDate.Text))
		End If
	End Sub
	Private Sub CBQuickCalcs_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBQuickCalcs.SelectionChangeCommitted
		If bIAmLoaded Then
			Try
				Dim ithisindex As Integer
				Try
					ithisindex = CBQuickCalcs.SelectedIndex
				Catch
					ithisindex = 0
				End Try
				Dim sThisIndex As String = CStr(CBQuickCalcs.Items(ithisindex))
				Dim iFormatMonths As Integer = 1
				' Index 5 or 10 gives 12 months; indexes 1 to 4 and 6 to 9 give 3; index 12 gives
				' the current month number, so smDate "09/30/2024" gives 9 months from January.
				Select Case ithisindex
					Case 5, 10 'qtr 6 ,Qtr 5, Qtr 1-thru-current, Qtr 12-Thru-Current, 
						iFormatMonths = 12
					Case 1, 2, 3, 4, 6, 7, 8, 9
						iFormatMonths = 3
                    Case 12 'current
                        iFormatMonths = CInt(smDate.Substring(0, 2))
                    Case Else
                        iFormatMonths = 0
                End Select

                Dim sYear As String
				' Indexes 1 to 5 use this year and 6 to 10 last year; index 12 uses smDate's year.
				Select Case ithisindex
                    Case 1, 2, 3, 4, 5 'ThisYear
                        sYear = sThisYearQC
                    Case 6, 7, 8, 9, 10 'LastYear
                        sYear = sLastYearQC
                    Case 12
                        sYear = smDate.Substring(6, 4)
                    Case Else
                        sYear = sThisYearQC
                End Select
                Dim sMonth As String
				' Quarter entries start on months 01, 04, 07 or 10; any unlisted index falls back
				' to smDate's month and a single month. Example: index 7 starts on 04/01 of last
				' year for 3 months.
				Select Case ithisindex
					Case 1, 5, 6, 10 'Qtr 1, Qtr 5, Qtr 1 thru 6
						sMonth = "01"
					Case 2, 7 'Qtr 2, Qtr 6
						sMonth = "04"
					Case 3, 8 '[Qtr 3, Qtr 7
						sMonth = "07"
					Case 4, 9 'Qtr 4, qTR 8
						sMonth = "10"
                    Case 12 'Current, includes current month
                        sMonth = "01"
                    Case Else
                        iFormatMonths = 1
                        sMonth = smDate.Substring(0, 2)
                End Select
                Try
                    DP1.Value = modGetDate(sMonth & "/01/" & sYear, True)
                    Dim sender1 As New System.Windows.Forms.DateTimePicker
                    Dim e1 As New System.EventArgs
                    ' The date is applied by calling the close-up handler directly, since setting
                    ' DP1.Value here does not run it.
                    DP1_CloseUp(sender1, e1)

                    CBFontSize.Text = CStr(iFormatMonths)
                    'necessary if is same as before_double call
                    If iFormatMonths > 0 Then
                        Dim e2 As New System.EventArgs
                        Dim sender2 As New System.Windows.Forms.ComboBox
                        CBFontSize_SelectionChangeCommitted(sender2, e2)
                        ' The handler writes back iSecondPeriodMonths, which can still be 0 for a
                        ' one-month choice, so the text is set back to 1.
                        If iFormatMonths = 1 Then CBFontSize.Text = "1"
                    End If
                    ' Puts the chosen entry's text back after the nested calls; any error in them
                    ' is swallowed silently.
                    CBQuickCalcs.Text = sThisIndex
                Catch
                End Try
            Catch
            End Try
        End If
    End Sub


    ''' <summary>
    ''' This runs the same VALREREL form round trip as the double-click, but always with choice 76 or 48,
    ''' and with bmUSCcrossapp False.
    ''' </summary>
    Private Sub CalculateOneBond_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'for any calculation set column (and maybe other) headers per bookid
        Dim sThisVALREREL As String = smUSCchoice
        ' Unlike the double-click, no record is unpacked and neither saFName(47) nor the
        ' cash-basis checks are touched; the form uses whatever record state is current.
        If bmUseCostBasis Then
            smUSCchoice = "76"
        Else
            smUSCchoice = "48"
        End If
        modsetVALRERELWorkingFileNames(smUSCchoice)
        bmUSCcrossapp = False

        ' The graph list and ibShortCount are saved and restored around the form exactly as in the
        ' double-click.
        Dim altempGraph As New ArrayList
        If alGraph.Count > 0 Then
            altempGraph.AddRange(alGraph)
            alGraph = New ArrayList
        End If

        Dim iSaveCount As Integer = ibShortCount

        qfunOpenAForm(Me, "VALREREL")

        ibShortCount = iSaveCount
        If altempGraph.Count > 0 Then
            alGraph = New ArrayList
            alGraph.AddRange(altempGraph)
        Else
            alGraph = New ArrayList
        End If
        smUSCchoice = sThisVALREREL
        modsetVALRERELWorkingFileNames(smUSCchoice)
        imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()


        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
        ' The flag ends False here as well.
        bmUSCcrossapp = False
    End Sub
    
    ''' <summary>
    ''' Has no Handles clause; mmenuF11 is also driven by LabelF11, so whichever label changed last
    ''' decides it.
    ''' </summary>
    Private Sub Label1_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        mMenuF2.Enabled = Label1.Visible
        mmenuF11.Enabled = Label1.Visible
        mMenuNETReport.Enabled = Label1.Visible
        mMenuNETReport2.Enabled = Label1.Visible
        mMenuF3.Enabled = Label1.Visible
        mMenuFP.Enabled = Label1.Visible
    End Sub
    
    ''' <summary>
    ''' Shown on each change once loaded; the text describes the state just selected, which takes
    ''' effect at the next import.
    ''' </summary>
    Private Sub RBPremiumIsPlus_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBPremiumIsPlus.CheckedChanged
        If bIAmLoaded Then
            Dim msg As String = ""
            msg = smFeed
            msg &= "The next time a file is imported, Portfolio recognition totals and " & smFeed
            If RBPremiumIsPlus.Checked Then
                msg &= "Group recognition totals for the period will be the sum of Discounts and Premiums." & smFeed
            Else
                msg &= "Group recognition totals for the period will be Net:  Discounts minus Premiums." & smFeed
            End If
            msg &= smFeed
            msg &= "Note:  If Premium recognition exceeds Discount recognition, or there are no Discounts in a Group, recognition will be a negative amount." & smFeed
            Call qsubOK(msg & qfunPadForBiggerMsgBox(300), "Group recognition totals as a sum or net discounts minus premiums")
        End If

    End Sub
    
End Class
