' Turns imported delimited rows into paydown, rate-change and payment-change records for loans,
' and prints or report-views the form's schedule list. pfunCreatePaydownList walks the rows and
' tracks the current loan key from plain rows. It handles P, R and # rows itself and passes each
' nonblank row after a CHANGES marker to pfunCHANGES. Both record accepted changes through
' modsubFASBChangesIntoArray and return error text instead of throwing. psubPrintListView starts a
' worker that runs psubPrintListViewThread, which fills shared page and column globals from
' ListView1, prints or opens the report view, then clears those globals.
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports System.IO
Partial Public Class FormVALREREL141 : Inherits MasterForm

    ''' <summary>
    ''' When True, page lines in salPage are built but not printed and are kept afterwards for the
    ''' PDF path; both printing methods skip clearing salPage in that case.
    ''' </summary>
    Private bDoingPDF As Boolean
    ''' <summary>
    ''' Returns error and status messages only; accepted changes are recorded through
    ''' modsubFASBChangesIntoArray as a side effect. An empty result means every row was accepted,
    ''' or that FASB paydowns are disabled. Row 0 is a header whose column A seeds the loan key.
    ''' </summary>
    Private Function pfunCreatePaydownList(alin As ArrayList) As ArrayList

        pfunCreatePaydownList = New ArrayList

        Dim bUseThis As Boolean = False

        ' When disabled, an empty list comes back and nothing is recorded.
        If bAllowFASBLoanPaydown = False Then
            Exit Function
        End If

        Try
            ' A header-only or empty input has no data rows, so the empty list returns before the
            ' progress bar is touched.
            If alin.Count <= 1 Then
                Exit Function
            End If
            qsubPBar(-1, alin.Count, "Creating Changes file " & Format(alin.Count, "#,##0") & " rows ....")


            Dim dProgress As Double = 0
            Dim sSavedLN As String = ""
            'output field descriptions
            Dim sTest As String() = Split(alin(0), cmChar, -1, CompareMethod.Text)

            ' The header's column A, trimmed and upper-cased, is the loan key for P, R and # rows
            ' until a plain row replaces it.
            sSavedLN = UCase(Trim(sTest(0)))

            Dim ir As Integer
            Dim ic As Integer
            For ir = 1 To alin.Count - 1 Step 1

                dProgress += 1
                ' Progress and cancel are checked every 100th row; a cancel leaves the loop and
                ' later adds "Canceled ...".
                If dProgress Mod 100 = 0 Then
                    ModForm.qsubPBar(dProgress, 0, " ")
                    If bmCancelPBar = True Then
                        Exit For
                    End If
                End If

                ' Messages use 1-based numbering to match the sheet: ir = 1, the second line, is
                ' reported as "Row 2".
                Dim sRow As String = "Row " & (ir + 1)

                ' Single-pass loop, so each Exit For below abandons the rest of this row and falls
                ' through to the error-limit check.
                For ic = 1 To 1

                    Dim sDT As String = ""

                    Try
                        'output field descriptions
                        sTest = Split(alin(ir), cmChar, -1, CompareMethod.Text)

                        ' The CHANGES marker switches every later row to CHANGES handling; the
                        ' marker row itself records nothing.
                        If UCase(Trim(sTest(0))) = "CHANGES" Then
                            bUseThis = True
                            sTest(0) = ""
                            Exit For
                        End If

                        Dim sRS As String
                        ' In CHANGES mode, rows with an empty column A are skipped; other rows go
                        ' whole to pfunCHANGES, and any nonempty return is logged with the row
                        ' number.
                        If bUseThis Then
                            If sTest(0) <> "" Then
                                sRS = pfunCHANGES(alin(ir))
                                If sRS <> "" Then
                                    pfunCreatePaydownList.Add("CHANGES - " & sRow & " " & sRS)
                                End If
                            End If
                            Exit For
                        Else

                            ' Before the marker, a column A starting with "#" becomes a rate row,
                            ' or a paydown row when column H holds a nonzero number. For example,
                            ' "#12" with H = 500 becomes P; with H blank or non-numeric it stays
                            ' R.
                            If Len(sTest(0)) > 0 Then
                                If Trim(sTest(0)).Substring(0, 1) = "#" Then
                                    sTest(0) = "R"
                                    If UBound(sTest) > 6 Then
                                        If Trim(sTest(7)) <> "" Then
                                            Try
                                                Dim dataBB As Double = sTest(7)
                                                If dataBB <> 0 Then
                                                    sTest(0) = "P"
                                                End If
                                            Catch ex As Exception
                                                ' do nothing
                                            End Try

                                        End If
                                    End If

                                End If
                            End If

                            ' Field indexes follow the sheet columns: B = 1, G = 6, H = 7.
                            Select Case Trim(UCase(sTest(0)))
                                Case "P"
                                    ' P rows need at least eight fields, through column H.
                                    If UBound(sTest) > 6 Then
                                        sDT = Trim(sTest(1))
                                        sTest(0) = ""

                                        Try
                                            ' A non-numeric H throws on conversion and is reported
                                            ' by the outer Catch as a Column H error; zero or
                                            ' negative amounts are logged here. The format turns
                                            ' 1234.5 into "1,234.50".
                                            Dim dataPAYa As Decimal = sTest(7)
                                            Dim sPaydown As String = Format(dataPAYa, "#,##0.00")
                                            If dataPAYa <= 0 Then
                                                pfunCreatePaydownList.Add(sRow & " Paydown detected with invalid Column H Paydown amount= " & sTest(7))
                                                Exit For
                                            End If
                                            Try
                                                ' imError is cleared before the date conversion and
                                                ' read after it, so a failed conversion shows up
                                                ' there; a blank date forces 1. It is cleared again
                                                ' before logging so the next row starts clean.
                                                imError = 0
                                                If sDT <> "" Then
                                                    sDT = ModDataTestImportDate(sDT)
                                                Else : imError = 1
                                                End If
                                                If imError <> 0 Then
                                                    imError = 0
                                                    pfunCreatePaydownList.Add(sRow & " Paydown detected with invalid Column B Paydown date= " & sDT)
                                                    Exit For
                                                End If
                                                ' The paydown is recorded under the current loan key
                                                ' with the converted date.
                                                modsubFASBChangesIntoArray("P", sSavedLN, sDT, sPaydown)

                                                ' An optional rate in column G is recorded as R on
                                                ' the same date with five decimals (4.25 becomes
                                                ' "4.25000"). A bad or non-positive value is ignored
                                                ' silently, and the paydown stays recorded.
                                                Try
                                                    If Trim(sTest(6)) <> "" Then
                                                        dataPAYa = sTest(6)
                                                        If dataPAYa > 0 Then
                                                            sPaydown = Format(dataPAYa, "#0.00000")
                                                            modsubFASBChangesIntoArray("R", sSavedLN, sDT, sPaydown)
                                                        End If
                                                    End If
                                                Catch
                                                End Try

                                            Catch
                                                ' Any exception while converting the date or
                                                ' recording lands here and is reported as a date
                                                ' problem with the raw column B text.
                                                pfunCreatePaydownList.Add(sRow & " Paydown detected with invalid Column B Paydown date= " & sTest(1))
                                                Exit For
                                            End Try
                                        Catch ex As Exception
                                            pfunCreatePaydownList.Add(sRow & " Paydown detected with invalid Column H Paydown amount= " & sTest(7))
                                            Exit For
                                        End Try
                                    Else
                                        pfunCreatePaydownList.Add(sRow & " Paydown detected with invalid number of columns.")
                                        Exit For
                                    End If

                                Case "R"
                                    ' R rows need seven fields, through column G; column H is
                                    ' optional.
                                    If UBound(sTest) > 5 Then
                                        sDT = Trim(sTest(1))
                                        sTest(0) = ""

                                        Try
                                            ' A non-numeric G lands in the outer Catch, which
                                            ' gives the same message as a non-positive rate.
                                            Dim data0 As Decimal = sTest(6)
                                            Dim sRate0 As String = Format(data0, "#0.00000")
                                            If data0 <= 0 Then
                                                pfunCreatePaydownList.Add(sRow & " Rate change detected with invalid Column G new Rate = " & sTest(6))
                                                Exit For
                                            End If

                                            Try
                                                imError = 0
                                                If sDT <> "" Then
                                                    sDT = ModDataTestImportDate(sDT)
                                                Else : imError = 1
                                                End If
                                                If imError <> 0 Then
                                                    imError = 0
                                                    pfunCreatePaydownList.Add(sRow & " Rate change detected with invalid Column B rate change date= " & sDT)
                                                    Exit For
                                                End If
                                                ' The rate is recorded under the current loan key.
                                                modsubFASBChangesIntoArray("R", sSavedLN, sDT, sRate0)

                                                ' An optional positive paydown in column H is
                                                ' recorded as P; here it is formatted with five
                                                ' decimals, not the two used for P rows. Errors in
                                                ' it are ignored.
                                                Try
                                                    If UBound(sTest) > 6 Then
                                                        If Trim(sTest(7)) <> "" Then
                                                            data0 = sTest(7)
                                                            If data0 > 0 Then
                                                                sRate0 = Format(data0, "#0.00000")
                                                                modsubFASBChangesIntoArray("P", sSavedLN, sDT, sRate0)
                                                            End If
                                                        End If
                                                    End If
                                                Catch
                                                End Try

                                            Catch
                                                pfunCreatePaydownList.Add(sRow & " Rate change detected with invalid Column B rate change date " & sTest(1))
                                                Exit For
                                            End Try
                                        Catch
                                            pfunCreatePaydownList.Add(sRow & " Rate change detected with invalid Column G new Rate = " & sTest(6))
                                            Exit For
                                        End Try
                                    Else
                                        pfunCreatePaydownList.Add(sRow & " Rate change detected with invalid number of columns.")
                                        Exit For
                                    End If

                                ' Any other nonblank column A becomes the loan key for the rows
                                ' that follow. Unlike the header value, it is stored as written,
                                ' without trimming or upper-casing.
                                Case Else
                                    If Trim(sTest(0)) <> "" Then
                                        sSavedLN = sTest(0)
                                    End If
                            End Select

                        End If

                    Catch

                    End Try

                Next

                ' Checked after each row. With a limit of 50, processing stops once 51 messages
                ' exist, and this notice makes 52.
                If pfunCreatePaydownList.Count > imMaxFASBimporterrors Then
                    pfunCreatePaydownList.Add("More than " & Format(imMaxFASBimporterrors, "#0") & " errors.  Canceling process.")
                    Exit For
                End If
            Next

            ' Pushes progress past the row count so the bar finishes.
            ModForm.qsubPBar(alin.Count + 3, 0, "")

            If bmCancelPBar = True Then
                pfunCreatePaydownList.Add("Canceled ...")
            End If

        Catch
            ' Anything escaping the per-row Try, such as a failure splitting the header, adds this
            ' message after whatever was already collected.
            pfunCreatePaydownList.Add("Unknown error while trying to create Paydowns and Rate Change list")
        End Try
    End Function
    ''' <summary>
    ''' Applies one CHANGES row: loan key in A, date in B, new rate in G, paydown in H, new payment
    ''' in K. Returns "" when the row is accepted or skipped, otherwise an error text; changes
    ''' recorded before the error stay recorded.
    ''' </summary>
    Private Function pfunCHANGES(sInput As String) As String
        pfunCHANGES = ""

        Dim sTest As String() = Split(sInput, cmChar, -1, CompareMethod.Text)
        Try
            ' Rows with fewer than seven fields are ignored and return "".
            If UBound(sTest) > 5 Then

                Dim sChangeDate As String = ""

                Dim ir As Integer

                ' Single-pass loop, so Exit For ends processing of this row.
                For ir = 1 To 1


                    ' A blank column B skips the row without a message.
                    If Trim(sTest(1)) = "" Then
                        Exit For
                    End If
                    sChangeDate = Trim(sTest(1))
                    imError = 0
                    If sChangeDate <> "" Then
                        sChangeDate = ModDataTestImportDate(sChangeDate)
                    Else : imError = 1
                    End If
                    If imError <> 0 Then
                        imError = 0
                        pfunCHANGES = "CHANGES detected with invalid Column B Paydown date= " & sChangeDate
                        Exit For
                    Else
                        ' A valid date is passed through modfunFASBcheckfor28th, and the result is
                        ' used for every record from this row.
                        sChangeDate = modfunFASBcheckfor28th(sChangeDate)
                    End If

                    'ok datestuff have
                    Dim sColumnA As String = Trim(sTest(0))

                    ' R rate change
                    If Trim(sTest(6)) <> "" Then
                        ' A nonblank G must parse as a positive Decimal; otherwise the error is
                        ' returned and H and K are not processed.
                        Try
                            Dim data0 As Decimal = sTest(6)
                            Dim sRate0 As String = Format(data0, "#0.00000")
                            If data0 <= 0 Then
                                pfunCHANGES = "Rate change detected with invalid Column G new Rate = " & sTest(6)
                                Exit For
                            End If

                            Try
                                modsubFASBChangesIntoArray("R", sColumnA, sChangeDate, sRate0)
                            Catch ex As Exception
                                ' A failure inside the recording call returns its exception
                                ' message.
                                pfunCHANGES = "Error: " & ex.Message.ToString
                                Exit For
                            End Try

                        Catch
                            pfunCHANGES = "Rate change detected with invalid Column G new Rate = " & sTest(6)
                            Exit For
                        End Try
                    End If

                    'paydown
                    If UBound(sTest) > 6 Then

                        ' Exit For inside this inner loop leaves only that loop. Column K is
                        ' therefore still processed after a zero, negative or non-numeric H, and a
                        ' later K error replaces the H message. A zero H means no paydown and is
                        ' skipped silently.
                        If Trim(sTest(7)) <> "" Then
                            Dim i7 As Integer = 0
                            For i7 = 1 To 1
                                Try
                                    Dim data7 As Decimal = sTest(7)
                                    Dim sR7 As String = Format(data7, "#,##0.00")
                                    If data7 = 0 Then
                                        Exit For
                                    End If
                                    If data7 < 0 Then
                                        pfunCHANGES = "Paydown detected with invalid Column H Paydown amount= " & sTest(7)
                                        Exit For
                                    End If
                                    Try
                                        modsubFASBChangesIntoArray("P", sColumnA, sChangeDate, sR7)
                                    Catch ex As Exception
                                        pfunCHANGES = "Error: " & ex.Message.ToString
                                        Exit For
                                    End Try

                                Catch
                                    pfunCHANGES = "Paydown detected with invalid Column H Paydown amount= " & sTest(7)
                                    Exit For
                                End Try
                            Next
                        End If

                    End If

                    'processing new payment amount in column K
                    If UBound(sTest) > 9 Then
                        If Trim(sTest(10)) <> "" Then
                            Try
                                ' K is parsed as a Double. A positive value is recorded as "PC"
                                ' with two decimals (950 becomes "950.00"), zero or negative is
                                ' ignored, and non-numeric text returns an error.
                                Dim data10 As Double = sTest(10)

                                If data10 > 0 Then
                                    modsubFASBChangesIntoArray("PC", sColumnA, sChangeDate, Format(data10, "#,##0.00"))
                                End If

                            Catch ex As Exception
                                pfunCHANGES = "Payment change detected with invalid Column K new payment of " & sTest(10)
                                Exit For

                            End Try
                        End If
                    End If

                Next

            End If

        Catch
            ' Fallback for an unexpected failure outside the per-column handlers.
            pfunCHANGES = "Unknown error with CHANGES on this row."
        End Try

    End Function
    ''' <summary>
    ''' Set by psubPrintListView and read on the worker thread to choose the report view over
    ''' printing.
    ''' </summary>
    Dim bUseReportView As Boolean
    Private Sub psubPrintListView(buseRV As Boolean)
        bUseReportView = buseRV
        Cursor = Cursors.WaitCursor
        bmCancelPBar = False
        ' The work runs on oThread through psubPrintListViewThreadStart and is started by
        ' qsubPBarStartoThread with the "Reports" progress bar.
        oThread = New Threading.Thread(AddressOf psubPrintListViewThreadStart)
        qsubPBarStartoThread(Me, "Reports")

        ' Resets shared report state: width report number back to 1, ListView1 font sizes, and
        ' salPage unless PDF output still needs it.
        imRVWidthReportNumber = 1

        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        If bDoingPDF = False Then
            salPage = New ArrayList
        End If

        bmCancelPBar = False

        qsubDoing(False, "")

        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Worker entry point. It brackets the work with progress-bar begin and end and reports
    ''' exceptions through qsubThreadExError so they do not escape the thread. imError is reset in
    ''' every case.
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
    ''' <summary>
    ''' Passed to the report view as smFormReportViewTotals.
    ''' </summary>
    Private sScheduleTotalLines As String
    Private iAmScheduleTotalLines As Integer
    ''' <summary>
    ''' Builds salPage as: line-one marker, title with page-number token, an optional fee-header
    ''' line, "&lt;Underline&gt;", the column-header line, then one joined line per ListView1 row.
    ''' imTitleLines counts the header lines for qsubPrintDocument: 4, or 5 with the fee header.
    ''' </summary>
    Private Sub psubPrintListViewThread()


        Dim icountRV As Integer = ListView1.Items.Count

        qsubPBar(-1, icountRV, "Formatting " & Format(icountRV, "#,##0") & " rows for the next display")


        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList

        MLVText = modfunUSCname(smUSCchoice) & smFeed

        ' The header text of ListView1 column 3 supplies the "as of" text in the title.
        MLVText = MLVText & "Calculation, Accumulated and Balances as of " & ListView1.Columns(3).Text & smFeed


        salPage = New ArrayList
        salPage.Add(cmLineOne)
        salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
        imTitleLines = 4

        ' The fee column headers are added only when multiple-fee import is on and its header text
        ' is nonempty; this also raises the title-line count.
        If bmVALREREL10ImportMultipleFees = True Then

            If smVALREREL10ImportMultipleFeesTheirColumnHeaders <> "" Then
                MLVText = MLVText & smVALREREL10ImportMultipleFeesTheirColumnHeaders & smFeed
                salPage.Add(smVALREREL10ImportMultipleFeesTheirColumnHeaders)
                imTitleLines += 1
            End If
        End If

        salPage.Add("<Underline>")

        Dim bRPTP As Boolean = bmReportPrinter
        Dim bRL As Boolean = bmLandscape
        Try
            Dim i As Integer

            ' RF holds one format code for each column 0 to 12. RD is refilled before each
            ' modfunListViewJoin call: header texts for "C", then cell texts for each "Y" row.
            ReDim RF(12)
            ReDim RD(12)
            RF(0) = "L19"
            RF(1) = "R07" '#
            RF(2) = "R13"
            RF(3) = "R13"
            RF(4) = "R13"
            RF(5) = "R13"
            RF(6) = "R14"
            RF(7) = "R14"
            RF(8) = "R08"
            RF(9) = "R03"
            RF(10) = "R06"
            RF(11) = "R02"
            RF(12) = "R04"


            smFormReportViewSortStuff = ""
            ' smFormReportViewSortStuff becomes the thirteen codes, each followed by cmChar, and
            ' then the thirteen numbers in lColumns.
            For i = 0 To 12 Step 1
                RD(i) = Trim(ListView1.Columns(i).Text)
                smFormReportViewSortStuff = smFormReportViewSortStuff & RF(i) & cmChar
            Next
            salPage.Add(modfunListViewJoin("C")) 'column headers


            Dim lColumns As String = "30" & "," & "4" & "," & "5" & "," & "8"
            lColumns += "," & "24" & "," & "25" & "," & "26" & "," & "27"
            lColumns += "," & "3" & "," & "7" & "," & "29" & "," & "30" & "," & "30"

            smFormReportViewSortStuff += lColumns

            smFormReportViewTotals = sScheduleTotalLines

            For lr As Integer = 0 To ListView1.Items.Count - 1 Step 1

                ' Progress and cancel are checked every 25 rows. A cancel jumps to CancelIT before
                ' the printer and orientation flags change, so nothing needs restoring there.
                If (lr + 1) Mod 25 = 0 Then
                    qsubPBar(lr + 1, 0, " ")
                    If bmCancelPBar = True Then
                        GoTo CancelIT
                    End If
                End If

                ' Rows with fewer than 13 subitems fill the slots they have and leave the rest blank.
                Dim lCount As Integer = 12
                ' For example, an item with 10 subitems gives lCount = 9: RD(0..9) are filled and
                ' RD(10..12) are blanked, so no stale text carries over from the previous row.
                If ListView1.Items(lr).SubItems.Count < 13 Then
                    lCount = ListView1.Items(lr).SubItems.Count - 1
                End If


                For i = 0 To lCount Step 1
                    RD(i) = Trim(ListView1.Items(lr).SubItems(i).Text)
                Next
                For i = lCount + 1 To 12 Step 1
                    RD(i) = ""
                Next

                salPage.Add(modfunListViewJoin("Y"))

            Next

            'always capture into MLV but not always add to page
            iAmScheduleTotalLines = 0
            Try

                If iAmScheduleTotalLines > 0 Then
                    If MLV.Count > iAmScheduleTotalLines Then
                        For i = 0 To iAmScheduleTotalLines - 1 Step 1
                            MLV.RemoveAt(MLV.Count - 1)
                        Next
                    End If
                End If
            Catch
            End Try

            ' The current printer and orientation are saved, and output is forced to landscape and
            ' not to the report printer. They are restored afterwards or in the Catch. bRPTP and
            ' bRL were also captured at the start, so a failure before this point restores the
            ' original values.
            bRPTP = bmReportPrinter
            bRL = bmLandscape
            bmLandscape = True
            bmReportPrinter = False


            ' Without the report view, the page is printed only when not doing a PDF; a PDF run
            ' leaves salPage for its caller.
            If bUseReportView = False Then
                If bDoingPDF = False Then
                    qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
                End If
            Else
                bmAllowPBarToCancel = True
                imRVWidthReportNumber = 10
                bmAllowPBarToCancel = True
                ' Thirteen letters, one per column, in the same order as RF.
                smPopulateExcelWithColorColumnFormats = "A,R,M,M,M,M,M,M,D,N,R,A,N"
                qfunOpenAForm(FPBarForm, "REPORTVIEW")
                bmAllowPBarToCancel = False
                imRVWidthReportNumber = 1
                bmCancelPBar = False
            End If

            bmReportPrinter = bRPTP
            bmLandscape = bRL
        Catch ex As Exception
            ' The error is shown to the user, and control continues to the cleanup below.
            Dim msg As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
            bmReportPrinter = bRPTP
            bmLandscape = bRL
            qsubOK(msg & qfunPadForBiggerMsgBox(300), "An error occurred")
        End Try
CancelIT:


        ' Cleanup runs after normal completion, after an error and after a cancel, so the shared
        ' report globals do not leak into later reports.
        bmAllowPBarToCancel = False

        smFormReportViewSortStuff = "" 'zero out so no effects to after
        smFormReportViewTotals = ""
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        qsubPBar(icountRV + 1, 0, " ")

        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = MLVText & ""

        If bDoingPDF = False Then
            salPage = New ArrayList
        End If

    End Sub
End Class
