' Adds quarterly and annual total rows to the schedule list view, runs the graph input dialog, and
' turns the schedule and its input fields into a printed page, clipboard text or saved preset
' files. Shared state links these routines. The deferral and book-value accumulator fields are
' read into the total rows and then zeroed there. salPage, together with the ModListView RF/RD
' arrays, is a line buffer that the print and copy routines fill before handing it to the print,
' save and clipboard helpers. Both output routines read columns 0 to 7 of ListView1, which is the
' column layout psubQuarterlyTotals builds.
Partial Public Class FormVALREREL71
    Inherits MasterForm

    '====================================================================================================
    Private Function psubQuarterlyTotals(bQuarterlyIsActive As Boolean, MyLV As ListView, bIsLVdone As Boolean,
                         iFiscalMonth As Integer, sThisMonth As String,
                         DQ1 As Decimal, DQ2 As Decimal, DQ3 As Decimal, DQ4 As Decimal, DQ5 As Decimal,
                         DA1 As Decimal, DA2 As Decimal, DA3 As Decimal, DA4 As Decimal, DA5 As Decimal) As Boolean

        ' The quarterly row also depends on the bShowQuarterlyTotals field further down, so
        ' bQuarterlyIsActive only decides whether the method goes past this point.
        If bQuarterlyIsActive = False And bShowAnnualTotals = False Then Return False
        If iFiscalMonth < 1 Or iFiscalMonth > 12 Then Return False
        ' This zero test runs before any annual check, so a month whose first three quarterly sums
        ' are all zero gets no annual row either.
        If DQ1 = 0 And DQ2 = 0 And DQ3 = 0 Then Return False

        Dim bAfiscalMonthEnds As Boolean
        Dim iThisMonth As Integer
        ' sThisMonth is read as month in characters 1-2 and a four-digit year in characters 7-10,
        ' which fits an MM/dd/yyyy layout; a shorter string throws here.
        iThisMonth = CInt(sThisMonth.Substring(0, 2))
        bAfiscalMonthEnds = False
        Dim sLVdate As String = ""
        If iFiscalMonth = 12 Then
            sLVdate = sThisMonth.Substring(6, 4) & " "
        End If
        sLVdate = sLVdate & "Annual Total"
        Dim iFiscalQuarterToday As Integer
        iFiscalQuarterToday = modfunGetaFiscalQuarter(CInt(iThisMonth), CInt(iFiscalMonth))
        ' A positive result means this month closes a fiscal quarter, and the value (1-4) picks
        ' the label below.
        If iFiscalQuarterToday > 0 Then
            bAfiscalMonthEnds = True
        End If
        Dim sQuarterIn As String
        sQuarterIn = ""
        ' A month that closes no quarter still gets a "Final" row once the list view is marked
        ' done, so the last partial quarter is totalled.
        If bAfiscalMonthEnds = False Then
            If bIsLVdone = True Then
                bAfiscalMonthEnds = True
                sQuarterIn = "Final"
            End If
        Else
            sQuarterIn = "1st"
            Select Case iFiscalQuarterToday
                Case 2 : sQuarterIn = "2nd"
                Case 3 : sQuarterIn = "3rd"
                Case 4 : sQuarterIn = "4th"
                Case Else
            End Select
        End If
        ' True is returned from here on even if neither row is added, so True means the month
        ' qualified, not that a row was written.
        If bAfiscalMonthEnds = False Then Return False
        '-------------------------------------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------------------------------------
        Dim item1 As New ListViewItem("")
        If bShowQuarterlyTotals = True Then
            sQuarterIn = sQuarterIn & " Quarter total"
            item1 = New ListViewItem(sQuarterIn)
            ' Turning off item style lets each cell keep its own BackColor, which the colouring
            ' and negative highlight below rely on.
            item1.UseItemStyleForSubItems = False
            With item1
                .SubItems.Add(Format(DQ1, "#,##0.00"))
                .SubItems.Add(Format(DQ2, "#,##0.00"))
                .SubItems.Add(Format(DQ3, "#,##0.00"))
                .SubItems.Add(Format(DQ4, "#,##0.00"))
                ' Column 5 is always added, blank if not needed, so indexes 4 and 5 exist for the
                ' straight-line blanking and the colour loop.
                If bDoingAConvertibleBond = True Then
                    .SubItems.Add(Format(DQ5, "#,##0.00"))
                Else
                    .SubItems.Add("")
                End If
                If bmVALREREL72DoingStraightLine = True Then
                    item1.SubItems(4).Text = ""
                    item1.SubItems(5).Text = ""
                End If
                ' With bTotalsOnly, columns 6 and 7 show the quarterly accumulators, which are
                ' zeroed after being shown so the next quarter starts from nothing; otherwise
                ' single spaces keep the eight-column shape.
                If bTotalsOnly = False Then
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                Else
                    .SubItems.Add(Format(dQuarterlyDeferralBalance, "#,##0.00"))
                    .SubItems.Add(Format(dQuarterlyBookValue, "#,##0.00"))
                    dQuarterlyDeferralBalance = 0
                    dQuarterlyBookValue = 0
                End If
            End With
            item1.SubItems(0).BackColor = ModColorST1
            item1.SubItems(1).BackColor = ModColorST1
            item1.SubItems(2).BackColor = ModColorST1
            item1.SubItems(3).BackColor = ModColorST1
            item1.SubItems(4).BackColor = ModColorST1
            item1.SubItems(5).BackColor = ModColorST1
            If bTotalsOnly = True Then
                item1.SubItems(6).BackColor = ModColorST1
                item1.SubItems(7).BackColor = ModColorST1
            End If
            Try
                ' A negative third amount has its cell coloured with the error label's background.
                ' The Try only swallows a failure in this highlight.
                If DQ3 < 0 Then
                    item1.UseItemStyleForSubItems = False

                    item1.SubItems(3).BackColor = FColors.LblError.BackColor
                End If
            Catch
            End Try
            ' The row is added through the modInvokeDelegates helper, not by calling
            ' MyLV.Items.Add directly.
            modInvokeDelegates.ModInvokeListViewAddItem(MyLV, item1)
        End If
        '-------------------------------------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------------------------------------
        If iThisMonth = iFiscalMonth Or bIsLVdone = True Then
            Dim sLVAdate As String
            sLVAdate = ""
            ' A December fiscal year end is labelled by year only. Other year ends put the month
            ' name from modFunGetAlphaMonth in front of the year.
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
                If bTotalsOnly = False Then
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                Else
                    .SubItems.Add(Format(dAnnualDeferralBalance, "#,##0.00"))
                    .SubItems.Add(Format(dAnnualBookValue, "#,##0.00"))
                    dAnnualDeferralBalance = 0
                    dAnnualBookValue = 0
                End If
            End With
            item1.SubItems(0).BackColor = ModColorST2
            item1.SubItems(1).BackColor = ModColorST2
            item1.SubItems(2).BackColor = ModColorST2
            item1.SubItems(3).BackColor = ModColorST2
            item1.SubItems(4).BackColor = ModColorST2
            item1.SubItems(5).BackColor = ModColorST2
            ' All eight cells of the annual row are coloured without a bTotalsOnly test, since
            ' columns 6 and 7 always exist.
            item1.SubItems(6).BackColor = ModColorST2
            item1.SubItems(7).BackColor = ModColorST2

            Try
                If DA3 < 0 Then
                    item1.SubItems(3).BackColor = FColors.LblError.BackColor
                End If
            Catch
            End Try
            modInvokeDelegates.ModInvokeListViewAddItem(MyLV, item1)
        End If
        Return True
        '-------------------------------------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------------------------------------
    End Function
    Private Sub psubf6()
        ' The routine runs only while the F6 label is visible; an error in the dialog hides it,
        ' which blocks later calls.
        If LabelF6.Visible = False Then Exit Sub

        '----------------------------------------------------------------------------------------------------------------------
        smCalculateGraphDate = ""
        bmGraphRecordsHaveNotBeenCalculated = False
        bmGraphDidNegativeAmountsExist = False
        imGraphMultipleMonths = 0
        ' alGraph and the highlighted line are copied before the dialog opens. The Finally block
        ' restores them, so whatever the dialog leaves in alGraph is replaced by these earlier
        ' contents.
        Dim alHold As New ArrayList
        alHold.AddRange(alGraph)
        Dim curLine As Integer = imGraphInputLV2Highlight
        qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Creating Graph Input", 1, 100)
        psubInitializealProgressBar()
        Dim GI As New FormGraphInput
        Try
            ' The dialog is modal, so nothing below runs until it closes.
            GI.ShowDialog(Me)
        Catch ex As Exception
            Dim Dimension As Integer
            Dimension = alGraph.Count
            Dim InfoData As String = ex.ToString & smFeed
            qsubOK(InfoData & qfunPadForBiggerMsgBox(100), "An error occurred")
            LabelF6.Visible = False
        Finally
            GI.Dispose()
            qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100)
            ' The Finally block closes the progress box and restores the graph list whether the
            ' dialog ended normally or threw.
            qBoxGraph.Visible = False
            Try
                alGraph = New System.Collections.ArrayList
                alGraph.AddRange(alHold)
                imGraphInputLV2Highlight = curLine
            Catch
                LabelF6.Visible = False
            End Try
            smHelpDescription = ""
            imError = 0
        End Try
        '--------------------------------------------------------------------------
        imRVWidthReportNumber = 1
        ' psubModColorSetFontSizes resizes fonts for the controls in this list, so only ListView1
        ' is resized here.
        alModColorChangeFontsForTheseForms = New System.Collections.ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        Cursor = Cursors.Default
        qsubMoveCursor(alMoveCursorArray)
    End Sub
    Private Sub psubSetDesiredBlank()
        PanelDesired.Visible = False
        ' The discount caption is reset as well as the text boxes, because other code can change
        ' it.
        LabelDDiscount.Text = "Discount"
        TBoxDesiredPriceDollars.Text = ""
        TBoxDesiredPricePercent.Text = ""
        TBoxDesiredDiscount.Text = ""
        TboxNewCallDate.Text = ""
        TboxNewCallPrice.Text = ""
        TBoxConvertibleDate.Text = ""
        TBoxConvertibleRate.Text = ""
    End Sub
    Private Sub psubPrintListView()
        Cursor = Cursors.WaitCursor
        qsubDoing(True, "Preparing")
        ' salPage starts with three heading lines: the report title, the choice name with page
        ' number, and the term/income range.
        salPage = New ArrayList
        salPage.Add(cmLineOne)
        salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
        salPage.Add("From " & TboxTerm.Text & " TO " & TboxIncome.Text)
        Try
            RF = New String(7) {}
            RD = New String(7) {}
            ' These RF codes shape the three input-summary lines built below. They are replaced by
            ' the column codes before the table header is built.
            RF(0) = "L25" : RF(1) = "L25" : RF(2) = "L25" : RF(3) = "L25"
            RF(4) = "L5" : RF(5) = "L5" : RF(6) = "L5" : ModListView.RF(7) = "L15"
            ' This marks the list view row after which the underline goes. It is row 1 normally
            ' and row 2 when the form was opened from reports, presumably to allow for an extra
            ' leading row.
            Dim iAnnualNumber As Integer = 1
            If bIWasCalledByReports = True Then
                iAnnualNumber += 1
            End If
            For J As Integer = 0 To 7
                RD(J) = ""
            Next
            ' Three passes each fill RD with label:value pairs and join them into one line. Pass 3
            ' clears RD(3) so pass 2's call price doesn't repeat.
            For J As Integer = 1 To 3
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
                        RD(3) = ""
                End Select
                salPage.Add(modfunListViewJoin("N"))
            Next
            ModListView.RF(0) = "L14" : ModListView.RF(1) = "R17" : ModListView.RF(2) = "R17" : ModListView.RF(3) = "R16"
            ModListView.RF(4) = "R17" : ModListView.RF(5) = "R17" : ModListView.RF(6) = "R16" : ModListView.RF(7) = "R18"
            For J As Integer = 0 To 7
                ' The header line is built from the list view's own column captions, so it follows
                ' whatever captions the columns carry.
                RD(J) = Trim(ListView1.Columns(J).Text)
            Next
            salPage.Add(modfunListViewJoin("N"))
            'now for each line of data
            For K As Integer = 0 To ListView1.Items.Count - 1
                'build the data for a line
                For J As Integer = 0 To 7
                    ModListView.RD(J) = Trim(ListView1.Items(K).SubItems(J).Text)
                Next
                Try
                    ' A row with columns 1 and 2 both blank is written as its first cell only, as
                    ' a heading line, not as a formatted row.
                    If Trim(ModListView.RD(1)) = "" And Trim(ModListView.RD(2)) = "" Then
                        salPage.Add(RD(0))
                    Else
                        salPage.Add(modfunListViewJoin("N"))
                        Try
                            ' A row whose background isn't white, such as a total row, gets a box
                            ' drawn around the line just added.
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
                        ' For a first cell containing "#" or "+" with column 1 blank, the line
                        ' just added is swapped for one spaced by hand with columns 0-5.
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
                If K = iAnnualNumber Then
                    salPage.Add("<Underline>")
                    ' imTitleLines counts the lines up to and including this underline. It is
                    ' passed to qsubPrintDocument as the number of title lines.
                    imTitleLines = salPage.Count + 1
                End If
                ' Each annual total row is followed by an empty line in the printout.
                If InStr(ModListView.RD(0), "Annual") > 0 Then
                    salPage.Add("")
                End If
            Next
            ' bmReportPrinter is held False only while qsubPrintDocument runs and is then restored
            ' from bTemp.
            Dim bTemp As Boolean = bmReportPrinter
            bmReportPrinter = False
            ' In PDF mode nothing is printed here, and salPage is not cleared below, so the built
            ' pages stay available.
            If bDoingPDF = False Then
                qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
            End If

            bmReportPrinter = bTemp
        Catch ex As Exception
            Dim info_data As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
            qsubOK(info_data & qfunPadForBiggerMsgBox(100), "An error occurred")
        End Try
        If bDoingPDF = False Then
            salPage = New ArrayList
        End If
        qsubDoing(False, "")
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub
    Private Sub psubCopyListView()
        '===================================================================================================================
        Cursor = Cursors.WaitCursor
        Dim sMsg As String = "The schedule can be copied in its current format or columns and rows can be switched." & smFeed
        sMsg = sMsg & smFeed
        sMsg = sMsg & "Yes = Current format" & smFeed
        sMsg = sMsg & "No  = Switch columns and rows" & smFeed
        sMsg = sMsg & smFeed

        ' The dialog answers with "Y", "N" or "C". "C" skips the whole copy, and "N" copies with
        ' columns and rows switched.
        Dim sAnswer As String = qfunMsgBox(sMsg, "Output format?", "YNC", "Y", "")
        Refresh()

        If sAnswer <> "C" Then
            qsubDoing(True, "Copying schedule")
            Cursor = Cursors.WaitCursor
            salPage = New ArrayList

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


            ' Ten label-and-value lines come before the table, each joined by cmChar.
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
                salPage.AddRange(modfunListViewCopyRegular(ListView1, False))
            Else
                ' The switched layout is built by modfunListViewCopySwitch, called with 5 and
                ' False.
                salPage.AddRange(modfunListViewCopySwitch(ListView1, 5, False))
            End If
            ' bLVwasCopied records whether the schedule had more than 30 rows when copied.
            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True
            Else
                bLVwasCopied = False
            End If
            Try
                If bmWeb = False Then
                    ' The file save and clipboard load are skipped when bmWeb is set, but the
                    ' row-count message below is still shown.
                    modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)

                    qsubSetDataObjectFromAFile(smUSCcopyfile)
                End If
                ' The count includes the ten input lines, so a 20-row schedule copied as is
                ' reports at least 30 rows.
                Dim iRows As Integer = salPage.Count
                sMsg = iRows & modfunPlural(iRows, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & "The same data was also saved in this tab delimited file:" & smFeed
                sMsg = sMsg & ModdataFunGetOurFolderPathAndFileName(smUSCcopyfile) & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & smFeed
                qsubOK(sMsg & qfunPadForBiggerMsgBox(100), "Copy complete")
            Catch ex As Exception
                Dim info_data As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                qsubOK(info_data & qfunPadForBiggerMsgBox(100), "An error occurred")
            End Try
            qsubDoing(False, "")
        End If
        ' salPage is cleared on every exit, including cancel, so no copy data is left for the
        ' print routine.
        salPage = New ArrayList
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub
    Private Sub psubSaveInputData()
        ' psubSetSamRecord runs first so that modPack packs the current inputs into the single
        ' line saved as presets.
        psubSetSamRecord()
        Dim alData As New ArrayList
        alData.Add(modPack())
        modDatasubSaveAnyFileNew(smVALRERELPresets, "Input Data", alData, True)
        alData = New ArrayList
        ' The option is saved as one letter: "T" when CB1 is checked, else "A" when CB2 is
        ' checked, else "F". CB1 wins if both are checked.
        If CB1.Checked = True Then
            alData.Add("T")
        Else
            If CB2.Checked = True Then
                alData.Add("A")
            Else
                alData.Add("F")
            End If
        End If
        alData.Add(CStr(iEndingFiscalMonth))
        If CBTotalsOnly.Checked = True Then
            alData.Add("T")
        Else
            alData.Add("F")
        End If
        ' This second file holds three lines in a fixed order: option letter, ending fiscal month,
        ' and totals-only flag.
        modDatasubSaveAnyFileNew(sQuarterFile, "Input Data", alData, True)
        ' Once saved, the F5 cue is hidden and its menu item disabled, and Refresh is enabled.
        LabelF5.Visible = False
        mMenuF5.Enabled = False
        mMenuRefresh.Enabled = True
    End Sub
End Class
