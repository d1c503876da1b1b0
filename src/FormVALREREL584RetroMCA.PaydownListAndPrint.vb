' Builds per-deal payment lookup lists from an imported payments sheet, turns a CHANGES row into
' rate and paydown entries, and formats the schedule list view for printing or a report view.
' pfunCreatePaydownList takes rows from the form-level alimportExcelPayments and merges
' consecutive rows for the same account into one delimited string. It then parses each string into
' alFASBLoanPaydownNumbers and the index-matched alFASBLoanPaydownAmounts. Both functions report
' problems as returned text rather than raising. psubPrintListView starts a thread whose work
' fills salPage and the RF/RD column arrays from ListView1, then prints or opens the report view;
' many shared fields are set before that output call and cleared or restored after it. Option
' Compare Text makes the string comparisons below case-insensitive.
Option Compare Text

Imports System.Threading

Partial Public Class FormVALREREL584RetroMCA
    Inherits MasterForm


#Region "combined functions"
    ''' <summary>
    ''' Returns messages, not payments: errors, warnings and cancel notices. The payments go into
    ''' alFASBLoanPaydownNumbers (upper-cased account) and alFASBLoanPaydownAmounts (same index,
    ''' date/amount pairs joined by cmChar). alin is used only for its Count; it is then replaced
    ''' with grouped rows built from alimportExcelPayments.
    ''' </summary>
    Private Function pfunCreatePaydownList(ByVal alin As ArrayList) As ArrayList
        'MCA Paydowns show up on the schedule
        'Payment dates are stored in the International YYYYMMDD format

        pfunCreatePaydownList = New ArrayList

        ' When payments are enabled but nothing was imported, the function returns only
        ' "Canceled", before the lookup lists are reset, so lists from an earlier call remain.
        If bmMCAallowPayments = True Then
            If alimportExcelPayments.Count = 0 Then
                pfunCreatePaydownList.Add("Canceled")
                Exit Function
            End If
        End If

        ' Reset here so the final "No Payments" check reflects only this call. When
        ' bAllowFASBLoanPaydown is False, the lists stay empty and the caution message is always
        ' added.
        alFASBLoanPaydownNumbers = New ArrayList
        alFASBLoanPaydownAmounts = New ArrayList


        Dim ctr As Integer = 0

        If bAllowFASBLoanPaydown = True Then

            Try

                ' A count of 1 or less skips all parsing; the caution message at the end is still
                ' added because the lists are empty.
                If alin.Count > 1 Then


                    qsubPBar(-1, alin.Count, "Reading Payments file " & Format(alin.Count - 1, "#,##0") & " records ....")


                    Dim deltaPercent = 0.0


                    ' The incoming rows are discarded; from here alin holds one delimited string
                    ' per account group.
                    alin = New ArrayList

                    Dim sPDLine As String()
                    Dim iStart As Integer


                    ' The first Case runs only when smRenewalCode equals its literal text and
                    ' reads account, date and amount from columns 0, 2 and 3. Case Else reads them
                    ' from columns 0, 1 and 2.
                    Select Case UCase(smRenewalCode)
                        Case "NOT USING ANYMORE 11/15/2015"

                            alin = New ArrayList
                            qsubPBar(-1, alimportExcelPayments.Count, "Formatting payments for " & Format(alimportExcelPayments.Count - 1, "#,##0") & " records ....")

                            If alimportExcelPayments.Count > 1 Then
                                sPDLine = Split(CStr(alimportExcelPayments(0)), cmChar)
                                ' A short header row only adds a message and processing continues;
                                ' a data row with too few fields raises inside the loop and is
                                ' caught by the outer Try.
                                If UBound(sPDLine) < 3 Then
                                    pfunCreatePaydownList.Add("Payment file does not contain enough columns: " & sPaymentsFileName)
                                End If
                                qsubPBar(-1, alimportExcelPayments.Count, "Converting Payments file to standard import format " & Format(alimportExcelPayments.Count, "#,##0") & " rows ....")

                                deltaPercent = 0.0

                                'Doing intradeal checks for users.
                                Dim sOldDealNumber As String = ""
                                Dim sReturnString As String = ""
                                Dim sCheckfordup As String


                                ' Row 0 is treated as a header and skipped. Consecutive rows with
                                ' the same account are merged into one string, and an account
                                ' change flushes the previous group.
                                For ctr = 1 To alimportExcelPayments.Count - 1
                                    deltaPercent += 1
                                    If deltaPercent Mod 25 = 0 Then
                                        ModForm.qsubPBar(CInt(deltaPercent), 0, " ")
                                        If bmCancelPBar = True Then
                                            Exit For
                                        End If
                                    End If

                                    sPDLine = Split(CStr(alimportExcelPayments(ctr)), cmChar)

                                    sCheckfordup = ""
                                    If ctr = 1 Then
                                        sOldDealNumber = UCase(Trim(sPDLine(0)))
                                        sReturnString = sOldDealNumber
                                    End If


                                    'Doing intradeal checks for users.
                                    sCheckfordup = UCase(Trim(sPDLine(0)))


                                    If sCheckfordup = sOldDealNumber Then
                                        'Adding the payment date and amount to the deal
                                        sReturnString = sReturnString & cmChar & Trim(sPDLine(2)) & cmChar & Trim(sPDLine(3))

                                        'Adding the last deal to the list.
                                        If ctr = alimportExcelPayments.Count - 1 Then
                                            alin.Add(sReturnString)
                                        End If
                                    Else
                                        'Adding the completed list to the listing
                                        alin.Add(sReturnString)

                                        'Blanking variables as if this were the start
                                        sOldDealNumber = sCheckfordup

                                        ' The previous group was already flushed; a blank account
                                        ' stops reading the remaining rows.
                                        If sOldDealNumber = "" Then
                                            Exit For
                                        End If

                                        'Adding last
                                        sReturnString = sOldDealNumber & cmChar & Trim(sPDLine(2)) & cmChar & Trim(sPDLine(3))

                                        If ctr = alimportExcelPayments.Count - 1 Then
                                            alin.Add(sReturnString)
                                        End If

                                    End If
                                Next
                                ' The imported rows are consumed here, so a later call sees an
                                ' empty import and, with bmMCAallowPayments set, returns only
                                ' "Canceled".
                                alimportExcelPayments = New ArrayList

                            Else
                                pfunCreatePaydownList.Add("Unable to find or Payments file was empty: " & sPaymentsFileName)
                                Exit Function
                            End If
                        Case Else


                            ' Running total of column 2 over every row with a non-blank account,
                            ' whether or not its date later falls within the import month.
                            dmusc584PaymentsFileTotal = 0.0


                            alin = New ArrayList
                            'for mca
                            If alimportExcelPayments.Count > 1 Then
                                'Only one group of payments per account
                                sPDLine = Split(CStr(alimportExcelPayments(0)), cmChar)
                                If UBound(sPDLine) < 2 Then
                                    pfunCreatePaydownList.Add("Payment file does not contain enough columns: " & sPaymentsFileName)
                                End If
                                qsubPBar(-1, alimportExcelPayments.Count, "Formatting Payments file " & Format(alimportExcelPayments.Count, "#,##0") & " Payments ....")
                                deltaPercent = 0.0

                                Dim sOldDealNumber As String = ""
                                Dim sReturnString As String = ""
                                Dim sCheckfordup As String


                                'Columns: account, payment date, amount paid; also totals the payments
                                For ctr = 1 To alimportExcelPayments.Count - 1
                                    deltaPercent += 1
                                    If deltaPercent Mod 25 = 0 Then
                                        ModForm.qsubPBar(CInt(deltaPercent), 0, " ")
                                        If bmCancelPBar = True Then
                                            Exit For
                                        End If
                                    End If

                                    sPDLine = Split(CStr(alimportExcelPayments(ctr)), cmChar)

                                    ' Rows with a blank account are skipped; if the last row is
                                    ' blank, the ElseIf below flushes the pending group so it is
                                    ' not lost.
                                    If Trim(sPDLine(0)) <> "" Then
                                        ' Dashes are stripped so "12-34" and "1234" group as one
                                        ' account and produce one lookup entry.
                                        Dim sAcctid As String = sPDLine(0).Replace("-", "")
                                        sPDLine(0) = sAcctid
                                        If Trim(sPDLine(2)) <> "" Then
                                            ' An amount that will not convert is left out of the
                                            ' total without a message. The parsing loop below
                                            ' reports it only if its date is valid and within the
                                            ' import month.
                                            Try
                                                dmusc584PaymentsFileTotal = dmusc584PaymentsFileTotal + CDbl(sPDLine(2))
                                            Catch ex As Exception
                                                Dim y As String = ex.ToString()
                                            End Try
                                        End If


                                        sCheckfordup = ""
                                        ' sOldDealNumber is "" only before the first non-blank
                                        ' row, so this seeds the first group with its account.
                                        If sOldDealNumber = "" Then 'first pass
                                            sOldDealNumber = UCase(Trim(sPDLine(0)))
                                            sReturnString = sOldDealNumber
                                        End If


                                        'Doing intradeal checks for users.
                                        sCheckfordup = UCase(Trim(sPDLine(0)))


                                        ' Example: rows "12-34|d1|525", "1234|d2|200", "99|d3|10"
                                        ' become "1234|d1|525|d2|200" and "99|d3|10"; the first
                                        ' group is flushed when 99 appears, the second on the last
                                        ' row.
                                        If sCheckfordup = sOldDealNumber Then
                                            'Adding the payment date and amount to the deal
                                            sReturnString = sReturnString & cmChar & (Trim(sPDLine(1))) & cmChar & (Trim(sPDLine(2)))


                                            'Adding the last deal to the list.
                                            If ctr = alimportExcelPayments.Count - 1 Then
                                                alin.Add(sReturnString)
                                            End If
                                        Else
                                            'Adding the completed list to the listing
                                            alin.Add(sReturnString)

                                            'Blanking variables as if this were the start
                                            sOldDealNumber = sCheckfordup

                                            ' An account made only of dashes is blank after the
                                            ' Replace and stops reading the remaining rows here.
                                            If sOldDealNumber = "" Then
                                                Exit For
                                            End If

                                            'Adding last

                                            sReturnString = sOldDealNumber & cmChar & Trim(sPDLine(1)) & cmChar & Trim(sPDLine(2))


                                            'Adding on the new line
                                            If ctr = alimportExcelPayments.Count - 1 Then
                                                alin.Add(sReturnString)
                                            End If

                                        End If

                                    ElseIf ctr = alimportExcelPayments.Count - 1 AndAlso sReturnString <> "" Then
                                        'Adding the last deal to the list.
                                        alin.Add(sReturnString)
                                    End If
                                Next
                                alimportExcelPayments = New ArrayList

                            Else
                                pfunCreatePaydownList.Add("Unable to find or Payments file was empty: " & sPaymentsFileName)
                                Exit Function
                            End If

                    End Select   'smrenewalcode
                    'create a list of Paydown numbers(and amounts)
                    'Account   paydowndate           payment amount
                    '1234     '|20140321|00000525.00|20140515|00000200.00'
                    Dim sDealNumberMCA As String = ""
                    Dim iErrorCount As Integer = 0
                    Dim sPrefix As String = ""
                    qsubPBar(-1, alin.Count, "Creating payments look-up list " & Format(alin.Count, "#,##0") & " Deals with payments")
                    deltaPercent = 0.0
                    ' Each group string yields at most one lookup entry; progress is checked every
                    ' 10 groups.
                    For ctr = 0 To alin.Count - 1
                        deltaPercent += 1
                        If deltaPercent Mod 10 = 0 Then
                            ModForm.qsubPBar(CInt(deltaPercent), 0, " ")
                            If bmCancelPBar = True Then
                                Exit For
                            End If
                        End If

                        sPrefix = "Payments Row " & ctr + 1
                        iStart = 1

                        ' The Do runs once (iStart goes to 2 and the bottom test exits), so Exit
                        ' Do can leave a group early and still reach the error-count check.
                        Do
                            Try

                                'Payment file can have the account number missing the dash, any number of payments per loan
                                sPDLine = Split(CStr(alin(ctr)), cmChar)
                                sDealNumberMCA = UCase(Trim(sPDLine(0)))
                                ' Grouping only merges adjacent rows, so an account that reappears
                                ' after other accounts forms a second group and is reported here.
                                ' A group is recorded only when it kept at least one payment, so a
                                ' repeat of an account whose first group kept nothing is not
                                ' caught.
                                If alFASBLoanPaydownNumbers.Count > 0 AndAlso alFASBLoanPaydownNumbers.IndexOf(sDealNumberMCA) >= 0 Then
                                    pfunCreatePaydownList.Add(sPrefix & " " & sDealNumberMCA & "  Payments file error:  Duplicate Deal number found which was not in the first Deal number grouping.  Payments must be grouped within each deal." & smFeed)
                                    Exit Do
                                End If
                                Dim sFullDate As String = ""
                                Dim sDate As String = ""
                                Dim dPaydownAmt As Double = 0
                                If UBound(sPDLine) > 1 Then
                                    ' Fields after the account are read as date/amount pairs; a
                                    ' trailing date with no amount is ignored. The first bad date
                                    ' or amount stops this group, and payments parsed before it
                                    ' are still recorded.
                                    For i = 1 To UBound(sPDLine) Step 2
                                        If UBound(sPDLine) >= i + 1 Then
                                            ' modTestDate signals an invalid date through the
                                            ' shared imError, which is cleared after each check so
                                            ' the next check starts at zero.
                                            sDate = modTestDate(Trim(sPDLine(i)))
                                            If imError > 0 Then
                                                pfunCreatePaydownList.Add(sPrefix & " " & "Deal " & sDealNumberMCA & "-" & "Invalid Payment date: " & sPDLine(i))
                                                imError = 0
                                                Exit For
                                            End If
                                            imError = 0
                                            ' The substring offsets used below read month at 0,
                                            ' day at 3 and year at 6 of this value.
                                            sDate = ChangeToMDY(CDate(sDate))
                                            'only payments up to the import month
                                            If modDateYYMM(sDate).Substring(0, 6) <= modDateYYMM(smVALREREL502FileImportDate).Substring(0, 6) Then
                                                'a blank amount defaults to 0
                                                Try
                                                    ' Reached only when the payment's six-digit
                                                    ' year-month is not after that of
                                                    ' smVALREREL502FileImportDate; fixed-width digit
                                                    ' strings compare in date order. Later payments are
                                                    ' dropped without a message.
                                                    If Trim(sPDLine(i + 1)) = "" Then
                                                        sPDLine(i + 1) = "0"
                                                    End If
                                                    dPaydownAmt = CDbl((sPDLine(i + 1)))
                                                Catch ex As Exception
                                                    pfunCreatePaydownList.Add(sPrefix & " " & "Deal " & sDealNumberMCA & " Date " & sPDLine(i) & " " & "-" & "Invalid Payment amount: " & sPDLine(i + 1))
                                                    Exit For
                                                End Try

                                                ' Zero amounts, including blanks turned into "0",
                                                ' add nothing to the group.
                                                If dPaydownAmt <> 0 Then
                                                    ' Example: an amount of 1200 gives
                                                    ' "YYYYMMDD|1,200.00|". The format adds thousands
                                                    ' separators, and each pair ends with cmChar.
                                                    sFullDate = sFullDate & sDate.Substring(6, 4) & sDate.Substring(0, 2) & sDate.Substring(3, 2) & cmChar & Format(dPaydownAmt, "#,##0.00") & cmChar
                                                End If
                                            Else
                                                'skip past this payment date because it is after the import month
                                            End If

                                        End If
                                    Next
                                    ' A group whose payments were all out of range, zero or
                                    ' invalid is not recorded, which keeps Numbers and Amounts
                                    ' index-aligned with one entry per recorded account.
                                    If sFullDate <> "" Then
                                        alFASBLoanPaydownNumbers.Add(sDealNumberMCA)
                                        alFASBLoanPaydownAmounts.Add(sFullDate)
                                    End If
                                End If

                            Catch ex As Exception
                                ' An exception in one group is reported, and the loop moves on to
                                ' the next group.
                                pfunCreatePaydownList.Add(sPrefix & "  Error building paydowns" & smFeed & ex.ToString)
                            End Try


                            iStart = iStart + 1

                            If iStart > 1 Then Exit Do
                        Loop

                        ' The count includes every message in the list, such as the column-count
                        ' warning, not only row errors; passing the limit stops further groups.
                        If pfunCreatePaydownList.Count > imMaxFASBimporterrors Then
                            pfunCreatePaydownList.Add("More than " & Format(imMaxFASBimporterrors, "#0") & " errors creating Payments list." & "  Canceling process.")
                            Exit For
                        End If
                    Next ctr
                    ' Groups parsed before the cancel stay in the lookup lists.
                    If bmCancelPBar = True Then
                        pfunCreatePaydownList.Add("Canceled ...")
                    End If
                End If
            Catch ex As Exception
                pfunCreatePaydownList.Add("Unknown error while trying to create Payments list" & smFeed & ex.ToString)
            End Try

        End If
        ' Also added after errors or a cancel whenever nothing was recorded, so the returned list
        ' is never empty when no payments were found.
        If alFASBLoanPaydownNumbers.Count = 0 Then
            pfunCreatePaydownList.Add("Caution: No Payments were found")
        End If
    End Function


    'for VALREREL525
    Private Function pfunCHANGES(ByVal sInput As String) As String
        ' Returns "" when the row was applied or had nothing to apply, or one message for the
        ' first problem. Fields split on cmChar: 0 deal, 1 date (column B), 6 new rate (G), 7
        ' paydown (H). Entries are passed to modsubFASBChangesIntoArray with "R" for rates and "P"
        ' for paydowns.
        pfunCHANGES = ""

        Dim sLine As String() = Split(sInput, cmChar)
        Try
            ' Rows with fewer than seven fields are ignored and return "".
            If UBound(sLine) > 5 Then

                Dim dPaydown As Decimal = 0.0

                Dim sDate As String = ""


                ' A one-pass For around a Do lets both Exit Do and Exit For end the row; Exit For
                ' is used from inside the nested Try blocks.
                For iStart = 1 To 1
                    Do

                        '-----------------------------------------------------------------
                        ' Check these numeric columns

                        'Changes then date
                        If Trim(CStr(sLine(1))) = "" Then
                            ' A blank date means the row carries no change, so nothing is recorded
                            ' and "" is returned.
                            Exit Do
                        End If

                        sDate = Trim(CStr(sLine(1)))
                        imError = 0
                        If sDate <> "" Then
                            ' ModDataTestImportDate reports failure through imError, which is
                            ' zeroed before the call and again after it is read; its returned
                            ' value is what the error message shows.
                            sDate = ModDataTestImportDate(sDate)
                        Else
                            imError = 1
                        End If

                        If imError <> 0 Then
                            imError = 0
                            pfunCHANGES = "CHANGES detected with invalid Column B Paydown date= " & sDate
                            Exit Do

                        End If


                        ' The validated date is passed through modfunFASBcheckfor28th, and that
                        ' result is used for both the rate and the paydown entries.
                        sDate = modfunFASBcheckfor28th(sDate)


                        Dim dealnumber As String = Trim(sLine(0))

                        'New rate
                        If Trim(CStr(sLine(6))) <> "" Then
                            Try

                                ' A non-numeric rate throws into the outer Catch and gets the same
                                ' message as a zero or negative rate. A valid rate is stored with
                                ' five decimals, e.g. 4.25 becomes "4.25000".
                                Dim dNewRate As Decimal = CDec(sLine(6))
                                Dim sRatePaste As String = Format(dNewRate, "#0.00000")
                                If dNewRate <= 0 Then
                                    pfunCHANGES = "Rate change detected with invalid Column G new Rate = " & sLine(6)
                                    Exit For
                                End If

                                ' A rate recorded here stays recorded even if the paydown below
                                ' then fails.
                                Try
                                    modsubFASBChangesIntoArray("R", dealnumber, sDate, sRatePaste)
                                Catch ex As Exception
                                    pfunCHANGES = "Error: " & ex.Message.ToString
                                    Exit For
                                End Try


                            Catch ex As Exception
                                pfunCHANGES = "Rate change detected with invalid Column G new Rate = " & sLine(6)
                                Exit For
                            End Try

                        End If

                        'Paydown comes in as a positive number
                        If UBound(sLine) > 6 Then
                            ' Column H is optional; a row with exactly seven fields can only carry
                            ' a rate change.
                            If Trim(CStr(sLine(7))) <> "" Then
                                Try
                                    dPaydown = CDec(sLine(7))
                                    Dim sPaydown As String = Format(dPaydown, "#,##0.00")

                                    ' A zero paydown records nothing and keeps any rate change
                                    ' already recorded. Nonzero values, negatives included, are
                                    ' recorded with two decimals and separators, e.g. 1500 becomes
                                    ' "1,500.00".
                                    If dPaydown = 0 Then
                                        Exit Do
                                    Else
                                        If dPaydown < 0 Then
                                            'must be a recast
                                            'Negative are no good to auto populate on the AL FILE

                                        End If

                                        Try
                                            modsubFASBChangesIntoArray("P", dealnumber, sDate, sPaydown)
                                        Catch ex As Exception
                                            pfunCHANGES = "Error: " & ex.Message.ToString
                                            Exit For
                                        End Try
                                    End If

                                Catch ex As Exception
                                    pfunCHANGES = "Paydown detected with invalid Column H Paydown amount= " & sLine(7)
                                    Exit For
                                End Try

                            End If
                        End If


                        '-----------------------------------------------------------------


                        Exit Do

                    Loop


                Next


            End If

        Catch ex As Exception
            ' Exceptions not handled by the inner Try blocks replace the result with this generic
            ' message.
            pfunCHANGES = "Unknown error with CHANGES on this row."
        End Try

    End Function

    ''' <summary>
    ''' buseRV True opens the report view, and False prints the schedule. The work runs on oThread
    ''' through psubPrintListViewThreadStart, which takes no parameters, so the choice is passed in
    ''' the form field bUseReportView.
    ''' </summary>
    Private Sub psubPrintListView(ByVal buseRV As Boolean)
        bUseReportView = buseRV

        Me.Cursor = Cursors.WaitCursor
        bmCancelPBar = False
        oThread = New Thread(AddressOf psubPrintListViewThreadStart)
        qsubPBarStartoThread(Me, "Reports")


        ' Runs after qsubPBarStartoThread returns and resets shared report state. The width report
        ' number goes back to 1, font sizes are reapplied to ListView1, and salPage is cleared
        ' unless a PDF is in progress.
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
        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Runs on oThread. An exception is passed to qsubThreadExError instead of leaving the thread,
    ''' and imError is cleared on both paths.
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
    ''' Builds salPage: line-one marker, title with page-number token, optional fee headers,
    ''' underline marker, column header line, then one line per ListView1 row. imTitleLines counts
    ''' the lines before the data rows: 4, or 5 with fee headers.
    ''' </summary>
    Private Sub psubPrintListViewThread()

        ' With history files in use, the other method does all the work, and none of the shared
        ' report fields here are touched.
        If bmVALREREL584UseHistoryFiles = True Then
            psubPrintListViewThreadHistories()
            Exit Sub
        End If


        Dim iMax As Integer = ListView1.Items.Count
        qsubPBar(-1, iMax, "Formatting " & Format(iMax, "#,##0") & " rows for the next display")

        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = modfunUSCname(smUSCchoice) & smFeed
        MLVText = MLVText & "Accumulated and Balances as of " & sFileCalculationMonth


        salPage = New ArrayList
        salPage.Add(cmLineOne)
        salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
        imTitleLines = 4

        If bmVALREREL10ImportMultipleFees = True AndAlso smVALREREL10ImportMultipleFeesTheirColumnHeaders <> "" Then
            MLVText = MLVText & smVALREREL10ImportMultipleFeesTheirColumnHeaders & smFeed
            salPage.Add(smVALREREL10ImportMultipleFeesTheirColumnHeaders)
            imTitleLines += 1
        End If

        salPage.Add("<Underline>")

        ' The code below forces landscape and no report printer; these copies restore the settings
        ' on both the success and the error path.
        Dim bmLocalreportprinter As Boolean = bmReportPrinter
        Dim bmLocalLandScape As Boolean = bmLandscape
        Try
            ' Thirteen slots for columns 0 to 12. RD is refilled before each modfunListViewJoin
            ' call, first with the column headers and then with each row's cells.
            ReDim RF(12)
            ReDim RD(12)

            RF(0) = "L24"
            RF(1) = "R08"
            RF(2) = "R13"
            RF(3) = "R06"
            RF(4) = "R13"
            RF(5) = "R13"
            RF(6) = "R14"
            RF(7) = "R14"
            RF(8) = "R08"
            RF(9) = "R08"
            RF(10) = "R02"
            RF(11) = "R04"
            RF(12) = "R01"


            smFormReportViewSortStuff = ""

            For ctr = 0 To 12
                RD(ctr) = Trim(ListView1.Columns(ctr).Text)
                ' smFormReportViewSortStuff becomes the 13 RF codes, each followed by cmChar, and
                ' then the comma list in sAlinger.
                smFormReportViewSortStuff = smFormReportViewSortStuff & RF(ctr) & cmChar
            Next ctr
            salPage.Add(modfunListViewJoin("C"))
            Dim sAlinger As String = "25,4,5,4,24,25,26,27,3,22,29,30,30,25"
            smFormReportViewSortStuff = smFormReportViewSortStuff & sAlinger
            smFormReportViewTotals = sScheduleTotalLines


            For ctr = 0 To ListView1.Items.Count - 1
                ' Progress and cancel are checked every 25 rows. A cancel exits the Try before the
                ' printer flags change, so nothing is printed and nothing needs restoring.
                If (ctr + 1) Mod 25 = 0 Then
                    qsubPBar(ctr + 1, 0, " ")
                    If bmCancelPBar = True Then
                        Exit Try
                    End If
                End If
                Dim iCtrItems As Integer
                iCtrItems = 12
                ' A row with fewer than 13 subitems refills only its own columns; the remaining RD
                ' slots keep the previous line's text, which for the first row is the headers.
                If ListView1.Items(ctr).SubItems.Count < 13 Then
                    iCtrItems = ListView1.Items(ctr).SubItems.Count - 1
                End If
                For ictr = 0 To iCtrItems
                    RD(ictr) = Trim(ListView1.Items(ctr).SubItems(ictr).Text)
                Next
                salPage.Add(modfunListViewJoin("Y"))
            Next

            Try
                'do not show the totals lines of the schedule

                If iAmScheduleTotalLines > 0 Then
                    ' Removes the last iAmScheduleTotalLines entries of MLV, only when MLV holds
                    ' more than that, so at least one remains. Any error here is ignored and
                    ' output continues.
                    If MLV.Count > iAmScheduleTotalLines Then
                        For ctr = 0 To iAmScheduleTotalLines - 1
                            MLV.RemoveAt(MLV.Count - 1)
                        Next ctr
                    End If

                End If
            Catch ex As Exception

            End Try

            'sets default here
            ' The printer and orientation settings saved before the Try are restored after
            ' the schedule is printed or shown.
            bmLandscape = True
            bmReportPrinter = False

            If bUseReportView = False Then
                ' While a PDF is being made, nothing is printed, and salPage stays filled because
                ' the cleanup keeps it when bDoingPDF is True.
                If bDoingPDF = False Then
                    qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
                End If

            Else
                bmAllowPBarToCancel = True
                ' The report view is opened with width report number 10 and cancel allowed; both
                ' are reset right after it returns. smPopulateExcelWithColorColumnFormats holds
                ' one letter for each of the 13 columns.
                imRVWidthReportNumber = 10
                bmAllowPBarToCancel = True

                smPopulateExcelWithColorColumnFormats = "A,R,R,M,M,M,M,M,D,D,A,N,M"
                qfunOpenAForm(FPBarForm, "REPORTVIEW")
                bmAllowPBarToCancel = False
                imRVWidthReportNumber = 1
                bmCancelPBar = False
            End If

            bmReportPrinter = bmLocalreportprinter
            bmLandscape = bmLocalLandScape
        Catch ex As Exception
            bmReportPrinter = bmLocalreportprinter
            bmLandscape = bmLocalLandScape
            ' Restores the saved flags and shows the error; the cleanup below still runs.
            Dim sMessage As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
            qsubOK(sMessage & qfunPadForBiggerMsgBox(300), "An error occurred")
        End Try

        ' Runs after success, cancel or error. It clears the sort and totals strings, reapplies
        ' font sizes, moves the progress bar past iMax, and empties the MLV collections.
        bmAllowPBarToCancel = False
        smFormReportViewSortStuff = ""

        smFormReportViewTotals = ""

        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        qsubPBar(iMax + 1, 0, " ")

        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = MLVText & ""
        If bDoingPDF = False Then
            salPage = New ArrayList
        End If


    End Sub

#End Region

End Class
