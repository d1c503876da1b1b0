' Connects the screen's F-key buttons, function labels and keys to the help, print, copy, save,
' graph and close routines, and checks the typed bond terms. The checks fill the shared samRecord
' slots and the module-level amounts: par, coupon, price, discount or premium, adjusted principal
' and deferral. F7 moves the typed text into those variables, solves the effective rate from them,
' and fills ListView1 with effective-interest and straight-line columns side by side. The text
' must reach samRecord and the shared amounts before the rate is solved or the schedule filled,
' because both read them.
Partial Class FormVALREREL70

    Private Sub btnPrintPrefs_Click(sender As Object, e As EventArgs)
        psubPrintPrefs()
    End Sub

    Private Sub btnf2_Click(sender As Object, e As EventArgs)
        'this routine prints whatever is in the listview (win32 print spooler - default printer)
        psubPrintListView()
    End Sub

    Private Sub btnf3_Click(sender As Object, e As EventArgs)
        'copies listview to clipboard

        psubCopyListView()

    End Sub

    ''' <summary>
    ''' The button does nothing unless LabelF6 is showing; psubFillListView shows it only when
    ''' alGraph holds more than two entries.
    ''' </summary>
    Private Sub btnf6_Click(sender As Object, e As EventArgs)
        If LabelF6.Visible Then
            psubf6()
        End If


    End Sub

    Private Sub btnf5_Click(sender As Object, e As EventArgs)
        psubSaveInputData()

    End Sub

    Private Sub InputRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubRefreshInput()
    End Sub

    ''' <summary>
    ''' Sets the days-in-year basis: RB1 gives 360, RB6 gives 365, and anything else gives 366. The
    ''' first assignment only matters if neither branch runs, and one always does.
    ''' </summary>
    Private Sub psubsetRB1text()

        ddaysinyear = 360
        If RB1.Checked = True Then
            ddaysinyear = 360

        ElseIf RB6.Checked = True Then
            ddaysinyear = 365
        Else
            ddaysinyear = 366
        End If
    End Sub

    ''' <summary>
    ''' Sets payments per year: RB3 gives 4, RB4 gives 2 and RB5 gives 1. With RB1 or RB2 checked,
    ''' the default of 2 set first stays.
    ''' </summary>
    Private Sub psubsetRB3text()

        dpaymentsperyear = 2
        If RB1.Checked = True Then
        End If
        If RB2.Checked = True Then
        End If
        If RB3.Checked = True Then
            dpaymentsperyear = 4

        End If
        If RB4.Checked = True Then
            dpaymentsperyear = 2

        End If
        If RB5.Checked = True Then
            dpaymentsperyear = 1

        End If
    End Sub

    Private Sub btnEscape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        psubEscape()
    End Sub

    Private Sub psubShowMarketing_click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' The dialog opens modally with this form as owner. A form shown with ShowDialog is not
        ' disposed on close, so it is disposed here.
        Dim X As New FormMarketingRTB
        X.ShowDialog(Me)
        X.Dispose()

    End Sub

    Private Sub btnf1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        psubF1()
    End Sub

    ''' <summary>
    ''' Returns every error message found, each ending in smFeed; an empty result means all checks
    ''' passed and the samRecord slots are filled. Each later section runs only while no message has
    ''' been collected, so the first failing section decides what the user sees. dEIRoverride is
    ''' reset to 0 on every call.
    ''' </summary>
    Private Function pfuntesttextboxes() As String
        pfuntesttextboxes = ""
        dEIRoverride = 0

        Dim iError As Integer

        Try
            ' A negative par is accepted by flipping its sign and rewriting the box; non-numeric
            ' text makes CDbl throw and lands in the Catch.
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
            ' A blank rate is written back as "0" so CDbl does not throw; a zero coupon passes.
            If Trim(TboxRate.Text) = "" Then
                TboxRate.Text = "0"
            End If

            dnoterate = CDbl(TboxRate.Text)
            If dnoterate < 0 Then
                dnoterate *= -1
                TboxRate.Text = Format(dnoterate, "#0.00000")
            End If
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
        ' modTestDate reports failure through imError. The code is copied for modErrorMessage and
        ' reset to 0, so the next date test starts clean.
        iError = imError
        If imError <> 0 Then
            imError = 0
            Dim schoice As String
            schoice = ModDocVALREREL.smUSCchoice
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
            ' Only a date that passed modTestDate is converted to month-day-year form.
            samRecord(3) = ChangeToMDY(samRecord(3))
        End If

        ' The TO (maturity) date goes in slot 22 and is checked the same way as the begin date in
        ' slot 3.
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

        If pfuntesttextboxes = "" Then
            ' Begin and TO dates are compared only after both passed; equal dates are allowed.
            If modDateYYYY(samRecord(3)) > modDateYYYY(samRecord(22)) Then
                pfuntesttextboxes = pfuntesttextboxes & "TO date must be greater than Begin date." & smFeed
                pfuntesttextboxes = pfuntesttextboxes & "   " & ShowAnyDate(samRecord(3)) & " TO " & ShowAnyDate(samRecord(22)) & smFeed
                pfuntesttextboxes = pfuntesttextboxes & ModDocVALREREL.pfunModdocVALREREL("S71")
                ' On a short file, the first failure only sets bIShowedTwice. From the second
                ' failure on, the Regional Settings text from S70 is added too.
                If ModCustomer.bShortFile Then

                    If bIShowedTwice Then
                        pfuntesttextboxes = pfuntesttextboxes & "If this error persists and you are certain the TO date is correct, please refer to the following about Regional Settings ...." & smFeed
                        pfuntesttextboxes = pfuntesttextboxes & smFeed
                        pfuntesttextboxes = pfuntesttextboxes & ModDocVALREREL.pfunModdocVALREREL("S70")
                    End If
                    bIShowedTwice = True
                End If
            Else
                ' modCalcTime gives the day difference between the two dates, and one is added to
                ' it to get the term.
                dterm = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(22), True), 1)
                dterm += 1  'yes the term is and must be one more than date difference
            End If
        End If

        'all paths need this,
        'this is your date, because you need to test and convert it

        If pfuntesttextboxes = "" Then
            ' A blank or all-space box is emptied and slot 31 cleared, so no sale date is carried
            ' forward.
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
                    ' The sale date may equal maturity; only a later date is refused.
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

                    ' The sale date may equal the begin date; only an earlier one is refused.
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
        ' Price is read only when the Desired box is blank. Otherwise dpayment and slots 4, 5, 27
        ' and 28 are left as they are.
        If Trim(TBoxDesired.Text) = "" Then
            '--------------TEST THE PAYMENT, I AM OKAY GET THE AMOUNT and test distribute--------------

            Try
                dpayment = CDbl(TboxPayment.Text)
                Dim schoice As String
                schoice = ModDocVALREREL.smUSCchoice
                Select Case schoice
                    Case "171"
                        ' Under "171" the box holds issue costs: par 100,000.00 with 500.00 of
                        ' costs gives a price of 99,500.00. Under "271" acquisition costs are
                        ' added instead, giving 100,500.00. Neither path flips a sign or reads a
                        ' percent.
                        dpayment = dprincipal - dpayment
                    Case "271"
                        dpayment = dprincipal + dpayment
                    Case Else
                        If dpayment < 0 Then
                            dpayment *= -1
                            TboxPayment.Text = Format(dpayment, "##.00000")
                        End If
                        ' As the label says ("Price: $ or % of Par"), a price under 200 is a
                        ' percent of par: 97 on 49,200.00 is 47,724.00.
                        If dpayment < 200 Then dpayment = dprincipal * dpayment / 100
                End Select

                If pfuntesttextboxes = "" Then
                    Try
                        ' Dividing a Double by zero does not throw, so a zero par is thrown here
                        ' on purpose to reach the "Can not determine a %" message.
                        If dprincipal = 0 Then Throw New DivideByZeroException()
                        ' The price as a percent of par: 47,724.00 on 49,200.00 gives 97.00000.
                        samRecord(28) = Format(((dpayment / dprincipal) * 100), "#0.00000")
                    Catch
                        pfuntesttextboxes = pfuntesttextboxes & sMessagePart & TboxPayment.Text & smFeed
                        pfuntesttextboxes = pfuntesttextboxes & "   Can not determine a %" & smFeed
                    End Try
                    'samrecord(28) is the price number saved in variable db it can be changed prior to saving on this formVALREREL81
                    samRecord(27) = Format(dpayment, "#,##0.00")

                    ' Slot 4 holds the discount (par minus price) and slot 5 the premium (price
                    ' minus par). At most one of them is non-zero; a price equal to par leaves
                    ' both at 0.00.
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
                ' Text CDbl cannot read zeroes the price and reports what was typed.
                dpayment = 0
                pfuntesttextboxes = pfuntesttextboxes & sMessagePart & TboxPayment.Text & smFeed
            End Try
        End If

        '=================  ConvertibleDate vs ConvertibleRate ======================================
        If pfuntesttextboxes = "" Then
            Dim sEIRDate_Yield_PresentValue As String
            ' The convertible date and rate are checked against the coupon in slot 1. Any message
            ' returned replaces the result, which is empty at this point.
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
                samRecord(43) = modTestDate(TboxNewCallDate.Text)
                iError = imError
                If imError <> 0 Then
                    imError = 0
                    pfuntesttextboxes = pfuntesttextboxes _
                    & "Invalid Call Date: " & TboxNewCallDate.Text & smFeed & _
                    "   " & modErrorMessage(iError) & smFeed
                Else
                    samRecord(43) = ChangeToMDY(samRecord(43))
                    ' The call date may equal maturity. It must fall strictly after the begin
                    ' date, because equal is refused by the next test.
                    If modDateYYYY(samRecord(43)) > modDateYYYY(samRecord(22)) Then
                        pfuntesttextboxes = pfuntesttextboxes _
                        & "Invalid Call Date: Must be earlier than Maturity date." & smFeed
                    End If
                    If modDateYYYY(samRecord(43)) <= modDateYYYY(samRecord(3)) Then
                        pfuntesttextboxes = pfuntesttextboxes _
                        & "Invalid Call Date: Must be later than Begin date." & smFeed
                    End If
                    ' When both a sale date and a call date are given, the sale must come strictly
                    ' before the call.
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
            ' 100.00 is set first, so a blank Call Price box leaves a call at par.
            samRecord(44) = "100.00"
            If Trim(TboxNewCallPrice.Text) = "" Then
                TboxNewCallPrice.Text = ""

            ElseIf samRecord(43) = "" Then
                pfuntesttextboxes = pfuntesttextboxes & "A Call Price requires a Call Date." & smFeed
            Else
                Dim dNewCallPrice As Double = 0
                Try
                    dNewCallPrice = CDbl(TboxNewCallPrice.Text)
                    If dNewCallPrice < 0 Then
                        ' A negative price only adds a message; the non-empty result then skips
                        ' the formatting below.
                        pfuntesttextboxes = pfuntesttextboxes & "A Call Price can not be negative." & smFeed
                    End If
                    If pfuntesttextboxes = "" Then

                        ' Under 200 the value is kept as a percent. From 200 up it is dollars:
                        ' 101,000.00 on par 100,000.00 gives 101.00000.
                        If dNewCallPrice < 200 Then
                            samRecord(44) = Format(dNewCallPrice, "#.00000")
                        Else
                            'Call Price needs to be a percentage
                            If dprincipal = 0 Then Throw New DivideByZeroException()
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
            ' Reached only when every check passed.
            samRecord(14) = "1"

            'calculate present value income sr5 -  expense sr6); next put income minus expense in  adust princ sr29
            dincome = CDbl(samRecord(4))    'income before discount is subtracted
            dexpense = CDbl(samRecord(5))
            dadjustedprincipal = dprincipal - dincome + dexpense
            samRecord(29) = Format(dadjustedprincipal, "#,##0.00") '='A' value adjust princ sr29
            ddeferral = dincome - dexpense ' positive or negative val
            If ddeferral < 0 Then
                ddeferral *= -1
            End If
            samRecord(8) = Format(ddeferral, "#,##0.00")
        End If
        Return pfuntesttextboxes
    End Function


    ''' <summary>
    ''' Escape, F4 and the close button all end here, in Close.
    ''' </summary>
    Private Sub psubEscape()
        ' End of program psubclose to vbcode
        psubclose()
    End Sub

    Private Sub psubF1()
        ' The wait cursor covers the help screen, which gets the side panel's text. The cursor is
        ' then moved back onto the function labels.
        Me.Cursor = Cursors.WaitCursor
        moddata.ModForm.qsubQuickHelp(pfunRTB1Text())
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub


    Private Sub psubclose()
        Close()
    End Sub

    ''' <summary>
    ''' "Update Schedule F7", as on its twin 041: the typed terms are tested and moved into
    ''' samRecord, the effective rate is solved from the price (or the override taken) and shown,
    ''' and the schedule is filled.
    ''' </summary>
    Private Sub BtnDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDisplay.Click
        ' The days basis is set before the text is moved, so the rate is solved on the chosen
        ' basis. pfunMoveTextToVariables returns messages the same way as the checks above: empty
        ' means ready.
        psubsetRB1text()
        Dim sMsg As String = pfunMoveTextToVariables()
        If sMsg = "" Then
            dEIR = modfunFASBBondCalculateRate()
            ' A non-zero override replaces the solved rate before the failure test, so an override
            ' also stands in for a rate that could not be solved. A result at or below -9999 is
            ' treated as no solution.
            If dEIRoverride <> 0 Then dEIR = dEIRoverride
            If dEIR <= -9999 Then sMsg = "Effective interest rate could not be calculated" & smFeed
        End If
        If sMsg <> "" Then
            qfunMsgBox(sMsg, "Error", "O", "O", "")
            Exit Sub
        End If
        ' The rate goes to slots 16 and 34 and the EIR box before the schedule is filled, because
        ' psubFillListView reads dEIR.
        samRecord(16) = Format(dEIR, "#0.00000")
        samRecord(34) = samRecord(16)
        TboxEIRC.Text = samRecord(16)
        psubFillListView()
    End Sub

    ''' <summary>
    ''' The keys the screen's labels name: F1 help, F2 print, F3 copy, F4 or Escape close, F5 save
    ''' input, F6 graph, F7 update. A click on an F label is its key.
    ''' </summary>
    Private Sub FormVALREREL70_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        ' F2, F3 and F5 act only while their label is showing; F1, F4, Escape, F6 and F7 always
        ' act.
        Select Case e.KeyCode
            Case Keys.F1
                psubF1()
            Case Keys.F2
                If LabelF2.Visible Then psubPrintListView()
            Case Keys.F3
                If LabelF3.Visible Then psubCopyListView()
            Case Keys.F4, Keys.Escape
                psubEscape()
            Case Keys.F5
                If LabelF5.Visible Then psubSaveInputData()
            Case Keys.F6
                psubf6()
            Case Keys.F7
                ' F7 runs the same path as clicking Update Schedule; the key arguments stand in
                ' for the click's EventArgs.
                BtnDisplay_Click(sender, e)
        End Select
    End Sub

    Private Sub LabelF_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LabelF1.MouseUp, LabelF2.MouseUp, LabelF3.MouseUp, LabelF4.MouseUp, LabelF5.MouseUp, LabelF6.MouseUp
        ' The label name after its fifth character is parsed as a key name: LabelF3 gives "F3",
        ' which is Keys.F3. A left click then takes the same route as pressing F3. Only the left
        ' button counts.
        If e.Button = MouseButtons.Left Then FormVALREREL70_KeyDown(sender, New KeyEventArgs(CType([Enum].Parse(GetType(Keys), Mid(CType(sender, Label).Name, 6)), Keys)))
    End Sub

    ''' <summary>
    ''' Fills ListView1 with the bond in samRecord bought at dadjustedprincipal by both methods,
    ''' under the screen's headings: B = C plus or minus D, C = Par * Coupon, D = E - F or F - E,
    ''' E = prior H * EIR, F = Par * Constant rate (the coupon), G = the month's straight-line D,
    ''' H = D - G, I the effective book value, J the straight-line book value, K = I - J; quarter
    ''' and annual totals of B to H when CB1 asks for them.
    ''' </summary>
    Private Sub psubFillListView()
        Cursor = Cursors.WaitCursor
        ' Updating is suspended while rows are built, and the "Calculating" notice stays up until
        ' the end.
        ModInvokeListViewBeginUpdate(ListView1)
        qsubDoing(True, "Calculating")
        psubSetLV1ColumnNames()
        imGraphInputLV2Highlight = 5
        Dim iSign As Integer = 1
        ' iSign is -1 for a premium (expense over income), so B becomes C minus D and J becomes
        ' par plus the straight-line column.
        If dexpense > dincome Then iSign = -1
        Dim htSL As New Hashtable
        Dim alCells As New ArrayList
        Try
            ' Straight-line rows are keyed by the year and month of their first field, and each
            ' row is stored already split. A later row for the same month replaces the earlier
            ' one.
            For Each s As String In modfunFASBBondStraightLine(dadjustedprincipal)
                htSL(modDateYYMM(Split(s, cmChar, -1, CompareMethod.Text)(0))) = Split(s, cmChar, -1, CompareMethod.Text)
            Next
            For Each s As String In modfunFASBBondAmortize(samRecord(3), samRecord(22), samRecord(2), Format(dadjustedprincipal, "#0.00"), Format(dConstantRate, "#0.00000"), Format(dEIR, "#0.00000"), samRecord(21), "", samRecord(20), False, "0", Format(ddeferral, "#0.00"))
                Dim sa() As String = Split(s, cmChar, -1, CompareMethod.Text)
                ' A month with no straight-line row uses zeros, so G is 0.00, H equals D and J
                ' equals par.
                Dim saSL() As String = {"", "0.00", "0.00", "0.00"}
                If htSL.ContainsKey(modDateYYMM(sa(0))) Then saSL = CType(htSL(modDateYYMM(sa(0))), String())
                ' With iSign 1, par 49,200.00 and a straight-line field of 1,200.00, J is
                ' 48,000.00.
                Dim dJ As Double = dprincipal - iSign * CDbl(saSL(3))
                alCells.Add(sa(0) & cmChar & Format(CDec(sa(5)) + iSign * CDec(sa(1)), "#,##0.00") & cmChar & sa(5) & cmChar & sa(1) & cmChar & sa(6) & cmChar & sa(5) & cmChar & saSL(2) & cmChar & Format(CDec(sa(1)) - CDec(saSL(2)), "#,##0.00") & cmChar & sa(7) & cmChar & Format(dJ, "#,##0.00") & cmChar & Format(CDbl(sa(7)) - dJ, "#,##0.00"))
            Next
        Catch ex As Exception
            ' If either generator or any parse fails, all rows are dropped and the error is shown.
            ' The schedule is still drawn, holding only its opening row.
            alCells = New ArrayList
            qfunMsgBox("The schedule could not be calculated: " & ex.Message, "Error", "O", "O", "")
        End Try
        ' The opening row leaves B to H blank and starts both book values at the adjusted
        ' principal, with K at 0.00.
        Dim sCarry As String = Format(dadjustedprincipal, "#,##0.00")
        modsubFASBBondFillSchedule(ListView1, {" ", " ", " ", " ", " ", " ", " ", sCarry, sCarry, "0.00"}, alCells, 7, iEndingFiscalMonth, bShowQuarterlyTotals, bShowQuarterlyTotals)
        ModInvokeListViewEndUpdate(ListView1)
        qsubDoing(False, "")
        Cursor = Cursors.Default
        ' Print, copy and their menu items are enabled only when rows exist. Graph needs more than
        ' two entries in alGraph.
        LabelF2.Visible = alCells.Count > 0
        LabelF3.Visible = LabelF2.Visible
        LabelF6.Visible = alGraph.Count > 2
        mMenuF2.Enabled = LabelF2.Visible
        mMenuF3.Enabled = LabelF2.Visible
        mMenuF6.Enabled = LabelF6.Visible
    End Sub

End Class
