' Covers the form's calendar month, its "number of months to calculate" dropdown (CBFontSize), PDF
' export and the expense sign menu options. A month change on the calendar, or a commit on the
' dropdown, replays the last results: alReDoArray is moved into alPastedArray and psubF6 runs
' again with bTheyPasted cleared, then set back to True. CBFontSize's text holds the month count,
' and iSecondPeriodMonths holds the same count between the handlers. CalculateOneLoan_Click saves
' shared module state (smUSCchoice, working file names, ibShortCount, alGraph), calls
' qfunOpenAForm, then restores that state.
Imports System.Math
Partial Public Class FormVALREREL502Retro
    Inherits RENLAVO.MasterForm

    ''' <summary>
    ''' These two items are kept opposite by psubIsExpenseNegative, so only the item that would
    ''' change bDisplayExpenseAsNegative is enabled.
    ''' </summary>
    Dim mMenuDisplayExpenseAsNegative As New System.Windows.Forms.MenuItem("With next import, &display expense as (negative)", AddressOf DisplayExpenseNegative_Click)
    Dim mMenuDoNotDisplayExpenseAsNegative As New System.Windows.Forms.MenuItem("With next import, d&o not display expense as (negative)", AddressOf DoNotDisplayExpenseNegative_Click)

    'The 2nd pass and value for font size represents # of months selected
    Private bThisIsSecondPass As Boolean

    ''' <summary>
    ''' Shows a caution only when sCalendarRestrictionDate is set and the calendar's month differs
    ''' from that file month; the day of the month never matters because only modDateYYMM values are
    ''' compared.
    ''' </summary>
    Private Sub psubCalendarRestriction()
        If sCalendarRestrictionDate <> "" Then
            Dim sToDate As String = ChangeToMDY(DP1.Value.ToShortDateString)
            ' Characters 0-3 of sCalendarRestrictionDate are read as the year and 4-5 as the
            ' month, giving MM/01/yyyy. The caution is skipped when the months match, or when the
            ' file month equals smDate's month and the calendar is at or after smDate's month.
            Dim sYEARandMONTH As String = sCalendarRestrictionDate.Substring(4, 2) & "/01/" & sCalendarRestrictionDate.Substring(0, 4)
            'Adjusted calendar to show earlier/later than FILE .SYS month AND not as of the first FILE .SYS current=to calendar AND later in ABS.
            If modDateYYMM(sToDate) <> modDateYYMM(sYEARandMONTH) AndAlso _
                Not (modDateYYMM(sYEARandMONTH) = modDateYYMM(smDate) And modDateYYMM(sToDate) >= modDateYYMM(smDate)) Then
                Dim sDateDesc As String = modfunMonthYearDate(sYEARandMONTH)
                Dim sMsg As String = smFeed
                sMsg = sMsg & cmRed & cmBold & "Caution:" & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & "The calendar month and year do not agree with the file import date: " & sDateDesc & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & "The system will calculate records ""as of""  the selected calendar month, but bear in mind the results and totals may not agree with a file which may have been imported ""as of"" that date due to new records, purged records and other possible changes which could affect amortization." & smFeed
                sMsg = sMsg & "     Once a monthly file has been imported, the system is applying any calendar month selection and ""Number of months to calculate"" to the records in that file only." & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & "It is recommended the calendar month be changed only when importing the most recently available file AND that the calendar date only be moved forward in time." & smFeed
                sMsg = sMsg & "     When moving the calendar forward and back in time, the Master File ""as of"" the desired month should instead be imported inasmuch as that file contains records that existed and the state of those records ""as of"" that month." & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & "Annual totals:" & smFeed
                sMsg = sMsg & "If no records have been purged or otherwise removed during the year, fee recognition for the entire year or portions thereof can be derived." & smFeed
                sMsg = sMsg & "     1)  Import a Master File for the FINAL month of the year, such as December." & smFeed
                sMsg = sMsg & "     2)  Set the dropdown calendar to the first month of the year, such as January (dd day portion does not matter)" & smFeed
                sMsg = sMsg & "     3)  Set dropdown ""Number of months to calculate"" to 12." & smFeed
                sMsg = sMsg & "         Fee recognition for the period will be the sum of January through December." & smFeed
                sMsg = sMsg & "               Each record in the December Master File was calculated for each of the 12 months (the system did not import other Master Files that may have existed during the period)." & smFeed
                sMsg = sMsg & "         This same logic prevails for other prior time periods." & smFeed
                sMsg = sMsg & "If records were purged or otherwise removed during the year, the annual total can be derived by importing each month's Master File and tallying each month's recognition totals." & smFeed
                sMsg = sMsg & smFeed
                qsubOK(sMsg & qfunPadForBiggerMsgBox(400), "Calendar date does not agree with file date")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Acts only when there is a previous date (sWasDate), there are results to replay (alReDoArray
    ''' not empty), and the month has changed. Picking another day in the same month does nothing.
    ''' </summary>
    Private Sub DP1_CloseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DP1.CloseUp
        Me.Refresh()
        If sWasDate <> "" Then
            If alReDoArray.Count > 0 Then
                Dim sDate As String = ChangeToMDY(DP1.Value.ToShortDateString)
                If modDateYYMM(sWasDate) <> modDateYYMM(sDate) Then
                    psubCalendarRestriction()
                    ' bIAmLoaded stays False while the dropdown is reset to 1 month, and
                    ' psubCalculateMonths does nothing while it is False. iSecondPeriodMonths = 0
                    ' marks that no extra months are selected.
                    bIAmLoaded = False
                    CBFontSize.Text = "1"
                    iSecondPeriodMonths = 0
                    alPass1Interest = New ArrayList
                    bIAmLoaded = True
                    ' alReDoArray must be copied before it is replaced by an empty list, or the
                    ' replay would have no records. bTheyPasted is False only for the duration of
                    ' psubF6.
                    alPastedArray = New ArrayList
                    alPastedArray.AddRange(alReDoArray)
                    alReDoArray = New ArrayList
                    bTheyPasted = False
                    Dim ea As New System.EventArgs
                    psubF6()
                    bTheyPasted = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Not wired to a control here; psubCalculateMonths calls it. It runs the same replay as
    ''' DP1_CloseUp, but with bThisIsSecondPass True only while psubF6 runs. alGraph is emptied
    ''' afterwards.
    ''' </summary>
    Private Sub btnSecondPass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        bThisIsSecondPass = True

        alPastedArray = New ArrayList
        alPastedArray.AddRange(alReDoArray)
        alReDoArray = New ArrayList
        bTheyPasted = False

        Dim ea As New System.EventArgs
        psubF6()
        bTheyPasted = True

        bThisIsSecondPass = False
        alGraph = New ArrayList
    End Sub

    ''' <summary>
    ''' These menu commands are enabled exactly when LabelF8 is visible.
    ''' </summary>
    Private Sub LabelF8_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF8.VisibleChanged
        mmenuF8.Enabled = LabelF8.Visible
        mMenuF2.Enabled = LabelF8.Visible
        menuReportsThisScreen.Enabled = LabelF8.Visible
        menuReportsReportList.Enabled = LabelF8.Visible
        menuFileCopy.Enabled = LabelF8.Visible
    End Sub

    ''' <summary>
    ''' Errors from closing the drop-down are ignored so the month calculation still runs. A month
    ''' count of 0 is shown as 1 through Max.
    ''' </summary>
    Private Sub CBFontSize_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBFontSize.SelectionChangeCommitted
        Try
            CBFontSize.DroppedDown = False
        Catch ex As Exception
        End Try
        psubCalculateMonths()
        CBFontSize.Text = Max(iSecondPeriodMonths, 1)
        CBFontSize.Refresh()
    End Sub

    ''' <summary>
    ''' SelectedIndex is zero-based, so index n means n+1 months; for example, index 2 sets
    ''' iSecondPeriodMonths to 3 and reruns the calculation. The only case skipped is index 0 while
    ''' no extra months are set. Index 0 after a multi-month selection reruns with 1 month.
    ''' </summary>
    Private Sub psubCalculateMonths()
        If bIAmLoaded Then
            'when you come to this screen from last sub's it does 1st pass.
            'else if you change the dropdown here you want to calculate months that selected if greather than first month of the year.
            Dim iMonths As Integer
            Try
                iMonths = CBFontSize.SelectedIndex
            Catch
                iMonths = 1
            End Try
            If Not (iSecondPeriodMonths = 0 And iMonths = 0) Then
                iMonths += 1
                iSecondPeriodMonths = iMonths
                Dim ea As New System.EventArgs
                Dim sender As New Button
                btnSecondPass_Click(sender, ea)
            End If
        End If
    End Sub

    Private Sub SetTotalsOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubAskTotalsOnlyOption(0)
    End Sub

    ''' <summary>
    ''' Switches to choice "2" and its working file names while the other form is opened. The graph
    ''' list is moved aside so that form starts with an empty alGraph.
    ''' </summary>
    Private Sub CalculateOneLoan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Save count. 
        Dim iSaveShortCount As Integer = ibShortCount
        Dim sSaveuscchoice As String = smUSCchoice
        smUSCchoice = "2"
        modsetVALRERELWorkingFileNames(smUSCchoice)
        bmUSCcrossapp = False
        Dim alSaveGraph As New ArrayList
        If alGraph.Count > 0 Then
            alSaveGraph.AddRange(alGraph)
            alGraph = New ArrayList
        End If


        qfunOpenAForm(Me, "VALREREL")
        ' Restores the count, the graph rows and the choice with its file names, so later work on
        ' this form uses its own state again. It then reapplies fonts to ListView1 and resets the
        ' cursor.
        ibShortCount = iSaveShortCount
        If alSaveGraph.Count > 0 Then
            alGraph = New ArrayList
            alGraph.AddRange(alSaveGraph)
        Else
            alGraph = New ArrayList
        End If
        smUSCchoice = sSaveuscchoice
        modsetVALRERELWorkingFileNames(smUSCchoice)
        imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        bmUSCcrossapp = False
    End Sub

    ''' <summary>
    ''' LabelF5 and LabelF11 are shown or hidden together with LabelF3.
    ''' </summary>
    Private Sub LabelF3_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        LabelF5.Visible = LabelF3.Visible
        LabelF11.Visible = LabelF3.Visible
    End Sub
    ''' <summary>
    ''' Only a left-button release on LabelF11 starts the PDF export.
    ''' </summary>
    Private Sub LabelF11_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF11.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim ea As New System.EventArgs
            pdf_Click(sender, ea)
        End If
    End Sub

    Private Sub pdf_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' bDoingPDF is True only while printing and exporting. It is reset and salPage is
            ' cleared even when the export throws, after the error is shown to the user.
            bDoingPDF = True
            psubPrintListView(False)
            ' ModFormPDF receives the pages in salPage after psubPrintListView(False) has run with
            ' bDoingPDF set.
            ModFormPDF(Me, salPage)
        Catch ex As Exception
            qsubOK(ex.Message, "PDF export failed")
        End Try
        bDoingPDF = False
        salPage = New ArrayList
    End Sub

    ''' <summary>
    ''' Sets the flag and then refreshes both menu items. Any error is swallowed, so a failure
    ''' leaves the menus as they were.
    ''' </summary>
    Private Sub DisplayExpenseNegative_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            bDisplayExpenseAsNegative = True
            psubIsExpenseNegative()
        Catch
        End Try
    End Sub

    Private Sub DoNotDisplayExpenseNegative_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            bDisplayExpenseAsNegative = False
            psubIsExpenseNegative()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Disables the menu item for the current setting and enables the other one; both items start
    ''' enabled until this runs.
    ''' </summary>
    Private Sub psubIsExpenseNegative()
        If bDisplayExpenseAsNegative Then
            mMenuDisplayExpenseAsNegative.Enabled = False
            mMenuDoNotDisplayExpenseAsNegative.Enabled = True
        Else
            mMenuDisplayExpenseAsNegative.Enabled = True
            mMenuDoNotDisplayExpenseAsNegative.Enabled = False
        End If
    End Sub


End Class
