' Runs the import screen's actions: building its help texts, pasting or recalculating records
' (F6), choosing and starting reports (F8), saving the screen's presets, checking one record's
' entry boxes, and building the EltaLio investor report. Each long job starts on oThread through
' qsubPBarStartoThread. Each thread body follows one pattern: clear imError and bmCancelPBar, do
' the work and end the progress bar; on an exception it shows the error and sets bmCancelPBar.
' State passes through shared fields: the option box returns its answer in smHelpDescription,
' report flags are set before a thread starts, and records are built field by field in samRecord
' and stored with modPack.
Partial Class FormVALREREL80

    Private Sub btnEscape_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub btnF1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The help text is rebuilt on every click, so its F6 and F7 sections follow which labels
        ' are visible at that moment.
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        moddata.ModForm.qsubQuickHelp(pfunRTB1Text)
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub btnPrintPrefs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubPrintPrefs()
    End Sub

    Private Sub btnf7_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF7()
    End Sub

    ''' <summary>
    ''' The help text of this screen (RTB1; F1 enlarges it): what the calendar date and each
    ''' function key shown on the screen do, with the disclaimer of imported files.
    ''' </summary>
    Private Function pfunRTB1Text() As String
        Dim sText As String = cmBold & cmGreen & "File import screen for " & modfunUSCname(smUSCchoice) & smFeed
        sText &= cmItalic & cmFont08 & "(click F1 to enlarge this area)" & smFeed
        sText &= smFeed
        ' The demo section appears only while bShortFile is set, and it quotes ibShortCount as the
        ' import limit.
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
        ' The F7 and F6 sections are included only while those labels are visible, and they take
        ' their headings from the labels' trimmed captions, so changing a caption changes its help
        ' heading.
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
        ' The F8 section is always included, whether or not LabelF8 is currently shown.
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
        ' The trial-demo prompt is appended after either opening text, so it is kept even when the
        ' copy-row text replaces the rest.
        If qfunTrialDemo() Then
            sText &= smFeed
            sText &= "Please click the ""Open Excel"" icon, above, to get started" & smFeed
        End If
        Return sText
    End Function


    ''' <summary>
    ''' Paste worksheet records (F6), or calculate the rows of an imported file: the pasted rows are
    ''' read (pfunPasteData), the fee columns chosen and the list filled as of the calendar month by
    ''' the calculation thread.
    ''' </summary>
    Private Sub psubF6()
        ' Each run, whether a paste or a recalculation, starts with empty ID lists, no records, no
        ' import header and zeroed matured counts; bFirstRowPastedOkay is cleared so that only
        ' this run can raise the first-row message at the end.
        alIDindex = New ArrayList
        alIDNumbers = New ArrayList
        bFirstRowPastedOkay = False
        almRecords = New ArrayList
        sImportHeader = ""
        iMatured = 0
        iMaturedEarly = 0
        If bTheyPasted Then
            ' Only new records start new CHANGES lists and a new recalculation list.
            alFASBLoanPaydownNumbers = New ArrayList
            alFASBLoanPaydownAmounts = New ArrayList
            alFASBLoanRateChangeNumbers = New ArrayList
            alFASBLoanRateChangeRates = New ArrayList
            alReDoArray = New ArrayList
            ' bIAmLoaded is cleared while CBFontSize is reset to "1" and iSecondPeriodMonths to 0,
            ' and is set again afterwards. After a paste, the multi-month reminder in
            ' psubF8PrintJournal therefore does not show, and the investor report treats the
            ' period as one month.
            bIAmLoaded = False
            CBFontSize.Text = "1"
            iSecondPeriodMonths = 0
            alPass1Interest = New ArrayList
            bIAmLoaded = True
        End If
        Label1.Visible = False
        Cursor = Cursors.WaitCursor
        ' The report and copy labels are hidden and the F2 and F3 menu items disabled before the
        ' run; F8 and F3 come back only through the mMenuF2 check below.
        LabelF2.Visible = False
        LabelF8.Visible = False
        LabelF3.Visible = False
        LabelF11.Visible = False
        mMenuF2.Enabled = False
        mMenuF3.Enabled = False
        CBFontSize.Visible = False
        ' RTB2 is cleared by pfunRTB2Text and then shows only its header line.
        RTB2.Text = pfunRTB2Text()
        psubSetLV1ColumnNames()
        ' A False from pfunPasteData means there are no usable clipboard rows, so no thread is
        ' started. True is also returned when nothing needed pasting, which lets a recalculation
        ' go straight to the thread.
        If pfunPasteData() Then
            qfunIsEitherThreadAlive()
            If bTheyPasted Then
            End If
            If Not bmCancelPBar Then
                ' The thread starts only while bmCancelPBar is clear, so a cancel still set at
                ' this point skips the calculation and is reported below.
                oThread = New System.Threading.Thread(AddressOf psubF6ThreadForBonds)
                qsubPBarStartoThread(Me, "Importing")
            End If
        End If
        ' The thread showed Label1, which enables the report menus: its reports and copy follow.
        If mMenuF2.Enabled Then
            LabelF8.Visible = True
            LabelF3.Visible = True
        End If
        ' The rows are dropped after each run; a recalculation takes them from alReDoArray.
        alPastedArray = New ArrayList
        ' A cancel takes precedence over the first-row message and is cleared here, so the next
        ' action does not start cancelled.
        If bmCancelPBar Then
            bmCancelPBar = False
            qsubOK("All records may not be accounted for.", "Operation canceled")
        ElseIf bFirstRowPastedOkay Then
            qsubOK(modfunVALRERELFirstPastedRow(), "First row appears to be a record")
        End If
        ListView1.Focus()
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The calculation thread of psubF6: the list filled from the rows.
    ''' </summary>
    Private Sub psubF6ThreadForBonds()
        ' The flags are cleared inside the thread before the list is filled, so a cancel left from
        ' an earlier run does not stop this one. An exception is shown through qsubThreadExError
        ' and becomes bmCancelPBar = True, which psubF6 then reports as a cancelled import.
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            psubFillListViewForBonds()
            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
            imError = 0
            bmCancelPBar = True
        End Try
        imError = 0
    End Sub

    ''' <summary>
    ''' Reads the copied worksheet rows from the clipboard into alPastedArray (saved first to the
    ''' paste file). Nothing to do unless the user pasted; rows imported from a file are already
    ''' loaded. False, with the reason added to the results text, when the clipboard holds no text.
    ''' </summary>
    Private Function pfunPasteData() As Boolean
        ' Both early exits return True: with nothing pasted, or with a file already imported,
        ' there is nothing to read, and psubF6 goes straight on to the calculation.
        If bTheyPasted = False Then Return True
        If bTheFileWasImported = True Then Return True
        alExcelFileNamesAndSheets = New ArrayList
        ' Each paste starts a fresh list of Excel file names and sheets, marks the first pass and
        ' empties alPastedArray.
        bThisIsSecondPass = False
        alPastedArray = New ArrayList
        Dim bGoodClipboard As Boolean = True
        Dim sError As String = ""
        Try
            ' Any exception while asking the clipboard for text is caught and its message becomes
            ' the error text, so a clipboard failure ends as a False return rather than an
            ' exception.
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
            ' The clipboard is first saved to smUSCcopyfile. In web mode the rows then come from
            ' alPasteWeb, which is emptied so they are not taken twice; otherwise they are read
            ' back from that file.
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
        ' On failure no partial rows are kept; the reason goes into sRTB2 with a request to copy
        ' again, and the form is refreshed.
        If bGoodClipboard = False Then
            alPastedArray = New ArrayList
            sRTB2 &= sError & smFeed & "Please copy data and paste again." & smFeed
            Refresh()
        End If
        ' The progress panel is hidden if it is still showing.
        If ModForm.qPanelDoing.Visible Then qsubDoing(False, "")
        Return bGoodClipboard
    End Function

    Private Function pfunRTB2Text() As String
        ' Clears the on-screen box; the caller gets back only the header line.
        RTB2.Clear()
        Return "Import results:" & smFeed
    End Function

    ''' <summary>
    ''' Reports (F8): asks which report (the straight-line/NET report list), sets the report flags
    ''' for that choice and runs the journal-voucher thread; choice 0 is the enlarged view of the
    ''' listing. Options 1 to 8 are reports 2 to 9 with records, 9 to 16 the same as subtotals only.
    ''' </summary>
    Private Sub psubF8PrintJournal()
        ' Every report flag is reset before the choice, so a flag left from an earlier report
        ' cannot carry into this one; detail and journal start on and are turned off by the cases
        ' below.
        bNewRecordsReport = False
        bZeroBalanceReport = False
        bTakeAllThisMonth = False
        bInterestAccrualReport = False
        bInterestAmoNETreport = False
        bParAmortizationReport = False
        bDoingRowHeaderReport = False
        bIncludeDetail = True
        bIncludeTheJournal = True
        sAccrualJVisFor = ""
        sExtraReportTitle = ""

        ' This is only a reminder and does not stop the print.
        If iSecondPeriodMonths > 1 AndAlso bmVALREREL53IsActive = False Then
            qsubOK("Reminder ..." & smFeed & "Calculation month is a period spanning " & iSecondPeriodMonths & " months." & smFeed & "Balances are ""as of"" ending month." & smFeed, "Multiple months")
        End If

        Dim sResp As String = ModForm.qfunOptionBox(Me, pfunModReportSetBondReportQuestionsSL(bDoingIssueCosts), "Report Selection", "C", "C", "", True)
        Dim iChoice As Integer = -1
        ' "C" is the cancel answer and leaves iChoice at -1, so neither branch runs and only the
        ' cleanup at the end happens. Otherwise the chosen number arrives in smHelpDescription,
        ' which is cleared once it has been read.
        If sResp <> "C" Then iChoice = CInt(smHelpDescription)
        smHelpDescription = ""
        alFormOptionArray = New ArrayList
        smReportViewBigTitle = ""

        If iChoice = 0 Then
            smReportViewBigTitle = "Bond listing"
            ' Choice 0 reuses the F2 click handler with a throwaway sender and arguments;
            ' smReportViewBigTitle is set just before the call and cleared again at the end.
            btnf2_Click(New System.Windows.Forms.Button, New System.EventArgs)
        ElseIf iChoice > 0 Then
            ' Options 9 to 16 repeat reports 2 to 9 without the records.
            If iChoice > 8 Then
                bIncludeDetail = False
                iChoice -= 8
            End If
            ' For example, option 12 turns detail off, becomes 4 and selects report 5, the NET
            ' report without records; option 1 selects report 2 with records.
            imReportNumber = iChoice + 1
            Select Case imReportNumber
                Case 2
                    ' Trial balance, journal voucher and posting file.
                Case 3
                    bNewRecordsReport = True : bIncludeTheJournal = False
                    sExtraReportTitle = "New records"
                Case 4
                    bZeroBalanceReport = True : bIncludeTheJournal = False
                    sExtraReportTitle = "Zero balance records"
                Case 5
                    bInterestAccrualReport = True : bInterestAmoNETreport = True : bIncludeTheJournal = False
                    sExtraReportTitle = "NET: Interest +/- discount/premium recognition"
                Case 6
                    bInterestAccrualReport = True
                    sExtraReportTitle = "Accrued interest"
                Case 7
                    ' Report 7 differs from report 6 only in setting sAccrualJVisFor to "1".
                    bInterestAccrualReport = True : sAccrualJVisFor = "1"
                    sExtraReportTitle = "Accrued interest from AccrueFrom date"
                Case 8
                    bParAmortizationReport = True : bIncludeTheJournal = False
                    sExtraReportTitle = "Par amortization"
                Case 9
                    bDoingRowHeaderReport = True
                    sExtraReportTitle = "Row Header subtotals"
            End Select

            ' Accrual and par reports need the calculation period to be one month when more than one
            ' month is being calculated.
            If (bInterestAccrualReport And Not bInterestAmoNETreport) AndAlso modDateYYMM(sParAmortizeThruDate) <> modDateYYMM(amCF(2)) AndAlso iSecondPeriodMonths > 1 Then
                ' Only reports 6 and 7 set the accrual flag without the NET flag, so only they can
                ' reach this message. They reach it only when the months of sParAmortizeThruDate
                ' and amCF(2) differ and iSecondPeriodMonths is over 1.
                qsubOK(smFeed & "This report does not support multiple months." & smFeed & smFeed & "Please set Calendar to desired Calculation month with Number of Months to Calculate = 1" & smFeed, "Set reporting period to 1 month")
            Else
                oThread = New System.Threading.Thread(AddressOf psubF8ThreadForJV)
                qsubPBarStartoThread(Me, "Journal Voucher")
            End If
        End If

        ' Whatever the choice, the accrual, NET and par flags, the big title, and the cancel and
        ' error state are cleared, and the report width number is set back to 1, before the cursor
        ' returns to the function labels.
        bInterestAccrualReport = False
        bInterestAmoNETreport = False
        bParAmortizationReport = False
        smReportViewBigTitle = ""
        imRVWidthReportNumber = 1
        bmCancelPBar = False
        imError = 0
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' The screen's settings into the presets file: 2 the copy row, 3 "T" for RB1 (else RB6),
    ''' 4 "T" for RB8 (else RB9), 6 "T" when the recon display is checked.
    ''' </summary>
    Private Sub psubSaveInputData()
        samRecord(2) = TboxCopyRow.Text
        If RB1.Checked Then
            samRecord(3) = "T"
        Else
            samRecord(3) = "F"
        End If
        If RB8.Checked Then
            samRecord(4) = "T"
        Else
            samRecord(4) = "F"
        End If
        If CBReconDisplay.Checked Then
            samRecord(6) = "T"
        Else
            samRecord(6) = "F"
        End If
        Dim alArray As New ArrayList
        ' The presets file receives one entry, packed by modPack after the four fields above have
        ' been set.
        alArray.Add(modPack)
        moddata.modDatasubSaveAnyFileNew(smVALRERELPresets, "Input Data", alArray, True)
    End Sub

    ''' <summary>
    ''' Follows the same pattern as psubF6ThreadForBonds around psubF8ThreadSub; the Catch clears
    ''' imError itself before leaving.
    ''' </summary>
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


    ' The entry checks of a pasted row, as screen 072's.
    ''' <summary>
    ''' Checks the par, rate, date and price boxes and fills the matching samRecord fields. It
    ''' returns all problems joined by smFeed; an empty string means every field passed.
    ''' </summary>
    Private Function pfuntesttextboxes() As String
        Dim sError As String = ""
        Dim iError As Integer

        ' dEIRoverride is cleared on every call, whatever the boxes hold.
        dEIRoverride = 0

        Try
            ' Text that does not convert to a number throws here and lands in the Catch, which
            ' zeroes dprincipal and records an invalid par. A negative par is flipped and the box
            ' is rewritten, so "-80,000" is shown as "80,000.00".
            dprincipal = TboxPrincipal.Text
            If dprincipal < 0 Then
                dprincipal *= -1
                TboxPrincipal.Text = Format(dprincipal, "#,##0.00")
            End If
            samRecord(2) = Format(dprincipal, "#,##0.00")

            ' In demo mode a par must lie from 76,000 to 84,000 or equal 5, 8 or 11 million; for
            ' omnibus it must lie from 900,000 to 3,000,000. While ibShortCountOkayToImport is
            ' negative, an out-of-range par is allowed and the counter goes up by one instead, so
            ' a value of -2 lets two such pars through before errors begin.
            If bShortFile Then
                If Not bmVALREREL72IsOmnibus Then
                    If dprincipal < 76000 Then
                        If ibShortCountOkayToImport >= 0 Then
                            sError &= " For demo only, original Par can not be less than 76,000.00 or greater than 84,000.00 or must equal 5,000,000, 8,000,000 or 11,000,000" & smFeed
                        Else
                            ibShortCountOkayToImport += 1
                        End If
                    End If
                    If dprincipal > 84000 Then
                        If ibShortCountOkayToImport >= 0 Then
                            Dim bOkay As Boolean = True
                            If dprincipal = 5000000 Or dprincipal = 8000000 Or dprincipal = 11000000 Then
                                bOkay = False
                            End If
                            If bOkay Then
                                sError &= " For demo only, original Par can not be less than 76,000.00 or greater than 84,000.00 or must equal 5,000,000, 8,000,000 or 11,000,000" & smFeed
                            End If
                        Else
                            ibShortCountOkayToImport += 1
                        End If
                    End If
                Else
                    If dprincipal < 900000 Then
                        If ibShortCountOkayToImport >= 0 Then
                            sError &= " For demo only, Par can not be less than 900,000.00 or greater than 3,000,000.00" & smFeed
                        Else
                            ibShortCountOkayToImport += 1
                        End If
                    End If
                    If dprincipal > 3000000 Then
                        If ibShortCountOkayToImport >= 0 Then
                            sError &= " For demo only, Par can not be less than 900,000.00 or greater than 3,000,000.00" & smFeed
                        Else
                            ibShortCountOkayToImport += 1
                        End If
                    End If
                End If
            End If

        Catch
            dprincipal = 0
            sError &= "Invalid Par: " & TboxPrincipal.Text & smFeed
        End Try

        Try
            ' As with par, a bad rate is caught and zeroed, and a negative rate is flipped. The
            ' rate is stored with five decimals in fields 1 and 40, so 7.25 becomes "7.25000".
            dnoterate = TboxRate.Text
            If dnoterate < 0 Then
                dnoterate *= -1
                TboxRate.Text = Format(dnoterate, "#0.00000")
            End If
            samRecord(1) = Format(dnoterate, "#0.00000")
            samRecord(40) = samRecord(1)

            If bShortFile Then
                If dnoterate < 8 Or dnoterate > 10 Then
                End If
            End If
        Catch
            dnoterate = 0
            sError &= "Invalid Rate: " & TboxRate.Text & smFeed
        End Try

        ' ModDataTestImportDate reports a bad date only through imError, so the value is copied
        ' and reset to 0 before the next date is tested; otherwise the maturity check would also
        ' see the begin date's error.
        samRecord(3) = ModDataTestImportDate(TboxTerm.Text)
        iError = imError
        If imError <> 0 Then
            imError = 0
            sError &= "Invalid Begin date: " & TboxTerm.Text & smFeed & "   " & modErrorMessage(iError) & smFeed
        End If
        samRecord(22) = ModDataTestImportDate(TboxIncome.Text)
        iError = imError
        If imError <> 0 Then
            imError = 0
            sError &= "Invalid Maturity date: " & TboxIncome.Text & smFeed & "   " & modErrorMessage(iError) & smFeed
        End If

        ' The date order check and dterm run only when no earlier field has failed.
        If sError = "" Then
            If modDateYYYY(samRecord(3)) > modDateYYYY(samRecord(22)) Then
                sError &= "Maturity date must be greater than Begin date." & smFeed
                sError &= "   " & TboxTerm.Text & " TO " & TboxIncome.Text & smFeed
            Else
                dterm = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(22), True), 1)
                dterm += 1
            End If
        End If

        Try
            ' A negative column F value is flipped unless it holds issue costs, in which case it
            ' stays negative.
            dpayment = TboxPayment.Text
            If dpayment < 0 Then
                If bColumnFisIssueCosts Then
                Else
                    dpayment *= -1
                    TboxPayment.Text = Format(dpayment, "##.00000")
                End If
            End If

            ' The price is worked out only when par, rate and dates have passed, since every
            ' branch below uses the par.
            If sError = "" Then

                ' Issue costs are taken off par and acquisition costs are added to it, and field
                ' 28 gets the result as a percent of par: par 100,000 with issue costs 2,000 gives
                ' 98,000 and "98.00000".
                If bColumnFisIssueCosts Or bColumnFisAcquisitionCosts Then
                    If bColumnFisIssueCosts Then
                        dpayment = dprincipal - dpayment
                    End If
                    If bColumnFisAcquisitionCosts Then
                        dpayment = dprincipal + dpayment
                    End If
                    samRecord(28) = Format(dpayment / dprincipal * 100, "#0.00000")
                Else
                    ' Below 200 the value is read as a percent of par and converted to an amount,
                    ' so 98.5 on par 100,000 is stored as "98.50000" and gives 98,500; from 200 up
                    ' the value is an amount and the percent is derived from it.
                    If dpayment < 200 Then
                        If dpayment = 0 Then
                            sError &= "Column F Price can not be zero.  If no premimum or discount, set Price as Par." & smFeed
                        Else
                            samRecord(28) = Format(dpayment, "#0.00000")
                            dpayment = dprincipal * (dpayment / 100)
                        End If
                    Else
                        Try
                            If dprincipal = 0 Then Throw New DivideByZeroException()
                            samRecord(28) = Format(dpayment / dprincipal * 100, "#0.00000")
                        Catch
                            sError &= "Invalid Price " & TboxPayment.Text & smFeed
                            sError &= "   Can not determine a %" & smFeed
                        End Try
                    End If
                End If
                ' Field 27 holds the amount. A discount goes to field 4 with "D" and a premium to
                ' field 5 with "P", so 98,500 on par 100,000 gives a 1,500.00 discount; at par
                ' both amounts stay "0.00" and field 6 is not set here.
                samRecord(27) = Format(dpayment, "#,##0.00")
                samRecord(4) = "0.00"
                samRecord(5) = "0.00"
                If dprincipal > dpayment Then
                    samRecord(4) = Format(dprincipal - dpayment, "#,##0.00")
                    samRecord(6) = "D"
                End If
                If dpayment > dprincipal Then ' premium
                    samRecord(5) = Format(dpayment - dprincipal, "#,##0.00")
                    samRecord(6) = "P"
                End If
            End If
        Catch
            dpayment = 0
            ' The message names column F by what it holds: an issue cost, an acquisition cost or a
            ' price.
            If bColumnFisIssueCosts Then
                sError &= "Invalid Column F Issue Cost: " & TboxPayment.Text & smFeed
            ElseIf bColumnFisAcquisitionCosts Then
                sError &= "Invalid Column F Acquisition Cost: " & TboxPayment.Text & smFeed
            Else
                sError &= "Invalid Column F Price: " & TboxPayment.Text & smFeed
            End If
        End Try

        If sError = "" Then
            ' Only a fully valid record gets the derived fields. The adjusted principal, par less
            ' discount plus premium, goes into fields 29 and 33, and field 8 gets the absolute
            ' difference of discount and premium; par 100,000 with a 1,500 discount gives
            ' 98,500.00 and 1,500.00.
            samRecord(14) = "1" ' get all the time fields set
            dincome = samRecord(4) ' discount
            dexpense = samRecord(5) ' premium
            dadjustedprincipal = dprincipal - dincome + dexpense
            samRecord(29) = Format(dadjustedprincipal, "#,##0.00")
            samRecord(33) = samRecord(29)
            ddeferral = dincome - dexpense ' ********* not really deferrals, amortization instead.
            If ddeferral < 0 Then
                ddeferral *= -1
            End If
            samRecord(8) = Format(ddeferral, "#,##0.00")
        End If

        Return sError
    End Function


    ' The EltaLio investor report, as screen 084's.
    Private Sub psubNerEraInvestorReportWithDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Both menu handlers only choose detail or totals before starting the same report.
        bIncludeDetail = True
        psubEltaLioBeginReport()
    End Sub
    Private Sub psubNerEraInvestorReportTotalsOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        bIncludeDetail = False
        psubEltaLioBeginReport()
    End Sub
    Private Sub psubEltaLioBeginReport()
        Dim sMsg As String = smFeed
        ' With no new-record rows and no renewal rows there is nothing to report, so it stops
        ' here.
        If alVALREREL80InvestorSam.Count = 0 And alVALREREL80InvestorRenewals.Count = 0 Then
            sMsg = smFeed
            sMsg = sMsg & "Investor reporting file is empty." & smFeed & smFeed
            qsubOK(sMsg, "Empty file")
            Me.Refresh()
            Exit Sub
        End If
        ' Importing a single fee column (options 1 to 4) stops the report with a caution, because
        ' net proceeds would be calculated from those fees.
        Select Case imVALREREL10ImportMultipleFeesColumnNumber
            Case 1, 2, 3, 4
                sMsg = smFeed
                sMsg = sMsg & cmRed & cmBold & "Caution:" & smFeed
                ' The chosen option is zero-based but smVALREREL10ColumnHeadersPTX is filled from 1,
                ' hence the +1. For example, option 2 (Columns T-U) reads header 3, the T column
                ' text.
                sMsg = sMsg & "Imported fees are for " & smVALREREL10ColumnHeadersPTX(imVALREREL10ImportMultipleFeesColumnNumber + 1) & smFeed
                sMsg = sMsg & "     Net proceeds on the report is calculated using those fees, NOT Proceeds." & smFeed
                sMsg = sMsg & "The report will NOT be correct." & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & "Please import ""Deferral = Proceeds"" or ""all fees"" and try again." & smFeed
                sMsg = sMsg & smFeed
                qsubOK(sMsg, "Report can not be run")
                Exit Sub
            Case 5
                sMsg = smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & "This report can not be run when importing all fees." & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & "Please import ""Deferral = Proceeds"" and try again."
                sMsg = sMsg & smFeed
        End Select
        '********************************************************
        'Get the bad debt file with default values
        Dim alResults As New ArrayList
        Dim sResult As String = "0.00"
        Dim iTemp As String = "5"
        Dim iYears As String = "12"
        Dim sFileBadDebtRatio As String = "FileBadDebt.txt"
        Dim Values() As String

        alResults = moddata.modDataFunReadAnyFileNew(sFileBadDebtRatio, "Getting debt %")
        If alResults.Count > 0 Then
            Try
                Values = Split(alResults(0), "/", , CompareMethod.Text)
                sResult = Values(0)
                If UBound(Values) > 0 Then
                    iTemp = Values(1)
                    If UBound(Values) > 1 Then
                        iYears = Values(2)
                    End If
                End If
            Catch ex As Exception
            End Try
        End If
        If 1 = 0 Then 'not doing this
            'Add Dialog box to receive default values
            sMsg = smFeed
            sMsg = sMsg & "Enter 3 Investor Reporting values separated by ""/""" & smFeed
            sMsg = sMsg & "       Example:  9.37/5/12" & smFeed
            sMsg = sMsg & smFeed
            sMsg = sMsg & "1)  Enter 0 or other Bad Debt percentage.  (0 means do not show any Bad Debt on the report)." & smFeed
            sMsg = sMsg & "            Example:  If Bad Debt ratio is 9.37, enter 9.37" & smFeed
            sMsg = sMsg & "       An invalid entry will be changed to 0" & smFeed
            sMsg = sMsg & smFeed
            sMsg = sMsg & "2)  If Excel column X is blank, a default Management Fee can be used.  (0 means do not assign a Management Fee if column X is blank))." & smFeed
            sMsg = sMsg & "       Enter default Management Fee as dollar amount or percentage.  " & smFeed
            sMsg = sMsg & "       100 or over is a dollar amount" & smFeed
            sMsg = sMsg & "            Example:  500.00  (or 0 to not use a default fee when column X is blank)" & smFeed
            sMsg = sMsg & "       Less than 100 is a percent which will be applied against Net Proceeds" & smFeed
            sMsg = sMsg & "            Example:  4.90 will result in (Net Proceeds * .0490)" & smFeed
            sMsg = sMsg & "       An invalid entry will be changed to 5 (5%)" & smFeed
            sMsg = sMsg & "As of January 4, 2017, either will be reduced by your percentage and investor percentages." & smFeed
            sMsg = sMsg & "       Accordingly, numbers or % should be entered on a GROSS basis with no reduction for column E or Investor percentages." & smFeed
            sMsg = sMsg & smFeed
            sMsg = sMsg & "3)  Reporting period in months from and including Calendar dropdown month of " & modFunGetAlphaFullMonth(sCalcDate) & ", " & sCalcDate.Substring(6, 4) & smFeed
            sMsg = sMsg & "            Example:  12 means the report will span twelve months" & smFeed
            sMsg = sMsg & "            If 12 and Calendar month is January, report includes new records and renewals/modifications for January through December" & smFeed
            sMsg = sMsg & "       An invalid entry will be changed to 12" & smFeed
            sMsg = sMsg & smFeed

            Dim sDefaultOldValues As String = sResult & "/" & iTemp & "/" & iYears
            smHelpDescription = sMsg & cmChar & "Previous entry: " & sDefaultOldValues & smdot & sDefaultOldValues

            Dim bOk As Boolean = qfunOpenAForm(Me, "GETONEVALUE")
            Me.Refresh()
            Dim sRecord As String = ""
            If bOk And moddata.modDialogResult = DialogResult.OK And smHelpDescription <> smsquare Then
                sRecord = smHelpDescription
                smHelpDescription = ""
                alResults = New ArrayList
                alResults.Add(sRecord)
                moddata.modDatasubSaveAnyFileNew(sFileBadDebtRatio, "Getting debt %", alResults, True)
                'also set the values here from the returned values
                sResult = "0"
                iTemp = "5"
                iYears = "12"
                Try
                    Values = Split(sRecord, "/", , CompareMethod.Text)
                    sResult = Values(0)
                    If UBound(Values) > 0 Then
                        iTemp = Values(1)
                        If UBound(Values) > 1 Then
                            iYears = Values(2)
                        End If
                    End If
                Catch
                End Try
                Try
                    dusc80InvestorBadDebtRatio = CDbl(sResult) '1
                Catch
                    dusc80InvestorBadDebtRatio = 0.0#
                End Try
                Try
                    dusc80InvestorManagementFee = CDbl(iTemp) '5
                Catch
                    dusc80InvestorManagementFee = 5.0#
                End Try
                Try
                    dVALREREL80InvestorReportPeriod = CInt(iYears)
                Catch
                    dVALREREL80InvestorReportPeriod = 12
                End Try
            Else
                Exit Sub
            End If
            '********************************************************
            'End Add Dialog Box to receive default values
        End If
        '*********************************************************
        dVALREREL80InvestorReportPeriod = iSecondPeriodMonths
        ' The report spans the screen's month count, with 0 taken as one month. The management fee
        ' and bad-debt ratio are then set to zero, so the thread adds no default fee for rows with
        ' a blank fee.
        If dVALREREL80InvestorReportPeriod = 0 Then
            dVALREREL80InvestorReportPeriod = 1
        End If
        dusc80InvestorManagementFee = 0.0#
        dusc80InvestorBadDebtRatio = 0.0#
        sInvestorNumberString = ""
        sMsg = ""
        smHelpDescription = ""
        sMsg = pfunGetInvestorsForReport()
        ' The chosen investor numbers come back in smHelpDescription; if the all-investors option
        ' 6 is among them, the selection becomes "6" alone, as the prompt says.
        Dim sAns = moddata.ModForm.qfunOptionBox(Me, sMsg, "Report Selection", "M", "C", "", True)
        Me.Refresh()
        If sAns <> "C" Then
            sInvestorNumberString = smHelpDescription
            If InStr(sInvestorNumberString, "6") > 0 Then
                sInvestorNumberString = "6"
            End If
            '**********************
            oThread = New System.Threading.Thread(AddressOf psubThreadForInvestorReport)
            qsubPBarStartoThread(Me, "Investor Report")
        End If
        ' bmCancelPBar is cleared whether or not a report was started.
        bmCancelPBar = False
        Me.Refresh()
    End Sub
    Private Sub psubThreadForInvestorReport()
        Try
            ' bmAllowPBarToCancel is set before the progress bar begins; on an exception,
            ' bmFormReportViewCanPrint is turned back on before the error is shown.
            ModListView.bmAllowPBarToCancel = True
            qsubPBarBeginoThread(Me)
            moddata.imError = 0
            bmCancelPBar = False
            psubThreadForInvestorReportSub()
            qsubPBarEndoThread()

        Catch ex As Exception
            bmFormReportViewCanPrint = True
            qsubThreadExError(ex.Message, ex.ToString)
            moddata.imError = 0
            bmCancelPBar = True
            Exit Sub
        End Try
        moddata.imError = 0
    End Sub
    Private Sub psubThreadForInvestorReportSub()
        Dim smError As String = ""
        ' The progress maximum is the count of both lists, because the two loops below number
        ' their rows as one sequence.
        Dim imMaxCount As Integer = alVALREREL80InvestorSam.Count + alVALREREL80InvestorRenewals.Count
        qsubPBar(-1, imMaxCount, "Creating report records ....") ' 8-21-05
        Dim smEndDate As String = sCalcDate
        Dim smBeginForPrint As String = ""
        Try
            ' The end month is sCalcDate with characters 3 to 4 replaced by 15, moved on by the
            ' period minus one through modAddTime; if that fails, sCalcDate is kept. Both ends are
            ' then compared as modDateYYMM values, and smBeginForPrint keeps the full end date for
            ' the no-records message.
            smEndDate = sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5) ' Day ALWAYS to middle of the month
            smEndDate = ChangeDateToMDY(modAddTime(modGetDate(smEndDate, True), dVALREREL80InvestorReportPeriod - 1, 1))
        Catch
            smEndDate = sCalcDate
        End Try
        smBeginForPrint = smEndDate
        smEndDate = modDateYYMM(smEndDate)
        Dim smBeginDate As String = modDateYYMM(sCalcDate)

        Dim alTemp As System.Collections.ArrayList = New System.Collections.ArrayList
        Dim imLastFasbContractNo As Integer = 0
        Dim smLastContractNo As String = ""
        Dim imLoan As Integer = 0
        For imPass As Integer = 1 To 1 Step 1
            For imLoan = 0 To alVALREREL80InvestorSam.Count - 1 Step 1
                ' Every qfunBumpPbar(imMaxCount)-th row moves the bar and checks for a cancel,
                ' which jumps to GoBottom. There the rows gathered so far are still passed to
                ' modReportingSortWork, but the report view is skipped while bmCancelPBar is set.
                imLastFasbContractNo += 1
                'UPGRADE_WARNING: Bumping PBAR is typically critical and can fire the event many times. Please review CLICK and DOEVENTS KEYWORDS : 2074
                If (imLastFasbContractNo + 1) Mod ModForm.qfunBumpPbar(imMaxCount) = 0 Then
                    qsubPBar(imLastFasbContractNo + 1, 0, " ")
                    If moddata.bmCancelPBar Then GoTo GoBottom
                End If
                Dim smSamLine As String = CStr(alVALREREL80InvestorSam.Item(imLoan)) ' Using the sam file ...
                Dim imSamSV() As String = Split(CStr(alVALREREL80InvestorSam.Item(imLoan)), cmChar, -1, CompareMethod.Text)
                ' A row belongs to the report when its investor number, field 8, occurs in the
                ' selection; with "6", every row except investor 0's is taken.
                If (InStr(sInvestorNumberString, imSamSV(8)) > 0 Or sInvestorNumberString = "6") AndAlso Not (sInvestorNumberString = "6" And imSamSV(8) = "0") Then
                    Dim imCumulativeSam As Integer = 1
                    ' With more than one investor selected, the position of this row's investor in
                    ' the selection string decides its handling. Only position 1 starts a new
                    ' report record; any other position is merged into the record added last
                    ' when it holds the same contract, else it starts its own record, so
                    ' each contract's rows must arrive together with the first listed investor
                    ' first. With "6", the string is one character long, so every row stays
                    ' separate.
                    If Len(sInvestorNumberString) > 1 Then imCumulativeSam = InStr(sInvestorNumberString, imSamSV(8))
                    ' Only rows whose fee date, field 1, falls between the begin and end months
                    ' inclusive are used.
                    If modDateYYMM(imSamSV(1)) >= smBeginDate And modDateYYMM(imSamSV(1)) <= smEndDate Then
                        ' Fields 0 to 4 of the row are written into samRecord before the merge
                        ' decision; a merge's unpack then replaces them with the base record's
                        ' values before its amounts are added.
                        samRecord(30) = imSamSV(0) ' contract number
                        samRecord(3) = imSamSV(1) ' Date of fee
                        samRecord(22) = imSamSV(2)
                        samRecord(27) = imSamSV(3)
                        samRecord(46) = imSamSV(4)
                        ' A default fee fills a blank field 5 only when
                        ' dusc80InvestorManagementFee is non-zero: below 100 it is a percent of
                        ' field 10, so 4.9 on 1,000 gives 49.00; otherwise it is a flat amount.
                        Dim smMgtFee As String = imSamSV(5)
                        If dusc80InvestorManagementFee <> 0 AndAlso Trim(imSamSV(5)) = "" Then
                            Try
                                If dusc80InvestorManagementFee < 100 Then  ' a percent
                                    Dim dMonthlyAccrual As Double = CDbl(imSamSV(10)) ' Monthly accrual
                                    imSamSV(5) = Format((dusc80InvestorManagementFee / 100) * CDbl(imSamSV(10)), "#,##0.00")
                                Else ' a flat fee.
                                    imSamSV(5) = Format(dusc80InvestorManagementFee, "#,##0.00")
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                        'The VALREREL80 report needs to calculate the fee amortization percent (col15) for renewals and mid-month new contracts.
                        Try
                            ' The fee is scaled by field 9 over field 15, so a fee of 200 with 6
                            ' and 12 gives 100.00. A blank fee becomes 0.00, and a value that
                            ' fails to convert leaves field 5 as it was.
                            If Trim(imSamSV(5)) <> "" Then 'Fee (MSTR) = (col6/col16)*col10
                                Dim dFeeAmort As Double = CDbl(imSamSV(10))
                                Dim dSamFee As Double = CDbl(imSamSV(9))
                                dSamFee = dSamFee / CDbl(imSamSV(15))
                                Dim dMgtFee As Double = CDbl(imSamSV(5))
                                imSamSV(5) = Format(dMgtFee * dSamFee, "#,##0.00")
                            Else
                                imSamSV(5) = "0.00"
                            End If
                        Catch
                        End Try
                        ' For example, with investors 2 and 4 selected, investor 4 is found past
                        ' position 1 of the selection string. Its row for a contract therefore
                        ' merges into the record just added for investor 2's row of that contract,
                        ' but opens its own record when the last record is for another contract or
                        ' none exists yet.
                        If imCumulativeSam <> 1 AndAlso (alTemp.Count = 0 OrElse smLastContractNo <> imSamSV(0)) Then imCumulativeSam = 1
                        If imCumulativeSam = 1 Then
                            ' A new record takes the row's fee, fields 6 and 7, the investor's
                            ' name by number, the member ID from field 11 (passed through
                            ' modfunRemoveDiamondsFromID when it holds smdiamond), and three row
                            ' fields joined by smdot in field 11. smLastContractNo then marks this
                            ' record as the target for merges.
                            samRecord(47) = imSamSV(5)
                            samRecord(2) = imSamSV(6) ' No fee
                            samRecord(31) = imSamSV(7)
                            samRecord(9) = sEltaLioParticipantNames(imSamSV(8)) ' invest #
                            If InStr(imSamSV(11), smdiamond) > 0 Then imSamSV(11) = Trim(modfunRemoveDiamondsFromID(imSamSV(11), True))
                            samRecord(10) = Trim(imSamSV(11)) ' member #
                            samRecord(11) = imSamSV(12) & smdot & imSamSV(13) & smdot & imSamSV(14) ' Member name
                            samRecord(12) = Trim(imSamSV(15)) ' dlr #
                            alTemp.Add(modPack())
                            smLastContractNo = imSamSV(0)
                        Else
                            ' A merge unpacks the last record, adds this row's amounts into fields
                            ' 27, 46, 47 and 2, and appends the investor's name to field 9. It
                            ' adds row field 12 to the first smdot part of field 11, so 10.00 and
                            ' 5 give "15.00", then packs the record back over the same entry.
                            modUnpack(CStr(alTemp(alTemp.Count - 1))) 'base record
                            samRecord(27) = Format(CDbl(samRecord(27)) + CDbl(imSamSV(3)), "#,##0.00")
                            samRecord(46) = Format(CDbl(samRecord(46)) + CDbl(imSamSV(4)), "#,##0.00")
                            samRecord(47) = Format(CDbl(samRecord(47)) + CDbl(imSamSV(5)), "#,##0.00")
                            samRecord(2) = Format(CDbl(samRecord(2)) + CDbl(imSamSV(6)), "#,##0.00")
                            samRecord(9) += ", " & sEltaLioParticipantNames(imSamSV(8))
                            Dim imPension() As String = Split(samRecord(11), smdot, -1, CompareMethod.Text)
                            Dim dPension As Double = CDbl(imPension(0)) + CDbl(imSamSV(12))
                            samRecord(11) = Format(dPension, "#0.00") & smdot & imPension(1) & smdot & imPension(2)
                            alTemp(alTemp.Count - 1) = modPack()
                        End If
                    End If
                End If
            Next imLoan
            If alVALREREL80InvestorRenewals.Count > 0 Then
                For imLoan = 0 To alVALREREL80InvestorRenewals.Count - 1 Step 1
                    ' The renewal rows continue the same progress count and follow the same rules.
                    ' smLastContractNo carries over, so a renewal row can merge into the last
                    ' record from the first list.
                    imLastFasbContractNo += 1
                    'UPGRADE_WARNING: Bumping PBAR is typically critical and can fire the event many times. Please review CLICK and DOEVENTS KEYWORDS : 2074
                    If (imLastFasbContractNo + 1) Mod ModForm.qfunBumpPbar(imMaxCount) = 0 Then
                        qsubPBar(imLastFasbContractNo + 1, 0, " ")
                        If moddata.bmCancelPBar Then GoTo GoBottom
                    End If
                    Dim imSamSV() As String = Split(CStr(alVALREREL80InvestorRenewals.Item(imLoan)), cmChar, -1, CompareMethod.Text)
                    If (InStr(sInvestorNumberString, imSamSV(8)) > 0 Or sInvestorNumberString = "6") AndAlso Not (sInvestorNumberString = "6" And imSamSV(8) = "0") Then
                        Dim imCumulativeSam As Integer = 1
                        If Len(sInvestorNumberString) > 1 Then imCumulativeSam = InStr(sInvestorNumberString, imSamSV(8))
                        If modDateYYMM(imSamSV(1)) >= smBeginDate And modDateYYMM(imSamSV(1)) <= smEndDate Then
                            samRecord(30) = imSamSV(0) ' contract number
                            samRecord(3) = imSamSV(1) ' Date of fee
                            samRecord(22) = imSamSV(2)
                            samRecord(27) = imSamSV(3)
                            samRecord(46) = imSamSV(4)
                            If dusc80InvestorManagementFee <> 0 AndAlso Trim(imSamSV(5)) = "" Then
                                Try
                                    If dusc80InvestorManagementFee < 100 Then  ' a percent
                                        imSamSV(5) = Format((dusc80InvestorManagementFee / 100) * CDbl(imSamSV(10)), "#,##0.00")
                                    Else ' a flat fee.
                                        imSamSV(5) = Format(dusc80InvestorManagementFee, "#,##0.00")
                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                            Dim ilast As Integer = UBound(imSamSV)
                            'The VALREREL80 report needs to calculate the fee amortization percent (col15) for renewals and mid-month new contracts.
                            Try
                                If Trim(imSamSV(5)) <> "" Then 'Fee (MSTR) = (col6/col16)*col10
                                    Dim dFeeAmort As Double = CDbl(imSamSV(10))
                                    Dim dSamFee As Double = CDbl(imSamSV(9))
                                    dSamFee = dSamFee / CDbl(imSamSV(15))
                                    imSamSV(5) = Format(CDbl(imSamSV(5)) * dSamFee, "#,##0.00")
                                Else
                                    imSamSV(5) = "0.00"
                                End If
                            Catch
                            End Try
                            If imCumulativeSam <> 1 AndAlso (alTemp.Count = 0 OrElse smLastContractNo <> imSamSV(0)) Then imCumulativeSam = 1
                            If imCumulativeSam = 1 Then
                                samRecord(47) = imSamSV(5)
                                samRecord(2) = imSamSV(6)
                                samRecord(31) = imSamSV(7)
                                samRecord(9) = sEltaLioParticipantNames(imSamSV(8)) ' invest #
                                If InStr(imSamSV(11), smdiamond) > 0 Then imSamSV(11) = Trim(modfunRemoveDiamondsFromID(imSamSV(11), True))
                                samRecord(10) = Trim(imSamSV(11)) ' member #
                                samRecord(12) = Trim(imSamSV(15)) ' dlr #
                                samRecord(11) = imSamSV(12) & smdot & imSamSV(13) & smdot & imSamSV(14) ' Member name
                                Dim smTemp As String = samRecord(11)
                                alTemp.Add(modPack())
                                smLastContractNo = imSamSV(0)
                            Else
                                modUnpack(CStr(alTemp(alTemp.Count - 1))) 'base record
                                samRecord(27) = Format(CDbl(samRecord(27)) + CDbl(imSamSV(3)), "#,##0.00")
                                samRecord(46) = Format(CDbl(samRecord(46)) + CDbl(imSamSV(4)), "#,##0.00")
                                samRecord(47) = Format(CDbl(samRecord(47)) + CDbl(imSamSV(5)), "#,##0.00")
                                samRecord(2) = Format(CDbl(samRecord(2)) + CDbl(imSamSV(6)), "#,##0.00")
                                samRecord(9) += ", " & sEltaLioParticipantNames(imSamSV(8))
                                Dim imPension() As String = Split(samRecord(11), smdot, -1, CompareMethod.Text)
                                Dim dPension As Double = CDbl(imPension(0)) + CDbl(imSamSV(12))
                                samRecord(11) = Format(dPension, "#0.00") & smdot & imPension(1) & smdot & imPension(2)
                                alTemp(alTemp.Count - 1) = modPack()
                            End If
                        End If
                    End If
                Next imLoan
            End If
        Next imPass
GoBottom:
        qsubPBar(3, imMaxCount, "")
        If alTemp.Count > 0 Then
            Dim smProgramTitle As String = "EltaLio Lending Investor Report"
            ' The subtitle is the header text of ListView1's fourth column.
            Dim smSubTitle As String = ListView1.Columns(3).Text
            alFASBErrors = New System.Collections.ArrayList
            Try
                Dim sv() As String
                ' alFASBErrors gets the option line of each chosen investor. The selection is
                ' split on cmChar, and each number indexes alFormOptionArray, whose entry i is
                ' option i; a bad entry stops the loop but keeps the lines already added.
                sv = Split(sInvestorNumberString, cmChar, -1, CompareMethod.Text)
                Dim imLoop As Integer = 0
                For imLoop = 0 To UBound(sv)
                    alFASBErrors.Add(alFormOptionArray.Item(CInt(sv(imLoop))))
                Next imLoop
            Catch ex As Exception
            End Try
            ' The graph state is set up for the report period before alTemp goes to
            ' modReportingSortWork with the keys "03,10", plus "10" as a second key when all
            ' investors are chosen.
            bmGraphAccumulateData = True
            imGraphPeriodInMonths = dVALREREL80InvestorReportPeriod
            ReDim imGraphMonthlyAmounts(imGraphPeriodInMonths), smGraphRowDescriptions(imGraphPeriodInMonths)
            alVALREREL80InvestorGraph = New System.Collections.ArrayList
            Dim smSortPriority1 As String = "03,10"
            Dim smSortPriority2 As String = ""
            If sInvestorNumberString = "6" Then
                smSortPriority1 = "03,10"
                smSortPriority2 = "10"
            End If
            modReportingSortWork(alTemp, smSortPriority1, smSortPriority2, "VALREREL80NEWERAINVESTORREPORT", bIncludeDetail, smProgramTitle, smSubTitle)
            ' imRVWidthReportNumber is saved here and restored after the report view, whether or
            ' not the view opened.
            Dim imSaveIMRVWidthReportNumber As Integer = imRVWidthReportNumber
            If Not bmCancelPBar Then ' Bring up Report View ...
                alTemp = New System.Collections.ArrayList
                imGraphPeriodInMonths = 0
                alVALREREL80InvestorGraph = New System.Collections.ArrayList
                If imGraphPeriodInMonths > 1 Then
                    Try
                        Dim imLoop As Integer = 0
                        'The graphing data must be displayed in the vertical mode at the top of the report
                        alTemp.Add(cmChar & "Investor Report for " & smSubTitle)
                        For imLoop = 0 To alVALREREL80InvestorGraph.Count - 1 Step 1
                            alTemp.Add(CStr(alVALREREL80InvestorGraph.Item(imLoop)))
                        Next imLoop
                        Dim smFileName As String = samCompanies(0, 15)
                        moddata.modDatasubSaveAnyFileNew(smFileName, "ReportView", alTemp, True)
                        ModForm.qsubSetDataObjectFromAFile(smFileName) ' So it can be read in subsequently ...
                        alVALREREL80InvestorGraph = New System.Collections.ArrayList
                        bmFormReportViewShowOkayToGraphMessage = True
                    Catch
                        bmGraphAccumulateData = False
                        imGraphPeriodInMonths = 0
                    End Try
                End If
                ' The report view opens in landscape with bmReportPrinter off and width number 6,
                ' and the previous printer and landscape settings are put back afterwards.
                Dim bmReportPrinterSave As Boolean = bmReportPrinter
                Dim bmLandscapeSave As Boolean = bmLandscape
                bmLandscape = True
                bmReportPrinter = False
                imRVWidthReportNumber = 6
                bmAllowPBarToCancel = True
                smPopulateExcelWithColorColumnFormats = "A,A,A,A,A,D,D,M,M,M,M,M,M,R,M,M,M,M,M,M,M,M,M,M,M,M,M,M,M"
                qfunOpenAForm(FPBarForm, "REPORTVIEW")
                bmReportPrinter = bmReportPrinterSave
                bmLandscape = bmLandscapeSave
                bmFormReportViewCanPrint = True
            End If
            ' The graph state is reset and both graph arrays are redimensioned with upper bound 1
            ' before the next report.
            imRVWidthReportNumber = imSaveIMRVWidthReportNumber
            bmFormReportViewShowOkayToGraphMessage = False
            bmGraphAccumulateData = False
            imGraphPeriodInMonths = 0
            ReDim imGraphMonthlyAmounts(1), smGraphRowDescriptions(1)
        Else
            ' With no matching rows, the message gives the range from sCalcDate's month to
            ' smBeginForPrint's, which holds the computed end date.
            smError = smFeed
            smError = smError & "No Investor Reporting new records, renewals or modifications fall within the requested date range of" & smFeed
            smError = smError & dVALREREL80InvestorReportPeriod & " months" & smFeed
            smError = smError & modFunGetAlphaFullMonth(sCalcDate) & ", " & sCalcDate.Substring(6, 4) & " through " & modFunGetAlphaFullMonth(smBeginForPrint) & ", " & smBeginForPrint.Substring(6, 4) & smFeed
            smError = smError & smFeed
            qsubOK(smError, "No records found")
        End If
        ' alFASBErrors is emptied again once the report is done.
        alFASBErrors = New System.Collections.ArrayList
        imError = 0 ' Reset error number
        qsubPBarEndoThread()
    End Sub
    ''' <summary>
    ''' Besides returning the prompt, this refills alFormOptionArray with options 0 to 5, each
    ''' holding its number, cmChar and the participant name, and then 6 for all investors with
    ''' subtotals. Each option's number therefore equals its index, which the investor report relies
    ''' on when it builds alFASBErrors.
    ''' </summary>
    Private Function pfunGetInvestorsForReport() As String ' displays option column.
        Dim smError As String = ""
        alFormOptionArray = New System.Collections.ArrayList
        smError = smFeed
        smError = smError & "In order for this report to function correctly:" & smFeed
        smError = smError & "     ALL fees should be imported so that all fees can be amortized." & smFeed
        smError = smError & "The fee amortization period corresponds to the import screen Calendar Month and number of Months to Calculate." & smFeed
        smError = smError & smFeed
        smError = smError & "Please select:" & smFeed
        smError = smError & "     1 Investor" & smFeed
        smError = smError & "     Multiple Investors" & smFeed
        smError = smError & "     All Investors A through E" & smFeed
        smError = smError & "     If ""All Investors A through E with subtotals by each deal"" is selected, any other selection(s) will be ignored." & smFeed
        smError = smError & "If EltaLio is included with 1 or more Investors, recognition totals will be inflated because EltaLio's percentage equals the sum of all other Investors." & smFeed
        smError = smError & smFeed
        Dim imEltaLioNumber As Integer = 5 ' A through E ...
        For imLoop As Integer = 0 To imEltaLioNumber Step 1
            alFormOptionArray.Add(Format(imLoop, "#0") & cmChar & sEltaLioParticipantNames(imLoop))
        Next imLoop
        alFormOptionArray.Add(Format(imEltaLioNumber + 1, "#0") & cmChar & "All Investors A through E with subtotals by each deal")
        smError = smError & cmChar
        smError = smError & "Investor #" & cmChar
        smError = smError & "120" & cmChar
        smError = smError & "Investor name from worksheet columns AF through AJ" & cmChar
        smError = smError & "10"
        Return smError
    End Function


End Class
