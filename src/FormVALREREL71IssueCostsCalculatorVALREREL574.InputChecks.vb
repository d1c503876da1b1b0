' Checks the issue-costs calculator's input boxes and copies the parsed values into the shared
' moddata.samRecord array. pfuntesttextboxes returns every problem found as one message joined
' with moddata.smFeed, and an empty string when all checks pass. The checks run in a fixed order:
' principal and rate, then the begin and TO dates, the sale or early redemption date, the payment,
' the convertible fields, the call date and price, and the interest due date and frequency. Last
' come the derived income, expense, adjusted principal and deferral. Most later steps run only
' while the message is still empty, so they can rely on dates and amounts stored by earlier steps.
' The other routines show an error, close the form or open quick help.
Partial Public Class FormVALREREL71IssueCostsCalculatorVALREREL574
    Inherits MasterForm

    ''' <summary>
    ''' Takes a copy of the note rate after it has been validated, so it keeps 0 when the rate text
    ''' could not be parsed.
    ''' </summary>
    Dim dConstantRate As Double
    ''' <summary>
    ''' Stays False until the first TO-before-Begin error on a short file, so the Regional Settings
    ''' advice is added only from the second such error onward.
    ''' </summary>
    Dim bIShowedTwice As Boolean
    Dim dprincipal As Double
    ''' <summary>
    ''' Holds the modCalcTime result between the begin date and the TO date, plus one, and is set
    ''' only when both dates are valid and in order.
    ''' </summary>
    Dim dterm As Double
    Dim dpayment As Double
    ''' <summary>
    ''' Principal less income plus expense, for example 1,000 - 20 + 0 = 980.
    ''' </summary>
    Dim dadjustedprincipal As Double
    Dim dincome As Double
    Dim dexpense As Double
    ''' <summary>
    ''' Absolute difference between income and expense, so it is never negative whichever side is
    ''' larger.
    ''' </summary>
    Dim ddeferral As Double

    Private Function pfuntesttextboxes() As String
        ' When record 64 is "D", the payment box is overwritten with the principal before anything
        ' is parsed, so the payment step works from the principal amount.
        If moddata.samRecord(64) = "D" Then
            TboxPayment.Text = TboxPrincipal.Text
        End If
        ' Clears the "S" due-date flag from any earlier run, because only the due-date step
        ' further down sets it again.
        moddata.samRecord(63) = ""
        Dim sErrors As String = ""
        dEIRoverride = 0
        Dim iError As Integer
        Dim sInvalidPrefix As String
        Try
            ' A negative principal is accepted but its sign is flipped, and the box is rewritten
            ' so the user sees the positive value that was stored.
            dprincipal = CDbl(TboxPrincipal.Text)
            If dprincipal < 0 Then
                dprincipal *= -1
                TboxPrincipal.Text = Format(dprincipal, "#,##0.00")
            End If
            moddata.samRecord(2) = Format(dprincipal, "#,##0.00")
        Catch ex As Exception
            dprincipal = 0
            sErrors = sErrors & "Invalid " & ModDocVALREREL.sDebt & ": " & TboxPrincipal.Text & moddata.smFeed
        End Try
        Try
            ' A blank rate is treated as zero rather than reported, and a negative rate is flipped
            ' like the principal.
            If Trim(TboxRate.Text) = "" Then
                TboxRate.Text = "0"
            End If
            dnoterate = CDbl(TboxRate.Text)
            If dnoterate < 0 Then
                dnoterate *= -1
                TboxRate.Text = Format(dnoterate, "#0.00000")
            End If
            moddata.samRecord(1) = Format(dnoterate, "#0.00000")
        Catch ex As Exception
            dnoterate = 0
            sErrors = sErrors & "Invalid Rate: " & TboxRate.Text & moddata.smFeed
        End Try
        dConstantRate = dnoterate
        ' ModDataTestImportDate reports failures through the shared moddata.imError. The code
        ' copies the code to iError and resets it to 0 before the next date test, so an old error
        ' cannot be blamed on a later field.
        moddata.samRecord(3) = moddata.ModDataTestImportDate(Trim(TboxTerm.Text))
        iError = moddata.imError
        If moddata.imError <> 0 Then
            moddata.imError = 0
            Select Case ModDocVALREREL.smUSCchoice
                Case "171"
                    sErrors = sErrors & "Invalid Issue date: " & TboxTerm.Text & moddata.smFeed & "   " & moddata.modErrorMessage(iError) & moddata.smFeed
                Case Else
                    sErrors = sErrors & "Invalid Begin date: " & TboxTerm.Text & moddata.smFeed & "   " & moddata.modErrorMessage(iError) & moddata.smFeed
            End Select
        Else
            moddata.samRecord(3) = moddata.ChangeToMDY(moddata.samRecord(3))
        End If
        moddata.samRecord(22) = moddata.ModDataTestImportDate(Trim(TboxIncome.Text))
        iError = moddata.imError
        If moddata.imError <> 0 Then
            moddata.imError = 0
            sErrors = sErrors & "Invalid TO date: " & TboxIncome.Text & moddata.smFeed & "   " & moddata.modErrorMessage(iError) & moddata.smFeed
        Else
            moddata.samRecord(22) = moddata.ChangeToMDY(moddata.samRecord(22))
        End If
        ' The TO date is compared with the begin date only when every earlier field parsed,
        ' because both dates must already be in record 3 and record 22.
        If sErrors = "" Then
            If moddata.modDateYYYY(moddata.samRecord(3)) > moddata.modDateYYYY(moddata.samRecord(22)) Then
                sErrors = sErrors & "TO date must be greater than Begin date." & moddata.smFeed
                sErrors = sErrors & "   " & moddata.ShowAnyDate(moddata.samRecord(3)) & " TO " & moddata.ShowAnyDate(moddata.samRecord(22)) & moddata.smFeed
                sErrors &= ModDocVALREREL.pfunModdocVALREREL("S71")
                ' On short files, help text is added on a repeat of this error, because the flag
                ' is set only after the first occurrence.
                If ModCustomer.bShortFile Then
                    If bIShowedTwice Then
                        sErrors = sErrors & "If this error persists and you are certain the TO date is correct, please refer to the following about Regional Settings ...." & moddata.smFeed
                        sErrors &= moddata.smFeed
                        sErrors &= ModDocVALREREL.pfunModdocVALREREL("S70")
                    End If
                    bIShowedTwice = True
                End If
            Else
                ' The term is measured by modCalcTime between the two parsed dates and then
                ' increased by one.
                dterm = moddata.modCalcTime(moddata.modGetDate(moddata.samRecord(3), True), moddata.modGetDate(moddata.samRecord(22), True), 1)
                dterm += 1
            End If
        End If
        If sErrors = "" Then
            ' A blank sale or early redemption date clears records 31 and 59. A filled one must
            ' parse and must fall between the begin date and the maturity (TO) date, and each
            ' violated bound adds its own message.
            If Trim(TBoxCallDate.Text) = "" Then
                TBoxCallDate.Text = ""
                moddata.samRecord(31) = ""
                moddata.samRecord(59) = ""
            Else
                moddata.samRecord(31) = moddata.ModDataTestImportDate(Trim(TBoxCallDate.Text))
                iError = moddata.imError
                If moddata.imError <> 0 Then
                    moddata.imError = 0
                    Select Case ModDocVALREREL.smUSCchoice
                        Case "171"
                            sErrors = sErrors & "Invalid Early Call Date: " & TBoxCallDate.Text & moddata.smFeed & "   " & moddata.modErrorMessage(iError) & moddata.smFeed
                        Case Else
                            sErrors = sErrors & "Invalid Sale/Early Redemption Date: " & TBoxCallDate.Text & moddata.smFeed & "   " & moddata.modErrorMessage(iError) & moddata.smFeed
                    End Select
                Else
                    moddata.samRecord(31) = moddata.ChangeToMDY(moddata.samRecord(31))
                    If moddata.modDateYYYY(moddata.samRecord(31)) > moddata.modDateYYYY(moddata.samRecord(22)) Then
                        Select Case ModDocVALREREL.smUSCchoice
                            Case "171"
                                sErrors = sErrors & "Invalid Early Date: Must be earlier than Maturity date." & moddata.smFeed
                            Case Else
                                sErrors = sErrors & "Invalid Sale/Early Redemption Date: Must be earlier than Maturity date." & moddata.smFeed
                        End Select
                    End If
                    If moddata.modDateYYYY(moddata.samRecord(31)) < moddata.modDateYYYY(moddata.samRecord(3)) Then
                        Select Case ModDocVALREREL.smUSCchoice
                            Case "171"
                                sErrors = sErrors & "Invalid Early Call Date: Must be later than Begin date." & moddata.smFeed
                            Case Else
                                sErrors = sErrors & "Invalid Sale/Early Redemption Date: Must be later than Begin date." & moddata.smFeed
                        End Select
                    End If
                End If
            End If
        End If
        sInvalidPrefix = "Invalid " & LabelPayment.Text
        ' The payment is read only when its box is visible and no desired value is entered.
        If TboxPayment.Visible AndAlso Trim(TBoxDesired.Text) = "" Then
            Try
                dpayment = CDbl(TboxPayment.Text)
                ' For choice "171" the entry is a discount subtracted from principal, and for
                ' "271" a premium added to it. Principal 1,000 with 20 entered gives 980 or 1,020.
                ' Any other choice takes the amount as entered, flipping a negative sign.
                Select Case ModDocVALREREL.smUSCchoice
                    Case "171"
                        dpayment = dprincipal - dpayment
                    Case "271"
                        dpayment = dprincipal + dpayment
                    Case Else
                        If dpayment < 0 Then
                            dpayment *= -1
                            TboxPayment.Text = Format(dpayment, "##.00000")
                        End If
                End Select
                If sErrors = "" Then
                    moddata.samRecord(27) = Format(dpayment, "#,##0.00")
                    moddata.samRecord(4) = "0.00"
                    moddata.samRecord(5) = "0.00"
                    ' Only one of records 4 and 5 becomes nonzero. With principal 1,000 and
                    ' payment 980, record 4 = 20.00 and record 5 = 0.00. With payment 1,020,
                    ' record 5 = 20.00 instead.
                    If dprincipal > dpayment Then
                        moddata.samRecord(4) = Format(dprincipal - dpayment, "#,##0.00")
                    End If
                    If dpayment > dprincipal Then
                        moddata.samRecord(5) = Format(dpayment - dprincipal, "#,##0.00")
                    End If
                End If
            Catch ex As Exception
                dpayment = 0
                sErrors = sErrors & sInvalidPrefix & TboxPayment.Text & moddata.smFeed
            End Try
        End If
        If sErrors = "" Then
            ' The convertible date and rate are checked against the rate already stored in record
            ' 1, so this step waits until the rate has passed.
            Dim sConvertibleError As String = ModFASBConvertibleBonds.ModfunFASBConvertibleBondsTestField3738(Trim(TBoxConvertibleDate.Text), Trim(TBoxConvertibleRate.Text), moddata.samRecord(1))
            If sConvertibleError <> "" Then
                sErrors &= sConvertibleError
            End If
        End If
        ' Record 43 is reset to blank and record 44 to a par price of 100 before the call fields
        ' are examined.
        moddata.samRecord(43) = ""
        TboxNewCallDate.Text = ""
        moddata.samRecord(44) = "100"
        TboxNewCallPrice.Text = ""
        If sErrors = "" Then
            If Trim(TboxNewCallDate.Text) = "" Then
                TboxNewCallDate.Text = ""
                moddata.samRecord(43) = ""
            Else
                moddata.samRecord(43) = moddata.ModDataTestImportDate(Trim(TboxNewCallDate.Text))
                iError = moddata.imError
                If moddata.imError <> 0 Then
                    moddata.imError = 0
                    sErrors = sErrors & "Invalid Call Date: " & TboxNewCallDate.Text & moddata.smFeed & "   " & moddata.modErrorMessage(iError) & moddata.smFeed
                Else
                    moddata.samRecord(43) = moddata.ChangeToMDY(moddata.samRecord(43))
                    If moddata.modDateYYYY(moddata.samRecord(43)) > moddata.modDateYYYY(moddata.samRecord(22)) Then
                        sErrors = sErrors & "Invalid Call Date: Must be earlier than Maturity date." & moddata.smFeed
                    End If
                    If moddata.modDateYYYY(moddata.samRecord(43)) <= moddata.modDateYYYY(moddata.samRecord(3)) Then
                        sErrors = sErrors & "Invalid Call Date: Must be later than Begin date." & moddata.smFeed
                    End If
                    ' Unless a called callable bond requires a sale date, a sale or early
                    ' redemption date must come strictly before the call date.
                    If moddata.samRecord(31) <> "" And moddata.samRecord(43) <> "" AndAlso Not ModFASB.bmACalledCallableBondRequiresASaleDate AndAlso moddata.modDateYYYY(moddata.samRecord(31)) >= moddata.modDateYYYY(moddata.samRecord(43)) Then
                        sErrors = sErrors & "A Sale/Early Redeem date must be earlier than a Call Date." & moddata.smFeed
                    End If
                End If
            End If
        End If
        moddata.samRecord(43) = ""
        TboxNewCallDate.Text = ""
        moddata.samRecord(44) = "100"
        TboxNewCallPrice.Text = ""
        If sErrors = "" Then
            moddata.samRecord(44) = "100.00"
            If Trim(TboxNewCallPrice.Text) = "" Then
                TboxNewCallPrice.Text = ""
            ElseIf moddata.samRecord(43) = "" Then
                sErrors = sErrors & "A Call Price requires a Call Date." & moddata.smFeed
            Else
                Dim dCallPrice As Double = 0
                Try
                    dCallPrice = CDbl(TboxNewCallPrice.Text)
                    If dCallPrice < 0 Then
                        sErrors = sErrors & "A Call Price can not be negative." & moddata.smFeed
                    End If
                    If sErrors = "" Then
                        ' Prices below 200 are stored as a percent of par. Larger values are
                        ' treated as amounts and converted, so 1,020 on a principal of 1,000 gives
                        ' 102.00000. A zero principal throws and is reported as an invalid call
                        ' price.
                        If dCallPrice < 200 Then
                            moddata.samRecord(44) = Format(dCallPrice, "#.00000")
                        Else
                            If dprincipal = 0 Then Throw New DivideByZeroException()
                            moddata.samRecord(44) = Format(dCallPrice / dprincipal * 100, "#.00000")
                            ' When bmVALRERELPar2 is set, the same percentage is stored with eight
                            ' decimals instead of five.
                            If ModFASB.bmVALRERELPar2 Then
                                moddata.samRecord(44) = Format(dCallPrice / dprincipal * 100, "#.00000000")
                            End If
                        End If
                    End If
                Catch ex As Exception
                    dCallPrice = 0
                    sErrors = sErrors & "Invalid Call Price: " & TboxNewCallPrice.Text & moddata.smFeed
                End Try
            End If
        End If
        If sErrors = "" Then
            ' The due date defaults to the begin date, so later steps still have a date to test
            ' when the due-date box is blank.
            Dim sDueDate As String = moddata.samRecord(3)
            Dim sFrequency As String = CBPaymentsPerYear.Text
            moddata.samRecord(57) = ""
            moddata.samRecord(56) = ""
            If Trim(TBoxAnyDueDate.Text) <> "" Then
                sDueDate = Trim(UCase(TBoxAnyDueDate.Text))
                ' A trailing "S" on an entry longer than two characters sets record 63 to "S".
                ' Every "S" is then removed before the date is parsed.
                If Len(sDueDate) > 2 AndAlso sDueDate.Substring(Len(sDueDate) - 1, 1) = "S" Then
                    moddata.samRecord(63) = "S"
                    sDueDate = Trim(sDueDate.Replace("S", ""))
                End If
                sDueDate = moddata.ModDataTestImportDate(Trim(sDueDate))
                If moddata.imError <> 0 Then
                    iError = moddata.imError
                    moddata.imError = 0
                    sErrors = sErrors & "Invalid interest payment due date: " & TBoxAnyDueDate.Text & moddata.smFeed & "   " & moddata.modErrorMessage(iError) & moddata.smFeed
                    moddata.imError = 0
                ElseIf sFrequency = "0" Then
                    If sDueDate <> "" Then
                        sErrors = sErrors & "Interest payment Frequency = 0.  Interest due date should be blank." & moddata.smFeed
                    End If
                ElseIf moddata.modDateYYYY(sDueDate) <= moddata.modDateYYYY(moddata.samRecord(3)) Then
                    sErrors = sErrors & "Interest payment Date: " & TBoxAnyDueDate.Text & " must be later than Begin Date." & moddata.smFeed
                End If
            ElseIf Trim(CBPaymentsPerYear.Text) <> "0" Then
                sErrors = sErrors & "Interest Payment Frequency greater than ""0"" requires an Interest Due Date" & moddata.smFeed
            End If
            If sErrors = "" Then
                sFrequency = ""
                ' Converts payments per year into months between payments (12 divided by the
                ' count), so 4 per year is stored as "3". Counts that do not divide 12 evenly are
                ' rejected.
                Select Case Trim(CBPaymentsPerYear.Text)
                    Case "0"
                        sFrequency = "0"
                    Case "1"
                        sFrequency = "12"
                    Case "2"
                        sFrequency = "6"
                    Case "3"
                        sFrequency = "4"
                    Case "4"
                        sFrequency = "3"
                    Case "6"
                        sFrequency = "2"
                    Case "12"
                        sFrequency = "1"
                    Case Else
                        sErrors = sErrors & "Invalid Interest Payment Frequency of 0,1,2,3,4,6,12." & moddata.smFeed
                End Select
                ' The two characters at offset 3 are compared as text with "28". Only then are
                ' future coupon due dates checked by pfunCheckFutureCouponDueDates.
                If sDueDate.Substring(3, 2) > "28" Then
                    Dim sCouponError As String = ModFASBConvertibleCostBasis.pfunCheckFutureCouponDueDates(sDueDate, sFrequency)
                    If sCouponError <> "" Then
                        sErrors = sErrors & "Interest payment Date: " & TBoxAnyDueDate.Text & ".  " & sCouponError
                    End If
                End If
                If sErrors = "" Then
                    moddata.samRecord(56) = sDueDate
                    moddata.samRecord(57) = sFrequency
                    ' After the due date and month interval are stored in records 56 and 57, the
                    ' accrue-from and next-coupon date is worked out from the begin date. It is
                    ' stored in record 13 ahead of dot-separated placeholders.
                    sDueDate = ModReporting.pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate(moddata.samRecord(3))
                    moddata.samRecord(13) = sDueDate & moddata.smdot & "sIncomeGL" & moddata.smdot & "sAccrualGL" & moddata.smdot & "sParDebitGL" & moddata.smdot & "sParCreditGL" & moddata.smFeed
                End If
            End If
        End If
        If sErrors = "" Then
            moddata.samRecord(45) = "0.00"
        End If
        If sErrors = "" Then
            moddata.samRecord(14) = "1"
            ' Income and expense are read back from records 4 and 5 as set by the payment step.
            dincome = CDbl(moddata.samRecord(4))
            dexpense = CDbl(moddata.samRecord(5))
            ' Record 6 is "D" when there is income and "P" otherwise. Record 64 = "N" swaps the
            ' two, and record 64 = "D" leaves record 6 untouched.
            If moddata.samRecord(64) <> "D" Then
                If dincome > 0 Then
                    moddata.samRecord(6) = "D"
                    Select Case moddata.samRecord(64)
                        Case "N"
                            moddata.samRecord(6) = "P"
                    End Select
                Else
                    moddata.samRecord(6) = "P"
                    Select Case moddata.samRecord(64)
                        Case "N"
                            moddata.samRecord(6) = "D"
                    End Select
                End If
            End If
            dadjustedprincipal = dprincipal - dincome + dexpense
            moddata.samRecord(29) = Format(dadjustedprincipal, "#,##0.00")
            ddeferral = dincome - dexpense
            If ddeferral < 0 Then
                ddeferral *= -1
            End If
            moddata.samRecord(8) = Format(ddeferral, "#,##0.00")
        End If
        Return sErrors
    End Function

    Private Sub psubdisplayerror(ByVal serror As String)
        ' An empty message is replaced with a generic one, so the box never opens blank.
        If serror = "" Then
            serror = "A result could not be obtained based on the Input data."
        End If
        qfunMsgBox(serror, "Error", "O", "O", "")
    End Sub

    ''' <summary>
    ''' Escape has no behavior of its own and closes the form the same way as psubclose.
    ''' </summary>
    Private Sub psubEscape()
        psubclose()
    End Sub

    Private Sub psubclose()
        Close()
    End Sub

    Private Sub psubF1()
        ' The wait cursor covers the time the quick-help text takes to open, and it is restored
        ' after the cursor positions are applied.
        Me.Cursor = Cursors.WaitCursor
        moddata.ModForm.qsubQuickHelp(pfunRTB1Text())
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub
End Class
