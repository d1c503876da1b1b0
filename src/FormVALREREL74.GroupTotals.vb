' Builds the subtotal rows for one group of a report and adds them to ListView1.
' psubDisplayGroupTotals walks four category rows of accumulated totals (at par, discounts,
' premiums, and a fourth row also labelled at par). It adds one row per category that has a
' non-zero count, then a combined Recap row when more than one category was shown, then a blank
' spacer row, and finally calls psubZeroTheGroupTotals. Each row added to the list view is matched
' by one entry in each of alIDindex, alPass1Interest and alReDoArray, which keeps those lists
' index-aligned with the list view rows.
Imports System.Drawing.Color
Imports Microsoft.Win32
Imports System.Math
Imports System.Data.OleDb

Partial Public Class FormVALREREL74
    Inherits MasterForm
    ''' <summary>
    ''' The first index is the category row 0 to 3. Column 0 is the count, columns 1 to 6 are shown
    ''' as amounts, columns 11 to 13 are the optional fields and column 14 is the cost-basis amount.
    ''' </summary>
    Dim dGroupTotals(,) As Double
    ''' <summary>
    ''' Same category rows as dGroupTotals. Columns 1 and 2 are the discount and premium numerators,
    ''' and column 3 is the shared denominator for the dollar-weighted rates.
    ''' </summary>
    Dim dGroupTotalExtensions(,) As Double
    ''' <summary>
    ''' These flags decide whether totals columns 13, 11 and 12 are printed. An inactive field still
    ''' gets an empty cell, so the column count stays fixed.
    ''' </summary>
    Dim bField47Active As Boolean
    Dim bField45Active As Boolean
    Dim bField46Active As Boolean
    Dim Group() As Double
    ''' <summary>
    ''' Holds one entry per list view row. Subtotal, recap and spacer rows are all tagged "Group".
    ''' </summary>
    Dim alIDindex As ArrayList
    Dim alPass1Interest As ArrayList 'contains data needed for pass 1
    Dim alReDoArray As ArrayList                   'data to redo the lv when changes are made
    ''' <summary>
    ''' srow is stored for every row this method adds, so each subtotal row refers back to the same
    ''' source row.
    ''' </summary>
    Private Sub psubDisplayGroupTotals(ByVal sGroupname As String, ByVal srow As String)
        Dim ii As Integer = 0
        Dim sDVP As String = ""
        Dim sDVPtext As String = ""
        Dim icount As Integer = 0
        ' Rows 0 and 3 both print as ": at Par" with code Z, row 1 as Discounts (D) and row 2 as
        ' Premiums (P).
        For ii = 0 To 3
            Dim dPremiumTotal As Double = dGroupTotals(ii, 2)
            Select Case ii
                Case 0, 3
                    sDVP = "Z"
                    sDVPtext = ": at Par"
                Case 1
                    sDVP = "D"
                    sDVPtext = ": Discounts"
                Case 2
                    sDVP = "P"
                    sDVPtext = ": Premiums"
                    ' The sign is flipped only on the local copy used for display, so dGroupTotals
                    ' itself is left unchanged.
                    If RBPremiumIsMinus.Checked = True Then
                        If dPremiumTotal <> 0 Then
                            dPremiumTotal = dPremiumTotal * -1
                        End If
                    End If

            End Select
            ' A category with a zero count adds no row and does not raise icount.
            If dGroupTotals(ii, 0) = 0 Then
            Else
                Dim sDiscWRate As String = ""
                ' A rate is produced only when both numerator and denominator are non-zero;
                ' otherwise the cell stays empty. For example, 50 / 1000 formats as "0.05000".
                If dGroupTotalExtensions(ii, 1) = 0 And dGroupTotalExtensions(ii, 3) = 0 Then
                ElseIf dGroupTotalExtensions(ii, 1) <> 0 And dGroupTotalExtensions(ii, 3) <> 0 Then
                    Try
                        sDiscWRate = Format(dGroupTotalExtensions(ii, 1) / dGroupTotalExtensions(ii, 3), "#0.00000")
                    Catch
                        sDiscWRate = ""
                    End Try
                End If
                Dim sPremWRate As String = ""
                If dGroupTotalExtensions(ii, 2) = 0 And dGroupTotalExtensions(ii, 3) = 0 Then
                ElseIf dGroupTotalExtensions(ii, 2) <> 0 And dGroupTotalExtensions(ii, 3) <> 0 Then
                    Try
                        sPremWRate = Format(dGroupTotalExtensions(ii, 2) / dGroupTotalExtensions(ii, 3), "#0.00000")
                    Catch
                        sPremWRate = ""
                    End Try
                End If

                ' The label gets the count with thousands separators, e.g. 1234 gives "Group:
                ' Discounts   Count: 1,234".
                Dim sGroupnameL As String = sGroupname & sDVPtext & "   Count: " & Format(dGroupTotals(ii, 0), "#,##0")
                ' The "$Weighted" note is added only when at least one of the two rates was
                ' produced.
                If sDiscWRate <> "" Or sPremWRate <> "" Then
                    sGroupnameL &= "   Rates are $Weighted"
                End If
                Dim lvGroupTotals As New ListViewItem(sGroupnameL)
                lvGroupTotals.BackColor = ModColorST1
                With lvGroupTotals
                    ' This sub-item order (discount rate, six amounts, two blanks, premium rate,
                    ' code, three optional fields, cost basis) gives 15 cells. The recap and
                    ' spacer rows use the same layout.
                    .SubItems.Add(sDiscWRate)
                    .SubItems.Add(Format(dGroupTotals(ii, 1), "#,##0.00"))
                    .SubItems.Add(Format(dPremiumTotal, "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(ii, 3), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(ii, 4), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(ii, 5), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(ii, 6), "#,##0.00"))
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                    .SubItems.Add(sPremWRate)
                    .SubItems.Add(sDVP)
                    If bField45Active = True Then
                        .SubItems.Add(Format(dGroupTotals(ii, 11), "#,##0.00"))
                    Else
                        .SubItems.Add("")
                    End If
                    If bField46Active = True Then
                        .SubItems.Add(Format(dGroupTotals(ii, 12), "#,##0.00"))
                    Else
                        .SubItems.Add("")
                    End If
                    If bField47Active = True Then
                        .SubItems.Add(Format(dGroupTotals(ii, 13), "#,##0.00"))
                    Else
                        .SubItems.Add("")
                    End If

                    ' The cost-basis cell is filled only when bmCostBasisAccounting is set;
                    ' otherwise it is left empty to keep the layout.
                    If bmCostBasisAccounting = True Then
                        .SubItems.Add(Format(dGroupTotals(ii, 14), "#,##0.00"))
                    Else
                        .SubItems.Add("")
                    End If
                End With
                ' icount counts only the rows actually shown. It decides below whether a Recap row
                ' and a spacer row are added.
                icount = icount + 1
                If ii = 1 Or ii = 2 Then
                    ' Each list view row added here gets one entry in each parallel list, so an
                    ' index into ListView1 also indexes those lists.
                    modLVAdd(Me.ListView1, pfunLVBlue(lvGroupTotals, 3, "3", False))
                    alIDindex.Add("Group")
                    alPass1Interest.Add("0.00")
                    alReDoArray.Add(srow)
                Else
                    modLVAdd(Me.ListView1, pfunLVBlue(lvGroupTotals, 3, "3", False))
                    alIDindex.Add("Group")
                    alPass1Interest.Add("0.00")
                    alReDoArray.Add(srow)
                End If
            End If
        Next
        ' Rows 2 and 3 are folded into row 1 of the extensions in place, so after this the row 1
        ' values are the combined ones. For example, discount numerators 10, 20, 0 and
        ' denominators 100, 400, 0 become 30 / 500, giving "0.06000".
        If icount > 1 Then
            dGroupTotalExtensions(1, 1) += dGroupTotalExtensions(2, 1) + dGroupTotalExtensions(3, 1)
            dGroupTotalExtensions(1, 2) += dGroupTotalExtensions(2, 2) + dGroupTotalExtensions(3, 2)
            dGroupTotalExtensions(1, 3) += dGroupTotalExtensions(2, 3) + dGroupTotalExtensions(3, 3)
            Dim sDiscWRate As String = ""
            If dGroupTotalExtensions(1, 1) = 0 And dGroupTotalExtensions(1, 3) = 0 Then
            ElseIf dGroupTotalExtensions(1, 1) <> 0 And dGroupTotalExtensions(1, 3) <> 0 Then
                Try
                    sDiscWRate = Format(dGroupTotalExtensions(1, 1) / dGroupTotalExtensions(1, 3), "#0.00000")
                Catch
                    sDiscWRate = ""
                End Try
            End If
            Dim sPremWRate As String = ""
            If dGroupTotalExtensions(1, 2) = 0 And dGroupTotalExtensions(1, 3) = 0 Then
            ElseIf dGroupTotalExtensions(1, 2) <> 0 And dGroupTotalExtensions(1, 3) <> 0 Then
                Try
                    sPremWRate = Format(dGroupTotalExtensions(1, 2) / dGroupTotalExtensions(1, 3), "#0.00000")
                Catch
                    sPremWRate = ""
                End Try
            End If
            sDVP = ""
            sDVPtext = ": Recap"
            ' The recap count adds rows 1 to 3 only, so the count of row 0 is not included.
            Dim sGroupnameL As String = sGroupname & sDVPtext & "   Count: " & Format((dGroupTotals(1, 0) + dGroupTotals(2, 0) + dGroupTotals(3, 0)), "#,##0")
            If sDiscWRate <> "" Or sPremWRate <> "" Then
                sGroupnameL &= "   Rates are $Weighted"
            End If

            Dim lvGroupTotals As New ListViewItem(sGroupnameL)


            lvGroupTotals.BackColor = ModColorST1
            If ii = 1 Or ii = 2 Then
                lvGroupTotals.BackColor = ModColorST1
            End If

            With lvGroupTotals
                .SubItems.Add(sDiscWRate)
                ' The amount columns of the recap sum rows 1 to 3. The premium column is the
                ' exception and uses row 1 minus row 2.
                .SubItems.Add(Format((dGroupTotals(1, 1) + dGroupTotals(2, 1) + dGroupTotals(3, 1)), "#,##0.00"))
                .SubItems.Add(Format((dGroupTotals(1, 2) - dGroupTotals(2, 2)), "#,##0.00"))
                .SubItems.Add(Format((dGroupTotals(1, 3) + dGroupTotals(2, 3) + dGroupTotals(3, 3)), "#,##0.00"))
                .SubItems.Add(Format((dGroupTotals(1, 4) + dGroupTotals(2, 4) + dGroupTotals(3, 4)), "#,##0.00"))
                .SubItems.Add(Format((dGroupTotals(1, 5) + dGroupTotals(2, 5) + dGroupTotals(3, 5)), "#,##0.00"))
                .SubItems.Add(Format((dGroupTotals(1, 6) + dGroupTotals(2, 6) + dGroupTotals(3, 6)), "#,##0.00"))
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(sPremWRate)
                .SubItems.Add(sDVP)
                ' The optional-field and cost-basis cells of the recap follow the same flags as
                ' the category rows.
                If bField45Active = True Then
                    .SubItems.Add(Format((dGroupTotals(1, 11) + dGroupTotals(2, 11) + dGroupTotals(3, 11)), "#,##0.00"))
                Else
                    .SubItems.Add("")
                End If
                If bField46Active = True Then
                    .SubItems.Add(Format((dGroupTotals(1, 12) + dGroupTotals(2, 12) + dGroupTotals(3, 12)), "#,##0.00"))
                Else
                    .SubItems.Add("")
                End If
                If bField47Active = True Then
                    .SubItems.Add(Format((dGroupTotals(1, 13) + dGroupTotals(2, 13) + dGroupTotals(3, 13)), "#,##0.00"))
                Else
                    .SubItems.Add("")
                End If
                If bmCostBasisAccounting = True Then
                    .SubItems.Add(Format((dGroupTotals(1, 14) + dGroupTotals(2, 14) + dGroupTotals(3, 14)), "#,##0.00"))
                Else
                    .SubItems.Add("")
                End If
            End With
            ' The recap row also gets its matching entries in the three parallel lists.
            modLVAdd(Me.ListView1, pfunLVBlue(lvGroupTotals, 3, "3", False))
            alIDindex.Add("Group")
            alPass1Interest.Add("0.00")
            alReDoArray.Add(srow)
        End If
        If icount > 0 Then
            ' The spacer row is added only when at least one category row was shown. It has the
            ' same cell count as the rows above, is added without pfunLVBlue, and still gets
            ' parallel-list entries.
            Dim lvGroupTotals As New ListViewItem(" ")
            With lvGroupTotals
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
            modLVAdd(Me.ListView1, lvGroupTotals)
            alIDindex.Add("Group")
            alPass1Interest.Add("0.00")
            alReDoArray.Add(srow)
        End If
        ' This call runs even when no row was shown.
        Call psubZeroTheGroupTotals()
    End Sub
End Class
