' Writes the group summary rows of a bond listing into ListView1. For each of four group slots
' with a nonzero count it adds a total row. It then adds a combined recap row when more than one
' slot was shown, and finally a blank spacer row. Counts and amounts come from dGroupTotals, and
' weighted face and book rates are derived from numerators and weights in dGroupTotalExtensions.
' Every row added also appends one entry to each of alIDindex, alPass1Interest and alReDoArray,
' keeping those lists aligned with the list view rows. The totals must be accumulated before the
' display routine runs, and it ends by calling psubZeroTheGroupTotals.
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Drawing

Partial Public Class FormVALREREL72Bonds
	Inherits MasterForm


    ''' <summary>
    ''' Row index is the group slot: 0 and 3 are labelled at Par (Z), 1 Discounts (D), 2 Premiums
    ''' (P). Column 0 is the count that decides whether a slot is shown, column 2 fills the premium
    ''' column, and columns 1, 3 to 6 and 11 to 14 fill the other amount columns.
    ''' </summary>
    Private dGroupTotals(,) As Double
    ''' <summary>
    ''' Same slots as dGroupTotals; columns 1 and 2 are the face and book numerators and column 3 is
    ''' the weight both rates divide by. The recap step adds slots 2 and 3 into slot 1 in place.
    ''' </summary>
    Private dGroupTotalExtensions(,) As Double

    ''' <summary>
    ''' Together with bField45Active and bField46Active, this decides whether the recap row shows
    ''' the combined column 13, 11 and 12 totals.
    ''' </summary>
    Private bField47Active As Boolean
    Private bField45Active As Boolean
    Private bField46Active As Boolean
    Private Group() As Double
    ''' <summary>
    ''' alIDindex, alPass1Interest and alReDoArray each get exactly one entry per ListView1 row this
    ''' method adds, so their indexes stay in step with the rows.
    ''' </summary>
    Private alIDindex As ArrayList
    Private alPass1Interest As ArrayList
    Private alReDoArray As ArrayList

    ''' <summary>
    ''' sGroupname prefixes every label, and srow is stored in alReDoArray for each row added,
    ''' including the recap and spacer rows.
    ''' </summary>
    Private Sub psubDisplayGroupTotals(ByVal sGroupname As String, ByVal srow As String)
        Dim i As Integer = 0
        Dim sZPD As String = ""
        Dim SZPDLong As String = ""
        Dim iNumberOfGroupsDisplayed As Integer
        Dim sExtension As String

        Dim dPremiumTotal As Double

        iNumberOfGroupsDisplayed = 0

        For i = 0 To 3
            dPremiumTotal = dGroupTotals(i, 2)
            Select Case i
                Case 0
                    SZPDLong = ": at Par"
                    sZPD = "Z"
                Case 3
                    SZPDLong = ": at Par"
                    sZPD = "Z"
                Case 1
                    SZPDLong = ": Discounts"
                    sZPD = "D"
                Case 2
                    ' Only the displayed premium figure is negated; dGroupTotals(2, 2) itself is
                    ' unchanged, so the recap row later uses the raw value.
                    If RBPremiumIsMinus.Checked Then
                        If dPremiumTotal <> 0 Then
                            dPremiumTotal = dPremiumTotal * -1
                        End If
                    End If
                    SZPDLong = ": Premiums"
                    sZPD = "P"
            End Select
            ' A slot with zero count is skipped entirely, adding no row and no list entries.
            If dGroupTotals(i, 0) <> 0 Then
                Dim dRateFace As Double
                Dim dRateBook As Double
                Dim sRateFace As String
                Dim sRateBook As String
                sRateFace = ""
                sRateBook = ""

                ' The rate is shown only when both numerator and weight are nonzero, so a rate
                ' column can stay blank even when the slot has rows. For example, 5000 over a
                ' weight of 100000 gives 0.05, shown as "0.05000".
                If dGroupTotalExtensions(i, 1) <> 0 And dGroupTotalExtensions(i, 3) <> 0 Then
                    Try
                        dRateFace = dGroupTotalExtensions(i, 1) / dGroupTotalExtensions(i, 3)
                        sRateFace = Format(dRateFace, "#0.00000")
                    Catch
                        sRateFace = ""
                    End Try
                End If
                If dGroupTotalExtensions(i, 2) <> 0 And dGroupTotalExtensions(i, 3) <> 0 Then
                    Try
                        dRateBook = dGroupTotalExtensions(i, 2) / dGroupTotalExtensions(i, 3)
                        sRateBook = Format(dRateBook, "#0.00000")
                    Catch
                        sRateBook = ""
                    End Try
                End If
                'then recap total for quick review.

                sExtension = sGroupname & SZPDLong & "   Count: " & Format(dGroupTotals(i, 0), "#,##0")
                ' The weighted note is appended only when at least one of the two rates was
                ' computed.
                If sRateFace <> "" Or sRateBook <> "" Then
                    sExtension = sExtension & "   Rates are $Weighted"
                End If

                Dim lvItemRecap As ListViewItem

                lvItemRecap = pfunLVNewWHITEFiller(sExtension)
                lvItemRecap.BackColor = ModColorST1
                With lvItemRecap
                    .SubItems.Add(sRateFace)
                    ' Subitem order must match the list view column order; positions eight and
                    ' nine are deliberately blank.
                    .SubItems.Add(Format(dGroupTotals(i, 1), "#,##0.00"))
                    .SubItems.Add(modbrackets(dPremiumTotal))
                    .SubItems.Add(Format(dGroupTotals(i, 3), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(i, 4), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(i, 5), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(i, 6), "#,##0.00"))
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                    .SubItems.Add(sRateBook)
                    .SubItems.Add(sZPD)
                    ' Columns 11 and 12 show blank rather than 0.00 when zero; column 14 is shown
                    ' only when column 13 is nonzero.
                    If dGroupTotals(i, 11) <> 0 Then
                        .SubItems.Add(Format(dGroupTotals(i, 11), "#,##0.00"))
                    Else
                        .SubItems.Add("")
                    End If

                    If dGroupTotals(i, 12) <> 0 Then
                        .SubItems.Add(Format(dGroupTotals(i, 12), "#,##0.00"))
                    Else
                        .SubItems.Add("")
                    End If
                    If dGroupTotals(i, 13) <> 0 Then
                        .SubItems.Add(Format(dGroupTotals(i, 13), "#,##0.00"))
                        .SubItems.Add(Format(dGroupTotals(i, 14), "#,##0.00"))
                    Else
                        .SubItems.Add("")
                        .SubItems.Add("")
                    End If

                End With

                ' This count decides whether the recap row and the spacer row are written.
                iNumberOfGroupsDisplayed = iNumberOfGroupsDisplayed + 1

                ' Both branches add the same row and list entries, so every displayed slot is
                ' handled alike.
                If i = 1 Or i = 2 Then
                    modLVAdd(ListView1, pfunLVBlue(lvItemRecap, 3, "3", False))
                    alIDindex.Add("Group")
                    alPass1Interest.Add("0.00")

                    '' '' '' ''dont recalc on groups

                    alReDoArray.Add(srow)
                Else 'include premiums and discounts in recap that we may want to recalc and display variance
                    modLVAdd(ListView1, pfunLVBlue(lvItemRecap, 3, "3", False))
                    alIDindex.Add("Group")
                    alPass1Interest.Add("0.00")

                    '' '' '' ''dont recalc on groups

                    alReDoArray.Add(srow)
                End If

            End If
        Next

        ' The recap folds slots 2 and 3 into slot 1 of dGroupTotalExtensions, so after this slot 1
        ' no longer holds the discount figures alone. Slot 0 is left out of every recap sum.
        If iNumberOfGroupsDisplayed > 1 Then

            'make grand total here  .when more than one displayed

            dGroupTotalExtensions(1, 1) += dGroupTotalExtensions(2, 1) + dGroupTotalExtensions(3, 1)
            dGroupTotalExtensions(1, 2) += dGroupTotalExtensions(2, 2) + dGroupTotalExtensions(3, 2)
            dGroupTotalExtensions(1, 3) += dGroupTotalExtensions(2, 3) + dGroupTotalExtensions(3, 3)
            Dim sRateFace As String
            Dim sRateBook As String

            'Z,D,P
            '0,1,2

            sRateFace = ""
            sRateBook = ""

            ' Rates here use the combined slot 1 sums, so they are weighted over slots 1 to 3
            ' together.
            If dGroupTotalExtensions(1, 1) <> 0 And dGroupTotalExtensions(1, 3) <> 0 Then
                Try
                    sRateFace = Format(dGroupTotalExtensions(1, 1) / dGroupTotalExtensions(1, 3), "#0.00000")
                Catch
                    sRateFace = ""
                End Try
            End If
            If dGroupTotalExtensions(1, 2) <> 0 And dGroupTotalExtensions(1, 3) <> 0 Then
                Try
                    sRateBook = Format(dGroupTotalExtensions(1, 2) / dGroupTotalExtensions(1, 3), "#0.00000")
                Catch
                    sRateBook = ""
                End Try
            End If
            'next section
            'if more than one

            sZPD = ""
            SZPDLong = ": Recap"
            'then recap total for quick review.

            sExtension = sGroupname & SZPDLong & "   Count: " & Format(dGroupTotals(1, 0) + dGroupTotals(2, 0) + dGroupTotals(3, 0), "#,##0")
            If sRateFace <> "" Or sRateBook <> "" Then
                sExtension = sExtension & "   Rates are $Weighted"
            End If

            Dim lvItemRecap As ListViewItem

            lvItemRecap = pfunLVNewWHITEFiller(sExtension)
            lvItemRecap.BackColor = ModColorST1

            If i = 1 Or i = 2 Then
                lvItemRecap.BackColor = ModColorST1
            End If

            With lvItemRecap
                .SubItems.Add(sRateFace)
                .SubItems.Add(Format(dGroupTotals(1, 1) + dGroupTotals(2, 1) + dGroupTotals(3, 1), "#,##0.00"))
                ' The recap premium is slot 1 column 2 minus slot 2 column 2, without the
                ' RBPremiumIsMinus adjustment. For example, 0 and 150 give -150 before
                ' modbrackets.
                .SubItems.Add(modbrackets(dGroupTotals(1, 2) - dGroupTotals(2, 2)))
                .SubItems.Add(Format(dGroupTotals(1, 3) + dGroupTotals(2, 3) + dGroupTotals(3, 3), "#,##0.00"))
                .SubItems.Add(Format(dGroupTotals(1, 4) + dGroupTotals(2, 4) + dGroupTotals(3, 4), "#,##0.00"))
                .SubItems.Add(Format(dGroupTotals(1, 5) + dGroupTotals(2, 5) + dGroupTotals(3, 5), "#,##0.00"))
                .SubItems.Add(Format(dGroupTotals(1, 6) + dGroupTotals(2, 6) + dGroupTotals(3, 6), "#,##0.00"))
                'changed 3/3/2014 to avoid conflict with yield fields by adding Zero Point sections
                ' gain and losses ARE NOT hidden as they are not subject to amortization and different.
                .SubItems.Add(" ")

                'yield before tax
                .SubItems.Add(" ")
                .SubItems.Add(sRateBook)
                .SubItems.Add(sZPD)
                Dim dSecurityOtherItem As Double
                dSecurityOtherItem = dGroupTotals(1, 11) + dGroupTotals(2, 11) + dGroupTotals(3, 11)
                ' The combined column 11 and 12 totals appear only when their field flag is set
                ' and the sum is nonzero.
                If bField45Active And dSecurityOtherItem <> 0 Then
                    .SubItems.Add(Format(dSecurityOtherItem, "#,##0.00"))
                Else
                    .SubItems.Add("")
                End If
                dSecurityOtherItem = dGroupTotals(1, 12) + dGroupTotals(2, 12) + dGroupTotals(3, 12)
                If bField46Active And dSecurityOtherItem <> 0 Then
                    .SubItems.Add(Format(dSecurityOtherItem, "#,##0.00"))
                Else
                    .SubItems.Add("")
                End If
                ' Column 13 is gated on bField47Active alone, so a zero sum still prints 0.00 when
                ' the flag is set.
                If bField47Active Then
                    .SubItems.Add(Format(dGroupTotals(1, 13) + dGroupTotals(2, 13) + dGroupTotals(3, 13), "#,##0.00"))
                Else
                    .SubItems.Add("")
                End If
                ' In the recap, column 14 depends on bmCostBasisAccounting, not on column 13 as in
                ' the slot rows.
                If bmCostBasisAccounting = True Then
                    .SubItems.Add(Format(dGroupTotals(1, 14) + dGroupTotals(2, 14) + dGroupTotals(3, 14), "#,##0.00"))
                Else
                    .SubItems.Add("")
                End If

            End With

            modLVAdd(Me.ListView1, pfunLVBlue(lvItemRecap, 3, "3", False))
            alIDindex.Add("Group")
            alPass1Interest.Add("0.00")
            alReDoArray.Add(srow)
        End If

        ' The spacer follows any displayed group and carries 15 subitems so it spans the same
        ' columns as the total rows.
        If iNumberOfGroupsDisplayed > 0 Then
            Dim lvitemblank As ListViewItem
            lvitemblank = pfunLVNewWHITEFiller(" ")
            With lvitemblank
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
            modLVAdd(Me.ListView1, lvitemblank)
            ' The spacer row also gets list entries so the parallel lists stay aligned with
            ' ListView1.
            alIDindex.Add("Group")
            alPass1Interest.Add("0.00")
            alReDoArray.Add(srow)
        End If

        ' Called only after every read of both totals arrays, including the in-place fold into
        ' slot 1.
        psubZeroTheGroupTotals()
    End Sub
End Class
