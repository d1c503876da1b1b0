' Checks one imported spreadsheet row and, when it passes, turns it into a packed amortization
' record. pfunIsSamRecordOkayForBonds splits the row on cmChar and skips comment rows and blank
' rows. A row whose first column starts with GROUP is a group footer: it stamps its label onto the
' records packed just before it. A data row is scaled by column E % Owned, pushed into the form's
' textboxes and given deferral fees for the selected fee set, then passes a chain of checks that
' append to a local error string, most of which run only while that string is empty. A surviving
' row is built in the shared samRecord array, packed into almRecords and indexed in alIDindex; a
' failing row adds a red marker and its errors to sRTB2.
Partial Public Class FormVALREREL84
    Inherits MasterForm
    ''' <summary>
    ''' Returns True only when the row was packed into almRecords. Comment rows, blank rows, short
    ''' rows and group rows return False without adding an error. idorow is the row number shown in
    ''' messages. iActualRow is passed to the rate-change and renewal helpers. sRow is the raw
    ''' cmChar-delimited row.
    ''' </summary>
    Private Function pfunIsSamRecordOkayForBonds(ByVal idorow As Integer, ByVal sRow As String, ByVal iActualRow As Integer) As Boolean

        ' For a master sheet only one of the two row numbers shifts by 7. An iActualRow of 0
        ' becomes 7 and idorow is unchanged; otherwise idorow grows by 7 (idorow 3 becomes 10) and
        ' iActualRow is unchanged.
        If bImportFileIsEltaLioMasterSheet Then
            If iActualRow = 0 Then
                iActualRow = 7
            Else
                idorow += 7
            End If
        End If

        Dim idoRowX As Integer
        ' idoRowX is the row number used in error markers. Once the row gets past the early exits
        ' it is replaced by the column K value or by -1.
        idoRowX = idorow
        Dim bResult As Boolean
        Dim bIsStopSymbolActive As Boolean = False
        Dim sError As String = ""

        ' Per-row resets of shared members, so a previous row's coupon interest, participant
        ' percentages, group flag, EIR message or worksheet name cannot leak into this row. New
        ' Double(5) gives six zeroed slots, indices 0 to 5.
        dMyCouponInterest = 0 'was iMyCouponInterest 8/31/14
        ModFASBClients.dEltaLioParticipantPercentages = New Double(5) {}
        bIAmAGroupRow = False
        ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage = ""
        sWorksheetName = ""
        sWorksheetRow = ""

        Dim das(2) As String '06/12/12

        Try
            'Group summary logic
            das = Split(sRow, cmChar, -1, CompareMethod.Text)
            ' Slot 41 holds a group label; it is cleared here and filled in later only by a group
            ' footer row.
            samRecord(41) = ""

            ' The key is column A, upper-cased. A leading "#" or "!" leaves the Try with no error,
            ' so the row is skipped silently and the function returns False.
            Dim sKey As String = UCase(modfunRemoveExcelCharacters(das(0)))
            If Len(sKey) > 0 AndAlso (sKey.Substring(0, 1) = "#" Or sKey.Substring(0, 1) = "!") Then
                Exit Try
            ElseIf Len(sKey) > 4 AndAlso sKey.Substring(0, 5) = "GROUP" Then
                bIAmAGroupRow = True


                ' An empty group returns at once, without resetting Group or the totals and before
                ' the resets at the end of the function.
                If Group(1) = 0 Then Return False
                Try
                    ' Totals are shown only when some of the group's rows were not excluded.
                    ' Group(1) = 5 with iExcludedRecordsCount = 5 shows nothing. A failure while
                    ' displaying is swallowed.
                    If Group(1) - iExcludedRecordsCount > 0 Then '10/21/2014 used to be iGroupRecordsCount
                        Try
                            psubDisplayGroupTotals(das(0), sRow) '06/22/2013 '02/20/2015 changed das(1) to das(0)
                        Catch ex As Exception
                            ex.ToString()
                        End Try
                    End If
                    ' The excluded count is per group, so it starts again at zero for the next
                    ' group.
                    iExcludedRecordsCount = 0 '05/28/2013

                    If Group(1) > 0 Then
                        If almRecords.Count >= Group(1) Then
                            ' Walks the last Group(1) packed records. With 10 records and Group(1)
                            ' = 3 it visits indices 7 to 9, unpacking each into samRecord, setting
                            ' slot 41 to the footer text and packing it back. This overwrites
                            ' samRecord, which is why the footer row returns False rather than
                            ' packing itself.
                            For iD As Integer = almRecords.Count - CInt(Group(1)) To almRecords.Count - 1
                                modUnpack(CStr(almRecords(iD)))
                                samRecord(41) = das(0) '02/20/2015 changed 1 to 0
                                almRecords(iD) = modPack()
                            Next
                        End If
                    End If

                    Dim y As Integer
                    ' Every Group slot and the running totals are zeroed, so the next group counts
                    ' from scratch.
                    For y = 0 To UBound(Group)
                        Group(y) = 0
                    Next y
                    psubZeroTheGroupTotals()

                    Return False
                Catch ex As Exception
                End Try
            End If

            ' A row with fewer than six fields (indices 0 to 4 only) is skipped with no error,
            ' because das(5) is needed below.
            If UBound(das) < 5 Then
                Exit Try
            End If

            ' A row made only of separators and spaces is skipped with no error.
            If Trim(sRow.Replace(cmChar, "")) = "" Then
                Exit Try 'Blank row, no reason to report
            End If

            Dim dGrossProceeds As Double = 0
            Try
                ' Proceeds and face value are read here, before % Owned scaling, so dGrossProceeds
                ' and dEltaLioIncomingFaceValueActual keep the full unscaled amounts. Text that
                ' won't parse leaves 0 or the prior value.
                dGrossProceeds = CDbl(das(5))
            Catch ex As Exception

            End Try

            'modifying dtIncomingFaceValue 12/07/12
            Try
                dEltaLioIncomingFaceValueActual = CDbl(das(1))
            Catch ex As Exception

            End Try
            ' Column K (index 10), when present and numeric, replaces the row number used in error
            ' markers. A missing, blank or non-numeric value gives -1, which switches the marker
            ' to show column A instead.
            If UBound(das) > 9 Then
                If Trim(das(10)) <> "" Then
                    Try
                        idoRowX = CInt(das(10))
                    Catch ex As Exception
                        idoRowX = -1
                    End Try
                Else
                    idoRowX = -1
                End If
            Else
                idoRowX = -1
            End If

            dEltaLioParticipation = 0
            Try
                If UBound(das) > 3 Then
                    If Trim(das(4)) <> "" Then
                        ' The % sign is stripped and the text is converted implicitly to Double.
                        ' Non-numeric text throws to the outer Catch, which reports "Invalid
                        ' Column E". Values outside 0 to 100 are rejected.
                        dEltaLioParticipation = das(4).Replace("%", "")
                        If dEltaLioParticipation > 100 Or dEltaLioParticipation < 0 Then
                            sError += "Column E % Owned must range from 0 to 100: " & das(4) & smFeed
                        Else
                            If dEltaLioParticipation <> 0 Then
                                ' A nonzero percentage becomes a fraction, and face (das(1)) and
                                ' proceeds (das(5)) are rewritten scaled. For example, 25% with
                                ' face 100,000 and proceeds 99,000 gives das(1) = "25,000.00" and
                                ' das(5) = "24,750.00". A value of 0 leaves both unscaled.
                                dEltaLioParticipation = dEltaLioParticipation / 100
                                Try
                                    das(1) = Format(CDbl(das(1)) * dEltaLioParticipation, "#,##0.00")
                                    das(5) = Format(CDbl(das(5)) * dEltaLioParticipation, "#,##0.00")
                                Catch ex As Exception
                                    sError += "Column E % Owned = " & das(4) & " but invalid Face Value or Proceeds." & smFeed
                                End Try
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                sError += "Invalid Column E % Owned: " & das(4) & smFeed
            End Try

            'Page 2 sheet header
            If bmOkayToImportMultipleWorksheets Then
                ' With several sheets, the last field of the row carries "EFN/index/row". The
                ' index selects an entry of alExcelFileNamesAndSheets whose second cmChar field is
                ' the sheet name. Any parse failure leaves the sheet name and row empty.
                If alExcelFileNamesAndSheets.Count > 1 Then
                    Try
                        Dim xk As Integer = UBound(das) '06/07/2015
                        If xk > 1 Then 'the EFN items are stored before xls file size
                            Dim sEFN() As String = Split(das(xk), "/", -1, CompareMethod.Text) 'EFN/idorow/sheetnumber
                            If sEFN(0) = "EFN" Then
                                xk = CInt(sEFN(1))
                                Dim iEfnRow As Integer = CInt(sEFN(2))
                                sWorksheetRow = sEFN(2) '06/07/2015 was idorow
                                sEFN = Split(CStr(alExcelFileNamesAndSheets(xk)), cmChar, -1, CompareMethod.Text)
                                'longdatasheetnumber, in alexcelfiles&sheets, is here at idata(0), file name at 1
                                sWorksheetName = sEFN(1)
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                Else
                    ' With a single sheet entry, the stored sheet name and the possibly shifted
                    ' idorow, formatted with thousands separators, are used instead.
                    sWorksheetName = sSingleWorksheetName
                    sWorksheetRow = Format(idorow, "#,##0")
                End If
            End If

            ' These day-count and frequency values are overwritten below. A row of exactly six
            ' fields ends with slot 21 = "366" and slot 20 = "2"; a longer row gets "360" and
            ' "12".
            samRecord(21) = "360"
            samRecord(20) = "2"
            ' Slot 30 is the record ID: column A without Excel characters, or "Row n" when column
            ' A is blank. The uniqueness check and the maturity star below work on this value.
            If Trim(das(0)) = "" Then
                samRecord(30) = "Row " & idorow
            Else
                samRecord(30) = modfunRemoveExcelCharacters(das(0))
            End If


            Try
                ' A blank column C, or a row where reading it fails, returns False with no error
                ' text and no error count, and it also skips the resets at the end of the
                ' function.
                If Trim(das(2)) = "" Then
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
            '
            'Create the sDAM() record for Amortization Engine 1 & 2
            samRecord(1) = "0.00000" '08/12/14 was "0.00" CrpYld/EIR(0.0000)
            ' The engine record's slots are text. These defaults are later overwritten in several
            ' places, among them slots 9, 10, 13, 24, 31, 48, 49, 51, 52 and 70.
            samRecord(2) = "0.00" 'Face
            samRecord(6) = "Z"
            samRecord(16) = "0.00000" 'Undamortized principal
            samRecord(15) = "0.00000" 'Undamortized premium/discount
            samRecord(21) = "366"

            samRecord(4) = "0.00" 'PriceAtPurchase?
            samRecord(5) = "0.00" 'Accrued Interest
            samRecord(9) = "None" 'Fee PL
            samRecord(10) = "None" 'Fee Offset
            samRecord(13) = "" '08/29/14 was "0.00000000000000" 'History
            samRecord(24) = "0.00" 'Interest received for year
            samRecord(25) = "0.00"
            samRecord(26) = "0.00"
            samRecord(27) = "0.00" 'Interest to be earned each year
            samRecord(28) = "0.00"
            samRecord(29) = "0.00" 'Undamortized discount
            samRecord(31) = "" 'MaturityDate
            samRecord(32) = sImportHeader '05/16/2013 'Description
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
            samRecord(48) = ""
            samRecord(49) = "0.00000"
            samRecord(50) = ""
            samRecord(51) = "" '08/27/13 was Mature Date dam51 = Max amortize data to date
            samRecord(52) = "" 'Call Date
            samRecord(57) = "0"
            samRecord(58) = "0"
            samRecord(70) = ""

            'Add the beginning data
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPrincipal, Trim(das(1))) '09/23/14 was grid(1) 
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxTerm, das(2)) '09/23/14 was grid(2)
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxIncome, das(3)) '09/23/14 was grid(3)
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxRate, Trim(das(4).Replace("%", "")))
            ' Outside VALREREL82, the rate from column E is discarded and the cost basis rate is forced
            ' to zero.
            If bmVALREREL80isVALREREL82 = False Then
                'please make sure cost basis rate is 0% for EltaLio retail accounts without % participation.
                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxRate, "0.00000")
            End If
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Trim(das(5).Replace("%", "")))

            Try
                ' Proceeds are read back from the textbox; text that won't parse gives 0, and this
                ' value feeds fee set 0.
                dTrackOriginalAndNewProceeds = CDbl(TboxPayment.Text)
            Catch ex As Exception
                dTrackOriginalAndNewProceeds = 0
            End Try
            'check for fee columns 06/12/12
            Try
                Dim dNewFaceValue As Double = 0
                Try '08/20/14
                    ' Face value comes from the textbox. If it won't parse it stays 0, which in
                    ' fee set 0 yields the "Invalid Column B Face Value" error.
                    dNewFaceValue = CDbl(TboxPrincipal.Text)
                Catch ex As Exception ' removed "x" 07/31/14 
                End Try
                iIndividualFeeOnSchedule = imVALREREL10ImportMultipleFeesColumnNumber
                ' Each diamond mark in the key, counted from its first occurrence, moves the fee
                ' set up by one. One mark selects set 0, three consecutive marks select set 2.
                ' This changes the member imVALREREL10ImportMultipleFeesColumnNumber, which is set back
                ' to 5 at the end of the function.
                If bmVALREREL10CreateMultipleRecordsForMultipleFees AndAlso bJustTestingIfMultipleFeesAreGood = False AndAlso InStr(sKey, smdiamond) > 0 Then
                    Dim iHit As Integer = 0, il As Integer = 0
                    ' InStr is 1-based, so subtracting 1 gives the Substring index of the first
                    ' mark. Counting stops at the first character that isn't a mark.
                    For il = InStr(sKey, smdiamond) - 1 To Len(sKey) - 1
                        If sKey.Substring(il, 1) <> smdiamond Then Exit For
                        iHit += 1
                    Next il
                    If iHit > 0 Then
                        imVALREREL10ImportMultipleFeesColumnNumber = iHit - 1
                        iIndividualFeeOnSchedule = imVALREREL10ImportMultipleFeesColumnNumber
                    End If
                End If


                ' The P/D letter string is rebuilt per row. In test mode fee set 1 assigns it and
                ' sets 2 to 4 append to it, one letter per set whose columns are present.
                smVALREREL80AdditionalFeesPD = ""
                '
                Dim ij As Integer = 0
                Dim iFirstFee As Integer = imVALREREL10ImportMultipleFeesColumnNumber
                Dim iLastFee As Integer = imVALREREL10ImportMultipleFeesColumnNumber
                ' In test mode every set 0 to 4 is evaluated. Otherwise only the selected set
                ' runs, which is 5 by default and is handled together with 0.
                If bJustTestingIfMultipleFeesAreGood Then
                    iFirstFee = 0
                    iLastFee = 4
                End If
                For ij = iFirstFee To iLastFee

                    Select Case ij
                        ' Set 0/5 fee is face minus proceeds: face 100,000 and proceeds 99,000
                        ' give 1,000. A negative result means proceeds exceed face, which is an
                        ' error outside VALREREL82 mode.
                        Case 0, 5
                            'OriginationFees = dNewFaceValue - dNewProceeds
                            dTrackOriginalAndNewDeferralFees = dNewFaceValue - dTrackOriginalAndNewProceeds '09/10/14 was dTrackOriginalAndNewProceeds - dNewFaceValue
                            'So, if FV were 100,000.00 and proceeds were 99,000.00, then origination fees would be 100,000.00 minus 99,000 = 1,000 *-1 = (1,000.00)
                            If dTrackOriginalAndNewDeferralFees < 0 Then '09/10/14 was if dOriginationFees > 0
                                If bmVALREREL80isVALREREL82 = False Then
                                    If dNewFaceValue <= 0 Then
                                        sError += "Invalid Column B Face Value: " & das(1) & smFeed
                                    Else
                                        sError += "Invalid Column F Proceeds: " & das(5) & " exceeds Column B Face Value: " & das(1) & smFeed
                                    End If
                                Else
                                    ' In VALREREL82 mode a negative fee is flipped instead of
                                    ' rejected: face 99,000 and proceeds 100,000 give -1,000,
                                    ' stored as 1,000.
                                    dTrackOriginalAndNewDeferralFees = -1 * dTrackOriginalAndNewDeferralFees '09/10/14 was dOriginationFees
                                End If
                            End If

                        ' Set 1 needs at least 17 fields and reads column P (index 15) as the fee
                        ' and column Q (index 16) as other proceeds increases. Blank cells count
                        ' as 0, and negatives or bad text add errors.
                        Case 1
                            If UBound(das) >= 16 Then '03/24/2016 changed from 13 to 16
                                Dim dNewAccretionFees As Double = 0
                                Dim dOtherNewProceedsIncreases As Double = 0 '06/21/12
                                '03/24/2016 changed column to P
                                Try
                                    If Trim(das(15)) <> "" Then '03/24/2016 changed from 12 to 15
                                        dNewAccretionFees = CDbl(Trim(das(15)))
                                    End If
                                Catch ex As Exception
                                    sError += "Invalid Column P: " & das(15) & smFeed '03/24/2016 changed from 13 to 15
                                End Try
                                '03/24/2016 changed column to Q
                                Try
                                    If Trim(das(16)) <> "" Then '03/24/2016 changed from 13 to 16
                                        dOtherNewProceedsIncreases = CDbl(Trim(das(16))) '03/24/2016 changed from 13 to 16
                                    End If
                                Catch ex As Exception
                                    sError += "Invalid Column Q: " & das(16) & smFeed '03/24/2016 changed from 13 to 16
                                End Try
                                If dNewAccretionFees < 0 Then
                                    sError += "Invalid Column P: " & das(15) & " can not be negative." & smFeed '03/24/2016 changed from 12 to 15
                                End If
                                If dOtherNewProceedsIncreases < 0 Then
                                    sError += "Invalid Column Q: " & das(16) & " can not be negative." & smFeed
                                End If
                                ' Payment becomes face plus increases minus fee. Face 100,000, P
                                ' 2,000 and Q 500 give "98,500.00".
                                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Format(dNewFaceValue + dOtherNewProceedsIncreases - dNewAccretionFees, "#,##0.00"))
                                If bJustTestingIfMultipleFeesAreGood Then
                                    Dim sXXX As String = "Z"
                                    ' The letter is D when the fee is larger, P when the increases
                                    ' are larger, and Z when they are equal.
                                    If dNewAccretionFees > dOtherNewProceedsIncreases Then sXXX = "D"
                                    If dOtherNewProceedsIncreases > dNewAccretionFees Then sXXX = "P"
                                    smVALREREL80AdditionalFeesPD = sXXX
                                End If

                                ' The deferral fee is the absolute difference: P 2,000 and Q 500
                                ' give 1,500. Each case overwrites this field, so in test mode the
                                ' last set that runs decides it.
                                dTrackOriginalAndNewDeferralFees = (dNewAccretionFees - dOtherNewProceedsIncreases) '06/19/13 was (dOtherNewProceedsIncreases - dNewAccretionFees)
                                If dTrackOriginalAndNewDeferralFees < 0 Then
                                    dTrackOriginalAndNewDeferralFees = -1 * dTrackOriginalAndNewDeferralFees
                                End If

                            End If
                        ' Set 2 uses columns T and U (indices 19 and 20) and needs at least 21
                        ' fields; its arithmetic matches set 1.
                        Case 2
                            '*******This section is for Bullet transactions only *********

                            If UBound(das) >= 20 Then
                                Dim dNewAccretionFees As Double = 0
                                Dim dOtherNewProceedsIncreases As Double = 0 '06/21/12
                                Try
                                    If Trim(das(19)) <> "" Then
                                        dNewAccretionFees = CDbl(Trim(das(19)))
                                    End If
                                Catch ex As Exception
                                    sError += "Invalid Column T: " & das(19) & smFeed
                                End Try
                                Try
                                    If Trim(das(20)) <> "" Then
                                        dOtherNewProceedsIncreases = CDbl(Trim(das(20)))
                                        ' Only the column U increase is scaled by % Owned, and it
                                        ' is rounded through a formatted string: 1,000 at 25%
                                        ' becomes 250.
                                        If dOtherNewProceedsIncreases <> 0 AndAlso dEltaLioParticipation <> 0 Then
                                            dOtherNewProceedsIncreases = Format(dOtherNewProceedsIncreases * dEltaLioParticipation, "#,##0.00")
                                        End If

                                    End If
                                Catch ex As Exception
                                    sError += "Invalid Column U: " & das(20) & smFeed
                                End Try
                                If dNewAccretionFees < 0 Then
                                    sError += "Invalid Column T: " & das(19) & " can not be negative." & smFeed
                                End If
                                If dOtherNewProceedsIncreases < 0 Then
                                    sError += "Invalid Column U: " & das(20) & " can not be negative." & smFeed
                                End If
                                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Format(dNewFaceValue + dOtherNewProceedsIncreases - dNewAccretionFees, "#,##0.00"))
                                If bJustTestingIfMultipleFeesAreGood Then
                                    Dim sXXX As String = "Z"
                                    If dNewAccretionFees > dOtherNewProceedsIncreases Then sXXX = "D"
                                    If dOtherNewProceedsIncreases > dNewAccretionFees Then sXXX = "P"
                                    smVALREREL80AdditionalFeesPD += sXXX
                                End If

                                dTrackOriginalAndNewDeferralFees = (dNewAccretionFees - dOtherNewProceedsIncreases) '06/19/13 was (dOtherNewProceedsIncreases - dNewAccretionFees)
                                If dTrackOriginalAndNewDeferralFees < 0 Then
                                    dTrackOriginalAndNewDeferralFees = -1 * dTrackOriginalAndNewDeferralFees
                                End If
                            End If

                        ' Set 3 uses columns X and Y (indices 23 and 24), needs at least 25
                        ' fields, and follows the set 1 arithmetic without scaling.
                        Case 3
                            If UBound(das) >= 24 Then
                                '*********Bullet and Straight Line both**********
                                Dim dNewAccretionFees As Double = 0
                                Dim dOtherNewProceedsIncreases As Double = 0 '06/21/12
                                Try
                                    If Trim(das(23)) <> "" Then
                                        dNewAccretionFees = CDbl(Trim(das(23)))
                                    End If
                                Catch ex As Exception
                                    sError += "Invalid Column X: " & das(23) & smFeed
                                End Try
                                Try
                                    If Trim(das(24)) <> "" Then
                                        dOtherNewProceedsIncreases = CDbl(Trim(das(24)))
                                    End If
                                Catch ex As Exception
                                    sError += "Invalid Column Y: " & das(24) & smFeed
                                End Try
                                If dNewAccretionFees < 0 Then
                                    sError += "Invalid Column X: " & das(23) & " can not be negative." & smFeed
                                End If
                                If dOtherNewProceedsIncreases < 0 Then
                                    sError += "Invalid Column Y: " & das(24) & " can not be negative." & smFeed
                                End If
                                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Format(dNewFaceValue + dOtherNewProceedsIncreases - dNewAccretionFees, "#,##0.00"))
                                If bJustTestingIfMultipleFeesAreGood Then
                                    Dim sXXX As String = "Z"
                                    If dNewAccretionFees > dOtherNewProceedsIncreases Then sXXX = "D"
                                    If dOtherNewProceedsIncreases > dNewAccretionFees Then sXXX = "P"
                                    smVALREREL80AdditionalFeesPD += sXXX
                                End If

                                dTrackOriginalAndNewDeferralFees = (dNewAccretionFees - dOtherNewProceedsIncreases) '06/19/13 was dOtherNewProceedsIncreases - dNewAccretionFees
                                If dTrackOriginalAndNewDeferralFees < 0 Then
                                    dTrackOriginalAndNewDeferralFees = -1 * dTrackOriginalAndNewDeferralFees
                                End If
                            End If
                        ' Set 4 uses columns AB and AC (indices 27 and 28), needs at least 29
                        ' fields, and follows the set 1 arithmetic.
                        Case 4
                            'EltaLio master sheet has one more column for fees
                            If UBound(das) >= 28 Then
                                '*********Bullet and Straight Line both**********
                                Dim dNewAccretionFees As Double = 0
                                Dim dOtherNewProceedsIncreases As Double = 0 '06/21/12
                                Try
                                    If Trim(das(27)) <> "" Then
                                        dNewAccretionFees = CDbl(Trim(das(27)))
                                    End If
                                Catch ex As Exception
                                    sError += "Invalid Column AB: " & das(27) & smFeed
                                End Try
                                Try
                                    If Trim(das(28)) <> "" Then
                                        dOtherNewProceedsIncreases = CDbl(Trim(das(28)))
                                    End If
                                Catch ex As Exception
                                    sError += "Invalid Column AC: " & das(28) & smFeed
                                End Try
                                If dNewAccretionFees < 0 Then
                                    sError += "Invalid Column AB: " & das(27) & " can not be negative." & smFeed
                                End If
                                If dOtherNewProceedsIncreases < 0 Then
                                    sError += "Invalid Column AC: " & das(28) & " can not be negative." & smFeed
                                End If
                                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Format(dNewFaceValue + dOtherNewProceedsIncreases - dNewAccretionFees, "#,##0.00"))
                                If bJustTestingIfMultipleFeesAreGood Then
                                    Dim sXXX As String = "Z"
                                    If dNewAccretionFees > dOtherNewProceedsIncreases Then sXXX = "D"
                                    If dOtherNewProceedsIncreases > dNewAccretionFees Then sXXX = "P"
                                    smVALREREL80AdditionalFeesPD += sXXX
                                End If

                                dTrackOriginalAndNewDeferralFees = (dNewAccretionFees - dOtherNewProceedsIncreases) '06/19/13 was dOtherNewProceedsIncreases - dNewAccretionFees
                                If dTrackOriginalAndNewDeferralFees < 0 Then
                                    dTrackOriginalAndNewDeferralFees = -1 * dTrackOriginalAndNewDeferralFees
                                End If
                            End If
                        Case Else
                            ' Any other set number does nothing.
                            Continue For
                    End Select
                Next ij

            Catch ex As Exception
                ' An unexpected exception anywhere in the fee block reports one general message
                ' rather than a column-specific one.
                sError += "Invalid fees or problem in columns P thru AE" & smFeed
            End Try
            '
            Dim iRTB2 As Integer = UBound(das)
            ' Any row with more than six fields takes the 360-day basis and frequency 12 instead
            ' of the 366/2 defaults.
            If UBound(das) > 5 Then
                samRecord(21) = "360"
                samRecord(20) = "12"
            End If
            '
            If sError = "" Then
                ' The textbox checks run only when the earlier steps found nothing; their returned
                ' text becomes the error string.
                sError = pfuntesttextboxes()
            End If

            '************** 05/21/2013 introduced Dictionary
            Dim imIndexPosition As Integer = -1
            ' The ID is added to alIDNumbers whenever it is new, even if this row fails later, so
            ' a rejected row still reserves its ID. The match is exact, and a second row with the
            ' same ID is rejected.
            If alIDNumbers.Count > 0 Then imIndexPosition = alIDNumbers.IndexOf(samRecord(30))
            If imIndexPosition < 0 Then
                alIDNumbers.Add(samRecord(30))
            Else
                sError += "Column A ID/Description must be unique for each record." & smFeed
                sError += "    If records are related, append " & Chr(34) & "-A" & Chr(34) & " or " & Chr(34) & "-2" & Chr(34) & " to the second (bearing in mind totals may be inflated)." & smFeed
            End If

            'Primary feedback for the user is found in this section.  When a record has a problem it is rejected in this section.
            '
            'CHECK ALL RECORDS FOR ERRORS
            Dim sError1 As String = "Invalid column "
            ' sD holds the sale/early payoff date once validated, and is empty when absent or
            ' rejected.
            Dim sD As String = ""
            Dim sR As String
            Dim sT As String = ""
            Dim sC As String = ""

            ' The slot 1 yield text is captured here and written to slot 49 just before packing.
            sR = samRecord(1)

            If sError = "" Then
                Dim iFt As Integer

                iFt = 13
                ' With at least 14 fields, column J goes to slot 48 and indices 9 to 13 are
                ' blanked. The accrue-from, accrual credit and accrual debit reads below then see
                ' blanks and keep their defaults. Column K was already read for the row number
                ' above.
                If UBound(das) >= iFt Then samRecord(48) = Trim(das(9)) : das(9) = "" : das(10) = "" : das(11) = "" : das(12) = "" : das(13) = ""
                If UBound(das) > iFt Then
                    Try
                        ' Column O (index 14) is the sale/early payoff date. Its errors name
                        ' "column 14", built from iFt + 1. A bad date or a year before the begin
                        ' date in slot 3 clears sD.
                        If Trim(das(iFt + 1)) <> "" Then
                            sD = ModDataTestImportDate(Trim(das(iFt + 1)))
                            'imError will be zero if there is no error
                            If imError Then
                                Dim idError As Integer = imError
                                imError = 0
                                sError += sError1 & CStr(iFt + 1) & " Sale/Early Payoff date: " & das(iFt + 1) & smFeed & "   " & modErrorMessage(idError) & smFeed
                                imError = 0
                                sD = ""
                            ElseIf modDateYYYY(sD) < modDateYYYY(samRecord(3)) Then
                                sError += sError1 & CStr(iFt + 1) & " Sale/Early Payoff date: " & ShowAnyDate(sD) & " must be later than Begin Date: " & ShowAnyDate(samRecord(3)) & smFeed
                                imError = 0
                                sD = ""
                            End If
                        End If
                    Catch ex As Exception
                        sD = ""
                    End Try

                End If
            End If

            If sError = "" Then
                If sC <> "" Then
                    samRecord(1) = sT
                    ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxRate, samRecord(1))
                    dnoterate = CDbl(TboxRate.Text)
                    samRecord(40) = samRecord(1)

                End If

                If Not bUseYield Then
                    ' The effective rate is computed only when yield is not in use. A result of
                    ' -9999 or lower signals failure. Any message left in the shared EIR field is
                    ' moved into the row's errors and the field is cleared.
                    dEIR = pfunModVALREREL84CalculateARate(samRecord(3), samRecord(22), CDbl(samRecord(2)), CDbl(samRecord(29)), True, 0)

                    If dEIR <= -9999 Then
                        sError += "Effective interest rate could not be calculated using" & smFeed
                        sError += "Begin: " & samRecord(3) & "    Mature: " & samRecord(22) & "   Face Value: " & samRecord(2) & "   Fee: " & Format(dTrackOriginalAndNewDeferralFees, "#,##0.00") & smFeed
                    End If
                    If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                        sError += smRecalculatingCostBasisEIRerrormessage
                        smRecalculatingCostBasisEIRerrormessage = ""
                    End If
                End If

                If sError = "" Then
                    ' GL accounts depend on the fee set. Set 0/5 gets fixed labels. Sets 1 to 4
                    ' read the two columns after their fee pair (R/S, V/W, Z/AA, AD/AE) and fall
                    ' back to smVALREREL10GeneralLedgerColumnHeaderNames entries 3/4, 5/6, 7/8 and
                    ' 9/10 when those columns are blank or missing.
                    Select Case imVALREREL10ImportMultipleFeesColumnNumber
                        Case 0, 5
                            samRecord(9) = "Fee P&L GL" '06/12/12
                            samRecord(10) = "Fee Offset GL" '06/12/12
                        Case 1
                            If UBound(das) >= 18 Then
                                samRecord(9) = Trim(das(17)) 'Fee PL
                                samRecord(10) = Trim(das(18)) 'OffsetGL
                                If samRecord(9) = "" Then samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(3) 'was "Accretion Offset GL"
                                If samRecord(10) = "" Then samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(4) 'was "INTEREST Offset GL"
                            Else
                                samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(3) 'was "Accretion Offset GL"
                                samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(4) 'was "INTEREST Offset GL"
                            End If
                        Case 2
                            If UBound(das) >= 22 Then
                                samRecord(9) = Trim(das(21)) 'Fee PL
                                samRecord(10) = Trim(das(22)) 'OffsetGL
                                If samRecord(9) = "" Then samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(5) 'was "Accretion PL GL" 
                                If samRecord(10) = "" Then samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(6) 'was "Accretion Offset GL"
                            Else
                                samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(5) 'was "Accretion PL GL" 
                                samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(6) 'was "Accretion Offset GL"
                            End If
                        Case 3
                            If UBound(das) >= 26 Then
                                samRecord(9) = Trim(das(25)) 'Fee PL
                                samRecord(10) = Trim(das(26)) 'OffsetGL
                                If samRecord(9) = "" Then samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(7) '"Accretion PL GL"
                                If samRecord(10) = "" Then samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(8) '"Accretion Offset GL"
                            Else
                                samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(7) '"Accretion PL GL"
                                samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(8) '"Accretion Offset GL"
                            End If
                        Case 4
                            If UBound(das) >= 30 Then
                                samRecord(9) = Trim(das(29)) 'Fee PL
                                samRecord(10) = Trim(das(30)) 'OffsetGL
                                If samRecord(9) = "" Then samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(9) '"Accretion PL GL"
                                If samRecord(10) = "" Then samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(10) '"Accretion Offset GL"
                            Else
                                samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(9) '"Accretion PL GL"
                                samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(10) '"Accretion Offset GL"
                            End If

                    End Select




                End If

                Dim sComponentsd As String = samRecord(3)
                Dim sComponent1 As String = "AccrualCredit"
                Dim sComponent2 As String = "AccrualDebit"
                Dim sComponent3 As String, sComponent4 As String
                '
                If bmVALREREL53IsActive = False Then
                    If imVALREREL10ImportMultipleFeesColumnNumber = 0 Or imVALREREL10ImportMultipleFeesColumnNumber = 5 Then
                        If UBound(das) > 6 Then
                            If Trim(das(7)) <> "" Then samRecord(9) = Trim(das(7)) 'Fee PL
                        End If
                        If UBound(das) > 7 Then
                            If Trim(das(8)) <> "" Then samRecord(10) = Trim(das(8)) 'OffsetGL
                        End If
                    End If

                    ' Columns K and L replace the default accrual credit and debit names when
                    ' present and non-blank.
                    If UBound(das) > 9 Then If Trim(das(10)) <> "" Then sComponent1 = das(10) 'accrual credit
                    If UBound(das) > 10 Then If Trim(das(11)) <> "" Then sComponent2 = das(11) 'accrual debit
                    If bmVALREREL53IsActive = False Then 'VALREREL-53 Schedules
                        If UBound(das) > 8 Then 'begin accrual
                            If Trim(das(9)) <> "" Then
                                ' Column J sets the begin-accrual date; a bad date adds an error
                                ' and keeps the returned value.
                                sComponentsd = ModDataTestImportDate(das(9))
                                If imError Then
                                    Dim idError As Integer = imError
                                    imError = 0 'reset
                                    sError += "Invalid AccrueFrom date: " & das(9) & smFeed & "   " & modErrorMessage(idError) & smFeed
                                    imError = 0
                                End If
                            End If
                        End If
                    End If
                End If

                '12/25/13 moved mid rate code to here to alleviate problem with already accumulated interest using actual rate instead of cost basis rate
                Dim sMidRows As String = ""
                If sError = "" AndAlso bmVALREREL80isVALREREL82 AndAlso bmCostBasisRateChangeOkay Then 'Test if funds are available before purchasing
                    ' In VALREREL82 mode with rate changes allowed, the "P" pass runs first and
                    ' the "R" pass runs only if the first returned no error text.
                    sMidRows = modfunFASBChangesIntoBondArray("P", iActualRow, alPastedArray)
                    If Trim(sMidRows) <> "" Then
                        sError += sMidRows
                    End If
                End If

                'update grid with rate change info
                If sError = "" AndAlso bmVALREREL80isVALREREL82 AndAlso bmCostBasisRateChangeOkay Then
                    sMidRows = ""
                    sMidRows = modfunFASBChangesIntoBondArrayRates("R", iActualRow, alPastedArray)
                    If Trim(sMidRows) <> "" Then
                        sError += sMidRows
                    End If
                End If
                ' Slots 51 and 52 both take the maturity date from slot 22. The sale-date and
                ' maturity checks below compare against slot 51.
                samRecord(51) = samRecord(22) '08/31/13 put back to samRecord(22)
                samRecord(52) = samRecord(22)

                ' For the client code tested here outside VALREREL82 mode, this runs only when not
                ' creating multiple fee records, or when fee set 0 is selected. Columns up to X
                ' (index 23) must exist.
                If bmVALREREL80isVALREREL82 = False AndAlso sFASBClientCode = "ELTALIO" Then
                    If Not bmVALREREL10CreateMultipleRecordsForMultipleFees Or (bmVALREREL10CreateMultipleRecordsForMultipleFees And imVALREREL10ImportMultipleFeesColumnNumber = 0) Then
                        If UBound(das) < 23 Then '03/25/2016 changed 22 to 23
                            sError += "Insufficient number of columns were imported for column T Commissions and column X Management Fee" & smFeed
                        End If

                        If sError = "" Then
                            Dim sManagementFee As String = ""

                            Dim dManagementFee As Double = 0
                            Dim dThisCommIncome As Double = 0, dThisCommExpense As Double = 0, dNetCommissionExpense As Double = 0

                            Try
                                If Trim(das(23)) <> "" Then
                                    sManagementFee = das(23)
                                    ' A negative management fee is rejected. A blank fee stays an
                                    ' empty string in the simulation record and 0 in the investor
                                    ' call.
                                    If CDbl(sManagementFee) < 0 Then
                                        sError += "Management Fee in column X must be a positive number: " & das(23) & smFeed
                                    Else
                                        dManagementFee = CDbl(sManagementFee)
                                    End If
                                Else
                                    sManagementFee = ""
                                End If
                            Catch ex As Exception
                                sError += "Invalid Management Fee in column X or column not imported." & smFeed
                            End Try
                            dThisCommIncome = 0 : dThisCommExpense = 0 : dNetCommissionExpense = 0
                            Try
                                If Trim(das(19)) <> "" Then
                                    dThisCommIncome = CDbl(das(19))
                                    If dThisCommIncome < 0 Then sError += "Commission income in column T must be a positive number: " & das(19) & smFeed
                                End If
                                If Trim(das(20)) <> "" Then
                                    dThisCommExpense = CDbl(das(20))
                                    If dThisCommExpense < 0 Then sError += "Commission expense in column U must be a positive number: " & das(20) & smFeed
                                End If
                                ' Net commission is expense minus income: T 300 and U 1,000 give
                                ' 700. Only the copy for the simulation record is scaled, so at
                                ' 25% it becomes 175 while the investor call gets 700.
                                dThisCommExpense = dThisCommExpense - dThisCommIncome  'negative number will look funny, but ok.
                                dNetCommissionExpense = dThisCommExpense

                                If dEltaLioParticipation <> 0 AndAlso dThisCommExpense <> 0 Then
                                    dThisCommExpense = Format(dThisCommExpense * dEltaLioParticipation, "#,##0.00")
                                End If
                            Catch ex As Exception
                                sError += "Invalid Commission in column T or U: " & das(19) & " " & das(20) & smFeed
                            End Try


                            If sError = "" Then
                                ' A zero participation is written as 1, shown as 100.00, so
                                ' unscaled rows read as fully owned.
                                Dim dEltaLioParticipationLocal As Double = dEltaLioParticipation : If dEltaLioParticipationLocal = 0 Then dEltaLioParticipationLocal = 1
                                Dim sSimData As String = samRecord(30)

                                sSimData += cmChar & samRecord(3) 'start date
                                sSimData += cmChar & samRecord(22) 'mature date
                                sSimData += cmChar & samRecord(27)
                                sSimData += cmChar & Format(dThisCommExpense, "#,##0.00")
                                sSimData += cmChar & sManagementFee
                                sSimData += cmChar & samRecord(2)
                                sSimData += cmChar & sD
                                sSimData += cmChar & "0"
                                sSimData += cmChar & Format(dEltaLioParticipationLocal, "#,##0.0000")
                                sSimData += cmChar & Format(dGrossProceeds, "#,##0.00")
                                sSimData += cmChar & samRecord(30)
                                sSimData += cmChar & Format(dEltaLioParticipationLocal * 100, "#0.00")
                                sSimData += cmChar & samRecord(48)
                                dEltaLioRenewalNumber = 1
                                sSimData += cmChar & Format(dEltaLioRenewalNumber, "#0")
                                sSimData += cmChar & Format(dEltaLioParticipationLocal, "#,##0.0000")
                                '04/11/13
                                'Check to see if we have other records and what the totals from this simulation would look like

                                alVALREREL80InvestorSam.Add(sSimData)
                                ' The simulation record is already in alVALREREL80InvestorSam
                                ' before this call, so it stays there even when the investor check
                                ' returns errors. The call receives the unscaled gross proceeds
                                ' and face value captured at the start.
                                Dim sInvestorMessage As String = pfunModVALREREL84GetInvestorPortions(True, sRow, samRecord(30), samRecord(3), samRecord(22), dGrossProceeds, dNetCommissionExpense, dManagementFee, dEltaLioIncomingFaceValueActual, sD)
                                If sInvestorMessage <> "" Then
                                    sError += sInvestorMessage
                                End If

                            End If

                        End If

                    End If
                End If

                If sError = "" Then
                    If bmVALREREL80isVALREREL82 = False AndAlso bmVALREREL10CreateMultipleRecordsForMultipleFees = False Then '01/17/2013
                        ' The validated sale date goes into slot 31 before the renewal scan, which
                        ' reads the begin and maturity slots.
                        samRecord(31) = sD
                        sMidRows = ""

                        ' The renewal totals are zeroed so that the gross proceeds added to the
                        ' import total at the end come only from this row's renewal scan.
                        dmRenewalsgrossProceeds = 0 '03/22/2016
                        dmRenewalsFaceValue = 0 '03/22/2016

                        sMidRows = modfunVALREREL80TestForRateMerchantRenewalRows(iActualRow, alPastedArray, samRecord(3), samRecord(22))
                        If Trim(sMidRows) <> "" Then
                            sError += sMidRows
                        End If

                        ' Any rate changes collected by the renewal scan are discarded, and the
                        ' row is rejected in this mode.
                        If alFASBLoanRateChangeNumbers.Count > 0 Then
                            alFASBLoanRateChangeNumbers = New ArrayList
                            alFASBLoanRateChangeRates = New ArrayList
                            sError &= "Rate changes are not allowed." & smFeed
                        End If
                    End If
                End If


                sComponent3 = "Notused"
                sComponent4 = "Notused"


                If sError = "" Then
                    samRecord(48) = sC
                    samRecord(49) = sR
                    ' Slot 13 joins the begin-accrual date, credit name, debit name and two
                    ' "Notused" placeholders with smdot.
                    samRecord(13) = sComponentsd & smdot & sComponent1 & smdot & sComponent2 & smdot & sComponent3 & smdot & sComponent4

                    'run the amortization engine
                    samRecord(31) = sD
                    ' Each schedule entry is cmChar-split, with field 0 a date and field 3 an
                    ' amount. Entries before the calculation month are skipped, amounts in that
                    ' month are summed, and the loop stops at the first later month. Two entries
                    ' of 50 and 25 in the calculation month store "75.00" in slot 24.
                    Dim alVALREREL84ArrayListForCalculatingDailyInterestScheduleForLoans As ArrayList = ModFASBIndexedLoans.modfunFASBIndexedLoansPaymentStream(bUseYield, sCalcDate, sD)

                    If alVALREREL84ArrayListForCalculatingDailyInterestScheduleForLoans.Count > 0 Then
                        Dim du As Double = 0
                        For pdx As Integer = 0 To alVALREREL84ArrayListForCalculatingDailyInterestScheduleForLoans.Count - 1
                            Dim aspl() As String = Split(alVALREREL84ArrayListForCalculatingDailyInterestScheduleForLoans(pdx), cmChar, -1, CompareMethod.Text)
                            If modDateYYMM(aspl(0)) >= modDateYYMM(sCalcDate) Then '05/20/2014 > replaced with >=
                                If modDateYYMM(aspl(0)) > modDateYYMM(sCalcDate) Then
                                    Exit For
                                Else
                                    du += CDec(aspl(3))
                                End If
                            End If
                        Next pdx
                        samRecord(24) = Format(du, "#,##0.00") '02/14/14 moved from above so if paydown matures loan credit is calculated as well.
                    End If
                    ' A recalculation message from the engine becomes a row error. When the list
                    ' view flag is False it is also logged with the row number and ID into the
                    ' multi-month error text, and the shared field is then cleared.
                    If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                        sError += smRecalculatingCostBasisEIRerrormessage
                        If binnermonthsOkayToDisplayListView = False Then '05/28/2014
                            sCalculateMultipleMonthsErrorMesssages &= cmRed & cmBold & "ERROR for the record on Row " & Format(idoRowX, "#0") & smFeed
                            If samRecord(30) <> "" Then
                                sCalculateMultipleMonthsErrorMesssages &= samRecord(30) & smFeed
                            Else
                                sCalculateMultipleMonthsErrorMesssages &= das(0) & smFeed
                            End If
                            sCalculateMultipleMonthsErrorMesssages &= smRecalculatingCostBasisEIRerrormessage
                            sCalculateMultipleMonthsErrorMesssages &= smFeed
                        End If
                        smRecalculatingCostBasisEIRerrormessage = ""
                    End If

                    If sError = "" Then
                        Dim iCBrows As Integer = 0
                        Try
                            dMyCouponInterest = 0 'was iMyCouponInterest 8/31/14
                            If alVALREREL84ArrayListForCalculatingDailyInterestScheduleForLoans.Count > 0 Then
                                Dim sbv() As String = Split(alVALREREL84ArrayListForCalculatingDailyInterestScheduleForLoans(alVALREREL84ArrayListForCalculatingDailyInterestScheduleForLoans.Count - 1), cmChar, -1, CompareMethod.Text)
                                ' On the first pass coupon interest is the slot 24 text. On a
                                ' second pass it is the sum of schedule amounts from the sWasDate
                                ' month through the calculation month. An exception leaves
                                ' whatever was summed so far.
                                If bThisIsSecondPass = False Then
                                    dMyCouponInterest = samRecord(24)
                                Else
                                    'only add up interest that has been scheduled.
                                    For iSchedRow As Integer = 0 To alVALREREL84ArrayListForCalculatingDailyInterestScheduleForLoans.Count - 1
                                        sbv = Split(alVALREREL84ArrayListForCalculatingDailyInterestScheduleForLoans(iSchedRow), cmChar, -1, CompareMethod.Text)
                                        If modDateYYMM(sbv(0)) >= modDateYYMM(sWasDate) Then
                                            If modDateYYMM(sbv(0)) > modDateYYMM(sCalcDate) Then Exit For
                                            dMyCouponInterest += CDec(sbv(3))
                                            iCBrows += 1
                                        End If
                                    Next iSchedRow
                                End If

                            End If
                        Catch ex As Exception
                        End Try

                        ' A sale date in a later year than maturity adds an error and clears sD,
                        ' so the early-payoff count below skips it.
                        If modDateYYYY(sD) > modDateYYYY(samRecord(51)) Then
                            sError += sError1 & " Sale/Early Payoff date: " & ShowAnyDate(sD) & " must be earlier than Maturity Date: " & ShowAnyDate(samRecord(51)) & smFeed
                            imError = 0
                            sD = "" ' dam51 is maturity date
                        End If
                        Dim bIsMaturity As Boolean = False
                        ' A record counts as matured when maturity, or a non-empty slot 43 date,
                        ' falls in or before the calculation month. A star is appended to the ID
                        ' after the ID was stored in alIDNumbers.
                        If modDateYYMM(samRecord(51)) <= modDateYYMM(sCalcDate) Then
                            bIsMaturity = True
                        End If
                        If bIsMaturity = False Then
                            If samRecord(43) <> "" Then
                                If modDateYYMM(samRecord(43)) <= modDateYYMM(sCalcDate) Then
                                    bIsMaturity = True
                                End If
                            End If
                        End If
                        If bIsMaturity Then
                            iMatured += 1
                            samRecord(30) += "*"
                        Else
                            ' Otherwise a sale date in or before the calculation month counts as
                            ' an early payoff and also stars the ID.
                            If sD <> "" Then
                                If modDateYYMM(sD) <= modDateYYMM(sCalcDate) Then
                                    iMaturedEarly += 1
                                    samRecord(30) += "*"
                                End If
                            End If
                        End If

                        ' The "#" format prints -1 as "-1" and prints 0 as an empty string.
                        samRecord(70) = Format(idoRowX, "#") '07/02/13
                        almRecords.Add(modPack())
                        ' alIDindex gets the position of the record just packed, as text, so it
                        ' lines up with almRecords.
                        alIDindex.Add(CStr(almRecords.Count - 1))

                        bResult = True
                    End If  'end of sError still OK to calculate

                End If
            End If

        Catch ex As Exception


            ' Any unexpected exception appends its full text to the errors and forces a False
            ' result.
            sError += ex.ToString() & smFeed
            bResult = False
        End Try



        If bIsStopSymbolActive Then
            'STOP command to check errors
            qsubDoing(False, "")
        End If


        Dim sLastRecordKey As String = samRecord(30)

        ' Errors are reported only for positive row numbers. A failure with idorow of 0 or less
        ' returns False with no marker and no error count.
        If sError <> "" And idorow > 0 Then
            'Create a marker for each row to show the status of the error payload.
            If alExcelFileNamesAndSheets.Count < 2 Then
                ' With one sheet the marker shows the column K row number and the ID, or column A
                ' when the ID is empty. A row number of -1 shows column A only.
                If idoRowX >= 0 Then
                    sRTB2 += cmRed & cmBold & "ERROR for the record on Row " & Format(idoRowX, "#0") & smFeed
                    If samRecord(30) <> "" Then
                        sRTB2 += samRecord(30) & smFeed
                    Else
                        sRTB2 += das(0) & smFeed
                    End If
                Else
                    sRTB2 += cmRed & cmBold & "ERROR for: " & das(0) & smFeed
                End If
            Else
                ' With several sheets the marker names column A plus the sheet and row found from
                ' the EFN field.
                sRTB2 += cmRed & cmBold & "ERROR for: " & das(0) & smFeed

                If sRTB2 <> "" Then
                    sRTB2 += "   Sheet: " & sWorksheetName & smFeed
                    sRTB2 += "     Row: " & sWorksheetRow & smFeed
                End If

            End If

            ' When the failing row is the one set in "Copy from row" and that setting isn't 1, a
            ' hint is added that a header row needs the value 1.
            If Trim(TboxCopyRow.Text) <> "1" Then
                Try

                    Dim ii1 As Integer = CInt(TboxCopyRow.Text)
                    If idorow = ii1 Then
                        sRTB2 += "     NOTE: If the first copied row is a column header row, " & Chr(34) & "Copy from row" & Chr(34) & " (above) must be set to " & Chr(34) & "1" & Chr(34) & " in order for the system to treat as text." & smFeed
                    End If

                Catch ex As Exception

                End Try
            End If
            '
            If bImportFileIsEltaLioMasterSheet Then
                ' The "|" is a temporary marker. "Column A " becomes "Column|D ", so a later Replace
                ' for "Column D" no longer matches it, and each label is remapped at most once.
                ' The final Replace turns the markers back into spaces.
                sError = sError.Replace("Column A ", "Column|D ")
                ' The trailing space in the column A pattern keeps it from matching "Column AB"
                ' and the other two-letter labels. For example, "Column P" becomes "Column|AG",
                ' which the later "Column AG" pattern does not match, and the last Replace turns
                ' it into "Column AG".
                sError = sError.Replace("Column B", "Column|H")
                sError = sError.Replace("Column C", "Column|C")
                sError = sError.Replace("Column D", "Column|W")
                sError = sError.Replace("Column E", "Column|AE")
                sError = sError.Replace("Column F", "Column|G")
                sError = sError.Replace("Column J", "Column|E")
                sError = sError.Replace("Column O", "Column|X")
                sError = sError.Replace("Column P", "Column|AG")
                sError = sError.Replace("Column U", "Column|AI")
                sError = sError.Replace("Column X", "Column|AJ")
                sError = sError.Replace("Column AB", "Column|AH")
                sError = sError.Replace("Column AF", "Column|Z")
                sError = sError.Replace("Column AG", "Column|AA")
                sError = sError.Replace("Column AH", "Column|AB")
                sError = sError.Replace("Column AI", "Column|AC")
                sError = sError.Replace("Column AJ", "Column|AD")
                sError = sError.Replace("|", " ")
            End If
            ' The row's errors follow its marker in sRTB2, and each failing row adds one to the
            ' import error count.
            sRTB2 += sError
            bResult = False
            iAmImportErrorCount += 1
        End If

        'Just for importing simple totals
        If sError = "" AndAlso bImportFileIsEltaLioMasterSheet AndAlso bmVALREREL10CreateMultipleRecordsForMultipleFees = False Then
            Try
                ' For a master sheet, proceeds for the running total come from das(5), already
                ' scaled by % Owned (99,000 at 25% adds 24,750), plus any renewal gross proceeds.
                If Trim(das(5)) <> "" Then
                    Dim dmProceeds As Double = CDbl(das(5))
                    dmImportedGrossProceeds += dmProceeds
                    dmImportedGrossProceeds += dmRenewalsgrossProceeds '12/15/13 get renewal proceeds next importedGrossPurchases

                End If
            Catch ex As Exception
            End Try
        End If
        ' In multiple-fee mode the fee set is set back to 5, so the next row starts on the default
        ' set unless its key carries marks.
        If bmVALREREL10CreateMultipleRecordsForMultipleFees Then imVALREREL10ImportMultipleFeesColumnNumber = 5
        ' The shared EIR message is cleared so that nothing carries into the next row.
        smRecalculatingCostBasisEIRerrormessage = ""

        Return bResult

    End Function

End Class
