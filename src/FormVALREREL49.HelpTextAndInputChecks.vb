' Builds the F1 help text for this import screen, and checks and converts the single-record entry
' boxes into samRecord slots and the form's numeric fields. pfunMoveTextToVariables first calls
' pfuntesttextboxes. It stops there if any error text comes back; otherwise it goes on to read the
' effective rate, payment frequency, override rate and the two date pickers. pfuntesttextboxes
' gathers every problem it finds into one message, with each message ending in smFeed, so an empty
' string means all inputs passed. psubF1 shows the help that pfunRTB1Text produces, and psubEscape
' closes the form.
Partial Public Class FormVALREREL49
    Inherits MasterForm

    ''' <summary>
    ''' Builds the F1 help as formatted text. Sections appear or drop out according to the demo
    ''' flag, the import permission, whether VALREREL53 is active, and smUSCchoice.
    ''' </summary>
    Private Function pfunRTB1Text() As String
        ' The text mixes the cm formatting markers with plain text, and every line and blank
        ' separator ends in smFeed, so each section added below starts on a new line.
        Dim str As String = cmBold & cmGreen & "File import screen for " & modfunUSCname(smUSCchoice) & smFeed

        str = str & cmItalic & cmFont08 & "(click F1 to enlarge this area)" & smFeed

        str = str & smFeed

        ' The demo section is added only when bShortFile is set.
        If bShortFile Then
            str = str & cmBold & cmGreen & "Running the demo ...." & smFeed
            str = str & "     1) Press ""F7"" or click the ""Open Excel F7"" icon along top row." & smFeed
            ' When importing is allowed, the demo steps describe the Import/Open choice; otherwise
            ' they list the copy-and-paste steps 2 to 4.
            If bmOkayToOpenAndImportAFile Then
                str = str & "      You can Import a file or Open a file." & smFeed
                str = str & "           Open:  If you Open the file, you can view the worksheet, highlight all records, copy records and paste to this software screen." & smFeed
            Else
                str = str & "     2) Open worksheet file." & smFeed
                str = str & "     3) Copy the entire worksheet." & smFeed
                str = str & "     4) On this screen, press ""F6"" or click the ""Paste F6"" icon." & smFeed
            End If
            ' These par limits are the ones pfuntesttextboxes enforces when bShortFile is set.
            str = str & "          The demo is a live version of the software restricted to an import maximum of " & ibShortCount & " records with par ranging from $76,000 through $84,000." & smFeed
            If bmAllocate Then
                str = str & "     To Allocate, place an Allocation Method anywhere in a general ledger account number Column." & smFeed
            End If

            str = str & smFeed
        End If

        str = str & cmBold & "Calculate month" & smFeed
        str = str & "Set to the month for which Premium and Discount recognition, accumulated and balances should be calculated." & smFeed
        str = str & "     The dd portion of the selected month is ignored." & smFeed
        str = str & "     After importing, the date can be changed and records will be recalculated for the newly selected month as well as multiple months including quarters and an entire year." & smFeed

        str = str & smFeed

        ' Headings use the trimmed label captions, so the help names each key the same way the
        ' screen shows it.
        str = str & cmBold & Trim(LabelF7.Text) & smFeed
        str = str & "Click to browse for a file and open Excel or other file types." & smFeed
        If bmOkayToOpenAndImportAFile Then
            str = str & "     Once opened, highlight and copy data, then paste to this screen." & smFeed
            str = str & "Import:" & smFeed
            str = str & "     You can also Import a file directly without using copy/paste." & smFeed
            str = str & "     If an Excel file contains multiple worksheets, you will be asked which worksheet to import." & smFeed
            str = str & "     Non Excel files (tab delimited), can also be imported.  Select a file name with an extension that doesn't begin with ""xl"", such as "".txt"" indicating a text file." & smFeed
        End If

        str = str & smFeed

        str = str & cmBold & Trim(LabelF6.Text) & smFeed

        str = str & "Importing records using copy/paste." & smFeed
        str = str & "     If you have highlighted and copied worksheet records, press ""F6"" or click """ & Trim(LabelF6.Text) & """ to paste them to the software import screen and populate the listing." & smFeed

        str = str & smFeed

        str = str & cmBold & "About worksheet records ...." & smFeed
        str = str & "     Dollar amount and date value cell formats need to match Regional Settings for Number and Short Date, respectively." & smFeed
        str = str & "     The system will provide a data row number for any cell value errors.  A blank row or one with insufficient column data will be excluded." & smFeed
        str = str & "     Totals for successfully pasted count and par will be provided." & smFeed
        str = str & "     $Weighted rates will be provided (matured records are excluded from the $Weighted rate calculation)." & smFeed

        str = str & smFeed

        str = str & cmBold & "After importing records, results can be:" & smFeed
        str = str & "     Viewed" & smFeed
        str = str & "     Sent to a printer" & smFeed
        str = str & "     Copied to Excel" & smFeed
        str = str & "     Recalculated by changing the date" & smFeed
        str = str & "     Viewed for all months for a record by" & smFeed
        str = str & "         double clicking its row" & smFeed
        ' When VALREREL53 is active, the Trial Balance, Graph and Allocation sections are left out
        ' along with this line.
        If bmVALREREL53IsActive = False Then str = str & "     Reported on Trial Balance and Journal Voucher." & smFeed

        str = str & smFeed

        ' The Tips section appears only for the USC choices "2" and "10".
        Select Case smUSCchoice
            Case "2", "10"
                str = str & cmBold & "Tips" & smFeed
                str = str & modfunUSCdocLIP()

                str = str & smFeed
        End Select

        ' The Data values and sample layout sections depend on LabelF5 being visible at the moment
        ' F1 is pressed.
        If LabelF5.Visible = True Then
            str = str & cmBold & "Data values" & smFeed
            str = str & "For more documentation regarding column data values, open the Calculator screen or click " & Trim(LabelF5.Text) & "." & smFeed

            str = str & smFeed

            str = str & cmBold & Trim(LabelF5.Text) & smFeed
            str = str & "Click to view a sample file layout." & smFeed
        End If

        ' The Trial Balance/Journal Voucher and Graph sections are left out while VALREREL53 is
        ' active.
        If bmVALREREL53IsActive = False Then
            str = str & cmBold & Trim(LabelF8.Text) & " " & cmSplit & cmItalic & cmFont08 & "(appears after importing)" & smFeed
            str = str & "Click to view Trial Balance, Journal Voucher and create a general ledger upload posting file." & smFeed
            str = str & "     If you have the Allocation option, this will also produce a report showing how Amounts for general ledger numbers containing an Allocation Method will be distributed to cost and revenue centers (see next item for how to allocate)." & smFeed

            str = str & smFeed

            str = str & cmBold & Trim(LabelF11.Text) & " " & cmSplit & cmItalic & cmFont08 & "(appears after importing)" & smFeed
            str = str & "Click to view data in various Graph formats." & smFeed

            str = str & smFeed
        End If

        str = str & cmBold & Trim(LabelF3.Text) & " " & cmSplit & cmItalic & cmFont08 & "(appears after importing)" & smFeed
        str = str & "After importing, records will be calculated and the schedule, which will be displayed below, can be copied and pasted elsewhere." & smFeed

        str = str & smFeed

        str = str & cmBold & "Months to Calculate " & cmSplit & cmItalic & cmFont08 & "(appears after importing)" & smFeed
        str = str & "Normally a value of ""1""." & smFeed
        str = str & "Change value to view recognition for multiple months, as well as Accumulated and Balances as of the end of the period." & smFeed
        str = str & "     Number of months will include the calendar date month." & smFeed
        str = str & "     Combine any calendar date and up to 12 months.  Examples:" & smFeed
        str = str & "         Entire year:  Set the calendar date to January and number of months to 12." & smFeed
        str = str & "         Third quarter:  Set the calendar date to July and number of months to 3." & smFeed

        str = str & smFeed

        str = str & cmBold & "Quick Dates " & cmSplit & cmItalic & cmFont08 & "(appears after importing)" & smFeed
        str = str & "Records can be calculated for current year and prior year Quarterly and Yearly periods." & smFeed
        str = str & "     Click the dropdown box to select a period." & smFeed
        str = str & "The system performs two calculations:" & smFeed
        str = str & "     First, recognition and deferral balances are calculated for the beginning month." & smFeed
        str = str & "     Then recognition as of the end of the period is calculated in order to obtain the difference between the two deferral balances (i.e., recognition for the period)." & smFeed
        str = str & "Select ""Quick Dates"" or ""Current month"" to reset calculations to current month and year." & smFeed

        str = str & smFeed

        str = str & modfunVALRERELCopyFromRowText()

        str = str & pfunModDocFASBIncludeFutureBegin()

        ' The Income/Expense button section is added only for the USC choices "13", "44" and "49",
        ' and only when VALREREL53 is not active.
        Select Case smUSCchoice
            Case "13", "44", "49"
                If bmVALREREL53IsActive = False Then
                    str = str & cmBold & Trim(GroupBox2.Text) & " - Income, Expense buttons" & smFeed

                    str = str & pfunModDocFASBDiscount()
                End If

        End Select

        If bmVALREREL53IsActive = False Then
            str = str & cmBold & Trim(LabelF9.Text) & smFeed
            str = str & "Visible only if you have the Allocation option." & smFeed
            str = str & "     Click to add, edit and delete Allocation Methods." & smFeed
            str = str & "To allocate:" & smFeed
            str = str & "     Replace the cost or revenue center portion of the general ledger account number in either Excel column with an Allocation Method for each row/record." & smFeed
            str = str & "     Example:" & smFeed
            str = str & "     Income account = 3000-100" & smFeed
            str = str & "          Revenue center = ""100""" & smFeed
            str = str & "     To allocate using Method ""SQ""," & smFeed
            str = str & "        Income account = 3000-SQ" & smFeed
            str = str & smFeed
        End If

        str = str & smFeed

        Return str
    End Function
    Private Function pfunRTB2Text() As String
        ' Clearing RTB2 here means whatever the caller writes next starts from an empty results
        ' box.
        RTB2.Clear()

        Return "Import results:" & smFeed
    End Function
    Private Function pfunRTB2TextOnOpening() As String
        Return modfunVALRERELCopyFromRowText()
    End Function
    Private Function pfunMoveTextToVariables() As String
        pfunMoveTextToVariables = ""

        ' The function name serves as the return variable, so any validation text is returned
        ' unchanged and none of the fields below are touched.
        pfunMoveTextToVariables = pfuntesttextboxes()

        If pfunMoveTextToVariables <> "" Then Exit Function

        ' The flag is reset on every call, before any other value is read.
        bFASBZERORATEOKAY = False

        Try
            ' When the box does not convert to a number, the effective rate falls back to the note
            ' rate that pfuntesttextboxes has just parsed.
            dEIR = TboxEIRC.Text
        Catch
            dEIR = dnoterate
        End Try

        ' The days-in-year value is stored as a whole number, for example 365 becomes "365".
        samRecord(21) = Format(ddaysinyear, "##0")

        ' The default is 2. The radio checks run in order and a later match wins, so RB3 gives 4,
        ' RB4 gives 2, RB5 gives 1, and with none checked the value stays 2.
        dpaymentsperyear = 2.0#

        If RB3.Checked = True Then
            dpaymentsperyear = 4.0#
        End If
        If RB4.Checked = True Then
            dpaymentsperyear = 2.0#
        End If
        If RB5.Checked = True Then
            dpaymentsperyear = 1.0#
        End If

        samRecord(20) = dpaymentsperyear

        ' A blank override means 0. Text that does not convert also becomes 0 without any message.
        ' A negative value is made positive and written back, so "-4.5" displays as "4.50000".
        If Trim(TBoxOverride.Text) <> "" Then
            Try
                dEIRoverride = TBoxOverride.Text
            Catch
                dEIRoverride = 0
            End Try

            If dEIRoverride < 0 Then
                dEIRoverride *= -1
                TBoxOverride.Text = Format(dEIRoverride, "#0.00000")
            End If
        Else
            dEIRoverride = 0
        End If

        ' Conversion failures are ignored here, so a picker whose text did not convert keeps its
        ' previous value.
        Try
            DP1.Value = TboxTerm.Text
        Catch
        End Try

        Try
            DP2.Value = TboxIncome.Text
        Catch
        End Try

    End Function
    Private Function pfuntesttextboxes() As String
        pfuntesttextboxes = ""

        ' The override is cleared before validation, so a failed check leaves no stale value;
        ' pfunMoveTextToVariables sets it again only after all checks pass.
        dEIRoverride = 0

        Dim iError As Integer

        Try
            ' Par is converted implicitly; a negative entry is made positive and the corrected
            ' value is written back to the box through ModInvokeDelegates.
            dprincipal = TboxPrincipal.Text

            If dprincipal < 0 Then
                dprincipal = dprincipal * -1
                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPrincipal, Format(dprincipal, "#,##0.00"))
            End If

            samRecord(2) = Format(dprincipal, "#,##0.00")

            If bShortFile Then
                ' Both demo bounds are inclusive: 76,000.00 and 84,000.00 pass, while 75,999.99
                ' and 84,000.01 add a message.
                If dprincipal < 76000 Then
                    pfuntesttextboxes = pfuntesttextboxes & " For demo only, Par can not be less than 76,000.00" & smFeed
                End If

                If dprincipal > 84000 Then
                    pfuntesttextboxes = pfuntesttextboxes & " For demo only, Par can not be more than 84,000.00" & smFeed
                End If
            End If

        Catch
            ' Par becomes 0 and checking continues, so errors in later boxes are reported in the
            ' same message.
            dprincipal = 0
            pfuntesttextboxes = pfuntesttextboxes & "Invalid Par: " & TboxPrincipal.Text & smFeed
        End Try

        Try
            dnoterate = TboxRate.Text

            If dnoterate < 0 Then
                dnoterate = dnoterate * -1
                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxRate, Format(dnoterate, "#0.00000"))
            End If

            samRecord(1) = Format(dnoterate, "#0.00000")
            ' Slot 40 receives a copy of the formatted note rate.
            samRecord(40) = samRecord(1)
        Catch
            dnoterate = 0
            pfuntesttextboxes = pfuntesttextboxes & "Invalid Rate: " & TboxRate.Text & smFeed
        End Try

        ' ModDataTestImportDate reports failure through imError. The code copies it to iError for
        ' the message and resets imError to 0, so the maturity date check does not inherit the
        ' error.
        samRecord(3) = ModDataTestImportDate(TboxTerm.Text)
        iError = imError
        If imError <> 0 Then
            imError = 0
            pfuntesttextboxes = pfuntesttextboxes & "Invalid Begin date: " & TboxTerm.Text & smFeed & _
                "   " & modErrorMessage(iError) & smFeed
        Else
            ' The MDY conversion is applied only to a date that passed the check.
            samRecord(3) = ChangeToMDY(samRecord(3))
        End If

        samRecord(22) = ModDataTestImportDate(TboxIncome.Text)
        iError = imError
        If imError <> 0 Then
            imError = 0
            pfuntesttextboxes = pfuntesttextboxes & "Invalid Maturity date: " & TboxIncome.Text & smFeed & _
                "   " & modErrorMessage(iError) & smFeed
        Else
            samRecord(22) = ChangeToMDY(samRecord(22))
        End If

        ' The two dates are compared only when no earlier error exists. Values are compared
        ' through modDateYYYY, and a greater begin value rejects the pair.
        If pfuntesttextboxes = "" Then
            If modDateYYYY(samRecord(3)) > modDateYYYY(samRecord(22)) Then
                pfuntesttextboxes = pfuntesttextboxes & "Maturity date must be greater than Begin date." & smFeed
                pfuntesttextboxes = pfuntesttextboxes & "   " & TboxTerm.Text & " TO " & TboxIncome.Text & smFeed
            Else
                ' dterm is set only when both dates are valid and in order; otherwise it keeps
                ' whatever value it had before.
                dterm = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(22), True), 1)
                dterm += 1
            End If
        End If

        Try
            dpayment = TboxPayment.Text
            If dpayment < 0 Then
                ' When the box holds issue costs, a negative entry keeps its sign; only a purchase
                ' price is made positive and written back.
                If bColumnFisIssueCosts = False Then
                    dpayment = dpayment * -1
                    ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Format(dpayment, "##.00000"))
                End If
            End If

            ' Price and discount/premium values are derived only when par, rate and both dates
            ' passed.
            If pfuntesttextboxes = "" Then

                If bColumnFisIssueCosts = True Then

                    ' In issue cost mode the price is par minus cost. For example, par 100,000
                    ' with cost 2,000 gives dpayment 98,000 and slot 28 "98.00000".
                    dpayment = dprincipal - dpayment

                    samRecord(28) = Format((dpayment / dprincipal) * 100, "#0.00000")

                ElseIf dpayment < 200 Then
                    ' An entry below 200 is read as a percent of par. For example, 98.5 on par
                    ' 100,000 stores "98.50000" and sets dpayment to 98,500.
                    samRecord(28) = Format(dpayment, "#0.00000")
                    dpayment = dprincipal * (dpayment / 100)
                Else
                    ' An entry of 200 or more is read as a dollar price. A zero par is thrown on
                    ' purpose, so it reaches the catch that reports no % can be found; for
                    ' example, 101,000 on par 100,000 gives "101.00000".
                    Try
                        If dprincipal = 0 Then Throw New DivideByZeroException()
                        samRecord(28) = Format(dpayment / dprincipal * 100, "#0.00000")
                    Catch
                        pfuntesttextboxes = pfuntesttextboxes & "Invalid Purchase Price " & TboxPayment.Text & smFeed
                        pfuntesttextboxes = pfuntesttextboxes & "   Can not determine a %" & smFeed
                    End Try
                End If

                samRecord(27) = Format(dpayment, "#,##0.00")

                ' The slots start as zero discount, zero premium and flag "Z"; a price equal to
                ' par leaves them that way.
                samRecord(4) = "0.00"
                samRecord(5) = "0.00"
                samRecord(6) = "Z"

                If dprincipal > dpayment Then
                    ' For example, par 100,000 and price 98,500 give slot 4 "1,500.00" and flag
                    ' "D".
                    samRecord(4) = Format(dprincipal - dpayment, "#,##0.00") 'discount
                    samRecord(6) = "D"
                End If
                If dpayment > dprincipal Then
                    ' For example, price 101,000 on par 100,000 gives slot 5 "1,000.00" and flag
                    ' "P".
                    samRecord(5) = Format(dpayment - dprincipal, "#,##0.00") 'premium
                    samRecord(6) = "P"
                End If
            End If

        Catch
            ' The message wording follows the mode, so the user sees which meaning of the box
            ' failed to convert.
            dpayment = 0
            If bColumnFisIssueCosts = True Then
                pfuntesttextboxes = pfuntesttextboxes & "Invalid Issue Cost: " & TboxPayment.Text & smFeed
            Else
                pfuntesttextboxes = pfuntesttextboxes & "Invalid Purchase Price: " & TboxPayment.Text & smFeed
            End If
        End Try

        If pfuntesttextboxes = "" Then
            ' The remaining fields are filled only when every check passed.
            samRecord(14) = "1"

            ' Discount and premium are read back from their formatted strings, which include
            ' thousands separators.
            dincome = samRecord(4)
            dexpense = samRecord(5)

            ' Because only one of discount or premium can be nonzero, this equals the price:
            ' 100,000 - 1,500 + 0 = 98,500.
            dadjustedprincipal = dprincipal - dincome + dexpense
            samRecord(29) = Format(dadjustedprincipal, "#,##0.00")

            ' The deferral is the absolute difference, which is whichever of discount or premium
            ' is set, for example 1,500.00.
            ddeferral = dincome - dexpense
            If ddeferral < 0 Then
                ddeferral = ddeferral * -1
            End If

            samRecord(8) = Format(ddeferral, "#,##0.00")
        End If

    End Function
    Private Sub psubdisplayerror(ByVal serror As String)
        ' An empty message is replaced with a general notice, so a failed calculation never shows
        ' a blank error box.
        If serror = "" Then
            serror = "A result could not be obtained based on the Input data."
        End If

        qfunMsgBox(serror, "Error", "O", "O", "")
    End Sub
    Private Sub psubEscape()
        ' Escape has no other handling; it only closes the form.
        psubclose()
    End Sub
    Private Sub psubclose()

        Me.Close()

    End Sub
    Private Sub psubF1()
        ' The wait cursor covers the time needed to build and show the help; the default cursor is
        ' restored after qsubMoveCursor returns.
        Cursor = Cursors.WaitCursor
        ModForm.qsubQuickHelp(pfunRTB1Text())
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub
End Class
