' Validates the form's input boxes, turns the values into shared numeric fields (dprincipal,
' dnoterate, dterm, dpayment and others) and into formatted strings in samRecord, and returns all
' problems as one message. The checks run in a fixed order, and most later groups run only while
' the message is still empty, so a bad par or date stops the later checks. Date checks read the
' shared imError left by modTestDate. psubdisplayerror shows a returned message, psubEscape closes
' the form through psubclose, and psubF1 shows quick help.
Option Strict Off
Option Explicit On


Imports System.Drawing.Printing
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports System


Partial Public Class FormVALREREL71
    Inherits MasterForm






    ''' <summary>
    ''' Returns "" when every check passes, otherwise the collected messages, each ending in smFeed.
    ''' With Option Strict Off, text is assigned straight to Double; text that will not convert
    ''' throws and is handled by the surrounding Catch.
    ''' </summary>
    Private Function pfuntesttextboxes() As String
        Dim serror As String

        serror = ""
        ' dEIRoverride is cleared on every validation pass, before any input is read.
        dEIRoverride = 0
        'checks the loan amount which is required
        Try
            dprincipal = Trim(TboxPrincipal.Text)
            ' A negative par is taken as its absolute value and the box is rewritten, so -5000
            ' shows as 5,000.00.
            If dprincipal < 0 Then
                dprincipal *= -1
                TboxPrincipal.Text = Format(dprincipal, "#,##0.00")
            End If

            samRecord(2) = Format(dprincipal, "#,##0.00")
        Catch
            dprincipal = 0
            serror = serror & "Invalid Par: " & TboxPrincipal.Text + smFeed
        End Try
        Dim iError As Integer

        Try
            'had to put this default in otherwise it errores out when pressing the PRINT button
            If Trim(TboxRate.Text) = "" Then TboxRate.Text = "0"
            dnoterate = Trim(TboxRate.Text)
            If dnoterate < 0 Then
                dnoterate *= -1
                TboxRate.Text = Format(dnoterate, "#0.00000")
            End If

            samRecord(1) = Format(dnoterate, "#0.00000")

        Catch
            dnoterate = 0
            serror = serror & "Invalid Rate: " & TboxRate.Text + smFeed
        End Try

        dConstantRate = dnoterate 'Have to use dConstantRate in order for the Call Date & money out do not affect the EIR calculation (Used in Initialize1stMonth)

        ' modTestDate reports failure through the shared imError, so it is copied to iError and
        ' reset to 0; otherwise the next date check would see the old error.
        samRecord(3) = modTestDate(Trim(TboxTerm.Text))
        iError = imError
        If imError <> 0 Then
            imError = 0
            ' The smUSCchoice "171" screen names this field the Issue date; all other choices call
            ' it the Begin date.
            Select Case smUSCchoice
                Case "171"
                    serror = serror & "Invalid Issue date: " & TboxTerm.Text + smFeed + "   " & modErrorMessage(iError) + smFeed
                Case Else
                    serror = serror & "Invalid Begin date: " & TboxTerm.Text + smFeed + "   " & modErrorMessage(iError) + smFeed
            End Select
        Else
            samRecord(3) = ChangeToMDY(samRecord(3))
        End If

        'Get the Maturity date into field 22
        samRecord(22) = modTestDate(Trim(TboxIncome.Text))
        iError = imError
        If imError <> 0 Then
            imError = 0
            serror = serror & "Invalid TO date: " & TboxIncome.Text + smFeed + "   " & modErrorMessage(iError) + smFeed
        Else
            samRecord(22) = ChangeToMDY(samRecord(22))
        End If
        ' The dates are compared only when both parsed, using modDateYYYY values in place of the
        ' MDY strings.
        If serror = "" Then
            If modDateYYYY(samRecord(3)) > modDateYYYY(samRecord(22)) Then
                serror = serror & "TO date must be greater than Begin date." + smFeed
                serror = serror & "   " & ShowAnyDate(samRecord(3)) & " TO " & ShowAnyDate(samRecord(22)) + smFeed
                serror = serror & pfunModdocVALREREL("S71")
                ' When bShortFile is set, the first failure marks bIShowedTwice, and any repeat
                ' adds the extra S70 text after the S71 text.
                If bShortFile Then
                    If bIShowedTwice Then
                        serror = serror & "If this error persists and you are certain the TO date is correct, please refer to the following about Regional Settings ...." + smFeed
                        serror = serror & smFeed
                        serror = serror & pfunModdocVALREREL("S70")
                    End If
                    'this is added to protect versions from having modDocValrerel referenced
                    bIShowedTwice = True
                End If
            Else
                ' dterm is the modCalcTime result between the Begin and TO dates, plus one.
                dterm = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(22), True), 1)
                dterm += 1
            End If
        End If

        If serror = "" Then
            ' The sale/early date is optional; a blank box clears field 31. Both range checks run,
            ' so one date can add two messages.
            If Trim(TBoxCallDate.Text) = "" Then
                TBoxCallDate.Text = ""
                samRecord(31) = ""
            Else
                samRecord(31) = modTestDate(Trim(TBoxCallDate.Text))
                iError = imError
                If imError <> 0 Then
                    imError = 0
                    Select Case smUSCchoice
                        Case "171"
                            serror = serror & "Invalid Early Call Date: " & TBoxCallDate.Text + smFeed + "   " & modErrorMessage(iError) + smFeed
                        Case Else
                            serror = serror & "Invalid Sale/Early Redemption Date: " & TBoxCallDate.Text + smFeed + "   " & modErrorMessage(iError) + smFeed
                    End Select
                Else
                    samRecord(31) = ChangeToMDY(samRecord(31))

                    If modDateYYYY(samRecord(31)) > modDateYYYY(samRecord(22)) Then
                        Select Case smUSCchoice
                            Case "171"
                                serror = serror & "Invalid Early Date: Must be earlier than Maturity date." + smFeed
                            Case Else
                                serror = serror & "Invalid Sale/Early Redemption Date: Must be earlier than Maturity date." + smFeed
                        End Select

                    End If

                    If modDateYYYY(samRecord(31)) < modDateYYYY(samRecord(3)) Then
                        Select Case smUSCchoice
                            Case "171"
                                serror = serror & "Invalid Early Call Date: Must be later than Begin date." + smFeed
                            Case Else
                                serror = serror & "Invalid Sale/Early Redemption Date: Must be later than Begin date." + smFeed
                        End Select
                    End If

                End If
            End If
        End If

        'Get the new Purchase Price
        Dim sPayPrompt As String
        sPayPrompt = "Invalid Price "
        ' The price is read only when TBoxDesired is blank; otherwise dpayment and fields 27, 28,
        ' 4 and 5 keep their earlier values.
        If Trim(TBoxDesired.Text) = "" Then
            Try
                dpayment = Trim(TboxPayment.Text)

                ' Choice "171" treats the entry as an amount taken off par and "271" as an amount
                ' added to it. With a par of 100,000 and an entry of 2,000, these give 98,000 and
                ' 102,000. Other choices take the entry as the price and drop its sign.
                Select Case smUSCchoice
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

                If serror = "" Then
                    ' For choice "71", a value under 200 is a percent of par: 98.5 on 100,000
                    ' stores "98.50000" and gives a price of 98,500. Otherwise the percent is
                    ' worked out: 98,000 / 100,000 * 100 = 98.00000. A zero par cannot give a
                    ' percent.
                    If dpayment < 200 And smUSCchoice = "71" Then
                        samRecord(28) = Format(dpayment, "#0.00000")
                        dpayment = dprincipal * (dpayment / 100)
                    Else
                        Try
                            If dprincipal = 0 Then Throw New DivideByZeroException()
                            samRecord(28) = Format(dpayment / dprincipal * 100, "#0.00000")
                        Catch
                            serror = serror & sPayPrompt & TboxPayment.Text & smFeed
                            serror = serror & "   Can not determine a %" + smFeed
                        End Try
                    End If
                    samRecord(27) = Format(dpayment, "#,##0.00")

                    'Get the new 'Income' accrued months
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
                serror = serror & sPayPrompt & TboxPayment.Text & smFeed
            End Try
        End If

        If serror = "" Then
            Dim sConvertibleError As String
            ' The convertible date and rate are checked against the rate already formatted into
            ' field 1. Any message returned is added as is.
            sConvertibleError = ModfunFASBConvertibleBondsTestField3738(Trim(TBoxConvertibleDate.Text), Trim(TBoxConvertibleRate.Text), samRecord(1))
            If sConvertibleError <> "" Then
                serror = serror & sConvertibleError
            End If
        End If

        If serror = "" Then
            ' The new call date is optional. It must fall strictly after the Begin date and no
            ' later than maturity. A sale date must come before it unless
            ' bmACalledCallableBondRequiresASaleDate is set.
            If Trim(TboxNewCallDate.Text) = "" Then
                TboxNewCallDate.Text = ""
                samRecord(43) = ""
            Else
                samRecord(43) = modTestDate(Trim(TboxNewCallDate.Text))
                iError = imError
                If imError <> 0 Then
                    imError = 0
                    serror = serror & "Invalid Call Date: " & TboxNewCallDate.Text + smFeed + "   " & modErrorMessage(iError) + smFeed
                Else
                    samRecord(43) = ChangeToMDY(samRecord(43))
                    If modDateYYYY(samRecord(43)) > modDateYYYY(samRecord(22)) Then
                        serror = serror & "Invalid Call Date: Must be earlier than Maturity date." + smFeed
                    End If

                    If modDateYYYY(samRecord(43)) <= modDateYYYY(samRecord(3)) Then
                        serror = serror & "Invalid Call Date: Must be later than Begin date." + smFeed
                    End If

                    If samRecord(31) <> "" And samRecord(43) <> "" Then
                        If modDateYYYY(samRecord(31)) >= modDateYYYY(samRecord(43)) And Not bmACalledCallableBondRequiresASaleDate Then
                            serror = serror & "A Sale/Early Redeem date must be earlier than a Call Date." + smFeed
                        End If
                    End If
                End If
            End If
        End If

        If serror = "" Then
            ' Field 44 defaults to 100.00 even when no call date is given. A call price needs a
            ' call date.
            samRecord(44) = "100.00"
            If Trim(TboxNewCallPrice.Text) = "" Then
                TboxNewCallPrice.Text = ""
            ElseIf samRecord(43) = "" Then
                serror = serror & "A Call Price requires a Call Date." + smFeed
            Else
                Dim NewCallPrice As Double
                NewCallPrice = 0
                Try
                    NewCallPrice = Trim(TboxNewCallPrice.Text)
                    If NewCallPrice < 0 Then
                        serror = serror & "A Call Price can not be negative." + smFeed
                    End If
                    If serror = "" Then
                        ' As with the purchase price, a value under 200 is a percent. A larger
                        ' value is a dollar amount: 101,000 on a par of 100,000 becomes 101.00000.
                        ' A zero par or text that will not convert goes to the Catch.
                        If NewCallPrice < 200 Then
                            samRecord(44) = Format(NewCallPrice, "#.00000")
                        Else
                            If dprincipal = 0 Then Throw New DivideByZeroException()
                            samRecord(44) = Format(NewCallPrice / dprincipal * 100, "#.00000")
                        End If
                    End If
                Catch
                    NewCallPrice = 0
                    serror = serror & "Invalid Call Price: " & TboxNewCallPrice.Text + smFeed
                End Try
            End If
        End If

        ' The final figures are read back from the formatted fields 4 and 5. A par of 100,000 with
        ' 2,000 below par gives an adjusted principal of 98,000 and a deferral of 2,000. The
        ' deferral is always stored as a positive amount.
        If serror = "" Then
            samRecord(14) = "1"
            dincome = samRecord(4)
            dexpense = samRecord(5)
            dadjustedprincipal = dprincipal - dincome + dexpense
            samRecord(29) = Format(dadjustedprincipal, "#,##0.00")
            ddeferral = dincome - dexpense
            If ddeferral < 0 Then
                ddeferral *= -1
            End If
            samRecord(8) = Format(ddeferral, "#,##0.00")

        End If
        Return serror
    End Function

    ''' <summary>
    ''' An empty message is replaced by a generic one, so the box never shows blank text.
    ''' </summary>
    Private Sub psubdisplayerror(ByVal serror As String)
        'Included for F3 access to the error message
        If serror = "" Then
            serror = "A result could not be obtained based on the Input data."
        End If
        qfunMsgBox(serror, "Error", "O", "O", "")
    End Sub

    ''' <summary>
    ''' Escape shares the close path with the other close actions.
    ''' </summary>
    Private Sub psubEscape()
        psubclose()
    End Sub

    Private Sub psubclose()
        Me.Close()
    End Sub

    ''' <summary>
    ''' The wait cursor stays on while the help text loads and the cursor array is applied, then the
    ''' default cursor is restored.
    ''' </summary>
    Private Sub psubF1()
        Me.Cursor = Cursors.WaitCursor
        ModForm.qsubQuickHelp(pfunRTB1Text)
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub


End Class
