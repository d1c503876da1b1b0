' Builds the summary rows that ListView1 shows after record groups: a net income recap for
' multiple fees and, per group, one row per trend (face value, income, expense), a combined recap
' and a blank separator. Running sums live in form-level arrays: dGroupTotals holds counts and
' amounts per trend, dGroupTotalExtensions holds the sums that weighted rates divide, and
' dFourFeesTotal holds the fee recap sums. Each added row also appends an entry to alIDindex, and
' group rows append to alPass1Interest and alReDoArray too, whether or not display is switched on.
' psubDisplayGroupTotals consumes the group totals and ends by zeroing them for the next group.
Option Strict Off
Option Explicit On

Imports PdfSharp.Pdf
Imports PdfSharp.Drawing
Imports PdfSharp.Drawing.Layout

Partial Public Class FormVALREREL84
    Inherits MasterForm

    ''' <summary>
    ''' Set once group totals have emitted the fee recap; while True, psubMultipleFeeIDTotals
    ''' returns at once, so the recap is not shown again for a later group.
    ''' </summary>
    Private bGroupTotalsShowedMultipleIDsTotals As Boolean
    ''' <summary>
    ''' Indexes 1 to 3 are used: 1 is the amount shown in the fee recap, and 2 divided by 3 gives
    ''' its weighted rate.
    ''' </summary>
    Private dFourFeesTotal(3) As Double
    Private sFourFeesID As String
    ''' <summary>
    ''' Declared without bounds, so it must be dimensioned before zeroing or display; rows 1 to 3
    ''' and columns 1 to 3 are read, column 3 being the divisor for both weighted rates.
    ''' </summary>
    Private dGroupTotalExtensions(,) As Double
    Private dWorksheetTotalExtensions(3, 3) As Double
    ''' <summary>
    ''' Rows are trends 0 to 3; column 0 is the count that decides whether a trend row is shown,
    ''' column 2 the interest amount, and the other columns amounts summed into the recap.
    ''' </summary>
    Private dGroupTotals(,) As Double
    Private dWorksheetTotals(3, 6) As Double
    ''' <summary>
    ''' When False, rows are not added to ListView1, but the three lists still get their entries.
    ''' </summary>
    Private binnermonthsOkayToDisplayListView As Boolean = True
    Private Group() As Double
    ''' <summary>
    ''' Holds one entry per emitted row, either a numeric ID or the markers "No" and "Group".
    ''' </summary>
    Private alIDindex As ArrayList
    Private alPass1Interest As ArrayList
    Private alReDoArray As ArrayList


    ''' <summary>
    ''' Clears every cell of dWorksheetTotals, using UBound on dimension 2 so all seven columns are
    ''' reached, but only rows 1 to 3 and columns 1 to 3 of dWorksheetTotalExtensions; row 0 and
    ''' column 0 keep their values.
    ''' </summary>
    Private Sub psubZeroTheWorksheetTotals()
        Dim lTrend As Integer
        Dim a As Integer

        For lTrend = 0 To 3
            For a = 0 To UBound(dWorksheetTotals, 2)
                dWorksheetTotals(lTrend, a) = 0.0#
            Next a
        Next lTrend

        For lTrend = 1 To 3
            dWorksheetTotalExtensions(lTrend, 1) = 0.0#
            dWorksheetTotalExtensions(lTrend, 2) = 0.0#
            dWorksheetTotalExtensions(lTrend, 3) = 0.0#
        Next lTrend


    End Sub


    ''' <summary>
    ''' Splits the ID on moddata.smdiamond, matching case-insensitively. With bReturnDescription it
    ''' returns the first piece; otherwise it keeps the first and last pieces joined by the
    ''' delimiter and drops any between, so pieces A, B and C give A in description mode and A,
    ''' delimiter, C otherwise. Any error returns the original ID trimmed.
    ''' </summary>
    Private Function modfunRemoveDiamondsFromID(ByVal sId As String, ByVal bReturnDescription As Boolean) As String
        Dim s As String
        s = sId
        Try
            Dim vArray() As String
            vArray = Split(sId, moddata.smdiamond, -1, CompareMethod.Text)
            If bReturnDescription = True Then
                s = Trim(vArray(0))
            Else
                s = Trim(vArray(0))
                If UBound(vArray) > 0 Then
                    s = s & moddata.smdiamond & vArray(UBound(vArray))
                End If
            End If

        Catch ex As Exception
            s = sId
        End Try
        Return (Trim(s))
    End Function


    Private Sub psubMultipleFeeIDTotals(ByVal sID As String, ByVal bFinalRecord As Boolean, ByVal bSentByGroupTotals As Boolean)
        Dim lvMainItem As ListViewItem
        Dim dWeight As Double
        Dim longID As Integer

        ' The recap is only built when multiple records are created for multiple fees, and not at
        ' all once group totals have shown it.
        If bGroupTotalsShowedMultipleIDsTotals = True Then Exit Sub
        If ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = False Then Exit Sub

        Try
            ' Weighted rate is total 2 over total 3, left at 0 if either is zero; for example 150
            ' over 1000 shows 0.15000.
            dWeight = 0.0#
            If dFourFeesTotal(2) <> 0.0# And dFourFeesTotal(3) <> 0.0# Then
                dWeight = dFourFeesTotal(2) / dFourFeesTotal(3)
            End If
            lvMainItem = New ListViewItem(sFourFeesID & " Net income recap: Effective rate is $Weighted")
            lvMainItem.BackColor = FormTestColors.LblClassicGrayLighter.BackColor
            ' Twelve subitems, the same count as the group rows, with the amount in the third.
            With lvMainItem
                .SubItems.Add(Format(dWeight, "#0.00000"))
                .SubItems.Add("")
                .SubItems.Add(Format((dFourFeesTotal(1)), "#,##0.00"))
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
            End With
            If binnermonthsOkayToDisplayListView = True Then ModListView.modLVAdd(ListView1, ModListView.pfunLVBlue(lvMainItem, 3, "3", False))

            ' The sID argument is not read; every path adds exactly one entry to alIDindex for the
            ' recap row.
            If bFinalRecord = False Then
                Try
                    ' The last entry must convert to Integer. An empty list or a "No" or "Group"
                    ' entry lands in the Catch, which adds "No" for the recap row.
                    longID = alIDindex(alIDindex.Count - 1)
                    ' From group totals "No" is simply appended; otherwise the last ID's slot
                    ' becomes "No" and that ID is re-appended, moving it one place later in the
                    ' list.
                    If bSentByGroupTotals = True Then
                        ' I suspect that on these totals the last record always has to be no
                        alIDindex.Add("No")
                    Else
                        alIDindex(alIDindex.Count - 1) = "No"
                        alIDindex.Add(Format(longID, "#0"))
                    End If
                Catch ex As Exception
                    alIDindex.Add("No")
                End Try
            Else
                alIDindex.Add("No")
            End If
            ' Starts the next fee recap with a label from field 30 of the current record,
            ' description part only, and zeroed sums. An error earlier in the Try skips this
            ' reset, since the Catch swallows it.
            sFourFeesID = modfunRemoveDiamondsFromID(moddata.samRecord(30), True)
            dFourFeesTotal(1) = 0#
            dFourFeesTotal(2) = 0#
            dFourFeesTotal(3) = 0#
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Clears dGroupTotals rows 0 to 3, columns 0 to 6, and extension rows 1 to 3, columns 1 to 3;
    ''' row 0 and column 0 of the extensions are left as they were.
    ''' </summary>
    Private Sub psubZeroTheGroupTotals()
        Dim lTrend As Integer
        Dim nColumn As Integer
        For lTrend = 0 To 3
            For nColumn = 0 To 6
                dGroupTotals(lTrend, nColumn) = 0.0#
            Next nColumn
        Next lTrend

        ' Raised intTrend from 0 to 1, apparently  seems there was a $ sometimes goofy group at the end basially
        For lTrend = 1 To 3
            dGroupTotalExtensions(lTrend, 1) = 0.0#
            dGroupTotalExtensions(lTrend, 2) = 0.0#
            dGroupTotalExtensions(lTrend, 3) = 0.0#
        Next lTrend

    End Sub

    ''' <summary>
    ''' Emits the summary rows for one group, then clears its totals; srow is stored in alReDoArray
    ''' for each row added.
    ''' </summary>
    Private Sub psubDisplayGroupTotals(ByVal sGroupname As String, ByVal srow As String)

        Dim intTrend As Integer
        Dim sID As String
        Dim sIDdescription As String

        Dim dInterestExpense As Double
        Dim iRecordLoop As Integer

        ' The fee recap goes first, and setting the flag stops it repeating for later groups.
        If ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
            '5/26/2020[  put in here instead of everywhere else..
            '  do not display multiple fees for more than one group or you will get double totals,
            psubMultipleFeeIDTotals(moddata.samRecord(30), False, True)
            bGroupTotalsShowedMultipleIDsTotals = True
        End If
        intTrend = 0
        sID = ""
        sIDdescription = ""
        iRecordLoop = 0
        For intTrend = 0 To 3
            ' Expense interest is negated for display, so an expense total of 200 shows as -200.
            dInterestExpense = dGroupTotals(intTrend, 2)
            If intTrend = 0 Or intTrend = 3 Then
                sID = "Z"
                sIDdescription = ": at Face Value"
            ElseIf intTrend = 1 Then
                sID = "I"
                sIDdescription = ": Income"
            ElseIf intTrend = 2 Then
                sID = "E"
                sIDdescription = ": Expense"
                dInterestExpense = -1.0# * dGroupTotals(intTrend, 2)
            End If

            ' Only trends with a nonzero count get a row; iRecordLoop counts them to decide on the
            ' recap.
            If dGroupTotals(intTrend, 0) <> 0.0# Then
                Dim dWeightDisplay As String
                dWeightDisplay = ""
                ' Rates are extension column 1 or 2 over column 3, computed only when both are
                ' nonzero; for example 75 over 1000 shows 0.07500.
                If dGroupTotalExtensions(intTrend, 1) <> 0.0# And dGroupTotalExtensions(intTrend, 3) <> 0.0# Then
                    Try
                        dWeightDisplay = Format(dGroupTotalExtensions(intTrend, 1) / dGroupTotalExtensions(intTrend, 3), "#0.00000")
                    Catch ex As Exception
                        dWeightDisplay = ""
                    End Try
                End If

                Dim dInterestWeight As String
                dInterestWeight = ""
                If dGroupTotalExtensions(intTrend, 2) <> 0.0# And dGroupTotalExtensions(intTrend, 3) <> 0.0# Then
                    Try
                        dInterestWeight = Format(dGroupTotalExtensions(intTrend, 2) / dGroupTotalExtensions(intTrend, 3), "#0.00000")
                    Catch ex As Exception
                        dInterestWeight = ""
                    End Try
                End If
                Dim sTotalsDescription As String
                sTotalsDescription = sGroupname & sIDdescription & "   Count: " & Format(dGroupTotals(intTrend, 0), "#,##0")
                If dWeightDisplay <> "" Or dInterestWeight <> "" Then
                    sTotalsDescription = sTotalsDescription & "   Rates are $Weighted"
                End If
                Dim lvMainItem As New ListViewItem(sTotalsDescription)
                lvMainItem.BackColor = ModColor.ModColorST1
                ' Subitem 1 holds the column 1 rate and subitem 10 the column 2 rate; the recap
                ' row keeps that placement although its variable names are swapped.
                With lvMainItem
                    .SubItems.Add(dWeightDisplay)
                    .SubItems.Add(Format(dGroupTotals(intTrend, 1), "#,##0.00"))
                    .SubItems.Add(Format(dInterestExpense, "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(intTrend, 3), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(intTrend, 4), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(intTrend, 5), "#,##0.00"))
                    .SubItems.Add(Format(dGroupTotals(intTrend, 6), "#,##0.00"))
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                    .SubItems.Add(dInterestWeight)
                    .SubItems.Add(sID)
                    .SubItems.Add("")
                End With
                iRecordLoop = iRecordLoop + 1
                If intTrend = 1 Or intTrend = 2 Then
                    If binnermonthsOkayToDisplayListView = True Then ModListView.modLVAdd(ListView1, ModListView.pfunLVBlue(lvMainItem, 3, "3", False))
                    ' Each shown row appends "Group", a zero interest and srow to the three lists,
                    ' even when display is off.
                    alIDindex.Add("Group")
                    alPass1Interest.Add("0.00")
                    alReDoArray.Add(srow)  '4/17/2019
                Else
                    If binnermonthsOkayToDisplayListView = True Then ModListView.modLVAdd(ListView1, ModListView.pfunLVBlue(lvMainItem, 3, "3", False))
                    alIDindex.Add("Group")
                    alPass1Interest.Add("0.00")
                    alReDoArray.Add(srow)  '4/17/2019
                End If
            End If
        Next intTrend

        'now the 3 types are done so add up recapp
        If iRecordLoop > 1 Then   ' and display if it is greater then 1

            ' With at least two trend rows shown, the rate sums of trends 2 and 3 are folded into
            ' row 1, which can be overwritten because psubZeroTheGroupTotals clears it at the end.
            dGroupTotalExtensions(1, 1) += (dGroupTotalExtensions(2, 1) + dGroupTotalExtensions(3, 1))
            dGroupTotalExtensions(1, 2) += (dGroupTotalExtensions(2, 2) + dGroupTotalExtensions(3, 2))
            dGroupTotalExtensions(1, 3) += (dGroupTotalExtensions(2, 3) + dGroupTotalExtensions(3, 3))
            Dim dInterestWeight As String
            dInterestWeight = ""
            If dGroupTotalExtensions(1, 1) <> 0.0# And dGroupTotalExtensions(1, 3) <> 0.0# Then
                Try
                    dInterestWeight = Format(dGroupTotalExtensions(1, 1) / dGroupTotalExtensions(1, 3), "#0.00000")
                Catch ex As Exception
                    dInterestWeight = ""
                End Try
            End If

            Dim dWeightDisplay As String
            dWeightDisplay = ""
            If dGroupTotalExtensions(1, 2) <> 0.0# And dGroupTotalExtensions(1, 3) <> 0.0# Then
                Try
                    dWeightDisplay = Format(dGroupTotalExtensions(1, 2) / dGroupTotalExtensions(1, 3), "#0.00000")
                Catch ex As Exception
                    dWeightDisplay = ""
                End Try
            End If

            sID = ""
            sIDdescription = ": Recap"

            Dim sTotalsDescription As String
            ' The recap count sums trends 1 to 3; trend 0 is left out.
            sTotalsDescription = sGroupname & sIDdescription & "   Count: " & Format(dGroupTotals(1, 0) + dGroupTotals(2, 0) + dGroupTotals(3, 0), "#,##0")
            If dWeightDisplay <> "" Or dInterestWeight <> "" Then
                sTotalsDescription = sTotalsDescription & "   Rates are $Weighted"
            End If
            Dim lvMainItem As New ListViewItem(sTotalsDescription)
            lvMainItem.BackColor = ModColor.ModColorST1
            If intTrend = 1 Or intTrend = 2 Then
                lvMainItem.BackColor = ModColor.ModColorST1
            End If
            With lvMainItem
                .SubItems.Add(dInterestWeight)
                .SubItems.Add(Format(dGroupTotals(1, 1) + dGroupTotals(2, 1) + dGroupTotals(3, 1), "#,##0.00"))
                ' Recap interest is income minus expense, without trend 3: income 500 and expense
                ' 200 give 300.
                .SubItems.Add(Format(dGroupTotals(1, 2) - dGroupTotals(2, 2), "#,##0.00"))
                .SubItems.Add(Format(dGroupTotals(1, 3) + dGroupTotals(2, 3) + dGroupTotals(3, 3), "#,##0.00"))
                .SubItems.Add(Format(dGroupTotals(1, 4) + dGroupTotals(2, 4) + dGroupTotals(3, 4), "#,##0.00"))
                .SubItems.Add(Format(dGroupTotals(1, 5) + dGroupTotals(2, 5) + dGroupTotals(3, 5), "#,##0.00"))
                .SubItems.Add(Format(dGroupTotals(1, 6) + dGroupTotals(2, 6) + dGroupTotals(3, 6), "#,##0.00"))
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(dWeightDisplay)
                .SubItems.Add(sID)
                .SubItems.Add("")
            End With
            If binnermonthsOkayToDisplayListView = True Then ModListView.modLVAdd(ListView1, ModListView.pfunLVBlue(lvMainItem, 3, "3", False))
            alIDindex.Add("Group")
            alPass1Interest.Add("0.00")
            alReDoArray.Add(srow)  '4/17/2019
        End If

        Dim lvblank As System.Windows.Forms.ListViewItem
        ' A blank separator row follows whenever at least one trend row was shown, and it is
        ' recorded in the three lists as well.
        If iRecordLoop > 0 Then
            lvblank = New ListViewItem(" ")
            With lvblank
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
                .SubItems.Add(" ")
            End With
            If binnermonthsOkayToDisplayListView = True Then ModListView.modLVAdd(ListView1, lvblank)
            alIDindex.Add("Group")
            alPass1Interest.Add("0.00")
            alReDoArray.Add(srow)  '4/17/2019
        End If
        ' Totals are cleared even when no row was shown, so each group starts from zero.
        psubZeroTheGroupTotals()
    End Sub
End Class
