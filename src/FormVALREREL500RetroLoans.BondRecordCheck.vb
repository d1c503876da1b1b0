' Checks one imported spreadsheet row for the bond report and, when it passes, turns it into a
' packed record that is appended to almRecords. The row arrives as a cmChar-delimited string.
' Blank, comment and keyword rows are skipped, GROUP rows close off the records gathered since the
' last group, and RH- rows set the header that later records carry. Data rows are loaded into the
' shared samRecord array and the form text boxes, then validated, then passed through
' pfunBuildExcelInterface and modExcelVALREREL500, whose period rows fill the principal, coupon
' and balance fields. The function relies on form-level state that persists between calls
' (samRecord, alIDNumbers, Group, sImportHeader, sRTB2), so rows must be fed in sheet order, with
' iActualRow pointing into alPastedArray, where the SCHEDULE and PAYMENTS rows after a record are
' read.
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing
Imports System.Math
Imports System.Drawing.Printing
Partial Public Class FormVALREREL500RetroLoans
    Inherits MasterForm


    ''' <summary>
    ''' Returns True only when the row has been packed and appended to almRecords. Skipped rows, RH-
    ''' header rows, GROUP rows and rejected rows all return False. idorow is the sheet row number
    ''' used in messages and in the optional "[n]" ID suffix. sRow is the raw cmChar-delimited row.
    ''' iActualRow is this row's zero-based position in alPastedArray, which lets the function look
    ''' ahead to the SCHEDULE and PAYMENTS rows that follow it. Errors raised inside the main body
    ''' are caught, written to sRTB2 and counted in iAmImportErrorCount rather than passed to the
    ''' caller.
    ''' </summary>
    Private Function pfunIsSamRecordOkayForBonds(ByVal idorow As Integer, ByVal sRow As String, ByVal iActualRow As Integer) As Boolean
        Dim bok As Boolean = False
        Dim bdoingmultiples As Boolean = False
        Dim smerror As String = ""
        Dim bIsOmnibusModificationLine As Boolean = False
        ' Resets the per-record form-level values (coupon interest, OID amortization figures,
        ' issue-cost balance, EIR message, worksheet location) so nothing from the previous row
        ' carries into this one. These fields outlive the call, so the reset must come before any
        ' of them are read or filled again.
        bmThisRecordHadPartialCallInterestReversal = False
        dMyCouponInterest = 0
        smOIDFirstAmortizationMonth = ""
        dmOIDFirstMonthReductionAmount = 0
        dmOIDFirstMonthReductionForSchedule = 0
        bmIncludeCalendarGraphInterest = True
        dOIDaccumulated = 0
        dOIDthisperiod = 0
        dIssueCostBalance = 0
        smRecalculatingCostBasisEIRerrormessage = ""
        sWorksheetName = ""
        sWorksheetRow = ""
        Dim sa(2) As String
        Try
            ' Each cell of the row becomes one element of sa, so sa(0) is column A, sa(1) is
            ' column B and so on. The UBound(sa) checks further down guard reads of columns that a
            ' short row does not have.
            sa = Split(sRow, cmChar)
            ' Index 41 holds the group name, which is stamped on records when a later GROUP row
            ' closes their group, so it starts empty for each new row.
            samRecord(41) = ""
            ' k is column A with spreadsheet characters stripped and then upper-cased. It drives
            ' the comment and GROUP tests, while the keyword test below uses the raw upper-cased
            ' cell instead.
            Dim k As String = UCase(modfunRemoveExcelCharacters(sa(0)))
            ' A blank column A leaves through Exit Try with smerror still empty, so the row is
            ' skipped silently: the function returns False and no error is logged or counted.
            If Trim(sa(0)) = "" Then
                Exit Try
            End If
            If Len(k) > 0 Then
                Dim badd As Boolean = True
                ' In omnibus mode, a cell that starts with "#$" and is longer than two characters
                ' is a modification line and must not be treated as a comment. For example
                ' "#$LOAN7" goes on to processing, while "#note" and a bare "#$" leave silently.
                If bmVALREREL72IsOmnibus Then
                    If Len(k) > 2 Then
                        If k.Substring(0, 2) = "#$" Then
                            badd = False
                        End If
                    End If
                End If
                ' Any other column A starting with # is a comment row and leaves without an error.
                If k.Substring(0, 1) = "#" Then
                    If badd Then
                        Exit Try
                    End If
                End If
                ' These keywords mark helper rows, not records. SCHEDULE and PAYMENTS rows are
                ' read later as look-ahead rows of the record above them, so they must be skipped
                ' when the loop reaches them on their own.
                Select Case UCase(sa(0))
                    Case "MONTH", "SCHEDULE", "PAYMENTS", "COLUMN NUMBERS"
                        Exit Try
                End Select
            End If
            ' A column A starting with GROUP (five characters or more) closes the group of records
            ' collected since the previous GROUP row. If Group(1) has counted no records, the row
            ' is ignored and returns False.
            If Len(k) > 4 Then
                If k.Substring(0, 5) = "GROUP" Then
                    If Group(1) = 0 Then
                        Return False
                    Else
                        ' If anything in this branch throws, the empty Catch lets control fall
                        ' through to the data-row checks below instead of returning False.
                        Try
                            Dim iGROUP As Integer = ListView1.Items.Count
                            ' Group totals are shown only when the group still has records after
                            ' the excluded ones are subtracted. A failure while showing them is
                            ' swallowed, so the group reset below still happens.
                            If Group(1) - iExcludedRecordsCount > 0 Then
                                Try
                                    psubDisplayGroupTotals(sa(0), sRow)
                                Catch ex As Exception
                                    ex.ToString()
                                End Try
                                If 1 = 0 Then
                                    If Group(10) <> 0 Then
                                        Try
                                            Group(10) = Group(10) / Group(9)
                                        Catch
                                            Group(10) = 0
                                        End Try
                                    End If
                                    Dim lvi As ListViewItem = pfunLVNewWHITEFiller(sa(0))
                                    lvi.BackColor = ModColorST1
                                    With lvi
                                        .SubItems.Add("Count: " & Group(1))
                                        .SubItems.Add(Format(Group(2), "#,##0.00"))
                                        If RBPremiumIsMinus.Checked Then
                                            .SubItems.Add(Format(dGroupRecognitionDiscounts - dGroupRecognitionPremiums, "#,##0.00"))
                                        Else
                                            .SubItems.Add(Format(Group(3), "#,##0.00"))
                                        End If
                                        .SubItems.Add(Format(Group(4), "#,##0.00"))
                                        .SubItems.Add(Format(Group(5), "#,##0.00"))
                                        .SubItems.Add(Format(Group(6), "#,##0.00"))
                                        .SubItems.Add(Format(Group(7), "#,##0.00"))
                                        .SubItems.Add(" ")
                                        .SubItems.Add("$Weighted:")
                                        .SubItems.Add(Format(Group(10), "#0.00000"))
                                        .SubItems.Add("")
                                        If bField45Active Then
                                            .SubItems.Add(Format(Group(11), "#,##0.00"))
                                        Else
                                            .SubItems.Add("")
                                        End If
                                        If bField46Active Then
                                            .SubItems.Add(Format(Group(12), "#,##0.00"))
                                        Else
                                            .SubItems.Add("")
                                        End If
                                        If bField47Active Then
                                            .SubItems.Add(Format(Group(13), "#,##0.00"))
                                        Else
                                            .SubItems.Add("")
                                        End If
                                        If bmCostBasisAccounting Then
                                            .SubItems.Add(Format(Group(14), "#,##0.00"))
                                        Else
                                            .SubItems.Add("")
                                        End If
                                        dGroupRecognitionDiscounts = 0
                                        dGroupRecognitionPremiums = 0
                                    End With
                                    If Group(3) < 0 Then
                                        modLVAdd(ListView1, pfunLVBlue(lvi, 3, "9", False))
                                    Else
                                        modLVAdd(ListView1, pfunLVBlue(lvi, 3, "3", False))
                                    End If
                                    lvi = pfunLVNewWHITEFiller(" ")
                                    With lvi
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
                                        .SubItems.Add(" ")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")

                                    End With
                                    modLVAdd(ListView1, lvi)
                                    alIDindex.Add("Group")
                                    alPass1Interest.Add("0.00")
                                    alIDindex.Add("Group")
                                    alPass1Interest.Add("0.00")

                                End If
                            End If
                            ' The recognition totals and the excluded count are cleared for the
                            ' next group whether or not totals were shown.
                            dGroupRecognitionDiscounts = 0
                            dGroupRecognitionPremiums = 0
                            iExcludedRecordsCount = 0
                            ' Stamps the group name into index 41 of the last Group(1) records.
                            ' Each record is unpacked into samRecord, changed and repacked in
                            ' place. Example: with 10 records in almRecords and Group(1) = 3,
                            ' positions 7, 8 and 9 get the name. If fewer records exist than the
                            ' count, none are stamped.
                            If Group(1) > 0 Then
                                If almRecords.Count >= Group(1) Then
                                    For l As Integer = almRecords.Count - CInt(Group(1)) To almRecords.Count - 1
                                        Call modUnpack(almRecords(l))
                                        samRecord(41) = sa(0)
                                        almRecords(l) = modPack()
                                    Next
                                End If
                            End If
                            ' Every slot of the Group array is zeroed and psubZeroTheGroupTotals
                            ' is called before returning False, so the next group starts counting
                            ' from zero.
                            For iGROUP = 0 To UBound(Group)
                                Group(iGROUP) = 0
                            Next
                            Call psubZeroTheGroupTotals()
                            Return False
                        Catch

                        End Try
                    End If

                End If
            End If

            'Exit to skip rows without expected data starting in column E
            If UBound(sa) < 5 Then
                Exit Try
            End If
            ' A row made only of delimiters and spaces, such as one with nothing but empty
            ' trailing cells, is also skipped without an error.
            If Trim(sRow.Replace(cmChar, "")) = "" Then
                Exit Try
            End If
            ' Sets the worksheet name and row shown in error reports. When several sheets were
            ' imported, the last cell of the row may carry a tag of the form EFN/sheet index/row.
            ' For example "EFN/2/57" looks up entry 2 of alExcelFileNamesAndSheets, takes its
            ' second cmChar field as the sheet name and reports row 57. A tag that fails to parse
            ' is ignored, and the location stays blank.
            If bmOkayToImportMultipleWorksheets Then
                If alExcelFileNamesAndSheets.Count > 1 Then
                    Try
                        Dim ix As Integer = UBound(sa)
                        If ix > 1 Then
                            Dim asb() As String = Split(sa(ix), "/")
                            ' ix is reused: first as the index of the last cell, then as the sheet
                            ' index taken from the tag.
                            If asb(0) = "EFN" Then
                                ix = CInt(asb(1))
                                Dim iy As Integer = CInt(asb(2)) 'returns the row that was evaluated 
                                sWorksheetRow = asb(2)
                                asb = Split(alExcelFileNamesAndSheets(ix), cmChar)
                                sWorksheetName = asb(1) 'this is the worksheet name
                            End If
                        End If
                    Catch ex As Exception

                    End Try

                Else
                    ' With only one sheet, the location comes from sSingleWorksheetName and the
                    ' idorow argument instead of a tag.
                    sWorksheetName = sSingleWorksheetName
                    sWorksheetRow = Format(idorow, "#,##0")
                End If
            End If
            ' These are defaults that the year-days and frequency columns below may override.
            samRecord(21) = "360" '360 day year
            samRecord(20) = "2"   '2 payments per year
            If Trim(sa(0)) = "" Then
                samRecord(30) = "Row " & idorow
            Else
                ' The record ID in index 30 is the cleaned column A. With bAppendRowNumber the
                ' sheet row is added, so "ABC" on row 12 becomes "ABC [12]", which also lets
                ' otherwise identical descriptions pass the uniqueness check below.
                samRecord(30) = modfunRemoveExcelCharacters(sa(0))
                If bAppendRowNumber Then samRecord(30) &= " [" & Format(idorow, "#0") & "]"
            End If
            ' Header detection needs bOKtoImportColumnHeaders; without it an RH- row is handled as
            ' an ordinary data row. The prefix is upper-cased and the rest kept as typed, so
            ' "rh-Municipals" becomes "RH-Municipals". sImportHeader keeps this text for index 32
            ' of every following record until the next header row.
            If bOKtoImportColumnHeaders Then
                If sa(0) <> "" Then 'see if this is a column header row
                    Dim sCompare As String = modfunRemoveExcelCharacters(sa(0))
                    If Len(sCompare) >= 3 Then
                        If UCase(sCompare.Substring(0, 3)) = "RH-" Then
                            sImportHeader = UCase(sCompare.Substring(0, 3))
                            If Len(sCompare) > 3 Then sImportHeader &= sCompare.Substring(3)
                            Try
                                Dim lvi As ListViewItem = pfunLVNewWHITEFiller(sImportHeader)
                                For i As Integer = 1 To 11
                                    lvi.SubItems.Add(" ")
                                Next
                                modLVAdd(ListView1, lvi)
                                ' The header gets its own list row with eleven blank sub-items.
                                ' alIDindex and alPass1Interest each get one entry for that one
                                ' row, "RH" marks it as a header rather than a record position,
                                ' and the raw row text is kept in alReDoArray.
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
            Try

                ' Column C is the begin date, as the modification messages further down call it. A
                ' row without it returns False without logging an error.
                If Trim(sa(2)) = "" Then
                    Return False  'changed 2/27/06  data not ready to import
                End If

            Catch
                Return False
            End Try

            ' Every optional field gets a fixed default before any column is read, because
            ' samRecord is shared across rows and would otherwise keep the previous record's
            ' values. Indexes not assigned here, such as 3 and 22, which the date checks compare
            ' against, are not reset by this block.
            samRecord(1) = "0.00000"        'column B next accrue  (prev. operational coupon)
            samRecord(2) = "0.00"           'column C Par

            samRecord(6) = "Z"              'ZeroCoupon added 1/14/09
            samRecord(16) = "0.00000"       'column Q effective interest rate  present yield
            samRecord(15) = "0.00000"       'column P nextcoupon (planned coupon)
            samRecord(4) = "0.00"           'column E Income For Assets = prem/disc amortization
            samRecord(5) = "0.00"           'column F Expense For Liabilities = premDisc amortization
            samRecord(9) = "None"           'column U acct codes debit
            samRecord(10) = "None"          'column U acct codes credit
            samRecord(13) = ""              'blank field
            samRecord(24) = "0.00"          'principal
            samRecord(25) = "0.00"          'premdisc balance
            samRecord(26) = "0.00"          'premdisc interest
            samRecord(27) = "0.00"          'blank
            samRecord(28) = "0.00"          'fee
            samRecord(29) = "0.00"          'column N final balance
            samRecord(31) = ""              'column H sale/call rpayoff date
            samRecord(32) = sImportHeader  'column I column header of group or cusip number
            samRecord(33) = "0.00"           'Column J Original Issue Discount amount.
            samRecord(34) = "0.00000"       'column K OID effective yield.
            samRecord(36) = "0.00"          'column M Gain On sale
            samRecord(37) = ""              'column X use cost basis
            samRecord(38) = "0.00000"       'column X Original First call
            samRecord(39) = "0.00000"       'column X Original Second call
            samRecord(40) = "0.00000"       'column X Original Liquidation yield
            samRecord(42) = ""              'column X calculated data show'
            samRecord(43) = ""              'column Y call date
            samRecord(44) = "100.00"        'column Y call price
            samRecord(45) = "0.00"          'column AC purchased interest
            samRecord(46) = "0.00"          'column AB sale roceeds
            samRecord(47) = "0.00"          'column AB realized G/L
            samRecord(53) = ""              'column AM ois issuedate
            samRecord(54) = "0.00"          'column AN issue price
            samRecord(55) = "0.00"          'column AO basis
            samRecord(56) = ""              'column AP nextcoupon
            samRecord(57) = ""              'column AQ coupon frequency
            samRecord(58) = "0.00"          'column AR purchased interest
            samRecord(59) = ""              'column AS matured date
            samRecord(60) = ""              'column AT matured type\
            samRecord(61) = ""              'column AU scheduled nominal
            samRecord(62) = "0.00"          'column AV remaining 
            samRecord(63) = ""              'column AW calculate interest vs accrete discount
            samRecord(64) = ""              'column AX Liq nom
            samRecord(65) = ""              'column AY Liq nom
            samRecord(66) = ""              'column AZ Liq nom
            samRecord(67) = "0.00"          'column BA effective int/discount for month
            samRecord(68) = ""              'column BB trading or afs category
            samRecord(69) = ""             'column bb ias 39 category
            samRecord(70) = "0.00000"       'column bd eir 
            samRecord(71) = "0.00000"       'column bc eir 
            samRecord(72) = "0"
            samRecord(73) = "0"
            samRecord(74) = "0"
            samRecord(75) = "0.00"
            '^^^^ end of excel format CSV

            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPrincipal, Trim(sa(1)))
            ' Columns B to F are pushed into the form text boxes through the invoke helpers. B, E
            ' and F are trimmed, and a percent sign is dropped from E and F, so "5.25%" goes in as
            ' "5.25".
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxTerm, sa(2))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxIncome, sa(3))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxRate, Trim(sa(4).Replace("%", "")))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Trim(sa(5).Replace("%", "")))
            ' An empty column F becomes 0.00 when that column holds issue costs or acquisition
            ' costs, so such rows do not carry a blank payment value.
            If Trim(TboxPayment.Text) = "" Then
                If bDoingIssueCosts Or bColumnFisIssueCosts Then
                    ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, "0.00")
                End If
            End If
            'acquisition costs rarely start out at 0
            If Trim(TboxPayment.Text) = "" Then
                If bColumnFisAcquisitionCosts Then
                    ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, "0.00")
                End If
            End If
            Dim sMsg As String = ""
            Dim ib2 As Integer = UBound(sa)
            Dim yeardays As Double = 0
            ' Column G, when present, sets the day-count year. A blank, unreadable or zero value
            ' falls back to 360. The values 360, 365 and 366 are stored in index 21; anything
            ' else, such as 364, adds an error and leaves index 21 at its default of 360.
            If UBound(sa) > 5 Then
                Try
                    yeardays = CDbl(sa(6))
                    If yeardays = 0 Then
                        yeardays = 360
                    End If
                Catch
                    yeardays = 360
                End Try
                Dim tyd As Double = yeardays
                If tyd <> 360 Then
                    If tyd <> 365 Then
                        If tyd <> 366 Then
                            smerror &= "Invalid YearDays:" & sa(6) & smFeed
                        Else
                            samRecord(21) = Format(yeardays, "#0")
                        End If
                    Else
                        samRecord(21) = Format(yeardays, "#0")
                    End If
                Else
                    samRecord(21) = Format(yeardays, "#0")
                End If
            End If
            Try
                ' With bUseYield, column H may set payments per year to 1, 2 or 4; any other
                ' value, such as 3, silently keeps the default of 2. Without bUseYield the
                ' frequency is set to 12.
                If bUseYield Then
                    samRecord(20) = "2"
                    If UBound(sa) > 6 Then
                        sMsg = Trim(sa(7))
                        If sMsg = "1" Or sMsg = "2" Or sMsg = "4" Then samRecord(20) = sMsg
                    End If
                Else
                    samRecord(20) = "12"
                End If
            Catch
                smerror &= "Invalid payment frequency." & smFeed
            End Try
            ' The asterisk check looks at the final ID, including any row number appended above.
            If InStr(samRecord(30), "*") > 0 Then
                smerror &= "An * is reserved for the system and not allowed in Column A description: " & samRecord(30) & smFeed
            End If
            ' pfuntesttextboxes is called only when no earlier check failed. Its result replaces
            ' the still-empty smerror, so it neither duplicates nor hides an earlier message.
            If smerror = "" Then
                smerror = pfuntesttextboxes()
            End If

            'now do the date commands
            Dim slastdate As String = sa(0)
            ' In omnibus mode, a "#$" row modifies the record above it. It takes the previous ID
            ' from alIDNumbers so the uniqueness test below finds that ID instead of rejecting the
            ' row. This needs at least two stored IDs; otherwise the "#$" text stays as the ID, is
            ' not found, and the row is rejected for having no previous record.
            If bmVALREREL72IsOmnibus Then
                If Len(sa(0)) > 1 Then
                    If Trim(sa(0).Substring(0, 2)) = "#$" Then
                        bIsOmnibusModificationLine = True
                        If alIDNumbers.Count > 1 Then
                            'replace column A descriptor with the previous line descriptor for proper loading of past modification.
                            samRecord(30) = alIDNumbers(alIDNumbers.Count - 1)
                        End If
                    End If
                End If
            End If
            Dim iSearch As Integer = -1
            ' alIDNumbers holds every ID seen so far, including those of rows that failed later,
            ' so a repeated ID is rejected even when its first row had errors. A modification row
            ' that found its target adds that ID a second time. Example: with IDs A and B stored,
            ' "#$X" takes B, and B is appended again.
            If alIDNumbers.Count > 0 Then iSearch = alIDNumbers.IndexOf(samRecord(30))
            'if we find an existing CUSIP number we add to the relationship
            If iSearch < 0 Or bIsOmnibusModificationLine Then
                Dim bokToAddtoarray As Boolean = True
                If iSearch < 0 Then
                    If bIsOmnibusModificationLine Then
                        bokToAddtoarray = False
                        smerror &= "A #$ modification requires a previous record to modify." & smFeed
                    End If
                End If
                If bokToAddtoarray Then
                    alIDNumbers.Add(samRecord(30)) 'upcoming sequence of check to obtain unique CUSIP Description
                End If
            Else
                smerror &= "Column A ID/Description must be unique for each record." & smFeed
                If bmVALREREL72IsOmnibus Then
                    smerror &= "    If records are related, append ""-A"" or ""-2"" to the second (bearing in mind totals may be inflated)." & smFeed
                Else
                    smerror &= "    If records are related, append ""-A"" or ""-2"" to the second (bearing in mind totals will be inflated)." & smFeed
                End If
            End If

            Dim sColumMsg1 As String = "Invalid column "
            Dim sDateEarlySale As String = ""
            Dim bDoOkayWithEarlySaleDate As Boolean = True

            If Not bDoOkayWithEarlySaleDate Then
                If smerror = "" Then
                    If Not bmVALREREL53ColumnsAthruGonlyIsActive Then
                        ' The early sale date sits at index 17 in the full layout and at index 7
                        ' when bmVALREREL53IsActive. It must be on or after the begin date in
                        ' index 3 and strictly before the maturity date in index 22. Any failure
                        ' clears sDateEarlySale, so later checks treat the record as unsold.
                        Dim icol As Integer = 16
                        If bmVALREREL53IsActive Then
                            icol = 6
                        End If
                        If UBound(sa) > icol Then   'column H
                            Try
                                If Trim(sa(icol + 1)) <> "" Then
                                    sDateEarlySale = ModDataTestImportDate(Trim(sa(icol + 1)))
                                    If imError <> 0 Then
                                        Dim ie1 As Integer = imError
                                        imError = 0
                                        smerror &= sColumMsg1 & icol + 1 & " Early Sale/Redeem date: " & sa(icol + 1) & smFeed & "   " & modErrorMessage(ie1) & smFeed
                                        imError = 0
                                        sDateEarlySale = ""
                                    ElseIf modDateYYYY(sDateEarlySale) < modDateYYYY(samRecord(3)) Then    'must be later than BEGIN date
                                        smerror &= sColumMsg1 & icol + 1 & " Early Sale/Redeem date: " & ShowAnyDate(sDateEarlySale) & " must be later than Begin Date: " & ShowAnyDate(samRecord(3)) & smFeed
                                        imError = 0
                                        sDateEarlySale = ""
                                    ElseIf modDateYYYY(sDateEarlySale) >= modDateYYYY(samRecord(22)) Then    'must be EARLIER than MATURITY date
                                        smerror &= sColumMsg1 & icol + 1 & " Early Sale/Redeem date: " & ShowAnyDate(sDateEarlySale) & " must be earlier than Maturity Date: " & ShowAnyDate(samRecord(22)) & smFeed
                                        imError = 0
                                        sDateEarlySale = ""
                                    End If
                                End If
                            Catch
                                sDateEarlySale = ""
                            End Try
                        End If
                        'real CELL M gains (losses) on sale/call/payoff
                        If Not bmVALREREL53ColumnsAthruGonlyIsActive Then
                            ' A gain on sale in the configured column is accepted only together
                            ' with a sale date. An unreadable amount adds an error and resets
                            ' index 36 to 0.00.
                            If bField36GainOnSaleIsActive Then
                                If UBound(sa) >= iField36GainOnSaleIsActive Then
                                    Try
                                        If Trim(sa(iField36GainOnSaleIsActive)) <> "" Then
                                            Dim dgo As Double = CDbl(sa(iField36GainOnSaleIsActive))
                                            samRecord(36) = Format(dgo, "#,##0.00")
                                            If Trim(sDateEarlySale) = "" Then
                                                smerror &= "Column M Gain on Sale requires a date in column H." & smFeed
                                            End If
                                        End If
                                    Catch
                                        Dim ius As Integer = UBound(sa)
                                        smerror &= sColumMsg1 & iField36GainOnSaleIsActive & " GainOnSale: " & sa(iField36GainOnSaleIsActive) & smFeed
                                        samRecord(36) = "0.00"
                                    End Try
                                End If
                            End If
                        End If


                        ' The convertible-bond test receives the two account-code cells for the
                        ' active layout, or empty strings when the row is too short or the
                        ' A-to-G-only layout is on. Whatever message it returns is appended to the
                        ' errors.
                        If bmVALREREL53IsActive = False Then

                            If UBound(sa) > 19 Then
                                smerror &= ModfunFASBConvertibleBondsTestField3738(sa(19), sa(20), samRecord(1))
                            Else

                                smerror &= ModfunFASBConvertibleBondsTestField3738("", "", samRecord(1))
                            End If
                        Else

                            If UBound(sa) > 8 Then
                                smerror &= ModfunFASBConvertibleBondsTestField3738(sa(8), sa(9), samRecord(1))
                            Else

                                smerror &= ModfunFASBConvertibleBondsTestField3738("", "", samRecord(1))
                            End If
                        End If
                    Else
                        smerror &= ModfunFASBConvertibleBondsTestField3738("", "", samRecord(1))
                    End If
                End If

                If smerror = "" Then
                    If Not bmVALREREL53ColumnsAthruGonlyIsActive Then

                        ' The call date is read from index 21, or from index 10 under
                        ' bmVALREREL53IsActive, and must fall strictly between the begin and
                        ' maturity dates. When a sale date also exists, it must come before the
                        ' call date unless bmACalledCallableBondRequiresASaleDate is set. An
                        ' invalid call date is cleared before it is stored in index 43.
                        Dim icol As Integer = 20
                        If bmVALREREL53IsActive Then
                            icol = 9
                        End If
                        If UBound(sa) > icol Then   'column L
                            Dim sCallDate As String = ""
                            Try
                                If Trim(sa(icol + 1)) <> "" Then   'column L account code and number
                                    sCallDate = ModDataTestImportDate(Trim(sa(icol + 1)))
                                    If imError <> 0 Then
                                        Dim ie1 As Integer = imError
                                        imError = 0
                                        smerror &= sColumMsg1 & icol + 1 & " Call Date: " & sa(icol + 1) & smFeed & "   " & modErrorMessage(ie1) & smFeed
                                        imError = 0
                                        sCallDate = ""
                                    Else
                                        If modDateYYYY(sCallDate) <= modDateYYYY(samRecord(3)) Then    'must be later than BEGIN date
                                            smerror &= sColumMsg1 & icol + 1 & " Call Date: " & ShowAnyDate(sCallDate) & " must be later than Begin Date: " & ShowAnyDate(samRecord(3)) & smFeed
                                            imError = 0
                                            sCallDate = ""
                                        ElseIf modDateYYYY(sCallDate) >= modDateYYYY(samRecord(22)) Then    'must be EARLIER than MATURITY date
                                            smerror &= sColumMsg1 & icol + 1 & " Call Date: " & ShowAnyDate(sCallDate) & " must be earlier than Maturity Date: " & ShowAnyDate(samRecord(22)) & smFeed
                                            imError = 0
                                            sCallDate = ""
                                        End If
                                        If sDateEarlySale <> "" And sCallDate <> "" Then
                                            'must be EARLIER than CALL date
                                            If bmACalledCallableBondRequiresASaleDate = False Then
                                                If modDateYYYY(sDateEarlySale) >= modDateYYYY(sCallDate) Then
                                                    smerror &= "Sale/Early Redeem date must be earlier than a Call Date." & smFeed
                                                End If
                                            End If

                                        End If
                                    End If
                                End If
                                samRecord(43) = sCallDate
                            Catch
                                smerror &= icol + 1 & " Call Date: " & sa(icol + 1) & smFeed
                            End Try
                        End If
                        'here we reserve space for next year column y or Z
                        If bmUseCostBasis Then
                            If bDoingIssueCosts = False Then
                                If smerror = "" Then
                                    'cost basis accounting
                                    icol = 21
                                    If bmVALREREL53IsActive Then
                                        icol = 10
                                    End If
                                    ' A cost-basis call price under 200 is taken as a price per
                                    ' 100 of par. Larger values are a dollar amount converted with
                                    ' the par in index 2, so 98,500 against a par of 100,000 gives
                                    ' 98.50000. A price above 100 sets the type in index 6 to D,
                                    ' and one below 100 sets it to P, unless it is already P or D.
                                    If UBound(sa) > icol Then   'column Z
                                        If Trim(sa(icol + 1)) <> "" Then
                                            Dim dcallprice As Double = 100
                                            Try
                                                dcallprice = CDbl(sa(icol + 1))
                                                If dcallprice < 0 Then
                                                    smerror &= sColumMsg1 & icol + 1 & " Call Price can not be negative: " & sa(icol + 1) & smFeed
                                                End If
                                                If smerror = "" Then
                                                    If dcallprice < 200 Then
                                                        samRecord(44) = Format(dcallprice, "#.00000")
                                                    Else
                                                        dcallprice = dcallprice / CDbl(samRecord(2)) * 100
                                                        samRecord(44) = Format(dcallprice, "#.00000")
                                                    End If
                                                    If dcallprice <> 100 Then
                                                        Select Case samRecord(6)
                                                            Case "P", "D"
                                                                'do nothing
                                                            Case Else
                                                                If dcallprice > 100 Then
                                                                    samRecord(6) = "D"
                                                                ElseIf dcallprice < 100 Then
                                                                    samRecord(6) = "P"
                                                                End If
                                                        End Select
                                                    End If

                                                End If
                                            Catch

                                                smerror &= sColumMsg1 & icol + 1 & " Call Price: " & sa(icol + 1) & smFeed
                                            End Try
                                        End If
                                    End If
                                End If
                            End If

                        End If
                    End If
                End If
                If smerror = "" Then
                    ' Purchased interest is copied into both index 45 and index 58. A negative
                    ' amount is still stored, but it adds an error.
                    If bField45Active Then
                        If UBound(sa) >= ifield45Column Then
                            Try
                                If Trim(sa(ifield45Column)) <> "" Then   'column AC
                                    Dim dpurchasedinterest As Double = CDbl(sa(ifield45Column))
                                    samRecord(45) = Format(dpurchasedinterest, "#,##0.00")
                                    samRecord(58) = samRecord(45)
                                    If dpurchasedinterest < 0 Then
                                        smerror &= "Purchased Interest" & sWasDate.Substring(6, 4) & " can not be negative: " & sa(ifield45Column) & smFeed
                                    End If
                                End If
                            Catch

                                smerror &= "Invalid Purchased Interest: " & sa(ifield45Column) & smFeed
                                'column AC
                            End Try
                        End If
                    End If
                    ' Sale proceeds need a sale date, and a non-zero amount cannot be combined
                    ' with a non-zero gain on sale in index 36. An unreadable amount adds an
                    ' error.
                    If bField46Active Then
                        Try
                            If UBound(sa) >= ifield46Column Then
                                Try
                                    If Trim(sa(ifield46Column)) <> "" Then   'column AB
                                        Dim dsaleproceeds As Double = CDbl(sa(ifield46Column))
                                        If Trim(sDateEarlySale) <> "" Then
                                            samRecord(46) = Format(dsaleproceeds, "#,##0.00")
                                            If dsaleproceeds <> 0 Then
                                                If CDbl(samRecord(36)) <> 0 Then
                                                    smerror &= "A Sale Proceeds requires column GainOnSale to be blank." & smFeed
                                                End If
                                            End If
                                        Else
                                            smerror &= "A Sale Proceeds requires a Sale date " & smFeed

                                        End If
                                    End If
                                Catch
                                    smerror &= "Invalid Sale Proceeds: " & sa(ifield46Column) & smFeed
                                End Try
                            End If
                        Catch
                        End Try

                    End If
                End If

                If smerror = "" Then
                    If bField45Active = True Then
                        If UBound(sa) > 15 Then
                            ' When column Q holds issue costs with a positive or unreadable value
                            ' and column P is blank, column C's begin date is copied into P so the
                            ' cost has a start date.
                            If bOIDcolumnisIssueCosts Then
                                'issue cost can be provided and the OID issue date be and something less than the issue date.
                                If Trim(sa(16)) <> "" Then
                                    Try
                                        If CDbl(sa(16)) > 0 Then
                                            If Trim(sa(15)) = "" Then
                                                sa(15) = sa(2)
                                            End If
                                        End If
                                    Catch
                                        If Trim(sa(15)) = "" Then
                                            sa(15) = sa(2)
                                        End If
                                    End Try
                                End If
                            End If
                            ' Column P is the OID issue date, or the cost begin date when the
                            ' column holds issue costs. An OID date may equal the begin date but
                            ' must not be later than it.
                            If Trim(sa(15)) <> "" Then
                                Dim sOIDDate As String = ModDataTestImportDate(Trim(sa(15)))
                                If imError <> 0 Then
                                    Dim ie2 As Integer = imError
                                    imError = 0
                                    If Not bOIDcolumnisIssueCosts Then
                                        smerror &= sColumMsg1 & "P: OID IssueDate: " & sa(15) & smFeed & "   " & modErrorMessage(ie2) & smFeed
                                    Else
                                        smerror &= sColumMsg1 & "P: Cost Begin Date: " & sa(15) & smFeed & "   " & modErrorMessage(ie2) & smFeed
                                    End If
                                    imError = 0
                                    sOIDDate = ""
                                Else
                                    If modDateYYYY(sOIDDate) > modDateYYYY(samRecord(3)) And Not bOIDcolumnisIssueCosts Then    'OK EQUAL OR LATER than begin date 05182017
                                        smerror &= sColumMsg1 & "P: OID IssueDate: " & ShowAnyDate(sOIDDate) & " must be earlier than or equal to Begin Date: " & ShowAnyDate(samRecord(3)) & smFeed
                                        imError = 0
                                        sOIDDate = ""
                                    End If
                                End If
                                samRecord(53) = sOIDDate
                                If smerror = "" Then
                                    'OID code goes in only if OID date is prior to actual date of the loan
                                    Dim dIssuePrice As Double = 0
                                    Try
                                        dIssuePrice = CDbl(sa(16))
                                    Catch ex As Exception
                                        dIssuePrice = 0
                                    End Try
                                    ' Column Q must be positive. As an issue cost it is stored as
                                    ' a dollar amount. As an OID price, values under 200 are a
                                    ' price per 100 and must be under 100, while larger values are
                                    ' dollars that must be under par and are converted, so 95,000
                                    ' against a par of 100,000 gives 95.00000.
                                    If dIssuePrice <= 0 Then
                                        If bOIDcolumnisIssueCosts Then
                                            smerror &= sColumMsg1 & "Q: Invalid Issue Cost: " & sa(16) & smFeed
                                        Else
                                            smerror &= sColumMsg1 & "Q: Invalid OID IssuePrice: " & sa(16) & smFeed
                                        End If
                                    Else
                                        If bOIDcolumnisIssueCosts Then
                                            samRecord(54) = Format(dIssuePrice, "#,##0.00")
                                        Else
                                            If dIssuePrice < 200 Then
                                                If dIssuePrice < 100 Then
                                                    samRecord(54) = Format(dIssuePrice, "#0.00000")
                                                Else
                                                    smerror &= sColumMsg1 & "Q: Invalid OID IssuePrice must be less than Par: " & sa(16) & smFeed
                                                End If

                                            Else
                                                Try
                                                    If dIssuePrice < CDbl(samRecord(2)) Then
                                                        samRecord(54) = Format(((dIssuePrice / CDbl(samRecord(2)) * 100)), "#0.00000")
                                                    Else
                                                        smerror &= sColumMsg1 & "Q: Invalid OID IssuePrice must be less than Par: " & sa(16) & smFeed
                                                    End If
                                                Catch
                                                    smerror &= sColumMsg1 & "Q: Invalid OID IssuePrice: " & sa(16) & smFeed
                                                End Try
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                ' When the columns are OID fields, a price in Q without an issue
                                ' date in P is rejected.
                                If Not bOIDcolumnisIssueCosts Then
                                    If smerror = "" Then
                                        If UBound(sa) > 15 Then   'did not pass column udf_OIDissuedate
                                            If sa(15) = "" Then     'column udf_OIDissuedate blank but not blank for udf_IssuePrice
                                                If Trim(sa(16)) <> "" Then
                                                    smerror &= sColumMsg1 & "P:  OID Issue Price value " & sa(16) & " without an OID issue date: " & sa(15) & smFeed
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            Dim sPardebit As String = "ParDebit"
            Dim sPardCredit As String = "ParCredit"

            ' When yield is not used, the effective rate is solved by modfunFASBBondCalculateRate,
            ' and a result below -9999 signals failure. A success fills indexes 16 and 34. Any
            ' message left in smRecalculatingCostBasisEIRerrormessage is moved into smerror and
            ' cleared.
            If smerror = "" Then
                If bUseYield = False Then
                    If bDoOkayWithEarlySaleDate = False Then
                        dEIR = modfunFASBBondCalculateRate()
                        If dEIR < -9999 Then    '**********EIR DID NOT CALCULATE PROPERLY
                            smerror &= "Effective interest rate could not be calculated" & smFeed
                        Else
                            samRecord(16) = Format(dEIR, "#0.00000")
                            samRecord(34) = samRecord(16)
                        End If
                        If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                            smerror &= smRecalculatingCostBasisEIRerrormessage
                            smRecalculatingCostBasisEIRerrormessage = ""
                        End If
                    End If
                End If
                ' These are the default account labels. The business version uses descriptive
                ' account names, while other versions store placeholder text saying which column
                ' value is blank. Columns T and U below may replace both.
                If smerror = "" Then
                    samRecord(9) = "Prem/Disc Credit"
                    samRecord(10) = "Prem/Disc Debit"
                    Dim sdate1 As String = samRecord(3)
                    Dim sCredit As String = "Accrued Interest Credit Account"
                    Dim sdebit As String = "Accrued Interest Debit Account"

                    If bmVALREREL72BusinessVersion = False Then
                        sCredit = "Column T value 1 is blank"
                        sdebit = "Column T value 2 is blank"
                        samRecord(9) = "Column U value 1 is blank"
                        samRecord(10) = "Column U value 2 is blank"
                    End If
                    Dim smonth As String = ""

                    If bmVALREREL53IsActive Then
                        If bDoOkayWithEarlySaleDate = False Then
                            If bDoCouponAccruals Then    'always do coupon accruals
                                sdate1 = samRecord(3)
                                sPardebit = "ParDebit"
                                sPardCredit = "ParCredit"
                                Dim sfreq As String
                                ' Column S gives payments per year and is stored as months per
                                ' payment: 1 becomes 12, 2 becomes 6, 3 becomes 4, 4 becomes 3, 6
                                ' becomes 2, 12 becomes 1, and 0 stays 0. For example a code of 4
                                ' is stored as 3. A blank column R leaves the frequency empty and
                                ' uses the begin date.
                                If UBound(sa) >= 19 Then    'column R next accrue date
                                    If Trim(sa(17)) = "" Then
                                        sdate1 = samRecord(3)
                                        sfreq = ""
                                    Else
                                        sfreq = ""
                                        Select Case Trim(sa(18))    ' column S coupon payment frequency
                                            Case "0"
                                                sfreq = "0"
                                            Case "1"
                                                sfreq = "12"
                                            Case "2"
                                                sfreq = "6"
                                            Case "3"
                                                sfreq = "4"
                                            Case "4"
                                                sfreq = "3"
                                            Case "6"
                                                sfreq = "2"
                                            Case "12"
                                                sfreq = "1"
                                            Case Else
                                                smerror &= "Invalid Column S Coupon Payment Frequency of 0,1,2,3,4,6,12.  Value= " & sa(18) & smFeed
                                        End Select
                                        If smerror = "" Then    'check coupon date entered
                                            sdate1 = UCase(sa(17))
                                            If Len(sdate1) > 2 Then   'look for AS DESIGNATION in cell
                                                ' A trailing S on the column R date sets index 63
                                                ' and is removed before the date is parsed.
                                                If sdate1.Substring(Len(sdate1) - 1, 1) = "S" Then
                                                    samRecord(63) = "S"
                                                    sdate1 = Trim(sdate1.Replace("S", ""))
                                                End If
                                            End If
                                            sdate1 = ModDataTestImportDate(sdate1)
                                            If imError <> 0 Then
                                                Dim ies As Integer = imError
                                                imError = 0
                                                smerror &= "Invalid Column R Coupon Payment Date: " & sa(17) & smFeed & "   " & modErrorMessage(ies) & smFeed
                                                imError = 0
                                            Else
                                                'accrue from date is accrue thru date until we get to the next coupon paient date
                                                Select Case sfreq
                                                    ' With frequency 0, column R is an accrue-from date
                                                    ' that may equal the begin date. With any other
                                                    ' frequency the first coupon date must be strictly
                                                    ' later than the begin date.
                                                    Case "0"
                                                        If modDateYYYY(sdate1) < modDateYYYY(samRecord(3)) Then
                                                            smerror &= "Column S Coupon Frequency = 0.  Column R Coupon Payment Date: " & sa(17) & " is an Accrue from date and must be " &
                                                                "equal to or later than Begin Date of " & sa(2) & "." & smFeed
                                                        End If

                                                    Case Else
                                                        If modDateYYYY(sdate1) <= modDateYYYY(samRecord(3)) Then    'must be later than BEGIN date
                                                            smerror &= "Column R Coupon Payment Date: " & sa(17) & " must be later than Begin Date of " & sa(2) & ".  Interest prior to Begin Date is Purchased Interest." & smFeed
                                                        End If
                                                        If smerror = "" Then
                                                            ' A coupon day after the 28th is checked with
                                                            ' pfunCheckFutureCouponDueDates. The day is read
                                                            ' from characters 4 and 5 of the parsed date string.
                                                            If sdate1.Substring(3, 2) > "28" Then ' NON CALENDAR MONTH END COUPON PRESENTS A PROBLEM 

                                                                Dim sCheck As String = pfunCheckFutureCouponDueDates(sdate1, sfreq)
                                                                If sCheck <> "" Then
                                                                    smerror &= "Column R Coupon Payment Date: " & sa(17) & ".  " & sCheck
                                                                End If
                                                            End If
                                                        End If
                                                End Select

                                                If smerror = "" Then
                                                    If sfreq <> "" Then
                                                        ' Once the date is valid, the sale date, months per
                                                        ' payment and first coupon date are stored. sdate1
                                                        ' is then replaced by the date returned by
                                                        ' pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate
                                                        ' for sParAmortizeThruDate.
                                                        samRecord(31) = sDateEarlySale
                                                        samRecord(57) = sfreq
                                                        samRecord(56) = sdate1
                                                        sdate1 = pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate(sParAmortizeThruDate)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                    samRecord(57) = sfreq
                                    ' With no coupon frequency and no account codes, column T gets
                                    ' a warning pair, so the packed account fields are not empty.
                                    If sfreq = "" Then
                                        If Trim(sa(19)) = "" Then
                                            sa(19) = "WARNING: Accrual = 0.00/WARNING: Accrual = 0.00"
                                        End If
                                    End If

                                    ' Column T holds the credit and debit accrued-interest codes
                                    ' separated by a slash. Text without a slash becomes the
                                    ' credit code and leaves the debit code empty.
                                    If Trim(sa(19)) <> "" Then  'account codes for accrued interest for coupon
                                        sCredit = Trim(sa(19))
                                        sdebit = ""
                                        If InStr(sCredit, "/") > 0 Then
                                            Dim sr() As String

                                            Try
                                                sr = Split(sCredit, "/")
                                                sCredit = sr(0)
                                                If UBound(sr) > 0 Then
                                                    sdebit = Trim(sr(1))
                                                End If

                                            Catch ex As Exception

                                            End Try

                                        End If
                                    End If
                                    ' Column U splits the same way into the premium/discount codes
                                    ' in indexes 9 and 10. Columns V to X are copied to indexes 64
                                    ' to 66, and a leading pipe is dropped from the last one, so
                                    ' "|abc" becomes "abc" while a lone "|" is kept.
                                    If UBound(sa) > 19 Then
                                        If Trim(sa(20)) <> "" Then
                                            Try
                                                samRecord(9) = Trim(sa(20))
                                                If InStr(samRecord(9), "/") > 0 Then
                                                    Try
                                                        Dim sr() As String
                                                        sr = Split(samRecord(9), "/")
                                                        samRecord(9) = sr(0)
                                                        If UBound(sr) > 0 Then
                                                            samRecord(10) = Trim(sr(1))
                                                        End If

                                                    Catch ex As Exception

                                                    End Try

                                                End If

                                            Catch ex As Exception

                                            End Try
                                        End If
                                        If UBound(sa) > 20 Then
                                            samRecord(64) = Trim(sa(21))
                                        End If
                                        If UBound(sa) > 21 Then
                                            samRecord(65) = Trim(sa(22))
                                        End If
                                        If UBound(sa) > 22 Then
                                            samRecord(66) = Trim(sa(23))
                                            If samRecord(66) <> "" Then
                                                If samRecord(66).Substring(0, 1) = "|" Then
                                                    If samRecord(66).Length > 1 Then
                                                        samRecord(66) = Trim(samRecord(66).Substring(1))
                                                    End If
                                                End If
                                            End If
                                        End If

                                    End If
                                End If
                            End If

                        End If

                    End If

                    Dim smsgChangesTooNervous As String = ""
                    ' Rate and payment changes are folded into the bond array only for ordinary
                    ' rows, and only when ModFASBClients.bmCostBasisRateChangeOkay is set. The "P"
                    ' pass runs first, and the "R" pass runs only if the first left no error.
                    If bDoOkayWithEarlySaleDate = False Then   '5/31/2013  test for rate and payment changes; and add to the bond array
                        If smerror = "" Then   'test only if smerror is blank because the coupons and amortization data is correct
                            'but before we change the samRecord(1-15) let's see if we can find any rate/payment changes
                            If ModFASBClients.bmCostBasisRateChangeOkay Then
                                If bIsOmnibusModificationLine = False Then
                                    smsgChangesTooNervous = ModFASBClients.modfunFASBChangesIntoBondArray("P", iActualRow, alPastedArray)
                                    If Trim(smsgChangesTooNervous) <> "" Then
                                        smerror &= smsgChangesTooNervous
                                    End If
                                End If
                            End If
                            If smerror = "" Then
                                If bIsOmnibusModificationLine = False Then
                                    If ModFASBClients.bmCostBasisRateChangeOkay Then
                                        smsgChangesTooNervous = ""
                                        smsgChangesTooNervous = ModFASBClients.modfunFASBChangesIntoBondArrayRates("R", iActualRow, alPastedArray)
                                        If Trim(smsgChangesTooNervous) <> "" Then
                                            smerror &= smsgChangesTooNervous
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                    If smerror = "" Then
                        'since smerror was still blank we can assume all the test points were acceptable to create a table of couponis
                        'we also have to create a new NextCouponDate added 12152010
                        samRecord(13) = sdate1 & smdot & sCredit & smdot & sdebit & smdot & sPardebit & smdot & sPardCredit
                        samRecord(31) = sDateEarlySale

                        Dim alAmortRow As New ArrayList
                        ' Index 53 is cleared before the calculation input is built.
                        samRecord(53) = ""

                        If smerror = "" Then
                            ' Indexes 73 and 74 receive the SCHEDULE and PAYMENTS amounts, read
                            ' from the rows two and three places after this record in
                            ' alPastedArray. That is why those keyword rows are skipped when met
                            ' directly.
                            samRecord(73) = ""
                            samRecord(74) = ""
                            If alPastedArray.Count > iActualRow + 2 Then
                                Try
                                    Dim p2() As String = Split(alPastedArray(iActualRow + 2), cmChar)
                                    If UCase(Trim(p2(0))) = "SCHEDULE" Then
                                        Dim ip As Integer = UBound(p2)
                                        ' Only the first samRecord(72) month cells are used. Blank
                                        ' cells count as 0.00, each cell must parse as a number,
                                        ' and the list is stored with a leading 0. For example
                                        ' SCHEDULE,100,,250 with a limit of 3 gives 0, 100, 0.00
                                        ' and 250 joined by smdot. Messages report iActualRow + 3,
                                        ' the one-based row number of the SCHEDULE line.
                                        If ip > CInt(samRecord(72)) + 0 Then
                                            ip = CInt(samRecord(72))
                                        End If
                                        If ip > 0 Then    'ascending date order
                                            Dim im As Integer = 0
                                            For im = 1 To ip
                                                If Trim(p2(im)) = "" Then
                                                    p2(im) = "0.00"
                                                End If
                                                Try
                                                    Dim dbogus As Double = CDbl(p2(im))
                                                Catch ex As Exception
                                                    smerror &= "Error with the SCHEDULE Row " & Format(iActualRow + 3, "#0") & ".  Invalid amount in month " & Format(im, "#0") & " :" & p2(im) & smFeed
                                                End Try

                                                If im = 1 Then
                                                    samRecord(73) = "0" & smdot & p2(im)
                                                Else
                                                    samRecord(73) &= smdot & p2(im)
                                                End If

                                            Next

                                        End If

                                    End If
                                Catch ex As Exception
                                    smerror &= "Error with the SCHEDULE Row " & Format(iActualRow + 3, "#0") & smFeed
                                End Try
                            End If
                            'here check the PAYMENTS line which is budget payments
                            If alPastedArray.Count >= iActualRow + 2 Then
                                Try
                                    ' The PAYMENTS row is read only if it exists. A missing row
                                    ' splits an empty string, whose first cell is not PAYMENTS.
                                    ' Blank cells here become 0 rather than 0.00.
                                    Dim p2() As String = Split(If(alPastedArray.Count > iActualRow + 3, alPastedArray(iActualRow + 3), ""), cmChar)
                                    If UCase(Trim(p2(0))) = "PAYMENTS" Then
                                        Dim ip As Integer = UBound(p2)
                                        If ip > CInt(samRecord(72)) + 0 Then
                                            ip = CInt(samRecord(72))
                                        End If
                                        If ip > 0 Then    'ascending date order
                                            Dim im As Integer = 0
                                            For im = 1 To ip
                                                If Trim(p2(im)) = "" Then
                                                    p2(im) = "0"
                                                End If
                                                Try
                                                    Dim dbogus As Double = CDbl(p2(im))
                                                Catch ex As Exception
                                                    smerror &= "Error with the PAYMENT Row " & Format(iActualRow + 4, "#0") & ".  Invalid amount in month " & Format(im, "#0") & " :" & p2(im) & smFeed
                                                End Try

                                                If im = 1 Then
                                                    samRecord(74) = "0" & smdot & p2(im)
                                                Else
                                                    samRecord(74) &= smdot & p2(im)
                                                End If

                                            Next

                                        End If

                                    End If
                                Catch ex As Exception
                                    smerror &= "Error with the PAYMENT Row " & Format(iActualRow + 4, "#0") & smFeed
                                End Try
                                ' When no SCHEDULE or PAYMENTS row supplied values, each list is
                                ' filled with a leading 0 plus one 0 per month of dTerm, so a term
                                ' of 3 gives four zeros, the same shape as a supplied list.
                                If samRecord(73) = "" Then
                                    samRecord(73) = "0" & smdot & "0"
                                    For ip As Integer = 1 To CInt(dTerm) - 1
                                        samRecord(73) &= smdot & "0"
                                    Next
                                End If
                                If samRecord(74) = "" Then
                                    samRecord(74) = "0" & smdot & "0"
                                    For ip As Integer = 1 To CInt(dTerm) - 1
                                        samRecord(74) &= smdot & "0"
                                    Next
                                End If
                            End If

                            ' A one-element result from pfunBuildExcelInterface is treated as an
                            ' error message and appended. Otherwise the list becomes the input to
                            ' modExcelVALREREL500.
                            Dim arrayObject As ArrayList = pfunBuildExcelInterface()
                            If arrayObject.Count = 1 Then
                                smerror &= arrayObject(0)
                            End If
                            If smerror = "" Then
                                Dim ix As Integer = iSecondPeriodMonths


                                Dim arrayamort As New ArrayList
                                ' The amortization runs with sWasDate and sParAmortizeThruDate.
                                ' modExcelCloseVariables is called straight afterwards, before the
                                ' result is checked, so it runs on success and failure alike.
                                arrayamort = modExcelVALREREL500(arrayObject, False,
                                                            sWasDate, sParAmortizeThruDate)
                                Call ModExcelFormulas.modExcelCloseVariables()


                                Dim icount As Integer = arrayamort.Count

                                ' These three indexes are reset because index 24 is accumulated
                                ' across periods, while 25 and 26 are overwritten by each period,
                                ' so the last period's values remain.
                                samRecord(24) = "0.00"  'column Y principal
                                samRecord(25) = "0.00"  'column Z premdisc balance
                                samRecord(26) = "0.00"  'column AA coupon interest
                                Dim i As Integer = 0

                                ' modExcelVALREREL500 returns "OK" first, followed by one
                                ' cmChar-separated row per period. Any other first element means
                                ' every element is error text, and all of it is appended to
                                ' smerror by the Else branch.
                                If UCase(arrayamort(0)) = "OK" And arrayamort.Count > 1 Then
                                    ' For each period, the rate in field 0 is a fraction shown as
                                    ' a percentage, so 0.0525 becomes 5.25000 in indexes 16 and
                                    ' 70. Principal in field 7 is added into index 24, so two
                                    ' periods of 100 and 150 give 250.00. dMyCouponInterest
                                    ' accumulates field 8 minus the purchased interest in field
                                    ' 13. Fields 9, 10 and 11 overwrite indexes 26, 29 and 42, and
                                    ' index 25 becomes index 8 minus field 9.
                                    For i = 1 To arrayamort.Count - 1 'skip OK and purchase interest row

                                        Try
                                            ' Fields are read by position. A period row with fewer
                                            ' than 14 fields fails when field 13 is read, is
                                            ' reported as an Excel output error, and stops the
                                            ' loop.
                                            Dim sar() As String = Split(arrayamort(i), cmChar)
                                            Dim dr As Double = CDbl(sar(0))
                                            samRecord(16) = Format(dr * 100, "#0.00000")
                                            samRecord(70) = samRecord(16)
                                            samRecord(75) = "0.00" 'column BI
                                            Dim dinterestpurchased As Double = 0
                                            ' Field 13 is optional. A blank or unreadable
                                            ' purchased interest leaves index 75 at 0.00 and adds
                                            ' nothing to the coupon total.
                                            If Trim(sar(13)) <> "" Then
                                                Try
                                                    dinterestpurchased = CDbl(sar(13))
                                                    samRecord(75) = Format(dinterestpurchased, "#,##0.00")
                                                Catch ex As Exception
                                                End Try

                                            End If
                                            dr = CDbl(sar(7)) + CDbl(samRecord(24))
                                            samRecord(24) = Format(dr, "#,##0.00")  'column y

                                            dMyCouponInterest += CDbl(sar(8))

                                            dMyCouponInterest += (dinterestpurchased * -1)


                                            dr = CDbl(sar(9))
                                            samRecord(26) = Format(dr, "#,##0.00")  'column aa coupon interest

                                            'column AB=SUM(AC5-Z5)
                                            samRecord(25) = Format((CDbl(samRecord(8))) - dr, "#,##0.00")

                                            dr = CDbl(sar(10)) 'previous one was other interest
                                            samRecord(29) = Format(dr, "#,##0.00")  'coulumn AA

                                            dr = CDbl(sar(11))
                                            samRecord(42) = Format(dr, "#,##0.00")  'coulumn BI

                                        Catch ex As Exception
                                            smerror &= "Error reading Excel output while adding data to a record" & smFeed
                                            Exit For
                                        End Try


                                    Next
                                Else
                                    ' On failure, every element is error text. A list holding only
                                    ' OK, with no period rows, also ends up here, and its OK is
                                    ' appended as the message.
                                    For i = 0 To arrayamort.Count - 1
                                        smerror &= arrayamort(i)
                                    Next
                                End If
                            End If

                        End If
                        If smerror = "" Then
                            'added 4/9/2012 last remaining footnote paid off mature called from excel sheet
                            If Not bDoOkayWithEarlySaleDate Then
                                Try

                                    dMyCouponInterest = 0
                                    If alAmortRow.Count > 0 Then
                                        Dim sar() As String = Split(alAmortRow(alAmortRow.Count - 1), cmChar)
                                        If bThisIsSecondPass = False Then
                                            dMyCouponInterest = CDbl(sar(2))
                                        Else    'in the second pass we now insert the audit trace back into the AMORT AMOUNT SAR(2)
                                            Dim j As Integer = 0
                                            For j = 0 To alAmortRow.Count - 1
                                                sar = Split(alAmortRow(j), cmChar)
                                                If modDateYYMM(sar(0)) >= modDateYYMM(sWasDate) Then
                                                    If modDateYYMM(sar(0)) > modDateYYMM(sCalcDate) Then Exit For
                                                    dMyCouponInterest += CDec(sar(2))
                                                End If
                                            Next
                                        End If
                                    End If


                                Catch

                                End Try
                                ' Status in index 60 comes from the first event reached by
                                ' sCalcDate, compared by year and month. A sale date gives Sold,
                                ' or Sold/PaidOff in omnibus mode. Otherwise a call date gives
                                ' Called, unless a called bond requires a sale date. Otherwise
                                ' maturity gives Matured when no paid-off date is set. A sale
                                ' dated on the call date is relabelled Called.
                                Dim bmatured As Boolean = False
                                If sDateEarlySale <> "" Then
                                    If modDateYYMM(sDateEarlySale) <= modDateYYMM(sCalcDate) Then
                                        bmatured = True
                                        bmatured = True
                                        samRecord(59) = sDateEarlySale
                                        samRecord(60) = "Sold"
                                        If bmVALREREL72IsOmnibus Then
                                            samRecord(60) &= "/PaidOff"
                                        End If
                                    End If
                                End If
                                If bmatured = False Then
                                    If samRecord(43) <> "" Then
                                        If modDateYYMM(samRecord(43)) <= modDateYYMM(sCalcDate) Then
                                            If bmACalledCallableBondRequiresASaleDate = False Then
                                                bmatured = True
                                                samRecord(59) = samRecord(43)
                                                samRecord(60) = "Called"
                                            End If
                                        End If
                                    End If
                                ElseIf samRecord(59) <> "" And samRecord(43) <> "" Then
                                    If samRecord(59) = samRecord(43) Then
                                        samRecord(60) = "Called"
                                    End If
                                End If
                                If bmatured = False Then
                                    If modDateYYMM(samRecord(22)) <= modDateYYMM(sCalcDate) AndAlso smVALREREL72BondWasPaidOffDate = "" Then
                                        bmatured = True
                                        samRecord(59) = samRecord(22)
                                        samRecord(60) = "Matured"
                                    End If
                                End If
                                'tighten it up with financial accounting if it says zero balance but the breakout is a remaining balance
                                'remaining balabce will still generate expense but no interest receivable.
                                If CDbl(samRecord(42)) = 0 Then   'in case of zero coupon or final payoff.
                                    If smVALREREL72BondWasPaidOffDate = "" Then
                                        If samRecord(59) = "" Then
                                            samRecord(59) = sCalcDate
                                            bmatured = True
                                            samRecord(60) = "Par is zero"
                                        End If
                                    Else
                                        Dim bpaidoff As Boolean = False
                                        If samRecord(59) <> "" Then
                                            If modDateYYMM(smVALREREL72BondWasPaidOffDate) < modDateYYMM(samRecord(59)) Then
                                                bpaidoff = True
                                            End If
                                        Else
                                            If modDateYYMM(smVALREREL72BondWasPaidOffDate) <= modDateYYMM(sCalcDate) Then
                                                bpaidoff = True
                                            End If
                                        End If
                                        If bpaidoff Then
                                            bmatured = True
                                            samRecord(59) = smVALREREL72BondWasPaidOffDate
                                            samRecord(60) = "Paid Off"
                                        End If
                                    End If
                                End If
                                ' An omnibus modification is checked against the last stored
                                ' record. almRecords must be no more than two entries behind
                                ' alIDNumbers. The previous record needs a payoff date in index 31
                                ' that falls on the 1st, with the day read from characters 4 and
                                ' 5. This row's begin date must not be earlier than that payoff
                                ' date.
                                If bIsOmnibusModificationLine Then
                                    'verify that this counts those records that are complete
                                    If almRecords.Count < alIDNumbers.Count - 2 Then
                                        smerror &= "Unable to process Modification due to error()s with prior record(s)." & smFeed

                                    Else

                                        Dim sBeginDate As String = ""
                                        Dim sReferencePriorPayoffDate As String = ""
                                        ' sPacked saves this row's fields before modUnpack
                                        ' overwrites samRecord with the previous record. samRecord
                                        ' is restored only when every check passed; after an error
                                        ' it still holds the previous record.
                                        Dim sPacked As String = modPack()
                                        sBeginDate = samRecord(3)
                                        Call modUnpack(almRecords(almRecords.Count - 1))
                                        sReferencePriorPayoffDate = Trim(samRecord(31))
                                        If sReferencePriorPayoffDate = "" Then
                                            smerror &= "A #$ modification requires the previous record to have a Payoff Date in columm H." & smFeed
                                            smerror &= "Refer to ""Help, Topics, Modifications""." & smFeed
                                        End If
                                        If smerror = "" Then   'check date compatibility
                                            If sReferencePriorPayoffDate <> "" Then
                                                If sReferencePriorPayoffDate.Substring(3, 2) <> "01" Then 'check to make sure that the first of month nex payoff date is the beginDate
                                                    smerror &= "A #$ modification requires the previous record column H Payoff Date be the ""1st"" of the month." & smFeed
                                                    smerror &= "Refer to ""Help, Topics, Modifications""." & smFeed
                                                End If
                                            End If
                                            'verify that the begin date comes after or on the prior Payoffdate
                                            If smerror = "" Then
                                                If modDateYYYY(sBeginDate) < modDateYYYY(sReferencePriorPayoffDate) Then
                                                    smerror &= "A #$ modification requires a column C Begin Date equal to or later than the previous record's column H Payoff Date." & smFeed
                                                    smerror &= "Refer to ""Help, Topics, Modifications""." & smFeed
                                                End If
                                            End If

                                        End If

                                        If smerror = "" Then
                                            Call modUnpack(sPacked)
                                            ' The modification keeps the previous record's ID and
                                            ' adds the rest of column A after smdiamond, so
                                            ' previous ID B with "#$X" becomes B, then smdiamond,
                                            ' then X.
                                            samRecord(30) &= smdiamond & Trim(sa(0).Substring(2))
                                        End If


                                    End If

                                End If
                                If smerror = "" Then
                                    If bmatured Then
                                        ' A record with a status counts toward iMatured, gets a
                                        ' trailing asterisk on its ID and a zero in index 42.
                                        ' Index 29 is also zeroed unless
                                        ' bmBondTakeFinalBalanceIfSold keeps the final balance.
                                        iMatured += 1
                                        samRecord(30) &= "*"
                                        samRecord(42) = "0.00"
                                        If Not bmBondTakeFinalBalanceIfSold Then
                                            samRecord(29) = "0.00" 'zero out final balance needed for sold bond 
                                        End If
                                    End If
                                End If
                            End If

                            If smerror = "" Then
                                ' A row is packed and appended only if it got here without errors.
                                ' alIDindex gets the new record's position in almRecords as a
                                ' string, unlike the RH marker added for header rows.
                                almRecords.Add(modPack())
                                alIDindex.Add(CStr(almRecords.Count - 1))
                                bok = True
                            End If
                        End If
                    End If

                End If

            End If

        Catch ex As Exception
            ' An unexpected exception in the body adds its full text to the errors, and the row is
            ' rejected.
            smerror &= ex.ToString & smFeed
            bok = False
        End Try
        If bdoingmultiples Then
            Call qsubDoing(False, "")
        End If
        Dim StaskLine As String = samRecord(3) & "  -  " & samRecord(22)

        ' Errors are reported only for rows with a positive idorow. A single-sheet import names
        ' the sheet row. A multi-sheet import names column A, plus the sheet and row taken from
        ' the EFN tag, which stay blank when no tag was read.
        If smerror <> "" And idorow > 0 Then
            If alExcelFileNamesAndSheets.Count < 2 Then
                sRTB2 &= cmRed & cmBold & "ERROR for the record on Row " & idorow & smFeed
            Else
                sRTB2 &= cmRed & cmBold & "ERROR for: " & sa(0) & smFeed
                If sRTB2 <> "" Then
                    sRTB2 &= "   Sheet: " & sWorksheetName & smFeed
                    sRTB2 &= "     Row: " & sWorksheetRow & smFeed
                End If
            End If
            If Trim(TboxCopyRow.Text) <> "1" Then
                Dim ic As Integer
                Try

                    ic = CInt(TboxCopyRow.Text)

                Catch
                End Try
            End If
            ' The collected messages follow the heading, the result becomes False, and the row is
            ' counted in iAmImportErrorCount.
            sRTB2 &= smerror
            bok = False
            iAmImportErrorCount += 1
        End If
        ' The EIR message field is cleared whatever the outcome, so a message from this row cannot
        ' appear under the next one.
        smRecalculatingCostBasisEIRerrormessage = "" 'clean up ItemstoClean()

        Return bok
    End Function

End Class
