' Builds a one-record schedule report from the shared samRecord fields and opens it in the
' REPORTVIEW form. psubDisplayASchedule first fills a seven-by-seven grid of status values and
' their differences and prints it as a recap table. Unless the record is judged to have no
' schedule, it then prints an activity section from the encoded text in samRecord(40) and a FUTURE
' section from modfunFASBBondPaymentStream, with fiscal-year and grand totals. Each row is staged
' in RD, joined into salPage by modfunListViewJoin, and marked rows rewrite the last MLV entry
' with a digit-and-cmfullRow prefix. The shared page and MLV lists are rebuilt at the start and
' replaced with empty lists at the end.
Partial Public Class FormVALREREL40Omnibus
    Inherits MasterForm

    ''' <summary>
    ''' Reads samRecord, sStartDate, sCalcDate and the saFName and saFType tables. It writes
    ''' samRecord(3) when samRecord(39) falls in the same or a later year-month.
    ''' </summary>
    Private Sub psubDisplayASchedule()
        Dim smCalcDate As String
        Dim bmNoSchedule As Boolean

        ' Clears the report-view totals, sort and page strings before this report fills them.
        bmCancelPBar = False
        smFormReportViewTotals = ""
        smFormReportViewSortStuff = ""
        smFormReportViewSalPageStuff = ""

        ' The activity section is dropped when samRecord(22) is in an earlier year-month than
        ' sStartDate, when samRecord(31) equals samRecord(34), or when samRecord(31) is zero or
        ' negative. A nonblank samRecord(40) overrides all three and keeps the section.
        bmNoSchedule = False
        If Not (modDateYYMM(samRecord(22)) >= modDateYYMM(sStartDate)) Then
            bmNoSchedule = True
        End If

        If samRecord(31) = samRecord(34) Then
            bmNoSchedule = True
        End If
        If samRecord(31) <= 0 Then
            bmNoSchedule = True
        End If


        If bmNoSchedule AndAlso Trim(samRecord(40)) <> "" Then
            bmNoSchedule = False
        End If


        ' New lists for this report. MLVText starts with the name from modfunUSCname and the word
        ' Schedule, each followed by smFeed.
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = modfunUSCname(smUSCchoice) & smFeed
        MLVText = MLVText & "Schedule" & smFeed
        salPage = New ArrayList
        salPage.Add(cmLineOne)
        salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)

        ' Label for the Deferral row and the activity header: D gives Discount, P gives Premium,
        ' and any other code leaves Neither.
        Dim smDType As String = "Neither"

        If samRecord(19) = "D" Then
            smDType = "Discount"
        ElseIf samRecord(19) = "P" Then
            smDType = "Premium"
        End If

        ' sNow is emptied right after it is built, so the recap headings below are added with no
        ' MLV rewrite. sFuture keeps its "3" & cmfullRow prefix for the activity headings.
        Dim sNow As String = "2" & cmfullRow
        sNow = ""
        Dim sFuture As String = "3" & cmfullRow

        ' Prior values per grid row come from samRecord(36) split on backslashes, so that text
        ' needs at least seven parts. When it is blank, current fields are used. The prior-to-end
        ' changes then come out zero for every row except row 3, whose prior is samRecord(54) and
        ' whose end value is samRecord(55).
        Dim sPriorArray() As String

        If Trim(samRecord(36)) <> "" Then
            sPriorArray = Split(samRecord(36), "\", -1, CompareMethod.Text)
        Else
            ReDim sPriorArray(6)
            sPriorArray(0) = samRecord(2)
            sPriorArray(1) = samRecord(26)
            sPriorArray(2) = samRecord(29)
            sPriorArray(3) = samRecord(54)
            sPriorArray(4) = samRecord(22)
            sPriorArray(5) = samRecord(1)
            sPriorArray(6) = samRecord(16)
        End If

        ' Grid indexed by (row, column). Rows 0 to 6 are the seven recap lines, and row 4 holds
        ' only date-comparison flags. Columns 1 to 6 print in report columns C to H. Columns 2, 4
        ' and 6 are status values, while columns 1, 3 and 5 are differences between neighbouring
        ' status columns. Column 0 only feeds column 1, and report column B shows the raw field
        ' instead.
        Dim dAmts(6, 6) As Double

        dAmts(0, 0) = samRecord(42)
        dAmts(1, 0) = samRecord(48)
        dAmts(2, 0) = samRecord(49)
        dAmts(3, 0) = 0
        dAmts(4, 0) = 0
        dAmts(5, 0) = samRecord(45)
        dAmts(6, 0) = samRecord(46)

        dAmts(0, 6) = samRecord(2)
        dAmts(1, 6) = samRecord(26)
        dAmts(2, 6) = samRecord(29)
        dAmts(3, 6) = samRecord(55)
        dAmts(4, 6) = 0
        dAmts(5, 6) = samRecord(1)
        dAmts(6, 6) = samRecord(16)

        dAmts(0, 4) = sPriorArray(0)
        dAmts(1, 4) = sPriorArray(1)
        dAmts(2, 4) = sPriorArray(2)
        dAmts(3, 4) = sPriorArray(3)
        dAmts(5, 4) = sPriorArray(5)
        dAmts(6, 4) = sPriorArray(6)

        ' Row 1 of the start column is the absolute gap between samRecord(31) and samRecord(34).
        ' Both 1000 against 1250 and 1250 against 1000 give 250.
        dAmts(0, 2) = samRecord(31)
        dAmts(2, 2) = samRecord(34)
        dAmts(1, 2) = dAmts(0, 2) - dAmts(2, 2)
        If dAmts(1, 2) < 0 Then dAmts(1, 2) *= -1

        dAmts(3, 2) = samRecord(54)
        dAmts(4, 2) = 0
        dAmts(5, 2) = samRecord(33)
        dAmts(6, 2) = samRecord(41)

        ' Column 3 is the end value (column 6) minus the start value (column 2). For example, 5000
        ' and 4200 give 800.
        dAmts(0, 3) = dAmts(0, 6) - dAmts(0, 2)
        dAmts(1, 3) = dAmts(1, 6) - dAmts(1, 2)
        dAmts(2, 3) = dAmts(2, 6) - dAmts(2, 2)
        dAmts(3, 3) = dAmts(3, 6) - dAmts(3, 2)
        dAmts(4, 3) = 0
        ' Row 4 compares years only. It is 1 when samRecord(22) is in a later year than
        ' samRecord(32) and -1 when it is earlier. It is 0 when the years match, even if the
        ' months differ. The recap prints these as Extended, Shortened or a blank.
        If modDateYYYY(samRecord(22)) <> modDateYYYY(samRecord(32)) Then
            If modDateYYYY(samRecord(22)) > modDateYYYY(samRecord(32)) Then
                dAmts(4, 3) = 1
            Else
                dAmts(4, 3) = -1
            End If
        End If
        dAmts(5, 3) = dAmts(5, 6) - dAmts(5, 2)
        dAmts(6, 3) = dAmts(6, 6) - dAmts(6, 2)

        ' Column 1 is the start column minus column 0.
        dAmts(0, 1) = dAmts(0, 2) - dAmts(0, 0)
        dAmts(1, 1) = dAmts(1, 2) - dAmts(1, 0)
        dAmts(2, 1) = dAmts(2, 2) - dAmts(2, 0)
        dAmts(3, 1) = dAmts(3, 2) - dAmts(3, 0)
        dAmts(4, 1) = 0
        ' Same year-only sign rule, comparing samRecord(32) with samRecord(44).
        If modDateYYYY(samRecord(32)) <> modDateYYYY(samRecord(44)) Then
            If modDateYYYY(samRecord(32)) > modDateYYYY(samRecord(44)) Then
                dAmts(4, 1) = 1
            Else
                dAmts(4, 1) = -1
            End If
        End If
        dAmts(5, 1) = dAmts(5, 2) - dAmts(5, 0)
        dAmts(6, 1) = dAmts(6, 2) - dAmts(6, 0)

        ' Any exception here is swallowed. Cells not yet assigned keep the array default of 0,
        ' which prints as a blank change cell.
        Try
            dAmts(0, 5) = dAmts(0, 6) - dAmts(0, 4)
            dAmts(1, 5) = dAmts(1, 6) - dAmts(1, 4)
            dAmts(2, 5) = dAmts(2, 6) - dAmts(2, 4)
            dAmts(3, 5) = dAmts(3, 6) - dAmts(3, 4)
            dAmts(5, 5) = dAmts(5, 6) - dAmts(5, 4)
            dAmts(6, 5) = dAmts(6, 6) - dAmts(6, 4)
            dAmts(4, 5) = 0
            ' A blank prior date leaves the row 4 flag at 0, so its change cell is blank.
            If Trim(sPriorArray(4)) <> "" Then
                If modDateYYYY(sPriorArray(4)) <> modDateYYYY(samRecord(22)) Then
                    If modDateYYYY(samRecord(22)) > modDateYYYY(sPriorArray(4)) Then
                        dAmts(4, 5) = 1
                    Else
                        dAmts(4, 5) = -1
                    End If
                End If
            End If
        Catch
            'Leave it blank
        End Try


        ' The four subtotals collect fiscal-year sums and are zeroed each time a Fiscal Year
        ' Totals line prints. The four unsuffixed totals run over both the schedule rows and the
        ' FUTURE rows and print once at the end. Their names do not follow the columns; the print
        ' lines put each sum back under the column it was summed from.
        Dim dTACCRACCUDsubtotal As Double = 0
        Dim dTCASHTOTsubtotal As Double = 0
        Dim dTACCRACCUDCOUPONRECOGRECsubTotal As Double = 0
        Dim dCASHTOTOTHERsubTotal As Double = 0

        Dim dTACCRACCUD As Double = 0
        Dim dTCASHTOT As Double = 0
        Dim dTACCRACCUDCOUPONRECOGREC As Double = 0
        Dim dCASHTOTOTHERg As Double = 0
        ' Turns True at the first FOR row of samRecord(40) and stays True. Only after that do
        ' schedule rows feed the fiscal-year subtotals.
        Dim bmForADate As Boolean = False

        ' Saved so the printer and landscape flags, which are forced for REPORTVIEW below, can be
        ' put back on both the normal path and the error path.
        Dim bmWASPrinter As Boolean = bmReportPrinter
        Dim bmWASLandscape As Boolean = bmLandscape
        Try

            ' RF and RD have eight slots, one for each report column A to H. RF holds a format
            ' code per column, and RD is refilled for every printed row.
            ReDim RF(7), RD(7)
            RF(0) = "L23"
            RF(1) = "R16"
            RF(2) = "R14"
            RF(3) = "R15"
            RF(4) = "R14"
            RF(5) = "R16"
            RF(6) = "R15"
            RF(7) = "R16"
            Dim sFieldData(7), sRH(7) As String

            ' Formula captions for columns B to H, printed under each activity heading. The D and
            ' H formulas depend on Discount versus Premium, and a later "FEES: G NOW" schedule row
            ' can replace captions 3 and 7.
            sFieldData(0) = " "
            sFieldData(1) = "Interest&Paydowns"
            sFieldData(2) = "PriorF*Rate%"
            If samRecord(19) = "D" Then
                sFieldData(3) = "E-C"
            Else
                sFieldData(3) = "C-E"
            End If
            sFieldData(4) = "PriorH*EIR%"
            sFieldData(5) = "PriorF-Paydowns"
            sFieldData(6) = "PriorG-D"
            'ONLY FOR DISCOUNTS (DO FOR PREMIUMS)
            If samRecord(19) = "D" Then
                sFieldData(7) = "F-G"
            Else
                sFieldData(7) = "F+G"
            End If
            sRH(0) = "A"
            sRH(1) = "B"
            sRH(2) = "C"
            sRH(3) = "D"
            sRH(4) = "E"
            sRH(5) = "F"
            sRH(6) = "G"
            sRH(7) = "H"


            Dim lRow As Integer
            Dim sLineArray(4), sTitle, sHeading(UBound(sLineArray)), scash(UBound(sLineArray)), sAccrual(UBound(sLineArray)) As String
            Dim scashOTHER(UBound(sLineArray)), sTotalAMt(UBound(sLineArray)), slineitem, sOther, sFData() As String
            Dim iFieldLocInTable As Integer = 0


            ' Two title lines follow. The first gives field 30's name and value; the second gives
            ' fields 9 and 10 as name: value pairs. Each line goes to both MLVText and salPage.
            sTitle = saFName(30) & "  " & samRecord(30)
            MLVText = MLVText & sTitle & smFeed
            salPage.Add(sTitle)

            sTitle = saFName(9) & ": " & samRecord(9) & "     " & saFName(10) & ": " & samRecord(10)
            MLVText = MLVText & sTitle & smFeed
            salPage.Add(sTitle)

            Dim sColumnHeaders As String = ""
            Dim sNowHeading, sFutureHeading As String

            ' The header string alternates each column's RF code and letter, all separated by LB.
            For lRow = 0 To UBound(RF)
                If lRow > 0 Then
                    sColumnHeaders = sColumnHeaders & LB
                End If
                sColumnHeaders = sColumnHeaders & RF(lRow) & LB & sRH(lRow)
            Next

            ' Counts the title lines added so far plus the underline marker and the header row
            ' about to be added.
            imTitleLines = salPage.Count + 2
            salPage.Add("<Underline>")

            salPage.Add(sColumnHeaders)
            sColumnHeaders = ""

            ' Rebuilds the same header string for MLVColumns.
            For lRow = 0 To UBound(RF)
                If lRow > 0 Then
                    sColumnHeaders = sColumnHeaders & LB
                End If
                sColumnHeaders = sColumnHeaders & RF(lRow) & LB & sRH(lRow)
            Next
            MLVColumns.Add(sColumnHeaders)

            ' First heading row. Column A names field 30 and the row number in samRecord(12), and
            ' columns B to H pair with the date line that follows.
            RD(0) = "Recap for " & saShortFName(30) & " on Row " & samRecord(12)
            RD(1) = "Status as of"
            RD(2) = "Changes prior"
            RD(3) = "Status as of"
            ' Takes the first three characters of sStartDateShort, so that string must be at least
            ' three characters long.
            RD(4) = "Changes " & sStartDateShort.Substring(0, 3)
            RD(5) = "Status as of"
            RD(6) = "Changes"
            RD(7) = "Status as of"

            salPage.Add(modfunListViewJoin("Y"))
            sNowHeading = ""

            If sNow <> "" Then
                sNowHeading = RD(0)
                RD(0) = sNow & sNowHeading
                MLV(MLV.Count - 1) = Join(RD, cmChar)
            End If

            RD(0) = samRecord(30)
            RD(1) = ShowAnyDate(samRecord(43))
            RD(2) = "to " & sStartDateShort
            RD(3) = "Start " & sStartDateShort
            ' Month name from modFunGetAlphaMonth followed by sCalcDate from its seventh character
            ' on. sStartDate is shortened the same way in the PRIOR TO heading.
            smCalcDate = modFunGetAlphaMonth(sCalcDate) & sCalcDate.Substring(6)
            RD(4) = "thru " & smCalcDate
            RD(5) = "start " & smCalcDate
            RD(6) = "for " & smCalcDate
            RD(7) = "end " & smCalcDate

            salPage.Add(modfunListViewJoin("Y"))
            If sNow <> "" Then
                sNowHeading = RD(0)
                RD(0) = sNow & sNowHeading
                MLV(MLV.Count - 1) = Join(RD, cmChar)
            End If

            ' Resizes the arrays for the seven recap rows. Each array holds the text of one report
            ' column: scash C, sAccrual D, sTotalAMt E, scashOTHER F, sHeading G and sLineArray H.
            ReDim sLineArray(6), sHeading(UBound(sLineArray)), scash(UBound(sLineArray)), sAccrual(UBound(sLineArray))
            ReDim scashOTHER(UBound(sLineArray)), sTotalAMt(UBound(sLineArray))


            For lRow = 0 To UBound(sLineArray)

                slineitem = ""
                sHeading(lRow) = ""
                sOther = ""
                Dim sRounding As String = "#,##0.00"

                ' Row 4 prints dates in the status columns: samRecord(32) at the start,
                ' samRecord(22) at the end and sPriorArray(4) as the prior value. Its change
                ' columns turn the -1, 0 and 1 flags into Shortened, a blank or Extended.
                If lRow = 4 Then
                    sAccrual(lRow) = ShowAnyDate(samRecord(32))
                    sLineArray(lRow) = ShowAnyDate(samRecord(22))
                    scashOTHER(lRow) = ShowAnyDate(sPriorArray(4))

                    If dAmts(lRow, 1) <> 0 Then
                        If dAmts(lRow, 1) < 0 Then
                            scash(lRow) = "Shortened"
                        Else
                            scash(lRow) = "Extended"
                        End If
                    Else
                        scash(lRow) = " "
                    End If

                    If dAmts(lRow, 3) <> 0 Then
                        If dAmts(lRow, 3) < 0 Then
                            sTotalAMt(lRow) = "Shortened"
                        Else
                            sTotalAMt(lRow) = "Extended"
                        End If
                    Else
                        sTotalAMt(lRow) = " "
                    End If

                    If dAmts(lRow, 5) <> 0 Then
                        If dAmts(lRow, 5) < 0 Then
                            sHeading(lRow) = "Shortened"
                        Else
                            sHeading(lRow) = "Extended"
                        End If
                    Else
                        sHeading(lRow) = " "
                    End If
                Else
                    ' Rows 5 and 6 are rates, printed with five decimals and without
                    ' modfunAddBrackets. Other rows use two decimals with separators and pass
                    ' through modfunAddBrackets. A zero change prints as a single space, but
                    ' status columns always print, even at 0.00.
                    If lRow = 5 Or lRow = 6 Then
                        sRounding = "#0.00000"
                    End If
                    If dAmts(lRow, 1) <> 0 Then
                        If lRow = 5 Or lRow = 6 Then
                            scash(lRow) = Format(dAmts(lRow, 1), sRounding)
                        Else
                            scash(lRow) = modfunAddBrackets(Format(dAmts(lRow, 1), sRounding), False)
                        End If
                    Else
                        scash(lRow) = " "
                    End If
                    If lRow = 5 Or lRow = 6 Then
                        sAccrual(lRow) = Format(dAmts(lRow, 2), sRounding)
                    Else
                        sAccrual(lRow) = modfunAddBrackets(Format(dAmts(lRow, 2), sRounding), False)
                    End If
                    If dAmts(lRow, 3) <> 0 Then
                        If lRow = 5 Or lRow = 6 Then
                            sTotalAMt(lRow) = Format(dAmts(lRow, 3), sRounding)
                        Else
                            sTotalAMt(lRow) = modfunAddBrackets(Format(dAmts(lRow, 3), sRounding), False)
                        End If
                    Else
                        sTotalAMt(lRow) = " "
                    End If
                    If lRow = 5 Or lRow = 6 Then
                        scashOTHER(lRow) = Format(dAmts(lRow, 4), sRounding)
                    Else
                        scashOTHER(lRow) = modfunAddBrackets(Format(dAmts(lRow, 4), sRounding), False)
                    End If
                    If dAmts(lRow, 5) <> 0 Then
                        If lRow = 5 Or lRow = 6 Then
                            sHeading(lRow) = Format(dAmts(lRow, 5), sRounding)
                        Else
                            sHeading(lRow) = modfunAddBrackets(Format(dAmts(lRow, 5), sRounding), False)
                        End If
                    Else
                        sHeading(lRow) = " "
                    End If
                    If lRow = 5 Or lRow = 6 Then
                        sLineArray(lRow) = Format(dAmts(lRow, 6), sRounding)
                    Else
                        sLineArray(lRow) = modfunAddBrackets(Format(dAmts(lRow, 6), sRounding), False)
                    End If
                End If
                ' Each case sets the row label and the samRecord index shown in column B. The same
                ' index selects the field type in saFType, and a blank label falls back to that
                ' field's name.
                Select Case lRow
                    Case 0
                        slineitem = saFName(2)
                        iFieldLocInTable = 42
                    Case 1
                        slineitem = "Deferral: " & smDType
                        iFieldLocInTable = 48
                    Case 2
                        slineitem = saFName(29)
                        iFieldLocInTable = 49
                    Case 3
                        slineitem = "New Fees: Income (Expense)"
                        iFieldLocInTable = 55
                    Case 4
                        slineitem = saFName(22)
                        iFieldLocInTable = 44
                    Case 5
                        slineitem = "Coupon/Package Rate%"
                        iFieldLocInTable = 45
                    Case 6
                        slineitem = "Effective Rate EIR%"
                        iFieldLocInTable = 46
                End Select
                If slineitem = "" Then
                    slineitem = saFName(iFieldLocInTable)
                End If
                ' Column B: date-typed fields go through ShowAnyDate, index 55 (the New Fees row)
                ' is left blank, and all other fields print as stored.
                If saFType(iFieldLocInTable) = "D" Then
                    sOther = ShowAnyDate(samRecord(iFieldLocInTable))
                ElseIf iFieldLocInTable <> 55 Then
                    sOther = samRecord(iFieldLocInTable)
                Else
                    sOther = ""
                End If

                RD(0) = slineitem
                RD(1) = sOther
                RD(2) = scash(lRow)
                RD(3) = sAccrual(lRow)
                RD(4) = sTotalAMt(lRow)
                RD(5) = scashOTHER(lRow)
                RD(6) = sHeading(lRow)
                RD(7) = sLineArray(lRow)

                salPage.Add(modfunListViewJoin("Y"))
                ' After the Deferral row, a note is passed to psubBlankLine when samRecord(6)
                ' differs from samRecord(19). It names Discount when samRecord(6) is D and Premium
                ' otherwise.
                If lRow = 1 Then
                    If samRecord(6) <> samRecord(19) Then
                        sTitle = "   " & "End " & modFunGetAlphaMonth(sCalcDate) & " now a "
                        If samRecord(6) = "D" Then
                            sTitle = sTitle & "Discount"
                        Else
                            sTitle = sTitle & "Premium"
                        End If
                        psubBlankLine(sTitle)
                    End If
                End If

            Next


            'LOOP EXCLUSIVELY FOR EITHER PREMIUMS (_PP) OR DISCOUNTS (_DD).
            'THIS LOOP KICKS IN IF THERE IS A LEIOrNEIE DATE.
            If bmNoSchedule = False Then
                ' The activity section prints two heading rows, the column letters and the PRIOR
                ' TO row with the formula captions. It then prints an opening row with
                ' samRecord(42), (48) and (49) in columns F to H.
                psubSkiprows()

                sTitle = ""
                RD(0) = "Activity"
                RD(1) = "Cash or"
                RD(2) = "Interest@"
                RD(3) = smDType
                RD(4) = "Interest@"


                RD(5) = " "
                RD(6) = " "
                RD(7) = " "
                salPage.Add(modfunListViewJoin("Y"))
                ' sFuture always holds "3" plus cmfullRow, so each heading row's last MLV entry is
                ' rewritten with that prefix.
                If sFuture <> "" Then
                    sFutureHeading = RD(0)
                    RD(0) = "3" & cmfullRow & sFutureHeading
                    MLV(MLV.Count - 1) = Join(RD, cmChar)
                End If
                RD(0) = " "
                RD(1) = "Accrued"
                RD(2) = "Coupon/Package"
                RD(3) = "Recognition"
                RD(4) = "Effective Rate"
                RD(5) = " "
                RD(6) = " "
                RD(7) = " "
                salPage.Add("<UNDERLINE>")
                salPage.Add(modfunListViewJoin("Y"))

                If sFuture <> "" Then
                    sFutureHeading = RD(0)
                    RD(0) = "3" & cmfullRow & sFutureHeading
                    MLV(MLV.Count - 1) = Join(RD, cmChar)
                End If

                psubColumnLetters(sFuture, 1, smDType)

                ' Uses sStartDate's month name in capitals, then the date from its seventh
                ' character on.
                RD(0) = "PRIOR TO " & UCase(modFunGetAlphaMonth(sStartDate)) & ", " & sStartDate.Substring(6)
                RD(1) = sFieldData(1)
                RD(2) = sFieldData(2)
                RD(3) = sFieldData(3)
                RD(4) = sFieldData(4)
                RD(5) = sFieldData(5)
                RD(6) = sFieldData(6)
                RD(7) = sFieldData(7)

                salPage.Add(modfunListViewJoin("Y"))
                If sFuture <> "" Then
                    sFutureHeading = RD(0)
                    RD(0) = sFuture & sFutureHeading
                    MLV(MLV.Count - 1) = Join(RD, cmChar)
                End If

                RD(0) = saFName(3) & " " & ShowAnyDate(samRecord(43))

                RD(1) = " "
                RD(2) = " "
                RD(3) = " "
                RD(4) = " "

                RD(5) = samRecord(42)
                RD(6) = samRecord(48)
                RD(7) = samRecord(49)

                salPage.Add(modfunListViewJoin("Y"))
                Dim sForADate As String = ""
                Dim sForADateVB As String = ""
                ' samRecord(40) holds entries separated by smsquare. Each entry is either BL or a
                ' row whose cells are separated by backslashes.
                If samRecord(40) <> "" Then

                    ' SschedFirstRowLooped marks the first data row after a FOR row.
                    ' sFOR_NEW_BILLS_YYYYMM keeps that first row's four amounts, and
                    ' sFOR_NEW_BILLS_YYYYMMinLOOP keeps the running sum of every row in the block.
                    ' Index 0 of both arrays is never used.
                    Dim SschedFirstRowLooped As Boolean = True

                    Dim sFOR_NEW_BILLS_YYYYMM(4), sFOR_NEW_BILLS_YYYYMMinLOOP(4) As Double

                    Dim sCheckDateFromSchedule As String = ""
                    Dim sArraySchedule() As String = Split(samRecord(40), smsquare, -1, CompareMethod.Text)

                    For lRow = 0 To UBound(sArraySchedule)
                        Dim lRow2 As Integer = 0

                        If Trim(sArraySchedule(lRow)) <> "" Then
                            Try
                                ' A BL entry prints a Totals row for the current FOR block only
                                ' when some column's block sum exceeds the first row's amount. For
                                ' example, rows of 100 and 50 in column B give 150 > 100 and a
                                ' Totals line showing 150, while a one-row block never prints one.
                                ' Both arrays are then zeroed.
                                If UCase(sArraySchedule(lRow)) = "BL" Then
                                    Dim bMOVE As Boolean = False

                                    lRow2 = 1
                                    Do
                                        If sFOR_NEW_BILLS_YYYYMMinLOOP(lRow2) > sFOR_NEW_BILLS_YYYYMM(lRow2) Then
                                            bMOVE = True
                                            Exit Do
                                        End If
                                        lRow2 = lRow2 + 1
                                    Loop While lRow2 <= 4
                                    If bMOVE Then
                                        RD(0) = "Totals for " & sCheckDateFromSchedule
                                        RD(1) = modbrackets(sFOR_NEW_BILLS_YYYYMMinLOOP(1))
                                        RD(2) = modbrackets(sFOR_NEW_BILLS_YYYYMMinLOOP(2))
                                        RD(3) = modbrackets(sFOR_NEW_BILLS_YYYYMMinLOOP(3))
                                        RD(4) = modbrackets(sFOR_NEW_BILLS_YYYYMMinLOOP(4))
                                        RD(5) = " "
                                        RD(6) = " "
                                        RD(7) = " "
                                        salPage.Add(modfunListViewJoin("Y"))

                                        For lRow2 = 1 To 4
                                            sFOR_NEW_BILLS_YYYYMMinLOOP(lRow2) = 0
                                            sFOR_NEW_BILLS_YYYYMM(lRow2) = 0
                                        Next
                                    End If
                                Else
                                    ' Split replaces RD with an array exactly as long as the
                                    ' entry, so a short entry can throw further down. The Catch
                                    ' then skips the rest of that entry.
                                    RD = Split(sArraySchedule(lRow), "\", -1, CompareMethod.Text)

                                    If Len(RD(0)) > 3 Then
                                        ' A FOR row starts a new block. The text after "FOR "
                                        ' becomes the block's date, both block arrays are zeroed,
                                        ' and cells B to H are replaced by the current formula
                                        ' captions.
                                        If RD(0).Substring(0, 3) = "FOR" Then
                                            sCheckDateFromSchedule = RD(0).Substring(4)


                                            sFOR_NEW_BILLS_YYYYMM(1) = 0
                                            sFOR_NEW_BILLS_YYYYMM(2) = 0
                                            sFOR_NEW_BILLS_YYYYMM(3) = 0
                                            sFOR_NEW_BILLS_YYYYMM(4) = 0
                                            sFOR_NEW_BILLS_YYYYMMinLOOP(1) = 0
                                            sFOR_NEW_BILLS_YYYYMMinLOOP(2) = 0
                                            sFOR_NEW_BILLS_YYYYMMinLOOP(3) = 0
                                            sFOR_NEW_BILLS_YYYYMMinLOOP(4) = 0

                                            SschedFirstRowLooped = True
                                            sForADate = sCheckDateFromSchedule
                                            psubSkiprows()
                                            psubColumnLetters(sFuture, 2, smDType)

                                            For lRow2 = 1 To 7
                                                RD(lRow2) = sFieldData(lRow2)
                                            Next
                                        End If
                                    End If

                                    salPage.Add(modfunListViewJoin("Y"))
                                    Dim bmAllowSchedule As Boolean = True

                                    ' FOR rows get the sFuture prefix and are kept out of every
                                    ' sum. They also switch bmForADate on for the rest of the
                                    ' loop.
                                    If sFuture <> "" Then
                                        If Len(RD(0)) > 3 Then
                                            If RD(0).Substring(0, 3) = "FOR" Then
                                                bmForADate = True
                                                bmAllowSchedule = False
                                                sFutureHeading = RD(0)
                                                RD(0) = sFuture & sFutureHeading
                                                MLV(MLV.Count - 1) = Join(RD, cmChar)
                                            End If
                                        End If
                                    End If


                                    ' A data row with text in column B adds columns B to E to the
                                    ' grand totals and the block sums. Text that CDbl rejects
                                    ' counts as 0, so "abc" in column C adds nothing.
                                    If Trim(RD(1)) <> "" Then
                                        If bmAllowSchedule Then
                                            lRow2 = 0
                                            Dim sFOR_NEW_BILLS_YYYYMM_IN(4) As Double
                                            For lRow2 = 1 To 4
                                                Try
                                                    sFOR_NEW_BILLS_YYYYMM_IN(lRow2) = CDbl(RD(lRow2))
                                                Catch
                                                    sFOR_NEW_BILLS_YYYYMM_IN(lRow2) = 0
                                                End Try
                                            Next

                                            dTACCRACCUD = dTACCRACCUD + sFOR_NEW_BILLS_YYYYMM_IN(1)
                                            dTCASHTOT = dTCASHTOT + sFOR_NEW_BILLS_YYYYMM_IN(2)
                                            dTACCRACCUDCOUPONRECOGREC = dTACCRACCUDCOUPONRECOGREC + sFOR_NEW_BILLS_YYYYMM_IN(3)
                                            dCASHTOTOTHERg = dCASHTOTOTHERg + sFOR_NEW_BILLS_YYYYMM_IN(4)

                                            For lRow2 = 1 To 4
                                                sFOR_NEW_BILLS_YYYYMMinLOOP(lRow2) += sFOR_NEW_BILLS_YYYYMM_IN(lRow2)
                                            Next
                                            ' Only the first data row after a FOR row goes into
                                            ' sFOR_NEW_BILLS_YYYYMM, which the BL check compares
                                            ' against.
                                            If SschedFirstRowLooped Then
                                                For lRow2 = 1 To 4
                                                    sFOR_NEW_BILLS_YYYYMM(lRow2) += sFOR_NEW_BILLS_YYYYMM_IN(lRow2)
                                                Next
                                            End If
                                            SschedFirstRowLooped = False

                                            ' Rows before the first FOR row count only in the
                                            ' grand totals, not in the fiscal-year subtotals.
                                            If bmForADate Then
                                                dTACCRACCUDsubtotal = dTACCRACCUDsubtotal + sFOR_NEW_BILLS_YYYYMM_IN(3)
                                                dTCASHTOTsubtotal = dTCASHTOTsubtotal + sFOR_NEW_BILLS_YYYYMM_IN(1)
                                                dTACCRACCUDCOUPONRECOGRECsubTotal = dTACCRACCUDCOUPONRECOGRECsubTotal + sFOR_NEW_BILLS_YYYYMM_IN(2)
                                                dCASHTOTOTHERsubTotal = dCASHTOTOTHERsubTotal + sFOR_NEW_BILLS_YYYYMM_IN(4)
                                            End If
                                        End If
                                    End If

                                    ' A row whose label starts with "FEES: G NOW", in any case,
                                    ' replaces captions D and H for later FOR and FUTURE headings.
                                    If Len(RD(0)) > 11 Then
                                        If UCase(RD(0).Substring(0, 11)) = "FEES: G NOW" Then
                                            sFieldData(3) = RD(3)
                                            sFieldData(7) = RD(7)
                                        End If
                                    End If

                                End If
                            Catch
                                'do nothing
                            End Try

                        End If
                    Next lRow
                    ' sForADate is empty when no FOR row was read, and then no fiscal-year totals print
                    ' here.
                    ' Fiscal-year totals print here only when the last FOR block's month matches
                    ' the closing month from modAddTime(start, 11, 1). Otherwise the subtotals
                    ' carry into the FUTURE section, and its first fiscal-year line covers both.
                    If UCase(Microsoft.VisualBasic.Left(sForADate, 3)) = UCase(modFunGetAlphaMonth(ChangeDateToMDY(modAddTime(modGetDate(sStartDate, True), 11, 1)))) Then
                        Try
                            RD(0) = "     Fiscal Year Totals"
                            RD(1) = Format(dTCASHTOTsubtotal, "#,##0.00")
                            RD(2) = Format(dTACCRACCUDCOUPONRECOGRECsubTotal, "#,##0.00")
                            RD(3) = Format(dTACCRACCUDsubtotal, "#,##0.00")
                            RD(4) = Format(dCASHTOTOTHERsubTotal, "#,##0.00")
                            RD(5) = " "
                            RD(6) = " "
                            RD(7) = " "
                            salPage.Add(modfunListViewJoin("Y"))
                            sForADateVB = RD(0)
                            RD(0) = "1" & cmfullRow & sForADateVB
                            MLV(MLV.Count - 1) = Join(RD, cmChar)
                            dTACCRACCUDCOUPONRECOGRECsubTotal = 0
                            dTACCRACCUDsubtotal = 0
                            dCASHTOTOTHERsubTotal = 0
                            dTCASHTOTsubtotal = 0
                            psubBlankLine("")
                        Catch
                        End Try
                    End If

                End If
                ' Restores RD to eight slots after Split may have resized it.
                ReDim RD(UBound(RF))

                ' The FUTURE section runs only when samRecord(39) is set. samRecord(3) is moved up
                ' to samRecord(39) when it is in the same or an earlier year-month, and that
                ' change stays in samRecord.
                If samRecord(39) <> "" Then

                    If modDateYYMM(samRecord(3)) <= modDateYYMM(samRecord(39)) Then
                        samRecord(3) = samRecord(39)
                    End If
                    ' samRecord(8) holds the absolute gap between samRecord(31) and samRecord(34),
                    ' or 0.00 when they are equal, only while modfunFASBBondPaymentStream runs.
                    ' Its earlier text is kept in sTitle and put back right after the call.
                    sTitle = samRecord(8)
                    samRecord(8) = "0.00"
                    Dim SCASHINTTEMP As Double
                    SCASHINTTEMP = samRecord(31)
                    Dim ECASHINTTEMP As Double
                    ECASHINTTEMP = samRecord(34)
                    If SCASHINTTEMP > ECASHINTTEMP Then
                        samRecord(8) = Format(SCASHINTTEMP - ECASHINTTEMP, "#,##0.00")
                    ElseIf ECASHINTTEMP > SCASHINTTEMP Then
                        samRecord(8) = Format(ECASHINTTEMP - SCASHINTTEMP, "#,##0.00")
                    End If
                    Dim alPaymentStream As New ArrayList
                    alPaymentStream = modfunFASBBondPaymentStream(False, "", "")
                    samRecord(8) = sTitle

                    ' An empty stream prints no FUTURE section and no final Totals row.
                    If alPaymentStream.Count <> 0 Then

                        psubSkiprows()
                        psubColumnLetters(sFuture, 2, smDType)

                        RD(0) = "FUTURE"

                        Dim iRow As Integer = 0
                        For iRow = 1 To 7
                            RD(iRow) = sFieldData(iRow)
                        Next


                        salPage.Add(modfunListViewJoin("Y"))
                        If sFuture <> "" Then
                            sFutureHeading = RD(0)
                            RD(0) = sFuture & sFutureHeading
                            MLV(MLV.Count - 1) = Join(RD, cmChar)
                        End If


                        Dim bMonthChangedToLeft2Chartcaters As String
                        ' Each stream entry is split on cmChar. Field 0 is a date: its first two
                        ' characters are compared as the month, and its text from the seventh
                        ' character is printed after the month name. Fields 1 to 7 fill columns B
                        ' to H, and fields 8 and 11 give the Days text, so each entry needs at
                        ' least twelve fields.
                        For lRow = 0 To alPaymentStream.Count - 1
                            sFData = Split(alPaymentStream(lRow), cmChar, -1, CompareMethod.Text)
                            bMonthChangedToLeft2Chartcaters = UCase(modFunGetAlphaMonth(sFData(0))) & ", " & sFData(0).Substring(6)
                            bMonthChangedToLeft2Chartcaters = bMonthChangedToLeft2Chartcaters & "  Days " & sFData(8) & "/" & sFData(11)

                            ' When an entry's first two characters match sStartDate's, the column
                            ' letters and formula captions repeat to start a new block.
                            If sFData(0).Substring(0, 2) = sStartDate.Substring(0, 2) Then
                                RD(0) = ""


                                psubColumnLetters(sFuture, 2, smDType)
                                For iRow = 1 To 7
                                    RD(iRow) = sFieldData(iRow)
                                Next

                                salPage.Add(modfunListViewJoin("Y"))
                                If sFuture <> "" Then
                                    sFutureHeading = RD(0)
                                    RD(0) = sFuture & sFutureHeading
                                    MLV(MLV.Count - 1) = Join(RD, cmChar)
                                End If

                            End If

                            RD(0) = bMonthChangedToLeft2Chartcaters
                            RD(1) = sFData(1)
                            RD(2) = sFData(2)
                            RD(3) = sFData(3)
                            RD(4) = sFData(4)
                            RD(5) = sFData(5)


                            RD(6) = sFData(6)
                            RD(7) = sFData(7)
                            salPage.Add(modfunListViewJoin("Y"))

                            ' Blank or non-numeric amounts in fields 1 to 4 become "0" so the sums
                            ' below can convert them. The CDec result serves only as this check.
                            Dim iRowLoop As Integer = 0
                            For iRowLoop = 1 To 4
                                If Trim(sFData(iRowLoop)) = "" Then
                                    sFData(iRowLoop) = "0"
                                Else
                                    Try

                                        Dim dFOR_NEW_BILLS_YYYYMM_IN As Decimal = CDec(sFData(iRowLoop))
                                    Catch
                                        sFData(iRowLoop) = "0"
                                    End Try
                                End If
                            Next

                            ' FUTURE rows keep adding to the grand totals and subtotals begun in
                            ' the schedule section.
                            dTACCRACCUD = dTACCRACCUD + sFData(1)
                            dTCASHTOT = dTCASHTOT + sFData(2)
                            dTACCRACCUDCOUPONRECOGREC = dTACCRACCUDCOUPONRECOGREC + sFData(3)
                            dCASHTOTOTHERg = dCASHTOTOTHERg + sFData(4)

                            dTACCRACCUDsubtotal = dTACCRACCUDsubtotal + sFData(3)
                            dTCASHTOTsubtotal = dTCASHTOTsubtotal + sFData(1)
                            dTACCRACCUDCOUPONRECOGRECsubTotal = dTACCRACCUDCOUPONRECOGRECsubTotal + sFData(2)
                            dCASHTOTOTHERsubTotal = dCASHTOTOTHERsubTotal + sFData(4)

                            ' Fiscal-year totals print at the last entry or when the entry's month
                            ' matches the month of modAddTime(start, 11, 1). The subtotals are
                            ' then zeroed, and a closing-month last entry prints them only once.
                            If lRow = alPaymentStream.Count - 1 Or sFData(0).Substring(0, 2) = ChangeDateToMDY(modAddTime(modGetDate(sStartDate, True), 11, 1)).Substring(0, 2) Then
                                RD(0) = "     Fiscal Year Totals"
                                RD(1) = Format(dTCASHTOTsubtotal, "#,##0.00")
                                RD(2) = Format(dTACCRACCUDCOUPONRECOGRECsubTotal, "#,##0.00")
                                RD(3) = Format(dTACCRACCUDsubtotal, "#,##0.00")
                                RD(4) = Format(dCASHTOTOTHERsubTotal, "#,##0.00")
                                RD(5) = " "
                                RD(6) = " "
                                RD(7) = " "
                                salPage.Add(modfunListViewJoin("Y"))
                                sForADateVB = RD(0)
                                RD(0) = "1" & cmfullRow & sForADateVB
                                MLV(MLV.Count - 1) = Join(RD, cmChar)
                                dTACCRACCUDCOUPONRECOGRECsubTotal = 0
                                dTACCRACCUDsubtotal = 0
                                dCASHTOTOTHERsubTotal = 0
                                dTCASHTOTsubtotal = 0
                                psubBlankLine("")
                            End If

                            ' After the last entry the grand totals print with a "2" prefix in
                            ' MLV. They include the schedule rows as well as the FUTURE rows.
                            If lRow = alPaymentStream.Count - 1 Then
                                RD(0) = "Totals (Final D=Prior G):"
                                RD(1) = Format(dTACCRACCUD, "#,##0.00")
                                RD(2) = Format(dTCASHTOT, "#,##0.00")
                                RD(3) = Format(dTACCRACCUDCOUPONRECOGREC, "#,##0.00")
                                RD(4) = Format(dCASHTOTOTHERg, "#,##0.00")
                                RD(5) = ""
                                RD(6) = " "
                                RD(7) = " "
                                salPage.Add(modfunListViewJoin("Y"))
                                sFutureHeading = RD(0)
                                RD(0) = "2" & cmfullRow & sFutureHeading
                                MLV(MLV.Count - 1) = Join(RD, cmChar)
                            End If

                        Next lRow
                    End If 'End of Schedule display

                End If


            Else
                ' With no schedule, only field 3's name and samRecord(43)'s date are passed to
                ' psubBlankLine.
                psubBlankLine(saFName(3) & " " & ShowAnyDate(samRecord(43)))
            End If 'end of if no NEIE or NEIP...

            For lRow = 1 To 3
                psubBlankLine("")
                salPage.RemoveAt(salPage.Count - 1)
            Next
            ' REPORTVIEW opens in landscape, off the printer, with one "A" column format for each
            ' of the eight columns and width report number 11. These settings are set back once
            ' the call returns.
            bmLandscape = True
            bmReportPrinter = False
            smPopulateExcelWithColorColumnFormats = "A,A,A,A,A,A,A,A"
            imRVWidthReportNumber = 11
            qfunOpenAForm(Me, "REPORTVIEW")
            imRVWidthReportNumber = 1
            bmCancelPBar = False
            smPopulateExcelWithColorColumnFormats = ""
            bmReportPrinter = bmWASPrinter
            bmLandscape = bmWASLandscape

        Catch EX As Exception
            ' Restores the saved printer and landscape flags, then shows the full exception text
            ' in a message box.
            bmReportPrinter = bmWASPrinter
            bmLandscape = bmWASLandscape
            Dim testString As String = ""
            testString = EX.ToString & smFeed
            qsubOK(testString & qfunPadForBiggerMsgBox(200), "An error occurred")
        End Try

        'THIS NEXT BLOCK SHOULD BE RIGHT AFTER THE BLANK LINE.
        alModColorChangeFontsForTheseForms = New ArrayList
        ' ListView1 is the one control placed in the list that psubModColorSetFontSizes reads.
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        smFormReportViewSortStuff = ""
        ' The shared lists are replaced with new empty ones so the next report starts fresh.
        ' MLVText is kept as it is, with Nothing turned into an empty string.
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = If(MLVText, "")
        salPage = New ArrayList
    End Sub
End Class
