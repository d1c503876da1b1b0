' Validates one cmChar-delimited spreadsheet row of bond data and, when it passes, builds a record
' in the shared samRecord array, stores its packed form in almRecords and rewrites the row in
' alExcelNextMonthOut. Row 2 is special: while no start date is known, a cell beginning with START
' sets sStartDate and the month window (iCalculateForwardMonths, sCalcDate, sScheduleBeginDate,
' aldays) that every later row is measured against, so row 2 must be processed before the data
' rows. Each data row fills samRecord from defaults and columns, then runs pfuntesttextboxes up to
' twice, once before and once after the overrides in columns J through Q. It computes the
' effective rate through modfunFASBBondCalculateRate, parses the five-column monthly groups into
' samRecord(35) and finishes with modfunFASBBondPrincipalReductions. Errors are gathered as text
' and reported through sRTB2 and iAmImportErrorCount.
Partial Public Class FormVALREREL40Omnibus
    Inherits MasterForm

    ''' <summary>
    ''' Returns True only when the row produced a packed record with no error text. The START row,
    ''' rows read before a start date is known, rows with fewer than four cells and rows with a
    ''' blank column C all return False without reporting an error. Because samRecord and many
    ''' form-level fields are shared, rows must be fed in order and one at a time.
    ''' </summary>
    Private Function pfunIsSamRecordOkayForBonds( _
            ByVal idorow As Integer, _
            ByVal sRow As String) As Boolean
        ' On Entry:
        ' idorow                  Row in Spreadsheet

        ' On Exit:
        ' Return value
        '   true   All data is good
        '   false  there is an error in data

        Dim bokay As Boolean = False
        Dim bNeedDoing As Boolean = False
        Dim sbigerrormsg As String = ""
        Dim idat As Integer = 0
        Dim iHasDelayPayments As Integer = 0
        ' imax sizes asdet to indices 0 through 16, that is columns A through Q; cells past Q are
        ' read from asplit directly.
        Dim imax As Integer = 16
        Dim blastmonth As Boolean = False
        Dim bImportedRate As Boolean = False
        Dim bEffectiveJustNowStarted As Boolean = False

        Try
            ' Split with a limit of -1 keeps every field, including empty trailing ones, so column
            ' positions stay fixed.
            Dim asplit() As String = Split(sRow, cmChar, -1, CompareMethod.Text)
            Dim asdet() As String
            ' Start-date detection runs only for spreadsheet row 2 and only while no start has
            ' been set, so a START cell found later is treated as ordinary data.
            If sStartDate = "" AndAlso idorow = 2 Then
                Try
                    ' A START cell must be longer than 11 characters. The text after START holds
                    ' the month, and anything beyond the first seven characters of that trimmed
                    ' text is kept in sExtraCellA2.
                    If Len(asplit(0)) > 11 Then
                        If UCase(asplit(0).Substring(0, 5)) = "START" Then
                            sExtraCellA2 = ""
                            Dim sSM As String = Trim(asplit(0).Substring(5))
                            If Len(sSM) > 7 Then
                                sExtraCellA2 = sSM.Substring(7)
                                ' When extra text was found, the month text is re-read as the
                                ' seven raw characters after START, without trimming.
                                sSM = asplit(0).Substring(5, 7)
                            End If
                            sSM = modFunGetNumericMonth(sSM)
                            Try
                                ' The implicit conversion throws if modFunGetNumericMonth did not
                                ' yield a number. The inner Catch then clears sStartDate, so the
                                ' row is not treated as a start row.
                                Dim imth As Integer = sSM
                                If imth > 0 And imth < 13 Then
                                    Dim smonth As String = Format(imth, "00")
                                    ' The year is taken from characters 8 through 11 of the
                                    ' original cell and must fall between 1902 and 2198.
                                    imth = asplit(0).Substring(8, 4)
                                    If imth > 1901 And imth < 2199 Then
                                        ' sStartDate is always the first of the month in
                                        ' MM/01/YYYY form. sStartDateShort is the alpha month
                                        ' followed by the four-digit year taken from position 6
                                        ' onward.
                                        sStartDate = smonth + "/01/" + Format(imth, "####")
                                        sStartDateShort = modFunGetAlphaMonth(sStartDate) + _
                                            sStartDate.Substring(6)
                                        Dim dsd As Date = modGetDate(sStartDate, True)
                                        ' sMonthPriorToStart is the base from which month offsets
                                        ' are counted, so adding n months to it gives the nth
                                        ' month of the schedule.
                                        sMonthPriorToStart = ChangeDateToMDY(modAddTime( _
                                            dsd, -1, 1))
                                        ' A calculation date earlier than the start month is moved
                                        ' to the 28th of the start month. The date picker and the
                                        ' fourth ListView column header are updated to match.
                                        If modDateYYMM(sCalcDate) < modDateYYMM(sStartDate) Then
                                            bCalendarMonthWasResetToStartMonth = True
                                            sCalcDate = smonth + "/28/" + sStartDate.Substring(6)
                                            sWasDate = sCalcDate
                                            DP1.Value = modGetDate(sCalcDate, True)
                                            ListView1.Columns(3).Text = modfunGetAlphaMonthTick(sCalcDate)
                                        End If
                                        Dim dprior As Date = modGetDate(sCalcDate, True)
                                        Dim ssdnext As String = ChangeDateToMDY(
                                            (modAddTime(dprior, 1, 1)))
                                        ' Keeps the MM/ and /YYYY parts of the following month and
                                        ' forces the day to 01. For example, 03/28/2020 plus one
                                        ' month is 04/28/2020, which becomes 04/01/2020.
                                        sNextMonthFirstofMonth = ssdnext.Substring(0, 3) + "01" + ssdnext.Substring(5)
                                        iMonthsToCheckForNewValues = 0
                                        dsd = modGetDate(sMonthPriorToStart, True)
                                        iCalculateForwardMonths = 0
                                        ' Counts months from the start month through the
                                        ' calculation month inclusive. With start 01/01/2020 and
                                        ' calculation date 03/28/2020 the base is 12/01/2019, the
                                        ' match comes at idat 3, and iCalculateForwardMonths is 3.
                                        ' If no match is found within 999 steps, the count ends at
                                        ' 999.
                                        For idat = 1 To 999
                                            iCalculateForwardMonths += 1
                                            If modDateYYMM(ChangeDateToMDY(
                                                modAddTime(dsd, idat, 1))) = modDateYYMM(sCalcDate) Then
                                                Exit For
                                            End If
                                        Next
                                        iMonthsToCheckForNewValues = iCalculateForwardMonths
                                        ' For pasted data the window is capped at 12 months. The
                                        ' calculation date becomes the 28th of the base plus 12
                                        ' months, which is the 12th schedule month, and the
                                        ' picker, the header and the next-month date are
                                        ' recomputed.
                                        If iMonthsToCheckForNewValues > 12 AndAlso bTheyPasted Then
                                            iMonthsToCheckForNewValues = 12
                                            iCalculateForwardMonths = 12
                                            bCalendarMonthWasResetToFinalMonth = True
                                            dsd = modGetDate(sMonthPriorToStart, True)
                                            sWasDate = ChangeDateToMDY(modAddTime(dsd, 12, 1))
                                            sCalcDate = sWasDate.Substring(0, 2) + "/28/" + sWasDate.Substring(6)
                                            sWasDate = sCalcDate
                                            DP1.Value = modGetDate(sCalcDate, True)
                                            ListView1.Columns(3).Text = modfunGetAlphaMonthTick(sCalcDate)
                                            Dim dprior2 As Date = modGetDate(sWasDate, True)
                                            Dim ssdnext2 As String = ChangeDateToMDY(modAddTime(dprior2, 1, 1))
                                            sNextMonthFirstofMonth = ssdnext2.Substring(0, 3) + "01" + ssdnext2.Substring(5)
                                        End If
                                        dsd = modGetDate(sMonthPriorToStart, True)
                                        ' sScheduleBeginDate is the month after the window. For
                                        ' example, base 12/01/2019 plus 3 + 1 months gives
                                        ' 04/01/2020.
                                        sScheduleBeginDate = ChangeDateToMDY(
                                            modAddTime(dsd, iCalculateForwardMonths + 1, 1))
                                        aldays = New ArrayList
                                        ' aldays is built from the start date and the window
                                        ' length, and is later passed to
                                        ' modfunFASBBondPrincipalReductions for each data row.
                                        aldays = modfunFASBBondCreateALdays(sStartDate, iCalculateForwardMonths)
                                        psubSetOutRowColumns()
                                        ' The START row itself is not a bond record, so it returns
                                        ' False here. This exits before the reporting block, so
                                        ' nothing is logged or counted.
                                        Return False
                                    End If
                                End If
                            Catch : sStartDate = ""
                            End Try
                        End If
                    End If
                Catch
                    ' Any exception while parsing the START cell leaves no start date. Row 2 then
                    ' falls through to the checks below and is skipped.
                    sStartDate = ""
                End Try
            End If
            If Trim(sStartDate) <> "" Then
                ' Every row read after the start is known is queued here before validation. On
                ' success the entry is replaced by the rewritten row at the end; otherwise the
                ' original text stays.
                alExcelNextMonthOut.Add(sRow)
            End If
            ' Exit Try jumps to the reporting block with no error text, so these rows return False
            ' silently.
            If Trim(sStartDate) = "" Then Exit Try
            If UBound(asplit) < 3 Then Exit Try
            If Trim(asplit(2)) = "" Then Exit Try
            If Trim(sRow.Replace(cmChar, "")) = "" Then
            End If
            ' asdet holds trimmed copies of columns A through Q with percent signs removed. Cells
            ' missing from a short row stay Nothing, which compares equal to an empty string in
            ' the checks below.
            ReDim asdet(imax)
            For idat = 0 To UBound(asplit)
                If idat > UBound(asdet) Then Exit For
                asdet(idat) = Trim(asplit(idat).Replace("%", ""))
            Next
            ' Column A labels the record; a blank label falls back to "Row n".
            If Trim(asdet(0)) = "" Then
                samRecord(30) = "Row " & idorow
            Else
                samRecord(30) = Trim(asdet(0))
            End If
            samRecord(12) = idorow
            Dim decOriginalPrincipalAmt As Double = 0
            Dim decNewPrincipalAmt As Double = 0
            ' samRecord is shared across rows, so each field this method relies on is reset to its
            ' default before the row's values are applied.
            samRecord(1) = "0.00000"
            samRecord(2) = "0.00"
            samRecord(6) = "N"
            samRecord(16) = "0.00000"
            samRecord(15) = "0.00000"
            samRecord(18) = ""
            samRecord(19) = ""
            samRecord(4) = "0.00"
            samRecord(5) = "0.00"
            samRecord(9) = "None"
            samRecord(10) = "None"
            samRecord(13) = ""
            samRecord(18) = "Pasted"
            samRecord(20) = "12"
            samRecord(21) = "360"
            samRecord(23) = ""
            samRecord(24) = "0.00"
            samRecord(25) = "0.00"
            samRecord(26) = "0.00"
            samRecord(27) = "0.00"
            samRecord(28) = "0.00"
            samRecord(29) = "0.00"
            samRecord(31) = "0.00"
            samRecord(32) = ""
            samRecord(33) = "0.00000"
            samRecord(34) = "0.00"
            samRecord(35) = ""
            samRecord(36) = ""
            samRecord(37) = "0.00"
            samRecord(38) = "0.00"
            samRecord(39) = ""
            samRecord(40) = ""
            samRecord(41) = "0.00000"
            samRecord(42) = "0.00"
            samRecord(43) = ""
            samRecord(44) = ""
            samRecord(45) = "0.00000"
            samRecord(46) = "0.00000"
            samRecord(47) = "0.00"
            samRecord(48) = "0.00"
            samRecord(49) = "0.00"
            samRecord(50) = "0.00"
            samRecord(51) = "0.00"
            samRecord(52) = "0.00"
            samRecord(53) = "0.00"
            samRecord(54) = "0.00"
            samRecord(55) = "0.00"
            samRecord(56) = "0.00"
            samRecord(57) = ""
            ' The box strings take principal, purchase date, maturity date, note rate and purchase
            ' price from columns B through F before pfuntesttextboxes is called.
            sPrincipalBox = ""
            sNoteRateBox = ""
            sPurchaseDateBox = ""
            sMatDateBox = ""
            sPurchasePricebox = ""
            sPrincipalBox = Trim(asdet(1))
            sPurchaseDateBox = asdet(2)
            sMatDateBox = asdet(3)
            sNoteRateBox = Trim(asdet(4).Replace("%", ""))
            sPurchasePricebox = Trim(asdet(5).Replace("%", ""))
            Dim ddaycount As Double = 0
            ' Column G gives the day-count basis. A numeric zero becomes 360, while present text
            ' that does not convert, including a blank cell, becomes 1 and so fails the check
            ' below. Only 360, 361, 365 and 366 are accepted.
            Try
                ddaycount = asdet(6)
                If ddaycount = 0 Then ddaycount = 360
            Catch
                ddaycount = 1
            End Try
            Select Case ddaycount
                Case 360, 365, 366, 361
                    samRecord(21) = Format(ddaycount, "#0")
                Case Else
                    sbigerrormsg &= "Invalid " & sOutRow1(6) & ":" & asdet(6) & smFeed
            End Select
            ' The returned text is appended to the error message; an empty result means the first
            ' check passed.
            sbigerrormsg &= pfuntesttextboxes(True, True)
            Dim decPaydown As Double = -9882
            Dim sNewRow As String = ""
            Dim ido As Integer = 0
            Dim dmoval As Double = 0
            If sbigerrormsg = "" Then
                ' modfunFASBBondCalculateRate signals failure with a value below -9999.
                dEIR = modfunFASBBondCalculateRate()
                If dEIR < -9999 Then
                    sbigerrormsg &= "IRR Effective Interest Rate could not be calculated using column B " & sOutRow1(2) & "." & smFeed
                Else
                    samRecord(16) = Format(dEIR, "#0.00000")
                End If
                Dim sdesc As String = ""
                If sbigerrormsg = "" Then
                    ' Values from the first pass are snapshotted into fields 42 through 49 before
                    ' the overrides in columns J onward replace the inputs. Later steps compare
                    ' against these snapshots.
                    decOriginalPrincipalAmt = samRecord(2)
                    decNewPrincipalAmt = samRecord(29)
                    samRecord(42) = samRecord(2)
                    samRecord(43) = samRecord(3)
                    samRecord(44) = samRecord(22)
                    samRecord(45) = samRecord(1)
                    samRecord(46) = samRecord(16)
                    samRecord(47) = samRecord(27)
                    samRecord(48) = samRecord(8)
                    samRecord(49) = samRecord(29)
                    ' Columns J, K and L override principal, maturity date and note rate; a blank
                    ' cell keeps the value from the first pass.
                    If asdet(9) = "" Then
                        sPrincipalBox = samRecord(2)
                    Else
                        sPrincipalBox = Trim(asdet(9))
                    End If
                    If asdet(10) = "" Then
                        sMatDateBox = samRecord(22)
                    Else
                        sMatDateBox = Trim(asdet(10))
                    End If
                    If asdet(11) = "" Then
                        sNoteRateBox = samRecord(1)
                    Else
                        sNoteRateBox = Trim(asdet(11).Replace("%", ""))
                    End If
                    iHasDelayPayments = 0
                    ' Column BZ is read only when the row reaches that far. A whole number from 1
                    ' through 11 moves the purchase date in samRecord(3) to that many months after
                    ' the start; for example, start 01/01/2020 with 3 gives 04/01/2020.
                    If UBound(asplit) >= 77 Then
                        If Trim(asplit(77)) <> "" Then
                            Try
                                iHasDelayPayments = CInt(asplit(77))
                                ' Values above 11, negative values and text that does not convert
                                ' to an integer are reported and then treated as 0. A zero leaves
                                ' the purchase date unchanged.
                                If iHasDelayPayments > 11 Then
                                    iHasDelayPayments = -1
                                ElseIf iHasDelayPayments > 0 Then
                                    samRecord(3) = ChangeDateToMDY(modAddTime( _
                                        modGetDate(sStartDate, True), iHasDelayPayments, 1))
                                End If
                            Catch : iHasDelayPayments = -1
                            End Try
                        End If
                        ' These messages collect in sdesc rather than sbigerrormsg. Any text there
                        ' stops the second validation pass, and it is added to the error text only
                        ' at the end of this branch.
                        If iHasDelayPayments < 0 Then
                            sdesc &= "Invalid " & sOutRow1(77) & " in column BZ: " & asplit(77) & _
                                "  (if not blank, must be 1 through 11)" & smFeed
                            iHasDelayPayments = 0
                        ElseIf iHasDelayPayments > 0 AndAlso asdet(12) = "" Then
                            sdesc &= "When " & sOutRow1(77) & " column BZ contains a value, column M must contain a conversion Carrying balance." & smFeed
                        End If
                    End If
                    ' The purchase-date box takes samRecord(3), which already reflects any delay
                    ' from column BZ.
                    sPurchaseDateBox = samRecord(3)
                    bImportedRate = False
                    bEffectiveJustNowStarted = False
                    ' Column N supplies an imported effective rate; when it is blank, the rate
                    ' just calculated is kept. A nonzero imported rate with column J blank marks
                    ' the schedule as just started.
                    If Trim(asdet(13)) = "" Then
                        decPaydown = samRecord(16)
                    Else
                        Try
                            decPaydown = asdet(13)
                            If decPaydown <> 0 Then
                                bImportedRate = True
                                If Trim(asdet(9)) = "" Then bEffectiveJustNowStarted = True
                            End If
                        Catch
                            sdesc &= "Invalid " & sOutRow1(13) & " in column N: " & asdet(13) & smFeed
                            decPaydown = 0
                        End Try
                    End If
                    ' The chosen rate is stored in both field 41 and field 16 with five decimals.
                    samRecord(41) = Format(decPaydown, "#0.00000")
                    samRecord(16) = samRecord(41)
                    ' With columns N through Q all blank, the row is treated as just started
                    ' unless the balance change checked below is nonzero. This flag later selects
                    ' the payment-stream branch.
                    If asdet(13) = "" And asdet(14) = "" And asdet(15) = "" And asdet(16) = "" Then
                        bEffectiveJustNowStarted = True
                    End If
                    ' Columns O, P and Q are read in turn as amounts; a cell that does not convert
                    ' is reported and counted as zero. The values land in fields 50/52, 51/53 and
                    ' 54/55.
                    ido = 14
                    dmoval = 0
                    If Trim(asdet(ido)) <> "" Then
                        Try
                            dmoval = asdet(ido)
                        Catch
                            sdesc &= "Invalid " & sOutRow1(ido) & _
                                " column " & modfunGetSSColumn(ido) & ": " & asdet(ido) & smFeed
                            dmoval = 0
                        End Try
                    End If
                    samRecord(50) = Format(dmoval, "#,##0.00")
                    samRecord(52) = samRecord(50)
                    ido += 1
                    dmoval = 0
                    If Trim(asdet(ido)) <> "" Then
                        Try
                            dmoval = asdet(ido)
                        Catch
                            sdesc &= "Invalid " & sOutRow1(ido) & _
                                " column " & modfunGetSSColumn(ido) & ": " & asdet(ido) & smFeed
                            dmoval = 0
                        End Try
                    End If
                    samRecord(51) = Format(dmoval, "#,##0.00")
                    samRecord(53) = samRecord(51)
                    ido += 1
                    dmoval = 0
                    If Trim(asdet(ido)) <> "" Then
                        Try
                            dmoval = asdet(ido)
                        Catch
                            sdesc &= "Invalid " & sOutRow1(ido) & _
                                " column " & modfunGetSSColumn(ido) & ": " & asdet(ido) & smFeed
                            dmoval = 0
                        End Try
                    End If
                    samRecord(54) = Format(dmoval, "#,##0.00")
                    samRecord(55) = samRecord(54)
                    ' The column Q amount is also subtracted from samRecord(27). For example,
                    ' 5,000.00 minus 1,200.00 leaves 3,800.00.
                    samRecord(27) = Format(CDbl(samRecord(27)) - dmoval, "#,##0.00")
                    ' When column J sets the principal to zero and column M is blank, the carrying
                    ' balance defaults to 0.00. A principal that does not convert is ignored here.
                    If Trim(asdet(9)) <> "" Then
                        Try
                            If CDbl(sPrincipalBox) = 0 AndAlso _
                                    Trim(asdet(12)) = "" Then
                                asdet(12) = "0.00"
                            End If
                        Catch
                        End Try
                    End If
                    ' Column M gives the carrying balance; when it is blank, samRecord(29) from
                    ' the first pass is used.
                    If asdet(12) = "" Then
                        samRecord(34) = samRecord(29)
                    Else
                        samRecord(34) = Trim(asdet(12).Replace("%", ""))
                    End If
                    sPurchasePricebox = samRecord(34)

                    If sdesc = "" Then
                        ' The second pass uses the override boxes and runs only when none of the
                        ' override columns produced an error.
                        sbigerrormsg &= pfuntesttextboxes(False, False)
                        If sbigerrormsg = "" Then
                            ' After the second pass, fields 31 through 34 hold the converted
                            ' principal, maturity, rate and carrying balance.
                            samRecord(31) = samRecord(2)
                            samRecord(32) = samRecord(22)
                            samRecord(33) = samRecord(1)
                            samRecord(34) = samRecord(29)
                            ' A new principal in column J with no carrying balance in column M is
                            ' an error unless that principal equals the first-pass snapshot.
                            If Trim(asdet(9)) <> "" AndAlso Trim(asdet(12)) = "" Then
                                If samRecord(31) <> samRecord(42) Then
                                    sbigerrormsg &= "When " & sOutRow1(9) & " column J contains a balance, Carrying Balance in column M must also contain a balance." & smFeed
                                End If
                            End If
                            modfunFASBTestIfPDswitched(CDbl(samRecord(2)), CDbl(samRecord(29)), 0, idorow, False)
                            ' The differences between first-pass and converted amounts are kept in
                            ' fields 37 and 38, with 38 made positive. A snapshot balance of
                            ' 1,000.00 and a converted balance of 800.00 give 200.00.
                            decOriginalPrincipalAmt -= CDbl(samRecord(31))
                            decNewPrincipalAmt -= CDbl(samRecord(34))
                            If decNewPrincipalAmt < 0 Then decNewPrincipalAmt *= -1
                            samRecord(37) = Format(decOriginalPrincipalAmt, "#,##0.00")
                            samRecord(38) = Format(decNewPrincipalAmt, "#,##0.00")
                            ' A nonzero balance change means the schedule is not just starting, so
                            ' the rate-recalculation branch is used later.
                            If decNewPrincipalAmt <> 0 Then bEffectiveJustNowStarted = False
                        End If
                    Else
                        sbigerrormsg &= sdesc
                    End If
                End If
            End If
            samRecord(35) = ""
            ' dCarryBalance starts at the converted principal in field 31 and is reduced by each
            ' monthly paydown below.
            Dim dCarryBalance As Double = samRecord(31)
            ' The record is handled as in its last month when its maturity month precedes the
            ' start month or when no principal is being carried.
            If modDateYYMM(samRecord(22)) < modDateYYMM(sStartDate) Then
                blastmonth = True
            End If
            If dCarryBalance = 0 Then
                blastmonth = True
            End If

            Dim bNoERR As Boolean = True
            If bNoERR Then
                Dim dt As String = sStartDate
                ' Each schedule month reads five cells starting at column R (index 17): rate,
                ' date, amount, days and paydown. Month n therefore starts at index 12 + 5n. The
                ' loop stops at the first month that adds error text.
                If iMonthsToCheckForNewValues > 0 Then
                    ido = 16
                    For idat = 1 To iMonthsToCheckForNewValues
                        If sbigerrormsg <> "" Then Exit For
                        Dim asaccum(4) As String
                        asaccum(0) = "0"
                        asaccum(1) = ""
                        asaccum(2) = "0"
                        asaccum(3) = "1"
                        asaccum(4) = "0"
                        ido += 1
                        ' A month is parsed only if all five of its cells exist; otherwise it gets
                        ' the default group 0, blank, 0, 1, 0.
                        If UBound(asplit) >= (ido + 4) Then
                            Dim sasplit As String = asplit(ido)
                            sasplit = sasplit.Replace("%", "")
                            sasplit = sasplit.Replace("$", "")
                            If Trim(sasplit) <> "" Then
                                ' The literal text 0.00000 is stored unchanged. Any other zero is
                                ' stored as "0", and other rates are stored with five decimals.
                                If sasplit = "0.00000" Then
                                    asaccum(0) = sasplit
                                    dmoval = sasplit
                                Else
                                    Try
                                        dmoval = sasplit
                                        If dmoval = 0 Then asaccum(0) = "0" Else asaccum(0) = Format(dmoval, "#0.00000")
                                    Catch
                                        sbigerrormsg &= "Invalid " & sOutRow1(ido) & " column " & _
                                            modfunGetSSColumn(ido + 1) & ": " & asplit(ido) & smFeed
                                        dmoval = 0
                                    End Try
                                End If
                            Else
                                asaccum(0) = "0"
                            End If
                            ido += 1
                            sasplit = asplit(ido)
                            sasplit = sasplit.Replace("%", "")
                            sasplit = sasplit.Replace("$", "")
                            If Trim(sasplit) <> "" Then
                                Try
                                    imError = 0
                                    ' ModDataTestImportDate reports a bad date through imError, so
                                    ' the flag is cleared before the call and checked after it.
                                    asaccum(1) = ModDataTestImportDate( _
                                            sasplit)
                                    If imError <> 0 Then
                                        sbigerrormsg &= "Invalid " & sOutRow1(ido) & " column " & _
                                            modfunGetSSColumn(ido + 1) & ": " & asplit(ido) & smFeed
                                        dmoval = 0
                                        asaccum(1) = ""
                                    Else
                                        asaccum(1) = ChangeToMDY(asaccum(1))
                                        ' The date must not fall before the start month, must not
                                        ' be in an earlier year than the purchase date, and must
                                        ' not fall before this group's own month (start plus idat
                                        ' - 1). With start 01/01/2020, the third group rejects a
                                        ' date in February 2020.
                                        If modDateYYMM(asaccum(1)) < modDateYYMM(dt) Then
                                            sbigerrormsg &= sOutRow1(ido) & " column " & _
                                                modfunGetSSColumn(ido + 1) & ": " & asplit(ido) & _
                                                " can not be earlier than Start month " & sStartDateShort & "." & smFeed
                                            dmoval = 0
                                            asaccum(1) = ""
                                        ElseIf modDateYYYY(asaccum(1)) < modDateYYYY(samRecord(3)) Then
                                            If iHasDelayPayments = 0 Then
                                                sbigerrormsg &= sOutRow1(ido) & " column " & _
                                                    modfunGetSSColumn(ido + 1) & ": " & asplit(ido) & _
                                                    " can not be earlier than column B " & sOutRow1(2) & " " & _
                                                    asdet(2) & "." & smFeed
                                            Else
                                                sbigerrormsg &= sOutRow1(ido) & " column " & _
                                                    modfunGetSSColumn(ido + 1) & ": " & asplit(ido) & _
                                                    " can not be earlier than Delay Start from column BZ " & _
                                                    ShowAnyDate(samRecord(3)) & "." & smFeed
                                            End If
                                            dmoval = 0
                                            asaccum(1) = ""
                                        Else
                                            Dim dbaseline As Date = modGetDate(sStartDate, True)
                                            Dim ddatumtest As Date = modGetDate(asaccum(1), True)
                                            Dim sbaseline As String = ChangeDateToMDY(modAddTime(dbaseline, idat - 1, 1))
                                            If modDateYYMM(asaccum(1)) < modDateYYMM(sbaseline) Then
                                                sbigerrormsg &= sOutRow1(ido) & " column " & _
                                                    modfunGetSSColumn(ido + 1) & ": " & asplit(ido) & _
                                                    " can not be earlier than group month for " & _
                                                    modFunGetAlphaFullMonth(sbaseline) & "." & smFeed
                                            End If
                                        End If
                                    End If
                                    imError = 0
                                Catch ex As Exception

                                End Try
                            Else
                                asaccum(1) = ""
                            End If
                            ido += 1
                            sasplit = asplit(ido)
                            sasplit = sasplit.Replace("%", "")
                            sasplit = sasplit.Replace("$", "")
                            If Trim(sasplit) <> "" Then
                                Try
                                    dmoval = sasplit
                                    asaccum(2) = Format(dmoval, "#,##0.00")
                                Catch
                                    sbigerrormsg &= "Invalid " & _
                                        modfunGetSSColumn(ido + 1) & ": " & asplit(ido) & smFeed
                                    dmoval = 0
                                End Try
                            Else
                                asaccum(2) = "0"
                            End If
                            ido += 1
                            sasplit = asplit(ido)
                            sasplit = sasplit.Replace("%", "")
                            sasplit = sasplit.Replace("$", "")
                            ' The day count accepts values up to 31. A blank cell or any value
                            ' below 2 becomes 1, and values above 31 are reported.
                            If Trim(sasplit) <> "" Then
                                Dim iDays As Integer = 0
                                Try
                                    iDays = sasplit
                                    If iDays < 2 Then iDays = 1
                                    If iDays < 0 Or iDays > 31 Then
                                        If iDays < 0 Then
                                            sbigerrormsg &= "Negative"
                                        Else
                                            sbigerrormsg &= "Too many"
                                        End If
                                        sbigerrormsg &= " days " & sOutRow1(ido) & " column " & modfunGetSSColumn(ido + 1) & ": " & asplit(ido) & smFeed
                                    Else
                                        asaccum(3) = iDays
                                    End If
                                Catch
                                    sbigerrormsg &= "Invalid " & sOutRow1(ido) & " column " & modfunGetSSColumn(ido + 1) & ": " & asplit(ido) & smFeed
                                End Try
                            Else
                                asaccum(3) = "1"
                            End If
                            ido += 1
                            sasplit = asplit(ido)
                            sasplit = sasplit.Replace("%", "")
                            sasplit = sasplit.Replace("$", "")
                            If Trim(sasplit) <> "" Then
                                Try
                                    dmoval = sasplit
                                    ' When bmOmnibusPaydownsAreBalances is set, the cell holds the
                                    ' remaining balance, and the paydown is its difference from
                                    ' the running balance. A running balance of 1,000.00 and an
                                    ' entry of 700.00 give a paydown of 300.00 and leave 700.00
                                    ' for the next month.
                                    If bmOmnibusPaydownsAreBalances Then
                                        If dmoval < 0 Then
                                            sbigerrormsg &= "Invalid " & sOutRow1(ido) & " column " & modfunGetSSColumn(ido + 1) & ": " & asplit(ido) & _
                                                "  Balance can not be less than zero." & smFeed
                                        Else
                                            dmoval = dCarryBalance - dmoval
                                        End If
                                    End If
                                    asaccum(4) = Format(dmoval, "#,##0.00")
                                    dCarryBalance -= dmoval
                                Catch
                                    sbigerrormsg &= "Invalid " & sOutRow1(ido) & _
                                    " column " & modfunGetSSColumn(ido + 1) & ": " & asplit(ido) & smFeed
                                    dmoval = 0
                                End Try
                            Else
                                asaccum(4) = "0"
                            End If
                        Else
                            asaccum(0) = "0"
                            asaccum(1) = ""
                            asaccum(2) = "0"
                            asaccum(3) = "1"
                            asaccum(4) = "0"
                        End If
                        ' Each month appends rate\date\amount\days\paydown followed by smDot to
                        ' samRecord(35), so the groups follow schedule order.
                        samRecord(35) &= Join(asaccum, "\") & smDot
                    Next
                    ' If fewer months were checked than the window holds, the rest are padded with
                    ' default groups, giving one group per forward month.
                    If iMonthsToCheckForNewValues < iCalculateForwardMonths Then
                        For idat = iMonthsToCheckForNewValues + 1 To iCalculateForwardMonths
                            samRecord(35) &= "0" & "\" & "" & "\" & "0" & "\" & "1" & "\" & "0" & smDot
                        Next
                    End If
                End If
            Else
                samRecord(24) = "0.00"
                samRecord(25) = samRecord(48)
                samRecord(26) = "0.00"
                samRecord(29) = samRecord(31)
                samRecord(38) = samRecord(48)
                samRecord(34) = samRecord(29)
            End If
            If bNoERR Then
                ' For a record in its last month, the deferral amounts are zeroed and the balances
                ' are taken from the first-pass snapshot and the converted principal.
                If blastmonth Then
                    samRecord(24) = "0.00"
                    samRecord(25) = samRecord(48)
                    samRecord(26) = "0.00"
                    samRecord(29) = samRecord(31)
                    samRecord(38) = samRecord(48)
                    samRecord(34) = samRecord(29)
                End If
            End If
            If sbigerrormsg = "" Then
                If Not blastmonth Then
                    If Not bEffectiveJustNowStarted Then
                        ' Without an imported rate and with a nonzero field 26, the effective rate
                        ' is recalculated from the converted values. Before that, a purchase month
                        ' earlier than the start month is moved to the start when field 38 is
                        ' nonzero.
                        If Not bImportedRate AndAlso CDbl(samRecord(26)) <> 0 Then
                            If modDateYYMM(samRecord(3)) < modDateYYMM(sStartDate) Then
                                If CDbl(samRecord(38)) <> 0 Then
                                    samRecord(3) = sStartDate
                                End If
                            End If
                            dEIR = modfunFASBBondCalculateRate()
                            If dEIR < -9999 Then
                                sbigerrormsg &= "EIR Effective Interest Rate could not be calculated using Column J."
                            Else
                                samRecord(16) = Format(dEIR, "#0.00000")
                            End If
                        End If
                    Else
                        ' A schedule that is just starting is marked Calculated and its payment
                        ' stream is built from the month before the start. The third and fifth
                        ' fields of each stream entry are added to fields 50 and 51.
                        Dim aleffective As New ArrayList
                        aleffective = modfunFASBBondPaymentStream(bUseYield, sMonthPriorToStart, "")
                        samRecord(34) = samRecord(29)
                        samRecord(18) = "Calculated"
                        samRecord(38) = samRecord(25)
                        If aleffective.Count > 0 Then
                            Dim asplite() As String
                            For idat = 0 To aleffective.Count - 1
                                asplite = Split(aleffective(idat), cmChar, -1, CompareMethod.Text)
                                samRecord(50) = Format(CDbl(samRecord(50)) + CDbl(asplite(2)), "#,##0.00")
                                samRecord(51) = Format(CDbl(samRecord(51)) + CDbl(asplite(4)), "#,##0.00")
                            Next
                        End If
                    End If
                End If
                ' Field 41 is kept equal to the final rate in field 16.
                samRecord(41) = samRecord(16)
                If sbigerrormsg = "" Then
                    If samRecord(6) = "P" Then
                        samRecord(9) = "MyExpense"
                        samRecord(10) = "MyPrepaid"
                    End If
                    If samRecord(6) = "D" Then
                        samRecord(9) = "MyIncome"
                        samRecord(10) = "MyUnearned"
                    End If
                    If Trim(asdet(7)) <> "" Then
                        samRecord(9) = asdet(7)
                    End If
                    If Trim(asdet(8)) <> "" Then
                        samRecord(10) = asdet(8)
                    End If
                    If Not blastmonth Then
                        ' Field 39 is the schedule begin date when the purchase year is earlier
                        ' than that date's year; otherwise it is the purchase date. A purchase
                        ' month before the start month is then moved to the start.
                        If modDateYYYY(samRecord(3)) < modDateYYYY(sScheduleBeginDate) Then
                            samRecord(39) = sScheduleBeginDate
                        Else
                            samRecord(39) = samRecord(3)
                        End If
                        If modDateYYMM(samRecord(3)) < modDateYYMM(sStartDate) Then
                            samRecord(3) = sStartDate
                        End If
                        ' The text returned by modfunFASBBondPrincipalReductions is appended to
                        ' the errors, so any message from it rejects the row.
                        sbigerrormsg &= modfunFASBBondPrincipalReductions(sStartDate,
                                iCalculateForwardMonths, aldays, idorow)
                    Else
                        samRecord(39) = ""
                        If bNoERR Then
                            sbigerrormsg &= modfunFASBBondPrincipalReductions(sStartDate,
                                iCalculateForwardMonths, aldays, idorow)
                        End If
                    End If
                End If
                ShowMeSam()
                Try
                    ' A negative field 25 is reported; a value that does not convert is ignored.
                    If CDbl(samRecord(25)) < 0 Then sbigerrormsg &= _
                            "Accumulated deferral is going negative.  There is likely a problem with Start Balance conversion values." & smFeed
                Catch ex As Exception

                End Try
                If sbigerrormsg = "" Then
                    ' The record is packed and stored only when no error text exists.
                    almRecords.Add(modPack())
                    bokay = True
                    sNewRow = ""
                    Try
                        ' Columns J through Q are rewritten from the final record so the output
                        ' row carries the converted values. Rates are divided by 100, so 5.25000
                        ' becomes 0.05250.
                        asdet(9) = samRecord(2)
                        asdet(10) = ShowAnyDate(samRecord(22))
                        Dim dSAMoney As Double = samRecord(1)
                        If dSAMoney <> 0 Then dSAMoney /= 100
                        asdet(11) = Format(dSAMoney, "#0.00000")
                        asdet(12) = samRecord(29)
                        dSAMoney = samRecord(16)
                        If dSAMoney <> 0 Then dSAMoney /= 100
                        asdet(13) = Format(dSAMoney, "#0.00000")
                        asdet(14) = samRecord(52)
                        asdet(15) = samRecord(53)
                        asdet(16) = samRecord(55)
                        sNewRow = asplit(0)
                        For idat = 1 To 8
                            If idat > UBound(asplit) Then
                                sNewRow &= cmChar & asdet(idat)
                            Else
                                sNewRow &= cmChar & asplit(idat)
                            End If
                        Next
                        For idat = 9 To 16
                            sNewRow &= cmChar & asdet(idat)
                        Next
                        ' The last entry is the one queued for this row before validation.
                        If alExcelNextMonthOut.Count > 0 Then
                            alExcelNextMonthOut(alExcelNextMonthOut.Count - 1) = sNewRow
                        End If
                    Catch : End Try
                End If
            End If

        Catch ex As Exception
            ' Any unexpected exception becomes error text, so the row is reported instead of
            ' stopping the import.
            sbigerrormsg &= ex.ToString & smFeed
            bokay = False
        End Try

        If bNeedDoing Then qsubDoing(False, "")

        Dim sdisp As String = samRecord(3) & "  -  " & samRecord(22)

        ' Errors are written to sRTB2 in red bold under a row heading, and the import error count
        ' is incremented. Only rows numbered above zero are reported.
        If sbigerrormsg <> "" And idorow > 0 Then
            sRTB2 &= cmRed & cmBold & "ERROR on Row " & idorow & smFeed
            If Trim(TboxCopyRow.Text) = "1" Then
            Else
            End If
            sRTB2 &= sbigerrormsg
            bokay = False
            iAmImportErrorCount += 1
        End If
        Return bokay
    End Function


End Class
