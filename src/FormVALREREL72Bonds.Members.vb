Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Threading

Partial Public Class FormVALREREL72Bonds

    ''' <summary>
    ''' Fills the derived fields of the current samRecord for one loan from its principal in
    ''' samRecord(2) and its rate or amount in samRecord(54), and stores the absolute OID or issue
    ''' cost in samRecord(8). It returns an empty string on success, or an error text that ends with
    ''' smFeed if any conversion fails, so callers test the result against "". Nothing is passed in;
    ''' the method reads the shared record and the mode flag bOIDcolumnisIssueCosts, writes its
    ''' results back into samRecord, and also leaves values in the class-level dprincipal, dincome,
    ''' dexpense and dadjustedprincipal.
    ''' </summary>
    Private Function pfunCalculateOID() As String
        'this routine also calculates issue costs.
        'in vb6 it was part of the oid filter even though it had a different menu option
        ' since this routine uses the SAM RECORD
        'run this on a loan by loan basis
        'returns an error message in case of trouble or a null string
        'samrecord(3) is set to samrecord(53), the closing date from the loan billing screen
        'principal is in samrecord(2)
        'OID in samrecord(54)


        Dim serrmessage As String = ""
        Try

            'set the dates the same here.


            Dim ddiscount As Double
            ' The closing date is copied first, so that everything which later reads samRecord(3)
            ' sees the billing-screen date from samRecord(53).
            samRecord(3) = samRecord(53) ' set closing date same as last billing date that we have already updated for screen memory
            dprincipal = CDbl(samRecord(2))   'principal
            ' In OID mode samRecord(54) is a percent of principal: a principal of 100,000 with 2
            ' in samRecord(54) gives a dollar discount of 2,000.
            ddiscount = dprincipal * CDbl(samRecord(54)) / 100 'dollar discount
            ' In issue-cost mode the percent result above is thrown away and samRecord(54) is
            ' taken as a dollar amount, for example 1,500. The price field samRecord(44) is forced
            ' to "100.00" at the same time.
            If bOIDcolumnisIssueCosts Then
                ddiscount = CDbl(samRecord(54)) ' this is an issue cost.
                samRecord(44) = "100.00"
            Else
                ' In OID mode the amount stored next is principal less discount: 100,000 - 2,000 =
                ' 98,000.
                ddiscount = dprincipal - ddiscount 'dollar adjusted principal
            End If
            ' The value is stored as text with thousands separators, so samRecord(4) holds
            ' "98,000.00" in the OID example and "1,500.00" in the issue-cost example.
            samRecord(4) = Format(ddiscount, "#,##0.00") 'adjusted principal
            samRecord(5) = "0.00" 'adjusted principal expense
            samRecord(6) = "D" 'D


            ' With Option Strict Off the formatted text is converted back to a number implicitly,
            ' and that conversion reads the separators using the current culture.
            dincome = samRecord(4)  'adjusted principal
            dexpense = samRecord(5)      'adjusted principal expense
            ' The result is principal minus samRecord(4) plus samRecord(5). In the OID example
            ' that is 100,000 - 98,000 + 0 = 2,000; in the issue-cost example it is 100,000 -
            ' 1,500 + 0 = 98,500.
            dadjustedprincipal = dprincipal - dincome + dexpense
            samRecord(29) = Format(dadjustedprincipal, "#,##0.00")
            ' The same formatted value is copied into samRecord(33) and samRecord(27), so all
            ' three fields always match after a successful run.
            samRecord(33) = samRecord(29)
            samRecord(27) = samRecord(29)
            ' The variable is reused for samRecord(4) minus samRecord(5). That gives 98,000 in the
            ' OID example and 1,500 in the issue-cost example.
            ddiscount = dincome - dexpense 'reuse for OID amount always a debit
            ' A negative result is flipped, so samRecord(8) never holds a minus sign.
            If ddiscount < 0 Then ddiscount = ddiscount * -1
            samRecord(8) = Format(ddiscount, "#,##0.00") 'OID issue costs


        Catch ex As Exception

            ' The mode flag picks the message, so the user can tell whether the OID or the
            ' issue-cost calculation failed. The full exception text is added after it.
            If bOIDcolumnisIssueCosts = False Then
                serrmessage &= "Error during attempt to create data for OID calculation portion" & smFeed

            Else
                serrmessage &= "Error during attempt to create data for Issue Cost calculation portion" & smFeed

            End If

            serrmessage &= ex.ToString & smFeed
        End Try

        Return serrmessage


    End Function

    ''' <summary>
    ''' Clears the group accumulators before a new set of totals is built. It zeroes rows 0 to 3 and
    ''' columns 0 to 14 of dGroupTotals, and only columns 1 to 3 of rows 1 to 3 of
    ''' dGroupTotalExtensions. Row 0 and column 0 of the extensions array are left as they are.
    ''' </summary>
    Private Sub psubZeroTheGroupTotals()
        'do all four group totals
        For iGroup As Integer = 0 To 3
            ' These loop bounds must stay within the array's declared size, or the method throws
            ' an index error.
            For icolume As Integer = 0 To 14
                dGroupTotals(iGroup, icolume) = 0
            Next
        Next


        For iy As Integer = 1 To 3
            dGroupTotalExtensions(iy, 1) = 0
            dGroupTotalExtensions(iy, 2) = 0
            dGroupTotalExtensions(iy, 3) = 0
        Next
    End Sub

    ''' <summary>
    ''' Starts the schedule printout. It records whether the caller wants the report view, points
    ''' oThread at psubPrintListViewThreadStart and hands it to qsubPBarStartoThread. After that
    ''' returns, it sets ListView1 up again for font sizing and clears salPage and the cursor state.
    ''' </summary>
    Private Sub psubPrintListView(ByVal buseRV As Boolean)
        ' psubPrintListViewThread reads this flag: False sends the page to qsubPrintDocument, and
        ' True opens the REPORTVIEW form instead.
        bUseReportView = buseRV
        Me.Cursor = Cursors.WaitCursor
        ' The cancel flag is cleared before the thread starts, so a cancel left over from an
        ' earlier job cannot stop this one at its first progress check.
        bmCancelPBar = False
        oThread = New Thread(AddressOf psubPrintListViewThreadStart)
        qsubPBarStartoThread(Me, "Print schedule")


        '11/16/17 set up colors for the listview
        imRVWidthReportNumber = 1
        ' The list is rebuilt so that it holds only ListView1, which is the control
        ' psubModColorSetFontSizes then resizes.
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        'header for listview
        salPage = New ArrayList

        bmCancelPBar = False
        qsubDoing(False, "")

        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs on the worker thread and rewrites alPastedArray. Rows are copied through the first END
    ''' or STOP row, and any rows after that are dropped. A CHANGES row in the first column starts a
    ''' change block. Inside a block, each row with a non-blank first column and at least three
    ''' columns is loaded into samRecord and sent to modfunFASBChangesIntoBondArray, and also to
    ''' modfunFASBChangesIntoBondArrayRates when column E has a value. An accepted change leaves an
    ''' sChangesKey marker in place of the row; a rejected change adds a message to
    ''' alBondCHANGESerrorList.
    ''' </summary>
    Private Sub psubThreadForChanges()
        Dim I As Integer
        ' Set one past the row count, so the final progress call after the loop puts the bar past
        ' the last row.
        Dim iFirstError As Integer = alPastedArray.Count + 1
        'The user has cut or pasted CHANGES. Check date and format.
        Dim alArrayList As New ArrayList
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            qsubPBar(-1, alPastedArray.Count, "Checking " & alPastedArray.Count & " rows for CHANGES ....")
            Dim sChangesKey As String = ""
            ' The marker is seven cmChar delimiters, which is an empty row of eight fields. It is
            ' written for each CHANGES header and for each accepted change row.
            For I = 0 To 6
                sChangesKey = sChangesKey & cmChar
            Next I
            Dim bDoingChanges As Boolean = False
            For I = 0 To alPastedArray.Count - 1
                ' Progress is updated and cancel is checked only on every 25th row (rows 25, 50
                ' and so on), so a cancel takes effect at the next such row.
                If (I + 1) Mod 25 = 0 Then
                    qsubPBar(I + 1, 0, " ")
                    If bmCancelPBar Then Exit For
                End If
                ' Split always returns at least one element, so saRow(0) exists even for an empty
                ' line.
                Dim saRow() As String = Split(alPastedArray(I), cmChar)
                ' END and STOP both keep their own row and end the scan. Because alPastedArray is
                ' replaced by alArrayList afterwards, every row after them is discarded.
                If (UCase(Trim(saRow(0))) = "END") Then
                    bDoingChanges = False
                    alArrayList.Add(alPastedArray(I))
                    Exit For
                ElseIf (UCase(Trim(saRow(0))) = "STOP") Then
                    bDoingChanges = False
                    alArrayList.Add(alPastedArray(I))
                    Exit For
                Else
                    Dim iLoop As Integer
                    ' The loop runs only once. Its Exit For statements end the branch chain for
                    ' this row and move on to the next row.
                    For iLoop = 1 To 1
                        ' The CHANGES header row is not kept. It is replaced by the marker and
                        ' switches block mode on.
                        If (UCase(Trim(saRow(0))) = "CHANGES") Then 'This starts the CHANGES process
                            bDoingChanges = True
                            alArrayList.Add(sChangesKey)
                            Exit For
                        ElseIf UBound(saRow) > 4 AndAlso Trim(saRow(5)) <> "" Then
                            bDoingChanges = False
                            alArrayList.Add(alPastedArray(I))
                            Exit For
                        ElseIf (bDoingChanges And UBound(saRow) > 1) Then
                            Dim sRow As String = "Row " & I + 1
                            If Trim(saRow(0)) <> "" Then
                                Dim saNewChanges As New ArrayList
                                ' The row's column C date is converted. The rate change date
                                ' starts as that value and is replaced by the column D conversion
                                ' when column D exists, and imError is reset to 0 after each date
                                ' call.
                                Dim sDate As String = ModDataTestImportDate(saRow(2))
                                imError = 0
                                Dim sRateChangeDate As String = sDate
                                If UBound(saRow) > 2 Then
                                    sRateChangeDate = ModDataTestImportDate(saRow(3))
                                    imError = 0
                                End If
                                ' The first column is placed in samRecord(30) before the change
                                ' routines read the record.
                                samRecord(30) = Trim(saRow(0))
                                ' A column C date takes priority for samRecord(3) and
                                ' samRecord(22), and the column D date is the fallback. If both
                                ' are blank, the two fields keep whatever the record already held.
                                If Trim(saRow(2)) <> "" Then
                                    samRecord(3) = sDate
                                    samRecord(22) = sDate
                                ElseIf UBound(saRow) > 2 AndAlso Trim(saRow(3)) <> "" Then
                                    samRecord(3) = sRateChangeDate
                                    samRecord(22) = sRateChangeDate
                                End If
                                ' The list passed to the change routines has three entries:
                                ' marker, the row with "#" in its first column, and marker.
                                saRow(0) = ""
                                saNewChanges.Add(sChangesKey)
                                saRow(0) = "#"
                                saNewChanges.Add(Join(saRow, cmChar))
                                ' After the join, the first three columns are cleared. saRow is
                                ' then used only by pfunGetWorksheetNameAndRowNumber, which reads
                                ' the last field, so the worksheet lookup is unaffected.
                                saRow(0) = ""
                                saRow(1) = ""
                                saRow(2) = ""
                                saNewChanges.Add(sChangesKey)

                                Dim bChangeItWorthSaving As Boolean = True
                                ' A non-empty return means the change was rejected, and the
                                ' returned text becomes part of the error entry.
                                Dim sSubMessage As String = modfunFASBChangesIntoBondArray("P", 0, saNewChanges)
                                If sSubMessage <> "" Then
                                    ' When more than one file or sheet was imported, errors are
                                    ' labelled with the worksheet name and row found in the row's
                                    ' trailing field. If that lookup returns an empty string, no
                                    ' message is added, but the change is still marked as not
                                    ' worth saving.
                                    If alExcelFileNamesAndSheets.Count > 1 Then
                                        Dim sWorksheet As String = pfunGetWorksheetNameAndRowNumber(Join(saRow, cmChar))
                                        If sWorksheet <> "" Then
                                            ' "#" characters are removed from the returned message
                                            ' before it is stored.
                                            alBondCHANGESerrorList.Add(sWorksheet & smFeed & "CHANGES " & Trim(sSubMessage.Replace("#", "")))
                                        End If
                                    Else
                                        ' With a single source, the label is "Row n", the 1-based
                                        ' position in the pasted rows.
                                        alBondCHANGESerrorList.Add("CHANGES " & sRow & Trim(sSubMessage.Replace("#", "")))
                                    End If
                                    bChangeItWorthSaving = False
                                End If
                                ' Rate handling happens only when the row has at least five
                                ' columns, so that saRow(4) exists.
                                If UBound(saRow) > 3 Then
                                    If Trim(saRow(4)) <> "" Then
                                        ' When column D holds a date, the record dates are
                                        ' switched to it before the rates call, so the rate change
                                        ' takes the column D date. Otherwise the dates set from
                                        ' column C stay in place.
                                        If Trim(saRow(3)) <> "" Then
                                            samRecord(3) = sRateChangeDate
                                            samRecord(22) = sRateChangeDate
                                        End If
                                        sSubMessage = modfunFASBChangesIntoBondArrayRates("R", 0, saNewChanges)
                                        If sSubMessage <> "" Then
                                            If alExcelFileNamesAndSheets.Count > 1 Then
                                                Dim sWorksheet As String = pfunGetWorksheetNameAndRowNumber(Join(saRow, cmChar))
                                                If sWorksheet <> "" Then
                                                    alBondCHANGESerrorList.Add(sWorksheet & smFeed & "CHANGES " & Trim(sSubMessage.Replace("#", "")))
                                                End If
                                            Else
                                                alBondCHANGESerrorList.Add("CHANGES " & sRow & Trim(sSubMessage.Replace("#", "")))
                                            End If
                                            bChangeItWorthSaving = False
                                        End If
                                    ElseIf Trim(saRow(3)) <> "" And Trim(saRow(4)) = "" Then
                                        sSubMessage = "Column D has a Rate Change Date but column E does not have a new Rate" & smFeed
                                        If alExcelFileNamesAndSheets.Count > 1 Then
                                            Dim sWorksheet As String = pfunGetWorksheetNameAndRowNumber(Join(saRow, cmChar))
                                            If sWorksheet <> "" Then
                                                alBondCHANGESerrorList.Add(sWorksheet & smFeed & "CHANGES: " & sSubMessage)
                                            End If
                                        Else
                                            alBondCHANGESerrorList.Add("CHANGES " & sRow & ": " & sSubMessage)
                                        End If
                                        bChangeItWorthSaving = False
                                    End If
                                End If
                                ' A marker is added only when both the change call and the rate
                                ' call succeeded. For example, a block with three change rows, one
                                ' of them rejected, produces the header marker plus two markers.
                                If bChangeItWorthSaving Then
                                    alArrayList.Add(sChangesKey)
                                End If
                            End If
                        Else
                            alArrayList.Add(alPastedArray(I))
                        End If
                    Next iLoop
                End If
            Next I
            ' alPastedArray is replaced only if the run was not cancelled and produced at least
            ' one row; otherwise the original rows stay.
            If bmCancelPBar = False Then
                If alArrayList.Count > 0 Then
                    alPastedArray = New ArrayList
                    alPastedArray.AddRange(alArrayList)
                End If
            End If
            qsubPBar(iFirstError, 0, " ")
            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
        End Try
        ' On cancel, the error list is emptied, so messages from a partial run are not reported.
        imError = 0
        If bmCancelPBar Then
            alBondCHANGESerrorList = New ArrayList
            Return
        End If

    End Sub

    ''' <summary>
    ''' Thread body for the F6 listing. It fills ListView1 through psubFillListViewForBonds inside
    ''' the progress bar calls, then sets up the horizontal bar LBar2. An exception is reported
    ''' through qsubThreadExError and skips the bar setup.
    ''' </summary>
    Private Sub psubF6ThreadForBonds()

        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            psubFillListViewForBonds()
            qsubPBarEndoThread()
            ModListView.psubListViewSetHorizontalBar(ListView1, LBar2)
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
        End Try
        imError = 0
    End Sub

    ''' <summary>
    ''' Asks the user which report to produce, turns the chosen report number into a set of report
    ''' flags, and runs psubF8ThreadForJV on oThread. Afterwards it puts back the shared defaults so
    ''' that later reports start clean. The first option is not a report run at all: it switches to
    ''' the bond listing through btnf2_Click.
    ''' </summary>
    Private Sub psubF8PrintJournal()
        ' Print the journal "for real"

        ' Set report parameters
        ModFASB.alVALREREL72ReportViewBondKeys = New ArrayList
        ModFASB.alVALREREL72ReportViewBondSamRecords = New ArrayList
        ' Every report flag is reset here, so flags from a previous run cannot leak into this one.
        ' The Select Case below then turns on only the flags the chosen report needs.
        Dim bTellUserAboutLackOfSupportForButton As Boolean = False
        bInterestAmoNETreport = False
        bDoingRowHeaderReport = False
        bIncludeDetail = True
        bIncludeTheJournal = True
        bNewRecordsReport = False
        bFinalizedReport = False
        bTakeAllThisMonth = False
        bInterestAccrualReport = False
        bCouponStatusReport = False
        bInterestAccrualActualReport = False
        bInterestAccrualReversal = False
        bCashDueReport = False
        sAccrualJVisFor = ""
        sExtraReportTitle = ""
        bParAmortizationReport = False

        ' This is only a reminder and does not stop the print. It is skipped when VALREREL53 is active.
        If iSecondPeriodMonths > 1 AndAlso bmVALREREL53IsActive = False Then
            qsubOK("Reminder ..." & smFeed & "Calculation month is a period spanning " & iSecondPeriodMonths & " months." & smFeed & "Balances are ""as of"" ending month." & smFeed, "Multiple months")
        End If

        ' Print the Journal
        Dim sResp As String = ""
        Dim sTopLine As String = ""
        Dim imMaxRep As Integer = -1

        ' The question text depends on bDoingIssueCosts. The option box returns "C" for cancel and
        ' otherwise leaves the chosen index, as text, in smHelpDescription.
        sTopLine = pfunModReportSetBondReportQuestionsVALREREL72IssueCosts(bDoingIssueCosts)
        sResp = ModForm.qfunOptionBox(Me, sTopLine, "Report Selection", "C", "C", "", True)

        If sResp <> "C" Then
            ' The chosen index is read from smHelpDescription, not from sResp. On cancel imMaxRep
            ' stays -1, so the Else branch runs and only the cleanup happens.
            imMaxRep = CInt(smHelpDescription)
        End If
        smReportViewBigTitle = ""

        ' Index 0 is the bond listing. The F2 click handler is called directly, with a new button
        ' and empty EventArgs, after the title is set to "Bond listing", and no journal thread is
        ' started.
        If imMaxRep = 0 Then
            smHelpDescription = ""
            alFormOptionArray = New ArrayList

            'Rename smReportViewBigTitle to force title change ---


            Dim e As System.EventArgs = New System.EventArgs()
            Dim oButton As System.Windows.Forms.Button = New System.Windows.Forms.Button
            smReportViewBigTitle = "Bond listing"
            btnf2_Click(oButton, e)

        Else


            'start to change smReportViewBigTitle to force title change---------------------------------


            If sResp <> "C" Then
                ' The option index is shifted by one to get the report number: choosing index 2
                ' gives report 3, the accrued interest report.
                imMaxRep = imMaxRep + 1 ' Because sResp does not count the first report of the list (PAR)
                imReportNumber = imMaxRep
                bIncludeDetail = True
                ' The title for the report number is looked up with line feeds removed and copied
                ' into sExtraReportTitle. Cases 2 and 3 then blank that copy again.
                smReportViewBigTitle = pfunModReportingVALREREL72ReportTitlesIssueCosts(imReportNumber).Replace(smFeed, "")
                sExtraReportTitle = smReportViewBigTitle

                'done changing--------------------------------------------

                Try
                    'Include the journal entry for that month?
                    bIncludeTheJournal = False
                    ' Each case turns on only the flags its report needs. Reports 8 and 9 also set
                    ' sAccrualJVisFor to "1" and bmMoreReportsAreComing.
                    Select Case imReportNumber
                        Case 2
                            sExtraReportTitle = "" ' Means do not change the m.mSTitle
                            bTellUserAboutLackOfSupportForButton = False
                            ' Only the business version marks reports 2 and 3 for the single-month
                            ' check further down.
                            If bmVALREREL72BusinessVersion Then
                                bmMoreReportsAreComing = True
                                bTellUserAboutLackOfSupportForButton = True
                            End If
                        Case 3
                            ' When the issue-costs-only flag is set, report 3 is refused and the
                            ' method returns at once. That return skips the reset steps at the end
                            ' of this method.
                            If Not bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly Then

                                sExtraReportTitle = "" ' Means do not change the m.mSTitle
                                'VALREREL - Accrued bond interest
                                bInterestAmoNETreport = True
                                bInterestAccrualReport = True
                                bIncludeTheJournal = False ' Don't do this for Issue Costs!
                                bNewRecordsReport = False
                                bTellUserAboutLackOfSupportForButton = False
                                If bmVALREREL72BusinessVersion Then
                                    bmMoreReportsAreComing = True
                                    bTellUserAboutLackOfSupportForButton = True
                                End If
                            Else
                                qsubOK("Invalid selection", "Selection is invalid")
                                Exit Sub
                            End If


                        ' Reports 4 and 5 differ only in bFinalizedReport; neither one includes a
                        ' journal.
                        Case 4
                            'VALREREL - "Final" bond amortization - detailed (recalcs from issue)
                            bFinalizedReport = True
                            bIncludeTheJournal = False ' There's no need to enter a journal for any of these reports - they're calcs

                        Case 5
                            'VALREREL - Bond amortization - detailed
                            bIncludeTheJournal = False ' There's no need to enter a journal for any of these reports - they're calcs

                        ' The coupon status report and the cash due report that follows both set
                        ' bInterestAccrualReport, which later triggers the amCF reset after
                        ' printing.
                        Case 6
                            'VALREREL - Bond coupon status report
                            bInterestAccrualReport = True
                            bTellUserAboutLackOfSupportForButton = True
                            bCouponStatusReport = True
                        Case 7
                            'VALREREL - Bond cash due report
                            bInterestAccrualReport = True
                            bTellUserAboutLackOfSupportForButton = True
                            bCashDueReport = True
                        Case 8
                            'VALREREL - Bond interest accrual
                            bTellUserAboutLackOfSupportForButton = True
                            bInterestAccrualReport = True
                            bmMoreReportsAreComing = True
                            bInterestAccrualActualReport = True
                            sAccrualJVisFor = "1"
                        Case 9
                            'VALREREL - Bond interest accrual reversal
                            bInterestAccrualReport = True
                            bTellUserAboutLackOfSupportForButton = True
                            bInterestAccrualReversal = True
                            bmMoreReportsAreComing = True
                            sAccrualJVisFor = "1"
                        Case 1
                            'Straight listing
                            ' No additional settings required
                    End Select

                Catch
                    ' Any exception while setting flags sets imMaxRep to 0, but sResp is still not
                    ' "C", so the print still goes ahead with the flags set so far.
                    imMaxRep = 0
                End Try
            End If
            smHelpDescription = ""
            alFormOptionArray = New ArrayList

            ' Reports marked above refuse to run across months. If sParAmortizeThruDate and
            ' amCF(2) fall in different year-months, for example March against January, a message
            ' is shown and sResp becomes "C" so nothing is printed.
            If bTellUserAboutLackOfSupportForButton AndAlso modDateYYMM(sParAmortizeThruDate) <> modDateYYMM(amCF(2)) Then
                sTopLine = smFeed
                sTopLine = sTopLine & "This report does not support multiple months." & smFeed
                sTopLine = sTopLine & smFeed
                sTopLine = sTopLine & "Please set Calendar to desired Calculation month with Number of Months to Calculate = 1" & smFeed
                sTopLine = sTopLine & smFeed
                qsubOK(sTopLine, "Set reporting period to 1 month")
                sResp = "C"
            End If

            If sResp <> "C" Then ' Do we want to print?
                bFASBDiscountIsIncome = True
                Dim SaveTheCompanyID As String
                ' samCompanies(0, 4) is saved before qsubPBarStartoThread and written back after
                ' it returns.
                SaveTheCompanyID = samCompanies(0, 4)
                oThread = New System.Threading.Thread(AddressOf psubF8ThreadForJV)
                qsubPBarStartoThread(Me, "Journal Voucher")
                ' Running report 3 clears the issue-costs-only flag.
                If imReportNumber = 3 Then
                    bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly = False
                End If
                samCompanies(0, 4) = SaveTheCompanyID
                modReportingClearAll()
            End If
        End If

        ' The key and record lists are cleared at the end as well as at the start, so no report
        ' data stays behind for the next call.
        alVALREREL72ReportViewBondKeys = New ArrayList
        alVALREREL72ReportViewBondSamRecords = New ArrayList
        bmOkayToEditAReportRecord = False
        smReportViewBigTitle = ""
        ' Reset defaults in case user wants to print other reports

        If bInterestAccrualReport Or bParAmortizationReport Then
            amCF(1) = sCalcDate
            amCF(2) = amCF(1)
            bParAmortizationReport = False
        End If
        bFASBDiscountIsIncome = True
        bInterestAmoNETreport = False
        imRVWidthReportNumber = 1

        'Setup for printing with formatting
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        bmCancelPBar = False
        ' The remaining report state is reset, so other reports start from the defaults whichever
        ' branch was taken above.
        bmMoreReportsAreComing = False
        imError = 0

        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Loads pasted clipboard rows into alPastedArray and returns True when rows were read. It
    ''' returns True at once, without touching anything, if nothing was pasted or if a file import
    ''' has already supplied the rows. Otherwise it checks that the clipboard holds text and saves
    ''' it through modDatafunGetClipboardAndSaveToPasteFile. In web mode the rows are then taken
    ''' from alPasteWeb; otherwise the saved file is read back.
    ''' </summary>
    Private Function pfunPasteData() As Boolean
        Dim bOkay As Boolean
        Dim iCounter As Integer

        If bTheyPasted = False Then
            Return True
        ElseIf bTheFileWasImported Then
            Return True
        End If

        ' The worksheet list, the second-pass flag and the row array are reset before reading, so
        ' rows from an earlier paste are never mixed with new ones.
        moddata.alExcelFileNamesAndSheets = New ArrayList
        bThisIsSecondPass = False
        alPastedArray = New ArrayList
        bOkay = True

        ' The loop runs once, so the checks and reads inside it form a single pass.
        For iCounter = 1 To 1

            Dim smError As String = ""
            Try
                ' Errors from GetDataObject are caught and turned into a message and a False
                ' result, in the same way as non-text content.
                If Not System.Windows.Forms.Clipboard.GetDataObject().GetDataPresent(DataFormats.Text) Then
                    smError = "Clipboard contains other than text data." & moddata.smFeed
                    smError &= "(one Clipboard serves ALL copy functions)" & moddata.smFeed
                    bOkay = False
                End If

            Catch ex As Exception
                smError = ex.Message & moddata.smFeed
                bOkay = False
            End Try

            If bOkay = True Then
                ' The clipboard is written to smUSCcopyfile, and the success of that write decides
                ' whether any rows are read.
                bOkay = moddata.modDatafunGetClipboardAndSaveToPasteFile(ModDocVALREREL.smUSCcopyfile)

                If bOkay = True Then
                    ' In web mode the rows come from alPasteWeb, which is then replaced by an
                    ' empty list so the same rows cannot be appended twice. The desktop build
                    ' reads the saved copy file instead.
                    If ModCustomer.bmWeb = True Then
                        If moddata.alPasteWeb.Count > 0 Then
                            alPastedArray.AddRange(moddata.alPasteWeb)
                            moddata.alPasteWeb = New ArrayList
                        End If
                    Else
                        alPastedArray = moddata.modDataFunReadAnyFile(ModDocVALREREL.smUSCcopyfile, "Importing data")
                    End If
                    Return bOkay
                End If
            End If

            If bOkay = True Then
                Dim di As System.Windows.Forms.IDataObject = System.Windows.Forms.Clipboard.GetDataObject()

                Try
                    'Copy the paste structure into a text file
                    Dim sw As IO.StreamWriter = IO.File.CreateText(moddata.modDataFunGetUserFolder(ModDocVALREREL.smUSCcopyfile, False))
                    sw.Write(CStr(di.GetData(DataFormats.StringFormat)))
                    sw.Flush()
                    sw.Close()

                    alPastedArray = moddata.modDataFunReadAnyFile(ModDocVALREREL.smUSCcopyfile, "Pasted date")

                Catch ex As Exception
                    bOkay = False
                    Dim smError1 As String = Err.Description & moddata.smFeed & _
                        ex.ToString & moddata.smFeed

                    Dim smError2 As String = "Problem pasting clipboard data to disk." & moddata.smFeed & _
                        moddata.smFeed & "File: " & ModDocVALREREL.smUSCcopyfile & moddata.smFeed & _
                        moddata.smFeed & smError1 & moddata.smFeed
                    moddata.ModForm.qsubFileError(smError2)
                End Try
                qsubDoing(False, "")

            Else
                ' On failure the message and a request to paste again are added to sRTB2, and
                ' alPastedArray is left empty.
                sRTB2 &= smError & moddata.smFeed & _
                "Please copy data and paste again." & moddata.smFeed
                alPastedArray = New ArrayList
                qsubDoing(False, "")
                Me.Refresh()

            End If

        Next iCounter

        ' The doing panel is hidden if it is still visible, whichever path was taken above.
        If moddata.ModForm.qPanelDoing.Visible Then
            qsubDoing(False, "")
        End If
        Return bOkay

    End Function

    ''' <summary>
    ''' Builds the help text for the upper rich text box as one string. The string uses the inline
    ''' markers cmBold, cmGreen, cmRed, cmItalic, cmFont08 and cmSplit, and smFeed line breaks.
    ''' Sections are included or left out according to the marketing and trial flags,
    ''' bmTheyHaveExcel, bShortFile, bmWeb, bmVALREREL53IsActive, bmCostBasisAccounting, the
    ''' issue-cost flag and smUSCchoice. Button names are taken from the current LabelF* texts, so
    ''' the help matches what the screen shows.
    ''' </summary>
    Private Function pfunRTB1Text() As String
        Dim sRTB1 As String

        sRTB1 = moddata.cmBold & moddata.cmGreen & ModDocVALREREL.modfunUSCname(ModDocVALREREL.smUSCchoice) & moddata.smFeed
        sRTB1 &= moddata.cmItalic & moddata.cmFont08 & "(click F1 to enlarge this area)" & moddata.smFeed

        ' bmUSCisHotKeyStart is set to True only while qfunUSCRTB2StartUpText runs, and is then
        ' put back to its earlier value.
        If ModCustomer.bmMarketing = False And qfunTrialDemo() = False Then
            Dim bUSCisHotKeyStartSave As Boolean
            bUSCisHotKeyStartSave = moddata.bmUSCisHotKeyStart
            moddata.bmUSCisHotKeyStart = True
            sRTB1 &= qfunUSCRTB2StartUpText()
            sRTB1 &= moddata.smFeed
            moddata.bmUSCisHotKeyStart = bUSCisHotKeyStartSave
        Else
            sRTB1 &= moddata.smFeed
        End If

        ' When bmTheyHaveExcel is False, a section with instructions for creating and copying a
        ' bond spreadsheet is added.
        If ModFormatExcel.bmTheyHaveExcel = False Then
            sRTB1 &= moddata.cmBold & moddata.cmGreen & _
            "About bond spreadsheets ...." & moddata.smFeed
            sRTB1 &= moddata.cmBold & "If you have not already created a bond spreadsheet," & moddata.smFeed
            sRTB1 &= "     Click ""File"" at the top of this screen." & moddata.smFeed
            sRTB1 &= "     Click ""Copy Header row to a spreadsheet -"" for either" & moddata.smFeed
            sRTB1 &= "           Bond Purchasers if you own or buy bonds or" & moddata.smFeed
            sRTB1 &= "           Bond Issuers if you issue bonds" & moddata.smFeed
            sRTB1 &= "More instructions will follow." & moddata.smFeed
            sRTB1 &= moddata.smFeed
            sRTB1 &= moddata.cmBold & "If you have created a bond spreadsheet," & moddata.smFeed
            sRTB1 &= "     Open the spreadsheet" & moddata.smFeed
            sRTB1 &= "           Highlight entire sheet, then copy all bonds or" & moddata.smFeed
            sRTB1 &= "           Select all rows and columns, then copy all bonds." & moddata.smFeed
            sRTB1 &= "     Paste bonds to this software import screen by clicking ""Paste  F6""" & moddata.smFeed
            sRTB1 &= moddata.smFeed
        End If

        ' The demo section is added only for the short file. In web mode without a spreadsheet
        ' program, neither set of steps is added, but the Note with the import cap still is.
        If ModCustomer.bShortFile = True Then
            If ModCustomer.bmWeb = False And ModFormatExcel.bmTheyHaveExcel = True Then
                sRTB1 &= moddata.cmBold & moddata.cmGreen & _
                    "Running the demo ...." & moddata.smFeed

                sRTB1 &= "     1) Click the ""Open Excel F7"" icon along top row." & _
                    moddata.smFeed
                If moddata.bmOkayToOpenAndImportAFile = True Then
                    sRTB1 &= "      You can Import a file or Open a file." & moddata.smFeed
                    sRTB1 &= "           Open:  If you Open the file, you can view the worksheet, highlight all records, copy records and paste to this software screen." & moddata.smFeed
                Else
                    sRTB1 &= "     2) Open worksheet file." & moddata.smFeed
                    sRTB1 &= "     3) Copy the entire worksheet." & moddata.smFeed
                    sRTB1 &= "     4) On this screen, click the ""Paste F6"" icon." & moddata.smFeed
                End If
            ElseIf ModFormatExcel.bmTheyHaveExcel = True Then
                sRTB1 &= "Please copy worksheet bonds." & moddata.smFeed
                sRTB1 &= "Then, on this screen, press click the ""Paste F6"" icon." & moddata.smFeed
            End If

            ' ibShortCount is inserted as the maximum number of bonds the demo imports.
            sRTB1 &= "      Note:" & moddata.smFeed & _
                "      The demo is a live version of the software restricted to an import maximum of " & _
                moddata.ibShortCount & " bonds." & moddata.smFeed & _
                "      Additional bonds may be added to a worksheet." & moddata.smFeed & _
                "      Par must range between $100,000 and $250,000." & moddata.smFeed


            If moddata.bmAllocate = True Then
                sRTB1 &= "     To Allocate, place an Allocation Method anywhere in a general ledger account number Column." & moddata.smFeed
            End If

            sRTB1 &= moddata.smFeed
        End If

        sRTB1 &= moddata.cmBold & "Calculate month" & moddata.smFeed & _
            "Set to the month for which Premium and Discount recognition and balances should be calculated." & moddata.smFeed & _
            "     The dd portion of the selected month is ignored." & moddata.smFeed & _
            "     After importing, the date can be changed and records will be recalculated for the newly selected month as well as multiple months including quarters and an entire year." & moddata.smFeed
        sRTB1 &= moddata.smFeed

        ' All three conditions must hold: not web, bmTheyHaveExcel set, and not marketing.
        If ModCustomer.bmWeb = False AndAlso ModFormatExcel.bmTheyHaveExcel = True And ModCustomer.bmMarketing = False Then
            sRTB1 &= moddata.cmBold & Trim(LabelF7.Text) & moddata.smFeed & _
                "Click to browse for a file and open Excel or other file types." & moddata.smFeed
            If moddata.bmOkayToOpenAndImportAFile = True Then
                sRTB1 &= "     Once opened, highlight and copy data, then paste to this screen." & moddata.smFeed
                sRTB1 &= "Import:" & moddata.smFeed
                sRTB1 &= "     You can also Import a file directly without using copy/paste." & moddata.smFeed
                sRTB1 &= "     If an Excel file contains multiple worksheets, you will be asked which worksheet to import." & moddata.smFeed
                sRTB1 &= "     Non Excel files (tab delimited), can also be imported.  Select a file name with an extension that doesn't begin with ""xl"", such as "".txt"" indicating a text file." & moddata.smFeed
            End If
            sRTB1 &= moddata.smFeed
        End If

        sRTB1 &= moddata.cmBold & Trim(LabelF6.Text) & moddata.smFeed & _
            "Importing records using copy/paste." & moddata.smFeed & _
            "     If you have copied worksheet records, press ""F6"" or click """ & Trim(LabelF6.Text) & """ to paste them to the software import screen and populate the listing." & moddata.smFeed
        sRTB1 &= moddata.smFeed

        sRTB1 &= moddata.cmBold & "About worksheet records ...." & moddata.smFeed & _
            "     Dollar amount and date value cell formats need to match Regional Settings for Number and Short Date, respectively." & moddata.smFeed & _
            "     The system will provide a data row number for any cell value errors.  A blank row or one with insufficient column data will be excluded." & moddata.smFeed & _
            "     Totals for successfully pasted count and par will be provided." & moddata.smFeed & _
            "     $Weighted rates will be provided (matured records are excluded from the $Weighted rate calculation)." & moddata.smFeed
        sRTB1 &= moddata.smFeed

        sRTB1 &= moddata.cmBold & "After importing records, results can be:" & moddata.smFeed & _
        "     Viewed" & moddata.smFeed & _
        "     Sent to a printer" & moddata.smFeed & _
        "     Copied for pasting elsewhere such as to Excel or another spreadsheet" & moddata.smFeed & _
        "     Recalculated by changing the date" & moddata.smFeed & _
        "     Viewed for all months for a record by" & moddata.smFeed & _
        "         double clicking its row" & moddata.smFeed

        If ModDocVALREREL.bmVALREREL53IsActive = False Then
            sRTB1 &= "     Reported on Trial Balance and Journal Voucher." & moddata.smFeed
        End If

        sRTB1 &= moddata.smFeed

        sRTB1 &= moddata.cmBold & Trim(LabelF3.Text) & " " & moddata.cmSplit & moddata.cmItalic & moddata.cmFont08 & "(appears after importing)" & moddata.smFeed & _
            "After importing, bonds will be calculated and the schedule, which will be displayed below, can be copied and pasted elsewhere." & moddata.smFeed & _
            "     Always select a clean worksheet for pasting." & moddata.smFeed & _
            "     Do NOT copy and paste this import screen schedule to the sheet where your bonds are stored." & moddata.smFeed
        sRTB1 &= moddata.smFeed

        sRTB1 &= moddata.cmBold & "Months to Calculate " & moddata.cmSplit & moddata.cmItalic & _
            moddata.cmFont08 & "(appears after importing)" & moddata.smFeed

        If moddata.bmCostBasisAccounting = False Then
            sRTB1 &= "Default value of ""1""." & moddata.smFeed
        Else
            sRTB1 &= moddata.cmItalic & moddata.cmFont08 & _
            "     (Bear in mind NetCashBasis is valid only if the worksheet YYYY period coincides with your selection)" & moddata.smFeed
        End If

        sRTB1 &= "Change value to view premium and discount recognition for multiple months, as well as Balances as of the end of the period." & moddata.smFeed
        sRTB1 &= "     Number of months will include the calendar date month." & moddata.smFeed
        sRTB1 &= "     Combine any calendar date and up to 60 months.  Examples:" & moddata.smFeed
        sRTB1 &= "         Entire year:  Set the calendar date to January and number of months to 12." & moddata.smFeed
        sRTB1 &= "         Third quarter:  Set the calendar date to July and number of months to 3." & moddata.smFeed
        sRTB1 &= moddata.smFeed

        sRTB1 &= moddata.cmBold & "Quick Dates " & moddata.cmSplit & moddata.cmItalic & _
            moddata.cmFont08 & "(appears after importing)" & moddata.smFeed
        sRTB1 &= "Records can be calculated for current year and prior year Quarterly and Yearly periods." & moddata.smFeed
        sRTB1 &= "     Click the dropdown box to select a period." & moddata.smFeed

        sRTB1 &= "The system performs two calculations:" & moddata.smFeed
        sRTB1 &= "     First, recognition and deferral balances are calculated for the beginning month." & moddata.smFeed
        sRTB1 &= "     Then recognition as of the end of the period is calculated in order to obtain the difference between the two deferral balances (i.e., recognition for the period)." & moddata.smFeed
        sRTB1 &= "Select ""Quick Dates"" or ""Current month"" to reset calculations to current month and year." & moddata.smFeed
        sRTB1 &= moddata.smFeed

        ' Help for the copy-row box is added only while TboxCopyRow is visible.
        If TboxCopyRow.Visible Then
            sRTB1 &= modfunVALRERELCopyFromRowText()
        End If

        If ModDocVALREREL.bmVALREREL53IsActive = False Then
            sRTB1 &= moddata.cmBold & Trim(LabelF8.Text) & " " & moddata.cmSplit & moddata.cmItalic & _
            moddata.cmFont08 & "(appears after importing)" & moddata.smFeed & _
                "Click to view Trial Balance, Journal Voucher and create a general ledger upload posting file." & moddata.smFeed & _
                "     If you have the Allocation option, this will also produce a report showing how Amounts for general ledger numbers containing an Allocation Method will be distributed to cost and revenue centers (see next item for how to allocate)." & moddata.smFeed
            sRTB1 &= moddata.smFeed
        End If

        sRTB1 &= moddata.cmBold & Trim(LabelF11.Text) & " " & moddata.cmSplit & moddata.cmItalic & _
    moddata.cmFont08 & "(appears after importing)" & moddata.smFeed & _
        "Click to view data in various Graph formats." & moddata.smFeed & _
        "     Graphed data can be copied to Excel or another spreadsheet program to create enhanced graphical displays." & moddata.smFeed
        sRTB1 &= moddata.smFeed

        ' The EIR section's body comes from PfunModVALRERELDocF with "F02".
        sRTB1 &= moddata.cmBold & "EIR  Effective Interest Rate" & moddata.smFeed & _
            PfunModVALRERELDocF("F02")


        sRTB1 &= moddata.smFeed

        sRTB1 &= pfunModDocFASBIncludeFutureBegin()

        sRTB1 &= moddata.cmBold & "Display Premium as negative" & moddata.smFeed & _
          "Both premium and discount recognition are normally positive values." & moddata.smFeed & _
          "     For bond purchasers, it can be helpful to see Premium recognition as a negative in order to more easily distinguish between Premiums and Discounts." & moddata.smFeed & _
          "Note:  Recap and total rows always show Recognition column amount as Discount minus Premium." & moddata.smFeed
        sRTB1 &= moddata.smFeed

        If ModFASB.bmVALREREL72DoingIssueCosts = False Then
            sRTB1 &= moddata.cmBold & """Discount - OID"" column" & moddata.smFeed & _
                "This column will contain a value if a bond was purchased at a Discount and is also amortizing an OID Original Issue Discount." & moddata.smFeed & _
              "     The column provides the net difference between the two amortizations." & moddata.smFeed
            sRTB1 &= moddata.smFeed


        End If

        ' The income and expense button help applies only to choices "13" and "44", and only when
        ' VALREREL53 is not active.
        Select Case ModDocVALREREL.smUSCchoice
            Case "13", "44"
                If ModDocVALREREL.bmVALREREL53IsActive = False Then
                    sRTB1 &= moddata.cmBold & Trim(GroupBox2.Text) & " - Income, Expense buttons" & moddata.smFeed & pfunModDocFASBDiscount()
                End If
        End Select
        sRTB1 &= moddata.smFeed

        If ModDocVALREREL.bmVALREREL53IsActive = False Then
            sRTB1 &= moddata.cmBold & Trim(LabelF9.Text) & moddata.smFeed & _
              "Visible only if you have the Allocation option." & moddata.smFeed & _
              "     Click to add, edit and delete Allocation Methods." & moddata.smFeed & _
              "To allocate:" & moddata.smFeed & _
              "     Replace the cost or revenue center portion of the general ledger account number in either Excel column with an Allocation Method for each row/record." & moddata.smFeed & _
              "     Example:" & moddata.smFeed & _
                "     Income account = 3000-100" & moddata.smFeed & _
                "          Revenue center = ""100""" & moddata.smFeed & _
                "     To allocate using Method ""SQ""," & moddata.smFeed & _
                "        Income account = 3000-SQ" & moddata.smFeed
            sRTB1 &= moddata.smFeed
        End If

        ' The red recognition column help is added only when cost basis accounting is off.
        If moddata.bmCostBasisAccounting = False Then
            sRTB1 &= moddata.cmBold & moddata.cmRed & "Monthly recognition column" & _
        "   - Red" & moddata.smFeed & _
        "     Example:  A bond has a Price of 101, a Premium.  And a Call Price of 104." & moddata.smFeed & _
        "     The Cost basis, instead of decreasing as it normally would for a Premium, will be increasing so as to reach the Call Price." & moddata.smFeed & _
        "     The amount being amortized in this example represents the difference between Call Price and Premium." & moddata.smFeed & _
        "            For an investor, if premium amortization is negative (red), income is being earned due to Call Price amortization/recognition being greater than Premium expense." & moddata.smFeed
            sRTB1 &= moddata.smFeed

        End If

        Return sRTB1

    End Function

    ''' <summary>
    ''' Clears RTB2 as a side effect and returns only the header line; the caller appends the
    ''' results after it.
    ''' </summary>
    Private Function pfunRTB2Text() As String

        RTB2.Clear()
        Return "Import results:" & moddata.smFeed
    End Function

    ''' <summary>
    ''' Builds the text shown in RTB2 before anything is imported. Web mode replaces the first line
    ''' with a paste wording, then the start-up text and the bond print settings are appended. The
    ''' prompt to open a file is added only for a trial demo that has bmTheyHaveExcel set and is not
    ''' running in web mode.
    ''' </summary>
    Private Function pfunRTB2TextOnOpening() As String
        Dim sRTB2 As String
        sRTB2 = "Import results will be displayed here." & moddata.smFeed
        If ModCustomer.bmWeb = True Then
            sRTB2 = "Paste results will be displayed here."
            sRTB2 &= moddata.smFeed
        End If

        sRTB2 &= qfunUSCRTB2StartUpText()
        sRTB2 &= moddata.smFeed

        sRTB2 &= modfunPrintPrefsBondSettings()

        If ModFormatExcel.bmTheyHaveExcel = True AndAlso qfunTrialDemo() = True Then
            If ModCustomer.bmWeb = False Then
                sRTB2 &= moddata.smFeed
                sRTB2 &= "Please click the ""Open Excel"" icon, above, to get started" & moddata.smFeed
            End If
        End If
        Return sRTB2
    End Function

    ''' <summary>
    ''' Handles the F7 button: it either opens a chosen file in its own program or imports it and
    ''' runs psubF6. It does anything only when LabelF7 is visible or marketing mode is on. In a
    ''' trial demo, the first call suggests a sample file name and shows a note about it. Without a
    ''' spreadsheet program, or when direct import is not allowed, the browse-and-open branch runs;
    ''' otherwise qfunOpenImport supplies the rows.
    ''' </summary>
    Private Sub psubF7()
        If LabelF7.Visible = True Or ModCustomer.bmMarketing = True Then
            Dim OpenFileDialogX1 As New OpenFileDialog
            Dim smDetail As String = ""
            bTheFileWasImported = False
            Try
                ' The new dialog is replaced by the form's OpenFileDialog1, so the file name and
                ' folder carry over between calls.
                OpenFileDialogX1 = OpenFileDialog1
                If qfunTrialDemo() = True Then
                    ' Default names are chosen only before any file has been opened, that is while
                    ' sExcelReportFileNameOpened is empty.
                    If sExcelReportFileNameOpened = "" Then
                        OpenFileDialogX1.InitialDirectory = System.IO.Directory.GetCurrentDirectory()

                        If ModFormatExcel.bmTheyHaveExcel = True Then
                            OpenFileDialogX1.FileName = "BondFile.xlsx"
                            Try
                                If ModDocVALREREL.bmVALREREL53IsActive = False Then
                                    OpenFileDialogX1.FileName = "Bond file-GeneralLedger.xlsx"

                                    ' File.Exists resolves a bare name against the current
                                    ' directory, which is the same folder set as InitialDirectory
                                    ' above.
                                    If System.IO.File.Exists(OpenFileDialogX1.FileName) = False Then
                                        OpenFileDialogX1.FileName = "Bond file-GeneralLedger.xls"
                                    End If
                                ElseIf moddata.bmCostBasisAccounting = True Then
                                    OpenFileDialogX1.FileName = "BondsCashBasis.xlsx"
                                    ' In the cost-basis branch, BondsCashBasis.xlsx stays as the
                                    ' suggestion whether or not the file exists.
                                    If System.IO.File.Exists(OpenFileDialogX1.FileName) = False Then
                                    End If
                                Else
                                    OpenFileDialogX1.FileName = "BondFile.xlsx"

                                    If System.IO.File.Exists(OpenFileDialogX1.FileName) = False Then
                                        OpenFileDialogX1.FileName = "BondFile-BondIssuers.xlsx"

                                        ' If neither the bond file nor the issuer file exists,
                                        ' FileName is emptied, and the note below then leaves out
                                        ' the suggestion line.
                                        If System.IO.File.Exists(OpenFileDialogX1.FileName) = False Then
                                            OpenFileDialogX1.FileName = ""
                                        End If
                                    End If
                                End If

                            Catch
                                ' Any error while checking files falls back to suggesting
                                ' BondFile.xlsx.
                                OpenFileDialogX1.FileName = "BondFile.xlsx"
                            End Try

                        End If
                    End If

                    smDetail = moddata.cmBold & "Note:" & moddata.smFeed &
                        "Multiple bond files may be listed." & moddata.smFeed

                    If sExcelReportFileNameOpened = "" Then
                        If OpenFileDialogX1.FileName <> "" Then
                            smDetail &= moddata.cmBold &
                            "The system will initially default to and we suggest starting with:" & moddata.smFeed &
                        moddata.cmBold & OpenFileDialogX1.FileName & moddata.smFeed
                        End If
                        smDetail &= moddata.smFeed
                    End If

                    smDetail &= "To view the contents of a file, select ""Open a file""" & moddata.smFeed

                    smDetail &= moddata.cmGreen & moddata.cmBold & "Tip!  " &
                        moddata.cmSplit & "Row 1 column headers contain Excel comments describing column contents and values." & moddata.smFeed

                    If ModCustomer.bShortFile = False Then
                        smDetail &= moddata.cmGreen & moddata.cmBold & "Tip!  " &
                        moddata.cmSplit & "Do Not add your bonds to sample files provided.  Instead, open and ""File, Save As"" using your file names.  This way, you can always reference the sample files at a later date." & moddata.smFeed
                    End If
                    smDetail &= moddata.smFeed
                End If
                If ModFormatExcel.bmTheyHaveExcel = False Or moddata.bmOkayToOpenAndImportAFile = False Then
                    If smDetail <> "" Then qsubOK(smDetail, "Select a file")

                    Dim bsc As New ClassOpenAFile
                    ' Filter set 2 is used by default, and set 1 when no spreadsheet program is
                    ' available.
                    OpenFileDialogX1.Filter = bsc.ClassOpenAFileBrowseFilters(2)
                    If ModFormatExcel.bmTheyHaveExcel = False Then
                        OpenFileDialogX1.Filter = bsc.ClassOpenAFileBrowseFilters(1)
                    End If
                    OpenFileDialogX1.Title = "Open a file"
                    If OpenFileDialogX1.ShowDialog = DialogResult.OK Then
                        sExcelReportFileNameOpened = OpenFileDialogX1.FileName
                        Me.Cursor = Cursors.AppStarting
                        ' The chosen file is opened in its associated program through qsubShell;
                        ' nothing is imported in this branch.
                        qsubShell(OpenFileDialogX1.FileName, "", False)
                        bTheFileWasImported = False
                    End If

                Else
                    Try
                        ' This local variable hides the shared bThisIsSecondPass; it exists only
                        ' to pass a starting value of False to qfunOpenImport.
                        Dim bThisIsSecondPass As Boolean
                        Dim smWorksheetName As String
                        bThisIsSecondPass = False
                        smWorksheetName = ""
                        Try
                            ' qfunOpenImport receives the dialog, the last opened name, the pass
                            ' flag, the worksheet name and iMaxImportColumns, and returns the
                            ' imported rows.
                            alPastedArray = qfunOpenImport(Me, smDetail, OpenFileDialogX1, sExcelReportFileNameOpened, bThisIsSecondPass, smWorksheetName, iMaxImportColumns)
                            sExcelReportFileNameOpened = OpenFileDialogX1.FileName
                            If alPastedArray.Count > 0 Then
                                ' The flag is True only while psubF6 runs. pfunPasteData returns
                                ' True without reading the clipboard while the flag is set.
                                bTheFileWasImported = True
                                psubF6()
                                bTheFileWasImported = False
                            End If
                        Catch
                            bTheFileWasImported = False
                            Try
                                Me.Refresh()
                                qsubOK("Could not import the file.", "Error")
                            Catch
                            End Try
                        End Try
                    Finally
                        ' The Finally block, together with the reset after the outer Try, makes
                        ' sure the import flag is False on every way out of this method.
                        bTheFileWasImported = False
                    End Try
                End If

            Catch

            End Try
        End If

        bTheFileWasImported = False
        Me.Cursor = Cursors.Default
        qsubMoveCursor(alMoveCursorArray)
    End Sub

    ''' <summary>
    ''' Opens the SetupEditPMethods dialog modally, and only while LabelF9 is visible. It saves
    ''' bmChanged, imCurrent, imWhat and the contents of alGraph beforehand and puts them all back
    ''' afterwards. The dialog opens only if imError is still 0 after qsubLock("T"); otherwise
    ''' imError is reset and no dialog is shown. After the dialog, the allocation method and cost
    ''' center lists are emptied.
    ''' </summary>
    Private Sub psubF9LoadSetupEditPMethods()
        If LabelF9.Visible = False Then Exit Sub
        Dim imCurrentSave As Integer
        Dim imWhatSave As Integer
        Dim bmWasChanged As Boolean
        Dim alSave As New ArrayList
        Dim frm As Form
        bmWasChanged = moddata.bmChanged
        imCurrentSave = moddata.imCurrent
        imWhatSave = moddata.imWhat

        ' The graph rows are set aside and alGraph is emptied while the dialog is open. The rows
        ' come back afterwards as a new list.
        If ModListView.alGraph.Count > 0 Then
            alSave.AddRange(ModListView.alGraph)
            ModListView.alGraph = New ArrayList
        End If

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        qsubLock("T")
        If moddata.imError = 0 Then
            frm = New SetupEditPMethods
            ' This flag is True only while the dialog is open, and is cleared again below.
            ModAllocate.bmWasSetupEditCalledFromFieldsScreen = True

            Try
                frm.ShowDialog(Me)
            Catch exError As Exception
                Dim smError As String = Err.Description & moddata.smFeed &
                    moddata.smFeed & exError.ToString & moddata.smFeed
                qsubInternalError("An error occurred trying to open (or while operating within) module: " & frm.Name & moddata.smFeed, smError)

            Finally
                ' Dispose and unlock run in Finally, so the lock is released even if the dialog
                ' throws; errors from the unlock itself are ignored.
                frm.Dispose()
                Try
                    qsubUnLock("T")
                Catch
                End Try
            End Try
        Else
            moddata.imError = 0
        End If
        ModAllocate.bmWasSetupEditCalledFromFieldsScreen = False
        Me.Refresh()

        ' The allocation lists are replaced by empty ones after the dialog.
        ModAllocate.almMethods = New ArrayList
        ModAllocate.almCostCenters = New ArrayList

        If alSave.Count > 0 Then
            ModListView.alGraph = New ArrayList
            ModListView.alGraph.AddRange(alSave)
        Else
            ModListView.alGraph = New ArrayList
        End If

        moddata.bmChanged = bmWasChanged
        moddata.imCurrent = imCurrentSave
        moddata.imWhat = imWhatSave

        ModListView.imRVWidthReportNumber = 1

        ModColor.alModColorChangeFontsForTheseForms = New ArrayList
        ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)

        ModColor.psubModColorSetFontSizes()

        Me.Cursor = System.Windows.Forms.Cursors.Default
        qsubMoveCursor(alMoveCursorArray)

    End Sub

    ''' <summary>
    ''' Stores the screen's input choices in samRecord(2) to samRecord(6), packs the record with
    ''' modPack into one line, and saves it to smVALRERELPresets. Fields 3, 4 and 6 hold "T" when
    ''' their control or flag is set. Field 5 is inverted: it is "F" when RBPremiumIsPlus is checked
    ''' and "T" otherwise.
    ''' </summary>
    Private Sub psubSaveInputData()
        moddata.samRecord(2) = TboxCopyRow.Text
        If RB1.Checked Then
            moddata.samRecord(3) = "T"
        Else
            moddata.samRecord(3) = "F"
        End If

        If RB8.Checked Then
            moddata.samRecord(4) = "T"
        Else
            moddata.samRecord(4) = "F"
        End If

        If Me.RBPremiumIsPlus.Checked = True Then
            moddata.samRecord(5) = "F"
        Else
            moddata.samRecord(5) = "T"
        End If

        If bAppendRowNumber = True Then
            moddata.samRecord(6) = "T"
        Else
            moddata.samRecord(6) = "F"
        End If

        Dim alWrite As New ArrayList
        alWrite.Add(moddata.modPack())
        moddata.modDatasubSaveAnyFileNew(ModDocVALREREL.smVALRERELPresets, "Input Data", alWrite, True)

    End Sub

    ''' <summary>
    ''' Builds graph input rows in alGraph, then shows FormGraphInput. Rows are built only when
    ''' alGraph is empty and smUSCchoice is 13, 40 or 44. The rows are a header row starting "C",
    ''' one detail row starting "1" for each record included, and a total row starting "T". The
    ''' graph screen works on the shared alGraph, which is rebuilt from a saved copy once the screen
    ''' closes.
    ''' </summary>
    Private Sub psubF11()

        Me.Cursor = Cursors.WaitCursor

        Dim imRecord As Integer = 0
        Dim alGraphInput As ArrayList
        Dim FormGrInput As Form
        Dim i As Integer
        Dim j As Integer
        Dim imReportLine As Integer = 0
        Dim Group() As Double

        psubInitializealProgressBar()

        imGraphInputLV2Highlight = 4
        '   just set this so ctrl-F11 wont come up

        If alGraph.Count = 0 Then

            qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Initializing Graph data ....", 0, almRecords.Count)

            Dim smText As String = ""

            ' For any other choice no rows are built, and the graph screen opens with whatever
            ' alGraph holds.
            Select Case smUSCchoice
                Case "13", "40", "44"

                    '   C  Maturity Month                       ml mm  aoCl Number 7  MMxxxxxxxxxllllllllllllllllllxxxxxxxxxxxxxxxxRRRRRRRRRRRRRRx
                    smText = "C"
                    smText = smText & cmChar & "Maturity Month"
                    smText = smText & "\" & "Begin Month"
                    smText = smText & "\" & "PD  Premium or Discount code"
                    If bmVALREREL53IsActive = False Then
                        smText = smText & "\" & "GL Income Account"
                        smText = smText & "\" & "GL Expense Account"
                        smText = smText & "\" & "Net Income/Expense"
                        smText = smText & "\" & "GL Liability Account"
                        smText = smText & "\" & "GL Asset Account"
                        smText = smText & "\" & "Net Liability/Asset"
                    Else
                        smText = smText & "\" & "N/A - General ledger module Income Account"
                        smText = smText & "\" & "N/A - General ledger module Expense Account"
                        smText = smText & "\" & "N/A - General ledger module Net Income/Expense"
                        smText = smText & "\" & "N/A - General ledger module Liability Account"
                        smText = smText & "\" & "N/A - General ledger module Asset Account"
                        smText = smText & "\" & "N/A - General ledger module Net Liability/Asset"
                    End If
                    smText = smText & "\" & "ID Record"
                    smText = smText & "\" & "Coupon Rate"
                    smText = smText & "\" & "Effective (EIR) Rate"
                    smText = smText & "\" & "Coupon Rate, rounded .25"
                    smText = smText & "\" & "Effective (EIR) Rate, rounded .25"
                    '   us53. Schg rh group, then group. Need an input value, Maturity Year, for the group id of 4.
                    If bmVALREREL53IsActive = False Then
                        smText = smText & "\" & "RH-Row Headger Group"
                    Else
                        smText = smText & "\" & "N/A - General ledger module RH Group"
                    End If
                    smText = smText & "\" & "Group"
                    smText = smText & "\" & "Maturity year"
                    smText = smText & cmChar & "Desc" & cmChar & "Count"
                    smText = smText & cmChar & ListView1.Columns(2).Text
                    ' Substring(0, 6) requires the column 3 header to have at least six
                    ' characters; its first six characters prefix several column names.
                    Dim sPText As String = ListView1.Columns(3).Text.Substring(0, 6)
                    If iSecondPeriodMonths > 1 Then
                        smText = smText & cmChar & ListView1.Columns(3).Text
                    Else
                        smText = smText & cmChar & sPText & " Inc/Exp"
                    End If
                    smText = smText & cmChar & sPText & " Accumulated"
                    smText = smText & cmChar & sPText & saFName(26)
                    smText = smText & cmChar & ListView1.Columns(6).Text
                    smText = smText & cmChar & sPText & "CostBasis"
                    smText = smText & cmChar & "$Weighted Coupon Rate"
                    smText = smText & cmChar & "$Weighted EIR"

                    alGraph.Add(smText)

                    ' Group(1) to Group(8) collect the sums for the total row; Group(0) is not
                    ' used.
                    ReDim Group(8)

                    Dim sText As String

                    For imRecord = 0 To almRecords.Count - 1

                        For imReportLine = 1 To 1

                            ' Progress is updated every 50 records.
                            If ((imRecord + 1) Mod 50) = 0 Then
                                psubmodLVUpdatePbar(2, "", imRecord, 1)
                            End If

                            ' modUnpack loads the record into samRecord, and every field read
                            ' below comes from it.
                            modUnpack(almRecords(imRecord))

                            ' With RB9 checked, records whose begin month is later than the
                            ' amortize-thru date are left out of the detail rows and of the T
                            ' line's count below.
                            If RB9.Checked AndAlso _
                                    modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then
                                Exit For
                            End If

                            smText = "1"

                            '   maturity month

                            sText = samRecord(22)
                            ' The maturity date is taken in this order of precedence:
                            ' samRecord(31), then samRecord(43), then samRecord(22).
                            If Not Trim(samRecord(43)) = "" Then
                                sText = samRecord(43)
                            End If
                            If Not Trim(samRecord(31)) = "" Then
                                sText = Trim(samRecord(31))
                            End If
                            Dim sText2 = sText
                            If Not sText = "" Then
                                ' Expects a ten-character date with the month in the first two
                                ' characters and the year in characters 6 to 9. For example,
                                ' "03/15/2027" becomes "2027-03 " followed by the month name from
                                ' modFunGetAlphaMonth.
                                sText = sText.Substring(6, 4) & "-" & sText.Substring(0, 2) & " " & modFunGetAlphaMonth(sText)
                            Else
                                sText = "<blank value>"
                            End If

                            smText = smText & cmChar & sText

                            '   begin month

                            sText = samRecord(3)
                            If Not sText = "" Then
                                sText = sText.Substring(6, 4) & "-" & sText.Substring(0, 2) & " " & modFunGetAlphaMonth(sText)
                            Else
                                sText = "<blank value>"
                            End If
                            smText = smText & "\" & sText '   begin month
                            smText = smText & "\" & UCase(samRecord(6))  '   PD

                            ' For "D" rows the two accounts go in the income and liability
                            ' positions, with SKIP in expense and asset. All other rows get the
                            ' opposite layout.
                            If UCase(samRecord(6)) = "D" Then
                                smText = smText & "\" & samRecord(9)    '   gl income acct
                                smText = smText & "\" & "SKIP"
                                smText = smText & "\" & "Net Income"
                                smText = smText & "\" & samRecord(10)    '   gl asset
                                smText = smText & "\" & "SKIP"
                                smText = smText & "\" & "Net Liability"
                            Else
                                smText = smText & "\" & "SKIP"
                                smText = smText & "\" & samRecord(9)    '   gl income acct
                                smText = smText & "\" & "Net Expense"
                                smText = smText & "\" & "SKIP"
                                smText = smText & "\" & samRecord(10)    '   gl asset
                                smText = smText & "\" & "Net Asset"
                            End If

                            smText = smText & "\" & samRecord(30)      '   group
                            '   row header group
                            smText = smText & "\" & samRecord(1)    '   rec
                            smText = smText & "\" & samRecord(16)    '   prm
                            ' The two rounded-rate categories are left empty.
                            smText = smText & "\" & ""    '   prm
                            smText = smText & "\" & ""    '   prm
                            smText = smText & "\" & samRecord(32)      '   group
                            smText = smText & "\" & samRecord(41)   '   YY
                            '   mat year
                            smText = smText & "\" & If(sText2 = "", "<blank value>", sText2.Substring(6, 4))

                            ' The Desc field is left empty and each detail row counts as 1.
                            smText = smText & cmChar
                            smText = smText & cmChar & "1"

                            '   accumulate sum 
                            Dim c As Decimal = 1
                            ' For "D" rows, c is -1, which flips the sign of amount fields 1 to 4
                            ' and 6. For example, "250.00" in samRecord(8) is written and summed
                            ' as -250.00. Field 5 and the two rates are never negated.
                            If UCase(samRecord(6)) = "D" Then
                                c = -1
                            End If

                            Dim v As Integer

                            v = 0
                            For i = 1 To UBound(Group)
                                '   group amount fields
                                Dim DoMinusOne As Boolean = True
                                Select Case i

                                    Case 1
                                        '   income
                                        v = 8
                                    Case 2
                                        '   amort
                                        v = 24

                                    Case 3
                                        '   accrual
                                        v = 25

                                    Case 4
                                        '   accu amort
                                        v = 26

                                    Case 5
                                        '   extension
                                        v = 42
                                        DoMinusOne = False

                                    Case 6
                                        '   cost basis
                                        v = 29

                                    Case 7
                                        '   col rate%
                                        v = 1
                                        DoMinusOne = False

                                    Case 8
                                        '   eir rate%
                                        v = 16
                                        DoMinusOne = False

                                End Select

                                Select Case i
                                    '   col rate
                                    '   eir rate
                                    Case 7, 8
                                        ' Rates are written and summed as they are, so the total
                                        ' row holds the sum of the rates, not an average. For
                                        ' example, 4.5 and 5.0 total 9.50000.
                                        smText = smText & cmChar & samRecord(v)
                                        Group(i) = Group(i) + CDbl(samRecord(v))

                                    Case Else
                                        If DoMinusOne Then
                                            smText = smText & cmChar & Format(CDec(samRecord(v)) * c, "#,##0.00")
                                            Group(i) = Group(i) + CDbl(CDec(samRecord(v)) * c)
                                        Else
                                            smText = smText & cmChar & Format(CDec(samRecord(v)), "#,##0.00")
                                            Group(i) = Group(i) + CDbl(CDec(samRecord(v)))
                                        End If
                                End Select

                            Next

                            alGraph.Add(smText)

                        Next imReportLine

                    Next imRecord

                    ' At this point only the header row comes before the detail rows, so Count - 1
                    ' is the number of detail rows; records skipped by the RB9 test are not
                    ' counted.
                    smText = "T" & cmChar & cmChar & cmChar & (alGraph.Count - 1)

                    Dim Ubnd As Integer
                    Ubnd = UBound(Group)
                    For i = 1 To Ubnd
                        Select Case i
                            Case 7, 8
                                ' Rate totals are shown with five decimals; amount totals with
                                ' thousands separators and two decimals.
                                smText = smText & cmChar & Format(Group(i), "#0.00000")
                            Case Else
                                smText = smText & cmChar & Format(Group(i), "#,##0.00")
                        End Select
                    Next

                    alGraph.Add(smText)

                    imGraphInputLV2Highlight = 4

                    psubmodLVUpdatePbar(2, "", almRecords.Count, 1)

            End Select

        End If

        qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Opening Graph Input screen ....", 0, 50)

        '   even though we are leaving this alone (this data cannot
        '   have column headings in Excel mode), we preserve this data
        '   from being modified

        alGraphInput = New ArrayList
        ' A copy of the rows is kept, so alGraph can be put back exactly after the graph screen
        ' closes.
        alGraphInput.AddRange(alGraph)

        ' The graph mode flags are set for FormGraphInput and reversed in the Finally block.
        bmGraphIsTHRIFTYPstuff = False
        bmGraphisFASBBondsLoans = True

        bmGraphCountIsZero = False

        FormGrInput = New FormGraphInput()

        Try
            FormGrInput.ShowDialog(Me)
        Catch ex As Exception
            ' An exception from the graph screen is caught here and not shown to the user.
            Dim i1 As Integer = alGraph.Count
            Dim s As String = ex.ToString & smFeed
        Finally
            FormGrInput.Dispose()
            qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100)

            qBoxGraph.Visible = False
            bmGraphisFASBBondsLoans = False
            bmGraphIsTHRIFTYPstuff = True
            Try
                ' alGraph is rebuilt from the saved copy, so any changes the graph screen made to
                ' it are discarded.
                alGraph = New ArrayList
                alGraph.AddRange(alGraphInput)
                '   reset to original
            Catch ex As Exception
                ' If the restore fails, LabelF6 is hidden.
                LabelF6.Visible = False
            End Try
            smHelpDescription = ""
            imError = 0
        End Try

        Try
            psubmodLVUpdatePbar(3, "", 0, 0)
            alProgressBar = New ArrayList
        Catch ex As Exception
        End Try

        imRVWidthReportNumber = 1

        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Thread body started by psubPrintListView. It runs psubPrintListViewThread inside the
    ''' progress bar calls and reports any exception through qsubThreadExError.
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
    ''' Finds the source worksheet and row for a delimited row. It looks at the last field and
    ''' checks for the form EFN/index/row; for example, "EFN/1/17" uses entry 1 of
    ''' alExcelFileNamesAndSheets and row 17. The second field of that entry is the worksheet name.
    ''' The method sets sWorksheetName and sWorksheetRow and returns "Worksheet Name: ...    Row:
    ''' ...". Any other ending, fewer than three fields, or any parse or index error returns an
    ''' empty string.
    ''' </summary>
    Private Function pfunGetWorksheetNameAndRowNumber(sRow As String) As String
        Dim rtn As String = ""
        Try
            Dim saList() As String = Split(sRow, cmChar)
            Dim iPos As Integer = UBound(saList)
            ' The row needs at least three fields before its last field is examined.
            If iPos > 1 Then
                Dim saEFNrowSheet() As String = Split(saList(iPos), "/")
                If saEFNrowSheet(0) = "EFN" Then
                    iPos = CInt(saEFNrowSheet(1))
                    ' The row number is converted only to check that it is numeric; a non-numeric
                    ' value throws and the method returns an empty string.
                    Dim iRow As Integer = CInt(saEFNrowSheet(2))
                    sWorksheetRow = saEFNrowSheet(2)
                    saEFNrowSheet = Split(alExcelFileNamesAndSheets(iPos), cmChar)
                    sWorksheetName = saEFNrowSheet(1)
                    rtn = "Worksheet Name: " & sWorksheetName & "    Row: " & sWorksheetRow
                End If
            End If

        Catch ex As Exception
            rtn = ""
        End Try
        Return rtn
    End Function

    ''' <summary>
    ''' Thread body for the journal reports started from psubF8PrintJournal. It runs psubF8ThreadSub
    ''' inside the progress bar calls. bmCalculatingBondInterestAccrual is cleared only when the
    ''' work completes without an exception.
    ''' </summary>
    Private Sub psubF8ThreadForJV()
        Try
            qsubPBarBeginoThread(Me)
            imError = 0

            bmCancelPBar = False
            psubF8ThreadSub()
            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
            imError = 0 ' Contradictory but in thread need this to release the screen
            bmCancelPBar = True ' Because will wait to set it false after RowOutputMsgs is called
            Exit Sub
        End Try
        bmCalculatingBondInterestAccrual = False

        imError = 0
    End Sub
    ''' <summary>
    ''' Builds the printable schedule in salPage from ListView1, one format code in RF and one text
    ''' in RD per column. There are 12 columns normally, 14 when bField46Active is set, and 16 when
    ''' bField47Active is also set. With the extra columns, each list row can add a continuation
    ''' line that shows their values in positions 4 to 7. The finished page is sent to
    ''' qsubPrintDocument or to the REPORTVIEW form, depending on bUseReportView, and the printer
    ''' flags are put back afterwards.
    ''' </summary>
    Private Sub psubPrintListViewThread()

        ' The item count is captured at the start and used both for the progress maximum and for
        ' the final progress call.
        Dim i As Integer = ListView1.Items.Count

        qsubPBar(-1, i, "Formatting " & CStr(i) & " rows ....")

        alMLVColumnNames = New ArrayList()
        MLVColumns = New ArrayList()
        MLV = New ArrayList()

        MLVText = modfunUSCname(smUSCchoice) & smFeed

        MLVText = MLVText & "Calculation and Balances as of " & ListView1.Columns(3).Text & smFeed

        salPage = New ArrayList
        salPage.Add(cmLineOne)
        salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
        ' The page has four title lines, or five when the extra columns are active.
        imTitleLines = 4

        Dim bSaveReportPrinter As Boolean = bmReportPrinter
        Dim bSaveLandscape As Boolean = bmLandscape
        Try

            If bField46Active Then

                ' bField47Active makes a difference only when bField46Active is also set.
                ReDim RF(13)
                ReDim RD(13)

                imTitleLines = imTitleLines + 1

                If bField47Active Then
                    ReDim RF(15)
                    ReDim RD(15)
                End If

            Else

                ReDim RF(11)
                ReDim RD(11)

            End If

            ' One format code is set per RD column, in column order, and the codes are joined into
            ' smFormReportViewSortStuff below.
            RF(0) = "L17"               '   Group desc
            RF(1) = "R07"               '   ttl cnt

            RF(2) = "R13"               '   eop $
            RF(3) = "R13"               '   amortization
            RF(4) = "R13"               '   accrual
            RF(5) = "R13"               '   accumulated amort
            RF(6) = "R14"               '   extension
            RF(7) = "R14"               '   cost basis

            RF(8) = "R08"               '   coupon rate
            RF(9) = "R08"               '   eir rate
            RF(10) = "R07"              '   gap

            RF(11) = "R02"              '   group number

            If bField46Active Then
                RF(12) = "R13"              '   eop $
                RF(13) = "R13"              '  amortization
                If bField47Active Then
                    RF(14) = "R13"              '   eop $
                    RF(15) = "R13"              '  amortization
                End If
            End If

            smFormReportViewSortStuff = ""

            Dim j As Integer
            Dim s As String
            Dim m As Integer

            ' ListView1 must have at least as many columns as RD has elements, or this loop
            ' throws.
            For j = 0 To UBound(RD)
                RD(j) = Trim(ListView1.Columns(j).Text)
                smFormReportViewSortStuff = smFormReportViewSortStuff & RF(j) & cmChar
            Next

            ' With the extra columns, the header takes two lines. The first holds columns 0 to 11.
            ' The second moves the headers of columns 12 to 15 into positions 4 to 7 and leaves
            ' the other positions blank.
            If bField46Active Then

                salPage.Add(modfunListViewJoin("C"))
                salPage.Add("<Underline>")
                salPage(salPage.Count - 2) = modfunListViewJoinSalPageOnly(0, 11)

                RD(0) = "  "
                RD(1) = " "
                RD(2) = " "
                RD(3) = " "
                RD(4) = ""
                RD(5) = ""
                RD(6) = ""
                RD(7) = ""
                RD(8) = ""
                RD(9) = ""
                RD(10) = ""
                RD(11) = ""

                If bField46Active Then
                    RD(4) = RD(12)
                    RD(5) = RD(13)
                    RD(12) = ""
                    RD(13) = ""
                    If bField47Active Then
                        RD(6) = RD(14)
                        RD(7) = RD(15)
                        RD(14) = ""
                        RD(15) = ""
                    End If
                End If

                salPage.Add(modfunListViewJoinSalPageOnly(0, 11))

            Else

                salPage.Add("<Underline>")
                salPage.Add(modfunListViewJoin("C"))

            End If

            ' This column list is appended after the format codes; each active pair of extra
            ' columns adds two more entries.
            s = "9,4,5,8,24,25,26,27,3,22,29,10"

            If bField46Active Then
                s = s & ",4,4"
            End If

            If bField46Active AndAlso bField47Active Then
                s = s & ",4,4"
            End If

            smFormReportViewSortStuff = smFormReportViewSortStuff & s
            smFormReportViewTotals = sScheduleTotalLines

            For m = 0 To ListView1.Items.Count - 1

                ' Progress and cancel are checked every 25 rows. On cancel, Exit Try skips
                ' printing, but the cleanup after the Try block still runs.
                If (m + 1) Mod 25 = 0 Then
                    qsubPBar((m + 1), 0, " ")
                    If bmCancelPBar = True Then
                        Exit Try
                    End If
                End If

                Dim k As Integer
                For k = 0 To UBound(RD)
                    RD(k) = Trim(ListView1.Items(m).SubItems(k).Text)
                Next

                '   "U", "RECAP FOR    2020"
                If Not RD(0) = "" Then
                    ' A RECAP FOR row changes the first five format codes. Because RF is not reset
                    ' inside the loop, those codes stay in effect for every row after it.
                    If InStr(UCase(RD(0)), "RECAP FOR") > 0 Then
                        RF(0) = "L35"   '   Group desc
                        RF(1) = "R01"   '   eop date 
                        RF(2) = "R01"   '   eop date
                        RF(3) = "R13"   '   eop $
                        RF(4) = "R13"   '   extension
                    End If
                End If

                salPage.Add(modfunListViewJoin("Y"))

                If bField46Active Then
                    salPage(salPage.Count - 1) = modfunListViewJoinSalPageOnly(0, 11)
                    Dim bPrint As Boolean = False
                    ' A continuation line is added only when at least one extra column has text.
                    ' Its values are moved into positions 4 to 7 and everything else is blanked.
                    If Trim(RD(12)) <> "" Or Trim(RD(13)) <> "" Then
                        bPrint = True
                    End If
                    If bField47Active Then
                        If Trim(RD(14)) <> "" Or Trim(RD(15)) <> "" Then
                            bPrint = True
                        End If
                    End If
                    If bPrint = True Then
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
                        RD(11) = ""

                        If bField46Active Then
                            RD(4) = RD(12)
                            RD(5) = RD(13)
                            RD(12) = ""
                            RD(13) = ""
                            If bField47Active Then
                                RD(6) = RD(14)
                                RD(7) = RD(15)
                                RD(14) = ""
                                RD(15) = ""
                            End If
                        End If
                        salPage.Add(modfunListViewJoinSalPageOnly(0, 11))
                    End If
                End If

            Next

            Try
                ' Removes iAmScheduleTotalLines entries from the end of MLV when MLV has more
                ' entries than that; for example, 3 total lines and 40 entries leave 37. Any error
                ' here is ignored.
                If iAmScheduleTotalLines > 0 Then
                    If MLV.Count > iAmScheduleTotalLines Then
                        For m = 0 To iAmScheduleTotalLines - 1
                            MLV.RemoveAt(MLV.Count - 1)
                        Next
                    End If
                End If

            Catch ex As Exception
                '   ok if error
            End Try

            ' The printout is always landscape, and qsubPrintDocument receives bmReportPrinter as
            ' False. The saved values of both flags are restored afterwards.
            bmLandscape = True

            bmReportPrinter = False

            If bUseReportView = False Then
                qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
            Else
                ' These report view settings apply only while the REPORTVIEW form is open, and are
                ' reset as soon as it returns.
                bmAllowFormListViewToRebuildSalPage = False
                imRVWidthReportNumber = 10
                bmAllowPBarToCancel = True
                smReportViewBigTitle = "Bond Listing"
                qfunOpenAForm(FPBarForm, "REPORTVIEW")
                smReportViewBigTitle = ""
                imRVWidthReportNumber = 1
                bmCancelPBar = False
            End If

            bmReportPrinter = bSaveReportPrinter
            bmLandscape = bSaveLandscape

        Catch ex As Exception
            bmReportPrinter = bSaveReportPrinter
            bmLandscape = bSaveLandscape

            qsubOK(Err.Description & smFeed & smFeed & ex.ToString & smFeed & qfunPadForBiggerMsgBox(100), "An error occurred")

        End Try

        ' This cleanup runs whether the print finished, failed or was cancelled. It leaves the
        ' shared report and list state empty for the next job.
        bmAllowPBarToCancel = False
        smFormReportViewSortStuff = ""
        smFormReportViewTotals = ""
        bmAllowFormListViewToRebuildSalPage = True
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        ' Passing one past the item count moves the progress bar beyond the last row.
        qsubPBar((i + 1), 0, " ")

        alMLVColumnNames = New ArrayList()
        MLVColumns = New ArrayList()
        MLV = New ArrayList()
        MLVText = MLVText & ""
        salPage = New ArrayList

    End Sub
End Class
