Partial Class FormVALREREL84ELTALIO

    Private Sub btnEscape_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub btnF11_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' F11 does nothing while LabelF11 is hidden.
        If LabelF11.Visible = False Then Exit Sub
        psubF11()
    End Sub

    Private Sub btnF1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        moddata.ModForm.qsubQuickHelp(pfunRTB1Text)
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub btnF2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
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

    Private Sub btnF3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubCopyListView()
    End Sub

    ' The labels run what their menu items run: Open Excel F7 and Paste F6 the import, Reports F8
    ' the reports list (trial balance, journal voucher and posting file), Copy F3 the list to the
    ' clipboard, Full View F2, Graph F11, Methods F9, Enlarge Help F1 and Finished F4.
    Private Sub LabelF_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LabelF1.MouseUp, LabelF2.MouseUp, LabelF3.MouseUp, LabelF4.MouseUp, LabelF6.MouseUp, LabelF7.MouseUp, LabelF8.MouseUp, LabelF9.MouseUp, LabelF11.MouseUp
        If e.Button <> MouseButtons.Left Then Exit Sub
        Select Case True
            Case sender Is LabelF1 : btnf1_Click(sender, e)
            Case sender Is LabelF2 : btnf2_Click(sender, e)
            Case sender Is LabelF3 : btnf3_Click(sender, e)
            Case sender Is LabelF4 : btnEscape_Click(sender, e)
            Case sender Is LabelF6 : btnf6_Click(sender, e)
            Case sender Is LabelF7 : btnf7_Click(sender, e)
            Case sender Is LabelF8 : btnf8_Click(sender, e)
            Case sender Is LabelF9 : psubF9LoadSetupEditPMethods()
            Case sender Is LabelF11 : btnf11_Click(sender, e)
        End Select
    End Sub

    Private Sub btnF7_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF7()
    End Sub

    Private Sub btnPrintPrefs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubPrintPrefs()
    End Sub

    Private Sub psubShowMarketing_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frm As New FormMarketingRTB
        frm.ShowDialog(Me)
        frm.Dispose()
    End Sub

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
    ''' Paste worksheet records (F6), or calculate the rows of an imported file: the pasted rows are
    ''' read (pfunPasteData), the fee columns chosen and the list filled as of the calendar month by
    ''' the calculation thread.
    ''' </summary>
    Private Sub psubF6()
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
            bIAmLoaded = False
            CBFontSize.Text = "1"
            iSecondPeriodMonths = 0
            alPass1Interest = New ArrayList
            bIAmLoaded = True
        End If
        Label1.Visible = False
        Cursor = Cursors.WaitCursor
        LabelF2.Visible = False
        LabelF8.Visible = False
        LabelF3.Visible = False
        LabelF11.Visible = False
        mMenuF2.Enabled = False
        mMenuF3.Enabled = False
        CBFontSize.Visible = False
        RTB2.Text = pfunRTB2Text()
        psubSetLV1ColumnNames()
        If pfunPasteData() Then
            qfunIsEitherThreadAlive()
            If bTheyPasted Then
                psubGetMultipleFeeColumns()
            End If
            If Not bmCancelPBar Then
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
        If sResp <> "C" Then iChoice = CInt(smHelpDescription)
        smHelpDescription = ""
        alFormOptionArray = New ArrayList
        smReportViewBigTitle = ""

        If iChoice = 0 Then
            smReportViewBigTitle = "Bond listing"
            btnf2_Click(New System.Windows.Forms.Button, New System.EventArgs)
        ElseIf iChoice > 0 Then
            ' Options 9 to 16 repeat reports 2 to 9 without the records.
            If iChoice > 8 Then
                bIncludeDetail = False
                iChoice -= 8
            End If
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
                qsubOK(smFeed & "This report does not support multiple months." & smFeed & smFeed & "Please set Calendar to desired Calculation month with Number of Months to Calculate = 1" & smFeed, "Set reporting period to 1 month")
            Else
                oThread = New System.Threading.Thread(AddressOf psubF8ThreadForJV)
                qsubPBarStartoThread(Me, "Journal Voucher")
            End If
        End If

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

    Private Sub btnf6_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF6()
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


    ' The entry checks of a pasted row, as screen 072's.
    ''' <summary>
    ''' Checks the par, rate, date and price boxes and fills the matching samRecord fields. It
    ''' returns all problems joined by smFeed; an empty string means every field passed.
    ''' </summary>
    Private Function pfuntesttextboxes() As String
        Dim sError As String = ""
        Dim iError As Integer

        ' The override rate is cleared on every validation pass.
        dEIRoverride = 0

        Try
            ' Text is converted implicitly, so non-numeric input throws. The Catch then sets par
            ' to 0 and records the error.
            dprincipal = TboxPrincipal.Text
            ' A negative par is flipped and written back so the box matches the stored record.
            If dprincipal < 0 Then
                dprincipal *= -1
                TboxPrincipal.Text = Format(dprincipal, "#,##0.00")
            End If
            samRecord(2) = Format(dprincipal, "#,##0.00")

            If bShortFile Then
                If Not bmVALREREL72IsOmnibus Then
                    ' Demo limit for non-omnibus files: par must be 76,000 to 84,000, or exactly
                    ' 5,000,000, 8,000,000 or 11,000,000.
                    If dprincipal < 76000 Then
                        ' While ibShortCountOkayToImport is negative, an out-of-range par is
                        ' counted instead of rejected. Starting at -2 lets two such records
                        ' through, and rejections begin once it reaches 0.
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
                    ' Demo limit for omnibus files: par must be 900,000 to 3,000,000.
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
            dnoterate = TboxRate.Text
            If dnoterate < 0 Then
                dnoterate *= -1
                TboxRate.Text = Format(dnoterate, "#0.00000")
            End If
            samRecord(1) = Format(dnoterate, "#0.00000")
            ' Field 40 holds a copy of the note rate.
            samRecord(40) = samRecord(1)

            If bShortFile Then
                If dnoterate < 8 Or dnoterate > 10 Then
                End If
            End If
        Catch
            dnoterate = 0
            sError &= "Invalid Rate: " & TboxRate.Text & smFeed
        End Try

        ' ModDataTestImportDate reports failure through imError, not by throwing. imError is
        ' copied before it is reset, so the message can use the code and the next date check
        ' starts clean.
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

        ' This runs only when every field so far is valid, so both dates can be read here. Only
        ' the years are compared, so a maturity earlier in the same year as the begin date passes
        ' this check.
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
            dpayment = TboxPayment.Text
            ' A negative issue cost is kept as entered, so par minus the cost raises the price
            ' above par. Every other negative column F value is made positive.
            If dpayment < 0 Then
                If bColumnFisIssueCosts Then
                Else
                    dpayment *= -1
                    TboxPayment.Text = Format(dpayment, "##.00000")
                End If
            End If

            ' The price is derived only after par, rate and dates pass, because it is based on
            ' dprincipal.
            If sError = "" Then

                ' When column F holds costs, issue costs are taken off par and acquisition costs
                ' are added to it. For example, par 80,000 with issue cost 1,200 gives a price of
                ' 78,800 and samRecord(28) = 98.50000. If both flags are set, the subtraction runs
                ' first.
                If bColumnFisIssueCosts Or bColumnFisAcquisitionCosts Then
                    If bColumnFisIssueCosts Then
                        dpayment = dprincipal - dpayment
                    End If
                    If bColumnFisAcquisitionCosts Then
                        dpayment = dprincipal + dpayment
                    End If
                    samRecord(28) = Format(dpayment / dprincipal * 100, "#0.00000")
                Else
                    ' A price under 200 is read as a percent of par, and 200 or more as a dollar
                    ' amount. For example, 98.5 on par 80,000 gives 78,800.00; 80,500 on par
                    ' 80,000 gives samRecord(28) = 100.62500. Zero is rejected because it would
                    ' show a 100% discount.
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
                ' samRecord(27) is the dollar price, 4 is the discount, 5 is the premium and 6 is
                ' the D/P flag. When the price equals par, both amounts stay 0.00 and samRecord(6)
                ' keeps its previous value.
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
            If bColumnFisIssueCosts Then
                sError &= "Invalid Column F Issue Cost: " & TboxPayment.Text & smFeed
            ElseIf bColumnFisAcquisitionCosts Then
                sError &= "Invalid Column F Acquisition Cost: " & TboxPayment.Text & smFeed
            Else
                sError &= "Invalid Column F Price: " & TboxPayment.Text & smFeed
            End If
        End Try

        If sError = "" Then
            samRecord(14) = "1" ' get all the time fields set
            ' The amounts are read back from the formatted fields, so they are already rounded to
            ' cents.
            dincome = samRecord(4) ' discount
            dexpense = samRecord(5) ' premium
            ' The result equals the dollar price. For example, par 80,000 with discount 1,200
            ' gives 78,800.00.
            dadjustedprincipal = dprincipal - dincome + dexpense
            samRecord(29) = Format(dadjustedprincipal, "#,##0.00")
            samRecord(33) = samRecord(29)
            ddeferral = dincome - dexpense ' ********* not really deferrals, amortization instead.
            ' Only one of discount or premium is nonzero, so this is the size of whichever
            ' applies, e.g. 1,200.00.
            If ddeferral < 0 Then
                ddeferral *= -1
            End If
            samRecord(8) = Format(ddeferral, "#,##0.00")
        End If

        Return sError
    End Function


    ''' <summary>
    ''' The effective rate (percent) from sBegin to maturity sMaturity that brings the book amount
    ''' dBook (the proceeds) to the face value dFace at the note rate of field 1, as the indexed
    ''' loan stream solves it again at a renewal. Below -9999 when no rate fits; the reason is left
    ''' in smRecalculatingCostBasisEIRerrormessage when bReportError, cleared otherwise.
    ''' dImpactOfFirstAccrual is the interest of the first month already in dBook. The rate found
    ''' is the record's effective rate (16, and 34 that the stream reads).
    ''' </summary>
    Private Function pfunModVALREREL84CalculateARate(ByVal sBegin As String, ByVal sMaturity As String, ByVal dFace As Double, ByVal dBook As Double, ByVal bReportError As Boolean, ByVal dImpactOfFirstAccrual As Double) As Double
        Dim sHoldMaturity As String = samRecord(22)
        samRecord(22) = sMaturity
        Dim dNoteRate As Double = 0
        Try
            dNoteRate = CDbl(samRecord(1))
        Catch ex As Exception
            dNoteRate = 0
        End Try
        Dim dRate As Double = ModFASBConvertibleCostBasis.modfunFASBConvertibleBondPaymentStreamCostBasisRecalculateEIR("", sBegin, dNoteRate, dFace, dBook, dImpactOfFirstAccrual)
        samRecord(22) = sHoldMaturity
        If dRate > -9999 Then samRecord(16) = Format(dRate, "#0.00000") : samRecord(34) = samRecord(16)
        If Not bReportError Then ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage = ""
        Return dRate
    End Function

End Class
