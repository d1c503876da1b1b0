Partial Public Class FormVALREREL310
    Inherits MasterForm

    Friend WithEvents LabelF3 As Label
    Friend WithEvents LabelF5 As System.Windows.Forms.Label


    Dim sCalendarRestrictionDate As String
    Private alPass1Interest As ArrayList
    Private bThisIsSecondPass As Boolean
    Private alReDoArray As ArrayList
    Dim bTheyPasted As Boolean

    Private Sub ListView1_DoubleClick(sender As Object, e As EventArgs) Handles ListView1.DoubleClick

        If ListView1.Items.Count = 0 Then
            Exit Sub
        End If

        If bAlwaysDoTotalsOnly Then


            qsubGetListViewIndex(ListView1)


            ' In totals-only mode only the first row can be opened, and only while it still holds
            ' the sample caption; a double-click on any other row does nothing.
            If Not (qIndex = 0 And ListView1.Items(0).SubItems(0).Text = "SubTotals Only:  First record is shown as a sample") Then
                Exit Sub
            End If


        End If

        'this procedure will cause a new system to emerge ->
        'the user can double click on the selected loan and then the system will calculate just that loan.
        'imShortCount will be set to 1 and then newly set for the targeted loan.
        Dim iholdsmrecord As Integer = ibShortCount
        qsubGetListViewIndex(ListView1)
        Dim iIndex As Integer = qIndex
        Dim sIndex As String = ""
        Try
            ' alindex maps each list row to a position in almRecords, stored as text. "NO" marks a
            ' row with no record to open, and a non-numeric entry or a missing row index leaves
            ' through the Catch without opening anything.
            sIndex = alindex(iIndex)
            If UCase(sIndex) = "NO" Then
                'this is a code (no for no) because the dropdown date menu reports a newer loan: i.e.: newer than the user calendar month
                Exit Sub

            Else
                iIndex = CInt(sIndex)

            End If


        Catch ex As Exception
            Exit Sub
        End Try


        If iIndex >= 0 And iIndex < almRecords.Count Then
            Dim sholdUSCchoice As String = smUSCchoice
            Try

                modUnpack(almRecords(iIndex))

                Select Case smUSCchoice
                    Case "9", "10", "11"
                        ' For choices 9, 10 and 11, field 15 is blanked and field 19 takes field
                        ' 23's value. This must happen before the choice is remapped, because the
                        ' test reads the original choice.
                        samRecord(15) = "" ' immediately above made this zero
                        samRecord(19) = samRecord(23)
                End Select

                ' The stored choice is mapped to the mode the VALREREL form runs in: 13 and 40 give 5,
                ' 10 and 11 give 2, and everything else gives 1. The original value is put back
                ' once the form returns.
                sholdUSCchoice = smUSCchoice
                Select Case sholdUSCchoice
                    Case "13", "40"
                        smUSCchoice = "5"

                    Case "10"
                        smUSCchoice = "2"


                    Case "11"
                        smUSCchoice = "2"

                    Case Else
                        smUSCchoice = "1"

                End Select

                'LATER ON smCBClosingFees, smStraightLineDate, msmFirstPaidToDate,  All withdrawn.

                If samRecord(53) <> "" AndAlso UCase(samRecord(53)) = "SL" Then
                    '(also, 53 is modified, withdrawn, in the SL creation procedure.)

                    '****smImportFirstPaidToDate is actually DISPLAY of first paid to date (net, if applicable) in this SL context.
                    samRecord(3) = modfunFASBCreateFirstPaidToDate(samRecord(3), samRecord(44))

                    '3 = total fees recognized to date; the original recognizedtodate is in smImportFirstPaidToDate
                    samRecord(4) = samRecord(8)

                    '4 = closingfees (???, probably displayed as unamortized; harmless)
                    '5 = straight line interest used for par yield adjustment
                    samRecord(5) = "0.00"

                    '6 = straight line term used for par yield adjustment (in months)
                    samRecord(6) = "1" 'this one month will show as normal if comparison halts at 9999

                    '7 = actual interest used in par yield adjustment for (par yield) method comparison
                    samRecord(7) = samRecord(7) ' straight line interest Reporting purposes

                    '8 = loan amount
                    samRecord(8) = ""

                    '12 = maturity date
                    samRecord(12) = "12/31/2199" ' do this instead of samRecord(12) = ""

                    '18 = actual interest: found separately (in calling procedure)
                    samRecord(18) = ""

                    '19 = closing fees
                    samRecord(19) = "0.00"

                    '20 = loan purged date for par yield adjustment
                    samRecord(20) = "0" 'so there will be no loan purge from midstream

                    '21 = straight line date (below)
                    samRecord(21) = ""

                    '22=unamortized closing fee balance (maintained within the looping procedure)
                    samRecord(14) = "" 'zeroed as 19 here

                    samRecord(30) = "Loan ID: " & samRecord(30) & "  (Straight line amortization schedule)"

                    ' Straight-line records override the mapping above with 7, after their fields
                    ' have been rewritten for a one-month schedule.
                    smUSCchoice = "7"

                End If

                modsetVALRERELWorkingFileNames(smUSCchoice)
                bmUSCcrossapp = True

                Dim alTempMemory As ArrayList = New ArrayList
                ' alGraph is set aside so the VALREREL form starts with an empty one. It is restored
                ' afterwards, or left empty if it was empty before.
                If alGraph.Count > 0 Then 'this was an sub-d array of valrerel to show where the format changes from graph to numbers, etc.
                    alTempMemory.AddRange(alGraph)
                    alGraph = New ArrayList
                End If

                qfunOpenAForm(Me, "VALREREL")

                If alTempMemory.Count > 0 Then
                    alGraph = New ArrayList
                    alGraph.AddRange(alTempMemory)
                Else
                    alGraph = New ArrayList 'empties it out: now done at the callee position, above
                End If


                smUSCchoice = sholdUSCchoice
                ' The working file names are reset for the restored choice, so this form goes back
                ' to its own files rather than those used by the VALREREL form.
                modsetVALRERELWorkingFileNames(smUSCchoice)
                imRVWidthReportNumber = 1
                alModColorChangeFontsForTheseForms = New ArrayList
                alModColorChangeFontsForTheseForms.Add(ListView1)
                psubModColorSetFontSizes()

                ModForm.qsubMoveCursor(alMoveCursorArray)
                Me.Cursor = Cursors.Default

            Catch ex As Exception
                smUSCchoice = sholdUSCchoice
                modsetVALRERELWorkingFileNames(smUSCchoice)
            End Try

            ' This sits outside the Try, so the cross-app flag and ibShortCount are restored even
            ' when opening or running the VALREREL form throws.
            bmUSCcrossapp = False

            'long int: import (short can't go over 32767: maybe it could)
            ibShortCount = iholdsmrecord


        End If

    End Sub

    Private Sub psubSetNewCalendarDate()

        Try

            ' The restriction text is read as four year digits followed by two month digits. A
            ' shorter string throws, and the Catch leaves DP1 unchanged.
            Dim sfield As String = sCalendarRestrictionDate.Substring(4, 2) & "/01/" & sCalendarRestrictionDate.Substring(0, 4)

            ' When the restriction month matches the file month, the file date itself is used.
            ' Otherwise the picker moves to the last day of the restriction month; for example,
            ' month 02 in a leap year gives DaysInMonth 29, so the result is 02/29/yyyy.
            If modDateYYMM(sfield) = modDateYYMM(smDate) Then
                sfield = smDate
            Else
                'dropdown calendar is okay only when it is equal to or less than the user's actual calendar month
                '    (Otherwise, the system gets funky.  For example, a file imported as of yesterday could possibly
                '      have loans on it with maturity dates after the calendar month.)
                Dim dt As Date = modGetDate(sfield, True)
                Dim iDays As Integer = System.DateTime.DaysInMonth(dt.Year, dt.Month)
                sfield = sfield.Substring(0, 2) & "/" & Format(iDays, "00") & "/" & sfield.Substring(6, 4)
            End If

            DP1.Value = modGetDate(sfield, True)
            DP1.Refresh()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub psubCalendarRestriction()

        If sCalendarRestrictionDate <> "" Then
            Dim sDD1DateYYMM As String = ChangeToMDY(DP1.Value.ToShortDateString)
            Dim stestdate As String = sCalendarRestrictionDate.Substring(4, 2) & "/01/" & sCalendarRestrictionDate.Substring(0, 4)
            If modDateYYMM(sDD1DateYYMM) <> modDateYYMM(stestdate) Then
                ' No warning is shown when the restriction month is the file month and the picker
                ' is on or after that month.
                If Not (modDateYYMM(stestdate) = modDateYYMM(smDate) And modDateYYMM(sDD1DateYYMM) >= modDateYYMM(smDate)) Then
                    'ok: same year and month: but the day of the calendar can be later in this case
                    '    (add this line to the modified: if)
                    'calendar month and year do not match the current file's date
                    Dim sImportDate As String = modfunMonthYearDate(stestdate)
                    Dim sfield As String = smFeed
                    sfield = sfield & cmRed & cmBold & "Caution:" & smFeed
                    sfield = sfield & smFeed
                    sfield = sfield & "The calendar month and year do not agree with the file import date: " & sImportDate & smFeed
                    sfield = sfield & smFeed
                    sfield = sfield & "The system will calculate loans ""as of""  the selected calendar month, but bear in mind the results and totals may not agree with a file which may have been imported ""as of"" that date due to new loans, purged loans and other possible changes which could affect amortization schedules for individual loans." & smFeed
                    sfield = sfield & "     Once a monthly file has been imported, the system is applying any calendar month selection and ""Number of months to calculate"" to the loans in that file only." & smFeed
                    sfield = sfield & smFeed
                    sfield = sfield & "It is recommended the calendar month be changed only when importing the most recently available file AND that the calendar date only be moved forward in time." & smFeed
                    sfield = sfield & "     When moving the calendar forward and back in time, the Master File ""as of"" the desired month should instead be imported inasmuch as that file contains records that existed and the state of those records ""as of"" that month." & smFeed
                    sfield = sfield & smFeed
                    sfield = sfield & "Annual totals:" & smFeed
                    sfield = sfield & "If no loans have been purged or otherwise removed during the year, fee recognition for the entire year or portions thereof can be derived." & smFeed
                    sfield = sfield & "     1)  Import a Master File for the final month of the year, such as December." & smFeed
                    sfield = sfield & "     2)  Set the dropdown calendar to the first month of the year, such as January (dd day portion does not matter)" & smFeed
                    sfield = sfield & "     3)  Set dropdown ""Number of months to calculate"" to 12." & smFeed
                    sfield = sfield & "         Fee recognition for the period will be the sum of January through December." & smFeed
                    sfield = sfield & "               Each loan in the December Master File was calculated for each of the 12 months (the system did not import other Master Files that may have existed during the period)." & smFeed
                    sfield = sfield & "         This same logic prevails for other prior time periods." & smFeed
                    sfield = sfield & "If loans were purged or otherwise removed during the year, the annual total can be derived by importing each month's Master File and tallying each month's recognition totals." & smFeed
                    sfield = sfield & smFeed

                    qsubOK(sfield & qfunPadForBiggerMsgBox(400), "Calendar date does not agree with file date")

                End If
            End If
        End If

    End Sub

    Private Sub DP1_CloseUp(sender As Object, e As EventArgs) Handles DP1.CloseUp

        ' A recalculation needs both an earlier picker date and a list saved from a previous full
        ' calculation.
        If sWasDate <> "" AndAlso alReDoArray.Count > 0 Then
            'need: a fully calculated loan list
            Dim sDD1DateYYMM As String = ChangeToMDY(DP1.Value.ToShortDateString)
            If modDateYYMM(sWasDate) <> modDateYYMM(sDD1DateYYMM) Then
                psubCalendarRestriction() 'even given: the calendar date will be ahead of the calendar monthly file date, this will reveal a more significant message as to how to determine totals.
                '   when going forward in time within a calendar year from one given monthly file to another.
                'now: recalculate and present format desired
                'first, recalculate the first period: then, use the end date preceding the second (and only) period from it.

                'reset PROBLEM WITH THE REDO ARRAY: I SET IT BEYOND THE MIN MAX OF THE DROPDOWN
                bIAmLoaded = False
                CBFontSize.Text = "1"
                iSecondPeriodMonths = 0
                alPass1Interest = New ArrayList
                bIAmLoaded = True

                ' The saved list becomes the pasted input and the redo list is emptied before
                ' psubF6 runs. bTheyPasted is False only for the duration of that call.
                alPastedArray = New ArrayList
                alPastedArray.AddRange(alReDoArray)
                alReDoArray = New ArrayList
                bTheyPasted = False
                Dim e1 As New System.EventArgs
                psubF6()
                bTheyPasted = True

            End If
        End If

    End Sub

    Private Sub btnSecondPass_Click(sender As Object, e As EventArgs)

        'create second interest pass record
        'label it what's necessary for it to go through the original looping procedure

        bThisIsSecondPass = True

        alPastedArray = New ArrayList
        alPastedArray.AddRange(alReDoArray)
        alReDoArray = New ArrayList
        bTheyPasted = False
        Dim e1 As New System.EventArgs
        psubF6()
        bTheyPasted = True


        bThisIsSecondPass = False

        ' alGraph is cleared after each pass, so graph markers never carry over into the next
        ' recalculation.
        alGraph = New ArrayList

    End Sub


    Private Sub LabelF8_VisibleChanged(sender As Object, e As EventArgs) Handles LabelF8.VisibleChanged
        ' Menus that copy, report on or export this screen are enabled only while LabelF8 is
        ' visible.
        mmenuF8.Enabled = LabelF8.Visible
        mMenuF2.Enabled = LabelF8.Visible

        menuReportsThisScreen.Enabled = LabelF8.Visible
        menuReportsReportList.Enabled = LabelF8.Visible
        menuFileCopy.Enabled = LabelF8.Visible

    End Sub

    Private Sub CBFontSize_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles CBFontSize.SelectionChangeCommitted

        Try
            ' The dropdown is closed before the recalculation, which can run for some time.
            CBFontSize.DroppedDown = False
        Catch ex As Exception

        End Try

        psubCalculateMonths()

        ' After the pass, the combo shows the month count in place of the selected item's text.
        CBFontSize.Text = CStr(iSecondPeriodMonths)
        CBFontSize.Refresh()

    End Sub

    Private Sub psubCalculateMonths()
        'unlike the method used in the original adjustment method: this method is called directly from the combo box
        '    (not the save chaged interest to file: as the original method was also.
        If bIAmLoaded Then 'in key press
            Dim ihold As Integer
            Try

                ihold = CBFontSize.SelectedIndex

            Catch ex As Exception
                ' If the selected index cannot be read, it is treated as index 1, which gives 2
                ' months.
                ihold = 1
            End Try

            ' Picking the first entry while no second period has been set does nothing, so no pass
            ' runs.
            If iSecondPeriodMonths = 0 And ihold = 0 Then
                Exit Sub
            End If


            ' The combo index counts from zero, so the number of months is one more: index 0 gives
            ' 1 month and index 2 gives 3 months.
            ihold += 1
            iSecondPeriodMonths = ihold

            Dim e1 As New System.EventArgs
            Dim btn As New Button
            btnSecondPass_Click(btn, e1)

        End If

    End Sub

    Private Sub SetTotalsOnly_Click(sender As Object, e As EventArgs)
        psubAskTotalsOnlyOption(0)

    End Sub

    Private Sub CalculateOneLoan_Click(sender As Object, e As EventArgs)

        'WILL CAUSE NASTY RECURSION PROBLEM

        'create record; sort, open new form

        'Since this form will handle one loan at a time: when calculating all the loans
        '   Did the user copy all the loans from the "short" file?

        'recalculates loans and return to screen


        Dim ihold As Integer = ibShortCount
        Dim sholdUSCchoice As String = smUSCchoice
        ' Here the VALREREL form is opened in mode 2 with the cross-app flag False, whereas a
        ' double-click on a row sets the flag True. The choice and ibShortCount are restored
        ' afterwards.
        smUSCchoice = "2"
        modsetVALRERELWorkingFileNames(smUSCchoice)

        bmUSCcrossapp = False

        Dim alTempMemory As ArrayList = New ArrayList
        If alGraph.Count > 0 Then
            alTempMemory.AddRange(alGraph)
            alGraph = New ArrayList
        End If

        qfunOpenAForm(Me, "VALREREL")

        'long int: import (short can't go over 32767: maybe...)
        ibShortCount = ihold

        If alTempMemory.Count > 0 Then
            alGraph = New ArrayList
            alGraph.AddRange(alTempMemory)
        Else
            alGraph = New ArrayList

        End If

        smUSCchoice = sholdUSCchoice
        modsetVALRERELWorkingFileNames(smUSCchoice)
        imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
        bmUSCcrossapp = False


    End Sub

    Private Sub LabelF3_VisibleChanged(sender As Object, e As EventArgs) Handles LabelF3.VisibleChanged
        ' LabelF5 and LabelF11 are shown and hidden together with LabelF3.
        LabelF5.Visible = LabelF3.Visible
        LabelF11.Visible = LabelF3.Visible
    End Sub

    Private Sub LabelF11_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF11.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Dim e1 As New System.EventArgs
            ' A left click on LabelF11 runs the same PDF export as the menu.
            pdf_Click(sender, e1)
        End If
    End Sub

    Private Sub pdf_Click(sender As Object, e As EventArgs)


        Try
            ' bDoingPDF is True only while the list is being printed to salPage.
            bDoingPDF = True
            psubPrintListView(False)

            ModFormPDF(Me, salPage)

        Catch ex As Exception
            qsubOK("The PDF could not be created." & smFeed & smFeed & ex.Message, "PDF")
        End Try

        ' These lines are outside the Try, so the PDF flag and the page buffer are reset even if
        ' the export fails.
        bDoingPDF = False
        salPage = New ArrayList

    End Sub

    Private Sub DisplayExpenseNegative_Click(sender As Object, e As EventArgs)
        'sender must be a menu item

        Try
            bDisplayExpenseAsNegative = True
            psubIsExpenseNegative()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub DoNotDisplayExpenseNegative_Click(sender As Object, e As EventArgs)
        'sender must be a menu item

        Try
            bDisplayExpenseAsNegative = False
            psubIsExpenseNegative()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' The two expense menu items are kept mutually exclusive. Append A is enabled only while
    ''' expenses are not shown as negative, and Append B only while they are.
    ''' </summary>
    Private Sub psubIsExpenseNegative()

        If bDisplayExpenseAsNegative = True Then
            mMenuDisplayExpenseAsNegative.Enabled = False
            mMenuDoNotDisplayExpenseAsNegative.Enabled = True
            menuFileAppendA.Enabled = False
            menuFileAppendB.Enabled = True
        Else
            mMenuDisplayExpenseAsNegative.Enabled = True
            mMenuDoNotDisplayExpenseAsNegative.Enabled = False
            menuFileAppendA.Enabled = True
            menuFileAppendB.Enabled = False
        End If

    End Sub

End Class
