' Builds the summary rows for one group in ListView1 from the form's shared total arrays. Each of
' four total categories with a nonzero count gets a labelled row of formatted totals and weighted
' rates. When more than one category appears, a recap row combining categories 1 to 3 follows,
' then a blank spacer row. Each row added to ListView1 is matched by one entry in each of three
' ArrayLists, keeping them aligned by index with the list rows. The method ends by calling
' psubZeroTheGroupTotals, so call it once per group after that group's totals are accumulated.
Imports System.Runtime
Imports System.Windows

Imports System.Drawing
Imports System.ComponentModel
Imports System.Math
Imports System.Drawing.Drawing2D

Imports System.Data.SqlClient

Partial Public Class FormVALREREL72IssueCosts
    Inherits MasterForm

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Per-group totals indexed by (category, column). Rows 0 and 3 are shown as at par, row 1 as
    ''' discounts and row 2 as premiums. Column 0 is the count that decides whether a row appears,
    ''' column 2 is the amount passed to modbrackets, and columns 11 to 14 are the optional trailing
    ''' cells.
    ''' </summary>
    Private dGroupTotals(,) As Double
    ''' <summary>
    ''' Weighted-rate numerators and denominator per category: columns 1 and 2 are each divided by
    ''' column 3 to give the two rate cells. Row 1 is also enlarged in place when a recap row is
    ''' built.
    ''' </summary>
    Private dGroupTotalExtensions(,) As Double

    ''' <summary>
    ''' Gates the premium cell of the recap row only; category rows show column 13 whenever it is
    ''' nonzero.
    ''' </summary>
    Private bField47Active As Boolean
    Private bField45Active As Boolean
    Private bField46Active As Boolean


    Private Group() As Double
    ''' <summary>
    ''' Together with the next two lists, receives one entry for every row this method adds to
    ''' ListView1, so an index into the list view also indexes these lists.
    ''' </summary>
    Private alIDindex As ArrayList
    Private alPass1Interest As ArrayList
    Private alReDoArray As ArrayList

#End Region

    Private Sub psubDisplayGroupTotals(ByVal sGroupname As String, ByVal srow As String)
        Dim ll As Integer
        Dim LVItm1 As ListViewItem
        Dim sSuffix As String = ""
        Dim sTRCtype As String = ""
        Dim dAtPar As Double
        Dim dDiscount As Double
        Dim dPremium As Double
        Dim sRecipText As String
        Dim LVItm3 As ListViewItem
        Dim sRateText1 As String
        Dim sRateText2 As String

        ' Counts category rows actually added: more than one triggers the recap row, and at least
        ' one triggers the spacer row.
        Dim iiiiPhysCount As Integer = 0

        ll = 0
        Dim dTempAmount As Double
        For ll = 0 To 3
            dTempAmount = dGroupTotals(ll, 2)
            Select Case ll
                Case 0, 3 : sSuffix = ": at Par" : sTRCtype = "Z"
                Case 1 : sSuffix = ": Discounts" : sTRCtype = "D"
                Case 2
                    sSuffix = ": Premiums" : sTRCtype = "P"
                    ' Only the displayed premium amount is negated; dGroupTotals keeps its stored
                    ' sign, so the recap below uses the unnegated value.
                    If RBPremiumIsMinus.Checked = True Then
                        If dTempAmount <> 0 Then
                            dTempAmount = dTempAmount * -1
                        End If
                    End If
            End Select

            ' A category with a zero count is skipped entirely, producing no row and no list
            ' entries.
            If dGroupTotals(ll, 0) <> 0 Then

                sRateText1 = ""
                ' Numerator and denominator must both be nonzero, otherwise the rate cell stays
                ' empty; for example 1250 over 50000 formats as 0.02500.
                If dGroupTotalExtensions(ll, 1) <> 0 And dGroupTotalExtensions(ll, 3) <> 0 Then
                    Try
                        sRateText1 = Format(dGroupTotalExtensions(ll, 1) / dGroupTotalExtensions(ll, 3), "#0.00000")
                    Catch
                        sRateText1 = ""
                    End Try
                End If
                sRateText2 = ""
                If dGroupTotalExtensions(ll, 2) <> 0 And dGroupTotalExtensions(ll, 3) <> 0 Then
                    Try
                        sRateText2 = Format(dGroupTotalExtensions(ll, 2) / dGroupTotalExtensions(ll, 3), "#0.00000")
                    Catch
                        sRateText2 = ""
                    End Try
                End If

                ' The count gets thousands separators, so 1234 becomes "1,234". The weighted-rates
                ' note is appended only when at least one rate was computed.
                sRecipText = sGroupname & sSuffix & "   Count: " & Format(dGroupTotals(ll, 0), "#,##0")
                If sRateText1 <> "" Or sRateText2 <> "" Then
                    sRecipText += "   Rates are $Weighted"
                End If
                LVItm1 = ModListView.pfunLVNewWHITEFiller(sRecipText)
                LVItm1.BackColor = ModColor.ModColorST1

                With LVItm1
                    .SubItems.Add(sRateText1)     'rate is now a rate of % in total
                    .SubItems.Add(Format(dGroupTotals(ll, 1), "#,##0.00"))
                    .SubItems.Add(moddata.modbrackets(dTempAmount))
                    .SubItems.Add(Format(dGroupTotals(ll, 3), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(ll, 4), "#,##0.00"))                  'Est Pay
                    .SubItems.Add(Format(dGroupTotals(ll, 5), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(ll, 6), "#,##0.00"))
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                    .SubItems.Add(sRateText2)     'reports Premium or Disc rate in total
                    .SubItems.Add(sTRCtype)
                    ' Zero values show as blank cells rather than 0.00. Column 14 is shown or
                    ' blanked on its own value.
                    If dGroupTotals(ll, 11) <> 0 Then
                        .SubItems.Add(Format(dGroupTotals(ll, 11), "#,##0.00"))
                    Else
                        .SubItems.Add("")
                    End If
                    If dGroupTotals(ll, 12) <> 0 Then
                        .SubItems.Add(Format(dGroupTotals(ll, 12), "#,##0.00"))
                    Else
                        .SubItems.Add("")
                    End If
                    If dGroupTotals(ll, 13) <> 0 Then
                        .SubItems.Add(Format(dGroupTotals(ll, 13), "#,##0.00"))
                    Else
                        .SubItems.Add("")
                    End If
                    If dGroupTotals(ll, 14) <> 0 Then
                        .SubItems.Add(Format(dGroupTotals(ll, 14), "#,##0.00"))
                    Else
                        .SubItems.Add("")
                    End If
                End With

                iiiiPhysCount += 1

                ' Each category row appends the same three entries: "Group", an interest of "0.00"
                ' and the caller's srow.
                If ll = 1 Or ll = 2 Then
                    ModListView.modLVAdd(ListView1, ModListView.pfunLVBlue(LVItm1, 3, "3", False))
                    alIDindex.Add("Group")
                    alPass1Interest.Add("0.00")
                    alReDoArray.Add(srow)
                Else
                    ModListView.modLVAdd(ListView1, ModListView.pfunLVBlue(LVItm1, 3, "3", False))
                    alIDindex.Add("Group")
                    alPass1Interest.Add("0.00")
                    alReDoArray.Add(srow)
                End If
            End If
        Next
        ' The recap combines categories 1 to 3 and leaves category 0 out. For example, counts of
        ' 2, 3, 1 and 0 for rows 0 to 3 give three category rows, so a recap with count 3+1+0 = 4
        ' is added.
        If iiiiPhysCount > 1 Then
            ' Rows 2 and 3 are added into row 1 of the extensions rather than into a temporary.
            ' From here on, row 1 holds the combined numerators and denominator used for the recap
            ' rates.
            dGroupTotalExtensions(1, 1) += dGroupTotalExtensions(2, 1) + dGroupTotalExtensions(3, 1)
            dGroupTotalExtensions(1, 2) += dGroupTotalExtensions(2, 2) + dGroupTotalExtensions(3, 2)
            dGroupTotalExtensions(1, 3) += dGroupTotalExtensions(2, 3) + dGroupTotalExtensions(3, 3)

            sRateText1 = ""
            If dGroupTotalExtensions(1, 1) <> 0 And dGroupTotalExtensions(1, 3) <> 0 Then
                Try
                    sRateText1 = Format(dGroupTotalExtensions(1, 1) / dGroupTotalExtensions(1, 3), "#0.00000")
                Catch
                    sRateText1 = ""
                End Try
            End If
            sRateText2 = ""
            If dGroupTotalExtensions(1, 2) <> 0 And dGroupTotalExtensions(1, 3) <> 0 Then
                Try
                    sRateText2 = Format(dGroupTotalExtensions(1, 2) / dGroupTotalExtensions(1, 3), "#0.00000")
                Catch
                    sRateText2 = ""
                End Try
            End If

            sTRCtype = ""
            sSuffix = ": Recap"
            sRecipText = sGroupname & sSuffix & "   Count: " & Format(dGroupTotals(1, 0) + dGroupTotals(2, 0) + dGroupTotals(3, 0), "#,##0")
            If sRateText1 <> "" Or sRateText2 <> "" Then
                sRecipText += "   Rates are $Weighted"
            End If
            LVItm1 = ModListView.pfunLVNewWHITEFiller(sRecipText)
            LVItm1.BackColor = ModColor.ModColorST1
            If ll = 1 Or ll = 2 Then
                LVItm1.BackColor = ModColor.ModColorST1
            End If

            With LVItm1
                .SubItems.Add(sRateText1)     'rate is now a rate of % in total
                .SubItems.Add(Format(dGroupTotals(1, 1) + dGroupTotals(2, 1) + dGroupTotals(3, 1), "#,##0.00"))
                ' The recap amount nets discounts (row 1) against premiums (row 2) using the
                ' stored, unnegated premium; row 3 is not part of this cell.
                .SubItems.Add(moddata.modbrackets(dGroupTotals(1, 2) - dGroupTotals(2, 2)))
                .SubItems.Add(Format(dGroupTotals(1, 3) + dGroupTotals(2, 3) + dGroupTotals(3, 3), "#,##0.00"))
                .SubItems.Add(Format(dGroupTotals(1, 4) + dGroupTotals(2, 4) + dGroupTotals(3, 4), "#,##0.00"))                  'Est Pay
                .SubItems.Add(Format(dGroupTotals(1, 5) + dGroupTotals(2, 5) + dGroupTotals(3, 5), "#,##0.00"))
                .SubItems.Add(Format(dGroupTotals(1, 6) + dGroupTotals(2, 6) + dGroupTotals(3, 6), "#,##0.00"))
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(sRateText2)     'reports Premium or Disc rate in total
                .SubItems.Add(sTRCtype)
                dAtPar = dGroupTotals(1, 11) + dGroupTotals(2, 11) + dGroupTotals(3, 11)
                ' Unlike category rows, the recap's trailing cells depend on the field flags.
                ' At-par and discount need their flag and a nonzero total, premium needs only its
                ' flag and may show 0.00, and the last cell needs cost-basis accounting.
                If bField45Active = True And dAtPar <> 0 Then
                    .SubItems.Add(Format(dAtPar, "#,##0.00"))
                Else
                    .SubItems.Add("")
                End If
                dDiscount = dGroupTotals(1, 12) + dGroupTotals(2, 12) + dGroupTotals(3, 12)
                If bField46Active = True And dDiscount <> 0 Then
                    .SubItems.Add(Format(dDiscount, "#,##0.00"))
                Else
                    .SubItems.Add("")
                End If
                dPremium = dGroupTotals(1, 13) + dGroupTotals(2, 13) + dGroupTotals(3, 13)
                If bField47Active = True Then
                    .SubItems.Add(Format(dPremium, "#,##0.00"))
                Else
                    .SubItems.Add("")
                End If
                If moddata.bmCostBasisAccounting = True Then
                    .SubItems.Add(Format(dGroupTotals(1, 14) + dGroupTotals(2, 14) + dGroupTotals(3, 14), "#,##0.00"))
                Else
                    .SubItems.Add("")
                End If
            End With
            ModListView.modLVAdd(ListView1, ModListView.pfunLVBlue(LVItm1, 3, "3", False))
            alIDindex.Add("Group")
            alPass1Interest.Add("0.00")
            alReDoArray.Add(srow)
        End If

        If iiiiPhysCount > 0 Then
            ' The spacer row carries the same fifteen subitems as a data row so every column stays
            ' aligned. It still adds list entries to keep the indexes matched.
            LVItm3 = ModListView.pfunLVNewWHITEFiller(" ")
            With LVItm3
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
            ModListView.modLVAdd(ListView1, LVItm3)
            alIDindex.Add("Group")
            alPass1Interest.Add("0.00")
            alReDoArray.Add(srow)
        End If

        ' Called last, after every row for this group has read the totals and the recap has
        ' changed row 1 of the extensions.
        psubZeroTheGroupTotals()

    End Sub

End Class
