' Checks one pasted spreadsheet row at a time for the bond import on this form, packs each row
' that passes into almRecords, and also starts the threaded printing of the list view.
' pfunIsSamRecordOkayForBonds splits a row into cells and handles comment rows, GROUP subtotal
' rows and RH- header rows. For a bond row it fills the shared samRecord fields from the columns
' and from defaults, and collects every problem in one message string; only a row that ends with
' no messages is packed. GROUP and RH- rows add list view rows with marker entries in alIDindex
' and alPass1Interest, while an accepted bond adds its almRecords index to alIDindex. The
' form-level counters, sImportHeader and alIDNumbers carry state from one row to the next.
Imports System.Threading
Partial Public Class FormVALREREL44
    Inherits MasterForm

    ''' <summary>
    ''' A new ID is added here when a row reaches the uniqueness check, even if that row fails
    ''' later, so a repeat of the same column A value on a later row is reported as a duplicate.
    ''' </summary>
    Dim alIDNumbers As ArrayList

    ''' <summary>
    ''' When True, a row whose column A starts with RH- in any case is treated as a report header
    ''' row rather than a bond.
    ''' </summary>
    Dim bOKtoImportColumnHeaders As Boolean
    ''' <summary>
    ''' Holds the last RH- header seen. It is kept across rows and copied into samRecord(32) of
    ''' every later bond.
    ''' </summary>
    Dim sImportHeader As String
    ''' <summary>
    ''' Counts accepted bonds whose maturity month, or whose column R early maturity month, is on or
    ''' before the month of sCalcDate. Each such bond also gets an asterisk added to its ID.
    ''' </summary>
    Dim iMatured, iMaturedEarly As Integer
    ''' <summary>
    ''' Issue-cost mode: column O holds the cost, columns P and Q hold the account names, and a
    ''' blank payment is taken as 0.00.
    ''' </summary>
    Dim bDoingIssueCosts As Boolean
    Dim bUseReportView As Boolean

    ''' <summary>
    ''' Effective interest rate from modfunFASBBondCalculateRate. A value below -9999 is treated as
    ''' a failed calculation.
    ''' </summary>
    Dim dEIR As Double

    ''' <summary>
    ''' Returns True only when the row became a new packed record in almRecords; comment, blank,
    ''' short, GROUP, RH- and blank column C rows all return False. The Exit Function paths skip the
    ''' final error block, so those rows are never reported, while Exit Try paths reach it with
    ''' whatever smsg holds.
    ''' </summary>
    Private Function pfunIsSamRecordOkayForBonds(ByVal idorow As Integer, ByVal sRow As String, iActualRow As Integer) As Boolean

        pfunIsSamRecordOkayForBonds = False
        Dim bAdded As Boolean = False
        Dim bDoingGroup As Boolean = False
        Dim smsg As String = ""
        Dim i As Integer
        Try

            ' Column A is cAr(0), column B is cAr(1), and so on. The group tag samRecord(41) is
            ' cleared so the previous row's value does not carry over.
            Dim cAr() As String = Split(sRow, cmChar, -1, CompareMethod.Text)
            samRecord(41) = ""

            Dim sphrase As String = UCase(modfunRemoveExcelCharacters(cAr(0)))
            If Len(sphrase) > 0 Then
                ' A # in column A marks a comment row. Exit Try reaches the final block with no
                ' message, so the row returns False without an error.
                If sphrase.Substring(0, 1) = "#" Then
                    Exit Try
                End If
            End If


            If Len(sphrase) > 4 Then
                ' A GROUP row closes the running subtotal held in Group. If the count in Group(1)
                ' is zero, the row is ignored.
                If sphrase.Substring(0, 5) = "GROUP" Then
                    If Group(1) = 0 Then
                        pfunIsSamRecordOkayForBonds = False
                        Exit Function
                    End If

                    ' An exception anywhere in this block is swallowed, and the row then falls
                    ' through to the ordinary bond checks below.
                    Try

                        ' The subtotal rows are shown only if some records in the group were not
                        ' excluded. For example, Group(1)=5 with iExcludedRecordsCount=5 shows
                        ' nothing, but the records are still tagged and Group is still reset.
                        If Group(1) - iExcludedRecordsCount > 0 Then
                            Try
                                ' Turns the sum in Group(10) into the weighted figure shown on the
                                ' subtotal row by dividing it by Group(9). If the division throws,
                                ' 0 is shown.
                                Group(10) /= Group(9)
                            Catch
                                Group(10) = 0
                            End Try
                            Dim lvi As New ListViewItem(cAr(0))
                            lvi.BackColor = ModColorST1
                            With lvi
                                .SubItems.Add("Count: " & Group(1))
                                .SubItems.Add(Format(Group(2), "#,##0.00"))
                                .SubItems.Add(Format(Group(3), "#,##0.00"))
                                .SubItems.Add(Format(Group(4), "#,##0.00"))
                                .SubItems.Add(Format(Group(5), "#,##0.00"))
                                .SubItems.Add(Format(Group(6), "#,##0.00"))
                                .SubItems.Add(Format(Group(7), "#,##0.00"))
                                .SubItems.Add(" ")
                                .SubItems.Add("$Weighted:")
                                .SubItems.Add(Format(Group(10), "#0.00000"))
                                .SubItems.Add("")
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, pfunLVBlue(lvi, 3, "3", False))

                            lvi = New ListViewItem(" ")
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
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)

                            ' One marker pair for the subtotal row and one for the spacer row,
                            ' which keeps alIDindex and alPass1Interest in step with the rows of
                            ' ListView1.
                            alIDindex.Add("Group")
                            alPass1Interest.Add("0.00")

                            alIDindex.Add("Group")
                            alPass1Interest.Add("0.00")

                        End If

                        ' Added twice, once for each subtotal list row, even when those rows were
                        ' not shown above.
                        alReDoArray.Add(sRow)
                        alReDoArray.Add(sRow)
                        iExcludedRecordsCount = 0

                        ' Tags the last Group(1) records, the ones packed since the previous GROUP
                        ' row, with this row's column A in samRecord(41). For example, with 12
                        ' records and Group(1)=3, indexes 9 to 11 are unpacked, tagged and packed
                        ' again.
                        If Group(1) > 0 AndAlso almRecords.Count >= Group(1) Then
                            Dim ibeg As Integer = almRecords.Count - CInt(Group(1))
                            For i = ibeg To almRecords.Count - 1
                                modUnpack(almRecords(i))
                                samRecord(41) = cAr(0)
                                almRecords(i) = modPack()
                            Next
                        End If
                        Dim ik As Integer = 0
                        ' Clears every Group element so the next group's totals start from zero.
                        For ik = 0 To UBound(Group)
                            Group(ik) = 0
                        Next
                        Exit Function
                    Catch

                    End Try

                End If
            End If

            ' A row with fewer than six cells (columns A to F) is not a bond and returns False
            ' silently.
            If UBound(cAr) < 5 Then
                Exit Try
            End If

            'blank row
            If Trim(sRow.Replace(cmChar, "")) = "" Then
                Exit Try
            End If

            ' Defaults of 360 year days and frequency 2, which columns G and H may override below.
            samRecord(21) = "360"   ''must be 360, 365, 366 for VALREREL44 load
            samRecord(20) = "2"

            ' When column A is blank, the ID falls back to the row number, for example "Row 7".
            If Trim(cAr(0)) = "" Then
                samRecord(30) = "Row " & idorow
            Else
                samRecord(30) = modfunRemoveExcelCharacters(cAr(0))
            End If

            If bOKtoImportColumnHeaders Then
                If cAr(0) <> "" Then
                    Dim spg As String = modfunRemoveExcelCharacters(cAr(0))
                    If Len(spg) >= 3 Then
                        ' Only the prefix is uppercased, so "rh-Long term" is stored as "RH-Long
                        ' term".
                        If UCase(spg.Substring(0, 3)) = "RH-" Then
                            sImportHeader = UCase(spg.Substring(0, 3))
                            If Len(spg) > 3 Then
                                sImportHeader &= spg.Substring(3)
                            End If
                            Try
                                Dim lvi As New ListViewItem(sImportHeader)
                                For i = 1 To 11
                                    lvi.SubItems.Add(" ")
                                Next
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                ' The RH marker keeps alIDindex aligned with the list row just
                                ' added. The row then returns False without an error.
                                alIDindex.Add("RH")
                                alReDoArray.Add(sRow)
                                alPass1Interest.Add("0.00")
                                pfunIsSamRecordOkayForBonds = False
                                Exit Function
                            Catch
                            End Try
                        End If
                    End If
                End If
            End If

            Try
                ' A blank column C ends the row with False and no error message.
                If Trim(cAr(2)) = "" Then
                    'par
                    pfunIsSamRecordOkayForBonds = False
                    Exit Function
                End If
            Catch
                pfunIsSamRecordOkayForBonds = False
                Exit Function
            End Try


            ' Resets every field this routine may set, so values from the previous row cannot leak
            ' into this one. In samRecord(6), Z is kept when no issue-cost premium (P) or discount
            ' (D) applies.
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
            samRecord(31) = ""   '4.6.2021
            ' Stamps the most recent RH- header onto this bond.
            samRecord(32) = sImportHeader
            samRecord(36) = "0.00"
            samRecord(37) = ""
            samRecord(38) = "0.00000"
            samRecord(39) = "0.00000"
            samRecord(40) = "0.00000"
            samRecord(42) = ""

            ' Columns B to F are placed in the text boxes, with % stripped from the rate and the
            ' payment, for pfuntesttextboxes to check below.
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPrincipal, Trim(cAr(1)))   'Principal
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxTerm, cAr(2))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxIncome, cAr(3))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxRate, Trim(cAr(4).Replace("%", "")))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Trim(cAr(5).Replace("%", "")))

            ' In issue-cost mode, a blank payment becomes 0.00.
            If Trim(TboxPayment.Text) = "" AndAlso Trim(TboxPayment.Text) = "" AndAlso (bDoingIssueCosts Or bColumnFisIssueCosts) Then
                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, "0.00")
            End If
            Dim sbasis As String = ""
            Dim iup As Integer = UBound(cAr)
            Dim itestdouble As Double = 0

            ' Column G is year days, and a value of 0 becomes 360. A blank or non-numeric value
            ' throws on conversion and is forced to 1, so it is reported as invalid. For example,
            ' 365 stores "365".
            If UBound(cAr) > 5 Then
                Try
                    itestdouble = cAr(6)
                    If itestdouble = 0 Then
                        itestdouble = 360
                    End If
                Catch
                    itestdouble = 1 'force error
                End Try
                Select Case itestdouble
                    Case 360, 365, 366
                        samRecord(21) = Format(itestdouble, "#0")
                    Case Else
                        smsg &= "Invalid YearDays:" & cAr(6) & smFeed
                End Select
            End If

            Try
                ' In yield mode, column H may set the frequency to 1, 2 or 4, and any other value
                ' leaves 2. Column H is also read later as an account-name override.
                If bUseYield Then
                    samRecord(20) = "2"
                    If UBound(cAr) > 6 Then
                        sbasis = Trim(cAr(7))
                        If sbasis = "1" OrElse sbasis = "2" OrElse sbasis = "4" Then
                            samRecord(20) = sbasis
                        End If
                    End If
                Else
                    samRecord(20) = "12"  'must be set to 12 for purchases to be calculated as continous
                End If
            Catch
                smsg &= "Invalid payment frequency." & smFeed
            End Try

            ' smsg gathers every problem for the row. Any text in it blocks each later step that
            ' checks smsg = "".
            smsg &= pfuntesttextboxes()


            Dim ibuy As Integer = -1
            ' IndexOf compares the exact ID text, so "Bond1" and "bond1" count as different IDs.
            If alIDNumbers.Count > 0 Then
                ibuy = alIDNumbers.IndexOf(samRecord(30))
            End If
            If ibuy < 0 Then
                alIDNumbers.Add(samRecord(30))
            Else
                smsg &= "Column A ID/Description must be unique for each bond." & smFeed
                smsg &= "    If bonds are related, append ""-A"" or ""-2"" to the second." & smFeed
            End If


            Dim sdate As String = ""
            If smsg = "" Then
                ' Columns R to U are read only when bmVALREREL53ColumnsAthruGonlyIsActive is False.
                If bmVALREREL53ColumnsAthruGonlyIsActive = False Then
                    ' The column R early maturity date must parse and fall strictly between
                    ' samRecord(3) and samRecord(22), compared through modDateYYYY. imError is
                    ' cleared after each read so the next check starts clean. An exception leaves
                    ' sdate blank with no message.
                    If UBound(cAr) > 16 Then
                        Try
                            If Trim(cAr(17)) <> "" Then
                                sdate = ModDataTestImportDate(Trim(cAr(17)))    'mdy
                                If imError <> 0 Then
                                    Dim iwas As Integer = imError
                                    imError = 0
                                    smsg &= "Invalid Column R Early Maturity date: " & cAr(17) & smFeed & "   " & modErrorMessage(iwas) & smFeed
                                    imError = 0
                                    sdate = ""
                                Else
                                    sdate = ChangeToMDY(sdate)
                                    If modDateYYYY(sdate) <= modDateYYYY(samRecord(3)) Then
                                        smsg &= "Column R Early Maturity date: " & ShowAnyDate(sdate) & " must be later than Begin Date: " & ShowAnyDate(samRecord(3)) & smFeed
                                        imError = 0
                                        sdate = ""
                                    ElseIf modDateYYYY(sdate) >= modDateYYYY(samRecord(22)) Then
                                        smsg &= "Column R Early Maturity date: " & ShowAnyDate(sdate) & " must be earlier than Maturity Date: " & ShowAnyDate(samRecord(22)) & smFeed
                                        imError = 0
                                        sdate = ""
                                    End If
                                End If
                            End If
                        Catch
                            sdate = ""
                        End Try
                    End If

                    Dim dgain As Double
                    ' Column S is the gain on sale; for example, 1234.5 is stored as "1,234.50".
                    If UBound(cAr) > 17 Then
                        Try
                            If Trim(cAr(18)) <> "" Then
                                dgain = cAr(18)
                                samRecord(36) = Format(dgain, "#,##0.00")
                            End If
                        Catch
                            smsg &= "Invalid Column S GainOnSale: " & cAr(18) & smFeed
                            samRecord(36) = "0.00"
                        End Try
                    End If


                    ' Columns T and U go to the convertible bond field test only when the row
                    ' reaches column U. When this block is off, empty strings are tested instead.
                    If UBound(cAr) > 19 Then
                        smsg &= ModFASBConvertibleBonds.ModfunFASBConvertibleBondsTestField3738(cAr(19), cAr(20), samRecord(1))
                    End If
                Else
                    smsg &= ModFASBConvertibleBonds.ModfunFASBConvertibleBondsTestField3738("", "", samRecord(1))
                End If
            End If

            If smsg = "" Then

                If bDoingIssueCosts Then
                    Dim dIssueCodt As Double = 0
                    Dim sissue As String
                    ' Column O is the issue cost. A positive cost makes the bond a premium (P) and
                    ' a negative cost makes it a discount (D).
                    If UBound(cAr) > 13 Then
                        Try
                            If Trim(cAr(14)) <> "" Then
                                sissue = Trim(cAr(14))
                                dIssueCodt = sissue
                            End If
                        Catch
                            dIssueCodt = 0
                            smsg &= "Invalid Column O Issue Cost: " & cAr(14) & smFeed
                        End Try
                    End If

                    samRecord(6) = "Z"
                    samRecord(4) = "0.00"
                    samRecord(5) = "0.00"
                    samRecord(8) = "0.00"
                    samRecord(27) = samRecord(2)
                    samRecord(28) = "100.00000"
                    samRecord(29) = samRecord(2)
                    ' Trace: with par samRecord(2) of 100,000.00 and a cost of 2,500, field 5 is
                    ' "2,500.00", field 29 is "102,500.00" and field 28 becomes 102500/100000*100
                    ' = "102.50000". A cost of -2,500 gives D, with 97,500.00 and 97.50000. A zero
                    ' cost leaves fields 27 and 29 at par and field 28 at 100.00000.
                    If dIssueCodt > 0 Then
                        samRecord(6) = "P"
                        samRecord(5) = Format(dIssueCodt, "#,##0.00")
                        samRecord(29) = Format(CDbl(samRecord(2)) + dIssueCodt, "#,##0.00")
                        samRecord(28) = samRecord(29)
                        samRecord(8) = Format(dIssueCodt, "#,##0.00")
                    End If
                    If dIssueCodt < 0 Then
                        samRecord(6) = "D"
                        dIssueCodt *= -1
                        samRecord(4) = Format(dIssueCodt, "#,##0.00")
                        samRecord(29) = Format(CDbl(samRecord(2)) - dIssueCodt, "#,##0.00")
                        samRecord(28) = samRecord(29)
                        samRecord(8) = Format(dIssueCodt, "#,##0.00")
                    End If

                    If dIssueCodt <> 0 Then
                        Try
                            samRecord(28) = Format(CDbl(samRecord(28)) / CDbl(samRecord(2)) * 100, "#0.00000")
                        Catch
                            samRecord(28) = "100.00000"
                        End Try
                    End If
                End If

                If bUseYield = False Then  'do yield calc for purchasing a bond
                    ' Only purchase mode, where bUseYield is False, computes the rate, and a
                    ' result below -9999 is the failure signal.
                    dEIR = ModFASBbondAmortize.modfunFASBBondCalculateRate()
                    If dEIR < -9999 Then
                        smsg &= "Effective interest rate could not be calculated" & smFeed
                    Else
                        samRecord(16) = Format(dEIR, "#0.00000")
                        ' The payment stream takes its yield from the original EIR (34).
                        samRecord(34) = samRecord(16)
                    End If
                End If

                If smsg = "" Then
                    ' Default accounts depend on RB6. When it is checked, a premium goes to income
                    ' and a discount to expense; otherwise the two are reversed. A Z bond keeps
                    ' None.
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

                    ' Columns H and I, when filled, override these account names.
                    If UBound(cAr) > 6 Then
                        If Trim(cAr(7)) <> "" Then
                            samRecord(9) = Trim(cAr(7))
                        End If
                    End If
                    If UBound(cAr) > 7 Then
                        If Trim(cAr(8)) <> "" Then
                            samRecord(10) = Trim(cAr(8))
                        End If
                    End If

                    ' Issue-cost mode replaces the account names with cost accounts, which columns
                    ' P and Q can override.
                    If bDoingIssueCosts Then
                        samRecord(9) = "MyCostsP&LAccount"
                        samRecord(10) = "MyCostsDeferralAccount"
                        If UBound(cAr) > 14 Then
                            If Trim(cAr(15)) <> "" Then
                                samRecord(9) = Trim(cAr(15))
                            End If
                        End If
                        If UBound(cAr) > 15 Then
                            If Trim(cAr(16)) <> "" Then
                                samRecord(10) = Trim(cAr(16))
                            End If
                        End If
                    End If

                    Dim sConvertibleBond_Accrue_From As String = samRecord(3)
                    Dim sActualBondCredit As String = "AccrualCredit"
                    Dim sAccrueDebit As String = "AccrualDebit"
                    Dim sPremiumDebit As String = "ParDebit"
                    Dim sDiscountCredit As String = "ParCredit"

                    ' Columns K, L, M and N override the journal names: K is the accrual credit, L
                    ' the accrue debit, M the discount credit and N the premium debit.
                    If UBound(cAr) > 9 Then
                        If Trim(cAr(10)) <> "" Then
                            sActualBondCredit = cAr(10)
                        End If
                    End If
                    If UBound(cAr) > 10 Then
                        If Trim(cAr(11)) <> "" Then
                            sAccrueDebit = cAr(11)
                        End If
                    End If
                    If UBound(cAr) > 11 Then
                        If Trim(cAr(12)) <> "" Then
                            sDiscountCredit = cAr(12)
                        End If
                    End If
                    If UBound(cAr) > 12 Then
                        If Trim(cAr(13)) <> "" Then
                            sPremiumDebit = cAr(13)
                        End If
                    End If

                    ' The column J accrue-from date is read only when bmVALREREL53IsActive is False.
                    ' Otherwise samRecord(3) is used.
                    If bmVALREREL53IsActive = False Then
                        If UBound(cAr) > 8 Then
                            If Trim(cAr(9)) <> "" Then
                                ' A bad column J date adds a message, so the row is not packed.
                                sConvertibleBond_Accrue_From = ModDataTestImportDate(cAr(9))    'only accepts mm/dd/yyyy format
                                If imError <> 0 Then
                                    Dim iwas As Integer = imError
                                    imError = 0
                                    smsg &= "Invalid AccrueFrom date: " & cAr(9) & smFeed & "   " & modErrorMessage(iwas) & smFeed
                                    imError = 0
                                Else
                                    sConvertibleBond_Accrue_From = ChangeToMDY(sConvertibleBond_Accrue_From)
                                End If
                            End If
                        End If
                    End If
                    Dim sChanges As String = ""

                    ' Any text returned here counts as an error for the row.
                    sChanges = modfunFASBChangesIntoBondArray("P", iActualRow, alPastedArray)

                    If Trim(sChanges) <> "" Then
                        smsg &= sChanges
                    End If

                    If smsg = "" Then
                        ' The stored order is accrue-from, K, L, N, M, joined by smdot. The
                        ' premium debit comes before the discount credit, unlike the column order.
                        samRecord(13) = sConvertibleBond_Accrue_From & smdot & sActualBondCredit & smdot & sAccrueDebit & smdot & sPremiumDebit & smdot & sDiscountCredit

                        samRecord(31) = sdate    'column R 17*

                        ' Runs after fields 13 and 31 are set, using the early maturity date in
                        ' sdate.
                        ModFASBConvertibleBonds.modfunFASBConvertibleBondPaymentStream(bUseYield, sCalcDate, sdate)

                        ' Compared by year and month, so a maturity in the same month as sCalcDate
                        ' counts as matured.
                        If modDateYYMM(samRecord(22)) <= modDateYYMM(sCalcDate) Then  'this bond is purchased for a maturity that has passed; it has matured
                            iMatured += 1
                            samRecord(30) &= "*"
                        ElseIf sdate <> "" Then
                            If modDateYYMM(sdate) <= modDateYYMM(sCalcDate) Then  'this bond is purchased for an early maturity date that has passed; it has matured early
                                iMaturedEarly += 1
                                samRecord(30) &= "*"
                            End If
                        End If

                        almRecords.Add(modPack())
                        ' The record's index, stored as text, separates real bonds from the
                        ' "Group" and "RH" markers in alIDindex.
                        alIDindex.Add(CStr(almRecords.Count - 1))
                        bAdded = True
                    End If
                End If
            End If


        Catch e As Exception
            ' An unexpected exception becomes the row's error text, and the row is not counted as
            ' added.
            smsg &= e.ToString & smFeed
            bAdded = False
        End Try

        If bDoingGroup Then
            qsubDoing(False, "")
        End If

        Dim sGSDates As String = samRecord(3) & "  -  " & samRecord(22)

        ' Errors are written to sRTB2 and counted only when idorow is above zero.
        If smsg <> "" And idorow > 0 Then
            sRTB2 &= cmRed & cmBold & "ERROR for the record on Row " & idorow & smFeed

            ' When the copy-from row is not 1 and this error is on that row, a note suggests the
            ' row may be a column header.
            If Trim(TboxCopyRow.Text) <> "1" Then
                Try
                    Dim icopy As Integer = TboxCopyRow.Text
                    If idorow = icopy Then
                        sRTB2 &= "     NOTE: If the first copied row is a column header row, ""Copy from row"" (above) must be set to ""1"" in order for the system to treat as text." & smFeed
                    End If
                Catch
                End Try
            End If

            sRTB2 &= smsg
            bAdded = False
            iAmImportErrorCount += 1
        End If

        pfunIsSamRecordOkayForBonds = bAdded
    End Function

    ''' <summary>
    ''' Stores the report-view choice and sets up a new thread that runs
    ''' psubPrintListViewThreadStart before calling qsubPBarStartoThread with this form and the
    ''' label Report. It then sets the report width number and list view font sizes, starts a new
    ''' page list in salPage, and restores the cursor.
    ''' </summary>
    Private Sub psubPrintListView(ByVal buseRV As Boolean)
        bUseReportView = buseRV
        Me.Cursor = Cursors.WaitCursor

        bmCancelPBar = False
        oThread = New Thread(AddressOf psubPrintListViewThreadStart)
        qsubPBarStartoThread(Me, "Report")


        imRVWidthReportNumber = 1
        ' ListView1 is the only control whose font sizes psubModColorSetFontSizes is given here.
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        salPage = New ArrayList

        bmCancelPBar = False

        qsubDoing(False, "")
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs psubPrintListViewThread between the progress-bar begin and end calls, with imError and
    ''' the cancel flag reset first. Any exception is passed to qsubThreadExError.
    ''' </summary>
    Private Sub psubPrintListViewThreadStart()

        Try
            qsubPBarBeginoThread(Me)

            imError = 0
            bmCancelPBar = False
            psubPrintListViewThread()
            qsubPBarEndoThread()

        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
        End Try
        ' imError is cleared whether the print finished or threw.
        imError = 0
    End Sub

End Class
