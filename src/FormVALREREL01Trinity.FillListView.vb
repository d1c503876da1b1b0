' Builds the payment schedule in ListView1 and, alongside it, the rows in alGraph that feed the
' line graph. psubFillListView packs the current record into a single input line and passes it to
' the FASB loan payment stream routine. It then unpacks each returned period into samRecord and
' adds one row per period. It also adds marker rows for rate changes, paydowns, rate shocks and
' payment changes, yearly subtotals on the import path, and a Totals footer. Because samRecord is
' shared and overwritten period by period, the method snapshots it with modPack before any edit
' and unpacks that snapshot at the end. The class fields dprincipal, dterm, dtermballoon,
' ddeferral and the import and file flags are read as they stand; the only class field the method
' assigns is dOurTerm.
Imports System.IO


Imports System.Math
Partial Public Class FormVALREREL01Trinity
    Inherits MasterForm

    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents LabelF3 As System.Windows.Forms.Label
    Friend WithEvents LabelF2 As System.Windows.Forms.Label
    Friend WithEvents LBar2 As System.Windows.Forms.Label

    ''' <summary>
    ''' Payments-per-year text that the import path writes into field 20. The frequency and flag
    ''' suffixes are then appended to it.
    ''' </summary>
    Dim sOriginalPaymentsPerYear As String
    ''' <summary>
    ''' Selects the import path. Field 30 becomes the first input token and field 20 is rebuilt from
    ''' sOriginalPaymentsPerYear. The graph header is read one row lower, the opening row shows
    ''' payments per year and the payment type, and yearly subtotal rows are produced.
    ''' </summary>
    Dim bIWasCalledByImport As Boolean
    ''' <summary>
    ''' When set, each period row's first column shows the period label, a running count and the
    ''' day-count text instead of the Mo nnn/nnn form.
    ''' </summary>
    Dim bIamAfile As Boolean
    ''' <summary>
    ''' Passed unchanged to qsubMoveCursor once the list has been filled.
    ''' </summary>
    Dim alMoveCursorArray As System.Collections.ArrayList
    ''' <summary>
    ''' Both menu items are enabled at the end of every fill, including fills where the stream
    ''' reported errors.
    ''' </summary>
    Dim mMenuF2, mMenuF3 As Windows.Forms.MenuItem

    'Add three Global Items (dTerm, dTermBalloon, dPrincipal)
    Private dprincipal As Double
    ''' <summary>
    ''' Preferred payment count for the Mo nnn/nnn display. When it is zero, the fill falls back to
    ''' field 7 of the first period record.
    ''' </summary>
    Private dterm As Double
    ''' <summary>
    ''' Working term, recomputed on every fill from dterm, field 7 and the balloon term. It sets
    ''' both the remaining-payments count and the zero padding of payment numbers.
    ''' </summary>
    Private dOurTerm As Double
    ''' <summary>
    ''' Shown as the last column of the opening summary row.
    ''' </summary>
    Private dadjustedprincipal As Double
    ''' <summary>
    ''' ddeferral fills the opening row's sixth column unless fees are treated as principal.
    ''' dtermballoon, when nonzero, takes precedence over the balloon read from field 17.
    ''' </summary>
    Private dincome, dexpense, ddeferral, dtermballoon As Double

    ''' <summary>
    ''' ListView updates are bracketed by BeginUpdate and EndUpdate through the invoke helpers.
    ''' Existing rows are not cleared here. The header rows copied into alGraph are read from
    ''' ListView1 right after psubSetLV1ColumnNames runs.
    ''' </summary>
    Private Sub psubFillListView()

        'This makes listview1 without showing a direct link to any formula not used directly for ECB
        'It does do some calculations

        Dim bIwasFound As Boolean
        ' Per-year running sums for the four money columns. Only indexes 1 to 4 are used, and they
        ' are zeroed after each Annual Totals row.
        Dim dWorkingTotals(5) As Double

        Dim dPaysPerYear As Double

        Dim sHoldsLine, sMakesLine As String

        Dim alData As System.Collections.ArrayList
        Dim imRowCounter As Int32

        Dim sHoldSamHoldsLine As String
        Dim sHoldSamMakesLine As String
        Dim sFeed As String

        Dim sPtrTracker As String
        Dim saullPvPmt As String()

        Dim sVar1 As String 'These are used to process display Year Entries
        Dim sVar1O As String
        Dim sVar1B As String
        Dim sVar2 As String

        Dim lvItem As ListViewItem 'Used to enter a new line
        Dim dTotalIncome As Double
        Dim dTotalPrincipal As Double
        Dim dTotalInterest As Double
        Dim dTotalExpense As Double
        Dim bImRateChange As Boolean
        ' Holds the last value seen in field 1, so a change between consecutive periods can be
        ' detected.
        Dim dImpdRateLine, dImpdEirLine As Double
        Dim sImpdRateLine, sImpdEirLine, sImpdLastLine As String
        Dim dOurBalloon As Double

        Dim sT As String
        Dim ix As Int32
        Dim dRunPrincipal As Double

        Dim bIsLast As Boolean
        Dim sWorkPmtCt As String
        Dim sItemDate As String
        Dim saWorkDate As String()
        Dim iset As Int32
        Dim sPaydownValue As String
        Dim sAnnualLine As String

        Me.Cursor = Cursors.WaitCursor

        ' Suspends redraw while rows are added. The matching EndUpdate near the end runs on both
        ' the success path and the error path.
        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)

        qsubDoing(True, "Calculating")

        imRowCounter = 0

        alData = New System.Collections.ArrayList

        ' Snapshot of the whole record, taken before fields 2 and 20 are edited and before the
        ' stream records overwrite samRecord. It is unpacked again at the end of the method.
        sHoldSamHoldsLine = moddata.modPack()
        ' Field 16 saved for writing back after the snapshot is unpacked. Inside the loop it is
        ' replaced by the first period's field 16.
        sHoldSamMakesLine = samRecord(16)

        ' Original field 30. It is put back right after the first period is unpacked, so the
        ' stream's own value does not replace it.
        sHoldsLine = samRecord(30)
        ' Non-import input lines start with the token Me; imported ones start with field 30.
        sMakesLine = "Me" & cmChar

        If bIWasCalledByImport Then
            sMakesLine = samRecord(30)
            ' A single trailing asterisk is stripped and the rest is trimmed, so "ABC *" becomes
            ' "ABC". Values of one character or fewer are used as they are.
            Select Case Len(sMakesLine)
                Case Is > 1
                    Try
                        If sMakesLine.Substring(Len(sMakesLine) - 1, 1) = "*" Then
                            sMakesLine = Trim(sMakesLine.Substring(0, Len(sMakesLine) - 1))
                        End If
                    Catch
                        sMakesLine = samRecord(30)
                    End Try
            End Select

            sMakesLine = sMakesLine & cmChar

        End If

        'For VALREREL04 Calculate the ECB then adjust line 2 and loan term if there is an ECB

        If bIWasCalledByImport Then
            Try
                ' Field 20 is reset from the saved text on every imported fill, so suffixes do not
                ' pile up across repeated fills on this path.
                samRecord(20) = sOriginalPaymentsPerYear
                ' The frequency in field 51 is appended unless it is 360 and field 52 is zero; for
                ' example 12 with field 51 = 365 gives 12-365. A non-numeric field 52 throws here,
                ' which leaves field 20 as the saved text alone.
                If samRecord(51) = "360" And CDbl(samRecord(52)) = 0 Then
                Else
                    '   so the Frequency will display for the user
                    samRecord(20) = samRecord(20) & "-" & samRecord(51)
                End If
                '   If there is an ECB Principal Value, add the flag to line 20
                If CDbl(samRecord(52)) > 0 Then
                    ' With field 52 above zero, 12-365 becomes 12-365-C. Field 2 then takes field
                    ' 52's value, so that amount is what goes into the stream input.
                    samRecord(20) = samRecord(20) & "-C"
                    'Because the Deferral approach amortizes the current ECB, Make a copy in Line2
                    samRecord(2) = samRecord(52)
                End If
            Catch s As Exception
            End Try
        Else
            Try
                '   If there is an ECB Principal Value, add the flag to line 20
                If CDbl(samRecord(52)) > 0 Then
                    ' The non-import path appends -360-C to whatever field 20 already holds. A
                    ' non-numeric field 52 throws and leaves fields 2 and 20 unchanged.
                    samRecord(20) = samRecord(20) & "-360" & "-C"
                    'Because the Deferral approach amortizes the current ECB, Make a copy in Line2
                    samRecord(2) = samRecord(52)
                End If
            Catch
            End Try
        End If

        'THIS VERSION OF MAKESLINE IS MISSING TWO FEE LINES, PROPERLY STACKED IN THE TABLE ROWS
        sMakesLine = sMakesLine & samRecord(3) & cmChar
        ' The input line ends up as 15 tokens, each followed by cmChar: the first token, fields 3,
        ' 7, 4, 5, 19, 1, 2, 20 and 17, two blanks, then fields 31, 32 and 36.
        sMakesLine = sMakesLine & samRecord(7) & cmChar
        sMakesLine = sMakesLine & samRecord(4) & cmChar
        sMakesLine = sMakesLine & samRecord(5) & cmChar
        sMakesLine = sMakesLine & samRecord(19) & cmChar
        sMakesLine = sMakesLine & samRecord(1) & cmChar
        sMakesLine = sMakesLine & samRecord(2) & cmChar
        sMakesLine = sMakesLine & samRecord(20) & cmChar
        sMakesLine = sMakesLine & samRecord(17) & cmChar
        sMakesLine = sMakesLine & " " & cmChar
        sMakesLine = sMakesLine & " " & cmChar
        sMakesLine = sMakesLine & samRecord(31) & cmChar
        sMakesLine = sMakesLine & samRecord(32) & cmChar
        sMakesLine = sMakesLine & samRecord(36) & cmChar

        ' alData holds just this one input line going into the stream call. The list returned by
        ' the call replaces it and is walked one packed period record at a time.
        alData.Add(sMakesLine)

        'Calls Stream program with the proper values
        alData = ModFASBUSCLoans.modfunFASBLoanPaymentStream("12/31/2199", False, alData, 0)

        'Finished Calculation----------------------------------------------
        If ModFASB.alFASBErrors.Count > 1 Or alData.Count = 0 Then
            sFeed = smFeed
            If ModFASB.alFASBErrors.Count > 1 Then
                For ix = 1 To ModFASB.alFASBErrors.Count - 1
                    sFeed = sFeed & CStr(ModFASB.alFASBErrors(ix)) & smFeed
                Next ix
            Else
                sFeed = "Unable to create payment stream." & smFeed
            End If
            ' On failure the graph label is hidden and the EIR box shows ?. The restore and
            ' cleanup code after the If still runs.
            LabelF6.Visible = False
            psubdisplayerror(sFeed)
            TboxEIRC.Text = "?"
        Else

            'Unpack the first payment in the stream to display
            Try
                ' From here on, the opening row and the term and balloon lookups read the first
                ' period's fields, not the form's original record.
                Call moddata.modUnpack(alData(0))
                samRecord(30) = sHoldsLine
            Catch
            End Try

            psubSetLV1ColumnNames()

            alGraph = New System.Collections.ArrayList
            sPtrTracker = ""

            ' Header text is read from ListView1 rows ix and ix+1, which sit one row lower on the
            ' import path.
            ix = 0
            If bIWasCalledByImport Then
                ix = 1
            End If

            ' The first alGraph entry is a header tagged C. It holds column 0 of the second header
            ' row, then Desc, Count and P+I Flow. For columns 2 to 7 it adds the two header rows'
            ' texts joined by a space.
            sPtrTracker = "C" & cmChar & ListView1.Items(ix + 1).SubItems.Item(0).Text & cmChar & "Desc" & cmChar & "Count"
            sPtrTracker = sPtrTracker & cmChar & "P+I Flow"
            For imRowCounter = 2 To 7
                sPtrTracker = sPtrTracker & cmChar & ListView1.Items(ix).SubItems.Item(imRowCounter).Text
                sPtrTracker = sPtrTracker & " " & ListView1.Items(ix + 1).SubItems.Item(imRowCounter).Text
            Next imRowCounter
            alGraph.Add(sPtrTracker)
            imGraphInputLV2Highlight = 5

            'Display holds line
            sHoldsLine = Format(dprincipal + dexpense - dincome, "#,##0.00")
            sHoldsLine = "(" & sHoldsLine & ")"

            'Headers
            sMakesLine = " "


            ' Imported loans describe the payment type in column 0. For example, field 52 = 0.015
            ' shows Principal % Reduction: 1.50000%, and field 52 = 500 shows Constant Principal:
            ' 500. Field 50 = T overrides either with Interest only.
            If bIWasCalledByImport Then
                sMakesLine = "PaysPerYear: " & samRecord(44)

                'Get the additional data from the Line20 code imported
                sVar1 = " of P&I"
                If samRecord(52) <> 0 Then
                    If CDbl(samRecord(52)) < 1 Then
                        sVar1 = " of Principal % Reduction: " & Format(CDbl(samRecord(52)) * 100, "#0.00000") & "%"
                    Else
                        sVar1 = " of Constant Principal: " & samRecord(52)
                    End If
                End If
                If samRecord(50) = "T" Then
                    sVar1 = " of Interest only"
                End If

                sMakesLine = sMakesLine & sVar1
            End If

            sHoldsLine = " "
            ' Opening row: payment-type text, a blank, and the first period's rate and EIR. Then
            ' come dprincipal, either dprincipal again or ddeferral depending on
            ' bmFASBLoanFeesAreInsteadPrincipal, and finally dadjustedprincipal.
            lvItem = ModListView.pfunLVNewWHITEFiller(sMakesLine)
            With lvItem
                .SubItems.Add(sHoldsLine)
                .SubItems.Add("BeginRate: " & samRecord(1))
                .SubItems.Add(" ")
                .SubItems.Add("BeginEIR: " & samRecord(16))
                .SubItems.Add(Format(dprincipal, "#,##0.00"))
                If bmFASBLoanFeesAreInsteadPrincipal Then
                    .SubItems.Add(Format(dprincipal, "#,##0.00"))
                Else
                    .SubItems.Add(Format(ddeferral, "#,##0.00"))
                End If
                .SubItems.Add(Format(dadjustedprincipal, "#,##0.00"))
            End With

            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvItem)

            dTotalIncome = 0
            dTotalPrincipal = 0
            dTotalInterest = 0
            dTotalExpense = 0

            If smUSCchoice = "5" Then
            End If

            bImRateChange = False
            dImpdRateLine = 0
            dImpdEirLine = 0
            sImpdRateLine = ""
            sImpdEirLine = ""
            sImpdLastLine = ""

            'Show the number of payments here
            dOurTerm = dterm
            ' When dterm is zero, the term falls back to field 7 of the first period. A
            ' non-numeric value leaves the term at zero.
            If dOurTerm = 0 Then
                Try
                    dOurTerm = CDbl(samRecord(7))
                Catch s As Exception
                    dOurTerm = 0
                End Try
            End If

            dOurBalloon = dtermballoon
            ' The balloon from field 17 is used only when it is positive and either no term is
            ' known or it is shorter than the term.
            If dOurBalloon = 0 Then
                Try
                    If CDbl(samRecord(17)) > 0 Then
                        If dOurTerm = 0 Or CDbl(samRecord(17)) < dOurTerm Then
                            dOurBalloon = CDbl(samRecord(17))
                        End If
                    End If
                Catch s As Exception
                    dOurBalloon = 0
                End Try
            End If
            ' Any balloon above 1 replaces the term. For example, term 360 with field 17 = 84
            ' gives dOurTerm 84, so rows read Mo 01/83 down to Mo 84/00.
            If dOurBalloon > 1 Then
                dOurTerm = dOurBalloon
            End If

            bIsLast = False

            ' One iteration per stream record. Each iteration unpacks into samRecord, so every
            ' field read inside the loop is that period's value. An exception anywhere in an
            ' iteration silently drops the rest of that period's rows.
            For imRowCounter = 0 To alData.Count - 1
                'Handle loans with a changing Rate
                Try
                    'Unpack each new period to display
                    Call moddata.modUnpack(alData(imRowCounter))

                    ' Holds field 1, the field the opening row labels BeginRate. A change in it
                    ' between periods drives the rate-change rows.
                    dPaysPerYear = CDbl(samRecord(1))

                    ' The tracked value is seeded at the first period, so no change row can appear
                    ' before period 2. The field 16 value restored at the end is also taken from
                    ' this period.
                    If imRowCounter = 0 Then
                        dImpdRateLine = dPaysPerYear
                        sHoldSamMakesLine = samRecord(16)
                    End If

                    ' Field 22 is backslash-separated. Element 0 is the period label, elements 1
                    ' and 2 fill columns 2 and 4, and an optional element 3 holds day-count text.
                    saullPvPmt = Split(samRecord(22), "\", -1, CompareMethod.Text)

                    sVar1O = saullPvPmt(0)
                    sVar1B = "000"
                    ' Payment numbers are zero-padded to three digits, or to two when the term is
                    ' under 100.
                    If dOurTerm < 100 Then
                        sVar1B = "00"
                    End If

                    bIwasFound = False
                    sHoldsLine = ""

                    sVar2 = " @ 30/360"
                    ' Element 3 is cut into two characters, a slash and three characters, so 30360
                    ' gives @ 30/360. Text shorter than five characters throws and leaves no
                    ' suffix. With no element 3, the default 30/360 text stays.
                    If UBound(saullPvPmt) > 2 Then
                        Try
                            sVar2 = " @ " & saullPvPmt(3).Substring(0, 2) & "/" & saullPvPmt(3).Substring(2, 3)
                        Catch s As Exception
                            sVar2 = ""
                        End Try
                    End If

                    'Rate change
                    'Save the new rate to try to show it
                    If bFASBAllowLoanRateAdjustment = True Then
                        ' A changed field 1 puts an asterisk on this period's label and adds a
                        ' shaded Start using row ahead of it. The latest change's label, rate and
                        ' EIR are kept for the footer rows written after Totals.
                        If dImpdRateLine <> dPaysPerYear Then
                            sHoldsLine = "*"
                            ' DO WE NEED TO SHOW DECIMAL POINT PLACES FOR AN INTEGER RATE
                            sImpdLastLine = sHoldsLine & sVar1O & " Changes"
                            bImRateChange = True
                            dImpdRateLine = dPaysPerYear
                            sImpdRateLine = samRecord(1)
                            sImpdEirLine = samRecord(16)

                            lvItem = ModListView.pfunLVNewWHITEFiller("*Start using")
                            With lvItem
                                ' New Pay from field 34 is shown only when field 20 is exactly 26.
                                If samRecord(20) = "26" Then
                                    .SubItems.Add("New Pay " & samRecord(34))
                                Else
                                    .SubItems.Add(" ")
                                End If
                                .SubItems.Add("New Rate " & sImpdRateLine & "%")
                                .SubItems.Add(" ")
                                .SubItems.Add("New EIR " & sImpdEirLine & "%")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .BackColor = ModColorST1
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvItem)
                        End If
                    End If

                    'Finish holds line
                    If bIamAfile Then
                        sHoldsLine = sHoldsLine & sVar1O
                        sHoldsLine = sHoldsLine & "  # " & Format(imRowCounter + 1, "#0") & sVar2
                    Else

                        ' With field 20 = 26, the label follows the payment number. Otherwise the
                        ' number is paired with the payments remaining; for example, the fifth
                        ' period of a 360 term shows Mo 005/355.
                        If samRecord(20) = "26" Then
                            sHoldsLine = sHoldsLine & "Mo " & Format(imRowCounter + 1, sVar1B) & " " & sVar1O
                        Else
                            'Show the payment number INSTEAD of the date for form VALREREL04E
                            sHoldsLine = sHoldsLine & "Mo " & Format(imRowCounter + 1, sVar1B) & "/" & Format(CInt(dOurTerm) - (imRowCounter + 1), sVar1B)
                        End If
                    End If

                    '       Correction when fees are principal and the fee 
                    '       amortization is subtracted out of interest
                    'The value of principal includes the principal portion
                    'of the payment as well as the fee amortization

                    dRunPrincipal = CDbl(samRecord(24))

                    ' Without this setting, column 3 keeps field 24. With it, column 3 is field 2
                    ' minus element 1 of field 22; for example, 1,000.00 and 620.00 give 380.00.
                    If bmFASBLoanFeesAreInsteadPrincipal Then
                        ' principal = before balance - after balance
                        dRunPrincipal = CDbl(samRecord(2)) - CDbl(saullPvPmt(1))

                    End If

                    lvItem = ModListView.pfunLVNewWHITEFiller(sHoldsLine)
                    With lvItem
                        .SubItems.Add(samRecord(2)) '"02" principal
                        .SubItems.Add(saullPvPmt(1)) '"03" interest
                        .SubItems.Add(Format(dRunPrincipal, "#,##0.00")) '"04" CashFlow
                        .SubItems.Add(saullPvPmt(2)) '"05" Balance
                        .SubItems.Add(samRecord(19))
                        .SubItems.Add(samRecord(26))
                        .SubItems.Add(samRecord(27))
                        If bIwasFound Then
                            .BackColor = ModColorST1
                        End If
                    End With

                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvItem)

                    ' Yearly subtotals are kept only on the import path. A row whose first column
                    ' starts with DEC in any letter case closes the year, and so does the last
                    ' stream record.
                    If bIWasCalledByImport Then
                        Try
                            dWorkingTotals(1) = dWorkingTotals(1) + CDbl(samRecord(2))
                            dWorkingTotals(2) = dWorkingTotals(2) + CDbl(saullPvPmt(1))
                            dWorkingTotals(3) = dWorkingTotals(3) + dRunPrincipal
                            dWorkingTotals(4) = dWorkingTotals(4) + CDbl(saullPvPmt(2))
                            ' If a conversion fails, the catch skips the rest of this block. That
                            ' period's amounts are then missing from the year sums, and it cannot
                            ' close the year.
                            If UCase(sHoldsLine.Substring(0, 3)) = "DEC" Or (imRowCounter = alData.Count - 1) Then
                                bIsLast = True
                            End If
                        Catch
                        End Try
                    End If

                    ' Reads back the period row just added. It is still the last ListView row at
                    ' this point, because paydown and shock rows are added later.
                    sWorkPmtCt = ListView1.Items(ListView1.Items.Count - 1).SubItems.Item(0).Text
                    sItemDate = sWorkPmtCt
                    'I want to show the date if I can
                    Try
                        ' Splitting on / turns Mo 005/355 into PmtMo 005 ToGo355. Text without a
                        ' slash is used unchanged.
                        saWorkDate = Split(sItemDate, "/", -1, CompareMethod.Text)

                        If UBound(saWorkDate) > 0 Then
                            sWorkPmtCt = "Pmt" & saWorkDate(0) & " ToGo" & saWorkDate(1)
                        End If
                    Catch
                        sWorkPmtCt = sItemDate
                    End Try

                    ' Period graph rows are tagged 1. Each carries the count label, the raw
                    ' first-column text, a 0, and then the texts of columns 1 to 7.
                    sPtrTracker = "1" & cmChar & sWorkPmtCt & cmChar & sItemDate & cmChar & "0"
                    iset = 0
                    For iset = 1 To 7
                        sPtrTracker = sPtrTracker & cmChar & ListView1.Items(ListView1.Items.Count - 1).SubItems.Item(iset).Text
                    Next iset
                    alGraph.Add(sPtrTracker)

                    'Summing Totals investment here
                    dTotalIncome = dTotalIncome + CDbl(samRecord(2))
                    ' Grand totals accumulate for every period in every mode. They must be taken
                    ' before the paydown section below reuses saullPvPmt for other fields.
                    dTotalPrincipal = dTotalPrincipal + CDbl(saullPvPmt(1))
                    dTotalInterest = dTotalInterest + dRunPrincipal
                    dTotalExpense = dTotalExpense + (CDbl(saullPvPmt(2)))

                    'PART TWO FOR PAYDOWNS and RATE SHOCKS

                    'bAllowFASBLoanPaydown is only true for form VALREREL22
                    If bAllowFASBLoanPaydown Then

                        ' Each extra row has its own Try, so a malformed paydown, rate-shock or
                        ' payment-change field skips only that row. A missing backslash element
                        ' throws, and the row is not added.
                        Try
                            'Paydown flow
                            If CDbl(samRecord(37)) > 0 Then
                                saullPvPmt = Split(samRecord(38), "\", -1, CompareMethod.Text)
                                sPaydownValue = saullPvPmt(0)
                                sVar2 = ""
                                If UBound(saullPvPmt) > 0 Then
                                    If saullPvPmt(1) <> "" Then
                                        sVar2 = saullPvPmt(1)

                                    End If
                                End If
                                lvItem = ModListView.pfunLVNewWHITEFiller("   Paydown portion=")
                                With lvItem
                                    .SubItems.Add(samRecord(37))
                                    .SubItems.Add(" ")
                                    .SubItems.Add(sPaydownValue)
                                    If sVar2 <> "" Then
                                        .SubItems.Add("New EIR " & sVar2 & "%")
                                    Else
                                        .SubItems.Add(" ")
                                    End If
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                End With

                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvItem)

                            End If
                        Catch

                        End Try

                        'Rate shock
                        Try
                            ' Field 39 splits into rate, EIR and new payment. The payment is shown
                            ' only when field 52 is zero.
                            If Trim(samRecord(39)) <> "" Then
                                saullPvPmt = Split(samRecord(39), "\", -1, CompareMethod.Text)

                                'parse method
                                lvItem = ModListView.pfunLVNewWHITEFiller("   Rate Change=")
                                With lvItem
                                    If CDbl(samRecord(52)) = 0 Then
                                        .SubItems.Add("New Pay " & saullPvPmt(2))
                                    Else
                                        .SubItems.Add(" ")
                                    End If
                                    .SubItems.Add("New Rate " & saullPvPmt(0) & "%")
                                    .SubItems.Add(" ")
                                    If saullPvPmt(1) <> "" Then
                                        .SubItems.Add("New EIR " & saullPvPmt(1) & "%")
                                    Else
                                        .SubItems.Add(" ")
                                    End If
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                End With

                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvItem)
                            End If

                        Catch

                        End Try

                        'Payment change
                        Try
                            ' Field 64 uses the same layout as field 39, but the rate is labelled
                            ' without New.
                            If Trim(samRecord(64)) <> "" Then
                                saullPvPmt = Split(samRecord(64), "\", -1, CompareMethod.Text)

                                'parse method
                                lvItem = ModListView.pfunLVNewWHITEFiller("  Payment Change=")
                                With lvItem
                                    If CDbl(samRecord(52)) = 0 Then
                                        .SubItems.Add("New Pay " & saullPvPmt(2))
                                    Else
                                        .SubItems.Add(" ")
                                    End If
                                    .SubItems.Add("Rate " & saullPvPmt(0) & "%")
                                    .SubItems.Add(" ")
                                    If saullPvPmt(1) <> "" Then
                                        .SubItems.Add("New EIR " & saullPvPmt(1) & "%")
                                    Else
                                        .SubItems.Add(" ")
                                    End If
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                End With

                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvItem)
                            End If
                        Catch

                        End Try

                    End If
                    'This is for porting to the 'Year' column from the 'Rates' column

                    If bIsLast Then
                        bIsLast = False
                        sAnnualLine = "Annual Totals"
                        'Occurs if the first line is not a 12 month sequence
                        Try
                            sAnnualLine = sAnnualLine & " " & sHoldsLine.Substring(4, 4)
                        Catch
                        End Try

                        lvItem = ModListView.pfunLVNewWHITEFiller(sAnnualLine)
                        With lvItem
                            .SubItems.Add(Format(dWorkingTotals(1), "#,##0.00")) '"02"
                            .SubItems.Add(Format(dWorkingTotals(2), "#,##0.00")) '"03"
                            .SubItems.Add(Format(dWorkingTotals(3), "#,##0.00")) '"04"
                            .SubItems.Add(Format(dWorkingTotals(4), "#,##0.00")) '"05"
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")

                            .BackColor = ModColorST2
                        End With

                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(lvItem, 3, "3", False))

                        dWorkingTotals(1) = 0
                        dWorkingTotals(2) = 0
                        dWorkingTotals(3) = 0
                        dWorkingTotals(4) = 0
                    End If


                    ' On the last stream record the grand Totals row is added. If any rate change
                    ' occurred, footer rows follow with the last change's label, the payment (when
                    ' field 20 is 26 and field 2 is positive), the new rate and the new EIR.
                    If imRowCounter = alData.Count - 1 Then

                        'Show the Final Totals line

                        'First show the current totals
                        lvItem = ModListView.pfunLVNewWHITEFiller("Totals:")
                        With lvItem
                            .SubItems.Add(Format(dTotalIncome, "#,##0.00"))
                            .SubItems.Add(Format(dTotalPrincipal, "#,##0.00"))
                            .SubItems.Add(Format(dTotalInterest, "#,##0.00"))
                            .SubItems.Add(Format(dTotalExpense, "#,##0.00"))
                            .SubItems.Add(Format(" ", ""))
                            .SubItems.Add(Format(" ", ""))
                            .SubItems.Add(Format(" ", ""))
                            .BackColor = ModColorST2
                        End With
                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(lvItem, 3, "3", False))

                        'Now show is a Rate change has happened,
                        'Add a Footer record to LV1 to show the Future Year Rate change
                        '----------------------------------------------------------------
                        If bImRateChange Then
                            lvItem = ModListView.pfunLVNewWHITEFiller(sImpdLastLine)
                            With lvItem
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                            End With

                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvItem)

                            If samRecord(20) = "26" Then
                                If CDbl(samRecord(2)) > 0 Then
                                    lvItem = ModListView.pfunLVNewWHITEFiller("*Payment " & samRecord(34))
                                    With lvItem
                                        .SubItems.Add(" ")
                                        .SubItems.Add(" ")
                                        .SubItems.Add(" ")
                                        .SubItems.Add(" ")
                                        .SubItems.Add(" ")
                                        .SubItems.Add(" ")
                                        .SubItems.Add(" ")
                                    End With
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvItem)
                                End If
                            End If

                            lvItem = ModListView.pfunLVNewWHITEFiller("*New Rate " & sImpdRateLine)
                            With lvItem
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                            End With

                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvItem)
                            lvItem = ModListView.pfunLVNewWHITEFiller("*New EIR: " & sImpdEirLine)
                            With lvItem
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                            End With

                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvItem)

                        End If

                        Exit For

                    End If
                Catch

                End Try
            Next imRowCounter

            'If ECB payoff is processed, show line at bottom the loop
            If samRecord(36) <> "" Then
                Try
                    lvItem = ModListView.pfunLVNewWHITEFiller("EarlyPayoff:" & moddata.modFunGetAlphaMonth(samRecord(36)) & ", " & samRecord(36).Substring(6))
                    With lvItem
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                    End With
                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvItem)
                Catch

                End Try
            End If

            'Force button 2 to enable line graph
            If alGraph.Count > 2 Then
                sPtrTracker = "T" & cmChar & "Totals"
                sPtrTracker = sPtrTracker & cmChar & " "
                sPtrTracker = sPtrTracker & cmChar & "0"
                For ix = 1 To 7
                    If ix > 4 Then
                        sT = ListView1.Items(3).SubItems.Item(ix).Text & "SKIPT"
                    Else
                        sT = ListView1.Items(ListView1.Items.Count - 1).SubItems.Item(ix).Text
                    End If
                    sPtrTracker = sPtrTracker & cmChar & sT
                Next ix
                alGraph.Add(sPtrTracker)
                LabelF6.Visible = True
            Else
                alGraph = New System.Collections.ArrayList
                LabelF6.Visible = False
            End If


        End If
        '"-----------------------------------------------------------------------------------------------------"

        'Restore main form values
        alData = New System.Collections.ArrayList()
        ' Runs on both paths: the snapshot is unpacked, then field 16 is set to the saved value.
        ' After a successful fill, that saved value is the first period's field 16.
        Call moddata.modUnpack(sHoldSamHoldsLine)
        samRecord(16) = sHoldSamMakesLine

        ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)

        ListView1.Refresh()

        qsubDoing(False, "")

        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)

        ' The F2 and F3 labels are shown after every fill, including fills that ended in the error
        ' message.
        Me.LabelF2.Visible = True
        Me.LabelF3.Visible = True

        mMenuF2.Enabled = True
        mMenuF3.Enabled = True

        ModListView.psubListViewSetHorizontalBar(ListView1, LBar2)

        Me.Cursor = Cursors.Default

    End Sub

End Class
