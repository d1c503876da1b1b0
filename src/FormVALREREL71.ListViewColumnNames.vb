' Builds the column headers and the label rows of ListView1 for a schedule whose columns are
' linked by the formulas B through H. It clears the list, then picks each header's text from
' module flags, from the dincome/dexpense comparison, and from parsing record fields 4, 5 and 44.
' It then adds a letter row, an optional report title row and two label rows through the invoke
' helpers. Column widths are computed only when bIAmLoaded is False. The method also writes record
' field 14 and resets a FASB flag, so callers see those shared values change.
Partial Public Class FormVALREREL71
    Inherits MasterForm

    Private Sub psubSetLV1ColumnNames()

        ' Side effects on shared module state happen before any label work: record field 14
        ' becomes "1" and bFASBZERORATEOKAY is cleared on every call.
        moddata.samRecord(14) = "1"
        ModFASB.bFASBZERORATEOKAY = False

        ' Clearing first keeps repeated calls from stacking duplicate label rows.
        ModInvokeDelegates.ModInvokeListViewItemsClear(ListView1)

        Dim itmx As ListViewItem
        Dim t, itm, m, n As String
        With ListView1

            .Columns(0).Text = "Activity"
            .Columns(1).Text = "B=C+or-D"
            ' CDbl throws on a non-numeric field, and the catch keeps the neutral label. For
            ' example, 5.2 against 4.0 gives "B=C-D", and equal values give "B=C+D".
            Try 'premium vs discount instrument

                If CDbl(moddata.samRecord(5)) > CDbl(moddata.samRecord(4)) Then 'yld>coupon
                    .Columns(1).Text = "B=C-D"
                Else
                    .Columns(1).Text = "B=C+D"
                End If
            Catch ex As Exception
                .Columns(1).Text = "B=C+or-D"
            End Try

            ' Generic formula text appears unless the form is loaded or the data came from a file.
            ' In that case the live rate is shown, e.g. a dEIR of 0.0523 gives "E=PriorH*0.05230".
            If bIAmLoaded = False And bIamAfile = False Then
                .Columns(2).Text = "C=Par*Coupon"
            Else
                .Columns(2).Text = "C=Par*" & Trim(TboxRate.Text)

            End If


            ' D compares E with C for ordinary bonds and with F for convertibles. When dincome
            ' equals dexpense, the Else wording is used.
            If bDoingAConvertibleBond = False Then
                If dincome > dexpense Then
                    .Columns(3).Text = "D=E-C"

                Else
                    .Columns(3).Text = "D=C-E"

                End If
            Else : If dincome > dexpense Then
                    .Columns(3).Text = "D=E-F"

                Else
                    .Columns(3).Text = "D=F-E"

                End If

            End If

            If bIAmLoaded = False And bIamAfile = False Then
                .Columns(4).Text = "E=PriorH*EIR"
            Else
                .Columns(4).Text = "E=PriorH*" & Format(dEIR, "#0.00000")

            End If


            If bDoingAConvertibleBond = True Then
                If bIAmLoaded = False And bIamAfile = False Then
                    .Columns(5).Text = "F=Par*Constant"
                Else
                    .Columns(5).Text = "F=Par*" & Format(dConstantRate, "#0.00000")
                End If
            Else
                ' For non-convertibles, column F only gets a label, chosen by the marketing flag.
                If ModCustomer.bmMarketing = False Then
                    .Columns(5).Text = "F=Convertible"
                Else
                    .Columns(5).Text = "F"
                End If

            End If

            .Columns(6).Text = "G=PriorG-D"
            ' Ties between dexpense and dincome fall to "H=Par-G".
            If dexpense > dincome Then
                .Columns(7).Text = "H=Par+G"
            Else
                .Columns(7).Text = "H=Par-G"
            End If


            ' Straight-line mode overwrites columns 3 to 5 after every earlier choice, so it must
            ' stay last.
            If ModFASB.bmVALREREL72DoingStraightLine = True Then
                .Columns(3).Text = "D=Recognition"
                .Columns(4).Text = "E"
                .Columns(5).Text = "F"

            End If

        End With


        ' The first row repeats the column letters.
        itmx = ModListView.pfunLVNewWHITEFiller("Activity")


        With itmx
            .SubItems.Add("Days---------------")
            .SubItems.Add("C")
            .SubItems.Add("D")
            .SubItems.Add("E")
            .SubItems.Add("F")
            .SubItems.Add("G")
            .SubItems.Add("H")
        End With

        Dim p As String
        ' The extra title row is added only for reports. If both import flags are set, the "Cost:
        ' " prefix wins because it is assigned last.
        If bIWasCalledByReports = True Then
            p = moddata.samRecord(30)
            If bImportRecordisOID = True Then
                p = "OID: " & moddata.samRecord(30)
            End If
            If bImportRecordisIssueCosts = True Then
                p = "Cost: " & moddata.samRecord(30)
            End If

            itmx = ModListView.pfunLVNewWHITEFiller(p)
            With itmx
                .SubItems.Add(" ")
                If moddata.bmCostBasisAccounting = True Then
                    .SubItems.Add("Earned(calculated)")
                Else
                    .SubItems.Add(" ")
                End If
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
            End With
            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, itmx)
        End If

        ' t and m are the third added sub-items of the two label rows, while itm and n are the
        ' sixth. These are defaults that later branches override.
        t = "Discount"
        itm = t
        m = "Accretion"
        n = "Balance"

        ' "271" switches to premium wording, while "171" changes only m.
        If ModDocVALREREL.smUSCchoice = "271" Then
            t = "Premium"
            m = "Amortization"
        End If

        If ModDocVALREREL.smUSCchoice = "171" Then
            m = "Amortization"
        End If

        ' A field 44 other than 100 appends "& CallGain" to t but not to itm. An outer parse
        ' failure resets all three labels to discount wording. An inner failure keeps the premium
        ' or discount wording without the suffix.
        If bIAmLoaded = True Or ModDocVALREREL.bmUSCcrossapp = True Then

            Try 'premium vs discount instrument

                If CDbl(moddata.samRecord(5)) > CDbl(moddata.samRecord(4)) Then 'yld>coupon
                    t = "Premium"
                    itm = t
                    m = "Amortization"

                    Try 'same as below
                        If CDbl(moddata.samRecord(44)) <> 100 Then 'COSTBASIS
                            t = "Premium & CallGain"
                        End If
                    Catch ex As Exception

                    End Try
                Else
                    t = "Discount"
                    itm = t

                    Try 'same as above
                        If CDbl(moddata.samRecord(44)) <> 100 Then 'COSTBASIS
                            t = "Discount & CallGain"
                        End If
                    Catch ex As Exception

                    End Try
                End If


            Catch ex As Exception
                t = "Discount"
                itm = t
                m = "Accretion"

            End Try
        End If

        ' Equal fields 5 and 4 with field 44 other than 100 switch to call wording, and G then
        ' accumulates as PriorG+D. The H sign follows field 44, e.g. 102 gives "H=Par+G" and 98
        ' gives "H=Par-G". Any parse failure leaves the earlier labels.
        Try 'yld vs coupon and cost basis may not parse
            If CDbl(moddata.samRecord(5)) = CDbl(moddata.samRecord(4)) Then 'yld=coupon

                If CDbl(moddata.samRecord(44)) <> 100 Then 'COSTBASIS
                    If bIAmLoaded = True Or ModDocVALREREL.bmUSCcrossapp = True Then
                        t = "Call"
                        itm = t
                        m = "Recognition"
                        n = "Recognized"
                        ListView1.Columns(6).Text = "G=PriorG+D"

                        If CDbl(moddata.samRecord(44)) > 100 Then 'COSTBASIS
                            ListView1.Columns(7).Text = "H=Par+G"

                        Else
                            ListView1.Columns(7).Text = "H=Par-G"

                        End If

                    End If


                End If
            End If
        Catch ex As Exception

        End Try

        itmx = ModListView.pfunLVNewWHITEFiller("Accrual days,")




        With itmx
            .SubItems.Add("Coupon Interest")
            .SubItems.Add("Interest at")
            .SubItems.Add(t)
            .SubItems.Add("Interest at")

            ' Each branch adds exactly one cell, so later sub-items keep their positions.
            If bDoingAConvertibleBond = False Then
                If ModCustomer.bmMarketing = False Then
                    .SubItems.Add("N/A")
                Else
                    .SubItems.Add("")
                End If

            Else
                .SubItems.Add("Interest at")

            End If

            .SubItems.Add(itm)

            If moddata.bmUseCostBasis = False Then
                .SubItems.Add("Book")
            Else
                .SubItems.Add("Cost Basis")
            End If

            ' This runs after all sub-items exist, so indexes 4 and 5 are valid.
            If ModFASB.bmVALREREL72DoingStraightLine = True Then
                itmx.SubItems(4).Text = "Rate"
                itmx.SubItems(5).Text = "Reduction"
            End If

        End With
        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, itmx)


        itmx = ModListView.pfunLVNewWHITEFiller("Month'Year")
        With itmx
            ' On a parse failure an empty cell is still added, so the columns stay aligned.
            Try ' add or sub
                If CDbl(moddata.samRecord(5)) > CDbl(moddata.samRecord(4)) Then 'yld>coupon
                    .SubItems.Add("minus Column D")
                Else
                    .SubItems.Add("plus Column D")
                End If


            Catch ex As Exception
                .SubItems.Add("")
            End Try

            .SubItems.Add("Coupon rate")
            .SubItems.Add(m)
            .SubItems.Add("Effective rate")


            ' Both branches add an empty cell; only the slot matters for alignment.
            If bDoingAConvertibleBond = False Then
                If ModCustomer.bmMarketing = False Then
                    .SubItems.Add("")
                Else
                    .SubItems.Add("")
                End If

            Else
                .SubItems.Add("Constant rate")

            End If


            .SubItems.Add(n)


            ' bmUseCostBasis pairs "Book"/"Value" or "Cost Basis"/"Book Value" across the two
            ' rows.
            If moddata.bmUseCostBasis = False Then
                .SubItems.Add("Value")
            Else
                .SubItems.Add("Book Value")
            End If

            If ModFASB.bmVALREREL72DoingStraightLine = True Then
                itmx.SubItems(4).Text = "change"
                itmx.SubItems(5).Text = "to Par"
            End If

        End With
        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, itmx)


        ' The report number is set immediately before the width call.
        If bIAmLoaded = False Then
            ModListView.imRVWidthReportNumber = 1
            ModListView.modLVsubgetReportWidths(ListView1)

        End If

    End Sub




End Class
