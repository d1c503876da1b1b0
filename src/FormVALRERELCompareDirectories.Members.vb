' Handles the screen's function keys and the work behind them. F6 and F7 bring worksheet rows in,
' either pasted from the clipboard through pfunPasteData or imported from a file by psubF7. psubF7
' then calls psubF6 with bTheFileWasImported set, so the paste step is skipped for rows that are
' already loaded. pfuntesttextboxes checks one record's entry boxes and fills samRecord,
' collecting every error into one text. psubF8ThreadSub builds the reports, allocations and
' journal voucher from almRecords, using the report flags the form shares. F2 and F8 set alGraph
' aside while they run and put it back afterwards.
Partial Class FormVALRERELCompareDirectories

    Private Sub btnEscape_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub btnPrintPrefs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubPrintPrefs()
    End Sub

    Private Sub btnf11_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' F11 does nothing while LabelF11 is hidden.
        If LabelF11.Visible = False Then Exit Sub
        psubF11()
    End Sub

    Private Sub btnf1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' The quick-help view gets the same text that fills RTB1.
        moddata.ModForm.qsubQuickHelp(pfunRTB1Text)
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub btnf2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Only a copy of the graph entries is kept. alGraph itself is replaced, so the report
        ' starts with an empty graph, and the saved entries are added back once the report
        ' returns.
        Dim alScreenGraph As New ArrayList
        ' alGraph holds this screen's graph; it is kept aside while the report runs and put back.
        If alGraph.Count > 0 Then
            alScreenGraph.AddRange(alGraph)
            alGraph = New ArrayList
        End If
        psubPrintListView(True)
        ' The report width number is set back to 1, the value the other report paths also return
        ' to once their report view is done.
        imRVWidthReportNumber = 1
        alGraph = New ArrayList
        If alScreenGraph.Count > 0 Then alGraph.AddRange(alScreenGraph)
    End Sub

    Private Sub btnf3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubCopyListView()
    End Sub

    Private Sub btnf6_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF6()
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
        ' Nothing is read unless the user pasted. For a file import the rows are already in
        ' alPastedArray, and returning True lets psubF6 go on with them.
        If bTheyPasted = False Then Return True
        If bTheFileWasImported = True Then Return True
        ' Each paste resets bThisIsSecondPass and starts from an empty alPastedArray.
        bThisIsSecondPass = False
        alPastedArray = New ArrayList
        Dim bGoodClipboard As Boolean = True
        Dim sError As String = ""
        Try
            ' Only text can become worksheet rows. Any exception from the clipboard check is
            ' turned into an error message instead of being raised.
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
            ' The clipboard is written to the paste file first. In web mode the rows come from
            ' alPasteWeb, which is then emptied so the same rows are not used twice. Otherwise the
            ' rows are read back from the paste file.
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
            ' On any failure the caller sees an empty row list, and the reason is appended to
            ' sRTB2 together with a request to copy again.
            alPastedArray = New ArrayList
            sRTB2 &= sError & smFeed & "Please copy data and paste again." & smFeed
            Refresh()
        End If
        ' The busy panel is closed on both success and failure before the result is returned.
        If ModForm.qPanelDoing.Visible Then qsubDoing(False, "")
        Return bGoodClipboard
    End Function

    ''' <summary>
    ''' The help text of this screen (RTB1; F1 enlarges it): what the calendar date and each
    ''' function key shown on the screen do, with the disclaimer of imported files.
    ''' </summary>
    Private Function pfunRTB1Text() As String
        ' The text is built from cm format markers and smFeed line breaks. The F7 and F6 sections
        ' appear only when those labels are visible, so the help matches the keys the user can
        ' actually see.
        Dim sText As String = cmBold & cmGreen & "File import screen for " & modfunUSCname(smUSCchoice) & smFeed
        sText &= cmItalic & cmFont08 & "(click F1 to enlarge this area)" & smFeed
        sText &= smFeed
        ' In the demo, the help also states the import limit given by ibShortCount.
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




    ' Fields of a bond record the listing reads (the straight-line bond layout of screen 012).
    Private Enum RI
        settlementdate = 3
        CUSIPident = 4
        maturitydate = 12
        orginterest = 24
        faccinterest = 25
        ytmBasis = 26
        securedata = 30
    End Enum

    ' Slots of Group(): 1 the count of records, 9 the par total, 10 par times coupon rate.
    Private Enum R
        rOKCount = 1
        rParTotal = 9
        rGrandTotal = 10
    End Enum

    ' The entry checks of a pasted row, as screen 012's (this screen is its clone).
    ''' <summary>
    ''' Collects all entry errors into one text rather than stopping at the first, so a single
    ''' message can list them all. An empty result means the record fields were filled.
    ''' </summary>
    Private Function pfuntesttextboxes() As String
        ' The function's own name serves as the error accumulator. Each failed check appends a
        ' line, and the later calculation steps run only while it is still empty.
        pfuntesttextboxes = ""

        ' The override rate is cleared on every call, so an override from an earlier record never
        ' carries over.
        dEIRoverride = 0

        Dim iError As Integer

        Try
            ' A negative par is made positive and written back formatted, for example -50000
            ' becomes 50,000.00. Text that cannot convert leaves dprincipal at 0 and adds "Invalid
            ' Par".
            dprincipal = TboxPrincipal.Text

            If dprincipal < 0 Then
                dprincipal = dprincipal * -1
                TboxPrincipal.Text = Format(dprincipal, "#,##0.00")
            End If

            samRecord(2) = Format(dprincipal, "#,##0.00")

            ' The demo accepts only a par from 76,000 to 84,000. Values outside that range add an
            ' error but are still stored in samRecord(2).
            If bShortFile Then
                If dprincipal < 76000 Then
                    pfuntesttextboxes = pfuntesttextboxes & " For demo only, Par can not be less than 76,000.00" & smFeed
                End If

                If dprincipal > 84000 Then
                    pfuntesttextboxes = pfuntesttextboxes & " For demo only, Par can not be more than 84,000.00" & smFeed
                End If
            End If

        Catch
            dprincipal = 0
            pfuntesttextboxes = pfuntesttextboxes & "Invalid Par: " & TboxPrincipal.Text & smFeed
        End Try

        Try
            dnoterate = TboxRate.Text

            If dnoterate < 0 Then
                dnoterate = dnoterate * -1
                TboxRate.Text = Format(dnoterate, "#0.00000")
            End If

            ' The rate is stored twice, in fields 1 and 40, with five decimals.
            samRecord(1) = Format(dnoterate, "#0.00000")
            samRecord(40) = samRecord(1)
        Catch
            dnoterate = 0
            pfuntesttextboxes = pfuntesttextboxes & "Invalid Rate: " & TboxRate.Text & smFeed
        End Try

        ' ModDataTestImportDate reports a problem through imError. The code copies imError and
        ' clears it before building the message, so the next date check starts from 0. A date is
        ' converted with ChangeToMDY only when it passed.
        samRecord(3) = ModDataTestImportDate(TboxTerm.Text)
        iError = imError
        If imError <> 0 Then
            imError = 0
            pfuntesttextboxes = pfuntesttextboxes & "Invalid Begin date: " & TboxTerm.Text & smFeed & _
                "   " & modErrorMessage(iError) & smFeed
        Else
            samRecord(3) = ChangeToMDY(samRecord(3))
        End If

        samRecord(22) = ModDataTestImportDate(TboxIncome.Text)
        iError = imError
        If imError <> 0 Then
            imError = 0
            pfuntesttextboxes = pfuntesttextboxes & "Invalid Maturity date: " & TboxIncome.Text & smFeed & _
                "   " & modErrorMessage(iError) & smFeed
        Else
            samRecord(22) = ChangeToMDY(samRecord(22))
        End If

        ' The order of the dates is compared only when both dates and the numbers parsed.
        ' Otherwise the values from modDateYYYY would not be reliable.
        If pfuntesttextboxes = "" Then
            If modDateYYYY(samRecord(3)) > modDateYYYY(samRecord(22)) Then
                pfuntesttextboxes = pfuntesttextboxes & "Maturity date must be greater than Begin date." & smFeed
                pfuntesttextboxes = pfuntesttextboxes & "   " & TboxTerm.Text & " TO " & TboxIncome.Text & smFeed
            Else
                dterm = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(22), True), 1)
                ' One is added to modCalcTime's result, so a result of 59 gives a term of 60.
                dterm += 1
            End If
        End If

        Try
            dpayment = TboxPayment.Text
            If dpayment < 0 Then
                ' A negative amount is made positive unless column F holds issue costs. In that
                ' case the sign is kept, so -2,000 of costs on a par of 100,000 gives a price of
                ' 102,000.
                If bColumnFisIssueCosts = False Then
                    dpayment = dpayment * -1
                    TboxPayment.Text = Format(dpayment, "##.00000")
                End If
            End If

            If pfuntesttextboxes = "" Then

                ' Issue costs are taken off par: 2,000 of costs on 100,000 par gives a price of
                ' 98,000 and field 28 of "98.00000".
                If bColumnFisIssueCosts = True Then

                    dpayment = dprincipal - dpayment

                    samRecord(28) = Format((dpayment / dprincipal) * 100, "#0.00000")

                ElseIf dpayment < 200 Then
                    samRecord(28) = Format(dpayment, "#0.00000")
                    dpayment = dprincipal * (dpayment / 100)
                Else
                    Try
                        samRecord(28) = Format(dpayment / dprincipal * 100, "#0.00000")
                    Catch
                        pfuntesttextboxes = pfuntesttextboxes & "Invalid Purchase Price " & TboxPayment.Text & smFeed
                        pfuntesttextboxes = pfuntesttextboxes & "   Can not determine a %" & smFeed
                    End Try
                End If

                samRecord(27) = Format(dpayment, "#,##0.00")

                ' Discount and premium both start at zero. A price equal to par leaves both at
                ' "0.00" and does not change field 6.
                samRecord(4) = "0.00"
                samRecord(5) = "0.00"

                ' A price below par stores a discount and marks field 6 "D": par 100,000 and price
                ' 98,500 give 1,500.00. A price above par stores a premium and marks field 6 "P".
                If dprincipal > dpayment Then
                    samRecord(4) = Format(dprincipal - dpayment, "#,##0.00") 'discount
                    samRecord(6) = "D"
                End If
                If dpayment > dprincipal Then
                    samRecord(5) = Format(dpayment - dprincipal, "#,##0.00") 'premium
                    samRecord(6) = "P"
                End If
            End If

        Catch
            dpayment = 0
            If bColumnFisIssueCosts = True Then
                pfuntesttextboxes = pfuntesttextboxes & "Invalid Issue Cost: " & TboxPayment.Text & smFeed
            Else
                pfuntesttextboxes = pfuntesttextboxes & "Invalid Purchase Price: " & TboxPayment.Text & smFeed
            End If
        End Try

        If pfuntesttextboxes = "" Then
            samRecord(14) = "1"

            dincome = samRecord(4)
            dexpense = samRecord(5)

            ' The adjusted principal is par less discount plus premium, which equals the price.
            ' With 100,000 par and a 1,500 discount it is 98,500. The deferral is the size of
            ' whichever of the two is set, here 1,500.
            dadjustedprincipal = dprincipal - dincome + dexpense
            samRecord(29) = Format(dadjustedprincipal, "#,##0.00")

            ddeferral = dincome - dexpense
            If ddeferral < 0 Then
                ddeferral = ddeferral * -1
            End If

            samRecord(8) = Format(ddeferral, "#,##0.00")
        End If

    End Function


    ' The report stream, the file import and the saved settings, as screen 012's (this screen is its clone).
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
        Dim iMaxSaveState = imMaxFields
        imMaxFields = 30
        smAPPU = "PPQ"
        psubModCustomerPPQ()
        smAPPU = smSaveState
        imMaxFields = iMaxSaveState

        modsubInitializeExtraBondFields()

        Dim AmoNetDoneAlreadyArray As New ArrayList

        ' Only the accrual and par-amortization reports recalculate each record. Every other
        ' report takes almRecords exactly as they are.
        If bInterestAccrualReport Or bParAmortizationReport Then
            amCF(2) = sWasDate
            amCF(1) = sParAmortizeThruDate
            Dim sParAmoThroughDateYYMM = modDateYYMM(sParAmortizeThruDate)
            Dim sCalcDateYYMM = modDateYYMM(sWasDate)
            qsubPBar(-1, almRecords.Count, "Calculating Accruals ....")

            For i = 0 To almRecords.Count - 1

                ' The progress bar is updated every 25 records, for example after record 25 and
                ' record 50. Cancel is checked at the same points, so stopping takes effect at the
                ' next multiple of 25.
                If (i + 1) Mod 25 = 0 Then
                    qsubPBar(i + 1, 0, " ")
                    If bmCancelPBar Then
                        Exit For
                    End If
                End If

                ' The packed record is kept, so the interest report can restore it after the
                ' fields below are overwritten for the payment stream.
                Dim smSaveRecord As String = almRecords.Item(i)

                modUnpack(almRecords.Item(i))
                ' Field 13 holds dot-separated parts. Parts 0 to 4 are read below as a begin date
                ' and the two pairs of sort values for fields 9 and 10.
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
                    ' The record is rearranged into an interest-only bond. Type "I", maturity from
                    ' field 12, par from 14, rate from 15 and 12 periods are set before the
                    ' payment stream is built.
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
                    ' The NET stream is used for the NET report and whenever the two report dates
                    ' fall in different months. The plain stream is used only when both dates
                    ' share a YYMM.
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
                    Try
                        If BondPayStream.Count > 0 Then
                            ' The interest in column 2 is summed only for entries whose month lies
                            ' from the calculation month through the par-through month. Entries
                            ' are read in order, and the loop stops at the first one past the end.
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
                    ' The saved record is restored. Field 13 then gets the summed interest, column
                    ' 10 of the last entry split, and the accrual JV label appended. Fields 9 and
                    ' 10 take parts 1 and 2 of the original field 13.
                    modUnpack(smSaveRecord)
                    samRecord(13) += smdot & Format(dInt, "#,##0.00") & smdot & If(sBondPay Is Nothing, "", sBondPay(10)) & smdot & sAccrualJVisFor
                    samRecord(9) = sic(1)
                    samRecord(10) = sic(2)
                    samRecord(3) = smSave
                Else

                    ' For par amortization the record is set to type "3" with field 14 as the
                    ' amount, then calculated once.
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
                            ' A trailing "*" in field 30 triggers a second calculation with the
                            ' first date set to the second. If amCR(3) is positive, it is folded
                            ' into amCR(1) and amCR(2) and zeroed. amCR(1) is then cleared when
                            ' field 31 is set and earlier than the report month, or, when field 31
                            ' is empty, when field 12 is.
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

                    qsubUpdateSamRecord()
                End If
                AmoNetDoneAlreadyArray.Add(modPack())
            Next
            qsubPBar(almRecords.Count + 1, 0, " ")

        Else
            AmoNetDoneAlreadyArray.AddRange(almRecords)
        End If
        ' Each selected filter runs in turn on the result of the one before, for example new
        ' records and then zero balances.
        If Not bmCancelPBar Then
            If bNewRecordsReport Then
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
                ' An empty result shows a message and sets the cancel flag, so no report view,
                ' allocation or journal follows.
                If AmoNetDoneAlreadyArray.Count = 0 Then
                    psubmodLVUpdatePbar(1, "Reading records ...", 1, 10)
                    psubmodLVUpdatePbar(3, "", 11, 0)
                    qsubOK("No records meet the requirements." & smFeed, "Nothing to report")
                    bmCancelPBar = True
                Else
                    If bInterestAccrualReport Or bParAmortizationReport Then
                        If bParAmortizationReport Then
                            imRVWidthReportNumber = 3
                            ' Each report kind has its own width number and sort keys. The accrual
                            ' and amortization reports sort on fields 3, 9 and 10, the NET and
                            ' row-header reports on field 32, and the trial balance on 3, 9, 10
                            ' and 11.
                            modReportingSortWork(AmoNetDoneAlreadyArray, "3,9,10", "9,10", "USCPARAMORTIZATION", bIncludeDetail, ListView1.Columns(2).Text, sExtraReportTitle)

                        ElseIf bInterestAmoNETreport Then
                            imRVWidthReportNumber = 5
                            modReportingSortWork(AmoNetDoneAlreadyArray, "32", "32", "VALREREL12INTERESTAMONET", bIncludeDetail, ListView1.Columns(2).Text, sExtraReportTitle)
                        Else
                            imRVWidthReportNumber = 4
                            modReportingSortWork(AmoNetDoneAlreadyArray, "3,9,10", "9,10", "USCBONDACCRUAL", bIncludeDetail, ListView1.Columns(2).Text, sExtraReportTitle)
                        End If
                    Else
                        ' With RB6 checked, and not doing issue costs, bFASBDiscountIsIncome is
                        ' turned off before the trial balance is built.
                        If RB6.Checked Then
                            If Not bDoingIssueCosts Then
                                bFASBDiscountIsIncome = False
                            End If
                        End If
                        If Not bDoingRowHeaderReport Then
                            modReportingSortWork(AmoNetDoneAlreadyArray, "3,9,10,11", "9,10,11", "VALREREL04TB", bIncludeDetail, ListView1.Columns(2).Text, sExtraReportTitle)
                        Else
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

            ' The report view is always opened landscape and on screen. The user's printer and
            ' orientation settings are restored after it closes.
            Dim bSaveReportPrinter As Boolean = bmReportPrinter
            Dim bSaveLandscape As Boolean = bmLandscape
            bmLandscape = True
            bmReportPrinter = False

            qfunOpenAForm(FPBarForm, "REPORTVIEW")
            imRVWidthReportNumber = 1
            bmReportPrinter = bSaveReportPrinter
            bmLandscape = bSaveLandscape
        End If
        modReportingClear()
        ' Turning the journal off reuses the cancel flag, so allocation and the journal voucher
        ' are both skipped.
        If Not bIncludeTheJournal Then
            bmCancelPBar = True
        End If


        If Not (bmCancelPBar) And bmAllocate Then

            ' Methods and cost centers are read only while their lists are empty. Any read error
            ' in imError stops the allocation step.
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
                salPage.Add(samCompanies(0, 4))
                salPage.Add("As of: " & Date.Now)
                salPage.Add("In, Out = counters for system purposes only.")
                imTitleLines = 3
                ' The allocation report view opens only when an allocation occurred and there are
                ' report columns. It is shown on screen, and the printer setting is restored
                ' afterwards.
                almJVArray = modfunAllocateAllocate(almJVArray, False, True)
                If bmDidAnyAllocationsOccur Then
                    salPage.Add(" ")
                    Dim bAllocPrinterHold As Boolean = bmReportPrinter
                    bmReportPrinter = False
                    salPage.Add(" ")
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
        ' imError is cleared, so an allocation error does not stop the journal voucher.
        imError = 0
        If Not bmCancelPBar Then

            modJVCreateALittleJournalVoucher(sExtraReportTitle)
            If Not bmCancelPBar Then
                qfunOpenAForm(FPBarForm, "REPORTVIEW")
                imRVWidthReportNumber = 1
            End If
        End If

        'Back to Entry screen
        modsubUSCsetSamRecord(smUSCchoice)

        salPage = New ArrayList
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = ""
        smFormReportViewSortStuff = ""

    End Sub

    Private Sub psubF7()

        If LabelF7.Visible Then

            Dim OFD As New OpenFileDialog
            Dim sCrLf As String = ""

            ' bTheFileWasImported is cleared before, after and on every error path. It is True
            ' only around the psubF6 call, so a later paste is never mistaken for a file import.
            bTheFileWasImported = False
            Try
                OFD = OpenFileDialog1
                ' In the trial demo the dialog opens in the current directory on Bonds.xls, unless
                ' a file was opened before, and a note explains the choice.
                If qfunTrialDemo() Then
                    If sExcelReportFileNameOpened = "" Then
                        OFD.InitialDirectory = System.IO.Directory.GetCurrentDirectory
                        OFD.FileName = "Bonds.xls"
                    End If
                    sCrLf = cmBold & "Note:" & smFeed & _
                        "Multiple bond files will be listed." & smFeed & _
                        "The system will initially default to and we suggest starting with:" & smFeed & _
                        cmBold & OFD.FileName & smFeed
                    sCrLf = sCrLf & smFeed
                    sCrLf = sCrLf & "To view the contents of a file, select ""Open a file""" & smFeed & smFeed

                End If

                ' When importing is not allowed, F7 only opens the chosen file in Excel, and no
                ' rows are loaded.
                If Not bmOkayToOpenAndImportAFile Then
                    If sCrLf <> "" Then
                        qsubOK(sCrLf, "Select a file")
                    End If
                    Dim COAF As New ClassOpenAFile
                    OFD.Filter = COAF.ClassOpenAFileBrowseFilters(2)
                    OFD.Title = "Open a file to launch Excel.exe"
                    If OFD.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        sExcelReportFileNameOpened = OFD.FileName
                        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
                        Me.Refresh()
                        qsubShell(OFD.FileName, "", False)
                        bTheFileWasImported = False
                    End If
                Else
                    Try
                        Dim bHeader As Boolean = False
                        Dim sHeaderFileName As String = ""
                        ' The import reads at most iMaxImportColumns (26, A to Z). psubF6 runs
                        ' only when at least one row came back.
                        alPastedArray = qfunOpenImport(Me, sCrLf, OFD, sExcelReportFileNameOpened, bHeader, sHeaderFileName, iMaxImportColumns)
                        sExcelReportFileNameOpened = OFD.FileName
                        If alPastedArray.Count > 0 Then
                            bTheFileWasImported = True
                            psubF6()
                            bTheFileWasImported = False
                        End If
                    Catch
                        bTheFileWasImported = False
                        Try
                            Me.Refresh()
                            qsubOK("Could not import the file.", "Error")
                        Catch
                        End Try
                    Finally
                        bTheFileWasImported = False
                    End Try
                End If

            Catch
            End Try
        End If
        bTheFileWasImported = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        qsubMoveCursor(alMoveCursorArray)

    End Sub

    Private Sub psubSaveInputData()

        ' The presets record keeps the copy row in field 2 and the RB1 choice as "T" or "F" in
        ' field 3, saved as one packed line.
        samRecord(2) = TboxCopyRow.Text
        If RB1.Checked Then
            samRecord(3) = "T"
        Else
            samRecord(3) = "F"
        End If


        Dim arr As New ArrayList
        arr.Add(modPack())
        modDatasubSaveAnyFileNew(smVALRERELPresets, "Input Data", arr, True)

    End Sub

    Private Sub btnf7_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF7()
    End Sub

    Private Sub btnf5_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubSaveInputData()
    End Sub

    ''' <summary>
    ''' Reports (F8): the report stream of the listed records, under the progress bar.
    ''' </summary>
    Private Sub btnf8_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim alGraphSave As New ArrayList
        If alGraph.Count > 0 Then
            alGraphSave.AddRange(alGraph)
            alGraph = New ArrayList
        End If
        ' The report work runs on oThread under the progress bar. The graph is set aside and
        ' restored in the same way as for F2.
        oThread = New System.Threading.Thread(AddressOf psubF8ThreadForJV)
        qsubPBarStartoThread(Me, "Journal Voucher")
        imRVWidthReportNumber = 1
        alGraph = New ArrayList
        If alGraphSave.Count > 0 Then alGraph.AddRange(alGraphSave)
    End Sub

End Class
