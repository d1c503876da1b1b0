' Handles the input side of a bond premium and discount screen. It loads clipboard data into
' alPastedArray, saves the screen's preset choices, builds the help and status text for the two
' rich text boxes, and checks and converts one record's typed fields. Validation runs in a fixed
' order: pfunMoveTextToVariables first calls pfuntesttextboxes, which fills shared
' moddata.samRecord slots and form fields such as dprincipal, dnoterate and dpayment. Only when
' that call returns an empty string does it read the rate, payment frequency and override. The
' help text is one string, with moddata formatting markers set ahead of the words they style and
' smFeed ending each line.
Imports System.IO
Partial Public Class FormVALREREL74
    Inherits MasterForm

    ''' <summary>
    ''' Returns True, without touching the clipboard, when nothing was pasted or a file was already
    ''' imported. Otherwise it resets the sheet list, the second-pass flag and alPastedArray so that
    ''' no rows from an earlier paste remain. It returns False when the clipboard has no text or
    ''' cannot be read, and it adds a retry message to sRTB2.
    ''' </summary>
    Private Function pfunPasteData() As Boolean
        pfunPasteData = True
        If Not (bTheyPasted) Then Exit Function
        If bTheFileWasImported Then Exit Function
        moddata.alExcelFileNamesAndSheets = New ArrayList
        bThisIsSecondPass = False
        alPastedArray = New ArrayList

        Dim iReturn As Integer
        Dim bOkayPaste As Boolean = True
        ' The loop runs exactly once.
        For iReturn = 1 To 1
            Dim sMessage As String = ""
            Try
                ' GetDataObject can throw, for example when the clipboard is held by another
                ' process. The Catch turns that into a message and a failed paste instead of an
                ' unhandled error.
                If Not Clipboard.GetDataObject().GetDataPresent(DataFormats.Text) Then
                    sMessage = "Clipboard contains other than text data." & moddata.smFeed
                    sMessage = sMessage & "(one Clipboard serves ALL copy functions)" & moddata.smFeed
                    bOkayPaste = False
                End If
            Catch ex As Exception
                sMessage = ex.Message & moddata.smFeed
                bOkayPaste = False
            End Try

            If bOkayPaste Then
                ' The helper writes the clipboard to the paste file named by smUSCcopyfile. Its
                ' result decides between loading rows here and falling through to the retry
                ' message.
                bOkayPaste = moddata.modDatafunGetClipboardAndSaveToPasteFile(ModDocVALREREL.smUSCcopyfile)
                If bOkayPaste Then
                    ' In web mode the rows come from moddata.alPasteWeb rather than the file. That
                    ' list is replaced with a new one after copying so the same rows cannot be
                    ' appended twice by a later paste.
                    If ModCustomer.bmWeb Then
                        If moddata.alPasteWeb.Count > 0 Then
                            alPastedArray.AddRange(moddata.alPasteWeb)
                            moddata.alPasteWeb = New ArrayList
                        End If
                    Else
                        alPastedArray = moddata.modDataFunReadAnyFile(ModDocVALREREL.smUSCcopyfile, "Importing data")
                    End If
                    ' Leaving here returns the True set at the top, and skips the status-panel
                    ' reset at the end of the function.
                    Exit Function
                End If
            End If

            If bOkayPaste Then
                Dim iodata As IDataObject
                iodata = Clipboard.GetDataObject()
                Try
                    Dim sw As StreamWriter = File.CreateText(moddata.modDataFunGetUserFolder(ModDocVALREREL.smUSCcopyfile, False))
                    sw.Write(CStr(iodata.GetData(DataFormats.StringFormat)))
                    sw.Flush()
                    sw.Close()
                    alPastedArray = moddata.modDataFunReadAnyFile(ModDocVALREREL.smUSCcopyfile, "Pasted date")
                Catch e As Exception
                    bOkayPaste = False
                    Dim swhat2 As String = Err.Description & moddata.smFeed & e.ToString & moddata.smFeed
                    Dim swhat1 As String = "Problem pasting clipboard data to disk." & moddata.smFeed & moddata.smFeed
                    swhat1 = swhat1 & "File: " & ModDocVALREREL.smUSCcopyfile & moddata.smFeed & moddata.smFeed & swhat2 & moddata.smFeed
                    moddata.ModForm.qsubFileError(swhat1)
                End Try
                qsubDoing(False, "")
            Else
                ' Reached when the clipboard held no text, could not be read, or could not be
                ' saved. alPastedArray is left empty so callers see no rows.
                alPastedArray = New ArrayList
                sMessage = sMessage & moddata.smFeed & "Please copy data and paste again." & moddata.smFeed
                sRTB2 = sRTB2 & sMessage
                qsubDoing(False, "")
                Refresh()
            End If
        Next iReturn

        ' Hides the busy panel if some earlier step left it showing.
        If moddata.ModForm.qPanelDoing.Visible Then
            qsubDoing(False, "")
        End If
        Return (bOkayPaste)
    End Function
    ''' <summary>
    ''' Copies the screen's choices into samRecord slots 2 to 5 and saves the packed record as the
    ''' only entry of the presets file. Slots 3 to 5 hold "T" or "F" text flags.
    ''' </summary>
    Private Sub psubSaveInputData()
        moddata.samRecord(2) = TboxCopyRow.Text
        If RB1.Checked Then
            moddata.samRecord(3) = "T"
        Else
            moddata.samRecord(3) = "F"
        End If
        If RB8.Checked Then
            moddata.samRecord(4) = "T"
        Else
            moddata.samRecord(4) = "F"
        End If
        ' This flag is inverted: a checked RBPremiumIsPlus stores "F", and any other choice stores
        ' "T".
        If RBPremiumIsPlus.Checked Then
            moddata.samRecord(5) = "F"
        Else
            moddata.samRecord(5) = "T"
        End If
        Dim alSave As New ArrayList
        alSave.Add(moddata.modPack())
        moddata.modDatasubSaveAnyFileNew(ModDocVALREREL.smVALRERELPresets, "Input Data", alSave, True)
    End Sub
    ''' <summary>
    ''' Builds the full help text shown in the upper box, section by section. Each section is
    ''' included or left out by the demo, web, cost-basis, allocation and VALREREL53 flags and by
    ''' which labels are visible, so the help matches what the user can actually do.
    ''' </summary>
    Private Function pfunRTB1Text() As String
        pfunRTB1Text = ""
        ' The heading names the current choice through modfunUSCname, and a second green line
        ' marks cash basis mode.
        pfunRTB1Text = pfunRTB1Text & moddata.cmBold & moddata.cmGreen & ModDocVALREREL.modfunUSCname(ModDocVALREREL.smUSCchoice) & moddata.smFeed
        If moddata.bmCostBasisAccounting Then
            pfunRTB1Text = pfunRTB1Text & moddata.cmBold & moddata.cmGreen & "Cash Basis reporting" & moddata.smFeed
        End If
        pfunRTB1Text = pfunRTB1Text & moddata.cmItalic & moddata.cmFont08 & "(click F1 to enlarge this area)" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & moddata.smFeed

        ' The demo section appears only for short-file (demo) customers. The desktop version
        ' explains the Open/Import or copy steps, and the web version only asks the user to copy
        ' and paste.
        If ModCustomer.bShortFile Then
            If Not ModCustomer.bmWeb Then
                pfunRTB1Text = pfunRTB1Text & moddata.cmBold & moddata.cmGreen & "Running the demo ...." & moddata.smFeed
                pfunRTB1Text = pfunRTB1Text & "     1) Press ""F7"" or click the ""Open Excel F7"" icon along top row." & moddata.smFeed
                If moddata.bmOkayToOpenAndImportAFile Then
                    pfunRTB1Text = pfunRTB1Text & "      You can Import a file or Open a file." & moddata.smFeed
                    pfunRTB1Text = pfunRTB1Text & _
                        "           Open:  If you Open the file, you can view the worksheet, highlight all records, copy records and paste to this software screen." & moddata.smFeed
                Else
                    pfunRTB1Text = pfunRTB1Text & "     2) Open worksheet file." & moddata.smFeed
                    pfunRTB1Text = pfunRTB1Text & "     3) Copy the entire worksheet." & moddata.smFeed
                    pfunRTB1Text = pfunRTB1Text & "     4) On this screen, press ""F6"" or click the ""Paste F6"" icon." & moddata.smFeed
                End If
            Else
                pfunRTB1Text = pfunRTB1Text & "Please copy worksheet bonds." & moddata.smFeed
                pfunRTB1Text = pfunRTB1Text & "Then, on this screen, press ""F6"" or click the ""Paste F6"" icon." & moddata.smFeed
            End If
            pfunRTB1Text = pfunRTB1Text & "      Note:" & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "      The demo is a live version of the software restricted to an import maximum of " & _
                    moddata.ibShortCount & " bonds." & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "      Additional bonds may be added to a worksheet." & moddata.smFeed
            ' These limits match the 76,000 to 84,000 par check that pfuntesttextboxes applies in
            ' demo mode.
            pfunRTB1Text = pfunRTB1Text & "      Par must range between $76,000 and $84,000." & moddata.smFeed
            If moddata.bmAllocate Then
                pfunRTB1Text = pfunRTB1Text & _
                    "     To Allocate, place an Allocation Method anywhere in a general ledger account number Column." & moddata.smFeed
            End If
            pfunRTB1Text = pfunRTB1Text & moddata.smFeed
        End If

        pfunRTB1Text = pfunRTB1Text & moddata.cmBold & "Calculate month" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "Set to the month for which Premium and Discount recognition and balances should be calculated." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     The dd portion of the selected month is ignored." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & _
                "     After importing, the date can be changed and records will be recalculated for the newly selected month as well as multiple months including quarters and an entire year." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & moddata.smFeed

        ' Web users get no file-open or import help, because that button section is omitted for
        ' them.
        If Not ModCustomer.bmWeb Then
            ' Button captions are taken from the labels themselves and trimmed, so the help uses
            ' the same words as the screen.
            pfunRTB1Text = pfunRTB1Text & moddata.cmBold & Trim(LabelF7.Text) & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "Click to browse for a file and open Excel or other file types." & moddata.smFeed
            If moddata.bmOkayToOpenAndImportAFile Then
                pfunRTB1Text = pfunRTB1Text & "     Once opened, highlight and copy data, then paste to this screen." & moddata.smFeed
                pfunRTB1Text = pfunRTB1Text & "Import:" & moddata.smFeed
                pfunRTB1Text = pfunRTB1Text & "     You can also Import a file directly without using copy/paste." & moddata.smFeed
                pfunRTB1Text = pfunRTB1Text & "     If an Excel file contains multiple worksheets, you will be asked which worksheet to import." & moddata.smFeed
                pfunRTB1Text = pfunRTB1Text & _
                    "     Non Excel files (tab delimited), can also be imported.  Select a file name with an extension that doesn't begin with ""xl"", such as "".txt"" indicating a text file." & moddata.smFeed
            End If
            pfunRTB1Text = pfunRTB1Text & moddata.smFeed
        End If
        pfunRTB1Text = pfunRTB1Text & moddata.cmBold & Trim(LabelF6.Text) & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "Importing records using copy/paste." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     If you have highlighted and copied worksheet records, press ""F6"" or click """ & Trim(LabelF6.Text) & _
                """ to paste them to the software import screen and populate the listing." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & moddata.smFeed

        pfunRTB1Text = pfunRTB1Text & moddata.cmBold & "About worksheet records ...." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Dollar amount and date value cell formats need to match Regional Settings for Number and Short Date, respectively." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & _
                "     The system will provide a data row number for any cell value errors.  A blank row or one with insufficient column data will be excluded." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Totals for successfully pasted count and par will be provided." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     $Weighted rates will be provided (matured records are excluded from the $Weighted rate calculation)." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & moddata.cmBold & "After importing records, results can be:" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Viewed" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Sent to a printer" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Copied to Excel" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Recalculated by changing the date" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Viewed for all months for a record by" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "         double clicking its row" & moddata.smFeed
        ' The Trial Balance and Journal Voucher line, and the later F8 and F9 allocation sections,
        ' are left out while VALREREL53 is active.
        If Not ModDocVALREREL.bmVALREREL53IsActive Then
            pfunRTB1Text = pfunRTB1Text & "     Reported on Trial Balance and Journal Voucher." & moddata.smFeed
        End If
        pfunRTB1Text = pfunRTB1Text & moddata.smFeed

        ' The data-values and sample-layout help is shown only when the F5 label is visible.
        If LabelF5.Visible Then
            pfunRTB1Text = pfunRTB1Text & moddata.cmBold & "Data values" & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "For more documentation regarding column data values, open the Calculator screen or click " & Trim(LabelF5.Text) & "." & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & moddata.cmBold & Trim(LabelF5.Text) & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "Click to view a sample file layout." & moddata.smFeed
        End If

        ' cmSplit separates the bold caption from the small italic note that follows it on the
        ' same line.
        pfunRTB1Text = pfunRTB1Text & moddata.cmBold & Trim(LabelF3.Text) & " " & moddata.cmSplit & moddata.cmItalic & moddata.cmFont08 & "(appears after importing)" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "After importing, records will be calculated and the schedule, which will be displayed below, can be copied and pasted elsewhere." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & moddata.smFeed

        pfunRTB1Text = pfunRTB1Text & moddata.cmBold & "Months to Calculate " & moddata.cmSplit & moddata.cmItalic & moddata.cmFont08 & "(appears after importing)" & moddata.smFeed
        ' Cash basis mode swaps the usual "value of 1" hint for a warning that NetCashBasis is
        ' valid only when the worksheet year matches the selection.
        If Not moddata.bmCostBasisAccounting Then
            pfunRTB1Text = pfunRTB1Text & "Normally a value of ""1""." & moddata.smFeed
        Else
            pfunRTB1Text = pfunRTB1Text & moddata.cmItalic & moddata.cmFont08 & "     (Bear in mind NetCashBasis is valid only if the worksheet YYYY period coincides with your selection)" & moddata.smFeed
        End If
        pfunRTB1Text = pfunRTB1Text & "Change value to view premium and discount recognition for multiple months, as well as Balances as of the end of the period." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Number of months will include the calendar date month." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Combine any calendar date and up to 12 months.  Examples:" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "         Entire year:  Set the calendar date to January and number of months to 12." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "         Third quarter:  Set the calendar date to July and number of months to 3." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & moddata.smFeed

        pfunRTB1Text = pfunRTB1Text & moddata.cmBold & "Quick Dates " & moddata.cmSplit & moddata.cmItalic & moddata.cmFont08 & "(appears after importing)" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "Records can be calculated for current year and prior year Quarterly and Yearly periods." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Click the dropdown box to select a period." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "The system performs two calculations:" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     First, recognition and deferral balances are calculated for the beginning month." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Then recognition as of the end of the period is calculated in order to obtain the difference between the two deferral balances (i.e., recognition for the period)." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "Select ""Quick Dates"" or ""Current month"" to reset calculations to current month and year." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & moddata.smFeed

        ' The copy-from-row help is inserted only when the copy-row box is visible. Its text comes
        ' from the document module.
        If TboxCopyRow.Visible Then
            pfunRTB1Text = pfunRTB1Text & ModDocVALREREL.modfunVALRERELCopyFromRowText()
        End If
        If Not ModDocVALREREL.bmVALREREL53IsActive Then
            pfunRTB1Text = pfunRTB1Text & moddata.cmBold & Trim(LabelF8.Text) & " " & moddata.cmSplit & moddata.cmItalic & moddata.cmFont08 & "(appears after importing)" & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "Click to view Trial Balance, Journal Voucher and create a general ledger upload posting file." & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "     If you have the Allocation option, this will also produce a report showing how Amounts for general ledger numbers containing an Allocation Method will be distributed to cost and revenue centers (see next item for how to allocate)." & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & moddata.smFeed
        End If

        pfunRTB1Text = pfunRTB1Text & moddata.cmBold & _
            Trim(LabelF11.Text) & " " & moddata.cmSplit & moddata.cmItalic & moddata.cmFont08 & "(appears after importing)" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "Click to view data in various Graph formats." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & moddata.smFeed

        pfunRTB1Text = pfunRTB1Text & moddata.cmBold & "EIR  Effective Interest Rate" & moddata.smFeed
        ' The EIR explanation and the future-begin text come from ModDocVALREREL, not from this
        ' form.
        pfunRTB1Text = pfunRTB1Text & ModDocVALREREL.PfunModVALRERELDocF("F02")
        pfunRTB1Text = pfunRTB1Text & moddata.smFeed
        Dim bTemp As Boolean = ModFASBClients.bmCostBasisRateChangeOkay
        pfunRTB1Text = pfunRTB1Text & ModDocVALREREL.pfunModDocFASBIncludeFutureBegin()

        pfunRTB1Text = pfunRTB1Text & moddata.cmBold & "Display Premium as negative" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "Both premium and discount recognition are normally positive values." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & _
                "     For bond purchasers, it can be helpful to see Premium recognition as a negative in order to more easily distinguish between Premiums and Discounts." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "Note:  Recap and total rows always show Recognition column amount as Discount minus Premium." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & moddata.smFeed

        ' The Income and Expense help is given only for choices "13" and "44", and not while VALREREL53
        ' is active.
        Select Case ModDocVALREREL.smUSCchoice
            Case "13", "44"
                If Not ModDocVALREREL.bmVALREREL53IsActive Then
                    pfunRTB1Text = pfunRTB1Text & moddata.cmBold & Trim(GroupBox2.Text) & " - Income, Expense buttons" & moddata.smFeed
                    pfunRTB1Text = pfunRTB1Text & ModDocVALREREL.pfunModDocFASBDiscount()
                End If
        End Select
        pfunRTB1Text = pfunRTB1Text & moddata.smFeed

        If Not ModDocVALREREL.bmVALREREL53IsActive Then
            pfunRTB1Text = pfunRTB1Text & moddata.cmBold & Trim(LabelF9.Text) & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "Visible only if you have the Allocation option." & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "     Click to add, edit and delete Allocation Methods." & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "To allocate:" & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "     Replace the cost or revenue center portion of the general ledger account number in either Excel column with an Allocation Method for each row/record." & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "     Example:" & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "     Income account = 3000-100" & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "          Revenue center = ""100""" & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "     To allocate using Method ""SQ""," & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "        Income account = 3000-SQ" & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & moddata.smFeed
        End If

        ' The red monthly-recognition explanation is not given in cost basis mode.
        If Not moddata.bmCostBasisAccounting Then
            pfunRTB1Text = pfunRTB1Text & moddata.cmBold & moddata.cmRed & "Monthly recognition column   - Red" & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "     Example:  A bond has a Price of 101, a Premium.  And a Call Price of 104." & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & _
                    "     The Cost basis, instead of decreasing as it normally would for a Premium, will be increasing so as to reach the Call Price." & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & _
                    "     The amount being amortized in this example represents the difference between Call Price and Premium." & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & _
                    "            For an investor, if premium amortization is negative (red), income is being earned due to Call Price amortization/recognition being greater than Premium expense." & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & moddata.smFeed
        End If
    End Function
    ''' <summary>
    ''' Clears RTB2 itself and returns only the header line, so the caller must write the returned
    ''' text back into the box.
    ''' </summary>
    Private Function pfunRTB2Text() As String
        RTB2.Clear()
        Return ("Import results:" & moddata.smFeed)
    End Function
    ''' <summary>
    ''' The web version replaces the "Import results" wording with "Paste results". The extra "Open
    ''' Excel" prompt appears only for a trial demo that is not web.
    ''' </summary>
    Private Function pfunRTB2TextOnOpening() As String
        Dim s As String = "Import results will be displayed here." & moddata.smFeed
        If ModCustomer.bmWeb Then
            s = "Paste results will be displayed here."
            s = s & moddata.smFeed
        End If

        s = s & qfunUSCRTB2StartUpText()
        s = s & moddata.smFeed
        If qfunTrialDemo() And Not ModCustomer.bmWeb Then
            s = s & moddata.smFeed
            s = s & "Please click the ""Open Excel"" icon, above, to get started" & moddata.smFeed
        End If

        Return (s)
    End Function
    ''' <summary>
    ''' Returns the validation messages from pfuntesttextboxes. When any message is returned,
    ''' nothing below runs, so EIR, frequency, override and the date pickers keep their earlier
    ''' values. An empty string means the input is valid and has been moved.
    ''' </summary>
    Private Function pfunMoveTextToVariables() As String
        pfunMoveTextToVariables = ""
        pfunMoveTextToVariables = pfuntesttextboxes()
        If pfunMoveTextToVariables <> "" Then Exit Function
        ModFASB.bFASBZERORATEOKAY = False
        Try
            ' If the EIR box will not parse, the note rate just validated by pfuntesttextboxes is
            ' used instead.
            dEIR = CDbl(TboxEIRC.Text)
        Catch
            dEIR = dnoterate
        End Try

        moddata.samRecord(21) = Format(ddaysinyear, "##0")

        ' The default is 2 payments a year. RB3 sets 4, RB4 sets 2 and RB5 sets 1, and the last
        ' checked button tested wins. The count is stored as text in samRecord(20).
        dpaymentsperyear = 2
        Dim bTempMonthly, bTempQuarterly As Boolean
        bTempMonthly = RB1.Checked
        bTempQuarterly = RB2.Checked
        If RB3.Checked Then
            dpaymentsperyear = 4
        End If
        If RB4.Checked Then
            dpaymentsperyear = 2
        End If
        If RB5.Checked Then
            dpaymentsperyear = 1
        End If
        moddata.samRecord(20) = CStr(dpaymentsperyear)

        ' A blank or unparseable override becomes 0. A negative override is made positive and
        ' written back with five decimals, so "-4.25" becomes 4.25 and the box shows "4.25000".
        If Trim(TBoxOverride.Text) <> "" Then
            Try
                dEIRoverride = CDbl(TBoxOverride.Text)
            Catch
                dEIRoverride = 0
            End Try
            If dEIRoverride < 0 Then
                dEIRoverride = dEIRoverride * -1
                TBoxOverride.Text = Format(dEIRoverride, "#0.00000")
            End If
        Else
            dEIRoverride = 0
        End If

        ' Date pickers are updated only when the text converts to a date. A failed conversion
        ' leaves the picker unchanged without raising an error.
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
    ''' Checks each typed field, collects one message per problem and returns them joined. An empty
    ''' result means every field passed. Along the way it fills samRecord slots: 1 and 40 rate, 2
    ''' par, 3 begin, 22 maturity, 4 discount, 5 premium, 6 D/P, 8 deferral, 27 price amount, 28
    ''' price percent, and 29 and 33 adjusted par.
    ''' </summary>
    Private Function pfuntesttextboxes() As String
        pfuntesttextboxes = ""
        Dim ierrorF2 As Integer

        ' The override is reset before validation, so a failed check never leaves an old override
        ' in force.
        dEIRoverride = 0
        Try
            dprincipal = CDbl(TboxPrincipal.Text)
            ' Negative par is accepted as positive, and the box is rewritten through
            ' ModInvokeDelegates to show the corrected amount.
            If dprincipal < 0 Then
                dprincipal = dprincipal * -1
                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPrincipal, Format(dprincipal, "#,##0.00"))
            End If
            moddata.samRecord(2) = Format(dprincipal, "#,##0.00")
            ' In demo mode, par outside 76,000 to 84,000 is an error only while
            ' ibShortCountOkayToImport is zero or more. A negative counter lets that many
            ' out-of-range records through, counting up once per record. For example, -2 passes
            ' two such records and rejects the third.
            If ModCustomer.bShortFile Then
                If dprincipal < 76000 Then
                    If ibShortCountOkayToImport >= 0 Then
                        pfuntesttextboxes = pfuntesttextboxes & " For demo only, Par can not be less than 76,000.00 or greater than 84,000.00" & moddata.smFeed
                    Else
                        ibShortCountOkayToImport += 1
                    End If
                End If
                If dprincipal > 84000 Then
                    If ibShortCountOkayToImport >= 0 Then
                        pfuntesttextboxes = pfuntesttextboxes & " For demo only, Par can not be less than 76,000.00 or greater than 84,000.00" & moddata.smFeed
                    Else
                        ibShortCountOkayToImport += 1
                    End If
                End If
            End If
        Catch
            dprincipal = 0
            pfuntesttextboxes = pfuntesttextboxes & "Invalid Par: " & TboxPrincipal.Text & moddata.smFeed
        End Try

        Try
            dnoterate = CDbl(TboxRate.Text)
            If dnoterate < 0 Then
                dnoterate = dnoterate * -1
                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxRate, Format(dnoterate, "#0.00000"))
            End If
            moddata.samRecord(1) = Format(dnoterate, "#0.00000")
            moddata.samRecord(40) = moddata.samRecord(1)
        Catch
            dnoterate = 0
            pfuntesttextboxes = pfuntesttextboxes & "Invalid Rate: " & TboxRate.Text & moddata.smFeed
        End Try

        ' ModDataTestImportDate signals failure through moddata.imError. The code is copied before
        ' it is reset to 0, so the message can still be looked up and the next date test starts
        ' clean.
        moddata.samRecord(3) = moddata.ModDataTestImportDate(TboxTerm.Text)
        ierrorF2 = moddata.imError
        If moddata.imError <> 0 Then
            moddata.imError = 0
            pfuntesttextboxes = pfuntesttextboxes & "Invalid Begin date: " & TboxTerm.Text & moddata.smFeed & "   " & moddata.modErrorMessage(ierrorF2) & moddata.smFeed
        End If
        moddata.samRecord(22) = moddata.ModDataTestImportDate(TboxIncome.Text)
        ierrorF2 = moddata.imError
        If moddata.imError <> 0 Then
            moddata.imError = 0
            pfuntesttextboxes = pfuntesttextboxes & "Invalid Maturity date: " & TboxIncome.Text & moddata.smFeed & "   " & moddata.modErrorMessage(ierrorF2) & moddata.smFeed
        End If

        If pfuntesttextboxes = "" Then
            ' The full dates are compared (modDateYYYY gives YYYYMMDD), and only when every field so
            ' far is valid.
            If moddata.modDateYYYY(moddata.samRecord(3)) > moddata.modDateYYYY(moddata.samRecord(22)) Then
                pfuntesttextboxes = pfuntesttextboxes & "Maturity date must be greater than Begin date." & moddata.smFeed
                pfuntesttextboxes = pfuntesttextboxes & "   " & TboxTerm.Text & " TO " & TboxIncome.Text & moddata.smFeed
            Else
                ' dterm is set only when the dates are valid and in order. Otherwise it keeps its
                ' previous value.
                dterm = moddata.modCalcTime(moddata.modGetDate(moddata.samRecord(3), True), moddata.modGetDate(moddata.samRecord(22), True), 1)
                dterm += 1
            End If
        End If

        Try
            dpayment = CDbl(TboxPayment.Text)
            ' A negative column F value is made positive unless column F holds issue costs.
            If dpayment < 0 AndAlso bColumnFisIssueCosts = False Then
                dpayment = dpayment * -1
                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Format(dpayment, "##.00000"))
            End If
            ' Price is converted only when par and dates passed, because every branch divides by
            ' par or multiplies by it.
            If pfuntesttextboxes = "" Then
                ' Cost mode turns column F into a price amount. For example, par 80,000 with an
                ' issue cost of 1,200 gives 78,800, which is stored as 98.50000 percent.
                ' Acquisition costs are added to par instead.
                If bColumnFisIssueCosts Or bColumnFisAcquisitionCosts Then
                    If bColumnFisIssueCosts Then
                        dpayment = dprincipal - dpayment
                    End If
                    If bColumnFisAcquisitionCosts Then
                        dpayment = dprincipal + dpayment
                    End If
                    moddata.samRecord(28) = Format(dpayment / dprincipal * 100, "#0.00000")
                ElseIf dpayment < 200 Then
                    '200 is arbitrary to differentiate between dpayment amount and percent rate
                    If dpayment = 0 Then
                        ' A zero percent would mean a zero price, so it is rejected with a hint to
                        ' enter par as the price.
                        pfuntesttextboxes = pfuntesttextboxes & "Column F Price can not be zero.  If no premimum or discount, set Price as Par." & moddata.smFeed
                    Else
                        moddata.samRecord(28) = Format(dpayment, "#0.00000")
                        ' For example, par 80,000 and price 101.5 stores "101.50000" and gives an
                        ' amount of 81,200.
                        dpayment = dprincipal * (dpayment / 100)
                    End If
                Else
                    Try
                        ' Dividing a Double by zero does not throw, so the exception is raised
                        ' explicitly. The Catch then reports that no percent can be found.
                        If dprincipal = 0 Then Throw New DivideByZeroException()
                        moddata.samRecord(28) = Format(dpayment / dprincipal * 100, "#0.00000")
                    Catch
                        pfuntesttextboxes = pfuntesttextboxes & "Invalid Price " & TboxPayment.Text & moddata.smFeed
                        pfuntesttextboxes = pfuntesttextboxes & "   Can not determine a %" & moddata.smFeed
                    End Try
                End If
                ' Discount and premium both start at 0.00. Only the larger side is filled, and
                ' samRecord(6) is set only when price and par differ. For example, par 80,000 and
                ' price 81,200 gives a premium of 1,200.00 and "P".
                moddata.samRecord(27) = Format(dpayment, "#,##0.00")
                moddata.samRecord(4) = "0.00"
                moddata.samRecord(5) = "0.00"
                If dprincipal > dpayment Then
                    moddata.samRecord(4) = Format(dprincipal - dpayment, "#,##0.00")
                    moddata.samRecord(6) = "D"
                End If
                If dpayment > dprincipal Then
                    moddata.samRecord(5) = Format(dpayment - dprincipal, "#,##0.00")
                    moddata.samRecord(6) = "P"
                End If
            End If
        Catch
            dpayment = 0
            If bColumnFisIssueCosts Then
                pfuntesttextboxes = pfuntesttextboxes & "Invalid Column F Issue Cost: " & TboxPayment.Text & moddata.smFeed
            ElseIf bColumnFisAcquisitionCosts Then
                pfuntesttextboxes = pfuntesttextboxes & "Invalid Column F Acquisition Cost: " & TboxPayment.Text & moddata.smFeed
            Else
                pfuntesttextboxes = pfuntesttextboxes & "Invalid Column F Price: " & TboxPayment.Text & moddata.smFeed
            End If
        End Try

        ' Derived values are computed only after every check has passed. Adjusted par is par minus
        ' discount plus premium: 80,000 - 0 + 1,200 = 81,200. The deferral is the absolute
        ' difference, 1,200.00.
        If pfuntesttextboxes = "" Then
            moddata.samRecord(14) = "1"

            ' These read back the "#,##0.00" strings just stored, so the derived figures use the
            ' same two-decimal rounding as the record.
            dincome = CDbl(moddata.samRecord(4))
            dexpense = CDbl(moddata.samRecord(5))
            dadjustedprincipal = dprincipal - dincome + dexpense
            moddata.samRecord(29) = Format(dadjustedprincipal, "#,##0.00")
            moddata.samRecord(33) = moddata.samRecord(29)

            ddeferral = dincome - dexpense
            If ddeferral < 0 Then
                ddeferral = ddeferral * -1
            End If
            moddata.samRecord(8) = Format(ddeferral, "#,##0.00")
        End If
    End Function
    ''' <summary>
    ''' An empty message is replaced with a generic one, so the user always sees some explanation.
    ''' </summary>
    Private Sub psubdisplayerror(ByVal serror As String)
        If serror = "" Then
            serror = "A result could not be obtained based on the Input data."
        End If
        qfunMsgBox(serror, "Error", "O", "O", "")
    End Sub
End Class
