' Builds and shows a day-by-day schedule report for one record, copies the list view to the
' clipboard and to a file, and runs the import that fills the list. The procedures share
' module-level state: report lines go into salPage, column formats and headings go into RF and RD,
' the current record sits in SamRecord and the calendar dates sit in amCF. Each procedure fills
' this state and empties it again when done. Long work runs on a thread set in oThread and started
' by qsubPBarStartoThread, with the thread procedures bracketing their work by
' qsubPBarBeginoThread and qsubPBarEndoThread and honouring bmCancelPBar. Flags such as
' bmReportPrinter, bmLandscape and the modU04 calculation switches are set just before a call and
' restored or cleared after it, so the order of these steps matters.
Imports System.IO
Imports System.Math
Imports System.Threading
#If 1 = 1 Then
Partial Public Class FormVALREREL20New
    Inherits RENLAVO.MasterForm


    ''' <summary>
    ''' When set, the import skips the question asked for pasted data over 25,000 rows, and the demo
    ''' note describes the totals-only display.
    ''' </summary>
    Private bAlwaysDoTotalsOnly As Boolean
    ''' <summary>
    ''' Set once the demo note has been shown, so later imports on this form instance don't repeat
    ''' it.
    ''' </summary>
    Private bIShowedDemoMessage As Boolean
    Private alPass1Interest As ArrayList
    Private iSecondPeriodMonths As Integer
    Private sCellTitle As String
    ''' <summary>
    ''' Cleared at the start of each import; if the import sets it, a note that the first pasted row
    ''' looks like a record is shown.
    ''' </summary>
    Private bFirstRowPastedOkay As Boolean
    Private alKeepJV1 As ArrayList
    ''' <summary>
    ''' Rows pasted for import; above 25,000 rows the totals-only question is asked, and the list is
    ''' emptied after every import.
    ''' </summary>
    Private alPastedArray As ArrayList
    Private alReDoArray As ArrayList
    Private alSTarray As ArrayList
    ''' <summary>
    ''' When set, an import also resets the redo list, the font size box, the second-period months
    ''' and the pass-one interest.
    ''' </summary>
    Private bTheyPasted As Boolean
    ''' <summary>
    ''' Set on copy when the list holds more than 30 rows, cleared otherwise.
    ''' </summary>
    Private bLVwasCopied As Boolean
    ''' <summary>
    ''' Passed to ModForm.qsubMoveCursor when each operation here finishes.
    ''' </summary>
    Private alMoveCursorArray As ArrayList
    Private bIAmLoaded As Boolean
    ''' <summary>
    ''' Disabled at import start; whether it is enabled again afterwards decides if the F2, F3 and
    ''' other labels reappear.
    ''' </summary>
    Private mMenuF2 As MenuItem
    Private mMenuF3 As MenuItem

    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents LabelF3 As Label
    Friend WithEvents LabelF2 As Label
    Friend WithEvents LBar2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents RTB2 As System.Windows.Forms.RichTextBox
    Friend WithEvents LabelF8 As Label
    Friend WithEvents LabelF11 As Label
    Friend WithEvents CBFontSize As ComboBox

    ''' <summary>
    ''' Calculates the record in SamRecord one date at a time, starting from its begin date, until
    ''' column 26 comes back zero, then opens the lines in the REPORTVIEW form. The caller's amCF(1)
    ''' and amCF(2) are kept as sStart and sEnd first, since the loop overwrites both slots with the
    ''' date being calculated. sSheetName and sSheetRow add header lines only when not blank.
    ''' </summary>
    Private Sub psubDoASchedule(ByVal sSheetName As String, ByVal sSheetRow As String, ByVal sMyRow As String, ByVal sRecord As String)

        Dim sStart As String = amCF(1)
        Dim sEnd As String = amCF(2)

        Cursor = Cursors.WaitCursor

        bmCancelPBar = False

        salPage = New ArrayList
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList

        MLVText = ""
        MLVText = sCellTitle & smFeed

        salPage = New ArrayList
        salPage.Add(cmLineOne)
        salPage.Add(sCellTitle & cmPageNumber)

        imTitleLines = 4
        salPage.Add("<Underline>")

        ' Six columns: a 50-wide left-aligned date or label column, three 16-wide right-aligned
        ' amount columns, an 8-wide day counter and a 6-wide spacer. RD holds the headings here
        ' and is reused for every data row below.
        ReDim RF(5)
        ReDim RD(5)
        RF(0) = "L50"
        RF(1) = "R16"
        RF(2) = "R16"
        RF(3) = "R16"
        RF(4) = "R08"
        RF(5) = "R06"

        RD(0) = "Date"
        RD(1) = "Amount"
        RD(2) = saFName(25)
        RD(3) = saFName(26)
        RD(4) = "Day"
        RD(5) = " "

        salPage.Add(modfunListViewJoin("C"))

        smPopulateExcelWithColorColumnFormats = "A,M,M,M,N"

        smFormReportViewSortStuff = ""
        ' The same formats joined by cmChar with a trailing separator, handed to the report view.
        smFormReportViewSalPageStuff = Join(RF, cmChar)
        smFormReportViewSalPageStuff = smFormReportViewSalPageStuff & cmChar

        Dim s As String = "Row " & sMyRow & ":  " & sRecord
        MLVText = MLVText & s & smFeed
        salPage.Add(s)

        Dim bKeepReportPrinter As Boolean = bmReportPrinter
        Dim bKeepLandscape As Boolean = bmLandscape

        Try

            If sSheetName <> "" Then
                s = "Worksheet: " & sSheetName
                MLVText = MLVText & s & smFeed
                salPage.Add(s)
            End If

            If sSheetRow <> "" Then
                s = "     Row: " & sSheetRow
                MLVText = MLVText & s & smFeed
                salPage.Add(s)
            End If

            '09/26/23
            Dim sWasBeginDate As String = SamRecord(3)
            ' A negative amount is remembered as nOnQ = -1, so each calculation can run on
            ' positive figures and its results can be turned negative again.
            Dim nWasAmount As Double = SamRecord(4)
            Dim nOnQ As Double = 1

            If nWasAmount < 0 Then
                nOnQ = -1
                nWasAmount = nWasAmount * nOnQ
            End If

            If Trim(SamRecord(18)) <> "" Then
                ' Begin date precedence is column 8, then column 18, then column 3. For example,
                ' with column 3 at 01/01/2023, column 18 at 03/01/2023 and column 8 blank, the
                ' schedule starts at 03/01/2023.
                sWasBeginDate = SamRecord(18)
            End If

            If Trim(SamRecord(8)) <> "" Then
                sWasBeginDate = SamRecord(8)
            End If

            Dim iError As Integer = 0

            ' Both calendar slots hold the same date on every pass, so the record is calculated
            ' for a single date each time.
            amCF(2) = sWasBeginDate
            amCF(1) = sWasBeginDate

            Dim sXX As String = sStart & "  " & sEnd & "    " & amCF(1) & "    " & amCF(2)

TopOfQLoop:

            Dim nSumPerQ As Double = 0
            Dim iDayCounterPerQ As Integer = 0

            RD(0) = "Row " & sMyRow & "   " & sRecord
            RD(1) = " "
            RD(2) = " "
            RD(3) = ""
            RD(4) = " "
            RD(5) = " "
            salPage.Add(modfunListViewJoin("Y"))

            RD(0) = "Begin: " & ShowAnyDate(SamRecord(3))
            RD(1) = " "
            RD(2) = " "
            RD(3) = SamRecord(4)
            RD(4) = " "
            RD(5) = " "
            salPage.Add(modfunListViewJoin("Y"))

            'DO CONVERSION BALANCES
            If SamRecord(19) <> 0 Then

                RD(0) = "Conversion balances  " & ShowAnyDate(SamRecord(18))
                RD(1) = " "
                ' With a nonzero conversion balance in column 19, the line shows the amount less
                ' that balance and then the balance itself. For example, 10,000.00 and 4,000.00
                ' show as 6,000.00 and 4,000.00.
                RD(2) = Format(SamRecord(4) - SamRecord(19), "#,##0.00")
                RD(3) = SamRecord(19)
                RD(4) = " "
                RD(5) = " "
                salPage.Add(modfunListViewJoin("Y"))

                If Trim(SamRecord(8)) <> "" Then
                    RD(0) = "TakePriorThruDate  " & ShowAnyDate(SamRecord(8))
                    RD(1) = " "
                    RD(2) = " "
                    RD(3) = " "
                    RD(4) = " "
                    RD(5) = " "
                    salPage.Add(modfunListViewJoin("Y"))
                End If

            Else

                If Trim(SamRecord(8)) = "" Then
                    If Trim(SamRecord(18)) <> "" Then
                        RD(0) = "AlternateBeginDate  " & ShowAnyDate(SamRecord(18))
                        RD(1) = " "
                        RD(2) = " "
                        RD(3) = " "
                        RD(4) = " "
                        RD(5) = " "
                        salPage.Add(modfunListViewJoin("Y"))
                    End If
                Else
                    RD(0) = "TakePriorThruDate  " & ShowAnyDate(SamRecord(8))
                    RD(1) = " "
                    RD(2) = " "
                    RD(3) = " "
                    RD(4) = " "
                    RD(5) = " "
                    salPage.Add(modfunListViewJoin("Y"))
                End If

            End If

            Dim bDidI As Boolean = False
            Dim iPze As Integer = 0
            Dim nGrandTotal As Double = 0

            iError = 0

            ' Each pass calculates one date. The loop ends when column 26 comes back zero, or as a
            ' guard after 9,999,999 passes that didn't end it.
            Do

                ' Reaching the saved sEnd date starts a fresh subtotal period, marked by bDidI.
                If amCF(2) = sEnd Then
                    nSumPerQ = 0
                    iDayCounterPerQ = 0
                    bDidI = True
                    RD(0) = "Calendar from (include) date " & ShowAnyDate(amCF(2))
                    RD(1) = " "
                    RD(2) = " "
                    RD(3) = " "
                    RD(4) = " "
                    RD(5) = " "
                    salPage.Add(modfunListViewJoin("Y"))
                End If

                If nOnQ < 0 Then
                    ' Makes the amount and the conversion balance positive before the calculation;
                    ' the values are written back as formatted text with thousands separators.
                    SamRecord(4) = Format(SamRecord(4) * nOnQ, "#,##0.00")
                    If SamRecord(19) <> 0 Then
                        SamRecord(19) = Format(SamRecord(19) * nOnQ, "#,##0.00")
                    End If
                End If

                ' Actual-day calculation, plus the take-prior-thru-date mode when column 8 is
                ' filled, is switched on only for this call and cleared right after, so other
                ' calculations are unaffected.
                bmodU04CalculateActualDays = True
                bmodU04IncludeThruDate = False
                If Trim(SamRecord(8)) <> "" Then
                    bmActualDaysHasTakePriorThruDate = True
                End If
                qsubCalcOneRecord(1)
                qsubUpdateSamRecord()
                bmActualDaysHasTakePriorThruDate = False
                bmodU04CalculateActualDays = False
                bmodU04IncludeThruDate = False

                If nOnQ < 0 Then
                    ' Turns the amount and the results negative again. Because the flip at the top
                    ' made them positive, columns 4 and 19 end each pass with their original sign.
                    ' For example, -1,200.00 is calculated as 1,200.00, and columns 24 to 26 are
                    ' then negated.
                    SamRecord(4) = Format(SamRecord(4) * nOnQ, "#,##0.00")
                    SamRecord(24) = Format(SamRecord(24) * nOnQ, "#,##0.00")
                    SamRecord(25) = Format(SamRecord(25) * nOnQ, "#,##0.00")
                    SamRecord(26) = Format(SamRecord(26) * nOnQ, "#,##0.00")
                    If SamRecord(19) <> 0 Then
                        SamRecord(19) = Format(SamRecord(19) * nOnQ, "#,##0.00")
                    End If
                End If

                ' Column 24 feeds both the period subtotal and the grand total, while column 26 is
                ' what ends the loop.
                nSumPerQ = nSumPerQ + SamRecord(24)
                nGrandTotal = nGrandTotal + SamRecord(24)
                iDayCounterPerQ = iDayCounterPerQ + 1
                iPze = iPze + 1

                RD(0) = ShowAnyDate(amCF(2))
                RD(1) = SamRecord(24)
                RD(2) = SamRecord(25)
                RD(3) = SamRecord(26)
                RD(4) = Format(iPze, "#,##0")
                RD(5) = " "
                salPage.Add(modfunListViewJoin("Y"))

                ' A subtotal line is written on the saved sStart date, or when a marked period
                ' ends because column 26 reached zero first. Clearing bDidI keeps it to one line
                ' per period.
                If amCF(1) = sStart Or (bDidI And SamRecord(26) = 0) Then
                    RD(0) = "Total for " & Format(iDayCounterPerQ, "#,##0") & modfunPlural(iDayCounterPerQ, " day ", " days ") & "through " & ShowAnyDate(amCF(1))
                    RD(1) = Format(nSumPerQ, "#,##0.00")
                    RD(2) = " "
                    RD(3) = " "
                    RD(4) = " "
                    RD(5) = " "
                    salPage.Add(modfunListViewJoin("Y"))
                    bDidI = False
                End If

                ' Moves the calendar to the next date through modAddTime and sets both slots to
                ' it.
                amCF(1) = ChangeDateToMDY(modAddTime(modGetDate(amCF(1), True), 1, 3))
                amCF(2) = amCF(1)
                sXX = sStart & "  " & sEnd & "    " & amCF(1) & "    " & amCF(2)

                If SamRecord(26) = 0 Then

                    ' The grand total line counts every dated row written, across all periods.
                    RD(0) = "Totals:  " & Format(iPze, "#,##0") & modfunPlural(iPze, " day", " days")
                    RD(1) = Format(nGrandTotal, "#,##0.00")
                    RD(2) = " "
                    RD(3) = " "
                    RD(4) = " "
                    RD(5) = " "
                    salPage.Add(modfunListViewJoin("Y"))

                    Exit Do

                Else

                    iError = iError + 1

                    If iError > 9999999 Then

                        Exit Do

                    End If

                End If

            Loop

            ' Skipped when the progress bar was canceled, so a canceled schedule is never shown.
            If Not bmCancelPBar Then

                ' alGraph is parked and emptied while the report form is open, then put back
                ' afterwards.
                Dim alKeepGraph As New ArrayList

                If alGraph.Count > 0 Then
                    alKeepGraph.AddRange(alGraph)
                    alGraph = New ArrayList
                End If

                bKeepReportPrinter = bmReportPrinter
                bKeepLandscape = bmLandscape

                ' The report view is forced to landscape, with no report printer and a wider
                ' number column. The caller's printer and landscape settings are restored once the
                ' form returns.
                bmLandscape = True
                bmReportPrinter = False

                imRVWidthReportNumber = 16

                psubInitializealProgressBar()

                smReportViewBigTitle = "Schedule for " & sRecord

                bmAllowPBarToCancel = True

                smPopulateExcelWithColorColumnFormats = "A,M,M,M,N"

                qfunOpenAForm(Me, "REPORTVIEW")

                smPopulateExcelWithColorColumnFormats = ""

                imRVWidthReportNumber = 1

                bmReportPrinter = bKeepReportPrinter
                bmLandscape = bKeepLandscape

                If alKeepGraph.Count > 0 Then
                    alGraph = New ArrayList
                    alGraph.AddRange(alKeepGraph)
                Else
                    alGraph = New ArrayList
                End If

            End If

            bmAllowPBarToCancel = False

            alProgressBar = New ArrayList


        Catch ex As Exception

            ' On error the kept printer and landscape settings are restored and the message is
            ' shown; the clean-up below still runs.
            s = "Error creating schedule"
            MLVText = MLVText & s & smFeed
            salPage.Add(s)

            bmReportPrinter = bKeepReportPrinter
            bmLandscape = bKeepLandscape

            qsubOK(s & smFeed & smFeed & ex.Message & smFeed, "An error occurred")

        End Try

        smReportViewBigTitle = ""

        ' Runs after either path: pfunAssignDays is called, the list's font sizes are reapplied,
        ' and the shared report state is emptied for the next report.
        pfunAssignDays()

        imRVWidthReportNumber = 1

        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        ModColor.psubModColorSetFontSizes()

        smFormReportViewSortStuff = ""
        smFormReportViewSalPageStuff = ""

        bmCancelPBar = False

        salPage = New ArrayList
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList

        MLVText = ""

        ModForm.qsubMoveCursor(alMoveCursorArray)

        Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Worker-thread body. It writes a header of the column titles from column 1 on, joined by
    ''' cmChar, then one line per list row from subitem 1 on. Column 0 is left out, and rows with
    ''' only one subitem are skipped.
    ''' </summary>
    Private Sub psubcopyListViewThread2()

        qsubPBarBeginoThread(Me)

        qsubPBar(-1, ListView1.Items.Count, "Copying rows")

        Dim n As Integer = 0

        Dim s As String = ListView1.Columns.Item(1).Text
        Dim i As Integer
        For i = 2 To ListView1.Columns.Count - 1
            s = s & cmChar & ListView1.Columns.Item(i).Text
        Next

        salPage.Add(s)

        For i = 0 To ListView1.Items.Count - 1

            If ListView1.Items.Item(i).SubItems.Count > 1 Then

                s = ListView1.Items.Item(i).SubItems(1).Text
                Dim j As Integer
                For j = 2 To ListView1.Items.Item(i).SubItems.Count - 1

                    ' A subitem that can't be read is left out of the line rather than stopping
                    ' the copy.
                    Try
                        s = s & cmChar & ListView1.Items.Item(i).SubItems.Item(j).Text
                    Catch ex As Exception
                        ex.ToString()
                    End Try

                Next

                salPage.Add(s)

            End If

            ' Progress is refreshed every qfunBumpPbar rows rather than on every row.
            If (i + 1) Mod qfunBumpPbar(ListView1.Items.Count) = 0 Then
                qsubPBar(i + 1, ListView1.Items.Count, "Reading rows")
            End If

        Next

        qsubPBar(3, ListView1.Items.Count + 1, "")

        qsubPBarEndoThread()

    End Sub
    ''' <summary>
    ''' Thread entry for the copy: it empties salPage before filling it and clears alProgressBar
    ''' afterwards.
    ''' </summary>
    Private Sub psubcopyListViewThread()

        qsubPBarBeginoThread(Me)

        salPage = New ArrayList

        psubcopyListViewThread2()

        alProgressBar = New ArrayList

        qsubPBarEndoThread()

    End Sub
    ''' <summary>
    ''' Asks first, then fills salPage on the worker thread. When lines came back, it saves them to
    ''' smUSCcopyfile and loads the clipboard from that file; otherwise it clears the clipboard.
    ''' </summary>
    Private Sub psubCopyListView()

        Dim y As String = qfunMsgBox(smFeed & "Copy the list to the Clipboard for pasting elsewhere?" & smFeed, "Copy list", "YC", "Y", "")

        If y = "Y" Then

            Cursor = Cursors.WaitCursor

            salPage = New ArrayList

            oThread = New System.Threading.Thread(AddressOf psubcopyListViewThread)

            qsubPBarStartoThread(Me, "Copying to Clipboard")

            Dim s As String = ""

            ' salPage is read right after the thread start call, so the count here relies on that
            ' call returning only once the copy has filled it.
            If salPage.Count > 0 Then

                Try

                    If ListView1.Items.Count > 30 Then
                        bLVwasCopied = True
                    Else
                        bLVwasCopied = False
                    End If

                    modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)

                    qsubSetDataObjectFromAFile(smUSCcopyfile)

                    ' The header line is not counted. For example, 10 copied rows report "10
                    ' rows were copied".
                    Dim i As Integer = salPage.Count - 1

                    s = i & modfunPlural(i, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as an Excel worksheet." & smFeed
                    s = s & ModDocumentation.modDocfunHowToPaste()
                    s = s & smFeed
                    s = s & "The same data was also saved in this tab delimited file:" & smFeed
                    s = s & ModdataFunGetOurFolderPathAndFileName(smUSCcopyfile) & smFeed

                    s = s & smFeed

                    s = s & smFeed

                    qsubOK(s & qfunPadForBiggerMsgBox(300), "Copy complete")

                Catch ex As System.Exception

                    Dim sEx As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                    qsubOK(sEx & qfunPadForBiggerMsgBox(300), "An error occurred")

                End Try

            Else

                qsubClearClipboard()
                qsubOK("Nothing was copied", "Nothing copied")

            End If

        End If

        ' Emptied on every path, so copied lines don't leak into the next report.
        salPage = New ArrayList

        ModForm.qsubMoveCursor(alMoveCursorArray)
        ' As after the import and Reports: the list takes the keyboard back from the closed
        ' question and note, so F2 and F3 are heard again.
        ListView1.Focus()

        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Imports data into the list. Labels, the font box and the F2 and F3 menus are hidden first,
    ''' pfunPasteData decides whether to go on, and psubFillListViewForPPQ then runs on the worker
    ''' thread. Afterwards the labels come back, the text box scrolls to its end, and the notes for
    ''' cancel, first row, switched records and demo are shown.
    ''' </summary>
    Private Sub psubF6()

        bFirstRowPastedOkay = False

        almRecords = New ArrayList
        alSTarray = New ArrayList

        If bTheyPasted Then
            alReDoArray = New ArrayList
            bIAmLoaded = False
            CBFontSize.Text = "1"
            iSecondPeriodMonths = 0
            alPass1Interest = New ArrayList
            bIAmLoaded = True

        End If

        Label1.Visible = False

        Cursor = Cursors.WaitCursor

        LabelF2.Visible = False
        LabelF8.Visible = False
        LabelF3.Visible = False
        LabelF11.Visible = False
        mMenuF2.Enabled = False
        mMenuF3.Enabled = False
        CBFontSize.Visible = False

        RTB2.Text = pfunRTB2Text()

        psubSetLV1ColumnNames()

        If pfunPasteData() Then

            ' The totals-only question is asked only for pasted imports over 25,000 rows, and only
            ' when totals-only isn't already on.
            If Not bAlwaysDoTotalsOnly Then
                If bTheyPasted Then
                    If alPastedArray.Count > 25000 Then
                        psubAskTotalsOnlyOption(alPastedArray.Count)
                    End If
                End If
            End If

            oThread = New System.Threading.Thread(AddressOf psubF6ThreadForPPQ)
            qsubPBarStartoThread(Me, "Importing a file")

        End If

        ' The menu's enabled state after the fill decides whether the labels and the scroll bar
        ' come back.
        If mMenuF2.Enabled Then
            ModListView.psubListViewSetHorizontalBar(ListView1, LBar2)
            LabelF2.Visible = True
            LabelF3.Visible = True
            CBFontSize.Visible = False
            Label1.Visible = True
            ' The graph label is shown only with more than three graph entries; otherwise the
            ' graph data is dropped.
            If alGraph.Count > 3 Then
                LabelF11.Visible = True
                LabelF11.BringToFront()
            Else
                LabelF11.Visible = False
                alGraph = New ArrayList
            End If

            If bmUpload Then
                If alKeepJV1.Count > 0 Then
                    LabelF8.Visible = True
                End If
            End If
        End If

        alPastedArray = New ArrayList

        Try

            ' Scrolls the text box to its end. An empty box gives SelectionStart -1, which throws;
            ' the empty Catch ignores that, and Finally still gives focus to the list.
            RTB2.SelectionStart = RTB2.TextLength - 1
            RTB2.SelectionLength = 1

            RTB2.ScrollToCaret()

            RTB2.Focus()

            RTB2.SelectionLength = 0

        Catch

        Finally

            ListView1.Focus()

        End Try

        ' A canceled import clears the flag and asks for the import to be repeated; the other
        ' notes appear only when the import wasn't canceled.
        If bmCancelPBar Then

            bmCancelPBar = False
            qsubOK("Operation canceled." & smFeed & smFeed & "The import process must be repeated." & smFeed, "Operation canceled.")

        Else

            If bFirstRowPastedOkay Then

                qsubOK(modfunVALRERELFirstPastedRow(), "First row appears to be a record")

            End If

            If Label1.Visible Then

                Dim s As String =
                    ""

                ' A count above zero means one or more records had a term in months where column D
                ' should hold a calculate-to date, so daily amortization can't be produced and the
                ' user is warned.
                If iRecordsWereSwitched > 0 Then

                    s =
                        smFeed

                    s = s & cmRed & cmBold & "Warning:" & smFeed
                    s = s & "The system was expecting to find a Calculate To Date in column D." & smFeed
                    s = s & "However, one or more records had a Term in Months." & smFeed
                    s = s & smFeed
                    s = s & "The system us inable to calculate daily amortization when Term is in months." & smFeed
                    s = s & smFeed
                    s = s & "Please import the correct file." & smFeed
                    s = s & smFeed
                    qsubOK(s & qfunPadForBiggerMsgBox(200), "Mixed methods")

                End If


                ' The demo note is shown once per form instance, and its wording follows
                ' bAlwaysDoTotalsOnly.
                If qfunTrialDemo() AndAlso Not bIShowedDemoMessage Then

                    s = "Note" & smFeed
                    s = s & "The system has:" & smFeed
                    s = s & "     Imported accounting records" & smFeed
                    s = s & "     Calculated amortization recognition for the selected calendar dates" & smFeed
                    s = s & "     Created journal voucher and general ledger postings for the same period" & smFeed
                    s = s & smFeed
                    s = s & "You can now" & smFeed
                    If Not bAlwaysDoTotalsOnly Then
                        s = s & "     Double click a row and view lifetime amortization for a record." & smFeed
                    Else
                        s = s & "     Double click the first row and view lifetime amortization for the first record in the file." & smFeed
                    End If
                    s = s & "     Change a calendar date or days and calculate ""as of"" a different period." & smFeed
                    s = s & "     Click """ & Trim(LabelF2.Text) & """ and generate reports." & smFeed

                    s = s & smFeed

                    If bAlwaysDoTotalsOnly Then
                        s = s & "SubTotals Only display option = Yes" & smFeed
                    Else
                        s = s & "SubTotals Only display option = No" & smFeed
                    End If

                    s = s & "     Click the File menu dropdown to learn more about this setting." & smFeed

                    s = s & smFeed

                    qsubOK(s & qfunPadForBiggerMsgBox(400), "Done with import")

                    bIShowedDemoMessage = True

                End If

            End If
        End If

        imRVWidthReportNumber = 1

        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        ModColor.psubModColorSetFontSizes()

        ModForm.qsubMoveCursor(alMoveCursorArray)
        ' The import's notes above take the keyboard when shown: the list gets it back, so F2 and
        ' F3 are heard after the note is answered.
        ListView1.Focus()

        Cursor = Cursors.Default

        ' Clears the actual-day switches so a later calculation doesn't inherit them.
        bmodU04CalculateActualDays = False
        bmodU04IncludeThruDate = False

    End Sub
    ''' <summary>
    ''' Worker-thread body for the import: it resets the error count and the cancel flag, fills the
    ''' list, closes the progress bar and sets the scroll bar. Errors are reported through
    ''' qsubThreadExError, and imError is reset on both paths.
    ''' </summary>
    Private Sub psubF6ThreadForPPQ()

        Try

            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            psubFillListViewForPPQ()
            qsubPBarEndoThread()
            ModListView.psubListViewSetHorizontalBar(ListView1, LBar2)

        Catch ex As Exception

            qsubThreadExError(ex.Message, ex.ToString)

        End Try

        imError = 0

    End Sub
    ''' <summary>
    ''' Worker-thread body for journal voucher output; bmClipboardOutputIsAJournalVoucher is set
    ''' only while psubF8ThreadSub runs. On error the flag is cleared and bmCancelPBar is set, so
    ''' the caller sees a canceled run. Finally closes the progress bar either way.
    ''' </summary>
    Private Sub psubF8ThreadForJV()

        Try

            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            bmClipboardOutputIsAJournalVoucher = True
            psubF8ThreadSub()
            bmClipboardOutputIsAJournalVoucher = False

        Catch ex As Exception

            qsubThreadExError(ex.Message, ex.ToString)
            bmClipboardOutputIsAJournalVoucher = False
            imError = 0
            bmCancelPBar = True

        Finally

            qfunIs2014NthreadAlive()
            qsubPBarEndoThread()

        End Try

        imError = 0

    End Sub

End Class
#End If
