' Validates one delimited spreadsheet row describing a bond or issue-cost item and, when it
' passes, packs it into almRecords as a new record. The row is split on cmChar and its values are
' placed in the shared samRecord array, which is first reset to defaults and then filled from the
' columns and the form's text boxes. The record is checked for dates, prices, purchased interest,
' sale proceeds, OID or issue cost and coupon schedule, then run through the rate and
' payment-stream routines to decide whether the bond is paid off by sCalcDate. Errors collect in
' sMessage, and most later checks run only while it is still empty, so the first failing group is
' what gets written to sRTB2. Comment rows, group summary rows and header rows produce no record,
' and samRecord, imError and smRecalculatingCostBasisEIRerrormessage are shared across rows, so
' resets and the order of pack, unpack and clearing matter.
Partial Public Class FormVALREREL72IssueCosts
    Inherits MasterForm

    ''' <summary>
    ''' Returns True only when the row reaches the end of the data path and its packed record is
    ''' appended to almRecords. Skipped rows, group rows, header rows and failed rows all return
    ''' False. idorow is used only for display and error text. iActualRow and the form-level
    ''' alPastedArray are passed to the rate-change routines. sRow is the whole row joined with
    ''' cmChar.
    ''' </summary>
    Private Function pfunIsSamRecordOkayForBonds(idorow As Integer, sRow As String, iActualRow As Integer) As Boolean
        'return True if record data is okay, else false errors
        'put records that passed testing into array listing almRecords 

        Dim bImportOkay As Boolean = False
        Dim bPreviouslyExecuted As Boolean = False

        Dim sMessage As String = ""
        Dim v() As String

        Dim m As Integer = 0
        Dim sNewerDate As String

        ' These module-level values are reset at the start of every row. Without this, a row that
        ' is skipped or fails would still show the coupon interest, OID and issue-cost figures
        ' left over from the previous row.
        dMyCouponInterest = 0
        bmIncludeCalendarGraphInterest = False
        dOIDaccumulated = 0
        dOIDthisperiod = 0
        dIssueCostBalance = 0
        smRecalculatingCostBasisEIRerrormessage = ""

        Dim AA, BB, CC As Integer
        Dim iA As Integer
        Dim dNumber As Double

        ' The worksheet name and row are cleared here and filled only when several worksheets are
        ' imported. That way the error header at the end never reports the sheet position of an
        ' earlier row.
        sWorksheetName = ""
        sWorksheetRow = ""

        Dim sSplit() As String
        ReDim sSplit(2)

        Try
            ' A negative limit keeps every field, so a row with trailing empty cells still has one
            ' element per column. The UBound checks below depend on that.
            sSplit = Split(sRow, cmChar, -1, CompareMethod.Text)
            ' The group tag is cleared before anything else. A data row must not inherit the group
            ' name that a group summary row wrote into the shared record.
            samRecord(41) = ""

            Dim sUCaseColumnAValue As String = UCase(modfunRemoveExcelCharacters(sSplit(0)))

            ' Rows whose column A starts with "#" jump to nextrow with sMessage still empty. They
            ' are skipped quietly, without counting as an import error.
            If Len(sUCaseColumnAValue) > 0 Then
                If sUCaseColumnAValue.Substring(0, 1) = "#" Then
                    GoTo nextrow
                End If
            End If

            ' The text was upper-cased above, so "Group", "group" and "GROUP" all mark a summary
            ' row. It closes the set of bond rows imported since the previous group row.
            If Len(sUCaseColumnAValue) > 4 Then
                If sUCaseColumnAValue.Substring(0, 5) = "GROUP" Then
                    'this row is a group summary row--------------------------------------------------
                    'we are going to assume they have it in the template and we will process it--------------
                    If Group(1) = 0 Then
                        GoTo NothingToDo
                    End If
                    Try
                        BB = ListView1.Items.Count
                        ' Totals are shown only when at least one record in the group was not
                        ' excluded. For example, a group of 3 with 3 excluded records shows no
                        ' totals line, but its counters are still reset below.
                        If Group(1) - iExcludedRecordsCount > 0 Then
                            Try
                                psubDisplayGroupTotals(sSplit(0), sRow)
                            Catch ex As Exception
                                ex.ToString()
                            End Try
                        End If
                        dGroupRecognitionDiscounts = 0
                        dGroupRecognitionPremiums = 0
                        iExcludedRecordsCount = 0
                        ' The last Group(1) records in almRecords belong to this group. Each one
                        ' is unpacked, given the column A text of the group row in samRecord(41),
                        ' and packed back. For example, Group(1)=3 with 10 records rewrites
                        ' indexes 7 to 9.
                        If Group(1) > 0 Then
                            If almRecords.Count >= Group(1) Then
                                For m = almRecords.Count - CInt(Group(1)) To almRecords.Count - 1
                                    modUnpack(almRecords(m))
                                    samRecord(41) = sSplit(0)
                                    almRecords(m) = modPack()
                                Next
                            End If 'almRecords.Count >= Group(1)
                        End If 'Group(1) > 0

                        ' Every Group counter and the running totals are zeroed, so the next group
                        ' starts counting from the row after this one.
                        Dim iGroupIndex As Integer = 0
                        For iGroupIndex = 0 To UBound(Group)
                            Group(iGroupIndex) = 0
                        Next
                        psubZeroTheGroupTotals()

                        GoTo NothingToDo
                    Catch
                    End Try
                End If
            End If

            ' Rows with fewer than six columns (UBound below 5) are skipped quietly. Columns B to
            ' F are read without a bounds check further down.
            If UBound(sSplit) < 5 Then
                GoTo nextrow
            End If

            ' A row made only of delimiters and spaces is treated as blank and skipped without
            ' error.
            If Trim(sRow.Replace(cmChar, "")) = "" Then
                GoTo nextrow
            End If

            ' With several workbooks or sheets, the last column may carry a tag such as
            ' "EFN/2/15". In that tag, 2 indexes alExcelFileNamesAndSheets, whose second cmChar
            ' field is the sheet name, and 15 is the sheet row used in error messages. Any parse
            ' failure is caught, and the name and row stay blank.
            If bmOkayToImportMultipleWorksheets Then
                If alExcelFileNamesAndSheets.Count > 1 Then
                    Try
                        AA = UBound(sSplit)
                        If AA > 1 Then
                            Dim sSplit2() As String = Split(sSplit(AA), "/", -1, CompareMethod.Text)
                            If sSplit2(0) = "EFN" Then
                                AA = sSplit2(1)
                                BB = sSplit2(2)
                                sWorksheetRow = sSplit2(2)
                                sSplit2 = Split(alExcelFileNamesAndSheets(AA), cmChar, -1, CompareMethod.Text)
                                sWorksheetName = sSplit2(1)
                            End If
                        End If
                    Catch ex As Exception
                        Dim myError As Exception = ex
                    End Try
                Else
                    'single worksheet
                    sWorksheetName = sSingleWorksheetName 'the single worksheet name
                    ' With a single worksheet, the row shown in messages is the import row number,
                    ' formatted with thousands separators (1234 becomes "1,234").
                    sWorksheetRow = Format(idorow, "#,##0")
                End If
            End If

            ' These defaults are set before the optional columns are read. samRecord(21) is the
            ' year-day basis and samRecord(20) the payment frequency, and columns G and H may
            ' override them below.
            samRecord(21) = "360"
            samRecord(20) = "2"

            ' A blank column A becomes "Row 12" for row 12. Otherwise the text is used, and "Bond
            ' A" becomes "Bond A [12]" when bAppendRowNumber is set. Either way the result must be
            ' unique, which is checked against alIDNumbers below.
            If Trim(sSplit(0)) = "" Then
                samRecord(30) = "Row " & idorow
            Else
                samRecord(30) = modfunRemoveExcelCharacters(sSplit(0))
                If bAppendRowNumber Then
                    samRecord(30) &= " [" & Format(idorow, "#0") & "]"
                End If
            End If

            Dim sBuyDate As String = ""

            '****************************************
            '*** handle column headers if they exist
            '****************************************
            If bOKtoImportColumnHeaders AndAlso sSplit(0) <> "" Then
                Dim sTestForHeader As String = modfunRemoveExcelCharacters(sSplit(0))
                If Len(sTestForHeader) >= 3 AndAlso UCase(sTestForHeader.Substring(0, 3)) = "RH-" Then
                    sImportHeader = UCase(sTestForHeader.Substring(0, 3))
                    If Len(sTestForHeader) > 3 Then
                        sImportHeader &= sTestForHeader.Substring(3)
                    End If
                Else
                    GoTo processdataload
                End If

                Try
                    ' A header row becomes a display line with 11 blank sub-items. One entry is
                    ' also added to each of alIDindex, alReDoArray and alPass1Interest, which
                    ' keeps those lists in step with the ListView rows. The marker "RH" stands in
                    ' place of a record index.
                    Dim lvDisplayLine = pfunLVNewWHITEFiller(sImportHeader)
                    For xx As Integer = 1 To 11
                        lvDisplayLine.SubItems.Add(" ")
                    Next
                    modLVAdd(ListView1, lvDisplayLine)
                    alIDindex.Add("RH")
                    alReDoArray.Add(sRow)
                    alPass1Interest.Add("0.00")
                    GoTo NothingToDo
                Catch
                End Try
            End If
            '*******************************
            '*** handle data uploads
            '*******************************
processdataload:
            Try
                ' A blank column C means the row carries no bond, so it returns quietly. A row too
                ' short to have column C is caught and handled the same way.
                If Trim(sSplit(2)) = "" Then
                    GoTo NothingToDo
                End If
            Catch
                GoTo NothingToDo
            End Try

            ' Every field the import can fill gets a default for each row, because samRecord is
            ' shared. Without this reset, a row that leaves a column blank would keep the value
            ' written by the previous bond.
            samRecord(1) = "0.00000"
            samRecord(2) = "0.00"
            samRecord(6) = "Z"
            samRecord(16) = "0.00000"
            samRecord(15) = "0.00000"
            samRecord(4) = "0.00"
            samRecord(5) = "0.00"
            samRecord(9) = "None"
            samRecord(10) = "None"
            samRecord(13) = ""
            samRecord(24) = "0.00"
            samRecord(25) = "0.00"
            samRecord(26) = "0.00"
            samRecord(27) = "0.00"
            samRecord(28) = "0.00"
            samRecord(29) = "0.00"
            samRecord(31) = ""
            samRecord(32) = sImportHeader
            samRecord(33) = "0.00"
            samRecord(34) = "0.00000"
            samRecord(36) = "0.00"
            samRecord(37) = ""
            samRecord(38) = "0.00000"
            samRecord(39) = "0.00000"
            samRecord(40) = "0.00000"
            samRecord(42) = ""
            samRecord(43) = ""
            samRecord(44) = "100.00"
            samRecord(45) = "0.00"
            samRecord(46) = "0.00"
            samRecord(47) = "0.00"
            samRecord(53) = ""
            samRecord(54) = "0.00"
            samRecord(55) = "0.00"
            samRecord(56) = ""
            samRecord(57) = ""
            samRecord(58) = "0.00"
            samRecord(59) = ""
            samRecord(60) = ""
            samRecord(61) = ""
            samRecord(62) = "0.00"
            samRecord(63) = ""
            samRecord(64) = ""
            samRecord(66) = ""

            ' Columns B to F are loaded into the form's text boxes through the invoke helpers, so
            ' pfuntesttextboxes can validate them the same way as a manual entry. Percent signs
            ' are removed from the rate and payment, so "5.25%" becomes "5.25".
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPrincipal, Trim(sSplit(1)))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxTerm, sSplit(2))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxIncome, sSplit(3))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxRate, Trim(sSplit(4).Replace("%", "")))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Trim(sSplit(5).Replace("%", "")))
            ' In issue-cost and acquisition-cost modes, a blank payment column is accepted as zero
            ' rather than being rejected later by the text box test.
            If Trim(TboxPayment.Text) = "" AndAlso (bDoingIssueCosts Or bColumnFisIssueCosts) Then
                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, "0.00")
            End If
            If Trim(TboxPayment.Text) = "" AndAlso bColumnFisAcquisitionCosts Then
                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, "0.00")
            End If

            Dim sInterestPaymentFrequency As String = ""

            Dim iYearDays As Integer = UBound(sSplit)
            Dim dYearDays As Double = 0
            ' Column G sets the day-count basis. "365" is stored as "365". A zero or non-numeric
            ' value falls back to 360 and is stored as "360". Any other number, such as 364, adds
            ' an error and leaves the default "360" in place.
            If UBound(sSplit) > 5 Then
                Try
                    dYearDays = CDbl(sSplit(6))
                    If dYearDays = 0 Then
                        dYearDays = 360
                    End If
                Catch
                    dYearDays = 360
                End Try
                Select Case dYearDays
                    Case 360, 365, 366
                        samRecord(21) = Format(dYearDays, "#0")
                    Case Else
                        sMessage &= "Invalid YearDays:" & sSplit(6) & smFeed
                End Select
            End If

            Try
                ' With yield pricing, column H may set the frequency to 1, 2 or 4. Anything else,
                ' such as "3", silently keeps the default "2". Without yield pricing the frequency
                ' is fixed at 12.
                If bUseYield Then
                    samRecord(20) = "2"
                    If UBound(sSplit) > 6 Then
                        sInterestPaymentFrequency = Trim(sSplit(7))

                        If sInterestPaymentFrequency = "1" OrElse sInterestPaymentFrequency = "2" _
                        OrElse sInterestPaymentFrequency = "4" Then
                            samRecord(20) = sInterestPaymentFrequency
                        End If
                    End If
                Else
                    samRecord(20) = "12"
                End If
            Catch
                sMessage &= "Invalid payment frequency." & smFeed
            End Try

            ' An asterisk is refused in the description because paid-off bonds get "*" appended to
            ' samRecord(30) at the end of this function. A user-typed asterisk would be
            ' indistinguishable from that mark.
            If InStr(samRecord(30), "*") > 0 Then
                sMessage &= "An * is reserved for the system and not allowed in Column A description: " & samRecord(30) & smFeed
            End If

            ' The text box test runs only when the checks above found nothing, so its messages are
            ' not mixed with earlier column errors.
            If sMessage = "" Then
                sMessage = pfuntesttextboxes()
            End If

            ' alIDNumbers collects every accepted description across the import, and a name is
            ' added only the first time it is seen. For example, a second "Bond A" is rejected,
            ' while "Bond A-2" passes.
            BB = -1
            If alIDNumbers.Count > 0 Then
                BB = alIDNumbers.IndexOf(samRecord(30))
            End If
            If BB < 0 Then
                alIDNumbers.Add(samRecord(30))
            Else
                sMessage &= "Column A ID/Description must be unique for each bond." & smFeed
                sMessage &= "    If bonds are related, append ""-A"" or ""-2"" to the second." & smFeed
            End If

            '********************************
            '*** validate Early Redeem/sale date (which has replace sale columns)
            '********************************

            Const sError8 As String = "Invalid column "
            ' sGain holds the validated early sale or redemption date, or "" when there is none or
            ' it was rejected. Later steps test it to decide whether proceeds are allowed and
            ' whether the bond counts as redeemed by sCalcDate.
            Dim sGain As String = ""

            If sMessage = "" Then
                ' The early sale date is read from index 17 in the full layout and from index
                ' 7 when VALREREL53 is active. It is skipped when only columns A to G are active.
                ' It is accepted when it falls on or after the begin date and before maturity.
                ' On failure sGain is blanked, so later steps treat the bond as unsold.
                If bmVALREREL53ColumnsAthruGonlyIsActive = False Then
                    m = 16
                    If bmVALREREL53IsActive Then
                        m = 6
                    End If
                    If UBound(sSplit) > m Then
                        Try
                            If Trim(sSplit(m + 1)) <> "" Then
                                sGain = ModDataTestImportDate(Trim(sSplit(m + 1)))
                                ' ModDataTestImportDate reports a failure through the shared
                                ' imError. The code copies it to iA for the message and resets
                                ' imError to 0 right away, so the next date test in this row or
                                ' the next row does not see a stale error.
                                If imError <> 0 Then
                                    iA = imError
                                    imError = 0
                                    sMessage &= sError8 & m + 1 & " Early Sale/Redeem date: " & sSplit(m + 1) & smFeed & "   " _
                                        & modErrorMessage(iA) & smFeed
                                    imError = 0
                                    sGain = ""
                                Else
                                    ' The comparisons use modDateYYYY values, so the order is by
                                    ' calendar date. A sale on the begin date itself passes, while
                                    ' a sale in the maturity month on or after the maturity date
                                    ' fails.
                                    If modDateYYYY(sGain) < modDateYYYY(samRecord(3)) Then
                                        sMessage &= sError8 & m + 1 & " Early Sale/Redeem date: " & ShowAnyDate(sGain) & " must be later than Begin Date: " _
                                            & ShowAnyDate(samRecord(3)) & smFeed
                                        imError = 0
                                        sGain = ""
                                    ElseIf modDateYYYY(sGain) >= modDateYYYY(samRecord(22)) Then
                                        sMessage &= sError8 & m + 1 & " Early Sale/Redeem date: " & ShowAnyDate(sGain) & " must be earlier than Maturity Date: " _
                                            & ShowAnyDate(samRecord(22)) & smFeed
                                        imError = 0
                                        sGain = ""
                                    End If
                                End If
                            End If
                        Catch
                            sGain = ""
                        End Try
                    End If

                    ' The convertible bond fields come from indexes 19 and 20 in the full
                    ' layout, or 8 and 9 under VALREREL53. Blank strings are passed when the row is
                    ' too short, so the test always runs.
                    If bmVALREREL53IsActive = False Then
                        If UBound(sSplit) > 19 Then
                            ' Whatever this returns is appended to sMessage, so a non-empty result
                            ' stops most later checks. It is given samRecord(1) together with the
                            ' two column texts.
                            sMessage &= ModfunFASBConvertibleBondsTestField3738(sSplit(19), sSplit(20), samRecord(1))
                        Else
                            sMessage &= ModfunFASBConvertibleBondsTestField3738("", "", samRecord(1))
                        End If

                    ElseIf UBound(sSplit) > 8 Then '2024.03.17 make common with columns 5.6 
                        sMessage &= ModfunFASBConvertibleBondsTestField3738(sSplit(8), sSplit(9), samRecord(1))
                    Else
                        sMessage &= ModfunFASBConvertibleBondsTestField3738("", "", samRecord(1))
                    End If

                Else
                    sMessage &= ModfunFASBConvertibleBondsTestField3738("", "", samRecord(1))
                End If
            End If

            '2022.09.09 issue costs has to be handled different because the price could be >100 since it is additional cost
            'and it will be in dollars so < 200
            'the general price test below will need to handle both situations.
            If sMessage = "" AndAlso Not bmVALREREL53ColumnsAthruGonlyIsActive Then
                ' The call date is read from index 21, or 10 under VALREREL53. It must fall
                ' strictly after the begin date and before maturity. A sale date must come
                ' before the call date unless called bonds require a sale date. samRecord(43)
                ' is left blank when the date is rejected.
                m = 20
                ' Under VALREREL53 the columns shift down, so the call date is read from index 10
                ' instead of 21. The error text prints the index number as m + 1.
                If bmVALREREL53IsActive Then
                    m = 9
                End If

                If UBound(sSplit) > m Then
                    Dim sCallDate As String = ""
                    Try
                        If Trim(sSplit(m + 1)) <> "" Then
                            sCallDate = ModDataTestImportDate(Trim(sSplit(m + 1)))
                            If imError <> 0 Then
                                iA = imError
                                imError = 0
                                sMessage &= sError8 & m + 1 & " Call Date: " & sSplit(m + 1) & smFeed & "   " _
                                    & modErrorMessage(iA) & smFeed
                                imError = 0
                                sCallDate = ""
                            Else
                                If modDateYYYY(sCallDate) <= modDateYYYY(samRecord(3)) Then
                                    sMessage &= sError8 & m + 1 & " Call Date: " & ShowAnyDate(sCallDate) & " must be later than Begin Date: " _
                                        & ShowAnyDate(samRecord(3)) & smFeed
                                    imError = 0
                                    sCallDate = ""

                                ElseIf modDateYYYY(sCallDate) >= modDateYYYY(samRecord(22)) Then
                                    sMessage &= sError8 & m + 1 & " Call Date: " & ShowAnyDate(sCallDate) & " must be earlier than Maturity Date: " _
                                        & ShowAnyDate(samRecord(22)) & smFeed
                                    imError = 0
                                    sCallDate = ""
                                End If
                                ' When both dates survive, a sale on or after the call date is
                                ' refused, unless bmACalledCallableBondRequiresASaleDate is set.
                                ' With that flag, a sale date may follow the call date.
                                If sGain <> "" And sCallDate <> "" Then
                                    If Not bmACalledCallableBondRequiresASaleDate Then
                                        If modDateYYYY(sGain) >= modDateYYYY(sCallDate) Then
                                            sMessage &= "Sale/Early Redeem date must be earlier than a Call Date." & smFeed
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        ' The call date is stored even when blank or rejected. This clears any
                        ' earlier value and leaves samRecord(43) empty for the paid-off test near
                        ' the end.
                        samRecord(43) = sCallDate
                    Catch
                        sMessage &= m + 1 & " Call Date: " & sSplit(m + 1) & smFeed
                    End Try
                End If

                '************************
                '*** validate call price
                '************************
                'These tool tests are done on the non-tool bonds only
                If bmUseCostBasis AndAlso Not bDoingIssueCosts Then
                    If sMessage = "" Then
                        'call price is column 21--  calls/early redemption
                        m = 21
                        If bmVALREREL53IsActive Then
                            m = 10
                        End If
                        If UBound(sSplit) > m Then
                            If Trim(sSplit(m + 1)) <> "" Then
                                ' The default of 100.0 is only a starting value. On a parse
                                ' failure the catch adds an error instead of storing anything, so
                                ' a blank call price simply leaves samRecord(44) at "100.00".
                                dNumber = 100.0
                                Try
                                    dNumber = CDbl(sSplit(m + 1))
                                    If dNumber < 0 Then
                                        sMessage &= sError8 & m + 1 & " Call Price can not be negative: " & sSplit(m + 1) & smFeed
                                    End If
                                    If sMessage = "" Then
                                        ' Values under 200 are read as a percent of par. Larger
                                        ' values are read as dollars and converted with par in
                                        ' samRecord(2). For example, 10500 against a par of 10000
                                        ' gives 105.00000.
                                        If dNumber < 200 Then  '2024.03.06 numeric percent view to numeric relative view
                                            samRecord(44) = Format(dNumber, "#.00000")
                                        Else
                                            dNumber = dNumber / samRecord(2) * 100
                                            samRecord(44) = Format(dNumber, "#.00000")
                                        End If

                                        ' A call price other than 100 sets samRecord(6) from "Z"
                                        ' to "D" above par or "P" below par. A marker already set
                                        ' to "P" or "D" is left alone.
                                        If dNumber <> 100 Then
                                            Select Case samRecord(6)
                                                Case Is = "P", "D"
                                                Case Else
                                                    If dNumber > 100 Then
                                                        samRecord(6) = "D"
                                                    ElseIf dNumber < 100 Then
                                                        samRecord(6) = "P"
                                                    End If
                                            End Select
                                        End If
                                    End If
                                Catch
                                    sMessage &= sError8 & m + 1 & " Call Price: " & sSplit(m + 1) & smFeed
                                End Try
                            End If
                        End If

                    End If
                End If
            End If

            '************************************
            '*** Validate Purchases/Sales/Gains
            '************************************

            'first we take Purchased Interest at Earliest Sale date
            If sMessage = "" Then
                Dim dEarliestSaleDateAmount As Double = 0.0
                ' Purchased interest goes to both samRecord(45) and samRecord(58) in "#,##0.00"
                ' form. It is written before the sign test, so a negative amount is stored and
                ' also reported.
                If bField45Active Then
                    If UBound(sSplit) >= ifield45Column Then
                        Try
                            If Trim(sSplit(ifield45Column)) <> "" Then
                                dEarliestSaleDateAmount = CDbl(sSplit(ifield45Column))
                                samRecord(45) = Format(dEarliestSaleDateAmount, "#,##0.00")
                                samRecord(58) = samRecord(45)
                                If dEarliestSaleDateAmount < 0 Then
                                    sMessage &= "Purchased Interest" & sWasDate.Substring(6, 4) & " can not be negative: " & sSplit(ifield45Column) & smFeed
                                End If
                            End If
                        Catch
                            sMessage &= "Invalid Purchased Interest: " & sSplit(ifield45Column) & smFeed
                        End Try
                    End If
                End If
                If bField46Active Then
                    Try
                        If UBound(sSplit) >= ifield46Column Then
                            Try
                                If Trim(sSplit(ifield46Column)) <> "" Then
                                    dEarliestSaleDateAmount = CDbl(sSplit(ifield46Column)) 'sold price -case1
                                    ' Sale proceeds are accepted only together with a valid sale
                                    ' date in sGain. A non-zero amount also requires samRecord(36)
                                    ' to be zero, so proceeds and a gain on sale cannot both be
                                    ' given.
                                    If sGain <> "" Then
                                        samRecord(46) = Format(dEarliestSaleDateAmount, "#,##0.00")
                                        If dEarliestSaleDateAmount <> 0 Then
                                            If samRecord(36) <> 0 Then
                                                sMessage &= "A Sale Proceeds requires column GainOnSale to be blank." & smFeed
                                            End If
                                        End If

                                    Else
                                        sMessage &= "A Sale Proceeds requires a Sale date " & smFeed
                                    End If
                                End If
                            Catch
                                sMessage &= "Invalid Sale Proceeds: " & sSplit(ifield46Column) & smFeed
                            End Try
                        End If
                    Catch
                    End Try

                End If
            End If

            'was or is PI to be included in RecognizeCouponRatePar2
            If sMessage = "" Then
                If bField45Active Then
                    ' Columns P and Q (indexes 15 and 16) are read only when the row reaches
                    ' column Q.
                    If UBound(sSplit) > 15 Then  'presently they both have to exist
                        ' In issue-cost mode, a positive or unparsable column Q with a blank
                        ' column P copies column C into P. Column C is the text the later messages
                        ' call the begin date, so the cost start defaults to that date.
                        If bOIDcolumnisIssueCosts AndAlso Trim(sSplit(16)) <> "" Then
                            Try
                                If CDbl(sSplit(16)) > 0 AndAlso Trim(sSplit(15)) = "" Then
                                    sSplit(15) = sSplit(2)  '2024.03.30
                                End If
                            Catch
                                If Trim(sSplit(15)) = "" Then
                                    sSplit(15) = sSplit(2)
                                End If
                            End Try
                        End If

                        If Trim(sSplit(15)) <> "" Then  'size of row controls responses
                            Dim sOIDIssueDate As String = ModDataTestImportDate(Trim(sSplit(15)))
                            If imError <> 0 Then
                                iA = imError
                                imError = 0
                                If bOIDcolumnisIssueCosts = False Then
                                    sMessage &= sError8 & "P: OID IssueDate: " & sSplit(15) & smFeed & "   " _
                                        & modErrorMessage(iA) & smFeed
                                Else
                                    sMessage &= sError8 & "P: Cost Begin Date: " & sSplit(15) & smFeed & "   " _
                                        & modErrorMessage(iA) & smFeed
                                End If

                                imError = 0
                                sOIDIssueDate = ""
                            ElseIf modDateYYYY(sOIDIssueDate) > modDateYYYY(samRecord(3)) And Not bOIDcolumnisIssueCosts Then
                                sMessage &= sError8 & "P: OID IssueDate: " & ShowAnyDate(sOIDIssueDate) & " must be earlier than or equal to Begin Date: " _
                                    & ShowAnyDate(samRecord(3)) & smFeed
                                imError = 0
                                sOIDIssueDate = ""
                            End If
                            ' samRecord(53) is written even when blank. Later, a non-blank value
                            ' is what triggers the OID or issue-cost calculation before the record
                            ' is added.
                            samRecord(53) = sOIDIssueDate 'at this time the OID was recorded at this date as a discount.
                            'could now be Issue cost

                            If sMessage = "" Then
                                dNumber = 0
                                Try
                                    dNumber = CDbl(sSplit(16))
                                Catch ex As Exception
                                    dNumber = 0
                                End Try

                                ' A zero, negative or unparsable column Q is rejected. In
                                ' issue-cost mode any positive amount is stored as dollars. An OID
                                ' price under 100 is stored as a percent, 100 up to 200 is
                                ' rejected as not below par, and 200 or more is treated as
                                ' dollars. For example, 9500 against par 10000 is stored as
                                ' 95.00000.
                                If dNumber <= 0 Then
                                    If bOIDcolumnisIssueCosts Then
                                        sMessage &= sError8 & "Q: Invalid Issue Cost: " & sSplit(16) & smFeed
                                    Else
                                        sMessage &= sError8 & "Q: Invalid OID IssuePrice: " & sSplit(16) & smFeed
                                    End If

                                ElseIf bOIDcolumnisIssueCosts = True Then
                                    'column P worked (+/-OID or idiscount) and this is now a special charge
                                    samRecord(54) = Format(dNumber, "#,##0.00")
                                ElseIf dNumber < 200 Then  '2024.03.06 numeric percent view to numeric relative view
                                    If dNumber < 100 Then
                                        samRecord(54) = Format(dNumber, "#0.00000")
                                    Else
                                        sMessage &= sError8 & "Q: Invalid OID IssuePrice must be less than Par: " & sSplit(16) & smFeed
                                    End If
                                Else
                                    'imports not in as percent
                                    Try
                                        If dNumber < samRecord(2) Then
                                            samRecord(54) = Format(dNumber / samRecord(2) * 100, "#0.00000")
                                        Else
                                            sMessage &= sError8 & "Q: Invalid OID IssuePrice must be less than Par: " & sSplit(16) & smFeed
                                        End If
                                    Catch ex As Exception
                                        sMessage &= sError8 & "Q: Invalid OID IssuePrice: " & sSplit(16) & smFeed
                                    End Try

                                End If
                            End If
                        Else
                            ' In OID mode, a column Q value with no column P date is reported. In
                            ' issue-cost mode the blank P was already filled from column C above.
                            If bOIDcolumnisIssueCosts = False Then
                                If sMessage = "" Then
                                    If UBound(sSplit) > 15 Then
                                        If sSplit(15) = "" Then
                                            If Trim(sSplit(16)) <> "" Then
                                                sMessage &= sError8 & "P:  OID Issue Price value " & sSplit(16) & " without an OID issue date: " & sSplit(15) & smFeed
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            'Add back 2024.02.26
            'risk is if sale (column AW is not blank when PI column populated)
            Dim sDebit As String = "ParDebit"
            Dim sCredit As String = "ParCredit"

            If sMessage = "" Then
                ' Column O carries the issue cost. With par 10000, a cost of 250 gives "P",
                ' samRecord(29) "10,250.00" and samRecord(28) 102.50000. A cost of -250 gives "D",
                ' "9,750.00" and 97.50000. A cost of zero keeps "Z", par in samRecord(29) and
                ' "100.00000".
                If bDoingIssueCosts Then
                    Dim dIssueCosts As Double = 0
                    If UBound(sSplit) > 13 Then
                        'PI DEBIT ACQ
                        Try
                            If Trim(sSplit(14)) <> "" Then
                                dIssueCosts = CDbl(Trim(sSplit(14)))
                            End If
                        Catch
                            dIssueCosts = 0
                            sMessage &= "Invalid Column O Issue Cost: " & sSplit(14) & smFeed
                        End Try
                    End If

                    samRecord(6) = "Z"
                    samRecord(4) = "0.00"
                    samRecord(5) = "0.00"
                    samRecord(8) = "0.00"
                    samRecord(27) = samRecord(2)
                    samRecord(28) = "100.00000"
                    samRecord(29) = samRecord(2)
                    If dIssueCosts > 0 Then
                        samRecord(6) = "P"
                        samRecord(5) = Format(dIssueCosts, "#,##0.00")
                        samRecord(29) = Format(CDbl(samRecord(2)) + dIssueCosts, "#,##0.00")
                        samRecord(28) = samRecord(29)
                        samRecord(8) = Format(dIssueCosts, "#,##0.00")
                    End If
                    If dIssueCosts < 0 Then
                        samRecord(6) = "D"
                        dIssueCosts *= -1
                        samRecord(4) = Format(dIssueCosts, "#,##0.00")
                        samRecord(29) = Format(CDbl(samRecord(2)) - dIssueCosts, "#,##0.00")
                        samRecord(28) = samRecord(29)
                        samRecord(8) = Format(dIssueCosts, "#,##0.00")
                    End If

                    ' samRecord(33) takes the adjusted balance before samRecord(28) is turned into
                    ' a percent of par. The percent step is skipped when there is no cost, so the
                    ' value stays "100.00000".
                    samRecord(33) = samRecord(29)
                    If dIssueCosts <> 0 Then
                        Try
                            samRecord(28) = Format(CDbl(samRecord(28)) / CDbl(samRecord(2)) * 100, "#0.00000")
                        Catch ex As Exception
                            samRecord(28) = "100.00000"
                        End Try
                    End If
                End If

                If Not bUseYield Then
                    If Not ModFASB.bmVALRERELPar2 Then
                        ' A result below -9999 means the rate could not be found. Otherwise the
                        ' rate is stored in both samRecord(16) and samRecord(34). Any extra
                        ' message the rate routine left in smRecalculatingCostBasisEIRerrormessage
                        ' is moved into sMessage and cleared, so it is reported once, with this
                        ' row.
                        dEIR = modfunFASBBondCalculateRate()
                        If dEIR < -9999 Then
                            sMessage &= "Effective interest rate could not be calculated" & smFeed

                        Else
                            samRecord(16) = Format(dEIR, "#0.00000")
                            samRecord(34) = samRecord(16)

                        End If
                        If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                            sMessage &= smRecalculatingCostBasisEIRerrormessage
                            smRecalculatingCostBasisEIRerrormessage = ""
                        End If
                    End If
                End If

                ' The account labels are set only on a clean record. Issue-cost imports replace
                ' the premium and discount names. Without the business version, the labels instead
                ' report that columns T and U are blank, until those columns overwrite them below.
                If sMessage = "" Then
                    'No errors were found!
                    samRecord(9) = "Premium Discount Credit"
                    samRecord(10) = "Premium Discount Debit"
                    If bColumnFisIssueCosts Then
                        samRecord(9) = "Issue Cost Credit"
                        samRecord(10) = "Issue Cost Debit"
                    End If
                    Dim sAcquisitionDate As String = samRecord(3)
                    Dim sAcquisitionDebit As String = "Issue Cost Credit Account"
                    Dim sAcquisitionCredit As String = "Issue Cost Debit Account"
                    If bmVALREREL72BusinessVersion = False Then
                        sAcquisitionDebit = "Column T value 1 is blank"
                        sAcquisitionCredit = "Column T value 2 is blank"
                        samRecord(9) = "Column U value 1 is blank"
                        samRecord(10) = "Column U value 2 is blank"
                    End If

                    Dim sCreditPercentMultiPayReportAt As String = ""
                    ' The coupon schedule is read only when VALREREL53 is active and coupon
                    ' accruals are on. It needs the row to reach column T, because columns R, S
                    ' and T are read without further checks.
                    If bmVALREREL53IsActive AndAlso bDoCouponAccruals Then
                        sAcquisitionDate = samRecord(3)
                        sDebit = "ParDebit"
                        sCredit = "ParCredit"
                        '2024.09.11 clean
                        If UBound(sSplit) >= 19 Then  'must be equal to Begin Date
                            If Trim(sSplit(17)) = "" Then
                                sAcquisitionDate = samRecord(3)
                                sCreditPercentMultiPayReportAt = ""
                            Else
                                sCreditPercentMultiPayReportAt = ""
                                ' Column S gives payments per year and is converted to months
                                ' between payments, which is 12 divided by the entry. For example,
                                ' "4" becomes "3" and "12" becomes "1". "0" stays "0" and means
                                ' accrue-from only. Any other value is an error.
                                Select Case Trim(sSplit(18))
                                    Case "0"
                                        sCreditPercentMultiPayReportAt = "0"
                                    Case "1"
                                        sCreditPercentMultiPayReportAt = "12"
                                    Case "2"
                                        sCreditPercentMultiPayReportAt = "6"
                                    Case "3"
                                        sCreditPercentMultiPayReportAt = "4"
                                    Case "4"
                                        sCreditPercentMultiPayReportAt = "3"
                                    Case "6"
                                        sCreditPercentMultiPayReportAt = "2"
                                    Case "12"
                                        sCreditPercentMultiPayReportAt = "1"
                                    Case Else
                                        sMessage &= "Invalid Column S Coupon Payment Frequency of 0,1,2,3,4,6,12.  Value= " & sSplit(18) & smFeed
                                End Select
                                If sMessage = "" Then
                                    sAcquisitionDate = UCase(sSplit(17))
                                    'If the string has len > 2
                                    'scan end for non-numeric
                                    If Len(sAcquisitionDate) > 2 AndAlso sAcquisitionDate.Substring(Len(sAcquisitionDate) - 1, 1) = "S" Then
                                        samRecord(63) = "S"
                                        sAcquisitionDate = Trim(sAcquisitionDate.Replace("S", ""))
                                    End If

                                    sAcquisitionDate = ModDataTestImportDate(sAcquisitionDate)
                                    If imError <> 0 Then
                                        iA = imError
                                        imError = 0
                                        sMessage &= "Invalid Column R Coupon Payment Date: " & sSplit(17) & smFeed _
                                            & "   " & modErrorMessage(iA) & smFeed
                                        imError = 0
                                    Else

                                        ' With frequency 0, column R is an accrue-from date and
                                        ' may equal the begin date. With any other frequency, the
                                        ' first coupon date must be strictly later, because
                                        ' interest before the begin date is purchased interest.
                                        If sCreditPercentMultiPayReportAt = "0" Then
                                            'this is accrue from -only -no months
                                            'accrue from can only be < or = year there is no month 1
                                            If modDateYYYY(sAcquisitionDate) < modDateYYYY(samRecord(3)) Then
                                                sMessage &= "Column S Coupon Frequency = 0.  Column R Coupon Payment Date: " & sSplit(17) _
                                                    & " is an Accrue from date and must be equal to or later than Begin Date of " _
                                                    & sSplit(2) & "." & smFeed
                                            End If
                                        Else
                                            If modDateYYYY(sAcquisitionDate) <= modDateYYYY(samRecord(3)) Then
                                                'Month 1 must be a month after begin date (not same year)
                                                sMessage &= "Column R Coupon Payment Date: " & sSplit(17) _
                                                    & " must be later than Begin Date of " _
                                                    & sSplit(2) & ".  " _
                                                    & "Interest prior to Begin Date is Purchased Interest." & smFeed
                                            End If

                                            'month 1 coupon payment date must be a date in YYYY same month as end date but not = end date
                                            If sMessage = "" AndAlso sAcquisitionDate.Substring(3, 2) > "28" Then
                                                'month28, 29, 30, 31 could start the loop on some short months so they are skipped.
                                                Dim sFutureDueDatesMessage As String = pfunCheckFutureCouponDueDates(sAcquisitionDate, sCreditPercentMultiPayReportAt)
                                                If sFutureDueDatesMessage <> "" Then
                                                    sMessage &= "Column R Coupon Payment Date: " & sSplit(17) & ".  " & sFutureDueDatesMessage
                                                End If
                                            End If
                                        End If
                                        ' The sale date, the frequency in months and the first
                                        ' coupon date are written into samRecord before
                                        ' pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate
                                        ' is called. Its result replaces the acquisition date that
                                        ' goes into samRecord(13).
                                        If sMessage = "" AndAlso sCreditPercentMultiPayReportAt <> "" Then

                                            'need to repeat coupon at each payment frequency segment date per 'one line
                                            samRecord(31) = sGain
                                            samRecord(57) = sCreditPercentMultiPayReportAt
                                            samRecord(56) = sAcquisitionDate
                                            sAcquisitionDate = pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate(sParAmortizeThruDate)
                                        End If
                                    End If
                                End If
                                'end 'column S is blank
                            End If
                            ' samRecord(57) is written again outside the inner branch, so a blank
                            ' column R also stores "" here.
                            samRecord(57) = sCreditPercentMultiPayReportAt
                            ' With no coupon schedule and a blank column T, the pair "WARNING:
                            ' Accrual = 0.00" is put in for both accounts. The report then shows a
                            ' visible warning instead of empty account names.
                            If sCreditPercentMultiPayReportAt = "" Then
                                'check if accrual exists
                                If Trim(sSplit(19)) = "" Then
                                    'they didn't put a quote in so add the quote
                                    sSplit(19) = "WARNING: Accrual = 0.00/WARNING: Accrual = 0.00"
                                End If
                            End If
                            ' Column T holds "debit/credit" account names. For example,
                            ' "Cash/Interest Income" gives debit "Cash" and credit "Interest
                            ' Income". Text without a slash becomes the debit, and the credit is
                            ' left empty.
                            If Trim(sSplit(19)) <> "" Then
                                sAcquisitionDebit = Trim(sSplit(19))
                                sAcquisitionCredit = ""
                                If InStr(sAcquisitionDebit, "/") > 0 Then
                                    Try
                                        v = Split(sAcquisitionDebit, "/", -1, CompareMethod.Text)
                                        sAcquisitionDebit = v(0)
                                        If UBound(v) > 0 Then
                                            sAcquisitionCredit = Trim(v(1))
                                        End If
                                    Catch ex As Exception
                                        Dim eror As Exception = ex
                                    End Try
                                End If
                            End If
                            ' Column U fills samRecord(9) and samRecord(10) from "first/second"
                            ' the same way, replacing the default premium and discount labels.
                            If UBound(sSplit) > 19 Then
                                If Trim(sSplit(20)) <> "" Then
                                    Try
                                        samRecord(9) = Trim(sSplit(20))
                                        If InStr(samRecord(9), "/") > 0 Then
                                            Try
                                                v = Split(samRecord(9), "/", -1, CompareMethod.Text)
                                                samRecord(9) = v(0)
                                                If UBound(v) > 0 Then
                                                    samRecord(10) = Trim(v(1))
                                                End If
                                            Catch ex As Exception
                                                Dim eror As Exception = ex
                                            End Try
                                        End If
                                    Catch ex As Exception
                                        Dim eror As Exception = ex
                                    End Try
                                End If
                            End If
                        End If
                    End If

                    ' This parse applies to any layout whenever the row reaches column T. It takes
                    ' columns T and U again with the same slash rules, so those columns decide the
                    ' final account names.
                    If UBound(sSplit) > 18 Then
                        If Trim(sSplit(19)) <> "" Then
                            sAcquisitionDebit = Trim(sSplit(19))
                            sAcquisitionCredit = ""
                            If InStr(sAcquisitionDebit, "/") > 0 Then
                                Try
                                    v = Split(sAcquisitionDebit, "/", -1, CompareMethod.Text)
                                    sAcquisitionDebit = v(0)
                                    If UBound(v) > 0 Then
                                        sAcquisitionCredit = Trim(v(1))
                                    End If
                                Catch ex As Exception
                                    Dim eror As Exception = ex
                                End Try
                            End If
                        End If
                        If UBound(sSplit) > 19 Then
                            If Trim(sSplit(20)) <> "" Then
                                Try
                                    samRecord(9) = Trim(sSplit(20))
                                    If InStr(samRecord(9), "/") > 0 Then
                                        Try
                                            v = Split(samRecord(9), "/", -1, CompareMethod.Text)
                                            samRecord(9) = v(0)
                                            If UBound(v) > 0 Then
                                                samRecord(10) = Trim(v(1))
                                            End If
                                        Catch ex As Exception
                                            Dim eror As Exception = ex
                                        End Try
                                    End If
                                Catch ex As Exception
                                    Dim eror As Exception = ex
                                End Try
                            End If
                        End If
                    End If

                    '2024.09.11
                    Dim sReportMultiPayments As String = ""
                    ' When rate changes are allowed, the "P" and "R" routines read the pasted rows
                    ' for iActualRow into the bond's arrays. Any text they return is an error, and
                    ' the "R" pass runs only if the "P" pass returned nothing.
                    If sMessage = "" AndAlso bmCostBasisRateChangeOkay Then
                        sReportMultiPayments = modfunFASBChangesIntoBondArray("P", iActualRow, alPastedArray)
                        If Trim(sReportMultiPayments) <> "" Then
                            sMessage &= sReportMultiPayments
                        End If
                    End If

                    If sMessage = "" AndAlso bmCostBasisRateChangeOkay Then
                        sReportMultiPayments = ""

                        sReportMultiPayments = modfunFASBChangesIntoBondArrayRates("R", iActualRow, alPastedArray)
                        If Trim(sReportMultiPayments) <> "" Then
                            sMessage &= sReportMultiPayments
                        End If
                    End If

                    If sMessage = "" Then
                        ' samRecord(13) joins the acquisition date, the two acquisition accounts
                        ' and the two par accounts with smdot, in that fixed order.
                        samRecord(13) = sAcquisitionDate & smdot _
                            & sAcquisitionDebit & smdot _
                            & sAcquisitionCredit & smdot _
                            & sDebit & smdot _
                            & sCredit
                        samRecord(31) = sGain
                        Dim alMarketValueAmounts As New ArrayList
                        Dim sPercent3739 As String = ""
                        'Now get different periodpayments at different actual purchase dates
                        'get the payment stream
                        '2022.09.09 create begin array input for 100.0 cost basis 
                        If sMessage = "" AndAlso Trim(samRecord(53)) <> "" Then
                            If ModFASB.bmVALRERELPar2 Then
                                'does par2 - PI recognition
                                samRecord(53) = samRecord(3)
                            End If
                            Dim sOIDbond As String = modPack()
                            sBuyDate = "0.00"
                            sMessage = ""
                            sMessage &= pfunCalculateOID()
                            If sMessage = "" Then
                                dEIR = modfunFASBBondCalculateRate()
                                If dEIR < -9999 Then
                                    sMessage &= "Effective interest rate could not be calculated" & smFeed
                                Else
                                    samRecord(16) = Format(dEIR, "#0.00000")
                                    samRecord(34) = samRecord(16)
                                    sPercent3739 = samRecord(16)
                                End If
                                If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                                    sMessage &= smRecalculatingCostBasisEIRerrormessage
                                    smRecalculatingCostBasisEIRerrormessage = ""
                                End If

                                If sMessage = "" Then
                                    ' Graph accumulation is turned off for the OID pass, unless
                                    ' the column holds issue costs, and calendar interest is
                                    ' switched off around the stream call. The saved flag is
                                    ' restored afterward, so this pass does not add to the graph
                                    ' totals of the main stream that follows.
                                    Dim bSavedState As Boolean = bmGraphAccumulateData
                                    If bOIDcolumnisIssueCosts = False Then
                                        bmGraphAccumulateData = False
                                    End If
                                    bmIncludeCalendarGraphInterest = False
                                    alMarketValueAmounts = modfunFASBConvertibleBondPaymentStream(bUseYield, sCalcDate, sGain)
                                    bmIncludeCalendarGraphInterest = True
                                    If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                                        sMessage &= smRecalculatingCostBasisEIRerrormessage
                                        smRecalculatingCostBasisEIRerrormessage = ""
                                    End If
                                    bmGraphAccumulateData = bSavedState
                                End If
                                If sMessage = "" Then
                                    ' samRecord(24) and samRecord(25) are read here, while they
                                    ' still hold the OID pass results, because modUnpack below
                                    ' overwrites them.
                                    sBuyDate = samRecord(24)
                                    dOIDaccumulated = samRecord(25)
                                    dOIDthisperiod = CDbl(sBuyDate)
                                    If bOIDcolumnisIssueCosts Then
                                        dIssueCostBalance = samRecord(26) 'they are already divided out by month 
                                    End If
                                End If

                            End If

                            ' The unpack must come before samRecord(55) and samRecord(49) are
                            ' written. Otherwise the restore would erase the OID results just
                            ' saved.
                            modUnpack(sOIDbond)

                            samRecord(55) = sBuyDate
                            samRecord(49) = sPercent3739

                        End If

                        ' Under Par2, the rate was skipped earlier and is worked out now, after
                        ' the OID step has settled samRecord(53).
                        If sMessage = "" AndAlso ModFASB.bmVALRERELPar2 Then
                            dEIR = modfunFASBBondCalculateRate()
                            If dEIR < -9999 Then
                                sMessage &= "Effective interest rate could not be calculated" & smFeed
                            Else
                                samRecord(16) = Format(dEIR, "#0.00000")
                                samRecord(34) = samRecord(16)
                            End If
                            If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                                sMessage &= smRecalculatingCostBasisEIRerrormessage
                                smRecalculatingCostBasisEIRerrormessage = ""
                            End If
                        End If

                        'get Tool Bond pay stream
                        If sMessage = "" Then
                            ' This is the payment stream kept for the record. Each entry is
                            ' cmChar-separated, and its third field is the interest used below.
                            alMarketValueAmounts = ModFASBConvertibleBonds.modfunFASBConvertibleBondPaymentStream(bUseYield, sCalcDate, sGain)
                            If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                                sMessage &= smRecalculatingCostBasisEIRerrormessage
                                smRecalculatingCostBasisEIRerrormessage = ""
                            End If

                        End If
                        If sMessage = "" Then
                            Try
                                'get the break down interest at calcdate
                                dMyCouponInterest = 0.0
                                If alMarketValueAmounts.Count > 0 Then
                                    Dim SplitThreeWords() As String = Split(alMarketValueAmounts(alMarketValueAmounts.Count - 1), cmChar, -1, CompareMethod.Text)
                                    ' On a first pass, the coupon interest is the third field of
                                    ' the last stream entry. On a second pass, it is the sum of
                                    ' the third fields of entries dated from the sWasDate month
                                    ' through the sCalcDate month. The loop stops at the first
                                    ' entry after sCalcDate, so interest from the extra year is
                                    ' left out.
                                    If bThisIsSecondPass = False Then
                                        dMyCouponInterest = CDbl(SplitThreeWords(2))
                                    Else
                                        '2024.07.01 if this is 2nd pass (triggers graph fix to start in yr 2)
                                        'there may be an extra year of interest that shouldn't be included here.
                                        For iGraphLine As Integer = 0 To alMarketValueAmounts.Count - 1
                                            SplitThreeWords = Split(alMarketValueAmounts(iGraphLine), cmChar, -1, CompareMethod.Text)
                                            If modDateYYMM(SplitThreeWords(0)) >= modDateYYMM(sWasDate) Then
                                                If modDateYYMM(SplitThreeWords(0)) > modDateYYMM(sCalcDate) Then
                                                    Exit For
                                                Else
                                                    dMyCouponInterest += CDec(SplitThreeWords(2))
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            Catch
                            End Try
                            '2023.11.16 Call Date test after the gain (sale) date
                            Dim bBondIsPaidOff As Boolean = False
                            ' Paid-off status is decided in order, using month precision against
                            ' sCalcDate. A sale date comes first ("Early redemption"). A call date
                            ' is next, unless called bonds require a sale date, and a sale that
                            ' falls on the call date is relabelled "Called". Then comes maturity,
                            ' which applies only when no paid-off date is recorded.
                            If sGain <> "" AndAlso modDateYYMM(sGain) <= modDateYYMM(sCalcDate) Then
                                'select case that matches,gain, or maturity date or zero balance date
                                bBondIsPaidOff = True
                                bBondIsPaidOff = True
                                samRecord(59) = sGain
                                samRecord(60) = "Early redemption"
                            End If
                            If bBondIsPaidOff = False Then
                                If samRecord(43) <> "" AndAlso
                                   modDateYYMM(samRecord(43)) <= modDateYYMM(sCalcDate) AndAlso
                                   Not bmACalledCallableBondRequiresASaleDate Then
                                    bBondIsPaidOff = True
                                    samRecord(59) = samRecord(43)
                                    samRecord(60) = "Called"
                                End If
                            Else
                                If samRecord(59) <> "" And samRecord(43) <> "" Then
                                    If samRecord(59) = samRecord(43) Then
                                        samRecord(60) = "Called"
                                    End If
                                End If
                            End If

                            If bBondIsPaidOff = False AndAlso modDateYYMM(samRecord(22)) <= modDateYYMM(sCalcDate) AndAlso
                                smVALREREL72BondWasPaidOffDate = "" Then
                                bBondIsPaidOff = True
                                samRecord(59) = samRecord(22)
                                samRecord(60) = "Matured"
                            End If
                            ' With samRecord(42) equal to zero and no recorded paid-off date, the
                            ' bond is marked "Par is zero" at sCalcDate, unless a reason was
                            ' already set. With a paid-off date, "Paid Off" replaces the earlier
                            ' reason when that date comes before it. It also applies when there
                            ' was no earlier reason and the date is on or before sCalcDate.
                            If samRecord(42) = 0 Then  '2024.07.30 reversed these two if clauses from end:
                                If smVALREREL72BondWasPaidOffDate = "" Then '2024.07.02 was using zerobalance date but this could be a redeem because it is not the same as sale
                                    If samRecord(59) = "" Then
                                        samRecord(59) = sCalcDate
                                        bBondIsPaidOff = True
                                        samRecord(60) = "Par is zero"
                                    End If
                                Else
                                    Dim bSoldReplacedPaidOf As Boolean = False
                                    If samRecord(59) <> "" Then
                                        If modDateYYMM(smVALREREL72BondWasPaidOffDate) < modDateYYMM(samRecord(59)) Then
                                            bSoldReplacedPaidOf = True
                                        End If
                                    Else
                                        If modDateYYMM(smVALREREL72BondWasPaidOffDate) <= modDateYYMM(sCalcDate) Then
                                            bSoldReplacedPaidOf = True
                                        End If
                                    End If
                                    If bSoldReplacedPaidOf Then
                                        bBondIsPaidOff = True
                                        samRecord(59) = smVALREREL72BondWasPaidOffDate
                                        samRecord(60) = "Paid Off"
                                    End If
                                End If

                            End If

                            ' A paid-off bond is counted in iMatured and marked with "*", which is
                            ' why column A may not contain one. Its samRecord(42) is set to zero,
                            ' and its end balance is set to zero unless the final balance is kept
                            ' for sold bonds.
                            If bBondIsPaidOff = True Then
                                iMatured += 1
                                samRecord(30) &= "*"
                                samRecord(42) = "0.00"
                                If bmBondTakeFinalBalanceIfSold = False Then
                                    samRecord(29) = "0.00" ' end balance = zero
                                End If
                            End If
                            ' The record is packed only after every field is final. Its index in
                            ' almRecords is added to alIDindex, which matches the ListView line
                            ' the caller adds for it.
                            almRecords.Add(modPack())
                            alIDindex.Add(CStr(almRecords.Count - 1))
                            bImportOkay = True
                        End If
                    End If
                End If
            End If

        Catch ex As Exception

            ' Any unexpected exception is reported as part of this row's error text instead of
            ' stopping the import. The row returns False.
            sMessage &= ex.ToString & smFeed
            bImportOkay = False
        End Try

' Clean rows, failed rows and quietly skipped rows all arrive here. Only rows with a non-empty
' sMessage and a positive idorow produce output below.
nextrow:

        If bPreviouslyExecuted Then
            qsubDoing(False, "")
        End If

        sNewerDate = samRecord(3) & "  -  " & samRecord(22)
        ' With a single workbook sheet, the error names the import row. Otherwise it names column
        ' A plus the sheet and row found from the "EFN" tag. Each failure adds its header and
        ' messages to sRTB2 and increases iAmImportErrorCount.
        If sMessage <> "" And idorow > 0 Then
            If alExcelFileNamesAndSheets.Count < 2 Then
                sRTB2 &= cmRed & cmBold & "ERROR for the bond on Row " & idorow & smFeed
            Else
                sRTB2 &= cmRed & cmBold & "ERROR for: " & sSplit(0) & smFeed
                If sRTB2 <> "" Then '2nd part of two part clause
                    sRTB2 &= "   Sheet: " & sWorksheetName & smFeed
                    sRTB2 &= "     Row: " & sWorksheetRow & smFeed
                End If
            End If
            If Trim(TboxCopyRow.Text) <> "1" Then
                Try
                    CC = CInt(TboxCopyRow.Text)
                Catch

                End Try
            End If

            sRTB2 &= sMessage
            bImportOkay = False
            iAmImportErrorCount += 1
        End If

        ' The shared rate error text is cleared on every exit through nextrow, so a message left
        ' by this row cannot be reported with the next one.
        smRecalculatingCostBasisEIRerrormessage = ""
        Return bImportOkay

' Group rows, header rows and rows with a blank column C return here. They skip error reporting
' and the clearing above, and return False.
NothingToDo:
        Return bImportOkay
    End Function

End Class
