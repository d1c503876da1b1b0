' Builds the import screen's F1 help text and checks a single record typed into the form's
' textboxes, writing the parsed values into the d-prefixed fields and into numbered samRecord
' slots. pfunMoveTextToVariables must be the entry point for a record: it calls pfuntesttextboxes
' first, and that function returns all problems as one feed-separated message. Only when that
' message is empty does it go on to read the effective rate, the payments per year, the override
' rate and the two date values. A non-empty message comes back unchanged for the caller, and
' psubdisplayerror shows such a message in an error box. psubF1 builds the help text with
' pfunRTB1Text and passes it to the shared quick-help display.
Partial Public Class FormVALREREL44
    Inherits MasterForm

    ''' <summary>
    ''' Only read by pfunRTB1Text, which takes its trimmed caption as the heading for the schedule
    ''' copy section of the help.
    ''' </summary>
    Friend WithEvents LabelF3 As System.Windows.Forms.Label

    ''' <summary>
    ''' The fields below are the working values for one record. pfuntesttextboxes fills them in and
    ''' pfunMoveTextToVariables reads them afterwards, so they hold the last record checked until
    ''' the next check overwrites them.
    ''' </summary>
    Dim dprincipal As Double
    Dim dnoterate As Double
    Dim dterm As Double
    Dim dpayment As Double
    Dim dpaymentsperyear As Double
    Dim ddaysinyear As Double
    ''' <summary>
    ''' Par less the discount plus the premium. For example, par 100,000 with a 1,500.00 discount
    ''' gives 98,500, and par 100,000 with a 1,200.00 premium gives 101,200.
    ''' </summary>
    Dim dadjustedprincipal As Double
    Dim dincome As Double
    Dim dexpense As Double
    ''' <summary>
    ''' Always stored as a positive amount: it is the difference between the discount and the
    ''' premium, with the sign dropped.
    ''' </summary>
    Dim ddeferral As Double
    ''' <summary>
    ''' Left at 0 when the override box is blank or cannot be parsed. A negative entry is turned
    ''' into its positive value.
    ''' </summary>
    Dim dEIRoverride As Double

    ''' <summary>
    ''' Builds the F1 help text from formatting codes and feed markers. Sections appear or are left
    ''' out depending on demo mode, the open/import permission, bmVALREREL53IsActive, LabelF5 visibility
    ''' and the screen choice. Captions are read from the labels so the help text matches what is on
    ''' screen.
    ''' </summary>
    Private Function pfunRTB1Text() As String
        ' The help is one long string of formatting codes (bold, colour, italic, font size, split)
        ' and smFeed line breaks. Sections are added in display order, so moving a block moves it
        ' in the help.
        pfunRTB1Text = moddata.cmBold & moddata.cmGreen &
            "File import screen for " & ModDocVALREREL.modfunUSCname(ModDocVALREREL.smUSCchoice) & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & moddata.cmItalic & moddata.cmFont08 & "(click F1 to enlarge this area)" & moddata.smFeed : pfunRTB1Text = pfunRTB1Text & moddata.smFeed


        ' The demo section appears only for the short-file build. Its par limits of 76,000 to
        ' 84,000 must match the limits that pfuntesttextboxes enforces.
        If ModCustomer.bShortFile = True Then
            pfunRTB1Text = pfunRTB1Text &
                          moddata.cmBold & moddata.cmGreen & "Running the demo ...." & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text &
                   "     1) Press ""F7"" or click the ""Open Excel F7"" icon along top row." & moddata.smFeed
            ' With open and import permission, the steps tell the user to open or import the file.
            ' Without it, numbered copy-and-paste steps replace them.
            If moddata.bmOkayToOpenAndImportAFile = True Then
                pfunRTB1Text = pfunRTB1Text &
                      "      You can Import a file or Open a file." & moddata.smFeed
                pfunRTB1Text = pfunRTB1Text &
                               "           Open:  If you Open the file, you can view the worksheet, " &
                               "highlight all records, copy records and paste to this software screen." & moddata.smFeed
            Else
                pfunRTB1Text = pfunRTB1Text &
                               "     2) Open worksheet file." & moddata.smFeed
                pfunRTB1Text = pfunRTB1Text &
                               "     3) Copy the entire worksheet." & moddata.smFeed
                pfunRTB1Text = pfunRTB1Text &
                               "     4) On this screen, press ""F6"" or click the ""Paste F6"" icon." &
                               moddata.smFeed
            End If

            ' ibShortCount is joined directly into the sentence, so the record limit shown always
            ' matches the current setting.
            pfunRTB1Text = pfunRTB1Text &
                           "          The demo is a live version of the software " &
                           "restricted to an import maximum of " & moddata.ibShortCount &
                           " records with par " &
                           "ranging from $76,000 through $84,000." & moddata.smFeed

            If moddata.bmAllocate = True Then
                pfunRTB1Text = pfunRTB1Text &
                               "     To Allocate, place an Allocation Method anywhere in a " &
                               "general ledger account number Column." & moddata.smFeed
            End If
            pfunRTB1Text = pfunRTB1Text & moddata.smFeed
        End If


        pfunRTB1Text = pfunRTB1Text &
            moddata.cmBold & "Calculate month" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text &
            "Set to the month for which Premium and Discount recognition, accumulated and " &
                       "balances should be calculated." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text &
                       "     The dd portion of the selected month is ignored." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text &
                       "     After importing, the date can be changed and records will be " &
                       "recalculated for the newly selected month as well as multiple months " &
                       "including quarters and an entire year." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & moddata.smFeed

        ' Captions come from the labels themselves, trimmed. If a label's caption changes, its
        ' help heading changes with it.
        pfunRTB1Text = pfunRTB1Text &
            moddata.cmBold & Trim(LabelF7.Text) & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text &
            "Click to browse for a file and open Excel or other file types." & moddata.smFeed
        ' These import paragraphs are shown only when the user is allowed to open and import
        ' files. Otherwise this section only describes browsing.
        If moddata.bmOkayToOpenAndImportAFile = True Then
            pfunRTB1Text = pfunRTB1Text &
                           "     Once opened, highlight and copy data, then paste to this screen." & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text &
                           "Import:" & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text &
                           "     You can also Import a file directly without using copy/paste." & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text &
                           "     If an Excel file contains multiple worksheets, you will be " &
                           "asked which worksheet to import." & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text &
                           "     Non Excel files (tab delimited), can also be imported.  " &
                           "Select a file name with an extension that doesn't begin with " &
                           """xl"", such as "".txt"" indicating a text file." & moddata.smFeed
        End If
        pfunRTB1Text = pfunRTB1Text & moddata.smFeed

        pfunRTB1Text = pfunRTB1Text & moddata.cmBold &
            Trim(LabelF6.Text) & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text &
            "Importing records using copy/paste." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text &
                       "     If you have highlighted and copied worksheet records, press ""F6"" " &
                       "or click """ & Trim(LabelF6.Text) & """ to paste them to the software " &
                       "import screen and populate the listing." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & moddata.smFeed


        pfunRTB1Text = pfunRTB1Text &
            moddata.cmBold & "About worksheet records ...." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Dollar amount and date value cell formats need " &
                       "to match Regional Settings for Number and Short Date, respectively." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     The system will provide a data row number for any " &
                       "cell value errors.  A blank row or one with insufficient " &
                       "column data will be excluded." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Totals for successfully pasted count and par will be provided." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     $Weighted rates will be provided " &
                       "(matured records are excluded from the $Weighted rate calculation)." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & moddata.smFeed


        pfunRTB1Text = pfunRTB1Text &
            moddata.cmBold & "After importing records, results can be:" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Viewed" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Sent to a printer" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Copied to Excel" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Recalculated by changing the date" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Viewed for all months for a record by" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "         double clicking its row" & moddata.smFeed
        ' The Trial Balance and Journal Voucher line is left out while VALREREL53 is active, which
        ' matches how the F8 and F11 sections are handled further down.
        If ModDocVALREREL.bmVALREREL53IsActive = False Then
            pfunRTB1Text = pfunRTB1Text & "     Reported on Trial Balance and Journal Voucher." & moddata.smFeed
        End If
        pfunRTB1Text = pfunRTB1Text & moddata.smFeed


        ' Extra tips text is added only for screen choices "2" and "10". Any other choice adds
        ' nothing here.
        Select Case ModDocVALREREL.smUSCchoice
            Case "2", "10"
                pfunRTB1Text = pfunRTB1Text &
                               moddata.cmBold & "Tips" & moddata.smFeed
                pfunRTB1Text = pfunRTB1Text & ModDocVALREREL.modfunUSCdocLIP
                pfunRTB1Text = pfunRTB1Text & moddata.smFeed
        End Select

        ' Both data-value sections depend on LabelF5 being visible, because they tell the user to
        ' click that label.
        If LabelF5.Visible = True Then
            pfunRTB1Text = pfunRTB1Text &
                           moddata.cmBold & "Data values" & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text &
                           "For more documentation regarding column data values, " &
                           "open the Calculator screen or click " & Trim(LabelF5.Text) & "." & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & moddata.smFeed

            pfunRTB1Text = pfunRTB1Text &
                           moddata.cmBold & Trim(LabelF5.Text) & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text &
                           "Click to view a sample file layout." & moddata.smFeed
        End If

        ' cmSplit separates the bold caption from the small italic note that follows it on the
        ' same heading line.
        pfunRTB1Text = pfunRTB1Text &
            moddata.cmBold & Trim(LabelF3.Text) & " " & moddata.cmSplit &
            moddata.cmItalic & moddata.cmFont08 & "(appears after importing)" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text &
            "After importing, records will be calculated and the schedule, " &
                       "which will be displayed below, can be copied and pasted elsewhere." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & moddata.smFeed


        pfunRTB1Text = pfunRTB1Text &
            moddata.cmBold & "Months to Calculate " & moddata.cmSplit &
            moddata.cmItalic & moddata.cmFont08 & "(appears after importing)" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text &
            "Normally a value of ""1""." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text &
            "Change value to view recognition for multiple months, as well as Accumulated " &
                       "and Balances as of the end of the period." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text &
            "     Number of months will include the calendar date month." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text &
            "     Combine any calendar date and up to 12 months.  Examples:" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text &
            "         Entire year:  Set the calendar date to January and number of months to 12." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text &
            "         Third quarter:  Set the calendar date to July and number of months to 3." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & moddata.smFeed

        pfunRTB1Text = pfunRTB1Text &
            moddata.cmBold & "Quick Dates " & moddata.cmSplit &
            moddata.cmItalic & moddata.cmFont08 & "(appears after importing)" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text &
            "Records can be calculated for current year and prior year Quarterly and Yearly periods." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text &
            "     Click the dropdown box to select a period." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text &
            "The system performs two calculations:" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text &
            "     First, recognition and deferral balances are calculated for the beginning month." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text &
            "     Then recognition as of the end of the period is calculated in order " &
            "to obtain the difference between the two deferral balances " &
            "(i.e., recognition for the period)." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text &
            "Select ""Quick Dates"" or ""Current month"" to reset calculations to " &
            "current month and year." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & moddata.smFeed


        ' This copy-from-row text is the same text that pfunRTB2TextOnOpening returns, so the help
        ' and the second text area show identical wording.
        pfunRTB1Text = pfunRTB1Text &
            ModDocVALREREL.modfunVALRERELCopyFromRowText
        ' While VALREREL53 is active, the LabelF8 and LabelF11 sections are left out of the help.
        If ModDocVALREREL.bmVALREREL53IsActive = False Then
            pfunRTB1Text = pfunRTB1Text &
                moddata.cmBold & Trim(LabelF8.Text) & " " & moddata.cmSplit &
                moddata.cmItalic & moddata.cmFont08 & "(appears after importing)" & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text &
                "Click to view Trial Balance, Journal Voucher and create a general ledger " &
                "upload posting file." & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text &
                "     If you have the Allocation option, this will also produce a report " &
                "showing how Amounts for general ledger numbers containing an " &
                "Allocation Method will be distributed to cost and revenue centers " &
                "(see next item for how to allocate)." & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & moddata.smFeed

            pfunRTB1Text = pfunRTB1Text &
                moddata.cmBold & Trim(LabelF11.Text) & " " & moddata.cmSplit &
                moddata.cmItalic & moddata.cmFont08 & "(appears after importing)" & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text &
                "Click to view data in various Graph formats." & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & moddata.smFeed
        End If

        ' The shared documentation block stored under the key "A20" is inserted here.
        pfunRTB1Text = pfunRTB1Text &
            ModDocVALREREL.PfunModVALRERELDocA("A20")
        pfunRTB1Text = pfunRTB1Text & moddata.smFeed

        pfunRTB1Text = pfunRTB1Text &
            ModDocVALREREL.pfunModDocFASBIncludeFutureBegin
        ' The income and expense button help appears only for choices "13" and "44", and not while
        ' VALREREL53 is active.
        Select Case ModDocVALREREL.smUSCchoice
            Case "13", "44"
                If ModDocVALREREL.bmVALREREL53IsActive = False Then
                    pfunRTB1Text = pfunRTB1Text & moddata.cmBold &
                        Trim(GroupBox2.Text) & " - Income, Expense buttons" & moddata.smFeed

                    pfunRTB1Text = pfunRTB1Text &
                        ModDocVALREREL.pfunModDocFASBDiscount
                End If
        End Select

        ' The allocation instructions follow the same VALREREL53 rule. In the example, the
        ' revenue-centre part after the hyphen is replaced by the method code, so 3000-100 becomes
        ' 3000-SQ.
        If ModDocVALREREL.bmVALREREL53IsActive = False Then
            pfunRTB1Text = pfunRTB1Text & moddata.cmBold &
                Trim(LabelF9.Text) & moddata.smFeed

            pfunRTB1Text = pfunRTB1Text &
                "Visible only if you have the Allocation option." & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text &
                "     Click to add, edit and delete Allocation Methods." & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text &
                "To allocate:" & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text &
                "     Replace the cost or revenue center portion of the general ledger " &
                "account number in either Excel column with an Allocation Method for " &
                "each row/record." & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text &
                "     Example:" & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text &
                "     Income account = 3000-100" & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text &
                "          Revenue center = ""100""" & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text &
                "     To allocate using Method ""SQ""," & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text &
                "        Income account = 3000-SQ" & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & moddata.smFeed
        End If

        ' A final feed is added so the help text ends with a blank line after the last section.
        pfunRTB1Text = pfunRTB1Text & moddata.smFeed
    End Function

    ''' <summary>
    ''' Clearing RTB2 happens as a side effect of building this text. The function itself returns
    ''' only the "Import results:" header line.
    ''' </summary>
    Private Function pfunRTB2Text() As String
        RTB2.Clear()
        pfunRTB2Text = "Import results:" & moddata.smFeed
    End Function
    Private Function pfunRTB2TextOnOpening() As String
        pfunRTB2TextOnOpening = ModDocVALREREL.modfunVALRERELCopyFromRowText
    End Function

    ''' <summary>
    ''' The textbox checks must run first. They set dnoterate, which is the fallback used for dEIR
    ''' below. If they report any problem, the function returns that message at once and nothing
    ''' else is read.
    ''' </summary>
    Private Function pfunMoveTextToVariables() As String
        pfunMoveTextToVariables = ""
        pfunMoveTextToVariables = pfuntesttextboxes()
        If pfunMoveTextToVariables <> "" Then
            Exit Function
        End If

        ' The zero-rate flag is cleared before each record, so it does not carry over from a
        ' previous one.
        ModFASB.bFASBZERORATEOKAY = False
        Try
            ' If TboxEIRC cannot be parsed, the note rate that was just validated is used instead.
            dEIR = CDbl(TboxEIRC.Text)
        Catch
            dEIR = dnoterate
        End Try

        samRecord(21) = Format(ddaysinyear, "##0")

        ' Payments per year starts at 2. Each later check overwrites the value, so if several of
        ' these are checked, the last one wins: RB3 gives 4, RB4 gives 2 and RB5 gives 1.
        dpaymentsperyear = 2
        If RB1.Checked = True Then
        End If
        If RB2.Checked = True Then
        End If
        If RB3.Checked = True Then : dpaymentsperyear = 4 : End If
        If RB4.Checked = True Then : dpaymentsperyear = 2 : End If
        If RB5.Checked = True Then : dpaymentsperyear = 1 : End If

        samRecord(20) = CStr(dpaymentsperyear)

        ' A blank or unparsable override becomes 0. A negative override is made positive and
        ' written back with five decimals, so "-7.5" becomes 7.50000.
        If Trim(TBoxOverride.Text) <> "" Then
            Try
                dEIRoverride = CDbl(TBoxOverride.Text)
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

        ' If either date text cannot be converted, the error is swallowed and DP1 or DP2 keeps its
        ' previous value. The dates were already validated in pfuntesttextboxes.
        Try
            DP1.Value = CDate(TboxTerm.Text)
        Catch
        End Try

        Try
            DP2.Value = CDate(TboxIncome.Text)
        Catch
        End Try

    End Function

    ''' <summary>
    ''' Checks every input box and collects one message line per problem, so a single call can
    ''' report several problems. An empty result means the record is valid and samRecord is filled
    ''' in. Later checks run only if no earlier problem was found.
    ''' </summary>
    Private Function pfuntesttextboxes() As String
        pfuntesttextboxes = ""

        dEIRoverride = 0
        Dim L As Integer
        Try
            ' A negative par is accepted as its positive value. The corrected text is passed to
            ' ModInvokeChangeProgressBarText along with the par textbox.
            dprincipal = CDbl(TboxPrincipal.Text)
            If dprincipal < 0 Then
                dprincipal *= -1
                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPrincipal, Format(dprincipal, "#,##0.00"))
            End If
            samRecord(2) = Format(dprincipal, "#,##0.00")

            ' The demo limits are inclusive: 76,000.00 and 84,000.00 both pass, while 75,999.99 or
            ' 84,000.01 adds a message.
            If ModCustomer.bShortFile = True Then
                If dprincipal < 76000 Then
                    pfuntesttextboxes &= " For demo only, Par can not be less than 76,000.00" & moddata.smFeed
                End If
                If dprincipal > 84000 Then
                    pfuntesttextboxes &= " For demo only, Par can not be more than 84,000.00" & moddata.smFeed
                End If
            End If

        Catch
            ' A par that cannot be parsed is set to 0, and the checks that depend on par later in
            ' this function are skipped.
            dprincipal = 0
            pfuntesttextboxes = pfuntesttextboxes & "Invalid Par: " & TboxPrincipal.Text & moddata.smFeed
        End Try

        Try
            dnoterate = CDbl(TboxRate.Text)
            If dnoterate < 0 Then
                dnoterate *= -1
                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxRate, Format(dnoterate, "#0.00000"))
            End If
            ' The rate is stored with five decimals in slot 1, and the same text is copied into
            ' slot 40.
            samRecord(1) = Format(dnoterate, "#0.00000")
            samRecord(40) = samRecord(1)

            If ModCustomer.bShortFile = True Then
                If dnoterate < 8 Or dnoterate > 10 Then
                End If
            End If
        Catch
            dnoterate = 0
            pfuntesttextboxes = pfuntesttextboxes & "Invalid Rate: " & TboxRate.Text & moddata.smFeed
        End Try

        ' imError is read into L and reset to 0 right away. This keeps the maturity date check
        ' from seeing the Begin date's error code, while L still holds the code for
        ' modErrorMessage.
        samRecord(3) = ModDataTestImportDate(TboxTerm.Text)
        L = imError
        If imError <> 0 Then
            imError = 0
            pfuntesttextboxes = pfuntesttextboxes & "Invalid Begin date: " & TboxTerm.Text & moddata.smFeed
            pfuntesttextboxes = pfuntesttextboxes & "   " & modErrorMessage(L) & moddata.smFeed
        Else
            samRecord(3) = ChangeToMDY(samRecord(3))
        End If

        samRecord(22) = ModDataTestImportDate(TboxIncome.Text)
        L = imError
        If imError <> 0 Then
            imError = 0
            pfuntesttextboxes = pfuntesttextboxes & "Invalid Maturity date: " & TboxIncome.Text & moddata.smFeed
            pfuntesttextboxes = pfuntesttextboxes & "   " & modErrorMessage(L) & moddata.smFeed
        Else

            samRecord(22) = ChangeToMDY(samRecord(22))
        End If

        ' The dates are compared only when no earlier problem was found. A Begin value greater
        ' than the maturity value (as returned by modDateYYYY) is rejected. Otherwise the term is
        ' the modCalcTime result plus 1.
        If pfuntesttextboxes = "" Then
            If modDateYYYY(samRecord(3)) > modDateYYYY(samRecord(22)) Then
                pfuntesttextboxes = pfuntesttextboxes & "Maturity date must be greater than Begin date." & moddata.smFeed
                pfuntesttextboxes = pfuntesttextboxes & "   " & TboxTerm.Text & " TO " & TboxIncome.Text & moddata.smFeed
            Else
                dterm = modCalcTime(modGetDate(samRecord(3), True _
                                        ), modGetDate(samRecord(22), True), 1)
                dterm += 1
            End If
        End If


        Try
            ' A negative price is made positive, except in issue-cost mode, where the sign is
            ' kept. In that mode a negative cost gives a net amount above par.
            dpayment = CDbl(TboxPayment.Text)
            If dpayment < 0 Then
                If bColumnFisIssueCosts = False Then
                    dpayment *= -1
                    ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Format(dpayment, "##.00000"))
                End If
            End If
            If pfuntesttextboxes = "" Then
                ' In issue-cost mode the amount is a cost taken off par. For example, par 100,000
                ' with cost 2,000 gives a net 98,000 and a percentage of 98.00000.
                If bColumnFisIssueCosts = True Then
                    dpayment = dprincipal - dpayment
                    samRecord(28) = Format(dpayment / dprincipal * 100, "#0.00000")
                Else
                    ' A value under 200 is read as a percent of par. For example, 98.5 on par
                    ' 100,000 stores "98.50000" and becomes 98,500. A value of 200 or more is read
                    ' as a dollar price, so 101,200 stores "101.20000".
                    If dpayment < 200 Then
                        samRecord(28) = Format(dpayment, "#0.00000")
                        dpayment = dprincipal * (dpayment / 100)
                    Else
                        Try
                            ' A zero par is thrown as an error, so a dollar price is reported as
                            ' having no computable percentage instead of being divided by zero.
                            If dprincipal = 0 Then Throw New DivideByZeroException()
                            samRecord(28) = Format(dpayment / dprincipal * 100, "#0.00000")
                        Catch
                            pfuntesttextboxes = pfuntesttextboxes & "Invalid Purchase Price " & TboxPayment.Text & moddata.smFeed

                            pfuntesttextboxes = pfuntesttextboxes & _
                                   "   Can not determine a %" & moddata.smFeed

                        End Try
                    End If
                End If

                samRecord(27) = Format(dpayment, "#,##0.00")

                ' When the price is below par, the gap is stored as a discount with flag "D". When
                ' it is above par, it is stored as a premium with flag "P". When they are equal,
                ' both amounts are "0.00" and slot 6 keeps whatever value it already had.
                samRecord(4) = "0.00"
                samRecord(5) = "0.00"
                If dprincipal > dpayment Then
                    samRecord(4) = Format(dprincipal - dpayment, "#,##0.00")
                    samRecord(6) = "D"
                End If
                If dpayment > dprincipal Then
                    samRecord(5) = Format(dpayment - dprincipal, "#,##0.00")
                    samRecord(6) = "P"
                End If
            End If
        Catch
            dpayment = 0
            ' Which message is used follows the issue-cost mode, so the error names the field as
            ' the user sees it.
            If bColumnFisIssueCosts = True Then
                pfuntesttextboxes = pfuntesttextboxes & "Invalid Issue Cost: " & TboxPayment.Text & moddata.smFeed
            Else
                pfuntesttextboxes = pfuntesttextboxes & "Invalid Purchase Price: " & TboxPayment.Text & moddata.smFeed
            End If
        End Try

        ' These derived values are written only for a fully valid record. In the discount example,
        ' income 1,500 and expense 0 give an adjusted principal of 98,500 and a deferral of 1,500.
        If pfuntesttextboxes = "" Then

            samRecord(14) = "1"

            dincome = CDbl(samRecord(4))
            dexpense = CDbl(samRecord(5))
            dadjustedprincipal = dprincipal - dincome + dexpense

            samRecord(29) = Format(dadjustedprincipal, "#,##0.00")


            ddeferral = dincome - dexpense
            If ddeferral < 0 Then ddeferral *= -1
            samRecord(8) = Format(ddeferral, "#,##0.00")

        End If

    End Function

    Private Sub psubdisplayerror(ByVal serror As String)
        ' An empty message is replaced with a generic one, so the error box is never blank.
        If serror = "" Then serror = "A result could not be obtained based on the Input data."
        qfunMsgBox(serror, "Error", "O", "O", "")
    End Sub

    ''' <summary>
    ''' Escape closes the form in the same way as the close action.
    ''' </summary>
    Private Sub psubEscape()
        psubclose()
    End Sub

    Private Sub psubclose()
        Me.Close()
    End Sub


    ''' <summary>
    ''' The wait cursor stays on while the help text is built and shown. The cursor positions in
    ''' alMoveCursorArray are restored before the default cursor comes back.
    ''' </summary>
    Private Sub psubF1()
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        moddata.ModForm.qsubQuickHelp(pfunRTB1Text())
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

End Class
