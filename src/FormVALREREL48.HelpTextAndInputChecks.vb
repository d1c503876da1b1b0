' Validates and converts the bond calculator's input boxes into shared numeric fields and
' samRecord slots, builds the F1 help text, saves the inputs and copies the displayed schedule.
' pfunMoveTextToVariables is the entry point for checking input: it calls pfuntesttextboxes, which
' fills dprincipal, dnoterate, dterm, dpayment, dadjustedprincipal and ddeferral plus the matching
' samRecord entries. Only when that returns an empty string does it go on to set dEIR and the date
' pickers. Errors are collected as message text rather than thrown, and psubdisplayerror shows
' such text. psubSaveInputData writes the packed record and the quarterly settings to two files,
' and psubCopyListView saves ListView1's rows to a file that is then placed on the Clipboard.
Partial Public Class FormVALREREL48 : Inherits MasterForm
#Region "Variables All Funcs Can See"
    ''' <summary>
    ''' Set from the coupon rate each time pfuntesttextboxes parses it, so after validation it holds
    ''' the same value as dnoterate.
    ''' </summary>
    Dim dConstantRate As Double
    ''' <summary>
    ''' Becomes True after the first begin-after-TO date error in the demo; the Regional Settings
    ''' advice is appended only on a later occurrence.
    ''' </summary>
    Dim bIShowedTwice As Boolean
    ''' <summary>
    ''' True when the last copy came from a schedule with more than 30 items, and reset to False on
    ''' any copy of 30 or fewer; a cancelled copy leaves it unchanged.
    ''' </summary>
    Dim bLVwasCopied As Boolean
    Dim dprincipal As Double
    Dim dnoterate As Double
    ''' <summary>
    ''' Day count from Begin Date to TO date plus one, so the begin day itself is counted.
    ''' </summary>
    Dim dterm As Double
    ''' <summary>
    ''' Purchase price in dollars; a typed value under 200 is converted from percent of par before
    ''' being stored here.
    ''' </summary>
    Dim dpayment As Double
    Dim dEIR As Double
    ''' <summary>
    ''' Par less discount plus premium, which works out to the dollar price rounded to cents.
    ''' </summary>
    Dim dadjustedprincipal As Double
    ''' <summary>
    ''' Absolute size of the premium or discount to be amortized, never negative.
    ''' </summary>
    Dim ddeferral As Double
    Dim dEIRoverride As Double
#End Region
#Region "Sub-Routines"
    ''' <summary>
    ''' Asks Yes/No/Cancel: Yes copies rows as displayed, No copies with columns and rows switched,
    ''' and Cancel only restores the cursor. The copy goes through a saved file, so the Clipboard
    ''' and the file hold the same rows.
    ''' </summary>
    Private Sub psubCopyListView()
        Me.Cursor = Cursors.WaitCursor
        Dim sMsg As String
        sMsg =
        "The schedule can be copied in its current format or columns and rows can be switched." &
        smFeed & smFeed
        sMsg = sMsg &
        "Yes = Current format" & smFeed &
        "No  = Switch columns and rows" & smFeed & smFeed
        Dim sAns As String
        sAns = qfunMsgBox(sMsg, "Output format?", "YNC", "Y", "")
        Me.Refresh()
        If sAns <> "C" Then
            qsubDoing(True, "Copying schedule")
            Me.Cursor = Cursors.WaitCursor
            salPage = New ArrayList

            If sAns = "Y" Then
                salPage = modfunListViewCopyRegular(ListView1, False)
            Else
                salPage = modfunListViewCopySwitch(ListView1, 5, False)
            End If

            ' The flag is set on every copy that is not cancelled, whether or not the save below
            ' succeeds.
            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True
            Else
                bLVwasCopied = False
            End If
            Try
                ' The file is written first and the Clipboard is loaded from that file, so a
                ' failure in either step lands in the Catch and no success message appears.
                modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)
                qsubSetDataObjectFromAFile(smUSCcopyfile)
                ' The count reported is one less than the number of entries in salPage, for
                ' example 13 entries are reported as 12 rows.
                Dim i As Integer = salPage.Count - 1
                sMsg = i & modfunPlural(i, " row was ", " rows were ") & _
                       "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." &
                        smFeed & smFeed
                sMsg = sMsg &
                       "The same data was also saved in this tab delimited file:" & smFeed &
                        ModDataFunGetOurFolderPathAndFileName(smUSCcopyfile) & smFeed &
                       smFeed & smFeed
                qsubOK(sMsg & qfunPadForBiggerMsgBox(100), "Copy complete")
            Catch ex As Exception
                ' Both the Err description and the full exception text are shown so the failing
                ' step can be traced.
                Dim sError As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                qsubOK(sError & qfunPadForBiggerMsgBox(100), "An error occurred")
            End Try
            qsubDoing(False, "")
        End If

        ' salPage is replaced with an empty list on every exit, including Cancel, so the copied
        ' rows are not kept after the copy.
        salPage = New ArrayList
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Refreshes samRecord from the screen, then stores the packed record as the preset and, in a
    ''' second file, the quarterly checkbox as T or F followed by the fiscal ending month.
    ''' Afterwards the F5 hint and menu are turned off and Refresh is enabled.
    ''' </summary>
    Private Sub psubSaveInputData()
        psubSetSamRecord()

        Dim alPresets As ArrayList = New ArrayList
        alPresets.Add(modPack())
        modDatasubSaveAnyFileNew(smVALRERELPresets, "Input Data", alPresets, True)

        Dim alVariables As ArrayList = New ArrayList
        If CB1.Checked = True Then
            alVariables.Add("T")
        Else
            alVariables.Add("F")
        End If
        alVariables.Add(CStr(iEndingFiscalMonth))
        modDatasubSaveAnyFileNew(sQuarterFile, "Input Data", alVariables, True)

        LabelF5.Visible = False
        mMenuF5.Enabled = False
        mMenuRefresh.Enabled = True
    End Sub

    ''' <summary>
    ''' Builds the rich text for F1 help; cmBold and cmGreen are placed in the text as style
    ''' markers, and pfunModDocUSCYY inserts shared date-entry notes after each date field. Content
    ''' varies with the demo flag, cross-app viewing (which names the record ID in samRecord(30)),
    ''' the chosen calculator and whether reports opened the form.
    ''' </summary>
    Private Function pfunRTB1Text() As String
        Dim sText As String

        sText = cmBold & cmGreen & "Calculator screen for " & modfunUSCname(smUSCchoice) & smFeed
        If bShortFile Then
            sText = sText & "Note:  The demo allows all input values to be changed except par." & smFeed & smFeed
        End If

        If bmUSCcrossapp Then
            sText = sText & smFeed &
            "ID " & samRecord(30) & smFeed &
            "being viewed on data input screen." & smFeed & smFeed &
            "Modify data under the Input column as positive values." & smFeed
        Else
            sText = sText & "Enter data under the Input column as positive values." & smFeed
        End If

        sText = sText & smFeed &
        cmBold & Trim(BtnDisplay.Text) & smFeed &
        "Click button or press F7 to update the amortization schedule.  View, print and copy the schedule elsewhere, such as to Excel." & smFeed & smFeed &
        cmBold & "Input values" & smFeed &
        "Par" & smFeed &
        "Face value of instrument in dollars and cents." & smFeed & smFeed &
        "Coupon rate" & smFeed &
        "The interest rate as of the Begin Date." & smFeed &
        "     Example: Enter six and three eighths percent as 6.375" & smFeed &
        "     Coupon rate can be zero." & smFeed & smFeed &
        "Price" & smFeed &
        "     Can be entered as a percent of Par, such as 98.34 or 102.36.  Or enter as actual $Dollar amount paid, such as 98,340.00 (any value less than 200 is considered to be a percent)." & smFeed & smFeed &
        "Begin Date" & smFeed &
        "     The date amortization is to commence.  Amortization includes this day.  Often, Begin Date is the settlement date." & smFeed
        sText = sText & pfunModDocUSCYY() & smFeed &
        "Maturity Date" & smFeed &
        "     Interest and recognition are calculated TO, not through, this date." & smFeed &
        "     A Maturity Date of the 1st causes deferral recognition to finish as of the previous month." & smFeed &
        "A Called/Sale Date will override Maturity Date." & smFeed &
        "     Any remaining premium or discount balance as of the Called/Sale Date will be recognized in full." & smFeed
        sText = sText & pfunModDocUSCYY() & smFeed

        sText = sText &
        saFName(37) & smFeed &
        "Normally contains a blank value." & smFeed &
        "If a " & saFName(37) & " exists, the schedule will switch from the Coupon Rate to the " & saFName(38) & " as of this " & saFName(37) & "." & smFeed
        sText = sText & pfunModDocUSCYY() & smFeed &
        saFName(38) & smFeed &
        "Normally contains a blank value." & smFeed &
        "A " & saFName(38) & " requires a " & saFName(37) & "." & smFeed &
        "If a " & saFName(38) & " exists, the schedule will switch from the Coupon Rate to the " & saFName(38) & " as of the " & saFName(37) & "." & smFeed &
        smFeed & _
        "Called/Sale Date" & smFeed &
        "Normally contains a blank value." & smFeed &
        "Otherwise, enter a date to cease amortization and recognize the deferred premium or discount balance in full prior to the Maturity date." & smFeed &
        "     Typically used to evidence the bond was called early, sold or otherwise disposed and remaining balance needs to be recognized that month." & smFeed &
        "If you want the premium or discount to be evenly amortized to a Call date as opposed to having the remaining balance recognized as of the Call date, set the Maturity date to be the Call date." & smFeed
        sText = sText & pfunModDocUSCYY() & smFeed & _
        cmBold & "Basis" & smFeed &
        "     360 = every month has 30 days." & smFeed &
        "          Maturity of the 30th = 29 days." & smFeed &
        "          Maturity on the 31st = 29 days." & smFeed

        ' Calculator choice 4 describes an actual-day basis; every other choice lists the 365 and
        ' 366 options.
        Select Case smUSCchoice
            Case "4"
                sText = sText &
                "     Actual = 365 or 366 actual year days." & smFeed
            Case Else
                sText = sText &
                "     365 = all years have 365 days, no leap day." & smFeed &
                "     366 = actual days.  366 in a leap year, otherwise 365." & smFeed

        End Select
        sText = sText & smFeed &
        cmBold & CB1.Text & smFeed &
        "If checked, schedule provides Quarterly and Annual totals." & smFeed & smFeed &
        cmBold & Trim(LabelFiscal.Text) & smFeed &
        "The ending month of your fiscal year (applicable when displaying quarterly and annual totals)." & smFeed &
        "     For calendar year results, set to ""12""" & smFeed & smFeed

        ' Section A12 is appended only when the form was opened from reports or from another
        ' application.
        If bIWasCalledByReports = True Or bmUSCcrossapp = True Then
            sText = sText & PfunModVALRERELDocA("A12")
        End If

        sText = sText &
        cmBold & "Notes:" & smFeed &
        "Schedule column D" & smFeed &
        "     Final recognition amount is the remaining premium or discount deferral balance, which is not necessarily the difference between columns C and E, explaining why C, D and E totals may not foot." & smFeed & smFeed

        pfunRTB1Text = sText
    End Function

    ''' <summary>
    ''' Runs all field checks and returns their combined error text, where empty means success. Only
    ''' on success are the effective rate, the days-in-year slot and the date pickers updated, so a
    ''' failed check leaves those as they were.
    ''' </summary>
    Private Function pfunMoveTextToVariables() As String
        'returns error message
        Dim sError As String = ""

        sError = pfuntesttextboxes()

        If sError = "" Then
            bFASBZERORATEOKAY = False

            Try
                ' The effective rate starts equal to the coupon rate; both branches assign the
                ' same value.
                dEIR = dnoterate
            Catch
                dEIR = dnoterate
            End Try

            ' Stores days per year as a whole-number string, for example 365.
            samRecord(21) = Format(ddaysinyear, "##0")

            'the user will never enter text here
            TBoxOverride.Text = ""
            If Trim(TBoxOverride.Text) <> "" Then
                Try
                    dEIRoverride = CDbl(TBoxOverride.Text)
                Catch
                    dEIRoverride = 0
                End Try
                If dEIRoverride < 0 Then
                End If
            Else
                dEIRoverride = 0
            End If

            ' The pickers mirror the validated begin and TO dates; a value a picker rejects is
            ' ignored and it keeps its prior date.
            Dim sDate As String = ShowAnyDate(samRecord(3))
            Try
                DP1.Value = sDate
            Catch
            End Try

            sDate = ShowAnyDate(samRecord(22))
            Try
                DP2.Value = sDate
            Catch
            End Try

        End If

        pfunMoveTextToVariables = sError
    End Function

    ''' <summary>
    ''' Parses every input box, normalizes values into samRecord slots and shared fields, and
    ''' returns all problems as one message with one line per issue. Later checks run only while no
    ''' error has been found yet, so a bad par or date can hide problems in the price, call date or
    ''' conversion fields.
    ''' </summary>
    Private Function pfuntesttextboxes() As String
        pfuntesttextboxes = ""

        dEIRoverride = 0

        Try
            dprincipal = CDbl(TboxPrincipal.Text) 'Par value
            ' Negative entries are accepted and flipped to positive, and the box is rewritten so
            ' the user sees the value used; -100000 becomes 100,000.00.
            If dprincipal < 0 Then
                dprincipal = dprincipal * -1
                TboxPrincipal.Text = Format(dprincipal, "#,##0.00")
            End If
            samRecord(2) = Format(dprincipal, "#,##0.00")
        Catch
            dprincipal = 0
            pfuntesttextboxes = pfuntesttextboxes & "Invalid Par: " & TboxPrincipal.Text & smFeed
        End Try

        Try
            dnoterate = CDbl(TboxRate.Text) 'annual rate
            If dnoterate < 0 Then
                dnoterate = dnoterate * -1
                TboxRate.Text = Format(dnoterate, "#0.00000")
            End If
            samRecord(1) = Format(dnoterate, "#0.00000")
        Catch
            dnoterate = 0
            pfuntesttextboxes = pfuntesttextboxes & "Invalid Rate: " & TboxRate.Text & smFeed
        End Try
        ' Left at 0 when the rate could not be parsed.
        dConstantRate = dnoterate

        'Purchase Date
        Dim serror As Integer
        samRecord(3) = modTestDate(TboxTerm.Text)
        ' modTestDate reports failure through the shared imError, which is reset to 0 here so the
        ' next date check starts clean.
        serror = imError
        If imError <> 0 Then
            imError = 0
            pfuntesttextboxes = pfuntesttextboxes & "Invalid Purchase date: " & TboxTerm.Text & smFeed &
                                "   " & modErrorMessage(serror) & smFeed
        Else
            samRecord(3) = ChangeToMDY(samRecord(3))
        End If

        'TO date
        samRecord(22) = modTestDate(TboxIncome.Text)
        serror = imError
        If imError <> 0 Then
            imError = 0
            pfuntesttextboxes = pfuntesttextboxes & "Invalid TO date: " & TboxIncome.Text & smFeed &
                                "   " & modErrorMessage(serror) & smFeed
        Else
            samRecord(22) = ChangeToMDY(samRecord(22))
        End If

        'this is where we check the above dates
        If pfuntesttextboxes = "" Then
            If modDateYYYY(samRecord(3)) > modDateYYYY(samRecord(22)) Then
                pfuntesttextboxes = pfuntesttextboxes & "TO date must be greater than Begin date." & smFeed &
                                    "   " & ShowAnyDate(samRecord(3)) & " TO " & ShowAnyDate(samRecord(22)) & smFeed
                pfuntesttextboxes = pfuntesttextboxes & pfunModdocVALREREL("S71")
                ' In the demo the first occurrence shows only the S71 text; from the second on,
                ' the Regional Settings advice is added, because bIShowedTwice is set after the
                ' first.
                If bShortFile = True Then
                    If bIShowedTwice = True Then
                        pfuntesttextboxes = pfuntesttextboxes &
                            "If this error persists and you are certain the TO date is correct, please refer to the following about Regional Settings ...." & smFeed & smFeed &
                            pfunModdocVALREREL("S70")
                    End If
                    bIShowedTwice = True
                End If
            Else
                dterm = modCalcTime(modGetDate(samRecord(3), True), _
                                modGetDate(samRecord(22), True), 1)
                ' Adds one so Begin Date is included, matching the help text that amortization
                ' includes that day; if modCalcTime returns 30, dterm is 31.
                dterm += 1
            End If
        End If

        'check the call date
        If pfuntesttextboxes = "" Then
            ' A blank Called/Sale Date is allowed and clears samRecord(31).
            If Trim(TBoxCallDate.Text) = "" Then
                TBoxCallDate.Text = ""
                samRecord(31) = ""
            Else
                samRecord(31) = modTestDate(TBoxCallDate.Text)
                serror = imError
                If imError <> 0 Then
                    imError = 0
                    pfuntesttextboxes = pfuntesttextboxes & "Invalid Called/Sale Date: " & TBoxCallDate.Text & smFeed &
                                        "   " & modErrorMessage(serror) & smFeed
                Else
                    samRecord(31) = ChangeToMDY(samRecord(31))
                    ' A call date equal to the maturity date passes, while one on or before the
                    ' begin date fails.
                    If modDateYYYY(samRecord(31)) > modDateYYYY(samRecord(22)) Then
                        pfuntesttextboxes = pfuntesttextboxes & "Invalid Called/Sale Date: Must be earlier than Maturity date." & smFeed
                    End If

                    If modDateYYYY(samRecord(31)) <= modDateYYYY(samRecord(3)) Then
                        pfuntesttextboxes = pfuntesttextboxes & "Invalid Called/Sale Date: Must be later than Begin date." & smFeed
                    End If

                End If
            End If
        End If

        TBoxDesired.Text = ""
        If Trim(TBoxDesired.Text) = "" Then
            Try
                dpayment = CDbl(TboxPayment.Text)
                If dpayment < 0 Then
                    dpayment = dpayment * -1
                    TboxPayment.Text = Format(dpayment, "##.00000")
                End If

                If pfuntesttextboxes = "" Then
                    ' Prices under 200 are a percent of par: par 100,000 with 98.34 gives
                    ' samRecord(28) of 98.34000 and dpayment of 98,340. Larger values are dollars
                    ' and the percent is derived: 98,340 over par 100,000 gives 98.34000.
                    If dpayment < 200 Then
                        samRecord(28) = Format(dpayment, "#0.00000")
                        dpayment = dprincipal * (dpayment / 100)
                    Else
                        Try
                            ' Zero par leaves no percent to compute, so it is reported as an
                            ' invalid price.
                            If dprincipal = 0 Then Throw New DivideByZeroException()
                            samRecord(28) = Format(dpayment / dprincipal * 100, "#0.00000")
                        Catch
                            pfuntesttextboxes = pfuntesttextboxes & "Invalid Purchase Price " & TboxPayment.Text & smFeed
                            pfuntesttextboxes = pfuntesttextboxes & "   Can not determine a %" & smFeed
                        End Try
                    End If
                    samRecord(27) = Format(dpayment, "#,##0.00")

                    samRecord(4) = "0.00"
                    samRecord(5) = "0.00"

                    ' At most one of discount (slot 4) or premium (slot 5) becomes non-zero; at a
                    ' price equal to par both stay 0.00.
                    If dprincipal > dpayment Then
                        samRecord(4) = Format(dprincipal - dpayment, "#,##0.00")
                    End If
                    If dpayment > dprincipal Then
                        samRecord(5) = Format(dpayment - dprincipal, "#,##0.00")
                    End If
                End If
            Catch
                dpayment = 0
                pfuntesttextboxes = pfuntesttextboxes & "Invalid Purchase Price: " & TboxPayment.Text & smFeed
            End Try
        End If

        If pfuntesttextboxes = "" Then
            Dim sTemp As String
            ' The conversion date and rate are checked together with the coupon rate, and any
            ' returned text counts as an error.
            sTemp = ModfunFASBConvertibleBondsTestField3738(Trim(TBoxConvertibleDate.Text), Trim(TBoxConvertibleRate.Text), samRecord(1))
            If sTemp <> "" Then
                pfuntesttextboxes = pfuntesttextboxes & sTemp
            End If
        End If

        ' Final derived amounts are set only when every check passed. With par 100,000 and price
        ' 98,340, income is 1,660, expense 0, adjusted principal 98,340 and deferral 1,660; with
        ' price 102,360, expense is 2,360, adjusted principal 102,360 and deferral 2,360.
        If pfuntesttextboxes = "" Then
            samRecord(14) = "1" 'no definitions

            'to decrease deferral as time goes on.
            dincome = CDbl(samRecord(4))
            dexpense = CDbl(samRecord(5))

            dadjustedprincipal = dprincipal - dincome + dexpense
            samRecord(29) = Format(dadjustedprincipal, "#,##0.00")

            ddeferral = dincome - dexpense
            If ddeferral < 0 Then
                ddeferral = ddeferral * -1
            End If
            samRecord(8) = Format(ddeferral, "#,##0.00")
        End If

    End Function
    ''' <summary>
    ''' Falls back to a generic message when the caller passes empty text.
    ''' </summary>
    Private Sub psubdisplayerror(ByVal serror As String)
        If serror = "" Then
            serror = "A result could not be obtained based on the Input data."
        End If
        qfunMsgBox(serror, "Error", "O", "O", "")
    End Sub
    ''' <summary>
    ''' Escape closes the form.
    ''' </summary>
    Private Sub psubEscape()
        psubclose()
    End Sub
    Private Sub psubclose()
        Close()
    End Sub
    ''' <summary>
    ''' Shows the help text from pfunRTB1Text, then calls qsubMoveCursor with alMoveCursorArray, as
    ''' the copy routine does.
    ''' </summary>
    Private Sub psubF1()
        Me.Cursor = Cursors.WaitCursor
        ModForm.qsubQuickHelp(pfunRTB1Text())
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

#End Region

End Class
