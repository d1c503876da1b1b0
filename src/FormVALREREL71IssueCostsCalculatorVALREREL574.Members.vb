' Handles the screen's output and housekeeping around the schedule in ListView1: clearing the
' desired-price inputs, printing the schedule in two passes (or adding it to a PDF page list),
' copying it to the clipboard and a tab-delimited file, saving presets, opening the graph dialog,
' writing quarter and annual total rows, and the Load handler. The shared ArrayList salPage is the
' page buffer for printing and copying, and each of those methods resets it when done, except that
' PDF mode keeps it. ModListView.RF and RD are filled before each modfunListViewJoin call. Load
' must build alMoveCursorArray before any action ends with qsubMoveCursor on it.
Partial Class FormVALREREL71IssueCostsCalculatorVALREREL574

    ''' <summary>
    ''' Hides the desired-price panel, puts the discount label back to "Discount", and empties the
    ''' desired price, discount, new call and convertible boxes.
    ''' </summary>
    Private Sub psubSetDesiredBlank()
        PanelDesired.Visible = False
        LabelDDiscount.Text = "Discount"
        TBoxDesiredPriceDollars.Text = ""
        TBoxDesiredPricePercent.Text = ""
        TBoxDesiredDiscount.Text = ""
        TboxNewCallDate.Text = ""
        TboxNewCallPrice.Text = ""
        TBoxConvertibleDate.Text = ""
        TBoxConvertibleRate.Text = ""
    End Sub

    ''' <summary>
    ''' bFirstPass True prints the amortization columns (0 to 7) with the input block; False prints
    ''' the payment columns (8 to 13) of the rows that carry them. In PDF mode the page is added
    ''' to SalPageTwo.
    ''' </summary>
    Private Sub psubPrintListView(ByVal bFirstPass As Boolean)
        ' The wait cursor stays on for the whole build and is set back to Default at the very end,
        ' even after an error.
        Cursor = Cursors.WaitCursor
        ' Maps output slot J to a ListView column. The second pass has only 7 entries, so slot 7
        ' stays blank because every fill checks J < aiCols.Length.
        Dim aiCols() As Integer = {0, 1, 2, 3, 4, 5, 6, 7}
        If Not bFirstPass Then aiCols = New Integer() {0, 8, 9, 10, 11, 12, 13}
        qsubDoing(True, "Preparing")
        ' Each run starts a new page list. The first three lines are the header: line one, the USC
        ' name with the page-number marker, and the term-to-income date range.
        salPage = New ArrayList
        salPage.Add(cmLineOne)
        salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
        salPage.Add("From " & TboxTerm.Text & " TO " & TboxIncome.Text)
        Try
            ' Both buffers have 8 slots (0 to 7), one per printed column.
            RF = New String(7) {}
            RD = New String(7) {}
            RF(0) = "L25" : RF(1) = "L25" : RF(2) = "L25" : RF(3) = "L25"
            RF(4) = "L5" : RF(5) = "L5" : RF(6) = "L5" : ModListView.RF(7) = "L15"
            ' Index of the ListView row after which the "<Underline>" marker goes. It is row 1
            ' normally and row 2 when bIWasCalledByReports is set (Load sets it on a cross-app
            ' call).
            Dim iAnnualNumber As Integer = 1
            If bIWasCalledByReports = True Then
                iAnnualNumber += 1
            End If
            ' Clears all 8 slots so that cells not set by the Select Case below print blank.
            For J As Integer = 0 To 7
                RD(J) = ""
            Next
            ' Runs J = 1 to 3 on the first pass. On the second pass the upper bound is 0, so the
            ' loop body never runs and no input block is printed.
            For J As Integer = 1 To If(bFirstPass, 3, 0)
                Select Case J
                    Case 1
                        RD(0) = LabelPrincipal.Text & ":  " & TboxPrincipal.Text
                        RD(1) = LabelRate.Text & ":  " & TboxRate.Text
                        RD(2) = LabelPayment.Text & ":  " & TboxPayment.Text
                    Case 2
                        RD(0) = LabelTerm.Text & ":  " & TboxTerm.Text
                        RD(1) = LabelIncome.Text & ":  " & TboxIncome.Text
                        RD(2) = LblNewCallDate.Text & ":  " & TboxNewCallDate.Text
                        RD(3) = LblNewCallPrice.Text & ":  " & TboxNewCallPrice.Text
                    Case 3
                        RD(0) = LabelConvertibleDate.Text & ":  " & TBoxConvertibleDate.Text
                        RD(1) = LabelConvertibleRate.Text & ":  " & TBoxConvertibleRate.Text
                        RD(2) = LabelCallDate.Text & ":  " & TBoxCallDate.Text
                        ' Clears RD(3), which still holds the call price from case 2.
                        RD(3) = ""
                End Select
                ' Adds one joined row per case, giving three input rows on the first pass.
                salPage.Add(modfunListViewJoin("N"))
            Next
            ' Column layout used for the header row and every data row on both passes.
            ModListView.RF(0) = "L14" : ModListView.RF(1) = "R17" : ModListView.RF(2) = "R17" : ModListView.RF(3) = "R16"
            ModListView.RF(4) = "R17" : ModListView.RF(5) = "R17" : ModListView.RF(6) = "R16" : ModListView.RF(7) = "R18"
            ' The header row takes the captions of the mapped columns. For example, on the second
            ' pass slot 1 shows column 8's caption.
            For J As Integer = 0 To 7
                RD(J) = ""
                If J < aiCols.Length Then RD(J) = Trim(ListView1.Columns(aiCols(J)).Text)
            Next
            salPage.Add(modfunListViewJoin("N"))
            'now for each line of data
            For K As Integer = 0 To ListView1.Items.Count - 1
                'build the data for a line
                For J As Integer = 0 To 7
                    ModListView.RD(J) = ""
                    ' A row with fewer subitems than the mapped column index leaves that slot
                    ' blank instead of throwing.
                    If J < aiCols.Length AndAlso aiCols(J) < ListView1.Items(K).SubItems.Count Then ModListView.RD(J) = Trim(ListView1.Items(K).SubItems(aiCols(J)).Text)
                Next
                ' On the second pass, a row with no text in any of columns 8 to 13 is skipped, so
                ' only rows that carry payment data print.
                If Not bFirstPass AndAlso (ModListView.RD(1) & ModListView.RD(2) & ModListView.RD(3) & ModListView.RD(4) & ModListView.RD(5) & ModListView.RD(6)).Trim = "" Then Continue For
                Try
                    ' A row whose first two data cells are blank is added as a single string
                    ' instead of a joined row.
                    If Trim(ModListView.RD(1)) = "" And Trim(ModListView.RD(2)) = "" Then
                        salPage.Add(RD(0))
                    Else
                        salPage.Add(modfunListViewJoin("N"))
                        Try
                            ' Rows whose back colour is not white are passed to
                            ' moddatasubInsertBox. Any error there is ignored so the row still
                            ' prints.
                            If ListView1.Items(K).BackColor <> Color.White Then
                                salPage = moddatasubInsertBox(salPage, 1, 0)
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Catch ex As Exception
                End Try
                Try
                    If ModListView.RD(0) <> "" Then
                        ' A label containing "#" or "+" with a blank first data cell replaces the
                        ' line just added. The new line is RD(0) to RD(5) joined with fixed runs
                        ' of spaces.
                        If InStr(ModListView.RD(0), "#") > 0 Or InStr(ModListView.RD(0), "+") > 0 Then
                            If Trim(ModListView.RD(1)) = "" Then
                                salPage.RemoveAt(salPage.Count - 1)
                                salPage.Add(ModListView.RD(0) & "              " &
                                        ModListView.RD(1) & "    " & ModListView.RD(2) & "   " & ModListView.RD(3) & "   " & ModListView.RD(4) & "   " & ModListView.RD(5))
                            End If
                        End If
                    End If

                Catch
                End Try
                ' imTitleLines is set to one past the current page length. It is passed to
                ' qsubPrintDocument, so it covers the header, the input block and rows up to this
                ' one.
                If K = iAnnualNumber Then
                    salPage.Add("<Underline>")
                    imTitleLines = salPage.Count + 1
                End If
                ' Adds an empty line after any row whose label contains "Annual", which separates
                ' fiscal years on the page.
                If InStr(ModListView.RD(0), "Annual") > 0 Then
                    salPage.Add("")
                End If
            Next
            Dim bTemp As Boolean = bmReportPrinter
            bmReportPrinter = False
            If bDoingPDF = False Then
                qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
            Else
                ' In PDF mode nothing prints here. The page is appended to SalPageTwo for the PDF
                ' step to use.
                SalPageTwo.AddRange(salPage)
            End If

            bmReportPrinter = bTemp
        Catch ex As Exception
            qsubOK(Err.Description & smFeed & smFeed & ex.ToString & smFeed & qfunPadForBiggerMsgBox(100), "An error occurred")
        End Try
        ' Only the print path discards the buffer. PDF mode leaves salPage as built.
        If bDoingPDF = False Then
            salPage = New ArrayList
        End If
        qsubDoing(False, "")
        ' Sends the cursor back to the function-key labels gathered in Load.
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Saves two files. The presets file gets the packed record. sQuarterFile gets the totals mode,
    ''' the fiscal month and the totals-only flag.
    ''' </summary>
    Private Sub psubSaveInputData()
        ' psubSetSamRecord runs first so that modPack packs the values now on screen.
        psubSetSamRecord()
        Dim alData As New ArrayList
        alData.Add(modPack())
        modDatasubSaveAnyFileNew(smVALRERELPresets, "Input Data", alData, True)
        alData = New ArrayList
        ' Totals mode code: "T" when CB1 is checked, otherwise "A" when CB2 is checked, otherwise
        ' "F". If both boxes are checked, CB1 wins and "T" is saved.
        If CB1.Checked = True Then
            alData.Add("T")
        Else
            If CB2.Checked = True Then
                alData.Add("A")
            Else
                alData.Add("F")
            End If
        End If
        ' The ending fiscal month is saved as its integer text.
        alData.Add(CStr(iEndingFiscalMonth))
        If CBTotalsOnly.Checked = True Then
            alData.Add("T")
        Else
            alData.Add("F")
        End If
        modDatasubSaveAnyFileNew(sQuarterFile, "Input Data", alData, True)
        ' After a save, F5 is hidden and its menu item disabled until input changes again, and
        ' Refresh is enabled.
        LabelF5.Visible = False
        mMenuF5.Enabled = False
        mMenuRefresh.Enabled = True
    End Sub

    ''' <summary>
    ''' Does nothing unless LabelF6 is visible.
    ''' </summary>
    Private Sub psubf6()
        If LabelF6.Visible = False Then Exit Sub

        '----------------------------------------------------------------------------------------------------------------------
        smCalculateGraphDate = ""
        ' Resets the graph calculation flags so FormGraphInput starts from a fresh state.
        bmGraphRecordsHaveNotBeenCalculated = False
        bmGraphDidNegativeAmountsExist = False
        imGraphMultipleMonths = 0
        ' Snapshots alGraph and the highlighted line before the dialog runs, so both can be put
        ' back afterward.
        Dim alHold As New ArrayList
        alHold.AddRange(alGraph)
        Dim curLine As Integer = imGraphInputLV2Highlight
        ' Step 1 of the progress box. Step 3 in the Finally block closes it.
        qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Creating Graph Input", 1, 100)
        psubInitializealProgressBar()
        Dim GI As New FormGraphInput
        Try
            ' Modal dialog. If it throws, the error is shown and F6 is hidden.
            GI.ShowDialog(Me)
        Catch ex As Exception
            Dim Dimension As Integer
            Dimension = alGraph.Count
            qsubOK(ex.ToString & smFeed & qfunPadForBiggerMsgBox(100), "An error occurred")
            LabelF6.Visible = False
        Finally
            ' The Finally block always disposes the dialog and hides the progress box.
            GI.Dispose()
            qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100)
            qBoxGraph.Visible = False
            Try
                ' Replaces alGraph with a new list holding the snapshot's elements, so anything
                ' the dialog added or removed is discarded. It also restores the highlighted line.
                alGraph = New System.Collections.ArrayList
                alGraph.AddRange(alHold)
                imGraphInputLV2Highlight = curLine
            Catch
                ' If the restore fails, F6 is hidden.
                LabelF6.Visible = False
            End Try
            smHelpDescription = ""
            imError = 0
        End Try
        '--------------------------------------------------------------------------
        imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New System.Collections.ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        Cursor = Cursors.Default
        qsubMoveCursor(alMoveCursorArray)
    End Sub

    Private Sub psubCopyListView()
        '===================================================================================================================
        Cursor = Cursors.WaitCursor
        ' Yes copies rows as shown, No transposes columns and rows, and Cancel ("C") skips the
        ' copy entirely.
        Dim sMsg As String = "The schedule can be copied in its current format or columns and rows can be switched." & smFeed
        sMsg = sMsg & smFeed
        sMsg = sMsg & "Yes = Current format" & smFeed
        sMsg = sMsg & "No  = Switch columns and rows" & smFeed
        sMsg = sMsg & smFeed

        Dim sAnswer As String = qfunMsgBox(sMsg, "Output format?", "YNC", "Y", "")
        Refresh()

        If sAnswer <> "C" Then
            qsubDoing(True, "Copying schedule")
            Cursor = Cursors.WaitCursor
            salPage = New ArrayList

            ' Fresh 8-slot buffers. Only slots 0 and 1 are filled below, as label and value.
            ModListView.RF = New String(7) {}
            ModListView.RD = New String(7) {}

            ModListView.RF(0) = "L14"
            ModListView.RF(1) = "R17"
            ModListView.RF(2) = "R17"
            ModListView.RF(3) = "R16"
            ModListView.RF(4) = "R17"
            ModListView.RF(5) = "R17"
            ModListView.RF(6) = "R16"
            ModListView.RF(7) = "R18"


            For J As Integer = 0 To 7
                ModListView.RD(J) = ""
            Next


            ' Ten fixed rows come first, each an input label and its box text separated by cmChar.
            For J As Integer = 1 To 10
                Select Case J
                    Case 1
                        ModListView.RD(0) = LabelPrincipal.Text
                        ModListView.RD(1) = TboxPrincipal.Text
                    Case 2
                        ModListView.RD(0) = LabelRate.Text
                        ModListView.RD(1) = TboxRate.Text
                    Case 3
                        ModListView.RD(0) = LabelPayment.Text
                        ModListView.RD(1) = TboxPayment.Text
                    Case 4
                        ModListView.RD(0) = LabelTerm.Text
                        ModListView.RD(1) = TboxTerm.Text
                    Case 5
                        ModListView.RD(0) = LabelIncome.Text
                        ModListView.RD(1) = TboxIncome.Text
                    Case 6
                        ModListView.RD(0) = LblNewCallDate.Text
                        ModListView.RD(1) = TboxNewCallDate.Text
                    Case 7
                        ModListView.RD(0) = LblNewCallPrice.Text
                        ModListView.RD(1) = TboxNewCallPrice.Text
                    Case 8
                        ModListView.RD(0) = LabelConvertibleDate.Text
                        ModListView.RD(1) = TBoxConvertibleDate.Text
                    Case 9
                        ModListView.RD(0) = LabelConvertibleRate.Text
                        ModListView.RD(1) = TBoxConvertibleRate.Text
                    Case 10
                        ModListView.RD(0) = LabelCallDate.Text
                        ModListView.RD(1) = TBoxCallDate.Text
                End Select
                salPage.Add(ModListView.RD(0) & cmChar & ModListView.RD(1))
            Next
            If sAnswer = "Y" Then
                ' Yes appends the rows as shown. Otherwise modfunListViewCopySwitch appends the
                ' transposed layout, with 5 passed as its second argument.
                salPage.AddRange(modfunListViewCopyRegular(ListView1, False))
            Else
                salPage.AddRange(modfunListViewCopySwitch(ListView1, 5, False))
            End If
            ' bLVwasCopied is True only when the schedule has more than 30 rows. For example, 30
            ' rows give False and 31 give True.
            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True
            Else
                bLVwasCopied = False
            End If
            Try
                ' The file save and the clipboard load are skipped when bmWeb is set. The
                ' clipboard is filled from the saved file, not from salPage directly.
                If bmWeb = False Then
                    modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)

                    qsubSetDataObjectFromAFile(smUSCcopyfile)
                End If
                ' The reported count is salPage.Count, so it includes the ten input rows. For
                ' example, 40 copied schedule lines report 50 rows.
                Dim iRows As Integer = salPage.Count
                sMsg = iRows & modfunPlural(iRows, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & "The same data was also saved in this tab delimited file:" & smFeed
                sMsg = sMsg & ModdataFunGetOurFolderPathAndFileName(smUSCcopyfile) & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & smFeed
                qsubOK(sMsg & qfunPadForBiggerMsgBox(100), "Copy complete")
            Catch ex As Exception
                qsubOK(Err.Description & smFeed & smFeed & ex.ToString & smFeed & qfunPadForBiggerMsgBox(100), "An error occurred")
            End Try
            qsubDoing(False, "")
        End If
        ' The buffer is cleared whether or not the user cancelled.
        salPage = New ArrayList
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub

    '====================================================================================================
    Private Function psubQuarterlyTotals(bQuarterlyIsActive As Boolean, MyLV As ListView, bIsLVdone As Boolean,
                         iFiscalMonth As Integer, sThisMonth As String,
                         DQ1 As Decimal, DQ2 As Decimal, DQ3 As Decimal, DQ4 As Decimal, DQ5 As Decimal, DQ6 As Decimal,
                         DA1 As Decimal, DA2 As Decimal, DA3 As Decimal, DA4 As Decimal, DA5 As Decimal, DA6 As Decimal) As Boolean
        ' DQ6/DA6 are the interest payments of the period, shown under "J=Payments" (subitem 9).

        If bQuarterlyIsActive = False And bShowAnnualTotals = False Then Return False
        ' Reached only when quarterly or annual totals are on. A fiscal year-end month outside 1
        ' to 12 writes no rows.
        If iFiscalMonth < 1 Or iFiscalMonth > 12 Then Return False
        ' When the first three quarter sums are all zero, no rows are written and False is
        ' returned, so the caller keeps its quarter sums.
        If DQ1 = 0 And DQ2 = 0 And DQ3 = 0 Then Return False

        Dim bAfiscalMonthEnds As Boolean
        Dim iThisMonth As Integer
        iThisMonth = CInt(sThisMonth.Substring(0, 2))
        bAfiscalMonthEnds = False
        Dim sLVdate As String = ""
        If iFiscalMonth = 12 Then
            sLVdate = sThisMonth.Substring(6, 4) & " "
        End If
        sLVdate = sLVdate & "Annual Total"
        Dim iFiscalQuarterToday As Integer
        ' A positive quarter number is treated as the end of a fiscal quarter. Zero means this
        ' month ends no quarter.
        iFiscalQuarterToday = modfunGetaFiscalQuarter(iThisMonth, iFiscalMonth)
        If iFiscalQuarterToday > 0 Then
            bAfiscalMonthEnds = True
        End If
        Dim sQuarterIn As String
        sQuarterIn = ""
        If bAfiscalMonthEnds = False Then
            If bIsLVdone = True Then
                bAfiscalMonthEnds = True
                sQuarterIn = "Final"
            End If
        Else
            ' Quarters 1 to 4 give the labels "1st" to "4th".
            sQuarterIn = "1st"
            Select Case iFiscalQuarterToday
                Case 2 : sQuarterIn = "2nd"
                Case 3 : sQuarterIn = "3rd"
                Case 4 : sQuarterIn = "4th"
                Case Else
            End Select
        End If
        If bAfiscalMonthEnds = False Then Return False
        '-------------------------------------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------------------------------------
        Dim item1 As New ListViewItem("")
        ' Quarter row layout: DQ1 to DQ4 in subitems 1 to 4, and DQ5 in subitem 5 only for a
        ' convertible bond. Subitems 6 and 7 hold placeholders or running balances, subitem 8 is
        ' empty, and DQ6 goes in subitem 9.
        If bShowQuarterlyTotals = True Then
            sQuarterIn = sQuarterIn & " Quarter total"
            item1 = New ListViewItem(sQuarterIn)
            item1.UseItemStyleForSubItems = False
            With item1
                .SubItems.Add(Format(DQ1, "#,##0.00"))
                .SubItems.Add(Format(DQ2, "#,##0.00"))
                .SubItems.Add(Format(DQ3, "#,##0.00"))
                .SubItems.Add(Format(DQ4, "#,##0.00"))
                If bDoingAConvertibleBond = True Then
                    .SubItems.Add(Format(DQ5, "#,##0.00"))
                Else
                    .SubItems.Add("")
                End If
                ' Straight-line blanks subitems 4 and 5 after they were added, so both indices
                ' exist.
                If bmVALREREL72DoingStraightLine = True Then
                    item1.SubItems(4).Text = ""
                    item1.SubItems(5).Text = ""
                End If
                ' Outside totals-only mode, subitems 6 and 7 get a single space. In totals-only
                ' mode they show the quarterly deferral balance and book value.
                If bTotalsOnly = False Then
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                Else
                    .SubItems.Add(Format(dQuarterlyDeferralBalance, "#,##0.00"))
                    .SubItems.Add(Format(dQuarterlyBookValue, "#,##0.00"))
                    ' Those quarterly balances are reset after each quarter row, so the next
                    ' quarter starts from zero.
                    dQuarterlyDeferralBalance = 0
                    dQuarterlyBookValue = 0
                End If
                .SubItems.Add("")
                ' A zero DQ6 shows an empty cell rather than "0.00".
                .SubItems.Add(If(DQ6 = 0, "", Format(DQ6, "#,##0.00")))
            End With
            item1.SubItems(0).BackColor = ModColorST1
            item1.SubItems(1).BackColor = ModColorST1
            item1.SubItems(2).BackColor = ModColorST1
            item1.SubItems(3).BackColor = ModColorST1
            item1.SubItems(4).BackColor = ModColorST1
            item1.SubItems(5).BackColor = ModColorST1
            ' Subitems 6 and 7 are coloured only in totals-only mode. The annual row colours all
            ' of 0 to 7. Subitems 8 and 9 keep the default colour.
            If bTotalsOnly = True Then
                item1.SubItems(6).BackColor = ModColorST1
                item1.SubItems(7).BackColor = ModColorST1
            End If
            Try
                ' A negative third sum (DQ3) is shown in subitem 3 with the error label's back
                ' colour.
                If DQ3 < 0 Then
                    item1.UseItemStyleForSubItems = False

                    item1.SubItems(3).BackColor = FColors.LblError.BackColor
                End If
            Catch
            End Try
            ' The row is added through modInvokeDelegates.ModInvokeListViewAddItem.
            modInvokeDelegates.ModInvokeListViewAddItem(MyLV, item1)
        End If
        '-------------------------------------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------------------------------------
        If iThisMonth = iFiscalMonth Or bIsLVdone = True Then
            Dim sLVAdate As String
            sLVAdate = ""
            ' A December year-end gives "<year> Annual Total". Any other month puts the month name
            ' from modFunGetAlphaMonth before the year.
            If iFiscalMonth = 12 Then
                sLVAdate = sThisMonth.Substring(6, 4) & " Annual Total"
            Else
                sLVAdate = modFunGetAlphaMonth(sThisMonth) & " " & sThisMonth.Substring(6, 4) & " Annual Total"
            End If
            item1 = New ListViewItem(sLVAdate)
            item1.UseItemStyleForSubItems = False
            With item1
                .SubItems.Add(Format(DA1, "#,##0.00"))
                .SubItems.Add(Format(DA2, "#,##0.00"))
                .SubItems.Add(Format(DA3, "#,##0.00"))
                .SubItems.Add(Format(DA4, "#,##0.00"))
                If bDoingAConvertibleBond = True Then
                    .SubItems.Add(Format(DA5, "#,##0.00"))
                Else
                    .SubItems.Add("")
                End If
                If bmVALREREL72DoingStraightLine = True Then
                    item1.SubItems(4).Text = ""
                    item1.SubItems(5).Text = ""
                End If
                ' Annual subitems 6 and 7 follow the quarterly rule, using the annual balances,
                ' which are reset after the annual row.
                If bTotalsOnly = False Then
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                Else
                    .SubItems.Add(Format(dAnnualDeferralBalance, "#,##0.00"))
                    .SubItems.Add(Format(dAnnualBookValue, "#,##0.00"))
                    dAnnualDeferralBalance = 0
                    dAnnualBookValue = 0
                End If
                .SubItems.Add("")
                .SubItems.Add(If(DA6 = 0, "", Format(DA6, "#,##0.00")))
            End With
            item1.SubItems(0).BackColor = ModColorST2
            item1.SubItems(1).BackColor = ModColorST2
            item1.SubItems(2).BackColor = ModColorST2
            item1.SubItems(3).BackColor = ModColorST2
            item1.SubItems(4).BackColor = ModColorST2
            item1.SubItems(5).BackColor = ModColorST2
            item1.SubItems(6).BackColor = ModColorST2
            item1.SubItems(7).BackColor = ModColorST2

            Try
                ' A negative DA3 gets the same error colour in subitem 3.
                If DA3 < 0 Then
                    item1.SubItems(3).BackColor = FColors.LblError.BackColor
                End If
            Catch
            End Try
            modInvokeDelegates.ModInvokeListViewAddItem(MyLV, item1)
        End If
        ' True means a quarter ended or the list finished. It is returned even when
        ' bShowQuarterlyTotals is off and no quarter row was added.
        Return True
        '-------------------------------------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------------------------------------
    End Function


    ' The screen's Load, as its twin FormVALREREL71Bonds's.
    Private Sub FormVALREREL71IssueCostsCalculatorVALREREL574_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The window title comes from column 4 of the current company's row in samCompanies.
        Me.Text = samCompanies(imCompanyNumber, 4)
        qsubSetFormSizes(Me)
        salPage = New ArrayList
        ' salPage briefly holds the form's controls for qsubSetControls and is then reset to an
        ' empty list.
        salPage.AddRange(Me.Controls)
        Call ModForm.qsubSetControls(salPage)
        salPage = New ArrayList
        iKeepMyFormHeight = iMyFormHeight

        psubMyMainMenu()

        '____________________
        Dim iMenuHeight As Integer = 0
        ' The extra offset applies only when the 2019 menu strip is in use and no worker thread is
        ' alive. Outside the Win7 block, only RTB1 (and Panel1 through it) moves down.
        If bmUse2019MenuStrip And Not ModForm.qfunIsEitherThreadAlive Then
            iMenuHeight = menustrip1.Height + 1
        End If
        '____________________

        RTB1.Top = RTB1.Top + iMenuHeight

        alMLVColumnNames = New ArrayList  'must initialize before Initialize

        ' Panel1 starts 2 pixels below RTB1 and fills to 4 pixels above the form height. For
        ' example, RTB1 at Top 30 with Height 100 gives Panel1.Top 132 and Height iMyFormHeight -
        ' 136.
        With Panel1
            .Top = RTB1.Top + RTB1.Height + 2
            .Height = iMyFormHeight - (Panel1.Top + 4)
        End With

        ' The Win7 layout chains F1, F2, F3, F6 and F5 left to right with 10-pixel gaps. F9 and F8
        ' then follow F5 on its row with no gap.
        If qfunWin7() Then
            LabelF1.Width = 150
            LabelF2.Width = LabelF1.Width
            LabelF2.Left = LabelF1.Left + LabelF1.Width + 10
            LabelF3.Width = LabelF1.Width
            LabelF3.Left = LabelF2.Left + LabelF2.Width + 10
            LabelF6.Width = 110
            LabelF6.Left = LabelF3.Left + LabelF3.Width + 10
            LabelF5.Width = LabelF6.Width
            LabelF5.Left = LabelF6.Left + LabelF6.Width + 10
            LabelF9.Width = LabelF5.Width + 30
            LabelF9.Top = LabelF5.Top
            LabelF9.Left = LabelF5.Left + LabelF5.Width
            LabelF8.Width = LabelF5.Width + 30
            LabelF8.Top = LabelF5.Top
            LabelF8.Left = LabelF9.Left + LabelF9.Width
            LabelF4.Width = LabelF1.Width

            ' Every input label is 150 wide. Each text box sits 4 pixels to its right, and all
            ' hint labels line up on LabelCalculated's column.
            Dim i2wide As Integer = 150

            LabelPrincipal.Width = i2wide
            LabelRate.Width = i2wide
            LabelPayment.Width = i2wide
            LabelTerm.Width = i2wide
            LabelIncome.Width = i2wide
            LblNewCallDate.Width = i2wide
            LblNewCallPrice.Width = i2wide
            LabelConvertibleDate.Width = i2wide
            LabelConvertibleRate.Width = i2wide
            LabelCallDate.Width = i2wide
            LabelAnyDueDate.Width = i2wide
            LabelPurchasedInterest.Width = i2wide
            LabelCalculated.Width = i2wide

            Label5.Width = i2wide
            Label6.Width = i2wide
            Label10.Width = i2wide
            Label11.Width = i2wide
            Label12.Width = i2wide
            Label13.Width = i2wide
            Label8.Width = i2wide
            Label9.Width = i2wide
            Label7.Width = i2wide

            ' When modCultureIsOurCulture is False, the hint labels get the texts below, and
            ' LabelAnyDueDate2 copies Label7's text.
            If Not modCultureIsOurCulture Then
                LabelCalculated.Text = "Required"
                Label5.Text = "Required or 0"
                Label6.Text = "Required Dollars or Percent"
                Label13.Text = "blank or Dollars or Percent"
                Label9.Text = "blank or new Rate"
                Label10.Text = "Date required"
                Label11.Text = "Date required"
                Label12.Text = "blank or Date"
                Label8.Text = "blank or Date"
                Label7.Text = "blank or Date"
                LabelAnyDueDate2.Text = Label7.Text
            End If

            Dim i2left As Integer = 4

            LabelPrincipal.Left = 0
            TboxPrincipal.Left = LabelPrincipal.Left + LabelPrincipal.Width + i2left
            LabelInput.Left = TboxPrincipal.Left
            LabelCalculated.Left = TboxPrincipal.Left + TboxPrincipal.Width + i2left
            Label14.Left = LabelCalculated.Left

            LabelRate.Left = 0
            TboxRate.Left = LabelRate.Left + LabelRate.Width + i2left
            Label5.Left = LabelCalculated.Left

            LabelPayment.Left = 0
            TboxPayment.Left = LabelPayment.Left + LabelPayment.Width + i2left
            Label6.Left = LabelCalculated.Left

            LabelTerm.Left = 0
            TboxTerm.Left = LabelTerm.Left + LabelTerm.Width + i2left
            Label10.Left = LabelCalculated.Left

            LabelIncome.Left = 0
            TboxIncome.Left = LabelIncome.Left + LabelIncome.Width + i2left
            Label11.Left = LabelCalculated.Left

            LblNewCallDate.Left = 0
            TboxNewCallDate.Left = LblNewCallDate.Left + LblNewCallDate.Width + i2left
            Label12.Left = LabelCalculated.Left

            LblNewCallPrice.Left = 0
            TboxNewCallPrice.Left = LblNewCallPrice.Left + LblNewCallPrice.Width + i2left
            Label13.Left = LabelCalculated.Left

            LabelConvertibleDate.Left = 0
            TBoxConvertibleDate.Left = LabelConvertibleDate.Left + LabelConvertibleDate.Width + i2left
            Label8.Left = LabelCalculated.Left

            LabelConvertibleRate.Left = 0
            TBoxConvertibleRate.Left = LabelConvertibleRate.Left + LabelConvertibleRate.Width + i2left
            Label9.Left = LabelCalculated.Left

            LabelCallDate.Left = 0
            TBoxCallDate.Left = LabelCallDate.Left + LabelCallDate.Width + i2left
            Label7.Left = LabelCalculated.Left

            LabelAnyDueDate.Left = 0
            TBoxAnyDueDate.Left = LabelAnyDueDate.Left + LabelAnyDueDate.Width + i2left
            LabelAnyDueDate2.Left = LabelCalculated.Left
            CBPaymentsPerYear.Left = LabelAnyDueDate2.Left + LabelAnyDueDate2.Width + 2
            LabelPaymentsPerYear.Left = CBPaymentsPerYear.Left + CBPaymentsPerYear.Width + 4

            LabelPurchasedInterest.Left = 0
            TBoxPurchasedInterest.Left = LabelPurchasedInterest.Left + LabelPurchasedInterest.Width + i2left
            LabelPurchasedinterest2.Left = LabelCalculated.Left

            ' Every input row moves down by the menu height, which is 0 when the 2019 strip is not
            ' used.
            LabelPrincipal.Top = LabelPrincipal.Top + iMenuHeight
            TboxPrincipal.Top = TboxPrincipal.Top + iMenuHeight
            LabelInput.Top = LabelInput.Top + iMenuHeight
            LabelCalculated.Top = LabelCalculated.Top + iMenuHeight
            Label14.Top = Label14.Top + iMenuHeight

            LabelRate.Top = LabelRate.Top + iMenuHeight
            TboxRate.Top = TboxRate.Top + iMenuHeight
            Label5.Top = Label5.Top + iMenuHeight

            LabelPayment.Top = LabelPayment.Top + iMenuHeight
            TboxPayment.Top = TboxPayment.Top + iMenuHeight
            Label6.Top = Label6.Top + iMenuHeight

            LabelTerm.Top = LabelTerm.Top + iMenuHeight
            TboxTerm.Top = TboxTerm.Top + iMenuHeight
            Label10.Top = Label10.Top + iMenuHeight

            LabelIncome.Top = LabelIncome.Top + iMenuHeight
            TboxIncome.Top = TboxIncome.Top + iMenuHeight
            Label11.Top = Label11.Top + iMenuHeight

            LblNewCallDate.Top = LblNewCallDate.Top + iMenuHeight
            TboxNewCallDate.Top = TboxNewCallDate.Top + iMenuHeight
            Label12.Top = Label12.Top + iMenuHeight

            LblNewCallPrice.Top = LblNewCallPrice.Top + iMenuHeight
            TboxNewCallPrice.Top = TboxNewCallPrice.Top + iMenuHeight
            Label13.Top = Label13.Top + iMenuHeight

            LabelConvertibleDate.Top = LabelConvertibleDate.Top + iMenuHeight
            TBoxConvertibleDate.Top = TBoxConvertibleDate.Top + iMenuHeight
            Label8.Top = Label8.Top + iMenuHeight

            LabelConvertibleRate.Top = LabelConvertibleRate.Top + iMenuHeight
            TBoxConvertibleRate.Top = TBoxConvertibleRate.Top + iMenuHeight
            Label9.Top = Label9.Top + iMenuHeight

            LabelCallDate.Top = LabelCallDate.Top + iMenuHeight
            TBoxCallDate.Top = TBoxCallDate.Top + iMenuHeight
            Label7.Top = Label7.Top + iMenuHeight

            LabelAnyDueDate.Top = LabelAnyDueDate.Top + iMenuHeight
            TBoxAnyDueDate.Top = TBoxAnyDueDate.Top + iMenuHeight
            LabelAnyDueDate2.Top = LabelAnyDueDate2.Top + iMenuHeight
            CBPaymentsPerYear.Top = CBPaymentsPerYear.Top + iMenuHeight
            LabelPaymentsPerYear.Top = LabelPaymentsPerYear.Top + iMenuHeight

            LabelPurchasedInterest.Top = LabelPurchasedInterest.Top + iMenuHeight
            TBoxPurchasedInterest.Top = TBoxPurchasedInterest.Top + iMenuHeight
            LabelPurchasedinterest2.Top = LabelPurchasedinterest2.Top + iMenuHeight

            ' With bmVALRERELPar2 set, the purchased interest label, box and hint are hidden.
            If bmVALRERELPar2 Then
                LabelPurchasedInterest.Visible = False
                TBoxPurchasedInterest.Visible = False
                LabelPurchasedinterest2.Visible = False
            End If


            ' Shifts the right-hand controls 100 pixels right and down by the menu height.
            Dim iLeft2 As Integer = 100

            LabelClick.Left = LabelClick.Left + iLeft2
            BtnDisplay.Left = BtnDisplay.Left + iLeft2
            Label2.Left = Label2.Left + iLeft2
            TboxEIRC.Left = TboxEIRC.Left + iLeft2
            Label4.Left = Label4.Left + iLeft2
            TBoxOverride.Left = TBoxOverride.Left + iLeft2
            GroupBox2.Left = GroupBox2.Left + iLeft2
            GroupBoxTotals.Left = GroupBoxTotals.Left + iLeft2
            RTB1.Left = RTB1.Left + iLeft2

            LabelClick.Top = LabelClick.Top + iMenuHeight
            BtnDisplay.Top = BtnDisplay.Top + iMenuHeight
            Label2.Top = Label2.Top + iMenuHeight
            TboxEIRC.Top = TboxEIRC.Top + iMenuHeight
            Label4.Top = Label4.Top + iMenuHeight
            TBoxOverride.Top = TBoxOverride.Top + iMenuHeight
            GroupBox2.Top = GroupBox2.Top + iMenuHeight
            GroupBoxTotals.Top = GroupBoxTotals.Top + iMenuHeight


        End If

        ' Order of the function-key labels that qsubMoveCursor works through. Each label is
        ' initialised with its own trimmed text.
        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelF1)
            .Add(LabelF2)
            .Add(LabelF3)
            .Add(LabelF5)
            .Add(LabelF4)
            .Add(LabelF9)
            .Add(LabelF8)

            .Add(LabelF6)
        End With

        For i = 0 To alMoveCursorArray.Count - 1
            Dim obj As Label = alMoveCursorArray(i)
            modLabelInit(obj, 0, True, Trim(obj.Text), "", True)
        Next
        ' F6 starts hidden. psubf6 does nothing while F6 is hidden.
        LabelF6.Visible = False

        With ToolTip1
            .SetToolTip(LabelF1, " Opens the larger Help screen with option to print. ")
            .SetToolTip(TboxPrincipal, " The face value of the instrument. ")
            .SetToolTip(TboxRate, " The rate at which interest on Par is being paid. ")
            .SetToolTip(TboxPayment, " Price, as actual amount in dollars and cents or percentage of Par. ")
            .SetToolTip(TboxTerm, " Begin calculations.  Interest is calculated from and including this date. ")
            .SetToolTip(TboxIncome, " End calculations.  Interest is calculated TO, not through, this date. ")

            .SetToolTip(BtnEIR, " Click to calculate effective interest rate. ")
            .SetToolTip(BtnDisplay, " Click to calculate effective rate and update the schedule. ")
            .SetToolTip(GroupBox2, " Select days in year by clicking a button. ")

            .SetToolTip(LabelF2, " Click to print preview 2 schedules:  Premium and Discount schedule, then Coupon Interest schedule. ")
            .SetToolTip(LabelF3, " Click to copy the schedule for pasting elsewhere, such as Excel. ")
            .SetToolTip(LabelF8, " Click to generate .xlsx file and open for viewing in Excel. " & smFeed & " Do ""File, save as"" to retain file data. ")
            .SetToolTip(LabelF9, " Click to generate .pdf file and open for viewing in Adobe. " & smFeed & " Do ""File, save as"" to retain file data. ")

            .SetToolTip(TBoxCallDate, " Normally blank.  Otherwise, a date in this box terminates amortization or accretion earlier than the Maturity (or a Call) date. ")
            .SetToolTip(TBoxConvertibleDate, " If a Convertible bond, this is the date on which the new Convertible Rate will be used. ")
            .SetToolTip(TBoxConvertibleRate, " If a Convertible bond, enter a new rate to become effective on the Convertible Rate Date and be used to calculate a Column F Constant Rate. ")
            .SetToolTip(TboxNewCallDate, "Normally blank.  Otherwise, a date in this box overrides the Maturity date. ")
            .SetToolTip(TboxNewCallPrice, "Normally blank.  Otherwise, the schedule will retain the difference between Par and Call Price in Cost Basis. ")
            .SetToolTip(TBoxAnyDueDate, "Any known coupon payment due date. ")
            .SetToolTip(CBPaymentsPerYear, "Number of coupon payments each year.  If every 6 months, select 2. ")
            .SetToolTip(TBoxPurchasedInterest, "Not required.  If present will be included with the first coupon payment. ")

            .SetToolTip(LabelF4, " Click to close this screen. ")

            .SetToolTip(LabelF5, " Save input data for next time. ")
            .SetToolTip(LabelF6, " View data on a graph. ")
            .SetToolTip(TBoxOverride, " See documentation at the right side of screen. ")

            .SetToolTip(DP1, " Click dropdown to set Begin date. ")
            .SetToolTip(DP2, " Click dropdown to set Maturity date. ")

            .SetToolTip(CB1, " If checked, shedule provides Quarterly and Annual totals. ")
            .SetToolTip(CB2, " If checked, shedule provides Annual totals. ")
            .SetToolTip(LabelFiscal, " Click dropdown to set fiscal year ending month for Quarterly and Annual totals. ")
            .SetToolTip(CBFiscalMonth, ToolTip1.GetToolTip(LabelFiscal))

            .SetToolTip(CBTotalsOnly, " If checked, monthly rows will not be displayed ")

            .SetToolTip(Me, " For information about input values and other questions, " & smFeed & " view the white box in the upper right corner. " & smFeed & " Click or press F1 to expand the view. ")
            .SetToolTip(RTB1, " Click or press F1 to expand this area. ")

        End With

        ' F9 starts hidden.
        LabelF9.Visible = False

        ' For USC choices "171" and "271", the payment box is relabelled as issue or acquisition
        ' costs. Choice "171" also relabels the term and call-date inputs.
        Select Case smUSCchoice
            Case Is = "171"
                LabelPayment.Text = "Issue costs"
                Label6.Text = "500   95.45"
                ToolTip1.SetToolTip(TboxPayment, " Issue costs in dollars and cents. ")
                LabelTerm.Text = "Issue date"
                ToolTip1.SetToolTip(TboxTerm, " Date to begin amortizing issue costs. ")
                LabelCallDate.Text = "Early Call date"
                ToolTip1.SetToolTip(TBoxCallDate, " An early call or redemption date. ")

            Case Is = "271"
                LabelPayment.Text = "Acquisition costs"
                Label6.Text = "500   95.45"
                ToolTip1.SetToolTip(TboxPayment, " Acquisition costs in dollars and cents. ")
        End Select

        ' A non-empty samRecord(53) that starts with "COST" has that prefix removed and marks an
        ' issue-cost import. Any other non-empty value marks an OID import.
        If samRecord(53) <> "" Then
            If samRecord(53).Substring(0, 4) = "COST" Then
                samRecord(53) = samRecord(53).Substring(4)
                LabelPayment.Text = "Par - Issue Cost of " & samRecord(54)
                LabelTerm.Text = "Issue Cost begin date"
                bImportRecordisIssueCosts = True
            Else
                LabelPayment.Text = "Originally Issued at"
                LabelTerm.Text = "Originally Issued on"
                bImportRecordisOID = True
            End If
        End If

        ' psubInitialize runs after the labels and import flags above are set.
        Call psubInitialize()

        ' The override box is hidden and emptied for straight-line or Par2 runs.
        If bmVALREREL72DoingStraightLine Or bmVALRERELPar2 Then
            Label4.Visible = False
            TBoxOverride.Text = ""
            TBoxOverride.Visible = False
        End If

        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        ' On a cross-app call, register fields are copied into the working slots and decimals, and
        ' the schedule is filled once. The flag is then cleared so later loads skip this step.
        If bmUSCcrossapp Then
            bDoingAConvertibleBond = False
            samRecord(37) = samRecord(71) 'new conv rate date
            samRecord(38) = samRecord(72) 'number of days
            ' The convertible-bond flag is set only when the conversion date field is non-empty.
            If samRecord(37) <> "" Then bDoingAConvertibleBond = True
            dConstantRate = CDbl(samRecord(39))
            samRecord(1) = samRecord(40) 'interest rate for EIR
            dnoterate = CDbl(samRecord(1))
            dprincipal = CDbl(samRecord(2))
            dincome = CDbl(samRecord(4))
            dexpense = CDbl(samRecord(5))
            ddeferral = CDbl(samRecord(8))

            ' Adjusted principal equals principal plus expense minus income. For example, 1000 +
            ' 50 - 20 = 1030, stored as "1,030.00".
            dadjustedprincipal = dprincipal + dexpense - dincome
            samRecord(29) = Format(dadjustedprincipal, "#,##0.00")
            samRecord(16) = samRecord(34) 'get original eir from the register
            dEIR = CDbl(samRecord(16))
            dEIRoverride = 0
            bIWasCalledByReports = True
            ' Under Par2, the rate is recalculated before the list is filled.
            If bmVALRERELPar2 Then modfunFASBBondCalculateRate()
            psubFillListView()
            bmUSCcrossapp = False
        End If

        ' If alVALREREL72ReportViewBondKeys is Nothing, the exception is swallowed and the window keeps
        ' its designer state and size.
        Try
            ' An empty key list maximizes the window. A non-empty list gives a Normal window 830
            ' pixels wide.
            If alVALREREL72ReportViewBondKeys.Count = 0 Then
                Me.WindowState = FormWindowState.Maximized
            Else
                Me.WindowState = FormWindowState.Normal
                Me.Width = 830
            End If
        Catch ex As Exception

        End Try

        ' With bShortFile set, principal is read-only and focus starts in the rate box.
        If bShortFile Then
            TboxPrincipal.ReadOnly = True
            TboxRate.Focus()
        End If


        ' bIAmLoaded is set only after every control change above.
        bIAmLoaded = True

        Me.Cursor = Cursors.Default

        Call ModForm.qsubMoveCursor(alMoveCursorArray)

    End Sub

End Class
