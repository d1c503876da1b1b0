' Validates the bond form's input boxes, normalises each value and writes it into numbered slots
' of samRecord, then returns the accumulated error text, which is empty only when every check ran
' and passed. Par, rate, begin date and TO date are always checked; most later stages (term, call
' and sale dates, call price, convertible fields, coupon due date and frequency, purchased
' interest, and the income/expense split) run only while the error text is still empty. Each date
' test is followed by reading and clearing the shared imError flag. Parsed amounts stay in
' form-level fields for the other members of the partial class; psubdisplayerror shows the
' returned text, and psubF1 shows quick help.
Partial Public Class FormVALREREL71Bonds
    Inherits MasterForm

    Friend WithEvents TboxPrincipal As TextBox
    Friend WithEvents TboxRate As TextBox
    Friend WithEvents TboxPayment As TextBox
    Friend WithEvents TboxTerm As TextBox
    Friend WithEvents TboxIncome As TextBox

    ''' <summary>
    ''' Copied from the parsed note rate after the rate check, so it is 0 when the rate text could
    ''' not be parsed.
    ''' </summary>
    Dim dConstantRate As Double
    Dim bIShowedTwice As Boolean

    ''' <summary>
    ''' Passed to ModForm.qsubMoveCursor after the F1 help is shown.
    ''' </summary>
    Dim alMoveCursorArray As ArrayList
    ''' <summary>
    ''' Set by pfuntesttextboxes and kept at form level so other members of the partial class can
    ''' read the parsed par, rate, term, price and the derived income, expense, adjusted principal
    ''' and deferral.
    ''' </summary>
    Dim dprincipal As Double
    Dim dnoterate As Double
    Dim dterm As Double
    Dim dpayment As Double
    Dim dadjustedprincipal As Double
    Dim dincome As Double
    Dim dexpense As Double
    Dim ddeferral As Double
    Dim dEIRoverride As Double

    Private Function pfuntesttextboxes() As String
        'This function returns any error or errors found when validting the input fields
        Dim serror As String

        ' Cleared on every run so a trailing S flag from an earlier coupon due date does not carry
        ' over; it is set again below only when the current due date ends in S.
        samRecord(63) = ""
        serror = ""


        ' Reset on every validation pass.
        dEIRoverride = 0


        'Now go thru the text boxes and attempt to test some as number only fields and
        'date only fields.  Do the same amount of Text boxes as SamRecordVariables

        'First the textboxes that are "number only" fields.
        Dim imyerror As Integer

        Try
            dprincipal = CDbl(TboxPrincipal.Text)
            ' A negative par is accepted as its absolute value, and the box is rewritten so the
            ' user sees the value that was actually stored.
            If dprincipal < 0 Then
                dprincipal *= -1
                TboxPrincipal.Text = Format(dprincipal, "#,##0.00")
            End If

            samRecord(2) = Format(dprincipal, "#,##0.00") 'par
        Catch
            ' On a parse failure par becomes 0, which later makes the percent-of-par calculations
            ' report that a percent cannot be determined.
            dprincipal = 0
            serror += "Invalid Par: " & TboxPrincipal.Text & smFeed
        End Try

        'dNoteRate  noterate
        Try
            ' A blank rate is turned into "0" before CDbl, so an empty box counts as a zero rate
            ' rather than an error.
            If Trim(TboxRate.Text) = "" Then
                TboxRate.Text = "0"
            End If

            dnoterate = CDbl(TboxRate.Text)
            If dnoterate < 0 Then
                dnoterate *= -1
                TboxRate.Text = Format(dnoterate, "#0.00000")
            End If

            samRecord(1) = Format(dnoterate, "#0.00000") 'nrate 8
            samRecord(40) = samRecord(1) ' the payment stream takes the coupon rate from field 40
        Catch
            dnoterate = 0
            serror += "Invalid Rate: " & TboxRate.Text & smFeed
        End Try

        ' Uses whatever the rate check left, so a bad rate gives 0 here.
        dConstantRate = dnoterate

        'test the begin/issue date
        samRecord(3) = modTestDate(Trim(TboxTerm.Text))
        ' modTestDate reports failure through the global imError. The code copies it for the
        ' message lookup, then clears it so the next date test starts clean.
        imyerror = imError
        If imError <> 0 Then
            imError = 0
            ' Only the wording changes with the choice: "Issue" for 171, "Begin" otherwise.
            Select Case smUSCchoice
                Case "171"
                    serror += "Invalid Issue date: " & TboxTerm.Text & smFeed & "   " & modErrorMessage(imyerror) & smFeed
                Case Else
                    serror += "Invalid Begin date: " & TboxTerm.Text & smFeed & "   " & modErrorMessage(imyerror) & smFeed
            End Select

        Else
            samRecord(3) = ChangeToMDY(samRecord(3))
        End If

        'test the TO date
        samRecord(22) = modTestDate(Trim(TboxIncome.Text))
        imyerror = imError
        If imError <> 0 Then
            imError = 0
            serror += "Invalid TO date: " & TboxIncome.Text & smFeed & "   " & modErrorMessage(imyerror) & smFeed
        Else
            samRecord(22) = ChangeToMDY(samRecord(22))
        End If

        ' The end-before-begin test and the term calculation need both dates to be valid, so they
        ' run only if no earlier error was recorded.
        If serror = "" Then
            'test to see that the to date is greater than the begin date.
            If modDateYYYY(samRecord(3)) > modDateYYYY(samRecord(22)) Then
                serror += "TO date must be greater than Begin date." & smFeed
                ' Try to assist USGAAP ...
                serror += "   " & ShowAnyDate(samRecord(3)) & " TO " & ShowAnyDate(samRecord(22)) & smFeed
                serror += pfunModdocVALREREL("S71")
                ' bIShowedTwice is form-level. For bShortFile, the first failure only sets it, and
                ' each later failure also appends the regional-settings help text.
                If bShortFile Then
                    If bIShowedTwice Then
                        serror += "If this error persists and you are certain the TO date is correct, please refer to the following about Regional Settings ...." & smFeed
                        serror += smFeed
                        serror += pfunModdocVALREREL("S70")
                    End If
                    bIShowedTwice = True
                End If
            Else
                dterm = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(22), True), 1)
                ' Adds one to the modCalcTime result.
                dterm += 1 'Increment the usage by one.
            End If
        End If

        ' From here each stage runs only if everything before it passed, so the user sees errors
        ' from the first failing stage only.
        If serror = "" Then
            'test the call date
            If Trim(TBoxCallDate.Text) = "" Then
                TBoxCallDate.Text = ""
                samRecord(31) = ""
            Else
                samRecord(31) = modTestDate(Trim(TBoxCallDate.Text))
                imyerror = imError
                If imError <> 0 Then
                    imError = 0
                    Select Case smUSCchoice
                        Case "171"
                            serror += "Invalid Early Call Date: " & TBoxCallDate.Text & smFeed & "   " & modErrorMessage(imyerror) & smFeed
                        Case Else
                            serror += "Invalid Sale/Early Redemption Date: " & TBoxCallDate.Text & smFeed & "   " & modErrorMessage(imyerror) & smFeed
                    End Select

                Else
                    samRecord(31) = ChangeToMDY(samRecord(31))
                    ' The comparisons are strict, so a sale or early call date equal to the
                    ' maturity date or the begin date is accepted.
                    If modDateYYYY(samRecord(31)) > modDateYYYY(samRecord(22)) Then
                        Select Case smUSCchoice
                            Case "171"
                                serror += "Invalid Early Date: Must be earlier than Maturity date." & smFeed
                            Case Else
                                serror += "Invalid Sale/Early Redemption Date: Must be earlier than Maturity date." & smFeed
                        End Select
                    End If
                    If modDateYYYY(samRecord(31)) < modDateYYYY(samRecord(3)) Then
                        Select Case smUSCchoice
                            Case "171"
                                serror += "Invalid Early Call Date: Must be later than Begin date." & smFeed
                            Case Else
                                serror += "Invalid Sale/Early Redemption Date: Must be later than Begin date." & smFeed
                        End Select
                    End If
                End If
            End If
        End If

        Dim sError2 As String
        sError2 = "Invalid Price "
        'Examine the TBoxPayment- it can be either amount or %
        If Trim(TBoxDesired.Text) = "" Then
            Try
                dpayment = CDbl(TboxPayment.Text)

                'here convert it either way to amount (if it is a %)
                'and a % also.
                Select Case smUSCchoice
                    ' For 171 the box holds an amount below par and for 271 an amount above par.
                    ' Example: par 10,000 and 200 gives a price of 9,800 for 171 or 10,200 for
                    ' 271.
                    Case "171" 'amortizable
                        dpayment = dprincipal - dpayment
                    Case "271" 'accretable
                        dpayment = dprincipal + dpayment

                    Case Else
                        If dpayment < 0 Then
                            dpayment *= -1
                            TboxPayment.Text = Format(dpayment, "##.00000")
                        End If

                End Select

                If serror = "" Then 'ardsum.pmtperday   payment code 
                    ' Only choice 71 takes a value under 200 as a percent of par. Example: par
                    ' 10,000 and entry 98.5 store 98.50000 in samRecord(28), and dpayment becomes
                    ' 9,850.
                    If dpayment < 200 And smUSCchoice = "71" Then 'if it is < that must mean a % has been entered.
                        'KICK OUT THE % IN THE DATABASE THEN THE DOLLAR AMOUNT IN THE RECORD.
                        samRecord(28) = Format(dpayment, "#0.00000") 'pmtperday code
                        dpayment = dprincipal * (dpayment / 100)
                    Else 'kick out an amount.
                        Try
                            ' Double division by zero gives Infinity in .NET instead of throwing,
                            ' so the zero-par case is thrown explicitly to reach the Catch and its
                            ' "Can not determine a %" message.
                            If dprincipal = 0 Then Throw New DivideByZeroException()
                            samRecord(28) = Format((dpayment / dprincipal) * 100, "#0.00000")
                        Catch

                            serror += sError2 & TboxPayment.Text & smFeed
                            serror += "   Can not determine a %" & smFeed

                        End Try

                    End If
                    samRecord(27) = Format(dpayment, "#,##0.00") 'pmtperday

                    samRecord(4) = "0.00"
                    samRecord(5) = "0.00"
                    ' At most one of the two slots is non-zero. With par 10,000 and price 9,850,
                    ' samRecord(4) is 150.00 and samRecord(5) stays 0.00.
                    If dprincipal > dpayment Then
                        samRecord(4) = Format(dprincipal - dpayment, "#,##0.00")
                    End If

                    If dpayment > dprincipal Then
                        samRecord(5) = Format(dpayment - dprincipal, "#,##0.00")
                    End If

                End If
            Catch
                dpayment = 0
                serror += sError2 & TboxPayment.Text & smFeed
            End Try
        End If

        'Test the ConvertibleDate
        If serror = "" Then 'test ConvertibleDate field
            Dim sError3 As String
            ' The convertible date and rate are checked elsewhere against the formatted note rate
            ' in samRecord(1). Any returned text is added as an error.
            sError3 = ModFASBConvertibleBonds.ModfunFASBConvertibleBondsTestField3738(Trim(TBoxConvertibleDate.Text), Trim(TBoxConvertibleRate.Text), samRecord(1))
            If sError3 <> "" Then
                serror += sError3
            End If
        End If
        'Test the next call date
        If serror = "" Then
            'test the next call date
            If Trim(TboxNewCallDate.Text) = "" Then
                TboxNewCallDate.Text = ""
                samRecord(43) = ""
            Else
                samRecord(43) = modTestDate(Trim(TboxNewCallDate.Text))
                imyerror = imError
                If imError <> 0 Then
                    imError = 0
                    serror += "Invalid Call Date: " & TboxNewCallDate.Text & smFeed & "   " & modErrorMessage(imyerror) & smFeed
                Else
                    samRecord(43) = ChangeToMDY(samRecord(43))
                    ' The call date may equal maturity but must be strictly after the begin date,
                    ' so a call on the begin date fails.
                    If modDateYYYY(samRecord(43)) > modDateYYYY(samRecord(22)) Then
                        serror += "Invalid Call Date: Must be earlier than Maturity date." & smFeed
                    End If
                    If modDateYYYY(samRecord(43)) <= modDateYYYY(samRecord(3)) Then
                        serror += "Invalid Call Date: Must be later than Begin date." & smFeed
                    End If
                    'Check to see if callable bonds Sale Date is supplied then it must be earlier than the Call date.  
                    'Serror handles any text box validations, and a check must be made to see if 
                    'the data has be supplied in the respective boxes.
                    If samRecord(31) <> "" And samRecord(43) <> "" Then
                        ' When bmACalledCallableBondRequiresASaleDate is set, the ordering check
                        ' is skipped. Otherwise a sale date on or after the call date fails.
                        If Not bmACalledCallableBondRequiresASaleDate Then
                            If modDateYYYY(samRecord(31)) >= modDateYYYY(samRecord(43)) Then
                                serror += "A Sale/Early Redeem date must be earlier than a Call Date." & smFeed
                            End If
                        End If
                    End If
                End If
            End If
        End If

        'Test the next call price
        If serror = "" Then
            'test the next call price
            samRecord(44) = "100.00"
            If Trim(TboxNewCallPrice.Text) = "" Then
                TboxNewCallPrice.Text = ""
            Else
                If samRecord(43) = "" Then
                    serror += "A Call Price requires a Call Date." & smFeed
                Else
                    Dim ddollar As Double
                    ddollar = 0
                    Try
                        ddollar = CDbl(TboxNewCallPrice.Text)
                        If ddollar < 0 Then
                            serror += "A Call Price can not be negative." & smFeed
                        Else
                            If serror = "" Then
                                ' A call price under 200 is already a percent. A larger value is a
                                ' dollar amount turned into a percent of par, so 10,300 on 10,000
                                ' gives 103.00000. bmVALRERELPar2 keeps eight decimals.
                                If ddollar < 200 Then
                                    samRecord(44) = Format(ddollar, "#.00000")
                                Else 'kick out a %
                                    ' Checked by hand for the same Infinity reason as the price.
                                    ' The exception reaches the Catch below and is reported as an
                                    ' invalid call price.
                                    If dprincipal = 0 Then Throw New DivideByZeroException()
                                    samRecord(44) = Format((ddollar / dprincipal) * 100, "#.00000")
                                    If bmVALRERELPar2 Then
                                        samRecord(44) = Format((ddollar / dprincipal) * 100, "#.00000000")
                                    End If
                                End If
                            End If
                        End If
                    Catch
                        ddollar = 0
                        serror += "Invalid Call Price: " & TboxNewCallPrice.Text & smFeed
                    End Try
                End If
            End If
        End If

        Dim sDueDate As String
        Dim PayFreq As String

        If serror = "" Then

            sDueDate = samRecord(3) 'default due date
            PayFreq = CBPaymentsPerYear.Text

            samRecord(57) = "" 'payment code
            samRecord(56) = "" 'useamortdate
            ' When no coupon due date is given, samRecord(56) and samRecord(57) stay empty and
            ' samRecord(13) is not rebuilt.
            If Trim(TBoxAnyDueDate.Text) <> "" Then

                sDueDate = Trim(UCase(TBoxAnyDueDate.Text))
                ' A trailing S is honoured only on text longer than two characters. Replace then
                ' removes every S in the text, not just the last one.
                If Len(sDueDate) > 2 Then
                    If sDueDate.Substring(Len(sDueDate) - 1, 1) = "S" Then
                        samRecord(63) = "S"
                        sDueDate = Trim(sDueDate.Replace("S", ""))
                    End If
                End If

                ' Like modTestDate, ModDataTestImportDate signals failure through imError, which
                ' is copied for the message and then cleared.
                sDueDate = ModDataTestImportDate(Trim(sDueDate))
                If imError <> 0 Then
                    imyerror = imError
                    imError = 0
                    serror += "Invalid Coupon due date: " & TBoxAnyDueDate.Text & smFeed & "   " & modErrorMessage(imyerror) & smFeed
                    imError = 0
                Else ' TESTS for OK dates here.
                    ' With frequency 0 the date is an accrue-from date and may equal the begin
                    ' date. With any other frequency it must fall strictly after it.
                    If PayFreq = "0" Then
                        If modDateYYYY(sDueDate) < modDateYYYY(samRecord(3)) Then
                            serror += "Coupon Frequency = 0.  Coupon due date: " & TBoxAnyDueDate.Text & " is an Accrue from date and must be equal to or later than the Begin Date." & smFeed
                        End If
                    Else
                        If modDateYYYY(sDueDate) <= modDateYYYY(samRecord(3)) Then
                            serror += "Coupon Payment Date: " & TBoxAnyDueDate.Text & " must be later than Begin Date.  Interest prior to Begin Date would be Purchased Interest." & smFeed
                        End If
                    End If
                End If

                If serror = "" Then
                    PayFreq = ""

                    'translate the # of Payments to Pmt Freq to the HF code.
                    Select Case Trim(CBPaymentsPerYear.Text)
                        Case "0" ' KEEP this as one of the codes!
                            PayFreq = "0"
                        Case "1"
                            PayFreq = "12"
                        Case "2"
                            PayFreq = "6"
                        Case "3"
                            PayFreq = "4"
                        Case "4"
                            PayFreq = "3"
                        Case "6"
                            PayFreq = "2"
                        Case "12"
                            PayFreq = "1"
                        Case Else
                            serror += "Invalid Coupon Payment Frequency of 0,1,2,3,4,6,12." & smFeed
                    End Select

                    ' Compares the two characters starting at index 3 of the converted date as
                    ' text. Only values above "28" trigger the check of later due dates.
                    If sDueDate.Substring(3, 2) > "28" Then
                        Dim SError5 As String
                        SError5 = pfunCheckFutureCouponDueDates(sDueDate, PayFreq)
                        If SError5 <> "" Then
                            serror += "Coupon Due  Date: " & TBoxAnyDueDate.Text & ".  " & SError5
                        End If
                    End If
                End If

                If serror = "" Then 'SETUP the CODES for these two fields
                    samRecord(56) = sDueDate
                    samRecord(57) = PayFreq

                    ' The stored due date and code are in slots 56 and 57. Slot 13 is rebuilt from
                    ' the begin date through the reporting helper and joined with smdot to fixed
                    ' literal labels.
                    sDueDate = ModReporting.pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate(samRecord(3))
                    samRecord(13) = sDueDate & smdot & "sIncomeGL" & smdot & "sAccrualGL" & smdot & "sParDebitGL" & smdot & "sParCreditGL"

                End If


            End If


        End If


        'Test EI Purchased Interest
        If serror = "" Then
            samRecord(45) = "0.00"
            If Trim(TBoxPurchasedInterest.Text) <> "" Then
                Dim ddollar As Double
                Dim e As Exception
                ddollar = 0
                Try
                    ddollar = CDbl(Trim(TBoxPurchasedInterest.Text))

                Catch e
                    ' A parse failure is mapped to -99 so the single test below rejects both
                    ' negative and non-numeric entries.
                    ddollar = -99
                End Try

                If ddollar >= 0 Then
                    samRecord(45) = Format(ddollar, "#,##0.00")
                Else
                    serror += "Invalid Purchased Interest: " & TBoxPurchasedInterest.Text & smFeed
                End If

            End If

        End If

        'DESIGN return the calculated values in samRecord.  samrecord(14) must be 1 
        If serror = "" Then
            ' Set only after every check has passed.
            samRecord(14) = "1"
            'CALCULATE THE INCOME AND EXPENSE 
            dincome = CDbl(samRecord(4))
            dexpense = CDbl(samRecord(5))

            ' "D" is chosen when par exceeds the price, and "P" when the price equals or exceeds
            ' par.
            If dincome > 0 Then
                samRecord(6) = "D"
            Else
                samRecord(6) = "P"
            End If 'Income

            'DESIGN Adjusted principal
            'principal - income + expense is the adjusted principal
            dadjustedprincipal = dprincipal - dincome + dexpense
            ' Example: par 10,000, income 150 and expense 0 give 9,850.00, which matches the
            ' price.
            samRecord(29) = Format(dadjustedprincipal, "#,##0.00")
            'deferral income - expense

            ddeferral = dincome - dexpense

            ' Since at most one of income and expense is non-zero, the deferral is that non-zero
            ' amount, e.g. 150.00.
            If ddeferral < 0 Then
                ddeferral *= -1
            End If

            samRecord(8) = Format(ddeferral, "#,##0.00")
        End If
        ' An empty result means the input is valid and samRecord is filled. Otherwise the messages
        ' are joined by smFeed.
        Return serror
    End Function

    Private Sub psubdisplayerror(ByVal serror As String)
        'this sub puts up an error message

        If serror = "" Then
            ' An empty message is replaced so the dialog never shows blank text.
            serror = "A result could not be obtained based on the Input data."
        End If

        qfunMsgBox(serror, "Error", "O", "O", "")
    End Sub

    Private Sub psubEscape()
        psubclose()
    End Sub

    Private Sub psubclose()
        Me.Close()
    End Sub

    Private Sub psubF1()
        ' The wait cursor stays up while the help loads, then the cursor is moved using
        ' alMoveCursorArray and reset to the default.
        Me.Cursor = Cursors.WaitCursor
        ModForm.qsubQuickHelp(pfunRTB1Text)
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

End Class
