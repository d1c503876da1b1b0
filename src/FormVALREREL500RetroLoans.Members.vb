' Handles this screen's buttons, F-key labels and menu actions, and holds the report listing and
' the entry checks. Most handlers pass work to other form or module routines, and they share
' form-level state: the graph list alGraph, the page list salPage, the report arrays RF and RD,
' and the record array samRecord. The F2 and F8 reports set the screen's graph aside and put it
' back afterwards. The months box runs psubCalculateMonths, which runs btnSecondPass_Click, which
' reruns F6 over the last import's rows. pfuntesttextboxes checks the entry boxes and fills
' samRecord from them.
Partial Class FormVALREREL500RetroLoans

    Private Sub btnEscape_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub btnPrintPrefs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubPrintPrefs()
    End Sub

    Private Sub btnf1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The wait cursor stays up while the help text from pfunRTB1Text is shown, and
        ' qsubMoveCursor then puts the pointer back using alMoveCursorArray.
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
        ' The report width number is reset to 1 after the report, which is the same value the
        ' report view code below goes back to.
        imRVWidthReportNumber = 1
        alGraph = New ArrayList
        If alScreenGraph.Count > 0 Then alGraph.AddRange(alScreenGraph)
    End Sub

    Private Sub btnf6_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF6()
    End Sub

    ' The F-labels run what their menu items run, as 502's labels do: after an import the
    ' "Reports F8" and "Copy F3" the import's notes name.
    Private Sub LabelF_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LabelF1.MouseUp, LabelF3.MouseUp, LabelF4.MouseUp, LabelF6.MouseUp, LabelF7.MouseUp, LabelF8.MouseUp
        ' Only a left-button release runs an action. The label's Name picks the handler, so a
        ' label with any other name does nothing, and LabelF4 closes the form.
        If e.Button <> MouseButtons.Left Then Exit Sub
        Select Case CType(sender, Label).Name
            Case "LabelF1" : btnf1_Click(sender, e)
            Case "LabelF3" : btnf3_Click(sender, e)
            Case "LabelF4" : btnEscape_Click(sender, e)
            Case "LabelF6" : btnf6_Click(sender, e)
            Case "LabelF7" : btnf7_Click(sender, e)
            Case "LabelF8" : btnf8_Click(sender, e)
        End Select
    End Sub

    Private Sub btnf7_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF7()
    End Sub

    Private Sub psubShowMarketing_click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The form is shown modally and disposed once it closes.
        Dim frm As New FormMarketingRTB
        frm.ShowDialog(Me)
        frm.Dispose()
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

    Private Sub psubAppendRowNumberTrue_click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The flag is set before psubSaveInputData so that the saved input data holds the new
        ' choice.
        bAppendRowNumber = True
        ' Saved at once, so the choice holds for later imports.
        psubSaveInputData()
        qsubOK(smFeed & "The spreadsheet row number will be appended to each column A description during import.", "Row numbers will be appended")
    End Sub

    Private Sub psubAppendRowNumberFalse_click(ByVal sender As Object, ByVal e As System.EventArgs)
        bAppendRowNumber = False
        psubSaveInputData()
        qsubOK(smFeed & "The spreadsheet row number will not be appended to each column A description during import.", "Row numbers will not be appended")
    End Sub

    ''' <summary>
    ''' Bigger ListView: the help and results boxes are put away and the list takes their place.
    ''' </summary>
    Private Sub psubShowBiggerLV_click(ByVal sender As Object, ByVal e As System.EventArgs)
        bListViewIsBigger = True
        RTB2.Visible = False
        RTB2.SendToBack()
        RTB1.Visible = False
        RTB1.SendToBack()
        ' The list's bottom edge is kept fixed while its top moves up to RTB1's top. For example,
        ' Top 300, Height 200 and RTB1.Top 100 give a bottom of 500, so the list ends at Top 100
        ' with Height 400.
        Dim iBottom As Integer = ListView1.Top + ListView1.Height
        ListView1.Top = RTB1.Top
        ListView1.Height = iBottom - ListView1.Top
        ListView1.BringToFront()
    End Sub

    ''' <summary>
    ''' Copy (F3): all rows of the list, tab-delimited, saved to the copy file and put on the
    ''' clipboard for pasting elsewhere.
    ''' </summary>
    Private Sub btnf3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The box offers Yes, No and Cancel with Yes as the default, and only "Y" goes on to copy.
        Dim sAns As String = qfunMsgBox("Copy all rows for pasting elsewhere, such as to Excel?" & smFeed & smFeed & qfunPadForBiggerMsgBox(200), "Copy rows?", "YNC", "Y", "")
        Refresh()
        If sAns = "Y" Then
            Cursor = Cursors.WaitCursor
            ' salPage holds every ListView row as a tab-delimited line. The same list is saved to
            ' the copy file, and the clipboard is filled from that file.
            salPage = modfunListViewCopyRegular(ListView1, False)
            Try
                modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)
                qsubSetDataObjectFromAFile(smUSCcopyfile)
                ' The count in the message is the number of lines in salPage, and modfunPlural
                ' picks "row was" or "rows were" to match it.
                Dim sMsg As String = salPage.Count & modfunPlural(salPage.Count, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed
                sMsg &= "The same data was also saved in this tab delimited file:" & smFeed
                sMsg &= ModdataFunGetOurFolderPathAndFileName(smUSCcopyfile) & smFeed
                qsubOK(sMsg & qfunPadForBiggerMsgBox(300), "Copy complete")
            Catch ex As Exception
                qsubOK(Err.Description & smFeed & smFeed & ex.ToString & smFeed & qfunPadForBiggerMsgBox(300), "An error occurred")
            End Try
        End If
        ' salPage is emptied whatever the answer was, so no copied rows stay behind for the next
        ' report.
        salPage = New ArrayList
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' A double click on a record's row opens its Excel schedule, as Label1 and the import's note
    ''' offer: the record's worksheet rows (pfunBuildExcelInterface) are written with their
    ''' formulas, saved and handed to Excel by modExcelVALREREL500 with its display on.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ListView1.DoubleClick
        qsubGetListViewIndex(ListView1)
        ' qsubGetListViewIndex sets qIndex. alIDindex maps each row to a record index, so a row
        ' outside that list or one whose entry is not numeric opens nothing.
        If qIndex < 0 OrElse qIndex >= alIDindex.Count OrElse Not IsNumeric(alIDindex(qIndex)) Then Exit Sub
        Cursor = Cursors.WaitCursor
        ' The record is unpacked before pfunBuildExcelInterface is called.
        modUnpack(almRecords(CInt(alIDindex(qIndex))))
        Dim alReturn As ArrayList = modExcelVALREREL500(pfunBuildExcelInterface(), True, sWasDate, sParAmortizeThruDate)
        ModExcelFormulas.modExcelCloseVariables()
        Cursor = Cursors.Default
        ' The check on the first returned entry ignores case. Any other first entry means every
        ' returned entry is joined and shown as the error.
        If UCase(CStr(alReturn(0))) <> "OK" Then qsubOK(Join(alReturn.ToArray(), ""), "Error")
    End Sub

    ' The listing of the screen for the report view, as screen 072's.
    Private Sub psubPrintListViewThread()

        Dim i As Integer = ListView1.Items.Count

        ' A negative first argument with the row count sets up the progress bar. Later calls pass
        ' the current row.
        qsubPBar(-1, i, "Formatting " & CStr(i) & " rows ....")

        ' The report-view lists are rebuilt from empty for this listing, and they are emptied
        ' again at the end.
        alMLVColumnNames = New ArrayList()
        MLVColumns = New ArrayList()
        MLV = New ArrayList()

        MLVText = modfunUSCname(smUSCchoice) & smFeed

        MLVText = MLVText & "Calculation and Balances as of " & ListView1.Columns(3).Text & smFeed

        salPage = New ArrayList
        salPage.Add(cmLineOne)
        salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
        ' Four title lines are counted by default, and one more when the extra columns 12 and up
        ' are active.
        imTitleLines = 4

        Try

            If bField46Active Then

                ' RF and RD hold one entry per ListView column that is printed: 12 entries, 14
                ' with field 46, and 16 with fields 46 and 47.
                ReDim RF(13)
                ReDim RD(13)

                imTitleLines = imTitleLines + 1

                If bField47Active Then
                    ReDim RF(15)
                    ReDim RD(15)
                End If

            Else

                ReDim RF(11)
                ReDim RD(11)

            End If

            RF(0) = "L17"               '   Group desc
            RF(1) = "R07"               '   ttl cnt

            RF(2) = "R13"               '   eop $
            RF(3) = "R13"               '   amortization
            RF(4) = "R13"               '   accrual
            RF(5) = "R13"               '   accumulated amort
            RF(6) = "R14"               '   extension
            RF(7) = "R14"               '   cost basis

            RF(8) = "R08"               '   coupon rate
            RF(9) = "R08"               '   eir rate
            RF(10) = "R07"              '   gap

            RF(11) = "R02"              '   group number

            If bField46Active Then
                RF(12) = "R13"              '   eop $
                RF(13) = "R13"              '  amortization
                If bField47Active Then
                    RF(14) = "R13"              '   eop $
                    RF(15) = "R13"              '  amortization
                End If
            End If

            smFormReportViewSortStuff = ""

            Dim j As Integer
            Dim s As String
            Dim m As Integer

            ' Each column's header text goes into RD, and its RF code plus cmChar is added to the
            ' sort string, one entry per column.
            For j = 0 To UBound(RD)
                RD(j) = Trim(ListView1.Columns(j).Text)
                smFormReportViewSortStuff = smFormReportViewSortStuff & RF(j) & cmChar
            Next

            If bField46Active Then

                ' The first header line is first added as a full join. Once the underline has been
                ' added after it, it is replaced by a join of columns 0 to 11 only.
                salPage.Add(modfunListViewJoin("C"))
                salPage.Add("<Underline>")
                salPage(salPage.Count - 2) = modfunListViewJoinSalPageOnly(0, 11)

                ' The first header's text is blanked and the headers of columns 12 and 13 (and 14
                ' and 15) move into positions 4 to 7. The second header line therefore prints the
                ' extra columns' headers under columns 4 to 7.
                RD(0) = "  "
                RD(1) = " "
                RD(2) = " "
                RD(3) = " "
                RD(4) = ""
                RD(5) = ""
                RD(6) = ""
                RD(7) = ""
                RD(8) = ""
                RD(9) = ""
                RD(10) = ""
                RD(11) = ""

                If bField46Active Then
                    RD(4) = RD(12)
                    RD(5) = RD(13)
                    RD(12) = ""
                    RD(13) = ""
                    If bField47Active Then
                        RD(6) = RD(14)
                        RD(7) = RD(15)
                        RD(14) = ""
                        RD(15) = ""
                    End If
                End If

                salPage.Add(modfunListViewJoinSalPageOnly(0, 11))

            Else

                ' With no extra columns the underline is added before the single header line, the
                ' reverse of the order above.
                salPage.Add("<Underline>")
                salPage.Add(modfunListViewJoin("C"))

            End If

            ' This list is added after the per-column RF codes as the second part of the sort
            ' string. Two more entries are added for each active extra field.
            s = "9,4,5,8,24,25,26,27,3,22,29,10"

            If bField46Active Then
                s = s & ",4,4"
            End If

            If bField47Active Then
                s = s & ",4,4"
            End If

            smFormReportViewSortStuff = smFormReportViewSortStuff & s
            smFormReportViewTotals = sScheduleTotalLines

            For m = 0 To ListView1.Items.Count - 1

                ' The progress bar moves and the cancel flag is read only on every 25th row. A
                ' cancel jumps past the printing to the cleanup below.
                If (m + 1) Mod 25 = 0 Then
                    qsubPBar((m + 1), 0, " ")
                    If bmCancelPBar = True Then
                        Exit Try
                    End If
                End If

                Dim k As Integer
                For k = 0 To UBound(RD)
                    ' RD is refilled from the current row's subitems, one per printed column.
                    RD(k) = Trim(ListView1.Items(m).SubItems(k).Text)
                Next

                '   "U", "RECAP FOR    2020"
                If Not RD(0) = "" Then
                    ' A row whose first column holds "RECAP FOR" in any case gets wider
                    ' description formats in RF.
                    If InStr(UCase(RD(0)), "RECAP FOR") > 0 Then
                        RF(0) = "L35"   '   Group desc
                        RF(1) = "R01"   '   eop date 
                        RF(2) = "R01"   '   eop date
                        RF(3) = "R13"   '   eop $
                        RF(4) = "R13"   '   extension
                    End If
                End If

                salPage.Add(modfunListViewJoin("Y"))

                If bField46Active Then
                    ' The row is printed as columns 0 to 11 only. If any of columns 12 to 15 holds
                    ' text, a second line follows with those values moved under columns 4 to 7.
                    ' For example, RD(12) "1,000.00" prints 1,000.00 under column 4.
                    salPage(salPage.Count - 1) = modfunListViewJoinSalPageOnly(0, 11)
                    Dim bPrint As Boolean = False
                    If Trim(RD(12)) <> "" Or Trim(RD(13)) <> "" Then
                        bPrint = True
                    End If
                    If bField47Active Then
                        If Trim(RD(14)) <> "" Or Trim(RD(15)) <> "" Then
                            bPrint = True
                        End If
                    End If
                    If bPrint = True Then
                        RD(0) = ""
                        RD(1) = ""
                        RD(2) = ""
                        RD(3) = ""
                        RD(4) = ""
                        RD(5) = ""
                        RD(6) = ""
                        RD(7) = ""
                        RD(8) = ""
                        RD(9) = ""
                        RD(10) = ""
                        RD(11) = ""

                        If bField46Active Then
                            RD(4) = RD(12)
                            RD(5) = RD(13)
                            RD(12) = ""
                            RD(13) = ""
                            If bField47Active Then
                                RD(6) = RD(14)
                                RD(7) = RD(15)
                                RD(14) = ""
                                RD(15) = ""
                            End If
                        End If
                        salPage.Add(modfunListViewJoinSalPageOnly(0, 11))
                    End If
                End If

            Next

            Try
                ' The last iAmScheduleTotalLines entries of MLV are removed, but only when MLV
                ' holds more entries than that. For example, 3 total lines with 50 entries leaves
                ' 47. Any error here is ignored.
                If iAmScheduleTotalLines > 0 Then
                    If MLV.Count > iAmScheduleTotalLines Then
                        For m = 0 To iAmScheduleTotalLines - 1
                            MLV.RemoveAt(MLV.Count - 1)
                        Next
                    End If
                End If

            Catch ex As Exception
                '   ok if error
            End Try

            ' The printer and landscape settings are put back in the Finally block, so they return
            ' even when printing throws.
            Dim bSaveReportPrinter As Boolean = bmReportPrinter
            Dim bSaveLandscape As Boolean = bmLandscape

            ' The listing always prints in landscape and never on the report printer.
            bmLandscape = True

            bmReportPrinter = False

            Try
                If bUseReportView = False Then
                    qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
                Else
                    ' With the report view on, the shared flags are set for that view while the
                    ' REPORTVIEW form is open, and they are reset once it returns.
                    bmAllowFormListViewToRebuildSalPage = False
                    imRVWidthReportNumber = 10
                    bmAllowPBarToCancel = True
                    smReportViewBigTitle = "Bond Listing"
                    qfunOpenAForm(FPBarForm, "REPORTVIEW")
                    smReportViewBigTitle = ""
                    imRVWidthReportNumber = 1
                    bmCancelPBar = False
                End If
            Finally
                bmReportPrinter = bSaveReportPrinter
                bmLandscape = bSaveLandscape
            End Try

        Catch ex As Exception

            qsubOK(Err.Description & smFeed & smFeed & ex.ToString & smFeed & qfunPadForBiggerMsgBox(100), "An error occurred")

        End Try

        ' This cleanup runs after a cancel, an error or a normal finish. It clears the shared
        ' report settings and reapplies the font sizes to ListView1.
        bmAllowPBarToCancel = False
        smFormReportViewSortStuff = ""
        smFormReportViewTotals = ""
        bmAllowFormListViewToRebuildSalPage = True
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        ' Passing the row count plus one moves the bar past its last row.
        qsubPBar((i + 1), 0, " ")

        alMLVColumnNames = New ArrayList()
        MLVColumns = New ArrayList()
        MLV = New ArrayList()
        MLVText = MLVText & ""
        salPage = New ArrayList

    End Sub


    ' The entry checks and the months-to-calculate box, as screen 072's.
    ''' <summary>
    ''' Checks the par, rate, date and price boxes and fills the matching samRecord fields. It
    ''' returns all problems joined by smFeed; an empty string means every field passed.
    ''' </summary>
    Private Function pfuntesttextboxes() As String
        Dim sError As String = ""
        Dim iError As Integer

        ' The EIR override is cleared on every check.
        dEIRoverride = 0

        Try
            ' Assigning the text to a numeric field throws on text that cannot be read as a
            ' number, and the Catch then records an invalid Par.
            dprincipal = TboxPrincipal.Text
            If dprincipal < 0 Then
                ' A negative Par is made positive, and the box is rewritten with the positive
                ' value.
                dprincipal *= -1
                TboxPrincipal.Text = Format(dprincipal, "#,##0.00")
            End If
            samRecord(2) = Format(dprincipal, "#,##0.00")

            If bShortFile Then
                If Not bmVALREREL72IsOmnibus Then
                    If dprincipal < 76000 Then
                        ' A negative ibShortCountOkayToImport lets an out-of-range Par through.
                        ' Each such pass raises the counter by one, and once it reaches zero the
                        ' range errors are reported. For example, from -2, two out-of-range Pars
                        ' pass.
                        If ibShortCountOkayToImport >= 0 Then
                            sError &= " For demo only, original Par can not be less than 76,000.00 or greater than 84,000.00 or must equal 5,000,000, 8,000,000 or 11,000,000" & smFeed
                        Else
                            ibShortCountOkayToImport += 1
                        End If
                    End If
                    If dprincipal > 84000 Then
                        If ibShortCountOkayToImport >= 0 Then
                            Dim bOkay As Boolean = True
                            ' Outside the omnibus case, a Par above 84,000 is still accepted when
                            ' it equals exactly 5,000,000, 8,000,000 or 11,000,000.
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
            dnoterate = TboxRate.Text
            If dnoterate < 0 Then
                dnoterate *= -1
                TboxRate.Text = Format(dnoterate, "#0.00000")
            End If
            ' The rate is written to samRecord(1) and samRecord(40) with five decimals.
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

        ' ModDataTestImportDate reports problems through imError. The code copies it into iError
        ' for the message and clears it, so the next date check starts from zero.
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

        If sError = "" Then
            ' The dates are compared only when there are no earlier errors, and the comparison
            ' uses modDateYYYY on each date.
            If modDateYYYY(samRecord(3)) > modDateYYYY(samRecord(22)) Then
                sError &= "Maturity date must be greater than Begin date." & smFeed
                sError &= "   " & TboxTerm.Text & " TO " & TboxIncome.Text & smFeed
            Else
                ' The result of modCalcTime plus one is stored in samRecord(72) as a whole number.
                dterm = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(22), True), 1)
                dterm += 1
                samRecord(72) = Format(dterm, "#0")
            End If
        End If

        Try
            dpayment = TboxPayment.Text
            If dpayment < 0 Then
                ' Under issue costs a negative value stays negative. Otherwise it is made positive
                ' and the box is rewritten.
                If bColumnFisIssueCosts Then
                Else
                    dpayment *= -1
                    TboxPayment.Text = Format(dpayment, "##.00000")
                End If
            End If

            If sError = "" Then

                If bColumnFisIssueCosts Or bColumnFisAcquisitionCosts Then
                    If bColumnFisIssueCosts Then
                        ' Issue costs are taken off Par and acquisition costs are added to it, and
                        ' samRecord(28) is the result as a percent of Par. For example, Par
                        ' 100,000 with an issue cost of 2,000 gives 98,000 and 98.00000.
                        dpayment = dprincipal - dpayment
                    End If
                    If bColumnFisAcquisitionCosts Then
                        dpayment = dprincipal + dpayment
                    End If
                    samRecord(28) = Format(dpayment / dprincipal * 100, "#0.00000")
                Else
                    ' A value below 200 is read as a percent of Par, so 101.5 on Par 100,000 gives
                    ' 101,500. A value of 200 or more is read as a dollar amount, so 95,000 gives
                    ' 95.00000. A zero value is an error.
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
                samRecord(27) = Format(dpayment, "#,##0.00")
                samRecord(4) = "0.00"
                samRecord(5) = "0.00"
                ' Below Par, the difference is a discount in samRecord(4) with "D" in
                ' samRecord(6). Above Par, it is a premium in samRecord(5) with "P". At exactly
                ' Par both stay 0.00 and samRecord(6) is not set.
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
            ' The formatted discount and premium are read back as numbers. The adjusted principal
            ' is Par minus the discount plus the premium, which equals the payment. samRecord(8)
            ' gets the absolute difference. For example, Par 100,000 and payment 98,000 give
            ' 98,000.00 and 2,000.00.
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

    Private Sub CBFontSize_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles CBFontSize.SelectionChangeCommitted
        Try
            ' The drop-down is closed before the recalculation starts. Any error from closing it
            ' is ignored.
            CBFontSize.DroppedDown = False
        Catch ex As Exception
            'noop
        End Try

        psubCalculateMonths()

        ' After psubCalculateMonths the box shows the month count it set, which is the selected
        ' index plus one.
        CBFontSize.Text = CStr(iSecondPeriodMonths)
        CBFontSize.Refresh()

    End Sub

    Private Sub psubCalculateMonths()
        ' Nothing runs until bIAmLoaded is set.
        If bIAmLoaded = False Then Exit Sub
        Dim itCalc As Integer
        Try
            itCalc = CBFontSize.SelectedIndex
        Catch
            itCalc = 1
        End Try

        ' Index 0 while no months have been set yet does nothing. Otherwise the zero-based index
        ' becomes a month count, so index 2 gives 3 months.
        If iSecondPeriodMonths = 0 And itCalc = 0 Then Exit Sub

        itCalc = itCalc + 1
        iSecondPeriodMonths = itCalc
        Dim empty As EventArgs = New EventArgs()
        ' A new Button and empty event arguments stand in for a real click.
        Dim b As New Button
        btnSecondPass_Click(b, empty)

    End Sub


    ''' <summary>
    ''' Recalculates the rows of the last import for the months-to-calculate period (a second pass).
    ''' </summary>
    Private Sub btnSecondPass_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The rows saved from the last pass become the pasted input and the redo list starts
        ' empty. bTheyPasted is False and bThisIsSecondPass is True only while F6 runs, and the
        ' graph is cleared afterwards.
        bThisIsSecondPass = True
        alPastedArray = New ArrayList
        alPastedArray.AddRange(alReDoArray)
        alReDoArray = New ArrayList
        bTheyPasted = False
        btnf6_Click(sender, New EventArgs)
        bTheyPasted = True
        bThisIsSecondPass = False
        alGraph = New ArrayList
    End Sub

End Class
