' This partial form class handles the input side of a bond amortization calculator screen. It
' turns text box entries into module doubles and samRecord fields and saves presets and quarterly
' settings. It also builds the F1 help text and copies the schedule list view to the Clipboard and
' a tab-delimited file. pfunMoveTextToVariables first runs pfuntesttextboxes, which checks par,
' rate, dates, call date, price and convertible fields and returns every error it finds as one
' string, empty meaning valid. Only after that passes are the effective rate, the override and the
' date pickers set. The shared global imError is reset after each date test.
#Region "Imports"

Imports System.IO
Imports System.IO.Directory
Imports System.IO.Path
Imports System.Drawing.Printing
Imports System.Math
Imports System.IO.File
Imports RENLAVO.ModConstants

#End Region

Partial Public Class FormVALREREL54
    Inherits MasterForm

    ''' <summary>
    ''' Used only in demo mode (bShortFile). The first begin-after-TO error sets it, and every later
    ''' occurrence also appends the Regional Settings text. Nothing shown here resets it.
    ''' </summary>
    Dim bIShowedTwice As Boolean

    ''' <summary>
    ''' True when the copied list view held more than 30 items; the count is taken from ListView1,
    ''' not from the copied lines.
    ''' </summary>
    Dim bLVwasCopied As Boolean

    ''' <summary>
    ''' Par from TboxPrincipal, made positive; set to 0 when it can't be parsed.
    ''' </summary>
    Dim dprincipal As Double
    ''' <summary>
    ''' Coupon rate in percent, made positive; it is also the fallback for dEIR when TboxEIRC can't
    ''' be converted.
    ''' </summary>
    Dim dnoterate As Double
    ''' <summary>
    ''' Day count from Begin to TO date plus one, so the begin day is included.
    ''' </summary>
    Dim dterm As Double
    ''' <summary>
    ''' Purchase price in dollars, after a percent entry below 200 has been multiplied against par.
    ''' </summary>
    Dim dpayment As Double
    ''' <summary>
    ''' Par minus discount plus premium, which works back to the price to the cent.
    ''' </summary>
    Dim dadjustedprincipal As Double
    ''' <summary>
    ''' Absolute value of the discount or premium, stored in samRecord(8).
    ''' </summary>
    Dim ddeferral As Double
    ''' <summary>
    ''' Override effective rate; 0 when the box is blank or can't be converted.
    ''' </summary>
    Dim dEIRoverride As Double

    Private Sub psubCopyListView()
        Dim sTmp As String
        Dim sLine As String
        Dim sAns As String

        Cursor = Cursors.WaitCursor
        sTmp = "The schedule can be copied in its current format or columns and rows can be switched." & smFeed
        sTmp = sTmp & smFeed
        sTmp = sTmp & "Yes = Current format" & smFeed
        sTmp = sTmp & "No  = Switch columns and rows" & smFeed
        sTmp = sTmp & smFeed
        ' Y keeps the list view layout, N switches rows and columns, and C skips the copy but
        ' still runs the cleanup at the end.
        sAns = qfunMsgBox(sTmp, "Output format?", "YNC", "Y", "")
        Refresh()
        If sAns <> "C" Then

            qsubDoing(True, "Copying schedule")
            Cursor = Cursors.WaitCursor
            salPage = New ArrayList

            If sAns = "Y" Then
                salPage = modfunListViewCopyRegular(ListView1, False)
            Else
                ' The 5 is passed to the switch routine as it stands.
                salPage = modfunListViewCopySwitch(ListView1, 5, False)
            End If

            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True
            Else
                bLVwasCopied = False
            End If

            Try
                ' The rows are saved to the file first, and the Clipboard is then filled from that
                ' file, so this order has to stay.
                modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)
                qsubSetDataObjectFromAFile(smUSCcopyfile)

                Dim iLines As Integer = salPage.Count
                sTmp = iLines & modfunPlural(iLines, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed
                sTmp = sTmp & smFeed
                sTmp = sTmp & "The same data was also saved in this tab delimited file:" & smFeed
                sTmp = sTmp & ModdataFunGetOurFolderPathAndFileName(smUSCcopyfile) & smFeed
                sTmp = sTmp & smFeed
                sTmp = sTmp & smFeed
                qsubOK(sTmp & qfunPadForBiggerMsgBox(100), "Copy complete")

            Catch excp As Exception
                sLine = Err.Description & smFeed & smFeed & excp.ToString & smFeed
                qsubOK(sLine & qfunPadForBiggerMsgBox(100), "An error occurred")
            End Try
            qsubDoing(False, "")
        End If
        ' salPage is emptied on every path, including cancel, so copied rows don't linger in the
        ' shared list.
        salPage = New ArrayList
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub

    Private Sub psubSaveInputData()
        '***************************************************************************************
        '
        '   sub    psubSaveInputData
        '   7/8/2003
        '
        '***************************************************************************************
        Dim salLine As New ArrayList

        ' psubSetSamRecord runs before modPack is added, and that single line is what gets written
        ' to the presets file.
        psubSetSamRecord()
        salLine.Add(modPack)
        modDatasubSaveAnyFileNew(smVALRERELPresets, "Input Data", salLine, True)

        ' The quarterly file holds two lines: "T" or "F" for the CB1 totals box, then the fiscal
        ' ending month as text.
        salLine = New ArrayList
        If CB1.Checked = True Then
            salLine.Add("T")
        Else
            salLine.Add("F")
        End If
        salLine.Add(CStr(iEndingFiscalMonth))
        modDatasubSaveAnyFileNew(sQuarterFile, "Input Data", salLine, True)

        ' After saving, the F5 prompt is hidden and disabled and Refresh is enabled.
        LabelF5.Visible = False
        mMenuF5.Enabled = False
        mMenuRefresh.Enabled = True
    End Sub

    Private Function pfunRTB1Text() As String
        Dim sReturn As String

        ' cmBold and cmGreen are style markers and smFeed breaks lines. Headings are read from
        ' control texts such as BtnDisplay, Label2 and CB1, so the help follows any relabeling.
        sReturn = cmBold & cmGreen & "Calculator screen for " & ModDocVALREREL.modfunUSCname(ModDocVALREREL.smUSCchoice) & smFeed
        ' The demo note is shown only when bShortFile is set.
        If bShortFile = True Then
            sReturn = sReturn & "Note:  The demo allows all input values to be changed except par." & smFeed
            sReturn = sReturn & smFeed
        End If

        ' Cross-app viewing shows the record ID from samRecord(30) and says "Modify" instead of
        ' "Enter".
        If ModDocVALREREL.bmUSCcrossapp = True Then
            sReturn = sReturn & smFeed
            sReturn = sReturn & "ID " & samRecord(30) & smFeed
            sReturn = sReturn & "being viewed on data input screen." & smFeed
            sReturn = sReturn & smFeed
            sReturn = sReturn & "Modify data under the Input column as positive values." & smFeed
        Else
            sReturn = sReturn & "Enter data under the Input column as positive values." & smFeed
        End If
        sReturn = sReturn & smFeed

        sReturn = sReturn & cmBold & Trim(BtnDisplay.Text) & smFeed
        sReturn = sReturn & "Click button or press F7 to update the schedule.  View, print and copy the schedule elsewhere, such as to Excel." & smFeed
        sReturn = sReturn & smFeed

        sReturn = sReturn & cmBold & Label2.Text & smFeed
        sReturn = sReturn & "Calculated by the software using Input column values." & smFeed
        sReturn = sReturn & "     Scroll down for more information on how the Effective Rate and Constant Rate are calculated." & smFeed
        sReturn = sReturn & smFeed

        sReturn = sReturn & cmBold & Label4.Text & smFeed
        sReturn = sReturn & "Normally blank.  Entering an Override effective interest rate (perhaps calculated by another system) will generate a schedule using the Override rate." & smFeed
        sReturn = sReturn & smFeed

        sReturn = sReturn & cmBold & "Input values" & smFeed

        sReturn = sReturn & "Par/Face value" & smFeed
        sReturn = sReturn & "Face value of instrument in dollars and cents." & smFeed
        sReturn = sReturn & smFeed

        sReturn = sReturn & "Coupon rate" & smFeed
        sReturn = sReturn & "The interest rate as of the Begin Date." & smFeed
        sReturn = sReturn & "     Example: Enter six and three eighths percent as 6.375" & smFeed
        sReturn = sReturn & "     Coupon rate can be zero." & smFeed
        sReturn = sReturn & smFeed

        sReturn = sReturn & "Price" & smFeed
        sReturn = sReturn & "     Can be entered as a percent of Par, such as 98.34 or 102.36.  Or enter as actual $Dollar amount paid, such as 98,340.00 (any value less than 200 is considered to be a percent)." & smFeed
        sReturn = sReturn & smFeed

        sReturn = sReturn & "Begin Date" & smFeed
        sReturn = sReturn & "     The date amortization is to commence.  Amortization includes this day.  Often, Begin Date is the settlement date." & smFeed
        sReturn = sReturn & ModDocVALREREL.pfunModDocUSCYY()
        sReturn = sReturn & smFeed

        sReturn = sReturn & "Maturity Date" & smFeed
        sReturn = sReturn & "     Interest and Effective Rate are calculated TO, not through, this date." & smFeed
        sReturn = sReturn & "     A Maturity Date of the 1st causes deferral recognition to finish as of the previous month." & smFeed
        sReturn = sReturn & "A Called/Sale Date will override Maturity Date." & smFeed
        sReturn = sReturn & "     Any remaining premium or discount balance as of the Called/Sale Date will be recognized in full." & smFeed
        sReturn = sReturn & ModDocVALREREL.pfunModDocUSCYY()
        sReturn = sReturn & smFeed

        ' saFName(37), (38) and (39) supply the field names for the convertible date, the
        ' convertible rate and the Column F rate.
        sReturn = sReturn & saFName(37) & smFeed
        sReturn = sReturn & "Normally contains a blank value." & smFeed
        sReturn = sReturn & "If a " & saFName(37) & " exists, the schedule will switch from the Coupon Rate to the " & saFName(38) & " as of this " & saFName(37) & "." & smFeed
        sReturn = sReturn & ModDocVALREREL.pfunModDocUSCYY()
        sReturn = sReturn & smFeed

        sReturn = sReturn & saFName(38) & smFeed
        sReturn = sReturn & "Normally contains a blank value." & smFeed
        sReturn = sReturn & "A " & saFName(38) & " requires a " & saFName(37) & "." & smFeed
        sReturn = sReturn & "If a " & saFName(38) & " exists, the schedule will switch from the Coupon Rate to the " & saFName(38) & " as of the " & saFName(37) & "." & smFeed
        sReturn = sReturn & "     Note:  When using a " & saFName(38) & ", see ""Effective Rate"" (below) in order to understand how the system determines Column F, " & saFName(39) & "." & smFeed
        sReturn = sReturn & smFeed

        sReturn = sReturn & "Called/Sale Date" & smFeed
        sReturn = sReturn & "Normally contains a blank value." & smFeed
        sReturn = sReturn & "Otherwise, enter a date to cease amortization and recognize the deferred premium or discount balance in full prior to the Maturity date." & smFeed
        sReturn = sReturn & "     Typically used to evidence the bond was called early, sold or otherwise disposed and remaining balance needs to be recognized that month." & smFeed
        sReturn = sReturn & "If you want the premium or discount to be evenly amortized to a Call date as opposed to having the remaining balance recognized as of the Call date, set the Maturity date to be the Call date." & smFeed
        sReturn = sReturn & ModDocVALREREL.pfunModDocUSCYY()
        sReturn = sReturn & smFeed

        sReturn = sReturn & cmBold & "Basis" & smFeed
        sReturn = sReturn & "     360 = every month has 30 days." & smFeed
        sReturn = sReturn & "          Maturity of the 30th = 29 days." & smFeed
        sReturn = sReturn & "          Maturity on the 31st = 29 days." & smFeed
        ' Choice "4" shows a single Actual basis line; every other choice describes both the 365
        ' and the 366 options.
        Select Case smUSCchoice
            Case "4"
                sReturn = sReturn & "     Actual = 365 or 366 actual year days." & smFeed
            Case Else
                sReturn = sReturn & "     365 = all years have 365 days, no leap day." & smFeed
                sReturn = sReturn & "     366 = actual days.  366 in a leap year, otherwise 365." & smFeed
                sReturn = sReturn & "     Note:  Annual results for 365 and 366 will typically agree.  However, if a rate change occurs during a leap year, the two will produce different results for the balance of the year due to the denominator remaining at 365 or 366 (even though February 29th has passed, the balance of a leap year is still calculated on a 366 day basis)." & smFeed
        End Select
        sReturn = sReturn & smFeed

        sReturn = sReturn & cmBold & CB1.Text & smFeed
        sReturn = sReturn & "If checked, schedule provides Quarterly and Annual totals." & smFeed
        sReturn = sReturn & smFeed

        sReturn = sReturn & cmBold & Trim(LabelFiscal.Text) & smFeed
        sReturn = sReturn & "The ending month of your fiscal year (applicable when displaying quarterly and annual totals)." & smFeed
        sReturn = sReturn & "     For calendar year results, set to ""12""" & smFeed
        sReturn = sReturn & smFeed

        sReturn = sReturn & cmBold & "Column F:  Interest at " & saFName(39) & smFeed
        sReturn = sReturn & "If there is no " & saFName(38) & ", then " & saFName(39) & " is the Coupon rate." & smFeed
        sReturn = sReturn & "     When " & saFName(38) & " is present, the system calculates a " & saFName(39) & ".  For more about how this rate is calculated, see the next section on Effective Rate." & smFeed
        sReturn = sReturn & smFeed

        sReturn = sReturn & cmBold & "Effective Rate" & smFeed
        sReturn = sReturn & ModDocVALREREL.PfunModVALRERELDocF("F02")
        sReturn = sReturn & smFeed
        ' The A12 section is appended only when the form was opened from reports or in cross-app
        ' mode.
        If bIWasCalledByReports = True Or ModDocVALREREL.bmUSCcrossapp = True Then sReturn = sReturn & ModDocVALREREL.PfunModVALRERELDocA("A12")

        sReturn = sReturn & cmBold & "Notes:" & smFeed
        sReturn = sReturn & "Schedule column D" & smFeed
        sReturn = sReturn & "     Column D, final month recognition as of Maturity or Call Date, is the remaining premium or discount balance, which is not necessarily the difference between columns C and E or, for convertible bonds, columns E and F." & smFeed
        sReturn = sReturn & "          Monthly amounts are rounded to the nearest penny.  Column Totals are the sum of monthly rounding.  Because amounts had to be rounded each month, column E Totals may be off by pennies." & smFeed
        sReturn = sReturn & "          In such circumstances, the system attempts to increase or decrease column D final month amount in order for columns to foot." & smFeed
        sReturn = sReturn & smFeed

        Return sReturn
    End Function

    Private Function pfunMoveTextToVariables() As String
        Dim sReturn As String
        Dim sTerm As String

        sReturn = ""
        ' Validation comes first; any error text is returned at once and nothing after this line
        ' runs.
        sReturn = pfuntesttextboxes()
        If sReturn <> "" Then Return sReturn
        ModFASB.bFASBZERORATEOKAY = False

        Try
            ' The text is converted implicitly to a double; if that fails, the coupon rate is used
            ' instead.
            dEIR = TboxEIRC.Text
        Catch
            dEIR = dnoterate
        End Try

        ' samRecord(21) stores the days-in-year as a whole number with no decimals.
        samRecord(21) = Format(ddaysinyear, "##0")

        If Trim(TBoxOverride.Text) <> "" Then
            Try
                dEIRoverride = TBoxOverride.Text
            Catch
                dEIRoverride = 0
            End Try
            If dEIRoverride < 0 Then

            End If
        Else
            dEIRoverride = 0
        End If

        ' The validated begin date is pushed into DP1; if the conversion fails, it is ignored and
        ' the picker keeps its old value.
        sTerm = ShowAnyDate(samRecord(3))
        Try
            DP1.Value = sTerm
        Catch
        End Try

        ' Same for DP2 with the TO (maturity) date from samRecord(22).
        sTerm = ShowAnyDate(samRecord(22))
        Try
            DP2.Value = sTerm
        Catch
        End Try

        Return sReturn
    End Function

    Private Function pfuntesttextboxes() As String
        '***************************************************************************************
        '
        '   Function: pfuntesttextboxes
        '   
        '   Last Revised:   7/8/2003
        '
        '***************************************************************************************
        Dim iErrorCode As Integer
        Dim sReturn As String
        Dim sTmp As String

        sReturn = ""
        ' The override is cleared here; pfunMoveTextToVariables sets it again only after
        ' validation passes.
        dEIRoverride = 0
        Try
            ' A negative par is flipped and redisplayed. For example, -1000 becomes 1000 and shows
            ' as "1,000.00". A parse failure sets 0 and adds a message, but checking goes on so
            ' every error is collected.
            dprincipal = CDbl(TboxPrincipal.Text)
            If dprincipal < 0 Then
                dprincipal *= -1
                TboxPrincipal.Text = Format(dprincipal, "#,##0.00")
            End If
            samRecord(2) = Format(dprincipal, "#,##0.00")
        Catch
            dprincipal = 0
            sReturn = sReturn & "Invalid Par: " & TboxPrincipal.Text & smFeed
        End Try

        Try
            ' The rate gets the same sign flip, with five decimals, so 6.375 is stored as
            ' "6.37500".
            dnoterate = CDbl(TboxRate.Text)
            If dnoterate < 0 Then
                dnoterate *= -1
                TboxRate.Text = Format(dnoterate, "#0.00000")
            End If
            samRecord(1) = Format(dnoterate, "#0.00000")
        Catch
            dnoterate = 0
            sReturn = sReturn & "Invalid Rate: " & TboxRate.Text & smFeed
        End Try
        ' dConstantRate starts out equal to the coupon rate.
        dConstantRate = dnoterate

        ' modTestDate reports problems through the global imError. It is read into iErrorCode and
        ' reset to 0 so the next date test starts clean. The date is converted to MDY only when it
        ' passed.
        samRecord(3) = modTestDate(TboxTerm.Text)
        iErrorCode = imError
        If imError <> 0 Then
            imError = 0
            sReturn = sReturn & "Invalid Purchase date: " & TboxTerm.Text & smFeed & "   " & modErrorMessage(iErrorCode) & smFeed
        Else
            samRecord(3) = ChangeToMDY(samRecord(3))
        End If

        samRecord(22) = modTestDate(TboxIncome.Text)
        iErrorCode = imError
        If imError <> 0 Then
            imError = 0
            sReturn = sReturn & "Invalid TO date: " & TboxIncome.Text & smFeed & "   " & modErrorMessage(iErrorCode) & smFeed
        Else
            samRecord(22) = ChangeToMDY(samRecord(22))
        End If

        ' The dates are compared only when every earlier check passed. Equal begin and TO dates
        ' are allowed; only begin later than TO is rejected.
        If sReturn = "" Then
            If modDateYYYY(samRecord(3)) > modDateYYYY(samRecord(22)) Then
                sReturn = sReturn & "TO date must be greater than Begin date." & smFeed
                sReturn = sReturn & "   " & ShowAnyDate(samRecord(3)) & " TO " & ShowAnyDate(samRecord(22)) & smFeed
                sReturn = sReturn & pfunModdocVALREREL("S71")
                ' In demo mode the first failure only sets the flag; from the second failure on,
                ' the S70 Regional Settings text is added.
                If bShortFile = True Then
                    If bIShowedTwice = True Then
                        sReturn = sReturn & "If this error persists and you are certain the TO date is correct, please refer to the following about Regional Settings ...." & smFeed
                        sReturn = sReturn & smFeed
                        sReturn = sReturn & pfunModdocVALREREL("S70")
                    End If
                    bIShowedTwice = True
                End If
            Else
                ' One is added so the begin day itself counts in the term.
                dterm = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(22), True), 1)
                dterm += 1
            End If
        End If

        If sReturn = "" Then
            ' A call date of only spaces is cleared in the box and in samRecord(31), which means
            ' no call.
            If Trim(TBoxCallDate.Text) = "" Then
                TBoxCallDate.Text = ""
                samRecord(31) = ""
            Else
                samRecord(31) = modTestDate(TBoxCallDate.Text)
                iErrorCode = imError
                If imError <> 0 Then
                    imError = 0
                    sReturn = sReturn & "Invalid Called/Sale Date: " & TBoxCallDate.Text & smFeed & "   " & modErrorMessage(iErrorCode) & smFeed
                Else
                    samRecord(31) = ChangeToMDY(samRecord(31))
                    ' The call date may equal maturity but must be strictly after the begin date;
                    ' both checks can add a message.
                    If modDateYYYY(samRecord(31)) > modDateYYYY(samRecord(22)) Then
                        sReturn = sReturn & "Invalid Called/Sale Date: Must be earlier than Maturity date." & smFeed
                    End If
                    If modDateYYYY(samRecord(31)) <= modDateYYYY(samRecord(3)) Then
                        sReturn = sReturn & "Invalid Called/Sale Date: Must be later than Begin date." & smFeed
                    End If
                End If
            End If
        End If

        ' The price is processed only when TBoxDesired is blank. Otherwise samRecord(27), (28),
        ' (4) and (5) keep their previous contents.
        If Trim(TBoxDesired.Text) = "" Then
            Try
                dpayment = CDbl(TboxPayment.Text)
                If dpayment < 0 Then
                    dpayment *= -1
                    TboxPayment.Text = Format(dpayment, "##.00000")
                End If
                ' A bad price is still reported when other errors exist, but it is converted and
                ' stored only when everything before it passed.
                If sReturn = "" Then
                    ' Values below 200 are percents of par. With par 100,000 and an entry of
                    ' 98.34, samRecord(28) is "98.34000" and dpayment is 98,340. With par 0, a
                    ' percent entry gives a price of 0 with no message.
                    If dpayment < 200 Then
                        samRecord(28) = Format(dpayment, "#0.00000")
                        dpayment = dprincipal * (dpayment / 100)
                    Else
                        Try
                            ' A dollar price with zero par is forced into the Catch, so the user
                            ' gets the "Can not determine a %" message. Otherwise 98,340 against
                            ' par 100,000 gives 98.34.
                            If dprincipal = 0 Then Throw New DivideByZeroException()
                            samRecord(28) = Format((dpayment / dprincipal) * 100, "#0.00000")
                        Catch
                            sReturn = sReturn & "Invalid Purchase Price " & TboxPayment.Text & smFeed
                            sReturn = sReturn & "   Can not determine a %" & smFeed
                        End Try
                    End If
                    ' Discount goes to samRecord(4) and premium to samRecord(5); both read "0.00"
                    ' when price equals par. For par 100,000 and price 98,340, the discount is
                    ' 1,660.00.
                    samRecord(27) = Format(dpayment, "#,##0.00")
                    samRecord(4) = "0.00"
                    samRecord(5) = "0.00"
                    If dprincipal > dpayment Then samRecord(4) = Format(dprincipal - dpayment, "#,##0.00")
                    If dpayment > dprincipal Then samRecord(5) = Format(dpayment - dprincipal, "#,##0.00")
                End If

            Catch
                dpayment = 0
                sReturn = sReturn & "Invalid Purchase Price: " & TboxPayment.Text & smFeed
            End Try

        End If

        If sReturn = "" Then
            ' The convertible date and rate are checked against the formatted coupon rate in
            ' samRecord(1); any message returned is added to the errors.
            sTmp = ModFASBConvertibleBonds.ModfunFASBConvertibleBondsTestField3738(Trim(TBoxConvertibleDate.Text), Trim(TBoxConvertibleRate.Text), samRecord(1))
            If sTmp <> "" Then
                sReturn = sReturn & sTmp
            End If
        End If

        ' This block runs only when everything is valid. It reads the discount and premium back
        ' from their formatted strings: 100,000 - 1,660 + 0 gives 98,340 adjusted principal, and
        ' the deferral is |1,660 - 0| = 1,660.
        If sReturn = "" Then
            samRecord(14) = "1"

            dincome = CDbl(samRecord(4))
            dexpense = CDbl(samRecord(5))
            dadjustedprincipal = (dprincipal - dincome) + dexpense
            samRecord(29) = Format(dadjustedprincipal, "#,##0.00")
            ddeferral = dincome - dexpense
            If ddeferral < 0 Then
                ddeferral = ddeferral * -1
            End If
            samRecord(8) = Format(ddeferral, "#,##0.00")
        End If

        Return sReturn

    End Function

    Private Sub psubdisplayerror(ByVal serror As String)
        '********************************************************************  
        '
        '   Sub:   psubdisplayerror
        '   
        '
        '*********************************************************************
        If serror = "" Then serror = "A result could not be obtained based on the Input data."
        qfunMsgBox(serror, "Error", "O", "O", "")
    End Sub

    ''' <summary>
    ''' Escape closes the form the same way as psubclose.
    ''' </summary>
    Private Sub psubEscape()
        psubclose()
    End Sub

    Private Sub psubclose()
        Close()
    End Sub
    Private Sub psubF1()
        ' The help text is rebuilt on every F1, so it reflects the current labels and modes; the
        ' cursor is then moved back via alMoveCursorArray.
        Cursor = Cursors.WaitCursor
        moddata.ModForm.qsubQuickHelp(pfunRTB1Text())
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub

End Class
