' Checks one pasted, delimited spreadsheet row at a time and, when it is a valid bond, fills the
' shared samRecord fields, packs them and appends the result to almRecords. Rows beginning GROUP
' instead add a subtotal line to ListView1 and stamp the group name onto the records just
' imported. Rows beginning RH- add a header line whose text is carried into the records that
' follow. GROUP and RH- rows add matching entries to alIDindex, alReDoArray and alPass1Interest,
' and each accepted bond adds its almRecords index to alIDindex. A row's errors are gathered into
' one string and appended in red to sRTB2, while printing the list view runs on a separate thread
' behind a progress bar.
Partial Public Class FormVALREREL49
    Inherits MasterForm

#Region "IMPORTbonds"

    ''' <summary>
    ''' Returns True only when the row passes every check and a packed record has been appended to
    ''' almRecords. Comment rows starting with #, GROUP and RH- rows, rows with fewer than six
    ''' fields, blank rows and rows with an empty column C all return False. Only rows that built up
    ''' error text count in iAmImportErrorCount. idorow is the row number used in messages and as
    ''' the default ID; iActualRow is passed on to the FASB change check.
    ''' </summary>
    Private Function pfunIsSamRecordOkayForBonds(ByVal idorow As Integer, ByVal sRow As String, ByVal iActualRow As Integer) As Boolean
        Dim bOK As Boolean = False
        Dim bErrorTitleDisplayed As Boolean = False
        Dim sError As String = ""

        Try
            Dim sArr() As String
            ' Fields are indexed from zero, so sArr(0) is spreadsheet column A, sArr(2) column C
            ' and sArr(17) column R; the -1 limit keeps every field.
            sArr = Split(sRow, cmChar, -1, CompareMethod.Text)

            ' samRecord is shared across rows, so clearing field 41 stops a new bond from carrying
            ' the group name written during the previous GROUP row.
            samRecord(41) = "" 'Clear. Group level bonds record.

            Dim ssingleT As String
            ssingleT = UCase(modfunRemoveExcelCharacters(sArr(0)))
            If Len(ssingleT) > 0 Then
                ' A leading # marks a comment row; it jumps to NOTOK with no error text, so it is
                ' skipped silently and not counted as an error.
                If ssingleT.Substring(0, 1) = "#" Then
                    GoTo NOTOK
                End If
            End If
            If Len(ssingleT) > 4 Then
                ' A GROUP row closes the bonds imported since the last GROUP row; Group(1) holds
                ' their count, and with none counted the row is ignored.
                If ssingleT.Substring(0, 5) = "GROUP" Then
                    If Group(1) = 0 Then
                        Return False
                    End If

                    Try
                        ' The subtotal lines are shown only when some record of the group was not
                        ' excluded; for example Group(1)=3 with iExcludedRecordsCount=3 skips the
                        ' display but still resets the counters below.
                        If Group(1) - iExcludedRecordsCount > 0 Then
                            Try
                                ' Group(10) is turned from a sum into an average by dividing by
                                ' Group(9); if the division throws, the weighted figure shows as
                                ' zero.
                                Group(10) = Group(10) / Group(9)
                            Catch
                                Group(10) = 0
                            End Try
                            Dim alvi As ListViewItem = New ListViewItem(sArr(0))
                            alvi.BackColor = ModColorST1
                            With alvi
                                .SubItems.Add(Format(Group(2), "#,##0.00"))
                                .SubItems.Add(Format(Group(3), "#,##0.00"))
                                .SubItems.Add(Format(Group(4), "#,##0.00"))
                                .SubItems.Add(Format(Group(5), "#,##0.00"))
                                .SubItems.Add(Format(Group(6), "#,##0.00"))
                                .SubItems.Add(Format(Group(7), "#,##0.00"))
                                .SubItems.Add("Count: " & Group(1))
                                .SubItems.Add("$Weighted:")
                                .SubItems.Add(Format(Group(10), "#0.00000"))
                                .SubItems.Add("")
                            End With
                            ' The subtotal row is coloured ModColorST1 and passed through
                            ' pfunLVBlue before ModInvokeListViewAddItem adds it.
                            ModInvokeListViewAddItem(ListView1, pfunLVBlue(alvi, 2, "3", False))

                            ' A blank row of eleven cells separates the subtotal from the next
                            ' group.
                            alvi = New ListViewItem(" ")
                            With alvi
                                'Blank.
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                            End With
                            ModInvokeListViewAddItem(ListView1, alvi)

                            ' Two Group entries, one for the subtotal and one for the blank row,
                            ' keep alIDindex and alPass1Interest in line with the rows added to
                            ' ListView1.
                            alIDindex.Add("Group")
                            alPass1Interest.Add("0.00")

                            alIDindex.Add("Group")
                            alPass1Interest.Add("0.00")

                        End If
                        ' Two copies of the row are stored, one per subtotal and blank line; this
                        ' runs whether or not the display step above ran.
                        alReDoArray.Add(sRow) 'Group
                        alReDoArray.Add(sRow)
                        ' Exclusions are counted per group, so the count restarts for the next
                        ' group.
                        iExcludedRecordsCount = 0

                        If Group(1) > 0 Then
                            ' The group's records are the last Group(1) entries of almRecords; for
                            ' example with 10 records and Group(1)=3, indexes 7 to 9 are unpacked
                            ' into samRecord, given the group name in field 41 and packed back in
                            ' place.
                            If almRecords.Count >= Group(1) Then
                                Dim j As Int32
                                Dim icnt As Int32
                                Dim icntTo As Int32
                                icntTo = almRecords.Count - 1
                                icnt = almRecords.Count - CInt(Group(1))
                                For j = icnt To icntTo
                                    modUnpack(almRecords(j))
                                    samRecord(41) = sArr(0)
                                    almRecords(j) = modPack()
                                Next

                            End If
                        End If

                        Dim i As Int32
                        ' All group totals are cleared so the next group starts summing from zero.
                        For i = 0 To UBound(Group)
                            Group(i) = 0
                        Next
                        ' A GROUP row never produces a bond, so False is returned without error
                        ' text.
                        Return False
                    Catch
                    End Try

                End If
            End If

            ' A row needs at least columns A to F (UBound 5) to supply the principal, term,
            ' income, rate and payment used below.
            If UBound(sArr) < 5 Then
                GoTo NOTOK
            End If

            ' A row made only of separators is skipped with no error.
            If Trim(sRow.Replace(cmChar, "")) = "" Then
                GoTo NOTOK
            End If


            ' These defaults are set before any checks; the column G and H handling below may
            ' replace them.
            samRecord(21) = "360" ' Default YearDays
            samRecord(20) = "2" 'Payment frequency default is End-Of-Period.
            ' Without an ID in column A, the ID becomes Row plus the row number, e.g. Row 12,
            ' which keeps blank IDs distinct for the duplicate check below.
            If Trim(sArr(0)) = "" Then
                samRecord(30) = "Row " & idorow
            Else
                samRecord(30) = modfunRemoveExcelCharacters(sArr(0))
            End If

            If bOKtoImportColumnHeaders Then
                If sArr(0) <> "" Then

                    Dim stmpRH As String
                    stmpRH = modfunRemoveExcelCharacters(sArr(0))

                    If Len(stmpRH) >= 3 Then
                        ' A column A value starting with RH- in any case is a report header. Its
                        ' text, with the prefix uppercased, is kept in sImportHeader and stored in
                        ' samRecord(32) of each bond imported after it. The row itself becomes a
                        ' twelve-cell line in ListView1.
                        If UCase(stmpRH.Substring(0, 3)) = "RH-" Then
                            sImportHeader = UCase(stmpRH.Substring(0, 3))
                            If Len(stmpRH) > 3 Then
                                sImportHeader &= stmpRH.Substring(3)
                            End If

                            Try

                                Dim alvi As ListViewItem = New ListViewItem(sImportHeader)
                                Dim i As Int32
                                For i = 1 To 11
                                    alvi.SubItems.Add(" ")
                                Next
                                ModInvokeListViewAddItem(ListView1, alvi)

                                ' The RH marker keeps alIDindex, alReDoArray and alPass1Interest
                                ' aligned with the header line just added to ListView1.
                                alIDindex.Add("RH")
                                alReDoArray.Add(sRow)
                                alPass1Interest.Add("0.00")
                                Return False

                            Catch
                            End Try
                        End If
                    End If

                End If
            End If

            'Skip the row if column C is empty.
            Try
                ' Rows dropped here return False with no error text and are not counted as errors.
                If Trim(sArr(2)) = "" Then
                    Return False
                End If
            Catch
                Return False
            End Try

            ' Pass 1 defaults
            samRecord(1) = "0.00000" 'Effective rate
            samRecord(2) = "0.00" 'Par
            samRecord(6) = "Z" 'Original Discount/premium flag. P,D,Z . Type=1 for samRecord(6)="Z"
            samRecord(16) = "0.00000" 'EIR - effective rate
            samRecord(15) = "0.00000" 'Running accruals for cumulative.
            samRecord(4) = "0.00" 'Original Discount/Amount
            samRecord(5) = "0.00" 'Original Premium/Amount
            'Debit/credit
            samRecord(9) = "None"
            'Credit/debit
            samRecord(10) = "None"

            ' These fields are reset because samRecord still holds the previous bond's values;
            ' samRecord(32) takes the latest RH- header, if any.
            samRecord(13) = ""
            samRecord(24) = "0.00"
            samRecord(25) = "0.00"
            samRecord(26) = "0.00"
            samRecord(27) = "0.00"
            samRecord(28) = "0.00"
            samRecord(29) = "0.00"
            samRecord(31) = ""
            samRecord(32) = sImportHeader
            samRecord(36) = "0.00"
            samRecord(37) = "" 'Issue cost/Prior recognition date
            ' Yield/cumulative
            samRecord(38) = "0.00000"
            samRecord(39) = "0.00000"
            samRecord(40) = "0.00000"
            samRecord(42) = ""
            ' Columns B to F are placed in the entry text boxes, which pfuntesttextboxes checks
            ' further down; the percent sign is removed from rate and payment, so 5.25% becomes
            ' 5.25.
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPrincipal, Trim(sArr(1)))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxTerm, sArr(2))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxIncome, sArr(3))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxRate, Trim(sArr(4).Replace("%", "")))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Trim(sArr(5).Replace("%", "")))
            ' An empty payment is set to 0.00 only for issue-cost imports; otherwise it is left
            ' for the text box check to judge.
            If Trim(TboxPayment.Text) = "" Then
                If Trim(TboxPayment.Text) = "" Then
                    If bDoingIssueCosts Or bColumnFisIssueCosts Then
                        ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, "0.00")
                    End If
                End If
            End If

            Dim sPayFrequency As String
            sPayFrequency = ""

            Dim iyeardayswarn As Integer
            Dim dyeardays As Double
            iyeardayswarn = UBound(sArr)
            dyeardays = 0
            ' Column G is optional. When present, 0 means 360, and a value that cannot be read as
            ' a number becomes 1, which falls to the error branch. For example 365 is stored as
            ' 365, while abc gives Invalid YearDays:abc.
            If UBound(sArr) > 5 Then
                ' check yeardays is 360, 365 or 366
                Try
                    dyeardays = CDbl(sArr(6))
                    If dyeardays = 0 Then
                        dyeardays = 360
                    End If
                Catch
                    dyeardays = 1 ' to trigger the warning
                End Try
                Select Case dyeardays
                    Case 360, 365, 366
                        samRecord(21) = Format(dyeardays, "#0")
                    Case Else
                        sError &= "Invalid YearDays:" & sArr(6) & smFeed
                End Select
            End If
            Try
                ' In yield mode column H is the payment frequency: 1, 2 or 4 are taken as given,
                ' and anything else, blank included, keeps 2. Outside yield mode the frequency is
                ' always 12, and column H is read further down as the debit account instead.
                If bUseYield Then
                    samRecord(20) = "2"
                    If UBound(sArr) > 6 Then
                        sPayFrequency = Trim(sArr(7))
                        Select Case sPayFrequency
                            Case "1", "2", "4"
                                samRecord(20) = sPayFrequency
                            Case Else
                                'Use default "2"
                        End Select
                    End If
                Else
                    'For FAFV use FAFV default "12"
                    samRecord(20) = "12"
                End If
            Catch
                sError &= "Invalid payment frequency." & smFeed
            End Try

            ' Text box errors join the same message, so all problems for the row are reported
            ' together.
            sError &= pfuntesttextboxes()

            Dim iCurrentNewRowID As Int32
            iCurrentNewRowID = -1
            ' The ID is compared exactly against every ID recorded so far in alIDNumbers. It is
            ' recorded before the later checks, so it counts as used even if the row is rejected
            ' further down, and the stored ID never carries the matured asterisk added later.
            If alIDNumbers.Count > 0 Then
                iCurrentNewRowID = alIDNumbers.IndexOf(samRecord(30))
            End If
            If iCurrentNewRowID < 0 Then
                alIDNumbers.Add(samRecord(30))
            Else
                sError &= "Column A ID/Description must be unique for each bond." & smFeed
                sError &= "    If bonds are related, append ""-A"" or ""-2"" to the second." & smFeed
            End If

            Dim sColumnR As String
            sColumnR = ""
            If sError = "" Then

                ' While the VALREREL53 columns A to G only mode is active, columns R onward are
                ' not read.
                If Not bmVALREREL53ColumnsAthruGonlyIsActive Then


                    'R column - EARLY AMORTIZATION DATE (optional 2nd date)
                    If UBound(sArr) > 16 Then
                        ' Column R must parse as a date and lie strictly after the begin date in
                        ' samRecord(3) and strictly before the maturity date in samRecord(22). Any
                        ' failure adds a message and clears sColumnR, and imError is reset so the
                        ' next date check starts from zero.
                        Try
                            If Trim(sArr(17)) <> "" Then
                                sColumnR = modDataTestImportDate(Trim(sArr(17)))
                                If imError <> 0 Then
                                    Dim imError1 As Int32
                                    imError1 = imError
                                    imError = 0
                                    sError &= "Invalid Column R Early Maturity date: " & sArr(17) & smFeed & "   " & modErrorMessage(imError1) & smFeed
                                    imError = 0
                                    sColumnR = ""
                                Else
                                    sColumnR = ChangeToMDY(sColumnR)
                                    If modDateYYYY(sColumnR) <= modDateYYYY(samRecord(3)) Then
                                        sError &= "Column R Early Maturity date: " & ShowAnyDate(sColumnR) & " must be later than Begin Date: " & ShowAnyDate(samRecord(3)) & smFeed
                                        imError = 0
                                        sColumnR = ""
                                    ElseIf modDateYYYY(sColumnR) >= modDateYYYY(samRecord(22)) Then
                                        sError &= "Column R Early Maturity date: " & ShowAnyDate(sColumnR) & " must be earlier than Maturity Date: " & ShowAnyDate(samRecord(22)) & smFeed
                                        imError = 0
                                        sColumnR = ""
                                    End If
                                End If
                            End If
                        Catch
                            sColumnR = ""
                        End Try
                    End If

                    'S column - gain on sale goes to samRecord(36)
                    If UBound(sArr) > 17 Then
                        Try
                            If Trim(sArr(18)) <> "" Then
                                Dim dGainOnSale As Double
                                ' Column S must be numeric; it is stored with two decimals and
                                ' thousands separators, so 1234.5 becomes 1,234.50.
                                dGainOnSale = CDbl(sArr(18))
                                samRecord(36) = Format(dGainOnSale, "#,##0.00")
                            End If
                        Catch
                            sError &= "Invalid Column S GainOnSale: " & sArr(18) & smFeed
                            samRecord(36) = "0.00"
                        End Try
                    End If

                    If UBound(sArr) > 19 Then
                        ' Columns T and U are passed only when the row reaches column U, together
                        ' with samRecord(1); any message returned joins the row's errors.
                        sError &= ModFASBConvertibleBonds.ModfunFASBConvertibleBondsTestField3738(sArr(19), sArr(20), samRecord(1))
                    End If


                Else
                    'When bmVALREREL53ColumnsAthruGonlyIsActive
                    sError &= ModFASBConvertibleBonds.ModfunFASBConvertibleBondsTestField3738("", "", samRecord(1))
                End If
            End If

            If sError = "" Then

                'ISSUE COST
                If bDoingIssueCosts Then

                    Dim dissuecost As Double
                    dissuecost = 0
                    If UBound(sArr) > 13 Then
                        Try
                            If Trim(sArr(14)) <> "" Then
                                dissuecost = CDbl(Trim(sArr(14)))
                            End If
                        Catch
                            dissuecost = 0
                            sError &= "Invalid Column O Issue Cost: " & sArr(14) & smFeed
                        End Try
                    End If

                    samRecord(6) = "Z"
                    samRecord(4) = "0.00"
                    samRecord(5) = "0.00"
                    samRecord(8) = "0.00"
                    samRecord(27) = samRecord(2)
                    samRecord(28) = "100.00000"
                    samRecord(29) = samRecord(2)
                    ' A positive cost is a premium and a negative one a discount; samRecord(29)
                    ' becomes par plus or minus the cost. samRecord(28) is then rescaled to a
                    ' percentage of par: par 1,000.00 with cost 20 gives P, 1,020.00 and
                    ' 102.00000, and cost -20 gives D, 980.00 and 98.00000.
                    If dissuecost > 0 Then
                        samRecord(6) = "P"
                        samRecord(5) = Format(dissuecost, "#,##0.00")
                        samRecord(29) = Format(CDbl(samRecord(2)) + dissuecost, "#,##0.00")
                        samRecord(28) = samRecord(29)
                        samRecord(8) = Format(dissuecost, "#,##0.00") 'column 3
                    End If
                    If dissuecost < 0 Then
                        samRecord(6) = "D"
                        dissuecost = dissuecost * -1
                        samRecord(4) = Format(dissuecost, "#,##0.00")
                        samRecord(29) = Format(CDbl(samRecord(2)) - dissuecost, "#,##0.00")
                        samRecord(28) = samRecord(29)
                        samRecord(8) = Format(dissuecost, "#,##0.00")
                    End If
                    If dissuecost <> 0 Then
                        Try
                            ' If this division throws, the price falls back to 100.
                            samRecord(28) = Format(CDbl(samRecord(28)) / CDbl(samRecord(2)) * 100, "#0.00000")
                        Catch
                            samRecord(28) = "100.00000"
                        End Try
                    End If
                End If

                If bUseYield = False Then
                    'For FAFV, use the note rate as EIR
                    dEIR = dnoterate
                    samRecord(16) = Format(dEIR, "#0.00000") ' default
                End If


                If sError = "" Then

                    ' Default accounts depend on the premium/discount flag and RB6. With RB6
                    ' checked, a premium debits MyIncome and a discount debits MyExpense, and
                    ' these swap when it is unchecked. A Z record keeps None on both sides unless
                    ' the columns below name accounts.
                    If samRecord(6) = "P" Then
                        If RB6.Checked Then
                            samRecord(9) = "MyIncome"
                            samRecord(10) = "MyPremiums"
                        Else
                            samRecord(9) = "MyExpense"
                            samRecord(10) = "MyPremiums"
                        End If
                    End If
                    If samRecord(6) = "D" Then
                        If RB6.Checked Then
                            samRecord(9) = "MyExpense"
                            samRecord(10) = "MyDiscounts"
                        Else
                            samRecord(9) = "MyIncome"
                            samRecord(10) = "MyDiscounts"
                        End If
                    End If
                    If UBound(sArr) > 6 And Not bUseYield Then
                        If Trim(sArr(7)) <> "" Then
                            samRecord(9) = Trim(sArr(7))
                        End If
                    End If
                    If UBound(sArr) > 7 Then
                        If Trim(sArr(8)) <> "" Then
                            samRecord(10) = Trim(sArr(8))
                        End If
                    End If
                    ' Issue-cost imports replace those accounts with their own defaults, which
                    ' columns P and Q can override.
                    If bDoingIssueCosts Then
                        samRecord(9) = "MyCostsP&LAccount"
                        samRecord(10) = "MyCostsDeferralAccount"
                        If UBound(sArr) > 14 Then
                            If Trim(sArr(15)) <> "" Then
                                samRecord(9) = Trim(sArr(15))
                            End If
                        End If
                        If UBound(sArr) > 15 Then
                            If Trim(sArr(16)) <> "" Then
                                samRecord(10) = Trim(sArr(16))
                            End If
                        End If
                    End If


                    Dim sAccrueFromdate As String
                    Dim sradio4 As String
                    Dim sradio5 As String
                    Dim sradio6 As String
                    Dim sradio7 As String
                    ' The accrual settings default to the begin date and fixed labels; columns K
                    ' to N override them in that order, with column M feeding sradio7 and column N
                    ' feeding sradio6.
                    sAccrueFromdate = samRecord(3)
                    sradio4 = "AccrualCredit"
                    sradio5 = "AccrualDebit"
                    sradio6 = "ParDebit"
                    sradio7 = "ParCredit"
                    'AccrueFrom Col J optional
                    If UBound(sArr) > 9 Then
                        If Trim(sArr(10)) <> "" Then
                            sradio4 = sArr(10)
                        End If
                    End If
                    If UBound(sArr) > 10 Then
                        If Trim(sArr(11)) <> "" Then
                            sradio5 = sArr(11)
                        End If
                    End If
                    If UBound(sArr) > 11 Then
                        If Trim(sArr(12)) <> "" Then
                            sradio7 = sArr(12)
                        End If
                    End If
                    If UBound(sArr) > 12 Then
                        If Trim(sArr(13)) <> "" Then
                            sradio6 = sArr(13)
                        End If
                    End If

                    ' Column J accrue-from date is ignored while VALREREL53 is active. The begin date
                    ' in samRecord(3) is used instead.
                    If Not bmVALREREL53IsActive Then
                        If UBound(sArr) > 8 Then
                            If Trim(sArr(9)) <> "" Then
                                ' A bad column J date adds an error, and a good one is converted
                                ' with ChangeToMDY.
                                sAccrueFromdate = modDataTestImportDate(sArr(9))
                                If imError <> 0 Then
                                    Dim imError1 As Int32
                                    imError1 = imError
                                    imError = 0
                                    sError &= "Invalid AccrueFrom date: " & sArr(9) & smFeed & "   " & modErrorMessage(imError1) & smFeed
                                    imError = 0
                                Else
                                    sAccrueFromdate = ChangeToMDY(sAccrueFromdate)
                                End If
                            End If
                        End If
                    End If

                    Dim sConvertyFASB1 As String

                    sConvertyFASB1 = ""
                    ' The FASB change check reads this row from alPastedArray by iActualRow rather
                    ' than from sArr, and any message it returns stops the record being added.
                    sConvertyFASB1 = modfunFASBChangesIntoBondArray("P", iActualRow, alPastedArray)
                    If Trim(sConvertyFASB1) <> "" Then
                        sError &= sConvertyFASB1
                    End If

                    If sError = "" Then

                        ' samRecord(13) joins the accrue-from date and the four labels with smdot,
                        ' in the order date, radio4, radio5, radio6, radio7.
                        samRecord(13) = sAccrueFromdate & smdot & sradio4 & smdot & sradio5 & smdot & sradio6 & smdot & sradio7
                        samRecord(31) = sColumnR

                        ' Called only after samRecord(13) and samRecord(31) are set and before the
                        ' record is packed, with the yield flag, the report date sCalcDate and the
                        ' column R date.
                        modfunFASBConvertibleBondStraightLinePaymentStream(bUseYield, sCalcDate, sColumnR)

                        Dim date1 As String
                        date1 = sCalcDate 'Reports
                        ' Maturity is judged by year and month against sCalcDate. A maturity date
                        ' in the same month as the report date counts in iMatured even if it falls
                        ' later in that month. Otherwise a column R month at or before the report
                        ' month counts in iMaturedEarly, and either way the ID gets an asterisk.
                        If modDateYYMM(samRecord(22)) <= modDateYYMM(date1) Then
                            iMatured += 1
                            samRecord(30) &= "*" ' Add an asterisk to show has matured.
                        ElseIf sColumnR <> "" AndAlso modDateYYMM(sColumnR) <= modDateYYMM(date1) Then
                            iMaturedEarly += 1
                            samRecord(30) &= "*" ' Add an asterisk to show has matured.
                        End If

                        ' alIDindex receives the new record's index as text, e.g. 0 for the first
                        ' record, alongside the Group and RH markers added for other rows.
                        almRecords.Add(modPack())
                        alIDindex.Add(CStr(almRecords.Count - 1))
                        bOK = True

                    End If
                End If

            End If

' Comment rows and rows that are too short or blank arrive here with bOK still False and no error
' text.
NOTOK:


        Catch xError As Exception
            ' An unexpected exception becomes part of the row's error text, so it is reported like
            ' a validation error.
            sError &= xError.ToString & smFeed
            bOK = False
        End Try

        If bErrorTitleDisplayed Then
            qsubDoing(False, "")
        End If

        Dim sNameID As String
        sNameID = samRecord(3) & "  -  " & samRecord(22)

        ' Errors are written only for positive row numbers; each reported row adds a red bold
        ' heading to sRTB2 and increments iAmImportErrorCount.
        If sError <> "" And idorow > 0 Then
            sRTB2 &= cmRed & cmBold & "ERROR for the record on Row " & idorow & smFeed

            ' When copying starts from a row other than 1 and the failing row is that first copied
            ' row, a hint is added that a header row needs Copy from row set to 1. A non-numeric
            ' box value just skips the hint.
            If Trim(TboxCopyRow.Text) <> "1" Then

                Try
                    Dim iint As Int32
                    iint = CInt(TboxCopyRow.Text)
                    If idorow = iint Then
                        sRTB2 &= "     NOTE: If the first copied row is a column header row, ""Copy from row"" (above) must be set to ""1"" in order for the system to treat as text." & smFeed
                    End If
                Catch
                End Try
            End If
            sRTB2 &= sError
            bOK = False
            iAmImportErrorCount += 1
        End If
        Return bOK
    End Function


#End Region


    ''' <summary>
    ''' Stores buseRV in bUseReportView, creates a thread for psubPrintListViewThreadStart and calls
    ''' qsubPBarStartoThread. It then applies font sizes for ListView1, resets salPage and the
    ''' cancel flag, and restores the cursor.
    ''' </summary>
    Private Sub psubPrintListView(ByVal buseRV As Boolean)
        bUseReportView = buseRV
        Cursor = Cursors.WaitCursor
        bmCancelPBar = False
        ' The thread is only constructed and stored in moddata.oThread here; this method never
        ' calls Start on it.
        moddata.oThread = New System.Threading.Thread(AddressOf psubPrintListViewThreadStart)
        qsubPBarStartoThread(Me, "Report")
        imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(Me.ListView1)
        psubModColorSetFontSizes()

        salPage = New ArrayList
        bmCancelPBar = False
        qsubDoing(False, "")
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Opens the progress bar, clears imError and the cancel flag, runs the print, then closes the
    ''' progress bar. An exception is handed to qsubThreadExError instead of leaving the thread, and
    ''' imError is cleared afterwards either way.
    ''' </summary>
    Private Sub psubPrintListViewThreadStart()
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            psubPrintListViewThread()
            qsubPBarEndoThread()
        Catch xError As Exception
            qsubThreadExError(xError.Message, xError.ToString)
        End Try
        imError = 0

    End Sub
End Class
