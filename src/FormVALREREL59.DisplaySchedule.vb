' Builds and previews the amortization schedule for the single record held in samRecord. First it
' fills a 7×7 grid: one row per line item (status, deferral, deferred fees, new fees, maturity,
' rate, EIR) and columns A–G, where the change columns are differences of the status columns. It
' then writes header rows, the grid, any stored fee activity and a projected payment stream with
' fiscal-year and grand totals. Each row is written by filling the shared RD buffer, appending
' through modfunListViewJoin and, for styled rows, overwriting the newest MLV entry with a
' prefixed copy. It then opens the report view as a landscape preview and afterwards resets the
' shared MLV, salPage and column collections for the next report.
Partial Public Class FormVALREREL59
    Inherits MasterForm

#Region "Display Stuff"

    Private Sub psubDisplayASchedule()
        Dim smText As String
        Dim vaMetaData() As String
        Dim bmSkiprows As Boolean
        Dim i As Integer

        Dim t0 As Double
        Dim t1 As Double
        Dim t2 As Double
        Dim t3 As Double
        Dim t4 As Double

        Dim t5 As Double
        Dim t6 As Double
        Dim t7 As Double

        ' Clears any cancel request left over from an earlier run, so the progress bar used while
        ' this report builds starts uncancelled.
        bmCancelPBar = False

        smFormReportViewTotals = System.String.Empty 'turn off totals
        smFormReportViewSortStuff = System.String.Empty 'turn off alternating lines!
        smFormReportViewSalPageStuff = System.String.Empty

        bmSkiprows = False
        ' bmSkiprows suppresses the activity section further down. It is set when maturity (field
        ' 22) falls before the start month, when fields 31 and 34 are equal, or when field 31 is
        ' zero or negative. Non-blank fee data in field 40 always clears it again.
        If modDateYYMM(samRecord(22)) < modDateYYMM(sStartDate) Then bmSkiprows = True
        If samRecord(31) = samRecord(34) Then bmSkiprows = True
        If samRecord(31) <= 0 Then bmSkiprows = True
        If (bmSkiprows = True) Then
            'Don't blow off the fees v2.12B
            If Trim(samRecord(40)) <> "" Then
                bmSkiprows = False
            End If
        End If

        ' Fresh collections make sure rows from a previous report never mix into this one. They
        ' must exist before the first join appends to MLV.
        alMLVColumnNames = New System.Collections.ArrayList

        MLVColumns = New System.Collections.ArrayList

        MLV = New System.Collections.ArrayList

        ' The plain-text copy starts with the chosen name and a title line, and the account and
        ' broker lines are added to it later.
        MLVText = modfunUSCname(smUSCchoice) & smFeed
        MLVText = MLVText & "Schedule" & smFeed

        ' salPage holds the page heading lines. Its count at the time of the column row decides
        ' imTitleLines below.
        salPage = New System.Collections.ArrayList
        salPage.Add(cmLineOne)
        salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
        Dim smHeader6 As String

        ' The label shown in the deferral row comes from field 19: "D" gives Discount, "P" gives
        ' Premium, and any other value gives Neither.
        smHeader6 = "Neither"
        If samRecord(19) = "D" Then
            smHeader6 = "Discount"
        ElseIf samRecord(19) = "P" Then
            smHeader6 = "Premium"
        End If

        Dim smHa As String
        Dim smHf As String
        Dim vaDesc() As String

        ' These prefixes are joined to the first cell of selected MLV rows. smHa goes on the two
        ' recap heading rows and smHf on the formula and column-letter rows.
        smHa = "2" & cmHalfRow
        smHf = "1" & cmHalfRow

        ' Column E takes its values from a backslash-separated list in field 36 when that field is
        ' filled. Otherwise it falls back to fields 2, 26, 29, 54, 22, 1 and 16, and element 4 of
        ' either source is a maturity date.
        If Trim(samRecord(36)) <> System.String.Empty Then
            'v2.13b2 end
            vaDesc = Split(samRecord(36), "\", -1, CompareMethod.Text)
        Else
            ReDim vaDesc(6)
            vaDesc(0) = samRecord(2)
            vaDesc(1) = samRecord(26)
            vaDesc(2) = samRecord(29)
            vaDesc(3) = samRecord(54)
            vaDesc(4) = samRecord(22)
            vaDesc(5) = samRecord(1)
            vaDesc(6) = samRecord(16)
        End If

        ' Grid of seven line-item rows (0–6) by seven columns A–G (0–6). The string fields convert
        ' implicitly to Double when they are assigned. Row 4 never holds an amount; it holds only
        ' maturity-change flags of 1, -1 or 0.
        Dim vaSchedAmortData(6, 6) As Double

        'Column A = Prior to Start Date
        vaSchedAmortData(0, 0) = samRecord(42) 'Status as of
        vaSchedAmortData(1, 0) = samRecord(48) 'Interest
        vaSchedAmortData(2, 0) = samRecord(49) 'Deferral
        ' New fees and the maturity row have no prior amount, so column A holds zero for them.
        vaSchedAmortData(3, 0) = 0 'Fees
        vaSchedAmortData(4, 0) = 0 'blank (New Maturity Date change)
        vaSchedAmortData(5, 0) = samRecord(45) 'Rate
        vaSchedAmortData(6, 0) = samRecord(46) 'EIR

        'Column G = As of starting date
        vaSchedAmortData(0, 6) = samRecord(2) 'A
        vaSchedAmortData(1, 6) = samRecord(26) 'B
        vaSchedAmortData(2, 6) = samRecord(29) 'C
        vaSchedAmortData(3, 6) = samRecord(55) 'D
        vaSchedAmortData(4, 6) = 0 'E is NOT BLANK
        vaSchedAmortData(5, 6) = samRecord(1) 'F
        vaSchedAmortData(6, 6) = samRecord(16) 'G

        'Needs to be in version 2.08 D
        'Col C: 31-34 (Orig fees)

        vaSchedAmortData(0, 4) = vaDesc(0)
        vaSchedAmortData(1, 4) = vaDesc(1)
        vaSchedAmortData(2, 4) = vaDesc(2)
        vaSchedAmortData(3, 4) = vaDesc(3)
        vaSchedAmortData(5, 4) = vaDesc(5)
        vaSchedAmortData(6, 4) = vaDesc(6)

        'Column C
        vaSchedAmortData(0, 2) = samRecord(31)  'Actual fees lent/recd
        vaSchedAmortData(2, 2) = samRecord(34)  'Deferred fees at het start dt
        ' The row 1 change is the absolute gap between fields 31 and 34. For example, 500 and 300
        ' give 200, and 300 and 500 also give 200 after the sign flip.
        vaSchedAmortData(1, 2) = vaSchedAmortData(0, 2) - vaSchedAmortData(2, 2)
        If vaSchedAmortData(1, 2) < 0 Then vaSchedAmortData(1, 2) *= -1
        vaSchedAmortData(3, 2) = samRecord(54)  'New income/expense fees
        vaSchedAmortData(4, 2) = 0 'blank
        vaSchedAmortData(5, 2) = samRecord(33) 'Original rate%
        vaSchedAmortData(6, 2) = samRecord(41) 'Original EIR%

        'Column D = New G - New C
        vaSchedAmortData(0, 3) = vaSchedAmortData(0, 6) - vaSchedAmortData(0, 2)
        vaSchedAmortData(1, 3) = vaSchedAmortData(1, 6) - vaSchedAmortData(1, 2)
        vaSchedAmortData(2, 3) = vaSchedAmortData(2, 6) - vaSchedAmortData(2, 2)
        vaSchedAmortData(3, 3) = vaSchedAmortData(3, 6) - vaSchedAmortData(3, 2)
        vaSchedAmortData(4, 3) = 0 'E is NOT BLANK
        ' The maturity flag compares the years returned by modDateYYYY. For example, a year of
        ' 2030 in field 22 against 2028 in field 32 gives 1 ("Extended"), the reverse gives -1,
        ' and equal years leave 0 and a blank cell.
        If modDateYYYY(samRecord(22)) <> modDateYYYY(samRecord(32)) Then
            'Extended
            If modDateYYYY(samRecord(22)) > modDateYYYY(samRecord(32)) Then
                vaSchedAmortData(4, 3) = 1
            Else
                'Truncated
                vaSchedAmortData(4, 3) = -1
            End If
        End If
        vaSchedAmortData(5, 3) = vaSchedAmortData(5, 6) - vaSchedAmortData(5, 2)
        vaSchedAmortData(6, 3) = vaSchedAmortData(6, 6) - vaSchedAmortData(6, 2)

        'BC = As of - Prior
        'column B = D+F-C (All should be the same)
        vaSchedAmortData(0, 1) = vaSchedAmortData(0, 2) - vaSchedAmortData(0, 0)
        vaSchedAmortData(1, 1) = vaSchedAmortData(1, 2) - vaSchedAmortData(1, 0)
        vaSchedAmortData(2, 1) = vaSchedAmortData(2, 2) - vaSchedAmortData(2, 0)
        vaSchedAmortData(3, 1) = vaSchedAmortData(3, 2) - vaSchedAmortData(3, 0) 'Income on fees (expense)
        vaSchedAmortData(4, 1) = 0 'E is NOT BLANK
        'If Exists(E3) * Does not Exist(D3)=Value(E3)
        If modDateYYYY(samRecord(32)) <> modDateYYYY(samRecord(44)) Then
            'Extended
            If modDateYYYY(samRecord(32)) > modDateYYYY(samRecord(44)) Then
                vaSchedAmortData(4, 1) = 1
            Else
                'Truncated
                vaSchedAmortData(4, 1) = -1
            End If
        End If
        vaSchedAmortData(5, 1) = vaSchedAmortData(5, 2) - vaSchedAmortData(5, 0)
        vaSchedAmortData(6, 1) = vaSchedAmortData(6, 2) - vaSchedAmortData(6, 0)

        'Column F= G - E
        Try
            ' Column F is G minus E. It is wrapped in Try so that a value in vaDesc that will not
            ' convert stops only the remaining F cells, which stay at zero, and the report still
            ' builds.
            vaSchedAmortData(0, 5) = vaSchedAmortData(0, 6) - vaSchedAmortData(0, 4)
            vaSchedAmortData(1, 5) = vaSchedAmortData(1, 6) - vaSchedAmortData(1, 4)
            vaSchedAmortData(2, 5) = vaSchedAmortData(2, 6) - vaSchedAmortData(2, 4)
            vaSchedAmortData(3, 5) = vaSchedAmortData(3, 6) - vaSchedAmortData(3, 4)
            vaSchedAmortData(5, 5) = vaSchedAmortData(5, 6) - vaSchedAmortData(5, 4)
            vaSchedAmortData(6, 5) = vaSchedAmortData(6, 6) - vaSchedAmortData(6, 4)
            vaSchedAmortData(4, 5) = 0 'E is NOT BLANK

            'If Exists(E5) * Does not Exist(G3)=Value(E5)
            'If Exists(C51) * Does not Exist(C3)=Value(C51)
            If Trim(vaDesc(4)) <> System.String.Empty Then
                If modDateYYYY(vaDesc(4)) <> modDateYYYY(samRecord(22)) Then
                    'Extended
                    If modDateYYYY(samRecord(22)) > modDateYYYY(vaDesc(4)) Then
                        vaSchedAmortData(4, 5) = 1
                    Else
                        'Truncated
                        vaSchedAmortData(4, 5) = -1
                    End If
                End If
            End If
        Catch

        End Try


        ' t0–t3 are grand totals of activity columns 1–4 across the fee rows and the future rows.
        ' t4–t7 are running fiscal-year totals that are reset after each fiscal-year line; t5, t6,
        ' t4 and t7 map to columns 1, 2, 3 and 4 in that order.
        t0 = 0
        t1 = 0
        t2 = 0
        t3 = 0
        t4 = 0
        t5 = 0
        t6 = 0
        t7 = 0

        Try

            ' RF holds one entry for each of the eight report columns, and RD is the eight-cell
            ' buffer every row is written into before it is joined.
            ReDim RF(7): ReDim RD(7)
            RF(0) = "L23"
            RF(1) = "R16"
            RF(2) = "R14"
            RF(3) = "R15"
            RF(4) = "R14"
            RF(5) = "R16"
            RF(6) = "R15"
            RF(7) = "R16"

            Dim x1() As String
            Dim RowHeader() As String

            ' x1 holds the formula captions shown under each activity column. Columns D and H
            ' change sign depending on whether field 19 marks a discount ("D"), and fee rows
            ' starting "FEES: G NOW" can replace them later.
            ReDim x1(7): ReDim RowHeader(7)
            x1(0) = " "
            x1(1) = "In (Out)"
            x1(2) = "PriorF*Rate"
            If samRecord(19) = "D" Then
                x1(3) = "E -C"
            Else
                x1(3) = "C-E"
            End If
            x1(4) = "PriorH*EIR"
            x1(5) = "PriorF-(B-C)"
            x1(6) = "PriorG-D"
            If samRecord(19) = "D" Then
                x1(7) = "F-G"
            Else
                x1(7) = "F+G"
            End If

            'v2.10A
            RowHeader(0) = "A"
            RowHeader(1) = "B"
            RowHeader(2) = "C"
            RowHeader(3) = "D"
            RowHeader(4) = "E"
            RowHeader(5) = "F"
            RowHeader(6) = "G"
            RowHeader(7) = "H"

            Dim r As Integer
            Dim vaAmortData(4) As String
            Dim vaDiff(4) As String
            Dim vaDate2(4) As String
            Dim vaDate3(4) As String
            Dim vaDate4(4) As String
            Dim vaDate5(4) As String
            Dim smVariable As String
            Dim smV2 As String
            Dim smV3 As String
            Dim smValue As String

            smV3 = ""

            ' The account and broker lines go both into the plain text and into salPage as page
            ' headings.
            smV2 = saFName(30) & "  " & samRecord(30) 'account
            MLVText = MLVText & smV2 & smFeed
            salPage.Add(smV2)
            smV2 = saFName(9) & ": " & samRecord(9) &
                    "     " & saFName(10) & ": " & samRecord(10)  'broker/agent id
            MLVText = MLVText & smV2 & smFeed
            salPage.Add(smV2)
            smV2 = ""
            ' The column spec joins each RF entry with its letter, separated by LB. The same
            ' string is built twice: once as a page heading and once as the MLV column definition.
            For r = 0 To UBound(RF)
                If r > 0 Then
                    smV2 = smV2 & LB
                End If
                smV2 = smV2 & RF(r) & LB & RowHeader(r)
            Next
            ' This is computed before the underline and the column row are added, so it counts
            ' them. For example, four heading lines give 6.
            imTitleLines = salPage.Count + 2
            salPage.Add("<Underline>")
            salPage.Add(smV2)
            smV2 = ""
            For r = 0 To UBound(RF)
                If r > 0 Then
                    smV2 = smV2 & LB
                End If
                smV2 = smV2 & RF(r) & LB & RowHeader(r)
            Next
            MLVColumns.Add(smV2)


            ' First recap heading row. Only the first three characters of sStartDateShort label
            ' the change column.
            RD(0) = "Recap for " & saShortFName(30) & " on Row " & samRecord(12)
            RD(1) = "Status as of"
            RD(2) = "Changes prior"
            RD(3) = "Status as of"
            RD(4) = "Changes " & sStartDateShort.Substring(0, 3)
            RD(5) = "Status as of"
            RD(6) = "Changes"
            RD(7) = "Status as of"
            salPage.Add(modfunListViewJoin("Y"))
            smVariable = ""
            If smHa <> System.String.Empty Then
                smVariable = RD(0)
                RD(0) = smHa & smVariable
                ' Replaces the row just appended to MLV with a copy whose first cell carries the
                ' smHa prefix.
                MLV(MLV.Count - 1) = Join(RD, cmChar)
            End If


            RD(0) = samRecord(30)
            RD(1) = ShowAnyDate(samRecord(43))
            RD(2) = "to " & sStartDateShort
            RD(3) = "Start " & sStartDateShort
            Dim b2 As String

            ' b2 joins the month name of sCalcDate with its text from the seventh character
            ' onward. It labels the calculation-period columns.
            b2 = modFunGetAlphaMonth(sCalcDate) & sCalcDate.Substring(6)
            RD(4) = "thru " & b2
            RD(5) = "start " & b2
            RD(6) = "for " & b2
            RD(7) = "end " & b2
            salPage.Add(modfunListViewJoin("Y"))
            If smHa <> System.String.Empty Then
                smVariable = RD(0)
                RD(0) = smHa & smVariable
                MLV(MLV.Count - 1) = Join(RD, cmChar)

            End If

            ' The buffers are resized to seven entries (0–6), one for each grid row, and the ReDim
            ' also clears them.
            ReDim vaAmortData(6): ReDim vaDiff(6): ReDim vaDate2(6)
            ReDim vaDate3(6): ReDim vaDate4(6): ReDim vaDate5(6)
            ' Each grid row becomes one display row. Change columns B, D and F show blank when
            ' zero, while status columns C, E and G always print.
            For r = 0 To UBound(vaAmortData)
                smValue = ""
                vaDate4(r) = ""
                smV3 = ""
                Dim smFormat As String

                smFormat = "#,##0.00"
                ' The maturity row shows dates in the status columns and words in the change
                ' columns: a positive flag shows "Extended" and a negative flag shows "Shortened".
                If r = 4 Then
                    vaAmortData(r) = ShowAnyDate(samRecord(32))
                    vaDate5(r) = ShowAnyDate(samRecord(22))
                    vaDate3(r) = ShowAnyDate(vaDesc(4))
                    If vaSchedAmortData(r, 1) <> 0 Then
                        If vaSchedAmortData(r, 1) < 0 Then
                            vaDiff(r) = "Shortened"
                        Else
                            vaDiff(r) = "Extended"
                        End If
                    Else
                        vaDiff(r) = " "
                    End If
                    If vaSchedAmortData(r, 3) <> 0 Then
                        If vaSchedAmortData(r, 3) < 0 Then
                            vaDate2(r) = "Shortened"
                        Else
                            vaDate2(r) = "Extended"
                        End If
                    Else
                        vaDate2(r) = " "
                    End If
                    If vaSchedAmortData(r, 5) <> 0 Then
                        If vaSchedAmortData(r, 5) < 0 Then
                            vaDate4(r) = "Shortened"
                        Else
                            vaDate4(r) = "Extended"
                        End If
                    Else
                        vaDate4(r) = " "
                    End If


                Else
                    ' Rate and EIR use five decimals and no brackets, so 0.0425 prints as
                    ' "0.04250". Amounts go through modfunAddBrackets with "#,##0.00", so 1234.5
                    ' is formatted as "1,234.50" first.
                    If (r = 5) Or (r = 6) Then
                        smFormat = "#0.00000"
                    End If

                    If vaSchedAmortData(r, 1) <> 0 Then
                        If r = 5 Or r = 6 Then
                            vaDiff(r) = Format(vaSchedAmortData(r, 1), smFormat)
                        Else
                            vaDiff(r) = modfunAddBrackets(Format(vaSchedAmortData(r, 1), smFormat), False) 'v2.10B
                        End If

                    Else
                        vaDiff(r) = " "
                    End If

                    If r = 5 Or r = 6 Then
                        vaAmortData(r) = Format(vaSchedAmortData(r, 2), smFormat)
                    Else
                        vaAmortData(r) = modfunAddBrackets(Format(vaSchedAmortData(r, 2), smFormat), False) 'v2.10B
                    End If

                    If vaSchedAmortData(r, 3) <> 0 Then
                        If r = 5 Or r = 6 Then
                            vaDate2(r) = Format(vaSchedAmortData(r, 3), smFormat)
                        Else
                            vaDate2(r) = modfunAddBrackets(Format(vaSchedAmortData(r, 3), smFormat), False)
                        End If

                    Else
                        vaDate2(r) = " "
                    End If

                    If r = 5 Or r = 6 Then
                        vaDate3(r) = Format(vaSchedAmortData(r, 4), smFormat)
                    Else
                        vaDate3(r) = modfunAddBrackets(Format(vaSchedAmortData(r, 4), smFormat), False)
                    End If


                    If vaSchedAmortData(r, 5) <> 0 Then
                        If r = 5 Or r = 6 Then
                            vaDate4(r) = Format(vaSchedAmortData(r, 5), smFormat)
                        Else
                            vaDate4(r) = modfunAddBrackets(Format(vaSchedAmortData(r, 5), smFormat), False)
                        End If

                    Else
                        vaDate4(r) = " "
                    End If

                    If r = 5 Or r = 6 Then
                        vaDate5(r) = Format(vaSchedAmortData(r, 6), smFormat)
                    Else
                        vaDate5(r) = modfunAddBrackets(Format(vaSchedAmortData(r, 6), smFormat), False)
                    End If


                End If

                ' i selects the samRecord field shown in the first value column for this row. If
                ' the short caption is empty, the full field name saFName(i) is used instead.
                Select Case r
                    Case 0
                        smValue = saShortFName(2) 'Status as of:
                        i = 42
                    Case 1
                        smValue = "Deferral: " & smHeader6
                        i = 48
                    Case 2
                        smValue = saShortFName(29) 'Deferred Fees:
                        i = 49
                    Case 3
                        smValue = "New Fees: Income (Expense)"
                        i = 55
                    Case 4
                        smValue = saShortFName(22) 'Maturity Date:
                        i = 44
                    Case 5
                        smValue = "Rate%"
                        i = 45
                    Case 6
                        smValue = "EIR%"
                        i = 46
                End Select
                If smValue = "" Then smValue = saFName(i)

                ' Date-typed fields are reformatted for display. Field 55 (new fees) is left blank
                ' there because column D already shows it.
                If saFType(i) = "D" Then
                    smV3 = ShowAnyDate(samRecord(i))
                ElseIf i <> 55 Then
                    smV3 = samRecord(i)
                Else
                    smV3 = ""
                End If

                RD(0) = smValue
                RD(1) = smV3
                RD(2) = vaDiff(r)
                RD(3) = vaAmortData(r)
                RD(4) = vaDate2(r)
                RD(5) = vaDate3(r)
                RD(6) = vaDate4(r)
                RD(7) = vaDate5(r)
                salPage.Add(modfunListViewJoin("Y"))
                ' After the deferral row, an extra line notes that the record has switched to
                ' discount or premium whenever field 6 differs from field 19.
                If r = 1 Then 'interest
                    If samRecord(6) <> samRecord(19) Then
                        smV2 = "   End " & modFunGetAlphaMonth(sCalcDate) & " now a "
                        If samRecord(6) = "D" Then
                            smV2 = smV2 & "Discount"
                        Else
                            smV2 = smV2 & "Premium"
                        End If
                        psubBlankLine(smV2)
                    End If
                End If

            Next

            ' The activity section is built only when bmSkiprows is False. It covers the column
            ' headings, the opening balance, fee history and future rows.
            If bmSkiprows = False Then

                psubSkiprows()

                smV2 = ""

                RD(0) = "Activity"
                RD(1) = "Cash or"
                RD(2) = "Interest@"
                RD(3) = "Deferral"
                RD(4) = "Interest@"
                RD(5) = " "
                RD(6) = " "
                RD(7) = " "
                salPage.Add(modfunListViewJoin("Y"))
                If smHf <> System.String.Empty Then
                    smVariable = RD(0)
                    ' The two activity heading rows get the "3" prefix with cmfullRow instead of
                    ' the half-row prefixes.
                    RD(0) = "3" & cmfullRow & smVariable
                    MLV(MLV.Count - 1) = Join(RD, cmChar)
                End If
                RD(0) = " "
                RD(1) = "Accrued"
                RD(2) = saShortFName(1)
                RD(3) = "Recognition"
                RD(4) = "Effective Rate"
                RD(5) = " "
                RD(6) = " "
                RD(7) = " "
                salPage.Add("<UNDERLINE>")
                salPage.Add(modfunListViewJoin("Y"))
                If smHf <> System.String.Empty Then
                    smVariable = RD(0)
                    RD(0) = "3" & cmfullRow & smVariable
                    MLV(MLV.Count - 1) = Join(RD, cmChar)
                End If
                psubColumnLetters(smHf, 1)
                ' Label row for the pre-start period, showing the start month name and the year
                ' from the seventh character of sStartDate, with the formula captions from x1
                ' under each column.
                RD(0) = "PRIOR TO " & UCase(modFunGetAlphaMonth(sStartDate)) & ", " & sStartDate.Substring(6)
                RD(1) = x1(1)
                RD(2) = x1(2)
                RD(3) = x1(3)
                RD(4) = x1(4)
                RD(5) = x1(5)
                RD(6) = x1(6)
                RD(7) = x1(7)

                salPage.Add(modfunListViewJoin("Y"))
                If smHf <> System.String.Empty Then
                    smVariable = RD(0)
                    RD(0) = smHf & smVariable
                    MLV(MLV.Count - 1) = Join(RD, cmChar)
                End If

                ' Opening balance row: the date from field 43, field 49 in parentheses under
                ' column 1, and the status, interest and deferral fields 42, 48 and 49 in the last
                ' three columns.
                RD(0) = saFName(3) & " " & ShowAnyDate(samRecord(43))
                RD(1) = "(" & samRecord(49) & ")"
                RD(2) = " "
                RD(3) = " "
                RD(4) = " "
                RD(5) = samRecord(42)
                RD(6) = samRecord(48)
                RD(7) = samRecord(49)
                salPage.Add(modfunListViewJoin("Y"))
                Dim smHaccrualDataLine As String
                Dim smSkipLine As String
                Dim bm_v2_14 As Boolean
                Dim vaReturn() As String
                Dim imMaxRows As Integer

                smHaccrualDataLine = ""
                smSkipLine = ""
                ' Field 40 holds stored fee rows separated by smsquare. An entry of "BL" closes a
                ' group, an entry starting "FOR" opens a group, and any other entry is a
                ' backslash-separated data row.
                If samRecord(40) <> System.String.Empty Then
                    Dim bmTripFees As Boolean

                    bmTripFees = False
                    Dim imFeeNums As Integer
                    Dim dFeeSub(4) As Double
                    Dim dfeetotals(4) As Double
                    Dim bmFirstLine As Boolean

                    bmFirstLine = True
                    ' imMaxRows is the last index. An empty split result still yields one entry,
                    ' and blank entries are skipped below.
                    vaReturn = Split(samRecord(40), smsquare, -1, CompareMethod.Text)
                    imMaxRows = UBound(vaReturn)
                    For imFeeNums = 0 To imMaxRows
                        Dim iloc As Integer

                        iloc = 0
                        If Trim(vaReturn(imFeeNums)) <> System.String.Empty Then
                            Try
                                ' A subtotal prints only when a running total in columns 1-4
                                ' differs from the group's first line. For example, with a first
                                ' line of 100 and a second of 50, 150 <> 100 prints it; a lone line
                                ' does not.
                                If UCase(vaReturn(imFeeNums)) = "BL" Then
                                    Dim imTemp As Integer
                                    Dim bmSubtotals As Boolean

                                    bmSubtotals = False
                                    For imTemp = 1 To 4
                                        If dfeetotals(imTemp) <> dFeeSub(imTemp) Then
                                            bmSubtotals = True
                                            Exit For
                                        End If
                                    Next

                                    If bmSubtotals = True Then
                                        RD(0) = "Subtotals for " & smSkipLine
                                        RD(1) = modbrackets(dfeetotals(1))
                                        RD(2) = modbrackets(dfeetotals(2))
                                        RD(3) = modbrackets(dfeetotals(3))
                                        RD(4) = modbrackets(dfeetotals(4))
                                        RD(5) = " "
                                        RD(6) = " "
                                        RD(7) = " "
                                        salPage.Add(modfunListViewJoin("Y"))

                                        'Set subtotals to 0
                                        For imTemp = 1 To 4
                                            dfeetotals(imTemp) = 0
                                            dFeeSub(imTemp) = 0
                                        Next
                                    End If
                                Else
                                    ' Split replaces RD with an array sized by the entry. An entry
                                    ' with fewer than eight parts makes the header fill below
                                    ' raise an error, which the Try catches, so that entry is
                                    ' dropped.
                                    RD = Split(vaReturn(imFeeNums), "\", -1, CompareMethod.Text)
                                    If Len(RD(0)) > 3 Then
                                        If RD(0).Substring(0, 3) = "FOR" Then
                                            'resets everything
                                            'Label
                                            smSkipLine = RD(0).Substring(4)
                                            dFeeSub(1) = 0
                                            dFeeSub(2) = 0
                                            dFeeSub(3) = 0
                                            dFeeSub(4) = 0

                                            dfeetotals(1) = 0
                                            dfeetotals(2) = 0
                                            dfeetotals(3) = 0
                                            dfeetotals(4) = 0

                                            bmFirstLine = True
                                            smHaccrualDataLine = smSkipLine
                                            psubSkiprows()
                                            psubColumnLetters(smHf, 2)
                                            ' A FOR row prints its label with the formula captions
                                            ' in place of data, after psubSkiprows and a
                                            ' column-letter row.
                                            For iloc = 1 To 7
                                                RD(iloc) = x1(iloc)
                                            Next
                                        End If
                                    End If

                                    ' Data rows are summed by default. A FOR heading row clears
                                    ' this flag so that its captions are never added into the
                                    ' totals.
                                    bm_v2_14 = True
                                    salPage.Add(modfunListViewJoin("Y"))
                                    If smHf <> System.String.Empty Then
                                        If Len(RD(0)) > 3 Then
                                            If RD(0).Substring(0, 3) = "FOR" Then
                                                ' Once any FOR row has been seen, later data rows
                                                ' also add into the fiscal-year totals t4–t7.
                                                bmTripFees = True
                                                bm_v2_14 = False
                                                smVariable = RD(0)
                                                RD(0) = smHf & smVariable
                                                MLV(MLV.Count - 1) = Join(RD, cmChar)
                                            End If
                                        End If
                                    End If
                                    If Trim(RD(1)) <> System.String.Empty Then
                                        If bm_v2_14 = True Then
                                            iloc = 0
                                            Dim d11(4) As Double

                                            For iloc = 1 To 4
                                                Try
                                                    ' Implicit conversion. Text that will not convert to
                                                    ' a number adds zero for that column.
                                                    d11(iloc) = RD(iloc)
                                                Catch
                                                    d11(iloc) = 0
                                                End Try
                                            Next
                                            t0 = t0 + d11(1)
                                            t1 = t1 + d11(2)
                                            t2 = t2 + d11(3)
                                            t3 = t3 + d11(4)

                                            For iloc = 1 To 4
                                                dfeetotals(iloc) = dfeetotals(iloc) + d11(iloc)
                                            Next

                                            ' dFeeSub keeps only the first data row of the current
                                            ' group. It is compared against the running group
                                            ' total to decide whether a "BL" entry prints a
                                            ' subtotal.
                                            If bmFirstLine = True Then
                                                For iloc = 1 To 4
                                                    dFeeSub(iloc) = dFeeSub(iloc) + d11(iloc)
                                                Next
                                            End If
                                            bmFirstLine = False
                                            If bmTripFees = True Then
                                                'Totals
                                                t4 = t4 + d11(3)
                                                t5 = t5 + d11(1)
                                                t6 = t6 + d11(2)
                                                t7 = t7 + d11(4)
                                            End If
                                        End If
                                    End If
                                    ' A row starting "FEES: G NOW", in any case, supplies new
                                    ' captions for columns D and H. Those captions are then used
                                    ' by every later FOR row, the FUTURE row and the repeated
                                    ' heading rows.
                                    If Len(RD(0)) > 11 Then
                                        If UCase(RD(0).Substring(0, 11)) = "FEES: G NOW" Then
                                            x1(3) = RD(3)
                                            x1(7) = RD(7)
                                        End If
                                    End If
                                End If
                            Catch
                            End Try
                        End If
                    Next

                    ' smHaccrualDataLine is empty when no FOR group was read, and then no
                    ' fiscal-year totals print here. A match means the fees ended on the
                    ' fiscal-year closing month, so those totals print and restart.
                    If UCase(Microsoft.VisualBasic.Left(smHaccrualDataLine, 3)) = UCase(modFunGetAlphaMonth(ChangeDateToMDY(modAddTime(modGetDate(sStartDate, True), 11, 1)))) Then
                        ' Prints the fee fiscal-year totals in column order 1–4 from t5, t6, t4
                        ' and t7, then resets them. The grand totals t0–t3 keep running into the
                        ' future rows.
                        Try
                            RD(0) = "     Fiscal Year Totals"
                            RD(1) = Format(t5, "#,##0.00")
                            RD(2) = Format(t6, "#,##0.00")
                            RD(3) = Format(t4, "#,##0.00")
                            RD(4) = Format(t7, "#,##0.00")
                            RD(5) = " "
                            RD(6) = " "
                            RD(7) = " "

                            salPage.Add(modfunListViewJoin("Y"))
                            smVariable = RD(0)

                            RD(0) = "2" & cmfullRow & smVariable
                            MLV(MLV.Count - 1) = Join(RD, cmChar)

                            'De-accum fiscal year totals
                            t5 = 0
                            t4 = 0
                            t6 = 0
                            t7 = 0

                        Catch

                        End Try
                    End If

                End If

                ' Restores RD to eight cells after the fee Splits may have resized it. The ReDim
                ' also blanks every cell before the future rows use RD(0) to RD(7).
                ReDim RD(UBound(RF)) '10/01/2008

                ' The future stream is built only when field 39 is filled. Field 3 is moved
                ' forward to field 39 when its month is not later than field 39's month, and this
                ' change is not undone.
                If samRecord(39) <> System.String.Empty Then
                    If modDateYYMM(samRecord(3)) <= modDateYYMM(samRecord(39)) Then
                        samRecord(3) = samRecord(39)
                    End If

                    Dim smHold8 As String

                    ' Field 8 is swapped out for the payment-stream call and restored right after
                    ' it. During the call it holds the gap between fields 31 and 34: for example,
                    ' 1000 and 400 give "600.00", and equal values give "0.00".
                    smHold8 = samRecord(8)
                    samRecord(8) = "0.00"
                    Dim c5 As Double
                    Dim c6 As Double

                    c5 = samRecord(31)
                    c6 = samRecord(34)
                    If c5 > c6 Then
                        samRecord(8) = Format((c5 - c6), "#,##0.00")
                    ElseIf c6 > c5 Then
                        samRecord(8) = Format((c6 - c5), "#,##0.00")
                    End If

                    Dim vaAmort As New System.Collections.ArrayList
                    vaAmort = modfunFASBBondPaymentStream(False, "", "")
                    samRecord(8) = smHold8

                    ' An empty stream adds no FUTURE section and no final totals.
                    If vaAmort.Count <> 0 Then
                        psubSkiprows()
                        psubColumnLetters(smHf, 2)
                        RD(0) = "FUTURE"
                        Dim imTemp As Integer

                        For imTemp = 1 To 7
                            RD(imTemp) = x1(imTemp)
                        Next
                        salPage.Add(modfunListViewJoin("Y"))
                        If smHf <> System.String.Empty Then
                            smVariable = RD(0)
                            RD(0) = smHf & smVariable
                            MLV(MLV.Count - 1) = Join(RD, cmChar)
                        End If
                        For i = 0 To vaAmort.Count - 1
                            ' Each stream entry is a cmChar-separated row. Element 0 is a date,
                            ' elements 1–7 fill the columns, and elements 8 and 11 give the day
                            ' counts, so at least twelve elements are read.
                            vaMetaData = Split(CStr(vaAmort(i)), cmChar, -1, CompareMethod.Text)
                            smText = UCase(modFunGetAlphaMonth(vaMetaData(0))) + ", " & vaMetaData(0).Substring(6)
                            '4/30/2010 Add Days for dayisingmethod
                            smText = smText & "  Days " & vaMetaData(8) & "/" & vaMetaData(11)
                            'If Substr(1, 2) = the same month as the START date then...
                            If vaMetaData(0).Substring(0, 2) = sStartDate.Substring(0, 2) Then
                                RD(0) = ""
                                psubColumnLetters(smHf, 2)
                                For imTemp = 1 To 7
                                    RD(imTemp) = x1(imTemp)
                                Next
                                salPage.Add(modfunListViewJoin("Y"))
                                If smHf <> System.String.Empty Then
                                    smVariable = RD(0)
                                    RD(0) = smHf & smVariable
                                    MLV(MLV.Count - 1) = Join(RD, cmChar)
                                End If
                            End If
                            RD(0) = smText
                            RD(1) = vaMetaData(1)
                            RD(2) = vaMetaData(2)
                            RD(3) = vaMetaData(3)
                            RD(4) = vaMetaData(4)
                            RD(5) = vaMetaData(5)
                            RD(6) = vaMetaData(6)
                            RD(7) = vaMetaData(7)


                            salPage.Add(modfunListViewJoin("Y"))

                            ' Future rows add into both the grand totals and the fiscal-year
                            ' totals, using the same column mapping as the fee rows.
                            t0 = t0 + CDbl(vaMetaData(1))
                            t1 = t1 + CDbl(vaMetaData(2))
                            t2 = t2 + CDbl(vaMetaData(3))
                            t3 = t3 + CDbl(vaMetaData(4))

                            'Subtotals
                            t4 = t4 + CDbl(vaMetaData(3))
                            t5 = t5 + CDbl(vaMetaData(1))
                            t6 = t6 + CDbl(vaMetaData(2))
                            t7 = t7 + CDbl(vaMetaData(4))

                            'If on the last line of the schedule then...
                            If (i = vaAmort.Count - 1) Or (vaMetaData(0).Substring(0, 2) = ChangeDateToMDY(modAddTime(modGetDate(sStartDate, True), 11, 1)).Substring(0, 2)) Then
                                ' A fiscal-year line prints on the last entry, or on an entry
                                ' whose month matches the month computed from sStartDate with
                                ' modAddTime. After printing, the fiscal totals restart from zero
                                ' for the next year.
                                RD(0) = "     Fiscal Year Totals"
                                RD(1) = Format(t5, "#,##0.00")
                                RD(2) = Format(t6, "#,##0.00")
                                RD(3) = Format(t4, "#,##0.00")
                                RD(4) = Format(t7, "#,##0.00")
                                RD(5) = " "
                                RD(6) = " "
                                RD(7) = " "

                                salPage.Add(modfunListViewJoin("Y"))
                                smVariable = RD(0)
                                RD(0) = "2" & cmfullRow & smVariable
                                MLV(MLV.Count - 1) = Join(RD, cmChar)

                                t5 = 0
                                t4 = 0
                                t6 = 0
                                t7 = 0
                            End If

                            If i = vaAmort.Count - 1 Then
                                'Final
                                RD(0) = "Totals (Final D=Prior G):"
                                RD(1) = Format(t0, "#,##0.00")
                                RD(2) = Format(t1, "#,##0.00")
                                RD(3) = Format(t2, "#,##0.00")
                                RD(4) = Format(t3, "#,##0.00")
                                RD(5) = ""
                                RD(6) = " "
                                RD(7) = " "
                                salPage.Add(modfunListViewJoin("Y"))
                                smVariable = RD(0)
                                RD(0) = "2" & cmfullRow & smVariable
                                MLV(MLV.Count - 1) = Join(RD, cmChar)
                                Exit For
                            End If

                        Next
                    End If
                End If
            Else
                'bmSkipRows = True Then 'meaning: number 3 thru thru 22 or >22 ;<3 ;<=0  or col C = col D
                psubBlankLine(saFName(3) & " " & ShowAnyDate(samRecord(43)))
            End If

            ' Three padding lines are written. After each one, the last salPage entry is removed
            ' so the padding does not stay in the page heading list.
            For i = 1 To 3
                psubBlankLine(System.String.Empty) 'v2.11B no acct#.
                salPage.RemoveAt(salPage.Count - 1)
            Next

            'BY THE WAY.. DON"T FORGET TO SET THIS SHTUFF BACK!
            Dim bm2_11_3 As Boolean
            Dim bm2_13 As Boolean

            ' The printer and landscape flags are saved, forced for a landscape preview, and
            ' restored after the form opens. The restore runs even if the open throws.
            bm2_11_3 = bmReportPrinter
            bm2_13 = bmLandscape
            bmLandscape = True 'v2.13
            bmReportPrinter = False 'v2.08D  don't print the damn thing.. just preview it for mgt
            ' The report-view width setting is raised to 11 only while the form opens, and the
            ' Finally block puts it back to 1.
            imRVWidthReportNumber = 11

            Try
                Call qfunOpenAForm(Me, "REPORTVIEW") 'uh folks we did it.
            Finally
                imRVWidthReportNumber = 1
                bmCancelPBar = False
                bmReportPrinter = bm2_11_3
                'v2.11.3 end
                'v2.13b
                bmLandscape = bm2_13
                'v2.13b end
            End Try


        Catch ex As Exception
            ' Any error while building the schedule or opening the view appears in a message box
            ' with the full exception text. The cleanup after this block still runs.
            Dim temp As String
            temp = ex.ToString & smFeed
            qsubOK(temp & qfunPadForBiggerMsgBox(100), "An error occurred")
        End Try

        ' Only ListView1 is listed for the font-size pass, so psubModColorSetFontSizes works on
        ' that control alone.
        alModColorChangeFontsForTheseForms = New System.Collections.ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        Call psubModColorSetFontSizes()


        smFormReportViewSortStuff = System.String.Empty 'v1.03
        'reinitializes 
        alMLVColumnNames = New System.Collections.ArrayList

        MLVColumns = New System.Collections.ArrayList

        MLV = New System.Collections.ArrayList

        MLVText = If(MLVText, System.String.Empty)

        salPage = New System.Collections.ArrayList

    End Sub

#End Region
End Class
