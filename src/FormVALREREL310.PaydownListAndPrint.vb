' Turns imported spreadsheet rows into FASB loan change records, and prints or displays the form's
' ListView as a schedule report. pfunCreatePaydownList walks the rows and records each paydown (P)
' and rate change (R) under the most recent non-blank column A value. It hands rows after a
' CHANGES marker to pfunCHANGES, which also records payment changes (PC). Both functions return
' error text instead of throwing. psubPrintListView starts a worker thread whose body,
' psubPrintListViewThread, fills the shared salPage, RF/RD and MLV structures row by row. It then
' prints, shows a report view, or leaves salPage for PDF output, and resets the shared report
' globals at its end.
Imports System.Drawing.Color
Imports System.Windows.Forms.ListView
Imports System.Windows.Forms.ListViewItem
Imports System.Windows.Forms.ToolTip
Imports RENLAVO.ClsAccounts
Imports RENLAVO.clsLoan
Imports RENLAVO.clsLoanAmortization
Imports RENLAVO.ModCollectionsSort
Imports RENLAVO.ModColor
Imports RENLAVO.moddata
Imports RENLAVO.ModDataCollections
Imports RENLAVO.ModDocVALREREL
Imports RENLAVO.ModFASB

Partial Public Class FormVALREREL310
    Inherits MasterForm

    ''' <summary>
    ''' When set, the thread body neither prints nor clears salPage at the end, so the built page
    ''' lines survive for the PDF path.
    ''' </summary>
    Dim bDoingPDF As Boolean
    ''' <summary>
    ''' Passed on as smFormReportViewTotals while the report is built; this file only reads it.
    ''' </summary>
    Dim sScheduleTotalLines As String
    ''' <summary>
    ''' Number of trailing MLV entries removed after the rows are joined; zero or less removes none.
    ''' </summary>
    Dim iAmScheduleTotalLines As Integer
    ''' <summary>
    ''' Copied from psubPrintListView's argument so the worker thread, which takes no parameters,
    ''' can choose between printing and the report view.
    ''' </summary>
    Dim bUseReportView As Boolean

    ''' <summary>
    ''' Returns a list of messages, one per rejected row plus any cancel or overflow notice. The
    ''' accepted changes themselves go into the FASB change array through
    ''' modsubFASBChangesIntoArray. The list is empty when paydowns are not allowed, when there is
    ''' at most one row, or when every row was accepted.
    ''' </summary>
    Private Function pfunCreatePaydownList(alin As ArrayList) As ArrayList
        pfunCreatePaydownList = New ArrayList
        Dim bChangesFound As Boolean
        Dim rc As Double

        bChangesFound = False
        If bAllowFASBLoanPaydown Then
            Try
                ' A header-only or empty input has nothing to process, so nothing is reported.
                If alin.Count > 1 Then
                    qsubPBar(-1, alin.Count, "Creating Changes file " & Format(alin.Count, "#,##0") & " rows ....")
                    rc = 0
                    Dim sLastNonBlankCol As String = ""
                    Dim saryField() As String
                    ' The first row is not parsed for changes; its column A only seeds the key
                    ' under which the following change rows are recorded.
                    saryField = Split(alin(0), cmChar, -1, CompareMethod.Text)
                    sLastNonBlankCol = UCase(Trim(saryField(0)))
                    For iRow As Integer = 1 To alin.Count - 1
                        rc = rc + 1
                        ' Progress is updated and cancel checked only on every 100th row; a cancel
                        ' stops before that row is read.
                        If rc Mod 100 = 0 Then
                            ModForm.qsubPBar(rc, 0, " ")
                            If bmCancelPBar Then Exit For
                        End If
                        Dim sRow As String
                        ' Reported row numbers are 1-based spreadsheet rows: iRow 1, the second
                        ' line, is shown as "Row 2".
                        sRow = "Row " & iRow + 1
                        ' Single-pass loop: each Exit For below abandons only the current row, not
                        ' the outer row loop.
                        For imAttempt As Integer = 1 To 1
                            Dim sImportDate As String = ""
                            Try
                                saryField = Split(alin(iRow), cmChar, -1, CompareMethod.Text)
                                ' The CHANGES marker row itself produces nothing; every later row
                                ' goes through the CHANGES branch below instead of the P/R
                                ' parsing.
                                If UCase(Trim(saryField(0))) = "CHANGES" Then
                                    bChangesFound = True
                                    saryField(0) = ""
                                    Exit For
                                End If
                                ' In the CHANGES section, rows with an empty column A are skipped,
                                ' and any error returned by pfunCHANGES is prefixed with the row
                                ' number.
                                If bChangesFound Then
                                    If saryField(0) = "" Then
                                    Else
                                        Dim sRes As String = pfunCHANGES(alin(iRow))
                                        If sRes <> "" Then
                                            pfunCreatePaydownList.Add("CHANGES" & " - " & sRow & " " & sRes)
                                        End If
                                    End If
                                    Exit For
                                End If
                                ' "#" rows default to a rate change. They become a paydown only
                                ' when column H holds a nonzero number; a non-numeric column H
                                ' silently leaves them as a rate change.
                                If Len(saryField(0)) > 0 Then
                                    If Trim(saryField(0)).Substring(0, 1) = "#" Then
                                        'assume rows that begin with # are special.
                                        saryField(0) = "R"
                                        If UBound(saryField) > 6 Then
                                            'Column H: are we dealing with rates or paydowns?
                                            If Trim(saryField(7)) <> "" Then
                                                Try
                                                    'check for paydown
                                                    If CDbl(saryField(7)) <> 0 Then _
                                                        saryField(0) = "P"
                                                Catch ex As Exception
                                                End Try
                                            End If
                                        End If
                                    End If
                                End If
                                ' Both change branches clear column A after reading the row. P
                                ' needs column H (at least 8 columns) and R needs column G (at
                                ' least 7).
                                Select Case Trim(UCase(saryField(0)))
                                    Case "P" 'this means 2 transactions
                                        'pay down date from column B
                                        If UBound(saryField) > 6 Then
                                            sImportDate = Trim(saryField(1))
                                            saryField(0) = ""
                                            'pay down amount from Column H
                                            Dim cAmount As Decimal
                                            Dim sAmount As String
                                            Try
                                                cAmount = CDec(saryField(7))
                                                sAmount = Format(cAmount, "#,##0.00")
                                                ' Zero or negative paydowns are rejected; e.g. a
                                                ' column H of "-50" on the fifth line adds "Row 5
                                                ' Paydown detected with invalid Column H Paydown
                                                ' amount= -50" and skips the row.
                                                If cAmount <= 0 Then
                                                    pfunCreatePaydownList.Add(sRow & " Paydown detected with invalid Column H Paydown amount= " & saryField(7))
                                                    Exit For
                                                End If
                                                Try
                                                    ' imError is zeroed before the date check and read
                                                    ' right after it. A blank column B forces it to 1,
                                                    ' so blank dates fail too, and it is zeroed again
                                                    ' before reporting so the shared flag is not left
                                                    ' set.
                                                    imError = 0
                                                    If sImportDate <> "" Then
                                                        sImportDate = ModDataTestImportDate(sImportDate)
                                                    Else
                                                        imError = 1 'force it
                                                    End If
                                                    If imError <> 0 Then
                                                        imError = 0
                                                        pfunCreatePaydownList.Add(sRow & " Paydown detected with invalid Column B Paydown date= " & sImportDate)
                                                        Exit For
                                                    End If
                                                    ' The paydown is recorded before the optional column
                                                    ' G rate. A bad or non-positive rate there is
                                                    ' ignored and does not undo the paydown.
                                                    modsubFASBChangesIntoArray("P", sLastNonBlankCol, sImportDate, sAmount)
                                                    Try
                                                        'pay change rate from column G
                                                        If Trim(saryField(6)) <> "" Then
                                                            cAmount = CDec(saryField(6))
                                                            If cAmount > 0 Then
                                                                sAmount = Format(cAmount, "#0.00000")
                                                                modsubFASBChangesIntoArray("R", sLastNonBlankCol, sImportDate, sAmount)
                                                            End If
                                                        End If
                                                    Catch ex As Exception
                                                    End Try
                                                Catch ex As Exception
                                                    pfunCreatePaydownList.Add(sRow & " Paydown detected with invalid Column B Paydown date= " & saryField(1))
                                                    Exit For
                                                End Try
                                            Catch ex As Exception
                                                pfunCreatePaydownList.Add(sRow & " Paydown detected with invalid Column H Paydown amount= " & saryField(7))
                                                Exit For
                                            End Try
                                        Else
                                            pfunCreatePaydownList.Add(sRow & " Paydown detected with invalid number of columns.")
                                            Exit For
                                        End If
                                    Case "R"
                                        If UBound(saryField) > 5 Then
                                            sImportDate = Trim(saryField(1))
                                            saryField(0) = ""
                                            'pay change rate from column G
                                            Dim cAmount As Decimal
                                            Dim sAmount As String
                                            Try
                                                ' In an R row column G is mandatory and must be
                                                ' positive; the rate is kept to five decimals, e.g.
                                                ' 4.25 becomes "4.25000".
                                                cAmount = CDec(saryField(6))
                                                sAmount = Format(cAmount, "#0.00000")
                                                If cAmount <= 0 Then
                                                    pfunCreatePaydownList.Add(sRow & " Rate change detected with invalid Column G new Rate = " & saryField(6))
                                                    Exit For
                                                End If
                                                Try
                                                    imError = 0
                                                    If sImportDate <> "" Then
                                                        sImportDate = ModDataTestImportDate(sImportDate)
                                                    Else
                                                        imError = 1 'force it
                                                    End If
                                                    If imError <> 0 Then
                                                        imError = 0
                                                        pfunCreatePaydownList.Add(sRow & " Rate change detected with invalid Column B rate change date= " & sImportDate)

                                                        Exit For
                                                    End If
                                                    ' The rate is recorded first. An optional positive
                                                    ' column H paydown on the same date is then added,
                                                    ' formatted with "#0.00000" rather than the
                                                    ' "#,##0.00" of the P branch, and parse failures
                                                    ' there are ignored.
                                                    modsubFASBChangesIntoArray("R", sLastNonBlankCol, sImportDate, sAmount)
                                                    Try
                                                        'pay down amount from column H
                                                        If UBound(saryField) > 6 Then
                                                            If Trim(saryField(7)) <> "" Then
                                                                cAmount = CDec(saryField(7))
                                                                If cAmount > 0 Then
                                                                    sAmount = Format(cAmount, "#0.00000")
                                                                    modsubFASBChangesIntoArray("P", sLastNonBlankCol, sImportDate, sAmount)
                                                                End If
                                                            End If
                                                        End If
                                                    Catch ex As Exception
                                                    End Try
                                                Catch ex As Exception
                                                    pfunCreatePaydownList.Add(sRow & " Rate change detected with invalid Column B rate change date " & saryField(1))
                                                    Exit For
                                                End Try
                                            Catch ex As Exception
                                                pfunCreatePaydownList.Add(sRow & " Rate change detected with invalid Column G new Rate = " & saryField(6))
                                                Exit For
                                            End Try
                                        Else
                                            pfunCreatePaydownList.Add(sRow & " Rate change detected with invalid number of columns.")

                                            Exit For
                                        End If
                                    ' Any other non-blank column A text becomes the key for the
                                    ' change rows below it. Unlike the first row's value, it is
                                    ' kept untrimmed and in its original case.
                                    Case Else
                                        If Trim(saryField(0)) <> "" Then
                                            sLastNonBlankCol = saryField(0)
                                        End If
                                End Select
                            Catch ex As Exception
                            End Try
                        Next
                        ' Every entry is an error, so once the count passes imMaxFASBimporterrors
                        ' a final notice is added and no more rows are read.
                        If pfunCreatePaydownList.Count > imMaxFASBimporterrors Then
                            pfunCreatePaydownList.Add("More than " & Format(imMaxFASBimporterrors, "#0") & " errors.  Canceling process.")
                            Exit For
                        End If
                    Next
                    ' Pushes the bar past the row total so it completes, also after a cancel.
                    ModForm.qsubPBar(alin.Count + 3, 0, "")
                    If bmCancelPBar Then
                        pfunCreatePaydownList.Add("Canceled ...")
                    End If
                End If
            Catch
                ' A failure outside the per-row handling ends the whole scan with this single
                ' generic message added.
                pfunCreatePaydownList.Add("Unknown error while trying to create Paydowns and Rate Change list")
            End Try
        End If
    End Function

    ''' <summary>
    ''' Handles one row after the CHANGES marker and returns the first error text, or "" when the
    ''' row was accepted or skipped. Rows with 6 or fewer columns, or a blank column B, are skipped
    ''' without error. Changes are recorded in column order G, H, K, so an error in a later column
    ''' leaves the earlier changes already recorded.
    ''' </summary>
    Private Function pfunCHANGES(sInput As String) As String
        pfunCHANGES = ""
        Dim sary() As String
        sary = Split(sInput, cmChar, -1, CompareMethod.Text)
        Try
            If UBound(sary) > 5 Then
                'Column A  = blank unless there is a rate change on column K
                'Column B  = effective date of changes below
                'Column C  = payment of detail amortization schedule for $
                'Column D  = payment of loan on that date
                'Column E  = interest rate based on actual 360  day year
                'Column F  = interest on Total Accrued Interest
                'Column G  = principal balance amount on that date

                Dim sImportDate As String = ""
                ' Single-pass loop so Exit For ends processing of this row at the first error.
                For i As Integer = 1 To 1
                    If Trim(sary(1)) = "" Then Exit For
                    sImportDate = Trim(sary(1))
                    imError = 0
                    If sImportDate <> "" Then
                        sImportDate = ModDataTestImportDate(sImportDate)
                    Else
                        imError = 1 'force it
                    End If
                    If imError <> 0 Then
                        imError = 0
                        pfunCHANGES = "CHANGES detected with invalid Column B Paydown date= " & sImportDate
                        Exit For
                    End If

                    ' The validated date is passed through modfunFASBcheckfor28th, and its result
                    ' is the date used for every change on this row.
                    sImportDate = modfunFASBcheckfor28th(sImportDate)
                    ' Here the key comes from this row's own column A, not from any earlier row.
                    Dim sLastNonBlankCol As String = Trim(sary(0))

                    ' The code reads column G as the new rate, not the balance described above; it
                    ' must be positive and is kept to five decimals.
                    If Trim(sary(6)) <> "" Then
                        Dim cAmount As Decimal
                        Dim sAmount As String
                        Try
                            cAmount = CDec(sary(6))
                            sAmount = Format(cAmount, "#0.00000")
                            If cAmount <= 0 Then
                                pfunCHANGES = "Rate change detected with invalid Column G new Rate = " & sary(6)
                                Exit For
                            End If
                            Try
                                modsubFASBChangesIntoArray("R", sLastNonBlankCol, sImportDate, sAmount)
                            Catch ex As Exception
                                pfunCHANGES = "Error: " & ex.Message.ToString
                                Exit For
                            End Try
                        Catch ex As Exception
                            pfunCHANGES = "Rate change detected with invalid Column G new Rate = " & sary(6)
                            Exit For
                        End Try
                    End If
                    If UBound(sary) > 6 Then
                        If Trim(sary(7)) <> "" Then
                            For intloop As Integer = 1 To 1
                                'Column H  = principal amount of payment above (if payment is interest only this will be blank or $0. If payment is Regular, this shall equal principal paid with payment)
                                Dim cAmount As Decimal
                                Dim sAmount As String
                                Try
                                    cAmount = CDec(sary(7))
                                    sAmount = Format(cAmount, "#,##0.00")
                                    ' A zero column H records nothing and is not an error; only
                                    ' negative amounts are rejected.
                                    If cAmount = 0 Then Exit For
                                    If cAmount < 0 Then
                                        pfunCHANGES = "Paydown detected with invalid Column H Paydown amount= " & sary(7)
                                        Exit For
                                    End If
                                    Try
                                        modsubFASBChangesIntoArray("P", sLastNonBlankCol, sImportDate, sAmount)
                                    Catch ex As Exception
                                        pfunCHANGES = "Error: " & ex.Message.ToString
                                        Exit For
                                    End Try
                                Catch ex As Exception
                                    pfunCHANGES = "Paydown detected with invalid Column H Paydown amount= " & sary(7)
                                    Exit For
                                End Try
                            Next
                        End If
                    End If
                    ' Column K needs at least 11 columns. A positive value is recorded as a
                    ' payment change, while zero or negative values are ignored without error.
                    If UBound(sary) > 9 Then
                        If Trim(sary(10)) <> "" Then
                            Dim rcPayment As Double
                            Try
                                rcPayment = CDbl(sary(10))
                                If rcPayment > 0 Then
                                    'this is for forced payment changes on Prepayment screen like received partial payment of 270.00 would adjust payment to 460.00 not change rate and payment combined
                                    modsubFASBChangesIntoArray("PC", sLastNonBlankCol, sImportDate, Format(rcPayment, "#,##0.00"))
                                End If
                            Catch ex As Exception
                                pfunCHANGES = "Payment change detected with invalid Column K new payment of " & sary(10)
                                Exit For
                            End Try
                        End If
                    End If
                Next
            End If
        Catch
            pfunCHANGES = "Unknown error with CHANGES on this row."
        End Try
    End Function

    ''' <summary>
    ''' Runs the report build on a separate thread: the thread object is created first, then handed
    ''' with this form to qsubPBarStartoThread. Afterwards the ListView font sizes are reapplied
    ''' and, unless a PDF is being built, salPage is emptied.
    ''' </summary>
    Private Sub psubPrintListView(buseRV As Boolean)
        bUseReportView = buseRV
        Me.Cursor = Cursors.WaitCursor
        bmCancelPBar = False
        oThread = New Threading.Thread(AddressOf psubPrintListViewThreadStart)
        qsubPBarStartoThread(Me, "Reports")
        ' Resets the report-view width selector to 1, the same value the thread body restores
        ' after showing the report view.
        ModListView.imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New System.Collections.ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        If Not bDoingPDF Then salPage = New ArrayList
        bmCancelPBar = False
        qsubDoing(False, "")
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Thread entry point that wraps the body with the progress-bar begin and end calls. Any
    ''' exception is reported through qsubThreadExError, and in that case qsubPBarEndoThread is not
    ''' reached. imError is zeroed on both paths.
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
        Dim iTotal As Integer = Me.ListView1.Items.Count
        qsubPBar(-1, iTotal, "Formatting " & Format(iTotal, "#,##0") & " rows for the next display")
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        ' The on-screen title uses the header text of ListView column 3 after "as of".
        MLVText = modfunUSCname(smUSCchoice) & smFeed
        MLVText = MLVText & "Calculation, Accumulated and Balances" & " as of " & Me.ListView1.Columns(3).Text & smFeed
        salPage = New ArrayList
        salPage.Add(cmLineOne)
        salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
        ' imTitleLines counts the salPage heading lines: cmLineOne, the name line, the underline
        ' marker and the column header line added below. That gives 4, or 5 with the multiple-fees
        ' header.
        imTitleLines = 4

        If (bmVALREREL10ImportMultipleFees) AndAlso Not smVALREREL10ImportMultipleFeesTheirColumnHeaders = "" Then
            MLVText = MLVText & smVALREREL10ImportMultipleFeesTheirColumnHeaders & smFeed
            salPage.Add(smVALREREL10ImportMultipleFeesTheirColumnHeaders)
            imTitleLines = imTitleLines + 1
        End If
        salPage.Add("<Underline>")
        ' The shared printer and orientation flags are saved so they can be restored after the
        ' forced landscape output, on success and on error.
        Dim brpLast As Boolean = bmReportPrinter
        Dim blandLast As Boolean = bmLandscape
        Try
            ' RF and RD have 13 entries, index-matched to ListView columns 0–12. RD holds header
            ' text for the first join, then is refilled before each row's modfunListViewJoin call.
            ReDim RF(12), RD(12)
            RF(0) = "L19" 'Schedule#        0
            RF(1) = "R07" 'Due date         4
            RF(2) = "R13" 'Principal        5
            RF(3) = "R13" 'Interest         7
            RF(4) = "R13" 'Total            8
            RF(5) = "R13" 'PITC Bal         6
            RF(6) = "R14" 'Curt Int         9
            RF(7) = "R14" 'Unpd Int         24
            RF(8) = "R08" 'Escrow acct      11+14
            RF(9) = "R03" 'ColH Status      10
            RF(10) = "R06" 'days            22
            RF(11) = "R02" 'Col1 Entry      1
            RF(12) = "R04" 'Bal due         30
            smFormReportViewSortStuff = ""
            Dim imRFcol As Integer
            ' The sort spec is the 13 format codes, each followed by cmChar, then the smColyJoin
            ' list.
            For imRFcol = 0 To 12
                RD(imRFcol) = Trim(Me.ListView1.Columns(imRFcol).Text)
                smFormReportViewSortStuff = smFormReportViewSortStuff & RF(imRFcol) & cmChar
            Next
            salPage.Add(modfunListViewJoin("C"))
            Dim smColyJoin As String = "30,4,5,8,24,25,26,27,3,7,29,30,30"
            smFormReportViewSortStuff = smFormReportViewSortStuff & smColyJoin
            smFormReportViewTotals = sScheduleTotalLines
            Dim imL As Integer = 0
            For imL = 0 To Me.ListView1.Items.Count - 1
                ' Progress is updated every 25 rows, and a cancel jumps to cleanup, skipping print
                ' and display. Landscape and printer flags are only changed after this loop, so
                ' skipping their restore leaves them unchanged.
                If (imL + 1) Mod 25 = 0 Then
                    qsubPBar(imL + 1, 0, " ")
                    If bmCancelPBar Then GoTo EndScheduleCalendarDisplaystilWorking
                End If
                Dim imSIcount As Integer = 12
                ' When a row has fewer than 13 subitems, only those entries are filled from the
                ' row. The remaining RD entries are set to blank.
                If Me.ListView1.Items(imL).SubItems.Count < 13 Then imSIcount = Me.ListView1.Items(imL).SubItems.Count - 1
                ' E.g. a row with 9 subitems gives imSIcount 8: RD(0) to RD(8) get its text and
                ' RD(9) to RD(12) are blank.
                For imRFcol = 0 To 12
                    RD(imRFcol) = If(imRFcol <= imSIcount, Trim(Me.ListView1.Items(imL).SubItems(imRFcol).Text), "")
                Next
                salPage.Add(modfunListViewJoin("Y"))
            Next
            Try
                ' Drops the last iAmScheduleTotalLines entries of MLV; e.g. with 3 and 50 entries,
                ' entries 48–50 go. When MLV holds 3 or fewer, nothing is removed, and failures
                ' here are ignored.
                If iAmScheduleTotalLines > 0 Then
                    If MLV.Count > iAmScheduleTotalLines Then
                        For imL = 0 To iAmScheduleTotalLines - 1
                            MLV.RemoveAt(MLV.Count - 1)
                        Next
                    End If
                End If
            Catch ex As Exception
            End Try
            ' This schedule is always output in landscape and not on the report printer.
            bmLandscape = True
            bmReportPrinter = False
            ' Without the report view the document is printed, unless a PDF is being built, in
            ' which case only salPage is kept.
            If Not bUseReportView Then
                If Not bDoingPDF Then qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
            Else
                bmAllowPBarToCancel = True
                imRVWidthReportNumber = 10
                bmAllowPBarToCancel = True 'but its not a separate thread
                ' One Excel format letter per column, in the same 13-column order as RF.
                smPopulateExcelWithColorColumnFormats = "A,R,M,M,M,M,M,M,D,N,R,A,N"
                qfunOpenAForm(FPBarForm, "REPORTVIEW")
                bmAllowPBarToCancel = False
                imRVWidthReportNumber = 1
                bmCancelPBar = False
            End If
            bmReportPrinter = brpLast
            bmLandscape = blandLast
        Catch ex As Exception
            bmReportPrinter = brpLast
            bmLandscape = blandLast
            ' Err.Description plus the full exception are shown in a padded message box; execution
            ' then continues to the cleanup below.
            Dim Msg As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
            qsubOK(Msg & qfunPadForBiggerMsgBox(300), "An error occurred")
        End Try

' Reached after normal completion, a caught error or a cancel. It clears the shared report
' globals, reapplies fonts, completes the progress bar and empties the MLV buffers.
EndScheduleCalendarDisplaystilWorking:
        bmAllowPBarToCancel = False
        smFormReportViewSortStuff = ""
        smFormReportViewTotals = ""
        alModColorChangeFontsForTheseForms = New System.Collections.ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        qsubPBar(iTotal + 1, 0, " ")
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = MLVText & ""
        If Not bDoingPDF Then salPage = New ArrayList

        ' via THREAD
    End Sub


End Class
