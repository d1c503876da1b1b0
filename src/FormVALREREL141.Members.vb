Partial Class FormVALREREL141

    Private Sub btnEscape_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub btnPrintPrefs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubPrintPrefs()
    End Sub

    Private Sub btnf1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        moddata.ModForm.qsubQuickHelp(pfunRTB1Text)
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub btnf2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim alScreenGraph As New ArrayList
        ' alGraph holds this screen's graph; it is kept aside while the report runs and put back.
        If alGraph.Count > 0 Then
            alScreenGraph.AddRange(alGraph)
            alGraph = New ArrayList
        End If
        psubPrintListView(True)
        imRVWidthReportNumber = 1
        alGraph = New ArrayList
        If alScreenGraph.Count > 0 Then alGraph.AddRange(alScreenGraph)
    End Sub

    Private Sub btnf3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubCopyListView()
    End Sub

    Private Sub btnf4_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ' The function keys and labels act as on FormVALREREL584RetroMCA: each only while its label
    ' is visible (F7 and F9 check their labels themselves); Escape always closes.
    Private Sub FormJournalPaste_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        smKeyDown = e.KeyCode
        Select Case smKeyDown
            Case Keys.Escape
                btnEscape_Click(sender, New System.EventArgs)
            Case Keys.F1
                btnf1_Click(sender, New System.EventArgs)
            Case Keys.F3
                If LabelF3.Visible = True Then btnf3_Click(sender, New System.EventArgs)
            Case Keys.C
                If (Control.ModifierKeys And Keys.Control) = Keys.Control AndAlso LabelF3.Visible = True Then btnf3_Click(sender, New System.EventArgs)
            Case Keys.F4
                If LabelF4.Visible = True Then btnf4_Click(sender, New System.EventArgs)
            Case Keys.F7
                btnf7_Click(sender, New System.EventArgs)
            Case Keys.F8
                If LabelF8.Visible = True Then btnf8_Click(sender, New System.EventArgs)
            Case Keys.F9
                psubF9LoadSetupEditPMethods()
        End Select
    End Sub

    Private Sub LabelF1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp
        If e.Button = MouseButtons.Left Then
            btnf1_Click(sender, New System.EventArgs)
        End If
    End Sub

    Private Sub LabelF3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF3.MouseUp
        If e.Button = MouseButtons.Left Then
            btnf3_Click(sender, New System.EventArgs)
        End If
    End Sub

    Private Sub LabelF4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF4.MouseUp
        If e.Button = MouseButtons.Left Then
            btnf4_Click(sender, New System.EventArgs)
        End If
    End Sub

    Private Sub LabelF7_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF7.MouseUp
        If e.Button = MouseButtons.Left Then
            btnf7_Click(sender, New System.EventArgs)
        End If
    End Sub

    Private Sub LabelF8_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF8.MouseUp
        If e.Button = MouseButtons.Left Then
            btnf8_Click(sender, New System.EventArgs)
        End If
    End Sub

    Private Sub LabelF9_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF9.MouseUp
        If e.Button = MouseButtons.Left Then
            psubF9LoadSetupEditPMethods()
        End If
    End Sub

    Private Sub mEditFind_click(ByVal sender As Object, ByVal e As System.EventArgs)
        qsubFind(Me, ListView1)
    End Sub

    Private Function pfunRTB2Text() As String
        ' Clears the on-screen box; the caller gets back only the header line.
        RTB2.Clear()
        Return "Import results:" & smFeed
    End Function

    Private Sub psubShowMarketing_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frm As New FormMarketingRTB
        frm.ShowDialog(Me)
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Reads the copied worksheet rows from the clipboard into alPastedArray (saved first to the
    ''' paste file). Nothing to do unless the user pasted; rows imported from a file are already
    ''' loaded. False, with the reason added to the results text, when the clipboard holds no text.
    ''' </summary>
    Private Function pfunPasteData() As Boolean
        If bTheyPasted = False Then Return True
        alExcelFileNamesAndSheets = New ArrayList
        bThisIsSecondPass = False
        alPastedArray = New ArrayList
        Dim bGoodClipboard As Boolean = True
        Dim sError As String = ""
        Try
            If System.Windows.Forms.Clipboard.GetDataObject.GetDataPresent(DataFormats.Text) = False Then
                sError = "Clipboard contains other than text data." & smFeed
                sError &= "(one Clipboard serves ALL copy functions)" & smFeed
                bGoodClipboard = False
            End If
        Catch ex As Exception
            sError = ex.Message & smFeed
            bGoodClipboard = False
        End Try
        If bGoodClipboard Then
            bGoodClipboard = modDatafunGetClipboardAndSaveToPasteFile(smUSCcopyfile)
            If bGoodClipboard Then
                If bmWeb = True Then
                    alPastedArray.AddRange(alPasteWeb)
                    alPasteWeb = New ArrayList
                Else
                    alPastedArray = modDataFunReadAnyFile(smUSCcopyfile, "Importing data")
                End If
            Else
                sError = "Problem pasting clipboard data to disk: " & smUSCcopyfile & smFeed
            End If
        End If
        If bGoodClipboard = False Then
            alPastedArray = New ArrayList
            sRTB2 &= sError & smFeed & "Please copy data and paste again." & smFeed
            Refresh()
        End If
        If ModForm.qPanelDoing.Visible Then qsubDoing(False, "")
        Return bGoodClipboard
    End Function

    ''' <summary>
    ''' The help text of this screen (RTB1; F1 enlarges it): what the calendar date and each
    ''' function key shown on the screen do, with the disclaimer of imported files.
    ''' </summary>
    Private Function pfunRTB1Text() As String
        Dim sText As String = cmBold & cmGreen & "File import screen for " & modfunUSCname(smUSCchoice) & smFeed
        sText &= cmItalic & cmFont08 & "(click F1 to enlarge this area)" & smFeed
        sText &= smFeed
        If bShortFile = True Then
            sText &= cmBold & cmGreen & "Running the demo ...." & smFeed
            sText &= "     The demo is a live version of the software restricted to an import maximum of " & ibShortCount & " records." & smFeed
            sText &= smFeed
        End If
        sText &= cmBold & "Calendar Date" & smFeed
        sText &= "Set to the month for which deferral recognition, accumulated and balances should be calculated." & smFeed
        sText &= "     The dd portion of the selected month is ignored." & smFeed
        sText &= "     After importing, the date can be changed and records will be recalculated for the newly selected month." & smFeed
        sText &= smFeed
        If LabelF7.Visible Then
            sText &= cmBold & Trim(LabelF7.Text) & smFeed
            sText &= "Click to browse for a file, then import its records or open it in Excel." & smFeed
            sText &= smFeed
        End If
        If LabelF6.Visible Then
            sText &= cmBold & Trim(LabelF6.Text) & smFeed
            sText &= "Copy the worksheet records, then click to paste and calculate them." & smFeed
            sText &= smFeed
        End If
        sText &= cmBold & Trim(LabelF8.Text) & smFeed
        sText &= "After a file is calculated: trial balance, journal voucher and posting file, and the other reports of the list." & smFeed
        sText &= smFeed
        sText &= cmBold & "Double-click a record" & smFeed
        sText &= "Shows that record's schedule." & smFeed
        sText &= smFeed
        sText &= cmBold & "DISCLAIMER:" & smFeed
        sText &= "Results depend on the values imported.  Please review them before posting." & smFeed
        Return sText
    End Function

    Private Function pfunRTB2TextOnOpening() As String
        Dim sText As String = "Import results will be displayed here." & smFeed
        sText &= qfunUSCRTB2StartUpText()
        If TboxCopyRow.Visible = True Then
            ' This replaces, rather than appends to, the lines built above.
            sText = modfunVALRERELCopyFromRowText()
        End If
        If qfunTrialDemo() Then
            sText &= smFeed
            sText &= "Please click the ""Open Excel"" icon, above, to get started" & smFeed
        End If
        Return sText
    End Function


    ''' <summary>
    ''' Reports - Accounting Reports List: asks which report (pfunModReportSetReportQuestions:
    ''' 0 the enlarged schedule, then each report as records and subtotals or subtotals only: the
    ''' monthly stream of trial balance, journal voucher and posting file, new records, zero deferral
    ''' balance, then disposed records or, with gross fees, the fees distribution), sets the report
    ''' flags and runs the report stream under the progress bar.
    ''' </summary>
    Private Sub psubF8PrintJournal()
        bNewRecordsReport = False
        bZeroBalanceReport = False
        bTakeAllThisMonth = False
        bInterestAccrualReport = False
        bParAmortizationReport = False
        bIncludeDetail = True
        bIncludeTheJournal = True
        sAccrualJVisFor = ""
        sExtraReportTitle = ""
        ioption = -1

        If iSecondPeriodMonths > 1 AndAlso bmVALREREL53IsActive = False Then
            qsubOK("Reminder ..." & smFeed & "Calculation month is a period spanning " & iSecondPeriodMonths & " months." & smFeed & "Balances are ""as of"" ending month." & smFeed, "Multiple months")
        End If

        Dim sAns As String = ModForm.qfunOptionBox(Me, pfunModReportSetReportQuestions(False), "Report Selection", "C", "C", "", True)
        Refresh()
        Dim iChoice As Integer = -1
        If sAns <> "C" Then iChoice = CInt(smHelpDescription)
        smHelpDescription = ""
        alFormOptionArray = New ArrayList
        smReportViewBigTitle = ""

        If iChoice = 0 Then
            smReportViewBigTitle = "Record listing"
            btnf2_Click(New System.Windows.Forms.Button, New System.EventArgs)
        ElseIf iChoice > 0 Then
            ioption = iChoice - 1
            ' Even entries are the subtotals-only version of the report before them.
            If iChoice Mod 2 = 0 AndAlso Not (bmFASBGrossFees AndAlso iChoice = 7) Then bIncludeDetail = False
            Select Case iChoice
                Case 1, 2
                    ' Trial balance, journal voucher and posting file.
                Case 3, 4
                    bNewRecordsReport = True
                    bIncludeTheJournal = False
                    sExtraReportTitle = "New records"
                Case 5, 6
                    bZeroBalanceReport = True
                    bIncludeTheJournal = False
                    sExtraReportTitle = "Zero deferral balance records"
                Case Else
                    If Not bmFASBGrossFees Then
                        ' Disposed: the journal takes the whole deferral balance of the month.
                        bTakeAllThisMonth = True
                        sExtraReportTitle = "Disposed records"
                    End If
            End Select
            If bmFASBGrossFees AndAlso iChoice = 7 Then sExtraReportTitle = "Fees Distribution"
            oThread = New System.Threading.Thread(AddressOf psubF8ThreadForJV)
            qsubPBarStartoThread(Me, "Journal Voucher")
        End If

        smReportViewBigTitle = ""
        imRVWidthReportNumber = 1
        bmCancelPBar = False
        imError = 0
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub btnf8_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim alScreenGraph As New ArrayList
        ' alGraph holds this screen's graph; it is kept aside while the report runs and put back.
        If alGraph.Count > 0 Then
            alScreenGraph.AddRange(alGraph)
            alGraph = New ArrayList
        End If
        psubF8PrintJournal()
        imRVWidthReportNumber = 1
        alGraph = New ArrayList
        If alScreenGraph.Count > 0 Then alGraph.AddRange(alScreenGraph)
    End Sub

    ''' <summary>
    ''' Reports - Fees Distribution Report (gross fees): the distribution file of the calendar month
    ''' shown in Excel, by the report stream's option 6.
    ''' </summary>
    Private Sub btnFeesReport_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ioption = 6
        sExtraReportTitle = "Fees Distribution"
        oThread = New System.Threading.Thread(AddressOf psubF8ThreadForJV)
        qsubPBarStartoThread(Me, "Fees Distribution")
    End Sub


    ' Widest row a loan file can have: retro rows (MY PAYDOWNS, MY BALANCES) hold a column a month
    ' of a term of up to 360 months.
    Private Const iMaxLoanFileColumns As Integer = 400

    ''' <summary>
    ''' Import a file (F7): browse for the loan file, read its rows into alPastedArray and calculate
    ''' them as of the calendar month, as a paste would.
    ''' </summary>
    Private Sub btnf7_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If LabelF7.Visible = False Then Exit Sub
        Dim sFileName As String = sExcelReportFileNameOpened
        Dim bFirstRowHasNames As Boolean = True
        Dim sOtherFile As String = ""
        Dim alRows As ArrayList = qfunOpenImport(Me, "", OpenFileDialog1, sFileName, bFirstRowHasNames, sOtherFile, iMaxLoanFileColumns)
        Refresh()
        If alRows.Count > 0 Then
            sExcelReportFileNameOpened = sFileName
            bImportFileIsLoanFile = True
            sLabelFileNameText = System.IO.Path.GetFileName(sFileName)
            alPastedArray = alRows
            psubImportAFileStartThread()
            ' The verified pools, with last month's history read, are then calculated as of the month.
            If Not bmCancelPBar AndAlso alFASBErrors.Count < 2 Then psubF6()
        End If
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

End Class
