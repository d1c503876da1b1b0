''' <summary>
''' Turns delimited upload rows into journal voucher lines, then builds a printable page and a list
''' view of that voucher with totals and an error summary. modsubU05CreateTransactions runs first.
''' It splits each row on cmChar, reads the account, amount and optional description under the input
''' layout, and marks each amount as a debit or a credit. It packs each line into almJVArray and
''' collects row errors in alFASBErrors. modsubU05CreateJournalVoucher then unpacks almJVArray
''' through the shared smJV/smJournal/dmJournal fields, writes each line, reports any imbalance and
''' the collected errors, and clears alFASBErrors at its end. Both discard what they built when the
''' progress bar's cancel flag is set.
''' </summary>
Module ModU05Upload

    Friend smU05CODES As String
    ''' <summary>
    ''' Chooses the row layout in modsubU05CreateTransactions, compared without regard to case; only
    ''' "STANDARD" is handled, and any other value rejects every row.
    ''' </summary>
    Friend smU05CustomInput As String
    Friend smU05CustomInputDescription As String

    ''' <summary>
    ''' Rows before istartrow are never read, so header rows can be skipped. Each accepted row adds
    ''' one entry to almJVArray and one to almJVLineAmounts at the same index, and each rejected row
    ''' adds one message to alFASBErrors.
    ''' </summary>
    Friend Sub modsubU05CreateTransactions(ByVal alArray As ArrayList,
                                           ByVal sPostDescription As String, ByVal sJVNumber As String,
                                           ByVal bReverse As Boolean, _
                                           ByVal istartrow As Integer)
        ' The shared lists are replaced, not appended to, so a rerun starts empty;
        ' modsubU05CreateJournalVoucher reads them afterwards.
        almJVArray = New ArrayList
        almJVLineAmounts = New ArrayList
        alFASBErrors = New ArrayList

        Dim dmTotalDebits As Decimal = 0
        Dim dmTotalCredits As Decimal = 0

        Dim l As Boolean = False
        ' The body runs at most once; the loop exists so that cancel, short-file and normal
        ' completion can all leave through the flag or Exit Do.
        Do Until l

            ModForm.qsubPBar(-1, alArray.Count + 2, "Creating Journal Records...")

            l = bmCancelPBar
            If l Then Exit Do

            Dim i As Integer
            Dim jj As Decimal = 0
            For i = istartrow To alArray.Count - 1

                ' This single-pass loop lets Exit For abandon only the current row after logging
                ' its error, and the outer loop goes on with the next row.
                For nTimes = 1 To 1
                    Dim sSource As String = "Row " & i + 1 & "  "

                    ' jj counts only the rows read from istartrow, so the bar and the cancel check
                    ' update on the 100th, 200th, and so on.
                    jj = jj + 1
                    If jj Mod 100 = 0 Then
                        ModForm.qsubPBar(jj)
                        l = bmCancelPBar
                        If l Then GoTo skipallofthis
                    End If

                    Try
                        Dim saFields() As String
                        Try
                            saFields = Split(CStr(alArray(i)), cmChar, -1, CompareMethod.Text)
                        Catch
                            alFASBErrors.Add(sSource & "Contains invalid data.")
                            Exit For
                        End Try

                        ' These shared fields are reset for every row so that values from the
                        ' previous row cannot leak into this one.
                        smJVGLNumber = ""
                        smJVGLName = ""
                        smJournalDescription = sPostDescription   ' could be overridden by custom code
                        smJournalDorC = ""
                        dmJournalAmount = 0
                        smJournalMisc = ""       ' JV Number

                        If sPostDescription <> "" Then
                            smJournalDescription = sPostDescription
                        End If
                        If sJVNumber <> "" Then
                            smJournalMisc = sJVNumber
                        End If

                        Select Case UCase(smU05CustomInput)
                            Case "STANDARD"
                                ' UBound below 2 means fewer than three fields (account, amount,
                                ' description); for example, "4010,125.50" gives UBound 1 and is
                                ' rejected.
                                If UBound(saFields) < 2 Then
                                    alFASBErrors.Add(sSource & "has insufficient number of columns")
                                    Exit For
                                End If
                                smJVGLNumber = saFields(0)   ' G/L Account #
                                Try
                                    ' CDec follows the current culture; a value it cannot convert
                                    ' rejects the row and logs the raw column B text.
                                    dmJournalAmount = CDec(saFields(1))
                                Catch
                                    alFASBErrors.Add(sSource & "Column B invalid posting amount.  Value = " & saFields(1))
                                    Exit For
                                End Try
                                ' A blank description column keeps sPostDescription.
                                If Trim(saFields(2)) <> "" Then
                                    smJournalDescription = saFields(2)
                                End If

                            Case Else
                                alFASBErrors.Add(sSource & "Can't find routine for " & UCase(smU05CustomInput))
                                Exit For
                        End Select

                        ' Zero amounts are rejected, so every stored line is either a debit or a
                        ' credit.
                        If dmJournalAmount = 0 Then
                            alFASBErrors.Add(sSource & "Posting amount is zero.")
                            Exit For
                        End If

                        ' Trace: -40 with bReverse False becomes "C" and is stored as 40; with
                        ' bReverse True it becomes "D" 40. The stored amount is always positive,
                        ' and the side is kept in smJournalDorC.
                        If bReverse = True Then
                            dmJournalAmount = dmJournalAmount * -1
                        End If

                        If dmJournalAmount > 0 Then
                            smJournalDorC = "D"
                            dmTotalDebits = dmTotalDebits + dmJournalAmount
                        Else
                            smJournalDorC = "C"
                            dmJournalAmount = dmJournalAmount * -1
                            dmTotalCredits = dmTotalCredits + dmJournalAmount
                        End If

                        almJVArray.Add(modfunAllocatePackJVArray(smJVGLNumber, smJVGLName, smJournalDescription, smJournalDorC, dmJournalAmount, smJournalMisc))
                        almJVLineAmounts.Add(CStr(dmJournalAmount))

                    Catch ex As Exception
                        ' Any other failure in the row logs its "Row n" source with the error text
                        ' and skips the row.
                        alFASBErrors.Add(sSource & Err.Description.ToString)
                    End Try

                Next

                ' With bShortFile set, processing stops once ibShortCount lines are accepted; with
                ' ibShortCount 10, the remaining rows after the tenth valid line are ignored.
                If bShortFile = True AndAlso almJVArray.Count >= ibShortCount Then
                    l = True
                    GoTo skipallofthis
                End If
            Next
            l = True
            Exit Do
        Loop

skipallofthis:

        ModForm.qsubPBar(-1, alArray.Count + 5)

        ' On cancel, the partial voucher and list view state are dropped, and the empty MLVText
        ' later makes the voucher title fall back to "Journal Voucher"; alFASBErrors is kept.
        If bmCancelPBar = False Then
            MLVText = "Journal Voucher for " & almJVArray.Count & " transactions."
        Else
            almJVArray = New ArrayList
            almJVLineAmounts = New ArrayList
            alMLVColumnNames = New ArrayList
            MLVColumns = New ArrayList
            MLV = New ArrayList
            MLVText = ""
        End If

    End Sub
    ''' <summary>
    ''' Needs almJVArray filled by modsubU05CreateTransactions. Writes salPage lines whose cells are
    ''' joined by LB, each preceded by a layout token. It also feeds the list view through
    ''' psubmodListViewCreateICorD: "I" for the column tokens, "C" for the captions and "D" for each
    ''' row.
    ''' </summary>
    Friend Sub modsubU05CreateJournalVoucher()
        salPage = New ArrayList
        salPage.Add(cmLineOne)
        If MLVText = "" Then
            MLVText = "Journal Voucher"
        End If
        MLVText = MLVText & "  Posting Date: " & ShowAnyDate(amCF(2)) & "    Effective: " & ShowAnyDate(amCF(1))
        salPage.Add(MLVText)
        ' smFeed is appended after the title goes into salPage, so error text added later to
        ' MLVText starts on a new line.
        MLVText = MLVText & smFeed
        salPage.Add("<Underline>")
        ' Four heading entries go into salPage before the first data row: cmLineOne, the title,
        ' the underline marker and the column header.
        imTitleLines = 4

        ' The page uses wider widths (06/35/55/20/20) than the list view tokens below
        ' (05/35/50/15/15).
        salPage.Add("L06" & LB & "Tx#" & LB & "L35" & LB & "General Ledger" & LB & "L55" & LB & "Description" & LB & "R20" & LB & "Debit" & LB & "R20" & LB & "Credit")

        MLVColumns = New ArrayList
        MLV = New ArrayList
        Dim alist As New ArrayList
        With alist
            .Add("L05")
            .Add("L35")
            .Add("L50")
            .Add("R15")
            .Add("R15")

        End With
        psubmodListViewCreateICorD(alist, "I")

        alist = New ArrayList
        With alist
            .Add("Tx#")
            .Add("General Ledger")
            .Add("Description")
            .Add("Debit")
            .Add("Credit")
        End With
        psubmodListViewCreateICorD(alist, "C")

        alist = New ArrayList


        Dim dmTotalDebits As Decimal = 0
        Dim dmTotalCredits As Decimal = 0

        ModForm.qsubPBar(-1, almJVArray.Count + 2, "Creating Journal Voucher...")

        Dim i As Integer
        Dim jj As Decimal = 0
        ' The totals are recomputed here from the packed lines, not taken from
        ' modsubU05CreateTransactions.
        For i = 0 To almJVArray.Count - 1
            jj = jj + 1
            If jj Mod 100 = 0 Then
                ModForm.qsubPBar(jj)
                If bmCancelPBar Then
                    Exit For
                End If
            End If
            ' Refills the shared fields that are read below for this line.
            modsubAllocateUnpackJVArray(almJVArray(i))

            ' Any side other than "D" is counted as a credit.
            If smJournalDorC = "D" Then
                dmTotalDebits = dmTotalDebits + dmJournalAmount
            Else
                dmTotalCredits = dmTotalCredits + dmJournalAmount
            End If
            Dim sDebit As String = ""
            Dim sCredit As String = ""
            If smJournalDorC = "D" Then
                ' For example, 1234.5 shows as "1,234.50".
                sDebit = Format(dmJournalAmount, "#,##0.00")
                sCredit = ""
            Else
                sCredit = Format(dmJournalAmount, "#,##0.00")
                sDebit = ""
            End If

            With alist
                .Add((i + 1).ToString)    ' Col 1
                .Add(smJVGLNumber)        ' 2
                .Add(smJournalDescription) ' 3
                .Add(sDebit)            ' 4
                .Add(sCredit)          ' 5
            End With
            psubmodListViewCreateICorD(alist, "D")

            alist = New ArrayList

            salPage.Add("L06" & LB & (i + 1).ToString & LB & "L35" & LB & smJVGLNumber & LB & "L55" & LB & smJournalDescription & LB & "R20" & LB & sDebit & LB & "R20" & LB & sCredit)


        Next

        ' A cancel mid-loop drops everything and skips the totals and error reporting;
        ' alFASBErrors is still cleared at SkipAll.
        If bmCancelPBar Then
            almJVArray = New ArrayList
            alMLVColumnNames = New ArrayList
            MLVColumns = New ArrayList
            MLV = New ArrayList
            MLVText = ""
            GoTo SkipAll
        End If

        alist = New ArrayList
        Dim s As String = ""
        With alist
            .Add("")
            ' For example, debits of 500 and credits of 450 give "* Debits exceed Credits by
            ' 50.00"; equal totals leave s empty.
            If dmTotalDebits <> dmTotalCredits Then
                If dmTotalDebits > dmTotalCredits Then
                    s = "* Debits exceed Credits by " & Format(dmTotalDebits - dmTotalCredits, "#,##0.00")
                Else
                    s = "* Credits exceed Debits by " & Format(dmTotalCredits - dmTotalDebits, "#,##0.00")
                End If
            End If
            ' The imbalance note sits in the General Ledger column of the totals row.
            .Add(s)
            .Add("Journal Totals:")
            .Add(Format(dmTotalDebits, "#,##0.00"))
            .Add(Format(dmTotalCredits, "#,##0.00"))
        End With

        psubmodListViewCreateICorD(alist, "D")

        salPage.Add("L06" & LB & LB & "L35" & LB & s & LB & "L55" & LB & "Journal Totals:" & LB & "R20" & LB & Format(dmTotalDebits, "#,##0.00") & LB & "R20" & LB & Format(dmTotalCredits, "#,##0.00"))

        Dim errorSTR As String = ""

        ' errorSTR stays empty, and no message box appears, unless there is an imbalance or a
        ' rejected row.
        If s <> "" Then
            errorSTR = smFeed
            errorSTR = errorSTR & s & smFeed
            errorSTR = errorSTR & smFeed
        End If

        If alFASBErrors.Count <> 0 Then
            MLVText = MLVText & "*** ERROR LIST:" & smFeed & _
                alFASBErrors.Count & modfunPlural(alFASBErrors.Count, " Row", " Rows") & _
                " had an error and not included in journal posting file ***" & smFeed
            For i = 0 To alFASBErrors.Count - 1
                MLVText = MLVText & alFASBErrors(i) & smFeed
            Next
            ' The box shows all of MLVText, so the voucher title and posting dates appear above
            ' the error list.
            errorSTR = errorSTR + smFeed + MLVText + smFeed
        End If

        If errorSTR <> "" Then
            ModForm.qsubOK(errorSTR & ModForm.qfunPadForBiggerMsgBox(400), "Errors")
        End If

        ' The upload path is shown only when at least one line exists; it is read from
        ' sqModFullFileName after qsubFullFileName is called with samCompanies(0, 17).
        If almJVArray.Count > 0 Then
            ModForm.qsubFullFileName(samCompanies(0, 17))

            Dim smessage As String = "General Ledger posting records are in Upload File:"
            salPage.Add(smessage)
            salPage.Add(sqModFullFileName)
            MLVText = MLVText & smessage & smFeed
            MLVText = MLVText & sqModFullFileName & smFeed

        End If

SkipAll:
        ModForm.qsubPBar(-1, almJVArray.Count + 5)

        ' Cleared so the next run starts with no errors; they have already been reported above.
        alFASBErrors = New ArrayList

    End Sub

End Module
