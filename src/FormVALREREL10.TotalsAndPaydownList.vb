' Builds the total lines of the loan fee listing in ListView1 and turns pasted or imported rows
' into paydown, rate change and payment change records. Worksheet and group sums are kept per IE
' category. Each display method writes a line for every category with a non-zero count, then, if
' any line was written and bmFASBLoanFeesAreInsteadPrincipal is not set, a Net Income recap; it
' then zeroes its arrays for the next worksheet or group. pfunCreatePaydownList walks the rows,
' carrying the latest loan ID from column A, and hands rows after a CHANGES marker to pfunCHANGES.
' Problems come back as error texts.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Drawing.Color

Partial Public Class FormVALREREL10
    Inherits RENLAVO.MasterForm

    ' Loan fee listing: texts of the totals, the pasted or imported rows and the run state.
    Private sRTB2 As String = ""
    Private sIncome As String = "Income"
    Private sExpense As String = "Expense"
    Private sPrincipal As String = "Principal"
    ' Expense then Income code letters of the IE column.
    Private sPD As String = "EI"
    Private sCalcDate As String = ""
    Private sWasDate As String = ""
    Private alPastedArray As New ArrayList
    Private alPass1Interest As New ArrayList
    Private alReDoArray As New ArrayList
    Private iSecondPeriodMonths As Integer = 0
    Private iAmIndividualLoansCount As Integer = 0
    Private iMaturedEarly As Integer = 0
    Dim iAmImportErrorCount As Integer = 0
    Private bThisIsSecondPass As Boolean = False
    Private bThereWereErrors As Boolean = False
    Private bAlwaysDoTotalsOnly As Boolean = False
    Private bFirstRowPastedOkay As Boolean = False
    Private bDisplayExpenseAsNegative As Boolean = False
    Dim bUseYield As Boolean = False
    Private mMenuF2 As MenuItem
    Private mMenuF3 As MenuItem
    ''' <summary>
    ''' The extension arrays are read and cleared only at rows 1 to 3 (Income, Expense, and the
    ''' second None row) and columns 1 to 3. Column 1 over column 3 gives the effective rate, and
    ''' column 2 over column 3 gives the second rate.
    ''' </summary>
    Dim dFileTotalExtensions(3, 3) As Double
    ''' <summary>
    ''' These are the running sums for the fee group of sFourFeesID: book values at indexes 0 to 2
    ''' and totals at indexes 1 to 3. psubMultipleFeeIDTotals writes them out and clears them.
    ''' </summary>
    Dim dFourFeesBookValue(4) As Double
    Dim dFourFeesTotal(3) As Double
    Dim sFourFeesID As String
    Dim dGroupTotalExtensions(3, 3) As Double
    Dim dWorksheetTotalExtensions(3, 3) As Double
    ''' <summary>
    ''' alindex gets one "No" entry for each total line that this code adds to ListView1.
    ''' </summary>
    Dim alindex As ArrayList
    ''' <summary>
    ''' In the totals arrays, the first index is the IE category (0 and 3 None, 1 Income, 2
    ''' Expense). The second index is 0 for the count and 1 to 6 for the amount columns shown on a
    ''' total line.
    ''' </summary>
    Dim dGroupTotals(3, 6) As Double
    Dim dWorksheetTotals(3, 6) As Double
    Dim bDoTotalsOnly As Boolean
    ' Fees

    '4.	Loans
    '[1] Origination fee (pts and loan fees)
    '[2] Commitment fee (pts and loan fees)
    '[3] Acquisition fee (pts and loan fee)
    '[4] All Other (pts and loan fees)

    Private Sub psubZeroTheWorksheetTotals()

        ' Clears every count and amount in dWorksheetTotals, but in the extensions only rows and
        ' columns 1 to 3, the parts the display code reads.
        Dim iLoop1 As Integer
        For iLoop1 = 0 To 3
            Dim iLoop2 As Integer
            For iLoop2 = 0 To UBound(dWorksheetTotals, 2)
                dWorksheetTotals(iLoop1, iLoop2) = 0
            Next iLoop2
        Next iLoop1
        For iLoop1 = 1 To 3
            dWorksheetTotalExtensions(iLoop1, 1) = 0
            dWorksheetTotalExtensions(iLoop1, 2) = 0
            dWorksheetTotalExtensions(iLoop1, 3) = 0
        Next iLoop1

    End Sub
    ''' <summary>
    ''' Splits the ID on smdiamond. With bReturnDescription, the trimmed first part is returned.
    ''' Otherwise the first part is kept and each later non-blank part is added back after a
    ''' smdiamond, so empty segments drop out: the parts "L1 ", "" and "07" give "L1" &amp;
    ''' smdiamond &amp; "07". Any error returns sId unchanged, and the result is always trimmed.
    ''' </summary>
    Private Function modfunRemoveDiamondsFromID(ByVal sId As String, ByVal bReturnDescription As Boolean) As String


        Dim asplit() As String
        modfunRemoveDiamondsFromID = sId
        Try
            asplit = Split(sId, smdiamond, -1, CompareMethod.Text)
            If bReturnDescription Then
                modfunRemoveDiamondsFromID = Trim(asplit(0))
            Else
                modfunRemoveDiamondsFromID = Trim(asplit(0))
                If UBound(asplit) > 0 Then

                    Dim iloop As Integer
                    For iloop = 1 To UBound(asplit)

                        If Trim(asplit(iloop)) <> "" Then
                            modfunRemoveDiamondsFromID = modfunRemoveDiamondsFromID + smdiamond + asplit(iloop)

                        End If
                    Next iloop
                End If
            End If
        Catch ex As Exception
            modfunRemoveDiamondsFromID = sId
        End Try

        modfunRemoveDiamondsFromID = Trim(modfunRemoveDiamondsFromID)
    End Function
    ''' <summary>
    ''' Writes one gray Net income recap line for the fee group just finished and resets the sums so
    ''' the next ID starts fresh. It does nothing unless
    ''' bmVALREREL10CreateMultipleRecordsForMultipleFees is set.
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
            ' The rate is total 2 over total 3 only when both are non-zero; otherwise it stays 0.
            ' For example, 450 over 9,000 is shown as 0.05000.
            If dFourFeesTotal(2) <> 0 And dFourFeesTotal(3) <> 0 Then
                Dim dNumerator As Double = dFourFeesTotal(2)
                Dim dDenominator As Double = dFourFeesTotal(3)
                dEffectiveRate = dFourFeesTotal(2) / dFourFeesTotal(3)
            End If
            ' In totals-only runs no line is added, but the sums are still reset below.
            If Not bDoTotalsOnly Then


                Dim wlistviewitem As ListViewItem
                wlistviewitem = ModListView.pfunLVNewWHITEFiller(sFourFeesID & " Net income recap: Effective rate is $Weighted")
                wlistviewitem.BackColor = FormTestColors.LblClassicGrayLighter.BackColor
                With wlistviewitem
                    .SubItems.Add(Format(dEffectiveRate, "#0.00000"))
                    .SubItems.Add(modbrackets(dFourFeesBookValue(0)))
                    .SubItems.Add(modbrackets(dFourFeesTotal(1)))
                    .SubItems.Add("Income - Expense")
                    .SubItems.Add(modbrackets(dFourFeesBookValue(1)))
                    .SubItems.Add(Format(dFourFeesBookValue(2), "#,##0.00"))
                    ' The last amount is book value 2 minus book value 1; for example, 1,200.00 -
                    ' 300.00 = 900.00.
                    .SubItems.Add(Format(dFourFeesBookValue(2) - dFourFeesBookValue(1), "#,##0.00"))
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                End With


                ' The line has 13 cells, the filler text plus 12 sub-items. Each cell is colored
                ' gray, because item style no longer applies to sub-items.
                wlistviewitem.UseItemStyleForSubItems = False
                Dim iloop As Integer
                For iloop = 0 To 12
                    wlistviewitem.SubItems(iloop).BackColor = FormTestColors.LblClassicGrayLighter.BackColor
                Next iloop
                modLVAdd(ListView1, wlistviewitem)
                alindex.Add("No")
            End If

            ' The next group's ID is the description part of samRecord(30), the text before the
            ' first smdiamond.
            sFourFeesID = modfunRemoveDiamondsFromID(samRecord(30), True)
            ' Only totals 1 to 3 and book values 0 to 2 are cleared. Any error in this method is
            ' swallowed, so a failure before this point leaves the old sums in place.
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
    ''' Clears dGroupTotals fully, and rows and columns 1 to 3 of dGroupTotalExtensions.
    ''' psubDisplayGroupTotals calls it last, so every group starts from zero.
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
    ''' Adds the worksheet's total lines in ModColorST4: one for each IE category whose count is
    ''' non-zero, then a combined Net Income recap. It ends by clearing the worksheet totals.
    ''' </summary>
    Private Sub psubDisplayWorksheetTotals(ByVal sworksheetname As String)
        Dim iLoop1 As Integer
        Dim sTemp As String = ""
        Dim stempin As String = ""
        Dim iTotals As Integer
        iTotals = 0

        ' Categories 0 and 3 share the None caption and code N; 1 is Income (I) and 2 is Expense
        ' (E).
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
            If dWorksheetTotals(iLoop1, 0) <> 0 Then

                Dim etemprate As String = ""
                ' Each weighted rate is extension column 1 or 2 divided by column 3, and is left
                ' blank when either side is zero. For example, 2,500 over 50,000 gives 0.05000.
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


                ' "Rates are $Weighted" is appended only when at least one of the two rates was
                ' computed.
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
                If iLoop1 = 1 Or iLoop1 = 2 Then
                    modLVAdd(ListView1, pfunLVBlue(lvitemei, 3, "3", False))
                    alindex.Add("No")
                Else
                    modLVAdd(ListView1, pfunLVBlue(lvitemei, 3, "3", False))
                    alindex.Add("No")
                End If
            End If
        Next iLoop1


        ' The recap is written only if at least one category line was written.
        If iTotals >= 1 Then
            If bmFASBLoanFeesAreInsteadPrincipal = True Then
                'we don't display running sub totals
            Else
                ' Rows 2 and 3 of the extensions are added into row 1, so row 1 now holds the
                ' combined sums. The category lines above were already written from the separate
                ' values, and psubZeroTheWorksheetTotals clears everything afterwards.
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
                ' The recap count adds categories 1 to 3 only; category 0 is left out. For
                ' example, 4 Income, 2 Expense and 1 in row 3 give Count: 7.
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
                    ' Column 2 is income minus expense rather than a sum, and row 3 does not enter
                    ' it. For example, 800.00 - 300.00 gives 500.00 before modbrackets formats it.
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
        ' Clearing here ends the worksheet, whether or not any line was written.
        psubZeroTheWorksheetTotals()
    End Sub
    ''' <summary>
    ''' Uses the same layout as psubDisplayWorksheetTotals, but reads the group arrays, captions
    ''' lines with sGroupname alone and draws them in ModColorST1. It clears the group totals when
    ''' done.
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

        If iTotals >= 1 Then
            If bmFASBLoanFeesAreInsteadPrincipal = True Then
                'we don't display running sub totals
            Else
                ' As for worksheets, row 1 of dGroupTotalExtensions is overwritten with the sums
                ' of rows 1 to 3 before the recap rates are computed.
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
                ' The count sums categories 1 to 3, and column 2 below is income minus expense, as
                ' in the worksheet recap.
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
        ' Every call ends a group, so the next group's sums start at zero.
        psubZeroTheGroupTotals()
    End Sub

    Dim bDoingPDF As Boolean
    Dim sScheduleTotalLines As String
    Dim iAmScheduleTotalLines As Integer
    Dim bUseReportView As Boolean

    ''' <summary>
    ''' Returns a list of error texts. The list is empty when every change row was accepted or when
    ''' bAllowFASBLoanPaydown is off. The changes themselves are recorded through
    ''' modsubFASBChangesIntoArray as a side effect. Rows are cmChar-separated fields, and row 0 is
    ''' read only for the first loan ID.
    ''' </summary>
    Private Function pfunCreatePaydownList(alin As ArrayList) As ArrayList
        pfunCreatePaydownList = New ArrayList
        Dim bChangesFound As Boolean
        Dim rc As Double

        bChangesFound = False
        If bAllowFASBLoanPaydown Then
            Try
                ' A list with one row or fewer yields nothing, since row 0 supplies only its
                ' column A.
                If alin.Count > 1 Then
                    qsubPBar(-1, alin.Count, "Creating Changes file " & Format(alin.Count, "#,##0") & " rows ....")
                    rc = 0
                    Dim sLastNonBlankCol As String = ""
                    Dim saryField() As String
                    saryField = Split(alin(0), cmChar, -1, CompareMethod.Text)
                    sLastNonBlankCol = UCase(Trim(saryField(0)))
                    For iRow As Integer = 1 To alin.Count - 1
                        rc = rc + 1
                        ' The progress bar is updated, and cancelling is checked, only every 100th
                        ' row, so a cancel can take effect up to 99 rows late.
                        If rc Mod 100 = 0 Then
                            ModForm.qsubPBar(rc, 0, " ")
                            If bmCancelPBar Then Exit For
                        End If
                        Dim sRow As String
                        ' Row numbers in messages are one-based: alin index 1 is reported as Row
                        ' 2.
                        sRow = "Row " & iRow + 1
                        ' This one-pass loop lets each Exit For below end the current row's
                        ' handling without leaving the row loop.
                        For imAttempt As Integer = 1 To 1
                            Dim sImportDate As String = ""
                            Try
                                saryField = Split(alin(iRow), cmChar, -1, CompareMethod.Text)
                                ' The CHANGES row itself is only a marker. Every later row with a
                                ' non-blank column A goes to pfunCHANGES, and rows with a blank
                                ' column A are skipped.
                                If UCase(Trim(saryField(0))) = "CHANGES" Then
                                    bChangesFound = True
                                    saryField(0) = ""
                                    Exit For
                                End If
                                If bChangesFound Then
                                    If saryField(0) = "" Then
                                    Else
                                        Dim sRes As String = pfunCHANGES(alin(iRow))
                                        If sRes <> "" Then
                                            pfunCreatePaydownList.Add("CHANGES" & " - " & sRow & " " & sRes)
                                        End If
                                    End If
                                    Exit For
                                End If
                                ' A column A starting with # is treated as a rate change R, or as
                                ' a paydown P when column H parses to a non-zero number. A
                                ' non-numeric column H leaves it as R.
                                If Len(saryField(0)) > 0 Then
                                    If Trim(saryField(0)).Substring(0, 1) = "#" Then
                                        'assume rows that begin with # are special.
                                        saryField(0) = "R"
                                        If UBound(saryField) > 6 Then
                                            'Column H: are we dealing with rates or paydowns?
                                            If Trim(saryField(7)) <> "" Then
                                                Try
                                                    'check for paydown
                                                    If CDbl(saryField(7)) <> 0 Then _
                                                        saryField(0) = "P"
                                                Catch ex As Exception
                                                End Try
                                            End If
                                        End If
                                    End If
                                End If
                                Select Case Trim(UCase(saryField(0)))
                                    ' P needs at least eight columns, A to H. Column H must be
                                    ' above zero and column B a valid date. A paydown is then
                                    ' recorded, and if column G holds a rate above zero, a rate
                                    ' change is recorded on the same date too.
                                    Case "P" 'this means 2 transactions
                                        'pay down date from column B
                                        If UBound(saryField) > 6 Then
                                            sImportDate = Trim(saryField(1))
                                            saryField(0) = ""
                                            'pay down amount from Column H
                                            Dim cAmount As Decimal
                                            Dim sAmount As String
                                            Try
                                                cAmount = CDec(saryField(7))
                                                sAmount = Format(cAmount, "#,##0.00")
                                                If cAmount <= 0 Then
                                                    pfunCreatePaydownList.Add(sRow & " Paydown detected with invalid Column H Paydown amount= " & saryField(7))
                                                    Exit For
                                                End If
                                                Try
                                                    imError = 0
                                                    If sImportDate <> "" Then
                                                        ' ModDataTestImportDate reports failure by leaving
                                                        ' imError non-zero. A blank date sets imError
                                                        ' itself, so it takes the same error path.
                                                        sImportDate = ModDataTestImportDate(sImportDate)
                                                    Else
                                                        imError = 1 'force it
                                                    End If
                                                    If imError <> 0 Then
                                                        imError = 0
                                                        pfunCreatePaydownList.Add(sRow & " Paydown detected with invalid Column B Paydown date= " & sImportDate)
                                                        Exit For
                                                    End If
                                                    ' The paydown is keyed by sLastNonBlankCol, the
                                                    ' latest loan ID seen in column A.
                                                    modsubFASBChangesIntoArray("P", sLastNonBlankCol, sImportDate, sAmount)
                                                    Try
                                                        'pay change rate from column G
                                                        If Trim(saryField(6)) <> "" Then
                                                            cAmount = CDec(saryField(6))
                                                            If cAmount > 0 Then
                                                                sAmount = Format(cAmount, "#0.00000")
                                                                modsubFASBChangesIntoArray("R", sLastNonBlankCol, sImportDate, sAmount)
                                                            End If
                                                        End If
                                                    Catch ex As Exception
                                                    End Try
                                                Catch ex As Exception
                                                    pfunCreatePaydownList.Add(sRow & " Paydown detected with invalid Column B Paydown date= " & saryField(1))
                                                    Exit For
                                                End Try
                                            Catch ex As Exception
                                                pfunCreatePaydownList.Add(sRow & " Paydown detected with invalid Column H Paydown amount= " & saryField(7))
                                                Exit For
                                            End Try
                                        Else
                                            pfunCreatePaydownList.Add(sRow & " Paydown detected with invalid number of columns.")
                                            Exit For
                                        End If
                                    ' R needs at least seven columns, A to G. Column G must be a
                                    ' rate above zero and column B a valid date. An optional
                                    ' column H above zero also records a paydown on that date.
                                    Case "R"
                                        If UBound(saryField) > 5 Then
                                            sImportDate = Trim(saryField(1))
                                            saryField(0) = ""
                                            'pay change rate from column G
                                            Dim cAmount As Decimal
                                            Dim sAmount As String
                                            Try
                                                cAmount = CDec(saryField(6))
                                                sAmount = Format(cAmount, "#0.00000")
                                                If cAmount <= 0 Then
                                                    pfunCreatePaydownList.Add(sRow & " Rate change detected with invalid Column G new Rate = " & saryField(6))
                                                    Exit For
                                                End If
                                                Try
                                                    imError = 0
                                                    If sImportDate <> "" Then
                                                        sImportDate = ModDataTestImportDate(sImportDate)
                                                    Else
                                                        imError = 1 'force it
                                                    End If
                                                    If imError <> 0 Then
                                                        imError = 0
                                                        pfunCreatePaydownList.Add(sRow & " Rate change detected with invalid Column B rate change date= " & sImportDate)

                                                        Exit For
                                                    End If
                                                    modsubFASBChangesIntoArray("R", sLastNonBlankCol, sImportDate, sAmount)
                                                    Try
                                                        'pay down amount from column H
                                                        If UBound(saryField) > 6 Then
                                                            If Trim(saryField(7)) <> "" Then
                                                                cAmount = CDec(saryField(7))
                                                                If cAmount > 0 Then
                                                                    sAmount = Format(cAmount, "#0.00000")
                                                                    modsubFASBChangesIntoArray("P", sLastNonBlankCol, sImportDate, sAmount)
                                                                End If
                                                            End If
                                                        End If
                                                    Catch ex As Exception
                                                    End Try
                                                Catch ex As Exception
                                                    pfunCreatePaydownList.Add(sRow & " Rate change detected with invalid Column B rate change date " & saryField(1))
                                                    Exit For
                                                End Try
                                            Catch ex As Exception
                                                pfunCreatePaydownList.Add(sRow & " Rate change detected with invalid Column G new Rate = " & saryField(6))
                                                Exit For
                                            End Try
                                        Else
                                            pfunCreatePaydownList.Add(sRow & " Rate change detected with invalid number of columns.")

                                            Exit For
                                        End If
                                    ' Any other non-blank column A starts a new loan, and its text
                                    ' becomes the ID for the P and R rows that follow.
                                    Case Else
                                        If Trim(saryField(0)) <> "" Then
                                            sLastNonBlankCol = saryField(0)
                                        End If
                                End Select
                            Catch ex As Exception
                            End Try
                        Next
                        ' Once the messages exceed imMaxFASBimporterrors, a cancel message is
                        ' added and no more rows are read.
                        If pfunCreatePaydownList.Count > imMaxFASBimporterrors Then
                            pfunCreatePaydownList.Add("More than " & Format(imMaxFASBimporterrors, "#0") & " errors.  Canceling process.")
                            Exit For
                        End If
                    Next
                    ' The bar is driven past its end to close it; a cancel by the user adds
                    ' "Canceled ..." to the list.
                    ModForm.qsubPBar(alin.Count + 3, 0, "")
                    If bmCancelPBar Then
                        pfunCreatePaydownList.Add("Canceled ...")
                    End If
                End If
            Catch
                pfunCreatePaydownList.Add("Unknown error while trying to create Paydowns and Rate Change list")
            End Try
        End If
    End Function

    ''' <summary>
    ''' Handles one row after the CHANGES marker and returns the first error text. It returns an
    ''' empty string when the row is accepted or column B is blank. Changes are recorded in order:
    ''' rate from G, paydown from H, then payment change from K. All use the column B date and are
    ''' keyed by this row's own column A.
    ''' </summary>
    Private Function pfunCHANGES(sInput As String) As String
        pfunCHANGES = ""
        Dim sary() As String
        sary = Split(sInput, cmChar, -1, CompareMethod.Text)
        Try
            ' Rows with fewer than seven fields return empty without recording anything.
            If UBound(sary) > 5 Then
                'Column A  = blank unless there is a rate change on column K
                'Column B  = effective date of changes below
                'Column C  = payment of detail amortization schedule for $
                'Column D  = payment of loan on that date
                'Column E  = interest rate based on actual 360  day year
                'Column F  = interest on Total Accrued Interest
                'Column G  = principal balance amount on that date

                Dim sImportDate As String = ""
                ' This one-pass loop lets each Exit For stop the row at its first error.
                For i As Integer = 1 To 1
                    If Trim(sary(1)) = "" Then Exit For
                    sImportDate = Trim(sary(1))
                    imError = 0
                    If sImportDate <> "" Then
                        sImportDate = ModDataTestImportDate(sImportDate)
                    Else
                        imError = 1 'force it
                    End If
                    If imError <> 0 Then
                        imError = 0
                        pfunCHANGES = "CHANGES detected with invalid Column B Paydown date= " & sImportDate
                        Exit For
                    End If

                    ' The validated date is passed through modfunFASBcheckfor28th before any
                    ' change is recorded.
                    sImportDate = modfunFASBcheckfor28th(sImportDate)
                    Dim sLastNonBlankCol As String = Trim(sary(0))

                    ' A blank column G records no rate; a value there must parse and be above
                    ' zero.
                    If Trim(sary(6)) <> "" Then
                        Dim cAmount As Decimal
                        Dim sAmount As String
                        Try
                            cAmount = CDec(sary(6))
                            sAmount = Format(cAmount, "#0.00000")
                            If cAmount <= 0 Then
                                pfunCHANGES = "Rate change detected with invalid Column G new Rate = " & sary(6)
                                Exit For
                            End If
                            Try
                                modsubFASBChangesIntoArray("R", sLastNonBlankCol, sImportDate, sAmount)
                            Catch ex As Exception
                                pfunCHANGES = "Error: " & ex.Message.ToString
                                Exit For
                            End Try
                        Catch ex As Exception
                            pfunCHANGES = "Rate change detected with invalid Column G new Rate = " & sary(6)
                            Exit For
                        End Try
                    End If
                    If UBound(sary) > 6 Then
                        If Trim(sary(7)) <> "" Then
                            ' An Exit For in this inner loop leaves only the inner loop. Column K
                            ' is still read afterwards, and its error text, if any, replaces this
                            ' one.
                            For intloop As Integer = 1 To 1
                                'Column H  = principal amount of payment above (if payment is interest only this will be blank or $0. If payment is Regular, this shall equal principal paid with payment)
                                Dim cAmount As Decimal
                                Dim sAmount As String
                                Try
                                    cAmount = CDec(sary(7))
                                    sAmount = Format(cAmount, "#,##0.00")
                                    ' A zero in column H is accepted and records nothing; only
                                    ' negative amounts are errors.
                                    If cAmount = 0 Then Exit For
                                    If cAmount < 0 Then
                                        pfunCHANGES = "Paydown detected with invalid Column H Paydown amount= " & sary(7)
                                        Exit For
                                    End If
                                    Try
                                        modsubFASBChangesIntoArray("P", sLastNonBlankCol, sImportDate, sAmount)
                                    Catch ex As Exception
                                        pfunCHANGES = "Error: " & ex.Message.ToString
                                        Exit For
                                    End Try
                                Catch ex As Exception
                                    pfunCHANGES = "Paydown detected with invalid Column H Paydown amount= " & sary(7)
                                    Exit For
                                End Try
                            Next
                        End If
                    End If
                    ' Column K, index 10, records a payment change PC when it is above zero. Zero
                    ' or negative values are ignored, and only non-numeric text is an error.
                    If UBound(sary) > 9 Then
                        If Trim(sary(10)) <> "" Then
                            Dim rcPayment As Double
                            Try
                                rcPayment = CDbl(sary(10))
                                If rcPayment > 0 Then
                                    'this is for forced payment changes on Prepayment screen like received partial payment of 270.00 would adjust payment to 460.00 not change rate and payment combined
                                    modsubFASBChangesIntoArray("PC", sLastNonBlankCol, sImportDate, Format(rcPayment, "#,##0.00"))
                                End If
                            Catch ex As Exception
                                pfunCHANGES = "Payment change detected with invalid Column K new payment of " & sary(10)
                                Exit For
                            End Try
                        End If
                    End If
                Next
            End If
        Catch
            pfunCHANGES = "Unknown error with CHANGES on this row."
        End Try
    End Function

End Class
