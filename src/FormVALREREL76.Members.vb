' Validates the screen's input, computes the effective rate or a price for a desired rate, and
' shows, prints, copies, graphs and saves the straight-line schedule. BtnDisplay_Click (F7) calls
' BtnEIR_Click, which calls pfunMoveTextToVariables and, through it, pfuntesttextboxes. These fill
' the samRecord slots and the module fields dprincipal, dpayment, dterm, dEIR and dEIRoverride.
' The rate is then computed, and psubFillListView builds ListView1 from that state. bErrorOccurred
' stays True unless the rate or price step succeeds, and the schedule is rebuilt only when it is
' False. Print and copy read ListView1 back into ModCustomer.salPage through the RF width codes
' and RD cells. The F keys and the F labels all go through FormVALREREL76_KeyDown.
Partial Class FormVALREREL76

    ''' <summary>
    ''' The schedule is rebuilt only when BtnEIR_Click cleared bErrorOccurred and the term is
    ''' positive. An invalid term alone gets the "Invalid term" message. Input errors have already
    ''' been shown by BtnEIR_Click.
    ''' </summary>
    Private Sub BtnDisplay_Click(sender As Object, e As EventArgs) Handles BtnDisplay.Click
        'This is just a rename of the BtnEIR Click procedure contained in mastermodule


        'ok the only way I can do this is as follows.

        'First - the EIL report - cash based on income/expense is not EIR driven

        'so we'll save the EIR as is until we need it and
        'set the EIL to the override number

        'but what if we recalculating  because someone input a new desired bond price or MSRP rate or EIL.

        'in that case we will test to see if error message is not blank.
        'if error message is blank then use EIL number from BtnEIR
        'else display the message
        'next branch off of desired is blank

        'error message not blank use override number
        'error message is blank then use EIL number from BtnEIR

        Dim ee As New System.EventArgs
        'for some reason we are doing this twice and the call events do not get fired with the code below.
        'instedad mapped the call even handlers onto the individual references
        BtnEIR_Click(sender, ee)

        If bErrorOccurred = False Then

            If dterm > 0 Then
                ' The override is written into dEIR and samRecord(16)/(34) only for the fill. dEIR
                ' gets the computed rate back afterwards, but the record slots keep the override
                ' value.
                Dim dSaveEir As Double = dEIR
                If dEIRoverride <> 0 Then
                    dEIR = dEIRoverride
                    samRecord(16) = Format(dEIR, "#0.00000")
                    samRecord(34) = samRecord(16)
                End If

                ' psubFillListView stores any calculation failure in
                ' smRecalculatingCostBasisEIRerrormessage instead of raising it. The message is
                ' shown and cleared just below, so it appears once.
                psubFillListView()

                If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                    psubdisplayerror(Trim(smRecalculatingCostBasisEIRerrormessage))
                    smRecalculatingCostBasisEIRerrormessage = ""

                End If
                dEIR = dSaveEir

                ' The rate box ends up in one of three states. With no override and no desired
                ' entry it shows samRecord(34), the computed rate formatted to five decimals. With
                ' a desired entry, or with an override, it is left blank.
                If dEIRoverride = 0 Then
                    If Trim(TBoxDesired.Text) = "" Then
                        'no override input and the input was not cleared (so there is no msg in desired entry box


                        TboxEIRC.Text = samRecord(34)

                    Else
                        'the input was cleared by user -- so reset blank so it will trigger event handler
                        bIAmLoaded = False
                        TboxEIRC.Text = ""
                        bIAmLoaded = True

                    End If
                Else
                    TboxEIRC.Text = ""

                End If

            Else
                psubdisplayerror("Invalid term")

            End If
        End If
    End Sub

    ''' <summary>
    ''' Hides the desired-price panel and clears its results. It also clears the call date, call
    ''' price and convertible boxes, so the next pfuntesttextboxes run treats all of them as not
    ''' entered.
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

    Private Sub btnf1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        psubF1()
    End Sub

    ''' <summary>
    ''' Builds the formatted help text shown by F1, using the cmBold, cmGreen and cmItalic markers
    ''' and smFeed line breaks. It also changes screen captions as it goes: in cross-app mode
    ''' LabelRate, and when an index is present Label5, are reset while the text is built.
    ''' </summary>
    Private Function pfunRTB1Text() As String
        Dim sMsg = cmBold & cmGreen & modfunUSCname(smUSCchoice) & moddata.smFeed
        sMsg &= moddata.smFeed
        If ModCustomer.bShortFile Then
            sMsg &= "Note:  The demo allows all input values to be changed except " & smVALREREL80FaceValue & "." & moddata.smFeed
            sMsg &= moddata.smFeed
        End If
        ' In cross-app mode the record's ID (slot 30) is shown. If slot 48 holds an index, that
        ' index and the base rate from slot 49 are shown as well.
        If bmUSCcrossapp Then
            sMsg &= "ID " & moddata.samRecord(30) & moddata.smFeed
            If Trim(samRecord(48)) <> "" Then
                sMsg &= "   Index: " & samRecord(48) & "  Excel column E Base Rate: " & samRecord(49) & moddata.smFeed : LabelRate.Text = "Excel column N Original Rate"
                Label5.Text = "Excel E Base Rate: " & samRecord(49)
                sMsg &= moddata.smFeed
            Else : LabelRate.Text = "Excel column E Rate"

            End If
            sMsg &= moddata.smFeed
        Else : sMsg &= "Enter data under the Input column as positive values." & moddata.smFeed
            sMsg &= moddata.smFeed
        End If

        sMsg &= cmBold & Trim(BtnDisplay.Text) & moddata.smFeed
        sMsg &= "Click button or press F7 to update the schedule.  View, print and copy the schedule elsewhere, such as to Excel." & moddata.smFeed
        sMsg &= moddata.smFeed
        sMsg &= cmBold & Label2.Text & moddata.smFeed
        sMsg &= "Calculated by the software using Input column values." & moddata.smFeed
        sMsg &= "     Scroll down for more information on how the Effective Rate and Constant Rate are calculated." & moddata.smFeed
        sMsg &= moddata.smFeed
        sMsg &= cmBold & Label4.Text & moddata.smFeed
        sMsg &= "Normally blank.  Entering an Override effective interest rate (perhaps calculated by another system) will generate a schedule using the Override rate." & moddata.smFeed
        sMsg &= moddata.smFeed
        sMsg &= cmBold & "Input values" & moddata.smFeed
        sMsg &= cmBold & smVALREREL80FaceValue & moddata.smFeed
        sMsg &= "Initial value of the instrument upon which interest will be calculated." & moddata.smFeed
        sMsg &= moddata.smFeed
        sMsg &= cmBold & "Interest rate" & moddata.smFeed
        If bmVALREREL80isVALREREL82 Then
            sMsg &= "The interest rate as of the Begin Date." & moddata.smFeed
            sMsg &= "Example: Enter six and three eighths percent as 6.375" & moddata.smFeed
            sMsg &= "     Interest rate can be zero." & moddata.smFeed
        Else
            sMsg &= "For Add-on interest loans, the interest rate should be 0.00" & moddata.smFeed
            sMsg &= cmItalic & "(other software programs we offer utilize this same screen for which an interest rate is valid)" & moddata.smFeed
        End If
        sMsg &= moddata.smFeed
        ' Choices 171 and 271 skip the book-value section; every other choice explains it.
        Select Case smUSCchoice
            Case "171", "271"
            Case Else
                sMsg &= cmBold & smVALREREL80BookValue & moddata.smFeed
                sMsg &= "Enter actual $Dollar amount, such as 98,340.00 as " & smVALREREL80FaceValue & " minus income or plus expense." & moddata.smFeed
        End Select
        sMsg &= moddata.smFeed
        ' Only choice 171 calls the start date "Issue Date"; all others call it "Begin Date". Both
        ' then append the same date-format help.
        Select Case smUSCchoice
            Case "171" 'purchased discounted notes
                sMsg &= cmBold & "Issue Date" & moddata.smFeed
                sMsg &= "The date amortization is to commence.  Amortization includes this day." & moddata.smFeed
                sMsg &= pfunModDocUSCYY()
            Case Else
                sMsg &= cmBold & "Begin Date" & moddata.smFeed
                sMsg &= "The date amortization is to commence.  Amortization includes this day.  Often, Begin Date is the settlement date or closing date." & moddata.smFeed
                sMsg &= pfunModDocUSCYY()
        End Select
        sMsg &= moddata.smFeed
        sMsg &= cmBold & "Maturity Date" & moddata.smFeed
        sMsg &= "Interest and Effective Rate are calculated TO, not through, this date." & moddata.smFeed
        sMsg &= "     A Maturity Date of the 1st causes deferral recognition to finish as of (through) the previous month." & moddata.smFeed
        sMsg &= "A Sale/Early Payoff Date will override Maturity Date." & moddata.smFeed
        sMsg &= "     Any remaining deferral balance as of the Sale/Early Payoff date will be recognized in full." & moddata.smFeed
        sMsg &= pfunModDocUSCYY()
        sMsg &= moddata.smFeed
        Select Case smUSCchoice
            Case "171" 'purchased discounted notes
                sMsg &= cmBold & "Early Call Date" & moddata.smFeed
            Case Else
                sMsg &= cmBold & "Early Payoff or Sale Date" & moddata.smFeed
        End Select
        sMsg &= "Normally contains a blank value." & moddata.smFeed
        sMsg &= "Otherwise, enter a date to cease calculations and recognize the deferral balance in full prior to the Maturity date." & moddata.smFeed
        sMsg &= "     Typically used to evidence the was paid off, sold or otherwise disposed and remaining deferral balance needs to be recognized that month." & moddata.smFeed
        sMsg &= pfunModDocUSCYY()
        sMsg &= moddata.smFeed
        sMsg &= cmBold & "Basis" & moddata.smFeed
        Select Case smUSCchoice
            Case Else
                sMsg &= "     360 = every month has 30 days." & moddata.smFeed
                sMsg &= "          Maturity of the 30th = 29 days." & moddata.smFeed
                sMsg &= "          Maturity on the 31st = 29 days." & moddata.smFeed
                ' Choice 4 describes a single Actual basis. All other choices describe 365 and
                ' 366, and Actual/360 is added only in VALREREL82 mode.
                Select Case smUSCchoice
                    Case "4" : sMsg &= "     Actual = 365 or 366 actual year days." & moddata.smFeed
                    Case Else : sMsg &= "     365 = all years have 365 days, no leap day." & moddata.smFeed
                        sMsg &= "     366 = actual days.  366 in a leap year, otherwise 365." & moddata.smFeed
                        sMsg &= "     Note:  Annual results for 365 and 366 will typically agree.  However, if a rate change occurs during a leap year, the two will produce different results for the balance of the year due to the denominator remaining at 365 or 366 (even though February 29th has passed, the balance of a leap year is still calculated on a 366 day basis)." & moddata.smFeed
                        If bmVALREREL80isVALREREL82 Then sMsg &= "     Actual/360 = actual 365 or 366 days in a year with calculations over a 360 day denominator." & moddata.smFeed
                End Select
        End Select
        sMsg &= moddata.smFeed
        sMsg &= cmBold & CB1.Text & moddata.smFeed
        sMsg &= "If checked, schedule provides Quarterly and Annual totals." & moddata.smFeed
        sMsg &= moddata.smFeed
        sMsg &= cmBold & Trim(LabelFiscal.Text) & moddata.smFeed
        sMsg &= "The ending month of your fiscal year (applicable when displaying quarterly and annual totals)." & moddata.smFeed
        sMsg &= "     For calendar year results, set to ""12""" & moddata.smFeed
        sMsg &= moddata.smFeed
        sMsg &= cmBold & "Effective Rate" & moddata.smFeed
        sMsg &= PfunModVALRERELDocF("F02")
        sMsg &= moddata.smFeed
        sMsg &= cmBold & "Notes:" & moddata.smFeed
        sMsg &= "Schedule column D" & moddata.smFeed
        sMsg &= "Column D, final month recognition as of Maturity or Early sale Date, is the remaining premium or discount balance, which is not necessarily the difference between columns C and E." & moddata.smFeed

        sMsg &= "     Monthly amounts are rounded to the nearest penny.  Column Totals are the sum of monthly rounding.  Because amounts had to be rounded each month, column E Totals may be off by pennies." & moddata.smFeed
        sMsg &= "     In such circumstances, the system attempts to increase or decrease column D final month amount in order for columns to foot." & moddata.smFeed
        sMsg &= moddata.smFeed
        sMsg &= moddata.smFeed
        Return sMsg
    End Function

    Private Sub btnPrintPrefs_Click(sender As Object, e As EventArgs)
        psubPrintPrefs()
    End Sub

    Private Sub btnf2_Click(sender As Object, e As EventArgs)
        'this routine prints whatever is in the listview (win32 print spooler - default printer)
        psubPrintListView()
    End Sub

    Private Sub btnf3_Click(sender As Object, e As EventArgs)
        'copies listview to clipboard

        psubCopyListView()

    End Sub

    Private Sub btnf6_Click(sender As Object, e As EventArgs)
        If LabelF6.Visible Then
            psubf6()
        End If


    End Sub

    Private Sub btnf5_Click(sender As Object, e As EventArgs)
        psubSaveInputData()

    End Sub

    Private Sub btnEscape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        psubEscape()
    End Sub


    ''' <summary>
    ''' Builds the print page in ModCustomer.salPage: the title lines, then three rows of input
    ''' values, then the column headings, then every ListView1 row. It then sends the page to
    ''' qsubPrintDocument. Any exception is shown with its full text, and the page list is emptied
    ''' afterwards in every case.
    ''' </summary>
    Private Sub psubPrintListView()
        Cursor = Cursors.WaitCursor
        qsubDoing(True, "Preparing")
        ModCustomer.salPage = New ArrayList
        ModCustomer.salPage.Add(moddata.cmLineOne)
        ModCustomer.salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
        ModCustomer.salPage.Add("From " & TboxTerm.Text & " TO " & TboxIncome.Text)
        Try
            ' RF holds one width-and-alignment code per column, such as L25 for left in 25.
            ' modfunListViewJoin pads the RD cells with these codes into one line. The input rows
            ' use four wide left columns, and the schedule switches to the narrower right-aligned
            ' set below.
            ModListView.RF = New String(7) {}
            RD = New String(7) {}
            ModListView.RF(0) = "L25"
            ModListView.RF(1) = "L25"
            ModListView.RF(2) = "L25"
            ModListView.RF(3) = "L25"
            ModListView.RF(4) = "L5"
            ModListView.RF(5) = "L5"
            ModListView.RF(6) = "L5"
            ModListView.RF(7) = "L15"

            ' The underline goes after row 1, or after row 2 when the screen was opened from
            ' reports. imTitleLines is recorded at that point and passed to qsubPrintDocument.
            Dim iStartIndex = 1
            If bIWasCalledByReports Then iStartIndex += 1
            For I = 0 To 7
                RD(I) = ""
            Next
            ' Three input rows are printed: par, rate and price, then the two dates, then a blank
            ' spacer row. Cells set on one pass stay set unless a later pass overwrites them.
            For I = 1 To 3
                Select Case I
                    Case 1
                        RD(0) = LabelPrincipal.Text & ":  " & TboxPrincipal.Text
                        RD(1) = LabelRate.Text & ":  " & TboxRate.Text
                        RD(2) = LabelPayment.Text & ":  " & TboxPayment.Text
                    Case 2
                        RD(0) = LabelTerm.Text & ":  " & TboxTerm.Text
                        RD(1) = LabelIncome.Text & ":  " & TboxIncome.Text
                        RD(2) = " "
                        RD(3) = " "
                    Case 3
                        RD(0) = " "
                        RD(1) = " "
                        RD(2) = " "
                        RD(3) = " "
                End Select

                ModCustomer.salPage.Add(ModListView.modfunListViewJoin("N"))
            Next I

            ModListView.RF(0) = "L14"
            ModListView.RF(1) = "R17"
            ModListView.RF(2) = "R17"
            ModListView.RF(3) = "R16"
            ModListView.RF(4) = "R17"
            ModListView.RF(5) = "R17"
            ModListView.RF(6) = "R16"
            ModListView.RF(7) = "R18"
            For I = 0 To 7
                RD(I) = Trim(ListView1.Columns(I).Text)
            Next
            ModCustomer.salPage.Add(ModListView.modfunListViewJoin("N"))
            Dim J As Integer
            Dim iLVviewCount = ListView1.Items.Count - 1
            For I = 0 To iLVviewCount
                J = 0
                Do
                    ' The seven cells of each row (the heading rows and the schedule's fill the
                    ' columns up to G); the eighth column stays blank.
                    RD(J) = Trim(ListView1.Items(I).SubItems(J).Text)
                    J += 1
                Loop Until J > 6
                ModCustomer.salPage.Add(ModListView.modfunListViewJoin("N"))
                Try
                    If RD(0) <> "" Then
                        ' A row whose first cell contains "#" and whose second cell is blank is
                        ' replaced by a plain concatenation. Its text is then no longer cut into
                        ' fixed-width columns.
                        If InStr(RD(0), "#") > 0 Then
                            If Trim(RD(1)) = "" Then
                                ModCustomer.salPage.RemoveAt(ModCustomer.salPage.Count - 1)
                                ModCustomer.salPage.Add(RD(0) & "              " & RD(1) & "    " & RD(2) & "   " & RD(3) & RD(4) & RD(5) & RD(6) & RD(7))
                            End If
                        End If
                    End If
                Catch
                End Try
                If I = iStartIndex Then
                    ModCustomer.salPage.Add("<Underline>")
                    imTitleLines = ModCustomer.salPage.Count + 1
                End If
                ' A blank line follows each annual total, so each year prints as its own block.
                If InStr(RD(0), "Annual") > 0 Then
                    ModCustomer.salPage.Add("") 'add a blank after annual total line before starting the next year
                End If
            Next
            Try
                If bIWasCalledByReports Then
                    ' When opened from reports, the text of the first cell of the first row is
                    ' added again at the end of the page.
                    ModCustomer.salPage.Add(ListView1.Items(0).SubItems(0).Text)
                End If
            Catch ex As Exception
            End Try

            Dim b = ModCustomer.bmReportPrinter
            ' The report-printer flag is forced off for this print and restored right after it,
            ' even when printing fails.
            ModCustomer.bmReportPrinter = False
            Try
                qsubPrintDocument(imTitleLines, "Schedule", ModCustomer.bmReportPrinter)
            Finally
                ModCustomer.bmReportPrinter = b
            End Try

        Catch ex As Exception
            Dim sMsg = Err.Description & moddata.smFeed & moddata.smFeed
            sMsg &= ex.ToString & moddata.smFeed
            qsubOK(sMsg & qfunPadForBiggerMsgBox(100), "An error occurred")
        End Try
        ModCustomer.salPage = New ArrayList
        qsubDoing(False, "")
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)

        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Asks Yes, No or Cancel. Yes copies the rows as shown, No switches rows and columns, and
    ''' Cancel does nothing. The page is saved to smUSCcopyfile and the clipboard is then loaded
    ''' from that file, so the clipboard and the file hold the same tab-delimited text.
    ''' </summary>
    Private Sub psubCopyListView()
        Cursor = Cursors.WaitCursor
        Dim sMsg As String
        sMsg = "The schedule can be copied in its current format or columns and rows can be switched." & moddata.smFeed
        sMsg &= moddata.smFeed
        sMsg &= "Yes = Current format" & moddata.smFeed
        sMsg &= "No  = Switch columns and rows" & moddata.smFeed
        sMsg &= moddata.smFeed
        Dim sChoice As String = qfunMsgBox(sMsg, "Output format?", "YNC", "Y", "")
        Refresh()
        If sChoice <> "C" Then
            qsubDoing(True, "Copying schedule")
            Cursor = Cursors.WaitCursor
            ModCustomer.salPage = New ArrayList
            ModListView.RF = New String(7) {}
            RD = New String(7) {}
            ModListView.RF(0) = "L14"
            ModListView.RF(1) = "R17"
            ModListView.RF(2) = "R17"
            ModListView.RF(3) = "R16"
            ModListView.RF(4) = "R17"
            ModListView.RF(5) = "R17"
            ModListView.RF(6) = "R16"
            ModListView.RF(7) = "R18"
            For I = 0 To 7
                RD(I) = ""
            Next

            ' Ten label and value pairs come first, joined by cmChar: par, rate, price, the two
            ' dates, the call date and price, the convertible date and rate, and the sale date.
            For I = 1 To 10
                Select Case I
                    Case 1
                        RD(0) = LabelPrincipal.Text
                        RD(1) = TboxPrincipal.Text
                    Case 2
                        RD(0) = LabelRate.Text
                        RD(1) = TboxRate.Text
                    Case 3
                        RD(0) = LabelPayment.Text
                        RD(1) = TboxPayment.Text
                    Case 4
                        RD(0) = LabelTerm.Text
                        RD(1) = TboxTerm.Text
                    Case 5
                        RD(0) = LabelIncome.Text
                        RD(1) = TboxIncome.Text
                    Case 6
                        RD(0) = LblNewCallDate.Text
                        RD(1) = TboxNewCallDate.Text
                    Case 7
                        RD(0) = LblNewCallPrice.Text
                        RD(1) = TboxNewCallPrice.Text
                    Case 8
                        RD(0) = LabelConvertibleDate.Text
                        RD(1) = TBoxConvertibleDate.Text
                    Case 9
                        RD(0) = LabelConvertibleRate.Text
                        RD(1) = TBoxConvertibleRate.Text
                    Case 10
                        RD(0) = LabelCallDate.Text
                        RD(1) = TBoxCallDate.Text
                End Select
                ModCustomer.salPage.Add(RD(0) & cmChar & RD(1))
            Next
            If sChoice = "Y" Then
                ModCustomer.salPage.AddRange(ModListView.modfunListViewCopyRegular(ListView1, False))
            Else
                ' modfunListViewCopySwitch gets 5 as its second argument when the layout is
                ' switched.
                ModCustomer.salPage.AddRange(ModListView.modfunListViewCopySwitch(ListView1, 5, False))
            End If
            ' bLVwasCopied is set only when the schedule has more than 30 rows.
            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True
            Else : bLVwasCopied = False
            End If
            Try
                moddata.modDatasubSaveAnyFileNew(ModDocVALREREL.smUSCcopyfile, "Schedule", ModCustomer.salPage, True)
                qsubSetDataObjectFromAFile(ModDocVALREREL.smUSCcopyfile)
                Dim iLines = ModCustomer.salPage.Count
                ' The count covers every copied line, including the ten input lines, not just
                ' schedule rows.
                sMsg = iLines & moddata.modfunPlural(iLines, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & moddata.smFeed
                sMsg &= moddata.smFeed
                sMsg &= "The same data was also saved in this tab delimited file:" & moddata.smFeed
                sMsg &= moddata.ModdataFunGetOurFolderPathAndFileName(ModDocVALREREL.smUSCcopyfile) & moddata.smFeed
                sMsg &= moddata.smFeed
                sMsg &= moddata.smFeed
                qsubOK(sMsg & qfunPadForBiggerMsgBox(100), "Copy complete")
            Catch ex As Exception
                sMsg = Err.Description & moddata.smFeed & moddata.smFeed
                sMsg &= ex.ToString & moddata.smFeed
                qsubOK(sMsg & qfunPadForBiggerMsgBox(100), "An error occurred")
            End Try
            qsubDoing(False, "")
        End If
        ModCustomer.salPage = New ArrayList
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Opens FormGraphInput modally over the current schedule. It resets the module's graph flags
    ''' first and saves alGraph and imGraphInputLV2Highlight. Both are put back afterwards, so the
    ''' graph form's changes to them do not outlive it. If the dialog throws or the restore fails,
    ''' the F6 label is hidden.
    ''' </summary>
    Private Sub psubf6()
        If LabelF6.Visible = True Then
            ModListView.smCalculateGraphDate = ""
            ModListView.bmGraphRecordsHaveNotBeenCalculated = False
            ModListView.bmGraphDidNegativeAmountsExist = False
            ModListView.imGraphMultipleMonths = 0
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
            ' The report width number and the ListView font sizes are reset after the graph form,
            ' since they are module-wide values that the graph form may change.
            ModListView.imRVWidthReportNumber = 1
            ModColor.alModColorChangeFontsForTheseForms = New ArrayList
            ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)
            ModColor.psubModColorSetFontSizes()
            Cursor = Cursors.Default
            qsubMoveCursor(alMoveCursorArray)

        End If
    End Sub

    ''' <summary>
    ''' Saves the input in two files. The packed record (modPack, after psubSetSamRecord) goes to
    ''' the presets file. sQuarterFile gets the totals code and the fiscal month, for example CB1
    ''' checked with month 6 gives the lines "T" and "6". CB2 alone gives "A", and neither gives
    ''' "F".
    ''' </summary>
    Private Sub psubSaveInputData()
        psubSetSamRecord()
        Dim sObs As New ArrayList
        sObs.Add(modPack())
        moddata.modDatasubSaveAnyFileNew(ModDocVALREREL.smVALRERELPresets, "Input Data", sObs, True)
        sObs = New ArrayList
        If CB1.Checked = True Then
            sObs.Add("T")
        Else
            If CB2.Checked = True Then
                sObs.Add("A")
            Else
                sObs.Add("F")
            End If
        End If
        sObs.Add(CStr(iEndingFiscalMonth))
        moddata.modDatasubSaveAnyFileNew(sQuarterFile, "Input Data", sObs, True)

        ' Saving hides F5 and disables its menu item, and enables Refresh.
        LabelF5.Visible = False 'If you have pressed F5, then you do not need to press F5 again
        mMenuF5.Enabled = False
        mMenuRefresh.Enabled = True
    End Sub

    Private Sub psubEscape()
        ' End of program psubclose to vbcode
        psubclose()
    End Sub

    ''' <summary>
    ''' Computes the effective rate, or, when TBoxDesired holds a value, the purchase price that
    ''' yields it. The record starts as failed: dEIR is -1, the box shows "?", slots 16 and 34 are
    ''' "0.00000" and bErrorOccurred is True. Only a successful rate or price clears bErrorOccurred.
    ''' Input errors from pfunMoveTextToVariables are shown instead, and nothing is computed.
    ''' </summary>
    Private Sub BtnEIR_Click(sender As Object, e As EventArgs)
        Cursor = Cursors.WaitCursor
        Dim str As String
        str = pfunMoveTextToVariables()
        dEIR = -1
        TboxEIRC.Text = "?"

        samRecord(16) = "0.00000"
        samRecord(34) = samRecord(16)
        bErrorOccurred = True
        Dim bNeedToResetCursor As Boolean
        bNeedToResetCursor = False
        If str = "" Then
            Dim in1 As Integer

            in1 = 0
            ' Slot 20 is set to "12" before every calculation.
            samRecord(20) = "12"
            If in1 = 0 Then
                If Trim(TBoxDesired.Text) = "" Then
                    If PanelDesired.Visible Then psubSetDesiredBlank()
                    ' A result below -9999 counts as a failed rate. A nonzero override then
                    ' replaces it, so an override still produces a schedule when the calculation
                    ' fails.
                    dEIR = modfunFASBBondCalculateRate()
                    If dEIRoverride <> 0 Then
                        If dEIR < -9999 Then
                            dEIR = dEIRoverride
                        End If
                    End If
                    If dEIR < -9999 Then
                        str = str & "Effective interest rate could not be calculated" & smFeed
                        psubdisplayerror(str)
                    Else
                        ' With no override the computed rate is shown in the box and stored. With
                        ' an override, only the record takes the override rate, and the box is
                        ' left as it is.
                        If dEIRoverride = 0 Then
                            TboxEIRC.Text = Format(dEIR, "#0.00000")
                            TboxEIRC.Refresh()
                            samRecord(16) = TboxEIRC.Text
                        Else
                            samRecord(16) = Format(dEIRoverride, "#0.00000")
                        End If

                        samRecord(34) = samRecord(16)
                        bErrorOccurred = False
                        ' dConstantRate is read from slot 39, which the rate calculation is
                        ' expected to have filled.
                        dConstantRate = samRecord(39)
                    End If
                Else
                    Dim dPurchasePrice As Double = 0
                    ' The record is packed before the price calculation. A failed price is then
                    ' undone with modUnpack, which restores samRecord as it was.
                    Dim sPack As String = modPack()
                    Try

                        dPurchasePrice = TBoxDesired.Text


                        ' A desired rate of exactly zero becomes 0.00001, with a message. A
                        ' nonnumeric entry throws and ends as a failed price.
                        If dPurchasePrice > 0 Or dPurchasePrice < 0 Then

                        Else
                            dPurchasePrice = 0.00001
                            psubdisplayerror("Internally, a rate of ""0"" is considered an " & _
                                             "error so the schedule will be prepared using ""0.00001"" " & _
                                             "which will provide comparable results.")
                        End If
                        dPurchasePrice = pfunFASBBondGetPurchasePrice(dPurchasePrice)


                        ' A negative price from pfunFASBBondGetPurchasePrice counts as failure.
                        ' Otherwise the panel shows the price found in dollars (slot 29) and as a
                        ' percent of par.
                        If dPurchasePrice < 0 Then

                        Else

                            bIAmLoaded = False
                            TboxEIRC.Text = ""
                            bIAmLoaded = True
                            TBoxDesiredPriceDollars.Text = samRecord(29)
                            Try
                                ' For example, slot 29 of 98,640.00 over par 100,000.00 gives
                                ' 98.64000, which is also stored in slot 28. If par is zero or not
                                ' a number, the percent box is left blank.
                                TBoxDesiredPricePercent.Text = Format(samRecord(29) / samRecord(2) * 100, "#0.00000")
                                samRecord(28) = TBoxDesiredPricePercent.Text
                            Catch
                                TBoxDesiredPricePercent.Text = ""
                            End Try

                            ' A price equal to par is labelled Premium.
                            If CDbl(samRecord(29)) >= CDbl(samRecord(2)) Then
                                LabelDDiscount.Text = "Premium"
                            Else
                                LabelDDiscount.Text = "Discount"
                            End If
                            TBoxDesiredDiscount.Text = samRecord(8)
                            PanelDesired.Visible = True
                            bErrorOccurred = False
                            ' The module fields take the deferral, carrying amount and rate from
                            ' the record, and psubFillListView reads dadjustedprincipal.
                            ddeferral = samRecord(8)
                            dadjustedprincipal = samRecord(29)
                            dEIR = samRecord(16)
                        End If
                    Catch
                        dPurchasePrice = -1
                    End Try

                    If dPurchasePrice < 0 Then
                        str = "Price could not be calculated."
                        psubdisplayerror(str)
                        modUnpack(sPack)
                    End If
                End If
            End If
        Else

            psubdisplayerror(str)

        End If

        If bNeedToResetCursor Then
            qsubDoing(False, "")
        End If
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' An empty message is replaced by a general one, so the error box never opens blank.
    ''' </summary>
    Private Sub psubdisplayerror(ByVal serror As String)
        If serror = "" Then
            serror = "A result could not be obtained based on the Input data."
        End If
        qfunMsgBox(serror, "Error", "O", "O", "")
    End Sub

    Private Sub psubF1()
        Me.Cursor = Cursors.WaitCursor
        moddata.ModForm.qsubQuickHelp(pfunRTB1Text())
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub


    Private Sub psubclose()
        Close()
    End Sub

    ''' <summary>
    ''' Returns pfuntesttextboxes' error text, or "" when the input is valid. Only then are the
    ''' extra fields set. The rate box gives the starting dEIR, and the note rate is used when the
    ''' box is not numeric, such as after the "?" that BtnEIR_Click writes. This also sets slot 21
    ''' to the year days and dEIRoverride from the override box, where text that is not a number
    ''' gives 0, and moves both date pickers to the checked dates.
    ''' </summary>
    Private Function pfunMoveTextToVariables() As String
        pfunMoveTextToVariables = ""

        Dim sError As String
        sError = pfuntesttextboxes()

        If sError = "" Then
            ModFASB.bFASBZERORATEOKAY = False

            Try
                dEIR = CDbl(TboxEIRC.Text)
            Catch
                dEIR = dnoterate
            End Try

            samRecord(21) = Format(ddaysinyear, "##0")

            If Trim(TBoxOverride.Text) <> "" Then
                'this code is good if we permit data entry in this box
                Try
                    dEIRoverride = CDbl(TBoxOverride.Text)
                Catch
                    dEIRoverride = 0
                End Try
                If dEIRoverride < 0 Then
                End If
            Else
                dEIRoverride = 0
            End If

            ' If a date cannot be shown or converted, the picker keeps its old value and no error
            ' is raised.
            Dim theShowdateString As String = ShowAnyDate(samRecord(3))
            Try
                DP1.Value = CDate(theShowdateString)
            Catch
            End Try

            theShowdateString = ShowAnyDate(samRecord(22))
            Try
                DP2.Value = CDate(theShowdateString)
            Catch
            End Try
        End If
        pfunMoveTextToVariables = sError
    End Function


    ''' <summary>
    ''' Checks each input box and writes the accepted values into samRecord and the module fields.
    ''' It returns all messages joined by smFeed, or "" when everything passes. From the dates on,
    ''' each section runs only if the sections before it left no message. The price check still runs
    ''' after a date error, but it writes to the record only when there are no errors so far.
    ''' </summary>
    Private Function pfuntesttextboxes() As String
        pfuntesttextboxes = ""
        ' dEIRoverride is zeroed here; pfunMoveTextToVariables reads the override box afterwards.
        dEIRoverride = 0

        Dim iError As Integer

        Try
            dprincipal = CDbl(TboxPrincipal.Text)
            ' A negative par is made positive and the box is rewritten, so -100000 becomes
            ' 100,000.00. The same is done for the rate below.
            If dprincipal < 0 Then
                dprincipal *= -1
                TboxPrincipal.Text = Format(dprincipal, "#,##0.00")
            End If
            samRecord(2) = Format(dprincipal, "#,##0.00")
        Catch
            dprincipal = 0
            pfuntesttextboxes = pfuntesttextboxes _
            & "Invalid Par: " & TboxPrincipal.Text & smFeed
        End Try

        Try
            ' A blank rate becomes "0", so zero-interest instruments pass.
            If Trim(TboxRate.Text) = "" Then
                TboxRate.Text = "0"
            End If

            dnoterate = CDbl(TboxRate.Text)
            If dnoterate < 0 Then
                dnoterate *= -1
                TboxRate.Text = Format(dnoterate, "#0.00000")
            End If
            samRecord(1) = Format(dnoterate, "#0.00000")
        Catch
            dnoterate = 0
            pfuntesttextboxes = pfuntesttextboxes _
            & "Invalid Rate: " & TboxRate.Text & smFeed
        End Try

        'This is for both paths
        dConstantRate = dnoterate

        'This is for both paths
        samRecord(3) = modTestDate(TboxTerm.Text)
        ' modTestDate reports failure through imError. It is copied for the message and reset at
        ' once, so a later date check starts clean.
        iError = imError
        If imError <> 0 Then
            imError = 0
            Dim schoice As String
            schoice = ModDocVALREREL.smUSCchoice
            Select Case schoice
                Case "171"
                    pfuntesttextboxes = pfuntesttextboxes _
                    & "Invalid Issue date: " & TboxTerm.Text & smFeed & _
                    "   " & modErrorMessage(iError) & smFeed
                Case Else
                    pfuntesttextboxes = pfuntesttextboxes _
                    & "Invalid Begin date: " & TboxTerm.Text & smFeed & _
                    "   " & modErrorMessage(iError) & smFeed
            End Select
        Else
            samRecord(3) = ChangeToMDY(samRecord(3))
        End If

        samRecord(22) = modTestDate(TboxIncome.Text)
        iError = imError
        If imError <> 0 Then
            imError = 0
            pfuntesttextboxes = pfuntesttextboxes _
            & "Invalid TO date: " & TboxIncome.Text & smFeed & _
            "   " & modErrorMessage(iError) & smFeed
        Else
            samRecord(22) = ChangeToMDY(samRecord(22))
        End If

        If pfuntesttextboxes = "" Then
            ' The dates are compared through modDateYYYY. The term is set only when begin is not
            ' later than maturity, and in the short file a second failure adds the Regional
            ' Settings text.
            If modDateYYYY(samRecord(3)) > modDateYYYY(samRecord(22)) Then
                pfuntesttextboxes = pfuntesttextboxes & "TO date must be greater than Begin date." & smFeed
                pfuntesttextboxes = pfuntesttextboxes & "   " & ShowAnyDate(samRecord(3)) & " TO " & ShowAnyDate(samRecord(22)) & smFeed
                pfuntesttextboxes = pfuntesttextboxes & ModDocVALREREL.pfunModdocVALREREL("S71")
                If ModCustomer.bShortFile Then

                    If bIShowedTwice Then
                        pfuntesttextboxes = pfuntesttextboxes & "If this error persists and you are certain the TO date is correct, please refer to the following about Regional Settings ...." & smFeed
                        pfuntesttextboxes = pfuntesttextboxes & smFeed
                        pfuntesttextboxes = pfuntesttextboxes & ModDocVALREREL.pfunModdocVALREREL("S70")
                    End If
                    bIShowedTwice = True
                End If
            Else
                dterm = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(22), True), 1)
                dterm += 1  'yes the term is and must be one more than date difference
            End If
        End If

        'all paths need this,
        'this is your date, because you need to test and convert it

        If pfuntesttextboxes = "" Then
            ' A blank sale date clears slot 31. A sale date that is given must fall between the
            ' begin date and maturity. Outside VALREREL82 mode, a screen opened from reports
            ' accepts one after maturity.
            If Trim(TBoxCallDate.Text) = "" Then
                TBoxCallDate.Text = ""
                samRecord(31) = ""

            Else
                samRecord(31) = modTestDate(TBoxCallDate.Text)
                iError = imError
                If imError <> 0 Then
                    imError = 0
                    Dim schoice As String
                    schoice = ModDocVALREREL.smUSCchoice
                    Select Case schoice
                        Case "171"
                            pfuntesttextboxes = pfuntesttextboxes _
                                                & "Invalid Early Call Date: " & TBoxCallDate.Text & smFeed _
                                                & "   " & modErrorMessage(iError) & smFeed
                        Case Else
                            pfuntesttextboxes = pfuntesttextboxes _
                                                & "Invalid Sale/Early Redemption Date: " & TBoxCallDate.Text & smFeed _
                                                & "   " & modErrorMessage(iError) & smFeed
                    End Select


                Else
                    samRecord(31) = ChangeToMDY(samRecord(31))
                    If modDateYYYY(samRecord(31)) > modDateYYYY(samRecord(22)) Then
                        Dim schoice As String
                        schoice = ModDocVALREREL.smUSCchoice
                        Select Case schoice
                            Case "171"
                                pfuntesttextboxes = pfuntesttextboxes _
                                                    & "Invalid Early Date: Must be earlier than Maturity date." & smFeed
                            Case Else
                                ' When opened from reports outside VALREREL82 mode, a sale date after
                                ' maturity is accepted without a message.
                                If bIWasCalledByReports And ModFASBClients.bmVALREREL80isVALREREL82 = False Then
                                    pfuntesttextboxes = pfuntesttextboxes
                                Else
                                    pfuntesttextboxes = pfuntesttextboxes _
                                                        & "Invalid Sale/Early Redemption Date: Must be earlier than Maturity date." & smFeed
                                End If
                        End Select
                    End If

                    If modDateYYYY(samRecord(31)) < modDateYYYY(samRecord(3)) Then
                        Dim schoice As String
                        schoice = ModDocVALREREL.smUSCchoice
                        Select Case schoice
                            Case "171"
                                pfuntesttextboxes = pfuntesttextboxes _
                                                    & "Invalid Early Call Date: Must be later than Begin date." & smFeed
                            Case Else
                                pfuntesttextboxes = pfuntesttextboxes _
                                                      & "Invalid Sale/Early Redemption Date: Must be later than Begin date." & smFeed
                        End Select
                    End If
                End If
            End If
        End If

        '=================  paths without a Desired ======================================  
        Dim sMessagePart As String = "Invalid Price "
        ' The price is read only when no desired rate is entered.
        If Trim(TBoxDesired.Text) = "" Then
            '--------------TEST THE PAYMENT, I AM OKAY GET THE AMOUNT and test distribute--------------

            Try
                dpayment = CDbl(TboxPayment.Text)
                Dim schoice As String
                schoice = ModDocVALREREL.smUSCchoice
                ' Choice 171 reads the entry as a dollar discount and 271 as a dollar premium. For
                ' example, par 100,000 with 2,500 gives 97,500 or 102,500. Other choices take a
                ' value under 200 as a percent, so 98.64 gives 98,640.00.
                Select Case schoice
                    Case "171"
                        dpayment = dprincipal - dpayment
                    Case "271"
                        dpayment = dprincipal + dpayment
                    Case Else
                        If dpayment < 0 Then
                            dpayment *= -1
                            TboxPayment.Text = Format(dpayment, "##.00000")
                        End If
                        ' A price under 200 is a percent of par (98.64), otherwise dollars (98,640.00).
                        If dpayment < 200 Then dpayment = dprincipal * (dpayment / 100)
                End Select

                If pfuntesttextboxes = "" Then
                    Try
                        ' A zero par is turned into an error here, because the percent in slot 28
                        ' would otherwise divide by zero.
                        If dprincipal = 0 Then Throw New DivideByZeroException()
                        samRecord(28) = Format(((dpayment / dprincipal) * 100), "#0.00000")
                    Catch
                        pfuntesttextboxes = pfuntesttextboxes & sMessagePart & TboxPayment.Text & smFeed
                        pfuntesttextboxes = pfuntesttextboxes & "   Can not determine a %" & smFeed
                    End Try
                    'samrecord(28) is the price number saved in variable db it can be changed prior to saving on this formVALREREL81
                    samRecord(27) = Format(dpayment, "#,##0.00")

                    ' Only one of slot 4 (discount) and slot 5 (premium) is nonzero. Price 98,640
                    ' on par 100,000 gives 1,360.00 and 0.00, and a price equal to par leaves both
                    ' at 0.00.
                    samRecord(4) = "0.00"
                    samRecord(5) = "0.00"

                    If dprincipal > dpayment Then
                        samRecord(4) = Format(dprincipal - dpayment, "#,##0.00")
                    End If
                    If dpayment > dprincipal Then
                        samRecord(5) = Format(dpayment - dprincipal, "#,##0.00")
                    End If

                End If

            Catch
                dpayment = 0
                pfuntesttextboxes = pfuntesttextboxes & sMessagePart & TboxPayment.Text & smFeed
            End Try
        End If

        '=================  ConvertibleDate vs ConvertibleRate ======================================
        If pfuntesttextboxes = "" Then
            Dim sEIRDate_Yield_PresentValue As String
            ' The convertible date and rate are checked together against the rate in slot 1. Any
            ' message from that check replaces the return value.
            sEIRDate_Yield_PresentValue = ModfunFASBConvertibleBondsTestField3738(Trim(TBoxConvertibleDate.Text), Trim(TBoxConvertibleRate.Text), samRecord(1))
            If sEIRDate_Yield_PresentValue <> "" Then
                pfuntesttextboxes = sEIRDate_Yield_PresentValue
            End If
        End If

        '=================  CALLDATE ======================================  
        If pfuntesttextboxes = "" Then
            ' A call date must be after the begin date and no later than maturity. It must also
            ' come after any sale date, so a sale date equal to the call date is rejected.
            If Trim(TboxNewCallDate.Text) = "" Then
                TboxNewCallDate.Text = ""
                samRecord(43) = ""

            Else
                samRecord(43) = modTestDate(TboxNewCallDate.Text)
                iError = imError
                If imError <> 0 Then
                    imError = 0
                    pfuntesttextboxes = pfuntesttextboxes _
                    & "Invalid Call Date: " & TboxNewCallDate.Text & smFeed & _
                    "   " & modErrorMessage(iError) & smFeed
                Else
                    samRecord(43) = ChangeToMDY(samRecord(43))
                    If modDateYYYY(samRecord(43)) > modDateYYYY(samRecord(22)) Then
                        pfuntesttextboxes = pfuntesttextboxes _
                        & "Invalid Call Date: Must be earlier than Maturity date." & smFeed
                    End If
                    If modDateYYYY(samRecord(43)) <= modDateYYYY(samRecord(3)) Then
                        pfuntesttextboxes = pfuntesttextboxes _
                        & "Invalid Call Date: Must be later than Begin date." & smFeed
                    End If
                    If Not samRecord(31) = "" And Not samRecord(43) = "" Then

                        If modDateYYYY(samRecord(31)) >= modDateYYYY(samRecord(43)) Then
                            pfuntesttextboxes = pfuntesttextboxes _
                                                & "A Sale/Early Redeem date must be earlier than a Call Date." & smFeed
                        End If
                    End If
                End If
            End If
        End If
        '=================  CALLPRice ======================================  


        If pfuntesttextboxes = "" Then
            ' Slot 44 defaults to 100.00 percent. A call price needs a call date, and one under
            ' 200 is kept as a percent. A dollar call price is converted, so 101,000 on par
            ' 100,000 becomes 101.00000.
            samRecord(44) = "100.00"
            If Trim(TboxNewCallPrice.Text) = "" Then
                TboxNewCallPrice.Text = ""

            ElseIf samRecord(43) = "" Then
                pfuntesttextboxes = pfuntesttextboxes & "A Call Price requires a Call Date." & smFeed
            Else
                Dim dNewCallPrice As Double = 0
                Try
                    dNewCallPrice = CDbl(TboxNewCallPrice.Text)
                    If dNewCallPrice < 0 Then
                        pfuntesttextboxes = pfuntesttextboxes & "A Call Price can not be negative." & smFeed
                    End If
                    If pfuntesttextboxes = "" Then

                        If dNewCallPrice < 200 Then
                            samRecord(44) = Format(dNewCallPrice, "#.00000")
                        Else
                            'Call Price needs to be a percentage
                            If dprincipal = 0 Then Throw New DivideByZeroException()
                            samRecord(44) = Format(dNewCallPrice / dprincipal * 100, "#.00000")
                        End If
                    End If
                Catch

                    dNewCallPrice = 0
                    pfuntesttextboxes = pfuntesttextboxes & "Invalid Call Price: " & TboxNewCallPrice.Text & smFeed
                End Try
            End If

        End If

        ' Only valid input reaches the final step. It sets slot 14 to "1" and works out the
        ' carrying amount and the unsigned deferral from slots 4 and 5. With a desired rate those
        ' slots are used as they stand.
        If pfuntesttextboxes = "" Then
            samRecord(14) = "1"

            'calculate present value income sr5 -  expense sr6); next put income minus expense in  adust princ sr29
            dincome = CDbl(samRecord(4))    'income before discount is subtracted
            dexpense = CDbl(samRecord(5))
            ' For example, par 100,000 with a 1,360 discount gives 98,640.00. A 1,500 premium
            ' gives 101,500.00, with a deferral of 1,500.00 in both signs.
            dadjustedprincipal = dprincipal - dincome + dexpense
            samRecord(29) = Format(dadjustedprincipal, "#,##0.00") '='A' value adjust princ sr29
            ddeferral = dincome - dexpense ' positive or negative val
            If ddeferral < 0 Then
                ddeferral *= -1
            End If
            samRecord(8) = Format(ddeferral, "#,##0.00")
        End If
        Return pfuntesttextboxes
    End Function

    ''' <summary>
    ''' The keys the screen's labels name: F1 help, F2 print, F3 copy, F4 or Escape close, F5 save
    ''' input, F6 graph, F7 update. A click on an F label is its key.
    ''' </summary>
    Private Sub FormVALREREL76_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        ' F2, F3 and F5 act only while their labels are visible. F6 is checked inside psubf6, and
        ' F7 passes the key arguments on to BtnDisplay_Click.
        Select Case e.KeyCode
            Case Keys.F1
                psubF1()
            Case Keys.F2
                If LabelF2.Visible Then psubPrintListView()
            Case Keys.F3
                If LabelF3.Visible Then psubCopyListView()
            Case Keys.F4, Keys.Escape
                psubEscape()
            Case Keys.F5
                If LabelF5.Visible Then psubSaveInputData()
            Case Keys.F6
                psubf6()
            Case Keys.F7
                BtnDisplay_Click(sender, e)
        End Select
    End Sub

    Private Sub LabelF_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LabelF1.MouseUp, LabelF2.MouseUp, LabelF3.MouseUp, LabelF4.MouseUp, LabelF5.MouseUp, LabelF6.MouseUp
        ' A left click on an F label is turned into its key press. The key is taken from the label
        ' name from the sixth character on, so LabelF4 gives "F4" and closes the screen. The label
        ' names must therefore match key names.
        If e.Button = MouseButtons.Left Then FormVALREREL76_KeyDown(sender, New KeyEventArgs(CType([Enum].Parse(GetType(Keys), Mid(CType(sender, Label).Name, 6)), Keys)))
    End Sub

End Class
