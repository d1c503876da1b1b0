' Prints or shows the schedule held in ListView1, builds graph input rows from almRecords for
' FormGraphInput, and copies the list view to the Clipboard and a file. psubPrintListView stores
' its flag in bUseReportView, creates oThread on psubPrintListViewThreadStart and passes the form
' to qsubPBarStartoThread. The thread start wraps psubPrintListViewThread with progress bar begin
' and end calls and error reporting. That worker fills salPage with title, header and data lines
' from the RF codes and RD cells, then prints or opens REPORTVIEW. psubF11 and psubCopyListView
' run on the calling thread. All three methods share salPage, the progress bar flags and the font
' list that is reset at the end of each.
Imports System.Threading
Partial Public Class FormVALREREL78
    Inherits MasterForm

    Friend WithEvents LabelF6 As System.Windows.Forms.Label

    ''' <summary>
    ''' When True, the schedule has two extra columns (11 and 12). With bField47Active also True
    ''' there are four (11 to 14). bField47Active has no effect unless bField46Active is True.
    ''' </summary>
    Dim bField47Active As Boolean
    Dim bField46Active As Boolean
    Dim Group() As Double
    ''' <summary>
    ''' Above 1, the second value header of the graph rows is the column 2 heading; otherwise it is
    ''' the first six characters of that heading plus " Inc/Exp".
    ''' </summary>
    Dim iSecondPeriodMonths As Integer
    Dim sScheduleTotalLines As String
    ''' <summary>
    ''' The number of trailing MLV entries removed before output, and only when MLV holds more
    ''' entries than this.
    ''' </summary>
    Dim iAmScheduleTotalLines As Integer
    ''' <summary>
    ''' While RB9 is checked, psubF11 leaves out records whose samRecord(3) month is later than this
    ''' date's month.
    ''' </summary>
    Dim sParAmortizeThruDate As String
    Dim bUseReportView As Boolean
    ''' <summary>
    ''' Set True when a copy is made of a list with more than 30 rows, and False for 30 or fewer.
    ''' </summary>
    Dim bLVwasCopied As Boolean
    Private Sub psubPrintListView(ByVal buseRV As Boolean)

        ' The worker thread reads this field, not the parameter, so it must be set before the
        ' thread is created.
        bUseReportView = buseRV
        Cursor = Cursors.WaitCursor
        bmCancelPBar = False
        oThread = New Thread(AddressOf psubPrintListViewThreadStart)
        qsubPBarStartoThread(Me, "Print schedule")

        ' Width report 1 and the ListView1 font sizes are restored here, matching the reset the
        ' worker makes at its end label.
        imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        salPage = New ArrayList
        bmCancelPBar = False
        qsubDoing(False, "")
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' imError is zeroed after both success and failure, so a failed print leaves no error code
    ''' behind.
    ''' </summary>
    Private Sub psubPrintListViewThreadStart()
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            psubPrintListViewThread()
            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
        End Try
        imError = 0
    End Sub
    Private Sub psubPrintListViewThread()

        Dim i As Integer
        Dim ipbarmax As Integer
        ' The printer and landscape flags are saved so that both the normal path and the Catch can
        ' put them back after output forces them.
        Dim bSaveBPR As Boolean = bmReportPrinter
        Dim bSaveBL As Boolean = bmLandscape
        ipbarmax = ListView1.Items.Count
        qsubPBar(-1, ipbarmax, "Formatting " & ipbarmax & " rows ....")

        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = modfunUSCname(smUSCchoice) & smFeed
        MLVText = MLVText & "Calculations and Balances as of " & ListView1.Columns(3).Text & smFeed
        salPage = New ArrayList
        salPage.Add(cmLineOne)
        salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
        ' Four title lines: cmLineOne, the name with page number, the underline and the column
        ' headings. With the extra columns, a second heading line makes five.
        imTitleLines = 4
        Dim j As Integer

        Try
            If bField46Active Then
                ' RD is sized like RF, so the arrays hold 11 cells, 13 with field 46, or 15 with
                ' fields 46 and 47. Every loop over UBound(RD) needs that many ListView1 columns.
                ReDim RF(12) ' our data follows underneath this report's column widths
                ReDim RD(12)
                imTitleLines = imTitleLines + 1
                If bField47Active Then
                    ReDim RF(14) ' our data follows underneath this report's column widths
                    ReDim RD(14)
                End If
            Else
                ReDim RF(10) ' our data follows underneath this report's column widths
                ReDim RD(10)
            End If

            RF(0) = "L17"
            RF(1) = "R13"
            RF(2) = "R13"
            RF(3) = "R13"
            RF(4) = "R13"
            RF(5) = "R14"
            RF(6) = "R14"
            RF(7) = "R08"
            RF(8) = "R08"
            RF(9) = "R07"
            RF(10) = "R02"
            If bField46Active Then
                RF(11) = "R13"
                RF(12) = "R13"
                If bField47Active Then
                    RF(13) = "R13"
                    RF(14) = "R13"
                End If
            End If

            smFormReportViewSortStuff = ""
            ' RD takes the column headings here, and the sort string gets each RF code followed by
            ' cmChar.
            For j = 0 To UBound(RD)
                RD(j) = Trim(ListView1.Columns(j).Text)
                smFormReportViewSortStuff = smFormReportViewSortStuff & RF(j) & cmChar
            Next j

            If bField46Active Then
                ' The full heading line is replaced by a join of columns 0 to 10 only. The extra
                ' headings then go on a second line under columns 4 to 7, so every line keeps 11
                ' columns.
                salPage.Add(modfunListViewJoin("C"))
                salPage.Add("<Underline>")
                salPage(salPage.Count - 2) = modfunListViewJoinSalPageOnly(0, 10) ' be sure to remove extra columns
                ' The first four cells are five spaces and the rest are blank. Only columns 4 and
                ' 5 (and 6 and 7) carry the moved headings 11 and 12 (and 13 and 14).
                RD(0) = "     "
                RD(1) = "     "
                RD(2) = "     "
                RD(3) = "     "
                RD(4) = ""
                RD(5) = ""
                RD(6) = ""
                RD(7) = ""
                RD(8) = ""
                RD(9) = ""
                RD(10) = ""
                If bField46Active Then
                    RD(4) = RD(11)
                    RD(5) = RD(12)
                    RD(11) = ""
                    RD(12) = ""
                    If bField47Active Then
                        RD(6) = RD(13)
                        RD(7) = RD(14)
                        RD(13) = ""
                        RD(14) = ""
                    End If
                End If
                salPage.Add(modfunListViewJoinSalPageOnly(0, 10)) ' be sure to remove extra columns

            Else
                salPage.Add("<Underline>")
                salPage.Add(modfunListViewJoin("C"))
            End If

            Dim stemp As String
            ' One number per column is appended after the RF codes: 11 base entries, plus ",4,4"
            ' for 13 columns, plus another ",4,4" for 15, matching UBound(RD) + 1.
            stemp = "9,5,8,24,25,26,27,3,22,29,10"
            If bField46Active Then
                stemp = stemp & ",4,4"
            End If
            If bField46Active AndAlso bField47Active Then
                stemp = stemp & ",4,4"
            End If
            smFormReportViewSortStuff = smFormReportViewSortStuff & stemp

            smFormReportViewTotals = sScheduleTotalLines

            ' Every 25th row (i = 24, 49, ...) updates the progress bar and checks for cancel.
            ' Cancel jumps straight to the cleanup label. That happens before bmLandscape and
            ' bmReportPrinter are changed, so no restore is skipped.
            For i = 0 To ListView1.Items.Count - 1
                If (i + 1) Mod 25 = 0 Then
                    qsubPBar(i + 1, 0, " ")
                    If bmCancelPBar Then GoTo NextPrintReportAskHowManyDigits
                End If

                For j = 0 To UBound(RD)
                    RD(j) = Trim(ListView1.Items(i).SubItems(j).Text)
                Next j

                ' When a row's first cell contains "RECAP FOR" in any case, RF(0) to RF(4) are
                ' changed and stay changed for all later rows in this run. The next print rebuilds
                ' RF from the start.
                If RD(0) <> "" Then
                    If InStr(UCase(RD(0)), "RECAP FOR") > 0 Then
                        RF(0) = "L35"
                        RF(1) = "R02"
                        RF(2) = "R13"
                        RF(3) = "R03"
                        RF(4) = "R13"

                    End If
                End If
                salPage.Add(modfunListViewJoin("Y")) ' be sure to remove extra columns
                If bField46Active Then
                    ' The row is cut back to columns 0 to 10. If any extra cell holds text, a
                    ' second line follows with RD(11) and RD(12) (and RD(13) and RD(14)) shifted
                    ' into columns 4 to 7 and everything else blank. For example, RD(11) =
                    ' "500.00" prints under column 4 on that line.
                    salPage(salPage.Count - 1) = modfunListViewJoinSalPageOnly(0, 10) ' be sure to remove extra columns

                    Dim bIsThereData As Boolean
                    bIsThereData = False
                    If Trim(RD(11)) <> "" Or Trim(RD(12)) <> "" Then
                        bIsThereData = True
                    End If
                    If bField47Active Then
                        If Trim(RD(13)) <> "" Or Trim(RD(14)) <> "" Then
                            bIsThereData = True
                        End If
                    End If
                    If bIsThereData Then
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
                        If bField46Active Then
                            RD(4) = RD(11)
                            RD(5) = RD(12)
                            RD(11) = ""
                            RD(12) = ""
                            If bField47Active Then
                                RD(6) = RD(13)
                                RD(7) = RD(14)
                                RD(13) = ""
                                RD(14) = ""
                            End If
                        End If
                        salPage.Add(modfunListViewJoinSalPageOnly(0, 10)) ' be sure to remove extra columns
                    End If

                End If


            Next i

            Try
                ' Example: with 3 total lines and 50 MLV entries, the last 3 are removed, leaving
                ' 47. If MLV has 3 entries or fewer, nothing is removed. Any error here is
                ' ignored.
                If iAmScheduleTotalLines > 0 Then
                    If MLV.Count > iAmScheduleTotalLines Then
                        For i = 0 To iAmScheduleTotalLines - 1
                            MLV.RemoveAt(MLV.Count - 1)
                        Next i
                    End If

                End If
            Catch ex As Exception
            End Try

            ' Output always runs landscape and not on the report printer. The caller's settings
            ' are restored at the end of both the Try and the Catch.
            bmLandscape = True
            bmReportPrinter = False

            If bUseReportView = False Then

                qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
            Else
                ' The list view may not rebuild salPage while REPORTVIEW is open. The end label
                ' allows it again, and width report 10 is used only for this view.
                bmAllowFormListViewToRebuildSalPage = False
                imRVWidthReportNumber = 10
                ' report
                smReportViewBigTitle = "Bond Listing"
                bmAllowPBarToCancel = True
                qfunOpenAForm(FPBarForm, "REPORTVIEW")
                smReportViewBigTitle = ""
                imRVWidthReportNumber = 1
                bmCancelPBar = False
            End If
            bmReportPrinter = bSaveBPR
            bmLandscape = bSaveBL
        Catch ex As Exception

            bmReportPrinter = bSaveBPR
            bmLandscape = bSaveBL
            Dim smsg As String
            smsg = Err.Description & smFeed & smFeed & ex.ToString & smFeed
            qsubOK(smsg & qfunPadForBiggerMsgBox(100), "An error occurred")

        End Try
' Reached by the normal path, after the Catch and by cancel. It clears the sort and totals strings
' and the MLV and salPage lists, and moves the progress bar past its maximum.
NextPrintReportAskHowManyDigits:
        bmAllowPBarToCancel = False
        smFormReportViewSortStuff = ""
        smFormReportViewTotals = ""
        bmAllowFormListViewToRebuildSalPage = True
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        qsubPBar(ipbarmax + 1, 0, " ")
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = MLVText & ""
        salPage = New ArrayList
    End Sub

    ''' <summary>
    ''' Builds the graph rows in alGraph, shows FormGraphInput as a modal dialog, then restores
    ''' alGraph from the altemp copy so the next call reuses the same rows.
    ''' </summary>
    Private Sub psubF11()


        Cursor = Cursors.WaitCursor
        Dim i As Integer
        psubInitializealProgressBar()

        imGraphInputLV2Highlight = 4
        ' alGraph is built only when empty, so later calls reuse the earlier data. Only VALREREL
        ' choices 13, 40, 44 and 49 build anything here.
        If alGraph.Count = 0 Then
            qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Initializing Graph data ....", 0, almRecords.Count)
            Dim scopy As String
            scopy = ""
            Select Case smUSCchoice
                ' The heading row is "C", then 15 backslash-separated group names, then Desc and
                ' Count, then value headings, all joined by cmChar. Every data row below follows
                ' the same layout.
                Case "13", "40", "44", "49"
                    scopy = "C"
                    scopy = scopy & cmChar & "Maturity Month"
                    scopy = scopy & "\" & "Begin Month"
                    scopy = scopy & "\" & "PD  Premium or Discount code"
                    If bmVALREREL53IsActive = False Then
                        scopy = scopy & "\" & "GL Income Account"
                        scopy = scopy & "\" & "GL Expense Account"
                        scopy = scopy & "\" & "Net Income/Expense"
                        scopy = scopy & "\" & "GL Liability Account"
                        scopy = scopy & "\" & "GL Asset Account"
                        scopy = scopy & "\" & "Net Liability/Asset"
                    Else
                        scopy = scopy & "\" & "N/A - General ledger module Income Account"
                        scopy = scopy & "\" & "N/A - General ledger module Expense Account"
                        scopy = scopy & "\" & "N/A - General ledger module Net Income/Expense"
                        scopy = scopy & "\" & "N/A - General ledger module Liability Account"
                        scopy = scopy & "\" & "N/A - General ledger module Asset Account"
                        scopy = scopy & "\" & "N/A - General ledger module Net Liability/Asset"
                    End If

                    scopy = scopy & "\" & "ID Record"
                    scopy = scopy & "\" & "Coupon Rate"
                    scopy = scopy & "\" & "Coupon Rate, rounded .25"
                    If bmVALREREL53IsActive = False Then
                        scopy = scopy & "\" & "RH-Row Headger Group"
                    Else
                        scopy = scopy & "\" & "N/A - General ledger module RH Group"
                    End If

                    scopy = scopy & "\" & "Group"
                    scopy = scopy & "\" & "Maturity year"
                    scopy = scopy & cmChar & "Desc" & cmChar & "Count"
                    scopy = scopy & cmChar & ListView1.Columns(1).Text
                    Dim stemp As String
                    ' Substring(0, 6) requires the column 2 heading to be at least six characters
                    ' long.
                    stemp = ListView1.Columns(2).Text.Substring(0, 6)
                    If iSecondPeriodMonths > 1 Then
                        scopy = scopy & cmChar & ListView1.Columns(2).Text
                    Else
                        scopy = scopy & cmChar & stemp & " Inc/Exp"
                    End If

                    scopy = scopy & cmChar & stemp & " Accumulated"
                    scopy = scopy & cmChar & stemp & saFName(26)
                    scopy = scopy & cmChar & ListView1.Columns(5).Text
                    scopy = scopy & cmChar & stemp & "CostBasis"
                    scopy = scopy & cmChar & "$Weighted Coupon Rate"

                    alGraph.Add(scopy)
                    ' Totals use indexes 1 to 8. Index 0 is never filled.
                    Dim Group(8) As Double

                    For i = 0 To almRecords.Count - 1

                        ' BIG processing loop
                        For j = 1 To 1
                            If (i + 1) Mod 50 = 0 Then
                                ' The progress bar is updated every 50 records.
                                psubmodLVUpdatePbar(2, "", i, 1)

                            End If

                            ' do group total also in second tab
                            modUnpack(almRecords(i))

                            If RB9.Checked Then
                                ' skip selected
                                If modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then Exit For ' selected
                            End If
                            scopy = "1"
                            ' The maturity date is samRecord(31) if nonblank, else samRecord(43)
                            ' if nonblank, else samRecord(22). A date such as "06/15/2030" becomes
                            ' "2030-06 " followed by modFunGetAlphaMonth's text, and the maturity
                            ' year group becomes "2030". Any nonblank date needs at least 10
                            ' characters.
                            stemp = samRecord(22)
                            If Trim(samRecord(43)) <> "" Then
                                stemp = samRecord(43)
                            End If
                            If Trim(samRecord(31)) <> "" Then
                                stemp = Trim(samRecord(31))
                            End If
                            Dim smaturitydatetemp As String
                            smaturitydatetemp = stemp
                            If stemp <> "" Then
                                stemp = stemp.Substring(6, 4) & "-" & stemp.Substring(0, 2) & " " & modFunGetAlphaMonth(stemp)
                            Else
                                stemp = "<blank value>"
                            End If
                            scopy = scopy & cmChar & stemp

                            stemp = samRecord(3)

                            If stemp <> "" Then
                                stemp = stemp.Substring(6, 4) & "-" & stemp.Substring(0, 2) & " " & modFunGetAlphaMonth(stemp)
                            Else
                                stemp = "<blank value>"
                            End If
                            scopy = scopy & "\" & stemp

                            scopy = scopy & "\" & UCase(samRecord(6))


                            ' For code "D", the samRecord(9) account fills the income slot and
                            ' samRecord(10) the liability slot, with expense and asset marked
                            ' "SKIP". Other codes fill the expense and asset slots instead. The
                            ' net labels follow the same choice.
                            If UCase(samRecord(6)) = "D" Then
                                scopy = scopy & "\" & samRecord(9)
                                scopy = scopy & "\" & "SKIP"
                                scopy = scopy & "\" & "Net Income"
                                scopy = scopy & "\" & samRecord(10)
                                scopy = scopy & "\" & "SKIP"
                                scopy = scopy & "\" & "Net Liability"
                            Else
                                scopy = scopy & "\" & "SKIP"
                                scopy = scopy & "\" & samRecord(9)
                                scopy = scopy & "\" & "Net Expense"
                                scopy = scopy & "\" & "SKIP"
                                scopy = scopy & "\" & samRecord(10)
                                scopy = scopy & "\" & "Net Asset"
                            End If


                            ' These five groups map ID Record to samRecord(30), Coupon Rate to
                            ' samRecord(1), RH to samRecord(32) and Group to samRecord(41). The
                            ' rounded coupon group is left empty.
                            scopy = scopy & "\" & samRecord(30)
                            scopy = scopy & "\" & samRecord(1)
                            scopy = scopy & "\"
                            scopy = scopy & "\" & samRecord(32)
                            scopy = scopy & "\" & samRecord(41)
                            If smaturitydatetemp <> "" Then
                                scopy = scopy & "\" & smaturitydatetemp.Substring(6, 4)
                            Else
                                scopy = scopy & "\" & "<blank value>"
                            End If
                            ' The Desc field stays empty and Count is "1", so the total row's
                            ' Count is the sum of data rows.
                            scopy = scopy & cmChar

                            scopy = scopy & cmChar & "1"

                            Dim isign As Decimal
                            isign = 1
                            ' Code "D" makes isign -1. Values marked babs are then negated, in
                            ' both the row text and the totals.
                            If UCase(samRecord(6)) = "D" Then
                                isign = -1
                            End If

                            Dim animporttoadd As Integer = 0
                            ' Values 1 to 8 come from samRecord 8, 24, 25, 26, 42, 29, 1 and 16.
                            ' Values 1 to 4 and 6 are multiplied by isign, so a "D" record with
                            ' samRecord(24) = "100" writes "-100.00" and lowers Group(2) by 100.
                            ' Every field used must convert with CDec or CDbl.
                            For ik = 1 To UBound(Group)
                                Dim babs = True
                                Select Case ik
                                    Case 1 ' CDbl(modDateYYMMToNumber(samRecord(3)))
                                        animporttoadd = 8

                                    Case 2
                                        animporttoadd = 24
                                    Case 3
                                        animporttoadd = 25
                                    Case 4
                                        animporttoadd = 26

                                    Case 5
                                        animporttoadd = 42
                                        babs = False

                                    Case 6
                                        animporttoadd = 29
                                    Case 7
                                        animporttoadd = 1
                                        babs = False
                                    Case 8
                                        animporttoadd = 16
                                        babs = False


                                End Select
                                ' Values 7 and 8 are written as the record's raw text but still
                                ' summed as Double.
                                If ik >= 7 AndAlso ik <= 8 Then
                                    scopy = scopy & cmChar & samRecord(animporttoadd)
                                    Group(ik) = Group(ik) + CDbl(samRecord(animporttoadd))

                                Else
                                    If babs Then
                                        scopy = scopy & cmChar & Format(CDec(samRecord(animporttoadd)) * isign, "#,##0.00")
                                        Group(ik) = Group(ik) + (CDec(samRecord(animporttoadd)) * isign)

                                    Else
                                        scopy = scopy & cmChar & Format(CDec(samRecord(animporttoadd)), "#,##0.00")
                                        Group(ik) = Group(ik) + (CDec(samRecord(animporttoadd)))

                                    End If

                                End If
                            Next

                            alGraph.Add(scopy)
                        Next j
                    Next i

                    ' The total row is "T", an empty field, an empty Desc, and a count equal to
                    ' alGraph.Count - 1. For 120 records with none skipped, that count is 120.
                    ' Totals 7 and 8 use five decimals and the others use two.
                    scopy = "T" & cmChar
                    scopy = scopy & cmChar & cmChar & (alGraph.Count - 1)
                    For i = 1 To UBound(Group)
                        If i >= 7 AndAlso i <= 8 Then
                            scopy = scopy & cmChar & Format(Group(i), "#0.00000")
                        Else
                            scopy = scopy & cmChar & Format(Group(i), "#,##0.00")
                        End If

                    Next i
                    alGraph.Add(scopy)
                    imGraphInputLV2Highlight = 4
                    psubmodLVUpdatePbar(2, "", almRecords.Count, 1)


            End Select

        End If
        qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Opening Graph Input screen ....", 0, 50)
        ' altemp holds the same string entries as alGraph. Rebuilding alGraph from it in the
        ' Finally leaves the list as it was before the dialog, whatever the dialog does to
        ' alGraph.
        Dim altemp As New ArrayList
        altemp.AddRange(alGraph)
        ' These flags tell the graph dialog the data is this kind of schedule. The Finally sets
        ' bmGraphisFASBBondsLoans to False and bmGraphIsTHRIFTYPstuff to True, whatever they were
        ' before.
        bmGraphIsTHRIFTYPstuff = False
        bmGraphisFASBBondsLoans = True
        bmGraphCountIsZero = False
        Dim fTest As New FormGraphInput
        Try
            fTest.ShowDialog(Me)


        Catch ex As Exception
            qsubOK(ex.ToString & smFeed & qfunPadForBiggerMsgBox(100), "An error occurred")
        Finally
            ' Runs even when the dialog throws, which the Catch above reports, so the graph
            ' flags, alGraph and the progress box are always reset.
            fTest.Dispose()

            qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100)
            qBoxGraph.Visible = False
            bmGraphisFASBBondsLoans = False
            bmGraphIsTHRIFTYPstuff = True
            Try
                alGraph = New ArrayList
                alGraph.AddRange(altemp)
            Catch ex As Exception
                LabelF6.Visible = False
            End Try
            smHelpDescription = ""
            imError = 0
        End Try
        ' The progress state is reset and alProgressBar cleared. Any error from doing so is
        ' ignored.
        Try
            psubmodLVUpdatePbar(3, "", 0, 0)
            alProgressBar = New ArrayList
        Catch ex As Exception

        End Try
        ' Width report 1 and the ListView1 font sizes are restored here, as after printing.
        imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Asks whether to copy the list as shown or with rows and columns switched. It then builds
    ''' salPage, saves it to smUSCcopyfile and loads that file onto the Clipboard.
    ''' </summary>
    Private Sub psubCopyListView()
        Cursor = Cursors.WaitCursor

        ' Report can be copied in its present format
        ' or rows and columns can be switched.
        ' The default will be the present format.
        Dim sQ As String = "The report can be copied in its current format or columns and rows can be switched." & smFeed
        sQ = sQ & smFeed
        sQ = sQ & "Yes = Current format" & smFeed
        sQ = sQ & "No  = Switch columns and rows" & smFeed
        sQ = sQ & smFeed
        ' The answer is "Y", "N" or "C", with "Y" as the default. "C" skips everything except the
        ' cleanup at the end.
        Dim sJunk As String = qfunMsgBox(sQ, "Output format?", "YNC", "Y", "")
        Refresh()

        If sJunk <> "C" Then
            qsubDoing(True, "Copying schedule")
            Cursor = Cursors.WaitCursor
            salPage = New ArrayList
            ' "Y" copies the rows as they stand. Any other answer except "C" uses the switched
            ' layout, called with 2.
            If sJunk = "Y" Then
                salPage = modfunListViewCopyRegular(ListView1, False)
            Else
                salPage = modfunListViewCopySwitch(ListView1, 2, False)
            End If
            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True

            Else

                bLVwasCopied = False
            End If
            Try
                ' The Clipboard is filled from the saved file, so a failure to save or to set the
                ' data goes to the Catch. qsubDoing(False) still runs after it.
                modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)
                qsubSetDataObjectFromAFile(smUSCcopyfile)
                Dim i As Integer
                ' The count reported is salPage.Count, the number of lines built by the copy
                ' function, not ListView1.Items.Count.
                i = salPage.Count

                sQ = i & modfunPlural(i, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed
                sQ = sQ & modDocfunHowToPaste()
                sQ = sQ & smFeed
                sQ = sQ & "The same data was also saved in this tab delimited file:" & smFeed
                sQ = sQ & ModdataFunGetOurFolderPathAndFileName(smUSCcopyfile) & smFeed
                sQ = sQ & smFeed
                sQ = sQ & smFeed

                qsubOK(sQ & qfunPadForBiggerMsgBox(100), "Copy complete")
            Catch ex As Exception
                Dim smsg As String
                smsg = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                qsubOK(smsg & qfunPadForBiggerMsgBox(100), "An error occurred")

            End Try
            qsubDoing(False, "")
        End If

        ' salPage is emptied on every path, including Cancel, so no copied lines are left for
        ' other methods that use it.
        salPage = New ArrayList
        ' The list takes the keyboard back from the copy's question and note, so F8 and F3 are heard again.
        ListView1.Focus()
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub
End Class
