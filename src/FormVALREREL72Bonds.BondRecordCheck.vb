' Validates one delimited import row that describes a bond, turns it into a packed record and runs
' its amortization schedule, returning True only when that record was appended to almRecords.
' Control rows (comment, GROUP and RH- header rows) are handled first and return False. For data
' rows the shared samRecord array is filled with defaults and parsed column values, and each later
' stage runs only while the accumulated message text sMsg is still empty. The method reads and
' writes many form-level fields, including samRecord, almRecords, alIDNumbers, Group, imError and
' the OID accumulators. GROUP and #$ rows act on the records stored before them, so rows are
' expected in sheet order. Any collected message is appended to sRTB2 at the end and counted in
' iAmImportErrorCount.
Partial Public Class FormVALREREL72Bonds
    Inherits MasterForm

    ''' <summary>
    ''' idorow is the sheet row number used in the "Row N" fallback ID, in the optional " [N]"
    ''' suffix and in error headings; a value of 0 or less suppresses the error report at the end.
    ''' sRow is split on cmChar into columns. iActualRow is passed only to the two rate-change
    ''' helpers. The result is False for every control, blank, short or failing row.
    ''' </summary>
    Private Function pfunIsSamRecordOkayForBonds(ByVal idorow As Integer, ByVal sRow As String, ByVal iActualRow As Integer) As Boolean
        Dim sMsg As String
        Dim bOKtoCalculateAmortization As Boolean
        sMsg = ""
        bOKtoCalculateAmortization = False
        ' Per-record form state is cleared before anything is parsed, so OID totals, the
        ' partial-call flag, worksheet labels and the EIR error message left by the previous row
        ' cannot carry into this one. The OID accumulators are filled again only by the OID pass
        ' further down.
        bmThisRecordHadPartialCallInterestReversal = False
        dMyCouponInterest = 0
        smOIDFirstAmortizationMonth = ""
        dmOIDFirstMonthReductionAmount = 0#
        dmOIDFirstMonthReductionForSchedule = 0#
        bmIncludeCalendarGraphInterest = True 'only leave false when doing look ahead schedules
        dOIDaccumulated = 0
        dOIDthisperiod = 0
        dIssueCostBalance = 0
        smRecalculatingCostBasisEIRerrormessage = ""
        sWorksheetName = ""
        sWorksheetRow = ""
        '--------------------
        Dim sArray(2) As String
        Dim bThereIsOmniColumnC As Boolean
        Try
            ' Split replaces the three-element array declared above, so the upper bound follows
            ' the number of cmChar separators in the row. For that reason most later column reads
            ' are guarded by a UBound check.
            sArray = Split(sRow, cmChar)
            ' Field 41 carries the GROUP label. It starts blank for each row and is filled only
            ' when a later GROUP row stamps the records it totals.
            samRecord(41) = ""  ' @ for the user,*,#A/#B etc decoding of schedule

            ' The cleaned, upper-cased first column decides whether the row is a comment, a GROUP
            ' total or data. The original text in sArray(0) is still used for the ID.
            Dim WasVal As String = UCase(modfunRemoveExcelCharacters(sArray(0)))

            If Len(WasVal) > 0 Then
                bThereIsOmniColumnC = True
                ' In omnibus mode, a first column that starts with "#$" and has at least one more
                ' character is a modification row, not a comment, so it skips the Exit Try below.
                ' A bare "#$" has length 2, fails the length test and is treated as a comment.
                If bmVALREREL72IsOmnibus AndAlso Len(WasVal) > 2 Then
                    If WasVal.Substring(0, 2) = "#$" Then bThereIsOmniColumnC = False
                End If
                ' Exit Try leaves with sMsg empty, so a comment row produces no error text and the
                ' function returns False.
                If WasVal.Substring(0, 1) = "#" AndAlso bThereIsOmniColumnC Then
                    Exit Try
                ElseIf Len(WasVal) > 4 AndAlso WasVal.Substring(0, 5) = "GROUP" Then
                    If Group(1) = 0 Then Return False
                    Dim ix As Integer
                    ' If anything in this block throws, the empty Catch lets the GROUP row
                    ' continue into ordinary record processing below instead of returning.
                    Try
                        ix = ListView1.Items.Count
                        ' Totals are shown only when at least one counted record was not excluded.
                        ' A failure while displaying them is swallowed, so the group is still
                        ' closed and reset.
                        If Group(1) - iExcludedRecordsCount > 0 Then
                            Try
                                psubDisplayGroupTotals(sArray(0), sRow)
                            Catch ex As Exception
                                ex.ToString()
                            End Try
                        End If
                        ' The group's discount and premium recognition sums and the excluded
                        ' counter are reset here, before the next group starts accumulating.
                        dGroupRecognitionDiscounts = 0
                        dGroupRecognitionPremiums = 0
                        iExcludedRecordsCount = 0
                        Dim x As Integer
                        If Group(1) > 0 Then
                            If almRecords.Count >= Group(1) Then
                                ' The last Group(1) stored records are rewritten with the group
                                ' label in field 41. For example, with 10 records and Group(1) =
                                ' 3, indexes 7, 8 and 9 are unpacked, labelled and packed back. If
                                ' fewer records exist than the count, none are labelled.
                                For x = almRecords.Count - CInt(Group(1)) To almRecords.Count - 1
                                    modUnpack(almRecords(x))
                                    samRecord(41) = sArray(0)
                                    almRecords(x) = modPack()
                                Next
                            End If
                        End If

                        ix = 0
                        ' Every element of Group is zeroed, not just the count, and
                        ' psubZeroTheGroupTotals is then called before the row returns False.
                        For ix = 0 To UBound(Group)
                            Group(ix) = 0.0#
                        Next
                        psubZeroTheGroupTotals()
                        Return False
                    Catch
                    End Try
                End If
            End If
            '------------
            If UBound(sArray) < 5 Then
            ElseIf Trim(sRow.Replace(cmChar, "")) = "" Then
            Else
                ' Rows reaching this point have at least six columns and are not blank once
                ' separators are removed; shorter or blank rows fall through the two empty
                ' branches above and return False with no message. When several sheets were
                ' imported, the last column may carry a tag of the form EFN/index/row. The index
                ' picks an entry of alExcelFileNamesAndSheets, whose second cmChar part is the
                ' sheet name, and the row part is kept as text. Any parsing failure leaves both
                ' labels blank.
                If bmOkayToImportMultipleWorksheets Then
                    If alExcelFileNamesAndSheets.Count > 1 Then
                        Try
                            Dim iWasWhere As Integer = UBound(sArray)
                            If iWasWhere > 1 Then
                                Dim sPart() As String = Split(sArray(iWasWhere), "/")
                                If sPart(0) = "EFN" Then
                                    iWasWhere = CInt(sPart(1))
                                    Dim iExcelRow As Integer = CInt(sPart(2))
                                    sWorksheetRow = sPart(2)
                                    sPart = Split(alExcelFileNamesAndSheets(iWasWhere), cmChar)
                                    sWorksheetName = sPart(1)
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Else
                        ' With a single sheet the row label is idorow with thousands grouping, so
                        ' row 1234 is shown as "1,234".
                        sWorksheetName = sSingleWorksheetName
                        sWorksheetRow = Format(idorow, "#,##0")
                    End If
                End If
                ' Fields 21 and 20 receive defaults that the year-days and frequency columns may
                ' overwrite below.
                samRecord(21) = "360" 'ancient
                samRecord(20) = "2"
                ' Field 30 is the record ID. A blank column A becomes "Row N"; otherwise the
                ' cleaned text is used, with " [N]" appended when bAppendRowNumber is set, for
                ' example "ABC [12]" for row 12. Uniqueness is checked against alIDNumbers later,
                ' so the suffix also makes repeated descriptions distinct.
                If Trim(sArray(0)) = "" Then
                    samRecord(30) = ("Row " & idorow)
                Else
                    samRecord(30) = modfunRemoveExcelCharacters(sArray(0)) ' ID
                    If bAppendRowNumber Then samRecord(30) &= " [" & Format(idorow, "#0") & "]"
                End If

                ' A column A that starts with "RH-", in any case, is a report header row. The
                ' prefix is upper-cased and the rest is kept as typed, so "rh-Corporate" becomes
                ' "RH-Corporate". sImportHeader persists across rows and is copied into field 32
                ' of each later record.
                If bOKtoImportColumnHeaders AndAlso sArray(0) <> "" Then
                    Dim W As String = modfunRemoveExcelCharacters(sArray(0))
                    If Len(W) >= 3 AndAlso UCase(W.Substring(0, 3)) = "RH-" Then
                        sImportHeader = UCase(W.Substring(0, 3))
                        If Len(W) > 3 Then sImportHeader &= W.Substring(3)
                        Try
                            Dim LVItem As ListViewItem
                            ' The header is shown as a ListView row with eleven blank sub-items,
                            ' and one placeholder is added to each of alIDindex, alReDoArray and
                            ' alPass1Interest for that row; data rows add their own index to
                            ' alIDindex at the end. If any of this throws, the row continues as an
                            ' ordinary data row.
                            LVItem = pfunLVNewWHITEFiller(sImportHeader)
                            Dim x As Integer
                            For x = 1 To 11
                                LVItem.SubItems.Add(" ")
                            Next
                            modLVAdd(ListView1, LVItem)
                            alIDindex.Add("RH")
                            alReDoArray.Add(sRow)
                            alPass1Interest.Add("0.00")
                            Return False
                        Catch ex As Exception
                        End Try

                    End If
                End If

                ' A blank column C, or a missing one, ends processing silently with False. No
                ' error is reported for such rows.
                Try
                    If Trim(sArray(2)) = "" Then
                        Return False
                    End If
                Catch
                    Return False
                End Try
                ' Every field the method later sets is given a default before any column is
                ' parsed; fields not listed here, such as 3, 22 and 42, are not reset by this
                ' method. Field 44 starts at par, 100, and is replaced only by a valid call price.
                samRecord(1) = "0.00000"
                samRecord(2) = "0.00"
                samRecord(6) = "Z"
                samRecord(16) = "0.00000" 'EIR
                samRecord(15) = "0.00000" 'Data() for user only.  Column R pvt pd acru/accre
                samRecord(4) = "0.00" 'Premium Discount between face value and SicostPurchased
                samRecord(5) = "0.00" 'Issue premium / discount
                samRecord(9) = "None" 'Account code of Premium, discount or net exchange offset
                samRecord(10) = "None" 'Account code of Premium, discount or net exchange expense
                samRecord(13) = "" 'Account code list
                samRecord(24) = "0.00" 'OID Amortization
                samRecord(25) = "0.00" '     "       "
                samRecord(26) = "0.00" '     "       "
                samRecord(27) = "0.00" '     "       "
                samRecord(28) = "0.00" '     "       "
                samRecord(29) = "0.00" '     "       "
                samRecord(31) = ""
                samRecord(32) = sImportHeader
                samRecord(33) = "0.00"
                samRecord(34) = "0.00000"
                samRecord(36) = "0.00"  'Gain Loss on sale
                samRecord(37) = ""
                samRecord(38) = "0.00000"
                samRecord(39) = "0.00000"
                samRecord(40) = "0.00000"  ' trading gain loss on sale
                samRecord(42) = ""
                samRecord(43) = ""
                samRecord(44) = "100.00"
                samRecord(45) = "0.00"  'purchased interest
                samRecord(46) = "0.00"  'Sales Proceeds
                samRecord(47) = "0.00"  'Interest collected
                samRecord(53) = ""  'Field 51 OID Issue Date
                samRecord(54) = "0.00"  'Field 52 OID Issue Price
                samRecord(55) = "0.00"  'Field 53 OID Amortization this period
                samRecord(56) = ""
                samRecord(57) = ""
                samRecord(58) = "0.00" 'Original Purchased Interest
                samRecord(59) = "" 'Field 57 Debt Retirement Date
                samRecord(60) = "" 'Field 58 Description of retirement
                samRecord(61) = "" 'Field 59 Retirement Amount
                samRecord(62) = "0.00" 'Field 60 Scheduled interest collect
                samRecord(63) = "" 'Field 61 Interest accrue from type
                samRecord(64) = "" 'Field 62 Multi Period Accrual
                samRecord(65) = "" 'Field 63 CUSIP Number
                samRecord(66) = "" 'Field 64 Create multiple

                samRecord(67) = "0.00" 'Field 65 OIDFirstPeriodReduction to Original OID for Reports
                samRecord(68) = "" 'Field 66 OID Special Frequency column V
                samRecord(69) = ""

                ' Columns B to F (indexes 1 to 5) are written into five text boxes before
                ' pfuntesttextboxes is called below. Percent signs are stripped from the rate and
                ' payment, so "5.25%" is written as "5.25".
                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPrincipal, Trim(sArray(1)))

                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxTerm, sArray(2))

                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxIncome, sArray(3)) 'Income: sArray(3)

                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxRate, Trim(sArray(4).Replace("%", "")))
                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Trim(sArray(5).Replace("%", "")))
                ' A blank payment becomes "0.00" when issue costs or acquisition costs are being
                ' imported, so the box is not left empty in those modes.
                If Trim(TboxPayment.Text) = "" AndAlso (bDoingIssueCosts Or bColumnFisIssueCosts) Then ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, "0.00")
                If Trim(TboxPayment.Text) = "" AndAlso bColumnFisAcquisitionCosts Then ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, "0.00")

                Dim sFrequency As String = ""
                Dim LastArrayIndex As Integer = UBound(sArray)
                Dim YearDivisor As Double = 0
                ' Column G (index 6) gives days per year. A blank or non-numeric entry fails the
                ' conversion and, like 0, falls back to 360. The values 360, 365 and 366 are
                ' stored in field 21, while any other number, such as 364 or 365.5, adds an error
                ' and leaves field 21 at "360".
                If UBound(sArray) > 5 Then
                    Try
                        'Days Per Year 365 or 360(defines a month)
                        YearDivisor = sArray(6)
                        If YearDivisor = 0 Then YearDivisor = 360
                    Catch
                        YearDivisor = 360
                    End Try
                    Dim tempSw As Double = YearDivisor
                    Select Case tempSw
                        Case 360, 365, 366
                            samRecord(21) = Format(YearDivisor, "#0")
                        Case Else
                            sMsg &= "Invalid YearDays:" & sArray(6) & smFeed
                    End Select
                End If

                Try
                    ' With yield, column H (index 7) may give a frequency of "1", "2" or "4",
                    ' which is stored in field 20; any other value keeps the "2" default. Without
                    ' yield, field 20 is "12" whatever column H holds.
                    If bUseYield Then
                        samRecord(20) = "2"
                        If UBound(sArray) > 6 Then
                            sFrequency = Trim(sArray(7))
                            If sFrequency = "1" OrElse sFrequency = "2" OrElse sFrequency = "4" Then
                                samRecord(20) = sFrequency
                            Else
                                ' ************  Do to not reproduce SAM errors leave frequency at Semi-Annual
                            End If
                        End If
                    Else
                        samRecord(20) = "12"
                    End If
                Catch
                    sMsg = sMsg & "Invalid payment frequency." & smFeed
                End Try

                ' The asterisk is refused in IDs because a record that has matured, been sold or
                ' been called gets "*" appended to field 30 below.
                If InStr(samRecord(30), "*") > 0 Then
                    sMsg = sMsg & "An * is reserved for the system and not allowed in Column A description: " & samRecord(30) & smFeed
                End If

                ' pfuntesttextboxes runs only when no error has been found so far. Because sMsg is
                ' empty in that case, assigning its result has the same effect as appending it.
                If sMsg = "" Then sMsg = pfuntesttextboxes()

                Dim FirstColValue As String = sArray(0)

                Dim modorgbond As Boolean = False
                'May want to add a way to change an ID to another ID one time
                If bmVALREREL72IsOmnibus AndAlso Len(sArray(0)) > 1 Then
                    If Trim(sArray(0).Substring(0, 2)) = "#$" Then
                        modorgbond = True
                        If alIDNumbers.Count > 1 Then samRecord(30) = alIDNumbers(alIDNumbers.Count - 1)
                    End If

                End If

                ' IDs are kept unique through alIDNumbers. A new ID is added, and a repeated ID is
                ' an error, except for a modification row, whose borrowed ID is found and added
                ' again, so the list holds one entry per accepted row, modifications included. A
                ' modification whose ID is not in the list is rejected. IDs are added even when
                ' the row fails later, so a failed row still blocks its ID for later rows.
                Dim IDnumindex As Integer = -1
                If alIDNumbers.Count > 0 Then IDnumindex = alIDNumbers.IndexOf(samRecord(30))
                If IDnumindex < 0 Or modorgbond Then
                    Dim allowtoadd As Boolean = True
                    If IDnumindex < 0 Then
                        If modorgbond Then
                            allowtoadd = False
                            sMsg = sMsg & "A #$ modification requires a previous record to modify." & smFeed
                        End If
                    End If
                    If allowtoadd Then alIDNumbers.Add(samRecord(30))
                Else
                    sMsg = sMsg & "Column A ID/Description must be unique for each record." & smFeed
                    If bmVALREREL72IsOmnibus Then
                        sMsg &= "    To create a different record with the same ID, please see ""Help, Topics, Modifications""." & smFeed
                    Else
                        sMsg &= "    If bonds are related, append ""-A"" or ""-2"" to the second (bearing in mind totals will be inflated)." & smFeed
                    End If

                End If
                ' scolstarter prefixes messages that name the offending zero-based column index or
                ' a column letter.
                Dim scolstarter As String = "Invalid column "
                Dim sTempDate As String = ""
                If sMsg = "" Then
                    If Not bmVALREREL53ColumnsAthruGonlyIsActive Then
                        ' The sale/early-redeem date is read from index 17 (column R), or from
                        ' index 7 (column H) in the VALREREL53 layout. Messages print this zero-based
                        ' index, because + is evaluated before &.
                        Dim iCallColumn As Integer = 16
                        If bmVALREREL53IsActive Then iCallColumn = 6
                        If UBound(sArray) > iCallColumn Then
                            ' (bField34Calls) call date is in column H--------------------------------------------
                            Try
                                If Trim(sArray(iCallColumn + 1)) <> "" Then
                                    sTempDate = ModDataTestImportDate(Trim(sArray(iCallColumn + 1)))
                                    If imError Then
                                        ' imError is copied and cleared before the message is
                                        ' built, so the flag set by ModDataTestImportDate does not
                                        ' make later date checks in this row look failed.
                                        ' modErrorMessage receives the saved code.
                                        Dim iError As Integer = imError
                                        imError = 0
                                        sMsg = sMsg & scolstarter & iCallColumn + 1 & " Early Sale/Redeem date: " & sArray(iCallColumn + 1) & smFeed & "   " & modErrorMessage(iError) & smFeed
                                        imError = 0
                                        sTempDate = ""
                                    Else
                                        ' A rejected or unparseable sale date clears sTempDate.
                                        ' The gain, proceeds, call-order and closing checks below
                                        ' then behave as if no sale date had been given.
                                        If modDateYYYY(sTempDate) < modDateYYYY(samRecord(3)) Then
                                            sMsg = sMsg & scolstarter & iCallColumn + 1 & " Early Sale/Redeem date: " & ShowAnyDate(sTempDate) & " must be later than Begin Date: " & ShowAnyDate(samRecord(3)) & smFeed
                                            imError = 0
                                            sTempDate = ""
                                        Else
                                            If modDateYYYY(sTempDate) >= modDateYYYY(samRecord(22)) Then
                                                sMsg = sMsg & scolstarter & iCallColumn + 1 & " Early Sale/Redeem date: " & ShowAnyDate(sTempDate) & " must be earlier than Maturity Date: " & ShowAnyDate(samRecord(22)) & smFeed
                                                imError = 0
                                                sTempDate = ""
                                            End If
                                        End If
                                    End If
                                End If
                            Catch
                                sTempDate = ""
                            End Try
                        End If
                        If Not bmVALREREL53ColumnsAthruGonlyIsActive Then
                            ' The gain-on-sale column is optional, and its index comes from
                            ' iField36GainOnSaleIsActive. A number is stored in field 36 with two
                            ' decimals, and a gain without a surviving sale date adds an error. A
                            ' non-numeric entry adds an error and resets field 36 to "0.00".
                            If bField36GainOnSaleIsActive Then
                                If UBound(sArray) >= iField36GainOnSaleIsActive Then
                                    Try
                                        If Trim(sArray(iField36GainOnSaleIsActive)) <> "" Then
                                            Dim mjhg As Double = sArray(iField36GainOnSaleIsActive)
                                            samRecord(36) = Format(mjhg, "#,##0.00")
                                            If Trim(sTempDate) = "" Then
                                                sMsg = sMsg & "Column M Gain on Sale requires a date in column H." & smFeed
                                            End If
                                        End If
                                    Catch
                                        Dim iCnt As Integer = UBound(sArray)
                                        sMsg = sMsg & scolstarter & iField36GainOnSaleIsActive & " GainOnSale: " & sArray(iField36GainOnSaleIsActive) & smFeed
                                        samRecord(36) = "0.00"
                                    End Try
                                End If
                            End If

                        End If
                        ' ModfunFASBConvertibleBondsTestField3738 checks the pair of columns at
                        ' indexes 19 and 20, or 8 and 9 in the VALREREL53 layout, and returns
                        ' message text, which is appended. When the row is too short, or only
                        ' columns A to G are in use, it is called with two empty strings.
                        If Not bmVALREREL53IsActive Then
                            If UBound(sArray) > 19 Then
                                sMsg &= ModfunFASBConvertibleBondsTestField3738(sArray(19), sArray(20), samRecord(1))
                            Else 'this will flag Premuim/Discount as a (required) given entry
                                sMsg &= ModfunFASBConvertibleBondsTestField3738("", "", samRecord(1))
                            End If
                        Else
                            If UBound(sArray) > 8 Then
                                sMsg &= ModfunFASBConvertibleBondsTestField3738(sArray(8), sArray(9), samRecord(1))
                            Else 'this will flag Premuim/Discount as a (required) given entry
                                sMsg &= ModfunFASBConvertibleBondsTestField3738("", "", samRecord(1))
                            End If
                        End If
                    Else
                        'this will flag Premuim/Discount as a (required) given entry
                        sMsg &= ModfunFASBConvertibleBondsTestField3738("", "", samRecord(1))
                    End If
                End If
                If sMsg = "" Then
                    If Not bmVALREREL53ColumnsAthruGonlyIsActive Then
                        Dim iIDCol As Integer = 20
                        If bmVALREREL53IsActive Then iIDCol = 9
                        Dim sSalePriceOrSaleDate As String
                        ' The call date sits at index 21, or index 10 in the VALREREL53 layout. Unlike
                        ' the sale date, it must be strictly after the begin date as well as
                        ' before maturity. Field 43 keeps it, or blank when it is rejected.
                        If UBound(sArray) > iIDCol Then
                            sSalePriceOrSaleDate = ""
                            Try
                                If Trim(sArray(iIDCol + 1)) <> "" Then
                                    sSalePriceOrSaleDate = ModDataTestImportDate(Trim(sArray(iIDCol + 1)))
                                    If imError Then
                                        Dim iError As Integer = imError
                                        imError = 0
                                        sMsg = sMsg & scolstarter & iIDCol + 1 & " Call Date: " & sArray(iIDCol + 1) & smFeed & "   " & modErrorMessage(iError) & smFeed
                                        imError = 0
                                        sSalePriceOrSaleDate = ""
                                    Else
                                        ' PREVIOUSLY CHECKING FOR GREATER - FAILS FOR SAME YEAR CALL DATE
                                        'Risk: does not clear out a sale date that is at or before the Row Begin Date
                                        If modDateYYYY(sSalePriceOrSaleDate) <= modDateYYYY(samRecord(3)) Then
                                            sMsg = sMsg & scolstarter & iIDCol + 1 & " Call Date: " & ShowAnyDate(sSalePriceOrSaleDate) & " must be later than Begin Date: " & ShowAnyDate(samRecord(3)) & smFeed
                                            imError = 0
                                            sSalePriceOrSaleDate = ""
                                        Else
                                            If modDateYYYY(sSalePriceOrSaleDate) >= modDateYYYY(samRecord(22)) Then
                                                sMsg = sMsg & scolstarter & iIDCol + 1 & " Call Date: " & ShowAnyDate(sSalePriceOrSaleDate) & " must be earlier than Maturity Date: " & ShowAnyDate(samRecord(22)) & smFeed
                                                imError = 0
                                                sSalePriceOrSaleDate = ""
                                            End If
                                        End If
                                        ' When both a sale date and a call date survive, the sale
                                        ' must come before the call unless
                                        ' bmACalledCallableBondRequiresASaleDate is set. A call
                                        ' date rejected by the range checks is already blank, so
                                        ' the comparison is skipped.
                                        If sTempDate <> "" And sSalePriceOrSaleDate <> "" Then
                                            If bmACalledCallableBondRequiresASaleDate = False Then
                                                If modDateYYYY(sTempDate) >= modDateYYYY(sSalePriceOrSaleDate) Then
                                                    sMsg = sMsg & "Sale/Early Redeem date must be earlier than a Call Date." & smFeed
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                samRecord(43) = sSalePriceOrSaleDate

                            Catch
                                ' A conversion failure anywhere in this block adds a message and
                                ' leaves field 43 at its blank default.
                                sMsg = sMsg & iIDCol + 1 & " Call Date: " & sArray(iIDCol + 1) & smFeed
                            End Try

                        End If
                        ' The call price at index 22 (index 11 in VALREREL53) is read only for cost
                        ' basis, never for issue costs, and only while no error has been found. A
                        ' blank entry keeps the par default of 100.
                        If bmUseCostBasis AndAlso Not bDoingIssueCosts AndAlso sMsg = "" Then
                            Dim iCallColumn As Integer = 21
                            If bmVALREREL53IsActive Then iCallColumn = 10
                            If UBound(sArray) > iCallColumn Then
                                If Trim(sArray(iCallColumn + 1)) <> "" Then
                                    Dim iCallPrice As Double = 100
                                    Try
                                        iCallPrice = sArray(iCallColumn + 1)
                                        If iCallPrice < 0 Then
                                            sMsg = sMsg & scolstarter & iCallColumn + 1 & " Call Price can not be negative: " & sArray(iCallColumn + 1) & smFeed
                                        End If
                                        If sMsg = "" Then
                                            ' Call prices under 200 are read as a percentage of
                                            ' par, and 200 or more as an amount converted with the
                                            ' face value in field 2. For example, 102 is stored as
                                            ' "102.00000", and 10,200 against a face of 10,000
                                            ' becomes 102. A negative price only adds an error.
                                            If iCallPrice < 200 Then
                                                samRecord(44) = Format(iCallPrice, "#.00000")
                                            Else
                                                iCallPrice = iCallPrice / samRecord(2) * 100
                                                samRecord(44) = Format(iCallPrice, "#.00000")
                                            End If
                                            'did not reset premiumdiscount code 6 if not 100 due to script changes
                                            If iCallPrice <> 100 Then
                                                If samRecord(6) <> "P" Then
                                                    If samRecord(6) <> "D" Then
                                                        If iCallPrice > 100 Then
                                                            samRecord(6) = "D"
                                                        ElseIf iCallPrice < 100 Then
                                                            samRecord(6) = "P"
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Catch
                                        sMsg = sMsg & scolstarter & iCallColumn + 1 & " Call Price: " & sArray(iCallColumn + 1) & smFeed
                                    End Try
                                End If

                            End If
                        End If

                    End If
                End If
                '-----------------------------Import Are Row Additional Fields Totals In Row-----------------
                '------------------ADVCOMM Column that effect Amortization as well as Accounting-------
                If sMsg = "" Then
                    ' Purchased interest is stored in field 45 and copied to field 58 as the
                    ' original amount. A negative value is still stored but adds an error, so the
                    ' record is not kept.
                    If bField45Active Then
                        If UBound(sArray) >= ifield45Column Then
                            Try
                                If Trim(sArray(ifield45Column)) <> "" Then
                                    Dim mjhg As Double = sArray(ifield45Column)
                                    samRecord(45) = Format(mjhg, "#,##0.00")
                                    samRecord(58) = samRecord(45) 'only accounts for first payment
                                    If mjhg < 0 Then
                                        sMsg = sMsg & "Purchased Interest" & sWasDate.Substring(6, 4) & " can not be negative: " & sArray(ifield45Column) & smFeed
                                    End If
                                End If
                            Catch
                                sMsg = sMsg & "Invalid Purchased Interest: " & sArray(ifield45Column) & smFeed
                            End Try
                        End If
                    End If
                    ' Sale proceeds need a surviving sale date, and a nonzero amount cannot be
                    ' combined with a nonzero gain in field 36. Without a sale date, field 46
                    ' stays "0.00" and an error is added.
                    If bField46Active Then
                        Try
                            If UBound(sArray) >= ifield46Column Then
                                Try
                                    If Trim(sArray(ifield46Column)) <> "" Then
                                        Dim mjhg As Double = sArray(ifield46Column)
                                        If sTempDate <> "" Then
                                            samRecord(46) = Format(mjhg, "#,##0.00")
                                            If mjhg <> 0 Then
                                                If samRecord(36) <> 0 Then
                                                    sMsg = sMsg & "A Sale Proceeds requires column GainOnSale to be blank." & smFeed
                                                End If
                                            End If
                                        Else
                                            sMsg = sMsg & "A Sale Proceeds requires a Sale date " & smFeed
                                        End If

                                    End If
                                Catch
                                    sMsg = sMsg & "Invalid Sale Proceeds: " & sArray(ifield46Column) & smFeed
                                End Try
                            End If
                        Catch
                        End Try
                    End If
                End If

                'move this section up so PremiumDiscount can be calculated and the schedule checks out.
                Dim sfirstPaymentStreamCheck As String

                ' This block reads column P (index 15) as a date and column Q (index 16) as an
                ' amount. With bOIDcolumnisIssueCosts set, they are the cost begin date and the
                ' issue cost; otherwise they are the OID issue date and issue price. It runs only
                ' when bField45Active is set and the row reaches column Q.
                If sMsg = "" AndAlso bField45Active Then
                    'column p has amount to add to purchase price and interest.
                    'column q has issue date if not available in column L
                    If UBound(sArray) > 15 Then
                        ' For issue costs, a blank column P is filled with column C, the begin
                        ' date, whenever column Q holds a positive number. The same happens when
                        ' column Q cannot be read as a number, so the date check below still runs.
                        If bOIDcolumnisIssueCosts AndAlso Trim(sArray(16)) <> "" Then
                            Dim hardstop17 As Double
                            Try
                                hardstop17 = CDbl(sArray(16))
                                If hardstop17 > 0 AndAlso Trim(sArray(15)) = "" Then sArray(15) = sArray(2)
                            Catch
                                hardstop17 = 0
                                If Trim(sArray(15)) = "" Then sArray(15) = sArray(2)
                            End Try
                        End If
                        ' An OID issue date must not be later than the begin date in field 3;
                        ' issue-cost begin dates are not range-checked. Field 53 receives the
                        ' date, or blank when the date was rejected. A non-blank field 53 later
                        ' triggers the OID schedule pass.
                        If Trim(sArray(15)) <> "" Then
                            Dim sTemp As String
                            sTemp = ModDataTestImportDate((Trim(sArray(15))))
                            If imError Then
                                Dim iError As Integer = imError
                                imError = 0
                                If bOIDcolumnisIssueCosts = False Then
                                    sMsg = sMsg & scolstarter & "P: OID IssueDate: " & sArray(15) & smFeed & "   " & modErrorMessage(iError) & smFeed
                                Else
                                    sMsg = sMsg & scolstarter & "P: Cost Begin Date: " & sArray(15) & smFeed & "   " & modErrorMessage(iError) & smFeed
                                End If
                                imError = 0
                                sTemp = ""
                            Else
                                If modDateYYYY(sTemp) > modDateYYYY(samRecord(3)) And bOIDcolumnisIssueCosts = False Then
                                    sMsg = sMsg & scolstarter & "P: OID IssueDate: " & ShowAnyDate(sTemp) & " must be earlier than or equal to Begin Date: " & ShowAnyDate(samRecord(3)) & smFeed
                                    imError = 0
                                    sTemp = ""
                                End If
                            End If
                            samRecord(53) = sTemp
                            'this allows entering a value for oid without oidissueprice to have the issue price be the face value.
                            If sMsg = "" Then
                                Dim dOidFaceAmount As Double = 0
                                Try
                                    dOidFaceAmount = sArray(16)
                                Catch ex As Exception
                                    dOidFaceAmount = 0
                                End Try
                                If dOidFaceAmount <= 0 Then
                                    If bOIDcolumnisIssueCosts Then
                                        sMsg = sMsg & scolstarter & "Q: Invalid Issue Cost: " & sArray(16) & smFeed
                                    Else
                                        sMsg = sMsg & scolstarter & "Q: Invalid OID IssuePrice: " & sArray(16) & smFeed
                                    End If

                                Else
                                    If bOIDcolumnisIssueCosts Then
                                        samRecord(54) = Format(dOidFaceAmount, "#,##0.00")
                                    Else
                                        If dOidFaceAmount < 200 Then 'allow OIDissue= 100.012 ( S&L error if face value not updated)
                                            If dOidFaceAmount < 100 Then
                                                samRecord(54) = Format(dOidFaceAmount, "#0.00000")
                                            Else
                                                sMsg = sMsg & scolstarter & "Q: Invalid OID IssuePrice must be less than Par: " & sArray(16) & smFeed
                                            End If
                                        Else
                                            Try
                                                If dOidFaceAmount < samRecord(2) Then
                                                    samRecord(54) = Format(dOidFaceAmount / samRecord(2) * 100, "#0.00000")
                                                Else
                                                    sMsg = sMsg & scolstarter & "Q: Invalid OID IssuePrice must be less than Par: " & sArray(16) & smFeed
                                                End If
                                            Catch
                                                sMsg = sMsg & scolstarter & "Q: Invalid OID IssuePrice: " & sArray(16) & smFeed
                                            End Try
                                        End If
                                    End If
                                End If

                            End If
                        ElseIf bOIDcolumnisIssueCosts = False Then
                            If sMsg = "" Then
                                If UBound(sArray) > 15 Then
                                    If sArray(15) = "" Then
                                        If Trim(sArray(16)) <> "" Then
                                            sMsg = sMsg & scolstarter & "P:  OID Issue Price value " & sArray(16) & " without an OID issue date: " & sArray(15) & smFeed
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

                'DEFAULT
                Dim ParDebitorCreditBasedOnBeginDate As String = "ParDebit"
                Dim ParCreditorDebitBasedOnBeginDate As String = "ParCredit"
                If sMsg = "" Then
                    'scheduletesting lines added 20Jan2016
                    If bDoingIssueCosts Then
                        Dim dTempIssueCosts As Double = 0
                        If UBound(sArray) > 13 Then
                            Try
                                If Trim(sArray(14)) <> "" Then
                                    dTempIssueCosts = Trim(sArray(14))
                                End If
                            Catch
                                dTempIssueCosts = 0
                                sMsg = sMsg & "Invalid Column O Issue Cost: " & sArray(14) & smFeed
                            End Try
                        End If

                        samRecord(6) = "Z"
                        samRecord(4) = "0.00"
                        samRecord(5) = "0.00"
                        samRecord(8) = "0.00"
                        samRecord(27) = samRecord(2)
                        samRecord(28) = "100.00000"
                        samRecord(29) = samRecord(2)
                        If dTempIssueCosts > 0 Then
                            samRecord(6) = "P"
                            samRecord(5) = Format(dTempIssueCosts, "#,##0.00")
                            samRecord(29) = Format(samRecord(2) + dTempIssueCosts, "#,##0.00")
                            samRecord(28) = samRecord(29)
                            samRecord(8) = Format(dTempIssueCosts, "#,##0.00")
                        End If
                        If dTempIssueCosts < 0 Then
                            samRecord(6) = "D"
                            dTempIssueCosts *= -1
                            samRecord(4) = Format(dTempIssueCosts, "#,##0.00")
                            samRecord(29) = Format(samRecord(2) - dTempIssueCosts, "#,##0.00")
                            samRecord(28) = samRecord(29)
                            samRecord(8) = Format(dTempIssueCosts, "#,##0.00")
                        End If
                        samRecord(33) = samRecord(29)
                        ' Any nonzero cost tests True here, and a negative cost was made positive
                        ' above. Field 28 is then turned from an amount into a percentage of face,
                        ' and if that division fails it falls back to par.
                        If dTempIssueCosts Then
                            Try
                                samRecord(28) = Format(samRecord(28) / samRecord(2) * 100, "#0.00000")
                            Catch
                                samRecord(28) = "100.00000"
                            End Try
                        End If
                    End If

                    ' Without yield, the effective rate comes from modfunFASBBondCalculateRate,
                    ' and a value below -9999 marks failure. Fields 16 and 34 both receive the
                    ' rate. Any text the rate routine left in
                    ' smRecalculatingCostBasisEIRerrormessage is appended and cleared, so it is
                    ' not reported twice for this row.
                    If Not bUseYield Then
                        dEIR = modfunFASBBondCalculateRate()
                        If dEIR < -9999 Then
                            sMsg = sMsg & "Effective interest rate could not be calculated" & smFeed
                        Else
                            samRecord(16) = Format(dEIR, "#0.00000")
                            samRecord(34) = samRecord(16)
                        End If
                        If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                            sMsg &= smRecalculatingCostBasisEIRerrormessage
                            smRecalculatingCostBasisEIRerrormessage = ""
                        End If
                    End If

                    ' The account labels in fields 9 and 10 follow the premium/discount code in
                    ' field 6; issue-cost imports and code "Z" keep the generic labels. Outside
                    ' the business version, all four account labels become placeholder text naming
                    ' columns T and U.
                    If sMsg = "" Then
                        samRecord(9) = "Prem Disc Credit"
                        samRecord(10) = "Prem Disc Debit"
                        If bDoingIssueCosts = False Then
                            Select Case samRecord(6)
                                Case "D"
                                    samRecord(9) = "Discount Income"
                                    samRecord(10) = "Discount Offset"
                                Case "P"
                                    samRecord(9) = "Premium Offset"
                                    samRecord(10) = "Premium Expense"
                            End Select
                        End If

                        Dim bdatebegin As String = samRecord(3)
                        Dim datepaidfAccountcode As String = "Accrued Interest Credit Account"
                        Dim datetobedeterminedaccountcode As String = "Accrued Interest Debit Account"

                        If bmVALREREL72BusinessVersion = False Then
                            datepaidfAccountcode = "Column T value 1 is blank"
                            datetobedeterminedaccountcode = "Column T value 2 is blank"
                            samRecord(9) = "Column U value 1 is blank"
                            samRecord(10) = "Column U value 2 is blank"
                        End If

                        Dim sAccrueframeType As String = ""
                        'should the frequency also be allowed to be used for the User defined during special
                        If bmVALREREL53IsActive AndAlso bDoCouponAccruals Then
                            'Field 2/2 4 Begin Date(B) as already assumed as from date
                            bdatebegin = samRecord(3)
                            ParDebitorCreditBasedOnBeginDate = "ParDebit"
                            ParCreditorDebitBasedOnBeginDate = "ParCredit"
                            ' R, S, T and U are read only in the VALREREL53 layout with coupon
                            ' accruals, and only when the row reaches column T. Otherwise field 13
                            ' uses the begin date and the default labels.
                            If UBound(sArray) >= 19 Then
                                'if the date is coupon date then coupon date
                                If Trim(sArray(17)) = "" Then  'column R
                                    ' A blank column R keeps the begin date as the accrue-from
                                    ' date and leaves the frequency empty.
                                    bdatebegin = samRecord(3)
                                    sAccrueframeType = ""
                                Else
                                    sAccrueframeType = ""
                                    ' Each nonzero column S code maps to 12 divided by the code,
                                    ' so "3" becomes "4" and "12" becomes "1", while "0" stays
                                    ' "0". Any other code is an error.
                                    Select Case Trim(sArray(18))   'column S
                                        Case "0"
                                            sAccrueframeType = "0"
                                        Case "1"
                                            sAccrueframeType = "12"
                                        Case "2"
                                            sAccrueframeType = "6"
                                        Case "3"
                                            sAccrueframeType = "4"
                                        Case "4"
                                            sAccrueframeType = "3"
                                        Case "6"
                                            sAccrueframeType = "2"
                                        Case "12"
                                            sAccrueframeType = "1"
                                        Case Else
                                            sMsg = sMsg & "Invalid Column S Coupon Payment Frequency of 0,1,2,3,4,6,12.  Value= " & sArray(18) & smFeed
                                    End Select
                                    If sMsg = "" Then
                                        bdatebegin = UCase(sArray(17))  'column R
                                        ' A column R entry longer than two characters that ends in
                                        ' "S" sets field 63 to "S", and the "S" is removed before
                                        ' the date is parsed.
                                        If Len(bdatebegin) > 2 AndAlso bdatebegin.Substring(Len(bdatebegin) - 1, 1) = "S" Then
                                            samRecord(63) = "S"
                                            bdatebegin = Trim(bdatebegin.Replace("S", ""))
                                        End If
                                        bdatebegin = ModDataTestImportDate(bdatebegin)
                                        If imError Then
                                            Dim iError As Integer = imError
                                            imError = 0
                                            sMsg = sMsg & "Invalid Column R Coupon Payment Date: " & sArray(17) & smFeed & "   " & modErrorMessage(iError) & smFeed
                                            imError = 0
                                        Else
                                            ' With frequency "0", column R is an accrue-from date
                                            ' and may equal the begin date. With any other
                                            ' frequency it must be strictly later.
                                            If sAccrueframeType = "0" Then
                                                If modDateYYYY(bdatebegin) < modDateYYYY(samRecord(3)) Then
                                                    sMsg = sMsg & "Column S Coupon Frequency = 0.  Column R Coupon Payment Date: " & sArray(17) & " is an Accrue from date and must be equal to or later than Begin Date of " & sArray(2) & "." & smFeed
                                                End If
                                            Else
                                                If modDateYYYY(bdatebegin) <= modDateYYYY(samRecord(3)) Then
                                                    sMsg = sMsg & "Column R Coupon Payment Date: " & sArray(17) & " must be later than Begin Date of " & sArray(2) & ".  Interest prior to Begin Date is Purchased Interest." & smFeed
                                                End If
                                                If sMsg = "" Then
                                                    'Starting in 2024 the begin date cannot be changed to more than 29 days later
                                                    If bdatebegin.Substring(3, 2) > "28" Then
                                                        Dim sMyCheckPhrase As String = pfunCheckFutureCouponDueDates(bdatebegin, sAccrueframeType)
                                                        If sMyCheckPhrase <> "" Then sMsg = sMsg & "Column R Coupon Payment Date: " & sArray(17) & ".  " & sMyCheckPhrase
                                                    End If

                                                End If
                                            End If
                                            ' With a valid frequency, the sale date, frequency and
                                            ' coupon date are written to fields 31, 57 and 56
                                            ' before
                                            ' pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate
                                            ' is called. Its result replaces the accrue-from date
                                            ' that goes into field 13.
                                            If sMsg = "" Then
                                                'On one specific bond the ending date was being shortened to a date not allowed in S&L
                                                If sAccrueframeType <> "" Then
                                                    samRecord(31) = sTempDate
                                                    samRecord(57) = sAccrueframeType
                                                    samRecord(56) = bdatebegin
                                                    bdatebegin = pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate(sParAmortizeThruDate)
                                                End If
                                            End If
                                        End If
                                    End If

                                End If
                                ' Field 57 is set from sAccrueframeType on every pass through this
                                ' section, so a blank column R leaves it empty.
                                samRecord(57) = sAccrueframeType
                                '-------------column T
                                If sAccrueframeType = "" AndAlso Trim(sArray(19)) = "" Then
                                    sArray(19) = "WARNING: Accrual = 0.00/WARNING: Accrual = 0.00"
                                End If


                                ' Column T holds one or two account labels separated by "/", so
                                ' "Cash/Accrued" gives "Cash" and "Accrued"; without a slash the
                                ' second label becomes empty. Comparing a string with Nothing in
                                ' Visual Basic treats Nothing as empty, so this is a non-blank
                                ' test.
                                If Trim(sArray(19)) <> Nothing Then
                                    datepaidfAccountcode = Trim(sArray(19))
                                    datetobedeterminedaccountcode = ""
                                    If InStr(datepaidfAccountcode, "/") > 0 Then
                                        Try
                                            Dim sPart() As String = Split(datepaidfAccountcode, "/")
                                            datepaidfAccountcode = sPart(0)
                                            If UBound(sPart) > 0 Then datetobedeterminedaccountcode = Trim(sPart(1))
                                        Catch ex As Exception
                                        End Try
                                    End If
                                End If
                                '----------column U
                                If UBound(sArray) > 19 Then
                                    If Trim(sArray(20)) <> "" Then
                                        Try
                                            samRecord(9) = Trim(sArray(20))
                                            If InStr(samRecord(9), "/") > 0 Then
                                                Try
                                                    Dim sPart() As String = Split(samRecord(9), "/")
                                                    samRecord(9) = sPart(0)
                                                    If UBound(sPart) > 0 Then samRecord(10) = Trim(sPart(1))
                                                Catch ex As Exception
                                                End Try
                                            End If
                                        Catch ex As Exception
                                        End Try

                                    End If
                                    If UBound(sArray) > 20 Then samRecord(64) = Trim(sArray(21))
                                    If UBound(sArray) > 21 Then samRecord(65) = Trim(sArray(22))
                                    If UBound(sArray) > 22 Then
                                        samRecord(66) = Trim(sArray(23))
                                        If samRecord(66) <> "" AndAlso samRecord(66).Substring(0, 1) = "|" AndAlso samRecord(66).Length > 1 Then
                                            samRecord(66) = Trim(samRecord(66).Substring(1))
                                        End If
                                    End If
                                End If
                            End If

                        End If


                        Dim sReturnToTestRateChange As String = ""
                        ' Except on modification rows, rate-change rows are merged by the two
                        ' helpers, first with "P" and then with "R", using iActualRow and
                        ' alPastedArray. Any text either one returns is appended as an error and
                        ' stops the rest.
                        If sMsg = "" AndAlso bmCostBasisRateChangeOkay AndAlso Not modorgbond Then
                            sReturnToTestRateChange = modfunFASBChangesIntoBondArray("P", iActualRow, alPastedArray)
                            If Trim(sReturnToTestRateChange) <> "" Then
                                sMsg &= sReturnToTestRateChange
                            End If
                        End If
                        If sMsg = "" AndAlso Not modorgbond AndAlso bmCostBasisRateChangeOkay Then
                            sReturnToTestRateChange = ""
                            sReturnToTestRateChange = modfunFASBChangesIntoBondArrayRates("R", iActualRow, alPastedArray)
                            If Trim(sReturnToTestRateChange) <> "" Then
                                sMsg &= sReturnToTestRateChange
                            End If
                        End If

                        If sMsg = "" Then

                            ' Field 13 joins five parts with smdot: the accrue-from date, the two
                            ' column T labels and the two par labels.
                            samRecord(13) = bdatebegin & smdot & datepaidfAccountcode & smdot & datetobedeterminedaccountcode & smdot & ParDebitorCreditBasedOnBeginDate & smdot & ParCreditorDebitBasedOnBeginDate
                            samRecord(31) = sTempDate 'the this should/could override the gain/loss on sale start date(i.e. reporting when the interest accrual will be stopped.)

                            Dim alAmortization As New ArrayList
                            ' When field 53 holds an OID or issue-cost date, an extra schedule
                            ' pass runs first. It starts at sCalcDate, or at the begin date when
                            ' that falls in a later month. The record is packed before the pass
                            ' and unpacked afterwards, so only fields 55 and 67 and the OID
                            ' accumulators carry results out of it.
                            If sMsg = "" AndAlso Trim(samRecord(53)) <> "" Then
                                Dim dOidBeginScheduleDate As String = sCalcDate
                                If modDateYYMM(dOidBeginScheduleDate) < modDateYYMM(samRecord(3)) Then dOidBeginScheduleDate = samRecord(3)
                                Dim sOIDBeginDatePriorToCalcDate As String = samRecord(3)
                                Dim sOIDCopyOfSamRecord As String = modPack()
                                Dim sOIDthisperiod = "0.00"
                                sMsg = ""
                                sMsg &= pfunCalculateOID()
                                If sMsg = "" Then
                                    'Calculate EIR for IncludeOIDTesting
                                    dEIR = modfunFASBBondCalculateRate()
                                    If dEIR < -9999 Then
                                        sMsg = sMsg & "Effective interest rate for OID could not be calculated" & smFeed
                                    Else
                                        samRecord(16) = Format(dEIR, "#0.00000")
                                        samRecord(34) = samRecord(16)
                                    End If
                                    If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                                        sMsg &= smRecalculatingCostBasisEIRerrormessage
                                        smRecalculatingCostBasisEIRerrormessage = ""
                                    End If
                                End If
                                If sMsg = "" Then
                                    ' Graph accumulation is switched off for OID (but not for
                                    ' issue costs), and calendar graph interest is off only for
                                    ' the length of the schedule call; both flags are restored
                                    ' afterwards. smOIDFirstAmortizationMonth holds the begin date
                                    ' while the call runs.
                                    Dim bHoldGraphFromClearingGraphAccumalationArray As Boolean = bmGraphAccumulateData
                                    If bOIDcolumnisIssueCosts = False Then bmGraphAccumulateData = False

                                    bmIncludeCalendarGraphInterest = False  'no OID interest is included in the VTC schedule
                                    smOIDFirstAmortizationMonth = sOIDBeginDatePriorToCalcDate 'used in premium calculation to check that the premium is not recoded as the schedule is created
                                    alAmortization = modfunFASBConvertibleBondPaymentStream(bUseYield, dOidBeginScheduleDate, sTempDate)
                                    bmIncludeCalendarGraphInterest = True
                                    If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                                        sMsg &= smRecalculatingCostBasisEIRerrormessage
                                        smRecalculatingCostBasisEIRerrormessage = ""
                                    End If
                                    bmGraphAccumulateData = bHoldGraphFromClearingGraphAccumalationArray
                                End If
                                If sMsg = "" Then
                                    'order in Sam is interest, oid then carrying value
                                    sOIDthisperiod = samRecord(24)
                                    dOIDaccumulated = samRecord(25)
                                    dOIDthisperiod = sOIDthisperiod
                                    If bOIDcolumnisIssueCosts Then dIssueCostBalance = samRecord(26)
                                End If
                                ' The packed copy is restored even when the OID pass failed. Field
                                ' 55 then keeps the period figure ("0.00" on failure) and field 67
                                ' the first-month reduction, and the shared first-month values are
                                ' cleared for the next record.
                                modUnpack(sOIDCopyOfSamRecord)
                                samRecord(55) = sOIDthisperiod
                                smOIDFirstAmortizationMonth = ""
                                dmOIDFirstMonthReductionAmount = 0#
                                samRecord(67) = Format(dmOIDFirstMonthReductionForSchedule, "#,##0.00")
                                dmOIDFirstMonthReductionForSchedule = 0
                            End If
                            If sMsg = "" Then
                                ' The main schedule runs from sCalcDate to the sale date, if there
                                ' is one, and its rows feed the coupon interest total below. An
                                ' EIR message left by this run becomes an error.
                                alAmortization = modfunFASBConvertibleBondPaymentStream(bUseYield, sCalcDate, sTempDate)
                                If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                                    sMsg &= smRecalculatingCostBasisEIRerrormessage
                                    smRecalculatingCostBasisEIRerrormessage = ""
                                End If
                            End If

                            ' A partial-call interest reversal raised during either schedule run
                            ' is recorded as "T" in field 69, and the flag is cleared.
                            If bmThisRecordHadPartialCallInterestReversal Then
                                samRecord(69) = "T"
                                bmThisRecordHadPartialCallInterestReversal = False
                            End If

                            If sMsg = "" Then
                                'Field 3 Get the last months Accrue Thru interest if is assumed that the cuu 85 number only would be absoluetly correct only in the case of pfunFASBGraph where thu bdate assummed begin date is always adjusted to first of month. On monthly accrues, if this is not first of month, we should check for an asumed date and if beyond then make the cumulative of the last two assumed dates.
                                Try
                                    ' Each schedule row is split on cmChar, where part 0 is its
                                    ' date and part 2 its interest. On the first pass the coupon
                                    ' interest is the last row's interest. On a second pass it is
                                    ' the sum over rows whose month runs from sWasDate through
                                    ' sCalcDate, stopping at the first later row. With monthly
                                    ' rows for months 1 to 6, sWasDate in month 3 and sCalcDate in
                                    ' month 4, months 3 and 4 are added. A conversion failure
                                    ' keeps whatever had been summed so far.
                                    dMyCouponInterest = 0
                                    If alAmortization.Count > 0 Then
                                        Dim sPart() As String = Split(alAmortization(alAmortization.Count - 1), cmChar)
                                        If Not bThisIsSecondPass Then
                                            dMyCouponInterest = sPart(2)
                                        Else
                                            Dim ijk As Integer
                                            For ijk = 0 To alAmortization.Count - 1
                                                sPart = Split(alAmortization(ijk), cmChar)
                                                If modDateYYMM(sPart(0)) >= modDateYYMM(sWasDate) Then
                                                    If modDateYYMM(sPart(0)) > modDateYYMM(sCalcDate) Then
                                                        Exit For
                                                    End If
                                                    dMyCouponInterest += CDec(sPart(2))
                                                End If
                                            Next
                                        End If
                                    End If
                                Catch
                                End Try
                                ' The closing status is chosen in priority order, compared by
                                ' month against sCalcDate. A sale date on or before it gives
                                ' "Sold" ("Sold/PaidOff" in omnibus mode); otherwise a call date
                                ' gives "Called" unless calls require a sale date; otherwise the
                                ' maturity in field 22 gives "Matured" unless a paid-off date is
                                ' set. Field 59 records the closing date.
                                Dim bMatured As Boolean = False
                                If sTempDate <> "" AndAlso modDateYYMM(sTempDate) <= modDateYYMM(sCalcDate) Then
                                    bMatured = True
                                    bMatured = True
                                    samRecord(59) = sTempDate
                                    samRecord(60) = "Sold"
                                    If bmVALREREL72IsOmnibus Then samRecord(60) &= "/PaidOff"
                                End If
                                'Subprocess.   Modifiy the SAM record
                                If Not bMatured Then
                                    If samRecord(43) <> "" AndAlso modDateYYMM(samRecord(43)) <= modDateYYMM(sCalcDate) Then
                                        If bmACalledCallableBondRequiresASaleDate = False Then
                                            'Should set the debit to false is there is a sell date.
                                            bMatured = True
                                            samRecord(59) = samRecord(43)
                                            samRecord(60) = "Called"
                                        End If
                                    End If
                                Else  'make sure that if there is a Call that the Sold/Call description reports.
                                    ' When a sale was taken and the sale date equals the call date
                                    ' in field 43, the description becomes "Called" instead.
                                    If samRecord(59) <> "" And samRecord(43) <> "" Then
                                        If samRecord(59) = samRecord(43) Then
                                            samRecord(60) = "Called"
                                        End If
                                    End If
                                End If
                                If Not bMatured Then
                                    If modDateYYMM(samRecord(22)) <= modDateYYMM(sCalcDate) Then
                                        If smVALREREL72BondWasPaidOffDate = "" Then
                                            bMatured = True
                                            samRecord(59) = samRecord(22)
                                            samRecord(60) = "Matured"
                                        End If
                                    End If
                                End If


                                ' A zero par in field 42 also closes the bond. With no paid-off
                                ' date, a bond not already closed closes at sCalcDate as "Par is
                                ' zero". With a paid-off date, the bond closes as "Paid Off" on
                                ' that date when it falls in a month before an existing closing
                                ' date, or, when there is no closing date, on or before the
                                ' calculation month.
                                If CDbl(samRecord(42)) = 0 Then
                                    If smVALREREL72BondWasPaidOffDate = "" Then
                                        If samRecord(59) = "" Then
                                            samRecord(59) = sCalcDate
                                            bMatured = True
                                            samRecord(60) = "Par is zero"
                                        End If
                                    Else
                                        Dim bGiveFinalBondPayment As Boolean = False

                                        If samRecord(59) <> "" Then
                                            If modDateYYMM(smVALREREL72BondWasPaidOffDate) < modDateYYMM(samRecord(59)) Then
                                                bGiveFinalBondPayment = True
                                            End If
                                        Else
                                            If modDateYYMM(smVALREREL72BondWasPaidOffDate) <= modDateYYMM(sCalcDate) Then
                                                bGiveFinalBondPayment = True
                                            End If
                                        End If
                                        If bGiveFinalBondPayment Then
                                            bMatured = True
                                            samRecord(59) = smVALREREL72BondWasPaidOffDate
                                            samRecord(60) = "Paid Off"
                                        End If
                                    End If
                                End If
                                ' A modification is refused when fewer than alIDNumbers.Count - 2
                                ' records are stored; with five IDs listed, this row's included,
                                ' at least three records must be stored. Otherwise the last stored
                                ' record is unpacked to check its field 31 payoff date, which must
                                ' exist, must have "01" at characters 4 and 5, and must not be
                                ' later than this row's begin date. samRecord is restored from the
                                ' copy only when these checks pass.
                                If modorgbond Then
                                    If almRecords.Count < alIDNumbers.Count - 2 Then
                                        sMsg &= "Unable to process Modification due to error()s with prior record(s)." & smFeed
                                    Else
                                        Dim sTempSamrecord As String = modPack()
                                        Dim diamondbegin As String = samRecord(3)
                                        modUnpack(almRecords(almRecords.Count - 1))
                                        Dim datepairedoff As String = Trim(samRecord(31))
                                        If datepairedoff = "" Then
                                            sMsg = sMsg & "A #$ modification requires the previous record to have a Payoff Date in columm H." & smFeed
                                            sMsg &= "Refer to ""Help, Topics, Modifications""." & smFeed
                                        End If
                                        If sMsg = "" Then
                                            If datepairedoff <> "" AndAlso datepairedoff.Substring(3, 2) <> "01" Then
                                                sMsg = sMsg & "A #$ modification requires the previous record column H Payoff Date be the ""1st"" of the month." & smFeed
                                                sMsg &= "Refer to ""Help, Topics, Modifications""." & smFeed
                                            End If
                                            If sMsg = "" Then
                                                If modDateYYYY(diamondbegin) < modDateYYYY(datepairedoff) Then
                                                    sMsg = sMsg & "A #$ modification requires a column C Begin Date equal to or later than the previous record's column H Payoff Date." & smFeed
                                                    sMsg &= "Refer to ""Help, Topics, Modifications""." & smFeed
                                                End If
                                            End If
                                        End If
                                        If sMsg = "" Then
                                            modUnpack(sTempSamrecord)
                                            ' The modification's ID becomes the previous ID, then
                                            ' smdiamond, then the column A text after "#$". For
                                            ' example, "#$2" following "B1" gives "B1", smdiamond
                                            ' and "2".
                                            samRecord(30) &= smdiamond & Trim(sArray(0).Substring(2))
                                        End If
                                    End If
                                End If

                                If sMsg = "" Then
                                    ' A closed record is counted in iMatured, marked with "*" and
                                    ' given zero par in field 42. Fields 29 and 26 are zeroed as
                                    ' well unless bmBondTakeFinalBalanceIfSold is set. Only here
                                    ' is the record packed into almRecords, with its position
                                    ' added to alIDindex as text, and this is what makes the
                                    ' result True.
                                    If bMatured Then
                                        iMatured += 1
                                        samRecord(30) &= "*"
                                        samRecord(42) = "0.00"
                                        If Not bmBondTakeFinalBalanceIfSold Then
                                            samRecord(29) = "0.00"
                                            samRecord(26) = "0.00"
                                        End If
                                    End If
                                    almRecords.Add(modPack())
                                    alIDindex.Add(CStr(almRecords.Count - 1))
                                    bOKtoCalculateAmortization = True
                                End If
                            End If

                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any unhandled exception, including a non-numeric field 42, adds its full text to the
            ' message and forces False.
            sMsg = sMsg & ex.ToString & smFeed
            bOKtoCalculateAmortization = False
        End Try

        Dim sDisplayDesc As String = samRecord(3) & "  -  " & samRecord(22)
        ' Errors are reported only for rows numbered above 0. With one sheet the heading names the
        ' row; with several it names column A plus the sheet and row taken from the EFN tag.
        If sMsg <> "" And idorow > 0 Then
            If alExcelFileNamesAndSheets.Count < 2 Then
                sRTB2 &= cmRed & cmBold & "ERROR for the bond on Row " & idorow & smFeed
            Else
                sRTB2 &= cmRed & cmBold & "ERROR for: " & sArray(0) & smFeed
                If sRTB2 <> "" Then
                    sRTB2 &= "   Sheet: " & sWorksheetName & smFeed
                    sRTB2 &= "     Row: " & sWorksheetRow & smFeed
                End If
            End If

            If Trim(TboxCopyRow.Text) <> "1" Then
                Dim iCopyRowIntoFile As Integer
                Try
                    iCopyRowIntoFile = CInt(TboxCopyRow.Text)
                Catch
                End Try
            End If

            ' The collected messages follow the heading. Each failing row adds one to
            ' iAmImportErrorCount, however many messages it produced.
            sRTB2 &= sMsg
            bOKtoCalculateAmortization = False
            iAmImportErrorCount += 1
        End If
        ' The EIR error text is cleared here, so a message left by this row's calculations is not
        ' reported against the next row.
        smRecalculatingCostBasisEIRerrormessage = ""
        Return bOKtoCalculateAmortization
    End Function
End Class
