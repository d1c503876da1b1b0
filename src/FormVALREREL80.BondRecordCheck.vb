' Validates one imported row of bond data and, when it passes, adds it as a packed record to
' almRecords. The function splits the row on cmChar. It skips comment rows. A GROUP row stamps its
' label onto the records of the group that came before it and resets the group totals. For an
' ordinary row it loads default values into samRecord and passes the key columns through the
' form's text boxes. It then works out deferral fees, year days and payment frequency, checks that
' the ID is unique, and reads the index rate and the sale date. Next it computes the effective
' rate and the payment stream, and marks rows that have matured. Problems collect in one message
' that is written in red to sRTB2 at the end. State is shared through form-level fields such as
' samRecord, Group, alIDNumbers and the fee-set selector, so rows must be fed in order.
Option Explicit On

Imports System.IO
Imports System.Data.OleDb
Imports System.Math
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing
Imports System.Runtime.InteropServices 'Keyboard clicks

Partial Public Class FormVALREREL80
    Inherits MasterForm
#Region "Import"
    ''' <summary>
    ''' Returns True only when the row passes every check and its packed record is added to
    ''' almRecords, with its position added to alIDindex. idorow is the one-based row count used in
    ''' messages. sRow is the raw row with cmChar between columns. iActualRow is the position handed
    ''' to the helpers that read paydown, rate and renewal rows from alPastedArray.
    ''' </summary>
    Private Function pfunIsSamRecordOkayForBonds(ByVal idorow As Integer, ByVal sRow As String, ByVal iActualRow As Integer) As Boolean
        ' Starts False, so every early exit and every failed check reports that no record was
        ' added.
        Dim bOkay As Boolean = False
        ' Collects every problem found in this row. Most later steps run only while it is still
        ' empty, so after the first failure the remaining checks add little and the record is
        ' never built.
        Dim sErrorMessage As String = ""
        'sRow should be row data from sam file, or RTB1, column 0 is ID.

        dMyCouponInterest = 0

        'Variables used for qsubDoing
        'idorow starts at 1, it's actually a row count
        'alImport has all the imported rows, starting with row 0
        bIAmAGroupRow = False

        ' The rate and payment-stream helpers report through this shared field. It is cleared here
        ' and again at the end so that text left by an earlier row is not shown as this row's
        ' error.
        ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage = ""
        ' These two fields feed the sheet and row lines of the error header at GetOut. They are
        ' reset so a row without location data does not show the previous row's sheet.
        sWorksheetName = ""
        sWorksheetRow = ""
        Dim arPassed(2) As String 'Passed parameter, columns A & B & D calculated

        'Columns in New File
        'Column    Information               Char    Column
        '  0       ID/Description              A
        '  1       Face Value                  B
        '  2       Fees                        C
        '  3       AccrualStartDate            D
        '  4       Adjusted Rate               E
        '  5       PaymentFrequency            F
        '  6       YearDays                    G -Frequency
        '  7       FundingDate                 H
        '  8       PurchaseDate                I Accrual begin date
        '  9      FeePLAccount#                J
        ' 10      FeeAccrualAccount#,          K
        ' 11      DiscountAccrualAccount#,     L
        ' 12      IndexName                    M
        ' 13      IndexRate                    N
        ' 14      SaleDate                     O
        ' 15      AdditionalFee1               P
        ' 16      AdditionalFee2               Q
        ' 17      FeePLAcct#1                  R
        ' 18      FeeAccrualAcct#1             S
        ' 19      AdditionalFee3               T
        ' 20      AdditionalFee4               U
        ' 21      FeePLAcct#2                  V
        ' 22      FeeAccrualAcct#2             W

        '      RevenueRecogFee#1            O
        '      RevenueRecogFee#2            P
        '      RevenueRecogFee#3            Q
        '      RevenueRecogFee#4            R

        Try
            ' After the split, UBound(arPassed) is the number of columns minus one. Each later
            ' read of an optional column checks UBound first, so short rows skip those columns
            ' instead of failing.
            arPassed = Split(sRow, cmChar, , CompareMethod.Text)
            ' Slot 41 holds the group label. A normal row carries none until a later GROUP row
            ' stamps it onto the group's records.
            samRecord(41) = "" 'Group label wasn't assigned elsewhere
            ' Column A is cleaned and upper-cased once. The comment-row test, the GROUP test and
            ' the fee-marker count all read this copy.
            Dim tempString As String = UCase(modfunRemoveExcelCharacters(arPassed(0)))
            'Get rid of rows which start with "#" or "!" (Excel char)
            If Len(tempString) > 0 AndAlso (tempString.Substring(0, 1) = "#" Or tempString.Substring(0, 1) = "!") Then
                ' Comment rows go straight to GetOut with no error text, so they return False
                ' without raising the import error count.
                GoTo GetOut
            End If

            '10/13/20 "GROUP~" logic
            'Check if it's a GROUP row, etc.
            If Len(tempString) > 4 AndAlso tempString.Substring(0, 5) = "GROUP" Then
                ' The Len > 4 test keeps Substring(0, 5) from throwing on short IDs. Because
                ' tempString is upper-cased, "Group" and "group" also match.
                bIAmAGroupRow = True

                '2/1/21
                'If I'm resetting the group totals, but there were no previous records...
                If Group(1) = 0 Then
                    ' Group(1) counts the records added since the last reset. When it is zero
                    ' there is nothing to total, and the row returns False without touching the
                    ' totals.
                    pfunIsSamRecordOkayForBonds = False
                    Exit Function
                End If

                ' If anything in this block throws, the empty Catch lets the row carry on into the
                ' normal record path below.
                Try
                    'If 1 group row record bug...
                    'If there's more than just the group row record...
                    If Group(1) - iExcludedRecordsCount > 0 Then
                        'Display the group information
                        Try
                            ' Totals are shown only when the group has at least one record that
                            ' was not excluded. For example, Group(1) = 3 with
                            ' iExcludedRecordsCount = 3 shows nothing.
                            psubDisplayGroupTotals(arPassed(0), sRow)
                        Catch ex As Exception
                            '02/03/2022
                            ex.ToString()
                        End Try
                    Else
                        'One group row record bug...
                    End If
                    ' The excluded count is reset for each group, whether or not its totals were
                    ' shown.
                    iExcludedRecordsCount = 0

                    'Replace almRecords, so each record has qsubDoing information in Column AD: samRecord(41)
                    If Group(1) > 0 Then
                        ' Stamps this GROUP row's column A text into slot 41 of the last Group(1)
                        ' records. Each record is unpacked into samRecord, edited and repacked in
                        ' place. With 10 records and Group(1) = 4, indices 6 to 9 are updated. If
                        ' fewer records exist than the group count, no record is stamped.
                        If almRecords.Count >= Group(1) Then
                            For ii As Integer = almRecords.Count - Group(1) To almRecords.Count - 1
                                ' Unpacking overwrites the shared samRecord. That is harmless here
                                ' only because a GROUP row never builds a record of its own.
                                modUnpack(almRecords(ii))
                                samRecord(41) = arPassed(0)
                                almRecords(ii) = modPack()
                            Next
                        End If
                    End If

                    ' Every Group counter and every running total is zeroed, so the next group
                    ' starts from nothing.
                    For ii = 0 To UBound(Group)
                        Group(ii) = 0
                    Next
                    psubZeroTheGroupTotals()
                    ' A GROUP row never becomes a record. It returns False without error text, so
                    ' it adds nothing to the error count.
                    pfunIsSamRecordOkayForBonds = False
                    Exit Function
                Catch
                End Try
            End If

            'Make sure I have enough columns
            If UBound(arPassed) < 5 Then GoTo GetOut

            'Not necessary, but just in case the process to remove empty lines failed...
            If Trim(sRow.Replace(cmChar, "")) = "" Then GoTo GetOut

            ' Participation scaling applies only for this one client code. Participation is reset
            ' for every row so that a blank column E does not reuse the previous row's rate.
            If sFASBClientCode = "ELTALIO" Then
                ' Participation: ModFASBClients.dEltaLioParticipation
                dEltaLioParticipation = 0 ' v2020.2 initialize
                Try
                    ' Column E is read only when present and non-blank. Otherwise participation
                    ' stays 0, and 0 turns off every participation adjustment below.
                    If UBound(arPassed) > 3 _
                    AndAlso Trim(arPassed(4)) <> "" Then
                        ' A string is assigned to a Double here. Text that is not numeric throws,
                        ' and the outer Catch reports it as an invalid participation rate.
                        dEltaLioParticipation = arPassed(4).Replace("%", "")
                        ' The rate is a percentage and must lie between 0 and 100 inclusive. Zero
                        ' is allowed and means no scaling.
                        If dEltaLioParticipation > 100 Or dEltaLioParticipation < 0 Then
                            sErrorMessage &= "Column E Participation rate must range from 0 to 100: " & arPassed(4) & smFeed
                        ElseIf dEltaLioParticipation <> 0 Then
                            ' The percentage becomes a fraction. "25%" becomes 25 and then 0.25.
                            dEltaLioParticipation = dEltaLioParticipation / 100
                            Try
                                'v2022.5 12/31/22 moved product by participation, up here from commissions for reporting
                                'these are NOT adjusted by PPE and therefore do not have rounding issues when 
                                '   they are adjusted by PPE (vs when calucating comissions)
                                Dim dTempAmount As Double = arPassed(1)
                                ' Face value in column B and proceeds in column F are replaced by
                                ' their participated share, formatted with separators. For
                                ' example, 1,000,000 at 0.25 becomes "250,000.00". These scaled
                                ' strings are what the text boxes receive below.
                                arPassed(1) = Format(dTempAmount * dEltaLioParticipation, "#,##0.00")
                                dTempAmount = arPassed(5)
                                arPassed(5) = Format(dTempAmount * dEltaLioParticipation, "#,##0.00")
                            Catch ex As Exception
                                ' Either amount failing to convert leaves the columns partly
                                ' scaled and records an error, so the row is not imported.
                                sErrorMessage &= "Column E Participation rate =: " & arPassed(4) & " but invalid Face Value or Proceeds." & smFeed
                            End Try
                        End If
                    End If

                Catch ex As Exception
                    'v2020.2 01/06/2021 add this code to catch Parti element 4 data not being numeric
                    sErrorMessage &= "Column E Invalid Participation rate: " & arPassed(4) & smFeed
                End Try
            End If

            '05/06/2022 Put this message here, so I can add filename + sheetname to the det
            'Setup the worksheet/sheet name for this row
            If bmOkayToImportMultipleWorksheets Then
                ' With more than one workbook or sheet loaded, each row carries its origin in its
                ' last column. With a single sheet, the known sheet name and the row count are
                ' used.
                If alExcelFileNamesAndSheets.Count > 1 Then
                    Try
                        ' The last column is tested for the location tag. Fewer than three columns
                        ' cannot hold one alongside the name and ID.
                        Dim iWKBK As Integer = UBound(arPassed)
                        'Find if there's an EFN following the Stuff Name 
                        If iWKBK > 1 Then 'Name/StuffID/EFN = 0 1 2
                            ' The tag splits on "/" into a marker, a list index and a row. For
                            ' example, "EFN/2/15" takes the sheet from entry 2 of
                            ' alExcelFileNamesAndSheets and shows row "15".
                            Dim arWKBKarray() As String = Split(arPassed(iWKBK), "/", , CompareMethod.Text)
                            If arWKBKarray(0) = "EFN" Then
                                iWKBK = CInt(arWKBKarray(1))
                                Dim iWKRow As Integer = CInt(arWKBKarray(2))
                                sWorksheetRow = arWKBKarray(2)
                                ' Each entry of alExcelFileNamesAndSheets is cmChar-delimited, and
                                ' its second field is the sheet name. A malformed tag is dropped
                                ' silently by the empty Catch.
                                arWKBKarray = Split(alExcelFileNamesAndSheets(iWKBK), cmChar, , CompareMethod.Text)
                                sWorksheetName = arWKBKarray(1)
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                Else
                    ' The row shown to the user is the one-based count with a thousands separator.
                    ' For example, 1234 becomes "1,234".
                    sWorksheetName = sSingleWorksheetName
                    sWorksheetRow = Format(idorow, "#,##0")
                End If
            End If
            '05/06/2022
            samRecord(21) = "360" '21 YearDays
            ' Year days and pay frequency get early defaults. Year days is set again to 366 with
            ' the other defaults below.
            samRecord(20) = "2" '20 PayFrequency

            '0 ID/Description
            If Trim(arPassed(0)) = "" Then
                ' A blank ID gets a placeholder such as "Row 7". This gives the uniqueness check
                ' and the messages something to use.
                samRecord(30) = "Row " & idorow 'Need something for ID
            Else
                samRecord(30) = modfunRemoveExcelCharacters(arPassed(0))
            End If


            'Break if there's no maturity date...
            '1/28/21 add Try followed by Catch
            Try
                ' A blank or missing column C ends the row at once with False and no error text.
                ' This exit skips GetOut, so the error count, the fee-set reset and the clearing
                ' of the shared message at the end do not run.
                If Trim(arPassed(2)) = "" Then
                    pfunIsSamRecordOkayForBonds = False
                    Exit Function
                End If
            Catch
                pfunIsSamRecordOkayForBonds = False
                Exit Function
            End Try

            '1 FaceValue - remove commas
            '2 Fees
            '3 Maturity-AccrualStartDate
            '4 Adjusted Coupon Rate
            '5 Frequency
            '6 YearDays
            '7 FundingDate
            '8 PurchaseDate
            '9 FeePLAccount#
            '10 FeeAccrualAccount#,
            '11 DiscountAccrualAccount#,
            '12 IndexName
            '13 IndexRate

            'Set new variables with default values
            samRecord(1) = "0.00000" '1  Coupon Interest Rate: default to 0
            ' samRecord is shared and outlives this call. Every slot that the later steps and
            ' modPack read is reset here so no value leaks in from the previous row.
            samRecord(2) = "0.00" '2 Fees
            samRecord(6) = "Z" '6 AmortFrequency
            samRecord(16) = "0.00000" '16 EIR
            samRecord(15) = "0.00000" '15 AdjustedCostBasisRate
            ' Overrides the 360 set above. Column G may replace it again when it holds an accepted
            ' basis.
            samRecord(21) = "366" '21 YearDays

            samRecord(4) = "0.00" '4 FairValue faceParticipation
            samRecord(5) = "0.00" '5 CashOutcome PaymentParticipation
            samRecord(9) = "None" '9 Fee PL GL.  Set to None
            samRecord(10) = "None" '10 Fee Offset GL.  Set to None
            samRecord(13) = ""

            samRecord(24) = "0.00" '24 Fee1Amount
            samRecord(25) = "0.00" '25 Fee1PL
            samRecord(26) = "0.00" '26 Fee2Amount
            samRecord(27) = "0.00" '27 Fee2PL
            samRecord(28) = "0.00" '28 Fee3Amount
            samRecord(29) = "0.00" '29 Fee3PL

            samRecord(31) = "" '31 SaleFundsDate
            ' Slot 32 records which import header the row came from.
            samRecord(32) = sImportHeader '32 DataSource
            samRecord(33) = "0.00" '33 QualifyForRevenueRecognition
            samRecord(34) = "0.00000" '34 EIR

            samRecord(36) = "0.00" '36 AccruedInterestReceivable
            samRecord(37) = "" '37 PurchasedOrSold
            samRecord(38) = "0.00000" '38 HoldBookValue
            samRecord(39) = "0.00000" '39 CostBasis
            samRecord(40) = "0.00000" '40 CostBasisRate

            samRecord(42) = "" '42: alternate ID
            samRecord(43) = "" '43: Maturity date
            ' Face participation defaults to 100.00, while payment participation stays 0.00.
            samRecord(44) = "100.00" '44 Face Participation
            samRecord(45) = "0.00" '45 Payment Participation
            samRecord(46) = "0.00" '46 Additional MF Commission data
            samRecord(47) = "0.00" '47 Keep original rate for payment stream
            samRecord(48) = "" '48 Current Index name
            samRecord(49) = "0.00000" '49 CBR for Premium/Discount rows: "Index only" WS reader
            samRecord(50) = ""
            samRecord(51) = ""
            samRecord(52) = ""

            ' The form's text boxes are used as working storage. Values written through the invoke
            ' helper are read back below from TboxPrincipal, TboxPayment and TboxRate, so the
            ' order of these writes and reads matters.
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPrincipal, Trim(arPassed(1)))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxTerm, arPassed(2))
            ' Column C goes to the term box and column D to the income box, both as raw text.
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxIncome, arPassed(3))

            'Adjusted Coupon Rate: If it's blank, set it to "0"
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxRate, Trim(arPassed(4).Replace("%", "")))
            ' The rate is only taken from column E in VALREREL82 mode. Otherwise it is forced to zero.
            If Not bmVALREREL80isVALREREL82 Then ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxRate, "0.00000")
            ' Proceeds come from column F with any "%" removed. The fee cases below may overwrite
            ' this box with a derived amount.
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Trim(arPassed(5).Replace("%", "")))
            Try
                ' The box text is converted to Double. Text that cannot convert, including an
                ' empty box, gives 0 proceeds.
                dTrackOriginalAndNewProceeds = TboxPayment.Text
            Catch ex As Exception
                'This could legitimately error if it's zero
                dTrackOriginalAndNewProceeds = 0
            End Try
            Try
                'v2022.4 09/09/22 There are other fees : Management Fee, Commission Income and Expense
                'And (after v2022.4) there can be multiple fees
                Dim dFaceValue As Double = 0
                Try
                    ' A face value that cannot convert stays 0. The deferral-fee check in fee set
                    ' 0 or 5 then reports column B as invalid.
                    dFaceValue = TboxPrincipal.Text
                Catch ex As Exception

                End Try

                '11/15/22
                'Setting bJustTestingIfMultipleFeesAreGood to True
                'To see if the multiple fees code is being properly imported.
                If bmVALREREL10CreateMultipleRecordsForMultipleFees _
                 AndAlso Not bJustTestingIfMultipleFeesAreGood _
                 AndAlso InStr(tempString, smdiamond) > 0 Then
                    ' Counts a run of marker characters in column A, starting at the first one
                    ' found. The count selects the fee set: three markers in a row select set 2.
                    ' The run ends at the first character that is not a marker.
                    Dim iCountDiamonds As Integer = 0
                    ' InStr is one-based, so subtracting one gives the zero-based start that
                    ' Substring needs.
                    For ii = InStr(tempString, smdiamond) - 1 To Len(tempString) - 1
                        If tempString.Substring(ii, 1) <> smdiamond Then Exit For
                        iCountDiamonds += 1
                    Next
                    If iCountDiamonds > 0 Then imVALREREL10ImportMultipleFeesColumnNumber = iCountDiamonds - 1
                End If

                ' Cleared for every row. Only the testing path fills it, with one letter for each
                ' fee set processed.
                smVALREREL80AdditionalFeesPD = ""
                ' Normally only the selected fee set is processed. In testing mode sets 0 through
                ' 4 run in turn, and each overwrites the deferral fee and the payment box. The
                ' last set whose columns exist decides the result.
                Dim iFirst As Integer = imVALREREL10ImportMultipleFeesColumnNumber '0 'or whatever I call it, might be only 2
                Dim iLast As Integer = imVALREREL10ImportMultipleFeesColumnNumber
                If bJustTestingIfMultipleFeesAreGood Then
                    iFirst = 0
                    iLast = 4
                End If
                ' Set 5 is handled only outside testing mode, where iFirst and iLast can equal 5.
                For iii = iFirst To iLast
                    Select Case iii
                        Case 0, 5 '0 is Management Fee; 5 is Other Fees
                            ' Deferral fee is face minus proceeds. For example, 1,000,000 face and
                            ' 985,000 proceeds give 15,000. A negative result is an error unless
                            ' in VALREREL82 mode, where its absolute value is used.
                            dTrackOriginalAndNewDeferralFees = dFaceValue - dTrackOriginalAndNewProceeds
                            If dTrackOriginalAndNewDeferralFees < 0 Then
                                If Not bmVALREREL80isVALREREL82 Then
                                    ' A negative fee is blamed on column B when face is zero or
                                    ' less. Otherwise it is blamed on column F proceeds being
                                    ' larger than face.
                                    If dFaceValue <= 0 Then
                                        sErrorMessage &= "Invalid Column B Face Value: " & arPassed(1) & smFeed
                                    Else
                                        sErrorMessage &= "Invalid Column F Proceeds: " & arPassed(5) & " exceeds Column B Face Value: " & arPassed(1) & smFeed
                                    End If
                                Else
                                    dTrackOriginalAndNewDeferralFees *= -1
                                End If
                            End If
                        Case 1 'Commissions
                            ' Set 1 needs columns P and Q (indexes 15 and 16). A shorter row
                            ' leaves the deferral fee and the payment box as set earlier.
                            If UBound(arPassed) >= 16 Then
                                Dim dRevenue As Double = 0
                                Dim dExpense As Double = 0
                                Try
                                    ' A blank cell leaves the amount at 0. Text that is not
                                    ' numeric fails the conversion and adds a column-specific
                                    ' error.
                                    If Trim(arPassed(15)) <> "" Then dRevenue = Trim(arPassed(15))
                                Catch ex As Exception
                                    sErrorMessage &= "Invalid Column P: " & arPassed(15) & smFeed
                                End Try
                                Try
                                    If Trim(arPassed(16)) <> "" Then dExpense = Trim(arPassed(16))
                                Catch ex As Exception
                                    sErrorMessage &= "Invalid Column Q: " & arPassed(16) & smFeed
                                End Try
                                If dRevenue < 0 Then
                                    sErrorMessage &= "Invalid Column P: " & arPassed(15) & " can not be negative." & smFeed
                                End If
                                If dExpense < 0 Then
                                    sErrorMessage &= "Invalid Column Q: " & arPassed(16) & " can not be negative." & smFeed
                                End If
                                ' Proceeds are replaced by face plus expense minus revenue. For
                                ' example, face 100,000 with revenue 2,000 and expense 500 gives
                                ' "98,500.00" in the payment box.
                                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Format(dFaceValue + dExpense - dRevenue, "#,##0.00"))

                                'Get the rows commissions income/expense variables ready
                                If bJustTestingIfMultipleFeesAreGood Then
                                    ' D means revenue exceeds expense, P means expense exceeds
                                    ' revenue, and Z means they are equal. Set 1 assigns the
                                    ' string and later sets append to it, so testing mode yields a
                                    ' letter sequence such as "DPZ".
                                    Dim sTemp As String = "Z"
                                    If dRevenue > dExpense Then sTemp = "D"
                                    If dExpense > dRevenue Then sTemp = "P"
                                    smVALREREL80AdditionalFeesPD = sTemp
                                End If
                                ' Only the size of the net fee is kept here. Revenue 5,000 and
                                ' expense 2,000 give 3,000, and so do the reverse. The direction
                                ' survives only in smVALREREL80AdditionalFeesPD, and only in testing
                                ' mode.
                                dTrackOriginalAndNewDeferralFees = dRevenue - dExpense
                                If dTrackOriginalAndNewDeferralFees < 0 Then dTrackOriginalAndNewDeferralFees *= -1
                            End If
                        Case 2 'Other Fee
                            ' Set 2 reads revenue from column T and expense from column U (indexes
                            ' 19 and 20).
                            If UBound(arPassed) >= 20 Then
                                Dim dRevenue As Double = 0
                                Dim dExpense As Double = 0
                                Try
                                    If Trim(arPassed(19)) <> "" Then dRevenue = Trim(arPassed(19))
                                Catch ex As Exception
                                    sErrorMessage &= "Invalid Column T: " & arPassed(19) & smFeed
                                End Try
                                Try
                                    If Trim(arPassed(20)) <> "" Then
                                        dExpense = Trim(arPassed(20))
                                        ' Only this set scales its expense by participation, and
                                        ' only when both are non-zero. Format rounds to two
                                        ' decimals before the value is converted back. For
                                        ' example, 1,200 at 0.25 gives 300.
                                        If dExpense <> 0 AndAlso dEltaLioParticipation <> 0 Then
                                            dExpense = Format(dExpense * dEltaLioParticipation, "#,##0.00")
                                        End If
                                    End If
                                Catch ex As Exception
                                    sErrorMessage &= "Invalid Column U: " & arPassed(20) & smFeed
                                End Try
                                If dRevenue < 0 Then
                                    sErrorMessage &= "Invalid Column T: " & arPassed(19) & " can not be negative." & smFeed
                                End If
                                If dExpense < 0 Then
                                    sErrorMessage &= "Invalid Column U: " & arPassed(20) & " can not be negative." & smFeed
                                End If
                                ' Uses the same payment formula as set 1, with this set's revenue
                                ' and expense.
                                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Format(dFaceValue + dExpense - dRevenue, "#,##0.00"))

                                'Get the rows commissions income/expense variables ready
                                If bJustTestingIfMultipleFeesAreGood Then
                                    Dim sTemp As String = "Z"
                                    If dRevenue > dExpense Then sTemp = "D"
                                    If dExpense > dRevenue Then sTemp = "P"
                                    smVALREREL80AdditionalFeesPD &= sTemp
                                End If
                                dTrackOriginalAndNewDeferralFees = dRevenue - dExpense
                                If dTrackOriginalAndNewDeferralFees < 0 Then dTrackOriginalAndNewDeferralFees *= -1
                            End If
                        Case 3 'Other Fee
                            ' Set 3 reads revenue from column X and expense from column Y (indexes
                            ' 23 and 24).
                            If UBound(arPassed) >= 24 Then
                                Dim dRevenue As Double = 0
                                Dim dExpense As Double = 0
                                Try
                                    If Trim(arPassed(23)) <> "" Then dRevenue = Trim(arPassed(23))
                                Catch ex As Exception
                                    sErrorMessage &= "Invalid Column X: " & arPassed(23) & smFeed
                                End Try
                                Try
                                    If Trim(arPassed(24)) <> "" Then dExpense = Trim(arPassed(24))
                                Catch ex As Exception
                                    sErrorMessage &= "Invalid Column Y: " & arPassed(24) & smFeed
                                End Try
                                If dRevenue < 0 Then
                                    sErrorMessage &= "Invalid Column X: " & arPassed(23) & " can not be negative." & smFeed
                                End If
                                If dExpense < 0 Then
                                    sErrorMessage &= "Invalid Column Y: " & arPassed(24) & " can not be negative." & smFeed
                                End If
                                ' Uses the same payment formula as set 1, with this set's revenue
                                ' and expense.
                                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Format(dFaceValue + dExpense - dRevenue, "#,##0.00"))

                                'Get the rows commissions income/expense variables ready
                                If bJustTestingIfMultipleFeesAreGood Then
                                    Dim sTemp As String = "Z"
                                    If dRevenue > dExpense Then sTemp = "D"
                                    If dExpense > dRevenue Then sTemp = "P"
                                    smVALREREL80AdditionalFeesPD &= sTemp
                                End If
                                dTrackOriginalAndNewDeferralFees = dRevenue - dExpense
                                If dTrackOriginalAndNewDeferralFees < 0 Then dTrackOriginalAndNewDeferralFees *= -1
                            End If
                        Case 4 'Other Fee
                            ' Set 4 reads revenue from column AB and expense from column AC
                            ' (indexes 27 and 28).
                            If UBound(arPassed) >= 28 Then
                                Dim dRevenue As Double = 0
                                Dim dExpense As Double = 0
                                Try
                                    If Trim(arPassed(27)) <> "" Then dRevenue = Trim(arPassed(27))
                                Catch ex As Exception
                                    sErrorMessage &= "Invalid Column AB: " & arPassed(27) & smFeed
                                End Try
                                Try
                                    If Trim(arPassed(28)) <> "" Then dExpense = Trim(arPassed(28))
                                Catch ex As Exception
                                    sErrorMessage &= "Invalid Column AC: " & arPassed(28) & smFeed
                                End Try
                                If dRevenue < 0 Then
                                    sErrorMessage &= "Invalid Column AB: " & arPassed(27) & " can not be negative." & smFeed
                                End If
                                If dExpense < 0 Then
                                    sErrorMessage &= "Invalid Column AC: " & arPassed(28) & " can not be negative." & smFeed
                                End If
                                ' Uses the same payment formula as set 1, with this set's revenue
                                ' and expense.
                                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Format(dFaceValue + dExpense - dRevenue, "#,##0.00"))

                                'Get the rows commissions income/expense variables ready
                                If bJustTestingIfMultipleFeesAreGood Then
                                    Dim sTemp As String = "Z"
                                    If dRevenue > dExpense Then sTemp = "D"
                                    If dExpense > dRevenue Then sTemp = "P"
                                    smVALREREL80AdditionalFeesPD &= sTemp
                                End If
                                dTrackOriginalAndNewDeferralFees = dRevenue - dExpense
                                If dTrackOriginalAndNewDeferralFees < 0 Then dTrackOriginalAndNewDeferralFees *= -1
                            End If
                    End Select
                Next

            Catch ex As Exception
                ' Any other exception in the fee block is reported as one general message instead
                ' of a column-specific one.
                sErrorMessage &= "Invalid fees or problem in columns P thru AE" & smFeed
            End Try

            'Param now has AmortFrequency.  Set New variables AmortFrequency and PaymentFrequency
            '06 YearDays/Annualized Amortization Period (360, 365, 366, 361?)
            Dim sYeldDaysPayFrequency As String = "" '7 YieldDaysPayFrequency
            Dim iArPassed1 = UBound(arPassed) '7

            '6 AmortFrequency
            Dim dAmortFreq As Double = 0
            ' Column G, when present, sets the year-days basis stored in slot 21.
            If UBound(arPassed) > 5 Then
                'ModFASB wants an amort frequency other than "2"

                '(It's done earlier than reading paydown/draw rows)

                Try
                    ' A blank, zero or non-numeric value falls back to 366.
                    dAmortFreq = arPassed(6)
                    If dAmortFreq = 0 Then
                        dAmortFreq = 366
                    End If
                Catch ex As Exception
                    dAmortFreq = 366
                End Try

                ' Only 360, 365, 366 and 361 are accepted. Any other value, such as 364, adds an
                ' error and leaves slot 21 at its 366 default.
                Select Case dAmortFreq
                    Case 360, 365, 366, 361
                        samRecord(21) = Format(dAmortFreq, "#0") 'Year days
                    Case Else
                        sErrorMessage &= "Invalid YearDays basis:" & arPassed(6) & smFeed
                End Select
            End If

            'Setup the payment frequency
            Try
                '20) PayFrequency 1) monthly, 2) semiannual, 4) quarterly
                If bUseYield Then
                    'If bUseYield is true, bUseCurrentAccounting is false
                    '7 PayFrequency 
                    samRecord(20) = "2" 'This is PaymentFrequency
                    ' In yield mode column H may set the pay frequency to 1, 2 or 4. Any other
                    ' text silently keeps 2. Outside yield mode the frequency is always 12.
                    If UBound(arPassed) > 6 Then
                        sYeldDaysPayFrequency = Trim(arPassed(7))
                        If sYeldDaysPayFrequency = "1" Or sYeldDaysPayFrequency = "2" Or sYeldDaysPayFrequency = "4" Then
                            'bUseYield Then 
                            samRecord(20) = sYeldDaysPayFrequency
                        End If
                    End If
                Else
                    'If bUseYield is false, bUseCurrentAccounting is true
                    samRecord(20) = "12"
                End If
            Catch ex As Exception
                ' Only an unexpected exception reaches here. An unaccepted frequency value never
                ' raises this message.
                sErrorMessage &= "Invalid payment frequency." & smFeed
            End Try

            'Need to run test so I have the variables.
            If sErrorMessage = "" Then sErrorMessage = pfuntesttextboxes()

            'Need to check if ID is unique
            Dim foundIndex As Integer = -1
            ' IDs are matched as exact strings against every earlier row. An ID is registered
            ' before the later checks run, so a row that fails afterwards still holds its ID, and
            ' a later row with the same ID is reported as a duplicate.
            If alIDNumbers.Count > 0 Then foundIndex = alIDNumbers.IndexOf(samRecord(30))
            If foundIndex < 0 Then
                'It's not in the list of ID numbers
                alIDNumbers.Add(samRecord(30))
            Else
                sErrorMessage &= "Column A ID/Description must be unique for each record." & smFeed
                ' A duplicate adds two lines: the rule itself, and how to make related IDs
                ' distinct.
                sErrorMessage &= "    If records are related, append ""-A"" or ""-2"" to the second." & smFeed
            End If

            'Check Sale Date and redemption rate
            Dim sProblemMessage As String = "Invalid column "
            Dim sSaleDate As String = ""
            Dim sEarlyRedemptionDate As String = ""
            Dim dSNSTCouponInterestRate As Double = 0
            Dim sCouponInterest As String = ""
            ' Keeps the rate set before any index rate replaces slot 1. It is stored later in slot
            ' 49 for premium and discount rows.
            Dim sKeepOriginalCouponRate As String = samRecord(1)

            If sErrorMessage = "" Then
                Dim iWhichColumn As Integer
                ' Index 13 is column N. Column O (index 14) is read as the sale date only when the
                ' row reaches it.
                iWhichColumn = 13 'Column N
                If UBound(arPassed) >= iWhichColumn Then

                    '02/01/22
                    'Column N rate-only is no longer a thing
                    If Not bmVALREREL80isVALREREL82 Then arPassed(12) = ""

                    ' Column M is cleared unless in VALREREL82 mode, so index-rate handling only runs
                    ' there. sEarlyRedemptionDate holds the upper-cased column M name, which must
                    ' be in alLiborNames.
                    If Trim(arPassed(12)) <> "" Then
                        sEarlyRedemptionDate = UCase(Trim(arPassed(12)))
                        'Add quotes so comma-delimited field is okay
                        If alLiborNames.IndexOf(UCase(sEarlyRedemptionDate)) < 0 Then
                            sErrorMessage &= sProblemMessage & "Column M Index Worksheet name: " & sEarlyRedemptionDate & " was not found in the Index file: " & sIndexFileName & smFeed
                        End If
                    End If
                    If sEarlyRedemptionDate <> "" Then
                        Try
                            ' When an index name is given, column N must hold the base-plus-index
                            ' rate. A blank value is an error.
                            If Trim(arPassed(13)) = "" Then
                                sErrorMessage &= sProblemMessage & " Column N Original Base Rate plus Index is blank and must contain a value." & smFeed
                            Else
                                ' "%" is removed and a negative rate is made positive. The result
                                ' is formatted to five decimals. For example, "-4.25%" becomes
                                ' 4.25 and then "4.25000".
                                dSNSTCouponInterestRate = CDbl(Trim(arPassed(13)).Replace("%", ""))

                                '06/20/2024 v2024.1 move from PPS
                                If dSNSTCouponInterestRate < 0 Then
                                    dSNSTCouponInterestRate *= -1
                                End If

                                sCouponInterest = Format(dSNSTCouponInterestRate, "#0.00000")

                            End If
                        Catch ex As Exception
                            sErrorMessage &= sProblemMessage & " Invalid Column N Original Base Rate plus Index: " & arPassed(13) & smFeed
                        End Try
                    End If
                End If
                ' UBound above 13 means column O (index 14) exists and can hold a sale or early
                ' payoff date.
                If UBound(arPassed) > iWhichColumn Then
                    Try
                        If Trim(arPassed(iWhichColumn + 1)) <> "" Then
                            ' The date helper returns the normalised date and signals failure
                            ' through the shared imError. imError is reset before building the
                            ' message so the next date check starts clean.
                            sSaleDate = ModDataTestImportDate(Trim(arPassed(iWhichColumn + 1)))
                            If imError <> 0 Then
                                Dim err As Integer = imError
                                imError = 0
                                sErrorMessage &= sProblemMessage & (iWhichColumn + 1) _
                                    & " Sale/Early Payoff date: " & arPassed(iWhichColumn + 1) & smFeed _
                                    & "   " & modErrorMessage(err) & smFeed
                                imError = 0
                                sSaleDate = ""
                            Else
                                ' The sale date is compared with the begin date in slot 3 using
                                ' modDateYYYY values. A sale date equal to the begin date passes.
                                ' An earlier one adds an error and clears the sale date.
                                If modDateYYYY(sSaleDate) < modDateYYYY(samRecord(3)) Then
                                    sErrorMessage &= sProblemMessage & (iWhichColumn + 1) _
                                    & " Sale/Early Payoff date: " & ShowAnyDate(sSaleDate) _
                                    & " must be later than Begin Date: " & ShowAnyDate(samRecord(3)) & smFeed
                                    imError = 0
                                    sSaleDate = ""
                                End If
                            End If
                        End If
                    Catch
                        ' Any exception while reading the sale date clears it without adding an
                        ' error.
                        sSaleDate = ""
                    End Try
                End If
            End If

            If sErrorMessage = "" Then

                If sEarlyRedemptionDate <> "" Then
                    ' With an index name set, the column N rate replaces the coupon rate in slot
                    ' 1, the rate box, dnoterate and the cost-basis rate in slot 40.
                    samRecord(1) = sCouponInterest
                    ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxRate, samRecord(1))
                    ' dnoterate is read back from the box, so it matches the text the box holds
                    ' after the write.
                    dnoterate = CDbl(TboxRate.Text)
                    samRecord(40) = samRecord(1)
                End If

                If Not bUseYield Then

                    ' The effective rate is computed only outside yield mode. A result below -9999
                    ' means the calculation failed.
                    dEIR = modfunFASBBondCalculateRate()
                    If dEIR < -9999 Then
                        sErrorMessage &= "Effective interest rate could not be calculated" & smFeed
                    Else
                        ' The same five-decimal rate is stored in both slot 16 and slot 34.
                        samRecord(16) = Format(dEIR, "#0.00000")
                        samRecord(34) = samRecord(16)
                    End If
                    If Trim(ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage) <> "" Then
                        ' The helper reports through the shared message. Its text is copied into
                        ' this row's errors and then cleared so it is not reported twice.
                        sErrorMessage &= ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage
                        ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage = ""
                    End If
                End If

                If sErrorMessage = "" Then
                    ' Chooses the GL account pair for slots 9 and 10 by fee set. Sets 0 and 5 get
                    ' fixed labels. Sets 1 to 4 read a pair of columns (17/18, 21/22, 25/26,
                    ' 29/30) and fall back to header names 3/4, 5/6, 7/8 and 9/10 when a cell is
                    ' blank or the row is too short.
                    Select Case imVALREREL10ImportMultipleFeesColumnNumber
                        Case 0, 5
                            samRecord(9) = "Fee P&L GL" 'GeneralLedgerHeaderNames
                            samRecord(10) = "Fee Offset GL"
                        Case 1
                            If UBound(arPassed) >= 18 Then
                                samRecord(9) = Trim(arPassed(17))
                                samRecord(10) = Trim(arPassed(18))
                                If samRecord(9) = "" Then
                                    samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(3)
                                End If
                                If samRecord(10) = "" Then
                                    samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(4)
                                End If
                            Else
                                samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(3)
                                samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(4)
                            End If
                        Case 2
                            If UBound(arPassed) >= 22 Then
                                samRecord(9) = Trim(arPassed(21))
                                samRecord(10) = Trim(arPassed(22))
                                If samRecord(9) = "" Then
                                    samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(5)
                                End If
                                If samRecord(10) = "" Then
                                    samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(6)
                                End If
                            Else
                                samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(5)
                                samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(6)
                            End If

                        Case 3
                            If UBound(arPassed) >= 26 Then
                                samRecord(9) = Trim(arPassed(25))
                                samRecord(10) = Trim(arPassed(26))
                                If samRecord(9) = "" Then
                                    samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(7)
                                End If
                                If samRecord(10) = "" Then
                                    samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(8)
                                End If
                            Else
                                samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(7)
                                samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(8)
                            End If
                        Case 4
                            If UBound(arPassed) >= 30 Then
                                samRecord(9) = Trim(arPassed(29))
                                samRecord(10) = Trim(arPassed(30))
                                If samRecord(9) = "" Then
                                    samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(9)
                                End If
                                If samRecord(10) = "" Then
                                    samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(10)
                                End If
                            Else
                                samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(9)
                                samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(10)
                            End If
                    End Select

                    '11 AccruedFrom
                    Dim sPaymentStreamFirstDate As String = samRecord(3) '11 PaymentStream1stDate
                    ' Default accounts used in slot 13 unless columns K and L supply others.
                    Dim sPayInterestAccount As String = "AccrualCredit" '12 PAyInterestAccount
                    Dim sReceivableAccount As String = "AccrualDebit" '13) Receivable

                    ' When that mode is off, columns H to L can override the GL pair, the accounts
                    ' and the first accrual date.
                    If Not bmVALREREL53IsActive Then
                        If imVALREREL10ImportMultipleFeesColumnNumber = 0 Or imVALREREL10ImportMultipleFeesColumnNumber = 5 Then
                            'GL#
                            If UBound(arPassed) > 6 Then
                                If Trim(arPassed(7)) <> "" Then
                                    samRecord(9) = Trim(arPassed(7))
                                End If
                            End If
                            If UBound(arPassed) > 7 Then
                                If Trim(arPassed(8)) <> "" Then
                                    samRecord(10) = Trim(arPassed(8))
                                End If
                            End If
                        End If

                        'v2022.2 06/27/2022
                        '11 PayInterestAccount '10 =PayInterestAccount
                        If UBound(arPassed) > 9 Then
                            If Trim(arPassed(10)) <> "" Then
                                ' Column K is copied as is, untrimmed, after a trimmed blank test.
                                ' Column L below is handled the same way.
                                sPayInterestAccount = arPassed(10)
                            End If
                        End If
                        '12 ReceivableAccount - II
                        If UBound(arPassed) > 10 Then
                            If Trim(arPassed(11)) <> "" Then
                                sReceivableAccount = arPassed(11)
                            End If
                        End If

                        '11 AccruedFrom
                        '02/02/2022
                        'Using bmVALREREL53IsActive to toggle accrued start date and Current Accounting 
                        If Not bmVALREREL53IsActive AndAlso UBound(arPassed) > 8 AndAlso Trim(arPassed(9)) <> "" Then

                            'Make sure all dates are yyyymmdd format

                            sPaymentStreamFirstDate = ModDataTestImportDate(arPassed(9))
                            ' A bad column J date adds an error, and imError is cleared so the
                            ' next date check starts clean.
                            If imError <> 0 Then
                                Dim err As Integer = imError
                                imError = 0
                                sErrorMessage &= "Invalid AccrueFrom date: " & arPassed(9) & smFeed _
                                    & "   " & modErrorMessage(err) & smFeed
                                imError = 0
                            End If

                        End If

                    End If

                    'Get the Rate Change row data now, before creating the record.
                    Dim sReturn As String = ""
                    ' The paydown and rate-change checks run only in VALREREL82 mode with rate changes
                    ' allowed, and only while the row has no error yet.
                    If sErrorMessage = "" _
                    AndAlso bmVALREREL80isVALREREL82 _
                    AndAlso bmCostBasisRateChangeOkay Then
                        '10/2/20 Hash this row out for group totals
                        sReturn = modfunFASBChangesIntoBondArray("P", iActualRow, alPastedArray)
                        ' Paydown and draw rows ("P") for this row are read from the pasted rows
                        ' starting at iActualRow. Any text returned is an error.
                        If Trim(sReturn) <> "" Then
                            sErrorMessage &= sReturn
                        End If
                    End If

                    'Now get test for group totals for rate only
                    If sErrorMessage = "" _
                    AndAlso bmVALREREL80isVALREREL82 _
                    AndAlso bmCostBasisRateChangeOkay Then
                        sReturn = ""
                        ' Runs only if the paydown read found no error, and reads the rate rows
                        ' ("R") the same way.
                        sReturn = modfunFASBChangesIntoBondArrayRates("R", iActualRow, alPastedArray)
                        If Trim(sReturn) <> "" Then
                            sErrorMessage &= sReturn
                        End If
                    End If

                    ' Slots 51 and 52 start as copies of the maturity in slot 22. Slot 51 is used
                    ' below for the sale-before-maturity and matured tests.
                    samRecord(51) = samRecord(22)
                    samRecord(52) = samRecord(22)

                    'v2020-5 01/15/2021 do NOT extend 1 day (since the maturity is still the prev 6/30)
                    If Not bmVALREREL80isVALREREL82 _
                    AndAlso sFASBClientCode = "ELTALIO" _
                    AndAlso (Not bmVALREREL10CreateMultipleRecordsForMultipleFees _
                    Or (bmVALREREL10CreateMultipleRecordsForMultipleFees _
                     And imVALREREL10ImportMultipleFeesColumnNumber = 0)) Then
                        ' The client-specific investor line needs columns up to U (index 20), so a
                        ' shorter row fails with this message.
                        If UBound(arPassed) < 20 Then
                            sErrorMessage &= "Insufficient number of columns were imported for Management Fee and Commissions" & smFeed
                        End If
                        If sErrorMessage = "" Then
                            Dim sExtendMonths As String = ""

                            'Column N: Management fee
                            'Participation: ModFASBClients.dEltaLioParticipation
                            Try
                                'v2020.2 01/06/2021 if there are problems...
                                If Trim(arPassed(13)) <> "" Then
                                    ' Here column N is read as a management fee, kept as text. A
                                    ' negative value adds an error, and a non-numeric value is
                                    ' caught below.
                                    sExtendMonths = arPassed(13) 'ManagementFee
                                    If CDbl(sExtendMonths) < 0 Then
                                        sErrorMessage &= "Management Fee in column N must be a positive number: " & arPassed(13) & smFeed
                                    End If
                                    'change from Commission to Management Fee 06/14/19
                                Else
                                    sExtendMonths = "" ' v2020.2
                                End If
                            Catch ex As Exception
                                'v2020.2 01/06/2021 add this code to catch Column N Monnagement Fee being not numeric
                                sErrorMessage &= "Invalid Management Fee in column N: " & arPassed(13) & smFeed
                            End Try

                            Dim dCommissionIncome As Double = 0
                            Dim dCommissionExpense As Double = 0
                            Try
                                'v2020.2 01/06/2021 initialize dCommissionIncome and dCommissionExpense
                                'v2020.2 01/06/2021 if there are problems...
                                If Trim(arPassed(19)) <> "" Then
                                    'column T
                                    dCommissionIncome = CDbl(arPassed(19))
                                    If dCommissionIncome < 0 Then
                                        sErrorMessage &= "Commission income in column T must be a positive number: " & arPassed(19) & smFeed
                                    End If
                                End If

                                '05/30/19 Make expenses the same as income (v2019.2 05/02/19)
                                'v2020.2 01/06/2021 if there are problems...
                                If Trim(arPassed(20)) <> "" Then
                                    'column U
                                    dCommissionExpense = CDbl(arPassed(20))
                                    If dCommissionExpense < 0 Then
                                        sErrorMessage &= "Commission expense in column U must be a positive number: " & arPassed(20) & smFeed
                                    End If

                                    'Adjust Commission Expense to participation Proceeds
                                    If dEltaLioParticipation <> 0 AndAlso dCommissionExpense <> 0 Then
                                        ' Commission expense is scaled by participation and
                                        ' rounded to two decimals, as in fee set 2 above.
                                        dCommissionExpense = Format(dCommissionExpense * dEltaLioParticipation, "#,##0.00")
                                    End If

                                End If
                                ' Net commission is expense minus income. For example, income
                                ' 3,000 and expense 1,000 give -2,000, which is written with the
                                ' sign to the investor line.
                                dCommissionExpense = dCommissionExpense - dCommissionIncome
                            Catch ex As Exception
                                sErrorMessage &= "Invalid Commission in column T or U: " & arPassed(19) & " " & arPassed(20) & smFeed
                            End Try

                            If sErrorMessage = "" Then
                                ' Builds an eight-field cmChar-delimited line: ID, begin date,
                                ' maturity, slot 27, net commission, management fee, slot 2 fee
                                ' and sale date. The line is added to
                                ' ModFASBClients.alVALREREL80InvestorSam only when this row still
                                ' has no error.
                                Dim sQ5 As String = samRecord(30) 'ID/Description
                                sQ5 &= cmChar & samRecord(3) 'Begin 3
                                sQ5 &= cmChar & samRecord(22) 'MaturityDate 22
                                sQ5 &= cmChar & samRecord(27) 'PL2 27
                                sQ5 &= cmChar & Format(dCommissionExpense, "#,##0.00") 'Commission
                                sQ5 &= cmChar & sExtendMonths
                                sQ5 &= cmChar & samRecord(2) 'Fee2
                                sQ5 &= cmChar & sSaleDate
                                ModFASBClients.alVALREREL80InvestorSam.Add(sQ5)
                            End If
                        End If
                    End If

                    'MOVED UP FROM BELOW SO THAT RATE ROWS CAN ALSO HAVE EARLY REDEMPTION
                    'Also moves Participation errortest up also
                    If sErrorMessage = "" AndAlso Not bmVALREREL80isVALREREL82 _
                    AndAlso Not bmVALREREL10CreateMultipleRecordsForMultipleFees _
                    Then     '09/28/18
                        ' The sale date is stored before the rate and renewal row check so that
                        ' slot 31 is filled during that call.
                        samRecord(31) = sSaleDate 'Put this here so samRecord(31) won't be not-defined.

                        'Check for new rates coming in
                        sReturn = ""
                        ' The begin date and maturity are passed so the helper can test the
                        ' following rate or renewal rows against this record's term. Any text
                        ' returned is an error.
                        sReturn = modfunVALREREL80TestForRateMerchantRenewalRows _
                         (iActualRow, alPastedArray, samRecord(3), samRecord(22))

                        If Trim(sReturn) <> "" Then
                            sErrorMessage &= sReturn
                        End If

                    End If

                    Dim sOverrideDiscPremAccount As String = "Notused"
                    Dim sOverrideEIRAccount As String = "Notused"
                    ' From here the record is completed and added only if no error was found.
                    If sErrorMessage = "" Then     '09/28/18

                        '13) Index Rate/Disc/Prem Account/EIR Amort Account /Amort Start Date
                        samRecord(48) = sEarlyRedemptionDate 'Column O: 5/1/20

                        '49 CostBAsisRate for Premium/Discount rows
                        samRecord(49) = sKeepOriginalCouponRate '2/12/2020 v2019-2 03/05/2020 

                        ' Slot 13 joins five values with smdot between them: first payment-stream
                        ' date, pay-interest account, receivable account, and the two override
                        ' accounts, which are always "Notused" here.
                        samRecord(13) = sPaymentStreamFirstDate & smdot _
                            & sPayInterestAccount & smdot _
                            & sReceivableAccount & smdot _
                            & sOverrideDiscPremAccount & smdot _
                            & sOverrideEIRAccount

                        samRecord(31) = sSaleDate
                        ' Builds the payment stream for this record up to sCalcDate, allowing for
                        ' any sale date. Each entry is cmChar-delimited, with the date first and
                        ' the amount third. The helper's errors come back through the shared
                        ' message.
                        Dim arRedemptionRates As ArrayList = modfunFASBConvertibleBondPaymentStream _
                            (bUseYield, sCalcDate, sSaleDate)
                        If Trim(ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage) <> "" Then
                            sErrorMessage &= ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage
                            ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage = ""
                        End If
                        If sErrorMessage = "" Then

                            'Test to see if it matured prior to this month
                            'But first, need to add purchased interest amount as an element

                            'Add dMyInterestPurchased to dMyCouponInterest
                            'Divide by first element in a paystream
                            Try
                                ' On the first pass, coupon interest is the amount in the last
                                ' stream entry. On the second pass, the amounts are summed for
                                ' entries whose month lies from sWasDate through sCalcDate. The
                                ' loop stops at the first later month, which relies on the entries
                                ' being in ascending date order. With January to April entries,
                                ' sWasDate in February and sCalcDate in March, February and March
                                ' are added.
                                dMyCouponInterest = 0
                                If arRedemptionRates.Count > 0 Then
                                    Dim sTempArray As String() = Split(arRedemptionRates(arRedemptionRates.Count - 1), cmChar, , CompareMethod.Text)
                                    If Not bThisIsSecondPass Then
                                        dMyCouponInterest = sTempArray(2)
                                    Else
                                        For ic = 0 To arRedemptionRates.Count - 1
                                            sTempArray = Split(arRedemptionRates(ic), cmChar, , CompareMethod.Text)
                                            If modDateYYMM(sTempArray(0)) >= modDateYYMM(sWasDate) Then
                                                If modDateYYMM(sTempArray(0)) > modDateYYMM(sCalcDate) Then
                                                    Exit For
                                                Else
                                                    dMyCouponInterest += CDec(sTempArray(2))
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            Catch
                                'ignore errors here
                            End Try

                            ' A sale date must be strictly before maturity. An equal or later date
                            ' adds an error and is cleared.
                            If modDateYYYY(sSaleDate) >= modDateYYYY(samRecord(51)) Then
                                sErrorMessage &= sProblemMessage & " Sale/Early Payoff date: " & ShowAnyDate(sSaleDate) _
                                    & " must be earlier than Maturity Date: " & ShowAnyDate(samRecord(51)) & smFeed
                                imError = 0
                                sSaleDate = ""
                            End If

                            Dim bHasMatured As Boolean = False
                            ' Comparison is by month, so a maturity on any day of the calculation
                            ' month counts as matured. A non-blank slot 43 date on or before that
                            ' month also counts.
                            If modDateYYMM(samRecord(51)) <= modDateYYMM(sCalcDate) Then
                                bHasMatured = True
                            End If
                            If Not bHasMatured _
                                AndAlso samRecord(43) <> "" _
                                AndAlso modDateYYMM(samRecord(43)) <= modDateYYMM(sCalcDate) Then
                                bHasMatured = True
                            End If
                            ' Matured rows and rows sold early by the calculation month are
                            ' counted separately, and both get "*" on the ID. The star is added
                            ' after the uniqueness check, so alIDNumbers keeps the ID without it.
                            If bHasMatured Then
                                iMatured += 1
                                samRecord(30) &= "*"
                            ElseIf sSaleDate <> "" _
                                AndAlso modDateYYMM(sSaleDate) <= modDateYYMM(sCalcDate) Then
                                iMaturedEarly += 1
                                samRecord(30) &= "*" 'really should be "+" but plus is reserved for sold
                            End If

                            ' The finished samRecord is packed and added. alIDindex gets its
                            ' position as a string; the first record gets "0".
                            almRecords.Add(modPack())
                            alIDindex.Add(CStr(almRecords.Count - 1))
                            bOkay = True
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' An unexpected exception is reported with its full text as this row's error.
            sErrorMessage &= ex.ToString & smFeed
            bOkay = False
        End Try


' Reached by comment rows, short or blank rows, and every normal row. Errors are shown only when
' idorow is above zero.
GetOut:

        Dim sRowHeader As String = samRecord(3) & "  -  " & samRecord(22)
        If sErrorMessage <> "" And idorow > 0 Then
            ' With one sheet the header names the row count. With several sheets it names the
            ' column A text plus the sheet and row taken from the location tag.
            If alExcelFileNamesAndSheets.Count < 2 Then
                sRTB2 &= cmRed & cmBold & "ERROR for the record on Row " & idorow & smFeed
            Else
                sRTB2 &= cmRed & cmBold & "ERROR for: " & arPassed(0) & smFeed
                '1/28/21
                If sRTB2 <> "" Then
                    sRTB2 &= "   Sheet: " & sWorksheetName & smFeed
                    sRTB2 &= "     Row: " & sWorksheetRow & smFeed
                End If

            End If

            ' If the failing row is the first copied row and "Copy from row" is not 1, a hint
            ' suggests the row is a header. Copy-row text that is not numeric skips the hint
            ' silently.
            If Trim(TboxCopyRow.Text) <> "1" Then
                'v2020.1
                Try
                    Dim iTempRow As Integer = TboxCopyRow.Text 'v2022.4 08/18/2022
                    If idorow = iTempRow Then
                        sRTB2 &= "     NOTE: If the first copied row is a column header row, ""Copy from row"" (above) must be set to ""1"" in order for the system to treat as text." & smFeed
                    End If
                Catch

                End Try
            End If

            ' The collected messages follow the header. The row fails and is added to the import
            ' error count.
            sRTB2 &= sErrorMessage
            bOkay = False
            iAmImportErrorCount += 1
        End If

        '11/17/22
        If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
            ' In multiple-fee mode every row that reaches here resets the fee set to 5. The next
            ' row uses set 5 unless its own column A marker chooses another.
            imVALREREL10ImportMultipleFeesColumnNumber = 5
        End If
        ' Cleared so that helper messages from this row cannot carry over to the next one.
        ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage = ""

        'v2020.1
GetOutCompletely:

        ' bOkay is True only when the record was added and no error was reported.
        pfunIsSamRecordOkayForBonds = bOkay
    End Function
#End Region
End Class
