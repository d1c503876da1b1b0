Partial Public Class FormVALREREL72IssueCostsVALREREL574
    Inherits MasterForm

    Dim dGroupNPVisDebt As Double
    Dim dTotalNPVisDebt As Double
    Dim dSUBGROUPNPVisDebt As Double
    Dim imatrixcount As Integer
    Dim imatrixrows As Integer
    ''' <summary>
    ''' Per-record accumulator, indexed (row, column). It is cleared at the end of
    ''' psubDoRecordTotals, so it holds only the current record's figures.
    ''' </summary>
    Dim dRecordTotals(,) As Double
    Dim dDebtTotals(,) As Double
    Dim dDebtCount As Double
    Dim dSubGroupCount As Double
    Dim dGroupCount As Double
    Dim dFileCount As Double
    Dim Group() As Double
    Dim alIDindex As ArrayList
    Friend WithEvents ListView1 As ListView

    ''' <summary>
    ''' Builds the recap rows for one debt record from dRecordTotals, then rolls the record's cells
    ''' into dDebtTotals and clears them. Rows 1 to 4 are read as debt, costs, premium and discount,
    ''' and column 0 of each row is tested as that row's count. Rows reach ListView1 only while
    ''' RBPremiumIsMinus is checked.
    ''' </summary>
    Private Sub psubDoRecordTotals()
        '******************************************************************************
        'SUB TO combine the Major Cost Group by record total
        'RECORD is [LoanBeingAnalyzed] NON 900/end cost code record (CODE==900/END)
        '******************************************************************************
        Dim i As Integer
        Dim j As Integer
        Dim sHOLDcostdescription As String
        Dim lvi As ListViewItem
        Dim s1 As String
        Dim s2 As String
        Dim s22 As String
        Dim s3 As String
        Dim s4 As String
        Dim bPrepaid As Boolean
        Dim record1DollarPrepaidNPV As Double
        Dim record4Number As Double
        Dim record1DollarAmount As Double
        Dim record1DollarNPV As Double
        Dim record1DollarNPVPlusOrigDebt As Double
        Dim record1Premium2300 As Double
        Dim record4DollarAmount As Double
        Dim Record2CurrentPlusLTDInterest As Double
        Dim record3DollarAmount As Double
        Dim record3CurrentRate As Double

        Dim record2CurrentRate As Double
        Dim record3DollarNPV As Double

        Dim RecordNetProceedsPlusSum As Double
        Dim RecordNetPlusCostsAmount As Double
        Dim RecordNetPlusCostsNPV As Double
        Dim RecordNetPlusCostsNPVPlusOrigDebt As Double

        Dim dEffectiveTotalCurrent As Double
        Dim dTotalCurrent1 As Double
        Try

            sHOLDcostdescription = ""


            lvi = New ListViewItem
            ' samRecord(65) is read on the next line, so the debt record must be unpacked first.
            Call modUnpack(sSamRecordIsDebtRecord)
            s1 = samRecord(65) & " Recap" 'Costs
            s22 = ""
            s3 = ""
            s4 = "Net Proceeds"

            bPrepaid = False
            If dRecordTotals(3, 0) > 0 Or dRecordTotals(4, 0) > 0 Then
                bPrepaid = True
            End If


            record1DollarPrepaidNPV = dRecordTotals(3, 1)
            record4Number = dRecordTotals(4, 1)
            record1DollarAmount = dRecordTotals(1, 4)


            record4DollarAmount = dRecordTotals(2, 4)
            record1DollarNPV = dRecordTotals(1, 2)
            record1DollarNPVPlusOrigDebt = dRecordTotals(1, 3)
            Dim dacolor As Color = modfunListViewGetColor("15")
            ' This is the exact opposite of the bPrepaid test above. Column 13 of the debt row
            ' goes into the NPV-is-debt totals only when there is no premium and no discount. The
            ' same condition decides whether that figure is shown in the recap row.
            If dRecordTotals(3, 0) = 0 And dRecordTotals(4, 0) = 0 Then


                dGroupNPVisDebt += dRecordTotals(1, 13)
                dTotalNPVisDebt += dRecordTotals(1, 13)
                dSUBGROUPNPVisDebt += dRecordTotals(1, 13)

            End If


            'IF NO COST nd NO 3 AND 4 THEN DO NOT DO THIS RECORD

            If dRecordTotals(1, 0) > 0 Or dRecordTotals(3, 0) > 0 Or dRecordTotals(4, 0) > 0 Then

                'add a caution to the back record, that record has no cost
                If dRecordTotals(2, 1) = 0 Then

                    ' This caution checks the costs amount in column 1, not the costs count. A
                    ' record with a costs count but a zero amount still gets the caption.
                    s1 = s1 & " Has no Costs"

                End If

                lvi = pfunLVNewWHITEFiller(s1)
                lvi.BackColor = dacolor


                With lvi
                    .SubItems.Add(Format(dRecordTotals(1, 1), "#,##0.00"))
                    .SubItems.Add(Format(dRecordTotals(1, 2), "#,##0.00"))
                    .SubItems.Add(Format(dRecordTotals(1, 3), "#,##0.00"))
                    .SubItems.Add(Format(dRecordTotals(1, 4), "#,##0.00"))
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add(Format(dRecordTotals(1, 7), "#0.00000") & "%")

                    .SubItems.Add(Format(dRecordTotals(1, 8), "#,##0.00"))

                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    If bPrepaid = False Then
                        .SubItems.Add(Format(dRecordTotals(1, 13), "#,##0.00"))
                    Else
                        .SubItems.Add("")
                    End If
                    .SubItems.Add(Format(dRecordTotals(1, 14), "#,##0.00"))

                End With
                'OPTIONS>Only show premium-is-minus, discount-is-plus

                If dRecordTotals(2, 0) > 0 Then
                    s3 = "Costs" '900-015
                    s4 = s4 & " + Costs"
                    lvi = pfunLVNewWHITEFiller("Costs Count: " & CStr(dRecordTotals(2, 0)) & ".  $Wtd Rate on Current Costs")
                    lvi.BackColor = ModColorST2
                    With lvi
                        '2 blue2.costs2  costs *****
                        .SubItems.Add(Format(dRecordTotals(2, 1), "#,##0.00"))
                        .SubItems.Add(Format(dRecordTotals(2, 2), "#,##0.00"))
                        .SubItems.Add(Format(dRecordTotals(2, 3), "#,##0.00"))
                        .SubItems.Add(Format(dRecordTotals(2, 4), "#,##0.00"))
                        .SubItems.Add("")
                        s22 = ""
                        Try
                            ' Both zero checks are needed because a Double division by zero gives
                            ' Infinity or NaN instead of throwing. The "%" is appended as text and
                            ' does not scale by 100. For example, 5250 / 1000 shows as "5.25000%".
                            If dRecordTotals(2, 9) <> 0 And dRecordTotals(2, 19) <> 0 Then
                                'GOV OPTION ON REV.INTEREST CAN BE IN BOTH ROW 2 & ROW 3
                                s22 = Format(Math.Abs(dRecordTotals(2, 9)) / Math.Abs(dRecordTotals(2, 19)), "#0.00000") & "%"
                            End If
                        Catch ex As Exception
                            s22 = ""
                        End Try

                        .SubItems.Add(s22)


                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("Costs + LTD Interest =")
                        Record2CurrentPlusLTDInterest = dRecordTotals(2, 1) + dRecordTotals(1, 14)
                        .SubItems.Add(Format(Record2CurrentPlusLTDInterest, "#,##0.00"))
                    End With
                    'end of record 2 total line ********
                    'set 2 of 2 lines

                    If RBPremiumIsMinus.Checked = True Then
                        ' Every modLVAdd here is paired with one alIDindex entry. Add or remove
                        ' them together so alIDindex stays in step with the rows added to
                        ' ListView1.
                        modLVAdd(ListView1, pfunLVBlue(lvi, 2, "2", False))

                        alIDindex.Add("Group")
                    End If

                    'WHEN PREMIUM WAS ZERO, THE CAPTION WAS ONLY ON PREMIUM=MINUS
                    s1 = sDebt & " + Costs for " & s1

                    lvi = pfunLVNewWHITEFiller(s1)
                    lvi.BackColor = ModColorST2
                    With lvi
                        '3 blue3 costs3 newcapbluetotalsrecord debt + costs *****
                        record2CurrentRate = dRecordTotals(1, 1)
                        record3DollarNPV = dRecordTotals(2, 1)

                        .SubItems.Add(Format(dRecordTotals(1, 1) + dRecordTotals(2, 1), "#,##0.00"))
                        .SubItems.Add(Format(dRecordTotals(1, 2) + dRecordTotals(2, 2), "#,##0.00"))
                        .SubItems.Add(Format(dRecordTotals(1, 3) + dRecordTotals(2, 3), "#,##0.00"))
                        .SubItems.Add(Format(dRecordTotals(1, 4) + dRecordTotals(2, 4), "#,##0.00"))
                        .SubItems.Add("")
                        s2 = ""
                        .SubItems.Add(s2)
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("plus original " & sDebt & " =")

                        ' Costs + LTD interest + debt current amount. For example, 1500 + 800 +
                        ' 100000 = 102300.
                        RecordNetProceedsPlusSum = dRecordTotals(2, 1) + dRecordTotals(1, 14) + dRecordTotals(1, 1)
                        .SubItems.Add(Format(RecordNetProceedsPlusSum, "#,##0.00"))


                    End With
                    'end record 3 total line ********
                    If RBPremiumIsMinus.Checked = True Then
                        modLVAdd(ListView1, pfunLVBlue(lvi, 3, "2", False))

                        alIDindex.Add("Group")

                    End If

                    'only if there is a ZERO in 3 OR 4 then PARTIAL TOTAL WILL BE NET PROCEEDS


                End If   'for record #2 costs

                If dRecordTotals(3, 0) > 0 Then
                    ' The premium's amount and NPV figures are added into the running debt
                    ' figures. Those figures feed the net proceeds row.
                    record1DollarAmount += dRecordTotals(3, 4)
                    record1DollarNPV += dRecordTotals(3, 2)
                    record1DollarNPVPlusOrigDebt += dRecordTotals(3, 3)


                    s3 += " - Premium"
                    s4 += " - Premium"
                    lvi = pfunLVNewWHITEFiller("Premium code N")
                    lvi.BackColor = ModColorST2
                    With lvi
                        '4 blue 4 . . premium . . minus *****
                        record1Premium2300 = dRecordTotals(3, 1)

                        .SubItems.Add(Format(dRecordTotals(3, 1), "#,##0.00"))


                        .SubItems.Add(Format(dRecordTotals(3, 2), "#,##0.00"))
                        .SubItems.Add(Format(dRecordTotals(3, 3), "#,##0.00"))
                        .SubItems.Add(Format(dRecordTotals(3, 4), "#,##0.00"))
                        .SubItems.Add("")
                        s2 = ""
                        Try
                            If dRecordTotals(3, 9) <> 0 And dRecordTotals(3, 4) <> 0 Then
                                ' Unlike the costs rate, this rate divides without Math.Abs, by
                                ' the premium's own column 4.
                                s2 = Format(dRecordTotals(3, 9) / dRecordTotals(3, 4), "#0.00000") & "%"
                            End If


                        Catch ex As Exception

                            s2 = ""
                            ex.ToString()
                        End Try
                        .SubItems.Add(s2)


                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("Premium NPV =")
                        ' The variable is reused here for the premium NPV from column 13,
                        ' replacing the column 1 value read above.
                        record1Premium2300 = dRecordTotals(3, 13)
                        .SubItems.Add(Format(record1Premium2300, "#,##0.00"))

                        .SubItems.Add("")
                        .SubItems.Add("")
                    End With

                    'end of record 4 ********
                    'set four of four lines

                    If RBPremiumIsMinus.Checked = True Then

                        modLVAdd(ListView1, pfunLVBlue(lvi, 2, "2", False))

                        alIDindex.Add("Group")

                    End If

                End If   'for SAM01 NewRecord3 
            End If   'for record #1 (ADDS) and record 3 or 4     
            '9-26-2005!!  dollar amount are for current-effective rates are for original principal 
            '?? load discount on group
            If dRecordTotals(4, 0) > 0 Then

                '5 blue if discount then plus discount costs5  .. discount3 codeneedtoshowdiscount ******
                record1DollarAmount -= dRecordTotals(4, 4)

                record1DollarNPV = dRecordTotals(4, 2)
                record1DollarNPVPlusOrigDebt -= dRecordTotals(4, 3)

                s3 += " + Discount"
                s4 += " + Discount"
                lvi = pfunLVNewWHITEFiller("Discount code N")
                lvi.BackColor = ModColorST2
                With lvi
                    '5 blue discount* discount, then moved addupper totals
                    .SubItems.Add(Format(dRecordTotals(4, 1), "#,##0.00"))

                    .SubItems.Add(Format(dRecordTotals(4, 2), "#,##0.00"))
                    .SubItems.Add(Format(dRecordTotals(4, 3), "#,##0.00"))
                    .SubItems.Add(Format(dRecordTotals(4, 4), "#,##0.00"))
                    .SubItems.Add("")
                    Try
                        If dRecordTotals(4, 9) <> 0 And dRecordTotals(4, 4) <> 0 Then
                            s2 = Format(dRecordTotals(4, 9) / dRecordTotals(4, 4), "#0.00000") & "%"
                        End If

                    Catch ex As Exception
                        s2 = ""
                        ex.ToString()
                    End Try

                    .SubItems.Add(s2)


                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("Discount NPV =")
                    .SubItems.Add(Format(dRecordTotals(4, 13), "#,##0.00"))

                    .SubItems.Add("")
                End With
                'set three of three lines

                If RBPremiumIsMinus.Checked = True Then

                    modLVAdd(ListView1, pfunLVBlue(lvi, 2, "2", False))

                    alIDindex.Add("Group")
                End If

            End If   'for NewRecord4 

            'NOW DO THE NET PROCEEDS LINES, DEPENDING ON PREMIUM CODE AND DISCOUNT CODES
            'LETS KEEP THIS ALL IN ONE PROCEDURE
            record1DollarPrepaidNPV = dRecordTotals(1, 1)


            'BUT, IF NO PREPAID NPV AND NO 3 AND 4 CODE <> THEN NO ENTRY *****
            If (dRecordTotals(3, 1) > 0 Or dRecordTotals(4, 1) > 0) Then

                If dRecordTotals(3, 0) > 0 Or dRecordTotals(4, 0) > 0 Then
                    record1DollarPrepaidNPV = 0

                    s2 = "Net Proceeds = " & sDebt & " + Premium - Discount"
                    ' Order matters: the two later tests override the combined caption. Both
                    ' counts cannot be zero here because of the test above.
                    If dRecordTotals(4, 0) = 0 Then

                        s2 = "Net Proceeds = " & sDebt & " + Premium"
                    End If
                    If dRecordTotals(3, 0) = 0 Then

                        s2 = "Net Proceeds = " & sDebt & " - Discount"
                    End If

                    If dRecordTotals(2, 0) = 0 Then
                        s2 = s2 & " for " & s1 'original major left group caption ****
                    End If



                    lvi = pfunLVNewWHITEFiller(s2)
                    lvi.BackColor = dacolor
                    s22 = ""
                    With lvi

                        ' Debt + premium - discount. For example, 100000 + 2500 - 0 = 102500.
                        RecordNetProceedsPlusSum = dRecordTotals(1, 1) + dRecordTotals(3, 1) - dRecordTotals(4, 1)
                        record1DollarPrepaidNPV = RecordNetProceedsPlusSum
                        'dRecordTotals(3, 1) is the current NPV number (omitting)
                        record1DollarNPV = dRecordTotals(1, 2) + dRecordTotals(3, 2) - dRecordTotals(4, 2)
                        record1DollarNPVPlusOrigDebt = dRecordTotals(1, 3) + dRecordTotals(3, 3) - dRecordTotals(4, 3)


                        .SubItems.Add(Format(RecordNetProceedsPlusSum, "#,##0.00"))
                        .SubItems.Add(Format(record1DollarNPV, "#,##0.00"))
                        .SubItems.Add(Format(record1DollarNPVPlusOrigDebt, "#,##0.00"))
                        .SubItems.Add(Format(record1DollarAmount, "#,##0.00"))
                        .SubItems.Add("")

                        s22 = ""
                        .SubItems.Add(s22)

                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")

                        .SubItems.Add("")
                        .SubItems.Add("")
                    End With

                    'set 1 of N lines on the big test j tridata fun!!
                    If RBPremiumIsMinus.Checked = True Then

                        modLVAdd(ListView1, pfunLVBlue(lvi, 2, "2", False))

                        alIDindex.Add("Group")

                    End If

                    'else then there will be a costs and 3 and 4 only Net Proceeds line 
                End If   'for record #3 or #4 

                s22 = "" 'somehow the format is off
                ' --0 CODE = effective-current rate mapped into record fields 

                record3CurrentRate = dRecordTotals(3, 0)

                record3DollarAmount = dRecordTotals(3, 0)
                ' This is the weighted effective rate over costs, premium and discount: the sum of
                ' column 9 divided by the sum of column 4. For example, (300 + 200 + 0) / (6000 +
                ' 4000 + 0) shows as "0.05000%". The caption suffix is added only when the rate is
                ' computed.
                dEffectiveTotalCurrent = dRecordTotals(2, 9) + dRecordTotals(3, 9) + dRecordTotals(4, 9)
                dTotalCurrent1 = dRecordTotals(2, 4) + dRecordTotals(3, 4) + dRecordTotals(4, 4)
                ''*********************************
                Try
                    If dEffectiveTotalCurrent <> 0 And dTotalCurrent1 <> 0 Then
                        s22 = Format(dEffectiveTotalCurrent / dTotalCurrent1, "#0.00000") & "%"
                        s3 &= ".  $Wtd Effective Rate on Current Amounts"
                    End If

                Catch ex As Exception
                    s22 = ""
                    ex.ToString()
                End Try
                ''*********************************
                If InStr(UCase(s3), "DISC") > 0 Then
                    'I=Discount
                End If
                If InStr(UCase(s3), "PREM") > 0 Then
                    'P=premium
                End If

                'fix due to when premium and discount was changed 
                If dRecordTotals(2, 0) > 0 Then

                    ' s3 begins with "Costs" here, because this block and the costs block both
                    ' require a positive costs count.
                    lvi = pfunLVNewWHITEFiller("Expense = " & s3)
                    lvi.BackColor = ModColorST2
                    With lvi
                        '1 blue six .  key lineexpwtdcurrentrate  effective-current minus.  . *****
                        '5th current less 5th currengt3 plus current4, 5th col is the total_current1

                        .SubItems.Add(Format(dRecordTotals(2, 1) - dRecordTotals(3, 1) _
                        + dRecordTotals(4, 1), "#,##0.00"))
                        .SubItems.Add(Format(dRecordTotals(2, 2) - dRecordTotals(3, 2) _
                        + dRecordTotals(4, 2), "#,##0.00"))
                        .SubItems.Add(Format(dRecordTotals(2, 3) - dRecordTotals(3, 3) _
                        + dRecordTotals(4, 3), "#,##0.00"))
                        .SubItems.Add(Format(dRecordTotals(2, 4) - dRecordTotals(3, 4) _
                        + dRecordTotals(4, 4), "#,##0.00"))

                        .SubItems.Add("")

                        .SubItems.Add(s22)

                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                    End With

                    'ADD THE TOTALS FOR THIS MINOR GROUP, GET SELLECTED 2 NUMBERS, THEN SUB AND DISPLAY
                    'set 1 of 3 lines

                    If RBPremiumIsMinus.Checked = True Then

                        modLVAdd(ListView1, pfunLVBlue(lvi, 2, "2", False))

                        alIDindex.Add("Group")
                    End If

                End If   'for net proceeds if number <> 0
                '*****logic chart books
                ',premium   , disc not ,
                'as in debt . 0 = 0 ,then SHOW
                ', prem <> 0 , disc=0,np = prem only yes this one


                '*****logic chart books
                ',premium   , disc not ,
                'as in debt . 0 = 0 ,then SHOW
                ', prem <> 0 , disc=0,np = prem only yes this one

                'now add another grand total line
                '***** np line addedd costs10-8 net pr...see books *****

                'DO NOT DO THIS FOR THE COMBINED DEBT-COSTS TOTALS
                If dRecordTotals(2, 0) > 0 Then
                    s2 = "Net Proceeds + Costs"
                    lvi = pfunLVNewWHITEFiller(s2)
                    lvi.BackColor = dacolor
                    s22 = ""
                    With lvi

                        ' Net proceeds (or the debt amount, see above) plus the costs amount. For
                        ' example, 102500 + 1500 = 104000.
                        RecordNetPlusCostsAmount = record1DollarPrepaidNPV + dRecordTotals(2, 1)
                        ' The two NPV columns add only the debt and costs rows. Premium and
                        ' discount figures are not part of them.
                        RecordNetPlusCostsNPV = dRecordTotals(1, 2) + dRecordTotals(2, 2) 'rd 1,2 & 2,2
                        RecordNetPlusCostsNPVPlusOrigDebt = dRecordTotals(1, 3) + dRecordTotals(2, 3) 'rd 1,3 & 2,3

                        .SubItems.Add(Format(RecordNetPlusCostsAmount, "#,##0.00"))
                        .SubItems.Add(Format(RecordNetPlusCostsNPV, "#,##0.00"))
                        .SubItems.Add(Format(RecordNetPlusCostsNPVPlusOrigDebt, "#,##0.00"))

                        ' record4DollarAmount holds the costs row's column 4, taken near the top
                        ' of the method. It is not the discount row.
                        .SubItems.Add(Format(record1DollarAmount + record4DollarAmount, "#,##0.00"))

                        .SubItems.Add("")

                        .SubItems.Add("")

                        s22 = ""

                        .SubItems.Add(s22)


                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")

                    End With

                    'set of 1 line 
                    If RBPremiumIsMinus.Checked = True Then
                        modLVAdd(ListView1, pfunLVBlue(lvi, 2, "2", False))

                        alIDindex.Add("Group")

                    End If

                End If   'ENF FOR THIS NET PROCEED LINE!
            End If   'of record3 or record 4 <> 0

            'LIGHT BLUE FOR THE NET PROC LINES
            If dRecordTotals(2, 0) > 0 And dRecordTotals(3, 0) = 0 And dRecordTotals(4, 0) = 0 Then
                s2 = "Net Proceeds"
                lvi = pfunLVNewWHITEFiller(s2)
                lvi.BackColor = dacolor
                s22 = ""
                With lvi
                    .SubItems.Add(Format(dRecordTotals(1, 1), "#,##0.00"))
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")

                    s22 = ""
                    .SubItems.Add(s22)

                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                End With
            End If

        Catch ex As Exception
            ' Errors are swallowed here, so the count increments and the roll-up below still run
            ' after a failed display. The record is counted and its cells are cleared either way.
            ex.ToString()
        End Try
        '200608144
        'MOVE THE LINE DOWN ALWAYS AFTER EACH RECORD 
        dDebtCount += 1 'these are the grand totals in the class module total.  only a total across a column and overall total by row
        dSubGroupCount += 1
        dGroupCount += 1
        dFileCount += 1

        'want to do this when write to listview
        i = 0
        j = 0
        'I REALLY TO DO THIS OVER BY BACKWARDS, BY COLUMN, FOR EACH SAM99GRP, add by subgroup, subgroup,totals,grand totals
        For i = 1 To imatrixrows
            For j = 0 To imatrixcount 'these are from fields()
                'UDT GETS NUMBERS OF COSTS,
                '13 TIMES YTD YEARS+1 FOR THE ACCUMULATOR COLUMNS
                '200711131343 MOVING FROM TOTALS OF DEBT-UPTO-COSTS TI DEBT LINES 
                'DO WHEN GET NUMBERS, THEN JUST SPOOL NUMBERS ONTO THE TOTAL,
                'ADD COLUMN, FOR SORT, NOW THEN WRITE ONLY THE SCREEN
                'AND FILE OUTPUT RECORDS!!
                dDebtTotals(i, j) += dRecordTotals(i, j)
                'DO I REALLY WANT TO DO IT WITH A DOUBLE INTEGER LOOP THIS WAY
                'OR DO I WANT TO DIRECTLY STUFF THE MATRIX CELL NUMBER (IS INTEGER 10 FINE)?YES-COMMOM
                dRecordTotals(i, j) = 0
            Next j
        Next i


    End Sub

End Class
