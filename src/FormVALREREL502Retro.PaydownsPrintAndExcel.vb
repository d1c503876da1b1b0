' Turns imported spreadsheet rows into paydown and rate-change entries for loans, and sends the
' form's list view to a printed schedule, a report view or an Excel export. pfunCreatePaydownList
' reads the rows in order. It carries the current security from identifier rows to the paydown (P)
' and rate-change (R) rows below them, and passes each row after a CHANGES marker to pfunCHANGES.
' Both record entries through modsubFASBChangesIntoArray and return error text instead of
' throwing. Printing and Excel export run on a worker thread whose start methods wrap the work in
' progress-bar begin and end calls. The work shares module-level values such as salPage, MLV,
' bmCancelPBar and imError, and resets most of them when done.
Partial Public Class FormVALREREL502Retro
    Inherits RENLAVO.MasterForm
    ''' <summary>
    ''' Passed unchanged to the Excel export in psubOpenExcelThread; nothing in this file sets it.
    ''' </summary>
    Private sParOrPrincipal As String
    ''' <summary>
    ''' When True, the print thread does not print the document, and neither print method clears
    ''' salPage afterwards, so the built pages stay available.
    ''' </summary>
    Private bDoingPDF As Boolean
    ''' <summary>
    ''' Handed to the report view as its totals text through smFormReportViewTotals.
    ''' </summary>
    Private sScheduleTotalLines As String
    ''' <summary>
    ''' Number of trailing MLV entries removed after the rows are built; zero or less removes
    ''' nothing.
    ''' </summary>
    Private iAmScheduleTotalLines As Integer

    ''' <summary>
    ''' Carries the print-versus-report-view choice into the worker thread, whose start method takes
    ''' no arguments.
    ''' </summary>
    Private bUseReportView As Boolean
    ''' <summary>
    ''' Returns one message for each row it could not use, so an empty list means every row was
    ''' recorded or quietly skipped. Row 0 only supplies the starting security from its column A.
    ''' Each later row is split on cmChar and read by position: column B (index 1) is the date, G
    ''' (index 6) the rate and H (index 7) the paydown amount.
    ''' </summary>
    Private Function pfunCreatePaydownList(ByVal alin As ArrayList) As ArrayList
        'this should never fire because the loans will have PDF's and ratechanges array built during LoadFormat.  however
        'before the array is built, someone could choose to run a schedule
        'this paydown functionality is only for FASB client (at least for now)
        'otherwise these will appear on a schedule and not be calculated on the next schedule

        pfunCreatePaydownList = New ArrayList

        Dim bCHANGESDetected As Boolean = False
        ' Returns the empty list without reading any rows when loan paydowns are not enabled; a
        ' list of one row or less also yields nothing.
        If bAllowFASBLoanPaydown = False Then Return pfunCreatePaydownList
        Try
            If alin.Count <= 1 Then Return pfunCreatePaydownList
            qsubPBar(-1, alin.Count, "Creating Changes file " & Format(alin.Count, "#,##0") & " rows ....")
            Dim dProgress As Double = 0
            Dim imLoopCount As Integer
            Dim imLoopCount2 As Integer
            Dim sCusip As String = ""
            Dim saPDF() As String

            saPDF = Split(alin(0), cmChar, -1, CompareMethod.Text)
            sCusip = UCase(Trim(saPDF(0)))

            For imLoopCount = 1 To alin.Count - 1
                dProgress += 1
                ' Progress is advanced, and cancel is checked, every 100 rows; a cancel stops
                ' reading but keeps what was already recorded.
                If dProgress Mod 100 = 0 Then
                    moddata.ModForm.qsubPBar(CInt(dProgress), 0, " ")
                    If bmCancelPBar = True Then Exit For
                End If
                ' Reported row numbers are one-based to match spreadsheet rows, so alin(4) is
                ' shown as Row 5.
                Dim sRow As String = "Row " & imLoopCount + 1
                ' Runs once, so each Exit For below ends only the current row; after the
                ' error-count check the next row starts.
                For imLoopCount2 = 1 To 1
                    Dim sDate As String = "" ' if it's a rate change
                    Try
                        saPDF = Split(alin(imLoopCount), cmChar, -1, CompareMethod.Text)
                        ' The CHANGES row itself records nothing; it switches every later row to
                        ' the CHANGES format.
                        If UCase(Trim(saPDF(0))) = "CHANGES" Then
                            bCHANGESDetected = True
                            saPDF(0) = ""
                            GoTo nextr  'next row
                        End If
                        If bCHANGESDetected = True Then
                            ' After the marker, rows with an empty column A are skipped without a
                            ' message, and pfunCHANGES returns an empty string for rows it
                            ' recorded or ignored.
                            If saPDF(0) <> "" Then
                                Dim sResult As String = pfunCHANGES(alin(imLoopCount))
                                If sResult <> "" Then
                                    pfunCreatePaydownList.Add("CHANGES - " & sRow & " " & sResult)
                                End If
                            End If
                            GoTo nextr
                        End If
                        ' A column A starting with # is read as a rate change, or as a paydown
                        ' when column H holds a nonzero number: #1 with H = 2500 becomes P, while
                        ' H = 0, blank or non-numeric stays R.
                        If Len(saPDF(0)) > 0 AndAlso Trim(saPDF(0)).Substring(0, 1) = "#" Then
                            saPDF(0) = "R" 'assume this is next cusip.  old PDF creation formula that has no R
                            If UBound(saPDF) > 6 AndAlso Trim(saPDF(7)) <> "" Then
                                'new format uses R and P.  if there is an H column with a nonzero amount, this row is a paydown
                                Try
                                    If CDbl(saPDF(7)) <> 0 Then saPDF(0) = "P"
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                        Select Case Trim(UCase(saPDF(0)))
                            Case "P"
                                ' A paydown needs columns up to H (UBound 7 or more); a rate
                                ' change below needs only up to G.
                                If UBound(saPDF) <= 6 Then

                                    pfunCreatePaydownList.Add(sRow & " " & "Paydown detected with invalid number of columns.")
                                    Exit For
                                End If
                                sDate = Trim(saPDF(1))
                                saPDF(0) = ""
                                GoTo PaydownString
                            Case "R"
                                If UBound(saPDF) <= 5 Then

                                    pfunCreatePaydownList.Add(sRow & " " & "Rate change detected with invalid number of columns.")
                                    Exit For
                                End If
                                sDate = Trim(saPDF(1))
                                saPDF(0) = ""
                                GoTo RateChangeString
                        End Select
                        ' Any other non-empty column A names the security for the P and R rows
                        ' that follow, so a row ABC123 followed by a P row records the paydown
                        ' under ABC123.
                        If Trim(saPDF(0)) <> "" Then sCusip = saPDF(0)
                        GoTo EndRowLoop
PaydownString:
                        Try
                            ' A non-numeric column H fails this conversion and is reported by the
                            ' outermost Catch of this block.
                            Dim dCorrectionAmount As Decimal = saPDF(7)
                            Dim sAmount As String = Format(dCorrectionAmount, "#,##0.00")
                            Try
                                ' imError is read after ModDataTestImportDate as the sign of a bad
                                ' date, so it is cleared first and cleared again after a failure
                                ' to keep it out of later rows.
                                imError = 0
                                If sDate <> "" Then
                                    sDate = moddata.ModDataTestImportDate(sDate)
                                Else : imError = 1
                                End If
                                If imError <> 0 Then
                                    imError = 0
                                    pfunCreatePaydownList.Add(sRow & " " & "Paydown detected with invalid Column B Paydown date= " & sDate)
                                    Exit For
                                End If
                                ' The paydown is recorded before the optional rate, so a bad
                                ' column G afterwards leaves it in place; such errors are dropped
                                ' by the inner Catch.
                                Call modsubFASBChangesIntoArray("P", sCusip, sDate, sAmount)
                                Try
                                    ' A positive column G on a paydown row also records a rate
                                    ' change on the same date; zero or negative G is ignored
                                    ' rather than reported.
                                    If Trim(saPDF(6)) <> "" Then
                                        dCorrectionAmount = saPDF(6)
                                        If dCorrectionAmount > 0 Then
                                            sAmount = Format(dCorrectionAmount, "#0.00000")
                                            Call modsubFASBChangesIntoArray("R", sCusip, sDate, sAmount)
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try
                            Catch ex As Exception
                                pfunCreatePaydownList.Add(sRow & " " & "Paydown detected with invalid Column B Paydown date= " & saPDF(1))
                                Exit For
                            End Try
                        Catch ex As Exception
                            pfunCreatePaydownList.Add(sRow & " " & "Paydown detected with invalid Column H Paydown amount= " & saPDF(7))
                            Exit For
                        End Try

                        GoTo EndRowLoop
RateChangeString:
                        Try
                            ' The rate must convert to a decimal above zero; text lands in the
                            ' outer Catch and gives the same message as a zero rate.
                            Dim dNewInt As Decimal = saPDF(6)
                            Dim sNewInt As String = Format(dNewInt, "#0.00000")
                            If dNewInt <= 0 Then
                                pfunCreatePaydownList.Add(sRow & " " & "Rate change detected with invalid Column G new Rate = " & saPDF(6))
                                Exit For
                            End If
                            Try
                                imError = 0
                                If sDate <> "" Then
                                    sDate = moddata.ModDataTestImportDate(sDate)
                                Else : imError = 1
                                End If
                                If imError <> 0 Then
                                    imError = 0
                                    pfunCreatePaydownList.Add(sRow & " " & "Rate change detected with invalid Column B rate change date= " & sDate)
                                    Exit For
                                End If
                                Call modsubFASBChangesIntoArray("R", sCusip, sDate, sNewInt)
                                Try
                                    'can be both in one row
                                    If UBound(saPDF) > 6 AndAlso Trim(saPDF(7)) <> "" Then
                                        dNewInt = saPDF(7)
                                        If dNewInt > 0 Then
                                            sNewInt = Format(dNewInt, "#0.00000")
                                            Call modsubFASBChangesIntoArray("P", sCusip, sDate, sNewInt)
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try
                            Catch ex As Exception
                                pfunCreatePaydownList.Add(sRow & " " & "Rate change detected with invalid Column B rate change date " & saPDF(1))
                                Exit For
                            End Try

                        Catch ex As Exception
                            pfunCreatePaydownList.Add(sRow & " " & "Rate change detected with invalid Column G new Rate = " & saPDF(6))
                            Exit For

                        End Try
                        GoTo EndRowLoop

' Errors not handled above, such as an index past the end of a short row, end the row with no
' message.
EndRowLoop:
                    Catch ex As Exception

                    End Try
nextr:
                Next
                ' Checked after each row: once the message count passes imMaxFASBimporterrors, a
                ' final message is added and the remaining rows are not read.
                If pfunCreatePaydownList.Count > imMaxFASBimporterrors Then
                    pfunCreatePaydownList.Add("More than " & Format(imMaxFASBimporterrors, "#0") & " errors.  Canceling process.")
                    Exit For
                End If
            Next
            moddata.ModForm.qsubPBar(alin.Count + 3, 0, "")
            ' After a cancel, earlier rows stay recorded and this message marks the list as
            ' incomplete.
            If bmCancelPBar = True Then pfunCreatePaydownList.Add("Canceled ...")
        Catch ex As Exception
            pfunCreatePaydownList.Add("Unknown error while trying to create Paydowns and Rate Change list")
        End Try
        Return pfunCreatePaydownList
    End Function
    ''' <summary>
    ''' Handles one row after the CHANGES marker and returns an empty string on success or skip,
    ''' otherwise one error message. Unlike the earlier rows, the security is the row's own column
    ''' A, not carried from a previous row.
    ''' </summary>
    Private Function pfunCHANGES(ByVal sInput As String) As String
        pfunCHANGES = ""
        Dim saPDF(), sPaydownDate As String
        'list the 7 columns changes after the overall import and before you create a new array.
        'columns: =,PaydownDate,NewInterestRate,CurrentBalance,PaydownAmount,Math(BxCount),Code

        saPDF = Split(sInput, cmChar, -1, CompareMethod.Text)
        Try
            ' Rows with fewer than seven columns are skipped without a message.
            If UBound(saPDF) <= 5 Then GoTo CHANGESEndChangeRow
            'gather paydown date and rate change date from column B
            sPaydownDate = ""
            For imLoop2 As Integer = 1 To 1 'dummy loop for a 1 line do loop  for easy exit this nested line loop
                ' A blank column B skips the whole row, even when G or H hold values.
                If Trim(saPDF(1)) = "" Then Exit For
                sPaydownDate = Trim(saPDF(1))
                imError = 0
                If sPaydownDate <> "" Then
                    sPaydownDate = moddata.ModDataTestImportDate(sPaydownDate)
                Else : imError = 1
                End If
                If imError <> 0 Then
                    imError = 0
                    pfunCHANGES = "CHANGES detected with invalid Column B Paydown date= " & sPaydownDate
                    Exit For
                End If
                'check for 29th of the month etc. now
                sPaydownDate = modfunFASBcheckfor28th(sPaydownDate)
                'OK NOW WE HAVE DATE AND RATE CHANGE
                'now, rate change in their G column
                Dim sAccount As String = Trim(saPDF(0))
                ' The rate is recorded before the paydown, so if the paydown then fails the rate
                ' change stays recorded.
                If Trim(saPDF(6)) <> "" Then
                    Dim dRateChange As Decimal
                    Try
                        dRateChange = saPDF(6)
                        Dim sRateChange As String = Format(dRateChange, "#0.00000")
                        If dRateChange <= 0 Then
                            pfunCHANGES = "Rate change detected with invalid Column G new Rate = " & saPDF(6)
                            Exit For 'get out of the scary loop 
                        End If
                        Try
                            ' A failure while storing skips the paydown step and returns the
                            ' exception message.
                            Call modsubFASBChangesIntoArray("R", sAccount, sPaydownDate, sRateChange)
                        Catch ex As Exception
                            pfunCHANGES = "Error: " & ex.Message.ToString
                            GoTo CHANGESEndReleaseArrayIndex
                        End Try
                    Catch ex As Exception
                        pfunCHANGES = "Rate change detected with invalid Column G new Rate = " & saPDF(6)
                        Exit For 'get out of the scary loop
                    End Try
                End If
                'now the paydown amount in their h column.  I have seen this combined in the same row..   INPUT: +2340.20EAL0
                If UBound(saPDF) > 6 AndAlso Trim(saPDF(7)) <> "" Then
                    Dim dPaydownAmount As Decimal
                    Try
                        dPaydownAmount = saPDF(7)
                        Dim sAmount As String = Format(dPaydownAmount, "#,##0.00")
                        ' A zero amount is accepted but records nothing and returns no error.
                        If dPaydownAmount = 0 Then
                            ' ---doesn't make client sense to do anything with remove here ---
                        Else
                            Try
                                Call modsubFASBChangesIntoArray("P", sAccount, sPaydownDate, sAmount)
                            Catch ex As Exception
                                pfunCHANGES = "Error: " & ex.Message.ToString
                                GoTo CHANGESEndReleaseArrayIndex
                            End Try
                        End If
                        ' Leaves straight after the paydown step so the row ends with no message
                        ' unless storing failed.
                        GoTo CHANGESEndChangeRow
                    Catch ex As Exception
                        pfunCHANGES = "Paydown detected with invalid Column H Paydown amount= " & saPDF(7)
                        Exit For 'get out of the scary loop 
                    End Try

                End If
            Next
' Both labels fall through to the end, so the function returns whatever message was set, or the
' empty string.
CHANGESEndChangeRow:
CHANGESEndReleaseArrayIndex:
            GoTo CHANGESEndChangeSub
        Catch ex As Exception
            pfunCHANGES = "Unknown error with CHANGES on this row."
        End Try
CHANGESEndChangeSub:
    End Function

    ''' <summary>
    ''' Runs on the calling thread. It shows the wait cursor, assigns psubPrintListViewThreadStart
    ''' to oThread and calls the progress-bar helper. It then resets font sizes, the cursor and,
    ''' unless a PDF is being built, salPage.
    ''' </summary>
    Private Sub psubPrintListView(ByVal buseRV As Boolean)

        bUseReportView = buseRV
        Me.Cursor = Cursors.WaitCursor
        ' Cleared before the worker starts so an earlier cancel cannot stop this run at once, and
        ' again afterwards so it does not carry into the next run.
        bmCancelPBar = False
        oThread = New Threading.Thread(AddressOf psubPrintListViewThreadStart)
        qsubPBarStartoThread(Me, "Reports")
        imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(Me.ListView1)
        psubModColorSetFontSizes()
        If bDoingPDF = False Then salPage = New ArrayList
        bmCancelPBar = False
        qsubDoing(False, "")
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Thread entry: runs the print work between the progress-bar begin and end calls and passes
    ''' any exception to qsubThreadExError instead of letting it end the thread; imError is reset on
    ''' either path.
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
    ''' Builds the schedule in salPage: title lines, an optional imported-fees header, an underline
    ''' marker, the column header line and one joined line per list view row. It then prints it or
    ''' opens the report view.
    ''' </summary>
    Private Sub psubPrintListViewThread()

        Dim imLoopCount As Integer
        Dim imListCount As Integer = ListView1.Items.Count
        qsubPBar(-1, imListCount, "Formatting " & Format(imListCount, "#,##0") & " rows for the next display")
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = modfunUSCname(smUSCchoice) & smFeed
        ' The header text of list view column 3 supplies the as-of value in the title.
        MLVText = MLVText & "Calculation, Accumulated and Balances as of " & ListView1.Columns(3).Text & smFeed
        salPage = New ArrayList
        salPage.Add(cmLineOne)
        salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
        imTitleLines = 4 'total guess used for schedule print with title lines and spaces etc at top of page to print page 2 + lines down.. could go smaller
        '3/7/2012 if bButOnlyOnceAMultipleFeesColumnForHeaders has been set in advance to populate their multiple fees into ClientDaily.  reset it back and give me back my old headers when working on a schedule
        If bmVALREREL10ImportMultipleFees = True AndAlso smVALREREL10ImportMultipleFeesTheirColumnHeaders <> "" Then
            ' The imported fee headers add a title line, so imTitleLines grows by one to keep the
            ' page-top count right.
            MLVText = MLVText & smVALREREL10ImportMultipleFeesTheirColumnHeaders & smFeed
            salPage.Add(smVALREREL10ImportMultipleFeesTheirColumnHeaders)
            imTitleLines += 1
        End If
        salPage.Add("<Underline>")
        Try
            ' RF and RD each hold 13 entries, one per list view column 0 to 12; RF holds each
            ' column's format code and RD its text, first the headers and then each row in turn.
            ReDim RF(12)
            ReDim RD(12)
            RF(0) = "L19"
            RF(1) = "R07"
            RF(2) = "R13"
            RF(3) = "R13"
            RF(4) = "R13"
            RF(5) = "R13"
            RF(6) = "R14" 'was L14 which did not work and the line itself would not print but no errors
            RF(7) = "R14" '  "
            RF(8) = "R08"
            RF(9) = "R03"
            RF(10) = "R06"
            RF(11) = "R02"
            RF(12) = "R04"
            smFormReportViewSortStuff = ""
            Dim imLoop As Integer = 0
            For imLoop = 0 To 12
                RD(imLoop) = Trim(ListView1.Columns(imLoop).Text)
                ' The sort string is the 13 format codes, each followed by cmChar, with the sort
                ' column list appended after the loop.
                smFormReportViewSortStuff = smFormReportViewSortStuff & RF(imLoop) & cmChar
            Next
            salPage.Add(modfunListViewJoin("C")) 'make the column header to print every page
            ' Thirteen values, one per printed column.
            Dim sSortColumns As String = "30,4,5,8,24,25,26,27,3,7,29,30,30"
            smFormReportViewSortStuff = smFormReportViewSortStuff & sSortColumns
            smFormReportViewTotals = sScheduleTotalLines
            For imLoopCount = 0 To ListView1.Items.Count - 1
                ' Progress and cancel are checked every 25 rows; a cancel jumps to the cleanup and
                ' skips printing.
                If (imLoopCount + 1) Mod 25 = 0 Then
                    qsubPBar(imLoopCount + 1, 0, " ")
                    If bmCancelPBar = True Then GoTo EndPrintListView
                End If
                Dim iMaxColumns As Integer = 12 ' smaller definitely not, larger possibly.  Any more than 12 and the pdf would need to go landscape.
                ' Rows with fewer than 13 subitems print blanks in the missing columns: with 10
                ' subitems iMaxColumns becomes 9 and RD(10) to RD(12) are emptied, so no text from
                ' the previous row is reused.
                If ListView1.Items(imLoopCount).SubItems.Count < 13 Then iMaxColumns = ListView1.Items(imLoopCount).SubItems.Count - 1
                For imRowIndex As Integer = iMaxColumns + 1 To 12
                    RD(imRowIndex) = ""
                Next
                For imRowIndex As Integer = 0 To iMaxColumns
                    RD(imRowIndex) = Trim(ListView1.Items(imLoopCount).SubItems(imRowIndex).Text)
                Next
                salPage.Add(modfunListViewJoin("Y"))
            Next
            Try
                'need to remove the correct number of totals lines above because the DO NOT PRINT will not remove the total lines always
                If iAmScheduleTotalLines > 0 AndAlso MLV.Count > iAmScheduleTotalLines Then
                    For imLoopCount = 0 To iAmScheduleTotalLines - 1
                        MLV.RemoveAt(MLV.Count - 1)
                    Next
                End If
            Catch
            End Try
            ' Printer and landscape settings are forced for this schedule and restored afterwards,
            ' so other reports keep their own settings.
            Dim bSave As Boolean = bmReportPrinter
            Dim bSave2 As Boolean = bmLandscape
            bmLandscape = True
            bmReportPrinter = False
            ' While a PDF is being built nothing is printed here, and the built salPage is kept.
            If bUseReportView = False Then
                If bDoingPDF = False Then qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
            Else
                bmAllowPBarToCancel = True
                imRVWidthReportNumber = 10
                bmAllowPBarToCancel = True

                ' One Excel format letter per printed column, 13 in all.
                smPopulateExcelWithColorColumnFormats = "A,R,M,M,M,M,M,M,D,N,R,A,N"

                ' The report view opens with report width number 10 and cancel allowed; both are
                ' set back to their normal values after it returns.
                qfunOpenAForm(FPBarForm, "REPORTVIEW")
                bmAllowPBarToCancel = False
                imRVWidthReportNumber = 1
                bmCancelPBar = False
            End If
            bmReportPrinter = bSave
            bmLandscape = bSave2
        Catch ex As Exception
            Dim sMsg As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
            qsubOK(sMsg & qfunPadForBiggerMsgBox(300), "An error occurred")
        End Try
' Reached both at the end and on cancel, so every path that gets here resets the shared report
' strings, fonts and MLV lists, and salPage unless a PDF is being built.
EndPrintListView:
        bmAllowPBarToCancel = False
        smFormReportViewSortStuff = ""
        smFormReportViewTotals = ""
        'back to original because showing all the results now takes so long that people want to see them, canceling a showing it all was worthless for them
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(Me.ListView1)
        psubModColorSetFontSizes()
        qsubPBar(imListCount + 1, 0, " ")
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        If MLVText Is Nothing Then MLVText = ""
        If bDoingPDF = False Then salPage = New ArrayList

    End Sub
    ''' <summary>
    ''' Thread entry for the Excel export, wrapped like the print thread start: progress begin and
    ''' end around the work, exceptions passed to qsubThreadExError, imError reset afterwards.
    ''' </summary>
    Private Sub psubOpenExcelThreadStart()
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            psubOpenExcelThread()
            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
        End Try
        imError = 0
    End Sub
    ''' <summary>
    ''' Exports the schedule to Excel with cancel allowed. A non-empty return list means errors, and
    ''' the entries from index 1 on are shown together in one message, leaving out the first entry.
    ''' </summary>
    Private Sub psubOpenExcelThread()
        bmAllowPBarToCancel = True
        Dim alReturn As ArrayList = modExcelFormulas.modExcelVALREREL502(samRecord, sParOrPrincipal, iRetroViewWhichSchedule)
        If alReturn.Count > 0 Then
            Dim saError As String = smFeed
            For i As Integer = 1 To alReturn.Count - 1
                saError &= alReturn(i) & smFeed
            Next
            qsubOK(saError, "Error")
        End If
        alReturn = New ArrayList
        qsubPBar(UBound(dRetroArray) + 11, 0, " ")
        bmAllowPBarToCancel = False
    End Sub

End Class
