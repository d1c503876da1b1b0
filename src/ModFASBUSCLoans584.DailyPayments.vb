' Builds a day-by-day payment schedule for one deal in rows of the shared dRetroArray, starting at
' a row given by the caller. psubPopulatePayments first walks each calendar day from the begin
' date to the end date and sets a 0/1 payment-day flag in column 11. The flag comes from
' historical pay dates, from the weekday of the first due date for "W" records, or from
' pfunIsaPaymentDue. It then picks a per-payment amount, reads or rebuilds a prior-month payment
' stream through the history lists, and writes amounts to columns 2 and 18, adjusting them toward
' the face value. Module-level fields carry state between calls: bNotRetro switches one call into
' prior-month handling, dMyImportMonthFaceValue tracks the face left after historical payments,
' and sPriorPaymentStream collects the amounts written. pfunCalculatePayment is a separate
' even-split helper.
Imports System.Data.OleDb
Imports System.Math
Partial Module ModFASBUSCLoans584


    ''' <summary>
    ''' It is only added to in this code, so it has to exist before psubPopulatePayments runs with
    ''' bDOINGMONTHLYINCOME set. Entries are samRecord(30) values of deals missing from the prior
    ''' history whose first due month is not after the history month.
    ''' </summary>
    Friend alusc584DealAddedThisMonthWithPriorFirstPaymentDate As ArrayList
    ''' <summary>
    ''' Parallel to alPaymentAmounts: a date string found here at some index has its amount at the
    ''' same index there.
    ''' </summary>
    Dim alPaymentDates As ArrayList
    Dim alPaymentAmounts As ArrayList
    ''' <summary>
    ''' Indexed by iM + iPriorMonthsDone. Each slot counts the rows written for that month, padding
    ''' rows included.
    ''' </summary>
    Dim dtotaldaysinEachMonth() As Double

    Friend bDOINGMONTHLYINCOME As Boolean

    Dim dHistoryPaydowns As Double
    ''' <summary>
    ''' Days counted from the first row for which the historical-amount lookup in the day loop is
    ''' tried.
    ''' </summary>
    Dim imusc584ProspectiveOnlyDays As Integer

    ''' <summary>
    ''' When True on entry to psubPopulatePayments, that call limits MCA lookups to its first month
    ''' and then switches itself to prior-month handling. The call also clears the flag.
    ''' </summary>
    Dim bNotRetro As Boolean 'iPriorMonthsDone:  Doing Prior Monthl flag - starts at 0 end at 1 or more

    ''' <summary>
    ''' Loaded from samRecord(19) on the first pass and reduced by each historical payment found, so
    ''' it ends as the face not yet paid.
    ''' </summary>
    Dim dMyImportMonthFaceValue As Double  'mc So I can figure out Pay amount baseed on how many days and the face - not all the PMTS

    Friend smVALREREL584PriorHistoryMonthFileName As String 'ie usinc671602 or usinc671603


    ''' <summary>
    ''' Read from the history entry and then rebuilt by the main routine as amounts separated by
    ''' smdot.
    ''' </summary>
    Dim sPriorPaymentStream As String
    ''' <summary>
    ''' Joined after six characters of the prior-month file name to form the key looked up in
    ''' alHistoryIDPriorMonth.
    ''' </summary>
    Dim sPureSam30 As String  'used in a _select so can be used in 'like'

    ''' <summary>
    ''' Divides the face evenly over the span between the two dates, counted as modCalcTime mode 3
    ''' plus one, and rounds to cents through a formatted string. For example, a face of 3000 over
    ''' 30 counted days gives 100.00. Any error in the division or conversion returns -1.
    ''' </summary>
    Private Function pfunCalculatePayment(ByVal sBegin As String, ByVal sMaturity As String, ByVal dFace As Double) As Double

        Dim dMyretVal As Double = 0
        Dim dtotaldays As Long
        dtotaldays = modCalcTime(modGetDate(sBegin, True), modGetDate(sMaturity, True), 3) + 1

        Try
            dMyretVal = Format(dFace / dtotaldays, "#,##0.00")
        Catch ex As Exception
            dMyretVal = -1
        End Try

        Return dMyretVal

    End Function

    ''' <summary>
    ''' Counts every row written by the last call, padding rows included, and is also the row offset
    ''' from iStartRow. iTotalPaymentDays is the sum of the 0/1 flags.
    ''' </summary>
    Dim iTotalTermInDays As Integer
    Dim iTotalPaymentDays As Integer

    ''' <summary>
    ''' Fills rows iStartRow to iStartRow + iTotalTermInDays - 1 of dRetroArray. Column 11 holds the
    ''' payment-day flag, columns 2 and 18 hold the same amount, and column 1 is set to 1 for a
    ''' flagged day that ends with no amount. iPriorMonthsDone = 0 marks the import-month pass,
    ''' which alone uses the history files and the historical face reduction. A value above 0
    ''' enables the final respreading of dfacevalue.
    ''' </summary>
    Private Sub psubPopulatePayments(ByVal sRecordID As String, ByVal sBegin As String, ByVal sEnd As String, ByVal dPayment As Double, ByVal iStartRow As Integer, ByVal dfacevalue As Double, ByVal iPriorMonthsDone As Integer, ByVal iPostFreezePaymentDays As Integer, ByVal Sfreq As String)

        Try

            iTotalTermInDays = 0

            Dim datBegin As Date = modGetDate(sBegin, True)
            Dim datEnd As Date = modGetDate(sEnd, True)
            Dim dMyFirstDueDate As Date = modGetDate(samRecord(3), True)
            Dim bmMyDealHasMonthDays As Boolean = False
            ' The first day of a non-"W" schedule becomes a payment day when the range starts
            ' exactly on the first due date samRecord(3).
            If sBegin = samRecord(3) AndAlso samRecord(70) <> "W" Then bmMyDealHasMonthDays = True

            Dim iPostPaymentDandDays As Integer = 0

            ' When the range ends before samRecord(65), adding 99 keeps the pfunIsaPaymentDue test
            ' active for every day. When it ends on samRecord(65), the last day fails that test
            ' and keeps its default flag of 1.
            If sEnd <> samRecord(65) Then iPostPaymentDandDays = 99 '1- regular payment days total

            ' Only the first pass reloads the running face from samRecord(19).
            If iPriorMonthsDone = 0 Then
                dMyImportMonthFaceValue = samRecord(19)

            End If 'iPriorMonthsDone = 0

            Dim iMyTotalMonthsToProcess As Long
            Dim iMyTotalDaysToProcess As Long

            ' Both counts include the begin period, hence the + 1. The month count bounds the
            ' outer loop, and the day count sets where the non-"W" payment test stops.
            iMyTotalMonthsToProcess = modCalcTime(datBegin, datEnd, 1) + 1
            iMyTotalDaysToProcess = modCalcTime(datBegin, datEnd, 3) + 1

            Dim iM As Integer = 0
            Dim iD As Integer = 0
            Dim sDayOfWeek As String = ""
            Dim datMyStartDate As Date = datBegin
            Dim d1 As Double = 1
            Dim dMyExtraDaysCount As Double = 0
            iTotalPaymentDays = 0


            ' Each inner iteration is one calendar day. The inner loop exits at each month end,
            ' and the outer AddDays then moves to the next month's first day, so 31 iterations
            ' cover any month.
            For iM = 1 To iMyTotalMonthsToProcess
                For iD = 1 To 31

                    sDayOfWeek = datMyStartDate.DayOfWeek.ToString
                    ' d1 starts at 1 each day, so any path below that does not assign it leaves
                    ' the day flagged as a payment day.
                    d1 = 1

                    iTotalTermInDays = iTotalTermInDays + 1
                    Dim bmAllowPayments As Boolean = bmMCAallowPayments
                    ' On the first pass of a bNotRetro call with bmMCAallowPayments, historical
                    ' lookups are limited to the first month.
                    If bmMCAallowPayments = True And iPriorMonthsDone = 0 And bNotRetro = True Then
                        If iM > 1 Then
                            bmAllowPayments = False

                        End If

                    End If

                    If bmAllowPayments = True And iTotalTermInDays <= imusc584ProspectiveOnlyDays Then

                        d1 = 0

                        Dim iDate As Integer
                        Dim iLookForThisDate As String
                        Dim ilookdateindex As Integer

                        iDate = datMyStartDate.Year
                        ' The key is the four-digit year followed by two-digit month and day,
                        ' matching the string form held in alPaymentDates.
                        iLookForThisDate = iDate.ToString & Format(datMyStartDate.Month, "00") & Format(datMyStartDate.Day, "00")
                        ilookdateindex = alPaymentDates.IndexOf(iLookForThisDate)

                        If ilookdateindex >= 0 Then 'found historical amount for this pay date
                            d1 = 1
                            Dim dMyHistorysamounts As Double = alPaymentAmounts.Item(ilookdateindex)

                            dRetroArray(iTotalTermInDays + (iStartRow - 1), 18) = alPaymentAmounts.Item(ilookdateindex)
                            dRetroArray(iTotalTermInDays + (iStartRow - 1), 2) = dRetroArray(iTotalTermInDays + (iStartRow - 1), 18)


                            If iPriorMonthsDone = 0 Then
                                ' Each historical payment found on the first pass lowers the
                                ' running face, which later becomes dfacevalue for MCA deals.
                                dMyImportMonthFaceValue = dMyImportMonthFaceValue - Format(dRetroArray(iTotalTermInDays + (iStartRow - 1), 18), "")

                            End If


                        Else
                            dRetroArray(iTotalTermInDays + (iStartRow - 1), 18) = 0
                            dRetroArray(iTotalTermInDays + (iStartRow - 1), 2) = 0

                        End If 'set to 0 - then look it it find a payday

                        ' Zero here means no usable history for the day. A scheduled day then gets
                        ' the 0.001 marker instead of an amount, and the main routine turns it
                        ' into a cleared row with column 1 set.
                        If dRetroArray(iTotalTermInDays + (iStartRow - 1), 2) = 0 Then

                            Select Case UCase(samRecord(70))

                                Case "W"
                                    ' "W" records pay on the same weekday as the first due date
                                    ' samRecord(3).
                                    If sDayOfWeek = dMyFirstDueDate.DayOfWeek.ToString Then
                                        d1 = 1
                                        dRetroArray(iTotalTermInDays + (iStartRow - 1), 18) = 0.001
                                        dRetroArray(iTotalTermInDays + (iStartRow - 1), 2) = 0.001
                                    End If

                                Case Else
                                    d1 = pfunIsaPaymentDue(datMyStartDate)
                                    If d1 = 1 Then
                                        dRetroArray(iTotalTermInDays + (iStartRow - 1), 18) = 0.001
                                        dRetroArray(iTotalTermInDays + (iStartRow - 1), 2) = 0.001
                                    End If

                            End Select

                        End If


                    Else
                        'IN HERE MEANS 1ST DAY is not PAYDAY

                        dRetroArray(iTotalTermInDays + (iStartRow - 1), 18) = 0
                        dRetroArray(iTotalTermInDays + (iStartRow - 1), 2) = 0

                        ' Outside the lookup branch only the flag is decided; the amounts are set
                        ' in the main routine.
                        Select Case UCase(samRecord(70))
                            Case "W"
                                d1 = 0

                                Dim bmForceCheck As Boolean = True
                                ' On the first day of the first pass, the weekday check is skipped
                                ' when bmVALREREL584FirstDueDateISfirstduedate is False, so that day is
                                ' not a payment day.
                                If bmVALREREL584FirstDueDateISfirstduedate = False AndAlso iTotalTermInDays = 1 AndAlso iPriorMonthsDone = 0 Then bmForceCheck = False
                                If bmForceCheck = True Then
                                    If sDayOfWeek = dMyFirstDueDate.DayOfWeek.ToString Then
                                        d1 = 1
                                    End If
                                End If


                            Case Else
                                If iTotalTermInDays = 1 And bmMyDealHasMonthDays = True Then
                                    d1 = 1
                                Else
                                    ' Days at or beyond iMyTotalDaysToProcess +
                                    ' iPostPaymentDandDays skip the test and keep d1 = 1. For
                                    ' example, in a 30-day range ending on samRecord(65), day 30
                                    ' is not below 30 and is always a payment day.
                                    If iTotalTermInDays < iMyTotalDaysToProcess + iPostPaymentDandDays Then d1 = pfunIsaPaymentDue(datMyStartDate)

                                End If

                        End Select


                    End If 'bmAllowPayments = True




                    Try
                        ' The slot index is offset by iPriorMonthsDone, so the array must reach
                        ' iMyTotalMonthsToProcess + iPriorMonthsDone. Any error in this
                        ' bookkeeping is caught below, and the day loop goes on.
                        dtotaldaysinEachMonth((iM + iPriorMonthsDone)) += 1

                        iTotalPaymentDays += CInt(d1)



                        dRetroArray(iTotalTermInDays + (iStartRow - 1), 11) = d1


                        ' Payment days in the last month of a first pass. This count is the
                        ' divisor for the monthly amounts worked out in the history section.
                        If iPriorMonthsDone = 0 AndAlso d1 > 0 And iM = iMyTotalMonthsToProcess Then
                            dMyExtraDaysCount += 1
                        End If

                        If d1 = 0 Then
                            'this way d1 is a flag NOT counting stuff
                            dRetroArray(iTotalTermInDays + (iStartRow - 1), 2) = 0
                            dRetroArray(iTotalTermInDays + (iStartRow - 1), 18) = 0
                        End If

                    Catch ex As Exception
                        Dim i As Integer = UBound(dRetroArray, 1)
                        ex.ToString()
                    End Try

                    'if last day of the month - go to the next month
                    If datMyStartDate.Day >= Date.DaysInMonth(datMyStartDate.Year, datMyStartDate.Month) AndAlso Not (iM = iMyTotalMonthsToProcess AndAlso datMyStartDate.Day >= datEnd.Day) Then
                        Exit For
                    Else
                        If iM = iMyTotalMonthsToProcess Then 'not very efficient - but last pass
                            If datMyStartDate.Day >= datEnd.Day Then
                                'for each ADDITIONAL not count day AKA the amount of days for the current Freq
                                'we need to add 1 blank rows for EACH ADDITIONAL NON-COUNT DAY the FREQUENCY has

                                If iPostFreezePaymentDays > 0 Then
                                    Dim i As Integer = 0
                                    ' Appends iPostFreezePaymentDays zero-amount rows after the
                                    ' end date. They count toward iTotalTermInDays and the month
                                    ' slot, but not toward iTotalPaymentDays.
                                    For i = iD + 1 To iD + iPostFreezePaymentDays
                                        dtotaldaysinEachMonth((iM + iPriorMonthsDone)) += 1
                                        iTotalTermInDays = iTotalTermInDays + 1
                                        dRetroArray(iTotalTermInDays + (iStartRow - 1), 2) = 0
                                        dRetroArray(iTotalTermInDays + (iStartRow - 1), 18) = 0


                                    Next i
                                End If 'iPostFreezePaymentDays > 0 

                                Exit For
                            End If

                        End If 'iM = iMyTotalMonthsToProcess 
                    End If 'day = last day of month
                    datMyStartDate = datMyStartDate.AddDays(1) 'go to next day
                Next iD
                datMyStartDate = datMyStartDate.AddDays(1) 'next month

            Next iM

            'THIS CAPTURES THE NO VALUE FOR THE CURRENT month 
            'NOTE:  the data is in the ARRAY at this point.

            If bNotRetro = True Then

                ' For the rest of this call the code takes the prior-month path: the history
                ' section is skipped and the final respreading can run. Clearing the module flag
                ' limits this to one call.
                iPriorMonthsDone = 1
                bNotRetro = False

            End If


            ' For a first-pass MCA call, the face to spread is the import-month face minus the
            ' historical payments found above.
            If iPriorMonthsDone = 0 AndAlso bmMCAallowPayments = True Then
                dfacevalue = Format(dMyImportMonthFaceValue, "#0.00")
            End If

            Dim dpayamount As Double = 0
            Dim scmw As String = ""

            Try

                ' scmw holds the first due date's weekday name for "W" records and stays empty
                ' otherwise. A non-empty value enables the weekday override in the main routine.
                Select Case samRecord(70)
                    Case "W"
                        scmw = modGetDate(samRecord(3), True).DayOfWeek.ToString
                End Select

                If bmMCAallowPayments = True Then
                    dpayamount = samRecord(69)
                ElseIf iTotalPaymentDays = 0 Then
                    dpayamount = 0
                Else
                    Dim dNoPaydownsTotals As Double = dHistoryPaydowns

                    ' Even split of the face over the flagged days. For example, 1000 over 22 days
                    ' gives 45.45, and the last payment day later absorbs the rounding.
                    dpayamount = Format(dfacevalue / iTotalPaymentDays, "#,##0.00") 'mc

                    ' On later passes samRecord(69) replaces the split when future amounts are not
                    ' being calculated or the final payment due date is.
                    If (bmVALREREL584CalculateFuturePaymentAmounts = False Or bmVALREREL584CalculateFinalPaymentDueDate = True) AndAlso iPriorMonthsDone > 0 Then
                        dpayamount = samRecord(69)
                    End If
                End If

            Catch ex As Exception
                dpayamount = 0

            End Try


            ' Counts down flagged days so the main routine can spot the last one.
            ' dFutureAmountsDelta keeps the cent remainder of a monthly split.
            Dim dTotalPayDaysTodoUnits As Double = iTotalPaymentDays
            Dim dTotallAmountPAIDSoFarThisMonthOnly As Double = 0
            Dim dSPayAmount As Double = 0
            Dim dFutureAmountsDelta As Double = 0 'HISTORY - THIS IS TABLE BASED

            Dim bmUsedMonthsPayments As Boolean = False
            Dim smonthpayments() As String
            '
            Dim dmonthlyamount As Double = 0


            ' First pass only: finds this deal's stream in the prior-month history and may derive
            ' a monthly amount for the last month.
            If bmVALREREL584UseHistoryFiles = True And iPriorMonthsDone = 0 Then
                Try
                    If alHistoryAmountPriorMonth.Count <= 0 Then
                    Else

                        ' Six characters from position 6 of the file name form the key prefix. The
                        ' code also compares these characters with modDateYYMM values.
                        Dim saddrecord As String = smVALREREL584PriorHistoryMonthFileName.Substring(6, 6) & sPureSam30
                        Dim ihistoryitem As Integer


                        'Look for the data in the month file so we can procces the stream
                        ihistoryitem = alHistoryIDPriorMonth.IndexOf(saddrecord)

                        If ihistoryitem >= 0 Then

                            ' The entry is a backslash-separated record whose fourth field holds
                            ' amounts separated by smdot, the layout the main routine writes back.
                            Dim sAllFields() = Split(CStr(alHistoryAmountPriorMonth.Item(ihistoryitem)), "\", -1, CompareMethod.Text)

                            If UBound(sAllFields) > 0 Then

                                sPriorPaymentStream = sAllFields(3)

                                If Trim(sPriorPaymentStream) <> "" Then
                                    smonthpayments = Split(sPriorPaymentStream, smdot, -1, CompareMethod.Text)
                                    bmUsedMonthsPayments = True

                                End If

                                ' Cleared because the main routine appends to it.
                                sPriorPaymentStream = ""

                            End If
                        Else

                            If bDOINGMONTHLYINCOME = True AndAlso
                                modDateYYMM(samRecord(3)) <= smVALREREL584PriorHistoryMonthFileName.Substring(6, 6) AndAlso dfacevalue <> 0 Then
                                'IN HERE MEANS a new deal was added thus not in the prior history file but in the current file.
                                alusc584DealAddedThisMonthWithPriorFirstPaymentDate.Add(samRecord(30))


                            End If '  bDOINGMONTHLYINCOME = True

                        End If 'ihistoryitem >= 0

                    End If 'alHistoryAmountPriorMonth.Count <= 0


                    ' For non-MCA deals, a non-blank samRecord(66) discards the prior stream so
                    ' the split below is used instead.
                    If samRecord(66) <> "" And bmMCAallowPayments = False Then bmUsedMonthsPayments = False

                    'routine for 2 or 3 payments in a month
                    If bmUsedMonthsPayments = False AndAlso bmMCAallowPayments = False Then

                        ' Applies only when the range begins in the first due date's month. The
                        ' face is the first smdot entry of samRecord(31), scaled when samRecord(1)
                        ' is below 100, minus samRecord(46).
                        If modDateYYMM(sBegin) = modDateYYMM(samRecord(3)) Then

                            Dim dRecordPayAmount As Double = Split(samRecord(31), smdot, -1, CompareMethod.Text)(0)
                            ' samRecord(1) below 100 acts as a percentage; for example, 50 halves
                            ' the amount.
                            If samRecord(1) < 100 Then
                                dRecordPayAmount = dRecordPayAmount * (samRecord(1) / 100)
                            End If
                            Dim dMyFinalPaymentAmount As Double = samRecord(46)
                            Dim dFaceAmount As Double = dRecordPayAmount - dMyFinalPaymentAmount

                            dmonthlyamount = 0

                            ' Divides over the last month's payment days when samRecord(66) is
                            ' blank, and over all flagged days otherwise. For example, 100.00 over
                            ' 3 days gives 33.33 with a 0.01 delta.
                            If dFaceAmount <> 0 Then
                                Dim dMyTotalPayDaysThisMonth As Double = dMyExtraDaysCount
                                If samRecord(66) = "" Then
                                    dmonthlyamount = Format(dFaceAmount / dMyTotalPayDaysThisMonth, "#,##0.00")
                                    dFutureAmountsDelta = Format(dFaceAmount - (dmonthlyamount * dMyTotalPayDaysThisMonth), "#,##0.00")
                                Else
                                    dMyTotalPayDaysThisMonth = iTotalPaymentDays
                                    dmonthlyamount = Format(dFaceAmount / dMyTotalPayDaysThisMonth, "#,##0.00")
                                    dFutureAmountsDelta = Format(dFaceAmount - (dmonthlyamount * dMyTotalPayDaysThisMonth), "#,##0.00")
                                End If
                            End If

                        End If 'modDateYYMM(sBegin) = modDateYYMM(samRecord(3))

                    End If 'bmUsedMonthsPayments = False Then  

                    ' With a prior stream, the monthly amount defaults to samRecord(69). It is
                    ' recomputed from the face less the stream's paid total when future amounts
                    ' are off, the range ends before samRecord(65)'s month, and more than one
                    ' month is covered.
                    If dMyExtraDaysCount > 0 Then
                        If bmMCAallowPayments = False Then

                            If bmUsedMonthsPayments = True Then

                                dmonthlyamount = samRecord(69)

                                Dim bmGetTotals As Boolean = False
                                If bmVALREREL584CalculateFuturePaymentAmounts = False _
                                AndAlso modDateYYMM(sEnd) < modDateYYMM(samRecord(65)) _
                                Then bmGetTotals = True

                                If bmGetTotals = True AndAlso iMyTotalMonthsToProcess > 1 Then

                                    Dim dSumIfAnyAmountsAlreadyPaid As Double = 0

                                    If UBound(smonthpayments) >= 0 Then
                                        For iD = 0 To UBound(smonthpayments)
                                            If smonthpayments(iD) <> "" Then
                                                dSumIfAnyAmountsAlreadyPaid += smonthpayments(iD)
                                            End If
                                        Next

                                        Dim dMyFaceAmount As Double = Split(samRecord(31), smdot, -1, CompareMethod.Text)(0)

                                        If samRecord(1) < 100 Then

                                            dMyFaceAmount = dMyFaceAmount * (samRecord(1) / 100)

                                        End If

                                        dMyFaceAmount = dMyFaceAmount - dSumIfAnyAmountsAlreadyPaid

                                        Dim dMyFinalPaymentDate As Double = samRecord(46)
                                        Dim dFaceAmount As Double = dMyFaceAmount - dMyFinalPaymentDate

                                        If dFaceAmount <> 0 Then
                                            ' Same division and cent remainder as the split above,
                                            ' over the last month's payment days.
                                            dmonthlyamount = Format(dFaceAmount / dMyExtraDaysCount, "#,##0.00")
                                            dFutureAmountsDelta = Format(dFaceAmount - (dmonthlyamount * dMyExtraDaysCount), "#,##0.00")
                                        End If

                                    End If


                                End If 'bmGetTotals

                            End If '        If bmUsedMonthsPayments = True Then

                        End If

                    End If   'dMyExtraDaysCount > 0 Then

                Catch ex As Exception
                    ' Errors in the history section are swallowed, leaving the amounts set before
                    ' the failure.
                    ex.ToString()

                End Try

            End If 'ufunmyhistoryfreezes.iPriorMonthsDone=0



            '-=-=-=-=-=-=-=-=--=-=-=-=-=-=-=-=--=-=-=-=-=-=-=-=--=-=-=-=-=-=-=-=-
            'MAIN ROUTINE 
            'NOW one last COLUMN CALCULATION - THE LAST ROW IS THE RIGHT ROW (last)
            datMyStartDate = modGetDate(sBegin, True)
            ' Walks the same rows again in date order. dtpaymentdate tracks each row's date for
            ' the month tests, while datMyStartDate advances only for "W" records.
            Dim dtpaymentdate As Date = modGetDate(sBegin, True)
            Dim iSpecial As Integer = 0
            Dim iDayCount As Integer = 0

            Dim dMyFaceValue = dMyImportMonthFaceValue

            For iD = iStartRow To iTotalTermInDays + iStartRow - 1
                ' First-pass MCA rows keep the amount or 0.001 marker stored by the lookup. Other
                ' rows get the flag times dpayamount.
                If bmMCAallowPayments = True And iPriorMonthsDone = 0 And iD <= imusc584ProspectiveOnlyDays Then
                    dSPayAmount = dRetroArray(iD, 2)
                Else

                    dSPayAmount = Format(dRetroArray(iD, 11) * dpayamount, "#,##0.00")
                End If


                If scmw <> "" Then

                    ' On later passes a "W" record's flag is reset from the weekday alone,
                    ' overriding the day loop's column 11.
                    If iPriorMonthsDone > 0 Then

                        If datMyStartDate.DayOfWeek.ToString <> scmw Then
                            dSPayAmount = 0
                            dRetroArray(iD, 11) = 0
                        Else
                            dSPayAmount = dpayamount
                            dRetroArray(iD, 11) = 1
                        End If

                    End If 'iPriorMonthsDone >0 

                    datMyStartDate = datMyStartDate.AddDays(1) 'My picky starting day with Weekly deals

                End If


                If bmVALREREL584UseHistoryFiles = True And bmMCAallowPayments = False Then
                    'going thru the long array containing the list into which we put datarows with the existing history files

                    'in here we do all the exact SAL Amount per month - done when looking at the month file 
                    If iPriorMonthsDone = 0 Then

                        If bmUsedMonthsPayments = True Then

                            ' Months before the end month take stream entries in order, one per
                            ' row whatever its flag. The end month uses the monthly amount, and
                            ' the cent delta counts only on its first row because it is zeroed
                            ' right after.
                            If modDateYYMM(ChangeDateToMDY(dtpaymentdate)) < modDateYYMM(sEnd) Then
                                If UBound(smonthpayments) >= iDayCount Then
                                    dSPayAmount = smonthpayments(iDayCount)
                                    iDayCount += 1
                                End If

                            ElseIf modDateYYMM(ChangeDateToMDY(dtpaymentdate)) = modDateYYMM(sEnd) Then

                                'IN HERE MEANS the date of the month is EQUAL to the LAST history month we did which had a few pay days

                                dSPayAmount = Format((dRetroArray(iD, 11) * (dmonthlyamount + dFutureAmountsDelta)), "#,##0.00")
                                dFutureAmountsDelta = 0

                            End If


                        ElseIf modDateYYMM(ChangeDateToMDY(dtpaymentdate)) = modDateYYMM(sBegin) Then
                            dFutureAmountsDelta = 0

                        End If  '	If bmUsedMonthsPayments = True Then
                    End If 'iPriorMonthsDone = 0
                End If 'bmVALREREL584UseHistoryFiles = True

                If dSPayAmount <> 0 Then

                    ' 0.001 marks a scheduled day without a historical amount. Such rows are
                    ' cleared and marked in column 1.
                    If dSPayAmount <> 0.001 Then

                        If dRetroArray(iD, 11) <> 0 Then

                            dTotalPayDaysTodoUnits = dTotalPayDaysTodoUnits - 1

                            If bmMCAallowPayments = False Then
                                ' The last flagged day takes the face minus everything paid so
                                ' far, so the total matches. For example, a face of 100.00 at
                                ' 33.33 a day gives 33.34 on the third day.
                                If dTotalPayDaysTodoUnits = 0 Then
                                    dSPayAmount = Format(dfacevalue - dTotallAmountPAIDSoFarThisMonthOnly, "#,##0.00")
                                    If dSPayAmount < 0 Then dSPayAmount = dSPayAmount * -1
                                End If
                            End If

                        End If

                    Else
                        dSPayAmount = 0
                        'PLUS WE NEED TO RESET THE ENTIRE ROW

                        dRetroArray(iD, 2) = 0
                        dRetroArray(iD, 18) = 0

                        dRetroArray(iD, 11) = 0
                        dRetroArray(iD, 1) = 1 ' NON 
                    End If
                Else
                    'if not a payment day, then zero
                    If dSPayAmount = 0 Then

                        ' A flagged day that ends with no amount gets the same column 1 mark as a
                        ' cleared 0.001 row.
                        If bmMCAallowPayments = False AndAlso dRetroArray(iD, 11) = 1 AndAlso dSPayAmount = 0 Then
                            dRetroArray(iD, 1) = 1 ' NON
                        End If

                        dRetroArray(iD, 11) = 0
                    End If
                End If

                Dim dUnAmortizedFaceValue As Double
                dUnAmortizedFaceValue = samRecord(19) - Format(dfacevalue, "#0.00")

                dPayment = samRecord(19)

                ' The running total and the count of nonzero rows feed the last-day balance above
                ' and the respreading after the loop.
                dTotallAmountPAIDSoFarThisMonthOnly = dTotallAmountPAIDSoFarThisMonthOnly + dSPayAmount

                If dSPayAmount <> 0 Then
                    iSpecial += 1
                End If

                dRetroArray(iD, 18) = dSPayAmount

                Dim dMyCheckAmount As Double = dRetroArray(iD, 18)
                dRetroArray(iD, 2) = dSPayAmount 'GOTTA BE THE SAM - IN ORDER TO PREVENT SAM FROM CHANGING

                dtpaymentdate = dtpaymentdate.AddDays(1)


                ' Records every row's amount, 0 or two decimals, each followed by smdot, in the
                ' layout read from the history entry.
                If bmVALREREL584UseHistoryFiles = True And iPriorMonthsDone = 0 Then

                    If dRetroArray(iD, 2) = 0 Then
                        sPriorPaymentStream = sPriorPaymentStream & "0" & smdot
                    Else
                        sPriorPaymentStream = sPriorPaymentStream & Format(dRetroArray(iD, 2), "#0.00") & smdot
                    End If

                End If


            Next iD

            'END MAIN ROUTINE


            bmProjectionPaymentsWereCalculatedBySoftware = False


            ' Later passes only: the face is respread so that the nonzero rows add up to
            ' dfacevalue.
            If iPriorMonthsDone > 0 Then

                If bmVALREREL584CalculateFuturePaymentAmounts = True AndAlso iSpecial > 0 Then

                    dfacevalue = Format(dfacevalue, "#0.00")

                    'IN HERE MEANS  amount minus amount done
                    If dfacevalue <> 0 Then

                        If dfacevalue > Format(dTotallAmountPAIDSoFarThisMonthOnly, "#0.00") Then

                            Try
                                ' The rounded share is raised by 0.01 when too small, and the last
                                ' remaining row takes what is left. For example, 100.00 over 3
                                ' rows: 33.33 x 3 is below 100, so the rows get 33.34, 33.34, then
                                ' 33.32. iSpecial ends at 0, so the correction below is then
                                ' skipped.
                                Dim dResult As Double = dfacevalue / iSpecial
                                dResult = Format(dResult, "#0.00")

                                'IN HERE DO DAYS 0.01 to test if does not add to exact
                                If (dResult * iSpecial) < dfacevalue Then
                                    dResult = dResult + 0.01
                                End If

                                bmProjectionPaymentsWereCalculatedBySoftware = True

                                For iD = iStartRow To iTotalTermInDays + iStartRow - 1
                                    If dRetroArray(iD, 2) <> 0 Then
                                        If iSpecial = 1 Then dResult = Format(dfacevalue, "#0.00")
                                        dRetroArray(iD, 2) = dResult
                                        dRetroArray(iD, 18) = dResult
                                        dfacevalue = dfacevalue - dResult
                                        iSpecial = iSpecial - 1
                                    End If
                                Next iD

                            Catch
                            End Try


                        End If

                    End If

                End If
                'This seems redundant - but its not guessing, just plopping in the basic calculated payments
                'Not just no the last day - this enforces the PSA basic value per pay on the very last calculation.
                If iSpecial > 0 Then
                    dfacevalue = Format(dfacevalue, "#0.00")
                    If dfacevalue <> 0 Then
                        If dfacevalue <> Format(dTotallAmountPAIDSoFarThisMonthOnly, "#0.00") Then

                            ' Any gap between the face and the running total goes onto the last
                            ' row with a nonzero flag, searching back from the end and stopping at
                            ' iStartRow. For example, a face of 100.00 with 99.98 paid adds 0.02
                            ' there.
                            Dim dOverageOrUnderagePymt As Double = dfacevalue - Format(dTotallAmountPAIDSoFarThisMonthOnly, "#0.00")

                            Dim iLastPayRow As Integer = iTotalTermInDays + iStartRow - 1
                            Do While iLastPayRow > iStartRow AndAlso dRetroArray(iLastPayRow, 11) = 0
                                iLastPayRow -= 1
                            Loop

                            dRetroArray(iLastPayRow, 2) += dOverageOrUnderagePymt
                            dRetroArray(iLastPayRow, 18) += dOverageOrUnderagePymt

                        End If

                    End If
                End If  'iSpecial > 0

            End If

        Catch ex As Exception
            ' Any other error ends the routine and is passed on to the caller.
            ex.ToString()
            Throw

        End Try


    End Sub 'Sub psubPopulatePayments


End Module
