' Builds the recap rows for one group of the report in ListView1, using totals that the form has
' already gathered in its group arrays. psubDisplayGroupTotals adds fee-type rows 1 to 3 of
' dGroupTotals and dGroupTotalExtensions into one "Recap" line. It derives two five-decimal ratios
' from the extension sums and then appends a blank separator row. Each list row it adds also adds
' one entry to alIDindex, alPass1Interest and alReDoArray, tagged "Group" with the caller's row
' key. The coupon interest total and the group arrays are reset at the end, so the method belongs
' once per group, after that group's amounts are accumulated.
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Partial Public Class FormVALREREL72CyleVia
    Inherits MasterForm

    ''' <summary>
    ''' Coupon interest summed for the current group; shown in the recap line's first amount column
    ''' and then set back to zero there.
    ''' </summary>
    Private dCouponInterestGroupTotals As Double
    ''' <summary>
    ''' Indexed (fee type, column). Fee-type rows are labelled 0 and 3 "at Par", 1 "Discounts" and 2
    ''' "Premiums". Column 0 is a count, 1 is par, 2 is the excess passed to modbrackets, 3 to 6 are
    ''' amounts, and 11 to 13 are the sums reread in the recap block.
    ''' </summary>
    Private dGroupTotals(,) As Double
    ''' <summary>
    ''' Per fee-type row, columns 1 and 2 are numerators and column 3 is the shared denominator of
    ''' the weighted ratios formatted to five decimals.
    ''' </summary>
    Private dGroupTotalExtensions(,) As Double

    Private bField47Active As Boolean ' GNMA GROUP NUM + USE GROUP NUMBER
    Private bField45Active As Boolean ' COST BASIS ACCTNG
    Private bField46Active As Boolean ' NEW FEES

    Private Group() As Double

    Private alIDindex As ArrayList 'Group or Bond ID
    Private alPass1Interest As ArrayList 'Record interest and passdown1 result


    Private alReDoArray As ArrayList


    ''' <summary>
    ''' sGroupname starts each header text, and srow is stored in alReDoArray for every row added,
    ''' so a later list index can be traced back to the caller's row.
    ''' </summary>
    Private Sub psubDisplayGroupTotals(ByVal sGroupname As String, ByVal srow As String)
        'for each group
        'ie V01
        Dim i As Integer = 0
        Dim sFeeType As String = ""
        Dim u As Integer = 0
        If 0 <> 0 Then

            For i = 0 To 3
                Dim dExcess As Double = dGroupTotals(i, 2)
                Select Case i
                    Case 0, 3
                        sFeeType = ": at Par"
                    Case 1
                        sFeeType = ": Discounts"
                    Case 2
                        sFeeType = ": Premiums"

                        If RBPremiumIsMinus.Checked Then
                        End If

                End Select
                If dGroupTotals(i, 0) <> 0 Then
                    Dim sPrincBondTotal As String = ""
                    If dGroupTotalExtensions(i, 1) <> 0 And
                       dGroupTotalExtensions(i, 3) <> 0 Then
                        Try
                            sPrincBondTotal = Format((dGroupTotalExtensions(i, 1) / dGroupTotalExtensions(i, 3)), "#0.00000")
                        Catch
                            sPrincBondTotal = ""
                        End Try
                    End If
                    Dim sWeightedCompoundRate As String = ""
                    If dGroupTotalExtensions(i, 2) <> 0 And
                       dGroupTotalExtensions(i, 3) <> 0 Then
                        Try
                            sWeightedCompoundRate = Format((dGroupTotalExtensions(i, 2) / dGroupTotalExtensions(i, 3)), "#0.00000")
                        Catch
                            sWeightedCompoundRate = ""
                        End Try
                    End If
                    Dim sstring As String = sGroupname & sFeeType & "   Count: " & Format(dGroupTotals(i, 0), "#,##0")
                    Dim sstring1 As String = "" 'linedetail2 continued
                    If sPrincBondTotal <> "" Or
                                      sWeightedCompoundRate <> "" Then
                        sstring1 = " "
                    End If
                    Dim lvDetailLine1 As System.Windows.Forms.ListViewItem = Nothing
                    lvDetailLine1 = ModListView.pfunLVNewWHITEFiller(sstring)
                    lvDetailLine1.BackColor = ModColor.ModColorST1
                    lvDetailLine1.SubItems.Add(sPrincBondTotal)
                    lvDetailLine1.SubItems.Add(Format(dGroupTotals(i, 1), "#,##0.00"))
                    lvDetailLine1.SubItems.Add(moddata.modbrackets(dExcess))
                    lvDetailLine1.SubItems.Add(Format(dGroupTotals(i, 3), "#,##0.00"))
                    lvDetailLine1.SubItems.Add(Format(dGroupTotals(i, 4), "#,##0.00"))
                    lvDetailLine1.SubItems.Add(Format(dGroupTotals(i, 5), "#,##0.00")) 'pool amts 
                    lvDetailLine1.SubItems.Add(Format(dGroupTotals(i, 6), "#,##0.00")) 'pool amts 
                    lvDetailLine1.SubItems.Add(" ")
                    lvDetailLine1.SubItems.Add(" ")
                    lvDetailLine1.SubItems.Add(" ")
                    lvDetailLine1.SubItems.Add(sWeightedCompoundRate)
                    Dim dInterest As Double = dGroupTotals(i, 11) ':detail line amount it is 11
                    Dim dPostWar As Double = dGroupTotals(i, 12) '  ':detail line amount it is 12
                    Dim dAmortize As Double = dGroupTotals(i, 13) ': detail line amount it is 13
                    u += 1
                    If i = 1 Or i = 2 Then
                        alIDindex.Add("Group")
                        alPass1Interest.Add("0.00")
                        alReDoArray.Add(srow)
                    Else
                        alIDindex.Add("Group")
                        alPass1Interest.Add("0.00")
                        alReDoArray.Add(srow)
                    End If

                End If


            Next i
        End If

        Dim dTotalInterest As Double
        Dim sDetailLine1RecapSubtotal As String

        ' With u fixed at 2, both the recap block (u > 1) and the separator block (u > 0) run on
        ' every call.
        u = 2
        Dim lvDetailcountLine As System.Windows.Forms.ListViewItem
        If u > 1 Then
            ' Rows 2 and 3 are folded into row 1 in place, so from here on row 1 holds the
            ' combined recap sums rather than the discount figures alone. Example: column 1 values
            ' 10, 5 and 5 leave 20 in row 1.
            dGroupTotalExtensions(1, 1) += (dGroupTotalExtensions(2, 1) + dGroupTotalExtensions(3, 1))
            dGroupTotalExtensions(1, 2) += (dGroupTotalExtensions(2, 2) + dGroupTotalExtensions(3, 2))
            dGroupTotalExtensions(1, 3) += (dGroupTotalExtensions(2, 3) + dGroupTotalExtensions(3, 3))
            Dim sPrincBondTotal As String = ""
            ' Both the numerator and the denominator must be non-zero for a ratio to be shown.
            ' Example: a combined column 1 of 20 over a combined column 3 of 8 gives "2.50000". A
            ' zero in either leaves the text empty.
            If dGroupTotalExtensions(1, 1) <> 0 And
               dGroupTotalExtensions(1, 3) <> 0 Then
                Try
                    sPrincBondTotal = Format((dGroupTotalExtensions(1, 1) / dGroupTotalExtensions(1, 3)), "#0.00000")
                Catch
                    sPrincBondTotal = ""
                End Try
            End If
            Dim sWeightedCompoundRate As String = ""

            If dGroupTotalExtensions(1, 2) <> 0 And
               dGroupTotalExtensions(1, 3) <> 0 Then
                Try
                    sWeightedCompoundRate = Format((dGroupTotalExtensions(1, 2) / dGroupTotalExtensions(1, 3)), "#0.00000")
                Catch
                    sWeightedCompoundRate = ""
                End Try
            End If
            sFeeType = ": Recap"
            ' The count adds only fee-type rows 1 to 3, so row 0 does not appear in the recap
            ' count.
            Dim sstring As String = sGroupname & sFeeType & "   Count: " & Format(dGroupTotals(1, 0) + dGroupTotals(2, 0) + dGroupTotals(3, 0), "#,##0") 'and the P/u for Wt. Avg discount or premium costs
            ' The header text gets the column 1/column 3 ratio appended when either ratio was
            ' produced. If only the column 2 ratio exists, the label is followed by an empty
            ' value.
            If sPrincBondTotal <> "" Or
                        sWeightedCompoundRate <> "" Then
                sstring &= "   $Weighted Compound Rate: " & sPrincBondTotal
            End If
            Dim lvDetailLine1 As System.Windows.Forms.ListViewItem = Nothing
            lvDetailLine1 = ModListView.pfunLVNewWHITEFiller(sstring)
            lvDetailLine1.BackColor = ModColor.ModColorST1
            If i = 1 Or i = 2 Then
                lvDetailLine1.BackColor = ModColor.ModColorST1
            End If
            With lvDetailLine1
                ' The coupon total is read before it is zeroed. Reversing these two lines would
                ' always show 0.00.
                .SubItems.Add(Format(dCouponInterestGroupTotals, "#,##0.00")) '19.31   Detail1
                dCouponInterestGroupTotals = 0 'zero out for reuse
                ' The par, amount and pool columns add rows 1 to 3, in the same column order as
                ' the group detail layout.
                .SubItems.Add(Format(dGroupTotals(1, 1) + dGroupTotals(2, 1) + dGroupTotals(3, 1), "#,##0.00")) 'par amount
                ' The excess column adds only rows 1 and 2; row 3's excess is not part of it.
                .SubItems.Add(modData.modbrackets(dGroupTotals(1, 2) + dGroupTotals(2, 2)))
                .SubItems.Add(Format(dGroupTotals(1, 3) + dGroupTotals(2, 3) + dGroupTotals(3, 3), "#,##0.00"))
                .SubItems.Add(Format(dGroupTotals(1, 4) + dGroupTotals(2, 4) + dGroupTotals(3, 4), "#,##0.00"))
                .SubItems.Add(Format(dGroupTotals(1, 5) + dGroupTotals(2, 5) + dGroupTotals(3, 5), "#,##0.00")) 'pool amts 
                .SubItems.Add(Format(dGroupTotals(1, 6) + dGroupTotals(2, 6) + dGroupTotals(3, 6), "#,##0.00")) 'pool amts 
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                ' With this line the recap row has eleven subitems after its text, the same count
                ' as the separator row below, so both line up with the same ListView columns.
                .SubItems.Add(sWeightedCompoundRate)


                ';pool amt detail 15, .subitems(14)
                dTotalInterest = dGroupTotals(1, 11) + dGroupTotals(2, 11) + dGroupTotals(3, 11)
                If bField45Active = True And
                    dTotalInterest <> 0 Then
                Else
                End If


                dTotalInterest = dGroupTotals(1, 12) + dGroupTotals(2, 12) + dGroupTotals(3, 12)
                If bField46Active = True And
                    dTotalInterest <> 0 Then
                Else
                End If


                dTotalInterest = dGroupTotals(1, 13) + dGroupTotals(2, 13) + dGroupTotals(3, 13)
                If bField47Active = True Then
                End If

            End With

            If moddata.bmCostBasisAccounting Then

            End If
            ' The recap row is the first row this method adds to ListView1.
            ModListView.modLVAdd(ListView1, ModListView.pfunLVBlue(lvDetailLine1, 2, "3", False))
            ' One entry is added to each of the three lists for every row added to ListView1 here,
            ' which keeps their indexes in step with the list rows.
            alIDindex.Add("Group")
            alPass1Interest.Add("0.00")
            alReDoArray.Add(srow)


        End If

        'end of V01 for this pool, then the blank line
        If u > 0 Then
            ' The blank separator gets eleven single-space subitems, matching the recap row's
            ' column count.
            Dim lvDetailLine2 As System.Windows.Forms.ListViewItem = ModListView.pfunLVNewWHITEFiller(" ")
            With lvDetailLine2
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
                .SubItems.Add(" ") ';pool amt detail 15, .subitems(14)
            End With
            ModListView.modLVAdd(ListView1, lvDetailLine2)
            ' As with the recap row, the separator gets its own "Group" entry in each list, so the
            ' indexes stay aligned after this row too.
            alIDindex.Add("Group")
            alPass1Interest.Add("0.00")
            alReDoArray.Add(srow)
        End If

        ' Runs only after every read of the group arrays and after both rows are added, so the
        ' rows above use the accumulated values before they are cleared.
        Call psubZeroTheGroupTotals()
    End Sub

End Class
