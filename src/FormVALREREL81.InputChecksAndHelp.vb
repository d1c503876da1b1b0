' Validates the form's text boxes, converts them into numeric fields and into formatted strings in
' the shared samRecord array, and gathers every problem into one message rather than stopping at
' the first. pfunMoveTextToVariables calls pfuntesttextboxes first and, only when that returns an
' empty string, reads the EIR and override boxes, stores days-in-year and pushes the checked begin
' and TO dates back into the two date pickers. pfuntesttextboxes works in a fixed order, and most
' later blocks run only while the message is still empty, so they can rely on dates and amounts
' stored by earlier steps. A non-empty message is meant for psubdisplayerror; the remaining
' routines close the form or show quick help.
Partial Public Class FormVALREREL81
    Inherits MasterForm
    Dim dConstantRate As Double
    Dim bIWasCalledByReports As Boolean
    ''' <summary>
    ''' Set after the short-file date-order error has been reported once; on later failures the
    ''' longer Regional Settings text is added as well.
    ''' </summary>
    Dim bIShowedTwice As Boolean

    ''' <summary>
    ''' Passed to qsubMoveCursor after quick help is shown.
    ''' </summary>
    Dim alMoveCursorArray As ArrayList

    ''' <summary>
    ''' Parsed values are kept at form level rather than as locals, so they survive between
    ''' validation runs.
    ''' </summary>
    Dim dprincipal As Double
    Dim dnoterate As Double
    Dim dterm As Double
    Dim dpayment As Double
    Dim dEIR As Double
    Dim ddaysinyear As Double
    Dim dadjustedprincipal As Double
    Dim dincome As Double
    Dim dexpense As Double
    Dim ddeferral As Double
    ''' <summary>
    ''' Reset to 0 at the start of every pfuntesttextboxes run, and left at 0 when the override box
    ''' is blank or not numeric.
    ''' </summary>
    Dim dEIRoverride As Double

    Friend WithEvents TboxPrincipal As System.Windows.Forms.TextBox
    Friend WithEvents TboxRate As System.Windows.Forms.TextBox
    Friend WithEvents TboxPayment As System.Windows.Forms.TextBox
    Friend WithEvents TboxTerm As System.Windows.Forms.TextBox
    Friend WithEvents TboxIncome As System.Windows.Forms.TextBox
    Friend WithEvents TboxEIRC As System.Windows.Forms.TextBox
    Friend WithEvents TBoxOverride As System.Windows.Forms.TextBox
    Friend WithEvents DP1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DP2 As System.Windows.Forms.DateTimePicker

    Private Function pfunMoveTextToVariables() As String
        pfunMoveTextToVariables = ""

        Dim sError As String
        ' Validation comes first; its message is also the value this function returns, and an
        ' empty string means success.
        sError = pfuntesttextboxes()

        If sError = "" Then
            ' Reset to False each time the inputs pass validation.
            ModFASB.bFASBZERORATEOKAY = False

            Try
                dEIR = CDbl(TboxEIRC.Text)
            Catch
                ' A blank or non-numeric EIR box falls back to the note rate, e.g. rate 5.25 and
                ' an empty box gives dEIR 5.25.
                dEIR = dnoterate
            End Try

            ' Stored with no decimals, e.g. 365 becomes "365".
            samRecord(21) = Format(ddaysinyear, "##0")

            If Trim(TBoxOverride.Text) <> "" Then
                'this code is good if we permit data entry in this box
                Try
                    dEIRoverride = CDbl(TBoxOverride.Text)
                Catch
                    ' Non-numeric text is treated the same as a blank box.
                    dEIRoverride = 0
                End Try
                If dEIRoverride < 0 Then
                End If
            Else
                dEIRoverride = 0
            End If

            ' samRecord(3) and samRecord(22) hold MDY dates written by validation; ShowAnyDate
            ' turns them into display form for CDate. A parse failure is swallowed, so the picker
            ' keeps its previous value.
            Dim theShowdateString As String = ShowAnyDate(samRecord(3))
            Try
                DP1.Value = CDate(theShowdateString)
            Catch
            End Try

            theShowdateString = ShowAnyDate(samRecord(22))
            Try
                DP2.Value = CDate(theShowdateString)
            Catch
            End Try
        End If
        pfunMoveTextToVariables = sError
    End Function



    Private Function pfuntesttextboxes() As String
        pfuntesttextboxes = ""
        dEIRoverride = 0

        Dim iError As Integer

        Try
            ' CDbl throws on blank or non-numeric text, which the Catch turns into an "Invalid
            ' Par" line with principal 0. A negative entry is flipped and written back, e.g. -1000
            ' shows as 1,000.00.
            dprincipal = CDbl(TboxPrincipal.Text)
            If dprincipal < 0 Then
                dprincipal *= -1
                TboxPrincipal.Text = Format(dprincipal, "#,##0.00")
            End If
            samRecord(2) = Format(dprincipal, "#,##0.00")
        Catch
            dprincipal = 0
            pfuntesttextboxes = pfuntesttextboxes _
            & "Invalid Par: " & TboxPrincipal.Text & smFeed
        End Try

        Try
            ' A blank rate becomes "0" so CDbl does not throw; a zero rate is accepted.
            If Trim(TboxRate.Text) = "" Then
                TboxRate.Text = "0"
            End If

            dnoterate = CDbl(TboxRate.Text)
            If dnoterate < 0 Then
                dnoterate *= -1
                TboxRate.Text = Format(dnoterate, "#0.00000")
            End If
            ' Stored with five decimals, e.g. 5.25 becomes "5.25000".
            samRecord(1) = Format(dnoterate, "#0.00000")
        Catch
            dnoterate = 0
            pfuntesttextboxes = pfuntesttextboxes _
            & "Invalid Rate: " & TboxRate.Text & smFeed
        End Try

        'This is for both paths
        dConstantRate = dnoterate

        'This is for both paths
        samRecord(3) = modTestDate(TboxTerm.Text)
        ' modTestDate reports failure through the shared imError. It is copied to iError for the
        ' message and then cleared, so the next date test starts clean.
        iError = imError
        If imError <> 0 Then
            imError = 0
            Dim schoice As String
            schoice = ModDocVALREREL.smUSCchoice
            ' Only the field label depends on smUSCchoice: "171" calls it the Issue date, and
            ' every other choice calls it the Begin date.
            Select Case schoice
                Case "171"
                    pfuntesttextboxes = pfuntesttextboxes _
                    & "Invalid Issue date: " & TboxTerm.Text & smFeed & _
                    "   " & modErrorMessage(iError) & smFeed
                Case Else
                    pfuntesttextboxes = pfuntesttextboxes _
                    & "Invalid Begin date: " & TboxTerm.Text & smFeed & _
                    "   " & modErrorMessage(iError) & smFeed
            End Select
        Else
            ' Only a date that passed modTestDate is converted to MDY form.
            samRecord(3) = ChangeToMDY(samRecord(3))
        End If

        samRecord(22) = modTestDate(TboxIncome.Text)
        iError = imError
        If imError <> 0 Then
            imError = 0
            pfuntesttextboxes = pfuntesttextboxes _
            & "Invalid TO date: " & TboxIncome.Text & smFeed & _
            "   " & modErrorMessage(iError) & smFeed
        Else
            samRecord(22) = ChangeToMDY(samRecord(22))
        End If

        ' Date order is checked only when there are no earlier errors, because otherwise either
        ' stored date may be unconverted.
        If pfuntesttextboxes = "" Then
            If modDateYYYY(samRecord(3)) > modDateYYYY(samRecord(22)) Then
                pfuntesttextboxes = pfuntesttextboxes & "TO date must be greater than Begin date." & smFeed
                pfuntesttextboxes = pfuntesttextboxes & "   " & ShowAnyDate(samRecord(3)) & " TO " & ShowAnyDate(samRecord(22)) & smFeed
                ' A begin date later than the TO date adds the S71 help text from ModDocVALREREL.
                pfuntesttextboxes = pfuntesttextboxes & ModDocVALREREL.pfunModdocVALREREL("S71")
                If ModCustomer.bShortFile Then

                    ' In short-file mode the first failure only sets the flag; from the second
                    ' failure on, the Regional Settings text is appended too.
                    If bIShowedTwice Then
                        pfuntesttextboxes = pfuntesttextboxes & "If this error persists and you are certain the TO date is correct, please refer to the following about Regional Settings ...." & smFeed
                        pfuntesttextboxes = pfuntesttextboxes & smFeed
                        pfuntesttextboxes = pfuntesttextboxes & ModDocVALREREL.pfunModdocVALREREL("S70")
                    End If
                    bIShowedTwice = True
                End If
            Else
                ' The term is the date difference plus one, e.g. a difference of 364 gives 365.
                dterm = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(22), True), 1)
                dterm += 1  'yes the term is and must be one more than date difference
            End If
        End If

        'all paths need this,
        'this is your date, because you need to test and convert it

        If pfuntesttextboxes = "" Then
            ' A blank sale date clears samRecord(31), so the call-date comparison further down
            ' skips it.
            If Trim(TBoxCallDate.Text) = "" Then
                TBoxCallDate.Text = ""
                samRecord(31) = ""

            Else
                samRecord(31) = modTestDate(TBoxCallDate.Text)
                iError = imError
                If imError <> 0 Then
                    imError = 0
                    Dim schoice As String
                    schoice = ModDocVALREREL.smUSCchoice
                    Select Case schoice
                        Case "171"
                            pfuntesttextboxes = pfuntesttextboxes _
                                                & "Invalid Early Call Date: " & TBoxCallDate.Text & smFeed _
                                                & "   " & modErrorMessage(iError) & smFeed
                        Case Else
                            pfuntesttextboxes = pfuntesttextboxes _
                                                & "Invalid Sale/Early Redemption Date: " & TBoxCallDate.Text & smFeed _
                                                & "   " & modErrorMessage(iError) & smFeed
                    End Select


                Else
                    samRecord(31) = ChangeToMDY(samRecord(31))
                    ' Under "171" a sale date past the TO date is always an error; for other
                    ' choices it is an error except in the reports case described above.
                    If modDateYYYY(samRecord(31)) > modDateYYYY(samRecord(22)) Then
                        Dim schoice As String
                        schoice = ModDocVALREREL.smUSCchoice
                        Select Case schoice
                            Case "171"
                                pfuntesttextboxes = pfuntesttextboxes _
                                                    & "Invalid Early Date: Must be earlier than Maturity date." & smFeed
                            Case Else
                                ' When opened from reports outside VALREREL82 mode, a sale date after
                                ' maturity is accepted without a message.
                                If bIWasCalledByReports And ModFASBClients.bmVALREREL80isVALREREL82 = False Then
                                    pfuntesttextboxes = pfuntesttextboxes
                                Else
                                    pfuntesttextboxes = pfuntesttextboxes _
                                                        & "Invalid Sale/Early Redemption Date: Must be earlier than Maturity date." & smFeed
                                End If
                        End Select
                    End If

                    ' Only a date strictly before the begin date is rejected, so a sale date equal
                    ' to the begin date passes.
                    If modDateYYYY(samRecord(31)) < modDateYYYY(samRecord(3)) Then
                        Dim schoice As String
                        schoice = ModDocVALREREL.smUSCchoice
                        Select Case schoice
                            Case "171"
                                pfuntesttextboxes = pfuntesttextboxes _
                                                    & "Invalid Early Call Date: Must be later than Begin date." & smFeed
                            Case Else
                                pfuntesttextboxes = pfuntesttextboxes _
                                                      & "Invalid Sale/Early Redemption Date: Must be later than Begin date." & smFeed
                        End Select
                    End If
                End If
            End If
        End If

        '=================  paths without a Desired ======================================  
        Dim sMessagePart As String = "Invalid Price "
        ' This block runs only when the Desired box is blank. Unlike the date checks, it runs even
        ' after earlier errors, so a bad price adds its own line.
        If Trim(TBoxDesired.Text) = "" Then
            '--------------TEST THE PAYMENT, I AM OKAY GET THE AMOUNT and test distribute--------------

            Try
                dpayment = CDbl(TboxPayment.Text)
                Dim schoice As String
                schoice = ModDocVALREREL.smUSCchoice
                ' Under "171" the entry is subtracted from par (par 1000, entry 20 gives 980);
                ' under "271" it is added (1020); any other choice uses the entry itself with its
                ' sign dropped.
                Select Case schoice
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

                If pfuntesttextboxes = "" Then
                    Try
                        ' Zero principal is thrown on purpose, so it yields the price message
                        ' instead of an infinite percentage.
                        If dprincipal = 0 Then Throw New DivideByZeroException()
                        ' The price is a percentage of par, e.g. 980 on 1000 gives "98.00000".
                        samRecord(28) = Format(((dpayment / dprincipal) * 100), "#0.00000")
                    Catch
                        pfuntesttextboxes = pfuntesttextboxes & sMessagePart & TboxPayment.Text & smFeed
                        pfuntesttextboxes = pfuntesttextboxes & "   Can not determine a %" & smFeed
                    End Try
                    'samrecord(28) is the price number saved in variable db it can be changed prior to saving on this formVALREREL81
                    samRecord(27) = Format(dpayment, "#,##0.00")

                    ' At most one of samRecord(4) and samRecord(5) ends up non-zero: payment 980
                    ' on par 1000 puts 20.00 in (4), and equal amounts leave both at 0.00.
                    samRecord(4) = "0.00"
                    samRecord(5) = "0.00"

                    If dprincipal > dpayment Then
                        samRecord(4) = Format(dprincipal - dpayment, "#,##0.00")
                    End If
                    If dpayment > dprincipal Then
                        samRecord(5) = Format(dpayment - dprincipal, "#,##0.00")
                    End If

                End If

            Catch
                dpayment = 0
                pfuntesttextboxes = pfuntesttextboxes & sMessagePart & TboxPayment.Text & smFeed
            End Try
        End If

        '=================  ConvertibleDate vs ConvertibleRate ======================================
        If pfuntesttextboxes = "" Then
            Dim sEIRDate_Yield_PresentValue As String
            ' The convertible check returns its own message, and a non-empty result replaces the
            ' (empty) message here.
            sEIRDate_Yield_PresentValue = ModfunFASBConvertibleBondsTestField3738(Trim(TBoxConvertibleDate.Text), Trim(TBoxConvertibleRate.Text), samRecord(1))
            If sEIRDate_Yield_PresentValue <> "" Then
                pfuntesttextboxes = sEIRDate_Yield_PresentValue
            End If
        End If

        '=================  CALLDATE ======================================  
        If pfuntesttextboxes = "" Then
            If Trim(TboxNewCallDate.Text) = "" Then
                TboxNewCallDate.Text = ""
                samRecord(43) = ""

            Else
                ' The call date goes through the same modTestDate, imError and ChangeToMDY
                ' sequence as the other dates.
                samRecord(43) = modTestDate(TboxNewCallDate.Text)
                iError = imError
                If imError <> 0 Then
                    imError = 0
                    pfuntesttextboxes = pfuntesttextboxes _
                    & "Invalid Call Date: " & TboxNewCallDate.Text & smFeed & _
                    "   " & modErrorMessage(iError) & smFeed
                Else
                    samRecord(43) = ChangeToMDY(samRecord(43))
                    If modDateYYYY(samRecord(43)) > modDateYYYY(samRecord(22)) Then
                        pfuntesttextboxes = pfuntesttextboxes _
                        & "Invalid Call Date: Must be earlier than Maturity date." & smFeed
                    End If
                    ' Here a date equal to the begin date is rejected (<=), unlike the sale-date
                    ' check above.
                    If modDateYYYY(samRecord(43)) <= modDateYYYY(samRecord(3)) Then
                        pfuntesttextboxes = pfuntesttextboxes _
                        & "Invalid Call Date: Must be later than Begin date." & smFeed
                    End If
                    ' When both dates are present, the sale date must be strictly earlier than the
                    ' call date.
                    If Not samRecord(31) = "" And Not samRecord(43) = "" Then

                        If modDateYYYY(samRecord(31)) >= modDateYYYY(samRecord(43)) Then
                            pfuntesttextboxes = pfuntesttextboxes _
                                                & "A Sale/Early Redeem date must be earlier than a Call Date." & smFeed
                        End If
                    End If
                End If
            End If
        End If
        '=================  CALLPRice ======================================  


        If pfuntesttextboxes = "" Then
            ' Defaults to 100.00 whenever this block runs, including when the call price box is
            ' blank.
            samRecord(44) = "100.00"
            If Trim(TboxNewCallPrice.Text) = "" Then
                TboxNewCallPrice.Text = ""

            ElseIf samRecord(43) = "" Then
                ' A call price is refused unless a call date was stored in samRecord(43) above.
                pfuntesttextboxes = pfuntesttextboxes & "A Call Price requires a Call Date." & smFeed
            Else
                Dim dNewCallPrice As Double = 0
                Try
                    dNewCallPrice = CDbl(TboxNewCallPrice.Text)
                    If dNewCallPrice < 0 Then
                        pfuntesttextboxes = pfuntesttextboxes & "A Call Price can not be negative." & smFeed
                    End If
                    If pfuntesttextboxes = "" Then

                        ' Values under 200 are taken as a percentage already. Larger values are
                        ' taken as an amount and converted, e.g. 1,050 on par 1000 gives
                        ' "105.00000".
                        If dNewCallPrice < 200 Then
                            samRecord(44) = Format(dNewCallPrice, "#.00000")
                        Else
                            'Call Price needs to be a percentage
                            samRecord(44) = Format(dNewCallPrice / dprincipal * 100, "#.00000")
                        End If
                    End If
                Catch

                    dNewCallPrice = 0
                    pfuntesttextboxes = pfuntesttextboxes & "Invalid Call Price: " & TboxNewCallPrice.Text & smFeed
                End Try
            End If

        End If

        If pfuntesttextboxes = "" Then
            ' samRecord(14) is set to "1" only when every check has passed.
            samRecord(14) = "1"

            'calculate present value income sr5 -  expense sr6); next put income minus expense in  adust princ sr29
            dincome = CDbl(samRecord(4))    'income before discount is subtracted
            dexpense = CDbl(samRecord(5))
            ' Adjusted principal is par minus samRecord(4) plus samRecord(5), e.g. par 1000 with
            ' income 20 gives 980.00. When the Desired box was filled, (4) and (5) keep whatever
            ' samRecord already held.
            dadjustedprincipal = dprincipal - dincome + dexpense
            samRecord(29) = Format(dadjustedprincipal, "#,##0.00") '='A' value adjust princ sr29
            ' The deferral is stored as a size without sign, e.g. income 20 and expense 0 gives
            ' 20.00.
            ddeferral = dincome - dexpense ' positive or negative val
            If ddeferral < 0 Then
                ddeferral *= -1
            End If
            samRecord(8) = Format(ddeferral, "#,##0.00")
        End If
        Return pfuntesttextboxes
    End Function

    Private Sub psubdisplayerror(ByVal serror As String)
        ' An empty message is replaced by generic text, so the box never opens blank.
        If serror = "" Then
            serror = "A result could not be obtained based on the Input data."
        End If
        qfunMsgBox(serror, "Error", "O", "O", "")
    End Sub
#Region "END"

    Private Sub psubEscape()
        ' End of program psubclose to vbcode
        psubclose()
    End Sub

    Private Sub psubclose()
        Close()
    End Sub


#End Region


#Region "HELP"

    Private Sub psubF1()
        ' The wait cursor covers loading the help text, which comes from pfunRTB1Text; the cursor
        ' is then moved using alMoveCursorArray and set back to the default.
        Me.Cursor = Cursors.WaitCursor
        moddata.ModForm.qsubQuickHelp(pfunRTB1Text())
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

#End Region

End Class
