Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Public Class FormVALREREL80
    Inherits MasterForm

    Private iPass1LoopCounter As Integer
    Private bCalculatingInnerMonths As Boolean
    Private iCalculatingInnerMonthNumber As Integer
    Private alinnermonths As ArrayList
    Private bThisIsSecondPass As Boolean
    Private bTheyPasted As Boolean = True
    Private sRTBLinks() As String

    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LabelF4 As System.Windows.Forms.Label

    Private Sub FormVALREREL80_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Closing is cancelled when the list view was copied and qfunShouldClipboardbeCleared
        ' returns False.
        If bLVwasCopied = True Then
            If qfunShouldClipboardbeCleared(False) = False Then
                e.Cancel = True
                Me.Refresh()
                Exit Sub
            End If
        End If
    End Sub

    Private Sub FormJournalPaste_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Closed
        ' Column widths are saved from ListView1 before it is disposed at the end. The module
        ' lists are reset so the next screen opened starts with empty data.
        imRVWidthReportNumber = 1
        modLVsubReopenAndSaveReportWidths(1, ListView1)
        bFASBisBalloon = False
        psubSaveInputData()
        'Add reset to default members of module
        alVALREREL80MerchantRenewalKeys = New ArrayList
        alVALREREL80MerchantRenewalData = New ArrayList
        alVALREREL80MerchantMaturityDateKeys = New ArrayList
        alVALREREL80MerchantMaturityDateData = New ArrayList
        alFASBLoanPaydownNumbers = New ArrayList
        alFASBLoanPaydownAmounts = New ArrayList
        alFASBLoanRateChangeNumbers = New ArrayList
        alFASBLoanRateChangeRates = New ArrayList
        alMLVColumnNames = New ArrayList
        almMethods = New ArrayList
        almRecords = New ArrayList
        alFASBErrors = New ArrayList
        ListView1.Dispose()
    End Sub

    Private Sub RTB1_mouseup(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RTB1.MouseUp

        If e.Button = Windows.Forms.MouseButtons.Left Then
            'this unselects a row in the listview when the rtb is clicked.
            ListView1.SelectedItems.Clear()

            Try
                ' A click on a help link opens it. A click elsewhere, or a failed open, is
                ' ignored.
                ModForm.qsubRTBOpenHelpLink(RTB1.SelectionStart, RTB1, sRTBLinks)
            Catch
            End Try
        End If
    End Sub

    Private Sub FormVALREREL80_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim iSpaceIsWider As Integer
        iSpaceIsWider = modColorfunHowWideAmI(Me)
        Dim aCtl As Control
        Try
            PanelScreens.Width = 800 + iSpaceIsWider
            For Each aCtl In Me.Controls
                ' The control named after PanelScreens plus "PB", in any letter case, gets the
                ' panel's width. Only the first match is changed.
                If UCase(aCtl.Name) = UCase(PanelScreens.Name) & "PB" Then
                    aCtl.Width = PanelScreens.Width
                    Exit For
                End If
            Next

            If qfunWin7() = True Then 'Win 10
                LabelF4.Left = PanelScreens.Width - (LabelF4.Width + 10)
                LabelF4.BringToFront()
            End If

            RTB1.Width = 800 - RTB1.Left + iSpaceIsWider
            Panel1.Width = 800 - Panel1.Left + iSpaceIsWider
            ListView1.Width = Panel1.Width
            ' The panel height leaves room for the caption, menu and horizontal scroll bar. With
            ' Panel1.Top 100 on a 600 high form, caption 23, menu 20 and scroll bar 17, it is 440.
            Panel1.Height = Me.Height - (Panel1.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + SystemInformation.HorizontalScrollBarHeight)
            ListView1.Height = Panel1.Height - ListView1.Top
            ' LBar2 is placed by this call and then shifted by Panel1's offset, so the two shifts
            ' below must stay after it.
            psubListViewAddHorizontalBar(ListView1, LBar2)

            'position the horizontal bar above the ListView
            '(else, the bar is behind the listview in some cases.)
            LBar2.Top += Panel1.Top
            LBar2.Left += Panel1.Left
        Catch
        End Try

    End Sub

    Private Sub btnf2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim alScreenGraph As New ArrayList
        ' alGraph holds this screen's graph. It is empty while printing and restored afterwards,
        ' and it always ends up as a new list.
        If alGraph.Count > 0 Then
            alScreenGraph.AddRange(alGraph)
            alGraph = New ArrayList
        End If
        psubPrintListView(True)
        imRVWidthReportNumber = 1
        If alScreenGraph.Count > 0 Then
            alGraph = New ArrayList
            alGraph.AddRange(alScreenGraph)
        Else
            alGraph = New ArrayList
        End If
    End Sub

    Private Sub btnf8_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim alScreenGraph As New ArrayList
        If alGraph.Count > 0 Then
            alScreenGraph.AddRange(alGraph)
            alGraph = New ArrayList
        End If
        psubF8PrintJournal()
        imRVWidthReportNumber = 1
        If alScreenGraph.Count > 0 Then
            alGraph = New ArrayList
            alGraph.AddRange(alScreenGraph)
        Else
            alGraph = New ArrayList
        End If
    End Sub

    ''' <summary>
    ''' Only a left-button release acts like pressing the key.
    ''' </summary>
    Private Sub LabelF9_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF9.MouseUp
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        Dim eee As New System.EventArgs
        btnF9_Click(sender, eee)
    End Sub

    Private Sub btnF9_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF9LoadSetupEditPMethods()
    End Sub

    Private Sub LabelF2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF2.MouseUp
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        Dim eee As New System.EventArgs
        btnf2_Click(sender, eee)
    End Sub

    Private Sub LabelF5_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF5.MouseUp
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        Dim eee As New System.EventArgs
        btnf5_Click(sender, eee)
    End Sub

    Private Sub btnf5_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        qfunOpenAForm(Me, "USCLAYOUTS")
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnf6_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF6()
    End Sub

    Private Sub LabelF6_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF6.MouseUp
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        Dim eee As New System.EventArgs
        btnf6_Click(sender, eee)
    End Sub

    Private Sub btnf11_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' F11 does nothing while LabelF11 is hidden, and mmenuF11 follows the same visibility.
        If LabelF11.Visible = False Then Exit Sub
        psubF11()
    End Sub

    Private Sub LabelF11_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF11.MouseUp

        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        Dim eee As New System.EventArgs
        btnf11_Click(sender, eee)
    End Sub

    Private Sub btnf3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubCopyListView()
    End Sub

    Private Sub LabelF8_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF8.MouseUp
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        Dim eee As New System.EventArgs
        btnf8_Click(sender, eee)
    End Sub

    Private Sub LabelF3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF3.MouseUp
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        Dim eee As New System.EventArgs
        btnf3_Click(sender, eee)
    End Sub

    ' Enlarge Help F1, Finished F4 and Open Excel F7 run what their menu items run.
    Private Sub LabelF_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp, LabelF4.MouseUp, LabelF7.MouseUp
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        If sender Is LabelF1 Then btnF1_Click(sender, e) Else If sender Is LabelF4 Then btnEscape_Click(sender, e) Else btnf7_Click(sender, e)
    End Sub

    Private Sub psubShowMarketing_click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim MarketingScreen As New FormMarketingRTB
        MarketingScreen.ShowDialog(Me)
        MarketingScreen.Dispose()

    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick

        qsubGetListViewIndex(ListView1)
        Dim iRow As Integer = qIndex
        Try
            ' alIDindex maps each list view row to a record index. Heading, group and duplicate
            ' paste rows hold "RH", "Group" or "No", and any other non-number also ends the
            ' double-click.
            If CStr(alIDindex(iRow)) = "RH" Or CStr(alIDindex(iRow)) = "Group" Or CStr(alIDindex(iRow)) = "No" Then
                'Heading or duplicate row for pasting clicked, don't do anything
                Exit Sub
            End If
            Try
                iRow = CInt(alIDindex(iRow))
            Catch
                Exit Sub
            End Try
        Catch
            Exit Sub
        End Try

        If iRow < 0 Then Exit Sub
        ' Indexes outside almRecords are ignored.
        If iRow >= almRecords.Count Then Exit Sub

        Dim sChoiceValue As String
        Try
            'save data in record
            modUnpack(CStr(almRecords.Item(iRow)))

            Dim sLastDP As String
            Dim sLastdp2 As String
            Dim sLastD As String

            'The revalue RadioBox may or may not have been clicked
            'Should only be reading the WasDate from the ListView
            'in the case of VALREREL74.  Don't have to worry about the 
            'other cases where you read from dtp1

            sLastdp2 = sWasDate.Substring(6, 4)
            sLastDP = sParAmortizeThruDate.Substring(6, 4)
            sLastD = smDate.Substring(6, 4)
            'display value is the report choice that was saved as two characters if it was sometimes three
            'Call choice the what-if report choice for passing into convert program
            'label is the full name for the report to be shown in Title of Report.
            sChoiceValue = smUSCchoice

            Select Case smUSCchoice
                Case "80"
                    'If user chose 80 and if he wishes to view listview from 80 in from 4113 Book of Service
                    If bmUseCostBasis = True Or smUSCchoice = "80" Then
                        samRecord(22) = samRecord(52)
                        samRecord(16) = samRecord(34)
                        samRecord(1) = samRecord(40)
                        samRecord(29) = samRecord(33)

                        smUSCchoice = "81"
                    Else
                        smUSCchoice = "54"
                    End If
            End Select
            modsetVALRERELWorkingFileNames(smUSCchoice)
            bmUSCcrossapp = True
            Dim alScreenGraph As New ArrayList
            If alGraph.Count > 0 Then
                alScreenGraph.AddRange(alGraph)
                alGraph = New ArrayList
            End If
            ' Opening the input form can change ibShortCount, smVALREREL80BookValue, smUSCchoice, the
            ' working file names and alGraph, so each is saved before it opens and put back after
            ' it closes.
            Dim iShortCount As Integer = ibShortCount 'save ibShortCount
            Dim sScreenBV As String = smVALREREL80BookValue
            If imVALREREL10ImportMultipleFeesColumnNumber > 0 Then
                'change book value to hidden column
                smVALREREL80BookValue = "Face Value +/- Fee"
            End If
            qfunOpenAForm(Me, "VALREREL")
            smVALREREL80BookValue = sScreenBV
            ibShortCount = iShortCount 'so that short count count from the active screen is not replaced by the color screen load
            If alScreenGraph.Count > 0 Then
                alGraph = New ArrayList
                alGraph.AddRange(alScreenGraph)
            Else
                alGraph = New ArrayList
            End If
            smUSCchoice = sChoiceValue
            modsetVALRERELWorkingFileNames(smUSCchoice)
            imRVWidthReportNumber = 1
            'needs calling after value of sChoice is retrieved
            alModColorChangeFontsForTheseForms = New ArrayList
            alModColorChangeFontsForTheseForms.Add(ListView1)
            psubModColorSetFontSizes()
            ModForm.qsubMoveCursor(alMoveCursorArray)
            Me.Cursor = Cursors.Default
        Catch
        End Try
        ' The Catch swallows every error, so this reset always runs after the cross-app open.
        bmUSCcrossapp = False
    End Sub

    Private Sub DP1_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles DP1.CloseUp

        Dim sNewCalendarDate As String
        Me.Refresh()

        'If at least one row of data was in the listview then...
        If sWasDate <> "" Then
            If alReDoArray.Count > 0 Then
                sNewCalendarDate = ChangeToMDY(DP1.Value.ToShortDateString)
                ' Only year and month are compared, so a different day in the same month causes no
                ' rerun.
                If modDateYYMM(sWasDate) <> modDateYYMM(sNewCalendarDate) Then


                    ' bIAmLoaded is False while the month count goes back to 1, so handlers that
                    ' check it return early. It is True again before the rerun.
                    bIAmLoaded = False 'Set the CBFONTSIZE to 1
                    CBFontSize.Text = "1" '9/9/02
                    iSecondPeriodMonths = 0 'this is not working/commented out on 8/4/03

                    'Get rid of interest from previous calculations
                    alPass1Interest = New ArrayList

                    'Reset these values so that the screen works like normal
                    bIAmLoaded = True

                    'Get rid of the old data before you reload
                    alPastedArray = New ArrayList
                    alPastedArray.AddRange(alReDoArray)
                    alReDoArray = New ArrayList
                    bTheyPasted = False
                    Dim eee As New System.EventArgs
                    btnf6_Click(sender, eee)
                    bTheyPasted = True
                End If
            End If
        End If
    End Sub

    Private Sub btnSecondPass_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        bCalculatingInnerMonths = False 'added 5/16/2003, hope it doesn't break anything

        iPass1LoopCounter = 1
        imGraphPeriodInMonths = 0
        ' With one month or none, accumulation is off and the graph arrays keep a single slot, so
        ' only one F6 pass runs.
        If iSecondPeriodMonths > 1 Then
            bmGraphAccumulateData = True
            imGraphPeriodInMonths = iSecondPeriodMonths
            'a loop to the listview for every month in the loop is added
            ReDim imGraphMonthlyAmounts(imGraphPeriodInMonths)
            ReDim smGraphRowDescriptions(imGraphPeriodInMonths)
            'First month for graph is the month neeed for the first listview part
            smGraphRowDescriptions(1) = sCalcDate.Substring(6, 4) & "-" & sCalcDate.Substring(0, 2) & "-" & modFunGetAlphaMonth(sCalcDate)
        Else
            'turn off the accumulation until we add a seconnd row
            'this will prevent gridview_dopaint from being called
            bmGraphAccumulateData = False
            imGraphPeriodInMonths = 0
            'show graph flag in ps_Grid
            ReDim imGraphMonthlyAmounts(1)
            ReDim smGraphRowDescriptions(1)
        End If

        If iSecondPeriodMonths > 1 Then
            ' alinnermonths starts with the pass-1 interest rows and is emptied again after the
            ' loop.
            alinnermonths = New ArrayList
            alinnermonths.AddRange(alPass1Interest)
            Dim intI As Integer
            ' Pass 1 already covered the first month, so this reruns F6 once for each month from 2
            ' to iSecondPeriodMonths. With 3 months it runs twice, and only the run for month 3
            ' sets binnermonthsOkayToDisplayListView, so the list view is shown once at the end.
            For intI = 2 To iSecondPeriodMonths
                'add a print method for each inner month to alMethods
                iPass1LoopCounter = intI
                binnermonthsOkayToDisplayListView = False
                If intI = iSecondPeriodMonths Then binnermonthsOkayToDisplayListView = True
                bCalculatingInnerMonths = True
                iCalculatingInnerMonthNumber = intI
                bThisIsSecondPass = True
                'Added 02/12/03 to get rid of interest rows from previous pastes
                'but keep the original pasted data.  These interest rows should
                'show up when you redo it manually (not cause an exception error)
                alPastedArray = New ArrayList
                ' Each rerun takes the rows held in alReDoArray as alPastedArray and starts
                ' alReDoArray empty, so earlier interest rows are not pasted in again. bTheyPasted
                ' is False only during the F6 call and is True afterwards whatever it was before.
                alPastedArray.AddRange(alReDoArray)
                alReDoArray = New ArrayList
                bTheyPasted = False
                Dim eee As New System.EventArgs
                btnf6_Click(sender, eee)
                bTheyPasted = True
                bThisIsSecondPass = False
            Next intI
            bCalculatingInnerMonths = False 'moved up 10/28/2003

            alinnermonths = New ArrayList
            'for each section between new pars, two setups were created, one
            '  for last year, one for this year
            'If the calculation is to 12/31/2001, then the sThisYearQC is 2002
            'If the calculation date is to 6/30/2002, then the sLastYearQC is 2002
            binnermonthsOkayToDisplayListView = True
        Else
            bThisIsSecondPass = True
            'Added 02/12/03 to get rid of interest rows from previous pastes

            alPastedArray = New ArrayList
            ' Same hand-over as in the loop above, for a single pass.
            alPastedArray.AddRange(alReDoArray)
            alReDoArray = New ArrayList
            bTheyPasted = False
            Dim eee As New System.EventArgs
            btnf6_Click(sender, eee)
            bTheyPasted = True
            bThisIsSecondPass = False
        End If

        'clear the graph array
        'im facing this problem when open 54 then call in AIC to 12/31/2012
        'then open 81 from the View Analysis report from the percent/share allocation of the loan screen.
        alGraph = New ArrayList
    End Sub

    Private Sub LabelF8_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF8.VisibleChanged
        mmenuF8.Enabled = LabelF8.Visible
    End Sub

    Private Sub LabelF11_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF11.VisibleChanged
        mmenuF11.Enabled = LabelF11.Visible
    End Sub

    Private Sub CBFontSize_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBFontSize.SelectionChangeCommitted
        Try
            CBFontSize.DroppedDown = False
        Catch ex As Exception

        End Try

        psubCalculateMonths()
        CBFontSize.Text = CStr(iSecondPeriodMonths)
        CBFontSize.Refresh()
    End Sub

    Private Sub psubCalculateMonths()
        If bIAmLoaded = False Then Exit Sub
        Dim iSecondPeriodChoice As Integer
        Try
            iSecondPeriodChoice = CBFontSize.SelectedIndex
        Catch
            iSecondPeriodChoice = 1 'unreproduceable error
        End Try
        ' SelectedIndex is 0-based, so index 2 means 3 months. When no period was set yet and the
        ' first item, one month, is chosen, there is nothing to recalculate.
        If iSecondPeriodMonths = 0 And iSecondPeriodChoice = 0 Then Exit Sub
        iSecondPeriodChoice += 1
        iSecondPeriodMonths = iSecondPeriodChoice
        btnSecondPass_Click(New Button, New EventArgs)
    End Sub

    Private Sub RB1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB1.CheckedChanged
        If bIAmLoaded = False Then Exit Sub
    End Sub

    Private Sub RB8_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB8.CheckedChanged
        If bIAmLoaded = False Then Exit Sub

        Dim sMessageString As String = pfunModDocFASBIncludeFutureBegin()
        qsubOK(sMessageString & qfunPadForBiggerMsgBox(200), Trim(GroupBoxBeginDate.Text))
    End Sub

    Private Sub CBQuickCalcs_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBQuickCalcs.SelectionChangeCommitted
        If bIAmLoaded = False Then Exit Sub
        Try
            'Set default value
            Dim iPeriod As Integer
            Dim sYear, sMonth, sChooseText As String
            Dim iChoice As Integer
            Try
                iChoice = CBQuickCalcs.SelectedIndex
            Catch
                iChoice = 0
            End Try
            'Change them to the correct value based on selection
            sChooseText = CStr(CBQuickCalcs.Items(iChoice))
            iPeriod = 1
            ' Quick calc index to period length: 5 and 10 are year end (12 months), 1-4 and 6-9
            ' are quarters (3 months), and 12 runs from January to the month of smDate. Any other
            ' index ends up as one month starting at smDate's month in sThisYearQC, set by the
            ' Case Else of the last Select.
            Select Case iChoice
                Case 5, 10 'Year End
                    iPeriod = 12
                Case 1, 2, 3, 4, 6, 7, 8, 9
                    iPeriod = 3
                Case 12
                    ' With smDate "06/30/2012" this gives 6 months starting 01/01/2012.
                    iPeriod = CInt(smDate.Substring(0, 2))
                Case Else
                    iPeriod = 0
            End Select

            ' Indexes 1-5 use sThisYearQC and 6-10 use sLastYearQC. For example, index 7 starts on
            ' 04/01 of sLastYearQC for 3 months.
            Select Case iChoice
                Case 1, 2, 3, 4, 5
                    sYear = sThisYearQC
                Case 6, 7, 8, 9, 10
                    sYear = sLastYearQC
                Case 12
                    sYear = smDate.Substring(6, 4)
                Case Else
                    sYear = sThisYearQC
            End Select

            Select Case iChoice
                'First QTR       SECOND QTR       THIRD QTR         FOURTH QTR       YEAR END
                '1, 6             2, 7              3, 8              4, 9            5, 10
                '1/1/00          4/1/00           7/1/00            10/1/00          12/31/00
                'This Year       This Year        this year         this year         this year
                'Last Year       Last Year        Last Year         Last Year         Last Year
                Case 1, 5, 6, 10 'first qtr
                    sMonth = "01"
                Case 2, 7
                    sMonth = "04"
                Case 3, 8
                    sMonth = "07"
                Case 4, 9
                    sMonth = "10"
                Case 12
                    sMonth = "01"
                Case Else
                    iPeriod = 1
                    sMonth = smDate.Substring(0, 2)
            End Select
            Try
                'set the date on the Calendar Control
                DP1.Value = modGetDate(sMonth & "/" & "01" & "/" & sYear, True)
                'run the SelectedIndexChanged event because that's where the listview is loaded
                Dim eee As New System.EventArgs
                ' CloseUp reruns only when rows exist and the new month or year differs from
                ' sWasDate, so choosing the month already shown leaves the list as it is before
                ' the month count is applied.
                DP1_CloseUp(New DateTimePicker, eee)
                'Get the new value of iPeriod based on the value entered
                CBFontSize.Text = CStr(iPeriod)
                If iPeriod > 0 Then
                    Dim ee As New System.EventArgs
                    ' psubCalculateMonths takes the months from CBFontSize.SelectedIndex + 1, not
                    ' from the Text just set.
                    CBFontSize_SelectionChangeCommitted(New System.Windows.Forms.ComboBox, ee)
                    If iPeriod = 1 Then CBFontSize.Text = "1" '10/05/2005 zero invalid font # causes error
                End If
                CBQuickCalcs.Text = sChooseText
            Catch
            End Try
        Catch
        End Try
    End Sub

    Private Sub CalculateOneBond_Click(sender As Object, e As EventArgs)

        'cloned from ViewAnalysisReport click event.
        Dim sCurrentForm As String = smUSCchoice

        ' Same open as the double-click, but bmUSCcrossapp stays False and no record is unpacked
        ' first. It opens as screen 81 with cost basis or 54 without, then restores this screen's
        ' choice.
        If bmUseCostBasis = True Then
            smUSCchoice = "81"
        Else
            smUSCchoice = "54"
        End If
        modsetVALRERELWorkingFileNames(smUSCchoice)
        bmUSCcrossapp = False
        Dim alScreenGraph As New ArrayList
        If alGraph.Count > 0 Then
            alScreenGraph.AddRange(alGraph)
            alGraph = New ArrayList
        End If
        Dim iShortCount As Integer = ibShortCount 'save ibShortCount
        qfunOpenAForm(Me, "VALREREL")
        ibShortCount = iShortCount 'so that short count from the active screen is not replaced by the color screen load
        If alScreenGraph.Count > 0 Then
            alGraph = New ArrayList
            alGraph.AddRange(alScreenGraph)
        Else
            alGraph = New ArrayList
        End If
        smUSCchoice = sCurrentForm
        modsetVALRERELWorkingFileNames(smUSCchoice)
        imRVWidthReportNumber = 1
        'needs calling after value of sChoice is retrieved
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
        bmUSCcrossapp = False
    End Sub

    Private Sub Label1_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label1.VisibleChanged
        ' These menu items are enabled only while Label1 is visible.
        mMenuF2.Enabled = Label1.Visible
        mmenuF11.Enabled = Label1.Visible
        mMenuNETReport.Enabled = Label1.Visible
        mMenuNETReport2.Enabled = Label1.Visible
        mMenuF3.Enabled = Label1.Visible
        mMenuFP.Enabled = Label1.Visible
        mMenuEltaLioDetail.Enabled = Label1.Visible
        mMenuEltaLioTotalsOnly.Enabled = Label1.Visible
    End Sub

    Private Sub FormVALREREL80_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        alFASBOtherKey = New ArrayList
        alFASBOtherData = New ArrayList
    End Sub

    Private Sub CBReconDisplay_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBReconDisplay.CheckedChanged
        If bIAmLoaded = False Then Exit Sub
        ' The message is not shown for the VALREREL82 variant.
        If bmVALREREL80isVALREREL82 Then Exit Sub
        Dim sMessage As String = smFeed &
                "The next time loans are imported, the system will"
        ' The setting applies to the next import, not to the rows already shown.
        If CBReconDisplay.Checked = False Then sMessage &= " not"
        sMessage &= " display Excel reconciliation rows for the reporting period for each loan." & smFeed & smFeed &
"Recon Total rows for column F are always displayed." & smFeed & smFeed &
"Note:  When importing all fees, recon amounts for records and Totals will not be displayed." & smFeed & smFeed
        qsubOK(sMessage, "Excel reconciliation rows")
    End Sub

End Class
