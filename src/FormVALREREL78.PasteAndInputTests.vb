' Turns pasted clipboard text into the form's pasted-record list, checks and converts the input
' text boxes into shared numeric fields and the samRecord string slots, saves the input options as
' a preset, and builds the help and results text for the form's two rich text boxes.
' pfunMoveTextToVariables always calls pfuntesttextboxes first and copies the remaining inputs
' only when that check returns an empty error string, so both depend on the same shared fields
' (dprincipal, dnoterate, dpayment, samRecord, imError). An empty string is the success signal in
' every validating routine here, and any text returned is a user-facing list of problems, one per
' line. psubF1 hands the text from pfunRTB1Text to the quick-help display.
Imports System.IO

Partial Public Class FormVALREREL78
    Inherits MasterForm

    ''' <summary>
    ''' Returns True and leaves the pasted data untouched when nothing was pasted or a file was
    ''' already imported. Otherwise it resets the sheet list, the second-pass flag and alPastedArray
    ''' before reading the clipboard, and the result is the overall success flag.
    ''' </summary>
    Private Function pfunPasteData() As Boolean
        If bTheyPasted = False Then
            pfunPasteData = True
            Exit Function
        End If
        If bTheFileWasImported Then
            pfunPasteData = True
            Exit Function
        End If
        alExcelFileNamesAndSheets = New ArrayList
        bThisIsSecondPass = False
        alPastedArray = New ArrayList
        Dim bokay As Boolean = True
        Dim istep As Integer
        ' The loop body runs exactly once.
        For istep = 1 To 1
            Dim serror As String = ""
            Try
                ' Anything other than text on the clipboard, or any exception while querying it,
                ' clears bokay and keeps a message for the user instead of stopping the form.
                If Not Clipboard.GetDataObject().GetDataPresent(DataFormats.Text) Then
                    serror = "Clipboard contains other than text data." & smFeed
                    serror = serror & "(one Clipboard serves ALL copy functions)" & smFeed
                    bokay = False
                End If
            Catch ex As Exception
                serror = ex.Message & smFeed
                bokay = False
            End Try
            If bokay Then
                ' The module helper saves the clipboard to the paste file. When it succeeds, the
                ' file is read back into alPastedArray and the function returns True at once.
                bokay = modDatafunGetClipboardAndSaveToPasteFile(smUSCcopyfile)
                If bokay Then
                    alPastedArray = modDataFunReadAnyFile(smUSCcopyfile, "Importing data")
                    pfunPasteData = bokay
                    Exit Function
                End If
            End If
            If bokay Then
                Dim ClipBoardText As IDataObject = Clipboard.GetDataObject()
                Try
                    ' Writes the clipboard string to the user-folder path of the paste file and
                    ' reads it back through the same reader. Any failure is reported through the
                    ' shared file-error routine.
                    Dim sw As StreamWriter = File.CreateText(modDataFunGetUserFolder(smUSCcopyfile, False))
                    sw.Write(CStr(ClipBoardText.GetData(DataFormats.StringFormat)))
                    sw.Flush()
                    sw.Close()
                    alPastedArray = modDataFunReadAnyFile(smUSCcopyfile, "Pasted date")
                Catch ex As Exception
                    bokay = False
                    Dim serr As String = Err.Description & smFeed & ex.ToString & smFeed
                    Dim sMessage As String = "Problem pasting clipboard data to disk." & smFeed & smFeed
                    sMessage = sMessage & "File: " & smUSCcopyfile & smFeed & smFeed & serr & smFeed
                    ModForm.qsubFileError(sMessage)
                End Try
                qsubDoing(False, "")
            Else
                ' On failure the pasted list is emptied and the message is appended to sRTB2 with
                ' a request to copy again, so no old rows survive a failed paste.
                alPastedArray = New ArrayList
                serror = serror & smFeed & "Please copy data and paste again." & smFeed
                sRTB2 = sRTB2 & serror
                qsubDoing(False, "")
                Refresh()
            End If
        Next
        ' Hides the busy panel if it is still showing, so the form is not left in a busy state on
        ' any path.
        If ModForm.qPanelDoing.Visible Then qsubDoing(False, "")
        pfunPasteData = bokay
    End Function

    ''' <summary>
    ''' Stores the copy-row text and three radio-button choices as "T"/"F" strings in samRecord
    ''' slots 2–5. It then packs the record with modPack and saves it as the single entry of the
    ''' presets file.
    ''' </summary>
    Private Sub psubSaveInputData()
        samRecord(2) = TboxCopyRow.Text
        If RB1.Checked Then
            samRecord(3) = "T"
        Else
            samRecord(3) = "F"
        End If
        If RB8.Checked Then
            samRecord(4) = "T"
        Else
            samRecord(4) = "F"
        End If
        ' The flag is inverted: a checked RBPremiumIsPlus stores "F" and an unchecked one stores
        ' "T".
        If RBPremiumIsPlus.Checked Then
            samRecord(5) = "F"
        Else
            samRecord(5) = "T"
        End If
        Dim alSampleArray As New ArrayList
        alSampleArray.Add(modPack())
        modDatasubSaveAnyFileNew(smVALRERELPresets, "Input Data", alSampleArray, True)
    End Sub

    ''' <summary>
    ''' Builds the F1 help text from inline format codes (cm*) and smFeed line breaks. Sections
    ''' appear or drop out depending on demo mode (bShortFile), whether file import is allowed, the
    ''' VALREREL53 and cost-basis flags, smUSCchoice and the visibility of TboxCopyRow and LabelF5.
    ''' Button captions are read from the labels, so renamed labels change the help text too.
    ''' </summary>
    Private Function pfunRTB1Text() As String
        Dim serror As String = cmBold & cmGreen & modfunUSCname(smUSCchoice) & smFeed
        If bmCostBasisAccounting Then
            serror = serror & cmBold & cmGreen & "Cash Basis reporting" & smFeed
        End If
        serror = serror & cmItalic & cmFont08 & "(click F1 to enlarge this area)" & smFeed
        serror = serror & smFeed
        If bShortFile Then
            serror = serror & cmBold & cmGreen & "Running the demo ...." & smFeed
            serror = serror & "     1) Press ""F7"" or click the ""Open Excel F7"" icon along top row." & smFeed
            ' With import allowed, the demo steps describe Import/Open. Otherwise they list the
            ' manual open, copy and paste steps.
            If bmOkayToOpenAndImportAFile Then
                serror = serror & "      You can Import a file or Open a file." & smFeed
                serror = serror & "           Open:  If you Open the file, you can view the worksheet, highlight all records, copy records and paste to this software screen." & smFeed
            Else
                serror = serror & "     2) Open worksheet file." & smFeed
                serror = serror & "     3) Copy the entire worksheet." & smFeed
                serror = serror & "     4) On this screen, press ""F6"" or click the ""Paste F6"" icon." & smFeed
            End If
            serror = serror & "      Note:" & smFeed
            ' The record limit in the text comes from ibShortCount, and the par range matches the
            ' 76,000–84,000 check in pfuntesttextboxes.
            serror = serror & "      The demo is a live version of the software restricted to an import maximum of " & ibShortCount & " records." & smFeed
            serror = serror & "      Additional bonds may be added to a worksheet." & smFeed
            serror = serror & "      Par must range between $76,000 and $84,000." & smFeed
            If bmAllocate Then serror = serror & "     To Allocate, place an Allocation Method anywhere in a general ledger account number Column." & smFeed
            serror = serror & smFeed
        End If
        serror = serror & cmBold & "Calculate month" & smFeed
        serror = serror & "Set to the month for which Premium and Discount recognition and balances should be calculated." & smFeed
        serror = serror & "     The dd portion of the selected month is ignored." & smFeed
        serror = serror & "     After importing, the date can be changed and records will be recalculated for the newly selected month as well as multiple months including quarters and an entire year." & smFeed
        serror = serror & smFeed
        serror = serror & cmBold & Trim(LabelF7.Text) & smFeed
        serror = serror & "Click to browse for a file and open Excel or other file types." & smFeed
        If bmOkayToOpenAndImportAFile Then
            serror = serror & "     Once opened, highlight and copy data, then paste to this screen." & smFeed
            serror = serror & "Import:" & smFeed
            serror = serror & "     You can also Import a file directly without using copy/paste." & smFeed
            serror = serror & "     If an Excel file contains multiple worksheets, you will be asked which worksheet to import." & smFeed
            serror = serror & "     Non Excel files (tab delimited), can also be imported.  Select a file name with an extension that doesn't begin with ""xl"", such as "".txt"" indicating a text file." & smFeed
        End If
        serror = serror & smFeed
        serror = serror & cmBold & Trim(LabelF6.Text) & smFeed
        serror = serror & "Importing records using copy/paste." & smFeed
        serror = serror & "     If you have highlighted and copied worksheet records, press ""F6"" or click """ & Trim(LabelF6.Text) & """ to paste them to the software import screen and populate the listing." & smFeed
        serror = serror & smFeed
        serror = serror & cmBold & "About worksheet records ...." & smFeed
        serror = serror & "     Dollar amount and date value cell formats need to match Regional Settings for Number and Short Date, respectively." & smFeed
        serror = serror & "     The system will provide a data row number for any cell value errors.  A blank row or one with insufficient column data will be excluded." & smFeed
        serror = serror & "     Totals for successfully pasted count and par will be provided." & smFeed
        serror = serror & "     $Weighted rates will be provided (matured records are excluded from the $Weighted rate calculation)." & smFeed
        serror = serror & smFeed
        serror = serror & cmBold & "After importing records, results can be:" & smFeed
        serror = serror & "     Viewed" & smFeed
        serror = serror & "     Sent to a printer" & smFeed
        serror = serror & "     Copied to Excel" & smFeed
        serror = serror & "     Recalculated by changing the date" & smFeed
        serror = serror & "     Viewed for all months for a record by" & smFeed
        serror = serror & "         double clicking its row" & smFeed
        If Not bmVALREREL53IsActive Then
            serror = serror & "     Reported on Trial Balance and Journal Voucher." & smFeed
        End If
        serror = serror & smFeed
        ' Only choices "2" and "10" get the extra tips section from modfunUSCdocLIP.
        Select Case smUSCchoice
            Case "2", "10"
                serror = serror & cmBold & "Tips" & smFeed
                serror = serror & modfunUSCdocLIP()
                serror = serror & smFeed
        End Select
        If LabelF5.Visible Then
            serror = serror & cmBold & "Data values" & smFeed
            serror = serror & "For more documentation regarding column data values, open the Calculator screen or click " & Trim(LabelF5.Text) & "." & smFeed
            serror = serror & smFeed
            serror = serror & cmBold & Trim(LabelF5.Text) & smFeed
            serror = serror & "Click to view a sample file layout." & smFeed
        End If
        If Not bmVALREREL53IsActive Then
            serror = serror & cmBold & Trim(LabelF8.Text) & " " & cmSplit & cmItalic & cmFont08 & "(appears after importing)" & smFeed
            serror = serror & "Click to view Trial Balance, Journal Voucher and create a general ledger upload posting file." & smFeed
            serror = serror & "     If you have the Allocation option, this will also produce a report showing how Amounts for general ledger numbers containing an Allocation Method will be distributed to cost and revenue centers (see next item for how to allocate)." & smFeed
            serror = serror & smFeed
        End If
        serror = serror & cmBold & Trim(LabelF11.Text) & " " & cmSplit & cmItalic & cmFont08 & "(appears after importing)" & smFeed
        serror = serror & "Click to view data in various Graph formats." & smFeed
        serror = serror & smFeed
        serror = serror & cmBold & Trim(LabelF3.Text) & " " & cmSplit & cmItalic & cmFont08 & "(appears after importing)" & smFeed
        serror = serror & "After importing, records will be calculated and the schedule, which will be displayed below, can be copied and pasted elsewhere." & smFeed
        serror = serror & smFeed
        serror = serror & cmBold & "Months to Calculate " & cmSplit & cmItalic & cmFont08 & "(appears after importing)" & smFeed
        If Not bmCostBasisAccounting Then
            serror = serror & "Normally a value of ""1""." & smFeed
        Else
            serror = serror & cmItalic & cmFont08 & "     (Bear in mind NetCashBasis is valid only if the worksheet YYYY period coincides with your selection)" & smFeed
        End If
        serror = serror & "Change value to view premium and discount recognition for multiple months, as well as Balances as of the end of the period." & smFeed
        serror = serror & "     Number of months will include the calendar date month." & smFeed
        serror = serror & "     Combine any calendar date and up to 12 months.  Examples:" & smFeed
        serror = serror & "         Entire year:  Set the calendar date to January and number of months to 12." & smFeed
        serror = serror & "         Third quarter:  Set the calendar date to July and number of months to 3." & smFeed
        serror = serror & smFeed
        serror = serror & cmBold & "Quick Dates " & cmSplit & cmItalic & cmFont08 & "(appears after importing)" & smFeed
        serror = serror & "Records can be calculated for current year and prior year Quarterly and Yearly periods." & smFeed
        serror = serror & "     Click the dropdown box to select a period." & smFeed
        serror = serror & "The system performs two calculations:" & smFeed
        serror = serror & "     First, recognition and deferral balances are calculated for the beginning month." & smFeed
        serror = serror & "     Then recognition as of the end of the period is calculated in order to obtain the difference between the two deferral balances (i.e., recognition for the period)." & smFeed
        serror = serror & "Select ""Quick Dates"" or ""Current month"" to reset calculations to current month and year." & smFeed
        serror = serror & smFeed
        ' The copy-from-row help is added only while its text box is visible.
        If TboxCopyRow.Visible Then serror = serror & modfunVALRERELCopyFromRowText()
        serror = serror & pfunModDocFASBIncludeFutureBegin()
        serror = serror & cmBold & "Recognition totals are Net" & smFeed
        serror = serror & "Both premium and discount recognition are normally positive values." & smFeed
        serror = serror & "When using Group totals in a worksheet and a Group consists of both premium and discount instruments, it can be helpful if the Group recognition column for a period represents a ""Net"" figure of Discounts minus Premiums so as to determine net income and expense.  Setting this option to True will accomplish this." & smFeed
        serror = serror & "Note:  If True, Portfolio recognition total will also be a Net value (even when Group totals do not exist)." & smFeed
        serror = serror & smFeed
        ' Income and expense button help is added only for choices "13", "44" and "49", and not
        ' while VALREREL53 is active.
        Select Case smUSCchoice
            Case "13", "44", "49"
                If Not bmVALREREL53IsActive Then
                    serror = serror & cmBold & Trim(GroupBox2.Text) & " - Income, Expense buttons" & smFeed
                    serror = serror & ModDocVALREREL.pfunModDocFASBDiscount()
                End If
            Case Else
        End Select
        If Not bmVALREREL53IsActive Then
            serror = serror & Trim(LabelF9.Text) & smFeed
            serror = serror & "Visible only if you have the Allocation option." & smFeed
            serror = serror & "     Click to add, edit and delete Allocation Methods." & smFeed
            serror = serror & "To allocate:" & smFeed
            serror = serror & "     Replace the cost or revenue center portion of the general ledger account number in either Excel column with an Allocation Method for each row/record." & smFeed
            serror = serror & "     Example:" & smFeed
            serror = serror & "     Income account = 3000-100" & smFeed
            serror = serror & "          Revenue center = ""100""" & smFeed
            serror = serror & "     To allocate using Method ""SQ""," & smFeed
            serror = serror & "        Income account = 3000-SQ" & smFeed
            serror = serror & smFeed
        End If
        ' The red recognition-column explanation is left out under cost-basis accounting.
        If Not bmCostBasisAccounting Then
            serror = serror & cmBold & cmRed & "Monthly recognition column   - Red" & smFeed
            serror = serror & "     Example:  A bond has a Price of 101, a Premium.  And a Call Price of 104." & smFeed
            serror = serror & "     The Cost basis, instead of decreasing as it normally would for a Premium, will be increasing so as to reach the Call Price." & smFeed
            serror = serror & "     The amount being amortized in this example represents the difference between Call Price and Premium." & smFeed
            serror = serror & "            For an investor, if premium amortization is negative (red), income is being earned due to Call Price amortization/recognition being greater than Premium expense." & smFeed
            serror = serror & smFeed
        End If

        ' The trailing blank line keeps the last section separated from whatever the help display
        ' shows after it.
        serror = serror & smFeed
        pfunRTB1Text = serror
    End Function
    ''' <summary>
    ''' Clears RTB2 as a side effect and returns only the "Import results:" header.
    ''' </summary>
    Private Function pfunRTB2Text() As String
        RTB2.Clear()
        pfunRTB2Text = "Import results:" & smFeed
    End Function
    ''' <summary>
    ''' Start-up text for RTB2. The extra "Open Excel" prompt is added only when qfunTrialDemo
    ''' returns True.
    ''' </summary>
    Private Function pfunRTB2TextOnOpening() As String
        Dim serror As String = "Import results will be displayed here." & smFeed
        serror = serror & qfunUSCRTB2StartUpText()
        serror = serror & smFeed
        If qfunTrialDemo() Then
            serror = serror & smFeed
            serror = serror & "Please click the ""Open Excel"" icon, above, to get started" & smFeed
        End If
        pfunRTB2TextOnOpening = serror
    End Function

    ''' <summary>
    ''' Runs the full text-box check first. The rate, payment frequency, override and date pickers
    ''' are set only when that check returned no error, and the same error string is passed back
    ''' unchanged.
    ''' </summary>
    Private Function pfunMoveTextToVariables() As String
        Dim serror As String = ""
        serror = pfuntesttextboxes()
        If serror = "" Then
            bFASBZERORATEOKAY = False
            Try
                ' The text is converted implicitly. If it does not convert, the note rate is used,
                ' which at this point holds the rate pfuntesttextboxes just parsed without error.
                dEIR = TboxEIRC.Text
            Catch
                dEIR = dnoterate
            End Try
            ' Days in year is stored in slot 21 as a whole-number string.
            samRecord(21) = Format(ddaysinyear, "##0")
            ' Defaults to 2 payments a year, then RB3 gives 4, RB4 gives 2 and RB5 gives 1. The
            ' checks run in this order, so a later checked button overrides an earlier one. The
            ' result goes into slot 20.
            dpaymentsperyear = 2
            If RB3.Checked Then
                dpaymentsperyear = 4
            End If
            If RB4.Checked Then
                dpaymentsperyear = 2
            End If
            If RB5.Checked Then
                dpaymentsperyear = 1
            End If
            samRecord(20) = dpaymentsperyear
            ' A blank or unconvertible override becomes 0. A negative one is made positive and
            ' written back with five decimals, for example "-4.5" becomes "4.50000".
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
            ' Conversion failures for the date pickers are ignored, so a picker keeps its previous
            ' value when the text is not a date.
            Try
                DP1.Value = TboxTerm.Text
            Catch
            End Try
            Try
                DP2.Value = TboxIncome.Text
            Catch
            End Try
        End If
        pfunMoveTextToVariables = serror
    End Function
    ''' <summary>
    ''' Parses par, rate, begin and maturity dates and column F into shared fields and formatted
    ''' samRecord slots. It collects every problem into one message instead of stopping at the
    ''' first, and returns an empty string only when all inputs are valid. The override is reset to
    ''' 0 here so a stale value never carries over.
    ''' </summary>
    Private Function pfuntesttextboxes() As String
        Dim serror As String = ""
        Dim ilen As Integer
        dEIRoverride = 0
        Try
            dprincipal = TboxPrincipal.Text
            ' A negative par is made positive and the box text is rewritten through the invoke
            ' helper, for example -80000 is shown as "80,000.00".
            If dprincipal < 0 Then
                dprincipal *= -1
                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPrincipal, Format(dprincipal, "#,##0.00"))
            End If
            samRecord(2) = Format(dprincipal, "#,##0.00")
            'Short file
            If bShortFile Then
                If dprincipal < 76000 Then
                    If ibShortCountOkayToImport >= 0 Then
                        serror = serror & " For demo only, Par can not be less than 76,000.00 or greater than 84,000.00" & smFeed
                    Else
                        ibShortCountOkayToImport += 1
                    End If
                End If
                If dprincipal > 84000 Then
                    If ibShortCountOkayToImport >= 0 Then
                        serror = serror & " For demo only, Par can not be less than 76,000.00 or greater than 84,000.00" & smFeed
                    Else
                        ibShortCountOkayToImport += 1
                    End If
                End If
            End If
        Catch
            dprincipal = 0
            serror = serror & "Invalid Par: " & TboxPrincipal.Text & smFeed
        End Try
        Try
            ' The rate is stored in slot 1 and copied to slot 40. A negative rate is made positive
            ' and shown with five decimals.
            dnoterate = TboxRate.Text
            If dnoterate < 0 Then
                dnoterate *= -1
                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxRate, Format(dnoterate, "#0.00000"))
            End If
            samRecord(1) = Format(dnoterate, "#0.00000")
            samRecord(40) = samRecord(1)
        Catch
            dnoterate = 0
            serror = serror & "Invalid Rate: " & TboxRate.Text & smFeed
        End Try
        ' ModDataTestImportDate reports failure through the shared imError code. It is copied,
        ' reset to 0 so the next date check starts clean, and then turned into text by
        ' modErrorMessage.
        samRecord(3) = ModDataTestImportDate(TboxTerm.Text)
        ilen = imError
        If imError <> 0 Then
            imError = 0
            serror = serror & "Invalid Begin date: " & TboxTerm.Text & smFeed & "   " & modErrorMessage(ilen) & smFeed
        End If
        samRecord(22) = ModDataTestImportDate(TboxIncome.Text)
        ilen = imError
        If imError <> 0 Then
            imError = 0
            serror = serror & "Invalid Maturity date: " & TboxIncome.Text & smFeed & "   " & modErrorMessage(ilen) & smFeed
        End If
        ' Dates are compared only if nothing failed so far, through modDateYYYY. On success the
        ' term comes from modCalcTime plus 1.
        If serror = "" Then
            If modDateYYYY(samRecord(3)) > modDateYYYY(samRecord(22)) Then
                serror = serror & "Maturity date must be greater than Begin date." & smFeed
                serror = serror & "   " & TboxTerm.Text & " TO " & TboxIncome.Text & smFeed
            Else
                dterm = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(22), True), 1)
                dterm += 1
            End If
        End If
        Try
            dpayment = TboxPayment.Text
            ' A negative column F value is made positive unless column F holds issue costs.
            If dpayment < 0 AndAlso bColumnFisIssueCosts = False Then
                dpayment *= -1
                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Format(dpayment, "##.00000"))
            End If
            ' Price work is done only when par and the dates passed, because it divides by par.
            If serror = "" Then
                ' When column F is a cost, issue cost is subtracted from par and acquisition cost
                ' is added, then the price percent is cost/par×100. For example, par 100,000 with
                ' issue cost 1,500 gives 98,500 and "98.50000".
                If bColumnFisIssueCosts Or bColumnFisAcquisitionCosts Then
                    If bColumnFisIssueCosts Then
                        dpayment = dprincipal - dpayment
                    End If
                    If bColumnFisAcquisitionCosts Then
                        dpayment = dprincipal + dpayment
                    End If
                    samRecord(28) = Format(dpayment / dprincipal * 100, "#0.00000")
                Else
                    ' A value under 200 is read as a percent of par. For example, 101 with par
                    ' 80,000 stores "101.00000" and sets dpayment to 80,800. Zero is rejected.
                    If dpayment < 200 Then
                        If dpayment = 0 Then
                            serror = serror & "Column F Price can not be zero.  If no premimum or discount, set Price as Par." & smFeed
                        Else
                            samRecord(28) = Format(dpayment, "#0.00000")
                            dpayment = CDbl(dprincipal * (dpayment / 100))
                        End If
                    Else
                        ' A value of 200 or more is read as a dollar cost and turned into a
                        ' percent. A zero par is thrown on purpose so it is reported as a price
                        ' error.
                        Try
                            If dprincipal = 0 Then Throw New DivideByZeroException()
                            samRecord(28) = Format(dpayment / dprincipal * 100, "#0.00000")
                        Catch
                            serror = serror & "Invalid Column F Price " & TboxPayment.Text & smFeed
                            serror = serror & "   Can not determine a %" & smFeed
                        End Try
                    End If
                End If
                ' Slot 27 holds the cost. Slot 4 holds the discount and slot 5 the premium, both
                ' "0.00" by default. Slot 6 is set to "D" or "P" only when cost and par differ,
                ' and stays unchanged when they are equal.
                samRecord(27) = Format(dpayment, "#,##0.00")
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
            ' Any conversion failure in column F zeroes the payment and words the error to match
            ' the column's current meaning.
            dpayment = 0
            If bColumnFisIssueCosts Then
                serror = serror & "Invalid Column F Issue Cost: " & TboxPayment.Text & smFeed
            ElseIf bColumnFisAcquisitionCosts Then
                serror = serror & "Invalid Column F Acquisition Cost: " & TboxPayment.Text & smFeed
            Else
                serror = serror & "Invalid Column F Price: " & TboxPayment.Text & smFeed
            End If
        End Try
        ' Reads the discount and premium back from their formatted slots. The adjusted principal
        ' is par − discount + premium, which equals the cost, and the deferral is the absolute
        ' difference. For example, par 80,000 at cost 80,800 gives premium 800, adjusted principal
        ' 80,800 and deferral 800.
        If serror = "" Then
            samRecord(14) = "1"
            dincome = samRecord(4)
            dexpense = samRecord(5)
            dadjustedprincipal = dprincipal - dincome + dexpense
            samRecord(29) = Format(dadjustedprincipal, "#,##0.00")
            samRecord(33) = samRecord(29)
            ddeferral = dincome - dexpense
            If ddeferral < 0 Then
                ddeferral *= -1
            End If
            samRecord(8) = Format(ddeferral, "#,##0.00")
        End If
        pfuntesttextboxes = serror
    End Function
    ''' <summary>
    ''' An empty message is replaced with a generic one, so the error box never appears blank.
    ''' </summary>
    Private Sub psubdisplayerror(ByVal serror As String)
        If serror = "" Then serror = "A result could not be obtained based on the Input data."
        qfunMsgBox(serror, "Error", "O", "O", "")
    End Sub
    ''' <summary>
    ''' Escape closes the form through the same path as psubclose.
    ''' </summary>
    Private Sub psubEscape()
        psubclose()
    End Sub
    Private Sub psubclose()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Shows the help text under a wait cursor, then passes alMoveCursorArray to qsubMoveCursor
    ''' before restoring the default cursor.
    ''' </summary>
    Private Sub psubF1()
        Cursor = Cursors.WaitCursor
        ModForm.qsubQuickHelp(pfunRTB1Text)
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub
End Class
