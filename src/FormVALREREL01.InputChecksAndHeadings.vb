' Checks the loan inputs held in the samRecord string array and builds the header rows of the
' amortization list view. psubSetVariables parses principal, rate, term and payment into
' module-level doubles, then balloon term, income, expense, EIR override and repricing fields. It
' writes normalized text back into samRecord and collects each problem as a message ending in
' smFeed; an empty result means every check passed. psubSetLV1ColumnNames reads dincome, dexpense
' and samRecord values left by that validation to choose formulas and labels, so it should run
' after psubSetVariables.
Partial Public Class FormVALREREL01
    Inherits RENLAVO.MasterForm

#Region "moduleLevel"
#End Region

#Region "generalsubs"
    ''' <summary>
    ''' Returns the accumulated error text. A skip code of "B", "R", "T" or "P" leaves principal,
    ''' rate, term or payment respectively at its current value instead of reparsing it.
    ''' </summary>
    Private Function psubSetVariables(ByVal sskip As String) As String
        If bmUSCcrossapp = False Then
            psubSetSamRecord()
        End If

        Dim sreturn As String = ""
        ' Cleared on every call so the flag reflects only the current inputs; it is set again only
        ' if full validation reaches the balloon test below.
        bFASBisBalloon = False

        If UCase$(sskip) <> "B" Then
            If modfunVALRERELTestField(samRecord(19), 19, "#,##0.00") = True Then
                dprincipal = CDbl(samRecord(19))
            Else
                dprincipal = 0.0#
                sreturn = sreturn & "Invalid Principal" & smFeed
            End If
        End If

        If UCase$(sskip) <> "R" Then
            If modfunVALRERELTestField(samRecord(1), 1, "#0.00000") = True Then
                dnoterate = CDbl(samRecord(1))
            Else
                dnoterate = 0.0#
                sreturn = sreturn & "Invalid Rate" & smFeed
            End If
        End If


        If UCase$(sskip) <> "T" Then
            If modfunVALRERELTestField(samRecord(7), 7, "#0") = True Then
                dterm = CDbl(samRecord(7))
            Else
                dterm = 0.0#
                ' When samRecord(20) is "26" the term is reported as a number of payments,
                ' matching the wording used for that record type in the balloon check below.
                If samRecord(20) = "26" Then
                    sreturn = sreturn & "Invalid number of Payments" & smFeed
                Else
                    sreturn = sreturn & "Invalid Term" & smFeed
                End If
            End If
        End If

        If UCase$(sskip) <> "P" Then
            If modfunVALRERELTestField(samRecord(2), 2, "#,##0.00") = True Then
                dpayment = CDbl(samRecord(2))
            Else
                dpayment = 0.0#
                sreturn = sreturn & "Invalid Payment" & smFeed
            End If
        End If

        ' The constant principal is only validated here, not stored; blank is allowed, and
        ' non-numeric text is caught through the CDbl failure.
        If Trim$(TBoxConstantPrincipal.Text) <> "" Then
            Try
                If CDbl(TBoxConstantPrincipal.Text) < 0 Then
                    sreturn = sreturn & "Constant Principal $ or % can not be Negative." & smFeed
                End If
            Catch e As Exception
                sreturn = sreturn & "Invalid Constant Principal $ or %" & smFeed
            End Try
        End If

        ' The buttons are tested in order, so a later checked one wins; RB1 is tested last and
        ' overrides the rest, and with none checked the value stays 1.
        dTermForCalcs = 1
        If RB3.Checked = True Then
            dTermForCalcs = 3
        End If
        If RB4.Checked = True Then
            dTermForCalcs = 6
        End If
        If RB5.Checked = True Then
            dTermForCalcs = 12
        End If
        If RB1.Checked = True Then
            dTermForCalcs = 1
        End If


        ' Any non-blank skip code ends here, so balloon, income, expense, override and repricing
        ' keep whatever values an earlier call left.
        If Trim$(sskip) <> "" Then
            psubSetVariables = sreturn
            Return psubSetVariables
        End If

        dEIRoverride = 0.0#

        ' The remaining fields are parsed only when the first four passed, so one bad basic field
        ' does not also produce balloon or fee messages.
        If sreturn = "" Then

            Try
                ' A blank or non-numeric EIR falls back to the note rate instead of raising an
                ' error.
                dEIR = CDbl(samRecord(16))
            Catch e As Exception
                dEIR = dnoterate
            End Try

            dtermballoon = 0.0#
            If modfunVALRERELTestField(samRecord(17), 17, "#0") = True Then
                dtermballoon = CDbl(samRecord(17))
            Else
                dtermballoon = 0.0#
                sreturn = sreturn & "Invalid " & sballoon & " Term" & smFeed
            End If

            dadjustedprincipal = dprincipal

            dincome = 0.0#
            If modfunVALRERELTestField(samRecord(4), 4, "#,##0.00") = True Then
                dincome = CDbl(samRecord(4))
            Else
                dincome = 0.0#
                sreturn = sreturn & "Invalid Income" & smFeed
            End If

            dexpense = 0.0#
            If modfunVALRERELTestField(samRecord(5), 5, "#,##0.00") = True Then
                dexpense = CDbl(samRecord(5))
            Else
                dexpense = 0.0#
                sreturn = sreturn & "Invalid Expense" & smFeed
            End If

        End If


        ' Example: principal 100,000, income 2,000 and expense 500 give an adjusted principal of
        ' 98,500 in samRecord(27) and a deferral of 1,500 in samRecord(8). The deferral is stored
        ' as a positive amount whichever side is larger.
        If sreturn = "" Then
            dadjustedprincipal = dadjustedprincipal - dincome
            dadjustedprincipal = dadjustedprincipal + dexpense
            samRecord(27) = Format$(dadjustedprincipal, "#,##0.00")
            ddeferral = dincome - dexpense
            If ddeferral < 0.0# Then
                ddeferral = ddeferral * -1
            End If
            samRecord(8) = Format$(ddeferral, "#,##0.00")
        End If


        If sreturn = "" Then
            If Trim$(samRecord(15)) <> "" Then
                Try
                    dEIRoverride = CDbl(samRecord(15))
                    ' A negative override is made positive and written back with five decimals;
                    ' text that fails CDbl reports an error instead.
                    If dEIRoverride < 0.0# Then
                        dEIRoverride = dEIRoverride * -1
                    End If
                    samRecord(15) = Format$(dEIRoverride, "#0.00000")
                Catch e As Exception
                    dEIRoverride = 0.0#
                    sreturn = sreturn & "Invalid OVERRIDE" & smFeed
                End Try
            Else
                dEIRoverride = 0.0#
            End If

            ' A balloon term longer than the term is accepted only when the term is zero, in which
            ' case the balloon term becomes the term. That path does not set bFASBisBalloon.
            If dtermballoon > dterm Then
                If dterm = 0.0# Then
                    dterm = dtermballoon
                Else
                    If samRecord(20) = "26" Then
                        sreturn = sreturn & "If active, Balloon payments must be less than Total payments." & smFeed
                    Else
                        sreturn = sreturn & sballoon & " Term can not exceed Term." & smFeed
                    End If
                End If

            Else
                ' A zero payment or any balloon term flags the loan as a balloon and copies the
                ' principal into samRecord(29).
                If (dpayment = 0.0#) Or (dtermballoon > 0.0#) Then
                    bFASBisBalloon = True
                    samRecord(29) = Format$(dprincipal, "#,##0.00")
                End If
            End If

            Dim sRA As String = "Invalid REPRICE AFTER: "
            Dim sRB As String = "Invalid REPRICE BY: "
            ' Repricing is examined only when every earlier check succeeded.
            If sreturn = "" Then
                Dim dreprice As Double = 0.0#
                ' Example: term 360 with balloon 84 accepts a reprice-after value of 60, rejects
                ' 84 against the balloon term, and rejects 360 against both. Blank means no
                ' repricing and is stored as "0".
                If Trim$(samRecord(31)) <> "" Then

                    Try
                        dreprice = CDbl(samRecord(31))
                        If dreprice < 0.0# Then
                            sreturn = sreturn & sRA & "Can't be negative" & smFeed
                        End If
                        If dreprice >= dterm Then
                            sreturn = sreturn & sRA & "Must be less than Term" & smFeed
                        End If
                        If dtermballoon > 0.0# Then
                            If dreprice >= dtermballoon Then
                                sreturn = sreturn & sRA & "Must be less than Balloon Term" & smFeed
                            End If

                        End If

                        ' The value is reformatted only when no error was found, so a rejected
                        ' entry stays in the record as typed.
                        If sreturn = "" Then
                            samRecord(31) = Format$(dreprice, "#0")
                        End If

                    Catch e As Exception
                        sreturn = sreturn & sRA & "Can't be " & samRecord(31) & smFeed
                        dreprice = 0.0#
                    End Try
                Else
                    samRecord(31) = "0"
                End If

                ' dreprice is reused for the reprice-by amount. The reprice-by field is checked
                ' only when reprice-after produced a non-zero value, so a failed parse (reset to
                ' zero) skips it.
                If dreprice <> 0.0# Then

                    If Trim$(samRecord(32)) <> "" Then

                        Try
                            dreprice = CDbl(samRecord(32))
                            samRecord(32) = Format$(dreprice, "#0.00000")
                            ' The note rate plus the adjustment must stay above zero: with a note
                            ' rate of 5.00000, a reprice-by of -6 gives -1 and is rejected, while
                            ' -4 passes.
                            If Not (dnoterate + dreprice > 0.0#) Then
                                sreturn = sreturn & sRB & "Can not exceed note rate." & smFeed
                            End If
                        Catch e As Exception
                            sreturn = sreturn & sRB & "Can't be: " & samRecord(32) & smFeed
                        End Try
                    Else
                        ' With repricing active but no reprice-by amount, zero is written so the
                        ' field always holds a formatted number.
                        samRecord(32) = Format$(0.0#, "#0.00000")
                    End If
                End If


            End If
        End If


        psubSetVariables = sreturn
    End Function


    ''' <summary>
    ''' Resets ListView1 and writes column headers and heading rows. The D and H formulas depend on
    ''' dincome and dexpense from psubSetVariables; when the two are equal, D reads C-E and H reads
    ''' F-G.
    ''' </summary>
    Private Sub psubSetLV1ColumnNames()
        samRecord(14) = "1"
        bFASBZERORATEOKAY = False

        ModInvokeListViewItemsClear(ListView1)
        Dim lvINew As ListViewItem
        With ListView1
            .Columns(0).Text = "A=Date"
            .Columns(1).Text = "B=Activity"
            ' Before a record is loaded, and when it is not from a file, the headers show generic
            ' Rate and EIR; otherwise the rate text from samRecord(1) and samRecord(16) is
            ' embedded.
            If (bIAmLoaded = False) And (bIamAfile = False) Then
                .Columns(2).Text = "C=PriorF*Rate"
            Else
                .Columns(2).Text = "C=PriorF*" & Trim(samRecord(1))
            End If

            If dincome > dexpense Then
                .Columns(3).Text = "D=E-C"
            Else
                .Columns(3).Text = "D=C-E"
            End If

            If (bIAmLoaded = False) And (bIamAfile = False) Then
                .Columns(4).Text = "E=PriorH*EIR"
            Else
                .Columns(4).Text = "E=PriorH*" & samRecord(16)
            End If

            .Columns(5).Text = "F=PriorF-(B-C)"
            .Columns(6).Text = "G=PriorG-D"

            If dexpense > dincome Then
                .Columns(7).Text = "H=F+G"
            Else
                .Columns(7).Text = "H=F-G"
            End If

        End With

        ' This row repeats the letters A through H so the formulas in the column headers can be
        ' matched to the columns.
        lvINew = pfunLVNewWHITEFiller("A")
        With lvINew
            .SubItems.Add("B")
            .SubItems.Add("C")
            .SubItems.Add("D")
            .SubItems.Add("E")
            .SubItems.Add("F")
            .SubItems.Add("G")
            .SubItems.Add("H")
        End With

        ' Records brought in by import get an extra row showing the ID from samRecord(30), with
        ' the other columns blank.
        If bIWasCalledByImport = True Then
            lvINew = pfunLVNewWHITEFiller("ID " & samRecord(30))
            With lvINew
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
            End With
            ModInvokeListViewAddItem(ListView1, lvINew)
        End If



        ' SubItems(0) is the item's own text, so index 3 is the first fee column and index 6 the
        ' deferral column. When loan fees are treated as principal, the first is relabeled and the
        ' second blanked.
        lvINew = pfunLVNewWHITEFiller("Date")
        With lvINew
            .SubItems.Add("Principal+")
            .SubItems.Add("Interest at")
            If dincome > dexpense Then
                .SubItems.Add("Fee Income")
            Else
                .SubItems.Add("Fee Expense")
            End If

            If bmFASBLoanFeesAreInsteadPrincipal = True Then
                lvINew.SubItems(3).Text = "Principal"
            End If


            .SubItems.Add("Interest at")
            .SubItems.Add("Principal")
            If dincome > dexpense Then
                .SubItems.Add("Fee Income")
            Else
                .SubItems.Add("Fee Expense")
            End If
            If bmFASBLoanFeesAreInsteadPrincipal = True Then
                lvINew.SubItems(6).Text = " "
            End If

            .SubItems.Add("Book")
        End With
        ModInvokeListViewAddItem(ListView1, lvINew)

        ' The first-column label becomes "Month" for files and for record type "26"; otherwise it
        ' stays "Mo#/ToGo".
        Dim smonth As String = "Mo#/ToGo"
        If bIamAfile = True Then smonth = "Month"
        If samRecord(20) = "26" Then
            smonth = "Month"
        End If

        lvINew = pfunLVNewWHITEFiller(smonth)
        With lvINew
            If samRecord(20) = "26" Then
                .SubItems.Add("Int+Accrued")
            Else
                .SubItems.Add("Interest")
            End If
            .SubItems.Add("Note rate")
            .SubItems.Add("Amortization")
            .SubItems.Add("Effective rate")
            .SubItems.Add("Balance")
            .SubItems.Add("Deferral Balance")
            .SubItems.Add("Value")
        End With
        ModInvokeListViewAddItem(ListView1, lvINew)

        ' Column widths are recalculated only while no record is loaded, with the report number
        ' set to 1 before the width routine reads it.
        If bIAmLoaded = False Then
            imRVWidthReportNumber = 1
            modLVsubgetReportWidths(ListView1)
        End If

    End Sub

#End Region

End Class
