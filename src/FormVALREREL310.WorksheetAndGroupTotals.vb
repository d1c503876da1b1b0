' Holds running totals at two levels, worksheet and group, plus a four-fee block, and turns them
' into coloured summary rows in ListView1. In the totals arrays, row 1 is income, row 2 is
' expense, and rows 0 and 3 are labelled none. Column 0 of each row is a count and columns 1 to 6
' are amounts. The extension arrays keep sums whose quotients are shown as weighted rates. Each
' display routine adds "No" to alindex for every row it adds, which keeps alindex aligned with
' ListView1. It then zeroes its own accumulators, so it must run after the last record of a
' worksheet or group and before the next one starts.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Drawing.Color

Partial Public Class FormVALREREL310
    Inherits RENLAVO.MasterForm

    ''' <summary>
    ''' Book values for the current four-fee block. Only indices 0 to 2 are read or reset here: 0 is
    ''' shown bracketed, 1 is shown bracketed as expense, and 2 is shown as income.
    ''' </summary>
    Dim dFourFeesBookValue(4) As Double
    ''' <summary>
    ''' Totals for the current four-fee block, using indices 1 to 3. Index 2 divided by index 3
    ''' gives the effective rate, and index 1 is shown bracketed.
    ''' </summary>
    Dim dFourFeesTotal(3) As Double
    ''' <summary>
    ''' Label for the next four-fee recap row. It is set to the first trimmed piece of the current
    ''' record's element 30 each time a recap is closed.
    ''' </summary>
    Dim sFourFeesID As String
    ''' <summary>
    ''' Weighted-rate sums per category row for the current group. Column 1 divided by column 3
    ''' gives the first rate and column 2 divided by column 3 gives the second. Only rows 1 to 3 and
    ''' columns 1 to 3 are reset here.
    ''' </summary>
    Dim dGroupTotalExtensions(3, 3) As Double
    Dim dWorksheetTotalExtensions(3, 3) As Double
    ''' <summary>
    ''' Parallel to the rows of ListView1: every summary row added here is matched by one "No"
    ''' entry, so a row's position in ListView1 and in alindex stay the same.
    ''' </summary>
    Dim alindex As ArrayList
    ''' <summary>
    ''' Per category row (0 to 3): column 0 is the count and columns 1 to 6 are amounts. Column 2 is
    ''' shown bracketed, and the net recap uses income minus expense for it.
    ''' </summary>
    Dim dGroupTotals(3, 6) As Double
    Dim dWorksheetTotals(3, 6) As Double
    ''' <summary>
    ''' When True, psubMultipleFeeIDTotals skips adding its recap row but still resets the four-fee
    ''' accumulators and the ID.
    ''' </summary>
    Dim bDoTotalsOnly As Boolean
    ' Fees

    '4.	Loans
    '[1] Origination fee (pts and loan fees)
    '[2] Commitment fee (pts and loan fees)
    '[3] Acquisition fee (pts and loan fee)
    '[4] All Other (pts and loan fees)

    Private Sub psubZeroTheWorksheetTotals()

        ' Clears every count and amount in the worksheet totals. The upper bound of the second
        ' dimension is read from the array, so adding columns still clears them.
        Dim iLoop1 As Integer
        For iLoop1 = 0 To 3
            Dim iLoop2 As Integer
            For iLoop2 = 0 To UBound(dWorksheetTotals, 2)
                dWorksheetTotals(iLoop1, iLoop2) = 0
            Next iLoop2
        Next iLoop1
        ' Only rows 1 to 3 and columns 1 to 3 of the extensions are cleared; row 0 and column 0
        ' keep whatever they held.
        For iLoop1 = 1 To 3
            dWorksheetTotalExtensions(iLoop1, 1) = 0
            dWorksheetTotalExtensions(iLoop1, 2) = 0
            dWorksheetTotalExtensions(iLoop1, 3) = 0
        Next iLoop1

    End Sub
    ''' <summary>
    ''' Splits sId on smdiamond, matching the separator case-insensitively. With bReturnDescription
    ''' True it returns only the trimmed first piece. Otherwise it rebuilds the string from the
    ''' first piece plus each later non-blank piece, dropping blank segments: for example, with S as
    ''' the separator, "A" S " " S "B" becomes "A" S "B". Any exception returns sId unchanged, and
    ''' the result is always trimmed at both ends.
    ''' </summary>
    Private Function modfunRemoveDiamondsFromID(ByVal sId As String, ByVal bReturnDescription As Boolean) As String


        Dim asplit() As String
        modfunRemoveDiamondsFromID = sId
        Try
            ' A limit of -1 keeps every piece. An empty sId gives a single empty piece, so the
            ' result is empty.
            asplit = Split(sId, smdiamond, -1, CompareMethod.Text)
            If bReturnDescription Then
                modfunRemoveDiamondsFromID = Trim(asplit(0))
            Else
                ' The first piece is kept even when it is blank, because the blank check below
                ' starts at index 1.
                modfunRemoveDiamondsFromID = Trim(asplit(0))
                If UBound(asplit) > 0 Then

                    Dim iloop As Integer
                    For iloop = 1 To UBound(asplit)

                        ' Later pieces are tested trimmed but appended untrimmed, so inner spaces
                        ' survive and only the ends are trimmed at the exit.
                        If Trim(asplit(iloop)) <> "" Then
                            modfunRemoveDiamondsFromID = modfunRemoveDiamondsFromID + smdiamond + asplit(iloop)

                        End If
                    Next iloop
                End If
            End If
        Catch ex As Exception
            ' Restores the input so that a failed split returns sId as it arrived.
            modfunRemoveDiamondsFromID = sId
        End Try

        ' The final trim runs on every path, including the catch path.
        modfunRemoveDiamondsFromID = Trim(modfunRemoveDiamondsFromID)
    End Function
    ''' <summary>
    ''' Closes one four-fee block: it shows a recap row for the block, then seeds the next block's
    ''' label and clears its totals. It does nothing unless
    ''' bmVALREREL10CreateMultipleRecordsForMultipleFees is set. Any exception is swallowed, so a
    ''' failure before the reset leaves the old totals and label in place for the next block.
    ''' </summary>
    Private Sub psubMultipleFeeIDTotals(ByVal sID As String)
        'only called if VALREREL10/Corp and Insurance invest write offs tab create records = true

        'this sub add the four fees as a group to the multiple totals
        'or, since the second fee has no interest, it would be unfair
        'to consider the third fee record when ending the multiple fee totals

        If Not bmVALREREL10CreateMultipleRecordsForMultipleFees Then
            Exit Sub 'occurs when btookinto=false
        End If
        'for the fourth add, write out the record
        'reset the totals to zero and start again
        Try
            Dim dEffectiveRate As Double = 0
            ' The rate stays 0 unless both parts are non-zero. For example, 150 / 3000 gives 0.05,
            ' shown as "0.05000".
            If dFourFeesTotal(2) <> 0 And dFourFeesTotal(3) <> 0 Then
                Dim dNumerator As Double = dFourFeesTotal(2)
                Dim dDenominator As Double = dFourFeesTotal(3)
                dEffectiveRate = dFourFeesTotal(2) / dFourFeesTotal(3)
            End If
            ' The row is skipped in totals-only mode, but the reset below still runs.
            If Not bDoTotalsOnly Then


                Dim wlistviewitem As ListViewItem
                ' The row ends up with the text plus twelve subitems, indices 0 to 12, which the
                ' colouring loop below relies on.
                wlistviewitem = ModListView.pfunLVNewWHITEFiller(sFourFeesID & " Net income recap: Effective rate is $Weighted")
                wlistviewitem.BackColor = FormTestColors.LblClassicGrayLighter.BackColor
                With wlistviewitem
                    .SubItems.Add(Format(dEffectiveRate, "#0.00000"))
                    .SubItems.Add(modbrackets(dFourFeesBookValue(0)))
                    .SubItems.Add(modbrackets(dFourFeesTotal(1)))
                    .SubItems.Add("Income - Expense")
                    .SubItems.Add(modbrackets(dFourFeesBookValue(1)))
                    .SubItems.Add(Format(dFourFeesBookValue(2), "#,##0.00"))
                    ' Net of the two book values: for example, 500 - 200 shows as "300.00".
                    .SubItems.Add(Format(dFourFeesBookValue(2) - dFourFeesBookValue(1), "#,##0.00"))
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                End With


                ' Without this, the per-subitem BackColor set in the loop would be ignored in
                ' favour of the item's style.
                wlistviewitem.UseItemStyleForSubItems = False
                Dim iloop As Integer
                ' The range 0 to 12 must match the subitem count built above; one more would go
                ' out of range.
                For iloop = 0 To 12
                    wlistviewitem.SubItems(iloop).BackColor = FormTestColors.LblClassicGrayLighter.BackColor
                Next iloop
                modLVAdd(ListView1, wlistviewitem)
                ' Keeps alindex the same length as ListView1.
                alindex.Add("No")
            End If

            ' The next block is labelled from the record that triggered this close, not from the
            ' block just shown.
            sFourFeesID = modfunRemoveDiamondsFromID(samRecord(30), True)
            dFourFeesTotal(1) = 0
            dFourFeesTotal(2) = 0
            dFourFeesTotal(3) = 0
            dFourFeesBookValue(0) = 0
            dFourFeesBookValue(1) = 0
            dFourFeesBookValue(2) = 0

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same reset as for the worksheet totals, but with the column bound fixed at 6, which matches
    ''' the declared size of dGroupTotals.
    ''' </summary>
    Private Sub psubZeroTheGroupTotals()
        Dim iLoop1 As Integer


        For iLoop1 = 0 To 3
            Dim iLoop2 As Integer
            For iLoop2 = 0 To 6
                dGroupTotals(iLoop1, iLoop2) = 0
            Next iLoop2
        Next iLoop1
        For iLoop1 = 1 To 3
            dGroupTotalExtensions(iLoop1, 1) = 0
            dGroupTotalExtensions(iLoop1, 2) = 0
            dGroupTotalExtensions(iLoop1, 3) = 0
        Next iLoop1
    End Sub
    ''' <summary>
    ''' Adds one row per category whose count is non-zero. Unless bmFASBLoanFeesAreInsteadPrincipal
    ''' is True, it then adds a net recap row when at least one category row was shown. It always
    ''' zeroes the worksheet totals at the end, even when nothing was shown.
    ''' </summary>
    Private Sub psubDisplayWorksheetTotals(ByVal sworksheetname As String)
        Dim iLoop1 As Integer
        Dim sTemp As String = ""
        Dim stempin As String = ""
        Dim iTotals As Integer
        iTotals = 0

        ' Rows 0 and 3 are both labelled none with code "N"; row 1 is "I" and row 2 is "E".
        For iLoop1 = 0 To 3
            Select Case iLoop1
                Case 0, 3
                    sTemp = "N"
                    stempin = ": None"
                Case 1
                    sTemp = "I"
                    stempin = ": Income"
                Case 2
                    sTemp = "E"
                    stempin = ": Expense"
            End Select
            ' A category with a zero count adds no row and does not count towards iTotals.
            If dWorksheetTotals(iLoop1, 0) <> 0 Then

                Dim etemprate As String = ""
                ' A rate is left blank unless both its numerator and its denominator are non-zero.
                If dWorksheetTotalExtensions(iLoop1, 1) <> 0 And dWorksheetTotalExtensions(iLoop1, 3) <> 0 Then
                    Try
                        etemprate = Format(dWorksheetTotalExtensions(iLoop1, 1) / dWorksheetTotalExtensions(iLoop1, 3), "#0.00000")
                    Catch
                        etemprate = ""
                    End Try
                End If
                Dim btemprate As String = ""
                If dWorksheetTotalExtensions(iLoop1, 2) <> 0 And dWorksheetTotalExtensions(iLoop1, 3) <> 0 Then
                    Try
                        btemprate = Format(dWorksheetTotalExtensions(iLoop1, 2) / dWorksheetTotalExtensions(iLoop1, 3), "#0.00000")
                    Catch
                        btemprate = ""
                    End Try
                End If


                ' "Rates are $Weighted" is appended only if at least one of the two rates is
                ' non-blank.
                Dim stext As String = "Worksheet: " & sworksheetname & stempin & "   " & "Count: " & Format(dWorksheetTotals(iLoop1, 0), "#,##0")
                If etemprate <> "" Or btemprate <> "" Then
                    stext = stext & "   " & "Rates are $Weighted"
                End If

                Dim lvitemei As ListViewItem
                lvitemei = ModListView.pfunLVNewWHITEFiller(stext)
                lvitemei.BackColor = ModColor.ModColorST4
                With lvitemei
                    .SubItems.Add(etemprate)
                    .SubItems.Add(Format(dWorksheetTotals(iLoop1, 1), "#,##0.00"))
                    .SubItems.Add(modbrackets(dWorksheetTotals(iLoop1, 2)))
                    .SubItems.Add(Format(dWorksheetTotals(iLoop1, 3), "#,##0.00"))
                    .SubItems.Add(Format(dWorksheetTotals(iLoop1, 4), "#,##0.00"))
                    .SubItems.Add(Format(dWorksheetTotals(iLoop1, 5), "#,##0.00"))
                    .SubItems.Add(Format(dWorksheetTotals(iLoop1, 6), "#,##0.00"))
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                    .SubItems.Add(btemprate)
                    .SubItems.Add(sTemp)
                    .SubItems.Add("")
                End With
                iTotals = iTotals + 1
                ' Both branches add the row the same way, so income, expense and none rows are
                ' styled alike.
                If iLoop1 = 1 Or iLoop1 = 2 Then
                    modLVAdd(ListView1, pfunLVBlue(lvitemei, 3, "3", False))
                    alindex.Add("No")
                Else
                    modLVAdd(ListView1, pfunLVBlue(lvitemei, 3, "3", False))
                    alindex.Add("No")
                End If
            End If
        Next iLoop1


        ' The recap needs at least one category row to have been shown. When it is suppressed, the
        ' totals are still zeroed below.
        If iTotals >= 1 Then
            If bmFASBLoanFeesAreInsteadPrincipal = True Then
                'we don't display running sub totals
            Else
                ' Rows 2 and 3 are folded into row 1 in place, which overwrites row 1's own sums.
                ' This must happen after the per-category rows have used them, and it is harmless
                ' because the zeroing call follows. For example, sums of 50 and 30 over 1000 and
                ' 500 give 80 / 1500, shown as "0.05333".
                dWorksheetTotalExtensions(1, 1) += dWorksheetTotalExtensions(2, 1) + dWorksheetTotalExtensions(3, 1)
                dWorksheetTotalExtensions(1, 2) += dWorksheetTotalExtensions(2, 2) + dWorksheetTotalExtensions(3, 2)
                dWorksheetTotalExtensions(1, 3) += dWorksheetTotalExtensions(2, 3) + dWorksheetTotalExtensions(3, 3)

                Dim temprate As String = ""
                Dim beta3 As String = ""
                If dWorksheetTotalExtensions(1, 1) <> 0 And dWorksheetTotalExtensions(1, 3) <> 0 Then
                    Try
                        temprate = Format(dWorksheetTotalExtensions(1, 1) / dWorksheetTotalExtensions(1, 3), "#0.00000")
                    Catch
                        temprate = ""
                    End Try
                End If
                If dWorksheetTotalExtensions(1, 2) <> 0 And dWorksheetTotalExtensions(1, 3) <> 0 Then
                    Try
                        beta3 = Format(dWorksheetTotalExtensions(1, 2) / dWorksheetTotalExtensions(1, 3), "#0.00000")
                    Catch
                        beta3 = ""
                    End Try
                End If
                sTemp = ""

                stempin = ": Net Income recap"
                ' The count and the other column sums cover rows 1 to 3 only; row 0 is shown above
                ' but left out of the recap.
                Dim stext As String = "Worksheet: " & sworksheetname & stempin & "   " & "Count: " & Format(dWorksheetTotals(1, 0) + dWorksheetTotals(2, 0) + dWorksheetTotals(3, 0), "#,##0")
                If temprate <> "" Or beta3 <> "" Then
                    stext = stext & "   " & "Rates are $Weighted"
                End If

                Dim lvitemei As ListViewItem
                lvitemei = ModListView.pfunLVNewWHITEFiller(stext)
                lvitemei.BackColor = ModColor.ModColorST4
                With lvitemei
                    .SubItems.Add(temprate)
                    .SubItems.Add(Format(dWorksheetTotals(1, 1) + dWorksheetTotals(2, 1) + dWorksheetTotals(3, 1), "#,##0.00"))
                    ' Column 2 is income minus expense, and row 3 is not included: for example,
                    ' 1000 and 400 give 600, bracketed by modbrackets.
                    .SubItems.Add(modbrackets(dWorksheetTotals(1, 2) - dWorksheetTotals(2, 2)))
                    .SubItems.Add(Format(dWorksheetTotals(1, 3) + dWorksheetTotals(2, 3) + dWorksheetTotals(3, 3), "#,##0.00"))
                    .SubItems.Add(Format(dWorksheetTotals(1, 4) + dWorksheetTotals(2, 4) + dWorksheetTotals(3, 4), "#,##0.00"))
                    .SubItems.Add(Format(dWorksheetTotals(1, 5) + dWorksheetTotals(2, 5) + dWorksheetTotals(3, 5), "#,##0.00"))
                    .SubItems.Add(Format(dWorksheetTotals(1, 6) + dWorksheetTotals(2, 6) + dWorksheetTotals(3, 6), "#,##0.00"))
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                    .SubItems.Add(beta3)
                    .SubItems.Add(sTemp)
                    .SubItems.Add("")
                End With
                modLVAdd(ListView1, pfunLVBlue(lvitemei, 3, "3", False))
                alindex.Add("No")
            End If

        End If
        ' Resetting here means each call closes one worksheet, so the next worksheet starts from
        ' zero.
        psubZeroTheWorksheetTotals()
    End Sub
    ''' <summary>
    ''' Mirrors psubDisplayWorksheetTotals for the group arrays, with the same recap rules and the
    ''' same final reset. Rows take colour ModColorST1, and their label starts with the group name
    ''' alone rather than a "Worksheet: " prefix.
    ''' </summary>
    Private Sub psubDisplayGroupTotals(ByVal sGroupname As String)

        Dim iLoop1 As Integer
        Dim sTemp As String = ""
        Dim stempin As String = ""
        Dim iTotals As Integer = 0

        For iLoop1 = 0 To 3
            Select Case iLoop1
                Case 0, 3
                    sTemp = "N"
                    stempin = ": None"
                Case 1
                    sTemp = "I"
                    stempin = ": Income"
                Case 2
                    sTemp = "E"
                    stempin = ": Expense"
            End Select
            If dGroupTotals(iLoop1, 0) <> 0 Then

                Dim temprate As String = ""
                ' The same blank-unless-both-non-zero rule as the worksheet rates.
                If dGroupTotalExtensions(iLoop1, 1) <> 0 And dGroupTotalExtensions(iLoop1, 3) <> 0 Then
                    Try
                        temprate = Format(dGroupTotalExtensions(iLoop1, 1) / dGroupTotalExtensions(iLoop1, 3), "#0.00000")
                    Catch
                        temprate = ""
                    End Try
                End If
                Dim beta3 As String = ""
                If dGroupTotalExtensions(iLoop1, 2) <> 0 And dGroupTotalExtensions(iLoop1, 3) <> 0 Then
                    Try
                        beta3 = Format(dGroupTotalExtensions(iLoop1, 2) / dGroupTotalExtensions(iLoop1, 3), "#0.00000")
                    Catch
                        beta3 = ""
                    End Try
                End If

                Dim stext As String = sGroupname & stempin & "   " & "Count: " & Format(dGroupTotals(iLoop1, 0), "#,##0")
                If temprate <> "" Or beta3 <> "" Then
                    stext = stext & "   " & "Rates are $Weighted"
                End If
                Dim lvitemei As ListViewItem
                lvitemei = ModListView.pfunLVNewWHITEFiller(stext)
                lvitemei.BackColor = ModColor.ModColorST1
                With lvitemei
                    .SubItems.Add(temprate)
                    .SubItems.Add(Format(dGroupTotals(iLoop1, 1), "#,##0.00"))
                    .SubItems.Add(modbrackets(dGroupTotals(iLoop1, 2)))
                    .SubItems.Add(Format(dGroupTotals(iLoop1, 3), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(iLoop1, 4), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(iLoop1, 5), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(iLoop1, 6), "#,##0.00"))
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                    .SubItems.Add(beta3)
                    .SubItems.Add(sTemp)
                    .SubItems.Add("")
                End With
                iTotals = iTotals + 1
                If iLoop1 = 1 Or iLoop1 = 2 Then
                    modLVAdd(ListView1, pfunLVBlue(lvitemei, 3, "3", False))
                    alindex.Add("No")
                Else
                    modLVAdd(ListView1, pfunLVBlue(lvitemei, 3, "3", False))
                    alindex.Add("No")
                End If
            End If
        Next iLoop1

        ' The net recap is again skipped when bmFASBLoanFeesAreInsteadPrincipal is True.
        If iTotals >= 1 Then
            If bmFASBLoanFeesAreInsteadPrincipal = True Then
                'we don't display running sub totals
            Else
                ' Folds rows 2 and 3 into row 1 after the category rows are shown, so row 1's own
                ' rate is not affected. The values are cleared right after.
                dGroupTotalExtensions(1, 1) += dGroupTotalExtensions(2, 1) + dGroupTotalExtensions(3, 1)
                dGroupTotalExtensions(1, 2) += dGroupTotalExtensions(2, 2) + dGroupTotalExtensions(3, 2)
                dGroupTotalExtensions(1, 3) += dGroupTotalExtensions(2, 3) + dGroupTotalExtensions(3, 3)

                Dim temprate As String = ""
                Dim beta3 As String = ""
                If dGroupTotalExtensions(1, 1) <> 0 And dGroupTotalExtensions(1, 3) <> 0 Then
                    Try
                        temprate = Format(dGroupTotalExtensions(1, 1) / dGroupTotalExtensions(1, 3), "#0.00000")
                    Catch
                        temprate = ""
                    End Try
                End If
                If dGroupTotalExtensions(1, 2) <> 0 And dGroupTotalExtensions(1, 3) <> 0 Then
                    Try
                        beta3 = Format(dGroupTotalExtensions(1, 2) / dGroupTotalExtensions(1, 3), "#0.00000")
                    Catch
                        beta3 = ""
                    End Try
                End If
                sTemp = ""

                stempin = ": Net Income recap"
                ' The count sums rows 1 to 3 only, the same as the worksheet recap.
                Dim stext As String = sGroupname & stempin & "   " & "Count: " & Format(dGroupTotals(1, 0) + dGroupTotals(2, 0) + dGroupTotals(3, 0), "#,##0")
                If temprate <> "" Or beta3 <> "" Then
                    stext = stext & "   " & "Rates are $Weighted"
                End If

                Dim lvitemei As ListViewItem
                lvitemei = ModListView.pfunLVNewWHITEFiller(stext)
                lvitemei.BackColor = ModColor.ModColorST1
                If iLoop1 = 1 Or iLoop1 = 2 Then
                    lvitemei.BackColor = ModColor.ModColorST1
                End If
                With lvitemei
                    .SubItems.Add(temprate)
                    .SubItems.Add(Format(dGroupTotals(1, 1) + dGroupTotals(2, 1) + dGroupTotals(3, 1), "#,##0.00"))
                    ' Income minus expense, with row 3 not included, the same as the worksheet
                    ' recap.
                    .SubItems.Add(modbrackets(dGroupTotals(1, 2) - dGroupTotals(2, 2)))
                    .SubItems.Add(Format(dGroupTotals(1, 3) + dGroupTotals(2, 3) + dGroupTotals(3, 3), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(1, 4) + dGroupTotals(2, 4) + dGroupTotals(3, 4), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(1, 5) + dGroupTotals(2, 5) + dGroupTotals(3, 5), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(1, 6) + dGroupTotals(2, 6) + dGroupTotals(3, 6), "#,##0.00"))
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                    .SubItems.Add(beta3)
                    .SubItems.Add(sTemp)
                    .SubItems.Add("")
                End With
                modLVAdd(ListView1, pfunLVBlue(lvitemei, 3, "3", False))
                alindex.Add("No")
            End If
        End If
        ' Clears the group totals and rows 1 to 3 of the group extensions so the next group starts
        ' from zero.
        psubZeroTheGroupTotals()
    End Sub
End Class
