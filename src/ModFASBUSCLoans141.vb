Module ModFASBUSCLoans141

    ''' <summary>
    ''' Purchased loan pools (141). The pool records of the import file (the pool layout that
    ''' modfunVALREREL141ModifyImportFile verified) run through the loan-fee stream as of
    ''' sCalcThruDate, which checks and lists them; each then takes its pool fields and the month's
    ''' values of its CPR pool schedule. sFileImportDate, the month of the file, is kept for the pool
    ''' schedules. For a file the month's history follows: the pools of last month's history (alHistoryIDPriorMonth)
    ''' that this file no longer has go to alVALREREL584PriorMonthMissingID with the deferral balance
    ''' they had, and each pool's ID with its balance, recognized and deferred fee is saved as this
    ''' month's history file in the master files folder. For one record (bisThisAFile False, alimport
    ''' holding its packed record) it makes the record's pool schedule for the workbook instead.
    ''' </summary>
    Friend Function modfunFASBLoanPaymentStream141(ByVal sCalcThruDate As String, ByVal bisThisAFile As Boolean,
                                                   ByVal alimport As ArrayList, ByVal iBeginRow As Integer,
                                                   ByVal sFileImportDate As String) As ArrayList
        smVALREREL502FileImportDate = sFileImportDate
        ' One record (a row's double-click): its pool schedule for the workbook.
        If bisThisAFile = False Then
            psubFASBPoolSchedule141(CStr(alimport(0)), sCalcThruDate)
            Return alimport
        End If

        ' The loan-fee stream reads a FASB loan row, H its payment: each pool row goes to it with
        ' the level payment of its CPR balance over its term, and its pool fields are kept by ID.
        Dim alLoanRows As New ArrayList
        Dim htPoolFields As New Hashtable
        For i As Integer = 0 To alimport.Count - 1
            Dim sa() As String = Split(CStr(alimport(i)), cmChar)
            If UBound(sa) >= 7 AndAlso (i > 0 OrElse iBeginRow <> 1) Then
                modsubVALRERELUnpackFASBRecord141(alimport(i), "", True)
                If bUnpackedOkay Then
                    htPoolFields(UCase(Trim(samRecord(30)))) = New String() {samRecord(36), samRecord(38), samRecord(46), samRecord(48), samRecord(69), samRecord(70)}
                    sa(7) = ""
                    Try
                        If CDbl(samRecord(7)) > 0 Then sa(7) = Format(Pmt(CDbl(samRecord(1)) / 1200, CDbl(samRecord(7)), -CDbl(samRecord(19))), "0.00")
                    Catch ex As Exception
                    End Try
                End If
            End If
            alLoanRows.Add(Join(sa, cmChar))
        Next
        Dim alOut As ArrayList = modfunFASBLoanPaymentStream(sCalcThruDate, bisThisAFile, alLoanRows, iBeginRow)
        If bmCancelPBar Then Return alOut
        For i As Integer = 0 To almRecords.Count - 1
            modUnpack(almRecords(i))
            Dim saPool() As String = CType(htPoolFields(UCase(Trim(samRecord(30)))), String())
            If saPool Is Nothing Then Continue For
            samRecord(36) = saPool(0)
            samRecord(38) = saPool(1)
            samRecord(46) = saPool(2)
            samRecord(48) = saPool(3)
            samRecord(69) = saPool(4)
            samRecord(70) = saPool(5)
            psubFASBPoolMonth141(sCalcThruDate)
            almRecords(i) = modPack()
        Next

        Dim alIDs As New ArrayList
        Dim alHistory As New ArrayList
        For Each sRecord As String In almRecords
            modUnpack(sRecord)
            Dim sID As String = UCase(Trim(samRecord(30)))
            alIDs.Add(sID)
            ' ID, then balance, recognized to date and deferral balance; the deferral comes last,
            ' where the missing-pool listing reads it.
            alHistory.Add(sID & smdot & samRecord(19) & cmChar & samRecord(25) & cmChar & samRecord(26))
        Next

        alVALREREL584PriorMonthMissingID = New ArrayList
        alVALREREL584PriorMonthMissingDeferral = New ArrayList
        For i As Integer = 0 To alHistoryIDPriorMonth.Count - 1
            Dim sPriorID As String = UCase(Trim(CStr(alHistoryIDPriorMonth(i))))
            If alIDs.IndexOf(sPriorID) >= 0 Then Continue For
            alVALREREL584PriorMonthMissingID.Add(CStr(alHistoryIDPriorMonth(i)))
            Dim sDeferral As String = "0.00"
            If i < alHistoryAmountPriorMonth.Count Then
                Dim saAmounts() As String = Split(CStr(alHistoryAmountPriorMonth(i)), cmChar)
                sDeferral = saAmounts(UBound(saAmounts))
            End If
            alVALREREL584PriorMonthMissingDeferral.Add(sDeferral)
        Next

        If alHistory.Count > 0 AndAlso Trim(smVALREREL584CurrentHistoryMonthFileName) <> "" Then
            modDatasubSaveAnyFile(ModForm.qfunGetWorkingFolder(ModRENLAVO.smProgram) & "\" & smVALREREL310ExcelMasterFilesFolder & "\" & smVALREREL584CurrentHistoryMonthFileName, "Saving Posting Masters files", alHistory, True)
        End If
        Return alOut
    End Function

    ''' <summary>
    ''' Unpacks one row of a 141 pool file: columns A to G as a FASB loan row (ID, payment date,
    ''' term, fee income, fee expense, CPR balance, rate), then the pool columns the file's headings
    ''' name: H the CPR rate (48), I the current pool (46), J the early payoff date (36), and
    ''' the original pool (38), pool P&I (69) and pool term to go (70).
    ''' </summary>
    Friend Sub modsubVALRERELUnpackFASBRecord141(ByVal oImportRecord As Object, ByVal sbad As String,
                                                 ByVal BIsAFile As Boolean)
        modsubVALRERELUnpackFASBRecord(oImportRecord, sbad, BIsAFile)
        If bUnpackedOkay = False Then Return
        Dim sa() As String = Split(CStr(oImportRecord), cmChar)
        ' Column H is the CPR rate here, not a payment.
        samRecord(2) = "0.00"
        samRecord(36) = ""
        If UBound(sa) >= 9 Then samRecord(36) = Trim(sa(9))
        ' No column is given for labels 38, 69 and 70: they take the next columns, K to M, in label order.
        Dim iColumns() As Integer = {7, 8, 10, 11, 12}
        Dim iFields() As Integer = {48, 46, 38, 69, 70}
        Dim sFormats() As String = {"#0.00000", "#,##0.00", "#,##0.00", "#,##0.00", "#0"}
        For k As Integer = 0 To UBound(iColumns)
            Dim sValue As String = ""
            If UBound(sa) >= iColumns(k) Then sValue = Trim(sa(iColumns(k))).Replace("%", "")
            If sValue = "" Then sValue = "0"
            If Not IsNumeric(sValue) Then
                alFASBErrors.Add(sbad & "Invalid " & saFName(iFields(k)) & ": " & sValue)
                bUnpackedOkay = False
                Return
            End If
            samRecord(iFields(k)) = Format(CDbl(sValue), sFormats(k))
        Next
    End Sub

    ''' <summary>
    ''' Puts the month sCalcThruDate of the record's pool schedule into samRecord: the IRR (16), the
    ''' CPR balance (19), the month's recognition (24), recognized to date (25), deferral balance
    ''' (26), book value (27) and CPR term to go (28). Before the first payment nothing is recognized, after the last
    ''' all of it. A record that has no schedule keeps the loan-fee stream's values.
    ''' </summary>
    Private Sub psubFASBPoolMonth141(ByVal sCalcThruDate As String)
        Dim alErrors As ArrayList = alFASBErrors
        psubFASBPoolSchedule141(modPack(), sCalcThruDate)
        Dim bScheduled As Boolean = (alFASBErrors.Count < 2)
        alFASBErrors = alErrors
        If Not bScheduled Then Return
        Dim iTerm As Integer = UBound(dRetroArray, 1) - 1
        Dim iRow As Integer = 0
        If modDateYYMM(samRecord(3)) < modDateYYMM(sCalcThruDate) Then iRow = iTerm
        Dim dMonth As Double = 0
        For k As Integer = 1 To iTerm
            If dRetroArray(k, 0) = 1 Then
                iRow = k
                dMonth = dRetroArray(k, 3)
            End If
        Next
        samRecord(16) = Format(dRetroArray(0, 0), "#0.00000")
        samRecord(19) = Format(dRetroArray(iRow, 5), "#,##0.00")
        samRecord(24) = Format(dMonth, "#,##0.00")
        samRecord(25) = Format(dRetroArray(0, 6) - dRetroArray(iRow, 6), "#,##0.00")
        samRecord(26) = Format(dRetroArray(iRow, 6), "#,##0.00")
        samRecord(27) = Format(dRetroArray(iRow, 7), "#,##0.00")
        samRecord(28) = Format(dRetroArray(iRow, 15), "#0")
    End Sub

    ''' <summary>
    ''' The pool schedule of one record (packed) for the 141 workbook, in dRetroArray: row 0 the
    ''' opening values (IRR, principal, deferral, book value, rates, term), one row a month with
    ''' the flag in column 0 (1 the calendar month sCalcThruDate) and columns B to P of the sheet in
    ''' 1 to 15, then the totals row (flag 9999); alExcelColumn1 holds each row's label. Each month
    ''' the CPR balance pays the level payment of its remaining term at its rate and prepays the
    ''' single-month mortality of its CPR rate; the deferral is recognized at the IRR that makes
    ''' those payments worth the book value. Problems go to alFASBErrors after its heading.
    ''' </summary>
    Private Sub psubFASBPoolSchedule141(ByVal sRecord As String, ByVal sCalcThruDate As String)
        alFASBErrors = New ArrayList
        alFASBErrors.Add("Error:")
        alExcelColumn1 = New ArrayList
        modUnpack(sRecord)
        Dim dPrincipal As Double = 0
        Dim dDeferral As Double = 0
        Dim iTerm As Integer = 0
        Try
            ' Field 23 keeps the starting CPR balance; field 19 is the running balance.
            dPrincipal = CDbl(If(Trim(samRecord(23)) <> "", samRecord(23), samRecord(19)))
            dDeferral = CDbl(samRecord(8))
            iTerm = CInt(samRecord(7))
        Catch ex As Exception
        End Try
        If dPrincipal <= 0 Or iTerm <= 0 Then
            alFASBErrors.Add("Record " & samRecord(30) & ": a schedule needs a CPR Balance and a Term.")
            Return
        End If
        Dim bExpense As Boolean = (samRecord(6) = "E")
        Dim dRate As Double = CDbl(samRecord(1))
        Dim dCPR As Double = CDbl(samRecord(48))
        Dim dMonthRate As Double = dRate / 1200
        ' CPR SMM: the single-month share of the annual prepayment rate.
        Dim dSMM As Double = 1 - (1 - dCPR / 100) ^ (1 / 12)

        ReDim dRetroArray(iTerm + 1, 15)
        dRetroArray(0, 5) = dPrincipal
        dRetroArray(0, 6) = dDeferral
        dRetroArray(0, 7) = If(bExpense, dPrincipal + dDeferral, dPrincipal - dDeferral)
        dRetroArray(0, 8) = dRate
        dRetroArray(0, 9) = dCPR
        dRetroArray(0, 15) = iTerm

        Dim dPayments(iTerm) As Double
        dPayments(0) = -dRetroArray(0, 7)
        Dim dPayDate As Date = modGetDate(samRecord(3), True)
        Dim k As Integer
        For k = 1 To iTerm
            Dim dPrior As Double = dRetroArray(k - 1, 5)
            Dim dInterest As Double = Math.Round(dPrior * dMonthRate, 2)
            Dim dScheduled As Double = dPrior
            If k < iTerm Then
                dScheduled = Math.Min(dPrior, Math.Round(-Pmt(dMonthRate, iTerm - k + 1, dPrior) - dInterest, 2))
                dScheduled += Math.Round((dPrior - dScheduled) * dSMM, 2)
            End If
            dRetroArray(k, 5) = Math.Round(dPrior - dScheduled, 2)
            dRetroArray(k, 10) = dScheduled
            dRetroArray(k, 2) = dInterest
            dRetroArray(k, 1) = dInterest + dScheduled
            dRetroArray(k, 8) = dRate
            dRetroArray(k, 9) = dCPR
            dRetroArray(k, 15) = iTerm - k
            dPayments(k) = dRetroArray(k, 1)
            If modDateYYMM(ChangeDateToMDY(dPayDate)) = modDateYYMM(sCalcThruDate) Then dRetroArray(k, 0) = 1
            alExcelColumn1.Add(k & "   " & modfunMonthYearDateShort(ChangeDateToMDY(dPayDate)))
            dPayDate = modAddTime(dPayDate, 1, 1)
        Next

        ' IRR = (-H5 and column B Payments) * 12
        Dim dIRR As Double = dMonthRate
        Try
            dIRR = Financial.IRR(dPayments, dMonthRate)
        Catch ex As Exception
            alFASBErrors.Add("Record " & samRecord(30) & ": no IRR for its payments.")
            Return
        End Try
        dRetroArray(0, 0) = dIRR * 1200

        Dim dRunning As Double = 0
        For k = 1 To iTerm
            dRetroArray(k, 4) = Math.Round(dRetroArray(k - 1, 7) * dIRR, 2)
            Dim dAmortization As Double = If(bExpense, dRetroArray(k, 2) - dRetroArray(k, 4), dRetroArray(k, 4) - dRetroArray(k, 2))
            ' The last month recognizes what is left of the deferral.
            If k = iTerm Then dAmortization = dRetroArray(k - 1, 6)
            dRetroArray(k, 3) = dAmortization
            dRetroArray(k, 6) = Math.Round(dRetroArray(k - 1, 6) - dAmortization, 2)
            dRetroArray(k, 7) = If(bExpense, dRetroArray(k, 5) + dRetroArray(k, 6), dRetroArray(k, 5) - dRetroArray(k, 6))
            dRetroArray(k, 11) = dAmortization
            ' M = L + Prior O: the month posts its recognition and the adjustments not yet posted.
            dRetroArray(k, 12) = dAmortization + dRunning
            dRetroArray(k, 13) = dRetroArray(k, 11) - dRetroArray(k, 12)
            dRunning += dRetroArray(k, 13)
            dRetroArray(k, 14) = dRunning
        Next

        dRetroArray(iTerm + 1, 0) = 9999
        For Each iColumn As Integer In {1, 2, 3, 4, 10, 11, 12, 13}
            For k = 1 To iTerm
                dRetroArray(iTerm + 1, iColumn) += dRetroArray(k, iColumn)
            Next
            dRetroArray(iTerm + 1, iColumn) = Math.Round(dRetroArray(iTerm + 1, iColumn), 2)
        Next
        alExcelColumn1.Add("Totals")
    End Sub

End Module
