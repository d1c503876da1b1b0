' Accumulates each report record into running totals and writes fixed-width journal upload lines
' for several layouts. psubAddTotals reads the current samRecord and adds its seven value columns
' to daTotals rows 4 to 10, and adds Method 6 unit figures to dUnitTotals. In audit-recap or
' multiple-export mode, it first decides per record whether it counts as added this month
' (bAddedThisMonth) or belongs to the calculated month (bCalculateTotal), and it feeds
' dAuditReconTotals. Each psubUW* writer takes a section number: sections 4 and 5 append a debit
' or credit line to salLines from daTotals, section 10 calls psubSaveUpLoadFile, and the others do
' nothing.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Text
Imports Microsoft.Win32
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Partial Public Class FormReport
    Inherits MasterForm

    ''' <summary>
    ''' Row 3 of daTotals holds the current record's own values and rows 4 to 10 hold running sums,
    ''' one column per value type. Row 4 (row 3 when audit recap runs without report detail) always
    ''' takes the full value; the higher rows are filtered by the two flags set first.
    ''' </summary>
    Private Sub psubAddTotals()
        Dim iTotalId As Integer
        Dim liddeltaAmount As Decimal

        Dim liid As Integer

        Dim amty As Decimal
        Dim bAddedThisMonth As Boolean = False
        Dim bBeginningThisMonth As Boolean = False
        Dim bCalculateTotal As Boolean = False
        Dim p As Integer

        Dim ids() As String
        Dim ix As Integer
        Dim iz As Integer

        Dim liTotalsDepth As Integer
        Dim ii As Integer
        Dim iTemp As Integer

        ' Outside these two modes the record always counts as added this month (see the final
        ' Else).
        If bAuditRecapWasTrue = True Or bCreateMultipleExportRecords = True Then
            bBeginningThisMonth = True
        End If

        If bBeginningThisMonth = True Then

            If bAuditRecapWasTrue = True Then
                ' The placeholder is added only when the list is empty. Every key built below ends
                ' in "/", so it never matches the placeholder.
                If alFutureKeys.Count <= 0 Then
                    alFutureKeys.Add("JUNK")
                End If
                ' The key is column 30 plus each selected subtotal column, skipping 0 (unused
                ' slot), 23 and 30. For example, "A1" with iSubs(1) pointing at "east" gives
                ' "A1/EAST/".
                Dim ssKey As String = samRecord(30) & "/"
                For p = 1 To 5
                    If iSubs(p) <> 0 And iSubs(p) <> 23 And iSubs(p) <> 30 Then
                        ssKey &= UCase(samRecord(iSubs(p))) & "/"
                    End If
                Next

                ' Only the first record with a given key feeds the reconciliation totals; repeats
                ' leave bAddedThisMonth False.
                If alFutureKeys.IndexOf(ssKey) < 0 Then
                    alFutureKeys.Add(ssKey)
                    bAddedThisMonth = True

                    ' A record whose column 3 month falls before the amCF(2) month adds to the
                    ' beginning balance (2,1). A later record adds to the additions total (2,2).
                    If modDateYYMM(samRecord(3)) < modDateYYMM(amCF(2)) Then

                        If modDateYYMM(samRecord(23)) = modDateYYMM(amCF(2)) Then
                            Select Case samRecord(6)
                                Case "5" 'Method 5 only: beginning balance includes all values
                                    If bHistoryReconIsMonthly = True Then
                                        If alHistoryRecapIDs.Count > 0 Then
                                            Dim ilBegin As Integer = 0

                                            ilBegin = alHistoryRecapIDs.IndexOf(samRecord(30))
                                            If ilBegin >= 0 Then
                                                Dim dda1 As Decimal = alHistoryReconMethod5BegBalances(ilBegin)
                                                dAuditReconTotals(2, 1) += dda1
                                            Else
                                                dAuditReconTotals(2, 1) += CDec(samRecord(26)) + CDec(samRecord(24))
                                            End If
                                        Else
                                            dAuditReconTotals(2, 1) += CDec(samRecord(26)) + CDec(samRecord(24))

                                        End If
                                    Else
                                        dAuditReconTotals(2, 1) += CDec(samRecord(26))

                                    End If
                                Case Else
                                    dAuditReconTotals(2, 1) += CDec(samRecord(26)) + CDec(samRecord(24))

                            End Select
                        Else
                            ' This subtraction is cancelled by the addition to (2,3) at the end of
                            ' this branch. An amount of 100 gives -100 then +100, so net zero.
                            dAuditReconTotals(2, 3) -= CDec(samRecord(4))
                        End If

                        Dim ilBegin2 As Integer
                        Dim sae As String
                        Dim dc As Decimal, dd As Decimal
                        Dim bf As Boolean
                        Dim be As Decimal
                        ' Compares the stored history amount with the record's amount. Method 5 is
                        ' excluded by forcing the index to -1. Any exception is discarded, so the
                        ' totals keep whatever was applied before the failure.
                        Try
                            If alHistoryRecapIDs.Count > 0 Then

                                ilBegin2 = alHistoryRecapIDs.IndexOf(samRecord(30))

                                If samRecord(6) = "5" Then
                                    ilBegin2 = -1
                                End If

                                If ilBegin2 >= 0 Then
                                    sae = alHistoryRecapAmounts(ilBegin2)

                                    ' When the beginning total is negative, the stored amount gets
                                    ' a leading "-" so the string compare can match a negative
                                    ' record amount.
                                    If dAuditReconTotals(2, 1) < 0 Then
                                        sae = "-" & alHistoryRecapAmounts(ilBegin2)
                                    End If
                                    If sae <> samRecord(4) Then
                                        dc = alHistoryRecapAmounts(ilBegin2)
                                        dd = samRecord(4)
                                        bf = False
                                        If dd < 0 Then
                                            dd = dd * -1
                                            bf = True
                                        End If
                                        ' be is the absolute gap between the record's magnitude
                                        ' and the stored amount. For example, stored 100 and
                                        ' record -120 give be 20 with bf True, so 20 is added to
                                        ' (2,1) and (2,3). A record of +120 would subtract 20.
                                        be = dd - dc
                                        If be <> 0 Then
                                            If be < 0 Then
                                                be = be * -1
                                            End If
                                            If modDateYYMM(samRecord(23)) = modDateYYMM(amCF(2)) Then
                                                If dd > dc Then
                                                    If bf = False Then
                                                        dAuditReconTotals(2, 1) -= be
                                                        dAuditReconTotals(2, 3) -= be
                                                    Else
                                                        dAuditReconTotals(2, 1) += be
                                                        dAuditReconTotals(2, 3) += be
                                                    End If
                                                Else
                                                    If bf = False Then
                                                        dAuditReconTotals(2, 1) += be
                                                        dAuditReconTotals(2, 3) += be
                                                    Else
                                                        dAuditReconTotals(2, 1) -= be
                                                        dAuditReconTotals(2, 3) -= be
                                                    End If
                                                End If

                                            End If
                                        End If

                                    End If

                                End If
                            End If
                        Catch

                        End Try
                    Else
                        dAuditReconTotals(2, 2) += CDec(samRecord(4))
                    End If
                    dAuditReconTotals(2, 3) += CDec(samRecord(4))
                End If
            Else
                ' With multiple export records only, the record counts as added just when its
                ' column 23 month equals the amCF(2) month.
                If modDateYYMM(samRecord(23)) = modDateYYMM(amCF(2)) Then
                    bAddedThisMonth = True
                End If
            End If

            ' A record dated in the amCF(1) month takes part in the calculated totals. With audit
            ' recap, its amount also goes to (2,5).
            If modDateYYMM(samRecord(23)) = modDateYYMM(amCF(1)) Then
                bCalculateTotal = True
                If bAuditRecapWasTrue = True Then
                    dAuditReconTotals(2, 5) += CDec(samRecord(4))
                End If
            End If

            If bHistoryReconIsMonthly = True Then
                ' The smDot marker forces the record into the calculated totals and is removed
                ' from samRecord(2) in place, so later readers see the cleaned value.
                If InStr(modData.samRecord(2), modData.smDot) > 0 Then
                    bCalculateTotal = True
                    modData.samRecord(2) = modData.samRecord(2).Replace(modData.smDot, "")
                End If
            End If
        Else
            bAddedThisMonth = True
        End If

        iTotalId = 0
        ' iId picks the daTotals column and iTotalId picks the record column: 1 Amount=4, 2
        ' Units=5, 3 GL=19, 4 AD=22, 5 CD=24, 6 AU=25, 7 CU=26.
        For iId = 1 To 7
            Select Case iId
                Case 1 'Amount
                    iTotalId = 4
                Case 2 'Units
                    iTotalId = 5
                Case 3 'GL
                    iTotalId = 19
                Case 4 'AD
                    iTotalId = 22
                Case 5 'CD
                    iTotalId = 24
                Case 6 'AU
                    iTotalId = 25
                Case 7 'CU
                    iTotalId = 26
            End Select
            amty = samRecord(iTotalId)

            If smAPPU = "ACR" Then
                If iTotalId = 4 Or iTotalId = 19 Then
                    If modGetSam6() = "4" Then
                    End If
                End If
            End If

            If bHistoryReconIsMonthly = True Then
                ' Once row 5, column 1 holds a nonzero amount, later records contribute zero
                ' amount under monthly history reconciliation.
                If daTotals(5, 1) <> 0 Then
                    If iTotalId = 4 Then 'Amount
                        amty = 0
                    End If
                End If
            End If
            daTotals(3, iId) = amty
            '
            '   totals ...
            '
            liTotalsDepth = 1
            ' The delta is reset only here, once per value column. After a row zeroes it, every
            ' higher row for that column also gets zero.
            liddeltaAmount = daTotals(3, iId)

            For liid = 4 To 10

                If bBeginningThisMonth = True Then

                    iTemp = 4
                    If bAuditRecap = True Then
                        If ModCustomer.bmReportDetail = False Then
                            iTemp = 3
                        End If
                    End If

                    If liid > iTemp Then
                        ' Column 24 (CD) is never filtered.
                        If iTotalId <> 24 Then
                            ' Neither flag set: zero. Both set: full value. Added only: amount and
                            ' units are zeroed unless monthly recon and column 3 is not after
                            ' amCF(1); AU/CU are zeroed; GL/AD are kept. Calculated only: amount,
                            ' units, AU and CU are kept; GL and AD are zeroed.
                            If bAddedThisMonth = False And bCalculateTotal = False Then
                                liddeltaAmount = 0

                            ElseIf bAddedThisMonth = True And bCalculateTotal = True Then

                            ElseIf bAddedThisMonth = True And bCalculateTotal = False Then
                                Select Case iTotalId
                                    Case 4, 5

                                        If bHistoryReconIsMonthly = True Then
                                            If modDateYYMM(samRecord(3)) <= modDateYYMM(amCF(1)) Then
                                            Else
                                                liddeltaAmount = 0
                                                ' This also clears the record's own amount in row 3,
                                                ' even on the units pass.
                                                daTotals(3, 1) = 0
                                            End If
                                        Else
                                            liddeltaAmount = 0
                                        End If

                                    Case 25, 26 'AU, CU
                                        liddeltaAmount = 0
                                End Select

                            Else
                                Select Case iTotalId
                                    Case 4, 5, 25, 26

                                    Case Else
                                        liddeltaAmount = 0
                                End Select

                            End If


                        End If

                    End If
                End If

                daTotals(liid, iId) += liddeltaAmount
                ' The record is counted once per row, during the amount pass only, and only when
                ' it was added this month.
                If iId = 1 And bAddedThisMonth = True Then
                    iaIDCount(liid) += liTotalsDepth
                End If
            Next liid
        Next iId

        ' Method 6 unit figures come back as four "\"-separated fields. They fill dUnitTotals row
        ' 3 and are then added to rows 4 to 10.
        If ModDaily.bmMorePPQMethodsAreInUse = True Then
            If modGetSam6() = "6" Then
                ' Row 3 is cleared before the Try, so a failed call or conversion adds zeros or
                ' only the fields already parsed.
                For ii = 1 To 4
                    dUnitTotals(3, ii) = 0
                Next

                Try
                    ids = Split(ModDaily.modDailyfunMethod6GetTotalandUsedandRemainingUnits(samRecord(6), samRecord(27), samRecord(28), samRecord(29)), "\", -1, CompareMethod.Text)
                    ' Outside the calculated month, fields 0, 2 and 3 are zeroed and field 1 is
                    ' kept.
                    If bBeginningThisMonth = True Then
                        If bCalculateTotal = False Then
                            ids(0) = "0"
                            ids(2) = "0"
                            ids(3) = "0"
                        End If

                    ElseIf imReportNumber = 98 Then
                        ' For report 98, field 1 is summed over earlier periods. Each step lowers
                        ' the column 27 and column 29 values by one and raises column 28 by one,
                        ' stopping when the column 27 value reaches 0. For example, 3 months with
                        ' column 27 = 2 adds only one extra period.
                        If iExportCalculateMonths > 1 Then
                            Dim ialMN1 As Integer = samRecord(27)
                            Dim ialYR1 As Integer = samRecord(28)
                            Dim iaPv1 As Integer = samRecord(29)
                            For iz = 1 To iExportCalculateMonths - 1
                                ialMN1 -= 1
                                If ialMN1 <= 0 Then
                                    Exit For
                                End If
                                ialYR1 += 1
                                iaPv1 -= 1
                                Dim values() As String = Split(ModDaily.modDailyfunMethod6GetTotalandUsedandRemainingUnits(samRecord(6), ialMN1, ialYR1, iaPv1), "\", -1, CompareMethod.Text)
                                Dim Amount1 As Double = CDbl(ids(1))
                                Dim Amount2 As Double = CDbl(values(1))
                                If Amount2 <> 0 Then
                                    ' The sum is stored as text with five decimals and thousands
                                    ' separators. CDec reads it back below.
                                    ids(1) = Format(Amount1 + Amount2, "#,##0.00000")
                                End If
                            Next iz
                        End If
                    End If

                    For iz = 1 To 4
                        dUnitTotals(3, iz) = CDec(ids(iz - 1))
                    Next

                Catch

                End Try

                For iz = 4 To 10
                    For ix = 1 To 4
                        dUnitTotals(iz, ix) += dUnitTotals(3, ix)
                    Next
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Appends lines to salLines describing where the allocation methods came from, but only when
    ''' allocating while creating history. With no history file name, only the current-methods line
    ''' is written. Differing method file names list the three history files; matching names write a
    ''' warning block.
    ''' </summary>
    Private Sub psubAllocationTrail()

        Dim sTrail As String
        If modData.bmAllocate = True Then
            If bmCreateHistory = True Then

                sTrail = "Comprised of Current Allocation Methods"
                If Trim(sHistoryFileName) <> "" Then
                    If sHistoryMethodsFileName <> smMasterMethodNames Then
                        salLines.Add("Comprised of Allocation Methods in History Files:")
                        salLines.Add(sHistoryMethodsFileName)
                        salLines.Add(sHistoryCostCenterFileName)

                    Else
                        salLines.Add(" ")
                        salLines.Add("*************************************")
                        salLines.Add("WARNING: Potential mismatch between records and Allocation Methods because the latter is")
                        salLines.Add(sTrail)
                        salLines.Add("due to historical Methods not being found in the history folder.")
                        salLines.Add(" ")
                        salLines.Add("*************************************")
                    End If
                Else
                    salLines.Add(sTrail)
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds one journal line per debit or credit section. The layout is "A", a 5-digit sequence
    ''' number, a 15-wide GL name, the D/C flag, an 11-wide amount in cents, the date, a 35-wide
    ''' description, three spaces and the feed. Unlike the other writers, it accepts negative totals
    ''' (&lt;&gt; 0). The amount comes from dmJournalAmount as set by psubDebitOrCredit.
    ''' </summary>
    Private Sub psubUWSYS(iAmSection As Integer)
        Dim b As String = Nothing
        iSection = iAmSection

        Select Case iSection
            Case 1, 2, 9
            Case 3
                '
            Case 4, 5 ' Debit, credit

                ' Only subtotals picked as test options produce output. Otherwise the section is
                ' marked "0" in sDo and skipped.
                If iSubs(iSubTotal) > 0 Then 'It's one of the selected test options
                Else
                    sDo(iSection) = "0"
                    Exit Sub
                End If

                If daTotals(iSection, 5) <> 0 Then

                    daWorker(1) += 1
                    b = daWorker(1)

                    sLine = "A"
                    sLine += ModData.modZeroFill(b, 5)

                    sLine += ModData.modFormatLeft(pfunGetGLNameNegative(), 15)

                    psubDebitOrCredit()
                    sLine += ModAllocate.smJournalDorC

                    ' Convert.ToInt32 rounds half to even, so 10.005 gives 1000.5 and then 1000.
                    ' Amounts past Int32 (over 21,474,836.47) throw OverflowException.
                    b = Convert.ToInt32((ModAllocate.dmJournalAmount * 100))
                    sLine += modData.modZeroFill(b, 11)

                    sLine += modData.smShortDate

                    sLine += " "

                    b = ModCustomer.samCompanies(0, 2) & " " & ModAllocate.smJournalDescription

                    sLine += modData.modFormatLeft(b, 35)

                    sLine += "   "
                    sLine += modData.smFeed
                    salLines.Add(sLine)


                End If
            Case 6, 7, 8
                '
            Case 10
                psubSaveUpLoadFile()
                '
        End Select

    End Sub

    ''' <summary>
    ''' Returns the current break value. When the company setting at samCompanies(0, 9) contains
    ''' "-", a trailing "-" is dropped: "4010-" becomes "4010", and a lone "-" becomes a single
    ''' space.
    ''' </summary>
    Private Function pfunGetGLNameNegative() As String
        Dim b2 As String = sTotalBreak(iSubTotal)
        Dim numNo3 As String

        If InStr(samCompanies(0, 9), "-", CompareMethod.Text) > 0 Then
            If Len(b2) > 0 Then
                If b2.Substring(b2.Length - 1, 1) = "-" Then
                    numNo3 = " "
                    If Len(b2) > 1 Then
                        numNo3 = b2.Substring(0, Len(b2) - 1)
                    End If
                    b2 = numNo3
                End If
            End If
        End If


        pfunGetGLNameNegative = b2
    End Function

    ''' <summary>
    ''' Writes a prepaid debit or credit line: the date twice, the 24-wide break, two spaces, "CY",
    ''' a 2-digit period, "1A", a 9-wide amount in cents, a sign, "PPD" and a 19-wide label. Zero or
    ''' negative totals mark the section "0" and write nothing.
    ''' </summary>
    Private Sub psubUW028(iAmSection As Integer)
        Dim b As String = Nothing
        iSection = iAmSection

        Select Case iSection
            Case 1, 2, 9
            Case 3
                '
            Case 4, 5 ' Debit, credit

                If iSubs(iSubTotal) > 0 Then 'It's one of the selected test options
                Else
                    sDo(iSection) = "0"
                    Exit Sub
                End If

                If daTotals(iSection, 5) > 0 Then

                    daWorker(1) += 1
                    Dim liid As Integer

                    sLine = smShortDate
                    sLine += smShortDate

                    sLine += modData.modFormatLeft(sTotalBreak(iSubTotal), 24)
                    sLine += "  "

                    sLine += "CY"
                    ' The period is the date's first two characters minus 6, wrapped into 1 to 12.
                    ' For example, 03 gives -3+12 = 9 and 08 gives 2.
                    liid = CInt(smShortDate.Substring(0, 2))
                    liid = liid - 6
                    If liid < 1 Then
                        liid += 12
                    End If
                    b = CType(liid, String)

                    sLine += modData.modZeroFill(b, 2)
                    sLine += "1"
                    sLine += "A"
                    ' Same rounding and Int32 range as in psubUWSYS. A 9-wide field leaves less
                    ' room than the other layouts.
                    b = Convert.ToInt32((daTotals(iSection, 5) * 100))
                    sLine += modData.modZeroFill(b, 9)
                    If iSection = 4 Then
                        sLine += "+"
                    Else
                        sLine += "-"
                    End If

                    sLine += "PPD   "
                    b = "PREPAIDS "
                    If iSection = 4 Then
                        b += "DEBIT"
                    Else
                        b += "CREDIT"
                    End If
                    sLine += modData.modFormatLeft(b, 19)
                    sLine += " "
                    sLine += modData.smFeed
                    salLines.Add(sLine)

                Else
                    sDo(iSection) = "0"
                    Exit Sub
                End If
            Case 6, 7, 8
                '
            Case 10
                psubSaveUpLoadFile()
                '
        End Select

    End Sub

    ''' <summary>
    ''' Writes a posting line: "991", a 7-digit sequence, a 2-character break prefix, the 9-wide
    ''' remainder of the break, the D/C flag, an 11-wide amount in cents, the date and year-day pair
    ''' twice, a 35-wide uppercase company label and "WB M ".
    ''' </summary>
    Private Sub psubUW031(iAmSection As Integer)
        Dim b As String = Nothing
        iSection = iAmSection

        Select Case iSection
            Case 1, 2, 9
            Case 3
                '
            Case 4, 5 ' Debit, credit

                If iSubs(iSubTotal) > 0 Then 'It's one of the selected test options
                Else
                    sDo(iSection) = "0"
                    Exit Sub
                End If

                If daTotals(iSection, 5) > 0 Then
                    Dim s2 As String
                    Dim s As String, sDOY As String
                    Dim s22 As String
                    daWorker(1) += 1

                    sLine = "991"
                    b = daWorker(1)
                    sLine += modData.modZeroFill(b, 7)

                    s22 = Me.sTotalBreak(iSubTotal)
                    s2 = "  "
                    ' Breaks longer than two characters are split: "12345678" gives prefix "12"
                    ' and remainder "345678". Shorter breaks keep two spaces as prefix and pass
                    ' whole to modZeroFill.
                    If Len(s22) > 2 Then
                        s2 = s22.Substring(0, 2)
                        b = s22.Substring(2)
                        s22 = b
                    End If
                    sLine += s2
                    sLine += modData.modZeroFill(s22, 9)
                    If iSection = 4 Then
                        sLine += "D"
                    Else
                        sLine += "C"
                    End If

                    b = Convert.ToInt32((daTotals(iSection, 5) * 100))
                    sLine += modData.modZeroFill(b, 11)

                    sLine += modData.smShortDate

                    ' Year-day takes today's date with a 3-digit day, so 1 February gives the year
                    ' followed by "032". It is independent of smShortDate.
                    s = CStr(DatePart(DateInterval.DayOfYear, Date.Today))
                    sDOY = CStr(Date.Today.Year) & modData.modZeroFill(s, 3)


                    sLine += sDOY

                    sLine += modData.smShortDate

                    sLine += sDOY

                    b = UCase(samCompanies(0, 2)) & " "
                    If iSection = 4 Then
                        b += "DEBIT POSTING"
                    Else
                        b += "CREDIT POSTING"
                    End If
                    sLine += modData.modFormatLeft(b, 35)

                    sLine += "WB "
                    sLine += "M"
                    sLine += " "
                    sLine += modData.smFeed
                    salLines.Add(sLine)

                Else
                    sDo(iSection) = "0"
                    Exit Sub
                End If
            Case 6, 7, 8
                '
            Case 10
                psubSaveUpLoadFile()
                '
        End Select

    End Sub

    ''' <summary>
    ''' Writes 80-character records. A header is written before the first detail line (daWorker(1) =
    ''' 1), with "98951" at columns 1-5 and "500" at 56-58. Each detail line holds the type, account
    ''' parts, "0", the rearranged date, a 13-wide amount in cents and a 23-character description.
    ''' </summary>
    Private Sub psubUW035(iAmSection As Integer)
        Dim b As String = Nothing
        Dim s As String
        Dim s3 As String
        iSection = iAmSection

        Select Case iSection
            Case 1, 2, 9
            Case 3
                '
            Case 4, 5 ' Debit, credit

                If iSubs(iSubTotal) > 0 Then 'It's one of the selected test options
                Else
                    sDo(iSection) = "0"
                    Exit Sub
                End If

                If daTotals(iSection, 5) > 0 Then

                    daWorker(1) += 1

                    If daWorker(1) = 1 Then

                        ' 80 char record
                        Dim sb As New System.Text.StringBuilder(81)
                        ' The leading "?" makes StringBuilder index n land at output column n
                        ' (1-based) once Substring(1, 80) drops it. Each Remove/Insert pair
                        ' overwrites a fixed field.
                        sb.Append("?")
                        sb.Insert(1, " ", 80)
                        sb.Remove(1, 5)
                        sb.Insert(1, "98951") 'Branch
                        sb.Remove(56, 3)
                        sb.Insert(56, "500")
                        b = sb.ToString
                        sLine = b.Substring(1, 80)
                        sLine += modData.smFeed
                        salLines.Add(sLine)
                    End If

                    Dim sb2 As New System.Text.StringBuilder(81)
                    sb2.Append("?")
                    sb2.Insert(1, " ", 80)

                    s = "01"
                    If iSection = 5 Then
                        s = "02"
                    End If
                    sb2.Remove(1, 2)
                    sb2.Insert(1, s)

                    s = sTotalBreak(iSubTotal)
                    ' The 19 spaces let Substring(7, 6) work for short or empty breaks. Character
                    ' 6 is skipped: "123456-7890" yields "123456" and "7890  ".
                    s &= "                   "
                    b = modData.modFormatRight(s.Substring(0, 6), 9)
                    sb2.Remove(3, 9)
                    sb2.Insert(3, b)
                    b = modData.modFormatRight(s.Substring(7, 6), 7)
                    sb2.Remove(12, 7)
                    sb2.Insert(12, b)
                    sb2.Remove(28, 1)
                    sb2.Insert(28, "0")

                    ' The last two characters move to the front: "123456" becomes "561234".
                    s3 = smShortDate.Substring(4, 2) & smShortDate.Substring(0, 4)
                    sb2.Remove(29, 6)
                    sb2.Insert(29, s3)

                    b = Convert.ToInt32((daTotals(iSection, 5) * 100))
                    sb2.Remove(45, 13)
                    sb2.Insert(45, modData.modZeroFill(b, 13))

                    b = "AMORTIZATION "
                    If iSection = 4 Then
                        b += "DB POSTING     "
                    Else
                        b += "CR POSTING     "
                    End If
                    sb2.Remove(58, 23)
                    ' The label is cut to 23 characters so the record ends exactly at column 80.
                    sb2.Insert(58, b.Substring(0, 23))


                    b = sb2.ToString
                    sLine = b.Substring(1, 80)
                    sLine += modData.smFeed
                    salLines.Add(sLine)

                Else
                    sDo(iSection) = "0"
                    Exit Sub
                End If
            Case 6, 7, 8
                '
            Case 10
                psubSaveUpLoadFile()
                '
        End Select

    End Sub

End Class
