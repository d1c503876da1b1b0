' Prepares and runs a monthly reporting pass over loan records held in shared module state. Before
' import, psubGetMultipleFeeColumns reads the header row of pasted worksheet data, labels up to
' four fee column sets and asks which set to amortize, recording the choice for later record
' building. psubF8ThreadForJV wraps psubF8ThreadSub in a progress bar; that sub reshapes each
' record for the selected report, filters and sorts the records, and shows the report. It then
' optionally allocates, builds a journal voucher and writes a posting file.
' psubF9LoadSetupEditPMethods opens the methods setup dialog, restores screen state afterward and
' clears cached methods and cost centers so they are read again.
Partial Public Class FormVALREREL310
    Inherits MasterForm

    ''' <summary>
    ''' Together with bmFASBGrossFees, a value of 6 makes the F8 pass show a saved distribution file
    ''' instead of building reports.
    ''' </summary>
    Private ioption As Integer
    Private sLoanFileNameOnly As String
    ''' <summary>
    ''' When set, choice 13 reports are titled for costs, and RB6 does not clear
    ''' bFASBDiscountIsIncome.
    ''' </summary>
    Private bDoingIssueCosts As Boolean
    ''' <summary>
    ''' Count of trailing payment-stream rows summed into an interest accrual; values below 2 are
    ''' treated as 1.
    ''' </summary>
    Private iSecondPeriodMonths As Integer
    ''' <summary>
    ''' When False, the F8 pass stops after the report and skips allocation, the journal voucher and
    ''' the posting file.
    ''' </summary>
    Private bIncludeTheJournal As Boolean
    Private bNewRecordsReport As Boolean
    Private bZeroBalanceReport As Boolean
    Private bTakeAllThisMonth As Boolean
    Private bInterestAccrualReport As Boolean
    ''' <summary>
    ''' Appended as the last dot-separated part of field 13 in interest accrual records.
    ''' </summary>
    Private sAccrualJVisFor As String
    Private sExtraReportTitle As String
    Private bParAmortizationReport As Boolean
    ''' <summary>
    ''' Placed in amCF(1) for par amortization and interest accrual reports.
    ''' </summary>
    Private sParAmortizeThruDate As String
    Private bIncludeDetail As Boolean
    ''' <summary>
    ''' Rows of pasted data. Element 0 is the header row, split on cmChar, and fee columns are
    ''' examined only when more than one row exists.
    ''' </summary>
    Private alPastedArray As ArrayList
    ''' <summary>
    ''' Placed in amCF(2) for par amortization and interest accrual reports.
    ''' </summary>
    Private sWasDate As String
    ''' <summary>
    ''' The code reads this by position: characters 0-1 are used as the month, 3-4 are replaced by
    ''' the month's day count, and 6-9 are used as the year.
    ''' </summary>
    Private sCalcDate As String

    Private Sub psubGetMultipleFeeColumns()
        'Get multiple fee columns in upload
        ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = False
        ' Nothing is prompted unless there is a header row plus at least one data row and
        ' multiple-fee import is switched on.
        If alPastedArray.Count > 1 And ModDocVALREREL.bmVALREREL10ImportMultipleFees = True Then
            Dim sError As String = ""
            ' These defaults apply if the header row is too short: the first fee set (D-E) and its
            ' generic description.
            ModDocVALREREL.imVALREREL10ImportMultipleFeesColumnNumber = 0
            ModDocVALREREL.smVALREREL10ImportMultipleFeesTheirColumnHeaders = "Deferral = Net of Columns " &
                "D) FeeIncome,  " &
                "E) FeeExpense"

            ' Elements 1 to 8 receive the general ledger headings read below; element 0 is left
            ' unused.
            ReDim ModDocVALREREL.smVALREREL10GeneralLedgerColumnHeaderNames(8)

            Try

                ' UBound(s) is one less than the column count, so a value of 26 means columns A
                ' through AA are present.
                Dim s As String() = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text)
                Dim su As String
                ' With too few columns, the user is warned and the sub exits with the defaults
                ' above; the Finally block still clears the option list and help description.
                If UBound(s) < 26 Then
                    sError = smFeed
                    sError = sError & "Caution:" & smFeed
                    sError = sError &
                                "The system is expecting at least 27 columns (A thru AA) to be imported." & smFeed
                    sError = sError &
                                "     Only " & (UBound(s) + 1) &
                                " columns were found in the first worksheet." & smFeed
                    sError = sError &
                                "     (Were any columns closed?  Excel omits a closed column from import.)" & smFeed
                    sError = sError & smFeed
                    sError = sError & "As such, the system will default to and report:" & smFeed
                    sError = sError & ModDocVALREREL.smVALREREL10ImportMultipleFeesTheirColumnHeaders & smFeed
                    sError = sError & smFeed
                    qsubOK(sError, "Insufficient columns were imported")
                    sError = ""

                    Exit Sub
                End If

                Dim i As Integer = 0
                Dim iColumn As Integer = 0

                ' Elements 1 to 4 hold one description per fee set; element 0 is unused.
                ReDim ModDocVALREREL.smVALREREL10ColumnHeadersPTX(4)
                Try
                    ' Zero-based indices 3, 15, 19 and 23 are columns D, P, T and X, the first
                    ' column of each fee set.
                    For i = 1 To 4
                        Select Case i
                            Case Is = 1
                                iColumn = 3
                            Case Is = 2
                                iColumn = 15
                            Case Is = 3
                                iColumn = 19
                            Case Is = 4
                                iColumn = 23
                        End Select
                        ModDocVALREREL.smVALREREL10ColumnHeadersPTX(i) = "Fee " & i
                        Try
                            su = Trim(s(iColumn))
                            ' A heading replaces the default "Fee n" only if it is longer than
                            ' four characters and does not start with "FEE " in any case. For
                            ' example, "Fee 2" keeps the default, while "Setup charge" is used as
                            ' is.
                            If Len(su) > 4 Then
                                If UCase(su.Substring(0, 4)) <> "FEE " Then
                                    ModDocVALREREL.smVALREREL10ColumnHeadersPTX(i) = su
                                End If
                            End If

                        Catch ex As Exception

                        End Try
                    Next i
                Catch ex As Exception

                End Try


                Try
                    ' Indices 10, 11, 17, 18, 21, 22, 25 and 26 are columns K, L, R, S, V, W, Z
                    ' and AA; their trimmed headings become general ledger names 1 to 8.
                    For i = 1 To 8
                        Select Case i
                            Case Is = 1
                                iColumn = 10
                            Case Is = 2
                                iColumn = 11
                            Case Is = 3
                                iColumn = 17
                            Case Is = 4
                                iColumn = 18
                            Case Is = 5
                                iColumn = 21
                            Case Is = 6
                                iColumn = 22
                            Case Is = 7
                                iColumn = 25
                            Case Is = 8
                                iColumn = 26
                        End Select
                        Dim sCell As String = s(iColumn)
                        ModDocVALREREL.smVALREREL10GeneralLedgerColumnHeaderNames(i) = Trim(s(iColumn))
                    Next i


                Catch ex As Exception

                End Try


                ' Options are added in loop order, so list index 0 to 3 is fee set 1 to 4 and
                ' index 4 is the ALL choice.
                alFormOptionArray = New ArrayList
                Dim saOptions(5) As String

                i = 0
                ' Iteration 5 has no column; it only produces the ALL option text.
                For i = 1 To 5
                    iColumn = 0

                    Dim sN As String = ""
                    Select Case i
                        Case Is = 1
                            iColumn = 3
                            sN = "Columns D-E "
                        Case Is = 2
                            iColumn = 15
                            sN = "Columns P-Q "
                        Case Is = 3
                            iColumn = 19
                            sN = "Columns T-U "
                        Case Is = 4
                            iColumn = 23
                            sN = "Columns X-Y "
                        Case Is = 5

                    End Select
                    ' For this custom code the set labels are fixed texts. They also overwrite the
                    ' descriptions read from row 1 in smVALREREL10ColumnHeadersPTX.
                    If ModDocVALREREL.smVALREREL310CustomCode = "GALBELIOBANK20230322" Then
                        Select Case i
                            Case Is = 1
                                iColumn = 3
                                sN = "Fee"
                            Case Is = 2
                                iColumn = 15
                                sN = "Cost"
                            Case Is = 3
                                iColumn = 19
                                sN = "Credit"
                            Case Is = 4
                                iColumn = 23
                                sN = "Interest Discount"
                        End Select
                        If i < 5 Then
                            Dim b As Boolean = ModVALREREL310.bmGalbelioBankIsIncome
                            ModDocVALREREL.smVALREREL10ColumnHeadersPTX(i) = sN
                        End If
                    End If

                    If i = 5 Then
                        saOptions(i) =
                                "ALL fees.  Create multiple records, one for each fee"
                        If ModDocVALREREL.smVALREREL310CustomCode = "GALBELIOBANK20230322" Then
                            saOptions(i) = "ALL"
                        End If
                    Else
                        ' Given the 27-column check above, UBound is at least 26, which exceeds
                        ' iColumn + 1 for every set because the largest iColumn is 23.
                        If UBound(s) > iColumn + 1 Then
                            If Trim(s(iColumn)) = "" Then
                                saOptions(i) =
                                        "Caution:  Column " & sN & " header on Row 1 is a blank value, indicating this set of columns is not in use"
                            Else
                                ' For example, a heading "Origination" on set 1 gives "Deferral =
                                ' Origination:  Net of Columns D-E ".
                                saOptions(i) = "Deferral = " & Trim(s(iColumn)) & ":  Net of " & sN
                                ' When the income flag is set, the heading is dropped and only the
                                ' set label remains, e.g. "Deferral = Fee" under the custom code.
                                If ModVALREREL310.bmGalbelioBankIsIncome Then
                                    saOptions(i) = "Deferral = " & sN
                                End If
                            End If
                        End If

                    End If

                    ' For one client code, the fee-set texts are replaced outright, with sets 3
                    ' and 4 shown as "N/A"; the ALL option is untouched.
                    Select Case UCase(ModFASBClients.sFASBClientCode)
                        Case Is = "RALRATIA"
                            Select Case i
                                Case Is = 1
                                    saOptions(i) =
                                                "Deferral = Custom column: Fee income"
                                Case Is = 2
                                    saOptions(i) =
                                                "Deferral = Custom column: Cost/expense"
                                Case Is = 3
                                    saOptions(i) = "N/A"
                                Case Is = 4
                                    saOptions(i) = "N/A"
                            End Select

                    End Select

                    alFormOptionArray.Add(saOptions(i))
                Next i

                If ModDocVALREREL.smVALREREL310CustomCode = "xxxGALBELIOBANK20230322" Then
                    sError = smFeed & "Please select which deferral to amortize." & smFeed
                    sError = sError &
                    "     Deferrals are in Excel file columns D, P, T and X.  A negative amount represents income.  A positive amount represents expense." &
                    smFeed
                    sError = sError & "All will create multiple records, one for each"
                    If ModVALREREL310.bmGalbelioBankIsIncome Then
                        sError = sError & " Income amount." & smFeed
                    Else
                        sError = sError & " Expense amount." & smFeed
                    End If
                Else
                    sError = smFeed & "Please select which set of fee columns to amortize." & smFeed
                    sError = sError &
                        "     If both columns in a set contain values, the system will subtract one from " &
                        "the other and amortize the net result as either income or expense." & smFeed
                    sError = sError & smFeed
                    sError = sError &
                        "Fee column headings on row 1 in the worksheet can be changed to descriptions more meaningful to your operation, bearing in mind the first column in a set will be considered income and the second column expense.  When importing multiple worksheets at the same time, column headings from the first worksheet will be selected." &
                        smFeed
                    sError = sError & smFeed
                    sError = sError &
                        "Column D, P, T and X headings become each fee description." &
                        smFeed
                    sError = sError & smFeed
                    sError = sError &
                        "ALL fees:  The system will create multiple records, one for each net fee amount.  Doing so allows all fees to be " &
                        "included in monthly accounting and reporting at the same time." & smFeed

                End If

                sError = sError & smFeed

                ' Two cmChar-delimited fields, a heading and a number, follow the prompt text, and
                ' qfunOptionBox receives them with the message.
                sError = sError & cmChar
                sError = sError & "Fee columns" & cmChar
                sError = sError & "1000"

                If alFormOptionArray.Count > 0 Then
                    Dim ss As String = ModForm.qfunOptionBox(Me, sError, "Amortize which fees",
                                                             "C", "C", "", True)
                    Me.Refresh()
                    ' On cancel, the choice falls back to index 0 and bmCancelPBar is set, so
                    ' later steps see the first set and a cancelled run.
                    If ss = "C" Then
                        smHelpDescription = "0"
                        bmCancelPBar = True
                    End If
                    ' The selection is read from smHelpDescription as a zero-based index held in
                    ' text and converted implicitly to the integer column number.
                    ModDocVALREREL.imVALREREL10ImportMultipleFeesColumnNumber = smHelpDescription
                    ModDocVALREREL.smVALREREL10ImportMultipleFeesTheirColumnHeaders =
                            alFormOptionArray(ModDocVALREREL.imVALREREL10ImportMultipleFeesColumnNumber)
                    ' Index 4 is the fifth option, ALL, which tells the record builder to create
                    ' one record per fee.
                    If ModDocVALREREL.imVALREREL10ImportMultipleFeesColumnNumber = 4 Then
                        ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = True
                    End If

                End If


            Catch ex As Exception

            Finally
                ' This runs on every exit path, including the early Exit Sub, so the next option
                ' box starts with an empty list and no leftover selection.
                alFormOptionArray = New ArrayList
                smHelpDescription = ""
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Runs the report pass under a thread progress bar; any exception is reported and marks the
    ''' run cancelled.
    ''' </summary>
    Private Sub psubF8ThreadForJV()
        Try

            qsubPBarBeginoThread(Me)

            imError = 0
            ' This reset keeps a cancel from an earlier run from stopping this one.
            bmCancelPBar = False
            psubF8ThreadSub()
            qsubPBarEndoThread()


        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
            imError = 0
            bmCancelPBar = True
            Exit Sub
        End Try
        imError = 0
    End Sub
    Private Sub psubF8ThreadSub()
        ' The journal, method and cost center lists are emptied on each run, so allocation later
        ' reloads methods and cost centers.
        almJVLineAmounts = New ArrayList
        almJVArray = New ArrayList
        almMethods = New ArrayList
        almCostCenters = New ArrayList

        imError = 0
        salPage = New ArrayList

        bmCancelPBar = False

        Me.Cursor = Cursors.WaitCursor

        ' With gross fees and option 6, the pass only displays a previously saved distribution
        ' file and returns without building records or journals.
        If bmFASBGrossFees And ioption = 6 Then
            Dim sError As String = ""
            Try

                Dim aRecords As New ArrayList
                ' The file name is the year (characters 6-9 of sCalcDate), then the month
                ' (characters 0-1), then the loan file name from its seventh character, giving
                ' Distribution<yyyy><MM><rest>.txt under DistributionFiles.
                Dim ss As String = sCalcDate.Substring(6, 4) + sCalcDate.Substring(0, 2) +
                                   sLoanFileNameOnly.Substring(6)

                aRecords =
                    modDataFunReadAnyFile(ModForm.qfunGetWorkingFolder(smProgram) + "\DistributionFiles\" +
                                      "Distribution" + ss + ".txt", "Creating Distribution report")
                sError = ModFormatExcel.modFormatExcelCreateListviewFromArray(Me, aRecords)
            Catch ex As Exception
                sError = "Error:" & smFeed & ex.ToString
            End Try
            ' An error from reading or listing the file is shown; either way, the sub ends here.
            If sError <> "" Then
                qsubOK(sError, "Error occurred creating Fees Distribution report")
                Exit Sub
            End If
            Exit Sub
        End If

        ' psubModCustomerPPQ runs with smAPPU set to "PPQ" and imMaxFields set to 30; both are
        ' restored right after, so later code sees the caller's settings.
        Dim sAPPU As String = smAPPU
        Dim iMaxF As Integer = imMaxFields
        imMaxFields = 30
        smAPPU = "PPQ"

        psubModCustomerPPQ()

        smAPPU = sAPPU
        imMaxFields = iMaxF

        qsubPBar(-1, almRecords.Count, "Building report records ....")

        Dim i As Integer = 0
        Dim aRecs As New ArrayList
        ' Par amortization and interest accrual reports take their period from amCF: amCF(2) gets
        ' the earlier date and amCF(1) the through date.
        If bParAmortizationReport Or bInterestAccrualReport Then
            amCF(2) = sWasDate
            amCF(1) = sParAmortizeThruDate

        End If

        For i = 0 To almRecords.Count - 1
            ' The progress bar is updated, and cancel is checked, only every 25 records, e.g.
            ' after records 25, 50 and 75.
            If (i + 1) Mod 25 = 0 Then
                qsubPBar(i + 1, 0, " ")
                If bmCancelPBar Then Exit For
            End If
            ' modUnpack loads the packed record into the shared samRecord array; the mappings
            ' below rewrite it before modPack captures it.
            modUnpack(almRecords(i))
            If ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                samRecord(30) = modfunRemoveDiamondsFromID(samRecord(30), False)
            End If
            If Not bParAmortizationReport Then
                Select Case smUSCchoice
                    ' Choices 13 and 40 share one mapping; every other choice maps from fields 19,
                    ' 27, 67 and 68 instead.
                    Case Is = "13", "40"
                        If bInterestAccrualReport Then
                            ' Field 13 holds dot-separated parts. Part 0 is put into field 3 while
                            ' the payment stream is computed, and parts 1 and 2 become fields 9
                            ' and 10.
                            Dim sa() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text)
                            Dim ss = samRecord(3)
                            samRecord(3) = sa(0)
                            ' The record is packed before the payment stream call so it can be
                            ' restored afterward, replacing whatever that call leaves in
                            ' samRecord.
                            Dim ssPack = modPack()

                            Dim i2 As Integer = iSecondPeriodMonths
                            ' This sets how many final stream rows to sum. For example,
                            ' iSecondPeriodMonths 3 with 12 stream rows sums column 2 of rows 9,
                            ' 10 and 11, while 0 or 1 sums only row 11.
                            If i2 < 2 Then i2 = 1
                            Dim mAccrual As Decimal = 0
                            mAccrual = 0
                            Dim a2 As ArrayList = ModFASBbondAmortize.modfunFASBBondPaymentStream(False,
                                                                     amCF(2), "")

                            Dim saT() As String = Nothing
                            Dim i3 As Integer = 0
                            For i3 = a2.Count - i2 To a2.Count - 1
                                ' Negative indices are skipped when the stream has fewer rows than
                                ' the number of periods requested.
                                If i3 >= 0 Then
                                    saT = Split(a2(i3), cmChar, -1, CompareMethod.Text)
                                    mAccrual += CDec(saT(2))
                                End If
                            Next i3

                            modUnpack(ssPack)
                            ' The accrual total, column 10 of the last summed row and
                            ' sAccrualJVisFor are appended to field 13 as further dot-separated
                            ' parts.
                            samRecord(13) = samRecord(13) & smdot & Format(mAccrual, "#,##0.00") & smdot & _
                                            saT(10) & smdot & sAccrualJVisFor
                            samRecord(9) = sa(1)
                            samRecord(10) = sa(2)

                            ' Restores the field 3 value that was replaced before the stream call.
                            samRecord(3) = ss

                        End If

                        samRecord(14) = samRecord(2)
                        samRecord(17) = samRecord(29)
                        samRecord(12) = samRecord(22)

                    Case Else
                        samRecord(14) = samRecord(19)
                        samRecord(17) = samRecord(27)
                        samRecord(12) = ""
                        samRecord(1) = samRecord(67)
                        samRecord(16) = samRecord(68)

                End Select

                ' This applies to all non-par choices: field 8 moves to field 4 and is cleared,
                ' field 6 is copied to field 11, and field 1 is copied to field 15.
                samRecord(4) = samRecord(8)
                samRecord(8) = ""
                samRecord(11) = samRecord(6)
                samRecord(15) = samRecord(1)

                ' Fields 9 and 10 hold two backslash-separated parts. The first parts are packed
                ' as one row here, and the second parts go into the row added at the end of the
                ' loop, typed "E".
                If ModFASB.bmFASBLoanFeesAreInsteadPrincipal Then
                    Dim sa() As String = Split(samRecord(9), "\", -1, CompareMethod.Text)
                    Dim sa2() As String = Split(samRecord(10), "\", -1, CompareMethod.Text)
                    samRecord(9) = sa(0)
                    samRecord(10) = sa2(0)
                    aRecs.Add(modPack())
                    samRecord(11) = "E"
                    samRecord(9) = sa(1)
                    samRecord(10) = sa2(1)

                    Dim sa3() As String = Split(samRecord(22), "\", -1, CompareMethod.Text)
                    If UBound(sa3) > 0 Then
                        ' Field 24 of the "E" row takes the second backslash part of field 22, or
                        ' "0.00" when there is none.
                        samRecord(24) = sa3(1)
                    Else
                        samRecord(24) = "0.00"
                    End If

                End If

            Else
                ' For par amortization rows, field 6 is set to 3, amounts are zeroed and fields 9
                ' and 10 come from parts 3 and 4 of field 13. The record is then recalculated by
                ' qsubCalcOneRecord for its one-based position.
                samRecord(6) = "3"
                samRecord(12) = samRecord(22)
                samRecord(4) = samRecord(2)
                samRecord(17) = samRecord(29)
                samRecord(5) = "0.00"
                samRecord(15) = samRecord(1)
                samRecord(18) = ""
                samRecord(19) = "0.00"
                samRecord(20) = "0"
                samRecord(8) = ""
                Dim sa() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text)
                samRecord(9) = sa(3)
                samRecord(10) = sa(4)

                qsubCalcOneRecord(i + 1)
                qsubUpdateSamRecord()
            End If
            ' One row per record is added here, plus the extra row above when loan fees are
            ' treated as principal.
            aRecs.Add(modPack())
        Next i

        qsubPBar(almRecords.Count + 1, 0, " ")
        ' The filters apply in order (new records, then zero balance, then take-all-this-month),
        ' each working on the previous output.
        If Not bmCancelPBar Then
            If bNewRecordsReport Then
                aRecs = pfunModReportNewRecordsOnly(aRecs, sCalcDate)
            End If

            If bZeroBalanceReport Then
                aRecs = pfunModReportZeroBalanceRecordsOnly(aRecs)
            End If
            If bTakeAllThisMonth Then
                aRecs = pfunModReportTakeAllThisMonth(aRecs)
            End If

            ' imRVWidthReportNumber is 2 for the standard report, 3 for par amortization and 4 for
            ' interest accrual; it is set back to 1 after the report view opens.
            imRVWidthReportNumber = 2

            Try

                bmAllowPBarToCancel = True
                ' With no rows, the progress bar is closed out and the run is marked cancelled, so
                ' no report, allocation, journal or posting file follows.
                If aRecs.Count = 0 Then
                    psubmodLVUpdatePbar(1, "Reading records ...", 1, 10)
                    psubmodLVUpdatePbar(3, "", 11, 0)

                    Dim ss As String = "No records meet the requirements." & smFeed
                    qsubOK(ss, "Nothing to report")
                    bmCancelPBar = True
                Else
                    ' Par and accrual reports pass sort lists without field 11, while the standard
                    ' report below includes it.
                    If bInterestAccrualReport _
                            Or bParAmortizationReport Then
                        If bParAmortizationReport Then
                            modReportingSortWork(aRecs, "3,9,10", "9,10", "USCPARAMORTIZATION", bIncludeDetail,
                                                  ListView1.Columns(3).Text, sExtraReportTitle)
                            imRVWidthReportNumber = 3
                        Else
                            modReportingSortWork(aRecs, "3,9,10", "9,10", "USCBONDACCRUAL", bIncludeDetail,
                                                  ListView1.Columns(3).Text, sExtraReportTitle)
                            imRVWidthReportNumber = 4
                        End If
                    Else
                        Select Case smUSCchoice
                            Case Is = "13"
                                ' For choice 13, RB6 clears bFASBDiscountIsIncome unless issue
                                ' costs are being reported; the title names either column O costs
                                ' or premiums and discounts.
                                If RB6.Checked _
                                        And Not bDoingIssueCosts Then
                                    bFASBDiscountIsIncome = False
                                End If
                                If bDoingIssueCosts Then
                                    sExtraReportTitle = sExtraReportTitle & "  Column O, Costs"
                                Else
                                    sExtraReportTitle =
                                        sExtraReportTitle & "  Premiums and Discounts"
                                End If
                        End Select

                        smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,D,N,R,R,A"

                        modReportingSortWork(aRecs, "3,9,10,11", "9,10,11", "USCFASBTB", bIncludeDetail,
                                              ListView1.Columns(3).Text, sExtraReportTitle)
                    End If
                End If
            Catch ex As Exception
                Dim ss As String = ex.ToString & smFeed
                qsubOK(ss, "Error occurred creating report")
                bmCancelPBar = True
            End Try
        End If
        bmAllowPBarToCancel = False

        ' The report rows are released once the report is built.
        aRecs = New ArrayList
        If Not bmCancelPBar Then
            Dim saveIt As Boolean
            Dim saveIt2 As Boolean

            ' The report view is opened in landscape and not sent to the printer; both globals are
            ' restored afterwards.
            saveIt = bmReportPrinter
            saveIt2 = bmLandscape
            bmLandscape = True

            bmReportPrinter = False

            qfunOpenAForm(FPBarForm, "REPORTVIEW")
            imRVWidthReportNumber = 1

            bmReportPrinter = saveIt
            bmLandscape = saveIt2

        End If

        modReportingClear()

        ' Without the journal option, the run is marked cancelled, which skips allocation, the
        ' journal voucher and the posting file below.
        If bIncludeTheJournal = False Then
            bmCancelPBar = True
        End If

        ' Allocation runs only when it is enabled and the new-records report is off; each step
        ' below proceeds only while imError stays 0.
        If Not bmCancelPBar And bmAllocate Then
            If Not bNewRecordsReport Then
                If almMethods.Count = 0 Then
                    modAllocateReadMasterMethods()
                End If
                If imError = 0 Then
                    If almCostCenters.Count = 0 Then
                        modAllocateReadCostCenters()
                    End If
                End If
                If imError = 0 Then
                    bmDidAnyAllocationsOccur = False
                    smJVLineDebits = ""
                    ' The three title lines are the company name, the run time and a note on the
                    ' counters, matching imTitleLines.
                    salPage.Add(samCompanies(0, 4))
                    salPage.Add("As of: " & Date.Now)
                    salPage.Add("In, Out = counters for system purposes only.")
                    imTitleLines = 3
                    ' modfunAllocateAllocate returns the journal array that replaces almJVArray;
                    ' bmDidAnyAllocationsOccur, reset just above, decides whether an allocation
                    ' report is shown.
                    almJVArray = modfunAllocateAllocate(almJVArray, False, True)

                    If bmDidAnyAllocationsOccur Then
                        salPage.Add(" ")
                        Dim bAllocPrinterHold As Boolean = bmReportPrinter
                        bmReportPrinter = False
                        salPage.Add(" ")
                        ' The allocation report uses width setting 9 and opens only when column
                        ' definitions exist; printer output is suppressed while it is shown.
                        If MLVColumns.Count > 0 Then
                            imRVWidthReportNumber = 9

                            qfunOpenAForm(FPBarForm, "REPORTVIEW")


                            imRVWidthReportNumber = 1
                        End If
                        bmReportPrinter = bAllocPrinterHold
                        salPage = New ArrayList

                    End If
                End If
            End If
        End If
        ' Allocation errors are cleared so they do not block the journal step.
        imError = 0

        If Not bmCancelPBar Then
            ' bmCancelPBar is checked again after the voucher is built, so a cancel raised during
            ' that step skips displaying it.
            modJVCreateALittleJournalVoucher(sExtraReportTitle)

            If Not bmCancelPBar Then
                smReportViewBigTitle = "Monthly Report Stream: Journal Voucher"
                qfunOpenAForm(Me, "REPORTVIEW")
                imRVWidthReportNumber = 1
            End If
        End If

        ' The report titles, list view column data and sort settings are reset so the next report
        ' starts empty.
        smReportViewBigTitle = ""
        modsubUSCsetSamRecord(ModDocVALREREL.smUSCchoice)
        ' After a par amortization run, amCF(2) takes the through date and the flag is cleared, so
        ' the next run is a normal report unless the flag is set again.
        If bParAmortizationReport Then
            amCF(2) = amCF(1)
            bParAmortizationReport = False
        End If

        salPage = New ArrayList
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = ""
        smFormReportViewSortStuff = ""

        If Not bmCancelPBar Then
            Dim sOldDate As String = amCF(1)
            ' While the upload file is built, amCF(1) holds the last day of sCalcDate's month
            ' (e.g. day 29 for a February in a leap year); the original value is restored after.
            Dim da As Date = modGetDate(sCalcDate, True)
            amCF(1) = sCalcDate.Substring(0, 3) +
                                Format(Date.DaysInMonth(da.Year, da.Month), "00") + _
                                sCalcDate.Substring(5)

            salPage = modfunJVCreateUploadFile(smSSJournalCustomUploadCreate, almJVArray)

            If Not bmCancelPBar Then
                If salPage.Count > 0 Then
                    ' The posting file is saved to the path in samCompanies(0, 17), then copied to
                    ' the clipboard with smFeed removed from each line, and shown.
                    modDatasubSaveAnyFile(samCompanies(0, 17), "Posting file", salPage, False)
                    Dim a As New ArrayList
                    Dim i4 As Integer = 0
                    For i4 = 0 To salPage.Count - 1
                        a.Add(CStr(salPage(i4)).Replace(smFeed, ""))
                    Next
                    qsubCopyToClipboard(a, True, samCompanies(0, 17))

                    smReportViewBigTitle = "General Ledger Postings"
                    qsubViewClipboard()

                    smReportViewBigTitle = ""
                    Me.Refresh()
                End If
            End If
            amCF(1) = sOldDate

        End If
        Exit Sub
    End Sub

    Private Sub psubF9LoadSetupEditPMethods()
        ' Does nothing unless the F9 label is visible.
        If Not LabelF9.Visible Then Exit Sub


        ' The change flag, current record and mode are saved here and restored after the dialog,
        ' so editing methods leaves the form's position and change flag as they were.
        Dim SaveChanged As Boolean = bmChanged
        Dim iCur As Integer = imCurrent
        Dim iWhat As Integer = imWhat

        ' The graph list is moved aside and emptied while the dialog is open, then restored
        ' afterward.
        Dim aGraph As New ArrayList
        If alGraph.Count > 0 Then
            aGraph.AddRange(alGraph)
            alGraph = New ArrayList
        End If

        Me.Cursor = Cursors.WaitCursor

        qsubLock("T")
        ' The dialog opens only if imError is 0 after qsubLock; otherwise the error is reset and
        ' the dialog is skipped.
        If imError = 0 Then
            Dim f As Form = New SetupEditPMethods()
            ' This flag stays set only while the dialog runs and is cleared below.
            bmWasSetupEditCalledFromFieldsScreen = True
            Try

                f.ShowDialog(Me)
            Catch ex As Exception
                Dim sError As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                Dim sMess As String = "An error occurred trying to open (or while operating within) module: " _
                                      & f.Name & smFeed
                qsubInternalError(sMess, sError)
            Finally
                ' The dialog is disposed and the lock is released whatever happens; a failure
                ' while unlocking is ignored.
                f.Dispose()
                Try
                    qsubUnLock("T")
                Catch ex As Exception

                End Try
            End Try
        Else
            imError = 0
        End If

        bmWasSetupEditCalledFromFieldsScreen = False
        Me.Refresh()

        ' The cached methods and cost centers are dropped so the next allocation reads any edits
        ' made in the dialog.
        almMethods = New ArrayList
        almCostCenters = New ArrayList

        If aGraph.Count > 0 Then
            alGraph = New ArrayList
            alGraph.AddRange(aGraph)
        Else
            alGraph = New ArrayList
        End If

        bmChanged = SaveChanged
        imCurrent = iCur
        imWhat = iWhat

        imRVWidthReportNumber = 1

        ' Font sizes are reapplied to ListView1 after the dialog closes.
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()


        Me.Cursor = Cursors.Default
        qsubMoveCursor(alMoveCursorArray)
    End Sub
End Class
