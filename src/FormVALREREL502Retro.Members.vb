Partial Class FormVALREREL502Retro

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

    Private Sub btnf4_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Function pfunRTB2Text() As String
        ' Clears the on-screen box; the caller gets back only the header line.
        RTB2.Clear()
        Return "Import results:" & smFeed
    End Function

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
            bTheyPasted = False
            ' A new loan file names its fee columns, as a paste does.
            psubGetMultipleFeeColumns()
            psubF6()
            bTheyPasted = True
        End If
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub


    ''' <summary>
    ''' Import a Master File (F6): browse the master files folder for a month's master file (the
    ''' records as saved by a prior month's calculation), read it into alPastedArray and calculate
    ''' it as of the calendar month.
    ''' </summary>
    Private Sub psubF6OpenMasterFile()
        If LabelF6.Visible = False Then Exit Sub
        Dim sFolder As String = qfunGetWorkingFolder(smProgram) & "\" & smVALREREL310ExcelMasterFilesFolder
        If System.IO.Directory.Exists(sFolder) Then OpenFileDialog1.InitialDirectory = sFolder
        OpenFileDialog1.FileName = ""
        Dim sFileName As String = ""
        Dim bFirstRowHasNames As Boolean = True
        Dim sOtherFile As String = ""
        Dim alRows As ArrayList = qfunOpenImport(Me, "", OpenFileDialog1, sFileName, bFirstRowHasNames, sOtherFile, iMaxLoanFileColumns)
        Refresh()
        If alRows.Count > 0 Then
            bImportFileIsLoanFile = False
            sLabelFileNameText = System.IO.Path.GetFileName(sFileName)
            alPastedArray = alRows
            bTheyPasted = False
            psubF6()
            bTheyPasted = True
        End If
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

End Class
