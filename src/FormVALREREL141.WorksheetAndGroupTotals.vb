' Builds the summary rows that FormVALREREL141 appends to ListView1 for each group and each
' worksheet, plus an optional recap row per fee ID when multiple fee records are produced. The
' count and money totals sit in the dGroupTotals and dWorksheetTotals arrays by rate type (row 0
' None, 1 Income, 2 Expense, 3 also shown as None). The extension arrays supply weighted rates as
' column 1 or 2 divided by column 3. Each display routine writes one row per non-empty type, then
' usually a net recap row, and finally zeroes its own arrays. Accumulation for a group or
' worksheet must therefore be complete before its display routine runs. Every row added here is
' paired with a "No" entry appended to alindex.
Partial Public Class FormVALREREL141
    Inherits MasterForm

    'Adapter types: Note BOOK Balance is adjusted fror our purposes by CPR.  
    'We like to show the Principal on the SAME DAY EFIE.  NOT BOOK necessarily.

    Private dFourFeesBookValue(4) As Double    'Put these in an array because computed in FAS91 with index and 
    ''' <summary>
    ''' Indices 1 to 3 are cleared after each recap row; (2) divided by (3) gives the recap's
    ''' weighted rate, and (1) is shown as a plain amount.
    ''' </summary>
    Private dFourFeesTotal(3) As Double        ' multiple fees are added and these option apply across multiple passes.
    ''' <summary>
    ''' Fee ID whose recap row is printed next; it is replaced only after that row is written, so
    ''' the row shows the previous ID.
    ''' </summary>
    Private sFourFeesID As String
    '               dFourFeesBookValue(0) = income
    '               dFourFeesBookValue(1) = expense
    '               dFourFeesBookValue(2) = sum     {Accumulation}

    Private dGroupTotalExtensions(3, 3) As Double '= Columns   row=terms and groups
    ''' <summary>
    ''' Same layout and reset rule as dGroupTotalExtensions, kept per worksheet rather than per
    ''' group.
    ''' </summary>
    Private dWorksheetTotalExtensions(3, 3) As Double
    ''' <summary>
    ''' Every row this file adds to ListView1 is followed by one "No" appended here.
    ''' </summary>
    Private alindex As ArrayList

    'Group totals  dGroupTotals(0 to 3, 0 to 6)  row 0 =  None, 1 = income, 2= expense, 3=term header/ntotal.
    'col 0- Count in the Term
    '1- Total Income
    '2- Total Expense
    '3- Total book value fAmount
    '4- Total Principle
    '5- Total Interest
    '6-total fees
    'Worksheet totals  dWorkSheetTotals(0 to 3, 0 to 6)  row 0 =  None, 1 = income, 2= expense, 3=term header/ntotal.
    'col 0- Count in the Term
    '1- Total Income
    '2- Total Expense
    '3- Total book value fAmount
    '4- Total Principle
    '5- Total Interest
    '6-total fees
    Private dGroupTotals(3, 6) As Double
    Private dWorksheetTotals(3, 6) As Double
    ''' <summary>
    ''' When True, psubMultipleFeeIDTotals writes no recap row but still moves to the new fee ID and
    ''' clears the fee accumulators.
    ''' </summary>
    Private bDoTotalsOnly As Boolean


    ''' <summary>
    ''' Clears every worksheet total, uses UBound for the column bound, and is called at the end of
    ''' psubDisplayWorksheetTotals.
    ''' </summary>
    Private Sub psubZeroTheWorksheetTotals()

        Dim iRows, iColumns As Integer
        For iRows = 0 To 3
            For iColumns = 0 To UBound(dWorksheetTotals, 2)
                Me.dWorksheetTotals(iRows, iColumns) = 0
            Next
        Next

        ' Only columns 1 to 3 of rows 1 to 3 are cleared, matching the cells the rate divisions
        ' read.
        For iRows = 1 To 3
            Me.dWorksheetTotalExtensions(iRows, 1) = 0
            Me.dWorksheetTotalExtensions(iRows, 2) = 0
            Me.dWorksheetTotalExtensions(iRows, 3) = 0
        Next

    End Sub


    ''' <summary>
    ''' Splits the ID on smDiamond using a case-insensitive text compare and rebuilds it from the
    ''' pieces; the result is always trimmed.
    ''' </summary>
    Private Function modfunRemoveDiamondsFromID(ByVal sId As String,
                                                                     ByVal bReturnDescription As Boolean) As String

        Dim s As String = sId
        Try
            'Function to strip off the description cart if desired.

            Dim sArray() As String = Split(sId, smDiamond, -1, CompareMethod.Text)

            ' With bReturnDescription True, only the text before the first delimiter is kept.
            If bReturnDescription Then
                s = Trim(sArray(0))
            Else
                ' Otherwise empty pieces are dropped, so "A", "", "B" between delimiters becomes A
                ' + smDiamond + B, with later pieces appended untrimmed.
                s = Trim(sArray(0))
                If UBound(sArray) > 0 Then
                    Dim i As Integer = 0
                    For i = 1 To UBound(sArray)
                        If Trim(sArray(i)) <> "" Then
                            s &= smDiamond & sArray(i)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ' Any failure falls back to the input ID, which the Return then trims.
            s = sId
        End Try

        Return Trim(s)


    End Function

    ''' <summary>
    ''' Writes a gray recap row for the current fee ID, then switches to the ID in samRecord(30) and
    ''' clears the fee accumulators; it does nothing unless
    ''' bmVALREREL10CreateMultipleRecordsForMultipleFees is set.
    ''' </summary>
    Private Sub psubMultipleFeeIDTotals(ByVal sID As String)


        'print the totals of the previous fee ID if recording the multiple records
        'messy code, meant to be used only during development ........IE four fees should be 1 records.

        If bmVALREREL10CreateMultipleRecordsForMultipleFees = False Then
            Exit Sub
        End If
        Dim i As Integer = 0
        Try


            Dim weighted As Double = 0
            ' The rate is computed only when both parts are non-zero, so a zero never reaches the
            ' divisor; e.g. 150 / 2500 shows as 0.06000, otherwise 0.00000.
            If dFourFeesTotal(2) <> 0 And dFourFeesTotal(3) <> 0 Then

                Dim numerator As Double = dFourFeesTotal(2)
                Dim denominatorb As Double = dFourFeesTotal(3)

                weighted = dFourFeesTotal(2) / dFourFeesTotal(3)
            End If

            ' The totals-only path skips the row but still falls through to the ID change and the
            ' reset below.
            If bDoTotalsOnly = True Then

            Else
                ' Written before sFourFeesID is replaced, so this row belongs to the ID that is
                ' ending.
                Dim lvi As ListViewItem = pfunLVNewWHITEFiller(sFourFeesID & " Net income recap: Effective rate is $Weighted")
                lvi.BackColor = FormTestColors.LblClassicGrayLighter.BackColor
                With lvi
                    .SubItems.Add(Format(weighted, "#0.00000"))
                    .SubItems.Add(modBrackets(dFourFeesBookValue(0)))
                    .SubItems.Add(modBrackets(dFourFeesTotal(1)))
                    .SubItems.Add("Income - Expense")
                    .SubItems.Add(modBrackets(dFourFeesBookValue(1)))   ' expense
                    .SubItems.Add(Format(dFourFeesBookValue(2), "#,##0.00")) 'accumulation
                    ' Accumulation minus expense (book values 2 and 1), shown beside the
                    ' accumulation itself.
                    .SubItems.Add(Format((dFourFeesBookValue(2) - dFourFeesBookValue(1)), "#,##0.00"))
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                End With
                lvi.UseItemStyleForSubItems = False
                ' Indexes subitems 0 to 12, so the subitem count above must reach index 12; any
                ' exception here is caught and would skip both the add and the reset.
                For i = 0 To 12
                    lvi.SubItems(i).BackColor = FormTestColors.LblClassicGrayLighter.BackColor
                Next i
                modLVAdd(ListView1, lvi)
                Me.alindex.Add("No")
            End If


            ' Takes the part of field 30 before the first smDiamond as the next fee ID.
            Me.sFourFeesID = modfunRemoveDiamondsFromID(samRecord(30), True)
            'set the old one to none
            dFourFeesTotal(1) = 0
            dFourFeesTotal(2) = 0
            dFourFeesTotal(3) = 0

            ' dFourFeesTotal(0) and dFourFeesBookValue(3) and (4) are not cleared here.
            dFourFeesBookValue(0) = 0
            dFourFeesBookValue(1) = 0
            dFourFeesBookValue(2) = 0

        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Group counterpart of psubZeroTheWorksheetTotals, with a fixed column bound of 6 and the same
    ''' partial reset of the extensions.
    ''' </summary>
    Private Sub psubZeroTheGroupTotals()

        Dim iRows, iColumns As Integer

        For iRows = 0 To 3
            For iColumns = 0 To 6
                Me.dGroupTotals(iRows, iColumns) = 0
            Next
        Next

        For iRows = 1 To 3
            Me.dGroupTotalExtensions(iRows, 1) = 0
            Me.dGroupTotalExtensions(iRows, 2) = 0
            Me.dGroupTotalExtensions(iRows, 3) = 0
        Next

    End Sub

    ''' <summary>
    ''' Writes one ST4-coloured row per rate type that has a non-zero count, then a net recap, then
    ''' clears all worksheet totals for the next worksheet.
    ''' </summary>
    Private Sub psubDisplayWorksheetTotals(ByVal sworksheetname As String)


        Dim i As Integer = 0
        Dim sRateArray As String = ""
        Dim sTypeArray As String = ""
        Dim iNumberOfGroupsDisplayed As Integer = 0
        For i = 0 To 3
            Select Case i
                ' Rows 0 and 3 share the None label and the "N" type letter, so both can appear as
                ' separate None rows.
                Case 0, 3
                    sTypeArray = "N"
                    sRateArray = ": None"
                Case 1
                    sTypeArray = "I"
                    sRateArray = ": Income"
                Case 2
                    sTypeArray = "E"
                    sRateArray = ": Expense"
            End Select

            ' A zero count suppresses the row even if money columns hold values.
            If Me.dWorksheetTotals(i, 0) = 0 Then

            Else

                Dim u As String = ""
                ' Income rate is extension column 1 over column 3, e.g. 300 / 5000 gives 0.06000;
                ' a zero in either part leaves it blank.
                If Me.dWorksheetTotalExtensions(i, 1) <> 0 And Me.dWorksheetTotalExtensions(i, 3) <> 0 Then
                    Try
                        u = Format(Me.dWorksheetTotalExtensions(i, 1) / Me.dWorksheetTotalExtensions(i, 3), "#0.00000")
                    Catch
                        u = ""
                    End Try


                End If


                Dim v As String = ""
                ' Expense rate uses column 2 over the same column 3 balance.
                If Me.dWorksheetTotalExtensions(i, 2) <> 0 And Me.dWorksheetTotalExtensions(i, 3) <> 0 Then
                    Try
                        v = Format(Me.dWorksheetTotalExtensions(i, 2) / Me.dWorksheetTotalExtensions(i, 3), "#0.00000")
                    Catch
                        v = ""
                    End Try
                End If


                ' The CPR note is appended only when at least one rate could be computed.
                Dim sGroupQualifierHeader As String = "Worksheet: " & sworksheetname & sRateArray & "   Count: " & Format(dWorksheetTotals(i, 0), "#,##0")
                If u <> "" Or v <> "" Then
                    sGroupQualifierHeader = sGroupQualifierHeader & "   $Weighted rates use CPR Balance"
                End If

                Dim lvi As ListViewItem
                lvi = pfunLVNewWHITEFiller(sGroupQualifierHeader)
                lvi.BackColor = ModColor.ModColorST4
                ' Column order: income rate, income, bracketed expense, book value, principal,
                ' interest, fees, two spacers, expense rate, type letter, blank.
                With lvi
                    .SubItems.Add(u)
                    .SubItems.Add(Format(dWorksheetTotals(i, 1), "#,##0.00"))
                    .SubItems.Add(modBrackets(dWorksheetTotals(i, 2)))
                    .SubItems.Add(Format(dWorksheetTotals(i, 3), "#,##0.00"))
                    .SubItems.Add(Format(dWorksheetTotals(i, 4), "#,##0.00"))
                    .SubItems.Add(Format(dWorksheetTotals(i, 5), "#,##0.00"))
                    .SubItems.Add(Format(dWorksheetTotals(i, 6), "#,##0.00"))
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                    .SubItems.Add(v)
                    .SubItems.Add(sTypeArray)
                    .SubItems.Add("")
                End With

                iNumberOfGroupsDisplayed = iNumberOfGroupsDisplayed + 1
                If i = 1 Or i = 2 Then
                    modLVAdd(ListView1, pfunLVBlue(lvi, 3, "3", False))
                    Me.alindex.Add("No")
                Else
                    modLVAdd(ListView1, pfunLVBlue(lvi, 3, "3", False))
                    Me.alindex.Add("No")
                End If

            End If


        Next

        ' The recap needs at least one displayed row, which can be row 0 alone; its count then
        ' covers rows 1 to 3 only and can show 0.
        If iNumberOfGroupsDisplayed >= 1 Then

            'eliminate  the "None" total
            If bmFASBLoanFeesAreInsteadPrincipal = False Then

                ' Rows 2 and 3 are folded into row 1 in place, e.g. 300 + 100 + 0 over 5000 + 3000
                ' + 2000 gives 400 / 10000 = 0.04000; these cells are cleared afterwards, so the
                ' change is not seen by the next worksheet.
                dWorksheetTotalExtensions(1, 1) += dWorksheetTotalExtensions(2, 1) + dWorksheetTotalExtensions(3, 1)
                dWorksheetTotalExtensions(1, 2) += dWorksheetTotalExtensions(2, 2) + dWorksheetTotalExtensions(3, 2)
                dWorksheetTotalExtensions(1, 3) += dWorksheetTotalExtensions(2, 3) + dWorksheetTotalExtensions(3, 3)
                Dim sGroupQualifierHeader As String
                Dim u As String = ""
                If Me.dWorksheetTotalExtensions(1, 1) <> 0 And Me.dWorksheetTotalExtensions(1, 3) <> 0 Then
                    Try
                        u = Format(Me.dWorksheetTotalExtensions(1, 1) / Me.dWorksheetTotalExtensions(1, 3), "#0.00000")
                    Catch
                        u = ""
                    End Try


                End If

                Dim v As String = ""
                If Me.dWorksheetTotalExtensions(1, 2) <> 0 And Me.dWorksheetTotalExtensions(1, 3) <> 0 Then
                    Try
                        v = Format(Me.dWorksheetTotalExtensions(1, 2) / Me.dWorksheetTotalExtensions(1, 3), "#0.00000")
                    Catch
                        v = ""
                    End Try
                End If
                sTypeArray = ""
                sRateArray = ": Net Income recap"
                ' Count, income, book value, principal, interest and fees add rows 1 to 3; row 0
                ' is left out of every recap column.
                sGroupQualifierHeader = "Worksheet: " & sworksheetname & sRateArray & "   Count: " & Format(dWorksheetTotals(1, 0) + dWorksheetTotals(2, 0) + dWorksheetTotals(3, 0), "#,##0")
                If u <> "" Or v <> "" Then
                    sGroupQualifierHeader = sGroupQualifierHeader & "   $Weighted rates use CPR Balance"
                End If


                Dim lvi As ListViewItem
                lvi = pfunLVNewWHITEFiller(sGroupQualifierHeader)
                lvi.BackColor = ModColor.ModColorST4
                With lvi
                    .SubItems.Add(u)
                    .SubItems.Add(Format(dWorksheetTotals(1, 1) + dWorksheetTotals(2, 1) + dWorksheetTotals(3, 1), "#,##0.00"))
                    ' The expense column is row 1 minus row 2 only, e.g. 50 - 20 shows 30; row 3
                    ' is not included.
                    .SubItems.Add(modBrackets(dWorksheetTotals(1, 2) - dWorksheetTotals(2, 2)))
                    .SubItems.Add(Format(dWorksheetTotals(1, 3) + dWorksheetTotals(2, 3) + dWorksheetTotals(3, 3), "#,##0.00"))
                    .SubItems.Add(Format(dWorksheetTotals(1, 4) + dWorksheetTotals(2, 4) + dWorksheetTotals(3, 4), "#,##0.00"))
                    .SubItems.Add(Format(dWorksheetTotals(1, 5) + dWorksheetTotals(2, 5) + dWorksheetTotals(3, 5), "#,##0.00"))
                    .SubItems.Add(Format(dWorksheetTotals(1, 6) + dWorksheetTotals(2, 6) + dWorksheetTotals(3, 6), "#,##0.00"))
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                    .SubItems.Add(v)
                    .SubItems.Add(sTypeArray)
                    .SubItems.Add("")
                End With

                modLVAdd(ListView1, pfunLVBlue(lvi, 3, "3", False))
                Me.alindex.Add("No")

            End If

        End If

        ' Runs whether or not any row was displayed, so each call also ends the current
        ' worksheet's accumulation.
        Me.psubZeroTheWorksheetTotals()

    End Sub
    ''' <summary>
    ''' Group counterpart of psubDisplayWorksheetTotals: same row logic and recap, ST1 colour, no
    ''' "Worksheet:" prefix, and it clears the group arrays at the end.
    ''' </summary>
    Private Sub psubDisplayGroupTotals(ByVal sGroupname As String)

        Dim i As Integer = 0
        Dim sRateArray As String = ""
        Dim sTypeArray As String = ""
        Dim iNumberOfGroupsDisplayed As Integer = 0
        For i = 0 To 3
            Select Case i
                Case 0, 3
                    sTypeArray = "N"
                    sRateArray = ": None"
                Case 1
                    sTypeArray = "I"
                    sRateArray = ": Income"
                Case 2
                    sTypeArray = "E"
                    sRateArray = ": Expense"
            End Select

            If Me.dGroupTotals(i, 0) = 0 Then

            Else

                Dim u As String = ""
                If Me.dGroupTotalExtensions(i, 1) <> 0 And Me.dGroupTotalExtensions(i, 3) <> 0 Then
                    Try
                        u = Format(Me.dGroupTotalExtensions(i, 1) / Me.dGroupTotalExtensions(i, 3), "#0.00000")
                    Catch
                        u = ""
                    End Try


                End If


                Dim v As String = ""
                If Me.dGroupTotalExtensions(i, 2) <> 0 And Me.dGroupTotalExtensions(i, 3) <> 0 Then
                    Try
                        v = Format(Me.dGroupTotalExtensions(i, 2) / Me.dGroupTotalExtensions(i, 3), "#0.00000")
                    Catch
                        v = ""
                    End Try
                End If


                ' The header starts with the group name as given, with no prefix.
                Dim sGroupQualifierHeader As String = sGroupname & sRateArray & "   Count: " & Format(dGroupTotals(i, 0), "#,##0")
                If u <> "" Or v <> "" Then
                    sGroupQualifierHeader = sGroupQualifierHeader & "   $Weighted rates use CPR Balance"
                End If

                Dim lvi As ListViewItem
                lvi = pfunLVNewWHITEFiller(sGroupQualifierHeader)
                lvi.BackColor = ModColor.ModColorST1
                With lvi
                    .SubItems.Add(u)
                    .SubItems.Add(Format(dGroupTotals(i, 1), "#,##0.00"))
                    .SubItems.Add(modBrackets(dGroupTotals(i, 2)))
                    .SubItems.Add(Format(dGroupTotals(i, 3), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(i, 4), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(i, 5), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(i, 6), "#,##0.00"))
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                    .SubItems.Add(v)
                    .SubItems.Add(sTypeArray)
                    .SubItems.Add("")
                End With

                iNumberOfGroupsDisplayed = iNumberOfGroupsDisplayed + 1
                If i = 1 Or i = 2 Then
                    modLVAdd(ListView1, pfunLVBlue(lvi, 3, "3", False))
                    Me.alindex.Add("No")
                Else
                    modLVAdd(ListView1, pfunLVBlue(lvi, 3, "3", False))
                    Me.alindex.Add("No")
                End If

            End If


        Next

        If iNumberOfGroupsDisplayed >= 1 Then

            'eliminate  the "None" total
            If bmFASBLoanFeesAreInsteadPrincipal = False Then

                ' Same in-place fold of rows 2 and 3 into row 1 as the worksheet recap; the reset
                ' below clears these cells for the next group.
                dGroupTotalExtensions(1, 1) += dGroupTotalExtensions(2, 1) + dGroupTotalExtensions(3, 1)
                dGroupTotalExtensions(1, 2) += dGroupTotalExtensions(2, 2) + dGroupTotalExtensions(3, 2)
                dGroupTotalExtensions(1, 3) += dGroupTotalExtensions(2, 3) + dGroupTotalExtensions(3, 3)
                Dim sGroupQualifierHeader As String
                Dim u As String = ""
                If Me.dGroupTotalExtensions(1, 1) <> 0 And Me.dGroupTotalExtensions(1, 3) <> 0 Then
                    Try
                        u = Format(Me.dGroupTotalExtensions(1, 1) / Me.dGroupTotalExtensions(1, 3), "#0.00000")
                    Catch
                        u = ""
                    End Try


                End If

                Dim v As String = ""
                If Me.dGroupTotalExtensions(1, 2) <> 0 And Me.dGroupTotalExtensions(1, 3) <> 0 Then
                    Try
                        v = Format(Me.dGroupTotalExtensions(1, 2) / Me.dGroupTotalExtensions(1, 3), "#0.00000")
                    Catch
                        v = ""
                    End Try
                End If
                sTypeArray = ""
                sRateArray = ": Net Income recap"
                sGroupQualifierHeader = sGroupname & sRateArray & "   Count: " & Format(dGroupTotals(1, 0) + dGroupTotals(2, 0) + dGroupTotals(3, 0), "#,##0")
                If u <> "" Or v <> "" Then
                    sGroupQualifierHeader = sGroupQualifierHeader & "   $Weighted rates use CPR Balance"
                End If


                Dim lvi As ListViewItem
                lvi = pfunLVNewWHITEFiller(sGroupQualifierHeader)
                lvi.BackColor = ModColor.ModColorST1
                If i = 1 Or i = 2 Then
                    lvi.BackColor = ModColor.ModColorST1
                End If
                With lvi
                    .SubItems.Add(u)
                    .SubItems.Add(Format(dGroupTotals(1, 1) + dGroupTotals(2, 1) + dGroupTotals(3, 1), "#,##0.00"))
                    ' As in the worksheet recap, expense is row 1 minus row 2, leaving out row 3.
                    .SubItems.Add(modBrackets(dGroupTotals(1, 2) - dGroupTotals(2, 2)))
                    .SubItems.Add(Format(dGroupTotals(1, 3) + dGroupTotals(2, 3) + dGroupTotals(3, 3), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(1, 4) + dGroupTotals(2, 4) + dGroupTotals(3, 4), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(1, 5) + dGroupTotals(2, 5) + dGroupTotals(3, 5), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(1, 6) + dGroupTotals(2, 6) + dGroupTotals(3, 6), "#,##0.00"))
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                    .SubItems.Add(v)
                    .SubItems.Add(sTypeArray)
                    .SubItems.Add("")
                End With

                modLVAdd(ListView1, pfunLVBlue(lvi, 3, "3", False))
                Me.alindex.Add("No")

            End If

        End If

        ' Clearing here means the group accumulators must be fully filled before this call;
        ' anything added after belongs to the next group.
        Me.psubZeroTheGroupTotals()

    End Sub
End Class
