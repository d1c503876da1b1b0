' Handles the form's quick-calculation and option controls. A double-clicked list row or the
' one-bond command opens a record in another VALREREL screen. The date picker, month-count combo
' and quick-calc combo rerun the calculation through btnf6_Click. Shared state such as
' smUSCchoice, the working file names, alGraph and ibShortCount is saved before each nested screen
' or pass and restored afterwards, so the switch must happen before qfunOpenAForm and the restore
' after it. Each rerun moves alReDoArray into alPastedArray and holds bTheyPasted False around
' btnf6_Click.
Imports System.Data.OleDb

Partial Public Class FormVALREREL84
    Inherits MasterForm
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Error text collected during a multi-month run; it is reset to empty each time a run of more
    ''' than one month starts.
    ''' </summary>
    Dim sCalculateMultipleMonthsErrorMesssages As String
    ''' <summary>
    ''' Checked after each inner month; when it is True the month loop stops and the flag is cleared
    ''' for the next run.
    ''' </summary>
    Dim bCancelMultipleMonths As Boolean
    ''' <summary>
    ''' True only while months 2 through N of a multi-month run are being calculated, and False
    ''' before and after the loop.
    ''' </summary>
    Dim bCalculatingInnerMonths As Boolean
    ''' <summary>
    ''' Number of the inner month currently being calculated, from 2 up to iSecondPeriodMonths.
    ''' </summary>
    Dim iCalculatingInnerMonthNumber As Integer
    ''' <summary>
    ''' Seeded with the first-pass interest rows before the inner-month loop and emptied once the
    ''' loop ends.
    ''' </summary>
    Dim alinnermonths As ArrayList

    ''' <summary>
    ''' Maps the clicked row through alIDindex to a position in almRecords. Header, group and "No"
    ''' rows, non-numeric entries and out-of-range positions all leave without doing anything.
    ''' </summary>
    Private Sub ListView1_DoubleClick(sender As Object, e As EventArgs) Handles ListView1.DoubleClick
        Dim iaa As Integer
        qsubGetListViewIndex(ListView1)
        iaa = qIndex
        Dim sa As String = ""
        Try
            sa = alIDindex(iaa) & ""
            If sa = "RH" Or sa = "Group" Or sa = "No" Then
                Exit Sub
            Else
                Try
                    iaa = CInt(alIDindex(iaa))
                Catch
                    Exit Sub
                End Try
            End If
        Catch
            Exit Sub
        End Try
        ' With 10 records, positions 0 through 9 proceed and 10 exits.
        If iaa >= 0 AndAlso iaa < almRecords.Count Then
        Else
            Exit Sub
        End If
        Dim saa As String
        Dim sSaveSmValrerelChoice As String = smUSCchoice
        Dim alSaveGraph As New ArrayList
        Try
            saa = CStr(almRecords(iaa))
            modUnpack(saa)
            ' Dates are held as MM/DD/YYYY, so Substring(6, 4) yields the four-digit year.
            Dim sDatePurchased As String = sWasDate.Substring(6, 4)
            Dim sDateSold As String = sParAmortizeThruDate.Substring(6, 4)
            Dim sCurrYear As String = smDate.Substring(6, 4)
            sSaveSmValrerelChoice = smUSCchoice
            ' Under choice "84", a double-click acts only in cost-basis mode. It copies the
            ' cost-basis fields into the slots the "83" screen reads, then switches to "83".
            ' Otherwise nothing opens.
            Select Case sSaveSmValrerelChoice
                Case "84"
                    If bmUseCostBasis = True Or sSaveSmValrerelChoice = "80" Then
                        samRecord(22) = samRecord(52)       '* face value - cost basis is in 52
                        samRecord(16) = samRecord(34)       '* FV MktDisc
                        samRecord(1) = samRecord(40)       '* Int Pd
                        samRecord(29) = samRecord(33)       '* purch disc
                        smUSCchoice = "83"
                    Else
                        Exit Sub
                    End If
            End Select

            ' Working file names must match the switched choice before the nested screen opens.
            modsetVALRERELWorkingFileNames(smUSCchoice)
            bmUSCcrossapp = True
            ' The current graph is set aside and emptied so the nested screen starts with none; it
            ' is put back once that screen returns.
            alSaveGraph = New ArrayList
            If alGraph.Count > 0 Then
                alSaveGraph.AddRange(alGraph)
                alGraph = New ArrayList
            End If
            Dim iSaveShortCount As Integer = ibShortCount
            Dim sSaveBookValue As String = smVALREREL80BookValue
            ' When a multiple-fees column was imported, the book-value label is changed only for
            ' the nested screen and restored right after it.
            If imVALREREL10ImportMultipleFeesColumnNumber > 0 Then
                smVALREREL80BookValue = "Face Value +/- Fee"
            End If
            qfunOpenAForm(Me, "VALREREL")
            smVALREREL80BookValue = sSaveBookValue
            ibShortCount = iSaveShortCount
            If alSaveGraph.Count > 0 Then
                alGraph = New ArrayList
                alGraph.AddRange(alSaveGraph)
            Else
                alGraph = New ArrayList
            End If
            smUSCchoice = sSaveSmValrerelChoice
            modsetVALRERELWorkingFileNames(smUSCchoice)
            imRVWidthReportNumber = 1
            alModColorChangeFontsForTheseForms = New ArrayList
            alModColorChangeFontsForTheseForms.Add(ListView1)
            psubModColorSetFontSizes()
            '** DO NOT SET THIS.WindowState = FormWindowState.Maximized - the
            '**     menus will blow-up
            '*  Sets the screen to previous selected record
            ModForm.qsubMoveCursor(alMoveCursorArray)
            Cursor = Cursors.Default
        Catch ex As Exception
            ' On any failure the saved graph and the original choice and file names are restored,
            ' so the form keeps working with its own records.
            If alSaveGraph.Count > 0 Then
                alGraph = New ArrayList
                alGraph.AddRange(alSaveGraph)
            End If
            If smUSCchoice <> sSaveSmValrerelChoice Then
                smUSCchoice = sSaveSmValrerelChoice
                modsetVALRERELWorkingFileNames(smUSCchoice)
            End If
        End Try
        ' The cross-app flag is cleared on both the success and the failure path.
        bmUSCcrossapp = False
    End Sub
    ''' <summary>
    ''' Reruns the calculation only when a base date exists, redo data is present and the picked
    ''' month differs from the current one. For example, 03/15/2024 and 03/31/2024 share a month, so
    ''' nothing happens.
    ''' </summary>
    Private Sub DP1_CloseUp(sender As Object, e As EventArgs) Handles DP1.CloseUp
        Dim sa As String
        Refresh()
        If sWasDate = "" Then
            Exit Sub
        Else
            If alReDoArray.Count > 0 Then
            Else
                Exit Sub
            End If
        End If
        sa = ChangeToMDY(DP1.Value.ToShortDateString)
        '*** RedoCalcsBasedOn
        If modDateYYMM(sWasDate) = modDateYYMM(sa) Then
            '* leave is copied  in nothing happens.
            Exit Sub
        Else
            ' bIAmLoaded is lowered while the month count is reset to 1, so handlers that test it
            ' skip recalculating during the reset.
            bIAmLoaded = False
            CBFontSize.Text = "1"
            iSecondPeriodMonths = 0
            alPass1Interest = New ArrayList
            bIAmLoaded = True
            '* set these up in funopencform
            alPastedArray = New ArrayList
            alPastedArray.AddRange(alReDoArray)
            alReDoArray = New ArrayList
            bTheyPasted = False
            Dim e2 As New System.EventArgs
            btnf6_Click(sender, e2)
            bTheyPasted = True
        End If
    End Sub
    ''' <summary>
    ''' Runs the first month, or months 2 through N of a multi-month period. For N = 3 the loop runs
    ''' months 2 and 3, and only month 3 sets binnermonthsOkayToDisplayListView so the list view
    ''' refreshes once.
    ''' </summary>
    Private Sub btnSecondPass_Click(sender As Object, e As EventArgs)
        '** used for both first period and inner months
        bCalculatingInnerMonths = False
        iPass1LoopCounter = 1 ' test
        imGraphPeriodInMonths = 0
        '*** graph SetUp for CalculateMultipleMonths
        If iSecondPeriodMonths > 1 Then
            bmGraphAccumulateData = True
            imGraphPeriodInMonths = iSecondPeriodMonths
            ' ReDim(n) gives indexes 0 to n, so monthly slots 1 to n are available. Row 1 is
            ' labelled from sCalcDate as year, month number and alpha month.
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
            alinnermonths = New ArrayList
            '*    inner months collects the data for the graph.
            alinnermonths.AddRange(alPass1Interest)
            '*** avoids the reverse loop from occurring during inner montsh
            '*** use this becuz pfuncalc...  resets these during calc from csubadjpriorpereiod
            Dim iLoopCounter As Integer = 0
            ' Each inner month repeats the same redo-to-pasted handoff before calling btnf6_Click.
            For iLoopCounter = 2 To iSecondPeriodMonths
                iPass1LoopCounter = iLoopCounter
                binnermonthsOkayToDisplayListView = False
                If iLoopCounter = iSecondPeriodMonths Then
                    binnermonthsOkayToDisplayListView = True
                End If
                bCalculatingInnerMonths = True ' test
                iCalculatingInnerMonthNumber = iLoopCounter
                bThisIsSecondPass = True
                alPastedArray = New ArrayList
                alPastedArray.AddRange(alReDoArray)
                alReDoArray = New ArrayList
                bTheyPasted = False
                Dim e2 As New System.EventArgs
                btnf6_Click(sender, e2)
                bTheyPasted = True
                bThisIsSecondPass = False
                If bCancelMultipleMonths = True Then
                    bCancelMultipleMonths = False
                    Exit For
                End If
            Next iLoopCounter
            bCalculatingInnerMonths = False
            alinnermonths = New ArrayList
            binnermonthsOkayToDisplayListView = True
        Else
            bThisIsSecondPass = True
            alPastedArray = New ArrayList
            alPastedArray.AddRange(alReDoArray)
            alReDoArray = New ArrayList
            bTheyPasted = False ' avoid putting anything into recalc array
            Dim e2 As New System.EventArgs
            btnf6_Click(sender, e2)
            bTheyPasted = True
            bThisIsSecondPass = False
        End If
        ' The accumulated graph is discarded after every pass.
        alGraph = New ArrayList
    End Sub
    ''' <summary>
    ''' Each F-key menu item is enabled exactly while its label is visible.
    ''' </summary>
    Private Sub LabelF8_VisibleChanged(sender As Object, e As EventArgs) Handles LabelF8.VisibleChanged
        mmenuF8.Enabled = LabelF8.Visible
    End Sub
    Private Sub LabelF11_VisibleChanged(sender As Object, e As EventArgs) Handles LabelF11.VisibleChanged
        mmenuF11.Enabled = LabelF11.Visible
    End Sub
    ''' <summary>
    ''' Closes the dropdown before recalculating, then shows the month count in the combo, using "1"
    ''' when the count is zero.
    ''' </summary>
    Private Sub CBFontSize_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles CBFontSize.SelectionChangeCommitted
        '* also avoids a getting double call...  because as you tab out of the form, form_closing is called
        '*   avoid this - otherwise, you cannot tab out of this box if the data is not all filled out right.
        Try
            CBFontSize.DroppedDown = False
        Catch exCBFontSize_SelectionChangeCommitted As Exception
        End Try

        If bIAmLoaded = True Then
            psubCalculateMonths()
        End If
        If iSecondPeriodMonths = 0 Then CBFontSize.Text = "1" Else CBFontSize.Text = iSecondPeriodMonths
        CBFontSize.Refresh()
    End Sub
    ''' <summary>
    ''' SelectedIndex is zero-based, so one is added: index 2 gives 3 months. With no selection (-1)
    ''' the count becomes 0 and a single pass runs.
    ''' </summary>
    Private Sub psubCalculateMonths()
        Dim ia As Integer
        Dim e2 As EventArgs
        If bIAmLoaded = True Then
        Else
            Exit Sub
        End If
        Try
            ia = CBFontSize.SelectedIndex
        Catch
            ia = 1
        End Try
        ' Picking the first item when no month count is set yet triggers no recalculation.
        If iSecondPeriodMonths = 0 And ia = 0 Then
            Exit Sub
        End If
        ia += 1
        iSecondPeriodMonths = ia
        e2 = New System.EventArgs
        btnSecondPass_Click(New Button, e2)
    End Sub
    Private Sub RB1_CheckedChanged(sender As Object, e As EventArgs) Handles RB1.CheckedChanged
        If bIAmLoaded = True Then
        Else
            Exit Sub
        End If
    End Sub
    Private Sub RB8_CheckedChanged(sender As Object, e As EventArgs) Handles RB8.CheckedChanged
        If bIAmLoaded = True Then
            Dim saReportBeginDisclaimer As String = pfunModDocFASBIncludeFutureBegin()
            qsubOK(saReportBeginDisclaimer & qfunPadForBiggerMsgBox(200), Trim(GroupBoxBeginDate.Text))
        End If
    End Sub
    Private Sub CBQuickCalcs_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles CBQuickCalcs.SelectionChangeCommitted
        If bIAmLoaded = True Then
            Try
                Dim ia As Integer
                Try
                    ia = CBQuickCalcs.SelectedIndex
                Catch
                    ia = 0
                End Try
                Dim CBQuickCalcsSelectedText As String = ""
                ' Indexes 1 to 4 are this year's quarters, 6 to 9 last year's quarters, 5 and 10
                ' the full year, and 12 year-to-date.
                CBQuickCalcsSelectedText = CBQuickCalcs.Items(ia) & ""
                Dim iMonths As Integer = 1
                Select Case ia
                    Case 5, 10      '* YE for this year and last year
                        iMonths = 12
                    Case 1, 2, 3, 4, 6, 7, 8, 9
                        '* quarterly
                        iMonths = 3
                    Case 12
                        ' Year-to-date takes its month count from smDate. For 05/31/2024 it starts
                        ' at 01/01/2024 and spans 5 months.
                        iMonths = CInt(smDate.Substring(0, 2))
                    Case Else       '* not doing any calc
                        iMonths = 0
                End Select
                Dim sYear As String
                Select Case ia
                    Case 1, 2, 3, 4, 5      '* this year
                        sYear = sThisYearQC
                    Case 6, 7, 8, 9, 10     '* last year
                        sYear = sLastYearQC
                    Case 12
                        sYear = smDate.Substring(6, 4)
                    Case Else
                        sYear = sThisYearQC
                End Select
                Dim sMonth As String
                Select Case ia
                    Case 1, 5, 6, 10    '* YE and first qtr
                        sMonth = "01"
                    Case 2, 7   '* 2nd qtr
                        sMonth = "04"
                    Case 3, 8      '* 3rd qtr
                        sMonth = "07"
                    Case 4, 9      '* 4th qtr
                        sMonth = "10"
                    Case 12
                        sMonth = "01"   '** purchases, maturities, and distributions
                        '* in all year
                    Case Else
                        ' Any other index becomes a one-month run starting in smDate's month.
                        iMonths = 1     '* reset
                        sMonth = smDate.Substring(0, 2)
                End Select
                Dim sDate As String = sMonth & "/01/" & sYear
                Try
                    DP1.Value = modGetDate(sDate, True)
                    ' Calling DP1_CloseUp directly reruns the base month first, then the
                    ' month-count handler runs the remaining months.
                    DP1_CloseUp(New DateTimePicker, New System.EventArgs)
                    CBFontSize.Text = iMonths
                    If iMonths > 0 Then
                        Dim e3 As New System.EventArgs
                        CBFontSize_SelectionChangeCommitted(New ComboBox, e3)
                        If iMonths = 1 Then
                            CBFontSize.Text = "1"
                        End If
                    End If
                    ' Restores the chosen quick-calc text, which the nested recalculation may have
                    ' changed.
                    CBQuickCalcs.Text = CBQuickCalcsSelectedText
                Catch ex1 As Exception
                End Try
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Opens the "83" screen in cost-basis mode without copying a record's fields, restoring the
    ''' choice, file names, graph and short count afterwards. Outside cost-basis mode it does
    ''' nothing.
    ''' </summary>
    Private Sub CalculateOneBond_Click(sender As Object, e As EventArgs)
        '* need to have software return to  the selected month for all monthly amortization work papers
        Dim sSaveSmValrerelChoice As String = smUSCchoice
        If bmUseCostBasis = True Then
            smUSCchoice = "83"
            modsetVALRERELWorkingFileNames(smUSCchoice)
            bmUSCcrossapp = False
            Dim alSaveGraph As New ArrayList
            If alGraph.Count > 0 Then
                alSaveGraph.AddRange(alGraph)
                alGraph = New ArrayList
            End If
            Dim iSaveShortCount As Integer = ibShortCount
            qfunOpenAForm(Me, "VALREREL")
            ibShortCount = iSaveShortCount
            If alSaveGraph.Count > 0 Then
                alGraph = New ArrayList
                alGraph.AddRange(alSaveGraph)
            Else
                alGraph = New ArrayList
            End If
            smUSCchoice = sSaveSmValrerelChoice
            modsetVALRERELWorkingFileNames(smUSCchoice)
            imRVWidthReportNumber = 1
            alModColorChangeFontsForTheseForms = New ArrayList
            alModColorChangeFontsForTheseForms.Add(ListView1)
            psubModColorSetFontSizes()
            '** DO NOT SET THIS.WindowState = FormWindowState.Maximized - the
            '**     menus will blow-up
            '*  Sets the screen to previous selected record
            ModForm.qsubMoveCursor(alMoveCursorArray)
            Cursor = Cursors.Default
            bmUSCcrossapp = False
        End If
    End Sub
    ''' <summary>
    ''' Label1 visibility gates eight report and function-key menu items together.
    ''' </summary>
    Private Sub Label1_VisibleChanged(sender As Object, e As EventArgs) Handles Label1.VisibleChanged
        mMenuF2.Enabled = Me.Label1.Visible
        mmenuF11.Enabled = Me.Label1.Visible
        mMenuNETReport.Enabled = Me.Label1.Visible
        mMenuNETReport2.Enabled = Me.Label1.Visible
        mMenuF3.Enabled = Me.Label1.Visible
        mMenuFP.Enabled = Me.Label1.Visible
        mMenuEltaLioDetail.Enabled = Me.Label1.Visible
        mMenuEltaLioTotalsOnly.Enabled = Me.Label1.Visible
    End Sub
    ''' <summary>
    ''' Clears the FASB key and data lists and closes the Excel session, ignoring any error from
    ''' that close.
    ''' </summary>
    Private Sub FormVALREREL84_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        alFASBOtherKey = New ArrayList
        alFASBOtherData = New ArrayList
        Try
            modExcelCloseVariables()
            '*** Bad name - closes the processexcel
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Explains the reconciliation setting whenever it is toggled after loading, except in
    ''' VALREREL82 mode. The word "not" is added when the box is cleared.
    ''' </summary>
    Private Sub CBReconDisplay_CheckedChanged(sender As Object, e As EventArgs) Handles CBReconDisplay.CheckedChanged
        If bIAmLoaded = True Then
        Else
            Exit Sub
        End If
        ' No message is shown while the screen runs as VALREREL82.
        If bmVALREREL80isVALREREL82 = True Then
            Exit Sub
        End If
        Dim s2 As String = smFeed
        s2 = s2 & "The next time records are imported, the system will"
        If CBReconDisplay.Checked = True Then
        Else
            s2 = s2 & " not"
        End If
        s2 = s2 & " display Excel reconciliation rows for the reporting period for each record." & smFeed
        s2 = s2 & smFeed
        s2 = s2 & "Recon Total rows are always displayed." & smFeed
        s2 = s2 & smFeed
        s2 = s2 & "Note:  When importing all fees, recon amounts for records and Totals will not be displayed." & smFeed
        s2 = s2 & smFeed
        qsubOK(s2, "Excel reconciliation rows")
    End Sub
End Class
