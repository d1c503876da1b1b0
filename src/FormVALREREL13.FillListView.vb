' Fills the bonds list view from the pasted rows and builds the recap text and the serialized
' total lines. Each pasted row is checked by pfunIsSamRecordOkayForBonds, which leaves its fields
' in samRecord. Each accepted row becomes one list row, and its numbers are added into TempArray
' by category and into Group. After the loop the code appends one recap row per non-empty
' category, a Portfolio row and, if needed, an Error(s) row, and writes sRTB2 to RTB2. A second
' pass (bThisIsSecondPass) moves the calc-through date forward and rebuilds field 24 from the
' per-row values that the first pass stored in alPass1Interest, so the first pass must run before
' it.
Partial Public Class FormVALREREL13
    Inherits MasterForm

    ''' <summary>
    ''' Running totals, zeroed by the ReDim at the start of each fill. Index 1 counts the rows added
    ''' to the list, indexes 2 to 7 sum list columns 2 to 7, index 9 sums principal (field 2) and
    ''' index 10 sums principal times rate (field 2 * field 1) for rows whose label does not end in
    ''' "*".
    ''' </summary>
    Private Group() As Double
    ''' <summary>
    ''' One entry per accepted row on the first pass: field 25 minus field 24, or the string "0.00"
    ''' when that fails. The second pass reads these back by position, so the order of accepted rows
    ''' must match.
    ''' </summary>
    Private alPass1Interest As ArrayList
    Private bThisIsSecondPass As Boolean
    ''' <summary>
    ''' Month span of the second pass; values above 1 also change the column 3 header and add an "as
    ''' of" note to the recap.
    ''' </summary>
    Private iSecondPeriodMonths As Integer
    ''' <summary>
    ''' Recap and Portfolio rows as text: the rows are joined by smdot and each row's cells by
    ''' cmChar; iAmScheduleTotalLines counts the rows.
    ''' </summary>
    Private sScheduleTotalLines As String
    Private iAmScheduleTotalLines As Integer
    Private sRTB2 As String
    Private sParAmortizeThruDate As String
    ''' <summary>
    ''' Set only in the header-row mode, when row 0 passes validation.
    ''' </summary>
    Private bFirstRowPastedOkay As Boolean
    ''' <summary>
    ''' alPastedArray holds the input rows; alReDoArray collects the rows that are accepted, and its
    ''' count gives the alPass1Interest index used on the second pass.
    ''' </summary>
    Private alPastedArray As ArrayList
    Private alReDoArray As ArrayList
    Private sWasDate As String
    Private sCalcDate As String
    Private bUseYield As Boolean
    ''' <summary>
    ''' Reset at the start of each fill; a rise across one validation call marks that row as an
    ''' error row.
    ''' </summary>
    Private iAmImportErrorCount As Integer
    ''' <summary>
    ''' sIncome labels recap category 1 and sExpense labels category 2.
    ''' </summary>
    Private sExpense As String
    Private sIncome As String

    Friend WithEvents Label1 As System.Windows.Forms.Label

    '
    '   NOTE: no switch for Bonds/Loans


    Private Sub psubFillListViewForBonds()
        ' The wait cursor is set here; the BeginUpdate below is paired with the EndUpdate at the
        ' very end, which every path reaches.
        Cursor = Cursors.WaitCursor

        ' ReDim without Preserve gives a fresh zeroed array, so totals from an earlier fill do not
        ' carry over.
        ReDim Group(10)

        Dim lvi As ListViewItem

        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)

        Dim sUS As String = smUSCchoice
        Dim iWeAlsoHaveErrorRows As Boolean = False
        Dim iCount As Integer = 0
        ' The progress bar is sized to the pasted row count and is advanced only on every 25th
        ' row.
        qsubPBar(-1, alPastedArray.Count, "Calculating " & CStr(alPastedArray.Count) & " rows ....")
        alGraph = New System.Collections.ArrayList
        sRTB2 = ""
        sScheduleTotalLines = ""
        iAmScheduleTotalLines = 0
        ' Rows 0 to 3 are categories; column 0 is a row count and columns 1 to 6 sum list columns
        ' 2 to 7. The loop only fills rows 1 to 3, so row 0 stays zero.
        Dim TempArray(3, 6) As Double
        Dim alTempList As New ArrayList
        bUseYield = False
        ' bUseYield is only set here and is not read elsewhere in this method.
        If smUSCchoice = "12" Then bUseYield = True
        Dim iRowCount As Integer = 0
        iAmImportErrorCount = 0
        ' Holds the value that is put back at the end. When rows exist, it is overwritten below
        ' with the picker date, so that date is what gets restored, not the entry value.
        Dim sOriginalCalcDate As String = sCalcDate
        Dim dPreTotPrinR360 As Double = 0.0
        Dim dPreTotPrinR365 As Double = 0.0
        Dim dInvTotPrinR365 As Double = 0.0
        Dim dTotCoupon As Double = 0.0
        Dim dTotPrinR360 As Double = 0.0
        Dim dTotPrinR365 As Double = 0.0
        Dim dInvTotPrinR360 As Double = 0.0
        Dim dTotPrin As Double = 0.0
        Dim sIncomeWeight As String = ""
        Dim sIncomeYieldWeight As String = ""

        'HERE is the start of common rate, interest, total
        If alPastedArray.Count > 0 Then
            ' The picker date becomes the calc date and also goes into amCF slots 1 and 2, which
            ' are reallocated fresh on each fill.
            sCalcDate = ChangeToMDY(DP1.Value.ToShortDateString)
            sWasDate = sCalcDate
            amCF = New String(14) {}
            amCF(1) = sCalcDate
            amCF(2) = sCalcDate
            sParAmortizeThruDate = sCalcDate
            sOriginalCalcDate = sCalcDate
            'put column heading into list view
            ListView1.Columns(3).Text = modfunGetAlphaMonthTickYear(sCalcDate)
            ' The first pass starts a new interest list; the second pass keeps it and reads from
            ' it.
            If bThisIsSecondPass = False Then
                alPass1Interest = New ArrayList
            Else
                ' The slicing keeps "MM/" and "/YYYY" and puts 15 as the day, so "05/31/2009"
                ' becomes "05/15/2009" before modAddTime is called with iSecondPeriodMonths - 1.
                ' It assumes a two-digit month and day.
                Dim dz As DateTime = modAddTime(modGetDate(sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5), True), iSecondPeriodMonths - 1, 1)
                sCalcDate = ChangeDateToMDY(dz)
                sParAmortizeThruDate = sCalcDate  ' 5/31/2009(2mos) notice we just used moddata.modAddTime to get this one.
                ' The header joins the original month and the new end month with the month count,
                ' but is used only for spans over one month.
                Dim sPutItInAsColumnName As String = modFunGetAlphaMonth(sOriginalCalcDate) & "-" & modfunGetAlphaMonthTickYear(sCalcDate)
                sPutItInAsColumnName = sPutItInAsColumnName & "(" & CStr(iSecondPeriodMonths) & "mos)"
                If iSecondPeriodMonths > 1 Then ListView1.Columns(3).Text = sPutItInAsColumnName

                'we needed to add enough months to get to last periods calc-thru date, so we go that far.
                'You should notice above we saved the original date in sOriginalCalcDate for our! use later.
            End If

            'and loop thru all items and rows
            Dim sPDCode As String = " "
            sRTB2 = "Rows imported count: " & CStr(alPastedArray.Count) & smFeed
            ' A non-numeric TboxCopyRow value falls back to 1. The value is added to the row index
            ' to give the row number passed to validation.
            Dim iCompress1 As Integer = 1
            Try
                iCompress1 = CType(TboxCopyRow.Text, Integer)
            Catch
                iCompress1 = 1
            End Try
            Dim iStartingRow As Integer = 0
            ' With "1" and at least two rows, row 0 is validated with row number 0 and kept in
            ' alReDoArray but never listed. A "0.00" placeholder keeps alPass1Interest in step,
            ' and the loop starts at row 1.
            If Trim(TboxCopyRow.Text) = "1" Then
                If alPastedArray.Count > 1 Then
                    iStartingRow = 1
                    iCompress1 = 1
                    alReDoArray.Add(alPastedArray(0))
                    alPass1Interest.Add("0.00")
                    If pfunIsSamRecordOkayForBonds(0, alPastedArray(0)) = True Then  '5/22/2008 was...just samRecord[0] to Bonds. and etc.
                        bFirstRowPastedOkay = True
                    End If
                End If
            End If
            For iCount = iStartingRow To alPastedArray.Count - 1
                ' Example: iCount 24 is the 25th row, so the bar moves to 25 and the cancel flag
                ' is checked; a cancel leaves the loop and skips the whole recap.
                If (iCount + 1) Mod 25 = 0 Then
                    qsubPBar(iCount + 1, 0, " ")
                    If bmCancelPBar = True Then
                        Exit For  'out of for.
                    End If
                End If
                ' Snapshot of the error counter, compared after a failed validation to tell error
                ' rows from rows that were simply skipped.
                Dim iAmErrorNow As Integer = iAmImportErrorCount
                'paste arrays records and display them, it s expected for us to go the rest of this routine.
                If pfunIsSamRecordOkayForBonds(iCount + iCompress1, alPastedArray(iCount)) = True Then
                    'we are only interested in the row and prin for now/
                    alReDoArray.Add(alPastedArray(iCount))
                    If bThisIsSecondPass = False Then
                        Try
                            ' On failure a "0.00" string is stored rather than nothing, so later
                            ' positions still line up; CDec reads it back as zero.
                            alPass1Interest.Add(CDec(samRecord(25)) - CDec(samRecord(24)))
                        Catch ex As Exception
                            alPass1Interest.Add("0.00")
                        End Try
                    Else
                        'ok now, YES, we save the original (first pass) and add this one to it, then overwrite it.
                        Try
                            ' Field 24 becomes the current field 25 minus the first-pass value,
                            ' and the packed record replaces the last almRecords entry. Example:
                            ' pass 1 has 1,000 - 400, stored as 600; pass 2 has field 25 = 1,300,
                            ' so field 24 = "700.00". Any failure leaves the record unchanged.
                            Dim decMC As Decimal = CDec(alPass1Interest.Item(alReDoArray.Count - 1))
                            decMC = CDec(samRecord(25)) - decMC
                            samRecord(24) = Format(decMC, "#,##0.00")
                            almRecords.Item(almRecords.Count - 1) = modPack()
                        Catch
                        End Try
                        'second pass .. we do have one more record now ..AND..the orig interest item to add to!
                    End If
                    Try
                        ' Field 30 is the row label, and the subitems follow list column order;
                        ' the category code is added as the last column below.
                        lvi = New ListViewItem(samRecord(30))
                        With lvi
                            .SubItems.Add(samRecord(16)) '(1)
                            .SubItems.Add(samRecord(8)) '(2)
                            .SubItems.Add(samRecord(24)) '(3)
                            .SubItems.Add(samRecord(25)) '(4)
                            .SubItems.Add(samRecord(26)) '(5)
                            .SubItems.Add(samRecord(2)) '(6)
                            .SubItems.Add(samRecord(29)) '(7)
                            .SubItems.Add(ShowAnyDate(samRecord(3))) '(8)
                            .SubItems.Add(ShowAnyDate(samRecord(22))) '(9)
                            .SubItems.Add(samRecord(1))
                        End With
                        ' Field 4 above field 5 gives D (category 1), both zero gives N (category
                        ' 3), and anything else, including equal non-zero values, gives P
                        ' (category 2).
                        Dim i3 As Integer = 3
                        Dim d1 As Double = samRecord(4)
                        Dim d2 As Double = samRecord(5)
                        If d1 = 0.0# And d2 = 0.0# Then
                            i3 = 3
                            sPDCode = "N"
                        ElseIf d1 > d2 Then
                            i3 = 1
                            sPDCode = "D"
                        Else
                            i3 = 2
                            sPDCode = "P"
                        End If

                        Try
                            ' Rows with an empty label or a label ending in "*" still count in
                            ' TempArray and Group(1..7) but are left out of the principal and rate
                            ' sums used for weighted rates. A non-numeric field 1 or 2 throws, and
                            ' the remaining sums for that row are skipped.
                            If samRecord(30) <> "" Then
                                If samRecord(30).Substring(Len(samRecord(30)) - 1, 1) <> "*" Then
                                    'we have added one more term to the principal amount to get...
                                    dTotPrin = dTotPrin + samRecord(2)
                                    dTotCoupon = dTotCoupon + (samRecord(2) * samRecord(1))
                                    Group(9) += samRecord(2)
                                    Group(10) += samRecord(2) * samRecord(1)
                                    Select Case sPDCode  'to fix some totals that need it on condition
                                        ' Each code keeps its own principal and
                                        ' principal-times-rate pair; for N the principal goes to
                                        ' dInvTotPrinR360 and the product to dInvTotPrinR365.
                                        Case "P"
                                            dTotPrinR365 = dTotPrinR365 + samRecord(2)
                                            dPreTotPrinR365 = dPreTotPrinR365 + (samRecord(2) * samRecord(1))
                                        Case "D"
                                            dTotPrinR360 = dTotPrinR360 + samRecord(2)
                                            dPreTotPrinR360 = dPreTotPrinR360 + (samRecord(2) * samRecord(1))
                                        Case "N"
                                            dInvTotPrinR360 = dInvTotPrinR360 + samRecord(2)
                                            dInvTotPrinR365 = dInvTotPrinR365 + (samRecord(2) * samRecord(1))
                                    End Select
                                End If
                            End If
                        Catch
                        End Try

                        lvi.SubItems.Add(sPDCode)
                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)

                        'Add one more term and display it and add one more to each column subitem
                        TempArray(i3, 0) = TempArray(i3, 0) + 1  'this is the count of procedures (just one)

                        Group(1) += 1.0#
                        ' List columns 2 to 7 are summed by category and into Group(2..7). A
                        ' non-numeric cell throws to the catch after the row is already in the
                        ' list view, so iRowCount is not incremented for it.
                        For x As Integer = 1 To 6
                            'each sub field goes in here
                            TempArray(i3, x) = TempArray(i3, x) + CDbl(lvi.SubItems(x + 1).Text)
                            Group(x + 1) += CDbl(lvi.SubItems(x + 1).Text)
                        Next
                        iRowCount = iRowCount + 1
                    Catch ex As Exception
                        ex.ToString()
                        'exception comes here
                    End Try
                    'end try catch

                Else
                    ' More than 99 error rows stops the import, and the recap block below is then
                    ' skipped.
                    If iAmErrorNow < iAmImportErrorCount Then
                        iWeAlsoHaveErrorRows = True
                        If iAmImportErrorCount > 99 Then
                            qsubImportErrorCountExceeded(99) '5/6/10 orig. 1 now 99
                            sRTB2 = sRTB2 & cmRed & cmBold & "ERROR COUNT EXCEEDED" & smFeed
                            sRTB2 = sRTB2 & "Please fix problem and import again." & smFeed
                            Exit For
                        End If
                    End If
                End If
                ' Both the import cap and the demo cap count only rows that reached iRowCount. The
                ' limit message appears only when more rows were pasted than the cap allows.
                If iRowCount >= imMaxImport Then
                    If alPastedArray.Count > imMaxImport Then
                        sRTB2 = sRTB2 & cmRed & "Maximum import count of " & CStr(imMaxImport) & " records has been reached." & smFeed
                        iWeAlsoHaveErrorRows = True
                    End If
                    Exit For  '(out of for)
                ElseIf bShortFile AndAlso iRowCount >= ibShortCount Then
                    If alPastedArray.Count > ibShortCount Then
                        sRTB2 = sRTB2 & cmRed & "Demo maximum count of " & CStr(ibShortCount) & " records has been reached." & smFeed
                        iWeAlsoHaveErrorRows = True
                    End If
                    Exit For
                End If

            Next iCount

            Dim idum As Integer = 0
            'and now write out vertical and horiztonl recaps, first horizontal.
            'after this point, ListView1.Items has All the added items, but not the total list-vertical.
            If Not bmCancelPBar Then
                ' The error count is reported and then zeroed here, so the checks further down see
                ' zero.
                If iAmImportErrorCount <= 99 Then
                    If iAmImportErrorCount > 0 Then
                        sRTB2 = sRTB2 & smFeed
                        sRTB2 = sRTB2 & cmRed & "Error rows count: " & CStr(iAmImportErrorCount) & smFeed
                        iAmImportErrorCount = 0
                        sRTB2 = sRTB2 & smFeed
                    End If
                    sRTB2 = sRTB2 & "Recap:" & smFeed
                    ' Categories 1 and 2 take their code from the second and first character of
                    ' sPD; 0 and 3 use N. Which weighting branch runs therefore depends on sPD.
                    For iCount = 0 To 3
                        Dim sLabel As String = "None"
                        Dim sNumber As String
                        sPDCode = "N"
                        Select Case iCount
                            Case 1
                                sLabel = sIncome
                                sPDCode = sPD.Substring(1, 1)
                            Case 2
                                sLabel = sExpense
                                sPDCode = sPD.Substring(0, 1)
                            Case 3
                                sPDCode = "N"
                        End Select

                        ' Empty categories produce no row; category 0 is never filled by the loop,
                        ' so it never appears.
                        If TempArray(iCount, 0) > 0.0# Then
                            sNumber = "Count: " & CStr(TempArray(iCount, 0))
                            lvi = New ListViewItem(sLabel)
                            If iCount = 1 Or iCount = 2 Then lvi.BackColor = ModColorST2
                            sIncomeYieldWeight = ""
                            sIncomeWeight = ""
                            Select Case sPDCode
                                Case "P"
                                    If dTotPrinR365 > 0.0# Then
                                        'weight group/type total by principal first (like a bond yield)
                                        'And, yes, you can get an incorrect calculation depending on the balance of investments. ok!
                                        Try
                                            ' The weighted rate is the sum of principal times rate
                                            ' over the sum of principal. Example: 1,000 at 5 and
                                            ' 3,000 at 7 give (5,000 + 21,000) / 4,000 =
                                            ' "6.50000". A division failure leaves both cells
                                            ' blank.
                                            sIncomeYieldWeight = Format(dPreTotPrinR365 / dTotPrinR365, "#0.00000")
                                            sIncomeWeight = "$Weighted:"
                                        Catch
                                        End Try
                                    End If
                                Case "D"
                                    If dPreTotPrinR360 > 0.0# Then
                                        'weight group/type total by principal first (like a bond yield)
                                        'And, yes, you can get an incorrect calculation depending on the balance of investments. ok!
                                        Try
                                            sIncomeYieldWeight = Format(dPreTotPrinR360 / dTotPrinR360, "#0.00000")
                                            sIncomeWeight = "$Weighted:"
                                        Catch
                                        End Try
                                    End If
                                Case "N"
                                    If dInvTotPrinR365 > 0.0# Then
                                        'weight group/type total by principal first (like a bond yield)
                                        'And, yes, you can get an incorrect calculation depending on the balance of investments. ok!
                                        Try
                                            sIncomeYieldWeight = Format(dInvTotPrinR365 / dInvTotPrinR360, "#0.00000")
                                            sIncomeWeight = "$Weighted:"
                                        Catch
                                        End Try
                                    End If
                            End Select
                            ' The recap row keeps the list's column layout: count text, the six
                            ' sums, a blank, the weight label and value, and the code.
                            With lvi
                                .SubItems.Add(sNumber)
                                .SubItems.Add(Format(TempArray(iCount, 1), "#,##0.00"))
                                .SubItems.Add(Format(TempArray(iCount, 2), "#,##0.00"))
                                .SubItems.Add(Format(TempArray(iCount, 3), "#,##0.00"))
                                .SubItems.Add(Format(TempArray(iCount, 4), "#,##0.00"))
                                .SubItems.Add(Format(TempArray(iCount, 5), "#,##0.00"))
                                .SubItems.Add(Format(TempArray(iCount, 6), "#,##0.00"))
                                .SubItems.Add(" ")
                                .SubItems.Add(sIncomeWeight)
                                .SubItems.Add(sIncomeYieldWeight)
                                .SubItems.Add(sPDCode)
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                            ' The same row is serialized into sScheduleTotalLines, rows separated
                            ' by smdot and cells by cmChar.
                            If sScheduleTotalLines <> "" Then sScheduleTotalLines = sScheduleTotalLines & smdot
                            sScheduleTotalLines = sScheduleTotalLines & lvi.SubItems(0).Text
                            iAmScheduleTotalLines += 1
                            For idum = 1 To lvi.SubItems.Count - 1
                                sScheduleTotalLines = sScheduleTotalLines & cmChar & lvi.SubItems(idum).Text
                            Next
                            If iCount = 1 Or iCount = 2 Then
                                ' Subitem 3 is the category sum of list column 3, the column
                                ' headed with the calc-through period.
                                sRTB2 = sRTB2 & sLabel & " Total recognition for " & ListView1.Columns(3).Text & ": " & lvi.SubItems(3).Text & smFeed
                            Else
                                sRTB2 = sRTB2 & sLabel & smFeed
                            End If
                            sRTB2 = sRTB2 & lvi.SubItems(1).Text & smFeed    'the count row -> "Count: x"
                            ' Subitem 6 is the category sum of list column 6, which holds field 2.
                            sRTB2 = sRTB2 & sPrincipal & ": " & lvi.SubItems(6).Text & smFeed
                            sRTB2 = sRTB2 & "-------------------" & smFeed
                        End If
                    Next

                    'ok .. this is to add the group totals but only if at least one item by group was added

                    If TempArray(0, 0) + TempArray(1, 0) + TempArray(2, 0) + TempArray(3, 0) > 0.0# Then
                        'then at least one of the groups must of had at least one item.
                        Try
                            ' The Portfolio row adds up all four category rows and uses the
                            ' overall weighted rate; "T" marks it as the total row.
                            Dim sLabel As String = "Portfolio"
                            sIncomeWeight = "$Weighted:"
                            Try
                                'weight group/type total by (CR) principal first (like a bond yield).
                                'And, yes, obviously you can get an incorrect calculation depending on the balance of investments. ok!
                                If dTotPrin > 0.0# Then
                                    sIncomeYieldWeight = Format(dTotCoupon / dTotPrin, "#0.00000")
                                Else
                                    sIncomeWeight = ""
                                    sIncomeYieldWeight = ""
                                End If
                            Catch
                                sIncomeWeight = ""
                                sIncomeYieldWeight = ""
                            End Try
                            Dim sNumber As String = "Count: " & CStr(TempArray(0, 0) + TempArray(1, 0) + TempArray(2, 0) + TempArray(3, 0))
                            lvi = New ListViewItem(sLabel)
                            With lvi
                                .SubItems.Add(sNumber)
                                .SubItems.Add(Format(TempArray(0, 1) + TempArray(1, 1) + TempArray(2, 1) + TempArray(3, 1), "#,##0.00"))
                                .SubItems.Add(Format(TempArray(0, 2) + TempArray(1, 2) + TempArray(2, 2) + TempArray(3, 2), "#,##0.00"))
                                .SubItems.Add(Format(TempArray(0, 3) + TempArray(1, 3) + TempArray(2, 3) + TempArray(3, 3), "#,##0.00"))
                                .SubItems.Add(Format(TempArray(0, 4) + TempArray(1, 4) + TempArray(2, 4) + TempArray(3, 4), "#,##0.00"))
                                .SubItems.Add(Format(TempArray(0, 5) + TempArray(1, 5) + TempArray(2, 5) + TempArray(3, 5), "#,##0.00"))
                                .SubItems.Add(Format(TempArray(0, 6) + TempArray(1, 6) + TempArray(2, 6) + TempArray(3, 6), "#,##0.00"))
                                .SubItems.Add(" ")
                                .SubItems.Add(sIncomeWeight)
                                .SubItems.Add(sIncomeYieldWeight)
                                .SubItems.Add("T")
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                            If sScheduleTotalLines <> "" Then sScheduleTotalLines = sScheduleTotalLines & smdot
                            sScheduleTotalLines = sScheduleTotalLines & lvi.SubItems(0).Text
                            iAmScheduleTotalLines += 1
                            For idum = 1 To lvi.SubItems.Count - 1
                                sScheduleTotalLines = sScheduleTotalLines & cmChar & lvi.SubItems(idum).Text
                            Next
                        Catch
                        End Try
                    End If

                    ' dw sums the principal column over all categories, including "*" rows, while
                    ' the weighted rate below uses only dTotPrin and dTotCoupon.
                    If iRowCount > 0 Then
                        Dim dw As Double

                        For iCount = 0 To 3
                            dw = dw + TempArray(iCount, 5)
                        Next
                        sRTB2 = sRTB2 & "Total OK Count: " & CStr(iRowCount) & smFeed
                        sRTB2 = sRTB2 & sPrincipal & ": " & Format(dw, "#,##0.00") & smFeed
                        If dTotPrin > 0.0# Then
                            Try
                                sRTB2 = sRTB2 & "$Weighted Rate: " & Format(dTotCoupon / dTotPrin, "#0.00000") & smFeed
                                sRTB2 = sRTB2 & "Matured records are not included in any $Weighted rate calculations." & smFeed
                            Catch
                            End Try
                        End If
                        If iSecondPeriodMonths > 1 Then
                            sRTB2 = sRTB2 & "Accumulated and Balances are ""as of"" ending month." & smFeed
                        End If
                        sRTB2 = sRTB2 & "Double click any row record to view its entire schedule." & smFeed

                        ' The error count was zeroed above, so this note appears when any error or
                        ' cap message was produced.
                        If iWeAlsoHaveErrorRows = True And iAmImportErrorCount = 0 Then
                            sRTB2 = sRTB2 & cmRed & "Please note above error(s)." & smFeed
                        End If

                        ' UseItemStyleForSubItems must be False, or the error color set on the
                        ' first cell would not be used.
                        If iWeAlsoHaveErrorRows Then
                            'write to blank lvi item with RED reminder.
                            lvi = New ListViewItem("Error(s)")
                            For iCount = 1 To ListView1.Columns.Count - 1
                                lvi.SubItems.Add(" ")
                            Next
                            lvi.UseItemStyleForSubItems = False
                            lvi.SubItems(0).BackColor = FColors.LblError.BackColor
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                        End If
                        Label1.Visible = True
                        Label1.BringToFront()
                        Label1.Refresh()
                    Else
                        sRTB2 = sRTB2 & "No records detected." & smFeed
                    End If
                    ' The counter was zeroed when reported above, so this line only shows in a run
                    ' that adds no error rows, such as one with no accepted rows.
                    If iAmImportErrorCount > 0 Then sRTB2 = sRTB2 & cmRed & "Error rows count: " & CStr(iAmImportErrorCount) & smFeed
                    ' The two menu items are enabled only when the recap was built, not on cancel
                    ' or on more than 99 errors.
                    mMenuF2.Enabled = True
                    mMenuF3.Enabled = True
                End If
            Else
                sRTB2 = sRTB2 & "Process was canceled." & smFeed
            End If
        Else
            sRTB2 = sRTB2 & "No records were pasted." & smFeed
        End If

        ' RTB2 is written on every path, including the cancel, no-rows and error-limit paths.
        ModInvokeDelegates.ModInvokeCreateRichTextBox(RTB2, True, sRTB2)
        'and restore!
        sCalcDate = sOriginalCalcDate
        ' Passing count + 1 moves the bar past its maximum as the final step.
        qsubPBar(alPastedArray.Count + 1, 0, " ")
        ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)
        ListView1.Refresh()
    End Sub
    ''' <summary>
    ''' Empty; nothing in this method fills the list for loans.
    ''' </summary>
    Private Sub psubFillListViewForLoans()
        'No LOAN SECTION
    End Sub
End Class
