' Reads, checks and saves the screen's input, and prints, copies, graphs and explains the schedule
' that psubFillListView leaves in ListView1 and alGraph. pfunMoveTextToVariables calls
' pfuntesttextboxes, which turns each input box into a samRecord field and a working amount and
' gathers every problem into one returned message. An empty message means the values are complete,
' and only then are the EIR, override and date pickers set from them. salPage is a shared scratch
' list that the print and copy routines fill and then empty. Each save writes its lines in a fixed
' order.
Partial Class FormVALREREL52

    ''' <summary>
    ''' Escape closes the screen through the same routine as the close key.
    ''' </summary>
    Private Sub psubEscape()
        psubclose()
    End Sub

    Private Sub psubF1()
        '08/03/04
        Me.Cursor = Cursors.WaitCursor
        ' The quick help is rebuilt by pfunRTB1Text on every press, so it follows the current mode
        ' and label texts; the cursor is then returned to the function labels.
        ModForm.qsubQuickHelp(pfunRTB1Text)
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub psubSaveInputData()
        '10/29/2007
        'Here is a new save input data routine for new forms

        'first save all 40 fields (actually 30) at once
        'set the values for the samrecord bytes
        psubSetSamRecord()
        ' modPack is read only after psubSetSamRecord has filled samRecord, so the single packed
        ' line saved under Input Data holds the current input.
        Dim alTemp As New ArrayList
        alTemp.Add(modPack)
        modDatasubSaveAnyFileNew(smVALRERELPresets, "Input Data", alTemp, True)

        'second save the input fields that need to be saved in the quarter file - actually after we find out if we should save annual or quarterly data
        alTemp = New ArrayList
        ' The quarter file gets two lines in this order: T or F for the CB1 check, then the fiscal
        ' year-end month number, so a June year-end with totals on is saved as T and 6.
        If CB1.Checked = True Then alTemp.Add("T") Else alTemp.Add("F")
        alTemp.Add(CStr(iEndingFiscalMonth))
        modDatasubSaveAnyFileNew(sQuarterFile, "Input Data", alTemp, True)
        ' Once the input is saved, the save label and its menu item are turned off and Refresh is
        ' offered.
        LabelF5.Visible = False
        mMenuF5.Enabled = False
        mMenuRefresh.Enabled = True

    End Sub

    ''' <summary>
    ''' Returns the error text from pfuntesttextboxes; only when it is empty are the EIR, year days,
    ''' override and date pickers updated, so a failed check leaves them as they were.
    ''' </summary>
    Private Function pfunMoveTextToVariables() As String
        '11/6/03
        'this may appear to be a strange function, but you'll find that it does work for using the date fields rather than the text boxes

        Dim stemp As String

        stemp = ""
        stemp = pfuntesttextboxes() 'thanks to the textboxes, the data is mostly formatted correctly for amortization
        pfunMoveTextToVariables = stemp

        If stemp = "" Then
            bFASBZERORATEOKAY = False 'specific for FASB - when called from EIR screen, we cannot accept zero EIR

            'try to set the EIR 'have to decide later what to do if the EIR is not numeric
            Try
                ' A non-numeric calculated EIR falls back to the coupon rate, so an empty TboxEIRC
                ' with a 5.25 coupon gives dEIR 5.25.
                dEIR = CDbl(TboxEIRC.Text)
            Catch
                dEIR = dnoterate
            End Try
            ' The year basis is stored as a whole number such as 360 or 365 in field 21, which
            ' psubFillListView passes on to the amortization.
            samRecord(21) = Format(ddaysinyear, "##0")
            ' A blank or non-numeric override leaves dEIRoverride at 0.
            If Trim(TBoxOverride.Text) <> "" Then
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

            'set the date pickers from the begin and maturity dates
            stemp = ShowAnyDate(samRecord(3))
            ' A date that does not convert leaves the picker at its old value, because the
            ' exception is swallowed.
            Try
                DP1.Value = CDate(stemp)
            Catch
            End Try
            stemp = ShowAnyDate(samRecord(22))
            Try
                DP2.Value = CDate(stemp)
            Catch
            End Try
        End If

    End Function

    ''' <summary>
    ''' Hides the desired-price panel, clears its three boxes and sets the label text back to
    ''' Discount.
    ''' </summary>
    Private Sub psubSetDesiredBlank()
        PanelDesired.Visible = False
        LabelDDiscount.Text = "Discount"
        TBoxDesiredPriceDollars.Text = ""
        TBoxDesiredPricePercent.Text = ""
        TBoxDesiredDiscount.Text = ""
    End Sub

    ''' <summary>
    ''' An empty message is replaced by a general one, so the box is never blank.
    ''' </summary>
    Private Sub psubdisplayerror(ByVal serror As String)
        If serror = "" Then serror = "A result could not be obtained based on the Input data."
        qfunMsgBox(serror, "Error", "O", "O", "")
    End Sub


    ''' <summary>
    ''' Builds salPage from heading lines and one joined line per ListView1 row, then prints it as
    ''' Schedule with the title lines counted through the underline.
    ''' </summary>
    Private Sub psubPrintListView()

        Me.Cursor = Cursors.WaitCursor

        Call qsubDoing(True, "Preparing")

        salPage = New ArrayList
        salPage.Add(cmLineOne)
        Dim s As String = ""
        Try
            ' Only the name's text before the first hyphen heads the page, followed by the
            ' page-number marker.
            Dim sarr As String() = Split(modfunUSCname(smUSCchoice), "-", -1, CompareMethod.Text)
            s = sarr(0)
        Catch
            s = modfunUSCname(smUSCchoice)
        End Try
        salPage.Add(s & cmPageNumber)
        salPage.Add("Payments per year=" & dpaymentsperyear & "  Term=" & dterm)


        Try
            ' RF gets one format code for each of the eight printed columns, and RD is refilled
            ' with the cell texts before each modfunListViewJoin call.
            ReDim modListView.RF(7), modListView.RD(7)
            modListView.RF(0) = "L12"
            modListView.RF(1) = "R17"
            modListView.RF(2) = "R17"
            modListView.RF(3) = "R16"
            modListView.RF(4) = "R18"
            modListView.RF(5) = "R18"
            modListView.RF(6) = "R16"
            modListView.RF(7) = "R18"

            ' The loop stops at Columns.Count - 2, so the last ListView column is left out of the
            ' headings and of every row.
            For iCol As Integer = 0 To ListView1.Columns.Count - 2
                modListView.RD(iCol) = Trim(ListView1.Columns.Item(iCol).Text)
            Next

            salPage.Add(modfunListViewJoin("N"))

            ' The underline goes after the first row, or after the second when the import or
            ' loan-ID flag is set.
            Dim iRow As Integer = 0
            If bIWasCalledByImport Then iRow = 1
            If bDisplayTheirLoanID Then iRow = 1
            For iLine As Integer = 0 To ListView1.Items.Count - 1
                For iCol As Integer = 0 To ListView1.Columns.Count - 2
                    modListView.RD(iCol) = Trim(ListView1.Items.Item(iLine).SubItems.Item(iCol).Text)
                Next
                salPage.Add(modfunListViewJoin("N"))
                ' imTitleLines is the line count through the underline plus one: three heading
                ' lines, the joined headings, row 0 and the underline make six lines, so
                ' imTitleLines is 7.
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
            ' Any failure while formatting or printing is shown with the full exception text, and
            ' the cleanup below still runs.
            qsubOK(Err.Description & smFeed & smFeed & ex.ToString & smFeed & qfunPadForBiggerMsgBox(100), "An error occurred")
        End Try

        ' salPage is emptied so the next print or copy starts from a fresh list.
        salPage = New System.Collections.ArrayList

        Call qsubDoing(False, "")
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub psubf6()
        ' Works only while LabelF6 is shown, which psubFillListView allows when alGraph holds more
        ' than two entries.
        If LabelF6.Visible = True Then
            ' The module's graph flags are reset before the graph form opens, and the schedule's
            ' alGraph and highlight row are copied aside so they can be put back when the form
            ' closes.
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
                ' The form is disposed and the progress box hidden whether the dialog closed
                ' normally or threw.
                F.Dispose()
                qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100)
                qBoxGraph.Visible = False
                Try
                    ' The saved rows go into a fresh list, so pressing F6 again graphs the same
                    ' schedule.
                    ModListView.alGraph = New ArrayList
                    ModListView.alGraph.AddRange(alOldGraph)
                    ModListView.imGraphInputLV2Highlight = iOldLVHighlight
                Catch
                    LabelF6.Visible = False
                End Try 'if cancel is pressed on Graph form, this fails
                moddata.smHelpDescription = ""
                moddata.imError = 0
            End Try
            ' Font sizes are applied to ListView1 again after the graph form.
            ModListView.imRVWidthReportNumber = 1
            ModColor.alModColorChangeFontsForTheseForms = New ArrayList
            ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)
            ModColor.psubModColorSetFontSizes()
            Cursor = Cursors.Default
            qsubMoveCursor(alMoveCursorArray)

        End If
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
        ' Yes copies the rows as shown, No switches rows and columns, and Cancel (C) skips the
        ' copy and only restores the cursor.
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

            ' bLVwasCopied is set only when the schedule has more than 30 rows.
            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True
            Else
                bLVwasCopied = False
            End If
            Try
                ' The rows are first written to the copy file and the Clipboard is then set from
                ' that file.
                modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)
                qsubSetDataObjectFromAFile(smUSCcopyfile)
                ' The reported count is one less than the number of lines saved.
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

    ''' <summary>
    ''' Builds the help text, with cmBold and cmGreen markers ahead of headings. The parts change
    ''' with the demo flag, with whether a record was brought in, and with whether smUSCchoice is 4,
    ''' which changes the basis and effective-rate notes.
    ''' </summary>
    Private Function pfunRTB1Text() As String
        '11/6/2003
        Dim stemp As String = cmBold & cmGreen & "Calculator screen for " & modfunUSCname(smUSCchoice) & smFeed
        If bShortFile Then
            stemp = stemp & "Note:  The demo allows all input values to be changed except par." & smFeed
            stemp = stemp & smFeed
        End If
        If bmUSCcrossapp Then
            'data was brought in from the input data screen
            stemp = stemp & smFeed
            ' When the screen was opened with a record, the ID from field 30 is named.
            stemp = stemp & "ID " & samRecord(30) & smFeed '7/9/2012
            stemp = stemp & "being viewed on data input screen." & smFeed
            stemp = stemp & smFeed
            stemp = stemp & "Modify data under the Input column as positive values." & smFeed
        Else
            stemp = stemp & "Enter data under the Input column as positive values." & smFeed
        End If
        stemp = stemp & smFeed
        '11/6/2003
        stemp = stemp & cmBold & Trim(BtnDisplay.Text) & smFeed
        stemp = stemp & "Click button or press F7 to update the amortization schedule.  View, print and copy the schedule elsewhere, such as to Excel." & smFeed
        stemp = stemp & smFeed
        '11/6/2003
        stemp = stemp & cmBold & Label2.Text & smFeed
        stemp = stemp & "Calculated by the software using Input column values." & smFeed
        stemp = stemp & "     Scroll down for more information on how the Effective Rate and Constant Rate are calculated." & smFeed
        stemp = stemp & smFeed
        '11/6/2003
        stemp = stemp & cmBold & Label4.Text & smFeed
        stemp = stemp & "Normally blank.  Entering an Override effective interest rate (perhaps calculated by another system) will generate a schedule using the Override rate." & smFeed
        stemp = stemp & smFeed
        stemp = stemp & cmBold & "Input values" & smFeed
        stemp = stemp & "Par" & smFeed
        stemp = stemp & "Face value of instrument in dollars and cents." & smFeed
        stemp = stemp & smFeed
        '11/6/2003
        stemp = stemp & "Coupon rate" & smFeed
        stemp = stemp & "The interest rate as of the Begin Date." & smFeed
        stemp = stemp & "     Example: Enter six and three eighths percent as 6.375" & smFeed
        stemp = stemp & "     Coupon rate can be zero." & smFeed
        stemp = stemp & smFeed
        '11/6/2003
        stemp = stemp & "Costs" & smFeed
        stemp = stemp & "     Issuers: Enter issuance cost as negative dollars and cents, such as -123.45.  Par will be reduced by Cost and Cost will be amortized as a discount." & smFeed
        stemp = stemp & "     Purchasers: Enter acquisition cost as positive, such as 123.45.  Cost will be added to Par and Cost will be amortized as a premium." & smFeed
        stemp = stemp & smFeed
        '11/6/2003
        stemp = stemp & "Begin Date" & smFeed
        stemp = stemp & "     The date amortization is to commence.  Amortization includes this day.  Often, Begin Date is the settlement date." & smFeed
        ' pfunModDocUSCYY's text is appended after each date section.
        stemp = stemp & pfunModDocUSCYY()
        stemp = stemp & smFeed
        stemp = stemp & "Maturity Date" & smFeed
        stemp = stemp & "     Interest and Effective Rate are calculated TO, not through, this date." & smFeed
        stemp = stemp & "     A Maturity Date of the 1st causes deferral recognition to finish as of the previous month." & smFeed
        stemp = stemp & "A Called/Sale Date will override Maturity Date." & smFeed
        stemp = stemp & "     Any remaining premium or discount balance as of the Called/Sale Date will be recognized in full." & smFeed
        stemp = stemp & pfunModDocUSCYY()
        stemp = stemp & smFeed
        ' The headings and wording for the rate-change date, the new rate and the column F rate
        ' come from saFName entries 37, 38 and 39.
        stemp = stemp & saFName(37) & smFeed
        stemp = stemp & "Normally contains a blank value." & smFeed
        stemp = stemp & "If a " & saFName(37) & " exists, the schedule will switch from the Coupon Rate to the " & saFName(38) & " as of this " & saFName(37) & "." & smFeed
        stemp = stemp & pfunModDocUSCYY()
        stemp = stemp & smFeed
        stemp = stemp & saFName(38) & smFeed
        stemp = stemp & "Normally contains a blank value." & smFeed
        stemp = stemp & "A " & saFName(38) & " requires a " & saFName(37) & "." & smFeed
        stemp = stemp & "If a " & saFName(38) & " exists, the schedule will switch from the Coupon Rate to the " & saFName(38) & " as of the " & saFName(37) & "." & smFeed
        stemp = stemp & "     Note:  When using a " & saFName(38) & ", see ""Effective Rate"" (below) in order to understand how the system determines Column F, " & saFName(39) & "." & smFeed '7/29/2009
        stemp = stemp & smFeed
        stemp = stemp & "Called/Sale Date" & smFeed
        stemp = stemp & "Normally contains a blank value." & smFeed
        stemp = stemp & "Otherwise, enter a date to cease amortization and recognize the deferred premium or discount balance in full prior to the Maturity date." & smFeed
        stemp = stemp & "     Typically used to evidence the bond was called early, sold or otherwise disposed and remaining balance needs to be recognized that month." & smFeed
        stemp = stemp & "If you want the premium or discount to be evenly amortized to a Call date as opposed to having the remaining balance recognized as of the Call date, set the Maturity date to be the Call date." & smFeed
        stemp = stemp & pfunModDocUSCYY()
        stemp = stemp & smFeed
        '11/6/2003
        stemp = stemp & cmBold & "Basis" & smFeed
        stemp = stemp & "     360 = every month has 30 days." & smFeed
        stemp = stemp & "          Maturity of the 30th = 29 days." & smFeed
        stemp = stemp & "          Maturity on the 31st = 29 days." & smFeed
        ' Choice 4 shows a single Actual basis line; every other choice lists 365 and 366 with the
        ' leap-year note.
        Select Case smUSCchoice 'special case of the Actual button for Excel Yield
            Case "4"
                stemp = stemp & "     Actual = 365 or 366 actual year days." & smFeed
            Case Else
                stemp = stemp & "     365 = all years have 365 days, no leap day." & smFeed
                stemp = stemp & "     366 = actual days.  366 in a leap year, otherwise 365." & smFeed
                stemp = stemp & "     Note:  Annual results for 365 and 366 will typically agree.  However, if a rate change occurs during a leap year, the two will produce different results for the balance of the year due to the denominator remaining at 365 or 366 (even though February 29th has passed, the balance of a leap year is still calculated on a 366 day basis)." & smFeed
        End Select
        stemp = stemp & smFeed
        '11/24/2003
        stemp = stemp & cmBold & CB1.Text & smFeed
        stemp = stemp & "If checked, schedule provides Quarterly and Annual totals." & smFeed
        stemp = stemp & smFeed
        '11/24/2003
        stemp = stemp & cmBold & Trim(LabelFiscal.Text) & smFeed
        stemp = stemp & "The ending month of your fiscal year (applicable when displaying quarterly and annual totals)." & smFeed
        stemp = stemp & "     For calendar year results, set to ""12""" & smFeed
        stemp = stemp & smFeed
        '11/6/2003
        stemp = stemp & cmBold & "Column F:  Interest at " & saFName(39) & smFeed '7/29/2009
        stemp = stemp & "If there is no " & saFName(38) & ", then " & saFName(39) & " is the Coupon rate." & smFeed '7/29/2009
        stemp = stemp & "     When " & saFName(38) & " is present, the system calculates a " & saFName(39) & ".  For more about how this rate is calculated, see the next section on Effective Rate." & smFeed
        stemp = stemp & smFeed
        stemp = stemp & cmBold & "Effective Rate" & smFeed
        stemp = stemp & "     Uses Par, Premium or Discount and Column F " & saFName(39) & " over term" & smFeed
        Select Case smUSCchoice
            Case "4"
                stemp = stemp & "Calculated using Excel's YIELD formula.  The system establishes a connection to Excel, fills appropriate cells and returns the formula result." & smFeed
            Case Else
                ' Other choices take their effective-rate explanation from PfunModVALRERELDocF
                ' with F02.
                stemp = stemp & PfunModVALRERELDocF("F02")
        End Select
        stemp = stemp & smFeed

        stemp = stemp & cmBold & "Notes:" & smFeed '8/30/2018
        stemp = stemp & "Schedule column D" & smFeed '8/30/2018
        stemp = stemp & "     Final recognition amount is the remaining premium or discount deferral balance, which is not necessarily the difference between columns C and E, explaining why C, D and E totals may not foot." & smFeed '8/30/2018
        stemp = stemp & smFeed

        pfunRTB1Text = stemp
    End Function


    ''' <summary>
    ''' Every close path goes through Me.Close, so the form closes the same way as from its window
    ''' button.
    ''' </summary>
    Private Sub psubclose()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks each input box in turn and appends one line per problem to the returned text, so all
    ''' errors show at once; valid values go into samRecord and the amount fields. Checks that need
    ''' earlier values run only while the text is still empty.
    ''' </summary>
    Private Function pfuntesttextboxes() As String
        'this function reads only the data from the text boxes
        'these values have been placed into the textbox by clicking dropdown screen 2,3 and 5.
        'if there is any data that was not placed in the textboxes via dropdowns, here's where to implement tests - use try not try catch etc
        Dim imreturncode As Integer
        pfuntesttextboxes = ""
        'set the principal, starting and finish dates from clicking text fields 2,3, and 5
        '=======================================================================================================================
        'bring in the text values
        'set the EIR if alternate EIR is not zero
        dEIRoverride = 0 'set this to default - it should always be calculated unless the bond is previously amortized

        '=======================================================================================================================
        Try
            ' A negative par is made positive and its box reformatted, so -100000 becomes
            ' 100,000.00; a non-numeric par sets 0 and adds an error.
            dprincipal = CDbl(TboxPrincipal.Text)
            If dprincipal < 0 Then dprincipal = dprincipal * -1 : TboxPrincipal.Text = Format(dprincipal, "#,##0.00")
            samRecord(2) = Format(dprincipal, "#,##0.00")
        Catch
            dprincipal = 0
            pfuntesttextboxes = pfuntesttextboxes & "Invalid Par: " & TboxPrincipal.Text & smFeed
        End Try
        Try
            ' The coupon follows the same sign rule and is kept to five decimals, so 6.375 is
            ' stored as 6.37500.
            dnoterate = CDbl(TboxRate.Text)
            If dnoterate < 0 Then dnoterate = dnoterate * -1 : TboxRate.Text = Format(dnoterate, "#0.00000")
            samRecord(1) = Format(dnoterate, "#0.00000")
        Catch
            dnoterate = 0
            pfuntesttextboxes = pfuntesttextboxes & "Invalid Rate: " & TboxRate.Text & smFeed
        End Try
        ' dConstantRate is reset to the coupon on every check.
        dConstantRate = dnoterate 'set the constant rate just in case we need it (ie bonds are strung together)
        'test the term, days in year

        samRecord(3) = modTestDate(TboxTerm.Text)
        ' modTestDate reports failure through imError, which is copied for the message and set
        ' back to 0 so later checks start clean; a good date is stored in MDY form.
        imreturncode = imError
        If imError <> 0 Then
            imError = 0
            pfuntesttextboxes = pfuntesttextboxes & "Invalid Purchase date: " & TboxTerm.Text & smFeed & "   " & modErrorMessage(imreturncode) & smFeed
        Else
            samRecord(3) = ChangeToMDY(samRecord(3))
        End If
        samRecord(22) = modTestDate(TboxIncome.Text)
        imreturncode = imError
        If imError <> 0 Then
            imError = 0
            pfuntesttextboxes = pfuntesttextboxes & "Invalid TO date: " & TboxIncome.Text & smFeed & "   " & modErrorMessage(imreturncode) & smFeed
        Else
            samRecord(22) = ChangeToMDY(samRecord(22))
        End If
        If pfuntesttextboxes = "" Then
            ' The order check runs only when both dates passed; it compares modDateYYYY values, so
            ' equal dates pass here.
            If modDateYYYY(samRecord(3)) > modDateYYYY(samRecord(22)) Then
                pfuntesttextboxes = pfuntesttextboxes & "TO date must be greater than Begin date." & smFeed
                pfuntesttextboxes = pfuntesttextboxes & "   " & ShowAnyDate(samRecord(3)) & " TO " & ShowAnyDate(samRecord(22)) & smFeed
                pfuntesttextboxes = pfuntesttextboxes & pfunModdocVALREREL("S71")
                '9/14/2000 short file - there is a problem autogeneratin the test data - show the help screen about regional
                If bShortFile Then
                    ' In the demo the regional-settings help is added only from the second failed
                    ' order check on, because bIShowedTwice is set after the first.
                    If bIShowedTwice = True Then
                        pfuntesttextboxes = pfuntesttextboxes & "If this error persists and you are certain the TO date is correct, please refer to the following about Regional Settings ...." & smFeed
                        pfuntesttextboxes = pfuntesttextboxes & smFeed
                        pfuntesttextboxes = pfuntesttextboxes & pfunModdocVALREREL("S70")
                    End If
                    bIShowedTwice = True
                End If

            Else
                ' One is added to dterm so the begin day counts in the term.
                dterm = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(22), True), 1) 'if using customfield - changed from 0 to 1 on 11/4/07
                dterm = dterm + 1 'set dterm by observing the beginning day
            End If
        End If

        If pfuntesttextboxes = "" Then
            ' A blank call date clears field 31; a filled one must parse, fall after the Begin
            ' date and not fall after the Maturity date, and each range check can add its own
            ' line.
            If Trim(TBoxCallDate.Text) = "" Then
                TBoxCallDate.Text = ""
                samRecord(31) = ""
            Else
                samRecord(31) = modTestDate(TBoxCallDate.Text)
                imreturncode = imError
                If imError <> 0 Then
                    imError = 0
                    pfuntesttextboxes = pfuntesttextboxes & "Invalid Called/Sale Date: " & TBoxCallDate.Text & smFeed & "   " & modErrorMessage(imreturncode) & smFeed
                Else
                    samRecord(31) = ChangeToMDY(samRecord(31))
                    If modDateYYYY(samRecord(31)) > modDateYYYY(samRecord(22)) Then 'maturitydate
                        pfuntesttextboxes = pfuntesttextboxes & "Invalid Called/Sale Date: Must be earlier than Maturity date." & smFeed
                    End If
                    If modDateYYYY(samRecord(31)) <= modDateYYYY(samRecord(3)) Then 'begindate
                        pfuntesttextboxes = pfuntesttextboxes & "Invalid Called/Sale Date: Must be later than Begin date." & smFeed
                    End If
                End If
            End If
        End If
        ' The price step runs only when TBoxDesired is blank; otherwise fields 4, 5, 27 and 28
        ' keep the values they already had.
        If Trim(TBoxDesired.Text) = "" Then
            Try
                If Trim(TboxPayment.Text) = "" Then dpayment = 0 Else dpayment = CDbl(TboxPayment.Text)
                If dpayment = Nothing Then dpayment = 0 'new 10/15/2014 may be blank for this schedule
                ' The conversion waits for an error-free check so far because it needs a good par:
                ' par 100,000 with price 98.64 gives 98,640.00, and a blank price gives 0.
                If pfuntesttextboxes = "" Then
                    ' A price under 200 is a percent of par (98.64), otherwise dollars (98,640.00).
                    If dpayment < 200 Then dpayment = dprincipal * (dpayment / 100)
                    If dpayment = Nothing Then dpayment = 0
                    Try
                        ' A zero par becomes an error line instead of a division, so field 28 is
                        ' written only for a nonzero par; in the example it holds 98.64000.
                        If dprincipal = 0 Then Throw New DivideByZeroException()
                        samRecord(28) = Format((dpayment / dprincipal) * 100, "#0.00000")
                    Catch
                        pfuntesttextboxes = pfuntesttextboxes & "Invalid Issue Cost " & TboxPayment.Text & smFeed
                    End Try
                    samRecord(27) = Format(dpayment, "#,##0.00")
                    samRecord(4) = "0.00"
                    samRecord(5) = "0.00"
                    ' Fields 4 and 5 start at 0.00 and at most one is set: a price below par puts
                    ' the discount in field 4 (1,360.00 in the example), and a price above par
                    ' puts the premium in field 5.
                    If dprincipal > dpayment Then samRecord(4) = Format(dprincipal - dpayment, "#,##0.00")
                    If dpayment > dprincipal Then samRecord(5) = Format(dpayment - dprincipal, "#,##0.00")
                End If
            Catch
                dpayment = 0
                pfuntesttextboxes = pfuntesttextboxes & "Invalid Issue Cost: " & TboxPayment.Text & smFeed
            End Try
        End If


        ' This final step reads fields 4 and 5 as they stand, including values kept from earlier
        ' when the price step was skipped.
        If pfuntesttextboxes = "" Then
            'if we have made it this far, we know that the dropdowns were clicked much of the data has already been placed into the samRecord
            samRecord(14) = "1" 'all normal bonds have opening balance = 1 par
            'now get the deferral

            dincome = CDbl(samRecord(4))
            ' Adjusted principal is par less discount plus premium, 98,640.00 in the example, and
            ' is also stored in field 29.
            dexpense = CDbl(samRecord(5))
            dadjustedprincipal = dprincipal - dincome + dexpense
            samRecord(29) = Format(dadjustedprincipal, "#,##0.00")

            ' The deferral is kept positive on either side, 1,360.00 for the example discount;
            ' psubFillListView tells premium from discount by comparing the adjusted principal
            ' with par.
            ddeferral = dincome - dexpense
            If ddeferral < 0 Then ddeferral = ddeferral * -1
            samRecord(8) = Format(ddeferral, "#,##0.00")
        End If
    End Function



End Class
