' Builds the report-selection prompts and filters lists of packed records for reporting. The three
' question builders each replace the module-level alFormOptionArray with label-cmChar-description
' entries and return instruction text that ends in cmChar-separated fields. The filters walk an
' ArrayList of packed records, load each one into the shared samRecord through modUnpack, test or
' adjust its fields, and repack the survivors with modPack. The accrue-from routine works on
' whichever record is currently in samRecord and writes its next-coupon date to samRecord(61),
' which the report 7 and report 9 cases of pfunModReportCouponDueDateRequired read back. Because
' every routine uses the one samRecord, a record must be unpacked just before its fields are read
' or changed.
Partial Module ModReporting

    ''' <summary>
    ''' Returns the instruction text and rebuilds alFormOptionArray as the Schedule entry followed
    ''' by a Records/SubTotals pair per report. Pairs are appended in a fixed order, so when an
    ''' optional fourth entry is skipped, every later entry moves up.
    ''' </summary>
    Friend Function pfunModReportSetReportQuestions(bAccrualToo As Boolean) As String

        Dim sInstructions As String = ""

        ' A fresh list on every call, so options from an earlier prompt never carry over.
        alFormOptionArray = New ArrayList()

        ' Slot 4 is reused: it starts as the Remaining Terms text, may become the Disposed text
        ' below, and is overwritten again in Fees mode.
        Dim sFormatList(4) As String

        sFormatList(1) = "Monthly report stream: Trial Balance, "
        If bmAllocate Then
            sFormatList(1) += "Allocation Report, "
        End If
        sFormatList(1) += "Journal Voucher and General Ledger Posting file."
        sFormatList(2) = "New records report: First payment month = Calendar calculation month"
        sFormatList(3) = "Zero Deferral Balance report: Records with Deferral Balance = 0 as of Calculation month."
        sFormatList(4) = "Remaining Terms + Cash Flow Report."

        ' For "40" and "141" slot 4 keeps the Remaining Terms + Cash Flow text.
        Select Case smUSCchoice

            Case "40", "141"

            Case Else
                ' The disposed text replaces it only when neither VALREREL310 nor VALREREL501 retro is
                ' active.
                If Not (bmVALREREL310IsActive) And Not bmVALREREL501Retro Then
                    sFormatList(4) = "Disposed report: Journal Voucher = Deferral Balance as of Calculation month."
                End If
        End Select


        sInstructions += "Please select a report." + smFeed
        sInstructions += "     Records and SubTotals = display both." + smFeed
        sInstructions += "     SubTotals only does not display records, a shorter report." + smFeed + smFeed

        ' Only choice "10" gets extra text here. With either flag active it still receives the
        ' blank line added after the flag test.
        Select Case smUSCchoice

            Case "40"
            Case Else

                Select Case smUSCchoice

                    Case "10"
                        If Not (bmVALREREL310IsActive) And Not bmVALREREL501Retro Then
                            sInstructions += "More about ...." + smFeed
                            sInstructions += sFormatList(4) + smFeed
                            sInstructions += "This report need never be run when using an Early Payoff Date in Column O." + smFeed
                            sInstructions += "The report is available, though to recognize deferral balances in full for all imported records.  Typically, and for whatever reason, these records have been ""disposed"" prior to their normal maturity." + smFeed
                            sInstructions += "     Example:" + smFeed
                            sInstructions += "     In May, you ran normal monthly reporting for a Master file." + smFeed
                            sInstructions += "     In June, you cut records from that Master file and pasted them into a Disposed file." + smFeed
                            sInstructions += "          To recognize the May deferral BALANCE for records in the Disposed file:" + smFeed
                            sInstructions += "                1) Paste the Disposed file records to this software." + smFeed
                            sInstructions += "                2) Set Calculation month to May so the software can calculate deferral balances AS OF May." + smFeed
                            sInstructions += "                3) Run this report for a Trial Balance, Journal and Posting file consisting of deferral balances." + smFeed
                            If bmAllocate Then
                                sInstructions += "                 (deferral balances will be allocated for records with general ledger Allocation Methods)" + smFeed
                            End If

                        End If
                        sInstructions += smFeed
                End Select
        End Select


        ' Fixed trailing fields follow the text after a cmChar separator. The FASB USC 40 builder
        ' uses "300" in the last field where this one uses "10".
        sInstructions += cmChar
        sInstructions += "Display" + cmChar
        sInstructions += "200" + cmChar
        sInstructions += "Report" + cmChar
        sInstructions += "10"

        ' Each entry is label + cmChar + description, and the Schedule entry always comes first.
        alFormOptionArray.Add("Schedule" + cmChar + "Enlarged view of this screen:  Print. Sort by column values.  Copy elsewhere")

        Dim s1, s2 As String
        s1 = "Records and SubTotals"
        s2 = "or SubTotals only"

        alFormOptionArray.Add(s1 + cmChar + sFormatList(1))
        ' The SubTotals-only entry has an empty description and sits right after the full entry
        ' for the same report.
        alFormOptionArray.Add(s2 + cmChar + "")
        alFormOptionArray.Add(s1 + cmChar + sFormatList(2))
        alFormOptionArray.Add(s2 + cmChar + "")
        alFormOptionArray.Add(s1 + cmChar + sFormatList(3))
        alFormOptionArray.Add(s2 + cmChar + "")

        ' Fees mode replaces the fourth pair with one "Output to Excel" entry, so the list is one
        ' entry shorter than when a pair is added.
        If bmFASBGrossFees Then
            sFormatList(4) = "Fees Distribution report in Excel for selected Calendar month."
            alFormOptionArray.Add("Output to Excel" + cmChar + sFormatList(4))
        Else
            ' Traced cases: "141" adds no fourth entry. "40" with both flags off adds a pair with
            ' the Remaining Terms text. Any other choice with both flags off adds a pair with the
            ' Disposed text. Either flag on adds nothing.
            Select Case smUSCchoice
                Case "141"
                Case Else
                    If Not (bmVALREREL310IsActive) And Not bmVALREREL501Retro Then
                        alFormOptionArray.Add(s1 + cmChar + sFormatList(4))
                        alFormOptionArray.Add(s2 + cmChar + "")
                    End If
            End Select
        End If

        ' Slot 1 is reused as scratch for these three pairs. They always come last, so their
        ' positions depend on whether a fourth entry was added above.
        If bAccrualToo Then
            sFormatList(1) = "Accrued Interest report: Journal Voucher accrual = Calculation month."
            alFormOptionArray.Add(s1 + cmChar + sFormatList(1))
            alFormOptionArray.Add(s2 + cmChar + "")

            sFormatList(1) = "Accrued Interest report: Journal Voucher accrual = Column J AccrueFrom date."
            alFormOptionArray.Add(s1 + cmChar + sFormatList(1))
            alFormOptionArray.Add(s2 + cmChar + "")


            sFormatList(1) = "Par Amortization report: Journal Voucher = Calculation month."
            alFormOptionArray.Add(s1 + cmChar + sFormatList(1))
            alFormOptionArray.Add(s2 + cmChar + "")

        End If

        pfunModReportSetReportQuestions = sInstructions

    End Function
    ''' <summary>
    ''' Single-report variant: the text starts with smFeed, and the list holds the Schedule entry
    ''' plus one Subsidiary Listing pair. bAccrualToo is not read.
    ''' </summary>
    Friend Function pfunModReportSetReportQuestionsVALREREL584(bAccrualToo As Boolean) As String

        Dim sInstructions As String = smFeed

        alFormOptionArray = New ArrayList()

        Dim sFormatList(2) As String

        sFormatList(1) = "Subsidiary Listing: Trial Balance "


        sInstructions += "Please select a report." + smFeed
        sInstructions += "     Records and SubTotals = display both." + smFeed
        sInstructions += "     SubTotals only does not display records, a shorter report." + smFeed + smFeed
        sInstructions += cmChar
        sInstructions += "Display" + cmChar
        sInstructions += "200" + cmChar
        sInstructions += "Report" + cmChar
        sInstructions += "10"

        alFormOptionArray.Add("Schedule" + cmChar + "Enlarged view of this screen:  Print. Sort by column values.  Copy elsewhere")

        Dim s1, s2 As String
        s1 = "Records and SubTotals"
        s2 = "or SubTotals only"

        alFormOptionArray.Add(s1 + cmChar + sFormatList(1))
        alFormOptionArray.Add(s2 + cmChar + "")

        pfunModReportSetReportQuestionsVALREREL584 = sInstructions

    End Function
    ''' <summary>
    ''' Seven-report variant: the list ends with the Schedule entry plus fourteen report entries.
    ''' Labels for reports 3, 4 and 6 take short field names from saShortFName entries 1, 2, 29, 3
    ''' and 22. Only bmAllocate changes any text.
    ''' </summary>
    Friend Function pfunModReportFASBUSC40Questions() As String

        Dim sInstructions As String = ""

        alFormOptionArray = New ArrayList()

        Dim sFormatList(8) As String

        sFormatList(1) = "Monthly report stream: Trial Balance, "
        If bmAllocate Then
            sFormatList(1) += "Allocation Report, "
        End If

        sFormatList(1) += "Journal Voucher and General Ledger Posting file"
        sFormatList(2) = "Recognition Breakdown report: AmortizedPortion +PaydownPortion =ThisMonthRecognition"
        sFormatList(3) = "Interest report: " + saShortFName(1) + ", EIR plus changes to " + saShortFName(2) + " and " + saShortFName(29)
        sFormatList(4) = "New records report: " + saShortFName(3) + " month = Calculation month"
        sFormatList(5) = "Cash flow projection report for interest and principal"
        sFormatList(6) = "Maturity report: " + saShortFName(22) + " month = Calculation month"
        sFormatList(7) = "Audit Recap report: Month by month recognition and reductions for a desired period"

        sInstructions += "Please select a report." + smFeed
        sInstructions += "     Records and SubTotals = display both." + smFeed
        sInstructions += "     SubTotals only does not display records, a shorter report." + smFeed + smFeed

        sInstructions += "Cash flow projection report:" + smFeed
        sInstructions += "     Primarily for MBS and similar type records which typify ""one big loan"".  The system will calculcate a monthly P&I payment based on ending Par/Principal balance as of the Calendar month, coupon rate and remaining term.  Projected monthly interest, principal plus the sum of both will be reported.  Where a P&I can't be determined, such as a zero interest rate, monthly principal will be principal/remaining term." + smFeed
        sInstructions += smFeed


        sInstructions += cmChar
        sInstructions += "Display" + cmChar
        sInstructions += "200" + cmChar
        sInstructions += "Report" + cmChar
        sInstructions += "300"

        alFormOptionArray.Add("Schedule" + cmChar + "Enlarged view of this screen.  Sort, print, copy options.")

        Dim s1, s2 As String
        s1 = "Records and SubTotals"
        ' This SubTotals label differs from the "or SubTotals only" label the other builders use.
        s2 = "Same, SubTotals only"

        alFormOptionArray.Add(s1 + cmChar + sFormatList(1))
        alFormOptionArray.Add(s2 + cmChar + "")
        alFormOptionArray.Add(s1 + cmChar + sFormatList(2))
        alFormOptionArray.Add(s2 + cmChar + "")
        alFormOptionArray.Add(s1 + cmChar + sFormatList(3))
        alFormOptionArray.Add(s2 + cmChar + "")
        alFormOptionArray.Add(s1 + cmChar + sFormatList(4))
        alFormOptionArray.Add(s2 + cmChar + "")
        alFormOptionArray.Add(s1 + cmChar + sFormatList(5))
        alFormOptionArray.Add(s2 + cmChar + "")
        alFormOptionArray.Add(s1 + cmChar + sFormatList(6))
        alFormOptionArray.Add(s2 + cmChar + "")
        alFormOptionArray.Add(s1 + cmChar + sFormatList(7))
        alFormOptionArray.Add(s2 + cmChar + "")

        pfunModReportFASBUSC40Questions = sInstructions

    End Function

    ''' <summary>
    ''' Works on the record already in samRecord. It finds the coupon period around
    ''' sParAmortizeThruDate and returns the accrue-from date, writing the next-coupon date to
    ''' samRecord(61). It may also set samRecord(58) and the first smdot field of samRecord(13).
    ''' </summary>
    Friend Function pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate(sParAmortizeThruDate As String) As String

        ' now call with FY source lines before recurring but after unusual.

        samRecord(61) = ""
        ' samRecord(61) is cleared just above, so it stays empty when the record has no period or
        ' an exception stops the work.
        Dim sAccrueFrom As String = samRecord(56)
        ' This is a string comparison, so "" and "0" skip all the work and the function returns
        ' samRecord(56) unchanged. Non-numeric text such as "x" sorts above "0" and then fails the
        ' Integer conversion, which is caught below.
        If samRecord(57) > "0" Then
            Try
                Dim iMonths As Integer = samRecord(57)
                Dim dateCouponDate As Date = modGetDate(sAccrueFrom, True)
                ' Establish the most recent coupon date inside or outside the activity period.
                ' Back up from Coupon Date until 1 month after ParThruDate
                If modDateYYMM(sAccrueFrom) > modDateYYMM(sParAmortizeThruDate) Then
                    ' Steps back whole periods until the coupon month is no later than the
                    ' par-thru month. dateCouponDate and sAccrueFrom must move together because
                    ' the later loops continue from dateCouponDate.
                    Do Until modDateYYMM(sAccrueFrom) <= modDateYYMM(sParAmortizeThruDate)
                        dateCouponDate = modAddTime(dateCouponDate, iMonths * -1, 1)
                        sAccrueFrom = ChangeDateToMDY(dateCouponDate)
                    Loop
                End If

                Dim sBookStartsOn As String = ""
                Dim sOriginalCouponDate As String = samRecord(3)


                ' Only records with samRecord(63) = "S" get a book-start date; for all others
                ' sBookStartsOn stays empty and the book-start branch below never runs.
                If samRecord(63) = "S" Then

                    Dim sCouponDateforLastRecountTest As String = samRecord(56)
                    Dim dateCouponForLastRecount As Date = modGetDate(samRecord(56), True)
                    ' Backs up from samRecord(56) until the date is strictly before samRecord(3)'s
                    ' month. The single forward step after the loop then gives the first coupon in
                    ' or after that month.
                    Do Until modDateYYMM(sCouponDateforLastRecountTest) < modDateYYMM(samRecord(3))
                        dateCouponForLastRecount = modAddTime(dateCouponForLastRecount, iMonths * -1, 1)
                        sCouponDateforLastRecountTest = ChangeDateToMDY(dateCouponForLastRecount)
                    Loop
                    dateCouponForLastRecount = modAddTime(dateCouponForLastRecount, iMonths, 1)
                    sCouponDateforLastRecountTest = ChangeDateToMDY(dateCouponForLastRecount)

                    ' With six-month steps and samRecord(3) in Mar 2020, the first coupon is Mar
                    ' 2020. It shares that month, so one extra step gives Sep 2020, and the
                    ' unconditional step gives a book start of Mar 2021.
                    If modDateYYMM(samRecord(3)) = modDateYYMM(sCouponDateforLastRecountTest) Then
                        If modDateYYYY(samRecord(3)) >= modDateYYYY(sCouponDateforLastRecountTest) Then
                            dateCouponForLastRecount = modAddTime(dateCouponForLastRecount, iMonths, 1)
                        End If
                    End If
                    dateCouponForLastRecount = modAddTime(dateCouponForLastRecount, iMonths, 1)
                    sBookStartsOn = ChangeDateToMDY(dateCouponForLastRecount)

                End If

                ' Moves forward to the first coupon whose month is past the par-thru month; that
                ' coupon becomes the next coupon.
                Dim iCountToParAmortThruDate As Integer = 0
                ' Six-month steps from Jan 2020 with par-thru Mar 2021 pass Jul 2020 and Jan 2021
                ' and stop at Jul 2021. The normal path below then backs up one step, so
                ' accrue-from is Jan 2021.
                Do Until modDateYYMM(sAccrueFrom) > modDateYYMM(sParAmortizeThruDate)
                    dateCouponDate = modAddTime(dateCouponDate, iMonths, 1)
                    sAccrueFrom = ChangeDateToMDY(dateCouponDate)
                    If modDateYYMM(sParAmortizeThruDate) >= modDateYYMM(samRecord(3)) Then
                        iCountToParAmortThruDate += 1
                    End If
                Loop

                Dim sNextCouponDate = sAccrueFrom

                ' Reset on every run, so samRecord(58) holds samRecord(45) only when one of the
                ' two branches below sets it.
                samRecord(58) = "0.00"
                Dim bUseCurrentAccrueFromDate As Boolean = True
                ' `sBookStartsOn = "" = False` reads as "sBookStartsOn is not empty". When the
                ' next coupon is on or before the book start, that start becomes the next coupon
                ' and accrue-from falls back to samRecord(3).
                If sBookStartsOn = "" = False AndAlso modDateYYMM(sAccrueFrom) <= modDateYYMM(sBookStartsOn) Then
                    ' An accrual up to the book start is included in the book start record.
                    bUseCurrentAccrueFromDate = False
                    sNextCouponDate = sBookStartsOn
                    sAccrueFrom = sOriginalCouponDate
                    If bmVALREREL574 = False Then
                        samRecord(58) = samRecord(45)
                    Else
                        samRecord(58) = "0.00"
                    End If

                End If
                ' Normal path: accrue-from is one period before the next coupon, the last coupon
                ' on or before the par-thru month.
                If bUseCurrentAccrueFromDate Then
                    dateCouponDate = modGetDate(sAccrueFrom, True)
                    dateCouponDate = modAddTime(dateCouponDate, iMonths * -1, 1)
                    sAccrueFrom = ChangeDateToMDY(dateCouponDate)
                End If
                ' Accrue-from never precedes samRecord(3). samRecord(58) gets samRecord(45) unless
                ' bmVALREREL574 is set, matching the book-start branch.
                If modDateYYYY(sAccrueFrom) < modDateYYYY(samRecord(3)) Then
                    ' There can be no activity before the first coupon date.  However a reference to parent can be set to start on a later date.
                    If bmVALREREL574 = False Then
                        samRecord(58) = samRecord(45)
                    Else
                        samRecord(58) = "0.00"
                    End If
                    sAccrueFrom = samRecord(3)
                End If

                ' Uses the same modDateYYYY comparison as the accrue-from clamp above, stepping
                ' whole periods until the next coupon is no earlier than samRecord(3).
                If modDateYYYY(sNextCouponDate) < modDateYYYY(samRecord(3)) Then
                    Do While modDateYYYY(sNextCouponDate) < modDateYYYY(samRecord(3))
                        sNextCouponDate = ChangeDateToMDY(modAddTime(modGetDate(sNextCouponDate, True), iMonths, 1))
                    Loop
                End If

                ' samRecord(13) holds smdot-separated fields. Only the first is replaced with
                ' accrue-from; the rest are kept, and an empty field is left as it is.
                If samRecord(13) = "" = False Then
                    Dim sArray() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text)
                    sArray(0) = sAccrueFrom
                    samRecord(13) = Join(sArray, smdot)
                End If

                ' Maturity, call date and sale date are applied in turn, each only when earlier
                ' than the current next coupon, so the earliest candidate wins. The call date
                ' counts only if it falls on or before the par-thru month.
                If modDateYYYY(samRecord(22)) < modDateYYYY(sNextCouponDate) Then
                    ' A maturing CD may show only in Maturing report and it now has no accrual.
                    sNextCouponDate = samRecord(22)
                End If
                Dim sCallDate As String = samRecord(31)

                If sCallDate = "" = False Then
                    If modDateYYMM(sCallDate) <= modDateYYMM(sParAmortizeThruDate) Then
                        If modDateYYYY(sCallDate) < modDateYYYY(sNextCouponDate) Then
                            ' A just called call
                            sNextCouponDate = sCallDate
                        End If
                    End If
                End If
                ' The sale date in samRecord(43) is ignored while
                ' bmACalledCallableBondRequiresASaleDate is set.
                If samRecord(43) = "" = False AndAlso Not bmACalledCallableBondRequiresASaleDate AndAlso modDateYYYY(samRecord(43)) < modDateYYYY(sNextCouponDate) Then
                    sNextCouponDate = samRecord(43) ' manually sold 
                End If
                samRecord(61) = sNextCouponDate

            Catch ex As Exception
                ' Any exception before the final store leaves samRecord(61) empty. The return
                ' value is whatever sAccrueFrom had reached, and samRecord(58) or samRecord(13)
                ' may already be changed.
                ex.ToString()
            End Try
        End If
        pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate = sAccrueFrom

    End Function

    ''' <summary>
    ''' Maps n to 12/n for 1, 2, 3, 4, 6 and 12, keeps "0", and returns any other text, such as "5"
    ''' or "", unchanged. The mapping is its own inverse: "4" gives "3" and "3" gives "4".
    ''' </summary>
    Friend Function pfunModReportSwitchVALREREL72CouponFrequency(sfreq As String) As String

        Select Case sfreq
            Case "0"
                sfreq = "0"
            Case "12"
                sfreq = "1"
            Case "6"
                sfreq = "2"
            Case "4"
                sfreq = "3"
            Case "3"
                sfreq = "4"
            Case "2"
                sfreq = "6"
            Case "1"
                sfreq = "12"
        End Select

        pfunModReportSwitchVALREREL72CouponFrequency = sfreq

    End Function

    ''' <summary>
    ''' Always drops records whose samRecord(3) month is after sMonth, then applies rules for
    ''' reports 6, 7, 8, 9 and 15. Other report numbers keep every remaining record. An empty input
    ''' is returned itself, not a new list.
    ''' </summary>
    Friend Function pfunModReportCouponDueDateRequired(alIn As ArrayList, sMonth As String, ireport As Integer) As ArrayList

        If alIn.Count > 0 Then

            Dim alOut As System.Collections.ArrayList = New ArrayList
            For i1 As Integer = 0 To alIn.Count - 1

                modUnpack(alIn.Item(i1))
                If modDateYYMM(samRecord(3)) <= modDateYYMM(sMonth) Then

                    Dim bInclude As Boolean = True
                    Select Case ireport
                        Case 7 ' XL Next Coupon date
                            ' With a sale date, the record stays unless it was sold before
                            ' sMonth's month. Without one, it stays only when its next coupon in
                            ' samRecord(61) falls in sMonth.
                            If samRecord(59) = "" = False Then
                                If modDateYYMM(samRecord(59)) < modDateYYMM(sMonth) Then
                                    bInclude = False
                                End If
                            Else
                                Dim sArray() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text)
                                If modDateYYMM(samRecord(61)) <> modDateYYMM(sMonth) Then
                                    bInclude = False
                                End If
                                Try
                                    ' Restores inclusion when samRecord(13) has at least ten
                                    ' fields and field 9 is nonzero. Comparing the text with 0
                                    ' converts it, so a non-numeric field throws and the earlier
                                    ' decision stands.
                                    If UBound(sArray) > 8 AndAlso sArray(9) <> 0 Then
                                        bInclude = True
                                    End If
                                Catch ex As Exception
                                    ex.ToString()
                                End Try
                            End If


                        Case 6 ' Maturity report
                            If samRecord(59) = "" = False AndAlso modDateYYMM(samRecord(59)) < modDateYYMM(sMonth) Then
                                ' Sold before this month means no bond in the current month.
                                bInclude = False
                            End If

                        ' Reports 8 and 15 also drop records sold within sMonth itself, unlike
                        ' report 6, which drops only those sold earlier.
                        Case 8, 15

                            If samRecord(59) = "" = False AndAlso modDateYYMM(samRecord(59)) <= modDateYYMM(sMonth) Then
                                bInclude = False
                            End If

                        ' Starts excluded. It needs samRecord(57) > "0" under the same string rule
                        ' as the accrue-from routine, then either a sale in sMonth or, with no
                        ' sale, a next coupon in sMonth.
                        Case 9 ' Par Amortize 
                            bInclude = False
                            If samRecord(57) > "0" Then
                                If samRecord(59) = "" = False Then '  There  is a sale date
                                    If modDateYYMM(sMonth) = modDateYYMM(samRecord(59)) Then
                                        bInclude = True
                                    End If

                                Else

                                    Dim sPayDownDate As String = samRecord(61)

                                    If modDateYYMM(sMonth) = modDateYYMM(sPayDownDate) Then
                                        bInclude = True
                                    End If


                                End If
                            End If
                    End Select
                    If bInclude Then
                        ' modPack serializes the current samRecord, so the output entry is the
                        ' record as it was just unpacked.
                        alOut.Add(modPack())
                    End If
                End If
            Next
            pfunModReportCouponDueDateRequired = alOut
        Else
            pfunModReportCouponDueDateRequired = alIn
        End If
    End Function
    ''' <summary>
    ''' Keeps records whose samRecord(3) month equals sMonth's month; that month is computed once,
    ''' before the loop. An empty input is returned itself.
    ''' </summary>
    Friend Function pfunModReportNewRecordsOnly(alIn As ArrayList, sMonth As String) As ArrayList

        Dim sFirstMonthOfActivityPeriod As String = modDateYYMM(sMonth)

        If alIn.Count > 0 Then

            Dim alOut As System.Collections.ArrayList = New ArrayList
            For i1 As Integer = 0 To alIn.Count - 1

                modUnpack(alIn.Item(i1))
                If modDateYYMM(samRecord(3)) = sFirstMonthOfActivityPeriod Then
                    alOut.Add(modPack())
                End If
            Next
            pfunModReportNewRecordsOnly = alOut
        Else
            pfunModReportNewRecordsOnly = alIn
        End If

    End Function
    ''' <summary>
    ''' Same pattern as the new-records filter, but it matches samRecord(22) to sMonth's month.
    ''' </summary>
    Friend Function pfunModReportMaturingRecordsOnly(alIn As ArrayList, sMonth As String) As ArrayList

        Dim sFirstMonthOfActivityPeriod As String = modDateYYMM(sMonth)

        If alIn.Count > 0 Then

            Dim alOut As System.Collections.ArrayList = New ArrayList
            For i1 As Integer = 0 To alIn.Count - 1

                modUnpack(alIn.Item(i1))
                If modDateYYMM(samRecord(22)) = sFirstMonthOfActivityPeriod Then
                    alOut.Add(modPack())
                End If
            Next
            pfunModReportMaturingRecordsOnly = alOut
        Else
            pfunModReportMaturingRecordsOnly = alIn
        End If

    End Function
    ''' <summary>
    ''' Keeps records with a non-empty samRecord(59) and appends a space and samRecord(60) to
    ''' samRecord(30) before repacking, so only the output entries carry that text. An exception
    ''' silently drops the record.
    ''' </summary>
    Friend Function pfunModReportDisposedBondRecordsOnly(alIn As ArrayList) As ArrayList

        If alIn.Count > 0 Then

            Dim alOut As ArrayList = New ArrayList
            For i1 As Integer = 0 To alIn.Count - 1

                modUnpack(CStr(alIn.Item(i1)))
                Try
                    If samRecord(59) = "" = False Then
                        samRecord(30) += " " + samRecord(60)
                        alOut.Add(modPack())
                    End If
                Catch ex As Exception

                End Try
            Next
            pfunModReportDisposedBondRecordsOnly = alOut
        Else
            pfunModReportDisposedBondRecordsOnly = alIn
        End If
    End Function

    ''' <summary>
    ''' CDec treats "0.00", "0" and "-0" as zero. Empty or non-numeric text throws, and that record
    ''' is dropped instead of failing the whole list.
    ''' </summary>
    Friend Function pfunModReportZeroBalanceRecordsOnly(alIn As ArrayList) As ArrayList

        If alIn.Count > 0 Then
            Dim alOut As ArrayList = New ArrayList
            For i1 As Integer = 0 To alIn.Count - 1

                modUnpack(CStr(alIn.Item(i1)))
                Try
                    If CDec(samRecord(26)) = 0 Then
                        alOut.Add(modPack())
                    End If
                Catch ex As Exception

                End Try
            Next
            pfunModReportZeroBalanceRecordsOnly = alOut
        Else
            pfunModReportZeroBalanceRecordsOnly = alIn
        End If
    End Function

    ''' <summary>
    ''' Rewrites every record so its whole ending balance is recognized this month. With 4 =
    ''' "100.00" and 26 = "40.00", the result is 24 = "40.00", 25 = "100.00" and 26 = "0.00". A
    ''' record that throws is dropped.
    ''' </summary>
    Friend Function pfunModReportTakeAllThisMonth(alIn As ArrayList) As ArrayList

        If alIn.Count > 0 Then
            Dim alOut As System.Collections.ArrayList = New ArrayList
            For i1 As Integer = 0 To alIn.Count - 1

                modUnpack(CStr(alIn.Item(i1)))
                Try
                    ' Field 26 must be copied before it is zeroed two lines below, or this month's
                    ' amount would read "0.00".
                    samRecord(24) = samRecord(26) ' this month's amortization is all the ending value
                    samRecord(25) = samRecord(4) ' and all the month before
                    samRecord(26) = "0.00" ' ending balance.
                    samRecord(17) = samRecord(14) ' and balance after drop.

                    alOut.Add(modPack())
                Catch ex As Exception

                End Try
            Next
            pfunModReportTakeAllThisMonth = alOut
        Else
            pfunModReportTakeAllThisMonth = alIn
        End If
    End Function
End Module
