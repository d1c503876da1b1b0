' Builds the subtotal rows of the report list: a per-ID recap for multiple fees, per-category
' worksheet totals and per-category group totals, each of the last two ending in a net income
' recap row. Totals live in form-level arrays indexed by category (0 and 3 None, 1 Income, 2
' Expense), with a count in column 0 and paired extension cells from which a weighted rate and a
' weighted average life are derived as ratios. Each display routine reads its arrays, appends rows
' to ListView1 with one "No" added to alindex per row, and then calls its zero routine. A display
' call therefore closes out one worksheet or group and must come only once all of its amounts are
' in. The worksheet and group arrays are separate, so the two kinds of totals can be closed at
' different points.
Imports System.IO, Microsoft.VisualBasic.FileIO, System.Data
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Strings
Imports Microsoft.Win32

Partial Public Class FormVALREREL502Retro
    Inherits MasterForm

    ''' <summary>
    ''' Per-ID book values for the multi-fee recap row: index 0 is shown bracketed, and indexes 1
    ''' and 2 are shown along with their difference (2 minus 1); only indexes 0 to 2 are read or
    ''' cleared here.
    ''' </summary>
    Private dFourFeesBookValue(4) As Double
    ''' <summary>
    ''' Per-ID fee totals: index 1 is shown directly, and index 2 divided by index 3 gives the
    ''' recap's effective rate; index 0 is not read or cleared here.
    ''' </summary>
    Private dFourFeesTotal(3) As Double
    ''' <summary>
    ''' Label for the pending recap row; it is reset from the current record after each recap is
    ''' written, so each recap row carries the ID captured at the previous call.
    ''' </summary>
    Private sFourFeesID As String
    '==============================================================================

    Private dGroupTotalExtensions(3, 3) As Double
    ''' <summary>
    ''' Rows follow the display routines' category index (0 and 3 None, 1 Income, 2 Expense); column
    ''' 1 over column 3 is the weighted rate and column 2 over column 3 the weighted average life,
    ''' so column 3 is the shared weight. dGroupTotalExtensions above has the same layout.
    ''' </summary>
    Private dWorksheetTotalExtensions(3, 3) As Double
    ''' <summary>
    ''' Receives one "No" entry for every row these routines add to ListView1, appended right after
    ''' each modLVAdd call.
    ''' </summary>
    Private alindex As ArrayList '-10/09/19

    ''' <summary>
    ''' Per-category group totals: column 0 is the row count that decides whether a category is
    ''' displayed, and columns 1 to 6 are the amounts shown in the row's value columns.
    ''' </summary>
    Private dGroupTotals(3, 6) As Double
    ''' <summary>
    ''' Same layout as dGroupTotals, but closed out per worksheet by psubDisplayWorksheetTotals.
    ''' </summary>
    Private dWorksheetTotals(3, 6) As Double
    ''' <summary>
    ''' When True, the multi-fee recap row is not added, though the per-ID accumulators are still
    ''' reset.
    ''' </summary>
    Private bDoTotalsOnly As Boolean
    '==============================================================================

    'When I add each ID I will reset this date to 0, "N0"
    'After each ID I add a record then do a total.
    Private Sub psubZeroTheWorksheetTotals()

        ' Clears every cell of dWorksheetTotals but only columns 1 to 3 of rows 1 to 3 of the
        ' extensions, the cells the net recap folds together; psubDisplayWorksheetTotals calls it
        ' last, after the fold has already overwritten row 1.
        Dim ii As Integer = 0
        Dim jjj As Integer = 0
        For ii = 0 To 3
            For jjj = 0 To UBound(dWorksheetTotals, 2)
                dWorksheetTotals(ii, jjj) = 0
            Next jjj
        Next ii

        For ii = 1 To 3
            dWorksheetTotalExtensions(ii, 1) = 0 'should be Now +- repayment (total increase or decrease in uspb)
            dWorksheetTotalExtensions(ii, 2) = 0 '5 Income expense count
            dWorksheetTotalExtensions(ii, 3) = 0 'Income expense 'portfolio net rate
        Next ii

    End Sub 'psubZeroTheWorksheetTotals
    ''' <summary>
    ''' Splits the ID on smdiamond with a text (case-insensitive) compare. With bReturnDescription
    ''' only the trimmed first segment is returned; otherwise blank segments are dropped and the
    ''' rest rejoined, so with "|" standing for the delimiter, " A ||B" becomes "A|B".
    ''' </summary>
    Private Function modfunRemoveDiamondsFromID(ByVal sId As String, ByVal bReturnDescription As Boolean) As String
        Dim numentries As Integer
        Dim jjj As Integer

        modfunRemoveDiamondsFromID = sId
        Try
            Dim softlabelTennant() As String
            softlabelTennant = Split(sId, smdiamond, -1, CompareMethod.Text)

            If bReturnDescription Then
                modfunRemoveDiamondsFromID = Trim(softlabelTennant(0))
            Else
                modfunRemoveDiamondsFromID = Trim(softlabelTennant(0))
                ' UBound is 0 when the delimiter does not occur, so the plain trimmed ID is
                ' returned.
                numentries = UBound(softlabelTennant)
                If numentries > 0 Then
                    For jjj = 1 To numentries
                        If Trim(softlabelTennant(jjj)) = "" Then
                        Else

                            ' Kept segments are appended untrimmed; only the first segment and the
                            ' final result are trimmed, so "A| B" stays "A| B".
                            modfunRemoveDiamondsFromID = modfunRemoveDiamondsFromID + smdiamond + softlabelTennant(jjj)
                        End If
                    Next jjj
                End If
            End If
        Catch ex As Exception
            ' On any failure the input comes back unchanged, apart from the trim on the next line.
            modfunRemoveDiamondsFromID = sId
        End Try
        modfunRemoveDiamondsFromID = Trim(modfunRemoveDiamondsFromID)

    End Function

    ''' <summary>
    ''' Writes the recap row for the fee ID collected so far and resets the per-ID accumulators for
    ''' the next one; nothing happens unless the multiple-records-for-multiple-fees option in
    ''' ModFASB is on. Any exception ends the block silently.
    ''' </summary>
    Private Sub psubMultipleFeeIDTotals(ByVal sID As String)

        If ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
            Try

                Dim lvitem As ListViewItem

                Dim dweightedrate As Double

                dweightedrate = 0
                ' The rate is computed only when both parts are nonzero, otherwise it stays 0; for
                ' example totals of 150 and 3000 give 0.05000.
                If Not dFourFeesTotal(2) = 0 And Not dFourFeesTotal(3) = 0 Then
                    dweightedrate = dFourFeesTotal(2) / dFourFeesTotal(3)
                End If
                If bDoTotalsOnly = False Then

                    lvitem = modListview.pfunLVNewWHITEFiller(sFourFeesID + " Net income recap: Effective rate is $Weighted")
                    With lvitem
                        .SubItems.Add(Format(dweightedrate, "#0.00000"))
                        .SubItems.Add(modbrackets(dFourFeesBookValue(0)))
                        .SubItems.Add(modbrackets(dFourFeesTotal(1)))
                        .SubItems.Add("Income - Expense")
                        .SubItems.Add(modbrackets(dFourFeesBookValue(1)))
                        .SubItems.Add(Format(dFourFeesBookValue(2), "#,##0.00"))
                        ' The difference column is book value 2 minus book value 1, e.g. 1,200.00
                        ' and 900.00 give 300.00.
                        .SubItems.Add(Format(dFourFeesBookValue(2) - dFourFeesBookValue(1), "#,##0.00"))
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                    End With

                    Dim ix As Integer
                    ' The loop colors subitems 0 to 12, which exist because the label plus the
                    ' twelve added subitems make thirteen; adding or removing a subitem above must
                    ' change the bound, or an out-of-range index throws into the Catch and skips
                    ' the resets below.
                    lvitem.UseItemStyleForSubItems = False 'this command makes each subitem different color backgrounds possible.
                    For ix = 0 To 12
                        lvitem.SubItems(ix).BackColor = FormTestColors.LblClassicGrayLighter.BackColor
                    Next ix

                    modLVAdd(ListView1, lvitem)
                    alindex.Add("No")

                End If
                ' Takes only the first segment of record field 30 as the label for the next recap,
                ' then clears the sums that the next ID will build.
                sFourFeesID = modfunRemoveDiamondsFromID(samRecord(30), True) 'ID now sbregistrationnumber  '10/11/01
                dFourFeesTotal(1) = 0
                dFourFeesTotal(2) = 0
                dFourFeesTotal(3) = 0

                dFourFeesBookValue(0) = 0
                dFourFeesBookValue(1) = 0
                dFourFeesBookValue(2) = 0 ' book value at end 'just added 9/04/00
            Catch ex As Exception

            End Try

        End If

    End Sub 'psubMultipleFeeIDTotals





    ''' <summary>
    ''' Group counterpart of psubZeroTheWorksheetTotals that clears the same cells;
    ''' psubDisplayGroupTotals calls it at its end.
    ''' </summary>
    Private Sub psubZeroTheGroupTotals()

        Dim ii As Integer = 0
        Dim jjj As Integer = 0
        For ii = 0 To 3
            For jjj = 0 To 6
                dGroupTotals(ii, jjj) = 0
            Next jjj
        Next ii

        For ii = 1 To 3
            dGroupTotalExtensions(ii, 1) = 0 'should be Now +- repayment (total increase or decrease in uspb)
            dGroupTotalExtensions(ii, 2) = 0 '5 Income expense count
            dGroupTotalExtensions(ii, 3) = 0 'Income expense 'portfolio net rate
        Next ii

    End Sub 'psubZeroTheGroupTotals


    ''' <summary>
    ''' Closes out one worksheet. It adds a total row for each category whose count is nonzero. When
    ''' at least one row was added and loan fees are not treated as principal, it then adds a net
    ''' recap row combining categories 1 to 3. Finally it clears the worksheet accumulators, whether
    ''' or not anything was shown.
    ''' </summary>
    Private Sub psubDisplayWorksheetTotals(ByVal sworksheetname As String)

        Dim ii As Integer = 0
        Dim sncode As String = ""
        Dim sndescription As String = ""
        Dim numlines As Integer = 0

        Dim sweightedavglife As String
        Dim sweightedrate As String

        Dim lvitem As ListViewItem
        For ii = 0 To 3
            'we want to put the net amount of all funds processed if there is more than one type
            Select Case ii
                ' Indexes 0 and 3 both show as None with code N; the code lands in subitem 11 of
                ' the row.
                Case 0, 3
                    sncode = "N"
                    sndescription = ": None"
                Case 1
                    sncode = "I"
                    sndescription = ": Income"
                Case 2
                    sncode = "E"
                    sndescription = ": Expense"
            End Select

            ' A zero count hides the category entirely, even if its amount columns hold values.
            If dWorksheetTotals(ii, 0) = 0 Then
            Else
                sweightedrate = ""
                ' Each ratio is shown only when both of its parts are nonzero and is left blank
                ' otherwise; e.g. extensions of 50 and 1000 give a rate of 0.05000.
                If Not dWorksheetTotalExtensions(ii, 1) = 0 And Not dWorksheetTotalExtensions(ii, 3) = 0 Then
                    Try
                        sweightedrate = Format(dWorksheetTotalExtensions(ii, 1) / dWorksheetTotalExtensions(ii, 3), "#0.00000")
                    Catch ex As Exception
                        sweightedrate = ""
                    End Try
                End If


                sweightedavglife = ""
                If Not dWorksheetTotalExtensions(ii, 2) = 0 And Not dWorksheetTotalExtensions(ii, 3) = 0 Then
                    Try
                        ' Weighted average life is column 2 over column 3, e.g. 20 over 1000 gives
                        ' 0.02000.
                        sweightedavglife = Format(dWorksheetTotalExtensions(ii, 2) / dWorksheetTotalExtensions(ii, 3), "#0.00000")
                    Catch ex As Exception
                        sweightedavglife = ""
                    End Try

                End If

                Dim sonelinex As String '928
                ' sndescription already begins with ": ", so the label reads like "Worksheet X: :
                ' Income   Count: 12".
                sonelinex = "Worksheet " + sworksheetname + ": " + sndescription + "   Count: " + Format(dWorksheetTotals(ii, 0), "#,##0")
                ' The weighted note is appended when either ratio was computed.
                If sweightedrate <> "" Or sweightedavglife <> "" Then
                    sonelinex = sonelinex + "   Rates are $Weighted"
                End If
                lvitem = modListview.pfunLVNewWHITEFiller(sonelinex)
                lvitem.BackColor = modcolor.modcolorST4
                With lvitem 'note paying down rlos portion of the principal is an expense 'decrease in rlos portion of the principal is income 'note principal amount disbursed (b disbursed) is debit asset (we hold); loans offered will (debit) asset will be there sometime in future when we offer the loans b offerred 
                    .SubItems.Add(sweightedrate)
                    .SubItems.Add(Format(dWorksheetTotals(ii, 1), "#,##0.00"))
                    .SubItems.Add(modbrackets(dWorksheetTotals(ii, 2)))
                    .SubItems.Add(Format(dWorksheetTotals(ii, 3), "#,##0.00")) 'this should be norete face+accruedinterest
                    .SubItems.Add(Format(dWorksheetTotals(ii, 4), "#,##0.00")) ' backdate adjustment
                    .SubItems.Add(Format(dWorksheetTotals(ii, 5), "#,##0.00")) 'I totally believe the above  loans offered is (credit) payable   No, because these are payable people will be subtracting as a liability
                    .SubItems.Add(Format(dWorksheetTotals(ii, 6), "#,##0.00"))

                    .SubItems.Add(" ")
                    .SubItems.Add(" ")

                    .SubItems.Add(sweightedavglife)
                    .SubItems.Add(sncode)
                    .SubItems.Add("")
                End With

                numlines = numlines + 1
                'Now account for WAVG

                If ii = 1 Or ii = 2 Then
                    ' Both branches add the row the same way, through pfunLVBlue with arguments 3
                    ' and "3", and append "No" to alindex.
                    modLVAdd(ListView1, modListview.pfunLVBlue(lvitem, 3, "3", False))
                    alindex.Add("No")
                Else

                    modLVAdd(ListView1, modListview.pfunLVBlue(lvitem, 3, "3", False))
                    alindex.Add("No")

                End If
            End If

        Next ii
        'Now calculate net effective rate of all balancesheet items
        If numlines >= 1 Then
            ' The recap is skipped when loan fees are treated as principal, but the accumulators
            ' are still cleared at the end.
            If ModFASB.bmFASBLoanFeesAreInsteadPrincipal = False Then

                ' Folds categories 2 and 3 into row 1 in place, so row 1 no longer holds Income
                ' alone; only the zeroing at the end stops this from carrying into the next
                ' worksheet. E.g. row 1 (50, 20, 1000) plus row 2 (30, 10, 500) gives (80, 30,
                ' 1500), a rate of 0.05333 and a life of 0.02000.
                dWorksheetTotalExtensions(1, 1) += (dWorksheetTotalExtensions(2, 1) + dWorksheetTotalExtensions(3, 1))
                dWorksheetTotalExtensions(1, 2) += (dWorksheetTotalExtensions(2, 2) + dWorksheetTotalExtensions(3, 2))
                dWorksheetTotalExtensions(1, 3) += (dWorksheetTotalExtensions(2, 3) + dWorksheetTotalExtensions(3, 3))

                Dim sweightedrate1 As String = ""
                If Not dWorksheetTotalExtensions(1, 1) = 0 And Not dWorksheetTotalExtensions(1, 3) = 0 Then
                    Try
                        sweightedrate1 = Format(dWorksheetTotalExtensions(1, 1) / dWorksheetTotalExtensions(1, 3), "#0.00000")
                    Catch ex As Exception
                        sweightedrate1 = ""
                    End Try

                End If

                Dim sweightedavglife1 As String = ""
                If Not dWorksheetTotalExtensions(1, 2) = 0 And Not dWorksheetTotalExtensions(1, 3) = 0 Then
                    Try
                        sweightedavglife1 = Format(dWorksheetTotalExtensions(1, 2) / dWorksheetTotalExtensions(1, 3), "#0.00000")
                    Catch ex As Exception
                        sweightedavglife1 = ""
                    End Try

                End If
                sncode = ""
                sndescription = ": Net Income recap"


                Dim stotalstring As String
                ' The count sums categories 1 to 3; category 0 is left out of the recap, as it is
                ' from the amount columns.
                stotalstring = "Worksheet: " + sworksheetname + sndescription + "   Count: " + Format(dWorksheetTotals(1, 0) + dWorksheetTotals(2, 0) + dWorksheetTotals(3, 0), "#,##0")

                If sweightedrate1 <> "" Or sweightedavglife1 <> "" Then
                    stotalstring = stotalstring + "   Rates are $Weighted"
                End If
                Dim lvitem1 As ListViewItem
                lvitem1 = modListview.pfunLVNewWHITEFiller(stotalstring)
                lvitem1.BackColor = modcolor.modcolorST4

                With lvitem1 'note paying down rlos portion of the principal is an expense 'decrease in rlos portion of the principal is income 'note principal amount disbursed (b disbursed) is debit asset (we hold); loans offered will (debit) asset will be there sometime in future when we offer the loans b offerred 
                    .SubItems.Add(sweightedrate1)
                    .SubItems.Add(Format((dWorksheetTotals(1, 1) + dWorksheetTotals(2, 1) + dWorksheetTotals(3, 1)), "#,##0.00"))
                    ' This column is Income minus Expense and excludes category 3, unlike the
                    ' other amount columns, which add categories 1 to 3.
                    .SubItems.Add(modbrackets(dWorksheetTotals(1, 2) - dWorksheetTotals(2, 2)))
                    .SubItems.Add(Format(dWorksheetTotals(1, 3) + dWorksheetTotals(2, 3) + dWorksheetTotals(3, 3), "#,##0.00")) 'This is principal - reduction in principal indicating recognized revenue
                    .SubItems.Add(Format(dWorksheetTotals(1, 4) + dWorksheetTotals(2, 4) + dWorksheetTotals(3, 4), "#,##0.00")) 'just added 9/04/00
                    .SubItems.Add(Format(dWorksheetTotals(1, 5) + dWorksheetTotals(2, 5) + dWorksheetTotals(3, 5), "#,##0.00"))
                    .SubItems.Add(Format(dWorksheetTotals(1, 6) + dWorksheetTotals(2, 6) + dWorksheetTotals(3, 6), "#,##0.00"))
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                    .SubItems.Add(sweightedavglife1)
                    .SubItems.Add(sncode)
                    .SubItems.Add("")
                End With


                modLVAdd(ListView1, modListview.pfunLVBlue(lvitem1, 3, "3", False))
                alindex.Add("No")


            End If

        End If

        ' Runs on every call, including when no row was shown.
        psubZeroTheWorksheetTotals()

    End Sub 'psubDisplayWorksheettotals

    ''' <summary>
    ''' Same flow as psubDisplayWorksheetTotals, but over the group accumulators: rows are labeled
    ''' with the group name alone, colored modcolorST1 instead of modcolorST4, and the group arrays
    ''' are cleared at the end.
    ''' </summary>
    Private Sub psubDisplayGroupTotals(ByVal sGroupname As String)

        Dim ii As Integer = 0
        Dim sncode As String = ""
        Dim sndescription As String = ""
        Dim numlines As Integer = 0

        Dim sweightedavglife As String
        Dim sweightedrate As String

        Dim lvitem As ListViewItem
        For ii = 0 To 3
            'we want to put the net amount of all funds processed if there is more than one type
            Select Case ii
                Case 0, 3
                    sncode = "N"
                    sndescription = ": None"
                Case 1
                    sncode = "I"
                    sndescription = ": Income"
                Case 2
                    sncode = "E"
                    sndescription = ": Expense"
            End Select

            ' Zero-count categories produce no row.
            If dGroupTotals(ii, 0) = 0 Then
            Else
                sweightedrate = ""
                If Not dGroupTotalExtensions(ii, 1) = 0 And Not dGroupTotalExtensions(ii, 3) = 0 Then
                    Try
                        sweightedrate = Format(dGroupTotalExtensions(ii, 1) / dGroupTotalExtensions(ii, 3), "#0.00000")
                    Catch ex As Exception
                        sweightedrate = ""
                    End Try
                End If


                sweightedavglife = ""
                If Not dGroupTotalExtensions(ii, 2) = 0 And Not dGroupTotalExtensions(ii, 3) = 0 Then
                    Try
                        sweightedavglife = Format(dGroupTotalExtensions(ii, 2) / dGroupTotalExtensions(ii, 3), "#0.00000")
                    Catch ex As Exception
                        sweightedavglife = ""
                    End Try

                End If

                Dim sonelinex As String '928
                sonelinex = sGroupname + sndescription + "   Count: " + Format(dGroupTotals(ii, 0), "#,##0")
                If sweightedrate <> "" Or sweightedavglife <> "" Then
                    sonelinex = sonelinex + "   Rates are $Weighted"
                End If
                lvitem = modListview.pfunLVNewWHITEFiller(sonelinex)
                lvitem.BackColor = modcolor.modcolorST1
                With lvitem
                    .SubItems.Add(sweightedrate)
                    .SubItems.Add(Format(dGroupTotals(ii, 1), "#,##0.00"))
                    .SubItems.Add(modbrackets(dGroupTotals(ii, 2)))
                    .SubItems.Add(Format(dGroupTotals(ii, 3), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(ii, 4), "#,##0.00")) ' no spbaccruedinterest 12/10/00
                    .SubItems.Add(Format(dGroupTotals(ii, 5), "#,##0.00")) 'just added 9/04/00
                    .SubItems.Add(Format(dGroupTotals(ii, 6), "#,##0.00"))

                    .SubItems.Add(" ")
                    .SubItems.Add(" ")

                    .SubItems.Add(sweightedavglife)
                    .SubItems.Add(sncode)
                    .SubItems.Add("")
                End With

                numlines = numlines + 1
                'Now account for WAVG

                If ii = 1 Or ii = 2 Then
                    modLVAdd(ListView1, modListview.pfunLVBlue(lvitem, 3, "3", False))
                    alindex.Add("No")
                Else

                    modLVAdd(ListView1, modListview.pfunLVBlue(lvitem, 3, "3", False))
                    alindex.Add("No")

                End If
            End If

        Next ii
        'Now calculate net effective rate of all balancesheet items
        If numlines >= 1 Then
            If ModFASB.bmFASBLoanFeesAreInsteadPrincipal = False Then

                ' Same in-place fold into row 1 as the worksheet recap, so the group extensions in
                ' row 1 hold the combined figures until psubZeroTheGroupTotals runs.
                dGroupTotalExtensions(1, 1) += (dGroupTotalExtensions(2, 1) + dGroupTotalExtensions(3, 1))
                dGroupTotalExtensions(1, 2) += (dGroupTotalExtensions(2, 2) + dGroupTotalExtensions(3, 2))
                dGroupTotalExtensions(1, 3) += (dGroupTotalExtensions(2, 3) + dGroupTotalExtensions(3, 3))

                Dim sweightedrate1 As String = ""
                If Not dGroupTotalExtensions(1, 1) = 0 And Not dGroupTotalExtensions(1, 3) = 0 Then
                    Try
                        sweightedrate1 = Format(dGroupTotalExtensions(1, 1) / dGroupTotalExtensions(1, 3), "#0.00000")
                    Catch ex As Exception
                        sweightedrate1 = ""
                    End Try

                End If

                Dim sweightedavglife1 As String = ""
                If Not dGroupTotalExtensions(1, 2) = 0 And Not dGroupTotalExtensions(1, 3) = 0 Then
                    Try
                        sweightedavglife1 = Format(dGroupTotalExtensions(1, 2) / dGroupTotalExtensions(1, 3), "#0.00000")
                    Catch ex As Exception
                        sweightedavglife1 = ""
                    End Try

                End If
                sncode = ""
                sndescription = ": Net Income recap"

                Dim stotalstring As String
                ' As in the worksheet recap, counts and amounts cover categories 1 to 3 only.
                stotalstring = sGroupname + sndescription + "   Count: " + Format(dGroupTotals(1, 0) + dGroupTotals(2, 0) + dGroupTotals(3, 0), "#,##0")

                If sweightedrate1 <> "" Or sweightedavglife1 <> "" Then
                    stotalstring = stotalstring + "   Rates are $Weighted"
                End If
                Dim lvitem1 As ListViewItem

                lvitem1 = modListview.pfunLVNewWHITEFiller(stotalstring)
                lvitem1.BackColor = modcolor.modcolorST1
                If ii = 1 Or ii = 2 Then
                    lvitem1.BackColor = modcolor.modcolorST1
                End If

                With lvitem1 'note paying down rlos portion of the principal is an expense 'decrease in rlos portion of the principal is income 'note principal amount disbursed (b disbursed) is debit asset (we hold); loans offered will (debit) asset will be there sometime in future when we offer the loans b offerred 
                    .SubItems.Add(sweightedrate1)
                    .SubItems.Add(Format((dGroupTotals(1, 1) + dGroupTotals(2, 1) + dGroupTotals(3, 1)), "#,##0.00"))
                    ' Income minus Expense, leaving out category 3.
                    .SubItems.Add(modbrackets(dGroupTotals(1, 2) - dGroupTotals(2, 2))) 'New total # may be the same as outstanding number for Retro
                    .SubItems.Add(Format(dGroupTotals(1, 3) + dGroupTotals(2, 3) + dGroupTotals(3, 3), "#,##0.00")) 'This is principal - reduction in principal indicating recognized revenue
                    .SubItems.Add(Format(dGroupTotals(1, 4) + dGroupTotals(2, 4) + dGroupTotals(3, 4), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(1, 5) + dGroupTotals(2, 5) + dGroupTotals(3, 5), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(1, 6) + dGroupTotals(2, 6) + dGroupTotals(3, 6), "#,##0.00"))
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                    .SubItems.Add(sweightedavglife1)
                    .SubItems.Add(sncode)
                    .SubItems.Add("")
                End With


                modLVAdd(ListView1, modListview.pfunLVBlue(lvitem1, 3, "3", False))
                alindex.Add("No")


            End If

        End If

        ' Clears the group arrays, including the row 1 values altered by the fold above, so the
        ' next group starts from zero.
        psubZeroTheGroupTotals()

    End Sub 'psubDisplayGrouptotals

End Class
