Partial Class FormVALREREL42

    ''' <summary>
    ''' Builds the F1 quick-help text that psubF1 passes to qsubQuickHelp. It is one string whose
    ''' lines end in smFeed, and headings are prefixed with cmBold. Several headings reuse the live
    ''' captions of BtnDisplay, Label2, Label4, CB1 and LabelFiscal, so the help matches whatever
    ''' the screen shows.
    ''' </summary>
    Private Function pfunRTB1Text() As String
        '11/6/2003
        Dim stemp As String = cmBold & cmGreen & "Calculator screen for " & modfunUSCname(smUSCchoice) & smFeed
        ' The demo note is added only when bShortFile is set.
        If bShortFile Then
            stemp = stemp & "Note:  The demo allows all input values to be changed except par." & smFeed
            stemp = stemp & smFeed
        End If
        If bmUSCcrossapp Then
            'data was brought in from the input data screen
            stemp = stemp & smFeed
            ' samRecord(30) supplies the ID shown, so the record must already be filled when help
            ' is requested on this path.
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
        ' The same pfunModDocUSCYY text follows each date description (Begin, Maturity, the
        ' saFName(37) field and Called/Sale), so date-entry guidance reads the same for every date
        ' field.
        stemp = stemp & pfunModDocUSCYY()
        stemp = stemp & smFeed
        stemp = stemp & "Maturity Date" & smFeed
        stemp = stemp & "     Interest and Effective Rate are calculated TO, not through, this date." & smFeed
        stemp = stemp & "     A Maturity Date of the 1st causes deferral recognition to finish as of the previous month." & smFeed
        stemp = stemp & "A Called/Sale Date will override Maturity Date." & smFeed
        stemp = stemp & "     Any remaining premium or discount balance as of the Called/Sale Date will be recognized in full." & smFeed
        stemp = stemp & pfunModDocUSCYY()
        stemp = stemp & smFeed
        ' The captions for these two fields and for column F come from saFName entries 37, 38 and
        ' 39, so changing those entries changes the help text too.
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
        ' Choice "4" gets a single Actual line. Every other choice describes both the 365 and 366
        ' options, matching the basis radio buttons read by psubsetRB1text.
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
        ' This follows the same split as the Basis section: choice "4" explains the Excel YIELD
        ' path, and all other choices insert the shared "F02" document text.
        Select Case smUSCchoice
            Case "4"
                stemp = stemp & "Calculated using Excel's YIELD formula.  The system establishes a connection to Excel, fills appropriate cells and returns the formula result." & smFeed
            Case Else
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
    ''' Returns the desired-price panel to its empty state and blanks the convertible date and rate
    ''' boxes. A later pfuntesttextboxes then passes blank values to
    ''' ModfunFASBConvertibleBondsTestField3738.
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
    ''' Maps the basis radio buttons to ddaysinyear: RB1 gives 360, otherwise RB6 gives 365,
    ''' otherwise 366. BtnDisplay_Click calls this first and stores the result in samRecord(21).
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
    ''' Sets dpaymentsperyear, which psubPrintListView prints in its header. RB3 gives 4 and RB5
    ''' gives 1; RB4, or none of RB3 to RB5 checked, gives 2. The tests run in order, so a later
    ''' checked button would win.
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

    ''' <summary>
    ''' Guarded by LabelF6 like the F6 key, so the graph opens only after a schedule produced enough
    ''' graph entries.
    ''' </summary>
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
        ' A form shown with ShowDialog is not disposed when it closes, hence the explicit Dispose
        ' after the dialog returns.
        Dim form35 As New FormMarketingRTB
        form35.ShowDialog(Me)
        form35.Dispose()

    End Sub

    Private Sub btnf1_Click(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs)
        psubF1()
    End Sub


    ''' <summary>
    ''' Builds the printed schedule in salPage and hands it to qsubPrintDocument. salPage holds
    ''' title lines, the column heading, one line per ListView1 row, and an underline marker after
    ''' the title rows. salPage is replaced with an empty list afterwards, so the next print or copy
    ''' starts fresh.
    ''' </summary>
    Private Sub psubPrintListView()

        Me.Cursor = Cursors.WaitCursor

        Call qsubDoing(True, "Preparing")

        salPage = New ArrayList
        salPage.Add(cmLineOne)
        Dim s As String = ""
        Try
            ' Only the text before the first hyphen in the screen name becomes the page title; for
            ' example, "Abc - Def" gives "Abc ". If the split throws, the full name is used.
            Dim sarr As String() = Split(modfunUSCname(smUSCchoice), "-", -1, CompareMethod.Text)
            s = sarr(0)
        Catch
            s = modfunUSCname(smUSCchoice)
        End Try
        salPage.Add(s & cmPageNumber)
        ' dterm is the same variable that pfuntesttextboxes sets as dTerm, because Visual Basic
        ' names are case-insensitive. The header therefore shows the term from the last successful
        ' update.
        salPage.Add("Payments per year=" & dpaymentsperyear & "  Term=" & dterm)


        Try
            ' RF and RD each have eight slots, one format code and one cell text per printed
            ' column. modfunListViewJoin consumes them, and the column loops below index them from
            ' zero.
            ReDim modListView.RF(7), modListView.RD(7)
            modListView.RF(0) = "L12"
            modListView.RF(1) = "R17"
            modListView.RF(2) = "R17"
            modListView.RF(3) = "R16"
            modListView.RF(4) = "R18"
            modListView.RF(5) = "R18"
            modListView.RF(6) = "R16"
            modListView.RF(7) = "R18"

            ' The loop stops at Count - 2, so the last ListView1 column is never printed, and the
            ' printed columns must fit the eight RD slots.
            For iCol As Integer = 0 To ListView1.Columns.Count - 2
                modListView.RD(iCol) = Trim(ListView1.Columns.Item(iCol).Text)
            Next

            salPage.Add(modfunListViewJoin("N"))

            ' The underline goes after row 0, or after row 1 when bIWasCalledByImport or
            ' bDisplayTheirLoanID is set, so those rows print inside the title block.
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
                    ' imTitleLines is the entry count through the underline plus one. Three header
                    ' lines, the column line, row 0 and the underline make six entries, so it
                    ' becomes 7, or 8 when iRow is 1. With no rows it keeps its earlier value.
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
            ' Any failure while building or printing is reported in one dialog with the exception
            ' text, and the cleanup below still runs.
            qsubOK(Err.Description & smFeed & smFeed & ex.ToString & smFeed & qfunPadForBiggerMsgBox(100), "An error occurred")
        End Try

        salPage = New System.Collections.ArrayList

        Call qsubDoing(False, "")
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Asks for the copy layout and builds the rows with the regular or switched copy routine. It
    ''' writes them to smUSCcopyfile, loads the clipboard from that file, then reports the row count
    ''' and path. Cancel skips all of it.
    ''' </summary>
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
        ' The dialog offers Yes, No and Cancel, with Yes as default. Only "C" cancels, and any
        ' answer other than "Y" takes the switched layout.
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

            ' bLVwasCopied is set only for more than 30 rows; exactly 30 rows leaves it False.
            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True
            Else
                bLVwasCopied = False
            End If
            Try
                modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)
                ' The clipboard is filled from the saved file, so the file must be written first.
                ' A failure in either step goes to the error dialog.
                qsubSetDataObjectFromAFile(smUSCcopyfile)
                ' The first salPage line is not counted as a row, so 25 lines report "24 rows were
                ' copied".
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

        ' Reset on every path, Cancel included, so copied rows do not linger in the shared page
        ' list.
        salPage = New ArrayList
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Resets the shared graph settings and opens FormGraphInput. ModListView.alGraph and its
    ''' highlight index are copied before the dialog and put back afterwards, so whatever the dialog
    ''' does to them is not kept for this screen.
    ''' </summary>
    Private Sub psubf6()
        If LabelF6.Visible = True Then
            ModListView.smCalculateGraphDate = ""
            ModListView.bmGraphRecordsHaveNotBeenCalculated = False
            ModListView.bmGraphDidNegativeAmountsExist = False
            ModListView.imGraphMultipleMonths = 0
            ' AddRange copies the element references into a new list, so replacing alGraph later
            ' leaves this snapshot intact.
            Dim alOldGraph = New ArrayList
            alOldGraph.AddRange(ModListView.alGraph)
            Dim iOldLVHighlight = ModListView.imGraphInputLV2Highlight
            ' The progress box starts with mode 1 before the dialog. It is called again with mode
            ' 3 in the Finally and then hidden, so it closes whether the dialog returns or throws.
            qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Creating Graph Input", 1, 100)
            psubInitializealProgressBar()
            Dim F As Form = New FormGraphInput
            Try
                F.ShowDialog(Me)
            Catch ex As Exception
                Dim b = ModListView.alGraph.Count
                Dim sMsg = String.Concat(ex.ToString, moddata.smFeed)
                ' A failed dialog hides LabelF6, which turns off both the F6 key and btnf6 until
                ' psubFillListView shows it again.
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
                ' The shared help description and error code are cleared so values left by the
                ' graph dialog are not read as new results by later code.
                moddata.smHelpDescription = ""
                moddata.imError = 0
            End Try
            ' The report width number goes back to 1, and only ListView1 is queued for ModColor's
            ' font sizing.
            ModListView.imRVWidthReportNumber = 1
            ModColor.alModColorChangeFontsForTheseForms = New ArrayList
            ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)
            ModColor.psubModColorSetFontSizes()
            Cursor = Cursors.Default
            qsubMoveCursor(alMoveCursorArray)

        End If
    End Sub

    ''' <summary>
    ''' Saves the inputs to two files: the packed record to smVALRERELPresets and the totals
    ''' settings to sQuarterFile. It then turns off the F5 label and menu item and enables Refresh.
    ''' </summary>
    Private Sub psubSaveInputData()
        '10/29/2007
        'Here is a new save input data routine for new forms

        'first save all 40 fields (actually 30) at once
        'set the values for the samrecord bytes
        psubSetSamRecord()
        Dim alTemp As New ArrayList
        ' modPack is written as the presets file's only line.
        alTemp.Add(modPack)
        modDatasubSaveAnyFileNew(smVALRERELPresets, "Input Data", alTemp, True)

        'second save the input fields that need to be saved in the quarter file - actually after we find out if we should save annual or quarterly data
        alTemp = New ArrayList
        ' The quarter file holds two lines, "T" or "F" for CB1 and then the ending fiscal month;
        ' checked with month 6 gives "T" and "6".
        If CB1.Checked = True Then alTemp.Add("T") Else alTemp.Add("F")
        alTemp.Add(CStr(iEndingFiscalMonth))
        modDatasubSaveAnyFileNew(sQuarterFile, "Input Data", alTemp, True)
        LabelF5.Visible = False
        mMenuF5.Enabled = False
        mMenuRefresh.Enabled = True

    End Sub

    Private Sub psubEscape()
        psubclose()
    End Sub

    Private Sub psubF1()
        '08/03/04
        Me.Cursor = Cursors.WaitCursor
        ' The help string is rebuilt on every F1, so it follows current captions, the current
        ' choice and bmUSCcrossapp.
        ModForm.qsubQuickHelp(pfunRTB1Text)
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub


    Private Sub psubclose()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Par as an absolute value, set by pfuntesttextboxes and shown in the first schedule row.
    ''' </summary>
    Private dprincipal As Double
    ''' <summary>
    ''' Absolute coupon rate, also stored in samRecord(1) to five decimals.
    ''' </summary>
    Private dnoterate As Double
    ''' <summary>
    ''' Par plus the signed cost, the carrying amount the straight-line cells start from.
    ''' </summary>
    Private dadjustedprincipal As Double
    ''' <summary>
    ''' Absolute cost, the premium or discount to amortize.
    ''' </summary>
    Private ddeferral As Double

    ''' <summary>
    ''' "Update Schedule F7": the typed terms are tested and moved into samRecord (the basis the
    ''' radio buttons hold), and the straight-line schedule is filled.
    ''' </summary>
    Private Sub BtnDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDisplay.Click
        ' Runs before the tests so samRecord(21) records the basis now selected; 365 is stored as
        ' "365".
        psubsetRB1text()
        Dim sMsg As String = pfuntesttextboxes()
        ' Any error line stops the update before samRecord(21) or ListView1 change, leaving the
        ' previous schedule on screen.
        If sMsg <> "" Then
            psubdisplayerror(sMsg)
            Exit Sub
        End If
        samRecord(21) = Format(ddaysinyear, "##0")
        psubFillListView()
    End Sub

    ''' <summary>
    ''' As on its twin 041: Par, coupon rate, Begin and Maturity TO dates, the Called/Sale Date and
    ''' the cost (issuance cost negative, acquisition cost positive) are tested and moved into
    ''' samRecord; the cost is the discount (field 4) or premium (field 5). Returns the error lines,
    ''' "" when all pass.
    ''' </summary>
    Private Function pfuntesttextboxes() As String
        Dim sMsg As String = ""
        Try
            ' CDbl throws on text that is not a number, and the Catch adds a line; Math.Abs turns
            ' "-1000" into 1000. Errors accumulate, so one update can report several fields at
            ' once.
            dprincipal = Math.Abs(CDbl(TboxPrincipal.Text))
            ' For example, 1234567.5 is stored as "1,234,567.50".
            samRecord(2) = Format(dprincipal, "#,##0.00")
        Catch
            sMsg &= "Invalid Par: " & TboxPrincipal.Text & smFeed
        End Try
        Try
            dnoterate = Math.Abs(CDbl(TboxRate.Text))
            ' For example, 6.375 is stored as "6.37500".
            samRecord(1) = Format(dnoterate, "#0.00000")
        Catch
            sMsg &= "Invalid Rate: " & TboxRate.Text & smFeed
        End Try
        ' Begin goes to samRecord(3) and the TO date to samRecord(22).
        sMsg &= pfunTestDate(TboxTerm, 3, "Invalid Purchase date: ") & pfunTestDate(TboxIncome, 22, "Invalid TO date: ")
        If sMsg = "" Then
            ' Checked only when both dates parsed. The test is strict, so equal Begin and TO dates
            ' pass on to the term calculation.
            If modDateYYYY(samRecord(3)) > modDateYYYY(samRecord(22)) Then
                sMsg &= "TO date must be greater than Begin date." & smFeed & "   " & ShowAnyDate(samRecord(3)) & " TO " & ShowAnyDate(samRecord(22)) & smFeed & pfunModdocVALREREL("S71")
            Else
                ' The term is modCalcTime from Begin to TO with mode 1, plus one.
                dTerm = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(22), True), 1) + 1
            End If
        End If
        ' Cleared on every update so a call date erased from the box does not survive from the
        ' last run.
        samRecord(31) = ""
        ' The Called/Sale Date is tested only when everything so far passed and the box is not
        ' blank. It must fall after Begin and not after Maturity. With Begin 01/01/2020 and
        ' Maturity 12/31/2025, 12/31/2025 passes and 01/01/2020 fails.
        If sMsg = "" AndAlso Trim(TBoxCallDate.Text) <> "" Then
            sMsg = pfunTestDate(TBoxCallDate, 31, "Invalid Called/Sale Date: ")
            If sMsg = "" AndAlso modDateYYYY(samRecord(31)) > modDateYYYY(samRecord(22)) Then sMsg &= "Invalid Called/Sale Date: Must be earlier than Maturity date." & smFeed
            If sMsg = "" AndAlso modDateYYYY(samRecord(31)) <= modDateYYYY(samRecord(3)) Then sMsg &= "Invalid Called/Sale Date: Must be later than Begin date." & smFeed
        End If
        Dim dCost As Double = 0
        Try
            ' The cost keeps its sign: negative means issuance cost (a discount) and positive
            ' means acquisition cost (a premium). A blank box means zero.
            If Trim(TboxPayment.Text) <> "" Then dCost = CDbl(TboxPayment.Text)
        Catch
            sMsg &= "Invalid Issue Cost: " & TboxPayment.Text & smFeed
        End Try
        ' The convertible date and rate are checked last, against the coupon in samRecord(1), and
        ' their result becomes the message.
        If sMsg = "" Then sMsg = ModfunFASBConvertibleBondsTestField3738(Trim(TBoxConvertibleDate.Text), Trim(TBoxConvertibleRate.Text), samRecord(1))
        If sMsg = "" Then
            ' With Par 100000 and cost -1234.50, adjusted is 98,765.50, field 4 is "1,234.50",
            ' field 5 is "0.00" and the deferral is 1,234.50. With cost 500, adjusted is
            ' 100,500.00, field 4 is "0.00" and field 5 is "500.00".
            dadjustedprincipal = dprincipal + dCost
            samRecord(27) = Format(dadjustedprincipal, "#,##0.00")
            samRecord(29) = samRecord(27)
            samRecord(4) = Format(Math.Max(-dCost, 0), "#,##0.00")
            samRecord(5) = Format(Math.Max(dCost, 0), "#,##0.00")
            ' dincome and dexpense are read back from the formatted text, so they hold the
            ' two-decimal stored values; psubFillListView compares them to choose the sign.
            dincome = CDbl(samRecord(4))
            dexpense = CDbl(samRecord(5))
            ddeferral = Math.Abs(dCost)
            samRecord(8) = Format(ddeferral, "#,##0.00")
        End If
        Return sMsg
    End Function

    ' The date typed in tb, tested and stored in samRecord(iField) as MM/DD/YYYY; the error line.
    Private Function pfunTestDate(ByVal tb As TextBox, ByVal iField As Integer, ByVal sError As String) As String
        samRecord(iField) = modTestDate(tb.Text)
        ' The code is kept before imError is reset, so the message uses it and the next call
        ' starts at zero.
        Dim iCode As Integer = imError
        If imError <> 0 Then
            imError = 0
            Return sError & tb.Text & smFeed & "   " & modErrorMessage(iCode) & smFeed
        End If
        ' Only a valid date is converted to MM/DD/YYYY; on failure the field keeps what
        ' modTestDate returned.
        samRecord(iField) = ChangeToMDY(samRecord(iField))
        Return ""
    End Function

    Private Sub psubdisplayerror(ByVal serror As String)
        ' An empty message still shows a dialog, with a generic text.
        If serror = "" Then serror = "A result could not be obtained based on the Input data."
        qfunMsgBox(serror, "Error", "O", "O", "")
    End Sub

    ''' <summary>
    ''' The keys the screen's labels name: F1 help, F2 print, F3 copy, F4 or Escape close, F5 save
    ''' input, F6 graph, F7 update. A click on an F label is its key.
    ''' </summary>
    Private Sub FormVALREREL42_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        ' F2, F3 and F5 act only while their labels are visible, and F6 checks LabelF6 inside
        ' psubf6. F1, F4, Escape and F7 always act.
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
        ' Mid from the sixth character turns the label name into a key name: "LabelF3" gives "F3",
        ' which Enum.Parse makes Keys.F3. Only the left button counts, and the key handler's
        ' visibility rules still apply.
        If e.Button = MouseButtons.Left Then FormVALREREL42_KeyDown(sender, New KeyEventArgs(CType([Enum].Parse(GetType(Keys), Mid(CType(sender, Label).Name, 6)), Keys)))
    End Sub

    ''' <summary>
    ''' Fills ListView1 with the straight-line schedule of the bond in samRecord carried at Par less
    ''' issuance cost or plus acquisition cost, under the screen's headings: B = C plus or minus D,
    ''' C = Par * Coupon for the month's days, D the month's even share of the cost by days,
    ''' E = Par, F = prior F - D, G = Par minus or plus F; quarter and annual totals when CB1 asks.
    ''' </summary>
    Private Sub psubFillListView()
        Cursor = Cursors.WaitCursor
        ' Rows are added between BeginUpdate and EndUpdate, so the list redraws once.
        ModInvokeListViewBeginUpdate(ListView1)
        qsubDoing(True, "Calculating")
        psubSetLV1ColumnNames()
        imGraphInputLV2Highlight = 4
        Dim iSign As Integer = 1
        ' iSign is -1 only when the premium exceeds the discount, which means a positive cost; a
        ' negative or zero cost keeps 1. Cost 500 gives dexpense 500 against dincome 0, so the
        ' sign is -1.
        If dexpense > dincome Then iSign = -1
        Dim alCells As ArrayList = modfunFASBBondStraightLineCells(dadjustedprincipal, dprincipal, iSign)
        ' The opening row has three blank cells followed by Par, the deferral and the adjusted
        ' principal. bShowQuarterlyTotals is passed for both totals arguments.
        modsubFASBBondFillSchedule(ListView1, {" ", " ", " ", Format(dprincipal, "#,##0.00"), Format(ddeferral, "#,##0.00"), Format(dadjustedprincipal, "#,##0.00")}, alCells, 3, iEndingFiscalMonth, bShowQuarterlyTotals, bShowQuarterlyTotals)
        ModInvokeListViewEndUpdate(ListView1)
        qsubDoing(False, "")
        Cursor = Cursors.Default
        ' Print and copy are offered only when cells were produced, and the graph only when
        ' alGraph holds more than two entries. Each menu item follows its label.
        LabelF2.Visible = alCells.Count > 0
        LabelF3.Visible = LabelF2.Visible
        LabelF6.Visible = alGraph.Count > 2
        mMenuF2.Enabled = LabelF2.Visible
        mMenuF3.Enabled = LabelF2.Visible
        mmenuF6.Enabled = LabelF6.Visible
    End Sub

End Class
