Partial Public Class FormVALREREL84ELTALIO
    Inherits RENLAVO.MasterForm

    Private sCalculateMultipleMonthsErrorMesssages As String
    Private bCancelMultipleMonths As Boolean
    Private bCalculatingInnerMonths As Boolean
    Private iCalculatingInnerMonthNumber As Integer
    ''' <summary>
    ''' For a multi-month run this list starts with the first pass's interest, and it is emptied
    ''' when the loop ends.
    ''' </summary>
    Private alinnermonths As System.Collections.ArrayList

    'needed for quick calcs on Histories & Split Bonds last year
    'loan elements


    Private Sub ListView1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick

        'user wants to add cost basis-now changed this
        qsubGetListViewIndex(ListView1)

        Dim index As Integer = qIndex
        Try
            Dim sID As String = alIDindex(index)

            ' Heading, group and placeholder rows have no record behind them, so a double-click on
            ' them does nothing.
            If sID = "RH" Or sID = "Group" Or sID = "No" Then
                Exit Sub
            End If
            Try
                ' The row holds a record ID as text; converting it to an integer gives the
                ' record's position in almRecords. Text that is not a number throws and ends the
                ' handler.
                index = alIDindex(index) 'always the same order as records array list
            Catch
                Exit Sub
            End Try

        Catch
            Exit Sub
        End Try

        If index >= 0 AndAlso index < almRecords.Count Then

            Dim sFIFOtemp As String = ModDocVALREREL.smUSCchoice
            Dim altempGraph As New System.Collections.ArrayList
            Try
                modUnpack(almRecords.Item(index))
                Dim sSaleDate As String = sWasDate.Substring(6, 4)
                Dim sOriginalIssueDate As String = sParAmortizeThruDate.Substring(6, 4)
                Dim sCalcDate As String = smDate.Substring(6, 4)
                sFIFOtemp = ModDocVALREREL.smUSCchoice
                Select Case sFIFOtemp
                    Case "84"
                        ' Without cost basis, an 84 record does not open the detail screen.
                        If bmUseCostBasis = True Or sFIFOtemp = "80" Then
                            ' These field moves are done before the choice is switched to 83, so
                            ' the detail screen reads an 84 record in 83 layout.
                            samRecord(22) = samRecord(52) 'move cost basis to face value
                            samRecord(16) = samRecord(34) 'accrued int/div and proceeds plug for Red sales of Premium Bonds
                            samRecord(1) = samRecord(40) 'eltalio interest income
                            samRecord(29) = samRecord(33)  'cash received from sale
                            ModDocVALREREL.smUSCchoice = "83"
                        Else
                            Exit Sub
                        End If
                End Select


                modsetVALRERELWorkingFileNames(ModDocVALREREL.smUSCchoice)
                ModDocVALREREL.bmUSCcrossapp = True      '03/24/2020 for RVW widths for 10 column imports with 84 report
                ' The detail screen starts with an empty graph list, and the rows saved here are
                ' put back when it closes.
                altempGraph = New System.Collections.ArrayList
                If alGraph.Count > 0 Then
                    altempGraph.AddRange(alGraph)
                    alGraph = New System.Collections.ArrayList
                End If
                Dim ibShortcountTemp As Integer

                ' The book value label is replaced only while the detail screen is open and is
                ' restored at once after it closes.
                Dim s80BookValue As String = smVALREREL80BookValue '4/2020 for using face value to aggregate VALREREL87 report
                If ModDocVALREREL.imVALREREL10ImportMultipleFeesColumnNumber > 0 Then
                    smVALREREL80BookValue = "Face Value +/- Fee"
                End If

                ibShortcountTemp = ibShortCount
                qfunOpenAForm(Me, "VALREREL")
                smVALREREL80BookValue = s80BookValue
                ibShortCount = ibShortcountTemp
                If altempGraph.Count > 0 Then
                    alGraph = New System.Collections.ArrayList
                    alGraph.AddRange(altempGraph)
                Else
                    alGraph = New System.Collections.ArrayList
                End If
                ' The 84 choice and its working file names must be restored before the list view
                ' fonts are reset, or this screen keeps running as 83.
                ModDocVALREREL.smUSCchoice = sFIFOtemp
                ModDocVALREREL.modsetVALRERELWorkingFileNames(ModDocVALREREL.smUSCchoice)
                imRVWidthReportNumber = 1 'reset list views
                alModColorChangeFontsForTheseForms = New System.Collections.ArrayList 'sets font default
                'Changing ListView1 back to Listview from ListView2-otherwise wrong Listview is recorded
                alModColorChangeFontsForTheseForms.Add(ListView1)
                psubModColorSetFontSizes()

                ModForm.qsubMoveCursor(alMoveCursorArray)

                Me.Cursor = Cursors.Default

            Catch
                If altempGraph.Count > 0 Then
                    alGraph = New System.Collections.ArrayList
                    alGraph.AddRange(altempGraph)
                End If
                If ModDocVALREREL.smUSCchoice <> sFIFOtemp Then
                    ModDocVALREREL.smUSCchoice = sFIFOtemp
                    ModDocVALREREL.modsetVALRERELWorkingFileNames(ModDocVALREREL.smUSCchoice)
                End If
            End Try
            ' The outer Catch swallows all errors, so this reset also runs when the detail
            ' calculation fails.
            ModDocVALREREL.bmUSCcrossapp = False
        End If
    End Sub

    Private Sub DP1_CloseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DP1.CloseUp
        Me.Refresh()
        'wasdate is not updated by the first pass on a multiple month calculator, the input window only


        If sWasDate = "" OrElse alReDoArray.Count = 0 Then
            Exit Sub
        End If

        'Changing month
        Dim sCalcDate As String = ChangeToMDY(DP1.Value.ToShortDateString)
        ' Only a change of year or month recalculates; a new day in the same month keeps the
        ' current results.
        If (modDateYYMM(sWasDate) <> modDateYYMM(sCalcDate)) Then

            'If changing 1 only to something else then 1-its the same month-sold may be 0

            bIAmLoaded = False 'prevents (call)ing the DP1 event sub again
            CBFontSize.Text = "1"
            iSecondPeriodMonths = 0
            'this var has to be initialized for each call
            alPass1Interest = New System.Collections.ArrayList '03/27/2020 this is interest on the first pass on Multiple months calculation

            bIAmLoaded = True
            ' The last run's results become the input of this run, and alReDoArray is emptied so
            ' btnf6_Click can fill it again.
            alPastedArray = New System.Collections.ArrayList 'this var has to be initialized for each call
            alPastedArray.AddRange(alReDoArray)
            alReDoArray = New System.Collections.ArrayList
            bTheyPasted = False
            Dim eAsEvent As New System.EventArgs

            btnf6_Click(sender, eAsEvent)
            bTheyPasted = True
        End If
    End Sub

    ''' <summary>
    ''' This runs months 1 to iSecondPeriodMonths through btnf6_Click, one call per month. A count
    ''' of 0 or 1 takes the single-pass branch.
    ''' </summary>
    Private Sub btnSecondPass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim sSaleDate As String = sCalcDate
        Dim iNumberOfMonths As Integer = iSecondPeriodMonths


        bCalculatingInnerMonths = False

        iPass1LoopCounter = 1

        imGraphPeriodInMonths = 0
        If iSecondPeriodMonths > 1 Then
            bmGraphAccumulateData = True
            imGraphPeriodInMonths = iSecondPeriodMonths
            ' ReDim(N) gives indices 0 to N, and month rows use 1 to N. Row 1 is named from the
            ' MM/DD/YYYY calc date, as year, month number, then month name.
            ReDim imGraphMonthlyAmounts(imGraphPeriodInMonths)

            ReDim smGraphRowDescriptions(imGraphPeriodInMonths)
            smGraphRowDescriptions(1) = sCalcDate.Substring(6, 4) & "-" & sCalcDate.Substring(0, 2) & "-" & modFunGetAlphaMonth(sCalcDate)
        Else
            bmGraphAccumulateData = False
            imGraphPeriodInMonths = 0
            ReDim imGraphMonthlyAmounts(1)
            ReDim smGraphRowDescriptions(1)
        End If


        If iSecondPeriodMonths > 1 Then
            sCalculateMultipleMonthsErrorMesssages = ""
            bCancelMultipleMonths = False
            alinnermonths = New System.Collections.ArrayList
            alinnermonths.AddRange(alPass1Interest)
            Dim iankcounter As Integer = 0
            ' Month 1 comes from the first pass, whose interest is already in alinnermonths, so
            ' the loop starts at month 2.
            For iankcounter = 2 To iSecondPeriodMonths
                iPass1LoopCounter = iankcounter
                binnermonthsOkayToDisplayListView = False
                ' Only the last month fills the list view, so a run of N months draws the list
                ' once, not N times.
                If iankcounter = iSecondPeriodMonths Then
                    binnermonthsOkayToDisplayListView = True
                End If
                bCalculatingInnerMonths = True
                iCalculatingInnerMonthNumber = iankcounter

                bThisIsSecondPass = True
                alPastedArray = New System.Collections.ArrayList 'this var has to be initialized for each call
                alPastedArray.AddRange(alReDoArray)
                alReDoArray = New System.Collections.ArrayList
                bTheyPasted = False
                Dim eAsEvent As New System.EventArgs

                btnf6_Click(sender, eAsEvent)

                bTheyPasted = True
                bThisIsSecondPass = False
                ' Cancel is checked after each month and then cleared, so the next run starts
                ' uncancelled.
                If bCancelMultipleMonths = True Then
                    bCancelMultipleMonths = False
                    Exit For
                End If
            Next iankcounter
            bCalculatingInnerMonths = False
            alinnermonths = New System.Collections.ArrayList
            binnermonthsOkayToDisplayListView = True
        Else
            bThisIsSecondPass = True
            alPastedArray = New System.Collections.ArrayList 'this var has to be initialized for each call
            alPastedArray.AddRange(alReDoArray)
            alReDoArray = New System.Collections.ArrayList
            bTheyPasted = False
            Dim eAsEvent As New System.EventArgs

            btnf6_Click(sender, eAsEvent)
            bTheyPasted = True
            bThisIsSecondPass = False

        End If
        'Note: cannot send bond income numbers from 1st to 2nd month on multiple month calculator,
        'because the modExcelformulas constants are only public in one run. Will have to stack several months
        '(records) worth of 1st month bond calcs and then tally them when distributing to RVW reports sent to Excel.

        ModListView.alGraph = New System.Collections.ArrayList
    End Sub

    Private Sub LabelF8_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF8.VisibleChanged
        mmenuF8.Enabled = LabelF8.Visible
    End Sub

    Private Sub LabelF11_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF11.VisibleChanged
        mmenuF11.Enabled = LabelF11.Visible
    End Sub

    Private Sub CBFontSize_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBFontSize.SelectionChangeCommitted

        Try
            CBFontSize.DroppedDown = False
        Catch ex As Exception

        End Try

        psubCalculateMonths()
        ' The combo shows the month count actually run, not the item text.
        If iSecondPeriodMonths = 0 Then CBFontSize.Text = "1" Else CBFontSize.Text = iSecondPeriodMonths
        CBFontSize.Refresh()
    End Sub
    ''' <summary>
    ''' SelectedIndex counts from 0, so the month count is the index plus 1: the third item, index
    ''' 2, gives 3 months. An index of -1 gives 0, which runs a single pass.
    ''' </summary>
    Private Sub psubCalculateMonths()
        'This page is designed to loop over the months "iSecondPeriodMonths"
        'and not to loop daily monthly between records
        'Set the first month by setting SaleDate=AmortizeThruDate(aligned in this form)
        'The work done on this page is the same work done between two
        'successive records/months/years/days i.e. "F6"
        If bIAmLoaded = False Then Exit Sub
        Dim iItemIndex As Integer
        Try
            iItemIndex = CBFontSize.SelectedIndex
        Catch
            iItemIndex = 1
        End Try
        ' A first item chosen before any months were calculated needs no run.
        If iSecondPeriodMonths = 0 And iItemIndex = 0 Then Exit Sub
        iItemIndex += 1
        iSecondPeriodMonths = iItemIndex

        Dim e As New System.EventArgs
        Dim sender As New Button
        btnSecondPass_Click(sender, e)
    End Sub

    ' since we changed where to look to see if they are clicked
    Private Sub RB1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB1.CheckedChanged
        If bIAmLoaded = False Then Exit Sub
    End Sub

    Private Sub RB8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB8.CheckedChanged
        If bIAmLoaded = False Then Exit Sub
        Dim smsg As String = ModDocVALREREL.pfunModDocFASBIncludeFutureBegin
        qsubOK(smsg & qfunPadForBiggerMsgBox(200), Trim(GroupBoxBeginDate.Text))
    End Sub

    Private Sub CBQuickCalcs_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBQuickCalcs.SelectionChangeCommitted
        If bIAmLoaded = False Then Exit Sub
        Try
            Dim iQuickCalc As Integer
            Try
                iQuickCalc = CBQuickCalcs.SelectedIndex
            Catch
                iQuickCalc = 0
            End Try
            Dim sQuickCalcText As String = CBQuickCalcs.Items(iQuickCalc)
            'code executes once per report-one month only
            Dim iMonths As Integer = 1
            ' Items 5 and 10 are whole years, 1 to 4 and 6 to 9 are quarters, and 12 runs from
            ' January up to the current month, so month 06 gives 6 months. Any other item gets 0
            ' here and then 1 month at the current month below.
            Select Case iQuickCalc
                Case 5, 10
                    iMonths = 12
                Case 1, 2, 3, 4, 6, 7, 8, 9
                    iMonths = 3
                Case 12 'PSA quarterly
                    iMonths = CInt(smDate.Substring(0, 2))
                Case Else
                    iMonths = 0
            End Select

            Dim sYear As String
            ' Items 1 to 5 use this year, 6 to 10 use last year, and 12 uses the year of smDate.
            Select Case iQuickCalc
                Case 1 To 5 'years 1,2,3,4,5 of common stock-totals added and note written
                    sYear = sThisYearQC
                Case 6 To 10
                    sYear = sLastYearQC
                Case 12
                    sYear = smDate.Substring(6, 4)
                Case Else
                    'must be counting by months =31 sold this month
                    sYear = sThisYearQC
            End Select

            Dim sCalcDate As String
            'calc dates can be months or years
            Select Case iQuickCalc
                ' Quarter starts run 01, 04, 07, 10. Items 1 and 6 are the first quarter and 5 and
                ' 10 the full year, so all four start in January.
                Case 1, 5, 6, 10 '2 years of Jan 1 yearly = common stock
                    sCalcDate = "01"
                Case 2, 7
                    sCalcDate = "04"
                Case 3, 8
                    sCalcDate = "07"
                Case 4, 9
                    sCalcDate = "10"
                Case 12
                    sCalcDate = "01"
                Case Else
                    iMonths = 1
                    sCalcDate = smDate.Substring(0, 2)
            End Select
            Try
                ' Setting Value does not raise CloseUp, so the handler is called directly to move
                ' the start month.
                DP1.Value = modGetDate(sCalcDate & "/01/" & sYear, True)
                Dim oInstanceX As New DateTimePicker
                Dim eX As New System.EventArgs
                DP1_CloseUp(oInstanceX, eX)
                '2nd step of quickcalc - sometimes

                CBFontSize.Text = iMonths
                If iMonths > 0 Then
                    Dim eY As New System.EventArgs
                    Dim oInstanceY As New ComboBox

                    CBFontSize_SelectionChangeCommitted(oInstanceY, eY) 'calculate once
                    If iMonths = 1 Then CBFontSize.Text = "1"

                End If
                CBQuickCalcs.Text = sQuickCalcText
            Catch
            End Try

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Only cost-basis users can calculate one record. It runs as 83 and then restores the 84
    ''' choice, files, graph list and list view fonts.
    ''' </summary>
    Private Sub CalculateOneBond_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sFIFOtemp As String = ModDocVALREREL.smUSCchoice

        'user can only calculate 84 records if using cost basis
        If bmUseCostBasis = True Then
            ModDocVALREREL.smUSCchoice = "83"
            modsetVALRERELWorkingFileNames(ModDocVALREREL.smUSCchoice)
            ModDocVALREREL.bmUSCcrossapp = False
            Dim altempGraph As New System.Collections.ArrayList
            If alGraph.Count > 0 Then

                altempGraph.AddRange(alGraph)
                alGraph = New System.Collections.ArrayList
            End If
            ' The detail screen can change ibShortCount, so the value is kept across it.
            Dim ibShortcountTemp As Integer = ibShortCount
            qfunOpenAForm(Me, "VALREREL")
            ibShortCount = ibShortcountTemp
            If altempGraph.Count > 0 Then
                alGraph = New System.Collections.ArrayList
                alGraph.AddRange(altempGraph)
            Else
                alGraph = New System.Collections.ArrayList
            End If
            ModDocVALREREL.smUSCchoice = sFIFOtemp
            modsetVALRERELWorkingFileNames(ModDocVALREREL.smUSCchoice)
            imRVWidthReportNumber = 1 'reset list views
            alModColorChangeFontsForTheseForms = New System.Collections.ArrayList 'sets font default
            'Changing ListView1 back to Listview from ListView2-otherwise wrong Listview is recorded
            alModColorChangeFontsForTheseForms.Add(ListView1)
            psubModColorSetFontSizes()
            ModForm.qsubMoveCursor(alMoveCursorArray)
            Me.Cursor = Cursors.Default
            ModDocVALREREL.bmUSCcrossapp = False
        End If
    End Sub

    ''' <summary>
    ''' Report and calculation menus follow Label1, so they are usable only while it is shown.
    ''' </summary>
    Private Sub Label1_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label1.VisibleChanged
        mMenuF2.Enabled = Label1.Visible
        mmenuF11.Enabled = Label1.Visible
        mMenuNETReport.Enabled = Label1.Visible
        mMenuNETReport2.Enabled = Label1.Visible
        mMenuF3.Enabled = Label1.Visible
        mMenuFP.Enabled = Label1.Visible
        mMenuEltaLioDetail.Enabled = Label1.Visible
        mMenuEltaLioTotalsOnly.Enabled = Label1.Visible
    End Sub

    ''' <summary>
    ''' The FASB lists are shared, so they are emptied on close. An error while closing the Excel
    ''' variables is ignored so the form can still close.
    ''' </summary>
    Private Sub FormVALREREL84ELTALIO_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        alFASBOtherKey = New System.Collections.ArrayList
        alFASBOtherData = New System.Collections.ArrayList
        Try
            modExcelCloseVariables()
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' This only warns. The setting takes effect at the next loan import, and no warning is given
    ''' in VALREREL82 mode.
    ''' </summary>
    Private Sub CBReconDisplay_CheckedChanged(sender As Object, e As EventArgs) Handles CBReconDisplay.CheckedChanged
        If bIAmLoaded = False Then Exit Sub
        If ModFASBClients.bmVALREREL80isVALREREL82 = True Then Exit Sub
        Dim sWarning As String = smFeed
        sWarning = sWarning & "The next time loans are imported, the system will"
        If Not CBReconDisplay.Checked Then
            sWarning = sWarning & " not"
        End If
        sWarning = sWarning & " display Excel reconciliation rows for the reporting period for each loan." & smFeed
        sWarning = sWarning & smFeed
        sWarning = sWarning & "Recon Total rows are always displayed." & smFeed
        sWarning = sWarning & smFeed
        sWarning = sWarning & "Note:  When importing all fees, recon amounts for records and Totals will not be displayed." & smFeed
        sWarning = sWarning & smFeed
        qsubOK(sWarning, "Excel reconciliation rows")
    End Sub

End Class
