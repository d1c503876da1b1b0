Partial Class FormVALREREL584RetroMCA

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
        If bTheFileWasImported = True Then Return True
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


    Private Sub psubEscape()
        Me.Close()
    End Sub

    Private Sub psubF1()
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        moddata.ModForm.qsubQuickHelp(pfunRTB1Text)
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ' Widest row a deals or master file can have: retro rows hold a column a month of the term.
    Private Const iMaxLoanFileColumns As Integer = 400

    ''' <summary>
    ''' Import a File (F7): browse for the deals file, read its rows and calculate them as of the
    ''' calendar month.
    ''' </summary>
    Private Sub psubF7()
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
            sLoanFileNameOnly = Split(sLabelFileNameText, ".")(0)
            ' The file's month (File YYYYMM Date) is the month its name starts with (YYYYMM), to
            ' which the calendar is set; a name without one takes the calendar's month.
            sCalendarRestrictionDate = ""
            If sLoanFileNameOnly Like "######*" Then
                sCalendarRestrictionDate = sLoanFileNameOnly.Substring(0, 6)
                psubSetNewCalendarDate()
            End If
            Dim sFileMonth As String = ChangeToMDY(DP1.Value.ToShortDateString)
            smVALREREL502FileImportDate = sFileMonth.Substring(0, 2) & "/01/" & sFileMonth.Substring(6, 4)
            ' A new file is calculated for its first deferral; another is chosen afterwards.
            imVALREREL584FeeToImport = 1
            ' History mode compares the deals with last month's: the deals file's name starts YYYYMM.
            If bmVALREREL584UseHistoryFiles Then
                modsubVALREREL584SetHistoryFileNames(sFileName, sLoanFileNameOnly)
                modfunVALREREL584ReadPriorMonthHistory()
            End If
            alPastedArray = alRows
            bTheyPasted = False
            psubF6()
            bTheyPasted = True
        End If
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Import a Master File (F6): browse the master files folder for a month's master file, read it
    ''' and calculate it as of the calendar month.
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

    ''' <summary>
    ''' The calculation thread of psubF6: fills the list from the stream, then shows which file
    ''' (deals or master file) the list is of.
    ''' </summary>
    Private Sub psubF6ThreadForLoans()
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            psubFillListViewForLoans()
            qsubPBarEndoThread()
            ModInvokeDelegates.ModInvokeFormStep(Me, Sub()
                If Label1.Visible Then
                    If bImportFileIsLoanFile Then
                        LabelFileName.Text = "Deals file: " & sLabelFileNameText
                    Else
                        LabelFileName.Text = "Master File: " & sLabelFileNameText
                    End If
                    If Not bmMarketing Then
                        LabelFileName.Visible = True
                        LabelFileName.BringToFront()
                    End If
                End If
            End Sub)
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
            imError = 0
            bmCancelPBar = True
        End Try
        imError = 0
    End Sub

    ''' <summary>
    ''' A deals file carries one deferral a deal (income column D, expense column E); its column D
    ''' heading names it. The other deferrals of a deal come from the fees list, one run each, so
    ''' records are never split by fee here.
    ''' </summary>
    Private Sub psubGetMultipleFeeColumns()
        bmVALREREL10CreateMultipleRecordsForMultipleFees = False
        imVALREREL10ImportMultipleFeesColumnNumber = 0
        smVALREREL10ImportMultipleFeesTheirColumnHeaders = "Deferral = Net of Columns D) FeeIncome,  E) FeeExpense"
        ReDim smVALREREL10GeneralLedgerColumnHeaderNames(8)
        ReDim smVALREREL10ColumnHeadersPTX(4)
        smVALREREL10ColumnHeadersPTX(1) = "Fee 1"
        If alPastedArray Is Nothing OrElse alPastedArray.Count = 0 Then Exit Sub
        Dim saHeadings() As String = Split(CStr(alPastedArray(0)), cmChar)
        If UBound(saHeadings) >= 3 Then
            Dim sHeading As String = Trim(saHeadings(3))
            ' A heading of "Fee n" keeps the default.
            If Len(sHeading) > 4 AndAlso UCase(sHeading.Substring(0, 4)) <> "FEE " Then smVALREREL10ColumnHeadersPTX(1) = sHeading
        End If
    End Sub

    Private Sub psubSaveInputData()
        ' The preset holds one packed record: 2 the copy row, 3 "T" when RB1 is checked.
        samRecord(2) = TboxCopyRow.Text
        If RB1.Checked = True Then
            samRecord(3) = "T"
        Else
            samRecord(3) = "F"
        End If
        Dim alInputData As New ArrayList
        alInputData.Add(modPack())
        modDatasubSaveAnyFileNew(smVALRERELPresets, "Input Data", alInputData, True)
    End Sub

    ''' <summary>
    ''' Methods (F9): the allocation methods, edited in SetupEditPMethods; this screen's edit state
    ''' and graph come back unchanged.
    ''' </summary>
    Private Sub psubF9LoadSetupEditPMethods()
        If LabelF9.Visible = False Then Exit Sub
        Dim bSaveChanged As Boolean = bmChanged
        Dim iiSaveCurrent As Integer = imCurrent
        Dim iiSaveWhat As Integer = imWhat
        Dim alSaveGraph As New ArrayList
        alSaveGraph.AddRange(alGraph)
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        qsubLock("T")
        If imError = 0 Then
            Dim f As System.Windows.Forms.Form = New SetupEditPMethods
            bmWasSetupEditCalledFromFieldsScreen = True
            Try
                f.ShowDialog(Me)
            Catch ex As Exception
                qsubInternalError("An error occurred trying to open (or while operating within) module: " & f.Name & smFeed, Err.Description & smFeed & smFeed & ex.ToString & smFeed)
            Finally
                f.Dispose()
                Try
                    qsubUnLock("T")
                Catch ex As Exception
                End Try
            End Try
        Else
            imError = 0
        End If
        bmWasSetupEditCalledFromFieldsScreen = False
        Me.Refresh()
        almMethods = New ArrayList
        almCostCenters = New ArrayList
        alGraph = New ArrayList
        alGraph.AddRange(alSaveGraph)
        bmChanged = bSaveChanged
        imCurrent = iiSaveCurrent
        imWhat = iiSaveWhat
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Reports (F8): the schedule, or the subsidiary listing (trial balance) of the deals with its
    ''' journal voucher and posting file, records and subtotals or subtotals only.
    ''' </summary>
    Private Sub psubF8PrintJournal()
        bIncludeDetail = True
        bIncludeTheJournal = True
        sExtraReportTitle = ""
        Dim sAns As String = ModForm.qfunOptionBox(Me, pfunModReportSetReportQuestionsVALREREL584(False), "Report Selection", "C", "C", "", True)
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
            If iChoice = 2 Then bIncludeDetail = False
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

    Private Sub psubF8ThreadForJV()
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            psubF8ThreadSub()
            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
            imError = 0
            bmCancelPBar = True
            Exit Sub
        End Try
        imError = 0
    End Sub

    ''' <summary>
    ''' The report stream: the deals as trial balance records (balance, recognition, rates), the
    ''' report, the allocation when methods are used, the journal voucher and the posting file.
    ''' </summary>
    Private Sub psubF8ThreadSub()
        almJVLineAmounts = New ArrayList
        almJVArray = New ArrayList
        almMethods = New ArrayList
        almCostCenters = New ArrayList
        imError = 0
        salPage = New ArrayList
        bmCancelPBar = False

        ' psubModCustomerPPQ loads the loan report layout; the program's own values come back after.
        Dim sAPPU As String = smAPPU
        Dim iMaxF As Integer = imMaxFields
        imMaxFields = 30
        smAPPU = "PPQ"
        psubModCustomerPPQ()
        smAPPU = sAPPU
        imMaxFields = iMaxF

        qsubPBar(-1, almRecords.Count, "Building report records ....")
        Dim aRecs As New ArrayList
        For i As Integer = 0 To almRecords.Count - 1
            If (i + 1) Mod 25 = 0 Then
                qsubPBar(i + 1, 0, " ")
                If bmCancelPBar Then Exit For
            End If
            modUnpack(almRecords(i))
            If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                samRecord(30) = modfunRemoveDiamondsFromID(samRecord(30), False)
            End If
            ' The trial balance layout: 14 balance, 17 balance to date, 1 and 16 the rates, 4 the
            ' month's recognition, 11 income or expense, 15 the note rate.
            samRecord(14) = samRecord(19)
            samRecord(17) = samRecord(27)
            samRecord(12) = ""
            samRecord(1) = samRecord(67)
            samRecord(16) = samRecord(68)
            samRecord(4) = samRecord(8)
            samRecord(8) = ""
            samRecord(11) = samRecord(6)
            samRecord(15) = samRecord(1)
            aRecs.Add(modPack())
        Next i
        qsubPBar(almRecords.Count + 1, 0, " ")

        If Not bmCancelPBar Then
            imRVWidthReportNumber = 2
            bmAllowPBarToCancel = True
            If aRecs.Count = 0 Then
                qsubOK("No records meet the requirements." & smFeed, "Nothing to report")
                bmCancelPBar = True
            Else
                smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,D,N,R,R,A"
                modReportingSortWork(aRecs, "3,9,10,11", "9,10,11", "USCFASBTB", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
            End If
        End If
        bmAllowPBarToCancel = False

        If Not bmCancelPBar Then
            Dim bSavePrinter As Boolean = bmReportPrinter
            Dim bSaveLandscape As Boolean = bmLandscape
            bmLandscape = True
            bmReportPrinter = False
            qfunOpenAForm(FPBarForm, "REPORTVIEW")
            imRVWidthReportNumber = 1
            bmReportPrinter = bSavePrinter
            bmLandscape = bSaveLandscape
        End If
        modReportingClear()
        If bIncludeTheJournal = False Then bmCancelPBar = True

        If Not bmCancelPBar And bmAllocate Then
            If almMethods.Count = 0 Then modAllocateReadMasterMethods()
            If imError = 0 AndAlso almCostCenters.Count = 0 Then modAllocateReadCostCenters()
            If imError = 0 Then
                bmDidAnyAllocationsOccur = False
                almJVArray = modfunAllocateAllocate(almJVArray, False, True)
                salPage = New ArrayList
            End If
        End If
        imError = 0

        If Not bmCancelPBar Then
            modJVCreateALittleJournalVoucher(sExtraReportTitle)
            If Not bmCancelPBar Then
                smReportViewBigTitle = "Monthly Report Stream: Journal Voucher"
                qfunOpenAForm(Me, "REPORTVIEW")
                imRVWidthReportNumber = 1
            End If
        End If
        smReportViewBigTitle = ""
        modsubUSCsetSamRecord(ModDocVALREREL.smUSCchoice)

        salPage = New ArrayList
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = ""
        smFormReportViewSortStuff = ""
        If Not bmCancelPBar Then
            salPage = modfunJVCreateUploadFile(smSSJournalCustomUploadCreate, almJVArray)
            If salPage.Count > 0 Then
                modDatasubSaveAnyFile(samCompanies(0, 17), "Posting file", salPage, False)
                Dim alClip As New ArrayList
                For Each sLine As String In salPage
                    alClip.Add(sLine.Replace(smFeed, ""))
                Next
                qsubCopyToClipboard(alClip, True, samCompanies(0, 17))
                smReportViewBigTitle = "General Ledger Postings"
                qsubViewClipboard()
                smReportViewBigTitle = ""
            End If
        End If
    End Sub

End Class
