' Builds quarterly and annual total rows for the schedule ListView, prints or copies that
' ListView, saves the form's inputs, opens the graph input dialog and moves textbox values into
' working fields. psubQuarterlyTotals compares each row date with sPriorDate, the date of the last
' total row it wrote, and rewrites that field, so its calls depend on the order of the rows.
' psubPrintListView and psubCopyListView both fill the shared salPage list, using the RF format
' codes and RD cell texts for each line, and both reset salPage when done. psubSaveInputData and
' pfunMoveTextToVariables move data between controls, samRecord and the saved files, and
' pfunRTB1Text builds the formatted help text that describes those inputs.
Partial Public Class FormVALREREL83
    Inherits MasterForm
    ''' <summary>
    ''' Receives the print lines instead of printing when bDoingPDF is True; psubPrintListView only
    ''' appends to it here.
    ''' </summary>
    Private SalPageTwo As ArrayList
    Private bDoingPDF As Boolean
    ''' <summary>
    ''' Reset on every psubQuarterlyTotals call and set True only when an annual total row is
    ''' written.
    ''' </summary>
    Private bAnnualTotalsWentToZero As Boolean
    Private scol1 As String
    ''' <summary>
    ''' scol1 and scol5 to scol7 supply the text cells of each quarter total row, apart from its
    ''' dollar columns.
    ''' </summary>
    Private scol5 As String
    Private scol6 As String
    Private scol7 As String
    ''' <summary>
    ''' Row date of the last quarter-end total row written; compared with the next row date by year
    ''' and month to detect a skipped boundary.
    ''' </summary>
    Private sPriorDate As String
    ''' <summary>
    ''' Set by psubCopyListView only when the copied ListView has more than 30 items.
    ''' </summary>
    Private bLVwasCopied As Boolean
    ''' <summary>
    ''' Fallback for dEIR when TboxEIRC does not parse.
    ''' </summary>
    Private dnoterate As Double
    Private dEIR As Double
    ''' <summary>
    ''' Zero when TBoxOverride is blank or does not parse.
    ''' </summary>
    Private dEIRoverride As Double

    Friend WithEvents LabelPrincipal As Label
    Friend WithEvents LabelRate As Label
    Friend WithEvents LabelPayment As Label
    Friend WithEvents LabelTerm As Label
    Friend WithEvents LabelIncome As Label
    Friend WithEvents BtnDisplay As Button
    Friend WithEvents Label2 As Label

    ''' <summary>
    ''' Returns True only when total rows were considered for this date, and False when there is
    ''' nothing to add. Example: if sPriorMonth is "12/31/2023", iPriorMonth is 12 and the annual
    ''' row is labeled "2023 Annual Total" with DA2 to DA4 as its values. Only DQ2 to DQ4 and DA2 to
    ''' DA4 reach the ListView.
    ''' </summary>
    Private Function psubQuarterlyTotals(ByVal sDate As String, ByVal bQuarterlyIsActive As Boolean, ByVal MyLV As ListView, ByVal bIsLVdone As Boolean, ByVal iFiscalMonth As Integer, ByVal sThisMonth As String, ByVal DQ1 As Decimal, ByVal DQ2 As Decimal, ByVal DQ3 As Decimal, ByVal DQ4 As Decimal, ByVal DQ5 As Decimal, ByVal DA1 As Decimal, ByVal DA2 As Decimal, ByVal DA3 As Decimal, ByVal DA4 As Decimal, ByVal DA5 As Decimal) As Boolean
        'assume $ total of deferral beginning balances is the only Column1 data
        'for Fixed older Leases set bQuarterlyIsActive to True with or without bShowQuarterlyTotals True
        bQuarterlyIsActive = True
        'quarterly files newer than the annual and later fixed Leases only show annual totals
        bAnnualTotalsWentToZero = False 'initialize at start of each new Lease
        If bQuarterlyIsActive = False And bShowAnnualTotals = False Then
            Return False
        ElseIf iFiscalMonth < 1 Or iFiscalMonth > 12 Then
            Return False
        ElseIf DQ1 = 0 And DQ2 = 0 And DQ3 = 0 Then
            Return False
        End If
        'bShowQuarterlyTotals indicates if the item needs to add Quarterly Total because the quarter would show a change
        Dim bQuarterEnd As Boolean = False
        ' Reads the two characters at positions 3-4 of sDate. A value of 1 marks a quarter end
        ' below.
        Dim iDateMonth As Integer = CInt(sDate.Substring(3, 2))
        Dim bCalledByLV1 As Boolean = True
        Dim sRowDate As String = sDate
        ' When the value is past 1 but the year and month differ from those of the last total row,
        ' the boundary was skipped. The earlier sPriorDate is then used as the quarter-end date,
        ' and no step back of one period is taken.
        If iDateMonth > 1 AndAlso moddata.modDateYYMM(sDate) <> moddata.modDateYYMM(sPriorDate) Then 'right month but year(s) changed
            bCalledByLV1 = False
            iDateMonth = 1
            sDate = sPriorDate
        End If
        If iDateMonth = 1 Then
            bQuarterEnd = True
            ' Forces the quarter total row, but only on this path. When the ListView is finished
            ' without reaching a boundary, the row depends on the value bShowQuarterlyTotals
            ' already holds.
            bShowQuarterlyTotals = True
        End If
        Dim sPriorMonth As String = sDate
        If bIsLVdone = False Then
            If bCalledByLV1 Then
                ' While rows are still being added, the total belongs to the period before the row
                ' date, so the date is moved back by -1 through modAddTime and then normalized to
                ' month/day/year text.
                sPriorMonth = moddata.ChangeDateToMDY(moddata.modAddTime(moddata.modGetDate(sDate, True), -1, 3))
            End If
        End If
        ' Assumes sPriorMonth is MM/DD/YYYY text: characters 0-1 are the month and characters 6-9
        ' the year.
        Dim iPriorMonth As Integer = CInt(sPriorMonth.Substring(0, 2))
        Dim sAnnualLabel As String = ""
        'for now only one fiscal year
        iFiscalMonth = 12
        If iFiscalMonth = 12 Then
            sAnnualLabel = sPriorMonth.Substring(6, 4) & " "
        End If
        sAnnualLabel = sAnnualLabel & "Annual Total"
        'add month, only if quarterly
        Dim sMonth As String = ""
        If bQuarterEnd = False Then
            ' Once the ListView is finished, a final partial quarter is closed out, labeled by the
            ' month of sDate itself.
            If bIsLVdone = True Then
                'LV is done, yet Quarter not reached month = 1
                bQuarterEnd = True
                sMonth = moddata.modFunGetAlphaFullMonth(sDate)
                sMonth = sMonth & ", " & sDate.Substring(6, 4)
            End If
        Else
            sMonth = moddata.modFunGetAlphaFullMonth(sPriorMonth)
            sMonth = sMonth & ", " & sPriorMonth.Substring(6, 4)
        End If
        If bQuarterEnd = False Then
            Return False
        Else
            'This is what is actually used on a screen
            sPriorDate = sRowDate
            ' With CB1 checked, the quarter row's second cell is left blank.
            If CB1.Checked Then scol1 = ""
            Dim LVI As New ListViewItem("")
            If bShowQuarterlyTotals = True Then
                sMonth &= " Total"
                LVI = New ListViewItem(sMonth)
                With LVI
                    .UseItemStyleForSubItems = False
                    .SubItems.Add(scol1)
                    .SubItems.Add(Format(DQ2, "#,##0.00"))
                    .SubItems.Add(Format(DQ3, "#,##0.00"))
                    .SubItems.Add(Format(DQ4, "#,##0.00"))
                    .SubItems.Add(scol5)
                    .SubItems.Add(scol6)
                    .SubItems.Add(scol7)
                End With
                ' Only the first five cells take the quarter color. UseItemStyleForSubItems =
                ' False is what lets per-cell BackColor show.
                LVI.SubItems(0).BackColor = ModColor.ModColorST1
                LVI.SubItems(1).BackColor = ModColor.ModColorST1
                LVI.SubItems(2).BackColor = ModColor.ModColorST1
                LVI.SubItems(3).BackColor = ModColor.ModColorST1
                LVI.SubItems(4).BackColor = ModColor.ModColorST1
                ' Adds the row through a delegate helper, which allows this to run while the list
                ' is filled from another thread.
                ModInvokeDelegates.ModInvokeListViewAddItem(MyLV, LVI)
            End If
            ' Writes a year-end row after a period whose month matches the fiscal month, or when
            ' the ListView is finished.
            If iPriorMonth = iFiscalMonth Or bIsLVdone = True Then
                Dim sAnnTotal As String = ""
                If iFiscalMonth = 12 Then
                    sAnnTotal = sPriorMonth.Substring(6, 4) & " Annual Total"
                Else
                    sAnnTotal = moddata.modFunGetAlphaMonth(sPriorMonth) & " " & sPriorMonth.Substring(6, 4) & " Annual Total"
                End If
                LVI = New ListViewItem(sAnnTotal)
                With LVI
                    .UseItemStyleForSubItems = False
                    .SubItems.Add("")
                    .SubItems.Add(Format(DA2, "#,##0.00"))
                    .SubItems.Add(Format(DA3, "#,##0.00"))
                    .SubItems.Add(Format(DA4, "#,##0.00"))
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                End With
                bAnnualTotalsWentToZero = True 'now Quarterly Leases can stop showing only Annual Totals until Fixed Lease done
                ' All eight cells take the annual color, unlike the quarter row's five.
                LVI.SubItems(0).BackColor = ModColor.ModColorST2
                LVI.SubItems(1).BackColor = ModColor.ModColorST2
                LVI.SubItems(2).BackColor = ModColor.ModColorST2
                LVI.SubItems(3).BackColor = ModColor.ModColorST2
                LVI.SubItems(4).BackColor = ModColor.ModColorST2
                LVI.SubItems(5).BackColor = ModColor.ModColorST2
                LVI.SubItems(6).BackColor = ModColor.ModColorST2
                LVI.SubItems(7).BackColor = ModColor.ModColorST2
                ModInvokeDelegates.ModInvokeListViewAddItem(MyLV, LVI)
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Does nothing unless LabelF6 is showing. Any exception from the dialog hides LabelF6, which
    ''' disables later calls.
    ''' </summary>
    Private Sub psubf6()
        If LabelF6.Visible = False Then Exit Sub
        smCalculateGraphDate = ""
        bmGraphRecordsHaveNotBeenCalculated = False
        bmGraphDidNegativeAmountsExist = False
        ' Clears the graph calculation state so the dialog starts from scratch.
        imGraphMultipleMonths = 0
        'If SV variables were changed, a recalculation of SV variables is done while only those most recent values are used for graphing.
        Dim alGraphSave As New ArrayList
        ' The dialog may replace alGraph and the highlight index. Copies are kept so the
        ' schedule's own graph list can be restored afterwards.
        alGraphSave.AddRange(alGraph) : Dim iHighlightSave As Integer = imGraphInputLV2Highlight
        Call qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Creating Graph Input", 1, 100)
        psubInitializealProgressBar()
        Dim objGraphInput As Form = New FormGraphInput
        Try
            objGraphInput.ShowDialog(Me)
        Catch ex As Exception
            Dim iCount As Integer = ModListView.alGraph.Count
            Dim strMsg As String = ex.ToString & smFeed
            LabelF6.Visible = False
        Finally
            objGraphInput.Dispose()
            Call qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100)
            qBoxGraph.Visible = False
            Try
                ' Restores into a new ArrayList rather than the list the dialog used, so later
                ' changes made through the dialog's reference do not reach the saved data.
                alGraph = New ArrayList
                alGraph.AddRange(alGraphSave)
                imGraphInputLV2Highlight = iHighlightSave
            Catch ex As Exception
                LabelF6.Visible = False
            End Try
            smHelpDescription = ""
            imError = 0
        End Try
        ' Reapplies font sizing to ListView1 only, because the dialog changed the shared
        ' report-width and font-form settings.
        imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        Me.Cursor = Cursors.Default
        Me.qsubMoveCursor(alMoveCursorArray)
    End Sub
    ''' <summary>
    ''' Hides the desired-price panel and clears every related input, so values from an earlier
    ''' entry do not carry over.
    ''' </summary>
    Private Sub psubSetDesiredBlank()
        'private sub because it is only used here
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
    ''' Writes three title lines, three lines of input labels and values, an underlined header row
    ''' and one line per ListView row into salPage. It then prints salPage, or appends it to
    ''' SalPageTwo when bDoingPDF is True. Errors are shown in a message box, and cursor and status
    ''' are restored either way.
    ''' </summary>
    Private Sub psubPrintListView()
        Me.Cursor = Cursors.WaitCursor
        Call qsubDoing(True, "Preparing")
        salPage = New ArrayList
        salPage.Add(cmLineOne)
        salPage.Add(ModDocVALREREL.modfunUSCname(smUSCchoice) & cmPageNumber)
        salPage.Add("From " & TboxTerm.Text & " TO " & TboxIncome.Text)
        Try
            ' RF holds one format code per column and RD the cell texts. Each modfunListViewJoin
            ' call turns them into one page line, so both arrays need eight slots to match the
            ' ListView's eight columns.
            ReDim RF(7)
            ReDim RD(7)
            RF(0) = "L25"
            RF(1) = "L25"
            RF(2) = "L25"
            RF(3) = "L25"
            RF(4) = "L5"
            RF(5) = "L5"
            RF(6) = "L5"
            RF(7) = "L15"
            Dim iRowPt As Integer = 1
            Dim IRectPt As Integer
            For IRectPt = 0 To 7
                RD(IRectPt) = ""
            Next IRectPt
            ' Produces three lines: principal, rate and payment; then term and income; then a
            ' blank line. In the first line RD(3) keeps the empty text it was given above.
            For iReportColumn = 1 To 3
                Select Case iReportColumn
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
                salPage.Add(modfunListViewJoin("N"))
            Next iReportColumn
            ' Switches to the column layout of the schedule rows before the header and data lines
            ' are joined.
            RF(0) = "L14" : RF(1) = "R17" : RF(2) = "R17" : RF(3) = "R16" : RF(4) = "R17" : RF(5) = "R17" : RF(6) = "R16" : RF(7) = "R18"
            salPage.Add("<Underline>")
            For Col As Integer = 0 To 7
                RD(Col) = Trim(ListView1.Columns(Col).Text)
            Next Col
            salPage.Add(modfunListViewJoin("N"))
            Dim iRow As Integer
            Dim ilc As Integer
            For iRow = 0 To (ListView1.Items.Count - 1)
                For ilc = 0 To 7
                    RD(ilc) = Trim(ListView1.Items(iRow).SubItems(ilc).Text)
                Next ilc
                salPage.Add(modfunListViewJoin("N"))
                'the above line can cause a crash even though other outputs have been accomplished already this month 5/17/16
                Try
                    ' Rows whose first cell is not empty and that are either row 1 or colored like
                    ' FColors.LblControl have their column-joined line replaced with one free-form
                    ' line. Captions are added only for non-empty cells, and "Proceeds:" only when
                    ' the first cell contains NEW AMOUNT. Any error here is ignored and the joined
                    ' line is kept.
                    If RD(0) <> "" AndAlso (iRow = 1 Or ListView1.Items(iRow).SubItems(0).BackColor = FColors.LblControl.BackColor) Then
                        Dim sDol As String = "  " : If Trim(RD(7)) <> "" Then sDol = "  Face Value: "
                        Dim sDef As String = "  " : If Trim(RD(6)) <> "" Then sDef = "  Deferral: "
                        Dim sProceeds As String = "       " : If InStr(UCase(RD(0)), "NEW AMOUNT") > 0 Then sProceeds = "       Proceeds: "
                        salPage.RemoveAt(salPage.Count - 1) : salPage.Add(RD(0) & sProceeds & RD(1) & "    " & RD(2) & "   " & RD(3) & "  " & RD(4) & "  " & RD(5) & sDef & RD(6) & sDol & RD(7))
                    End If
                Catch
                End Try
                ' A blank line follows each annual total row, to separate the years on the page.
                If InStr(RD(0), "Annual") > 0 Then salPage.Add("")
            Next iRow
            Try
                If bIWasCalledByReports = True Then
                    ' When called from reports, the first row's first cell is repeated at the end.
                    ' If the ListView is empty, the error is ignored.
                    salPage.Add(ListView1.Items(0).SubItems(0).Text)
                End If
            Catch ex As Exception
            End Try
            imTitleLines = 8 'see modLayout for number of title lines by image/form/report, otherwise use one.
            Dim bmReportPrinterSave As Boolean = bmReportPrinter
            ' Printing runs with bmReportPrinter off. Finally restores the saved value even if
            ' printing throws.
            bmReportPrinter = False
            Try
                If bDoingPDF = False Then
                    Call qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
                Else
                    SalPageTwo.AddRange(salPage)
                End If
            Finally
                bmReportPrinter = bmReportPrinterSave
            End Try
        Catch ex As Exception
            Dim strMsg As String = Err.Description & smFeed : strMsg &= smFeed : strMsg &= ex.ToString & smFeed
            Call qsubOK(strMsg & qfunPadForBiggerMsgBox(100), "An error occurred")
        End Try
        salPage = New ArrayList
        Call qsubDoing(False, "")
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Cancel skips everything except the cursor reset. Otherwise ten label/value lines, joined by
    ''' cmChar, go before the ListView rows. Yes copies the ListView as shown, and No copies it with
    ''' columns and rows switched.
    ''' </summary>
    Private Sub psubCopyListView()
        Me.Cursor = Cursors.WaitCursor
        Dim sMsg As String = "The schedule can be copied in its current format or columns and rows can be switched." & smFeed : sMsg &= smFeed
        sMsg &= "Yes = Current format" & smFeed
        sMsg &= "No  = Switch columns and rows" & smFeed : sMsg &= smFeed
        Dim sAns As String = qfunMsgBox(sMsg, "Output format?", "YNC", "Y", "")
        Call Me.Refresh()
        If sAns <> "C" Then
            Call qsubDoing(True, "Copying schedule")
            Me.Cursor = Cursors.WaitCursor
            salPage = New ArrayList
            ' Resizing and blanking RD clears any cells left over from an earlier print or copy.
            ReDim RF(7) : ReDim RD(7) 'assures that there is the right number of columns
            RF(0) = "L14" : RF(1) = "R17" : RF(2) = "R17" : RF(3) = "R16" : RF(4) = "R17" : RF(5) = "R17" : RF(6) = "R16" : RF(7) = "R18"
            For Col As Integer = 0 To 7
                RD(Col) = ""
            Next Col
            For iRow = 1 To 10
                Select Case iRow
                    Case 1
                        RD(0) = LabelPrincipal.Text : RD(1) = TboxPrincipal.Text
                    Case 2
                        RD(0) = LabelRate.Text : RD(1) = TboxRate.Text
                    Case 3
                        RD(0) = LabelPayment.Text : RD(1) = TboxPayment.Text
                    Case 4
                        RD(0) = LabelTerm.Text : RD(1) = TboxTerm.Text
                    Case 5
                        RD(0) = LabelIncome.Text : RD(1) = TboxIncome.Text
                    Case 6
                        RD(0) = LblNewCallDate.Text : RD(1) = TboxNewCallDate.Text
                    Case 7
                        RD(0) = LblNewCallPrice.Text : RD(1) = TboxNewCallPrice.Text
                    Case 8
                        RD(0) = LabelConvertibleDate.Text : RD(1) = TBoxConvertibleDate.Text
                    Case 9
                        RD(0) = LabelConvertibleRate.Text : RD(1) = TBoxConvertibleRate.Text
                    Case 10
                        RD(0) = LabelCallDate.Text : RD(1) = TBoxCallDate.Text
                End Select
                salPage.Add(RD(0) & cmChar & RD(1))
            Next iRow
            If sAns = "Y" Then
                salPage.AddRange(modfunListViewCopyRegular(ListView1, False))
            Else
                salPage.AddRange(modfunListViewCopySwitch(ListView1, 5, False))
            End If
            ' Recorded for use elsewhere. Lists of 31 items or more count as copied.
            If ListView1.Items.Count > 30 Then bLVwasCopied = True Else bLVwasCopied = False
            Try
                modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)
                ' The clipboard is loaded from the saved file, so a failed save also means nothing
                ' is copied. The error message covers both.
                Call qsubSetDataObjectFromAFile(smUSCcopyfile)
                Dim iCount = salPage.Count
                ' The count includes the ten input lines. For example, 25 ListView lines give "35
                ' rows were copied".
                sMsg = iCount & modfunPlural(iCount, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed : sMsg &= smFeed
                sMsg &= "The same data was also saved in this tab delimited file:" & smFeed
                sMsg &= ModdataFunGetOurFolderPathAndFileName(smUSCcopyfile) & smFeed
                sMsg &= smFeed : sMsg &= smFeed
                Call qsubOK(sMsg & qfunPadForBiggerMsgBox(100), "Copy complete")
            Catch ex As Exception
                Dim strMsg As String = Err.Description & smFeed : strMsg &= smFeed : strMsg &= ex.ToString & smFeed
                Call qsubOK(strMsg & qfunPadForBiggerMsgBox(100), "An error occurred")
            End Try
            Call qsubDoing(False, "")
        End If
        salPage = New ArrayList
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' psubSetSamRecord runs first so that modPack packs the current control values. The second
    ''' file stores one choice letter, with CB1 taking priority over CB2 and F meaning neither, then
    ''' the ending fiscal month.
    ''' </summary>
    Private Sub psubSaveInputData()
        Call psubSetSamRecord()
        Dim salData As New ArrayList
        salData.Add(modPack())
        modDatasubSaveAnyFileNew(smVALRERELPresets, "Input Data", salData, True)
        salData = New ArrayList
        If CB1.Checked Then
            salData.Add("T")
        ElseIf CB2.Checked Then
            salData.Add("A")
        Else
            salData.Add("F")
        End If
        salData.Add(CStr(iEndingFiscalMonth))
        modDatasubSaveAnyFileNew(sQuarterFile, "Input Data", salData, True)
        ' With the data saved, the F5 save prompt and menu are turned off and Refresh is turned
        ' on.
        LabelF5.Visible = False 'this state should only be trigger via an OK Save status message
        mMenuF5.Enabled = False
        mMenuRefresh.Enabled = True
    End Sub
    ''' <summary>
    ''' cmBold and cmGreen are style markers placed before a line. A demo note appears only when
    ''' bShortFile is set, and cross-application use shows the record ID from samRecord(30) instead
    ''' of the entry instruction.
    ''' </summary>
    Private Function pfunRTB1Text() As String
        Dim sString = cmBold & cmGreen & ModDocVALREREL.modfunUSCname(smUSCchoice) & smFeed
        sString &= smFeed
        If bShortFile Then sString &= "Note:  The demo allows all input values to be changed except " & smVALREREL80FaceValue & "." & smFeed : sString &= smFeed
        If bmUSCcrossapp Then
            sString &= "ID " & samRecord(30) & smFeed : sString &= smFeed
        Else
            sString &= "Enter data under the Input column as positive values." & smFeed : sString &= smFeed
        End If
        sString &= cmBold & Trim(BtnDisplay.Text) & smFeed
        sString &= "Click button or press F7 to update the schedule.  View, print and copy the schedule elsewhere, such as to Excel." & smFeed : sString &= smFeed
        sString &= cmBold & Label2.Text & smFeed
        sString &= "Calculated by the software using Input column values." & smFeed : sString &= smFeed
        sString &= cmBold & "Input values" & smFeed
        sString &= cmBold & smVALREREL80FaceValue & smFeed
        sString &= "Initial value of the instrument upon which interest will be calculated." & smFeed : sString &= smFeed
        sString &= cmBold & smVALREREL80BookValue & smFeed
        sString &= "Enter actual $Dollar amount, such as 98,340.00 as " & smVALREREL80FaceValue & " minus income or plus expense." & smFeed : sString &= smFeed
        sString &= cmBold & "Begin Date" & smFeed
        sString &= "The date amortization is to commence.  Amortization includes this day.  Often, Begin Date is the settlement date or closing date." & smFeed
        sString &= ModDocVALREREL.pfunModDocUSCYY() : sString &= smFeed
        sString &= cmBold & "Maturity Date" & smFeed
        sString &= "Interest and Effective Rate are calculated TO, not through, this date." & smFeed
        sString &= "     A Maturity Date of the 1st causes deferral recognition to finish as of (through) the previous month." & smFeed
        sString &= "A Sale/Early Payoff Date will override Maturity Date." & smFeed
        sString &= "     Any remaining deferral balance as of the Sale/Early Payoff date will be recognized in full." & smFeed
        sString &= ModDocVALREREL.pfunModDocUSCYY() : sString &= smFeed
        sString &= cmBold & "Early Payoff or Sale Date" & smFeed
        sString &= "Normally contains a blank value." & smFeed
        sString &= "Otherwise, enter a date to cease calculations and recognize the deferral balance in full prior to the Maturity date." & smFeed
        sString &= "     Typically used to evidence the was paid off, sold or otherwise disposed and remaining deferral balance needs to be recognized that month." & smFeed
        sString &= ModDocVALREREL.pfunModDocUSCYY() : sString &= smFeed
        sString &= cmBold & "Basis" & smFeed
        sString &= "     366 actual days.  366 in a leap year, otherwise 365." & smFeed : sString &= smFeed
        sString &= smFeed
        Return sString
    End Function
    ''' <summary>
    ''' Returns the validation message from pfuntesttextboxes. Only when it is empty are the rate,
    ''' override and date values moved into fields and pickers.
    ''' </summary>
    Private Function pfunMoveTextToVariables() As String
        Dim sMsg As String = ""
        sMsg = pfuntesttextboxes()
        If sMsg = "" Then
            bFASBZERORATEOKAY = False
            Try
                ' Text that does not convert falls back to the note rate, so dEIR always has a
                ' value.
                dEIR = CDbl(TboxEIRC.Text)
            Catch
                dEIR = dnoterate
            End Try
            ' Days in the year are stored with no decimals, for example 365 as "365".
            samRecord(21) = Format(ddaysinyear, "##0")
            If Trim(TBoxOverride.Text) <> "" Then
                Try
                    dEIRoverride = CDbl(TBoxOverride.Text)
                Catch
                    dEIRoverride = 0
                End Try
            Else
                dEIRoverride = 0 'JIC only
            End If
            ' Dates in samRecord(3) and samRecord(22) are shown in DP1 and DP2. Text that does not
            ' convert leaves the picker as it was.
            Dim sDate As String = ShowAnyDate(samRecord(3)) : Try : DP1.Value = CDate(sDate) : Catch : End Try
            sDate = ShowAnyDate(samRecord(22)) : Try : DP2.Value = CDate(sDate) : Catch : End Try
        End If
        Return sMsg
    End Function
End Class
