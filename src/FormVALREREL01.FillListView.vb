' Builds the loan amortization table in ListView1 from the values in the shared moddata.samRecord,
' along with a set of cmChar-joined text lines in ModListView.alGraph. The current record is
' packed into a header string and handed to ModFASBUSCLoans.modfunFASBLoanPaymentStream. Each
' packed record that comes back is unpacked into samRecord in turn and becomes one payment row,
' with extra rows for rate changes, paydowns, payment changes, annual subtotals and totals.
' Because unpacking overwrites the shared record, a packed snapshot is taken first and unpacked
' again at the end. When the stream reports errors in ModFASB.alFASBErrors, that text is shown
' instead of the table, and the list is cleared afterwards.
Partial Public Class FormVALREREL01
    Inherits MasterForm

    Private Sub psubFillListView()
        ' Used only in import mode. Indexes 1 to 4 sum, for each payment since the last annual
        ' row, field 2, the interest part sa(1), the principal part and sa(2). They are written
        ' out and zeroed at each year boundary.
        Dim taccumbeginprin(5) As Double 'tracks annual subtotals for import

        ' There is no Finally block, so the cursor, the BeginUpdate and qsubDoing are undone only
        ' if execution reaches the closing steps at the end of the method.
        Cursor = System.Windows.Forms.Cursors.WaitCursor


        ' Paired with ModInvokeListViewEndUpdate near the end, so the list repaints once after all
        ' rows are added.
        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)

        qsubDoing(True, "Calculating")
        Dim ix As Integer = 0
        ' Starts as the single packed header record passed to the stream function, then is
        ' replaced by the list of packed records that the function returns.
        Dim alPlain As New ArrayList  '11/26/2019 handle ibquestfcurrentIBRrate pass back
        ' Snapshot of the whole shared record. The loop unpacks every payment into
        ' moddata.samRecord and overwrites these values, so this string is unpacked again at the
        ' end to put the caller's record back.
        Dim samsave As String = moddata.modPack()
        Dim smsaveRateBEGIN As String = moddata.samRecord(16)
        Dim smsaveRateBEGINIR As String = moddata.samRecord(30) 'this is a string (array)
        ' Outside import mode, the header record starts with the literal "Me" as its description
        ' field.
        Dim smFileDesc As String = "Me" & moddata.cmChar
        If bIWasCalledByImport = True Then
            'change ".. C¬10.00  ..
            'to    ".. C10.00   ..
            smFileDesc = moddata.samRecord(30) 'this is user desc
            ' In import mode the description is the user text from field 30. A single trailing "*"
            ' is cut off and the rest trimmed, so "Loan A *" becomes "Loan A". A one-character
            ' description is kept as it is, even "*".
            Dim sd1 As String = smFileDesc
            If Len(sd1) > 1 Then
                Try
                    If sd1.Substring(Len(sd1) - 1, 1) = "*" Then 'meaning constantprincipal
                        smFileDesc = Trim(sd1.Substring(0, Len(sd1) - 1))
                    End If
                Catch
                    smFileDesc = moddata.samRecord(30)
                End Try
            End If
            smFileDesc = smFileDesc & moddata.cmChar
        End If

        ' Field 20 gets suffixes before it is packed. In import mode, frequency "12" with field 51
        ' "365" and field 52 "0" gives "12-365". Field 51 "360" with field 52 "500" gives
        ' "12-360-C", and field 2 becomes "500". "360" with 0 stays "12". A non-numeric field 52
        ' throws at the CDbl, because And does not short-circuit, which leaves the plain
        ' frequency.
        If bIWasCalledByImport = True Then
            Try
                moddata.samRecord(20) = sOriginalPaymentsPerYear
                If moddata.samRecord(51) = "360" And CDbl(moddata.samRecord(52)) = 0 Then

                Else
                    moddata.samRecord(20) = moddata.samRecord(20) & "-" & moddata.samRecord(51)
                End If
                If (CDbl(moddata.samRecord(52)) > 0) Then
                    moddata.samRecord(20) = moddata.samRecord(20) & "-C"
                    moddata.samRecord(2) = moddata.samRecord(52)
                End If

            Catch ex As Exception
                'pass
            End Try
        Else
            ' Outside import mode, a positive field 52 appends "-360-C" (for example "12" becomes
            ' "12-360-C") and replaces field 2 with field 52. A non-numeric field 52 is silently
            ' ignored.
            Try
                If (CDbl(moddata.samRecord(52)) > 0) Then
                    moddata.samRecord(20) = moddata.samRecord(20) & "-360-C"
                    moddata.samRecord(2) = moddata.samRecord(52)
                End If
            Catch
            End Try
        End If

        ' The header fields are positional. This order, including the two single-space
        ' placeholders, decides which value sits in each cmChar-separated slot of the record sent
        ' to the stream function, so reordering these lines changes what lands in each slot.
        smFileDesc = smFileDesc & moddata.samRecord(3) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(7) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(4) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(5) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(19) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(1) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(2) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(20) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(17) & moddata.cmChar
        smFileDesc = smFileDesc & " " & moddata.cmChar
        smFileDesc = smFileDesc & " " & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(31) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(32) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(36) & moddata.cmChar

        alPlain.Add(smFileDesc)
        ' The returned list replaces alPlain. Each element is later unpacked as one record, and
        ' element 0 is also used to reload the record before the column names are set.
        alPlain = ModFASBUSCLoans.modfunFASBLoanPaymentStream("12/31/2199", False, alPlain, 0)

        ' A list holding only its first entry counts as no errors. The message is shown when more
        ' entries exist or no records came back; in that case no table or graph lines are built,
        ' but the closing restore steps still run.
        If ModFASB.alFASBErrors.Count > 1 Or alPlain.Count = 0 Then
            smFileDesc = moddata.smFeed
            If ModFASB.alFASBErrors.Count > 1 Then
                Dim ic As Integer
                For ic = 1 To ModFASB.alFASBErrors.Count - 1 'error 1 is title
                    smFileDesc = smFileDesc & CStr(ModFASB.alFASBErrors(ic)) & moddata.smFeed
                Next
            Else
                smFileDesc = "Unable to create payment stream." & moddata.smFeed
            End If

            ' The F6 label stays hidden unless alGraph ends up with more than two lines.
            LabelF6.Visible = False

            psubdisplayerror(smFileDesc)
            ' Puts "?" in the EIRC box, so no earlier result remains on screen after a failed
            ' stream.
            TboxEIRC.Text = "?"
        Else
            Try
                ' Loads the first returned record into samRecord, then writes back the saved field
                ' 30 so its earlier text survives the unpack. A failure here is ignored.
                moddata.modUnpack(alPlain(0))
                moddata.samRecord(30) = smsaveRateBEGINIR
            Catch

            End Try
            ' This call must leave at least iGraph+2 rows in ListView1, because the category line
            ' below reads rows iGraph and iGraph+1 outside any Try.
            psubSetLV1ColumnNames()
            ModListView.alGraph = New ArrayList
            Dim Sline As String = ""


            Dim iGraph As Integer = 0 'assume they have a beginning loan balance to skip

            'create column for Totals if necessary
            If bIWasCalledByImport = True Then 'then we inserted a beginning balance line..
                iGraph = 1
            End If

            ' Category line for the graph: "C", the first-column text of row iGraph+1, then the
            ' fixed labels Desc, Count and P+I Flow.
            Sline = "C" & moddata.cmChar & ListView1.Items(iGraph + 1).SubItems(0).Text & moddata.cmChar & "Desc" & moddata.cmChar & "Count"
            Sline = Sline & moddata.cmChar & "P+I Flow"

            Dim ic As Integer

            ' Columns 2 to 7 join the texts of the two heading rows with a space, so "A" over "B"
            ' in one column gives "A B".
            For ic = 2 To 7
                Sline = Sline & moddata.cmChar & ListView1.Items(iGraph).SubItems(ic).Text
                Sline = Sline & " " & ListView1.Items(iGraph + 1).SubItems(ic).Text
            Next


            ModListView.alGraph.Add(Sline)  'the first column of the graph starts with letter "C" meaning Category


            'fill in the first line
            ModListView.imGraphInputLV2Highlight = 5
            Dim smCol As String = "(" & Format(dprincipal + dexpense - dincome, "#,##0.00") & ")"
            Dim smQ As String = " "
            ' In import mode the first cell describes the payment basis. Field 52 of 0 keeps " of
            ' P&I". A value below 1 becomes a five-decimal percentage (0.025 gives "2.50000%"). A
            ' value of 1 or more is shown as a constant principal amount. Field 50 "T" overrides
            ' all of these with " of Interest only". A non-numeric field 52 throws here outside
            ' any Try.
            If bIWasCalledByImport = True Then
                smQ = "PaysPerYear: " & moddata.samRecord(44)
                Dim s62percentP As String = " of P&I"
                If CDbl(moddata.samRecord(52)) = 0 Then
                    'pass
                Else
                    If CDbl(moddata.samRecord(52)) < 1 Then
                        s62percentP = " of Principal % Reduction: " & Format(CDbl(moddata.samRecord(52)) * 100, "#0.00000") & "%"
                    Else
                        s62percentP = " of Constant Principal: " & moddata.samRecord(52)
                    End If
                End If
                If moddata.samRecord(50) = "T" Then
                    s62percentP = " of Interest only"
                End If
                smQ = smQ & s62percentP

            End If
            ' The opening row's second column is left blank.
            smCol = " "
            Dim lvi As ListViewItem
            ' Like every row this method adds, the opening row carries seven subitems, because the
            ' graph lines and the final "T" line read subitems 1 to 7 by index.
            lvi = ModListView.pfunLVNewWHITEFiller(smQ)
            With lvi
                .SubItems.Add(smCol)
                lvi.SubItems.Add("BeginRate: " & moddata.samRecord(1))
                lvi.SubItems.Add(" ")
                lvi.SubItems.Add("BeginEIR: " & moddata.samRecord(16))
                lvi.SubItems.Add(Format((dprincipal), "#,##0.00"))
                ' When loan fees count as principal, subitem 6 repeats the principal instead of
                ' showing the deferral.
                If bmFASBLoanFeesAreInsteadPrincipal = True Then
                    lvi.SubItems.Add(Format((dprincipal), "#,##0.00"))
                Else
                    lvi.SubItems.Add(Format((ddeferral), "#,##0.00"))
                End If

                lvi.SubItems.Add(Format((dadjustedprincipal), "#,##0.00"))
            End With
            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
            ' Grand totals over the payment records processed, printed on the "Totals:" row after
            ' the last record.
            Dim tPrinPayments As Double = 0
            Dim tInterestpayments As Double = 0
            Dim tAmortizations As Double = 0
            Dim tadjustedprincipal As Double = 0

            ' bIneedmsg and the smnew strings remember the most recent rate change, so the footer
            ' rows after the totals can repeat it.
            Dim bIneedmsg As Boolean = False
            Dim dstartrate As Double = 0
            Dim dnewrate As Double = 0
            Dim smnewrate As String = ""
            Dim smnewrateBEGINIR As String = ""
            Dim sMsgconstantbalance As String = ""
            ' Term used for the "Mo n/remaining" labels: dterm, else field 7 if it parses, else 0.
            ' A balloon term then overrides it: dtermballoon if set, otherwise field 17 when it is
            ' positive and either shorter than the term or the term is 0. For example, dterm 360
            ' with field 17 of 60 gives 60, while a balloon of exactly 1 is ignored. Field 17 is
            ' converted outside any Try, so it must be numeric.
            dOurTerm = dterm

            If dOurTerm = 0 Then
                Try
                    dOurTerm = CDbl(samRecord(7)) 'just in case user did not set an import term for unknown
                Catch exz As Exception
                    dOurTerm = 0
                End Try
            End If
            Dim dmyterm As Double = dtermballoon         'ballooned terms
            If dmyterm = 0 Then
                If CDbl(samRecord(17)) > 0 Then
                    If dOurTerm = 0 Or CDbl(samRecord(17)) < dOurTerm Then
                        dmyterm = CDbl(samRecord(17))
                    End If
                End If
            End If
            If dmyterm > 1 Then
                'balloon gives a new term
                dOurTerm = dmyterm 'from LoanTerms.dtermBalloon
            End If


            ' Set in import mode when a payment closes a year or the stream ends, and cleared once
            ' the annual row is written.
            Dim bNeedoutputPayChangeInBalloonEngi As Boolean = False

            ' Each record is unpacked into the shared samRecord, so every samRecord read in the
            ' body refers to the current payment. Any exception inside an iteration is swallowed;
            ' it drops the rest of that iteration's rows and sums, and the loop moves on.
            For ix = 0 To alPlain.Count - 1
                Try
                    moddata.modUnpack(alPlain(ix))

                    dstartrate = CDbl(samRecord(1))
                    ' The first record sets the baseline rate and replaces smsaveRateBEGIN. With
                    ' adjustment enabled, a rate-change row appears only when a later record's
                    ' rate differs from the last rate seen.
                    If ix = 0 Then
                        dnewrate = dstartrate
                        smsaveRateBEGIN = samRecord(16)
                    End If
                    ' Field 22 holds backslash-separated parts. Part 0 is label text, part 1 is
                    ' summed as interest, part 2 is summed as adjusted principal, and an optional
                    ' part 3 holds coded day/term text. With fewer than three parts, the lookups
                    ' below throw and the record is skipped.
                    Dim sa() As String = Split(moddata.samRecord(22), "\")

                    Dim sAmort As String = sa(0)
                    ' Zero padding for payment numbers: Format(7, "000") gives "007", or "07" when
                    ' the term is under 100.
                    Dim sPlace As String = "000"
                    If dOurTerm < 100 Then
                        sPlace = "00"
                    End If
                    Dim bIneedTYPEofCHANGE As Boolean = False
                    Dim sMsg As String = ""
                    Dim smline2add As String = " @ 30/360"
                    ' The suffix is built from the first two characters of part 3 and the next
                    ' three, so "31365" gives " @ 31/365". A part shorter than five characters
                    ' leaves the suffix empty, and without part 3 it stays " @ 30/360".
                    If UBound(sa) > 2 Then 'normal time it contains the dtermCON
                        'as a code it says what dayofmonth and termtopay
                        Try
                            smline2add = " @ " & sa(3).Substring(0, 2) & "/" & sa(3).Substring(2, 3)
                        Catch ex As Exception
                            smline2add = ""
                        End Try
                    End If
                    ' With rate adjustment enabled, a rate that differs from the previous record
                    ' marks the label with "*", stores the change for the footer, and inserts a
                    ' "*Start using" row ahead of this payment's row. The pay column is filled
                    ' only for frequency code "26".
                    If bFASBAllowLoanRateAdjustment = True Then
                        If dnewrate <> CDbl(samRecord(1)) Then
                            sMsg = "*"
                            sMsgconstantbalance = sMsg & sAmort & " Changes"
                            bIneedmsg = True
                            dnewrate = CDbl(samRecord(1))
                            smnewrate = samRecord(1)
                            smnewrateBEGINIR = samRecord(16)
                            lvi = ModListView.pfunLVNewWHITEFiller("*Start using")
                            With lvi
                                If moddata.samRecord(20) = "26" Then
                                    .SubItems.Add("New Pay " & moddata.samRecord(34))
                                Else
                                    .SubItems.Add(" ")
                                End If
                                .SubItems.Add("New Rate " & smnewrate & "%")
                                .SubItems.Add(" ")
                                .SubItems.Add("New EIR " & smnewrateBEGINIR & "%")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .BackColor = ModColor.ModColorST1
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                        End If
                    End If


                    ' For files, the label is the part-0 text, "  # ", the payment number and the
                    ' day/term suffix. Otherwise code "26" gives "Mo 005 " plus the part-0 text,
                    ' and other codes give the number and the count remaining; for example, term
                    ' 360 at the fifth record gives "Mo 005/355".
                    If bIamAfile = True Then
                        sMsg = sMsg & sAmort

                        sMsg = sMsg & "  # " & Format((ix + 1), "#0") & smline2add


                    Else 'We are formatting the amortization stream here
                        If moddata.samRecord(20) = "26" Then
                            sMsg = sMsg & "Mo " & Format((ix + 1), sPlace) & " " & sAmort
                        Else
                            sMsg = sMsg & "Mo " & Format((ix + 1), sPlace) & "/" & Format((CInt(dOurTerm) - (ix + 1)), sPlace)
                        End If


                    End If

                    ' The principal part comes from field 24. When fees count as principal, it is
                    ' field 2 minus the interest part instead, so 1,000.00 less 250.00 gives
                    ' 750.00.
                    Dim dprinP As Double = CDbl(samRecord(24))
                    If bmFASBLoanFeesAreInsteadPrincipal = True Then
                        dprinP = CDbl(samRecord(2)) - CDbl(sa(1))
                    End If

                    lvi = ModListView.pfunLVNewWHITEFiller(sMsg)
                    With lvi
                        .SubItems.Add(samRecord(2)) '(dw)
                        .SubItems.Add(sa(1))
                        .SubItems.Add(Format(dprinP, "#,##0.00"))
                        .SubItems.Add(sa(2))
                        .SubItems.Add(samRecord(19))
                        .SubItems.Add(samRecord(26))

                        .SubItems.Add(samRecord(27))
                        If bIneedTYPEofCHANGE = True Then

                            lvi.BackColor = ModColor.ModColorST1


                        End If

                    End With
                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                    ' The year-end test looks at the first three letters of the label, so only
                    ' labels beginning with "DEC" (any case) close a year; a "*" or "Mo " prefix
                    ' prevents a match. The last record also closes the year. Or does not
                    ' short-circuit, so a label under three characters throws after the sums were
                    ' added, and no annual row follows.
                    If bIWasCalledByImport = True Then
                        Try
                            taccumbeginprin(1) += CDbl(samRecord(2))
                            taccumbeginprin(2) += CDbl(sa(1))
                            taccumbeginprin(3) += dprinP
                            taccumbeginprin(4) += CDbl(sa(2))
                            If UCase(sMsg.Substring(0, 3)) = "DEC" Or (ix = alPlain.Count - 1) Then
                                bNeedoutputPayChangeInBalloonEngi = True
                                'giving an annual summary ..
                            End If
                        Catch

                        End Try

                    End If

                    ' Reads back the payment row just added. A label containing "/" is reworded
                    ' for the graph ("Mo 005/355" becomes "PmtMo 005 ToGo355"); other labels are
                    ' used unchanged.
                    Dim slasti As String = ListView1.Items(ListView1.Items.Count - 1).SubItems(0).Text
                    Dim slasti2 As String = slasti
                    Try
                        'default is PmtNumber
                        Dim sa2() As String = Split(slasti2, "/")
                        If UBound(sa2) > 0 Then
                            slasti = "Pmt" & sa2(0) & " ToGo" & sa2(1)
                        End If
                    Catch
                        slasti = slasti2
                    End Try

                    ' Graph line for each payment: "1", the reworded label, the original label,
                    ' "0", then the seven subitem texts of that row.
                    Sline = "1" & moddata.cmChar & slasti & moddata.cmChar & slasti2 & moddata.cmChar & "0" 'null says this amortpayment counts to production
                    Dim iall As Integer = 0
                    iall = 1
                    'for totals do we really want +/- principal? ' I think no, bec a total can be added or subtracted
                    'When adding debits and credit amounts. But when examining the total 
                    'impact on interest, should it be presumed that they are
                    'contra to each other? probably so.
                    For iall = 1 To 7
                        Sline = Sline & moddata.cmChar & ListView1.Items(ListView1.Items.Count - 1).SubItems(iall).Text
                    Next
                    ModListView.alGraph.Add(Sline) 'toend may mean twelve lines if done monthly for year. whatever


                    ' Grand totals are added for every record that reaches this point, in import
                    ' mode or not.
                    tPrinPayments += CDbl(samRecord(2))
                    tInterestpayments += CDbl(sa(1))
                    tAmortizations += dprinP
                    tadjustedprincipal += CDbl(sa(2))

                    ' Optional rows follow the payment row: a paydown row when field 37 is
                    ' positive (field 38 gives the EIR and an optional new rate), a rate-change
                    ' row from field 39, and a payment-change row from field 64. Each sits in its
                    ' own Try, so a short or malformed field drops only that row.
                    If bAllowFASBLoanPaydown = True Then
                        Try
                            If CDbl(moddata.samRecord(37)) > 0 Then
                                Dim APaydown() As String = Split(samRecord(38), "\")
                                Dim sPaydownEIR As String = APaydown(0)
                                Dim sNewRate As String = ""
                                If UBound(APaydown) > 0 Then
                                    If APaydown(1) <> "" Then
                                        sNewRate = APaydown(1)
                                    End If
                                End If

                                lvi = ModListView.pfunLVNewWHITEFiller("   Paydown portion=")
                                With lvi
                                    .SubItems.Add(moddata.samRecord(37))
                                    .SubItems.Add(" ")
                                    .SubItems.Add(sPaydownEIR)
                                    If sNewRate <> "" Then
                                        .SubItems.Add("New EIR " & sNewRate & "%")
                                    Else
                                        .SubItems.Add(" ")
                                    End If
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                            End If
                        Catch

                        End Try

                        Try
                            'you may get ".. 2.0034\ .. there should always be a separator
                            If Trim(moddata.samRecord(39)) <> "" Then
                                Dim APaydown() As String = Split(moddata.samRecord(39), "\") 'rateEIR when old pay changes by a new rate
                                'could make line "rateEIR_\dtermCON,dAccumOffset"
                                lvi = ModListView.pfunLVNewWHITEFiller("   Rate Change=") ' AT TERM BALANCE
                                With lvi
                                    ' Compares the text field with the number 0 through implicit
                                    ' conversion. The new pay from part 2 is shown only when field
                                    ' 52 is zero, so in that case part 2 must exist or the row is
                                    ' dropped.
                                    If samRecord(52) = 0 Then
                                        'when we print a rate change that was computed to fit any factor below the current amount.
                                        'then just print the EIR change
                                        .SubItems.Add("New Pay " & APaydown(2))
                                    Else
                                        .SubItems.Add(" ")
                                    End If
                                    .SubItems.Add("New Rate " & APaydown(0) & "%") '# is PaymentNumber
                                    .SubItems.Add(" ")
                                    If APaydown(1) <> "" Then
                                        .SubItems.Add("New EIR " & APaydown(1) & "%")
                                    Else
                                        .SubItems.Add(" ")
                                    End If
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")

                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                            End If
                        Catch
                        End Try
                        Try
                            'you may get ".. 2.0034\ .. there should always be a separator
                            If Trim(moddata.samRecord(64)) <> "" Then
                                Dim APaychange() As String = Split(moddata.samRecord(64), "\") 'rateEIRPAy\dtermAT
                                'could make line "rateEIR_\dtermCON,dAccumOffset"
                                lvi = ModListView.pfunLVNewWHITEFiller("  Payment Change=")
                                With lvi
                                    If samRecord(52) = 0 Then
                                        .SubItems.Add("New Pay " & APaychange(2))
                                    Else
                                        .SubItems.Add(" ")
                                    End If
                                    .SubItems.Add("Rate " & APaychange(0) & "%")
                                    .SubItems.Add(" ")
                                    If APaychange(1) <> "" Then
                                        .SubItems.Add("New EIR " & APaychange(1) & "%")
                                    Else
                                        .SubItems.Add(" ")
                                    End If
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")

                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                            End If
                        Catch
                        End Try
                    End If
                    ' The annual subtotal row comes after any paydown and change rows of the
                    ' closing payment. The title adds characters 5 to 8 of the label, so "DEC 2021
                    ' # 12" gives "Annual Totals 2021"; a shorter label keeps the plain title. The
                    ' sums are then zeroed for the next year.
                    If bNeedoutputPayChangeInBalloonEngi = True Then
                        bNeedoutputPayChangeInBalloonEngi = False
                        Dim sSubTitle As String = "Annual Totals"
                        Try
                            sSubTitle = sSubTitle & " " & sMsg.Substring(4, 4)

                        Catch

                        End Try
                        lvi = ModListView.pfunLVNewWHITEFiller(sSubTitle)
                        With lvi
                            .SubItems.Add(Format(taccumbeginprin(1), "#,##0.00")) 'accumulated 
                            .SubItems.Add(Format(taccumbeginprin(2), "#,##0.00")) 'accumulated 
                            .SubItems.Add(Format(taccumbeginprin(3), "#,##0.00")) 'accumulated 
                            .SubItems.Add(Format(taccumbeginprin(4), "#,##0.00")) 'accumulated 

                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .BackColor = ModColor.ModColorST2
                        End With
                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(lvi, 3, "3", False))

                        taccumbeginprin(1) = 0
                        taccumbeginprin(2) = 0
                        taccumbeginprin(3) = 0
                        taccumbeginprin(4) = 0

                    End If



                    ' At the last record the totals row is added. If any rate change occurred,
                    ' footer rows follow that repeat the last change message, the payment (only
                    ' for code "26" with a positive field 2), the rate and the EIR.
                    If ix = alPlain.Count - 1 Then
                        'ok have it create a last TOTALS line
                        lvi = ModListView.pfunLVNewWHITEFiller("Totals:")
                        With lvi
                            .SubItems.Add(Format(tPrinPayments, "#,##0.00")) 'accumulated 
                            .SubItems.Add(Format(tInterestpayments, "#,##0.00"))
                            .SubItems.Add(Format(tAmortizations, "#,##0.00"))
                            .SubItems.Add(Format(tadjustedprincipal, "#,##0.00"))
                            .SubItems.Add(Format(" ", ""))
                            .SubItems.Add(Format(" ", ""))
                            .SubItems.Add(Format(" ", ""))
                            .BackColor = ModColor.ModColorST2
                        End With
                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(lvi, 3, "3", False))

                        If bIneedmsg = True Then
                            lvi = ModListView.pfunLVNewWHITEFiller(sMsgconstantbalance)

                            With lvi
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                            If samRecord(20) = "26" Then
                                If CDbl(samRecord(2)) > 0 Then
                                    lvi = ModListView.pfunLVNewWHITEFiller("*Payment " & samRecord(34))

                                    With lvi
                                        .SubItems.Add(" ")
                                        .SubItems.Add(" ")
                                        .SubItems.Add(" ")
                                        .SubItems.Add(" ")
                                        .SubItems.Add(" ")
                                        .SubItems.Add(" ")
                                        .SubItems.Add(" ")
                                    End With
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                End If
                            End If
                            lvi = ModListView.pfunLVNewWHITEFiller("*New Rate " & smnewrate)
                            With lvi
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                            lvi = ModListView.pfunLVNewWHITEFiller("*New EIR: " & smnewrateBEGINIR)
                            With lvi
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                        End If


                        Exit For
                    End If
                Catch
                    'SKIPT
                End Try

            Next

            ' Field 36 here comes from the last unpacked payment record, not from the caller's
            ' restored record. The label is the text from modFunGetAlphaMonth plus the text from
            ' position 6 on, for example "2030" from "03/15/2030". Any failure drops the row.
            If moddata.samRecord(36) <> "" Then
                Try
                    lvi = ModListView.pfunLVNewWHITEFiller("EarlyPayoff:" & moddata.modFunGetAlphaMonth(moddata.samRecord(36)) & ", " & moddata.samRecord(36).Substring(6))
                    With lvi
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                    End With
                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)

                Catch

                End Try
            End If

            ' More than two lines means the category line plus at least two payment lines. The "T"
            ' line takes columns 1 to 4 from whatever row is currently last, which is the Totals
            ' row only when no footer or payoff row follows it. Columns 5 to 7 come from row 3
            ' with "SKIPT" appended.
            If ModListView.alGraph.Count > 2 Then
                Sline = "T" & moddata.cmChar & "Totals" & moddata.cmChar & " " & moddata.cmChar & "0"
                For ic = 1 To 7
                    Dim tt As String
                    If ic > 4 Then
                        tt = ListView1.Items(3).SubItems(ic).Text & "SKIPT"
                    Else

                        tt = ListView1.Items(ListView1.Items.Count - 1).SubItems(ic).Text
                    End If
                    Sline = Sline & moddata.cmChar & tt
                Next

                ModListView.alGraph.Add(Sline)
                'only if i want totals.
                LabelF6.Visible = True
            Else
                ' With too few lines, the graph data is discarded so no partial graph remains.
                ModListView.alGraph = New ArrayList
                LabelF6.Visible = False
            End If


        End If

        ' These steps run after both the error path and the table path: the errors are cleared,
        ' the caller's record is unpacked from the snapshot, updating ends, and the F2/F3 labels
        ' and menus are turned on.
        ModFASB.alFASBErrors = New ArrayList
        alPlain = New ArrayList  '11/26/2019 handle ibquestfcurrentIBRrate pass back
        moddata.modUnpack(samsave)
        ' Applied after the unpack, so the restored record carries smsaveRateBEGIN, which holds
        ' the first payment's field 16 whenever the loop ran.
        moddata.samRecord(16) = smsaveRateBEGIN
        ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)
        ListView1.Refresh()
        qsubDoing(False, "")

        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        LabelF2.Visible = True
        LabelF3.Visible = True
        mMenuF2.Enabled = True
        mMenuF3.Enabled = True
        ' The open and copy menus follow the F2 and F3 entries, both of which were just enabled.
        menuFileOpen.Enabled = mMenuF2.Enabled
        menuFileCopy.Enabled = mMenuF3.Enabled

        ModListView.psubListViewSetHorizontalBar(ListView1, LBar2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

End Class
