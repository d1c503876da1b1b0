' Gives the calculator screen its keyboard and menu actions: closing, quick help, printing and
' copying the amortization schedule in ListView1, saving the inputs, and opening the graph input
' form. Printing and copying both build the shared salPage line list, hand it to the print or save
' helpers, and then clear it, except that printing keeps it while a PDF is being built.
' pfunRTB1Text builds the help text from the screen's own captions and the saFName field names, so
' the help follows their current text. The help, print, copy and graph actions end by setting the
' cursor back to default and calling qsubMoveCursor with alMoveCursorArray.
Partial Class FormVALREREL01Trinity

    Private Sub psubdisplayerror(ByVal serror As String)
        ' An empty message is replaced by a generic one, so the error box never shows a blank
        ' text.
        If serror = "" Then serror = "A result could not be obtained based on the Input data."
        qfunMsgBox(serror, "Error", "O", "O", "")
    End Sub

    Private Sub psubEscape()
        ' Escape goes through psubclose, the same Me.Close path used for any other close of this
        ' screen.
        psubclose()
    End Sub

    Private Sub psubF1()
        '08/03/04
        Me.Cursor = Cursors.WaitCursor
        ' The help text is rebuilt on each F1 press, so it reflects the current button and label
        ' captions and the current smUSCchoice.
        ModForm.qsubQuickHelp(pfunRTB1Text)
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub psubPrintListView()

        Me.Cursor = Cursors.WaitCursor

        Call qsubDoing(True, "Preparing")

        ' salPage is the shared list of output lines; it starts with cmLineOne, a title line and a
        ' payments and term line, which come before the column headings.
        salPage = New ArrayList
        salPage.Add(cmLineOne)
        Dim s As String = ""
        Try
            ' The title keeps only the part of the calculator name before the first hyphen. Split
            ' always returns at least one element, and the catch falls back to the whole name.
            Dim sarr As String() = Split(modfunUSCname(smUSCchoice), "-", -1, CompareMethod.Text)
            s = sarr(0)
        Catch
            s = modfunUSCname(smUSCchoice)
        End Try
        salPage.Add(s & cmPageNumber)
        salPage.Add("Payments per year=" & dpaymentsperyear & "  Term=" & dterm)


        Try
            ' RF and RD are sized to eight slots, index 0 to 7. RF gets one fixed format code per
            ' column, and RD is refilled with each line's texts before every modfunListViewJoin
            ' call.
            ReDim modListView.RF(7), modListView.RD(7)
            modListView.RF(0) = "L12"
            modListView.RF(1) = "R17"
            modListView.RF(2) = "R17"
            modListView.RF(3) = "R16"
            modListView.RF(4) = "R18"
            modListView.RF(5) = "R18"
            modListView.RF(6) = "R16"
            modListView.RF(7) = "R18"

            ' The loop stops at Count - 2, so the last column never goes into RD. With more than
            ' nine columns RD would be indexed past 7, and the error would land in the catch
            ' below.
            For iCol As Integer = 0 To ListView1.Columns.Count - 2
                modListView.RD(iCol) = Trim(ListView1.Columns.Item(iCol).Text)
            Next

            salPage.Add(modfunListViewJoin("N"))

            ' iRow picks the data line that the underline follows: normally the first line, or the
            ' second when the form was called by import or shows their loan ID.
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
                    ' imTitleLines is the line count up to and including the underline, plus one.
                    ' Example: three header lines, the column headings and the first data line
                    ' make 5, the underline makes 6, so imTitleLines is 7.
                    imTitleLines = salPage.Count + 1
                End If
            Next

            Dim bOld As Boolean = bmReportPrinter
            ' The report printer flag is off only for this print, and the old value is restored
            ' afterwards, even when printing fails.
            bmReportPrinter = False
            Try
                ' While bDoingPDF is set, nothing is sent to the printer.
                If bDoingPDF = False Then qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
            Finally
                bmReportPrinter = bOld
            End Try

        Catch ex As Exception
            ' Any failure while building or printing is shown with both Err.Description and the
            ' full exception text.
            qsubOK(Err.Description & smFeed & smFeed & ex.ToString & smFeed & qfunPadForBiggerMsgBox(100), "An error occurred")
        End Try

        ' When building a PDF, nothing is printed and salPage is kept for the PDF step.
        If bDoingPDF = False Then salPage = New System.Collections.ArrayList

        Call qsubDoing(False, "")
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub psubSaveInputData()
        ' psubSetSamRecord runs before modPack is placed in the list to be saved.
        psubSetSamRecord()

        Dim lArr As New ArrayList
        lArr.Add(modPack)

        ' The saved input is a one-item list holding modPack, written to the smVALRERELPresets
        ' file under "Input Data".
        Call modDatasubSaveAnyFileNew(smVALRERELPresets, "Input Data", lArr, True)
        ' After a save, the F5 prompt is hidden and its menu item disabled, and Refresh becomes
        ' available.
        LabelF5.Visible = False
        mMenuF5.Enabled = False
        mMenuRefresh.Enabled = True

    End Sub

    Private Sub psubf6()
        ' The graph action runs only while LabelF6 is shown. An error from the graph form hides
        ' the label, so later F6 presses do nothing.
        If LabelF6.Visible = True Then
            ' The graph state in ModListView is reset before the graph form opens. alGraph and the
            ' LV2 highlight are copied aside so they can be put back afterwards.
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
                ' F is always disposed and the progress box hidden in the Finally block, even when
                ' ShowDialog throws.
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
                    ' alGraph and the highlight index are restored from the copies taken before
                    ' the dialog, so whatever the graph form left in them is replaced; if the
                    ' restore fails, LabelF6 is hidden.
                    ModListView.alGraph = New ArrayList
                    ModListView.alGraph.AddRange(alOldGraph)
                    ModListView.imGraphInputLV2Highlight = iOldLVHighlight
                Catch
                    LabelF6.Visible = False
                End Try 'if cancel is pressed on Graph form, this fails
                moddata.smHelpDescription = ""
                moddata.imError = 0
            End Try
            ' After the graph form closes, the report width number and ListView1's font sizes are
            ' set again through ModColor.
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

        Dim sMsg As String = "The schedule can be copied in its current format or columns and rows can be switched."
        sMsg = sMsg & smFeed

        sMsg = sMsg & "Yes = Current format" & smFeed
        sMsg = sMsg & "No  = Switch columns and rows" & smFeed
        sMsg = sMsg & smFeed
        ' The reply is "Y" for the current layout or "N" for switched rows and columns. "C" ends
        ' the copy without doing anything except clearing salPage.
        Dim sChoice As String = qfunMsgBox(sMsg, "Output format?", "YNC", "Y", "")

        Me.Refresh()

        If sChoice <> "C" Then
            Call qsubDoing(True, "Copying schedule")

            Me.Cursor = Cursors.WaitCursor

            salPage = New ArrayList
            If sChoice = "Y" Then
                salPage = modfunListViewCopyRegular(ListView1, False)
            Else
                ' The switched layout is built by modfunListViewCopySwitch, with 5 as its second
                ' argument.
                salPage = modfunListViewCopySwitch(ListView1, 5, False)

            End If
            ' bLVwasCopied is set only when the schedule has more than 30 lines; exactly 30 lines
            ' leaves it False.
            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True
            Else
                bLVwasCopied = False
            End If

            Try
                ' The rows are written to smUSCcopyfile first, and the clipboard is then filled
                ' from that file. A save failure therefore skips the clipboard step and goes to
                ' the catch.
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

        ' salPage is cleared on every path, including Cancel.
        salPage = New System.Collections.ArrayList
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds the F1 help text line by line with cmBold and cmGreen markers. Captions come from
    ''' BtnDisplay, Label2 and Label4, and field names from saFName(37), (38) and (39), so changing
    ''' any of them changes the help.
    ''' </summary>
    Private Function pfunRTB1Text() As String
        '11/6/2003
        Dim stemp As String = cmBold & cmGreen & "Calculator screen for " & modfunUSCname(smUSCchoice) & smFeed
        If bShortFile Then
            stemp = stemp & "Note:  The demo allows all input values to be changed except par." & smFeed
            stemp = stemp & smFeed
        End If
        ' When the data came from the input data screen, the help names the record by
        ' samRecord(30) and tells the user to modify values rather than enter them.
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
        stemp = stemp & pfunModDocUSCYY()
        stemp = stemp & smFeed
        stemp = stemp & "Maturity Date" & smFeed
        stemp = stemp & "     Interest and Effective Rate are calculated TO, not through, this date." & smFeed
        stemp = stemp & "     A Maturity Date of the 1st causes deferral recognition to finish as of the previous month." & smFeed
        stemp = stemp & "A Called/Sale Date will override Maturity Date." & smFeed
        stemp = stemp & "     Any remaining premium or discount balance as of the Called/Sale Date will be recognized in full." & smFeed
        stemp = stemp & pfunModDocUSCYY()
        stemp = stemp & smFeed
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
        ' Choice "4" gets a single Actual basis line; every other choice lists both the 365 and
        ' 366 bases.
        Select Case smUSCchoice 'special case of the Actual button for Excel Yield
            Case "4"
                stemp = stemp & "     Actual = 365 or 366 actual year days." & smFeed
            Case Else
                stemp = stemp & "     365 = all years have 365 days, no leap day." & smFeed
                stemp = stemp & "     366 = actual days.  366 in a leap year, otherwise 365." & smFeed
                stemp = stemp & "     Note:  Annual results for 365 and 366 will typically agree.  However, if a rate change occurs during a leap year, the two will produce different results for the balance of the year due to the denominator remaining at 365 or 366 (even though February 29th has passed, the balance of a leap year is still calculated on a 366 day basis)." & smFeed
        End Select
        stemp = stemp & smFeed
        '11/6/2003
        stemp = stemp & cmBold & "Column F:  Interest at " & saFName(39) & smFeed '7/29/2009
        stemp = stemp & "If there is no " & saFName(38) & ", then " & saFName(39) & " is the Coupon rate." & smFeed '7/29/2009
        stemp = stemp & "     When " & saFName(38) & " is present, the system calculates a " & saFName(39) & ".  For more about how this rate is calculated, see the next section on Effective Rate." & smFeed
        stemp = stemp & smFeed
        stemp = stemp & cmBold & "Effective Rate" & smFeed
        stemp = stemp & "     Uses Par, Premium or Discount and Column F " & saFName(39) & " over term" & smFeed
        ' Choice "4" describes the Excel YIELD method; every other choice takes its Effective Rate
        ' text from PfunModVALRERELDocF("F02").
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



    Private Sub psubclose()
        Me.Close()
    End Sub











End Class
