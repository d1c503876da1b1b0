' Runs the schedule screen's update, key, print, copy and graph actions. The update path checks
' and moves the typed terms into samRecord, solves the effective rate or takes a nonzero override,
' stores it in samRecord slots 16 and 34 and TboxEIRC, then refills ListView1. Printing and
' copying both build the shared salPage list from ListView1 and empty it again when they finish.
' The graph action saves the shared alGraph and its highlight before FormGraphInput opens and puts
' them back after it closes. Each long action shows a wait cursor and a busy message, then clears
' both and calls qsubMoveCursor with the function labels.
Partial Class FormVALREREL41

    ''' <summary>
    ''' "Update Schedule F7": the typed terms are tested and moved into samRecord, the effective
    ''' rate is solved from them (or the override taken) and shown, and the schedule is filled.
    ''' </summary>
    Private Sub BtnDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDisplay.Click
        ' An empty string means every input passed; any other text is the error message, and then
        ' no rate is solved.
        Dim sMsg As String = pfunMoveTextToVariables()
        If sMsg = "" Then
            dEIR = modfunFASBBondCalculateRate()
            ' Zero means there is no override, so the solved rate is kept.
            If dEIRoverride <> 0 Then dEIR = dEIRoverride
            ' The check comes after the override, so an override at or below -9999 is also
            ' rejected with this message.
            If dEIR <= -9999 Then sMsg = "Effective interest rate could not be calculated" & smFeed
        End If
        If sMsg <> "" Then
            psubdisplayerror(sMsg)
            Exit Sub
        End If
        ' The rate is kept as text with five decimals in both slots and shown; psubFillListView
        ' reads dEIR itself.
        samRecord(16) = Format(dEIR, "#0.00000")
        samRecord(34) = samRecord(16)
        TboxEIRC.Text = samRecord(16)
        psubFillListView()
    End Sub

    ''' <summary>
    ''' The keys the screen's labels name: F1 help, F2 print, F3 copy, F4 or Escape close, F7 update.
    ''' </summary>
    Private Sub FormVALREREL41_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        ' F2 and F3 act only while their labels are visible, and psubFillListView shows them only
        ' when a schedule was made. F7 takes the same path as the Update button.
        Select Case e.KeyCode
            Case Keys.F1
                psubF1()
            Case Keys.F2
                If LabelF2.Visible Then btnf2_Click(sender, e)
            Case Keys.F3
                If LabelF3.Visible Then btnf3_Click(sender, e)
            Case Keys.F4, Keys.Escape
                psubEscape()
            Case Keys.F7
                BtnDisplay_Click(sender, e)
        End Select
    End Sub

    ''' <summary>
    ''' Hides the desired-price panel, clears its five inputs and restores the discount label's
    ''' text.
    ''' </summary>
    Private Sub psubSetDesiredBlank()
        PanelDesired.Visible = False
        LabelDDiscount.Text = "Discount"
        TBoxDesiredPriceDollars.Text = ""
        TBoxDesiredPricePercent.Text = ""
        TBoxDesiredDiscount.Text = ""
        TBoxConvertibleDate.Text = ""
        TBoxConvertibleRate.Text = ""
    End Sub

    ''' <summary>
    ''' RB1 gives 360 days; otherwise RB6 gives 365, and any other choice gives 366.
    ''' </summary>
    Private Sub psubsetRB1text()
        ddaysinyear = 360

        If RB1.Checked Then
            ddaysinyear = 360
        Else
            If RB6.Checked Then
                ddaysinyear = 365
            Else
                ddaysinyear = 366
            End If
        End If
    End Sub

    ''' <summary>
    ''' The default is 2 payments. The checks run in the order RB3, RB4, RB5, so the last checked
    ''' one wins: RB3 alone gives 4, RB5 gives 1, and no choice keeps 2.
    ''' </summary>
    Private Sub psubsetRB3text()
        dpaymentsperyear = 2
        If RB1.Checked Then
        End If
        If RB2.Checked Then
        End If
        If RB3.Checked Then dpaymentsperyear = 4
        If RB4.Checked Then dpaymentsperyear = 2
        If RB5.Checked Then dpaymentsperyear = 1

    End Sub

    Private Sub btnPrintPrefs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubPrintPrefs()
    End Sub

    Private Sub btnf2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubPrintListView()
    End Sub

    Private Sub btnf3_Click(sender As Object, e As EventArgs)
        psubCopyListView()
    End Sub

    Private Sub btnf6_Click(sender As Object, e As EventArgs)
        If LabelF6.Visible Then psubf6()
    End Sub

    Private Sub btnf5_Click(sender As Object, e As EventArgs)
        psubSaveInputData()
    End Sub

    Private Sub InputRefresh_Click(sender As Object, e As EventArgs)
        psubRefreshInput()
    End Sub

    Private Sub btnEscape_Click(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs)
        psubEscape()
    End Sub

    Private Sub psubShowMarketing_click(sender As Object, e As EventArgs)
        Dim form35 As New FormMarketingRTB
        form35.ShowDialog(Me)
        form35.Dispose()

    End Sub

    Private Sub btnf1_Click(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs)
        psubF1()
    End Sub



    Private Sub psubPrintListView()

        Me.Cursor = Cursors.WaitCursor

        Call qsubDoing(True, "Preparing")

        ' The page opens with the fixed first line, the company name with the page-number marker,
        ' then a line of payments per year and term.
        salPage = New ArrayList
        salPage.Add(cmLineOne)
        Dim s As String = ""
        Try
            ' Only the part of the name before its first hyphen is printed; the whole name is used
            ' if the split fails.
            Dim sarr As String() = Split(modfunUSCname(smUSCchoice), "-", -1, CompareMethod.Text)
            s = sarr(0)
        Catch
            s = modfunUSCname(smUSCchoice)
        End Try
        salPage.Add(s & cmPageNumber)
        salPage.Add("Payments per year=" & dpaymentsperyear & "  Term=" & dterm)


        Try
            ' RF gets a format code and RD the text for each of the eight printed columns;
            ' modfunListViewJoin reads both arrays to build each line.
            ReDim modListView.RF(7), modListView.RD(7)
            modListView.RF(0) = "L12"
            modListView.RF(1) = "R17"
            modListView.RF(2) = "R17"
            modListView.RF(3) = "R16"
            modListView.RF(4) = "R18"
            modListView.RF(5) = "R18"
            modListView.RF(6) = "R16"
            modListView.RF(7) = "R18"

            ' The ListView's last column is left out of both the headings and the rows.
            For iCol As Integer = 0 To ListView1.Columns.Count - 2
                modListView.RD(iCol) = Trim(ListView1.Columns.Item(iCol).Text)
            Next

            salPage.Add(modfunListViewJoin("N"))

            ' The underline follows row 0, or row 1 when called by import or showing their loan
            ' ID. For example, after 3 header lines, the heading and row 0, salPage holds 5 lines,
            ' the underline makes 6, and imTitleLines becomes 7.
            Dim iRow As Integer = 0
            If bIWasCalledByImport Then iRow = 1
            If bDisplayTheirLoanID Then iRow = 1
            For iLine As Integer = 0 To ListView1.Items.Count - 1
                For iCol As Integer = 0 To ListView1.Columns.Count - 2
                    modListView.RD(iCol) = Trim(ListView1.Items.Item(iLine).SubItems.Item(iCol).Text)
                Next
                salPage.Add(modfunListViewJoin("N"))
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
            ' Any failure while building or printing shows Err.Description together with the full
            ' exception text.
            qsubOK(Err.Description & smFeed & smFeed & ex.ToString & smFeed & qfunPadForBiggerMsgBox(100), "An error occurred")
        End Try

        ' The shared list is emptied so that no page lines are left in it.
        salPage = New System.Collections.ArrayList

        Call qsubDoing(False, "")
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub psubCopyListView()
        Me.Cursor = Cursors.WaitCursor
        Dim sMsg As String
        sMsg =
        "The schedule can be copied in its current format or columns and rows can be switched." &
        smFeed & smFeed
        sMsg = sMsg &
        "Yes = Current format" & smFeed &
        "No  = Switch columns and rows" & smFeed & smFeed
        Dim sAns As String
        ' Y copies the schedule as shown, N copies it with rows and columns switched, and C
        ' cancels without copying.
        sAns = qfunMsgBox(sMsg, "Output format?", "YNC", "Y", "")
        Me.Refresh()
        If sAns <> "C" Then
            qsubDoing(True, "Copying schedule")
            Me.Cursor = Cursors.WaitCursor
            salPage = New ArrayList

            If sAns = "Y" Then
                salPage = modfunListViewCopyRegular(ListView1, False)
            Else
                salPage = modfunListViewCopySwitch(ListView1, 5, False)
            End If

            ' The flag is set only when the ListView holds more than 30 rows.
            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True
            Else
                bLVwasCopied = False
            End If
            Try
                ' The lines are saved to the copy file first, and that file is then placed on the
                ' Clipboard, so a failure in either step reaches the Catch.
                modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)
                qsubSetDataObjectFromAFile(smUSCcopyfile)
                ' One line of salPage is left out of the reported count: 13 lines are reported as
                ' "12 rows were".
                Dim i As Integer = salPage.Count - 1
                sMsg = i & modfunPlural(i, " row was ", " rows were ") & _
                       "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." &
                        smFeed & smFeed
                sMsg = sMsg &
                       "The same data was also saved in this tab delimited file:" & smFeed &
                        ModDataFunGetOurFolderPathAndFileName(smUSCcopyfile) & smFeed &
                       smFeed & smFeed
                qsubOK(sMsg & qfunPadForBiggerMsgBox(100), "Copy complete")
            Catch ex As Exception
                qsubOK(Err.Description & smFeed & smFeed & ex.ToString & smFeed & qfunPadForBiggerMsgBox(100), "An error occurred")
            End Try
            qsubDoing(False, "")
        End If

        salPage = New ArrayList
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub psubf6()
        ' The F6 key and the button both come here, so the label's visibility gates the graph for
        ' both.
        If LabelF6.Visible = True Then
            ModListView.smCalculateGraphDate = ""
            ModListView.bmGraphRecordsHaveNotBeenCalculated = False
            ModListView.bmGraphDidNegativeAmountsExist = False
            ModListView.imGraphMultipleMonths = 0
            ' The graph list and its highlight are copied before the dialog opens so that they can
            ' be restored afterwards.
            Dim alOldGraph = New ArrayList
            alOldGraph.AddRange(ModListView.alGraph)
            Dim iOldLVHighlight = ModListView.imGraphInputLV2Highlight
            qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Creating Graph Input", 1, 100)
            psubInitializealProgressBar()
            Dim F As Form = New FormGraphInput
            Try
                F.ShowDialog(Me)
            Catch ex As Exception
                Dim b = ModListView.alGraph.Count
                Dim sMsg = String.Concat(ex.ToString, moddata.smFeed)
                LabelF6.Visible = False
            Finally
                F.Dispose()
                qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100)
                qBoxGraph.Visible = False
                ' If restoring fails, F6 is hidden. The help description and error number are
                ' cleared in every case.
                Try
                    ModListView.alGraph = New ArrayList
                    ModListView.alGraph.AddRange(alOldGraph)
                    ModListView.imGraphInputLV2Highlight = iOldLVHighlight
                Catch
                    LabelF6.Visible = False
                End Try 'if cancel is pressed on Graph form, this fails
                moddata.smHelpDescription = ""
                moddata.imError = 0
            End Try
            ' After the graph closes, the report width number is reset and ListView1's font sizes
            ' are applied again.
            ModListView.imRVWidthReportNumber = 1
            ModColor.alModColorChangeFontsForTheseForms = New ArrayList
            ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)
            ModColor.psubModColorSetFontSizes()
            Cursor = Cursors.Default
            qsubMoveCursor(alMoveCursorArray)

        End If
    End Sub

End Class
