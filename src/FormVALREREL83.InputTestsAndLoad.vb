' Checks the calculator's input boxes, writes the accepted values into the shared samRecord string
' array and numeric fields, and prepares the form when it opens. pfuntesttextboxes validates
' fields in a fixed order and adds every problem to one message string. Most later checks run only
' while that string is still empty, so one early error skips the later checks and leaves their
' samRecord slots as they were. psubdisplayerror shows a non-empty result. Load lays out and
' relabels controls based on smUSCchoice and the VALREREL82 flag. In a cross-app run it also
' rebuilds the derived amounts from samRecord, calculates a rate and fills the list view, then
' clears the cross-app flag.
Partial Public Class FormVALREREL83
    Inherits MasterForm
#Region ""
    ''' <summary>
    ''' Returns the collected error text, or an empty string when every checked field is accepted.
    ''' Principal, rate, begin date and TO date are always checked. Each block after that runs only
    ''' if no error has been collected so far. The derived totals at the end are written only when
    ''' the whole input is accepted.
    ''' </summary>
    Private Function pfuntesttextboxes() As String
        Dim serror As String = ""
        dEIRoverride = 0

        Dim iStartError As Integer
        Dim sField3738 As String

        Try
            ' CDbl parses using the current culture. A negative entry is made positive and written
            ' back to the box so the box shows the value actually used. For example, "-1000"
            ' becomes 1,000.00. If parsing fails, dprincipal becomes 0 and samRecord(2) keeps its
            ' old value.
            dprincipal = CDbl(TboxPrincipal.Text)
            If dprincipal < 0 Then
                dprincipal *= -1
                TboxPrincipal.Text = Format(dprincipal, "#,##0.00")
            End If
            samRecord(2) = Format(dprincipal, "#,##0.00")
        Catch
            dprincipal = 0
            serror += "Invalid Par: " & TboxPrincipal.Text & smFeed
        End Try

        ' ---RATE---
        Try
            ' A blank rate is written back as "0" so that CDbl accepts it, which lets an empty box
            ' mean a zero rate.
            If Trim(TboxRate.Text) = "" Then TboxRate.Text = "0"
            dnoterate = CDbl(TboxRate.Text)
            If dnoterate < 0 Then
                dnoterate *= -1
                TboxRate.Text = Format(dnoterate, "#0.00000")
            End If
            samRecord(1) = Format(dnoterate, "#0.00000")
        Catch
            dnoterate = 0
            serror += "Invalid Rate: " & TboxRate.Text & smFeed
        End Try
        ' Set even when the rate failed to parse, so in that case the constant rate is 0.
        dConstantRate = dnoterate

        ' ---TERM---
        samRecord(3) = modTestDate(TboxTerm.Text)
        ' modTestDate reports failure through the shared imError. The code copies the value first
        ' because imError must be reset to 0 before the next date test, and modErrorMessage needs
        ' the original code.
        iStartError = imError
        If imError <> 0 Then
            imError = 0
            Select Case smUSCchoice
                Case "171"
                    serror += "Invalid Issue date: " & TboxTerm.Text & smFeed & "   " & modErrorMessage(iStartError) & smFeed
                Case Else
                    serror += "Invalid Begin date: " & TboxTerm.Text & smFeed & "   " & modErrorMessage(iStartError) & smFeed
            End Select
        Else
            ' Only a date that passed the test is converted with ChangeToMDY, and the later
            ' comparisons depend on that format.
            samRecord(3) = ChangeToMDY(samRecord(3))
        End If

        '--- INCOME MATURE ---
        samRecord(22) = modTestDate(TboxIncome.Text)
        iStartError = imError
        If imError <> 0 Then
            imError = 0
            serror += "Invalid TO date: " & TboxIncome.Text & smFeed & "   " & modErrorMessage(iStartError) & smFeed
        Else
            samRecord(22) = ChangeToMDY(samRecord(22))
        End If


        ' ---TEST TERM VS MATURITY---
        If serror = "" Then
            ' The TO date must be strictly later than the begin date, so equal dates also fail. If
            ' these checks do not pass, dterm keeps whatever value it had before.
            If modDateYYYY(samRecord(3)) >= modDateYYYY(samRecord(22)) Then
                serror += "TO date must be greater than Begin date." & smFeed
                serror += "   " & ShowAnyDate(samRecord(3)) & " TO " & ShowAnyDate(samRecord(22)) & smFeed
                serror += pfunModdocVALREREL("S71")
                ' For bShortFile, the first failure only sets bIShowedTwice. On the second and
                ' later failures the Regional Settings note and the S70 text are added as well.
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
                dterm += 1
            End If
        End If

        If serror = "" Then
            ' A blank box clears samRecord(31). The later call-date check compares the sale date
            ' with the call date only when this slot is non-empty.
            If Trim(TBoxCallDate.Text) = "" Then
                TBoxCallDate.Text = ""
                samRecord(31) = ""
            Else
                samRecord(31) = modTestDate(TBoxCallDate.Text)
                iStartError = imError
                If imError <> 0 Then
                    imError = 0
                    Select Case smUSCchoice
                        Case "171"
                            serror += "Invalid Early Call Date: " & TBoxCallDate.Text & smFeed & "   " & modErrorMessage(iStartError) & smFeed
                        Case Else
                            serror += "Invalid Sale/Early Redemption Date: " & TBoxCallDate.Text & smFeed & "   " & modErrorMessage(iStartError) & smFeed
                    End Select
                Else
                    samRecord(31) = ChangeToMDY(samRecord(31))
                    ' ---TEST CALL DATE VS MATURITY---
                    If modDateYYYY(samRecord(31)) > modDateYYYY(samRecord(22)) Then
                        ' A sale or early date equal to maturity is accepted. Only a date after
                        ' maturity gives an error.
                        Select Case smUSCchoice
                            Case "171"
                                serror += "Invalid Early Date: Must be earlier than Maturity date." & smFeed
                            Case Else
                                ' Reports-driven runs that are not VALREREL82 accept a sale date past
                                ' maturity without an error.
                                If bIWasCalledByReports And Not bmVALREREL80isVALREREL82 Then
                                    'do not show the error message, and do not save data...
                                Else
                                    serror += "Invalid Sale/Early Redemption Date: Must be earlier than Maturity date." & smFeed
                                End If
                        End Select

                    End If

                    ' A date equal to the begin date is accepted here. The new call date check
                    ' below rejects an equal date.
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

        ' The same prefix is used by both price failures: a parse error and a zero principal.
        Dim sLocalPrice As String = "Invalid Price "
        ' ---PAYMENTS---
        If Trim(TBoxDesired.Text) = "" Then
            ' This block runs only when TBoxDesired is blank. Otherwise dpayment and samRecord 4,
            ' 5, 6, 27 and 28 keep their earlier values, and the totals at the end read
            ' samRecord(4) and (5) as they stand.
            Try
                dpayment = CDbl(TboxPayment.Text)

                ' For "171" the entry is a cost taken off principal: principal 1000 and costs 50
                ' give dpayment 950. For "271" the cost is added: 1000 + 50 gives 1050. For other
                ' choices the entry is the amount itself, made positive.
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
                    Try
                        ' A zero principal is sent to the Catch block, so the user sees the "Can
                        ' not determine a %" message instead of an infinite percentage.
                        If dprincipal = 0 Then Throw New DivideByZeroException()
                        ' Price as a percent of par. For example, 954.50 on 1,000.00 gives
                        ' 95.45000.
                        samRecord(28) = Format((dpayment / dprincipal) * 100, "#0.00000")
                    Catch
                        serror += sLocalPrice & TboxPayment.Text & smFeed
                        serror += "   Can not determine a %" & smFeed
                    End Try
                    ' Discount and premium are mutually exclusive. Principal 1000 with payment
                    ' 954.50 gives samRecord(4) = 45.50 and "D". Payment 1020 gives samRecord(5) =
                    ' 20.00 and "P". Equal amounts leave both at 0.00 with "D".
                    samRecord(27) = Format(dpayment, "#,##0.00")
                    samRecord(4) = "0.00"
                    samRecord(5) = "0.00"
                    samRecord(6) = "D"
                    If dprincipal > dpayment Then samRecord(4) = Format((dprincipal - dpayment), "#,##0.00")
                    If dpayment > dprincipal Then
                        samRecord(5) = Format((dpayment - dprincipal), "#,##0.00")
                        samRecord(6) = "P"
                    End If
                End If
            Catch
                ' A non-numeric payment sets dpayment to 0 and leaves the samRecord price slots
                ' unchanged.
                dpayment = 0
                serror += sLocalPrice & TboxPayment.Text & smFeed
            End Try
        End If


        If serror = "" Then
            ' The convertible date and rate are checked against the formatted rate in
            ' samRecord(1). Any text the check returns is added as an error.
            sField3738 = ModfunFASBConvertibleBondsTestField3738(Trim(TBoxConvertibleDate.Text), Trim(TBoxConvertibleRate.Text), samRecord(1))
            If sField3738 <> "" Then serror += sField3738
        End If


        If serror = "" Then
            ' A blank new call date clears samRecord(43). This is what later makes a Call Price
            ' without a Call Date an error.
            If Trim(TboxNewCallDate.Text) = "" Then
                TboxNewCallDate.Text = ""
                samRecord(43) = ""
            Else
                samRecord(43) = modTestDate(TboxNewCallDate.Text)
                iStartError = imError
                If imError <> 0 Then
                    imError = 0
                    serror += "Invalid Call Date: " & TboxNewCallDate.Text & smFeed & "   " & modErrorMessage(iStartError) & smFeed
                Else
                    samRecord(43) = ChangeToMDY(samRecord(43))
                    ' ---TEST CALL DATE VS MATURITY---
                    If modDateYYYY(samRecord(43)) > modDateYYYY(samRecord(22)) Then
                        ' A call date equal to maturity is accepted. One equal to or before the
                        ' begin date is rejected.
                        serror += "Invalid Call Date: Must be earlier than Maturity date." & smFeed
                    End If
                    If modDateYYYY(samRecord(43)) <= modDateYYYY(samRecord(3)) Then
                        serror += "Invalid Call Date: Must be later than Begin date." & smFeed
                    End If

                    ' When both dates are present, the sale or early redeem date must be strictly
                    ' earlier than the call date.
                    If samRecord(31) <> "" And samRecord(43) <> "" Then
                        If modDateYYYY(samRecord(31)) >= modDateYYYY(samRecord(43)) Then
                            serror += "A Sale/Early Redeem date must be earlier than a Call Date." & smFeed
                        End If
                    End If

                End If
            End If
        End If

        If serror = "" Then
            ' The call price defaults to 100.00 whenever the earlier checks pass, even if the box
            ' is blank.
            samRecord(44) = "100.00"
            If Trim(TboxNewCallPrice.Text) = "" Then
                TboxNewCallPrice.Text = ""
            Else
                If samRecord(43) = "" Then
                    serror += "A Call Price requires a Call Date." & smFeed
                Else
                    Dim dcallprice As Double = 0
                    Try
                        dcallprice = CDbl(TboxNewCallPrice.Text)
                        If dcallprice < 0 Then
                            serror += "A Call Price can not be negative." & smFeed
                        End If
                        If serror = "" Then
                            ' Entries under 200 are taken as a percent of par. Larger entries are
                            ' taken as dollars and converted. For example, 1030 on a 1,000.00
                            ' principal becomes 103.00000.
                            If dcallprice < 200 Then
                                samRecord(44) = Format(dcallprice, "#.00000")
                            Else
                                samRecord(44) = Format((dcallprice / dprincipal) * 100, "#.00000")
                            End If
                        End If
                    Catch
                        ' A non-numeric call price leaves samRecord(44) at the 100.00 default set
                        ' above.
                        dcallprice = 0
                        serror += "Invalid Call Price: " & TboxNewCallPrice.Text & smFeed
                    End Try

                End If
            End If
        End If

        If serror = "" Then
            samRecord(14) = "1" 'decimals on new calculations
            ' Discount and premium are read back from their formatted strings, which include group
            ' separators that CDbl parses per culture.
            dincome = CDbl(samRecord(4))
            dexpense = CDbl(samRecord(5))
            ' Adjusted principal is principal minus discount plus premium. For example, 1000 -
            ' 45.50 + 0 = 954.50, which matches the payment entered.
            dadjustedprincipal = dprincipal - dincome + dexpense
            samRecord(29) = Format(dadjustedprincipal, "#,##0.00")

            ' Because only one of discount and premium can be non-zero, the deferral is whichever
            ' of the two is set, taken as a positive amount.
            ddeferral = dincome - dexpense
            If ddeferral < 0 Then ddeferral *= -1

            samRecord(8) = Format(ddeferral, "#,##0.00")
        End If


        Return serror
    End Function

    Private Sub psubdisplayerror(ByVal serror As String)
        ' An empty message still produces a dialog, with a generic explanation in place of a blank
        ' box.
        If serror = "" Then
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
    ''' <summary>
    ''' Shows help built from pfunRTB1Text, with a wait cursor while it loads, and then calls
    ''' qsubMoveCursor with the same label list that Load builds.
    ''' </summary>
    Private Sub psubF1()
        Me.Cursor = Cursors.WaitCursor
        ModForm.qsubQuickHelp(pfunRTB1Text())
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

#End Region

    Private Sub FormVALREREL83_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The window title comes from column 4 of the current company's row in samCompanies.
        Me.Text = samCompanies(imCompanyNumber, 4)

        qsubSetFormSizes(Me)
        ' salPage holds the form's controls only for the qsubSetControls call. It is then replaced
        ' with an empty list.
        salPage = New System.Collections.ArrayList
        salPage.AddRange(Me.Controls)
        ModForm.qsubSetControls(salPage)
        salPage = New System.Collections.ArrayList

        iKeepMyFormHeight = iMyFormHeight

        With PanelScreens
            .Top = 0
            .Left = 0
        End With

        ' ---SET COLORS---
        psubModColorBlueFade(Me, PanelScreens)

        Panel1.Top = RTB1.Top + RTB1.Height + 2

        alMLVColumnNames = New System.Collections.ArrayList
        With Panel1
            .Top = Label1.Top + Label1.Height + 2
            ' Panel1 is sized to fill the rest of the form height below Label1, leaving a 4-pixel
            ' margin.
            .Height = iMyFormHeight - (Panel1.Top + 4)
        End With

        ' When qfunWin7 is true, labels are widened to 150 and the F-key labels are placed left to
        ' right with 10-pixel gaps, in the order F1, F2, F3, F8, F9, F5.
        If qfunWin7() Then
            LabelF1.Width = 150
            LabelF2.Width = LabelF1.Width
            LabelF2.Left = LabelF1.Left + LabelF1.Width + 10
            LabelF3.Width = LabelF1.Width
            LabelF3.Left = LabelF2.Left + LabelF2.Width + 10
            LabelF8.Width = LabelF1.Width
            LabelF8.Left = LabelF3.Left + LabelF3.Width + 10
            LabelF9.Width = LabelF1.Width
            LabelF9.Left = LabelF8.Left + LabelF8.Width + 10

            LabelF5.Width = LabelF1.Width
            LabelF5.Left = LabelF9.Left + LabelF9.Width + 10
            LabelF4.Width = LabelF1.Width


            Dim iExpand As Integer = 150
            LabelPrincipal.Width = iExpand
            LabelRate.Width = iExpand
            LabelPayment.Width = iExpand
            LabelTerm.Width = iExpand
            LabelIncome.Width = iExpand
            LblNewCallDate.Width = iExpand
            LblNewCallPrice.Width = iExpand
            LabelConvertibleDate.Width = iExpand
            LabelConvertibleRate.Width = iExpand
            LabelCallDate.Width = iExpand


            LabelCalculated.Width = iExpand
            Label5.Width = iExpand
            LabelF8.Width = iExpand
            Label10.Width = iExpand
            Label11.Width = iExpand
            Label12.Width = iExpand
            Label13.Width = iExpand
            Label8.Width = iExpand
            Label9.Width = iExpand
            Label7.Width = iExpand

            ' Outside the program's own culture, the hint labels are replaced with plain wording.
            If Not modCultureIsOurCulture Then
                LabelCalculated.Text = "Required"
                Label5.Text = "Required or 0"
                Label6.Text = "Required Dollars or Percent"
                Label13.Text = "blank or Dollars or Percent"
                Label9.Text = "blank or new Rate"

                Label10.Text = "Date required"
                Label11.Text = "Date required"
                Label12.Text = "blank or Date"
                Label8.Text = "blank or Date"
                Label7.Text = "blank or Date"

            End If

            ' Each input row puts its label at the left edge and its box 4 pixels to the right.
            ' Each hint label is lined up with LabelCalculated, which sits just right of
            ' TboxPrincipal.
            Dim iTextBoxOffset As Integer = 4

            LabelPrincipal.Left = 0
            TboxPrincipal.Left = LabelPrincipal.Left + LabelPrincipal.Width + iTextBoxOffset

            LabelInput.Left = TboxPrincipal.Left
            LabelCalculated.Left = TboxPrincipal.Left + TboxPrincipal.Width + iTextBoxOffset
            Label14.Left = LabelCalculated.Left

            LabelRate.Left = 0
            TboxRate.Left = LabelRate.Left + LabelRate.Width + iTextBoxOffset
            Label5.Left = LabelCalculated.Left

            LabelPayment.Left = 0
            TboxPayment.Left = LabelPayment.Left + LabelPayment.Width + iTextBoxOffset
            Label6.Left = LabelCalculated.Left

            LabelTerm.Left = 0
            TboxTerm.Left = LabelTerm.Left + LabelTerm.Width + iTextBoxOffset
            Label10.Left = LabelCalculated.Left

            LabelIncome.Left = 0
            TboxIncome.Left = LabelIncome.Left + LabelIncome.Width + iTextBoxOffset
            Label11.Left = LabelCalculated.Left

            LblNewCallDate.Left = 0
            TboxNewCallDate.Left = LblNewCallDate.Left + LblNewCallDate.Width + iTextBoxOffset
            Label12.Left = LabelCalculated.Left

            LblNewCallPrice.Left = 0
            TboxNewCallPrice.Left = LblNewCallPrice.Left + LblNewCallPrice.Width + iTextBoxOffset
            Label13.Left = LabelCalculated.Left

            LabelConvertibleDate.Left = 0
            TBoxConvertibleDate.Left = LabelConvertibleDate.Left + LabelConvertibleDate.Width + iTextBoxOffset
            Label8.Left = LabelCalculated.Left

            LabelConvertibleRate.Left = 0
            TBoxConvertibleRate.Left = LabelConvertibleRate.Left + LabelConvertibleRate.Width + iTextBoxOffset
            Label9.Left = LabelCalculated.Left

            LabelCallDate.Left = 0
            TBoxCallDate.Left = LabelCallDate.Left + LabelCallDate.Width + iTextBoxOffset
            Label7.Left = LabelCalculated.Left


            ' Moves the right-hand controls 100 pixels further right to make room for the wider
            ' input column.
            iExpand = 100
            With LabelClick
                .Left = .Left + iExpand
            End With
            With BtnDisplay
                .Left = .Left + iExpand
            End With
            With Label2
                .Left = .Left + iExpand
            End With
            With TboxEIRC
                .Left = .Left + iExpand
            End With
            With Label4
                .Left = .Left + iExpand
            End With
            With TBoxOverride
                .Left = .Left + iExpand
            End With

            With GroupBox2
                .Left = .Left + iExpand
            End With

            With GroupBoxTotals
                .Left = .Left + iExpand
            End With
            With RTB1
                .Left = .Left + iExpand
            End With

        End If

        ' The F-key labels in this list are initialised together and passed to qsubMoveCursor both
        ' here and in psubF1. LabelF6 is in the list but hidden.
        alMoveCursorArray = New System.Collections.ArrayList
        With alMoveCursorArray
            .Add(LabelF1)
            .Add(LabelF2)
            .Add(LabelF3)
            .Add(LabelF8)
            .Add(LabelF4)
            .Add(LabelF6)
            .Add(LabelF9)
        End With
        Dim ilcv As Integer
        For ilcv = 0 To alMoveCursorArray.Count - 1
            Dim lbx As Label = CType(alMoveCursorArray(ilcv), Label)
            modLabelInit(lbx, 0, True, Trim(lbx.Text), "", True)
        Next
        LabelF6.Visible = False

        With ToolTip1
            .SetToolTip(LabelF1, " Opens the larger Help screen with option to print. ")
            .SetToolTip(TboxPrincipal, " The " & smVALREREL80FaceValue & " or total due for the instrument. ")
            .SetToolTip(TboxRate, " The rate at which interest on Par is being paid. ")
            .SetToolTip(TboxPayment, " " & smVALREREL80BookValue & ", as actual amount in dollars and cents or percentage of Par. ")
            .SetToolTip(TboxTerm, " Begin calculations.  Interest is calculated from and including this date. ")
            .SetToolTip(TboxIncome, " End calculations.  Interest is calculated TO, not through, this date. ")
            .SetToolTip(BtnEIR, " Click to calculate effective interest rate. ")
            .SetToolTip(BtnDisplay, " Click to calculate effective rate and update the schedule. ")
            .SetToolTip(GroupBox2, " Select days in year by clicking a button. ")
            .SetToolTip(LabelF2, " Click to preview and print the schedule. ")
            .SetToolTip(LabelF3, " Click to copy the schedule for pasting elsewhere, such as Excel. ")
            .SetToolTip(TBoxCallDate, " Normally blank.  Otherwise, a date in this box terminates amortization or accretion earlier than the Maturity (or a Call) date. ")
            .SetToolTip(TBoxConvertibleDate, " Normally blank.  Otherwise, this is the date on which the new Convertible Rate will be used. ")
            .SetToolTip(TBoxConvertibleRate, " Normally blank.  Otherwise, enter a new rate to become effective on the Convertible Rate Date. ")

            .SetToolTip(TboxNewCallDate, "Normally blank.  Otherwise, a date in this box overrides the Maturity date. ")
            .SetToolTip(TboxNewCallPrice, "Normally blank.  Otherwise, the schedule will retain the difference between Par and Call Price in Cost Basis. ")
            .SetToolTip(LabelF4, " Click to close this screen. ")
            .SetToolTip(LabelF5, " Save input data for next time. ")
            .SetToolTip(LabelF8, " Click to automatically populate Excel with the list ")
            .SetToolTip(LabelF9, " Click to automatically export schedule to Adobe ")

            .SetToolTip(TBoxOverride, " See documentation at the right side of screen. ")
            .SetToolTip(DP1, " Click dropdown to set Begin date. ")
            .SetToolTip(DP2, " Click dropdown to set Maturity date. ")
            .SetToolTip(CB1, " If checked, shedule provides Quarterly and Annual totals. ")
            .SetToolTip(CB2, " If checked, shedule provides Annual totals. ")
            .SetToolTip(LabelFiscal, " Click dropdown to set fiscal year ending month for Quarterly and Annual totals. ")
            ' The fiscal month dropdown uses the same tooltip as its label, so the two texts
            ' always match.
            .SetToolTip(CBFiscalMonth, ToolTip1.GetToolTip(LabelFiscal))
        End With

        ' The tooltip and Label6 changes made here remain in place. Only the LabelPayment caption
        ' is later replaced.
        Select Case smUSCchoice
            Case "171"
                LabelPayment.Text = "Issue costs"
                Label6.Text = "500   95.45"
                ToolTip1.SetToolTip(TboxPayment, " Issue costs in dollars and cents. ")
                LabelTerm.Text = "Issue date"
                ToolTip1.SetToolTip(TboxTerm, " Date to begin amortizing issue costs. ")
                LabelCallDate.Text = "Early Call date"
                ToolTip1.SetToolTip(TBoxCallDate, " An early call or redemption date. ")
            Case "271"
                LabelPayment.Text = "Acquisition costs"
                Label6.Text = "500   95.45"
                ToolTip1.SetToolTip(TboxPayment, " Acquisition costs in dollars and cents. ")
            Case Else

        End Select

        psubMyMainMenu()
        psubInitialize()

        alModColorChangeFontsForTheseForms = New System.Collections.ArrayList
        alModColorChangeFontsForTheseForms.Add(Me.ListView1)
        psubModColorSetFontSizes()

        ' Any exception from maximizing is ignored, so the form still finishes loading.
        Try
            Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Catch ex As Exception

        End Try

        ' These run after the choice-specific labels above, so LabelPayment always ends as
        ' smVALREREL80BookValue, replacing "Issue costs" or "Acquisition costs".
        LabelPrincipal.Text = smVALREREL80FaceValue
        LabelPayment.Text = smVALREREL80BookValue
        ' The rate box is locked unless this is VALREREL82. In a cross-app run, the maturity date is
        ' locked as well.
        If bmVALREREL80isVALREREL82 = False Then
            ' When this is not VALREREL82 the rate box is locked, so the rate comes from samRecord
            ' rather than from user entry.
            RB361.Visible = False
            Label5.Text = "Zero for Add-on interest"

            TboxRate.Enabled = False
            LabelRate.Text = "Rate"
            If bmUSCcrossapp = True Then
                TboxIncome.Enabled = False
                Label11.Text = "(can not be changed)"
                LabelIncome.Text = "Original Maturity Date"
            End If

        End If

        ' In a cross-app run the numeric fields are rebuilt from samRecord. The rate is taken from
        ' slot 40, and the effective rate from slot 34 through slot 16. Deferral and adjusted
        ' principal use the same formulas as the validation.
        If bmUSCcrossapp = True Then
            dConstantRate = CDbl(samRecord(39))
            samRecord(1) = samRecord(40)
            dnoterate = CDbl(samRecord(1))
            dprincipal = CDbl(samRecord(2))
            dincome = CDbl(samRecord(4))
            dexpense = CDbl(samRecord(5))
            ddeferral = CDbl(samRecord(8))

            ddeferral = dincome - dexpense
            If ddeferral < 0 Then ddeferral *= -1

            dadjustedprincipal = dprincipal + dexpense - dincome

            samRecord(29) = Format(dadjustedprincipal, "#,##0.00")
            samRecord(16) = samRecord(34)

            dEIR = CDbl(samRecord(16))
            dEIRoverride = 0
            ' Setting this flag also changes pfuntesttextboxes, which then accepts a sale date
            ' after maturity unless this is VALREREL82.
            bIWasCalledByReports = True
            pfunModVALREREL84CalculateARate(samRecord(3), samRecord(22), _
                                     CDbl(samRecord(2)), CDbl(samRecord(29)), True, 0)
            psubFillListView()
            ModExcelFormulas.modExcelCloseVariables()
            ' The cross-app flag is cleared after this single automatic calculation, so it runs
            ' only on this load.
            bmUSCcrossapp = False
        Else
            ' Runs only in a non-cross-app run, where samRecord(30) is set to
            ' "CalculatorVALREREL81".
            samRecord(30) = "CalculatorVALREREL81"
        End If
        If bShortFile Then
            ' For bShortFile the principal is locked and focus moves to the rate box.
            TboxPrincipal.ReadOnly = True
            TboxRate.Focus()
        End If
        ' Set only after every setup step above has finished.
        bIAmLoaded = True
        Me.Cursor = Cursors.Default
        ModForm.qsubMoveCursor(alMoveCursorArray)
    End Sub

End Class
