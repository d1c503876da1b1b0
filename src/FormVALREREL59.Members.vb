' Builds and prints the schedule of one bond record and runs its reports. psubFillListView turns
' the month strings in samRecord(57) into ListView1 rows, which psubPrintListView prints and
' psubCopyListView copies to the clipboard through the copy file. psubF8PrintJournal asks for a
' report, sets the report flags and starts psubF8ThreadForJV, which runs psubF8ThreadSub on the
' progress-bar thread. That method recalculates or copies the records, builds the report, and can
' go on to allocation, the journal voucher and the report view. The steps pass their data through
' shared fields (salPage, RD, MLV, samRecord, amCF, amCR, bmCancelPBar), so each one resets
' salPage and the report buffers when it finishes.
Partial Class FormVALREREL59

    ''' <summary>
    ''' A row of the schedule with sTitle in its first column and the other columns blank.
    ''' </summary>
    Private Sub psubBlankLine(ByVal sTitle As String)
        ' RD is the shared row buffer and must already be dimensioned; its size decides how many
        ' columns the row has.
        RD(0) = sTitle
        ' Every column after the first gets one space. With RD sized 0 to 7, columns 1 to 7 are
        ' blanked.
        For iCol As Integer = 1 To UBound(RD)
            RD(iCol) = " "
        Next
        salPage.Add(modfunListViewJoin("Y"))
    End Sub

    ''' <summary>
    ''' The blank rows (iSkipRows) that separate one month's activity from the next.
    ''' </summary>
    Private Sub psubSkiprows()
        ' When iSkipRows is zero or negative, no rows are added.
        For iRow As Integer = 1 To iSkipRows
            psubBlankLine("")
        Next
    End Sub

    ''' <summary>
    ''' The column letters (A to G) over the schedule's amount columns, repeated before the recap
    ''' (iBlock 1) and before each year of the monthly schedule (iBlock 2), with the deferral type
    ''' sDType; in the report view the row carries the sFuture format of the captions.
    ''' </summary>
    Private Sub psubColumnLetters(ByVal sFuture As String, ByVal iBlock As Integer, Optional ByVal sDType As String = "")
        ' Only iBlock 1 gives the recap caption; any other value, not just 2, gives the schedule
        ' caption.
        If iBlock = 1 Then
            RD(0) = "Recap: " & sDType
        Else
            RD(0) = "Schedule: " & sDType
        End If
        ' Column iCol gets the letter at offset iCol - 1 from "A", so column 3 gets "C". Columns
        ' past UBound(RD) are skipped, and any column above 7 keeps whatever RD already held.
        For iCol As Integer = 1 To 7
            If iCol <= UBound(RD) Then RD(iCol) = Chr(Asc("A") + iCol - 1)
        Next
        salPage.Add(modfunListViewJoin("Y"))
        ' Only the last MLV entry is rewritten, with sFuture put before the caption, so MLV must
        ' already hold a row at this point. The row added to salPage keeps the caption without the
        ' prefix.
        If sFuture <> "" Then
            RD(0) = sFuture & RD(0)
            MLV(MLV.Count - 1) = Join(RD, cmChar)
        End If
    End Sub

    ''' <summary>
    ''' Paste (F6), or the rows of a file that Open Excel (F7) imported: the rows are read
    ''' (pfunPasteData) and the record is calculated and listed (psubFillListViewForBonds).
    ''' </summary>
    Private Sub psubF6()
        ' The schedule is calculated and listed only when pfunPasteData returns True.
        If pfunPasteData() Then psubFillListViewForBonds()
    End Sub

    ''' <summary>
    ''' Builds salPage in this order: first line marker, title, column captions, one row per list
    ''' item, and an underline after the first item. The page then goes to the printer, and salPage
    ''' is emptied on every path.
    ''' </summary>
    Private Sub psubPrintListView()

        Me.Cursor = Cursors.WaitCursor

        Call qsubDoing(True, "Preparing")

        salPage = New ArrayList
        salPage.Add(cmLineOne)
        Dim s As String = ""
        Try
            ' The title is the part of the name before the first dash, so "A-B" gives "A". A name
            ' with no dash is kept whole.
            Dim sarr As String() = Split(modfunUSCname(smUSCchoice), "-", -1, CompareMethod.Text)
            s = sarr(0)
        Catch
            s = modfunUSCname(smUSCchoice)
        End Try
        salPage.Add(s & cmPageNumber)


        Try
            ' ReDim clears both arrays and sizes them to eight entries, one per printed column; RF
            ' holds one format code per column.
            ReDim modListView.RF(7), modListView.RD(7)
            modListView.RF(0) = "L12"
            modListView.RF(1) = "R17"
            modListView.RF(2) = "R17"
            modListView.RF(3) = "R16"
            modListView.RF(4) = "R18"
            modListView.RF(5) = "R18"
            modListView.RF(6) = "R16"
            modListView.RF(7) = "R18"

            ' The loop stops at Count - 2, so the last column of ListView1 is never printed.
            For iCol As Integer = 0 To ListView1.Columns.Count - 2
                modListView.RD(iCol) = Trim(ListView1.Columns.Item(iCol).Text)
            Next

            salPage.Add(modfunListViewJoin("N"))

            Dim iRow As Integer = 0
            ' The underline goes after the first row (Begin Balances). imTitleLines marks where the
            ' title block ends.
            For iLine As Integer = 0 To ListView1.Items.Count - 1
                For iCol As Integer = 0 To ListView1.Columns.Count - 2
                    modListView.RD(iCol) = Trim(ListView1.Items.Item(iLine).SubItems.Item(iCol).Text)
                Next
                salPage.Add(modfunListViewJoin("N"))
                ' With iRow 0, the underline follows the first row. At that point salPage holds
                ' the marker, title, captions, first row and underline (5 entries), so
                ' imTitleLines becomes 6.
                If iLine = iRow Then
                    salPage.Add("<Underline>")
                    imTitleLines = salPage.Count + 1
                End If
            Next

            Dim bOld As Boolean = bmReportPrinter
            ' The report printer flag is off only for this print, and the old value is restored
            ' afterwards, even when printing fails.
            bmReportPrinter = False
            Try
                qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
            Finally
                bmReportPrinter = bOld
            End Try

        Catch ex As Exception
            ' A failure in building or printing is shown in a message box, and the cleanup below
            ' still runs.
            qsubOK(Err.Description & smFeed & smFeed & ex.ToString & smFeed & qfunPadForBiggerMsgBox(100), "An error occurred")
        End Try

        salPage = New System.Collections.ArrayList

        Call qsubDoing(False, "")
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Asks which report to print (the straight-line/NET report list), sets the report flags for
    ''' that choice and runs the journal-voucher thread; choice 0 is the enlarged view of the
    ''' import schedule. Options 1 to 8 are reports 2 to 9 with records, 9 to 16 the same reports as
    ''' subtotals only.
    ''' </summary>
    Private Sub psubF8PrintJournal()
        ' Every report flag is reset here, so a choice made on an earlier call does not carry
        ' over.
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
            ' This message is only a reminder; the report selection continues after it.
            qsubOK("Reminder ..." & smFeed & "Calculation month is a period spanning " & iSecondPeriodMonths & " months." & smFeed & "Balances are ""as of"" ending month." & smFeed, "Multiple months")
        End If

        ' "C" means cancel and leaves iChoice at -1, so nothing runs. Otherwise the chosen option
        ' number is read from smHelpDescription, which is then cleared.
        Dim sResp As String = ModForm.qfunOptionBox(Me, pfunModReportSetBondReportQuestionsSL(bDoingIssueCosts), "Report Selection", "C", "C", "", True)
        Dim iChoice As Integer = -1
        If sResp <> "C" Then iChoice = CInt(smHelpDescription)
        smHelpDescription = ""
        alFormOptionArray = New ArrayList
        smReportViewBigTitle = ""

        If iChoice = 0 Then
            smReportViewBigTitle = "Bond listing"
            ' Option 0 reuses the F2 button handler with a new button and empty event arguments.
            btnf2_Click(New System.Windows.Forms.Button, New System.EventArgs)
        ElseIf iChoice > 0 Then
            ' Options 9 to 16 repeat reports 2 to 9 without the records.
            If iChoice > 8 Then
                bIncludeDetail = False
                ' For example, option 12 sets bIncludeDetail to False and iChoice to 4, so
                ' imReportNumber becomes 5: the NET report as subtotals only.
                iChoice -= 8
            End If
            ' Options start at report 2, so option 1 gives report 2 (trial balance) and option 8
            ' gives report 9.
            imReportNumber = iChoice + 1
            Select Case imReportNumber
                Case 2
                    ' Trial balance, journal voucher and posting file.
                Case 3
                    ' When bIncludeTheJournal is False, psubF8ThreadSub sets bmCancelPBar after
                    ' the report view, so allocation and the journal voucher are skipped.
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
                    ' sAccrualJVisFor is appended to samRecord(13) of each record by
                    ' psubF8ThreadSub.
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
                ' For example, the accrued interest report with iSecondPeriodMonths of 3 and a
                ' par-through month that differs from amCF(2)'s month shows this message and
                ' starts no thread. The NET report is excluded from this check because it also
                ' sets bInterestAmoNETreport.
                qsubOK(smFeed & "This report does not support multiple months." & smFeed & smFeed & "Please set Calendar to desired Calculation month with Number of Months to Calculate = 1" & smFeed, "Set reporting period to 1 month")
            Else
                ' The thread reads the flags and titles set above through shared fields.
                oThread = New System.Threading.Thread(AddressOf psubF8ThreadForJV)
                qsubPBarStartoThread(Me, "Journal Voucher")
            End If
        End If

        ' Only the accrual, NET and par flags are cleared here. The other flags are reset at the
        ' start of the next call.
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
    ''' Yes copies the list as shown, No copies it with columns and rows switched, and Cancel copies
    ''' nothing. Any copy is first saved to smUSCcopyfile, and the clipboard is then filled from
    ''' that file.
    ''' </summary>
    Private Sub psubCopyListView()

        Me.Cursor = Cursors.WaitCursor

        Dim sMsg As String = "The schedule can be copied in its current format or columns and rows can be switched."
        sMsg = sMsg & smFeed

        sMsg = sMsg & "Yes = Current format" & smFeed
        sMsg = sMsg & "No  = Switch columns and rows" & smFeed
        sMsg = sMsg & smFeed
        Dim sChoice As String = qfunMsgBox(sMsg, "Output format?", "YNC", "Y", "")

        Me.Refresh()

        If sChoice <> "C" Then
            Call qsubDoing(True, "Copying schedule")

            Me.Cursor = Cursors.WaitCursor

            salPage = New ArrayList
            If sChoice = "Y" Then
                salPage = modfunListViewCopyRegular(ListView1, False)
            Else
                salPage = modfunListViewCopySwitch(ListView1, 5, False)

            End If
            ' bLVwasCopied is set only when the list has more than 30 items; exactly 30 leaves it
            ' False.
            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True
            Else
                bLVwasCopied = False
            End If

            Try
                ' The save must come first, because the clipboard is loaded from the saved file.
                Call modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)
                Call qsubSetDataObjectFromAFile(smUSCcopyfile)
                Dim i As Integer = salPage.Count
                ' The count is the number of lines in salPage, and modfunPlural picks between the
                ' two phrases by that count.
                sMsg = i & modfunPlural(i, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & "The same data was also saved in this tab delimited file:" & smFeed
                sMsg = sMsg & ModdataFunGetOurFolderPathAndFileName(smUSCcopyfile) & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & smFeed
                Call qsubOK(sMsg & qfunPadForBiggerMsgBox(100), "Copy complete")
            Catch ex As Exception
                Call qsubOK(Err.Description & smFeed & smFeed & ex.ToString & smFeed & qfunPadForBiggerMsgBox(100), "An error occurred")
            End Try

            Call qsubDoing(False, "")
        End If

        salPage = New System.Collections.ArrayList
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub psubSetLV1ColumnNames()

        samRecord(14) = "1"                               'this is 1 if rows in spreadsheet are blank for cash flow schedule
        bFASBZERORATEOKAY = False
        ' The schedule's columns keep the captions the designer gives them (month, interest, par,
        ' deferral and carrying amount).

        ModInvokeDelegates.ModInvokeListViewItemsClear(ListView1)
        ' The report widths of ListView1 are read only when bIAmLoaded is False.
        If Not bIAmLoaded Then
            imRVWidthReportNumber = 1
            modLVsubgetReportWidths(ListView1)
        End If
    End Sub

    ''' <summary>
    ''' Fills ListView1 with the record's schedule, a row a month of aldays from the months that
    ''' modfunFASBBondPrincipalReductions ran (samRecord(57), its changes applied), in the columns
    ''' psubDisplayASchedule prints: B In (Out), C PriorF*Rate, D the month's recognition,
    ''' E PriorH*EIR, F Par, G the deferral balance, H the carrying amount; the Begin Balances row
    ''' holds the values before the changes (42, 48, 49), quarter and annual totals of B to E follow
    ''' when CB1 asks. Print and Copy Schedule are offered once it holds months.
    ''' </summary>
    Private Sub psubFillListView()
        Dim alCells As New ArrayList
        ' samRecord(57) holds one month per smdot-separated part, with its fields separated by
        ' "\". Only as many months as aldays has entries are used, so 5 month strings with 3
        ' aldays entries give 3 rows.
        Dim saMonths() As String = Split(samRecord(57), smdot, -1, CompareMethod.Text)
        For m As Integer = 0 To Math.Min(UBound(saMonths), aldays.Count - 1)
            Dim sa() As String = Split(saMonths(m), "\", -1, CompareMethod.Text)
            ' For example, with sa(1) 1000, sa(9) 100, sa(11) 950 and sa(15) 20: B is 120.00, F is
            ' 900.00, G is 50.00 and H is 950. A month with fewer than 17 fields, or with
            ' non-numeric amounts in the fields converted here, raises an exception that this
            ' method does not catch.
            Dim dPar As Double = CDbl(sa(1)) - CDbl(sa(9))
            alCells.Add(Split(CStr(aldays(m)), cmChar)(0) & cmChar & Format(CDbl(sa(15)) + CDbl(sa(9)), "#,##0.00") & cmChar & sa(15) & cmChar & sa(8) & cmChar & sa(16) & cmChar & Format(dPar, "#,##0.00") & cmChar & Format(Math.Abs(dPar - CDbl(sa(11))), "#,##0.00") & cmChar & sa(11))
        Next
        ' The begin row is four blanks followed by samRecord 42, 48 and 49 in the last three
        ' columns. bShowQuarterlyTotals is passed for both total options.
        modsubFASBBondFillSchedule(ListView1, {" ", " ", " ", " ", samRecord(42), samRecord(48), samRecord(49)}, alCells, 4, iEndingFiscalMonth, bShowQuarterlyTotals, bShowQuarterlyTotals)
        ' Print and Copy are enabled exactly when at least one month row was built.
        LabelF2.Visible = alCells.Count > 0
        LabelF3.Visible = LabelF2.Visible
        mMenuF2.Enabled = LabelF2.Visible
        mMenuF3.Enabled = LabelF2.Visible
    End Sub

    Private Sub psubF8ThreadForJV()
        Try
            ' Any exception is reported through qsubThreadExError and marks the run as cancelled.
            ' imError is cleared on every path.
            qsubPBarBeginoThread((Me))
            imError = 0
            bmCancelPBar = False
            psubF8ThreadSub()
            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString())
            imError = 0
            bmCancelPBar = True
            Exit Sub
        End Try
        imError = 0
    End Sub


    ''' <summary>
    ''' For accrual and par reports, every record is recalculated into AmoNetDoneAlreadyArray; for
    ''' other reports the stored records are used as they are. The list is then filtered, sorted
    ''' into the report and shown. Unless the run was cancelled, allocation and the journal voucher
    ''' follow.
    ''' </summary>
    Private Sub psubF8ThreadSub()
        almJVLineAmounts = New ArrayList
        almJVArray = New ArrayList
        almMethods = New ArrayList
        almCostCenters = New ArrayList
        imError = 0
        salPage = New ArrayList
        bmCancelPBar = False
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        'Read Customer
        Dim smSaveState = smAPPU
        ' smAPPU and imMaxFields are swapped only while psubModCustomerPPQ runs, and then
        ' restored.
        Dim iMaxSaveState = imMaxFields
        imMaxFields = 30
        smAPPU = "PPQ"
        psubModCustomerPPQ()
        smAPPU = smSaveState
        imMaxFields = iMaxSaveState

        modsubInitializeExtraBondFields()

        Dim AmoNetDoneAlreadyArray As New ArrayList

        If bInterestAccrualReport Or bParAmortizationReport Then
            ' amCF(2) becomes the calculation date and amCF(1) the par-through date. The YYMM
            ' strings below bound the months that are summed.
            amCF(2) = sWasDate
            amCF(1) = sParAmortizeThruDate
            Dim sParAmoThroughDateYYMM = modDateYYMM(sParAmortizeThruDate)
            Dim sCalcDateYYMM = modDateYYMM(sWasDate)
            qsubPBar(-1, almRecords.Count, "Calculating Accruals ....")

            For i = 0 To almRecords.Count - 1

                ' Progress and cancellation are checked every 25 records, so after a cancel up to
                ' 24 more records may be processed.
                If (i + 1) Mod 25 = 0 Then
                    qsubPBar(i + 1, 0, " ")
                    If bmCancelPBar Then
                        Exit For
                    End If
                End If

                ' The packed record is kept so that it can be restored after the payment stream
                ' has overwritten samRecord fields. Only fields 13, 9, 10 and 3 change from it.
                Dim smSaveRecord As String = almRecords.Item(i)

                modUnpack(almRecords.Item(i))
                ' The parts of samRecord(13) supply field 3 (part 0) for accrual, fields 9 and 10
                ' for accrual (parts 1 and 2), and fields 9 and 10 for par (parts 3 and 4).
                Dim sic() = Split(samRecord(13), smdot, -1, CompareMethod.Text)

                If bInterestAccrualReport Then
                    Dim smSave = samRecord(3)
                    Dim sJVThroughDte = amCF(2)
                    If bInterestAmoNETreport Then
                        sJVThroughDte = sParAmortizeThruDate
                    Else
                        sJVThroughDte = sParAmortizeThruDate
                        samRecord(3) = sic(0)
                    End If
                    samRecord(6) = "I"
                    samRecord(5) = "0.00"
                    samRecord(22) = samRecord(12)
                    samRecord(2) = samRecord(14)
                    samRecord(8) = samRecord(4)
                    samRecord(29) = samRecord(17)
                    samRecord(1) = samRecord(15)
                    samRecord(16) = "0.00000"
                    samRecord(20) = "12"

                    Dim iLoopForMonths = iSecondPeriodMonths
                    Dim dInt As Decimal = 0

                    Dim sSettlementDate As String = ""
                    sSettlementDate = samRecord(31)

                    Dim BondPayStream As ArrayList
                    ' The NET report always uses the NET stream. Other accrual reports use the
                    ' plain stream only when amCF(1) and amCF(2) fall in the same month.
                    If bInterestAmoNETreport Then
                        BondPayStream = modfunFASBBondPaymentStreamForNETreporting(False, sJVThroughDte, sSettlementDate)
                    Else
                        If modDateYYMM(amCF(1)) = modDateYYMM(amCF(2)) Then
                            BondPayStream = modfunFASBBondPaymentStream(False, sJVThroughDte, sSettlementDate)
                        Else
                            BondPayStream = modfunFASBBondPaymentStreamForNETreporting(False, sJVThroughDte, sSettlementDate)
                        End If
                    End If
                    Dim sBondPay() As String = Nothing
                    Dim iPayLoop As Integer = 0
                    ' Field 2 is summed over the stream rows from the calculation month through
                    ' the par-through month. Earlier rows are skipped, and the first later row
                    ' ends the loop, so the stream is read in date order. An exception keeps
                    ' whatever was summed up to that point.
                    Try
                        If BondPayStream.Count > 0 Then
                            For iPayLoop = 0 To BondPayStream.Count - 1
                                sBondPay = Split(CStr(BondPayStream(iPayLoop)), cmChar, -1, CompareMethod.Text)
                                If modDateYYMM(sBondPay(0)) < sCalcDateYYMM Then
                                    Continue For
                                ElseIf modDateYYMM(sBondPay(0)) > sParAmoThroughDateYYMM Then
                                    Exit For
                                Else
                                    dInt = dInt + CDec(sBondPay(2))
                                End If
                            Next
                        End If
                    Catch
                    End Try
                    modUnpack(smSaveRecord)
                    ' For example, dInt of 1234.5 is written as "1,234.50". The next part is field
                    ' 10 of the last row split, which may be the first row past the window.
                    samRecord(13) += smdot & Format(dInt, "#,##0.00") & smdot & If(sBondPay Is Nothing, "", sBondPay(10)) & smdot & sAccrualJVisFor
                    samRecord(9) = sic(1)
                    samRecord(10) = sic(2)
                    samRecord(3) = smSave
                Else

                    ' Par branch: the record is calculated for the par-through period.
                    samRecord(6) = "3"
                    samRecord(4) = samRecord(14)
                    samRecord(5) = "0.00"
                    samRecord(18) = ""
                    samRecord(19) = "0.00"
                    samRecord(20) = "0"
                    samRecord(8) = ""
                    samRecord(9) = sic(3)
                    samRecord(10) = sic(4)
                    qsubCalcOneRecord(i + 1)

                    Try
                        If samRecord(30) <> "" Then
                            ' An ID ending in "*" is recalculated with amCF(1) set to amCF(2). Any
                            ' amount in amCR(3) is then folded into amCR(1) and amCR(2). amCR(1)
                            ' is zeroed when the settlement date (field 31), or field 12 if there
                            ' is no settlement date, falls in a month before the calculation
                            ' month.
                            If samRecord(30).Substring(Len(samRecord(30)) - 1, 1) = "*" Then
                                Dim sSaveDate = amCF(1)
                                amCF(1) = amCF(2)
                                qsubCalcOneRecord(i + 1)
                                amCF(1) = sSaveDate
                                If amCR(3) > 0 Then
                                    amCR(1) += amCR(3)
                                    amCR(2) += amCR(3)
                                    amCR(3) = 0
                                    amCR(5) = 0
                                    amCR(6) = 0

                                    If samRecord(31) <> "" Then
                                        If modDateYYMM(samRecord(31)) < modDateYYMM(amCF(2)) Then
                                            amCR(1) = 0
                                        End If
                                    ElseIf modDateYYMM(samRecord(12)) < modDateYYMM(amCF(2)) Then
                                        amCR(1) = 0
                                    End If
                                End If
                            End If
                        End If
                    Catch
                    End Try

                    ' The calculated results are written back into samRecord before the record is
                    ' packed.
                    qsubUpdateSamRecord()
                End If
                ' Records are added in almRecords order, one per record processed.
                AmoNetDoneAlreadyArray.Add(modPack())
            Next
            qsubPBar(almRecords.Count + 1, 0, " ")

        Else
            AmoNetDoneAlreadyArray.AddRange(almRecords)
        End If
        If Not bmCancelPBar Then
            If bNewRecordsReport Then
                ' The filters run in a fixed order, each taking the output of the one before.
                AmoNetDoneAlreadyArray = pfunModReportNewRecordsOnly(AmoNetDoneAlreadyArray, sCalcDate)
            End If
            If bZeroBalanceReport Then
                AmoNetDoneAlreadyArray = pfunModReportZeroBalanceRecordsOnly(AmoNetDoneAlreadyArray)
            End If
            If bTakeAllThisMonth Then
                AmoNetDoneAlreadyArray = pfunModReportTakeAllThisMonth(AmoNetDoneAlreadyArray)
            End If

            imRVWidthReportNumber = 2
            Try
                ' An empty list shows this message and sets cancel, which skips the report view,
                ' allocation and the journal voucher.
                If AmoNetDoneAlreadyArray.Count = 0 Then
                    psubmodLVUpdatePbar(1, "Reading records ...", 1, 10)
                    psubmodLVUpdatePbar(3, "", 11, 0)
                    qsubOK("No records meet the requirements." & smFeed, "Nothing to report")
                    bmCancelPBar = True
                Else
                    ' Par, NET and accrual reports each have their own layout and width. The NET
                    ' report groups on field 32, and the other two group on fields 3, 9 and 10.
                    If bInterestAccrualReport Or bParAmortizationReport Then
                        If bParAmortizationReport Then
                            imRVWidthReportNumber = 3
                            modReportingSortWork(AmoNetDoneAlreadyArray, "3,9,10", "9,10", "USCPARAMORTIZATION", bIncludeDetail, ListView1.Columns(2).Text, sExtraReportTitle)

                        ElseIf bInterestAmoNETreport Then
                            imRVWidthReportNumber = 5
                            modReportingSortWork(AmoNetDoneAlreadyArray, "32", "32", "VALREREL12INTERESTAMONET", bIncludeDetail, ListView1.Columns(2).Text, sExtraReportTitle)
                        Else
                            imRVWidthReportNumber = 4
                            modReportingSortWork(AmoNetDoneAlreadyArray, "3,9,10", "9,10", "USCBONDACCRUAL", bIncludeDetail, ListView1.Columns(2).Text, sExtraReportTitle)
                        End If
                    Else
                        If RB6.Checked Then
                            ' Outside issue costs, RB6 turns bFASBDiscountIsIncome off; it is not
                            ' restored in this method.
                            If Not bDoingIssueCosts Then
                                bFASBDiscountIsIncome = False
                            End If
                        End If
                        If Not bDoingRowHeaderReport Then
                            modReportingSortWork(AmoNetDoneAlreadyArray, "3,9,10,11", "9,10,11", "VALREREL04TB", bIncludeDetail, ListView1.Columns(2).Text, sExtraReportTitle)
                        Else
                            ' The row header report groups on field 32 only and never reaches the
                            ' journal voucher.
                            modReportingSortWork(AmoNetDoneAlreadyArray, "32", "32", "VALREREL04TB", bIncludeDetail, ListView1.Columns(2).Text, sExtraReportTitle)
                            bIncludeTheJournal = False
                        End If

                    End If
                End If
            Catch ex As Exception
                qsubInternalError("An error occurred while building the report." & smFeed, ex.ToString() & smFeed)
                bmCancelPBar = True
            End Try
        End If
        AmoNetDoneAlreadyArray = New ArrayList

        If Not bmCancelPBar Then

            Dim bSaveReportPrinter As Boolean = bmReportPrinter
            Dim bSaveLandscape As Boolean = bmLandscape
            ' The report view always opens in landscape with the report printer flag off; both
            ' values are restored afterwards.
            bmLandscape = True
            bmReportPrinter = False

            qfunOpenAForm(FPBarForm, "REPORTVIEW")
            imRVWidthReportNumber = 1
            bmReportPrinter = bSaveReportPrinter
            bmLandscape = bSaveLandscape
        End If
        modReportingClear()
        ' Reports without a journal stop here by setting cancel.
        If Not bIncludeTheJournal Then
            bmCancelPBar = True
        End If


        If Not (bmCancelPBar) And bmAllocate Then

            ' Methods and cost centers are read only when their lists are empty, and cost centers
            ' only when reading the methods did not set imError.
            If almMethods.Count = 0 Then
                modAllocateReadMasterMethods()
            End If

            If imError = 0 Then
                If almCostCenters.Count = 0 Then
                    modAllocateReadCostCenters()
                End If
            End If

            If imError = 0 Then

                bmDidAnyAllocationsOccur = False
                smJVLineDebits = ""
                ' The allocation page starts with three title lines: company, time and a counter
                ' note. imTitleLines matches that count.
                salPage.Add(samCompanies(0, 4))
                salPage.Add("As of: " & Date.Now)
                salPage.Add("In, Out = counters for system purposes only.")
                imTitleLines = 3
                almJVArray = modfunAllocateAllocate(almJVArray, False, True)
                If bmDidAnyAllocationsOccur Then
                    salPage.Add(" ")
                    Dim bAllocPrinterHold As Boolean = bmReportPrinter
                    bmReportPrinter = False
                    salPage.Add(" ")
                    ' The allocation report is shown only when allocations occurred and MLVColumns
                    ' holds columns. salPage is emptied afterwards either way.
                    If MLVColumns.Count > 0 Then
                        imRVWidthReportNumber = 9
                        qfunOpenAForm(FPBarForm, "REPORTVIEW")
                        imRVWidthReportNumber = 1
                    End If
                    bmReportPrinter = bAllocPrinterHold
                    salPage = New ArrayList
                End If
            End If

        End If
        imError = 0
        If Not bmCancelPBar Then

            ' The voucher is built with the report title and shown only if building it did not
            ' cancel.
            modJVCreateALittleJournalVoucher(sExtraReportTitle)
            If Not bmCancelPBar Then
                qfunOpenAForm(FPBarForm, "REPORTVIEW")
                imRVWidthReportNumber = 1
            End If
        End If

        'Back to Entry screen
        modsubUSCsetSamRecord(smUSCchoice)

        ' The shared report buffers are cleared so that the next report starts empty.
        salPage = New ArrayList
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = ""
        smFormReportViewSortStuff = ""

    End Sub

    Private Sub InputRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubRefreshInput()
    End Sub

End Class
