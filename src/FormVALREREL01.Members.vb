' The screen's event side: function-key labels, keys, menus and buttons lead to help, print, copy,
' save, graph, Excel and PDF actions, and the four calculate buttons solve one of Principal, Rate,
' Payment or Term from the other three through psubSetVariables and the modfunFASB functions.
' BtnDisplay fills the schedule in ListView1, which print, copy, Excel and PDF then read. salPage
' is shared scratch: Load uses it for the control list, printing builds the page lines in it, and
' pdf_Click sets bDoingPDF so the printed lines stay in salPage for ModFormPDF. Change handlers
' act only after Load sets bIAmLoaded at its end. Closed clears the module-level graph and column
' state again.
Partial Class FormVALREREL01

    Private Sub btnf6_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' psubf6 tests LabelF6.Visible again, so a graph opens only while F6 is shown, whatever
        ' calls it.
        If LabelF6.Visible Then psubf6()
    End Sub

    Private Sub btnPrintPrefs_Click(ByVal sender As Object, ByVal e As EventArgs)
        psubPrintPrefs()
    End Sub

    Private Sub InputRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        psubRefreshInput()

    End Sub

    Private Sub btnf2_Click(ByVal sender As Object, ByVal e As EventArgs)
        psubPrintListView()
    End Sub

    Private Sub btnf5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubSaveInputData()
    End Sub

    Private Sub btnf3_Click(ByVal sender As Object, ByVal e As EventArgs)
        psubCopyListView()
    End Sub

    Private Sub psubShowMarketing_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The marketing text screen is modal here and is disposed as soon as it is closed.
        Dim FrmRtf As New FormMarketingRTB
        FrmRtf.ShowDialog(Me)
        FrmRtf.Dispose()


    End Sub

    Private Sub btnf4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubEscape()
    End Sub

    Private Sub btnf1_Click(ByVal sender As Object, ByVal e As EventArgs)
        psubF1()
    End Sub

    Private Sub btnEscape_Click(sender As Object, e As EventArgs)
        psubEscape()
    End Sub

    ''' <summary>
    ''' Builds the F1 help text anew on each call, taking names from the labels, buttons and group
    ''' box as they read at that moment, so the help wording follows any relabelling of the screen
    ''' (the frequency change message says the labels change with it). cmBold and cmGreen are
    ''' formatting markers put in the text. The Effective Rate part at the end comes from
    ''' PfunModVALRERELDocF("F02").
    ''' </summary>
    Private Function pfunRTB1Text() As String
        '11/6/2003
        Dim stemp As String = cmBold & cmGreen & "Calculator screen for " & modfunUSCname(smUSCchoice) & smFeed
        ' The demo note matches Principal being read-only in the short file, as set at the end of Load.
        If bShortFile Then
            stemp = stemp & "Note:  The demo allows all input values to be changed except " & LabelPrincipal.Text & "." & smFeed
            stemp = stemp & smFeed
        End If
        ' When the record came from the input data screen, the help names its ID from
        ' samRecord(30) and asks for changes rather than new entries.
        If bmUSCcrossapp Then
            'data was brought in from the input data screen
            stemp = stemp & smFeed
            stemp = stemp & "ID " & samRecord(30) & smFeed '7/9/2012
            stemp = stemp & "being viewed on data input screen." & smFeed
            stemp = stemp & smFeed
            stemp = stemp & "Modify data under the Input column as positive values." & smFeed
        Else
            stemp = stemp & "Enter data under the Input column as positive values." & smFeed
        End If
        stemp = stemp & smFeed
        stemp = stemp & cmBold & Trim(LabelClick.Text) & smFeed
        stemp = stemp & "     " & BtnPrincipal.Text & ", " & BtnRate.Text & ", " & BtnPayment.Text & " or " & BtnTerm.Text & smFeed
        stemp = stemp & "Enter three of " & LabelPrincipal.Text & ", Rate, Payment and Term, then click the button beside the fourth to have it calculated in the Calculated column." & smFeed
        stemp = stemp & smFeed
        '11/6/2003
        stemp = stemp & cmBold & Trim(BtnDisplay.Text) & smFeed
        stemp = stemp & "Click button or press F7 to update the amortization schedule.  View, print and copy the schedule elsewhere, such as to Excel." & smFeed
        stemp = stemp & smFeed
        '11/6/2003
        stemp = stemp & cmBold & Label2.Text & smFeed
        stemp = stemp & "Calculated by the software using Input column values, when " & BtnEIR.Text & " or " & Trim(BtnDisplay.Text) & " is clicked." & smFeed
        stemp = stemp & "     Scroll down for more information on how the Effective Rate is calculated." & smFeed
        stemp = stemp & smFeed
        '11/6/2003
        stemp = stemp & cmBold & Label3.Text & smFeed
        stemp = stemp & "Normally blank.  Entering an Override effective interest rate (perhaps calculated by another system) will generate a schedule using the Override rate." & smFeed
        stemp = stemp & smFeed
        stemp = stemp & cmBold & "Input values" & smFeed
        stemp = stemp & LabelPrincipal.Text & smFeed
        stemp = stemp & "     The amount of the loan in dollars and cents." & smFeed
        stemp = stemp & LabelRate.Text & smFeed
        stemp = stemp & "     The annual note interest rate.  Example: Enter six and one eighth percent as 6.125" & smFeed
        stemp = stemp & LabelPayment.Text & smFeed
        stemp = stemp & "     The regular payment of principal and interest." & smFeed
        stemp = stemp & LabelTerm.Text & smFeed
        stemp = stemp & "     The number of months over which the loan is paid; for " & RB1.Text & " payments, the number of payments." & smFeed
        stemp = stemp & LabelIncome.Text & smFeed
        stemp = stemp & "     Loan fees received, amortized as income over the term using the Effective Rate." & smFeed
        stemp = stemp & LabelExpense.Text & smFeed
        stemp = stemp & "     Loan costs paid, amortized against the fees over the term using the Effective Rate." & smFeed
        stemp = stemp & LabelTermBalloon.Text & smFeed
        stemp = stemp & "     Normally blank.  The month (or payment) at which the remaining balance is paid in full." & smFeed
        ' The reprice lines are added only when the reprice label is visible on this screen.
        If LabelRepriceAt.Visible Then
            stemp = stemp & LabelRepriceAt.Text & ", " & LabelRepriceBy.Text & smFeed
            stemp = stemp & "     Normally blank.  After the month (or payment) given, the rate is changed by the amount given; a negative amount decreases the rate." & smFeed
        End If
        stemp = stemp & LabelConstantPrincipal.Text & smFeed
        stemp = stemp & "     Normally blank.  A fixed principal amount, or percent, to be paid with each payment.  Can not be negative." & smFeed
        stemp = stemp & smFeed
        stemp = stemp & cmBold & GroupBox1.Text & smFeed
        stemp = stemp & "     " & RB2.Text & ", " & RB1.Text & ", " & RB3.Text & ", " & RB4.Text & " or " & RB5.Text & "." & smFeed
        stemp = stemp & smFeed
        stemp = stemp & cmBold & "Effective Rate" & smFeed
        stemp = stemp & PfunModVALRERELDocF("F02")
        stemp = stemp & smFeed

        pfunRTB1Text = stemp
    End Function

    ''' <summary>
    ''' An empty message means the calculation failed without giving a reason, so a general message
    ''' stands in; every error shows in one OK box titled "Error".
    ''' </summary>
    Private Sub psubdisplayerror(ByVal serror As String)
        If serror = "" Then serror = "A result could not be obtained based on the Input data."
        qfunMsgBox(serror, "Error", "O", "O", "")
    End Sub


    ''' <summary>
    ''' Builds the print page in salPage: cmLineOne, the calculator title with cmPageNumber, a line
    ''' with payments per year and term, one heading line, then one line per schedule row, with an
    ''' underline that ends the title lines. modListView.RF holds one format code per column and RD
    ''' the current values. Each modfunListViewJoin call turns them into one page line.
    ''' </summary>
    Private Sub psubPrintListView()

        Me.Cursor = Cursors.WaitCursor

        Call qsubDoing(True, "Preparing")

        salPage = New ArrayList
        salPage.Add(cmLineOne)
        Dim s As String = ""
        Try
            ' Only the part of the calculator name before its first "-" is used as the title; a
            ' name such as "A - B" gives "A ". With no "-" the whole name is kept.
            Dim sarr As String() = Split(modfunUSCname(smUSCchoice), "-", -1, CompareMethod.Text)
            s = sarr(0)
        Catch
            s = modfunUSCname(smUSCchoice)
        End Try
        salPage.Add(s & cmPageNumber)
        salPage.Add("Payments per year=" & dpaymentsperyear & "  Term=" & dterm)


        Try
            ' RF and RD both have eight entries, index 0 to 7, one per printed column.
            ReDim modListView.RF(7), modListView.RD(7)
            modListView.RF(0) = "L12"
            modListView.RF(1) = "R17"
            modListView.RF(2) = "R17"
            modListView.RF(3) = "R16"
            modListView.RF(4) = "R18"
            modListView.RF(5) = "R18"
            modListView.RF(6) = "R16"
            modListView.RF(7) = "R18"

            ' The loop stops one before the last column, so the last column of ListView1 never
            ' reaches the page.
            For iCol As Integer = 0 To ListView1.Columns.Count - 2
                modListView.RD(iCol) = Trim(ListView1.Columns.Item(iCol).Text)
            Next

            salPage.Add(modfunListViewJoin("N"))

            ' The underline goes after row 0, or after row 1 when the screen was filled by import
            ' or shows their loan ID. imTitleLines is the line count at that point plus one.
            ' Example: 4 heading lines, row 0 makes 5, the underline 6, so imTitleLines is 7.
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
                ' With bDoingPDF set, nothing is printed here; pdf_Click uses the lines instead.
                If bDoingPDF = False Then qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
            Finally
                bmReportPrinter = bOld
            End Try

        Catch ex As Exception
            qsubOK(Err.Description & smFeed & smFeed & ex.ToString & smFeed & qfunPadForBiggerMsgBox(100), "An error occurred")
        End Try

        ' When building a PDF, nothing is printed and salPage is kept for the PDF step.
        If bDoingPDF = False Then salPage = New System.Collections.ArrayList

        Call qsubDoing(False, "")
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The current inputs go into samRecord and are saved, packed by modPack, as a single line in
    ''' the Presets file (smVALRERELPresets). Load's choice "3" puts in its sample values only when
    ''' that file does not exist. F5 is hidden and disabled until the next input or frequency change
    ''' shows it again, and Refresh is enabled.
    ''' </summary>
    Private Sub psubSaveInputData()
        psubSetSamRecord()

        Dim lArr As New ArrayList
        lArr.Add(modPack)

        Call modDatasubSaveAnyFileNew(smVALRERELPresets, "Input Data", lArr, True)
        LabelF5.Visible = False
        mMenuF5.Enabled = False
        mMenuRefresh.Enabled = True

    End Sub

    Private Sub psubCopyListView()

        Me.Cursor = Cursors.WaitCursor

        Dim sMsg As String = "The schedule can be copied in its current format or columns and rows can be switched."
        sMsg = sMsg & smFeed

        sMsg = sMsg & "Yes = Current format" & smFeed
        sMsg = sMsg & "No  = Switch columns and rows" & smFeed
        sMsg = sMsg & smFeed
        ' Yes copies the rows as they stand, No passes the list to modfunListViewCopySwitch with 5
        ' to switch columns and rows, and Cancel ("C") copies nothing.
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
            ' bLVwasCopied records whether the copied schedule had more than 30 rows.
            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True
            Else
                bLVwasCopied = False
            End If

            Try
                ' The copy is first saved to smUSCcopyfile and the Clipboard is then filled from
                ' that file, so the saved file and the Clipboard hold the same text. Example: a
                ' 361-line salPage is reported as 360 rows.
                Call modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)
                Call qsubSetDataObjectFromAFile(smUSCcopyfile)
                ' The heading line that starts salPage is not counted in the number reported.
                Dim i As Integer = salPage.Count - 1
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

        ' salPage is emptied in every case, Cancel included, so no copy lines carry over to a
        ' later print.
        salPage = New System.Collections.ArrayList
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub psubEscape()
        ' Closing raises the Closed handler, which clears this screen's shared state.
        psubclose()
    End Sub

    ''' <summary>
    ''' Opens the graph input screen on fresh graph settings. The current graph list and highlighted
    ''' row are saved first and put back once the dialog ends, so changes made inside the graph
    ''' screen do not last beyond it. An error in the dialog hides F6. The help description and
    ''' imError are cleared in every case, and the report width number and list fonts are set again
    ''' afterwards.
    ''' </summary>
    Private Sub psubf6()
        If LabelF6.Visible = True Then
            ModListView.smCalculateGraphDate = ""
            ModListView.bmGraphRecordsHaveNotBeenCalculated = False
            ModListView.bmGraphDidNegativeAmountsExist = False
            ModListView.imGraphMultipleMonths = 0
            ' AddRange copies the elements into a new list, so the saved graph stays intact even
            ' if ModListView.alGraph is replaced or emptied while the dialog is open.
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
            ModListView.imRVWidthReportNumber = 1
            ModColor.alModColorChangeFontsForTheseForms = New ArrayList
            ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)
            ModColor.psubModColorSetFontSizes()
            Cursor = Cursors.Default
            qsubMoveCursor(alMoveCursorArray)

        End If
    End Sub

    Private Sub psubF1()
        '08/03/04
        Me.Cursor = Cursors.WaitCursor
        ' The help text is built again on each F1, so it shows the labels that are current at the
        ' time.
        ModForm.qsubQuickHelp(pfunRTB1Text)
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub


    Private Sub psubclose()
        Me.Close()
    End Sub


    ' The screen's own handlers, as its copy FormVALREREL01Trinity holds them (less the Trinity
    ' batch run that ends that copy's Load).
    Private Sub BtnDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDisplay.Click
        '*All these buttons work and wait for other 3 fields to be entered now  
        TboxEIRC.Text = "?"
        ' psubSetVariables("") checks and reads all inputs and returns the error text, empty when
        ' all is well. On an error the Effective Rate box keeps its "?".
        Dim sError As String = psubSetVariables("")
        If sError = "" Then
            psubSetSamRecord()
            ' values used on the record being passed back
            Dim sFirstAccrue As String = saccrue
            ' Unless the data came from a file, the accrue date is built from smDate's characters
            ' 0-1 as the month and 6-9 as the year: day 15 for RB1, day 1 otherwise. Example:
            ' smDate "10/31/2010" gives "10/15/2010" or "10/01/2010". Only the RB1 date is written
            ' to samRecord(3) directly.
            If Not bIamAfile Then
                If RB1.Checked Then
                    saccrue = smDate.Substring(0, 2) & "/15/" & smDate.Substring(6, 4)
                    samRecord(3) = saccrue
                Else
                    saccrue = smDate.Substring(0, 2) & "/01/" & smDate.Substring(6, 4)
                End If
            End If
            ' assign an "accrue" or last day if using a term in years: example is 1-31-11 rather than 10-31-10 for a "12" term input
            If Not RB1.Checked AndAlso Not bIamAfile Then
                ' Here samRecord(3) takes the moved date, while saccrue keeps the first-of-month
                ' date.
                sFirstAccrue = ChangeDateToMDY(modAddTime(modGetDate(saccrue, True), CInt(dTermForCalcs), 1))
                samRecord(3) = sFirstAccrue
            End If
            ' Example: an override of 6.125 is stored in samRecord(16) as "6.12500". Without an
            ' override, 0 is stored before the schedule is filled.
            If dEIRoverride <> 0 Then
                dEIR = dEIRoverride
            Else
                dEIR = 0 'do not input = below but instead save as number stripping out any non numeric, so the formatting works
            End If
            samRecord(16) = Format(dEIR, "#0.00000")
            psubFillListView()
            ' Without an override, the box shows samRecord(16) as it stands after
            ' psubFillListView. With an override the box is left blank.
            If dEIRoverride = 0 Then ' only fill in where bank calc is unknown
                TboxEIRC.Text = samRecord(16)
            Else
                TboxEIRC.Text = ""
            End If
        Else
            psubdisplayerror(sError)
        End If

    End Sub

    Private Sub BtnEIR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEIR.Click
    End Sub

    Private Sub btnf7_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' F7 does exactly what clicking the Display button does.
        BtnDisplay_Click(sender, New System.EventArgs)
    End Sub

    Private Sub btnf8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' F8 is only offered while F3 is, since LabelF3_VisibleChanged sets F8's visibility to
        ' match.
        If LabelF8.Visible Then
            Dim sAllowEdit As String = "A,M,M,M,M,M,M,M" 'allow edit of all columns, for paste from clipboard
            smPopulateExcelWithColorColumnFormats = ""  ' performs standard formatting otherwise
            Dim sCheckReturnCode As String = modLVfunPopulateExcel(Me, samCompanies(0, 15), ListView1, True, 0, 0, sAllowEdit, lblDark)
        End If
    End Sub

    Private Sub BtnPayment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPayment.Click
        Dim sError As String = ""
        ' The "P" check needs the other three values. The term passed is dterm divided by
        ' dTermForCalcs: a term of 360 with dTermForCalcs 12 passes 30. A negative result means
        ' the calculation failed.
        sError = psubSetVariables("P")
        If sError = "" Then
            Dim dCalcPayment As Double = modfunFASBCalculatePayment(dprincipal, dnoterate, dterm / dTermForCalcs, dpaymentsperyear)
            If dCalcPayment < 0 Then ' there was an error
                psubdisplayerror("")
            Else
                TboxPaymentC.Text = Format(dCalcPayment, "##.00000")
                TboxPaymentC.Refresh()
            End If
        Else
            psubdisplayerror(sError)
        End If
    End Sub

    Private Sub BtnPrincipal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrincipal.Click
        '*All these buttons work and wait for other 3 fields to be entered
        Dim sError As String = ""

        sError = psubSetVariables("B")
        If sError = "" Then
            ' A negative balance means the calculation failed. A valid one shows with thousands
            ' separators and two decimals, 20000 as "20,000.00".
            Dim dBalance As Double = modfunFASBCalculateBalance(dpayment, dnoterate, dterm / dTermForCalcs, dpaymentsperyear, ddaysinyear) 'must assign answer to value in case it is returned
            If dBalance < 0 Then ' there was an error
                psubdisplayerror("")
            Else
                TboxPrincipalC.Text = Format(dBalance, "#,###.00")
                TboxPrincipalC.Refresh()
            End If
        Else
            psubdisplayerror(sError)
        End If

    End Sub

    Private Sub BtnRate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRate.Click
        Dim sError As String = ""
        sError = psubSetVariables("R")
        If sError = "" Then
            ' Only a result below -9999 counts as a failure here, so a negative rate is still
            ' shown as calculated, to five decimals.
            Dim dRate As Double = modfunFASBCalculateRate(dprincipal, dterm / dTermForCalcs, dpayment, dpaymentsperyear)
            If dRate < -9999 Then
                psubdisplayerror("")
            Else
                TboxRateC.Text = Format(dRate, "##.00000")
                TboxRateC.Refresh()
            End If
        Else
            psubdisplayerror(sError)
        End If
    End Sub

    Private Sub BtnTerm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnTerm.Click
        Dim sError As String = ""
        sError = psubSetVariables("T")
        If sError = "" Then
            ' A negative count means failure. When dTermForCalcs is 3, 6 or 12 the count is shown
            ' as returned. For any other value it is multiplied by dTermForCalcs: 180 with
            ' dTermForCalcs 2 shows 360.
            Dim dNoOfPayments As Double = modfunFASBCalculateRemainingTerm(dprincipal, dnoterate, dpayment, dpaymentsperyear, ddaysinyear)
            If dNoOfPayments < 0 Then
                psubdisplayerror("")
            Else
                Select Case dTermForCalcs
                    Case 3, 6, 12 'leave as is
                    Case Else ' change to months
                        dNoOfPayments = dNoOfPayments * dTermForCalcs
                End Select
                TboxTermC.Text = Format(dNoOfPayments, "##.00000")
                TboxTermC.Refresh()
            End If
        Else
            psubdisplayerror(sError)
        End If

    End Sub

    ''' <summary>
    ''' Builds a fresh menu on each popup. The source control falls back to RTB1 when there is none
    ''' or when RTB1 was the one clicked. The Help entry is the F1 label's text without "F1". The
    ''' box entries from QsubBoxMenuAddTo are added only for box controls, and a failure there is
    ''' ignored. ContextMenu1 is emptied first and then passed, with the new menu, to
    ''' qsubAreMenusIdentical.
    ''' </summary>
    Private Sub ContextMenu1_Popup(sender As Object, e As EventArgs) Handles ContextMenu1.Popup
        Dim ctrl As Windows.Forms.Control
        ctrl = ContextMenu1.SourceControl
        If ctrl Is Nothing Then
            ctrl = RTB1
        ElseIf qfunWasIClicked(RTB1) Then
            ctrl = RTB1
        End If
        ContextMenu1.MenuItems.Clear()
        Dim cm As New ContextMenu
        Dim bAmIBox As Boolean = qfunAmIABox(ctrl)
        With cm.MenuItems
            .Add(Trim(LabelF1.Text).Replace("F1", ""), New EventHandler(AddressOf btnf1_Click))
            .Add("-")
            .Add(mMenuF2)
            .Add(mMenuF3)
            .Add(mmenuF6)
            .Add("-")
            .Add(mMenuF5)
            If bAmIBox Then
                Try
                    .Add("-")
                    QsubBoxMenuAddTo(cm)
                Catch
                End Try
            End If
        End With
        qsubAreMenusIdentical(ContextMenu1, cm)
    End Sub

    ''' <summary>
    ''' Report 1's column widths are saved from ListView1 before it is disposed. The graph, column
    ''' name and method lists are emptied and the balloon flag is cleared. sFASBClientCode gets back
    ''' the value held in sIWasFASBClientCode, which undoes Load's clearing of it.
    ''' </summary>
    Private Sub FormVALREREL01_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Closed
        '05/09/2012 Clear these values since it is handled in function that calls the window ( modLVshowReport.vb }
        imGraphInputLV2Highlight = 0
        modLVsubReopenAndSaveReportWidths(1, ListView1)
        bmDoTheGraph = False ' space was being left "saved" so reset
        alGraph = New ArrayList ' space was being left "saved" so reset
        sFASBClientCode = sIWasFASBClientCode
        bFASBisBalloon = False ' fix the unrequired green
        alMLVColumnNames = New ArrayList
        almMethods = New ArrayList
        ListView1.Dispose()
    End Sub

    Private Sub FormVALREREL01_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        ' The cases are key codes written as text: 27 Escape, 112 to 120 for F1 to F9, 67 for C.
        ' Each key does its action only while its label is shown, and F7 only while the Display
        ' button is visible.
        smKeyDown = e.KeyCode
        Select Case smKeyDown
            Case "27" ' Escape
                psubEscape()
            Case "112" ' F1
                psubF1()
            Case "113" ' F2
                If LabelF2.Visible Then
                    btnf2_Click(sender, New System.EventArgs)
                End If
            Case "114" ' F3
                If LabelF3.Visible Then
                    btnf3_Click(sender, New System.EventArgs)
                End If
            Case "67" ' Ctrl+C
                ' Ctrl+C copies only when the Control modifier is held at that moment and F3 is
                ' shown; a plain C does nothing.
                If (Control.ModifierKeys And Keys.Control) = Keys.Control AndAlso LabelF3.Visible Then
                    btnf3_Click(sender, New System.EventArgs)
                End If
            Case "115" ' F4
                If LabelF4.Visible Then
                    btnf4_Click(sender, New System.EventArgs)
                End If
            Case "116" ' F5
                If LabelF5.Visible Then
                    btnf5_Click(sender, New System.EventArgs)
                End If
            Case "117" ' F6
                If LabelF6.Visible Then
                    btnf6_Click(sender, New System.EventArgs)
                End If
            Case "118" ' F7
                If BtnDisplay.Visible Then
                    btnf7_Click(sender, New System.EventArgs)
                End If
            Case "119" ' F8
                If LabelF8.Visible Then
                    btnf8_Click(sender, New System.EventArgs)
                End If
            Case "120" ' F9
                If LabelF9.Visible Then
                    pdf_Click(sender, New System.EventArgs)
                End If
        End Select
    End Sub

    Private Sub FormVALREREL01_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Prepare
        Text = samCompanies(imCompanyNumber, 4)
        ' The title is the current company's name from samCompanies(imCompanyNumber, 4).
        qsubSetFormSizes(Me)

        ' salPage briefly holds every control on the form for qsubSetControls. It is then emptied,
        ' so print and copy start from an empty list.
        salPage = New ArrayList
        salPage.AddRange(Me.Controls) ' Add all controls on this page
        qsubSetControls(salPage)
        salPage = New ArrayList

        Me.iKeepMyFormHeight = moddata.iMyFormHeight

        ' The function-key labels are placed in one row: 120 wide (F6 100), mostly 15 apart. With
        ' F1 at left L, F2 sits at L+135, F3 at L+270, F6 at L+410, F5 at L+525, F9 at L+660 and
        ' F8 at L+810. F4 keeps its width change here and is placed at the right edge by Resize.
        If qfunWin7() Then
            LabelF1.Width = 120
            LabelF2.Width = LabelF1.Width
            LabelF2.Left = LabelF1.Left + LabelF1.Width + 15
            LabelF3.Width = LabelF1.Width
            LabelF3.Left = LabelF2.Left + LabelF2.Width + 15
            LabelF6.Width = 100
            LabelF6.Left = LabelF3.Left + LabelF3.Width + 20
            LabelF5.Width = LabelF1.Width
            LabelF5.Left = LabelF6.Left + LabelF6.Width + 15
            LabelF9.Top = LabelF1.Top
            LabelF9.Width = LabelF1.Width
            LabelF9.Left = LabelF5.Left + LabelF5.Width + 15
            LabelF8.Top = LabelF1.Top
            LabelF8.Width = LabelF1.Width
            LabelF8.Left = LabelF9.Left + LabelF9.Width + 30
            LabelF4.Width = LabelF1.Width
        End If

        ' Prepare the listview
        alMLVColumnNames = New ArrayList

        ' The schedule panel starts 2 pixels below the frequency group and fills the saved form
        ' height, less 4; Resize sets this size again later.
        Panel1.Top = GroupBox1.Top + GroupBox1.Height + 2
        Panel1.Height = moddata.iMyFormHeight - (Panel1.Top + 4)

        ' Add forward and escape cursor
        alMoveCursorArray = New ArrayList
        ' These labels make up alMoveCursorArray, which qsubMoveCursor gets after each action.
        ' Each one is set up by modLabelInit with its own trimmed text.
        With alMoveCursorArray
            .Add(LabelF1)
            .Add(LabelF2)
            .Add(LabelF3)
            .Add(LabelF5)
            .Add(LabelF4)
            .Add(LabelF6)
            .Add(LabelF8)
            .Add(LabelF9)
            Dim il As Integer
            For il = 0 To alMoveCursorArray.Count - 1
                Dim lbl As Label = alMoveCursorArray(il)
                modLabelInit(lbl, 0, True, Trim(lbl.Text), "", True)
            Next
        End With
        ' F6 starts hidden. Its visibility also enables or disables the F6 menu item.
        LabelF6.Visible = False

        ' Tooltips
        With ToolTip1
            .SetToolTip(LabelF1, " Opens the larger Help screen with option to print. ")

            .SetToolTip(TboxPrincipal, " The dollar amount to be amortized. ")
            .SetToolTip(LabelPrincipal, ToolTip1.GetToolTip(TboxPrincipal))
            .SetToolTip(TboxRate, " The rate at which the principal amount is to be amortized. ")
            .SetToolTip(LabelRate, ToolTip1.GetToolTip(TboxRate))
            .SetToolTip(TboxPayment, " The regularly scheduled payment amount. ")
            .SetToolTip(LabelPayment, ToolTip1.GetToolTip(TboxPayment))
            sLabelTermToolTipText = " The life of the loan, in months, regardless of payment frequency. " & smFeed & " See documentation in right panel for more about this. "
            .SetToolTip(TboxTerm, sLabelTermToolTipText)
            .SetToolTip(LabelTerm, sLabelTermToolTipText)

            .SetToolTip(TboxIncome, " Deferred origination fee income to be recognized over the term. ")
            .SetToolTip(LabelIncome, ToolTip1.GetToolTip(TboxIncome))
            .SetToolTip(TboxExpense, " Deferred origination costs to be recognized over the term. ")
            .SetToolTip(LabelExpense, ToolTip1.GetToolTip(TboxExpense))

            Dim sText As String = " Click to calculate using the other 3 values. " & smFeed & " Copy result to the Input column to use. "
            .SetToolTip(TboxPrincipalC, sText)
            .SetToolTip(TboxRateC, sText)
            .SetToolTip(TboxPaymentC, sText)
            .SetToolTip(TboxTermC, sText)
            .SetToolTip(TboxEIRC, " Input all values along with fee income " & smFeed & " and/or expense to have this calculated. ")
            .SetToolTip(BtnPrincipal, ToolTip1.GetToolTip(TboxPrincipalC))
            .SetToolTip(BtnRate, ToolTip1.GetToolTip(TboxRateC))
            .SetToolTip(BtnPayment, ToolTip1.GetToolTip(TboxPaymentC))
            .SetToolTip(BtnTerm, ToolTip1.GetToolTip(TboxTermC))
            .SetToolTip(BtnDisplay, " Click to calculate effective rate and update the schedule. ")

            .SetToolTip(GroupBox1, " Select a payment frequency by clicking a button. ")
            .SetToolTip(LabelF2, " Click to preview and print the schedule. ")
            .SetToolTip(LabelF3, " Click to copy the schedule for pasting elsewhere, such as Excel. ")
            .SetToolTip(LabelF4, " Click to close this screen. ")
            .SetToolTip(LabelF5, " Save input data for next time. ")
            .SetToolTip(LabelF6, " View data on a graph. ")
            .SetToolTip(LabelF8, " Click to generate .xlsx file and open for viewing in Excel. " & smFeed & " Do " & Chr(34) & "File, save as" & Chr(34) & " to retain file data. ")
            .SetToolTip(LabelF9, " Click to generate .pdf file and open for viewing in Adobe. " & smFeed & " Do " & Chr(34) & "File, save as" & Chr(34) & " to retain file data. ")
            .SetToolTip(TBoxOverride, " See documentation at the right side of screen. ")
            .SetToolTip(LabelRepriceBy, " An amount by which to increase or, if negative, decrease the interest rate. ")
            .SetToolTip(TBoxRepriceBy, " An amount by which to increase or, if negative, decrease the interest rate. ")
            .SetToolTip(TBoxConstantPrincipal, " A constant Principal $Amount or % by which to reduce Principal with each payment.")
            .SetToolTip(LabelConstantPrincipal, ToolTip1.GetToolTip(TBoxConstantPrincipal))
        End With

        ' The term label gets an example per calculator choice. "1" gives "Term months (ex: 360)".
        ' "2" and "3" also set sballoon and the second term label.
        LabelTerm.Text = "Term months (ex: "

        Select Case UCase(smUSCchoice)
            Case "1"
                LabelTerm.Text += "360)"
            Case "2"
                sballoon = "Balloon"
                LabelTerm.Text += "240)"
                LabelTermBalloon.Text = "BalloonTerm (ex: 60)"
            Case "3"
                sballoon = "Average"
                LabelTerm.Text += "72)"
                LabelTermBalloon.Text = "AverageTerm (ex: 41)"
                ' The choice "3" samples go in only when no Presets file exists, so saved input
                ' takes their place otherwise.
                If Not System.IO.File.Exists(smVALRERELPresets) Then
                    TboxPrincipal.Text = "20,000.00"
                    TboxTerm.Text = "72"
                    TboxPayment.Text = "332.64"
                End If
        End Select
        sLabelTermText = LabelTerm.Text
        sLabelTermToolTipText = LabelTermBalloon.Text

        ' Choices 1 and 9 have no second term: its label and box are hidden and the box holds "0".
        Select Case smUSCchoice
            Case "1", "9"
                LabelTermBalloon.Visible = False
                TBoxTermBalloon.Visible = False
                TBoxTermBalloon.Text = "0"
            Case Else
                ToolTip1.SetToolTip(TBoxTermBalloon, " See documentation at the right side of screen. ")
                ToolTip1.SetToolTip(LabelTermBalloon, ToolTip1.GetToolTip(TBoxTermBalloon))
        End Select
        ' The finished term label texts are kept in fields next to the boxes' own text.
        sBalloonLabelTermText = LabelTermBalloon.Text


        psubMyMainMenu()
        ' psubInitialize runs after the labels and samples are set, so what it loads follows them.
        psubInitialize() ' boxes, help keys and the saved input (Presets file), as the sibling calculators do
        ' Outside cross-app use the client code is cleared here; Closed puts back the value kept
        ' in sIWasFASBClientCode.
        If Not bmUSCcrossapp Then
            sFASBClientCode = ""
        End If

        ' Prepare this form's objects to be the same Font Name and Size as the rest of the application
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        ModColor.psubModColorSetFontSizes()

        ' Any error from maximizing is ignored and the form keeps its size.
        Try
            WindowState = FormWindowState.Maximized
        Catch er As Exception
        End Try

        ' Cross-app: the record already in samRecord fills the screen. Payments per year, days in
        ' year, the go-to rate and the accrue date are read from it, and the schedule is filled at
        ' once if the inputs pass the check. saccrue is moved back by one through modAddTime with
        ' -1. bmUSCcrossapp is then cleared, so this happens once per opening.
        If bmUSCcrossapp Then
            sOriginalPaymentsPerYear = samRecord(44)
            Dim dOriginalNumberOfPayments As Double = CDbl(samRecord(52))
            bIWasCalledByImport = True
            sDORNETECInitialGoToRate = samRecord(35)
            If Trim(psubSetVariables("")) = "" Then
                psubFillListView()
            End If
            saccrue = samRecord(3)

            ' Normally upon opening this screen all values are blanks. Since this is from US200 import, fill in values that already may exist in import data base
            dpaymentsperyear = CDbl(samRecord(20))
            ddaysinyear = CDbl(samRecord(21))
            Dim dDate As Date
            dDate = modAddTime(modGetDate(saccrue, True), -1, 1)
            saccrue = ChangeDateToMDY(dDate)
            bmUSCcrossapp = False
            ' In loan paydown mode the frequency group is hidden and all five buttons are
            ' disabled.
            If bAllowFASBLoanPaydown Then
                GroupBox1.Visible = False
                RB1.Enabled = False
                RB2.Enabled = False
                RB3.Enabled = False
                RB4.Enabled = False
                RB5.Enabled = False
                ToolTip1.SetToolTip(GroupBox1, " Frequency can not be changed in this view. ")
            End If
        Else
            bIWasCalledByImport = False
        End If

        ' Principal becomes read-only in the short file, unless VALREREL310 is active; focus
        ' starts on Rate.
        If bShortFile And Not bmVALREREL310IsActive Then
            TboxPrincipal.ReadOnly = True
            TboxRate.Focus()
        End If

        ' When loan fees count as principal instead, the fee boxes are blanked and made read-only,
        ' and the Effective Rate and Override controls are hidden.
        If bmFASBLoanFeesAreInsteadPrincipal Then
            TboxIncome.ReadOnly = True : TboxIncome.Text = ""
            TboxExpense.ReadOnly = True : TboxExpense.Text = ""
            LabelIncome.Text = "Not applicable" : LabelExpense.Text = "Not applicable" ' cq 3934 but leaving Colors in place
            Label2.Visible = False : TboxEIRC.Visible = False : Label3.Visible = False : TBoxOverride.Visible = False
        End If

        psubSetLabelTerm()

        ListView1.BackColor = Color.White
        ' bIAmLoaded is set only here, at the end of Load. Until then, text and frequency changes
        ' made by Load itself do not show F5 or hide F6.
        bIAmLoaded = True
        Cursor = Cursors.Default
        qsubMoveCursor(alMoveCursorArray)


    End Sub

    Private Sub FormVALREREL01_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
        ' The usable width is 800 plus modColorfunHowWideAmI's adjustment: 200 gives PanelScreens
        ' a width of 1000.
        Dim iAdjust As Integer = modColorfunHowWideAmI(Me)
        Try
            PanelScreens.Width = 800 + iAdjust
            For Each c As Control In Controls
                ' The control named after PanelScreens with "PB" added gets the same width; only
                ' the first match is changed.
                If UCase(c.Name) = UCase(PanelScreens.Name) & "PB" Then
                    c.Width = PanelScreens.Width
                    Exit For
                End If
            Next
            If qfunWin7() Then
                ' F4 is aligned 10 pixels from PanelScreens' right edge.
                LabelF4.Left = PanelScreens.Width - (LabelF4.Width + 10)
                LabelF4.BringToFront()
            End If
            RTB1.Width = 800 - RTB1.Left + iAdjust
            Panel1.Width = 800 - Panel1.Left + iAdjust
            ListView1.Width = Panel1.Width
            ' The panel's height is the form's height less the panel's top and the caption, menu
            ' and horizontal scroll bar heights. The list fills the panel below its own top.
            Panel1.Height = Me.Height - (Panel1.Top _
            + SystemInformation.CaptionHeight _
            + SystemInformation.MenuHeight _
            + SystemInformation.HorizontalScrollBarHeight)
            ListView1.Height = Panel1.Height - ListView1.Top
            psubListViewAddHorizontalBar(ListView1, LBar2)
            ' After psubListViewAddHorizontalBar, LBar2 is moved by Panel1's top and left. Any
            ' error during the resize is ignored.
            LBar2.Top += Panel1.Top
            LBar2.Left += Panel1.Left
        Catch
        End Try
    End Sub

    Private Sub LabelF1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp
        ' Each function-key label acts only when the left button is released.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            psubF1()
        End If
    End Sub

    Private Sub LabelF2_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LabelF2.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            btnf2_Click(sender, New System.EventArgs)
        End If
    End Sub

    Private Sub LabelF3_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LabelF3.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            btnf3_Click(sender, New System.EventArgs)
        End If
    End Sub

    Private Sub LabelF3_VisibleChanged(sender As Object, e As System.EventArgs) Handles LabelF3.VisibleChanged
        ' The Excel (F8) and PDF (F9) labels are shown exactly when copy (F3) is.
        LabelF8.Visible = LabelF3.Visible
        LabelF9.Visible = LabelF3.Visible
    End Sub

    Private Sub LabelF4_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LabelF4.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            btnf4_Click(sender, New System.EventArgs)
        End If
    End Sub

    Private Sub LabelF5_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LabelF5.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            btnf5_Click(sender, New System.EventArgs)
        End If
    End Sub

    Private Sub LabelF5_VisibleChanged(sender As Object, e As EventArgs) Handles LabelF5.VisibleChanged
        ' In the web setting F5 is hidden whenever it is shown, so Save is never offered there.
        If bmWeb Then
            LabelF5.Visible = False
        End If
    End Sub

    Private Sub LabelF6_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LabelF6.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then psubf6()
    End Sub

    Private Sub LabelF6_VisibleChanged(sender As Object, e As EventArgs) Handles LabelF6.VisibleChanged
        ' The F6 menu item is enabled exactly when the F6 label is visible.
        mmenuF6.Enabled = LabelF6.Visible
    End Sub

    Private Sub LabelF8_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LabelF8.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            btnf8_Click(sender, New System.EventArgs)
        End If
    End Sub

    Private Sub LabelF9_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LabelF9.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            pdf_Click(sender, New System.EventArgs)
        End If
    End Sub

    Private Sub pdf_Click(sender As Object, e As System.EventArgs)
        Try
            ' bDoingPDF makes psubPrintListView build the page without printing and keep salPage.
            ' The flag and salPage are reset after the Try, even when the PDF fails.
            bDoingPDF = True
            psubPrintListView()
            ModFormPDF(Me, salPage)
        Catch ex As Exception
            qsubOK("The PDF could not be created." & smFeed & smFeed & ex.Message, "PDF")
        End Try
        bDoingPDF = False
        salPage = New ArrayList
    End Sub

    Private Sub RB1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB2.CheckedChanged, RB1.CheckedChanged, RB5.CheckedChanged, RB3.CheckedChanged, RB4.CheckedChanged
        ' After Load, a frequency change marks the input as unsaved (F5 shown), hides the graph
        ' and shows Display. The warning appears once per opening, tracked by bIamsecondRBchange.
        ' Switching between two buttons raises this event for both. psubSetLabelTerm runs on every
        ' change, during Load as well.
        If bIAmLoaded Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            LabelF6.Visible = False
            BtnDisplay.Visible = True
            If bIamsecondRBchange = False Then
                Dim sMsg As String = Trim(GroupBox1.Text) & " can easily be changed accidentally by a random click." & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & "This message is to make you aware a change occurred and will be displayed only once." & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & "Also be aware that when " & GroupBox1.Text & _
                    " is changed, screen labels and documentation in the right panel are updated to reflect the change in frequency." & smFeed
                qsubOK(sMsg, Trim(GroupBox1.Text) & " change")

                bIamsecondRBchange = True
            End If
        End If
        psubSetLabelTerm()
    End Sub

    Private Sub RB1_MouseUp(sender As Object, e As MouseEventArgs) Handles RB1.MouseUp, RB2.MouseUp, RB3.MouseUp, RB4.MouseUp, RB5.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
        Else
        End If
    End Sub

    Private Sub RTB1_mouseup(sender As Object, e As MouseEventArgs) Handles RTB1.MouseUp
        ' A left click clears the schedule selection and opens the help link at the clicked
        ' position from sRTBLinks; if that fails, nothing happens.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ListView1.SelectedItems.Clear()

            'click a document link
            Try
                qsubRTBOpenHelpLink(RTB1.SelectionStart, RTB1, sRTBLinks)
            Catch
            End Try
        End If
    End Sub

    Private Sub TboxPrincipal_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TboxRate.Enter, TboxIncome.Enter, TboxExpense.Enter, TBoxTermBalloon.Enter, TBoxOverride.Enter, TboxPayment.Enter, TboxTerm.Enter, TBoxRepriceBy.Enter, TBoxRepriceAt.Enter
        ' On entering a box after Load, one holding only spaces is emptied, and otherwise its text
        ' is selected so typing replaces it.
        If bIAmLoaded Then
            Dim tb As TextBox = CType(sender, TextBox)
            If Trim(tb.Text) = "" Then
                tb.Text = ""
            Else
                tb.SelectAll()
            End If
        End If
    End Sub

    Private Sub TboxPrincipal_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBoxTermBalloon.textChanged, TBoxOverride.textChanged, TboxExpense.textChanged, TboxIncome.textChanged, TboxTerm.textChanged, TboxPayment.textChanged, TboxRate.textChanged, TBoxRepriceBy.TextChanged, TBoxRepriceAt.TextChanged
        ' An edit to any of the nine boxes listed (Principal is not one of them) shows F5 and
        ' Display and hides F6, the same as a frequency change.
        If bIAmLoaded Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            LabelF6.Visible = False
            BtnDisplay.Visible = True
        End If

    End Sub

End Class
