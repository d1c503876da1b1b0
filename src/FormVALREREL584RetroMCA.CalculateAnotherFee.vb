' Lets the user choose one fee, or every fee, for a deferral recalculation, runs the shared
' calculation routine psubF6 for each choice, and for the every-fee option exports a balance table
' to Excel; it also holds a find menu handler and the form's resize layout. The fee choice travels
' through the shared selector imVALREREL584FeeToImport, which both the description function and
' psubF6 depend on, while alReDoArray, alPastedArray, bTheyPasted and bCalculatingAnotherFee are
' moved or set around every psubF6 call. Results come back through module-level totals that must
' be read straight after each run. bmCancelPBar carries cancellation from the dialog, the
' busy-file checks and the progress bar, and it decides whether work goes on and whether the
' cancel message appears.
Partial Public Class FormVALREREL584RetroMCA
    Inherits MasterForm

#Region "Calculations"

    ''' <summary>
    ''' Runs in three stages: a dialog loop that gets the user's choice, a busy-file check, and then
    ''' either a single psubF6 run or an all-fees run that fills a ListView and exports it. With
    ''' eight fees, for example, the menu lists 1 to 8 plus 9 for all fees. Entering 3 runs fee 3
    ''' alone. Entering 9 runs every fee and exports. Entering 0, 10 or text shows the menu again,
    ''' and Cancel ends the method.
    ''' </summary>
    Private Sub CalculateAnotherFee_click(sender As Object, e As EventArgs)

        Try
            ' Clears the progress-bar suffix left by an earlier run, because the all-fees loop
            ' writes a per-fee suffix into it.
            sAdditionalMessageForPbar = ""
            Dim sMes As String = ""
            bCalculatingAnotherFee = False
            ' Without rows waiting in alReDoArray there is nothing to feed psubF6, so the method
            ' stops before showing the dialog.
            If alReDoArray.Count = 0 Then Exit Sub

            sMes = smFeed
            sMes += "Please select which Deferral to import." & smFeed
            Dim sHeader As String = sMes
            Dim s1 As String = ""

            Dim sChosen As String = "STAY"
            ' Set only when the user picks the last menu entry, the one after the real fees. It
            ' chooses the all-fees export branch further down instead of the single psubF6 run.
            Dim bSKjUSTGETITDONE As Boolean = False
            ' Loops until a valid choice sets sChosen to "GO". Invalid input uses Continue Do to
            ' show the menu again. A failed or cancelled dialog leaves through the Exit Sub at the
            ' bottom of the loop.
            Do While sChosen = "STAY"
                sMes = sHeader
                ' Range text for the prompt, one wider than the fee count because the extra number
                ' means all fees. With 8 fees it reads "Fee 1 through 9".
                s1 = "Fee 1 through " & imVALREREL584FeesToImportTotalCount + 1
                For a1 As Integer = 1 To imVALREREL584FeesToImportTotalCount

                    ' modfunVALREREL584GetFeeDescription reads imVALREREL584FeeToImport, so the selector
                    ' must be set before every description call.
                    imVALREREL584FeeToImport = a1
                    sMes += a1 & " = " & ModVALREREL584.modfunVALREREL584GetFeeDescription() & smFeed
                Next

                sMes += imVALREREL584FeesToImportTotalCount + 1 & " = All Deferrals and export balances to Excel" & smFeed
                sMes += "(If you Cancel the selected process, the Deals file will likely need to be imported again)" & smFeed
                sMes += smFeed

                ' Resets the selector after the descriptions have been built, so a cancelled
                ' dialog leaves no fee selected.
                imVALREREL584FeeToImport = 0

                ' The prompt and the range text are passed to the GETONEVALUE form through
                ' smHelpDescription, and the entered value comes back through the same field, as
                ' the CInt below shows.
                smHelpDescription = sMes & smFeed & cmChar & s1 & smdot & "1"
                Dim bOpened As Boolean = qfunOpenAForm(Me, "GETONEVALUE")
                bmCancelPBar = False
                ' Parses only when the form opened, returned OK, and gave back something other
                ' than smsquare. Any other outcome falls to the cancel lines after the Try.
                If bOpened And modDialogResult = Windows.Forms.DialogResult.OK And smHelpDescription <> smsquare Then
                    Try

                        ' Non-numeric text makes CInt throw, and the Catch below sends control
                        ' back to show the menu again.
                        imVALREREL584FeeToImport = CInt(smHelpDescription)
                        If imVALREREL584FeeToImport > 0 And imVALREREL584FeeToImport <= imVALREREL584FeesToImportTotalCount Then

                            smUCS584FeeToImportDescription = ModVALREREL584.modfunVALREREL584GetFeeDescription()


                            sChosen = "GO"

                        ElseIf CStr(imVALREREL584FeesToImportTotalCount + 1) = smHelpDescription Then
                            ' The all-fees choice also sets the selector to 1 so that it holds a
                            ' valid fee, but the all-fees loop sets it again for each fee anyway.
                            imVALREREL584FeeToImport = 1
                            bSKjUSTGETITDONE = True
                            sChosen = "GO"
                        End If

                        ' With sChosen at "GO" the loop condition fails and the loop ends. With
                        ' sChosen still at "STAY", for example input 0 or N+2, the menu is shown
                        ' again.
                        Continue Do

                    Catch ex As Exception

                        Continue Do

                    End Try
                End If

                ' Reached only when the dialog failed, was cancelled or returned smsquare. Exit
                ' Sub skips the resets at the end of the method, so bmCancelPBar is still True
                ' when it returns.
                sChosen = "GO"
                bmCancelPBar = True
                Exit Sub

            Loop

            ' samCompanies(0, 15) is also the workbook path given to modLVfunPopulateExcel below.
            ' If that file is in use, the run is cancelled before any calculation starts.
            If moddatafunIsFileBusy(ModCustomer.samCompanies(0, 15)) Then

                bmCancelPBar = True
            End If

            If bmCancelPBar = False Then

                Dim lv As New ListView

                Dim i As Integer
                Dim SecondParagraph As String
                Dim temp As String
                If bSKjUSTGETITDONE = True Then

                    ' A second file in the user folder is checked too. When it is busy the method
                    ' exits at once, skipping both the cancel message and the final resets.
                    temp = "BELTERA-PopulateExcel.xlsx"
                    temp = modfungetVALRERELUserFolderpath() & temp
                    If moddata.moddatafunIsFileBusy(temp) Then
                        moddata.bmCancelPBar = False
                        Exit Sub
                    End If

                    'For the monthly, Y-T-D, LTD

                    Dim dSumPortionB As Double = 0
                    ' Running column totals for the sheet's columns B to F: income balance,
                    ' expense balance, monthly, year-to-date and LTD. Each section sets them back
                    ' to zero before it starts.
                    Dim dSumPortionC As Double = 0
                    Dim dSumPortionD As Double = 0
                    Dim dSumPortionE As Double = 0
                    Dim dSumPortionF As Double = 0

                    Dim dSum(1, 6) As Double
                    'dSum and dsumIn: first number is the PORTION:
                    'Merchant =0
                    'Investor = 1
                    'M+I = 2
                    'second number in dsum:
                    'Balance = 0
                    'Merchant Portion=1 Income, 2=Expense
                    'Investor Portion=1 Income, 2=Expense

                    Dim dSumIn(1, 6) As Double
                    ' After these ReDims the first index is the fee number (1 to
                    ' imVALREREL584FeesToImportTotalCount, row 0 unused) and the second is the column:
                    ' 0 income balance, 1 expense balance, 2 monthly net, 3 year-to-date net, 4
                    ' LTD net. dSum holds the merchant portion and dSumIn the investor portion.
                    ReDim dSum(imVALREREL584FeesToImportTotalCount, 6)
                    ReDim dSumIn(imVALREREL584FeesToImportTotalCount, 6)

                    Dim lvi As ListViewItem
                    ' Runs psubF6 once for each fee. Every pass moves the current contents of
                    ' alReDoArray into a new alPastedArray and starts a new, empty alReDoArray
                    ' before the call, and the flags bracket the run so psubF6 can tell it is part
                    ' of a multi-fee pass.
                    For i60 As Integer = 1 To imVALREREL584FeesToImportTotalCount

                        imVALREREL584FeeToImport = i60
                        smUCS584FeeToImportDescription = ModVALREREL584.modfunVALREREL584GetFeeDescription()
                        sAdditionalMessageForPbar = " for " & smUCS584FeeToImportDescription
                        bCalculatingAnotherFee = True
                        alPastedArray = New ArrayList
                        alPastedArray.AddRange(alReDoArray)
                        alReDoArray = New ArrayList
                        bTheyPasted = False
                        psubF6()

                        ' These totals are read straight after psubF6, so they belong to the fee
                        ' just set in imVALREREL584FeeToImport. Reading them later would mix in another
                        ' fee.
                        dSum(i60, 0) = dTotalDeferralIncome
                        dSum(i60, 1) = dTotalDeferralExpense

                        dSum(i60, 2) = dMerchantMonthlyIncome - dMerchantMonthlyExpense
                        dSum(i60, 3) = dMerchantYearlyIncome - dMerchantYearlyExpense
                        ' The LTD expense is read through ModFASBUSCLoans584 while the other
                        ' merchant figures use unqualified names. The net is income minus expense,
                        ' for example 1,200 minus 300 gives 900.
                        dSum(i60, 4) = dMerchantLTDIncome - ModFASBUSCLoans584.dMerchantLTDExpense

                        dSumIn(i60, 0) = dTotalInvestorDeferralIncome
                        dSumIn(i60, 1) = dTotalInvestorDeferralExpense

                        dSumIn(i60, 2) = ModFASBUSCLoans584.dInvestorMonthlyIncome - ModFASBUSCLoans584.dInvestorMonthlyExpense
                        dSumIn(i60, 3) = ModFASBUSCLoans584.dInvestorYearlyIncome - ModFASBUSCLoans584.dInvestorYearlyExpense
                        dSumIn(i60, 4) = ModFASBUSCLoans584.dInvestorLTDIncome - ModFASBUSCLoans584.dInvestorLTDExpense
                        bTheyPasted = True
                        bCalculatingAnotherFee = False
                        ' Cancelling from the progress bar stops the loop after the current fee,
                        ' so rows for fees not yet run stay at zero in dSum and dSumIn.
                        If bmCancelPBar Then Exit For

                    Next

                    'Merchant=0, Investor=1, M+I=2

                    Select Case UCase(ModCustomer.smRenewalCode)
                        ' For this renewal code, dSold amounts are moved between portions for fee
                        ' rows 3 to 7, and the sheet needs those rows to exist. dSold columns 1, 2
                        ' and 3 map to the monthly, year-to-date and LTD nets in columns 2, 3 and
                        ' 4.
                        Case "VELVELOR20230516" 'uppercase

                            'remove portion B from investor portion
                            For c100 As Integer = 3 To 7
                                ' Fee 4's sold amounts are taken off the investor nets. For
                                ' example, dSold(4, 1) = 50 lowers dSumIn(4, 2) by 50.
                                If c100 = 4 Then
                                    dSumIn(4, 2) -= dSold(4, 1)
                                    dSumIn(4, 3) -= dSold(4, 2)
                                    dSumIn(4, 4) -= dSold(4, 3)
                                    Continue For
                                End If
                                ' Fee 5 gets no change. Fees 3, 6 and 7 get their sold amounts
                                ' added to the merchant nets instead.
                                If c100 = 5 Then Continue For
                                dSum(c100, 2) += dSold(c100, 1)
                                dSum(c100, 3) += dSold(c100, 2)
                                dSum(c100, 4) += dSold(c100, 3)

                            Next

                    End Select
                    lvi = New ListViewItem
                    If bmCancelPBar = False Then
                        SecondParagraph = ""

                        ' This amount appears only in the last column of the portion header row
                        ' that is added on the first fee.
                        Dim dAccumulatedSoldPieces As Double = dmMerchantNegativeCurrentFaceValueAmount
                        Try

                            ' One format code per sheet column, passed to the Excel export. It is
                            ' widened to eight codes when the extra net columns are added.
                            smPopulateExcelWithColorColumnFormats = "A,M,M"

                            With lv
                                .Columns.Add("All Deferrals for: " & modfunGetAlphaMonthTickYear(smVALREREL502FileImportDate))
                                .Columns.Add("Income Deferral Balance")
                                .Columns.Add("Expense Deferral Balance")

                            End With
                            lv.Columns(1).TextAlign = HorizontalAlignment.Center
                            lv.Columns(2).TextAlign = HorizontalAlignment.Center
                            ' First section of the sheet: one row per fee for the merchant
                            ' portion, held in dSum, followed by a totals row and a net row after
                            ' the last fee.
                            For i = 1 To imVALREREL584FeesToImportTotalCount
                                imVALREREL584FeeToImport = i
                                ' The sheet numbers each row by its fee index, so rows left out
                                ' for being zero leave gaps in the numbering.
                                smUCS584FeeToImportDescription = CStr(i) & ") " & ModVALREREL584.modfunVALREREL584GetFeeDescription()

                                '6/13/2022 - decided to NOT remveove Item #9's net portion amounts

                                lvi = pfunLVNewWHITEFiller(smUCS584FeeToImportDescription)
                                lvi.UseItemStyleForSubItems = False
                                lvi.SubItems.Add(modbracketsBlank(dSum(i, 0)))
                                dSumPortionB += dSum(i, 0)
                                lvi.SubItems(1).BackColor = Color.White
                                lvi.SubItems.Add(modbracketsBlank(dSum(i, 1)))
                                dSumPortionC += dSum(i, 1)
                                lvi.SubItems(2).BackColor = Color.White

                                ' Sets the label used for the portion header row and the later
                                ' combined section. For any other renewal code it stays empty, and
                                ' no header row is added.
                                Select Case UCase(ModCustomer.smRenewalCode)
                                    Case "JALNOTROCPA"
                                        SecondParagraph = "JalnoTro"
                                    Case "VELVELOR20230516"
                                        SecondParagraph = "Sample Lending"
                                End Select

                                Select Case UCase(ModCustomer.smRenewalCode)
                                    Case "JALNOTROCPA-skip", "VELVELOR20230516"

                                        'monthly, ytd, ltd

                                        If i = 1 Then


                                            smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,M"
                                            lv.Columns.Add("Monthly Portion of Accumulated")
                                            lv.Columns.Add("Year to Date Portion of Accumulated")
                                            lv.Columns.Add("LTD: Since Inception Portion of Accumulated")
                                            lv.Columns.Add("Negative Face Values changed to zero")
                                            lv.Columns(3).TextAlign = HorizontalAlignment.Center
                                            lv.Columns(4).TextAlign = HorizontalAlignment.Center
                                            lv.Columns(5).TextAlign = HorizontalAlignment.Center
                                            lv.Columns(6).TextAlign = HorizontalAlignment.Center
                                            If SecondParagraph <> "" Then
                                                Dim lvi1 As ListViewItem = pfunLVNewWHITEFiller(SecondParagraph & " Portion")
                                                lvi1.UseItemStyleForSubItems = False
                                                ' Fills subitems 1 to 5 with blanks so that the
                                                ' amount added next lands in subitem 6, under the
                                                ' "Negative Face Values changed to zero" column.
                                                For x As Integer = 1 To 5
                                                    lvi1.SubItems.Add("")
                                                    lvi1.SubItems(x).BackColor = Color.White
                                                Next
                                                lvi1.SubItems.Add(Format(dAccumulatedSoldPieces, "#,##0.00"))
                                                lvi1.SubItems(6).BackColor = Color.White
                                                ModInvokeListViewAddItem(lv, lvi1)
                                            End If

                                        End If
                                        ' The monthly, year-to-date and LTD cells are filled only
                                        ' when at least one of income, expense or LTD is non-zero.
                                        ' dMult is 1, so the values go in unchanged.
                                        If dSum(i, 0) <> 0 Or dSum(i, 1) <> 0 Or dSum(i, 4) <> 0 Then
                                            Dim dMult As Double = 1

                                            dSumPortionD += dSum(i, 2) * dMult
                                            lvi.SubItems.Add(Format(dSum(i, 2) * dMult, "#,##0.00"))
                                            lvi.SubItems(3).BackColor = Color.White
                                            dSumPortionE += dSum(i, 3) * dMult
                                            lvi.SubItems.Add(Format(dSum(i, 3) * dMult, "#,##0.00"))
                                            lvi.SubItems(4).BackColor = Color.White
                                            lvi.SubItems.Add(Format(dSum(i, 4) * dMult, "#,##0.00"))
                                            lvi.SubItems(5).BackColor = Color.White
                                            dSumPortionF += dSum(i, 4) * dMult
                                        End If

                                End Select
                                ' A fee whose income, expense and LTD are all zero is left off the
                                ' sheet. Because the test ignores the monthly and year-to-date
                                ' nets, a fee with activity only in those columns is dropped from
                                ' the sheet and from the D and E totals.
                                If dSum(i, 0) = 0 And dSum(i, 1) = 0 And dSum(i, 4) = 0 Then
                                Else
                                    ModInvokeListViewAddItem(lv, lvi)
                                End If
                                ' After the last fee, the totals row and the net row close the
                                ' section, so both always come after every fee row.
                                If i = imVALREREL584FeesToImportTotalCount Then
                                    lvi = pfunLVNewWHITEFiller("Totals:")
                                    With lvi
                                        .SubItems.Add(Format(dSumPortionB, "#,##0.00"))
                                        .SubItems.Add(Format(dSumPortionC, "#,##0.00"))

                                        Select Case UCase(ModCustomer.smRenewalCode)
                                            Case "JALNOTROCPA-skip", "VELVELOR20230516"
                                                lvi.Text = "Totals: (Columns D,E & F, Expense = negative value)"
                                                .SubItems.Add(Format(dSumPortionD, "#,##0.00"))
                                                .SubItems.Add(Format(dSumPortionE, "#,##0.00"))
                                                .SubItems.Add(Format(dSumPortionF, "#,##0.00"))
                                                For z As Integer = 1 To 5
                                                    lvi.SubItems(z).BackColor = Color.White
                                                Next
                                            Case Else
                                                For z As Integer = 1 To 2
                                                    lvi.SubItems(z).BackColor = Color.White
                                                Next


                                        End Select


                                    End With
                                    ModInvokeListViewAddItem(lv, lvi)

                                    ' Shows the difference of the B and C totals in whichever
                                    ' column is larger. For B = 1,500 and C = 900, 600.00 goes
                                    ' under B. When they are equal, 0.00 goes under C.
                                    lvi = pfunLVNewWHITEFiller("Net Column B - Column C")

                                    With lvi

                                        If dSumPortionB > dSumPortionC Then
                                            .SubItems.Add(Format(dSumPortionB - dSumPortionC, "#,##0.00"))
                                            .SubItems.Add("")

                                        Else

                                            .SubItems.Add("")
                                            .SubItems.Add(Format(dSumPortionC - dSumPortionB, "#,##0.00"))
                                        End If

                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")

                                        For z As Integer = 1 To 5
                                            lvi.SubItems(z).BackColor = Color.White
                                        Next
                                    End With
                                    ModInvokeListViewAddItem(lv, lvi)

                                End If

                            Next

                            'add
                            Select Case UCase(ModCustomer.smRenewalCode)
                                Case "JALNOTROCPA-skip", "VELVELOR20230516"

                                    ' The investor section reuses the same running totals, so they
                                    ' are set back to zero, and a blank row separates it from the
                                    ' merchant rows.
                                    dSumPortionB = 0
                                    dSumPortionC = 0
                                    dSumPortionD = 0
                                    dSumPortionE = 0
                                    dSumPortionF = 0

                                    lvi = pfunLVNewWHITEFiller("")
                                    lvi.UseItemStyleForSubItems = False
                                    ModInvokeListViewAddItem(lv, lvi)


                                    lvi = pfunLVNewWHITEFiller("Investor Portion")
                                    lvi.UseItemStyleForSubItems = False
                                    ModInvokeListViewAddItem(lv, lvi)

                                    ' Same layout as the merchant section, but it reads dSumIn. It
                                    ' has its own totals row and net row after the last fee.
                                    For i = 1 To imVALREREL584FeesToImportTotalCount
                                        imVALREREL584FeeToImport = i
                                        smUCS584FeeToImportDescription = CStr(i) & ") " & ModVALREREL584.modfunVALREREL584GetFeeDescription()

                                        '6/13/2022 - decided to NOT remveove Item #9's net portion amounts

                                        lvi = pfunLVNewWHITEFiller(smUCS584FeeToImportDescription)
                                        lvi.UseItemStyleForSubItems = False
                                        lvi.SubItems.Add(modbracketsBlank(dSumIn(i, 0)))
                                        dSumPortionB += dSumIn(i, 0)
                                        lvi.SubItems(1).BackColor = Color.White
                                        lvi.SubItems.Add(modbracketsBlank(dSumIn(i, 1)))
                                        dSumPortionC += dSumIn(i, 1)
                                        lvi.SubItems(2).BackColor = Color.White


                                        ' The investor cells for columns D to F are filled only
                                        ' when the investor's own income, expense or LTD is
                                        ' non-zero.
                                        If dSumIn(i, 0) = 0 And dSumIn(i, 1) = 0 And dSumIn(i, 4) = 0 Then
                                        Else
                                            Dim dMult As Double = 1

                                            dSumPortionD += dSumIn(i, 2) * dMult
                                            lvi.SubItems.Add(Format(dSumIn(i, 2) * dMult, "#,##0.00"))
                                            lvi.SubItems(3).BackColor = Color.White
                                            dSumPortionE += dSumIn(i, 3) * dMult
                                            lvi.SubItems.Add(Format(dSumIn(i, 3) * dMult, "#,##0.00"))
                                            lvi.SubItems(4).BackColor = Color.White
                                            dSumPortionF += dSumIn(i, 4) * dMult
                                            lvi.SubItems.Add(Format(dSumIn(i, 4) * dMult, "#,##0.00"))
                                            lvi.SubItems(5).BackColor = Color.White

                                        End If

                                        ' Whether the row is kept depends on the merchant and
                                        ' investor values together. An investor row can therefore
                                        ' appear with only its B and C cells filled when its own
                                        ' amounts are zero but the merchant's are not.
                                        If dSumIn(i, 0) + dSum(i, 0) = 0 And dSumIn(i, 1) + dSum(i, 1) = 0 And dSumIn(i, 4) + dSum(i, 4) = 0 Then
                                        Else
                                            ModInvokeListViewAddItem(lv, lvi)
                                        End If
                                        If i = imVALREREL584FeesToImportTotalCount Then
                                            lvi = pfunLVNewWHITEFiller("Investor Totals: (Columns D,E & F, Expense = negative value)")
                                            With lvi
                                                .SubItems.Add(Format(dSumPortionB, "#,##0.00"))
                                                .SubItems.Add(Format(dSumPortionC, "#,##0.00"))
                                                .SubItems.Add(Format(dSumPortionD, "#,##0.00"))
                                                .SubItems.Add(Format(dSumPortionE, "#,##0.00"))
                                                .SubItems.Add(Format(dSumPortionF, "#,##0.00"))
                                                For z As Integer = 1 To 5
                                                    lvi.SubItems(z).BackColor = Color.White
                                                Next
                                            End With
                                            ModInvokeListViewAddItem(lv, lvi)

                                            lvi = pfunLVNewWHITEFiller("Net Column B - Column C")
                                            With lvi

                                                If dSumPortionB > dSumPortionC Then
                                                    .SubItems.Add(Format(dSumPortionB - dSumPortionC, "#,##0.00"))
                                                    .SubItems.Add("")

                                                Else

                                                    .SubItems.Add("")
                                                    .SubItems.Add(Format(dSumPortionC - dSumPortionB, "#,##0.00"))
                                                End If

                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("")

                                                For z As Integer = 1 To 5
                                                    lvi.SubItems(z).BackColor = Color.White
                                                Next
                                            End With
                                            ModInvokeListViewAddItem(lv, lvi)

                                        End If



                                    Next

                                    ' Totals are set back to zero again before the third section,
                                    ' which adds the merchant and investor portions together fee
                                    ' by fee.
                                    dSumPortionB = 0
                                    dSumPortionC = 0
                                    dSumPortionD = 0
                                    dSumPortionE = 0
                                    dSumPortionF = 0

                                    lvi = pfunLVNewWHITEFiller("")
                                    lvi.UseItemStyleForSubItems = False
                                    ModInvokeListViewAddItem(lv, lvi)

                                    lvi = pfunLVNewWHITEFiller(SecondParagraph & " + Investor Portion")
                                    lvi.UseItemStyleForSubItems = False
                                    ModInvokeListViewAddItem(lv, lvi)

                                    For i = 1 To imVALREREL584FeesToImportTotalCount
                                        imVALREREL584FeeToImport = i
                                        smUCS584FeeToImportDescription = CStr(i) & ") " & ModVALREREL584.modfunVALREREL584GetFeeDescription()

                                        '6/13/2022 - decided to NOT remveove Item #9's net portion amounts

                                        lvi = pfunLVNewWHITEFiller(smUCS584FeeToImportDescription)
                                        lvi.UseItemStyleForSubItems = False
                                        lvi.SubItems.Add(modbracketsBlank(dSum(i, 0) + dSumIn(i, 0)))
                                        dSumPortionB += dSumIn(i, 0) + dSum(i, 0)
                                        lvi.SubItems(1).BackColor = Color.White
                                        lvi.SubItems.Add(modbracketsBlank(dSum(i, 1) + dSumIn(i, 1)))
                                        dSumPortionC += dSumIn(i, 1) + dSum(i, 1)
                                        lvi.SubItems(2).BackColor = Color.White


                                        If dSumIn(i, 0) + dSum(i, 0) = 0 And dSumIn(i, 1) + dSum(i, 1) = 0 And dSumIn(i, 4) + dSum(i, 4) = 0 Then
                                        Else

                                            Dim dMult As Double = 1

                                            ' dMult is 1, so each combined cell is simply the
                                            ' investor net plus the merchant net. For example, 200
                                            ' plus 350 gives 550.00.
                                            dSumPortionD += dSumIn(i, 2) + dSum(i, 2) * dMult
                                            lvi.SubItems.Add(Format(dSumIn(i, 2) + dSum(i, 2) * dMult, "#,##0.00"))
                                            lvi.SubItems(3).BackColor = Color.White
                                            dSumPortionE += dSumIn(i, 3) + dSum(i, 3) * dMult
                                            lvi.SubItems.Add(Format(dSumIn(i, 3) + dSum(i, 3) * dMult, "#,##0.00"))
                                            lvi.SubItems(4).BackColor = Color.White
                                            lvi.SubItems.Add(Format(dSumIn(i, 4) + dSum(i, 4) * dMult, "#,##0.00"))
                                            lvi.SubItems(5).BackColor = Color.White
                                            dSumPortionF += dSumIn(i, 4) + dSum(i, 4) * dMult


                                        End If

                                        If dSumIn(i, 0) + dSum(i, 0) = 0 And dSumIn(i, 1) + dSum(i, 1) = 0 And dSumIn(i, 4) + dSum(i, 4) = 0 Then
                                        Else
                                            ModInvokeListViewAddItem(lv, lvi)
                                        End If
                                        If i = imVALREREL584FeesToImportTotalCount Then
                                            lvi = pfunLVNewWHITEFiller(SecondParagraph & " + Investor Totals: (Columns D,E & F, Expense = negative value)")
                                            With lvi
                                                .SubItems.Add(Format(dSumPortionB, "#,##0.00"))
                                                .SubItems.Add(Format(dSumPortionC, "#,##0.00"))
                                                .SubItems.Add(Format(dSumPortionD, "#,##0.00"))
                                                .SubItems.Add(Format(dSumPortionE, "#,##0.00"))
                                                .SubItems.Add(Format(dSumPortionF, "#,##0.00"))
                                                For z As Integer = 1 To 5
                                                    lvi.SubItems(z).BackColor = Color.White
                                                Next
                                            End With
                                            ModInvokeListViewAddItem(lv, lvi)

                                            lvi = pfunLVNewWHITEFiller("Net Column B - Column C")
                                            With lvi

                                                If dSumPortionB > dSumPortionC Then
                                                    .SubItems.Add(Format(dSumPortionB - dSumPortionC, "#,##0.00"))
                                                    .SubItems.Add("")

                                                Else

                                                    .SubItems.Add("")
                                                    .SubItems.Add(Format(dSumPortionC - dSumPortionB, "#,##0.00"))
                                                End If

                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("")

                                                For z As Integer = 1 To 5
                                                    lvi.SubItems(z).BackColor = Color.White
                                                Next
                                            End With
                                            ModInvokeListViewAddItem(lv, lvi)

                                        End If


                                    Next

                            End Select

                            ' Sends the finished ListView, with its column format codes, to the
                            ' workbook at samCompanies(0, 15), the same path checked for being
                            ' busy before the calculations.
                            Dim sExcelResult As String = ModListView.modLVfunPopulateExcel(Me, ModCustomer.samCompanies(0, 15), lv, True, 0, 0, smPopulateExcelWithColorColumnFormats, lblDark)

                        Catch ex As Exception

                            sMes = smFeed
                            sMes += "Unable to open Excel." & smFeed
                            sMes += "Microsoft error:" & smFeed
                            sMes += ex.ToString & smFeed
                            sMes += smFeed
                            qsubOK(sMes, "Unable to open Excel")

                        End Try
                    End If

                Else

                    ' Single-fee path: the fee chosen in the dialog is already in
                    ' imVALREREL584FeeToImport, so psubF6 runs once with the same array handoff
                    ' and flags as the all-fees loop.
                    bCalculatingAnotherFee = True
                    alPastedArray = New ArrayList
                    alPastedArray.AddRange(alReDoArray)
                    alReDoArray = New ArrayList
                    bTheyPasted = False

                    psubF6()

                    bTheyPasted = True
                    bCalculatingAnotherFee = False

                End If



                ' bmCancelPBar can be set here by the busy-file check or by the progress bar
                ' during psubF6. Either way the user is told to import the Deals file again.
                If bmCancelPBar Then

                    sMes = smFeed
                    sMes += "The process was canceled." & smFeed
                    sMes += "It is strongly suggested you import the Deals file again because the data may no be complete." & smFeed
                    qsubOK(sMes, "Canceled during processing")

                End If
            End If

        Catch ex As Exception

            ' Any other exception is swallowed without a message, and control goes on to the
            ' resets below.
            ex.ToString()

        End Try

        ' Puts the cancel flag and progress-bar suffix back for the next run. Paths that use Exit
        ' Sub inside the Try do not get here.
        bmCancelPBar = False
        sAdditionalMessageForPbar = ""

    End Sub
#End Region

    Private Sub mEditFind_click(sender As Object, e As EventArgs)
        ' Opens the shared find feature against ListView1.
        qsubFind(Me, ListView1)
    End Sub

    Private Sub FormVALREREL584RetroMCA_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        ' Extra width on top of the 800-pixel base layout. Every width below adds this same amount
        ' so the panels stay lined up.
        Dim iAdjustWidth As Integer = ModColor.modColorfunHowWideAmI(Me)
        Try
            'SET THESE WIDTHS
            PanelScreens.Width = 800 + iAdjustWidth
            ' The control whose name is PanelScreens' name plus "PB" is matched without regard to
            ' case and given the panel's width. Only the first match is changed.
            For Each c As Control In Me.Controls
                If UCase(c.Name) = UCase(PanelScreens.Name) & "PB" Then
                    c.Width = PanelScreens.Width
                    Exit For
                End If

            Next

            If qfunWin7() Then
                ' Keeps LabelF4 10 pixels inside the right edge of PanelScreens and brings it to
                ' the front so other controls do not cover it.
                LabelF4.Left = PanelScreens.Width - (LabelF4.Width + 10)
                LabelF4.BringToFront()
            End If


            RTB1.Width = 800 - RTB1.Left + iAdjustWidth
            Panel1.Width = 800 - Panel1.Left + iAdjustWidth
            ListView1.Width = Panel1.Width

            ' Fills the form height below Panel1's top, minus the caption, menu and horizontal
            ' scrollbar heights. A 2019-style menu strip gives its own height back to the panel.
            Panel1.Height = Me.Height - (Panel1.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + SystemInformation.HorizontalScrollBarHeight)
            If bmUse2019MenuStrip Then Panel1.Height += menustrip1.Height

            ListView1.Height = Panel1.Height - ListView1.Top
            ' The helper places LBar2 relative to ListView1. Panel1's offset is then added so the
            ' bar lines up on the form.
            ModListView.psubListViewAddHorizontalBar(ListView1, LBar2)

            LBar2.Top += Panel1.Top
            LBar2.Left += Panel1.Left

            ' The marketing layout pins Label8 to the left at a fixed width and puts the font-size
            ' box 2 pixels to its right.
            If ModCustomer.bmMarketing Then


                Label8.Width = 160
                Label8.Left = 0
                CBFontSize.Left = Label8.Left + Label8.Width + 2

            End If

        Catch

        End Try

    End Sub

End Class
