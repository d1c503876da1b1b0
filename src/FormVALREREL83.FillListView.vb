' Builds the daily schedule grid in ListView1 from the day strings returned by
' pfunModVALREREL84CalculateDailyInterestSchedule. Each day string has its fields reordered into
' columns B to H, and paydown, rate and renewal event rows are inserted ahead of it. Period and
' annual totals come from psubQuarterlyTotals, and a totals row follows the last day. Shared form
' state carries the data: samRecord slots are rewritten at entry and read throughout, and
' bIWasCalledByReports switches between the screen layout and a report layout that ends in recap
' blocks. Fields such as alGraph, scol1, scol5 to scol7 and sPriorDate are reset here or left
' holding the last row's values. All rows are added between a begin-update and an end-update call,
' under a wait cursor.
Option Strict Off
Option Explicit On
Imports System.Drawing.Printing

Imports Microsoft.VisualBasic.ControlChars 'for constants such as vbcrlf
Imports VB = Microsoft.VisualBasic 'SO I DONT HAVE TO REMOVE THE VB. PREFIXES
Partial Public Class FormVALREREL83
    Inherits MasterForm
    ''' <summary>
    ''' Fills ListView1 with the rows from pfunModVALREREL84CalculateDailyInterestSchedule. The output is
    ''' a column legend, begin balances, each schedule row with its rate, paydown and renewal
    ''' events, period totals, a totals row and, for reports, the recaps. The method reads samRecord
    ''' throughout and rewrites several of its slots first.
    ''' </summary>
    Private Sub psubFillListView()


        ' Holds column F of the last day row that got as far as the column conversion, taken from
        ' the reordered sArray(5). The closing "plus H, Face Value" rows appear only when this
        ' value is positive.
        Dim dTotColH As Double = 0
        'look at the record to determine what the ending date should read
        If bIWasCalledByReports = False Then
            ' On the screen path, slots 48 to 52 are rebuilt from the record's own fields. Slot 49
            ' copies slot 1, and slots 51 and 52 both copy slot 22, so the "Mature" date in the
            ' heading sentence is the slot 22 date.
            samRecord(48) = ""    'used to be the maturity date, which got changed when we had to transfer costs
            samRecord(49) = samRecord(1) 'SHOULD BE ACQ:=BEGIN
            samRecord(50) = ""    'not used
            samRecord(51) = samRecord(22)   'SHOULD BE THE MATURITY DATE
            samRecord(52) = samRecord(22)
        Else

            Dim w1$ = samRecord(22) & "   " & samRecord(52) & samRecord(51)
            ' On the report path the copy runs the other way: slot 22 takes slot 52. In both paths
            ' slots 22 and 52 therefore hold the same text, which is why the heading sentence and
            ' the closing date range agree.
            samRecord(22) = samRecord(52)

        End If
        ' The cursor is set back to Default in the last statement of the method.
        Cursor = Cursors.WaitCursor
        ' Paired with ModInvokeListViewEndUpdate after the row output. Every row added in between
        ' is painted once when the update ends, not one row at a time.
        ModInvokeListViewBeginUpdate(ListView1)
        ' Paired with qsubDoing(False, "") near the end, which clears the "Calculating" indicator.
        qsubDoing(True, "Calculating")

        ' Column headers must be set before any row is added. The report recap later reads
        ' ListView1.Columns(1).Text for a row label and for the "B=C-D" test that picks premium or
        ' discount.
        psubSetLV1ColumnNames()
        'first get the headings from the new schedule function
        Dim iLoop As Integer = 0
        ' alGraph starts each fill as a new empty list. The per-row error handler below replaces
        ' it with another empty list when a row fails.
        alGraph = New ArrayList

        Dim sStartDate As String 'determine this
        If bIWasCalledByReports = False Then

        Else

        End If
        sStartDate = "(" & Format(dPrincipal + dexpense - dincome, "#,##0.00") & ")"
        sStartDate = " "
        Dim lvwItem As New ListViewItem("")

        ' dTotalDaily, dTotalInterest, dTotalPayDown, dTotalColE and dTotalColF sum the day rows'
        ' columns B, C, D, E and F. dTotalAcceleratedAmort and dTotalDiscount grow only from
        ' PAYDOWN events.
        Dim dTotalAcceleratedAmort As Double = 0, _
        dTotalDiscount As Double = 0, dTotalDaily As Double = 0, _
        dTotalInterest As Double = 0, dTotalPayDown As Double = 0,
        dTotalColE As Double = 0, dTotalColF As Double = 0


        '-----------------------------

        Dim bCancel As Boolean = False

        Dim sMemoLine As String = ""
        Dim sInterestRate As String = ""
        ' The rate text comes from slot 31, trimmed, and is passed to the schedule function as its
        ' third argument.
        sInterestRate = Trim(samRecord(31))

        Dim sValue As Decimal

        '------------non constant variables

        Dim dTotColB1 As Decimal, _
        dTotColC1 As Decimal, dTotColD1 As Decimal, dTotColE1 As Decimal, dTotColF1 As Decimal, _
         dTotColB2 As Decimal, dTotColC2 As Decimal, dTotColD2 As Decimal, dTotColE2 As Decimal, dTotColF2 As Decimal, _
        dTotColB3 As Decimal, dTotColC3 As Decimal, dTotColD3 As Decimal


        ' Set to True on every fill, before any totals are produced.
        bShowAnnualTotals = True
        ' Clears the module's cost-basis error text so that a message from an earlier fill does
        ' not carry into this one.
        ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage = ""
        Dim sScheduleError As String = ""

        alVALREREL84DailyPayments = New ArrayList
        ' Returns one delimited string per schedule day, replacing the empty list made just above.
        ' An empty result sends control to the error branch at the end, where no rows are written.
        alVALREREL84DailyPayments = pfunModVALREREL84CalculateDailyInterestSchedule(bCancel, "", sInterestRate)

        ' sPriorDate starts at the record's begin date in slot 3.
        sPriorDate = samRecord(3)
        ' The flag is cleared after the schedule is built. Only calls made from here on can raise
        ' it before the report code tests it for the "through ..." wording.
        bIShowedScheduleTerminationMessage = False

        '6/2007 AN 3RD PARTY NEEDS THIS DATE, BUT IT IS STORED IN THE LISTVIEW, BUT NEVER GOES PAST THE FORM LAYER
        Dim sMaxDate As String = ""


        ' Rows are written only when no schedule error text is present and at least one day string
        ' came back. Otherwise the Else branch shows a message box.
        If Trim(sScheduleError) = "" And alVALREREL84DailyPayments.Count > 0 Then

            Dim dDayCount As Double = 0, sDate As String = ""

            Dim sArray As String() = Nothing, xDecimal As Decimal = 0, sSentence As String = ""
            ' The heading sentence uses slots 3 and 52. Reports put the record ID from slot 30 in
            ' the first row and the sentence in a second row. The screen puts the sentence
            ' directly into the legend row.
            sSentence = "Begin: " & ShowAnyDate(samRecord(3)) & "   Mature: " & ShowAnyDate(samRecord(52))
            If bIWasCalledByReports = True Then
                lvwItem = New ListViewItem("ID: " & samRecord(30))
            Else
                lvwItem = New ListViewItem(sSentence)
            End If

            ' The legend states how each column is formed: B carries the prior row's F, C is H
            ' over the day count in slot 57, D is B times the rate, E is C-D and F is B-E. The
            ' field reorder inside the loop makes each day row match this layout.
            With lvwItem
                .SubItems.Add("B = Prior F")
                ' The day-count text in slot 57 is shown exactly as stored.
                .SubItems.Add("C = H/" & samRecord(57) & " Days")
                .SubItems.Add("D = B*Rate")
                .SubItems.Add("E = C-D")
                .SubItems.Add("F = B-E")
                .SubItems.Add("G = Prior G-D")
                .SubItems.Add("H = Prior H-C")
            End With
            ModInvokeListViewAddItem(ListView1, lvwItem)

            'second line   -- this only appears when there is a print PDF is called for from the daily schedule page
            If bIWasCalledByReports = True Then
                ' This report-only row holds the heading sentence plus seven empty subitems, so it
                ' has the same eight cells as every other row.
                lvwItem = New ListViewItem(sSentence)
                With lvwItem
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                End With
                ModInvokeListViewAddItem(ListView1, lvwItem)
            End If

            ' Begin Balances seeds the columns the day rows run from. D shows the rate from slot
            ' 34, F shows slot 27 (the same value seeds the running balance below), G shows the
            ' formatted deferral and H shows slot 2.
            lvwItem = New ListViewItem("Begin Balances")
            With lvwItem
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("@ " & samRecord(34) & "%")
                .SubItems.Add("")
                .SubItems.Add(samRecord(27))
                .SubItems.Add(Format(ddeferral, "#,##0.00"))
                .SubItems.Add(samRecord(2))
            End With
            ModInvokeListViewAddItem(ListView1, lvwItem)

            Dim sPriorYear As String = ""
            ' The running balance starts from slot 27, which must hold a number because this
            ' conversion is not inside any handler. Each day row's column B becomes the value this
            ' variable held before that row.
            Dim smyFields_lastcolumn As Double = CType(samRecord(27), Double)  'to get running
            ' scol1 starts at the opening balance and later takes a row's column B each time
            ' psubQuarterlyTotals reports a completed period.
            scol1 = samRecord(27)
            For iLoop = 0 To alVALREREL84DailyPayments.Count - 1
                Try
                    ' Each day string is split on moddata.cmChar. Element 0 is the date and
                    ' elements 1 to 7 are amounts. Element 14 optionally carries events and
                    ' element 16 optionally carries a rate change.
                    sArray = Split(alVALREREL84DailyPayments.Item(iLoop), moddata.cmChar, -1, CompareMethod.Text)
                    sDate = sArray(0)
                    sMaxDate = sArray(0)
                    '-------------
                    '2 versions of a schedule no ytd/percent column
                    If samRecord(6) = "P" Then
                        ' For records whose slot 6 is "P", field 3 has its sign flipped and is
                        ' reformatted, so "25" becomes "-25.00". A non-numeric field 3 throws
                        ' here, and the row falls to the outer handler.
                        Dim Y As Double = sArray(3)
                        sArray(3) = Format(Y * -1, "#,##0.00")
                    End If

                    'keeping an orignal of interest and open
                    Dim orbal As String, origbal As String, origbal2This As String

                    ' The reorder builds display columns from the raw fields. B becomes the prior
                    ' running balance, C is raw 1, D is raw 3, E is raw 4, F is raw 7, G is raw 6
                    ' and H is raw 5. Raw field 2 is not shown. Example: an opening balance of
                    ' 1000 with raw 7 equal to 990 gives B=1,000.00 and F=990 on the first row,
                    ' and B=990.00 on the second.
                    orbal = Format(smyFields_lastcolumn, "#,##0.00")
                    smyFields_lastcolumn = CType(sArray(7), Double)  'reset the running total, beginning balance
                    origbal = sArray(1)
                    origbal2This = sArray(3)

                    Dim PPAY As String = sArray(4)
                    Dim TINT As String = sArray(7)
                    Dim DEFPAY As String = sArray(6)
                    Dim ENDBAL As String = sArray(5)

                    sArray(1) = orbal
                    sArray(2) = origbal
                    sArray(3) = origbal2This
                    sArray(4) = PPAY
                    sArray(5) = TINT
                    sArray(6) = DEFPAY
                    sArray(7) = ENDBAL

                    ' Only the final index sets bIsLast. That row triggers the closing
                    ' psubQuarterlyTotals call and the totals row.
                    Dim bIsLast As Boolean = False
                    If iLoop = alVALREREL84DailyPayments.Count - 1 Then
                        bIsLast = True
                    End If

                    If sPriorYear <> "" Then
                        ' The two characters at offset 3 of each date are compared as strings with
                        ' those of the previous row. In the 09/20/00 layout noted below these are
                        ' the middle two digits. A drop, such as "30" followed by "01", marks a
                        ' period boundary. The first row has no prior value, so it never triggers
                        ' this.
                        If sArray(0).Substring(3, 2) < sPriorYear Then
                            '09/20/00.Substring(3,2)
                            Try
                                ' The check runs before the current row is added to the
                                ' accumulators, so the totals passed in cover only the rows before
                                ' the boundary. False tells the call that this is not the final
                                ' row. A True result closes the period: the period sums are zeroed
                                ' and scol1 takes this row's column B.
                                If psubQuarterlyTotals(sArray(0),
                                    bShowQuarterlyTotals, ListView1, False,
                                    iEndingFiscalMonth, sArray(0), dTotColB1, dTotColC1, dTotColD1, dTotColE1, dTotColF1,
                                        dTotColB2, dTotColC2, dTotColD2, dTotColE2, dTotColF2) = True Then

                                    scol1 = sArray(1)
                                    dTotColB1 = 0
                                    dTotColC1 = 0
                                    dTotColD1 = 0
                                    dTotColE1 = 0
                                    dTotColF1 = 0


                                End If

                                ' The annual sums are zeroed only when bAnnualTotalsWentToZero is
                                ' set once the totals call has returned. Otherwise they keep
                                ' running across the boundary.
                                If bAnnualTotalsWentToZero = True Then

                                    dTotColB2 = 0
                                    dTotColC2 = 0
                                    dTotColD2 = 0
                                    dTotColE2 = 0
                                    dTotColF2 = 0
                                End If
                            Catch
                            End Try


                        End If
                    End If
                    ' The current row's pair is stored after the check, so the next row is
                    ' compared against this one.
                    sPriorYear = sArray(0).Substring(3, 2)
                    Try
                        ' dDayCount counts only rows that reach this point. A row that throws
                        ' earlier in the Try is left out of the "Totals: Days" figure.
                        dDayCount += 1
                    Catch
                    End Try


                    ' A rate-change band exists only when the split produced more than 16
                    ' elements. Its backslash parts are a caption, two rate values and an
                    ' effective date.
                    If UBound(sArray) > 15 Then
                        Try
                            If sArray(16) <> "" Then
                                Dim sStr() As String = Split(sArray(16), "\", -1, CompareMethod.Text)
                                If Trim(sStr(0)) <> "" Then
                                    lvwItem = New ListViewItem(sStr(0))
                                    lvwItem.UseItemStyleForSubItems = False
                                    With lvwItem
                                        .SubItems(0).BackColor = FColors.LblControl.BackColor
                                        .SubItems.Add("New Rates:")
                                        .SubItems(1).BackColor = FColors.LblControl.BackColor
                                        .SubItems.Add(sStr(1) & "%")
                                        .SubItems(2).BackColor = FColors.LblControl.BackColor
                                        ' The same two-character test as the period check is
                                        ' applied to the effective date in part 3. Any value other
                                        ' than "01" adds "Interest is pro-rated" in column D. Any
                                        ' failure in building this band row is caught, and the
                                        ' band row is dropped.
                                        If sStr(3).Substring(3, 2) <> "01" Then

                                            .SubItems.Add("Interest is pro-rated")
                                            .SubItems(3).BackColor = FColors.LblControl.BackColor
                                        Else
                                            .SubItems.Add("")
                                        End If

                                        .SubItems.Add(sStr(2) & "%")
                                        .SubItems(4).BackColor = FColors.LblControl.BackColor
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                    End With
                                    ModInvokeListViewAddItem(ListView1, lvwItem)
                                End If
                            End If
                        Catch
                        End Try
                    End If

                    'payment will have a count of 14 vs 9
                    If UBound(sArray) > 13 Then
                        ' Field 14 may hold several events separated by smsquare. Each event is a
                        ' backslash list whose first part names its type.
                        If Trim(sArray(14)) <> "" Then
                            Dim sSemi() As String = Split(sArray(14), smsquare, -1, CompareMethod.Text)
                            Dim ix As Integer = 0
                            For ix = 0 To UBound(sSemi)
                                Try
                                    Dim sJustHold() As String = Split(sSemi(ix), "\", -1, CompareMethod.Text)
                                    ' The type is upper-cased before the comparisons below, so
                                    ' "paydown" and "PAYDOWN" are treated alike.
                                    Dim sEventType As String = VB.UCase(sJustHold(0))
                                    ' The parts shift left by one so that index 0 is the first
                                    ' data field. The last element keeps a duplicate of its
                                    ' neighbour. Example: "RATE\a\b" becomes type RATE with parts
                                    ' a, b, b.
                                    For kX As Integer = 0 To UBound(sJustHold) - 1
                                        sJustHold(kX) = sJustHold(kX + 1)
                                    Next

                                    If sEventType = "PAYDOWN" Then
                                        'adds par reductions to proceeds received:
                                        'added index field for re-ordering listing
                                        If Trim(sJustHold(7)) <> "" Then
                                            ' A PAYDOWN with a non-blank part 7 is first preceded
                                            ' by an "Inner month balances" row. That row shows the
                                            ' as-of text from part 6 and balances from parts 7, 8
                                            ' and 10 in columns F, G and H, all shaded with the
                                            ' label colour.
                                            lvwItem = New ListViewItem("Inner month balances")
                                            lvwItem.UseItemStyleForSubItems = True
                                            With lvwItem
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("as of: " & sJustHold(6))
                                                .SubItems.Add("")
                                                .SubItems.Add(sJustHold(7))
                                                .SubItems.Add(sJustHold(8))
                                                .SubItems.Add(sJustHold(10))
                                                For k As Integer = 0 To 7
                                                    .SubItems(k).BackColor = FColors.LblControl.BackColor
                                                Next
                                            End With
                                            ModInvokeListViewAddItem(ListView1, lvwItem)
                                        End If

                                        ' The paydown row is labelled with part 1 and part 0, and
                                        ' fills B through H from parts 9, 6, 4, 7, 5, 2 and 3.
                                        lvwItem = New ListViewItem(sJustHold(1) & " " & sJustHold(0))
                                        lvwItem.UseItemStyleForSubItems = True

                                        With lvwItem
                                            .SubItems.Add(sJustHold(9))
                                            .SubItems.Add(sJustHold(6))
                                            ' Part 4 must convert to Double. A blank or
                                            ' non-numeric part throws, the handler for this event
                                            ' catches it, and the event row is not added.
                                            If CType(sJustHold(4), Double) <> 0 Then
                                                .SubItems.Add("Accelerated Recognition:" & sJustHold(4))

                                            Else
                                                .SubItems.Add("")
                                            End If

                                            .SubItems.Add(sJustHold(7))
                                            .SubItems.Add(sJustHold(5))
                                            .SubItems.Add("Reduce FV:" & sJustHold(2))
                                            .SubItems.Add(sJustHold(3))
                                            For x As Integer = 0 To 7
                                                .SubItems(x).BackColor = FColors.LblControl.BackColor
                                            Next

                                        End With
                                        ModInvokeListViewAddItem(ListView1, lvwItem)

                                        Try
                                            ' Accelerated recognition (part 4) and discount (part
                                            ' 5) are summed across all paydowns. A non-zero
                                            ' accelerated total later produces the "Due to Par
                                            ' reductions" recap rows.
                                            dTotalAcceleratedAmort += CType(sJustHold(4), Double)
                                            dTotalDiscount += CType(sJustHold(5), Double)
                                        Catch
                                        End Try
                                    End If

                                    '8.5--------------------------------
                                    If sEventType = "RATE" Then
                                        ' A RATE event is shown only when part 0 is non-blank. The
                                        ' row shows two new rates (parts 1 and 2) in columns C and
                                        ' E and values from parts 4, 6 and 5 in F, G and H.
                                        If Trim(sJustHold(0)) <> "" Then

                                            lvwItem = New ListViewItem(sJustHold(0))
                                            lvwItem.UseItemStyleForSubItems = True


                                            With lvwItem

                                                ' Part 3's middle pair decides the pro-rating note,
                                                ' using the same "01" test as the rate band.
                                                If sJustHold(3).Substring(3, 2) <> "01" Then

                                                    .SubItems.Add("Interest is pro-rated")
                                                Else
                                                    .SubItems.Add("")
                                                End If
                                                .SubItems.Add(sJustHold(1) & "%")
                                                .SubItems.Add("New rates in C,E")
                                                .SubItems.Add(sJustHold(2) & "%")
                                                .SubItems.Add(sJustHold(4))
                                                .SubItems.Add(sJustHold(6))
                                                .SubItems.Add(sJustHold(5))
                                                For x As Integer = 0 To 7
                                                    .SubItems(x).BackColor = FColors.LblControl.BackColor
                                                Next

                                            End With
                                            ModInvokeListViewAddItem(ListView1, lvwItem)

                                        End If
                                    End If

                                    ' A RENEWAL with a non-blank part 9 adds two rows before the
                                    ' renewal row itself. The first is "New Amounts", with part 13
                                    ' in B, part 9 in G and part 14 in H. The second is an
                                    ' explanatory caption row.
                                    If sEventType = "RENEWAL" Then

                                        If sJustHold(9) <> "" Then
                                            lvwItem = New ListViewItem("Inner month balances")
                                            lvwItem.UseItemStyleForSubItems = True
                                            lvwItem = New ListViewItem("New Amounts")
                                            lvwItem.UseItemStyleForSubItems = False

                                            With lvwItem
                                                .SubItems.Add(sJustHold(13))
                                                .SubItems.Add("")
                                                ' The day row's column B is replaced by the renewed
                                                ' amount from part 13. Because this happens before
                                                ' the numeric cleanup and the totals, the renewed
                                                ' amount also flows into dTotalDaily.
                                                sArray(1) = sJustHold(13)
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add(sJustHold(9))
                                                If Trim(sJustHold(14)) <> "" Then

                                                End If
                                                .SubItems.Add(sJustHold(14))

                                                For x As Integer = 0 To 7
                                                    .SubItems(x).BackColor = FColors.LblControl.BackColor
                                                Next

                                            End With
                                            ModInvokeListViewAddItem(ListView1, lvwItem)

                                            ' A caption-only row with seven blank cells, kept to
                                            ' the full eight-cell width so the shading covers the
                                            ' whole row.
                                            lvwItem = New ListViewItem("Proceeds reduced by prior deferral balance")
                                            lvwItem.UseItemStyleForSubItems = False
                                            'add pushup
                                            'this is to make the column line up to disc-premium
                                            With lvwItem
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("")

                                                For x As Integer = 0 To 7
                                                    .SubItems(x).BackColor = FColors.LblControl.BackColor
                                                Next
                                            End With
                                            ModInvokeListViewAddItem(ListView1, lvwItem)

                                        End If
                                        'THE NEW  LINE is offset and the propose amount is realigned
                                        lvwItem = New ListViewItem(sJustHold(1) & " " & sJustHold(0))
                                        lvwItem.UseItemStyleForSubItems = False
                                        With lvwItem
                                            ' With part 3 blank, parts 11 and 7 are cleared and
                                            ' column B is left alone. Otherwise part 11 overrides
                                            ' the day row's column B, which takes precedence over
                                            ' the part 13 value set above.
                                            If Trim(sJustHold(3)) = "" Then
                                                sJustHold(11) = ""
                                                sJustHold(7) = ""

                                            Else
                                                sArray(1) = sJustHold(11)
                                            End If
                                            .SubItems.Add(sJustHold(11))
                                            .SubItems.Add(sJustHold(6))
                                            .SubItems.Add(sJustHold(3))
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add(sJustHold(7))
                                            .SubItems.Add("")
                                            For x As Integer = 0 To 7
                                                .SubItems(x).BackColor = FColors.LblControl.BackColor
                                            Next

                                        End With
                                        ModInvokeListViewAddItem(ListView1, lvwItem)
                                    End If
                                Catch
                                End Try
                            Next
                        End If
                    End If

                    Try
                        ' The last parsed row's column F is kept for the closing "plus H" rows.
                        ' Failure here is ignored, and the previous value is kept.
                        dTotColH = CType(sArray(5), Double)
                    Catch
                    End Try

                    sDate = sArray(0)

                    Dim X2 As Integer = 0
                    For X2 = 1 To 4
                        ' Columns B to E are forced to numeric text. A blank or non-decimal entry
                        ' becomes "0", so the conversions below cannot fail on these four columns.
                        ' For example, "" or "n/a" in column D is both shown and summed as 0.
                        If Trim(sArray(X2)) = "" Then
                            sArray(X2) = "0"

                        Else
                            Try
                                sValue = CDec(sArray(X2))
                            Catch ex As Exception
                                sArray(X2) = "0"
                            End Try
                        End If

                    Next

                    ' The …1 sums are period totals, cleared each time psubQuarterlyTotals reports
                    ' a closed period. The …2 sums are annual totals, cleared only on
                    ' bAnnualTotalsWentToZero. Example: C values 10, 12 and 11 give 33 in both
                    ' sums unless a boundary falls between them.
                    dTotColC1 += CType(sArray(2), Decimal)
                    dTotColD1 += CType(sArray(3), Decimal)
                    dTotColE1 += CType(sArray(4), Decimal)
                    dTotColC2 += CType(sArray(2), Decimal)
                    dTotColD2 += CType(sArray(3), Decimal)
                    dTotColE2 += CType(sArray(4), Decimal)

                    dTotalDaily += CType(sArray(1), Double)
                    dTotalInterest += CType(sArray(2), Double)

                    dTotalPayDown += CType(sArray(3), Double)
                    dTotalColE += CType(sArray(4), Double)
                    ' Column F is not part of the cleanup above, so it must be numeric. Otherwise
                    ' this conversion throws, the row falls to the outer handler, and it is never
                    ' shown.
                    dTotalColF += CType(sArray(5), Double)
                    ' These are cleared for every row and refilled only when the day row is held
                    ' back from the list.
                    scol5 = ""
                    scol6 = ""
                    scol7 = ""

                    '---start the cash accounting
                    dTotColB3 = dTotColB2
                    ' The annual sums are copied on every row, before any reset by the last-row
                    ' totals call. The report recap therefore shows the annual totals including
                    ' the final row, even when that final call clears the …2 sums.
                    dTotColC3 = dTotColC2
                    dTotColD3 = dTotColD2

                    'this is a normal day
                    lvwItem = New ListViewItem(sDate & " #" & Format((iLoop + 1), "#"))
                    ' The first cell is the date plus a 1-based sequence number, so index 0 shows
                    ' "#1".
                    With lvwItem
                        .SubItems.Add(sArray(1))
                        .SubItems.Add(sArray(2))
                        .SubItems.Add(sArray(3))
                        .SubItems.Add(sArray(4))
                        .SubItems.Add(sArray(5))
                        .SubItems.Add(sArray(6))
                        .SubItems.Add(sArray(7))



                        ' Day rows are added only when CB1 is checked. Otherwise only event, total
                        ' and recap rows appear, and scol5 to scol7 keep the last day row's
                        ' columns F to H.
                        If CB1.Checked = True Then
                            ModInvokeListViewAddItem(ListView1, lvwItem)
                        Else
                            scol5 = sArray(5)
                            scol6 = sArray(6)
                            scol7 = sArray(7)
                        End If
                    End With
                    'IN THE NEW SCHEDULES, THE END OF YR CAN HAPPEN ANYWHERE
                    'THIS MEANS WE MUST CHECK THE ORIG PRIORYEAR
                    '(ALSO A MEMO AT THE BOTTOM OF PAGE) 
                    If bIsLast = True Then
                        Try
                            ' The final call passes bIsLast as True and the last date, so the
                            ' period or year that is still open gets its totals row. The same
                            ' reset rules as above apply.
                            If psubQuarterlyTotals(sArray(0), bShowQuarterlyTotals, ListView1, bIsLast, iEndingFiscalMonth, sArray(0), dTotColB1, dTotColC1, dTotColD1, dTotColE1, dTotColF1,
                                        dTotColB2, dTotColC2, dTotColD2, dTotColE2, dTotColF2) = True Then

                                'moved to acq-begin, since many reports were not using it
                                scol1 = sArray(1)
                                dTotColB1 = 0
                                dTotColC1 = 0
                                dTotColD1 = 0
                                dTotColE1 = 0
                                dTotColF1 = 0
                            End If
                            If bAnnualTotalsWentToZero = True Then

                                dTotColB2 = 0
                                dTotColC2 = 0
                                dTotColD2 = 0
                                dTotColE2 = 0
                                dTotColF2 = 0
                            End If
                        Catch
                        End Try
                    End If


                    If iLoop = alVALREREL84DailyPayments.Count - 1 Then

                        ' The totals row always follows the last day. It shows the day count and
                        ' the grand sums of columns C, D and E on the ST2 colour, with the other
                        ' cells blank. A zero day count formats as an empty string.
                        lvwItem = New ListViewItem("Totals: Days " & Format(dDayCount, "#"))
                        lvwItem.UseItemStyleForSubItems = False
                        With lvwItem
                            .SubItems.Add("")
                            .SubItems.Add(Format(dTotalInterest, "#,##0.00"))
                            .SubItems.Add(Format(dTotalPayDown, "#,##0.00"))
                            .SubItems.Add(Format(dTotalColE, "#,##0.00"))
                            .SubItems.Add(Format(" ", ""))
                            .SubItems.Add(Format(" ", ""))
                            .SubItems.Add(" ")

                            .SubItems(0).BackColor = ModColorST2
                            .SubItems(1).BackColor = ModColorST2
                            .SubItems(2).BackColor = ModColorST2
                            .SubItems(3).BackColor = ModColorST2
                            .SubItems(4).BackColor = ModColorST2
                            .SubItems(5).BackColor = ModColorST2
                            .SubItems(6).BackColor = ModColorST2
                            .SubItems(7).BackColor = ModColorST2
                        End With
                        Try
                        Catch
                        End Try

                        ModInvokeListViewAddItem(ListView1, lvwItem)
                        Try
                            ' A non-blank call date in TBoxCallDate becomes the "Payoff:" line
                            ' written after the recaps.
                            If Trim(TBoxCallDate.Text) <> "" Then
                                sMemoLine = TBoxCallDate.Text
                            End If
                        Catch
                            sMemoLine = ""
                        End Try
                        ' Leaves the loop once the final row has been processed.
                        Exit For
                    End If

                Catch
                    ' Any failure in a row outside the inner handlers skips the rest of that row,
                    ' empties alGraph and hides LabelF6. The loop then moves on to the next day
                    ' string. If the last row fails this way, no totals row is written.
                    alGraph = New ArrayList
                    LabelF6.Visible = False
                End Try
            Next


            'THIS CONTAINS THE COLUMN SUMS
            '-------------------------------
            If bIWasCalledByReports = True Then
                Try
                    Dim sParenthesisMessage As String = ""
                    Dim bIsCashBasis As Boolean = False, _
                     bNoRecap As Boolean = False

                    ' The name in saFName(47) steers the recaps. A case-insensitive "CashBasis"
                    ' prefix sets bIsCashBasis, and "NORECAP" anywhere in it sets bNoRecap. The
                    ' length check keeps Substring(0, 9) in range.
                    If Len(saFName(47)) >= Len("CashBasis") Then
                        If VB.UCase(saFName(47).Substring(0, 9)) = "CASHBASIS" Then
                            bIsCashBasis = True
                        End If
                        If InStr(UCase(saFName(47)), "NORECAP") > 0 Then
                            bNoRecap = True
                        End If

                        Try
                            ' The four characters after the nine-letter prefix are compared with
                            ' characters 6 to 9 of smDate. When they match and the termination
                            ' flag is set, the recap titles gain a " through <month>" suffix. A
                            ' name that is too short throws, and the suffix is skipped.
                            Dim s1 As String = saFName(47).Substring(9, 4)
                            Dim s2 As String = smDate.Substring(6, 4)
                            If s1 = s2 Then
                                If bIShowedScheduleTerminationMessage = True Then
                                    sParenthesisMessage = " through " & moddata.modFunGetAlphaFullMonth(sMaxDate) & ", Import screen ending month"
                                End If

                            End If
                        Catch
                        End Try
                    End If

                    'this must be placed below on the schedule (with the rest of the recaps)
                    Dim dCashInterestYTD As Double = CType(samRecord(47), Double)

                    ' Without NORECAP, the accrual and cash-basis recaps follow. With it, the Else
                    ' branch writes only a short cash recap.
                    If bNoRecap = False Then
                        If bmCostBasisAccounting = False Then
                            ' The net-sale rows depend on xDecimal being non-zero. They show slot
                            ' 36 and its sum with the column B total, and a non-zero slot 46
                            ' changes the caption to "Net Sale: ... -Col H".
                            If xDecimal <> 0 Then
                                Dim s1 As String = "+ GainOnSale"
                                If CDbl(samRecord(46)) <> 0 Then
                                    If CDbl(samRecord(46)) <> 0 Then
                                        s1 = "Net Sale: " & samRecord(46) & " -Col H"
                                    End If
                                End If

                                lvwItem = New ListViewItem(s1)
                                lvwItem.UseItemStyleForSubItems = False
                                With lvwItem
                                    .SubItems.Add(samRecord(36))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")

                                    .SubItems(0).BackColor = ModColorST2
                                    .SubItems(1).BackColor = ModColorST2
                                    .SubItems(2).BackColor = ModColorST2
                                    .SubItems(3).BackColor = ModColorST2
                                    .SubItems(4).BackColor = ModColorST2
                                    .SubItems(5).BackColor = ModColorST2
                                    .SubItems(6).BackColor = ModColorST2
                                End With
                                ModInvokeListViewAddItem(ListView1, lvwItem)

                                lvwItem = New ListViewItem("Totals + Net Sale")
                                lvwItem.UseItemStyleForSubItems = False

                                With lvwItem
                                    ' xDecimal is added to dTotalDaily, the sum of every day row's
                                    ' column B.
                                    .SubItems.Add(Format(CDbl(xDecimal) + dTotalDaily, "#,##0.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems(0).BackColor = ModColorST2
                                    .SubItems(1).BackColor = ModColorST2
                                    .SubItems(2).BackColor = ModColorST2
                                    .SubItems(3).BackColor = ModColorST2
                                    .SubItems(4).BackColor = ModColorST2
                                    .SubItems(5).BackColor = ModColorST2
                                    .SubItems(6).BackColor = ModColorST2
                                End With
                                ModInvokeListViewAddItem(ListView1, lvwItem)

                            End If


                            ' Written only when some paydown carried accelerated recognition. It
                            ' adds a heading row and then the total.
                            If dTotalAcceleratedAmort <> 0 Then
                                lvwItem = New ListViewItem("Due to Par reductions:")
                                With lvwItem
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")

                                End With
                                ModInvokeListViewAddItem(ListView1, lvwItem)

                                lvwItem = New ListViewItem("   Accelerated Recognition")
                                With lvwItem
                                    .SubItems.Add(Format(dTotalAcceleratedAmort, "#,##0.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With

                                ModInvokeListViewAddItem(ListView1, lvwItem)
                            End If

                            Dim dCumulativeYearToDateBalance As Double = CType(samRecord(45), Double)

                            ' The year recap appears for a net sale or for cash-basis files. Its
                            ' title takes the year from characters 6 to 9 of the last day's date.
                            ' If that date is too short, the title stays "     Year to date
                            ' Recap".
                            If xDecimal <> 0 Or bIsCashBasis = True Then
                                Dim sRecap As String = "     Year to date Recap"
                                Try
                                    sRecap = "Recap for " & sMaxDate.Substring(6, 4)
                                    If bIShowedScheduleTerminationMessage = True Then
                                    End If
                                    If bIsCashBasis = True Then
                                        sRecap = "Accrual Basis Recap for " & sMaxDate.Substring(6, 4) & sParenthesisMessage
                                    End If


                                Catch
                                End Try
                                lvwItem = New ListViewItem(sRecap)
                                lvwItem.UseItemStyleForSubItems = False
                                lvwItem.SubItems(0).BackColor = ModColorST5
                                With lvwItem
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")

                                End With
                                ModInvokeListViewAddItem(ListView1, lvwItem)

                                lvwItem = New ListViewItem("Column C Monthly Interest")

                                With lvwItem
                                    ' The C and D recap amounts are the annual sums as snapshotted
                                    ' on the last processed row.
                                    .SubItems.Add(Format(dTotColC3, "#,##0.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With

                                ModInvokeListViewAddItem(ListView1, lvwItem)

                                lvwItem = New ListViewItem("Column D Recognition")

                                With lvwItem
                                    .SubItems.Add(Format(dTotColD3, "#,##0.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With

                                ModInvokeListViewAddItem(ListView1, lvwItem)


                                ' The label repeats column 1's header text, so it follows whatever
                                ' psubSetLV1ColumnNames set.
                                lvwItem = New ListViewItem("Column " & ListView1.Columns(1).Text)

                                With lvwItem
                                    .SubItems.Add(Format(dTotColB3, "#,##0.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")

                                End With

                                ModInvokeListViewAddItem(ListView1, lvwItem)

                                If xDecimal <> 0 Then
                                    Dim s1 As String = "+ GainOnSale"
                                    If CDbl(samRecord(46)) <> 0 Then
                                        s1 = "Net Sale: " & samRecord(46) & " -Col H"
                                    End If

                                    lvwItem = New ListViewItem(s1)

                                    With lvwItem
                                        .SubItems.Add(samRecord(36))
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                    End With

                                    ModInvokeListViewAddItem(ListView1, lvwItem)

                                    lvwItem = New ListViewItem("Column B + Net Sale")

                                    With lvwItem
                                        ' Column B's annual snapshot plus slot 36. Slot 36 must be
                                        ' numeric, or the whole report section stops at the
                                        ' handler.
                                        .SubItems.Add(Format(dTotColB3 + CDec(samRecord(36)), "#,##0.00"))
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")

                                    End With
                                    ModInvokeListViewAddItem(ListView1, lvwItem)

                                End If
                            End If
                        End If

                        ' Cash-basis files also get a cash recap, written after the accrual recap
                        ' and still inside the "not NORECAP" branch.
                        If bIsCashBasis = True Then
                            'THIS IS A FIX TO CATCH CASHBASIS FILES THAT DO NOT END ON YR END
                            Dim sRecap As String = "     Year to date Recap"
                            Try
                                If bIShowedScheduleTerminationMessage = True Then
                                End If
                                sRecap = "Cash Basis Recap for " & sMaxDate.Substring(6, 4) & sParenthesisMessage

                            Catch
                            End Try
                            lvwItem = New ListViewItem(sRecap)
                            lvwItem.UseItemStyleForSubItems = False
                            lvwItem.SubItems(0).BackColor = ModColorST5
                            With lvwItem
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                            End With
                            ModInvokeListViewAddItem(ListView1, lvwItem)


                            lvwItem = New ListViewItem("CashInterestYTD")
                            With lvwItem
                                .SubItems.Add(Format(dCashInterestYTD, "#,##0.00"))
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                            End With
                            ModInvokeListViewAddItem(ListView1, lvwItem)

                            ' Purchased interest from slot 45 is subtracted only when cash
                            ' interest is non-zero. When cash interest is zero, it appears only as
                            ' a memo line and is zeroed, so it does not enter the net figure.
                            Dim dCumulativeYTDSUM As Double = CType(samRecord(45), Double)
                            If dCumulativeYTDSUM <> 0 Then
                                If dCashInterestYTD <> 0 Then
                                    dCumulativeYTDSUM = dCumulativeYTDSUM * -1
                                    lvwItem = New ListViewItem("Minus Purchased Interest")
                                    With lvwItem
                                        .SubItems.Add(Format(dCumulativeYTDSUM, "#,##0.00"))
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                    End With
                                    ModInvokeListViewAddItem(ListView1, lvwItem)
                                Else
                                    lvwItem = New ListViewItem("Memo item: Purchased Interest= " & Format(dCumulativeYTDSUM, "#,##0.00"))
                                    dCumulativeYTDSUM = 0
                                    With lvwItem
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                    End With
                                    ModInvokeListViewAddItem(ListView1, lvwItem)
                                End If

                            End If

                            'this is an amortized bond
                            Dim sPrem As String = "Plus discount"
                            ' The D snapshot is added as discount. When column 1's header is
                            ' "B=C-D", it is subtracted as premium instead.
                            Dim dPrem As Double = dTotColD3
                            If ListView1.Columns(1).Text = "B=C-D" Then
                                sPrem = "Minus premium"
                                dPrem = dPrem * -1
                            End If
                            lvwItem = New ListViewItem(sPrem)
                            With lvwItem
                                .SubItems.Add(Format(dPrem, "#,##0.00"))
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                            End With
                            ModInvokeListViewAddItem(ListView1, lvwItem)

                            Dim sTemp As String = "plus GainOnSale"
                            If CDbl(samRecord(46)) <> 0 Then
                                sTemp = "Plus Net Sale: " & samRecord(46) & " -Col H"
                            End If

                            If xDecimal <> 0 Then

                                lvwItem = New ListViewItem(sTemp)
                                With lvwItem
                                    .SubItems.Add(samRecord(36))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With
                                ModInvokeListViewAddItem(ListView1, lvwItem)

                            End If


                            lvwItem = New ListViewItem("NetCashBasis")
                            With lvwItem
                                ' The net equals cash interest plus the signed purchased interest,
                                ' the signed discount or premium, and xDecimal. Example: cash 500,
                                ' slot 45 of 120 and D total 30 give 500-120+30 = 410. Under a
                                ' "B=C-D" header the result is 350. With cash 0, the purchased
                                ' interest becomes a memo, and the net is 30.
                                .SubItems.Add(Format(CDbl(dCashInterestYTD) + dCumulativeYTDSUM + dPrem + CDbl(xDecimal), "#,##0.00"))
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                            End With
                            ModInvokeListViewAddItem(ListView1, lvwItem)
                        End If
                    Else
                        ' The NORECAP path takes its title year from characters 9 to 12 of
                        ' saFName(47). If the name is too short, the title stays "Recap".
                        Dim sTemp As String = "Recap"

                        Try
                            sTemp = sTemp & " for " & saFName(47).Substring(9, 4)
                        Catch
                        End Try
                        lvwItem = New ListViewItem(sTemp)
                        lvwItem.UseItemStyleForSubItems = False
                        lvwItem.SubItems(0).BackColor = ModColorST5

                        With lvwItem
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                        End With
                        ModInvokeListViewAddItem(ListView1, lvwItem)

                        lvwItem = New ListViewItem("CashInterestYTD")
                        With lvwItem
                            .SubItems.Add(Format(dCashInterestYTD, "#,##0.00"))
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                        End With
                        ModInvokeListViewAddItem(ListView1, lvwItem)

                        ' Here purchased interest is always subtracted, whatever the cash amount.
                        ' Example: cash 500 and slot 45 of 120 give a NetCashBasis of 380.
                        Dim dExistingYTDPurchInt As Double = CType(samRecord(45), Double)
                        If dExistingYTDPurchInt <> 0 Then
                            dExistingYTDPurchInt = dExistingYTDPurchInt * -1
                        End If

                        lvwItem = New ListViewItem("Minus Purchased Interest")
                        With lvwItem
                            .SubItems.Add(Format(dExistingYTDPurchInt, "#,##0.00"))
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                        End With
                        ModInvokeListViewAddItem(ListView1, lvwItem)

                        lvwItem = New ListViewItem("NetCashBasis")
                        With lvwItem
                            .SubItems.Add(Format(dCashInterestYTD + dExistingYTDPurchInt, "#,##0.00"))
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                        End With
                        ModInvokeListViewAddItem(ListView1, lvwItem)
                    End If

                Catch
                End Try

            End If

            '---END COLUMNS SUMS


            sStartDate = ShowAnyDate(samRecord(3)) & " to " & ShowAnyDate(samRecord(22))
            lvwItem = New ListViewItem(sStartDate)
            With lvwItem
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")

            End With
            'SHOW D as the beginning if its an amortization
            If CDbl(dTotColH) > 0 Then
                ' For a positive column F from the last row, and only when
                ' bmVALREREL80isVALREREL82 is set, two rows are added. The first shows that value,
                ' and the second shows it added to the column B grand total. Example: F=1,000 and
                ' B total 45 show 1,045.00.
                If bmVALREREL80isVALREREL82 = True Then

                    lvwItem = New ListViewItem("plus H, Face Value")
                    With lvwItem
                        .SubItems.Add(Format(dTotColH, "#,##0.00"))
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                    End With
                    ModInvokeListViewAddItem(ListView1, lvwItem)

                    lvwItem = New ListViewItem("Total B + H")

                    With lvwItem
                        .SubItems.Add(Format(CDbl(dTotColH) + dTotalDaily, "#,##0.00"))
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                    End With

                    ModInvokeListViewAddItem(ListView1, lvwItem)



                End If
            End If
            ' The payoff line is added only when the last row reached the totals step and
            ' TBoxCallDate was non-blank.
            If sMemoLine <> "" Then
                lvwItem = New ListViewItem("Payoff: " & sMemoLine)
                With lvwItem
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                End With
                ModInvokeListViewAddItem(ListView1, lvwItem)
            End If
        Else

            ' With no error text, the message is chosen by count. An empty schedule says zero
            ' payments were calculated, and anything else is reported as unknown.
            If sScheduleError = "" Then
                If alVALREREL84DailyPayments.Count = 0 Then
                    sScheduleError = "Zero daily payments were calculated"
                Else
                    sScheduleError = "Unknown error trying to create schedule"
                End If

            End If
            ' smFeed is appended after the error text before the message box is shown.
            sScheduleError = sScheduleError & smFeed

            qsubOK(sScheduleError, "Could not product schedule")

        End If

        '==============================================================================
        ModInvokeListViewEndUpdate(ListView1)
        ' Refresh is called after the update block ends, so the finished rows are drawn.
        ListView1.Refresh()

        ' Clears the "Calculating" indicator raised before the schedule was built.
        qsubDoing(False, "")

        ' Sets the horizontal bar from the finished list.
        psubListViewSetHorizontalBar(ListView1, LBar2)
        ' The module's flag that suppresses the convertible-date message is set back to False
        ' after every fill, so the next schedule shows that message unless something sets the flag
        ' again.
        ModFASBConvertibleCostBasis.bmKillConvertibleDateMessageOnSchedule = False
        ' Returns the cursor to the positions held in alMoveCursorArray.
        ModForm.qsubMoveCursor(alMoveCursorArray)

        ' These labels and menu items are shown and enabled at the end of every fill, whether the
        ' schedule was written or the error message was shown.
        LabelF2.Visible = True
        LabelF3.Visible = True
        mMenuF2.Enabled = True
        mMenuF3.Enabled = True
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub


End Class
