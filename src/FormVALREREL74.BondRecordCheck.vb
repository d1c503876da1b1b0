' Validates one delimited pasted row describing a bond and fills the shared samRecord fields from
' it. If every check passes, the record is packed onto almRecords and its index goes onto
' alIDindex. Rows are split on cmChar. Rows whose ID starts with # or GROUP, and RH- column-header
' rows, are handled as control rows and return without adding a bond. For a bond row, the first
' values are pushed into the form textboxes, then the textbox test and the per-column checks run
' in order, most of them only while the error text smr is still empty, and the effective rate and
' payment stream are computed last. Text collected in smr is written to sRTB2 at FinishTest and
' counted in iAmImportErrorCount, and the result is True only for a row that reached almRecords.
Partial Public Class FormVALREREL74
    Inherits MasterForm

    ''' <summary>
    ''' idorow is the row number used in messages, sRow is the raw pasted row and iActualRow is
    ''' passed on to the rate-change readers. All work happens in the form's shared samRecord
    ''' buffer, so each field is overwritten in place.
    ''' </summary>
    Private Function pfunIsSamRecordOkayForBonds(ByVal idorow As Integer, ByVal sRow As String, ByVal iActualRow As Integer) As Boolean

        ' Both the result and bOKsofar start False. Only the successful path near the end sets
        ' bOKsofar True, and FinishTest copies it into the result, so every GoTo FinishTest yields
        ' False.
        pfunIsSamRecordOkayForBonds = False
        Dim bOKsofar As Boolean = False
        Dim bColumnHeaderDoUpperCasing As Boolean = False
        Dim smr As String = ""
        ' Per-row shared state is cleared first: the coupon interest total, the EIR message that
        ' the rate and payment-stream calls may fill, and the worksheet name and row used in error
        ' headers.
        dMyCouponInterest = 0
        smRecalculatingCostBasisEIRerrormessage = ""

        sWorksheetName = ""
        sWorksheetRow = ""
        Dim cx(2) As String

        Try

            ' Splitting on cmChar with no limit gives one entry per pasted column. cx(0) is the
            ' ID/description, and cx(1) to cx(5) feed the principal, term, income, rate and
            ' payment textboxes.
            cx = Split(sRow, cmChar, -1, CompareMethod.Text)
            ' Field 41 holds a group name. It is blanked here and is set only when a later GROUP
            ' row stamps it into records that are already packed.
            samRecord(41) = "" 'importedimportant
            ' The cleaned, upper-cased ID is used only for the # and GROUP tests; field 30 keeps
            ' the original text. A row whose ID starts with # jumps to FinishTest with smr empty,
            ' so it is skipped without any error.
            Dim sID As String = UCase(modfunRemoveExcelCharacters(cx(0)))
            Dim iRecDays As Integer

            'begin basic record tests anything wrong, stop here
            If Len(sID) > 0 AndAlso sID.Substring(0, 1) = "#" Then
                GoTo FinishTest
            End If

            'test for "Group" in the description
            If Len(sID) > 4 Then
                ' The length test above guarantees five characters, so Substring(0, 5) cannot
                ' throw. Because sID is upper-cased, Group or group also matches. A GROUP row
                ' closes the current group and is never imported itself.
                If sID.Substring(0, 5) = "GROUP" Then

                    'this requires a final totals
                    If Group(1) = 0 Then
                        ' With nothing counted in Group(1) there is nothing to total, so the row
                        ' is dropped without resetting any group state.
                        Return False
                    End If
                    Try
                        iRecDays = ListView1.Items.Count
                        ' Totals are shown only when members remain after excluded records are
                        ' subtracted. For example, Group(1) = 5 with 2 exclusions shows totals,
                        ' but 3 with 3 does not. A display failure is swallowed, so the resets
                        ' below still run.
                        If Group(1) - iExcludedRecordsCount > 0 Then
                            Try
                                psubDisplayGroupTotals(cx(0), sRow)
                                'ok this is where we add the final group amount
                            Catch ex As Exception
                                ex.ToString()
                            End Try
                        End If
                        ' The discount and premium recognition sums and the exclusion count are
                        ' cleared so the next group starts from zero.
                        dGroupRecognitionDiscounts = 0
                        dGroupRecognitionPremiums = 0

                        iExcludedRecordsCount = 0


                        'now add the group totals to the end of each bond
                        'grab the last "count" bonds, add the groupname 
                        Dim ix As Integer
                        ' Group(1) is used as the number of bonds added since the group began, so
                        ' the last Group(1) packed records are its members. Each is unpacked into
                        ' samRecord, given the group name in field 41 and repacked in place.
                        ' Example: with 10 records and Group(1) = 3, indexes 7, 8 and 9 are
                        ' stamped. If there are fewer records than Group(1), none are stamped.
                        If Group(1) > 0 Then
                            If almRecords.Count >= Group(1) Then
                                Dim iJ As Integer
                                For iJ = almRecords.Count - Group(1) To almRecords.Count - 1
                                    modUnpack(almRecords(iJ))
                                    samRecord(41) = cx(0)
                                    almRecords(iJ) = modPack()
                                Next
                            End If
                        End If


                        ' Every Group counter is zeroed and the running totals are reset before
                        ' returning, so the next bond starts a new group. Because the current row
                        ' returns False, the samRecord buffer overwritten above is never packed.
                        ' An exception in this block is swallowed and falls through to the bond
                        ' checks below.
                        For ix = 0 To UBound(Group)
                            Group(ix) = 0
                        Next ix
                        psubZeroTheGroupTotals()
                        Return False
                    Catch
                    End Try

                End If
            End If

            'samRecord.(4) is sort order number

            If UBound(cx) < 5 Then GoTo FinishTest
            'begin basic record tests anything wrong, stop here
            If Trim(sRow.Replace(cmChar, "")) = "" Then GoTo FinishTest
            'Continue basic record tests anything wrong, stop here

            If bmOkayToImportMultipleWorksheets Then 'get sSingleWorksheetName using the dictionary where energy company, sheet, etc in on a single line
                ' When several workbooks or sheets were combined, the last column carries a tag of
                ' the form EFN/index/row. The index selects an entry of alExcelFileNamesAndSheets
                ' whose second cmChar-separated part is the sheet name, and the row part becomes
                ' sWorksheetRow. Any parse failure is swallowed and leaves both blank. With a
                ' single source, the global sheet name and the formatted idorow are used instead.
                If alExcelFileNamesAndSheets.Count > 1 Then
                    Try
                        Dim i As Integer
                        i = UBound(cx) '  split out the EFN and the row lib
                        If i > 1 Then 'this is for multiple workfiles that were combined into one  
                            Dim cEFN() As String
                            cEFN = Split(cx(i), "/", -1, CompareMethod.Text)
                            If cEFN(0) = "EFN" Then 'this is for multiple workfiles that were combined into one  
                                ' i is reused here: it now holds the file index taken from the
                                ' tag, not the last column index.
                                i = cEFN(1)
                                Dim ix As Integer, iActualRowFromSheet As Integer
                                ix = cEFN(2)
                                iActualRowFromSheet = ix
                                sWorksheetRow = cEFN(2)
                                cEFN = Split(alExcelFileNamesAndSheets.Item(i), cmChar, -1, CompareMethod.Text)
                                sWorksheetName = cEFN(1)
                            End If
                        End If
                    Catch exError As Exception
                    End Try
                Else
                    sWorksheetName = sSingleWorksheetName
                    sWorksheetRow = Format(idorow, "#,##0")
                End If
            End If


            ' Only rows with at least six columns that are not all delimiters reach this point.
            ' The day-count basis defaults to 360 and the payment frequency to 2; columns G and H
            ' may replace them below.
            samRecord(21) = "360" ' set the default to be 360 day months unless YearDays is entered and is 365 or 366 day year
            samRecord(20) = "2"  'this originally is pay twice per month.   This changes with the yield volatility section
            ' A blank ID becomes Row n, so the uniqueness test below still gets a distinct key.
            ' For example, a blank ID on row 12 is stored as Row 12.
            If Trim(cx(0)) = "" Then
                samRecord(30) = "Row " & idorow
            Else
                samRecord(30) = modfunRemoveExcelCharacters(cx(0))
            End If
            'begin column headers import
            'What does a column header look like from ExcelImport
            '// First test if Column Header OK to import and if it is a column header
            If bOKtoImportColumnHeaders AndAlso cx(0) <> "" Then 'this is a column header row then write the values and type into the array of arrays
                ' An ID beginning with RH- in any case marks a column header row. It is shown in
                ' ListView1 as the upper-cased prefix plus the rest as typed, with 11 blank
                ' sub-items, and its text is queued on alReDoArray with 0.00 interest. alIDindex
                ' gets RH instead of a record index. The header text stays in sImportHeader and is
                ' copied into field 32 of every later bond. For example, rh-Loans is shown as
                ' RH-Loans.
                Dim tstcx As String = modfunRemoveExcelCharacters(cx(0))
                If Len(tstcx) >= 3 Then
                    If UCase(tstcx.Substring(0, 3)) = "RH-" Then  'Then reduce the array by the datarow count
                        sImportHeader = UCase(tstcx.Substring(0, 3))
                        If Len(tstcx) > 3 Then
                            sImportHeader += tstcx.Substring(3)
                        End If
                        Try
                            Dim item As New ListViewItem(sImportHeader)
                            For d As Integer = 1 To 11
                                item.SubItems.Add(" ")
                            Next
                            modLVAdd(ListView1, item)
                            alIDindex.Add("RH")
                            alReDoArray.Add(sRow)
                            alPass1Interest.Add("0.00")
                            Return False 'this is not to be imported as a column header row
                        Catch ex As Exception
                        End Try
                        'ok need to save this array
                    End If
                End If
            End If

            'end column headers import

            Try
                ' A blank Term column drops the row without an error message or count.
                If Trim(cx(2)) = "" Then
                    Return False
                End If
            Catch
                Return pfunIsSamRecordOkayForBonds
            End Try

            ' Defaults are set for each numeric and account field: type Z, zero amounts,
            ' five-decimal rates, None for both accounts and a 100.00 call strike price. This way,
            ' columns the row leaves blank still pack as valid text.
            samRecord(1) = "0.00000"
            samRecord(2) = "0.00"
            samRecord(6) = "Z" 'set the type to be Z meaning break even
            samRecord(16) = "0.00000"   'this is the eir interest amount
            samRecord(15) = "0.00000"
            samRecord(4) = "0.00"
            samRecord(5) = "0.00"
            samRecord(9) = "None"
            samRecord(10) = "None"

            samRecord(13) = ""
            samRecord(24) = "0.00"  'original bond premiums 
            samRecord(25) = "0.00"  'original bond discounts
            samRecord(26) = "0.00"  'original bond accrued credit
            samRecord(27) = "0.00"  'original bond accrued debit
            samRecord(28) = "0.00"  'original bond principal balance
            samRecord(29) = "0.00"  'original bond book value
            samRecord(31) = ""
            ' Each bond carries the most recent RH- header seen in this import.
            samRecord(32) = sImportHeader
            samRecord(33) = "0.00"  'reversed cd27  31: original bond book value
            samRecord(34) = "0.00000"  'reversed cd28  32: EIR interest rate
            samRecord(36) = "0.00"
            samRecord(37) = ""
            samRecord(38) = "0.00000" 'reversed cd31 passthrough rate
            samRecord(39) = "0.00000" 'reversed cd29 Current Yield
            samRecord(40) = "0.00000" 'reversed cd30 Nominal Rate

            samRecord(42) = ""
            samRecord(43) = ""    'this is for the call date
            samRecord(44) = "100.00"  'this is for the call option strike price
            samRecord(45) = "0.00"  'this is for purchased interest
            samRecord(46) = "0.00"  'this is for sale proceeds
            samRecord(47) = "0.00"  'this is for the cash interest

            'now add the empty columns
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPrincipal, Trim(cx(1)))
            ' The principal, term, income, rate and payment values, with percent signs removed
            ' from rate and payment, go into the form textboxes so the textbox test below checks
            ' this row through them.
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxTerm, cx(2))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxIncome, cx(3))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxRate, Trim(cx(4).Replace("%", "")))

            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Trim(cx(5).Replace("%", "")))

            ' A blank payment is filled with 0.00 only in issue-cost or acquisition-cost mode;
            ' otherwise it stays blank for the textbox test to judge.
            If Trim(TboxPayment.Text) = "" Then  'we are going off to do an independent issue costs

                If bDoingIssueCosts Or bColumnFisIssueCosts Then
                    ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, "0.00")
                End If


            End If


            If Trim(TboxPayment.Text) = "" Then
                If bColumnFisAcquisitionCosts Then
                    ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, "0.00")
                End If


            End If

            ' GET ANY YEARDAYS ENTERED 3/17/2022
            Dim sommyYearDays As String = ""
            Dim iCx As Integer
            iCx = UBound(cx)
            Dim sYearDays As Double = 0


            ' Column G sets the day-count basis. Blank, zero or unparsable text becomes 360, and
            ' only 360, 365 or 366 are accepted. For example, 365 is stored in field 21, while 364
            ' adds an Invalid YearDays message and leaves field 21 at 360.
            If UBound(cx) > 5 Then 'set the year days
                Try
                    sYearDays = CDbl(cx(6))
                    If sYearDays = 0 Then
                        sYearDays = 360
                    End If
                Catch
                    sYearDays = 360
                End Try
                Select Case sYearDays
                    Case 360, 365, 366
                        samRecord(21) = Format(sYearDays, "#0")
                    Case Else
                        smr += "Invalid YearDays:" & cx(6) & smFeed
                End Select
            End If
            Try 'determine the payment frequency entered from clipboard
                ' With yield loading, column H may set the frequency to 1, 2 or 4; any other text
                ' is ignored and 2 stays. Without yield loading, the frequency is always 12.
                If bUseYield Then
                    samRecord(20) = "2"  'this originally is pay twice per month.   This changes with the yield volatility section
                    If UBound(cx) > 6 Then 'set the payment frequency
                        sommyYearDays = Trim(cx(7))
                        If sommyYearDays = "1" OrElse sommyYearDays = "2" OrElse sommyYearDays = "4" Then
                            samRecord(20) = sommyYearDays
                        End If
                    End If
                Else
                    samRecord(20) = "12"
                End If
            Catch
                smr += "Invalid payment frequency." & smFeed
            End Try

            'begin testing all textbox fields
            If smr = "" Then smr = pfuntesttextboxes()
            'end testing all textbox fields

            Dim isamRecord As Integer
            Dim sinvalidColn As String
            Dim siID As Integer
            siID = -1
            ' The ID in field 30 is registered before the remaining checks, so it stays registered
            ' even if this row fails later. Any later row with the same text is rejected.
            If alIDNumbers.Count > 0 Then
                siID = alIDNumbers.IndexOf(samRecord(30))
            End If
            If siID < 0 Then
                alIDNumbers.Add(samRecord(30))
            Else
                smr += "Column A ID/Description must be unique for each bond." & smFeed
                smr += "    If bonds are related, append ""-A"" or ""-2"" to the second." & smFeed
            End If
            sinvalidColn = "Invalid column "
            Dim [cdate] As String
            [cdate] = "" '// follow this earlysale date test the calldate will use it to test  is the earlysale date < calldate
            If smr = "" Then 'Set the Early Sale date
                If Not bmVALREREL53ColumnsAthruGonlyIsActive Then
                    ' The sale date is read from cx(17) (column R), or from cx(7) (column H) in
                    ' the VALREREL53 layout.
                    isamRecord = 16
                    If bmVALREREL53IsActive Then
                        isamRecord = 6
                    End If
                    If UBound(cx) > isamRecord Then
                        Try
                            If Trim(cx(isamRecord + 1)) <> "" Then
                                ' A parse failure is signalled through imError, which is copied
                                ' and reset before the message is built so the next date parse
                                ' starts clean. The sale date may equal the begin date (field 3)
                                ' but must fall before maturity (field 22). On any failure,
                                ' [cdate] is cleared so the call-date comparison and the
                                ' SaleProceeds check see no sale date.
                                [cdate] = ModDataTestImportDate(Trim(cx(isamRecord + 1)))
                                If imError <> 0 Then
                                    Dim ierror As Integer = imError
                                    imError = 0
                                    smr += sinvalidColn & isamRecord + 1 & " Early Sale/Redeem date: " & cx(isamRecord + 1) & smFeed _
                                    & "   " & modErrorMessage(ierror) & smFeed
                                    imError = 0
                                    [cdate] = ""
                                ElseIf modDateYYYY([cdate]) < modDateYYYY(samRecord(3)) Then
                                    smr += sinvalidColn & isamRecord + 1 & " Early Sale/Redeem date: " & ShowAnyDate([cdate]) & _
                                    " must be later than Begin Date: " & ShowAnyDate(samRecord(3)) & smFeed
                                    imError = 0
                                    [cdate] = ""
                                ElseIf modDateYYYY([cdate]) >= modDateYYYY(samRecord(22)) Then
                                    smr += sinvalidColn & isamRecord + 1 & " Early Sale/Redeem date: " & ShowAnyDate([cdate]) & _
                                    " must be earlier than Maturity Date: " & ShowAnyDate(samRecord(22)) & smFeed
                                    imError = 0
                                    [cdate] = ""
                                End If
                            End If
                        Catch
                            [cdate] = ""
                        End Try
                    End If

                    ' GainOnSale is read from the column numbered by iField36GainOnSaleIsActive.
                    ' Non-numeric text adds an error and resets field 36 to 0.00.
                    If Not bmVALREREL53ColumnsAthruGonlyIsActive AndAlso bField36GainOnSaleIsActive Then
                        If UBound(cx) >= iField36GainOnSaleIsActive Then
                            Try
                                If Trim(cx(iField36GainOnSaleIsActive)) <> "" Then 'we have a number
                                    Dim dX As Double = cx(iField36GainOnSaleIsActive)
                                    samRecord(36) = Format(dX, "#,##0.00")
                                End If
                            Catch
                                iCx = UBound(cx)
                                smr += sinvalidColn & iField36GainOnSaleIsActive & " GainOnSale: " & cx(iField36GainOnSaleIsActive) & smFeed
                                samRecord(36) = "0.00"
                            End Try
                        End If
                    End If

                    If Not bmVALREREL53IsActive Then
                        If UBound(cx) > 19 Then
                            smr += ModFASBConvertibleBonds.ModfunFASBConvertibleBondsTestField3738(cx(19), cx(20), samRecord(1))
                        Else
                            smr += ModFASBConvertibleBonds.ModfunFASBConvertibleBondsTestField3738("", "", samRecord(1))
                        End If
                    Else
                        If UBound(cx) > 8 Then
                            smr += ModFASBConvertibleBonds.ModfunFASBConvertibleBondsTestField3738(cx(8), cx(9), samRecord(1))
                        Else
                            smr += ModFASBConvertibleBonds.ModfunFASBConvertibleBondsTestField3738("", "", samRecord(1))
                        End If
                    End If
                Else
                    smr += ModFASBConvertibleBonds.ModfunFASBConvertibleBondsTestField3738("", "", samRecord(1))
                End If

            End If

            If smr = "" Then 'Set the Call date
                If Not bmVALREREL53ColumnsAthruGonlyIsActive Then
                    isamRecord = 20
                    If bmVALREREL53IsActive Then
                        isamRecord = 9
                    End If
                    ' The call date is read from cx(21) (column V), or from cx(10) (column K) in
                    ' the VALREREL53 layout.
                    If UBound(cx) > isamRecord Then 'set the early call date
                        Dim dDate As String = ""
                        Try
                            If Trim(cx(isamRecord + 1)) <> "" Then
                                ' Unlike the sale date, the call date must be strictly after the
                                ' begin date, as well as before maturity. When both dates survive,
                                ' the sale date must come before the call date unless
                                ' bmACalledCallableBondRequiresASaleDate is set. Field 43 receives
                                ' the call date, or blank when there is none or it was rejected.
                                dDate = ModDataTestImportDate(Trim(cx(isamRecord + 1)))
                                If imError <> 0 Then
                                    Dim ierror As Integer = imError
                                    imError = 0
                                    smr += sinvalidColn & isamRecord + 1 & " Call Date: " & cx(isamRecord + 1) & smFeed _
                                    & "   " & modErrorMessage(ierror) & smFeed
                                    imError = 0
                                    dDate = ""
                                Else
                                    If modDateYYYY(dDate) <= modDateYYYY(samRecord(3)) Then
                                        smr += sinvalidColn & isamRecord + 1 & " Call Date: " & ShowAnyDate(dDate) & _
                                        " must be later than Begin Date: " & ShowAnyDate(samRecord(3)) & smFeed
                                        imError = 0
                                        dDate = ""
                                    ElseIf modDateYYYY(dDate) >= modDateYYYY(samRecord(22)) Then
                                        smr += sinvalidColn & isamRecord + 1 & " Call Date: " & ShowAnyDate(dDate) & _
                                        " must be earlier than Maturity Date: " & ShowAnyDate(samRecord(22)) & smFeed
                                        imError = 0
                                        dDate = ""
                                    End If
                                    If [cdate] <> "" And dDate <> "" Then 'compare your earlySaleDate to the CallDate here
                                        If Not bmACalledCallableBondRequiresASaleDate Then
                                            If modDateYYYY([cdate]) >= modDateYYYY(dDate) Then
                                                smr += "Sale/Early Redeem date must be earlier than a Call Date." & smFeed
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            samRecord(43) = dDate
                        Catch
                            smr += isamRecord + 1 & " Call Date: " & cx(isamRecord + 1) & smFeed
                        End Try
                    End If

                    ' The call price comes from column W, or column L in the VALREREL53 layout,
                    ' and only in cost-basis mode outside issue costs. Values under 200 are taken
                    ' as a percent of face. Larger values are converted using face in field 2; for
                    ' example, 51,000 on a face of 50,000 gives 102.00000.
                    If bmUseCostBasis AndAlso Not bDoingIssueCosts AndAlso smr = "" Then
                        isamRecord = 21
                        If bmVALREREL53IsActive Then
                            isamRecord = 10
                        End If
                        If UBound(cx) > isamRecord Then 'set the early CallPrice Per Bond
                            Dim dCallPrice As Double = 100
                            Dim x As String
                            If Trim(cx(isamRecord + 1)) <> "" Then
                                Try
                                    dCallPrice = CDbl(cx(isamRecord + 1))
                                    If dCallPrice < 0 Then
                                        smr += sinvalidColn & isamRecord + 1 & " Call Price can not be negative: " & cx(isamRecord + 1) & smFeed
                                    End If
                                    If smr = "" Then
                                        If dCallPrice < 200 Then
                                            samRecord(44) = Format(dCallPrice, "#.00000")
                                        Else
                                            dCallPrice = dCallPrice / samRecord(2) * 100
                                            samRecord(44) = Format(dCallPrice, "#.00000")
                                        End If
                                        ' A call price other than par changes the type only when
                                        ' it is still Z: above 100 it becomes D, below 100 it
                                        ' becomes P. An existing P or D is kept.
                                        If dCallPrice <> 100 Then
                                            x = samRecord(6)
                                            Select Case x
                                                Case "P", "D"
                                                Case Else
                                                    'now to see if samrecord(6) is valid
                                                    If dCallPrice > 100 Then
                                                        samRecord(6) = "D"
                                                    ElseIf dCallPrice < 100 Then
                                                        samRecord(6) = "P"
                                                    End If
                                            End Select
                                        End If
                                    End If
                                Catch
                                    smr += sinvalidColn & isamRecord + 1 & " Call Price: " & cx(isamRecord + 1) & smFeed
                                End Try
                            End If
                        End If
                    End If
                End If

            End If


            If smr = "" Then 'Set the Purchased interest
                ' Purchased interest is stored before the negative test, so a negative value is
                ' written to field 45 while its message fails the row. The message includes the
                ' year taken from characters 7 to 10 of sWasDate.
                If bField45Active Then
                    If UBound(cx) >= ifield45Column Then
                        Try 'Purchased interest  field 45
                            If Trim(cx(ifield45Column)) <> "" Then
                                Dim dY As Double = CDbl(cx(ifield45Column))
                                samRecord(45) = Format(dY, "#,##0.00")
                                If dY < 0 Then
                                    smr += "PurchasedInterest" & sWasDate.Substring(6, 4) & " can not be negative: " & cx(ifield45Column) & smFeed
                                End If
                            End If
                        Catch
                            smr += "Invalid PurchasedInterest: " & cx(ifield45Column) & smFeed
                        End Try
                    End If
                End If


                ' Sale proceeds need a sale date and a GainOnSale that is blank or zero. Field 46
                ' is set only when a sale date exists. Comparing field 36 with 0 relies on VB
                ' converting its text, so 0.00 counts as zero.
                If bField46Active Then
                    Try
                        If UBound(cx) >= ifield46Column Then
                            Try 'set the value into the samRecord(46)
                                If Trim(cx(ifield46Column)) <> "" Then
                                    Dim dproceeds As Double = CDbl(cx(ifield46Column))
                                    If [cdate] <> "" Then
                                        samRecord(46) = Format(dproceeds, "#,##0.00")
                                        If dproceeds <> 0 AndAlso samRecord(36) <> 0 Then
                                            smr += "A SaleProceeds requires column GainOnSale to be blank." & smFeed
                                        End If
                                    Else
                                        smr += "A SaleProceeds requires a Sale date " & smFeed
                                    End If
                                End If
                            Catch
                                smr += "Invalid SaleProceeds: " & cx(ifield46Column) & smFeed
                            End Try
                        End If
                    Catch
                    End Try
                End If


                ' Cash interest is read only when everything above passed, and it uses the same
                ' store-then-check order as purchased interest.
                If smr = "" AndAlso bField47Active Then
                    Try
                        If UBound(cx) >= ifield47Column Then
                            Try 'cash interest field 47
                                If Trim(cx(ifield47Column)) <> "" Then
                                    Dim dY As Double = CDbl(cx(ifield47Column))
                                    samRecord(47) = Format(dY, "#,##0.00")
                                    If dY < 0 Then
                                        smr += "CashInterest" & sWasDate.Substring(6, 4) & " can not be negative: " & cx(ifield47Column) & smFeed
                                    End If
                                End If
                            Catch
                                smr += "Invalid CashInterest" & sWasDate.Substring(6, 4) & ": " & cx(ifield47Column) & smFeed
                            End Try
                        End If
                    Catch
                    End Try
                End If
            End If


            ' These are the default par account names; columns M and N may replace them below.
            Dim debit As String = "ParDebit", credit As String = "ParCredit"


            If smr = "" Then 'CD16
                ' In issue-cost mode, column O holds the cost and the bond is rebuilt around face
                ' (field 2). With a face of 100,000, a cost of 2,000 gives type P, field 5 =
                ' 2,000.00, field 29 = 102,000.00 and field 28 = 102.00000. A cost of -2,000 gives
                ' type D, field 4 = 2,000.00, field 29 = 98,000.00 and field 28 = 98.00000. A zero
                ' cost leaves type Z and book value equal to face.
                If bDoingIssueCosts Then
                    Dim dIssueCosts As Double = 0
                    If UBound(cx) > 13 Then
                        Try
                            If Trim(cx(14)) <> "" Then
                                dIssueCosts = CDbl(Trim(cx(14)))
                            End If
                        Catch
                            dIssueCosts = 0
                            smr += "Invalid Column O Issue Cost: " & cx(14) & smFeed
                        End Try
                    End If
                    samRecord(6) = "Z"
                    samRecord(4) = "0.00"
                    samRecord(5) = "0.00"
                    samRecord(8) = "0.00"
                    samRecord(27) = samRecord(2)    'cd20 Coupon Interest but use Face
                    samRecord(28) = "100.00000" 'cd22 yield then goes into array position 28
                    samRecord(29) = samRecord(2)    'cd28 prin=face, para=0  but use face
                    If dIssueCosts > 0 Then
                        samRecord(6) = "P"
                        samRecord(5) = Format(dIssueCosts, "#,##0.00")
                        samRecord(29) = Format(CDbl(samRecord(2)) + dIssueCosts, "#,##0.00")
                        samRecord(28) = samRecord(29)   'cd20 Coupon Interest
                        samRecord(8) = Format(dIssueCosts, "#,##0.00")
                    End If
                    If dIssueCosts < 0 Then
                        samRecord(6) = "D"
                        dIssueCosts = dIssueCosts * -1
                        samRecord(4) = Format(dIssueCosts, "#,##0.00")
                        samRecord(29) = Format(CDbl(samRecord(2)) - dIssueCosts, "#,##0.00")
                        samRecord(28) = samRecord(29)   'cd20 Coupon Interest
                        samRecord(8) = Format(dIssueCosts, "#,##0.00")
                    End If
                    samRecord(33) = samRecord(29)   'cd31 boookvalue
                    If dIssueCosts <> 0 Then
                        Try
                            ' Field 28 held the adjusted book value. Dividing it by face and
                            ' multiplying by 100 makes it a percentage, and a failed conversion
                            ' falls back to par.
                            samRecord(28) = Format(CDbl(samRecord(28)) / CDbl(samRecord(2)) * 100, "#0.00000")   'cd20 Coupon Rate
                        Catch
                            samRecord(28) = "100.00000"
                        End Try
                    End If
                End If


                ' The effective rate is computed only when not loading yields, and a result below
                ' -9999 is treated as failure. Fields 16 and 34 both receive the rate. Any message
                ' the calculation left in smRecalculatingCostBasisEIRerrormessage moves into smr
                ' and is cleared.
                If Not bUseYield Then '  we calculate the  interest rate ONLY when we are NOT loading pass thru rate
                    dEIR = modfunFASBBondCalculateRate()
                    If dEIR < -9999 Then
                        smr += "Effective interest rate could not be calculated" & smFeed
                    Else
                        samRecord(16) = Format(dEIR, "#0.00000")
                        samRecord(34) = samRecord(16)
                    End If
                    If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                        smr += smRecalculatingCostBasisEIRerrormessage
                        smRecalculatingCostBasisEIRerrormessage = ""
                    End If
                End If
            End If

            'end testing EIR retur

            'ok now we can test the income accounts and premium accounts
            If smr = "" Then

                ' The default accounts depend on type and RB6. P pairs MyPremiums with MyIncome or
                ' MyExpense, and D pairs MyDiscounts with the opposite choice. A Z bond keeps
                ' None.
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

                ' Accrual starts at the begin date in field 3 unless column J supplies another
                ' date.
                Dim accruefrom As String = samRecord(3)
                Dim accruecredit As String = "AccrualCredit"
                Dim accruedebit As String = "AccrualDebit"

                If Not bmVALREREL53IsActive Then
                    If UBound(cx) > 6 Then
                        If Trim(cx(7)) <> "" Then 'now set the 10 column  symbol default here for   AccruedIncome column F new symbol at 10 column j
                            samRecord(9) = Trim(cx(7))
                        End If
                    End If

                    If UBound(cx) > 7 Then
                        If Trim(cx(8)) <> "" Then
                            samRecord(10) = Trim(cx(8))
                        End If
                    End If

                    If bDoingIssueCosts Then
                        samRecord(9) = "MyCostsP&LAccount"
                        samRecord(10) = "MyCostsDeferralAccount"
                        If UBound(cx) > 14 Then  'set income account
                            If Trim(cx(15)) <> "" Then
                                samRecord(9) = Trim(cx(15))
                            End If
                        End If
                        If UBound(cx) > 15 Then  'now set the 10 column  symbol
                            If Trim(cx(16)) <> "" Then
                                samRecord(10) = Trim(cx(16))
                            End If
                        End If
                    End If

                    If UBound(cx) > 9 Then
                        If Trim(cx(10)) <> "" Then
                            accruecredit = cx(10)
                        End If
                    End If
                    If UBound(cx) > 10 Then
                        If Trim(cx(11)) <> "" Then
                            accruedebit = cx(11)
                        End If
                    End If

                    If UBound(cx) > 11 Then
                        If Trim(cx(12)) <> "" Then
                            credit = cx(12)
                        End If
                    End If
                    If UBound(cx) > 12 Then
                        If Trim(cx(13)) <> "" Then
                            debit = cx(13)
                        End If
                    End If

                    If Not bmVALREREL53IsActive Then
                        If UBound(cx) > 8 Then
                            If Trim(cx(9)) <> "" Then
                                ' An invalid AccrueFrom date adds a message and fails the row,
                                ' since smr is no longer empty.
                                accruefrom = ModDataTestImportDate(cx(9))
                                If imError <> 0 Then
                                    Dim ierror As Integer = imError
                                    imError = 0
                                    smr += "Invalid AccrueFrom date: " & cx(9) & smFeed & "   " & modErrorMessage(ierror) & smFeed
                                    imError = 0
                                End If
                            End If
                        End If
                    End If
                End If

                Dim sRateChange As String = ""
                ' Both rate-change readers pull changes for iActualRow from alPastedArray, tagged
                ' P and R. The second runs only when the first reported nothing.
                If smr = "" AndAlso bmCostBasisRateChangeOkay Then
                    sRateChange = modfunFASBChangesIntoBondArray("P", iActualRow, alPastedArray) 'getrateschanges
                    If Trim(sRateChange) <> "" Then
                        smr += sRateChange
                    End If
                End If

                If smr = "" AndAlso bmCostBasisRateChangeOkay Then
                    sRateChange = ""
                    sRateChange = modfunFASBChangesIntoBondArrayRates("R", iActualRow, alPastedArray) 'GetRatesChanges
                    If Trim(sRateChange) <> "" Then
                        smr += sRateChange
                    End If
                End If



                If smr = "" Then
                    ' Field 13 packs the accrual start, accrual credit, accrual debit, par debit
                    ' and par credit, in that order, joined by smdot. Field 31 keeps the sale
                    ' date.
                    samRecord(13) = accruefrom & smdot & accruecredit & smdot & accruedebit & smdot & debit & smdot & credit
                    samRecord(31) = [cdate]
                    ' Each payment-stream entry is a cmChar-separated line whose first part is a
                    ' date and whose third part is an amount.
                    Dim sPaymentStream As ArrayList = modfunFASBConvertibleBondPaymentStream(bUseYield, sCalcDate, [cdate])
                    If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                        smr += smRecalculatingCostBasisEIRerrormessage
                        smRecalculatingCostBasisEIRerrormessage = ""
                    End If
                    If smr = "" Then 'now find out if this is a maturity during the year and add the coupon interest to the new array 
                        Try
                            dMyCouponInterest = 0
                            If sPaymentStream.Count > 0 Then
                                Dim csplit() As String = Split(sPaymentStream(sPaymentStream.Count - 1), cmChar, -1, CompareMethod.Text)
                                ' On the first pass, the coupon interest is the amount of the last
                                ' entry. On the second pass, it sums entries dated from sWasDate
                                ' through sCalcDate and stops at the first entry after sCalcDate,
                                ' so the stream must be in date order. For example, with entries
                                ' in March, June and September, sWasDate in April and sCalcDate in
                                ' August, only June is added. Errors leave the total at what was
                                ' summed so far.
                                If bThisIsSecondPass = False Then
                                    dMyCouponInterest = csplit(2)
                                Else
                                    For i As Integer = 0 To sPaymentStream.Count - 1
                                        csplit = Split(sPaymentStream(i), cmChar, -1, CompareMethod.Text)
                                        If modDateYYMM(csplit(0)) >= modDateYYMM(sWasDate) Then
                                            If modDateYYMM(csplit(0)) > modDateYYMM(sCalcDate) Then
                                                Exit For
                                            Else
                                                dMyCouponInterest += CDec(csplit(2))
                                            End If
                                        End If

                                    Next
                                End If
                            End If
                        Catch
                        End Try


                        Dim bMatured As Boolean = False

                        ' A bond counts as matured when its maturity date or call date is on or
                        ' before sCalcDate. Otherwise, it counts as matured early when its sale
                        ' date is. Either way, a * is appended to field 30 after the ID was
                        ' registered, so the marker does not affect duplicate detection.
                        If modDateYYMM(samRecord(22)) <= modDateYYMM(sCalcDate) Then
                            bMatured = True 'has the bond matured
                        ElseIf samRecord(43) <> "" Then
                            If modDateYYMM(samRecord(43)) <= modDateYYMM(sCalcDate) Then
                                bMatured = True 'has the bond matured
                            End If
                        End If
                        If bMatured Then
                            iMatured += 1
                            samRecord(30) &= "*"
                        ElseIf [cdate] <> "" Then
                            If modDateYYMM([cdate]) <= modDateYYMM(sCalcDate) Then
                                iMaturedEarly += 1
                                samRecord(30) &= "*"
                            End If

                        End If
                        ' In cost-basis accounting, a bond sold before 01/01 of the sWasDate year
                        ' is closed and any GainOnSale is cleared to 0.00. If the GainOnSale
                        ' column is active, the prior-year-sale flag is set and its counter is
                        ' raised.
                        If bmCostBasisAccounting Then
                            If Trim(samRecord(31)) <> "" Then
                                Dim sBeginOfYear As String = "01/01/" & sWasDate.Substring(6, 4)
                                Dim bClosed As Boolean = False
                                If Trim(samRecord(31)) <> "" Then
                                    If modDateYYMM(samRecord(31)) < modDateYYMM(sBeginOfYear) Then
                                        bClosed = True
                                    End If
                                End If
                                If bClosed Then
                                    If samRecord(36) <> 0 Then
                                        If bField36GainOnSaleIsActive Then
                                            bField47CashBasisBondWasSoldinaPriorYear = True
                                            iField47CashBasisBondWasSoldinaPriorYear += 1
                                        End If
                                        samRecord(36) = "0.00"
                                    End If
                                End If
                            End If
                        End If

                        ' This is the only place a bond is added. The packed samRecord goes onto
                        ' almRecords and its index onto alIDindex, so alIDindex holds either
                        ' record indexes or RH.
                        almRecords.Add(modPack())
                        alIDindex.Add(CStr(almRecords.Count - 1))

                        bOKsofar = True
                    End If

                End If
            End If


        Catch ex As Exception
            ' An unexpected exception becomes part of the error text, so FinishTest reports and
            ' counts it like a validation error.
            smr &= ex.ToString & smFeed
            bOKsofar = False
        End Try
FinishTest:

        If bColumnHeaderDoUpperCasing Then
            qsubDoing(False, "")
        End If

        Dim smDMY As String = samRecord(3) & "  -  " & samRecord(22)

        ' Errors are reported only when idorow is positive. With one source, the header names the
        ' row; otherwise it names the ID plus the sheet and row from the EFN tag.
        If smr <> "" And idorow > 0 Then  '  column header needs a number greater than 0
            If alExcelFileNamesAndSheets.Count < 2 Then
                sRTB2 &= cmRed & cmBold & "ERROR for the bond on Row " & idorow & smFeed
            Else
                sRTB2 &= cmRed & cmBold & "ERROR for: " & cx(0) & smFeed
                If sRTB2 <> "" Then
                    sRTB2 &= "   Sheet: " & sWorksheetName & smFeed
                    sRTB2 &= "     Row: " & sWorksheetRow & smFeed
                End If
            End If
            ' When Copy from row is not 1 and the failing row is that first copied row, a hint is
            ' added. A non-numeric Copy from row value is ignored.
            If Trim(TboxCopyRow.Text) <> "1" Then
                Try
                    Dim rowtest As Integer = TboxCopyRow.Text
                    If idorow = rowtest Then
                        sRTB2 &= "     NOTE: If the first copied row is a column header row, ""Copy from row"" (above) must be set to ""1"" in order for the system to treat as text." & smFeed
                    End If
                Catch
                End Try
            End If
            sRTB2 &= smr
            bOKsofar = False
            ' Each reported row adds one to iAmImportErrorCount. Rows with errors but an idorow of
            ' 0 or less are neither reported nor counted, though they still return False.
            iAmImportErrorCount += 1
        End If
        ' The EIR message is cleared on every path through FinishTest so it cannot carry into the
        ' next row.
        smRecalculatingCostBasisEIRerrormessage = ""
        pfunIsSamRecordOkayForBonds = bOKsofar
    End Function


End Class
