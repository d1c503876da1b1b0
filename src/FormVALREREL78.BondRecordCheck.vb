' Turns one delimited import row into a bond record, or into a group-total or header line, for the
' form's ListView1 and almRecords. The row is split into columns and checked in stages, with each
' stage writing into the shared samRecord array. Messages collect in sError, and most later stages
' run only while sError is still empty. A valid bond is packed into almRecords and its index is
' appended to alIDindex. Group rows instead post the totals kept in Group, stamp the group label
' on the records they cover, and reset the totals. Errors go to sRTB2 as red, bold text, and the
' matching counters are bumped.
Partial Public Class FormVALREREL78
    Inherits MasterForm

    ''' <summary>
    ''' Returns True only when a bond record has been packed into almRecords. idorow is used in
    ''' messages and as the fallback ID, and 0 turns off error reporting. iActualRow is passed, with
    ''' alPastedArray, to the FASB rate-change helpers. Comment rows, short rows and rows with a
    ''' blank term return False with no message. Group and header rows also return False, after
    ''' adding their ListView lines.
    ''' </summary>
    Private Function pfunIsSamRecordOkayForBonds(ByVal idorow As Integer, ByVal sRow As String, ByVal iActualRow As Integer) As Boolean

        Dim bRet As Boolean = False
        ' Holds the return value. It is set only after a successful modPack, and cleared by any
        ' exception or reported error.
        Dim bAddBond As Boolean = False
        ' Each message ends with smFeed. Because most later checks run only while this is empty,
        ' the first failing stage usually hides the checks after it.
        Dim sError As String = ""
        Dim i As Integer
        Dim iThru As Integer

        ' Reset first, so a rejected row cannot leave the previous bond's coupon interest behind.
        dMyCouponInterest = 0.0#

        ' Cleared here and again at the end, so any text found after the payment-stream call
        ' belongs to this row only.
        ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage = ""
        ' Cleared so that an error report does not show the sheet and row of the previous row.
        sWorksheetName = ""
        sWorksheetRow = ""

        Dim sPiece(2) As String
        Dim sPmtFreq As String
        Dim sDebit As String
        Dim sCredit As String
        Dim iDaysPerYear As Double
        Dim iDummy As Integer
        Dim iDummyMultiplier As Integer

        Try

            ' Passing -1 keeps every field, empty ones included, so index k always means column
            ' k+1 (column A is index 0). A row with seven delimiters gives UBound 7.
            sPiece = Split(sRow, cmChar, -1, CompareMethod.Text)

            ' Group rows set field 41 afterwards on the records they close, so each new bond must
            ' start with it empty.
            samRecord(41) = "" 'chomp is important

            Dim sColumnA As String = UCase(modfunRemoveExcelCharacters(sPiece(0)))

            ' Exit Try jumps to the reporting code with sError empty, so a row whose column A
            ' starts with "#" is skipped silently.
            If Len(sColumnA) > 0 AndAlso sColumnA.Substring(0, 1) = "#" Then Exit Try

            ' If A is "GROUP" check first for totals which will be stuffed into column AE, AF, AG in ListView1
            If Len(sColumnA) > 4 AndAlso sColumnA.Substring(0, 5) = "GROUP" Then
                ' A group row with no records counted since the last group adds nothing and leaves
                ' the lists untouched.
                If Group(1) = 0.0# Then Return False

                Try
                    Dim jq As Integer

                    ' Totals are shown only when at least one counted record was not excluded. For
                    ' example, a count of 4 with 4 excluded shows no totals.
                    If Group(1) - iExcludedRecordsCount > 0.0# Then

                        If Group(10) <> 0.0# Then
                            Try
                                ' Turns the accumulated sum into the figure shown after
                                ' "$Weighted:". For example, 250 divided by Group(9) = 50 is
                                ' displayed as 5.00000.
                                Group(10) = Group(10) / Group(9)
                            Catch
                                Group(10) = 0.0#
                            End Try
                        End If

                        ' The totals row is labelled with the raw column A text.
                        Dim lvi As New System.Windows.Forms.ListViewItem(sPiece(0))
                        lvi.BackColor = ModColorST1
                        With lvi
                            .SubItems.Add(Format(Group(2), "#,##0.00"))    'premium
                            ' With RBPremiumIsMinus checked, the discount column shows the group's
                            ' recognized discounts minus its premiums. For example, 300 - 120
                            ' shows 180.00.
                            If Me.RBPremiumIsMinus.Checked = True Then
                                .SubItems.Add(Format(dGroupRecognitionDiscounts - dGroupRecognitionPremiums, "#,##0.00"))
                            Else
                                .SubItems.Add(Format(Group(3), "#,##0.00"))    'discount
                            End If
                            .SubItems.Add(Format(Group(4), "#,##0.00"))    'OID
                            .SubItems.Add(Format(Group(5), "#,##0.00"))    'cash
                            .SubItems.Add(Format(Group(6), "#,##0.00"))    'myinterest
                            .SubItems.Add(Format(Group(7), "#,##0.00"))    'difference
                            .SubItems.Add("Count: " & CStr(Group(1)))    'count
                            .SubItems.Add("$Weighted:")                    'average
                            .SubItems.Add(Format(Group(10), "#0.00000"))    'average
                            .SubItems.Add("")    'Amortization$
                            ' Inactive optional columns still get a blank subitem, so every totals
                            ' row keeps the same 14 subitem positions.
                            If bField45Active Then
                                .SubItems.Add(Format(Group(11), "#,##0.00"))
                            Else
                                .SubItems.Add("")
                            End If
                            If bField46Active Then
                                .SubItems.Add(Format(Group(12), "#,##0.00"))   'col. AH
                            Else
                                .SubItems.Add("")
                            End If
                            If bField47Active Then
                                .SubItems.Add(Format(Group(13), "#,##0.00"))   'col. AI
                            Else
                                .SubItems.Add("")
                            End If
                            If bmCostBasisAccounting = True Then
                                .SubItems.Add(Format(Group(14), "#,##0.00"))
                            Else
                                .SubItems.Add("")
                            End If
                            ' These running sums feed only the group being closed, so they are
                            ' zeroed once it has been shown.
                            dGroupRecognitionDiscounts = 0.0#
                            dGroupRecognitionPremiums = 0.0#
                        End With

                        modLVAdd(ListView1, pfunLVBlue(lvi, 2, "3", False))

                        ' Blank spacer row with the same 14 subitems as the totals row.
                        lvi = New System.Windows.Forms.ListViewItem(" ")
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
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                        End With

                        modLVAdd(ListView1, lvi)

                        ' One entry per ListView row just added keeps alIDindex and
                        ' alPass1Interest index-aligned with ListView1.
                        alIDindex.Add("Group")
                        alPass1Interest.Add("0.00")
                        alIDindex.Add("Group")
                        alPass1Interest.Add("0.00")
                    End If

                    alReDoArray.Add(sRow)
                    alReDoArray.Add(sRow)

                    ' Starts the next group with no excluded records.
                    iExcludedRecordsCount = 0
                    ' The last Group(1) records are the ones this group covers. Each is unpacked,
                    ' given column A's text in field 41, and repacked in place. For example, with
                    ' a count of 3 and 10 records, indices 7 to 9 are stamped. The guard keeps the
                    ' start index from going below zero. The loop overwrites samRecord, which is
                    ' harmless only because this row returns False.
                    If Group(1) > 0 AndAlso almRecords.Count >= Group(1) Then
                        For jq = almRecords.Count - CInt(Group(1)) To almRecords.Count - 1
                            modUnpack(almRecords(jq))
                            samRecord(41) = sPiece(0)
                            almRecords(jq) = modPack()
                        Next
                    End If

                    ' Every accumulator is cleared, including the count in Group(1).
                    For jq = 0 To UBound(Group)
                        Group(jq) = 0.0#
                    Next

                    Return False

                Catch
                End Try

            End If

            ' Columns A to F (six pieces) are required; shorter rows are skipped without a
            ' message.
            If UBound(sPiece) < 5 Then Exit Try
            ' A row made only of delimiters, such as a blank spreadsheet line, is ignored.
            If Trim(sRow.Replace(cmChar, "")) = "" Then Exit Try

            'If was not a group and has an amount here then create a regular ol' record

            If bmOkayToImportMultipleWorksheets = True Then
                ' With several sheets, the last column may carry a marker "EFN/<n>/<row>". Here n
                ' indexes alExcelFileNamesAndSheets, and piece 1 of that entry is the sheet name.
                ' For example, "EFN/2/15" reports row 15 of entry 2's sheet. Any parse failure is
                ' swallowed, leaving the location blank.
                If alExcelFileNamesAndSheets.Count > 1 Then
                    Try
                        Dim isp As Integer = UBound(sPiece)
                        If isp > 1 Then
                            Dim sTPiece() As String
                            sTPiece = Split(sPiece(isp), "/", -1, CompareMethod.Text)
                            If sTPiece(0) = "EFN" Then
                                isp = CInt(sTPiece(1))
                                iThru = CInt(sTPiece(2))
                                sWorksheetRow = sTPiece(2)
                                sTPiece = Split(alExcelFileNamesAndSheets(isp), cmChar, -1, CompareMethod.Text)
                                sWorksheetName = sTPiece(1)
                            End If
                        End If

                    Catch ex As Exception
                    End Try

                Else
                    ' With one sheet, the row number is shown with grouping, so 1234 shows as
                    ' "1,234".
                    sWorksheetName = sSingleWorksheetName
                    sWorksheetRow = Format(idorow, "#,##0")
                End If
            End If

            ' Defaults for day count and frequency; columns G and H may replace them below.
            samRecord(21) = "360"
            samRecord(20) = "2"

            ' A blank column A gives the ID "Row n". This ID is also the key for the uniqueness
            ' check further down.
            If Trim(sPiece(0)) = "" Then
                samRecord(30) = "Row " & idorow
            Else
                samRecord(30) = modfunRemoveExcelCharacters(sPiece(0))
            End If

            ' A row starting "RH-" becomes a section header. The prefix is uppercased and the rest
            ' is kept as typed, so "rh-Munis" becomes "RH-Munis". Later bonds copy it into field
            ' 32 until another header row appears. The header adds one row each to ListView1,
            ' alIDindex, alReDoArray and alPass1Interest, keeping them aligned.
            If bOKtoImportColumnHeaders AndAlso sPiece(0) <> "" Then
                Dim stest53 As String = modfunRemoveExcelCharacters(sPiece(0))
                If Len(stest53) >= 3 Then
                    If UCase(stest53.Substring(0, 3)) = "RH-" Then
                        sImportHeader = UCase(stest53.Substring(0, 3))
                        If Len(stest53) > 3 Then sImportHeader += stest53.Substring(3)
                        Try
                            Dim lvi As New System.Windows.Forms.ListViewItem(sImportHeader)
                            For i = 1 To 11
                                lvi.SubItems.Add(" ")
                            Next
                            modLVAdd(ListView1, lvi)

                            alIDindex.Add("RH")
                            alReDoArray.Add(sRow)
                            alPass1Interest.Add("0.00")

                            Return False

                        Catch
                        End Try

                    End If
                End If
            End If

            Try
                ' A row with a blank column C (the term) is treated as not a bond. The Return
                ' skips error reporting.
                If Trim(sPiece(2)) = "" Then 'no term so ignore
                    Return False
                End If
            Catch
                ' A row too short to have column C is skipped the same way.
                Return False
            End Try

            ' samRecord is shared between rows, so every field this method may fill is reset
            ' first. Field 6 starts as "Z", which the call-price step treats as "no type set".
            ' Field 44 starts at 100.00, the same default as dCallPrice.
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
            samRecord(36) = "0.00"
            samRecord(37) = ""
            samRecord(38) = "0.00000"
            samRecord(39) = "0.00000"
            samRecord(40) = "0.00000"
            samRecord(42) = ""
            samRecord(43) = "" 'CallDate
            samRecord(44) = "100.00"
            samRecord(45) = "0.00"
            samRecord(46) = "0.00"
            samRecord(47) = "0.00"

            ' Columns B to F go into the form's text boxes through ModInvokeDelegates, because
            ' pfuntesttextboxes validates those boxes later. Percent signs are stripped from rate
            ' and payment, so "5.25%" becomes "5.25".
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPrincipal, Trim(sPiece(1)))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxTerm, sPiece(2))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxIncome, sPiece(3))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxRate, Trim(sPiece(4).Replace("%", "")))

            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Trim(sPiece(5).Replace("%", "")))

            ' A blank payment becomes 0.00 only for issue-cost or acquisition-cost imports.
            ' Otherwise it stays blank for pfuntesttextboxes to judge.
            If Trim(TboxPayment.Text) = "" Then
                If bDoingIssueCosts = True Or bColumnFisIssueCosts = True Then
                    ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, "0.00")

                End If
            End If

            If Trim(TboxPayment.Text) = "" Then
                If bColumnFisAcquisitionCosts = True Then
                    ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, "0.00")

                End If
            End If

            sPmtFreq = ""
            iDummyMultiplier = UBound(sPiece)

            iDaysPerYear = 0.0#
            ' Column G sets the day count. Blank, unparsable or zero values fall back to 360, and
            ' only 360, 365 or 366 are accepted. For example, "365" stores 365, while "364" adds
            ' an "Invalid YearDays" error.
            If UBound(sPiece) > 5 Then
                Try
                    iDaysPerYear = CDbl(sPiece(6))
                    If iDaysPerYear = 0 Then iDaysPerYear = 360
                Catch
                    iDaysPerYear = 360
                End Try
                Select Case iDaysPerYear
                    Case 360, 365, 366
                        samRecord(21) = Format(iDaysPerYear, "#0")
                    Case Else
                        sError = sError & "Invalid YearDays:" & sPiece(6) & smFeed
                End Select
            End If

            Try
                ' In yield mode, column H may set the frequency, but only "1", "2" or "4" are
                ' taken; anything else keeps "2". Without yield the frequency is always 12. Column
                ' H is also read as an account name further down.
                If bUseYield = True Then
                    samRecord(20) = "2" 'Annual
                    If UBound(sPiece) > 6 Then
                        sPmtFreq = Trim(sPiece(7))
                        If sPmtFreq = "1" _
                            OrElse sPmtFreq = "2" _
                            OrElse sPmtFreq = "4" Then
                            samRecord(20) = sPmtFreq
                        End If
                    End If
                Else
                    samRecord(20) = "12"
                End If
            Catch
                sError = sError & "Invalid payment frequency." & smFeed
            End Try

            ' The text-box checks run only when the column checks passed, so their messages are
            ' not mixed with earlier ones.
            If sError = "" Then
                sError = pfuntesttextboxes()
            End If

            ' The ID is recorded even if this row fails later. Matching by IndexOf is exact and
            ' case-sensitive, so "Bond1" and "BOND1" count as different IDs.
            Dim iDoNotDoThese As Integer = -1
            If alIDNumbers.Count > 0 Then
                iDoNotDoThese = alIDNumbers.IndexOf(samRecord(30))
            End If
            If iDoNotDoThese < 0 Then
                alIDNumbers.Add(samRecord(30))
            Else
                sError = sError & "Column A ID/Description must be unique for each bond." & smFeed
                sError = sError & "    If bonds are related, append ""-A"" or ""-2"" to the second." & smFeed
            End If

            Dim sMessage As String = "Invalid column "
            Dim sTempTimeSaleDate As String = ""

            ' In the standard layouts, the sale date sits after index iThru. It may equal the
            ' begin date in samRecord(3) but must fall before the maturity in samRecord(22).
            ' Messages name the index, such as "Invalid column 17".
            If sError = "" Then
                If bmVALREREL53ColumnsAthruGonlyIsActive = False Then
                    'see if has an early sale date. column r
                    iThru = 16
                    ' Column positions depend on the layout: the sale date is index 17 (column
                    ' R) normally and index 7 in the VALREREL53 layout.
                    If bmVALREREL53IsActive = True Then iThru = 6   'because columns H to Q moved to I to R
                    If UBound(sPiece) > iThru Then
                        Try
                            If Trim(sPiece(iThru + 1)) <> "" Then
                                'check for and fix any date problems
                                sTempTimeSaleDate = ModDataTestImportDate(Trim(sPiece(iThru + 1)))
                                ' imError is a shared flag set by ModDataTestImportDate. It is
                                ' copied and cleared before the message is built, so later date
                                ' checks do not see it.
                                If imError <> 0 Then
                                    Dim iError As Integer = imError
                                    imError = 0
                                    sError = sError & sMessage & CStr(iThru + 1) & " Early Sale/Redeem date: " & sPiece(iThru + 1) & smFeed & "   " & modErrorMessage(iError) & smFeed
                                    imError = 0
                                    sTempTimeSaleDate = ""
                                ElseIf modDateYYYY(sTempTimeSaleDate) < modDateYYYY(samRecord(3)) Then
                                    sError = sError & sMessage & CStr(iThru + 1) & " Early Sale/Redeem date: " & ShowAnyDate(sTempTimeSaleDate) & " must be later than Begin Date: " & ShowAnyDate(samRecord(3)) & smFeed
                                    imError = 0
                                    sTempTimeSaleDate = ""
                                ElseIf modDateYYYY(sTempTimeSaleDate) >= modDateYYYY(samRecord(22)) Then
                                    sError = sError & sMessage & CStr(iThru + 1) & " Early Sale/Redeem date: " & ShowAnyDate(sTempTimeSaleDate) & " must be earlier than Maturity Date: " & ShowAnyDate(samRecord(22)) & smFeed

                                    imError = 0
                                    sTempTimeSaleDate = ""
                                End If
                            End If
                        Catch
                            ' A failure while reading the sale date drops the date without adding
                            ' an error.
                            sTempTimeSaleDate = ""
                        End Try
                    End If

                    ' A gain on sale, when present, is stored with grouping. A value that cannot
                    ' be parsed is reported and reset to 0.00.
                    If bmVALREREL53ColumnsAthruGonlyIsActive = False AndAlso bField36GainOnSaleIsActive AndAlso UBound(sPiece) >= iField36GainOnSaleIsActive Then
                        Try
                            If Trim(sPiece(iField36GainOnSaleIsActive)) <> "" Then
                                Dim idouble As Double = CDbl(sPiece(iField36GainOnSaleIsActive))
                                samRecord(36) = Format(idouble, "#,##0.00")
                            End If
                        Catch
                            sError = sError & sMessage & CStr(iField36GainOnSaleIsActive) & " GainOnSale: " & sPiece(iField36GainOnSaleIsActive) & smFeed
                            samRecord(36) = "0.00"
                        End Try
                    End If

                    If Not ModDocVALREREL.bmVALREREL53IsActive Then
                        If UBound(sPiece) > 19 Then
                            sError = sError & ModFASBConvertibleBonds.ModfunFASBConvertibleBondsTestField3738(sPiece(19), sPiece(20), samRecord(1))
                        Else
                            sError = sError & ModFASBConvertibleBonds.ModfunFASBConvertibleBondsTestField3738("", "", samRecord(1))
                        End If
                    Else
                        If UBound(sPiece) > 8 Then
                            sError = sError & ModFASBConvertibleBonds.ModfunFASBConvertibleBondsTestField3738(sPiece(8), sPiece(9), samRecord(1))
                        Else
                            sError = sError & ModFASBConvertibleBonds.ModfunFASBConvertibleBondsTestField3738("", "", samRecord(1))
                        End If
                    End If
                Else
                    sError = sError & ModFASBConvertibleBonds.ModfunFASBConvertibleBondsTestField3738("", "", samRecord(1))
                End If
            End If

            ' The call date follows iThru (index 21, or 10 in the VALREREL53 layout). Unlike the
            ' sale date, it must be strictly later than the begin date, so a call on the begin
            ' date is rejected. It must also be earlier than maturity and later than any sale
            ' date. Field 43 ends up blank whenever the date was missing or rejected.
            If sError = "" AndAlso bmVALREREL53ColumnsAthruGonlyIsActive = False Then
                'see if has an early call date. column s
                iThru = 20
                If bmVALREREL53IsActive = True Then iThru = 9   'because columns H to Q moved to I to R
                If UBound(sPiece) > iThru Then
                    Dim sTempCallDate As String = ""
                    Try
                        If Trim(sPiece(iThru + 1)) <> "" Then
                            'check for and fix any date problems
                            sTempCallDate = ModDataTestImportDate(Trim(sPiece(iThru + 1)))
                            If imError <> 0 Then
                                Dim iError As Integer = imError
                                imError = 0
                                sError = sError & sMessage & CStr(iThru + 1) & " Call Date: " & sPiece(iThru + 1) & smFeed & "   " & modErrorMessage(iError) & smFeed
                                imError = 0
                                sTempCallDate = ""
                            Else
                                If modDateYYYY(sTempCallDate) <= modDateYYYY(samRecord(3)) Then
                                    sError = sError & sMessage & CStr(iThru + 1) & " Call Date: " & ShowAnyDate(sTempCallDate) & " must be later than Begin Date: " & ShowAnyDate(samRecord(3)) & smFeed
                                    imError = 0
                                    sTempCallDate = ""
                                ElseIf modDateYYYY(sTempCallDate) >= modDateYYYY(samRecord(22)) Then
                                    sError = sError & sMessage & CStr(iThru + 1) & " Call Date: " & ShowAnyDate(sTempCallDate) & " must be earlier than Maturity Date: " & ShowAnyDate(samRecord(22)) & smFeed

                                    imError = 0
                                    sTempCallDate = ""
                                End If

                                If sTempTimeSaleDate <> "" And sTempCallDate <> "" Then
                                    If modDateYYYY(sTempTimeSaleDate) >= modDateYYYY(sTempCallDate) Then
                                        sError = sError & "Sale/Early Redeem date must be earlier than a Call Date." & smFeed
                                    End If
                                End If

                            End If
                        End If
                        samRecord(43) = sTempCallDate
                    Catch
                        ' On an exception, field 43 keeps the blank default set above.
                        sError = sError & CStr(iThru + 1) & " Call Date: " & sPiece(iThru + 1) & smFeed
                    End Try
                End If

                ' The call price sits after iThru (index 22, or 11 in the VALREREL53 layout).
                ' Values under 200 are read as percent of par. Larger values are divided by field
                ' 2, so 1,050,000 against 1,000,000 gives 105.00000.
                If bmUseCostBasis AndAlso bDoingIssueCosts = False AndAlso sError = "" Then
                    iThru = 21
                    If bmVALREREL53IsActive = True Then iThru = 10   'because columns H to Q moved to I to R
                    If UBound(sPiece) > iThru Then
                        If Not Trim(sPiece(iThru + 1)) = "" Then
                            Dim dCallPrice As Double = 100.0#
                            Try
                                dCallPrice = CDbl(sPiece(iThru + 1))
                                If dCallPrice < 0.0# Then 'Negative prices are meaningless.
                                    sError = sError & sMessage & CStr(iThru + 1) & " Call Price can not be negative: " & sPiece(iThru + 1) & smFeed
                                End If
                                If sError = "" Then 'Call price is in "percent of par".
                                    If dCallPrice < 200.0# Then    'it has NOT been reduced to "percent of par"
                                        samRecord(44) = Format(dCallPrice, "#.00000")
                                    Else
                                        dCallPrice = (dCallPrice / CDbl(samRecord(2))) * 100.0#
                                        samRecord(44) = Format(dCallPrice, "#.00000")  'billions of dollar calls will cause samRecord(2) to be larger than 100
                                    End If
                                    ' The type is assigned only when none is set yet. Note
                                    ' that dCallPrice is compared after any conversion to
                                    ' percent.
                                    If dCallPrice <> 100.0# Then    'only mess if it is NOT the default value
                                        Select Case samRecord(6)
                                            Case "P", "D"
                                                'nothing to do, so just ignore it
                                            Case Else
                                                'nothing given, so just assign one
                                                If dCallPrice > 100.0# Then
                                                    samRecord(6) = "D"
                                                ElseIf dCallPrice < 100.0# Then
                                                    samRecord(6) = "P"
                                                End If

                                        End Select

                                    End If
                                End If
                            Catch
                                sError = sError & sMessage & CStr(iThru + 1) & " Call Price: " & sPiece(iThru + 1) & smFeed
                            End Try
                        End If
                    End If

                End If
            End If

            If sError = "" Then
                ' A negative purchased interest is stored first and then reported. Characters 7 to
                ' 10 of sWasDate supply the year in the message, so "12/31/2023" gives 2023.
                If bField45Active AndAlso UBound(sPiece) >= iField45Column Then
                    Try
                        If Trim(sPiece(iField45Column)) <> "" Then
                            Dim dPurchased As Double = CDbl(sPiece(iField45Column))
                            samRecord(45) = Format(dPurchased, "#,##0.00")
                            If dPurchased < 0.0# Then
                                sError = sError & "PurchasedInterest" & sWasDate.Substring(6, 4) & " can not be negative: " & sPiece(iField45Column) & smFeed
                            End If
                        End If
                    Catch
                        sError = sError & "Invalid PurchasedInterest: " & sPiece(iField45Column) & smFeed
                    End Try
                End If

                ' Sale proceeds need an accepted sale date, and they cannot be paired with a
                ' non-zero GainOnSale from field 36.
                If bField46Active Then
                    Try
                        If UBound(sPiece) >= iField46Column Then
                            Try
                                If Trim(sPiece(iField46Column)) <> "" Then
                                    Dim dSaleProceeds As Double = CDbl(sPiece(iField46Column))
                                    If sTempTimeSaleDate <> "" Then
                                        samRecord(46) = Format(dSaleProceeds, "#,##0.00")
                                        If (dSaleProceeds <> 0.0#) AndAlso (CDbl(samRecord(36)) <> 0.0#) Then
                                            sError = sError & "A SaleProceeds requires column GainOnSale to be blank." & smFeed
                                        End If
                                    Else
                                        sError = sError & "A SaleProceeds requires a Sale date " & smFeed
                                    End If
                                End If
                            Catch
                                sError = sError & "Invalid SaleProceeds: " & sPiece(iField46Column) & smFeed
                            End Try
                        End If
                    Catch
                    End Try
                End If

                ' Checked only while no error exists, unlike sale proceeds above. A negative cash
                ' interest is stored and then reported.
                If sError = "" AndAlso bField47Active Then
                    Try
                        If UBound(sPiece) >= iField47Column Then
                            Try
                                If Trim(sPiece(iField47Column)) <> "" Then
                                    Dim dCashBasis As Double = CDbl(sPiece(iField47Column))
                                    samRecord(47) = Format(dCashBasis, "#,##0.00")
                                    If dCashBasis < 0.0# Then
                                        sError = sError & "CashInterest" & sWasDate.Substring(6, 4) & " can not be negative: " & sPiece(iField47Column) & smFeed
                                    End If
                                End If
                            Catch
                                sError = sError & "Invalid CashInterest" & sWasDate.Substring(6, 4) & ": " & sPiece(iField47Column) & smFeed
                            End Try

                        End If
                    Catch
                    End Try
                End If
            End If

            ' These default par account names can be replaced by columns M and N below.
            sDebit = "ParDebit"
            sCredit = "ParCredit"

            If sError = "" Then
                ' For issue costs, column O holds a signed cost. A positive cost gives type "P",
                ' stores the cost in fields 5 and 8, and adds it to par for field 29. For example,
                ' 1,000,000 plus 20,000 gives 1,020,000.00, and field 28 becomes 102.00000. A
                ' negative cost gives type "D", with its absolute value in fields 4 and 8,
                ' subtracted from par. A zero cost leaves type "Z" and 100.00000.
                If bDoingIssueCosts = True Then 'iStartingColumn = 14 for issue costs
                    Dim dIssueCost As Double = 0.0#
                    If UBound(sPiece) > 13 Then
                        Try
                            If Trim(sPiece(14)) <> "" Then
                                dIssueCost = CDbl(Trim(sPiece(14)))
                            End If
                        Catch
                            dIssueCost = 0.0#
                            sError = sError & "Invalid Column O Issue Cost: " & sPiece(14) & smFeed
                        End Try
                    End If

                    samRecord(6) = "Z"
                    samRecord(4) = "0.00"   'premium
                    samRecord(5) = "0.00"   'discount
                    samRecord(8) = "0.00"   'OID
                    samRecord(27) = samRecord(2)
                    samRecord(28) = "100.00000"
                    samRecord(29) = samRecord(2)
                    If dIssueCost > 0.0# Then
                        samRecord(6) = "P"
                        samRecord(5) = Format(dIssueCost, "#,##0.00")
                        samRecord(29) = Format(CDbl(samRecord(2)) + dIssueCost, "#,##0.00")
                        samRecord(28) = samRecord(29)
                        samRecord(8) = Format(dIssueCost, "#,##0.00")

                    End If

                    If dIssueCost < 0.0# Then
                        samRecord(6) = "D"
                        dIssueCost = dIssueCost * -1.0#
                        samRecord(4) = Format(dIssueCost, "#,##0.00")
                        samRecord(29) = Format(CDbl(samRecord(2)) - dIssueCost, "#,##0.00")
                        samRecord(28) = samRecord(29)
                        samRecord(8) = Format(dIssueCost, "#,##0.00")
                    End If

                    samRecord(33) = samRecord(29)

                    If dIssueCost <> 0.0# Then
                        Try
                            ' Field 28 is first copied from field 29 as an amount and only here
                            ' turned into a percent of field 2. If that division fails, it falls
                            ' back to 100.00000.
                            samRecord(28) = Format((CDbl(samRecord(28)) / CDbl(samRecord(2))) * 100.0#, "#0.00000")
                        Catch
                            samRecord(28) = "100.00000"
                        End Try

                    End If

                End If

                ' Without yield, the effective rate is simply the note rate.
                If bUseYield = False Then
                    dEIR = dNoteRate
                    samRecord(16) = Format(dEIR, "#0.00000")
                End If

            End If

            If sError = "" Then
                ' The default accounts depend on RB6. With RB6 checked, a premium uses MyIncome
                ' and a discount uses MyExpense; unchecked, the two swap.
                If samRecord(6) = "P" Then
                    If RB6.Checked = True Then
                        samRecord(9) = "MyIncome"
                        samRecord(10) = "MyPremiums"
                    Else
                        samRecord(9) = "MyExpense"
                        samRecord(10) = "MyPremiums"
                    End If
                End If
                If samRecord(6) = "D" Then
                    If RB6.Checked = True Then
                        samRecord(9) = "MyExpense"
                        samRecord(10) = "MyDiscounts"
                    Else
                        samRecord(9) = "MyIncome"
                        samRecord(10) = "MyDiscounts"
                    End If
                End If

                Dim sAccrualStart As String = samRecord(3)
                Dim sAccrualCredit As String = "AccrualCredit"
                Dim sAccrualDebit As String = "AccrualDebit"

                ' In the standard layout, column H (index 7) and column I (index 8) replace the
                ' two account names. Columns K and L (indices 10 and 11) give the accrual credit
                ' and debit, and columns M and N (indices 12 and 13) give the par credit and
                ' debit. Unlike H and I, the K to N values are stored untrimmed.
                If Not ModDocVALREREL.bmVALREREL53IsActive Then

                    If UBound(sPiece) > 6 Then
                        If Trim(sPiece(7)) <> "" Then samRecord(9) = Trim(sPiece(7))
                    End If

                    If UBound(sPiece) > 7 Then
                        If Trim(sPiece(8)) <> "" Then samRecord(10) = Trim(sPiece(8))
                    End If

                    If bDoingIssueCosts = True Then 'iStartingColumn = 14 for issue costs
                        samRecord(9) = "MyCostsP&LAccount"
                        samRecord(10) = "MyCostsDeferralAccount"
                        If UBound(sPiece) > 14 Then
                            If Trim(sPiece(15)) <> "" Then samRecord(9) = Trim(sPiece(15))
                        End If
                        If UBound(sPiece) > 15 Then
                            If Trim(sPiece(16)) <> "" Then samRecord(10) = Trim(sPiece(16))
                        End If

                    End If

                    If UBound(sPiece) > 9 Then
                        If Trim(sPiece(10)) <> "" Then
                            sAccrualCredit = sPiece(10)
                        End If
                    End If
                    If UBound(sPiece) > 10 Then
                        If Trim(sPiece(11)) <> "" Then
                            sAccrualDebit = sPiece(11)
                        End If
                    End If
                    If UBound(sPiece) > 11 Then
                        If Trim(sPiece(12)) <> "" Then
                            sCredit = sPiece(12)
                        End If
                    End If

                    If UBound(sPiece) > 12 Then
                        If Trim(sPiece(13)) <> "" Then
                            sDebit = sPiece(13)
                        End If
                    End If

                    If Not ModDocVALREREL.bmVALREREL53IsActive Then 'colums H to Q are NOT being used
                        If UBound(sPiece) > 8 Then
                            ' Column J (index 9) can move the accrual start away from the begin
                            ' date. A bad date adds an error.
                            If Trim(sPiece(9)) <> "" Then
                                sAccrualStart = ModDataTestImportDate(sPiece(9))
                                If imError <> 0 Then
                                    Dim iError As Integer = imError
                                    imError = 0
                                    sError = sError & "Invalid AccrueFrom date: " & sPiece(9) & smFeed & "   " & modErrorMessage(iError) & smFeed
                                    imError = 0

                                End If
                            End If
                        End If

                    End If
                End If 'not ModDocVALREREL.bmVALREREL53IsActive

                Dim sNextTwoParameters As String = ""
                If sError = "" Then
                    ' Two ModFASBClients helpers, "P" then "R", read this row's extra rate-change
                    ' data from alPastedArray. Any non-blank text they return is an error. The
                    ' second runs only if the first returned nothing.
                    If ModFASBClients.bmCostBasisRateChangeOkay Then
                        sNextTwoParameters = ModFASBClients.modfunFASBChangesIntoBondArray("P", iActualRow, alPastedArray)
                        If Trim(sNextTwoParameters) <> "" Then
                            sError = sError & sNextTwoParameters
                        End If
                    End If
                End If

                If sError = "" AndAlso ModFASBClients.bmCostBasisRateChangeOkay Then
                    sNextTwoParameters = ""
                    sNextTwoParameters = ModFASBClients.modfunFASBChangesIntoBondArrayRates("R", iActualRow, alPastedArray)
                    If Trim(sNextTwoParameters) <> "" Then
                        sError = sError & sNextTwoParameters
                    End If
                End If

                If sError = "" Then

                    ' Five values are joined with smdot in a fixed order: accrual start, accrual
                    ' credit, accrual debit, par debit, par credit. Note that par debit comes
                    ' before par credit here, while accrual credit comes before accrual debit, so
                    ' readers of field 13 depend on this order.
                    samRecord(13) = sAccrualStart & smdot & sAccrualCredit & smdot & sAccrualDebit & smdot & sDebit & smdot & sCredit
                    samRecord(31) = sTempTimeSaleDate
                    Dim almPayments As ArrayList
                    ' Called only after fields 13 and 31 are set. Any message the helper leaves in
                    ' the shared cost-basis variable is moved into sError and cleared.
                    almPayments = ModFASBConvertibleBonds.modfunFASBConvertibleBondStraightLinePaymentStream(bUseYield, sCalcDate, sTempTimeSaleDate)
                    If Trim(ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage) <> "" Then
                        sError = sError & ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage
                        ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage = ""
                    End If

                    If sError = "" Then
                        Dim sSplit() As String
                        Try
                            dMyCouponInterest = 0.0#
                            ' On the first pass, coupon interest is piece 2 of the last payment
                            ' entry. On the second pass it is the sum of piece 2 over entries
                            ' whose month lies from sWasDate through sCalcDate. The loop stops at
                            ' the first entry past sCalcDate. A parse failure is swallowed,
                            ' keeping whatever total had been reached.
                            If almPayments.Count > 0 Then
                                sSplit = Split(almPayments(almPayments.Count - 1), cmChar, -1, CompareMethod.Text)
                                If bThisIsSecondPass = False Then
                                    dMyCouponInterest = CDbl(sSplit(2))
                                Else
                                    For i = 0 To almPayments.Count - 1
                                        sSplit = Split(almPayments(i), cmChar, -1, CompareMethod.Text)
                                        If modDateYYMM(sSplit(0)) >= modDateYYMM(sWasDate) Then
                                            If modDateYYMM(sSplit(0)) > modDateYYMM(sCalcDate) Then Exit For
                                            dMyCouponInterest += Convert.ToDouble(CDec(sSplit(2)))
                                        End If
                                    Next
                                End If
                            End If
                        Catch
                        End Try
                        Dim bMaturedThisIP As Boolean
                        bMaturedThisIP = False
                        ' The bond counts as matured once its maturity month, or else its call
                        ' month, is on or before the sCalcDate month. Otherwise a sale on or
                        ' before that month counts it as matured early. Either way "*" is added to
                        ' the stored ID, after the uniqueness check has already used the bare ID.
                        If modDateYYMM(samRecord(22)) <= modDateYYMM(sCalcDate) Then 'matured
                            bMaturedThisIP = True
                        End If
                        If bMaturedThisIP = False AndAlso samRecord(43) <> "" Then
                            If modDateYYMM(samRecord(43)) <= modDateYYMM(sCalcDate) Then 'matured
                                bMaturedThisIP = True
                            End If
                        End If
                        If bMaturedThisIP = True Then
                            iMatured += 1
                            samRecord(30) = samRecord(30) & "*"
                        Else
                            If sTempTimeSaleDate <> "" Then
                                If modDateYYMM(sTempTimeSaleDate) <= modDateYYMM(sCalcDate) Then 'matured
                                    iMaturedEarly += 1
                                    samRecord(30) = samRecord(30) & "*"
                                End If
                            End If
                        End If
                        ' For cost-basis accounting, a sale dated before 1 January of sWasDate's
                        ' year clears the gain. With sWasDate "12/31/2023", a sale in November
                        ' 2022 qualifies. When the gain column is active, this is also flagged and
                        ' counted.
                        If bmCostBasisAccounting = True AndAlso Trim(samRecord(31)) <> "" Then
                            Dim sJan1 As String = "01/01/" & sWasDate.Substring(6, 4)
                            Dim btest As Boolean = False
                            If Trim(samRecord(31)) <> "" Then
                                If modDateYYMM(samRecord(31)) < modDateYYMM(sJan1) Then
                                    btest = True
                                End If
                            End If
                            If btest = True Then
                                If CDbl(samRecord(36)) <> 0.0# Then
                                    If bField36GainOnSaleIsActive Then
                                        bField47CashBasisBondWasSoldinaPriorYear = True
                                        iField47CashBasisBondWasSoldinaPriorYear += 1
                                    End If
                                    samRecord(36) = "0.00"
                                End If
                            End If
                        End If
                        ' For bonds, alIDindex holds the record's position in almRecords; for
                        ' group and header rows it holds text.
                        almRecords.Add(modPack())
                        alIDindex.Add(CStr(almRecords.Count - 1))
                        bAddBond = True

                    End If
                End If

            End If
        Catch ex As Exception
            ' Any unexpected exception becomes an error message, so the row is reported rather
            ' than added.
            sError = sError & ex.ToString & smFeed
            bAddBond = False
        End Try

        If bRet Then
            qsubDoing(False, "")
        End If

        Dim sStepDate As String = samRecord(3) & "  -  " & samRecord(22)

        ' Errors are reported only for rows with a number. One sheet cites the row; several sheets
        ' cite column A's text, the sheet name and the row.
        If sError <> "" And idorow > 0 Then 'idorow is 0 for current row

            If alExcelFileNamesAndSheets.Count < 2 Then
                sRTB2 = sRTB2 & cmRed & cmBold & "ERROR for the bond on Row " & idorow & smFeed
            Else
                sRTB2 = sRTB2 & cmRed & cmBold & "ERROR for: " & sPiece(0) & smFeed
                If sRTB2 <> "" Then
                    sRTB2 = sRTB2 & "   Sheet: " & sWorksheetName & smFeed
                    sRTB2 = sRTB2 & "     Row: " & sWorksheetRow & smFeed
                End If
            End If
            ' If the failing row equals a "Copy from row" other than 1, the row is probably a
            ' header, so a hint is added. A non-numeric setting skips the hint.
            If Trim(TboxCopyRow.Text) <> "1" Then
                Try
                    iDummy = CInt(TboxCopyRow.Text)
                    If idorow = iDummy Then
                        sRTB2 = sRTB2 & "     NOTE: If the first copied row is a column header row, ""Copy from row"" (above) must be set to ""1"" in order for the system to treat as text." & smFeed
                    End If
                Catch
                End Try
            End If

            ' The row's messages follow its heading, the bond is withheld, and the import error
            ' count goes up by one.
            sRTB2 = sRTB2 & sError
            bAddBond = False
            iAmImportErrorCount += 1

        End If

        ' Cleared so the next row starts without this row's helper message.
        ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage = ""
        Return bAddBond

    End Function

End Class
