Option Strict Off
Option Explicit On
Partial Module ModDocumentation
    ''' <summary>
    ''' Returns formatted help for field number ifield, 1 to 30; any other number yields a single
    ''' "No Help on file" line. sAll picks the help mode. "A" adds the Default Record, manual
    ''' adjustment and Adjustment *F8 texts. "I" and spreadsheet import mode (bmSSAddNew) drop the
    ''' Adjustment notes, and other values get the shorter sNote2 wording. The text carries
    ''' formatting codes (cmBold, cmRed, cmFont08 and so on) and moddata.smFeed line breaks. sAll is
    ''' ByVal, so upper-casing it does not change the caller's value.
    ''' </summary>
    Friend Function ModCustomerFunFIeldHelp(ByVal ifield As Integer, ByVal sAll As String) As String
        ' sTemp is the only accumulator. The code before the Select seeds it with an optional
        ' import caption and an optional PPQ header. Every Case then only appends with sTemp =
        ' sTemp & ..., so those seeded lines always stay at the top of the returned text.
        Dim sTemp As String
        ' sTemp2 holds only the trimmed PPQ entry for this field, and its emptiness decides
        ' whether the PPQ header line is written at all.
        Dim sTemp2 As String
        ' sNote is built once before the Select because many fields reuse it: 2, 5, 8, 11, 13 to
        ' 22 and 24 to 29. Field 19 uses it only outside import mode. Fields 1, 3, 4, 6, 7, 9, 10,
        ' 12, 23 and 30 never include it.
        Dim sNote As String
        ' sNote1 is picked wherever a case tests sAll = "A", which happens in fields 4, 7, 12, 18,
        ' 19 and 20.
        Dim sNote1 As String
        ' sNote2 is the fallback for every sAll value other than "A", including an empty string or
        ' any other letter, since the cases test only for "A".
        Dim sNote2 As String

        'INVENTORY
        If smAPPU = "LSQ" Then
            ' LSQ products take their help entirely from pfunModLSBOFieldHelp. None of the notes,
            ' modes or the PPQ header below apply, and sAll is ignored for them.
            Return pfunModLSBOFieldHelp(ifield)
        End If

        '3/21/2011
        sAll = UCase(sAll)
        ' The reset happens after the LSQ early return, so the LSQ path builds none of this text.
        ' Every other path starts from this empty value unless import mode replaces it below.
        sTemp = ""
        Dim ss As String
        ' ss is the lower-case product code, so tests against ss match whatever case smAPPU holds.
        ' Several branches below compare smAPPU itself to upper-case codes ("LSQ", "FXQ", "ACR",
        ' "PPQ", "DEQ"). Those match only when smAPPU is stored in upper case, so a mixed-case
        ' code would get some product texts and miss others.
        ss = LCase(moddata.smAPPU)

        ' sNote ends with smFeed. Cases that append it and then add another smFeed get a blank
        ' line after it. Cases 24 to 29 append it bare to avoid that blank line. Cases 8, 18, 19
        ' and 20 join their first sentence straight after it, which then starts on a new line.
        sNote = "Optional entry.  Value can be blank." & moddata.smFeed
        ' The bounds are exclusive, so this covers fields 24 to 29. For these the "Optional entry"
        ' wording is replaced by the note that only Method 5 keeps a typed value.
        If ifield > 23 And ifield < 30 Then
            ' This is an assignment, not an append, so the generic notice above is discarded for
            ' these six fields. The five leading spaces indent it like the sub-lines of the field
            ' texts, and the next line adds a second indented sentence, leaving sNote as two lines
            ' that each end in smFeed.
            sNote = "     Retains a value for Method 5 only." & moddata.smFeed
            ' This sentence names Adjustment *F8 inside sNote itself. Fields 24 to 29 therefore
            ' keep an Adjustment mention even in "I" or import mode, because the blanking further
            ' down clears only sNote1 and sNote2, never sNote.
            sNote = sNote & "     For other Methods, Monthly Posting overwrites this field.  If any " & modAmoType & " calculated by this system has already been posted to the general ledger then, to change what the next Monthly Posting will calculate, use Adjustment *F8." & moddata.smFeed
        End If
        ' Cases use sNote1 when sAll is "A" and sNote2 otherwise. Both start and end with smFeed,
        ' so either gives a blank line before and after the note.
        sNote1 = moddata.smFeed & "Adjustment *F8:  If any " & modAmoType & " calculated by this system has already been posted to the general ledger, modify automatically using Adjustment *F8 in order to change all affected fields." & moddata.smFeed
        ' sNote2 differs from sNote1 by saying "your general ledger" and by pointing to the Field
        ' Editing screen. Both embed modAmoType as it stands when this function runs.
        sNote2 = moddata.smFeed & "Adjustment *F8:  If any " & modAmoType & " calculated by this system has already been posted to your general ledger, modify this field automatically use Adjustment *F8 on the Field Editing screen in order to change all affected fields." & moddata.smFeed

        ' sAll was upper-cased above, so "i" and "I" behave the same. Import mode clears both
        ' Adjustment notes whatever sAll is. Every later append of sNote1 or sNote2 then adds an
        ' empty string, including in "A" mode.
        If sAll = "I" Or bmSSAddNew Then
            ' The two notes are blanked rather than their appends skipped, so every case keeps its
            ' If sAll = "A" choice unchanged while contributing nothing. The smFeed that several
            ' cases append after the note still adds its line break.
            sNote1 = ""
            sNote2 = ""
            ' Import mode opens the text with the field caption in bold, 12-point green. For "I"
            ' without import the text starts empty; in every other mode sTemp is already "" from
            ' above.
            If bmSSAddNew Then
                ' saFName(ifield) is indexed here, before the Select Case checks the range. In
                ' import mode even an ifield that ends in Case Else is looked up in saFName first.
                ' cmBold, cmFont12 and cmGreen are placed in that order before the caption.
                sTemp = cmBold & cmFont12 & cmGreen & saFName(ifield) & moddata.smFeed
            Else
                ' Only sAll = "I" without import mode reaches this branch. sTemp already holds ""
                ' here, so the assignment leaves the value unchanged.
                sTemp = ""
            End If
        End If

        ' All PPQ header work sits in this Try so that a missing list, or an ifield with no
        ' matching entry, only drops the header line. The exception is discarded and the normal
        ' field help still follows.
        Try
            'alPPQHelp replaces with something like:  3/1/2018  PPQ Calculated field
            If alPPQHelp.Count > 0 Then
                ' Trim makes an entry of only spaces count as blank. The header entry alPPQHelp(0)
                ' is used untrimmed.
                sTemp2 = Trim(alPPQHelp(ifield))
                ' An entry that is empty after Trim adds nothing, not even a line break, so a
                ' field without a PPQ entry starts directly with its normal help.
                If sTemp2 <> "" Then
                    ' The header line is built as cmBold and cmBlue, then the shared prefix
                    ' alPPQHelp(0), two spaces, this field's entry and smFeed. For example, a
                    ' prefix "P" and an entry "Q" give the visible text "P  Q". In import mode
                    ' this line follows the green caption line.
                    sTemp = sTemp & cmBold & cmBlue & alPPQHelp(0) & "  " & sTemp2 & smFeed
                End If
            End If
        Catch ex As Exception

        End Try

        ' Exactly one Case runs, and none of them resets sTemp. A change that assigned sTemp
        ' instead of appending to it would drop the caption and PPQ header built above.
        Select Case ifield
            ' Field 1 opens without sNote, so its help never calls the value optional, unlike
            ' fields 2 and 5.
            Case 1
                sTemp = sTemp & "Primary description for this record." & moddata.smFeed
                sTemp = sTemp & moddata.smFeed
                sTemp = sTemp & "Tip:  To maximize the number of characters appearing on printed reports, avoid all CAPS." & moddata.smFeed
                ' The two sample lines show the same words in mixed case and in capitals. They are
                ' indented by eight spaces so they stand apart from the tip sentence.
                sTemp = sTemp & "        My Record Description" & moddata.smFeed
                sTemp = sTemp & "            requires less horizontal space than" & moddata.smFeed
                sTemp = sTemp & "        MY RECORD DESCRIPTION" & moddata.smFeed
                ' This import-only tip is the counterpart of the field 3 import tip. Both say a
                ' row is skipped only when the Description and BeginDate cells are both blank, so
                ' the two texts should change together.
                If bmSSAddNew Then
                    sTemp = sTemp & moddata.smFeed
                    sTemp = sTemp & "Tip: " & moddata.smFeed
                    sTemp = sTemp & "     If both this cell and the BeginDate cell are blank, the system will not import the row." & moddata.smFeed
                    sTemp = sTemp & "     This allows you to place row descriptions and column totals anywhere in the worksheet." & moddata.smFeed
                End If

            Case 2
                sTemp = sTemp & sNote & moddata.smFeed
                sTemp = sTemp & "Any additional description." & moddata.smFeed
                ' The backslash column notes appear only when bmAdditionalReporting is set.
                ' Without it, field 2 ends after its one-line description.
                If bmAdditionalReporting Then
                    sTemp = sTemp & moddata.smFeed
                    ' The doubled quotes inside the literal display as a quoted backslash. The
                    ' examples that follow show one value and then three backslash-separated
                    ' values after the description, the stated limit of three columns.
                    sTemp = sTemp & "Up to three separate columns can be created when exporting reports containing Additional Reporting information by adding data separated by the backslash ""\""." & moddata.smFeed
                    sTemp = sTemp & "Example:" & moddata.smFeed
                    sTemp = sTemp & "     Desc\Value" & moddata.smFeed
                    sTemp = sTemp & "     Desc\Value1\Value2\Value3" & moddata.smFeed
                    sTemp = sTemp & "Separate column values can be reported using MySubtotals." & moddata.smFeed
                    ' The quoted "2\" is literal help text telling the user what to enter in
                    ' MySubtotals; nothing here interprets it.
                    sTemp = sTemp & "     To create unique subtotals for each value, set MySubtotals report subtotal field to ""2\""." & moddata.smFeed
                End If

            Case 3
                ' For ACR, field 3 gets only a space and smFeed here before the shared new-record
                ' or import text.
                If ss = "acr" Then
                    sTemp = sTemp & " " & moddata.smFeed
                Else
                    ' For non-ACR products the first sentence depends on bmCreateHistory. With it,
                    ' Begin Date must be the funding month; without it, two lines describe it as
                    ' the start date and the typical acquisition date. The supporting-documents
                    ' line follows either way.
                    If bmCreateHistory Then
                        sTemp = sTemp & "Must be the month a record was funded for Methods 1,2,3,6,7" & moddata.smFeed
                    Else
                        sTemp = sTemp & "The date to begin " & modAmoType & " for Methods 1,2,3,6,7." & moddata.smFeed
                        sTemp = sTemp & "Typically the date a record was acquired/funded." & moddata.smFeed
                    End If
                    sTemp = sTemp & "     When Begin Date is viewed on a report or elsewhere, it should direct the reader to the date of any supporting source documents." & moddata.smFeed
                End If
                ' This line feed runs for every product, so ACR gets its space line followed by a
                ' blank line before the shared section.
                sTemp = sTemp & moddata.smFeed
                ' Outside import mode, field 3 explains new-record timing. In import mode only the
                ' alternate-begin warning and the blank-row tip are shown.
                If Not bmSSAddNew Then
                    ' The deferral and prior-month options in this new-record section are also
                    ' described in the help for fields 8 and 18, so wording changes here should be
                    ' matched there.
                    sTemp = sTemp & cmBold & "For a new record:" & moddata.smFeed
                    sTemp = sTemp & "     If Begin Date is last month or earlier," & moddata.smFeed
                    sTemp = sTemp & "     all prior " & modAmoType & " can be captured this month by setting Take Prior Through Date to the 1st of the current month.  Otherwise, " & modAmoType & " for the prior months should be or should have been booked outside of this system." & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                    sTemp = sTemp & "     To defer " & modAmoType & " to a future month, enter the future month in the Alternate Begin Date field (set day portion to the 1st)." & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                    ' The Default Record note appears only in "A" mode and never in import mode,
                    ' since this block is outside import.
                    If sAll = "A" Then
                        sTemp = sTemp & "If the Default Record contains a blank value in this field, a new record created from Default will be assigned the current date." & moddata.smFeed
                        sTemp = sTemp & moddata.smFeed
                    End If

                    ' The History notes need bmCreateHistory and appear only outside import mode.
                    If bmCreateHistory Then
                        ' This block comes after the Default Record note, so in "A" mode with
                        ' bmCreateHistory set both appear, the Default note first.
                        sTemp = sTemp & cmBold & cmRed & "NOTE regarding Histories and Reconciliation Reporting:" & moddata.smFeed
                        sTemp = sTemp & "Begin Date should never be greater than the month in which the record was created." & moddata.smFeed
                        sTemp = sTemp & "History Reconciliation requires the Begin Date to be earlier than or equal to the month it was created in order to report the record as New." & moddata.smFeed
                        sTemp = sTemp & "If a record was entered in January but has a Begin Date in February, the system will flag the record as a possible error." & moddata.smFeed
                        sTemp = sTemp & "     In such a case, set the Begin Date to January and Alternate Begin Date to February." & moddata.smFeed
                        sTemp = sTemp & "Never change an existing record to a ""new"" record." & moddata.smFeed
                        sTemp = sTemp & "     If an existing record reaches the end of its term and needs to be renewed, create a separate new record for the renewal information.  Do not ""rollover"" an existing record into a new record by changing field values." & moddata.smFeed
                        sTemp = sTemp & moddata.smFeed
                    End If

                Else
                    ' saFName(26) is the caption of the amount yet to be recognized (see field
                    ' 26). The import-mode help for fields 18, 19 and 20 expands on this warning.
                    sTemp = sTemp & "If existing " & saFName(26) & " is to be preserved, Alternate Begin Date must also be addressed." & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                    sTemp = sTemp & "Tip: " & moddata.smFeed
                    sTemp = sTemp & "     If both the Description cell and this cell are blank, the system will not import the row." & moddata.smFeed
                    sTemp = sTemp & "     This allows you to place row descriptions and column totals anywhere in the worksheet." & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                End If

            Case 4
                'SS
                If bmSSAddNew Then
                    ' In import mode the Amount help starts with the column-letter rules before
                    ' the product-specific meaning.
                    sTemp = sTemp & saFName(4) & " (a record's initial value) requires a Column Letter.  A Default Record field value can be entered but will be ignored." & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                    sTemp = sTemp & "     When going through its verification process, the system examines each row (cell) value in the Lettered Column.  If " & saFName(4) & " is invalid, such as blank or alpha or the column does not exist, the entire row is bypassed.  This allows blank rows, column headings and other extraneous information in the spreadsheet to be included in the highlight/copy of what will be pasted here." & moddata.smFeed
                    sTemp = sTemp & "     " & cmSplit & cmBold & cmRed & "Caution:" & moddata.smFeed
                    sTemp = sTemp & "     If a row's " & saFName(4) & " cell consists of a valid number but is not actually a record, such as a column total might, a record representing that column total could be imported." & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                End If
                ' The product is tested through ss, so case does not matter here. Anything other
                ' than ACR or FXQ, including PPQ and DEQ, gets the generic amortized-amount line.
                If ss = "acr" Then
                    sTemp = sTemp & "The total amount to accrue for Method 1,2,3." & moddata.smFeed
                ElseIf ss = "fxq" Then
                    sTemp = sTemp & "The funded amount, including salvage value, for Methods 1,2,3,6,7." & moddata.smFeed
                Else
                    sTemp = sTemp & "The amount to be amortized for Methods 1,2,3,6,7." & moddata.smFeed
                End If
                ' The stated maximum is display text only; this function validates nothing.
                sTemp = sTemp & "Maximum value: 99,999,999.99" & moddata.smFeed
                ' This appends sNote1 or sNote2, which are empty in "I" mode and in import mode.
                If sAll = "A" Then
                    sTemp = sTemp & sNote1
                Else
                    sTemp = sTemp & sNote2
                End If
                ' This feed is appended even when the chosen note is empty. In both situations the
                ' previous text already ends in smFeed, so a blank line always separates the
                ' amount notes from the Method 4 and 5 lines.
                sTemp = sTemp & moddata.smFeed
                ' ACR and PPQ describe Method 4 as an accrual disbursement, and every other
                ' product, FXQ and DEQ included, gets the immediate-recognition wording. Field 6
                ' uses the same ACR/PPQ split for its Method 4 detail.
                If ss = "acr" Or ss = "ppq" Then
                    sTemp = sTemp & "Method 4 = an accrual disbursement amount." & moddata.smFeed
                Else
                    sTemp = sTemp & "Method 4 = an amount to be immediately recognized but not booked." & moddata.smFeed
                End If
                sTemp = sTemp & "Method 5 = any balancing amount." & moddata.smFeed
                sTemp = sTemp & moddata.smFeed
                sTemp = sTemp & saFName(4) & " must be entered as zero or a positive number." & moddata.smFeed

                ' Only "A" mode explains negative amounts according to bmNegativeOkay. Every other
                ' mode, including "I" and import, gets the text describing how a negative Amount
                ' is converted.
                If sAll = "A" Then
                    ' bmNegativeOkay picks between full trailing-minus instructions and a pointer
                    ' to the Help topic. The account number 123456 is only an illustration in the
                    ' sample lines.
                    If bmNegativeOkay Then
                        sTemp = sTemp & cmBold & "Negative " & saFName(4) & ":" & moddata.smFeed
                        sTemp = sTemp & saFName(4) & " can be treated as negative for all Methods except Method 4." & moddata.smFeed
                        sTemp = sTemp & "To do so:" & moddata.smFeed
                        sTemp = sTemp & "     1) Enter " & saFName(4) & " as a positive value." & moddata.smFeed
                        ' saFName(9) is the caption of field 9, the debit account, so the trailing
                        ' minus goes on the debit account number. Field 9's own help repeats these
                        ' steps when bmNegativeOkay is set.
                        sTemp = sTemp & "     2) Enter a trailing minus (-) sign at the end of the " & saFName(9) & " account number." & moddata.smFeed
                        sTemp = sTemp & "     Account# 123456  " & saFName(4) & " is positive" & moddata.smFeed
                        sTemp = sTemp & "     Account# 123456- " & saFName(4) & " is negative" & moddata.smFeed
                        sTemp = sTemp & "     For an expanded discussion, click Help, Help Topics, Negative Amounts." & moddata.smFeed
                    Else
                        sTemp = sTemp & saFName(4) & " can be flagged as being negative." & moddata.smFeed
                        sTemp = sTemp & "     For an explanation on how to flag " & saFName(4) & " as negative , along the top row of this screen, click Help, Help Topics, Negative Amounts." & moddata.smFeed
                    End If
                Else
                    ' This branch evaluates saFName(19) and saShortFName(9), so it depends on both
                    ' caption arrays having entries at those indexes.
                    sTemp = sTemp & "A negative " & saFName(4) & " will convert okay for Methods 1,2,3,5,6,7." & moddata.smFeed
                    sTemp = sTemp & "   The system will:" & moddata.smFeed
                    sTemp = sTemp & "   1) Convert the negative " & saFName(4) & " to a positive " & saFName(4) & "." & moddata.smFeed
                    sTemp = sTemp & "   2) Convert other affected values in use, such as " & saFName(19) & "." & moddata.smFeed
                    sTemp = sTemp & "   3) Append '-' to the end of the " & saShortFName(9) & " number." & moddata.smFeed
                    sTemp = sTemp & "   Account# 123456  " & saFName(4) & " is positive" & moddata.smFeed
                    sTemp = sTemp & "   Account$ 123456- " & saFName(4) & " is negative" & moddata.smFeed
                End If

            Case 5
                sTemp = sTemp & sNote & moddata.smFeed
                ' Field 5 describes a value kept out of amortization and always carried in
                ' saFName(26). That is the amount-yet-to-be-recognized caption shown in field 26's
                ' help.
                sTemp = sTemp & "An amount the record will always be worth." & moddata.smFeed
                sTemp = sTemp & "  This value will not be depreciated." & moddata.smFeed
                sTemp = sTemp & "  This value will always be included in " & saFName(26) & "." & moddata.smFeed
                sTemp = sTemp & moddata.smFeed
                ' These three steps are the same as the Method-change steps at the end of field 6,
                ' so the two lists should be kept in step.
                sTemp = sTemp & "To change this value after " & modAmoType & " has ever been posted to the general ledger:" & moddata.smFeed
                sTemp = sTemp & "  1) On Field Editing screen, choose Adjustment F8." & moddata.smFeed
                sTemp = sTemp & "  2) Increase Amount by 0 (zero) to ""roll"" current data into Alternates." & moddata.smFeed
                sTemp = sTemp & "  3) Edit the field value." & moddata.smFeed

            Case 6
                ' The Method 1 example is 1,200.00 / 12 = 100.00. Keep it divisible if the figures
                ' change, since the text promises the same amount each month.
                sTemp = sTemp & "1=Straight Line: 30 day financial months.  Same amount each month.  Any odd amount is taken in the first month." & moddata.smFeed
                sTemp = sTemp & "     1,200.00 over 12 months = 100.00 per month." & moddata.smFeed
                sTemp = sTemp & moddata.smFeed
                ' saFName(12) is the field 12 caption, the TO date. The 360-day wording here and
                ' the actual-day wording for Method 3 below both treat that date as excluded,
                ' which matches field 12's help.
                sTemp = sTemp & "7=Begin Date TO " & saFName(12) & ":  All months are 360 day basis (internally, a date of the 31st is changed to the 30th)." & moddata.smFeed
                sTemp = sTemp & "     Partial first month and partial last month recognition supported.  Any odd amount may be taken in first and/or final month.  Begin Date is included.  " & saFName(12) & " is TO, not Through.  If dates are the same, nothing will be recognized." & moddata.smFeed
                sTemp = sTemp & "     Half Month convention:  Set Begin Date to 16th.  For a 12 month term, set " & saFName(12) & " to 1st of the month following the 12th month.  For ""in service"" period of one year, set " & saFName(12) & " to the 16th of the Begin Date month plus 1 year." & moddata.smFeed
                sTemp = sTemp & moddata.smFeed
                sTemp = sTemp & "3=Begin Date TO " & saFName(12) & ":  All months are actual days, 365/366 basis." & moddata.smFeed
                sTemp = sTemp & "     Partial first month and partial last month recognition supported.  Any odd amount is taken in final month.  Begin Date is included.  " & saFName(12) & " is TO, not Through.  If dates are the same, nothing will be recognized." & moddata.smFeed
                sTemp = sTemp & moddata.smFeed
                ' Sum-of-the-years digits over 12 months uses the denominator 1+2+...+12 = 78. The
                ' example gives 1,200.00 × 12/78 = 184.62 in month one and 1,200.00 × 1/78 = 15.38
                ' in month twelve. These figures are help text only; nothing here computes them.
                sTemp = sTemp & "2=Accelerated, also known as Sum-of-the-years digits (S-Y-D):  More is taken in first month, then declines.  Any odd amount is taken in final month." & moddata.smFeed
                sTemp = sTemp & "     1,200.00 over 12 months = 12/78 for the first month, then 11/78, then 10/78 and so forth." & moddata.smFeed
                sTemp = sTemp & moddata.smFeed
                ' Method 5 text is shown for every product. saFName(24) is the caption of field
                ' 24, the amount recognized for the posting month, so a recurring record is one
                ' with a value there.
                sTemp = sTemp & "5=Don't perform any calculations:  Use Calculated field values which you enter." & moddata.smFeed
                sTemp = sTemp & "     Typically represents a record created for balancing purposes or a recurring amount when " & saFName(24) & " contains a value." & moddata.smFeed
                sTemp = sTemp & "     Consider Method 5 as a ""wildcard"" wherein the software will report whatever is entered into the record." & moddata.smFeed
                sTemp = sTemp & "Method 5 Review Date is for Review Date reporting only and does not ""end"" a recurring status.  Begin Date, Alternate field values and Take Prior Thru date are ignored." & moddata.smFeed
                ' The red warning about switching away from Method 5 is left out when bmMarketing
                ' is True. No other text in field 6 depends on that flag.
                If bmMarketing = False Then
                    sTemp = sTemp & cmRed & "     If " & modAmoType & " has ever been posted to the general ledger using Method 5 AND Method 5 is changed to different Method, the Alternate Begin Date should also be set to the 1st of the month following the most recent posting to the general ledger." & moddata.smFeed
                End If
                sTemp = sTemp & moddata.smFeed

                ' When bmPPQMethod6 is False, the list goes from Method 5 straight to Method 4.
                ' The blank line that closes this block is skipped too, so the spacing between
                ' entries stays single.
                If bmPPQMethod6 Then
                    sTemp = sTemp & "6=Alternative Recognition of " & saFName(4) & " based upon Total Units and Monthly Units." & moddata.smFeed
                    sTemp = sTemp & "    Units can be Percentage, Units consumed, " & saFName(4) & " or any type of numerical values for any purpose." & moddata.smFeed
                    sTemp = sTemp & "    Monthly Units can be zero, allowing " & modAmoType & " to be recognized other than monthly, such as quarterly, bi-monthly ....." & moddata.smFeed
                    sTemp = sTemp & "         If Method = 6, a Units Table will be displayed for entry on the Field Editing screen." & moddata.smFeed
                    ' The Description-file units texts need both bmPPQMethod6 and
                    ' bmAdditionalReporting.
                    If bmAdditionalReporting Then
                        sTemp = sTemp & "    Predefined Total Units and Monthly Units can be maintained in the Description file for " & saFName(13) & "." & moddata.smFeed
                        sTemp = sTemp & "         Set Code column entry to a user defined name." & moddata.smFeed
                        ' In the sample 1000\50\25, the first number is Total Units and the later
                        ' numbers are Monthly Units values, as the following line explains.
                        sTemp = sTemp & "         Set Description column to Total Units\Monthly Units in the form of:  1000\50\25..." & moddata.smFeed
                        sTemp = sTemp & "              where 1000=TotalUnits, 50 = MonthUnits and so on." & moddata.smFeed
                        sTemp = sTemp & "    From the field entry box for Method on the Field Editing screen:" & moddata.smFeed
                        sTemp = sTemp & "        If Method = 6, double click the box or ""Get a value F7"" to automatically copy a Description file entry to the Units Table." & moddata.smFeed
                    End If
                    sTemp = sTemp & moddata.smFeed
                End If

                ' The opening Method 4 line is shown for every product; only the accrual detail
                ' below depends on the product.
                sTemp = sTemp & "4=Take " & saFName(4) & " into Accumulated immediately:  Never book anything for " & saFName(24) & "." & moddata.smFeed
                ' The Method 4 accrual wording applies to ACR and PPQ; other products get only the
                ' opening Method 4 line.
                If ss = "acr" OrElse ss = "ppq" Then
                    sTemp = sTemp & "     Typically used to reflect an expense accrual disbursement or interest accrual receipt.  This record's " & saFName(25) & " will become a negative value, thus a reduction to the applicable general ledger total " & saFName(25) & "." & moddata.smFeed

                    'If this is being used to record a disbursement of a (ACR: only) debt it would literally be:
                    'DR Accr Exp
                    '   CR Accounts Payable
                    'But when the System records it (during Monthly Posting) it would be a reversal of the accrual ie:
                    'DR Accrued Payable
                    '   Cr Expense
                    'Because the corresponding Payable/Receivable totals were set to the amount when the debt was entered 
                    'in the field Amount and then recognized once using the Method 4 code, whenever the Expense was settled/paid/funded
                    'the Accrued Expense would then be reversed/reset to zero.
                    If smAPPU = "ACR" Then
                        ' Reached only when smAPPU is exactly "ACR". The outer test on ss also
                        ' admits ppq and a lower-case acr, and both skip this note.
                        sTemp = sTemp & "     Note:  As of March, 2014, a better way to reflect a Funding disbursement is to enter each Funding into the Notes file for the applicable record." & moddata.smFeed
                    End If
                End If
                ' The Method-change steps close field 6 for every product and mode, including
                ' import mode.
                sTemp = sTemp & moddata.smFeed
                sTemp = sTemp & "To change Methods after " & modAmoType & " has ever been posted to the general ledger:" & moddata.smFeed
                sTemp = sTemp & "  1) On Field Editing screen, choose Adjustment F8." & moddata.smFeed
                sTemp = sTemp & "  2) Increase Amount by 0 (zero) to ""roll"" current data into Alternates." & moddata.smFeed
                sTemp = sTemp & "  3) Edit the field value." & moddata.smFeed

            Case 7
                ' The Term range 1 to 999, with 0 meaning no calculation, is repeated for
                ' Alternate Term in field 20's help.
                sTemp = sTemp & "1 to 999 = term in months." & moddata.smFeed
                sTemp = sTemp & "0 = Do not perform any calculations." & moddata.smFeed
                sTemp = sTemp & "     (perhaps the record isn't in service yet)" & moddata.smFeed
                If sAll = "A" Then
                    sTemp = sTemp & sNote1
                Else
                    sTemp = sTemp & sNote2
                End If
                sTemp = sTemp & moddata.smFeed
                ' Methods 3 and 7 derive the term from the dates, which is why field 20 also says
                ' the system calculates its value for Method 3 or 7.
                sTemp = sTemp & "Method 3 or 7: The system calculates a value during a Projection or when Finished." & moddata.smFeed
                sTemp = sTemp & "Methods 4,5: Set to 0. Any value is ignored." & moddata.smFeed
                sTemp = sTemp & "The Trial Balance calculates $Weighted Terms for Methods 1,2,3,6,7 at the Sub and Grand Total levels using " & saFName(4)
                ' " (minus any Salvage)" is inserted mid-sentence for FXQ only. The sentence and
                ' its line feed are finished by the next append.
                If ss = "fxq" Then
                    sTemp = sTemp & " (minus any Salvage)"
                End If
                sTemp = sTemp & " and the value in this field." & moddata.smFeed

            Case 8
                sTemp = sTemp & sNote & "Valid for Methods 1,2,3,6,7 only." & moddata.smFeed
                sTemp = sTemp & "Normally contains a blank value." & moddata.smFeed
                sTemp = sTemp & "Typically used for new records which were created after " & modAmoType & " should have begun or entered during a month AFTER the general ledger was already updated." & moddata.smFeed
                sTemp = sTemp & moddata.smFeed
                ' saFName(3) is the Begin Date caption from field 3. The parenthetical covers the
                ' case where posting has already run this month, which moves the date to the 1st
                ' of next month.
                sTemp = sTemp & "If " & saFName(3) & " is a previous month, prior month(s) " & modAmoType & " can be recognized this month by entering the current date into this field (if the general ledger has already been updated for this month, enter the 1st of next month)." & moddata.smFeed
                sTemp = sTemp & moddata.smFeed
                sTemp = sTemp & "   Example for a new record:" & moddata.smFeed
                ' Both example dates take their year from smYear and are formatted by ShowAnyDate.
                ' Begin Date (October) is two months before the current date (December), which is
                ' what the October-and-November sentences below rely on. Changing either month
                ' means rewording those sentences.
                sTemp = sTemp & "     Current date = " & moddata.ShowAnyDate("12/14/" & moddata.smYear) & moddata.smFeed
                sTemp = sTemp & "     " & saFName(3) & " = " & moddata.ShowAnyDate("10/07/" & moddata.smYear) & moddata.smFeed
                sTemp = sTemp & moddata.smFeed
                ' The two months named here are the ones between Begin Date and the current date.
                ' Setting Take Prior Thru Date to the current date folds both into December's
                ' saFName(24), so three months are recognized in one posting.
                sTemp = sTemp & "   If Take Prior Thru Date is set to the Current date, October and November will be included within December " & saFName(24) & "." & moddata.smFeed
                sTemp = sTemp & moddata.smFeed
                sTemp = sTemp & "   If Take Prior Thru Date is blank, the system will assume " & modAmoType & " for October and November was booked manually." & moddata.smFeed
                sTemp = sTemp & moddata.smFeed
                sTemp = sTemp & "Set Take Prior Thru Date to a future date to defer " & modAmoType & " until that month, at which time all previous " & modAmoType & " will be included within " & saFName(24) & ".  This situation is encountered when adding a new record during a month AFTER general ledger updating has occurred." & moddata.smFeed

            Case 9
                sTemp = sTemp & "The general ledger account number to be debited." & moddata.smFeed
                ' A single space plus smFeed gives a visually blank line after the first sentence;
                ' field 10 has no such line.
                sTemp = sTemp & " " & moddata.smFeed
                ' ss drives the account-type hint, so each known product code matches in any case.
                ' ACR and PPQ share the expense wording but are tested separately, and an unknown
                ' product gets the generic line.
                If ss = "acr" Then
                    sTemp = sTemp & "Typically an expense account." & moddata.smFeed
                ElseIf ss = "fxq" Then
                    sTemp = sTemp & "Typically a depreciation expense account." & moddata.smFeed
                ElseIf ss = "ppq" Then
                    sTemp = sTemp & "Typically an expense account." & moddata.smFeed
                ElseIf ss = "deq" Then
                    sTemp = sTemp & "Typically a liability or reserve account." & moddata.smFeed
                Else
                    sTemp = sTemp & "Typically an income or expense account." & moddata.smFeed
                End If

                ' The selection-list note is shown in every mode, including import mode.
                sTemp = sTemp & cmItalic & cmFont08 & "     (if this field contains a blank value, a list of existing account number combinations will be presented for selection when entering this field for editing)" & moddata.smFeed
                sTemp = sTemp & moddata.smFeed
                ' The allocation paragraph depends only on bmAllocate. Field 10 repeats it word
                ' for word except for debit versus credit.
                If bmAllocate Then
                    sTemp = sTemp & "Allocating is applicable for all Methods except Method 4" & moddata.smFeed
                    sTemp = sTemp & "     To allocate a debit, enter an Allocation Method in the portion of the account number which is to be replaced by multiple Recipients, typically cost/revenue centers (it all depends on how you've elected to allocate)." & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                End If
                ' The Method 4 constant-value suggestion is shown for ACR, PPQ and DEQ, but never
                ' in import mode.
                If ss = "acr" OrElse ss = "ppq" OrElse ss = "deq" Then
                    ' bmSSAddNew = False is the same test as the Not bmSSAddNew used elsewhere in
                    ' this function.
                    If bmSSAddNew = False Then
                        sTemp = sTemp & "For Method 4, set to a constant value, such as:" & moddata.smFeed
                        sTemp = sTemp & "   Accrued Expenses, set to: Paid" & moddata.smFeed
                        sTemp = sTemp & "   Accrued Income, set to: Received" & moddata.smFeed
                        sTemp = sTemp & moddata.smFeed
                    End If
                End If
                ' The negative-amount instructions depend only on bmNegativeOkay. The pointer to
                ' the Help topic is added only in "A" mode.
                If bmNegativeOkay Then
                    sTemp = sTemp & "For Methods 1,2,3,5,6,7 only." & moddata.smFeed
                    sTemp = sTemp & "To treat " & saFName(4) & " as a negative value:" & moddata.smFeed
                    sTemp = sTemp & "     Enter a trailing minus (-) sign at the end of the account number." & moddata.smFeed
                    sTemp = sTemp & "     Account# 123456  " & saFName(4) & " is positive" & moddata.smFeed
                    sTemp = sTemp & "     Account# 123456- " & saFName(4) & " is negative" & moddata.smFeed
                    If sAll = "A" Then
                        sTemp = sTemp & "For an expanded discussion, click Help, Help Topics, Negative Amounts." & moddata.smFeed
                    End If
                End If
                sTemp = sTemp & moddata.smFeed
                sTemp = sTemp & "This field references Description File: General Ledger Names." & moddata.smFeed
                ' pfunHyphen is appended after each "references Description File" line.
                sTemp = sTemp & pfunHyphen()

            Case 10
                sTemp = sTemp & "The general ledger account number to be credited." & moddata.smFeed
                ' The credit-side hints mirror field 9's debit hints for the same product codes.
                ' An unknown product gets the generic asset-or-liability line.
                If ss = "acr" Then
                    sTemp = sTemp & "Typically a payable/liability account." & moddata.smFeed
                ElseIf ss = "fxq" Then
                    sTemp = sTemp & "Typically an accumulated depreciation asset account." & moddata.smFeed
                ElseIf ss = "ppq" Then
                    sTemp = sTemp & "Typically a Prepaid Expense asset account." & moddata.smFeed
                ElseIf ss = "deq" Then
                    sTemp = sTemp & "Typically an income account." & moddata.smFeed
                Else
                    sTemp = sTemp & "Typically an asset or liability account." & moddata.smFeed
                End If
                ' This blank line is always added, so for products without the ACR/PPQ block and
                ' without bmAllocate the text ends with a blank line.
                sTemp = sTemp & moddata.smFeed

                If bmAllocate Then
                    sTemp = sTemp & "Allocating is applicable for all Methods except Method 4" & moddata.smFeed
                    sTemp = sTemp & "     To allocate a credit, enter an Allocation Method in the portion of the account number which is to be replaced by multiple Recipients, typically cost/revenue centers (it all depends on how you've elected to allocate)." & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                End If
                ' Only ACR and PPQ get the Method 4 text and the Description File reference with
                ' pfunHyphen here. For other products the field 10 help ends after the allocation
                ' note, whereas field 9 always ends with the Description File reference.
                If ss = "acr" OrElse ss = "ppq" Then
                    sTemp = sTemp & "Method 4:" & moddata.smFeed
                    sTemp = sTemp & "  For Accrued Expenses, set to the payable/liability account." & moddata.smFeed
                    sTemp = sTemp & "  For Accrued Income, set to the receivable account." & moddata.smFeed
                    ' The negative Accumulated described here matches field 6's ACR/PPQ Method 4
                    ' note, which says saFName(25) becomes negative.
                    sTemp = sTemp & "  Monthly Posting will not include Method 4 records within " & saFName(14) & ".  They will never appear on the Journal Voucher as part of a posting file.  The system will set Accumulated to a negative value so as to reduce Accumulated for the applicable general ledger liability/payable or receivable account." & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                    sTemp = sTemp & "This field references Description File: General Ledger Names." & moddata.smFeed
                    sTemp = sTemp & pfunHyphen()
                End If

            Case 11
                sTemp = sTemp & sNote & moddata.smFeed
                sTemp = sTemp & "Normally contains a blank value." & moddata.smFeed
                sTemp = sTemp & "The Trial Balance sorts records and provides totals within general ledger account numbers.  The suborder of one to the other depends on the application." & moddata.smFeed
                sTemp = sTemp & moddata.smFeed
                ' The Group Key adds a third level of totals besides the two general ledger
                ' account levels described in the preceding sentence.
                sTemp = sTemp & "Placing a value in the General Ledger Group Key provides a third level of totals containing General Ledger Debit AND General Ledger Credit accounts." & moddata.smFeed
                sTemp = sTemp & "     Example:" & moddata.smFeed
                sTemp = sTemp & "     Perhaps you have multiple Credit accounts representing 3 regions.  By placing the Credit account base number in General Ledger Group Key, you can obtain a total for the 3 regions." & moddata.smFeed

                ' Exact-case test on smAPPU. A lower-case "fxq" misses this line even though the
                ' ss-based branches treat it as FXQ.
                If smAPPU = "FXQ" Then
                    sTemp = sTemp & "Although not necessary to do so, this field could contain the capitalized asset account." & moddata.smFeed
                End If
                sTemp = sTemp & moddata.smFeed
                ' Field 11 always ends with the General Ledger Names reference and pfunHyphen, as
                ' field 9 does.
                sTemp = sTemp & "This field references Description File: General Ledger Names." & moddata.smFeed
                sTemp = sTemp & pfunHyphen()

            Case 12
                ' Field 12 is required for Methods 3 and 7 and computed for Methods 1 and 2. For
                ' the remaining Methods it serves only as a review date, as the text further down
                ' says.
                sTemp = sTemp & "Required for Method 3 or 7, as a Maturity Date." & moddata.smFeed
                sTemp = sTemp & "Methods 1, 2:" & moddata.smFeed
                sTemp = sTemp & "     The program calculates a " & saFName(12) & " by adding Term to Begin Date or, if in use, the corresponding Alternate fields." & moddata.smFeed
                ' The verification note appears for every mode other than "A", including "I".
                If sAll <> "A" Then
                    sTemp = sTemp & "     The calculation is performed during the verification process." & moddata.smFeed
                End If
                sTemp = sTemp & moddata.smFeed
                sTemp = sTemp & "Methods 3, 7 (Date to Date calculations):" & moddata.smFeed
                sTemp = sTemp & "     This is the TO Date (not Through) for which calculations will be performed." & moddata.smFeed
                sTemp = sTemp & "          The TO date is not included in calculations." & moddata.smFeed
                sTemp = sTemp & "          No " & modAmoType & " will occur if the TO date is equal to the Begin date, allowing you to create the record but not recognize anything until actual dates are known." & moddata.smFeed
                ' The TO date itself is excluded, so setting it to the 1st of the following month
                ' makes the last day of the final month the last included day.
                sTemp = sTemp & "     To recognize an entire final month, set to the 1st of the following month." & moddata.smFeed
                ' Worked reading: a Begin Date on the 5th and a TO date on the 6th cover one day,
                ' the Begin day itself, so the whole saFName(4) falls in the Begin month.
                sTemp = sTemp & "     To recognize all " & saFName(4) & " in the Begin month, set to 1 day greater than Begin day." & moddata.smFeed
                If sAll = "A" Then
                    sTemp = sTemp & sNote1
                Else
                    sTemp = sTemp & sNote2
                End If
                sTemp = sTemp & moddata.smFeed
                sTemp = sTemp & "For all other Methods, this is a Review/Tickler file date." & moddata.smFeed
                sTemp = sTemp & moddata.smFeed
                sTemp = sTemp & "The " & saFName(12) & " report lists records falling within a requested future date, such as the end of next month." & moddata.smFeed

            ' Fields 13, 14 and 15 share one text. saFName(ifield) names both the report and the
            ' Description File, so each field reads differently.
            Case 13, 14, 15
                sTemp = sTemp & sNote & moddata.smFeed
                sTemp = sTemp & "A user defined code to group this record with similar records on the " & saFName(ifield) & " Report." & moddata.smFeed
                sTemp = sTemp & moddata.smFeed
                sTemp = sTemp & "Other reports can also be created, such as the New Records Report or even the Trial Balance, wherein the contents will only include one or more requested " & saFName(ifield) & " values." & moddata.smFeed
                sTemp = sTemp & moddata.smFeed
                sTemp = sTemp & "This field references Description File: " & saFName(ifield) & "." & moddata.smFeed
                ' pfunHyphen closes the text for each of the three fields, as it does after every
                ' Description File reference in this function.
                sTemp = sTemp & pfunHyphen()

            Case 16
                ' sNote is appended before the product Select, so every product sees the optional
                ' notice even when no product text follows.
                sTemp = sTemp & sNote & moddata.smFeed
                ' Matches smAPPU exactly. ACR, or any code other than upper-case FXQ, PPQ and DEQ,
                ' gets only sNote for this field.
                Select Case smAPPU
                    Case "FXQ"
                        ' FXQ treats field 16 as a physical tag number rather than a grouping
                        ' code, so it gets no Description File reference and no pfunHyphen.
                        sTemp = sTemp & "Any tag number assigned/affixed to the physical item." & moddata.smFeed

                    Case "PPQ", "DEQ"
                        ' PPQ and DEQ reuse the grouping text of fields 13 to 15 verbatim, keyed
                        ' by saFName(ifield). A wording change there should be copied here and in
                        ' field 17.
                        sTemp = sTemp & "A user defined code to group this record with similar records on the " & saFName(ifield) & " Report." & moddata.smFeed
                        sTemp = sTemp & moddata.smFeed
                        sTemp = sTemp & "Other reports can also be created, such as the New Records Report or even the Trial Balance, wherein the contents will only include one or more requested " & saFName(ifield) & " values." & moddata.smFeed
                        sTemp = sTemp & moddata.smFeed
                        sTemp = sTemp & "This field references Description File: " & saFName(ifield) & "." & moddata.smFeed
                        sTemp = sTemp & pfunHyphen()
                End Select

            Case 17
                sTemp = sTemp & sNote & moddata.smFeed
                ' Same exact-case selection as field 16. Codes other than FXQ, PPQ and DEQ get
                ' only sNote.
                Select Case smAPPU
                    Case "FXQ"
                        ' The FXQ text for field 17 names the Location Report and the Locations
                        ' file literally instead of using saFName(ifield), so a changed caption
                        ' does not alter it.
                        sTemp = sTemp & "'Where' the item is physically located." & moddata.smFeed
                        sTemp = sTemp & "Normally, this value will be a branch or department number or might be a user defined code, any of which will group this record with similar records on the Location Report." & moddata.smFeed
                        sTemp = sTemp & moddata.smFeed
                        sTemp = sTemp & "Other reports can also be created, such as the New Records Report or even the Trial Balance, wherein the contents will only include one or more requested Location Codes." & moddata.smFeed
                        sTemp = sTemp & moddata.smFeed
                        sTemp = sTemp & "This field references Description File: Locations'" & moddata.smFeed
                        sTemp = sTemp & pfunHyphen()
                    Case "PPQ", "DEQ"
                        sTemp = sTemp & "A user defined code to group this record with similar records on the " & saFName(ifield) & " Report." & moddata.smFeed
                        sTemp = sTemp & moddata.smFeed
                        sTemp = sTemp & "Other reports can also be created, such as the New Records Report or even the Trial Balance, wherein the contents will only include one or more requested " & saFName(ifield) & " values." & moddata.smFeed
                        sTemp = sTemp & moddata.smFeed
                        sTemp = sTemp & "This field references Description File: " & saFName(ifield) & "." & moddata.smFeed
                        sTemp = sTemp & pfunHyphen()
                End Select

            Case 18
                ' sNote ends with smFeed, so this sentence starts on its own line directly below
                ' it.
                sTemp = sTemp & sNote & "Not valid for Methods 4,5.  Normally contains a blank value." & moddata.smFeed
                sTemp = sTemp & moddata.smFeed
                ' In import mode the field 18 help explains how imported balances map to Alternate
                ' Begin Date. Otherwise it lists the three record situations.
                If bmSSAddNew Then
                    ' The import-mode help for field 18 uses saFName(26) as the name of the
                    ' imported remaining balance. It builds the term "<caption> Begin Date" from
                    ' it and then equates that with Alternate Begin Date.
                    sTemp = sTemp & saFName(26) & " Begin Date is used when " & saFName(26) & "s are being imported AND the " & saFName(26) & "s are not ""as of"" last month." & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                    sTemp = sTemp & "In this system, " & saFName(26) & " Begin Date is actually called Alternate Begin Date, which instructs the system when to begin calculating " & modAmoType & " using " & saFName(26) & " (our " & saFName(19) & ") over the Remaining Term (our Alternate Term)." & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                    sTemp = sTemp & cmBold & "If " & saFName(26) & " is being imported, either:" & moddata.smFeed
                    ' Option 1 is the blank-column case; the next line shows the date the system
                    ' fills in, derived from smDate.
                    sTemp = sTemp & "     1) Leave this column blank if " & saFName(26) & "s are as of last month." & moddata.smFeed
                    ' smDate is cut by position: characters 0 to 2 are kept, "01" replaces
                    ' characters 3 and 4, and the rest from index 5 is kept. A value shaped
                    ' "MM/DD/YYYY" therefore becomes "MM/01/YYYY", and any other layout produces a
                    ' wrong date in the text. A value shorter than 5 characters throws here,
                    ' outside the Try, so the whole help call fails.
                    sTemp = sTemp & "          The system will automatically insert " & smDate.Substring(0, 3) & "01" & smDate.Substring(5) & " into the Alternate Begin Date field." & moddata.smFeed
                    sTemp = sTemp & cmBold & "       or" & moddata.smFeed
                    ' Option 2 covers balances stated as of any month other than last month.
                    sTemp = sTemp & "     2) If " & saFName(26) & " is as of any period other than last month (past, current or future) and your spreadsheet does not contain a column with an appropriate " & saFName(26) & " Begin Date, please edit the Default Record." & moddata.smFeed
                    sTemp = sTemp & "          In the Default Record Alternate Begin Date:" & moddata.smFeed
                    sTemp = sTemp & "             Enter the M/1/YYYY date that immediately follows the " & saFName(26) & " ""as of"" month." & moddata.smFeed
                    ' Worked example: a balance as of 6/30 of smYear goes with Alternate Begin
                    ' Date 7/1 of the same year, the first of the month after the "as of" month.
                    sTemp = sTemp & "                 If " & saFName(26) & " is as of 6/30/" & moddata.smYear & ", enter 7/1/" & moddata.smYear & "." & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                    ' The blank-value caution applies when nothing is left to recognize, so no
                    ' Alternate Begin Date is needed.
                    sTemp = sTemp & "Caution:  If all " & modAmoType & " has already been taken, this field must contain a blank value." & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed

                Else
                    ' Outside import mode the text lists three situations. The second and third
                    ' point to saFName(19) and Alternate Term, the subjects of fields 19 and 20.
                    sTemp = sTemp & "Used for one of three situations:" & moddata.smFeed
                    sTemp = sTemp & "1) New record:" & moddata.smFeed
                    sTemp = sTemp & "     If a date in this field is next month or greater, " & modAmoType & " for a new record will be deferred until this month.  Do not enter any " & saFName(19) & " or Alternate Term values." & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                    sTemp = sTemp & "2) Converted record:" & moddata.smFeed
                    sTemp = sTemp & "     This is the month AFTER the conversion " & saFName(26) & " was calculated.  Conversion " & saFName(26) & " should be entered in " & saFName(19) & " and the remaining term in Alternate Term." & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                    sTemp = sTemp & "3) Existing record:" & moddata.smFeed
                    sTemp = sTemp & "     A receipt, disbursment or other action occurred requiring the need for " & saFName(19) & " and Alternate Term values." & moddata.smFeed
                    If sAll = "A" Then
                        sTemp = sTemp & sNote1
                    Else
                        sTemp = sTemp & sNote2
                    End If
                    sTemp = sTemp & moddata.smFeed

                    ' The manual steps appear only in "A" mode. In other modes the help ends after
                    ' the Adjustment note and its line feed.
                    If sAll = "A" Then
                        sTemp = sTemp & "To adjust manually (not recommended):" & moddata.smFeed
                        ' The October example ties to the dates below: if October is unposted, use
                        ' 10/01; if it is posted, use 11/01, both in smYear.
                        sTemp = sTemp & "Example: Current date = October 26, " & moddata.smYear & moddata.smFeed
                        sTemp = sTemp & "     1) October's " & modAmoType & " has not been posted." & moddata.smFeed
                        sTemp = sTemp & "       This date should be 10/01/" & moddata.smYear & moddata.smFeed
                        sTemp = sTemp & "     2) October's " & modAmoType & " has been posted." & moddata.smFeed
                        sTemp = sTemp & "       This date should be 11/01/" & moddata.smYear & moddata.smFeed
                        ' The closing pointer refers to fields 19 and 20, whose "A" mode help
                        ' holds the matching manual steps.
                        sTemp = sTemp & "  Then review Help on the other two Alternate fields." & moddata.smFeed
                    End If
                End If

            Case 19
                ' Import mode is tested before the product code, so ACR in import mode gets the
                ' import text rather than the ACR text.
                If bmSSAddNew Then
                    ' Here saFName(26) is the spreadsheet's remaining-balance column, which is
                    ' stored in this system's saFName(19) field.
                    sTemp = sTemp & saFName(26) & " will be placed into our field " & saFName(19) & "." & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                    sTemp = sTemp & "To have all records recalculated from day one using original information, leave this column blank." & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                    sTemp = sTemp & "If " & saFName(26) & " (" & saFName(19) & ") is imported:" & moddata.smFeed
                    sTemp = sTemp & "     " & modAmoType & " calculations will commence as of the " & saFName(26) & " Begin Date (our Alternate Begin Date) over the Remaining Term (our Alternate Term)." & moddata.smFeed
                    sTemp = sTemp & "Tip:  Both Alternate Begin Date and Alternate Term can be assigned by the system." & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                    ' The worked figures must stay consistent: 10,000.00 − 7,000.00 = 3,000.00.
                    ' For FXQ a clause is inserted before the closing period, so the period and
                    ' line feed are appended separately afterwards.
                    sTemp = sTemp & "It should be noted that the system automatically adds any difference between " & saFName(4) & " and " & saFName(19) & " to Accumulated.  For example, if a record's " & saFName(4) & " is 10,000.00 and it's imported " & saFName(26) & " is 7,000.00, then Accumulated will initially equal 3,000.00, regardless of the record's Begin Date, Term or any other factor"
                    ' Exact-case test on smAPPU, unlike the ss tests elsewhere in this field.
                    If smAPPU = "FXQ" Then
                        ' The Salvage clause pairs with field 4's FXQ wording, where the funded
                        ' amount includes salvage value.
                        sTemp = sTemp & " (it is assumed that " & saFName(26) & " contains any Salvage Value)"
                    End If
                    sTemp = sTemp & "." & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed

                ElseIf ss = "acr" Then
                    ' In the ACR branch outside import mode, sNote is followed directly by the
                    ' Methods restriction. The new-record value is given as 0.00 here, while the
                    ' non-ACR branch below says blank.
                    sTemp = sTemp & sNote & "Not valid for Methods 4,5." & moddata.smFeed
                    sTemp = sTemp & "To be honored, Alternate Begin Date must have a value." & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                    sTemp = sTemp & "1) New record: Value = 0.00" & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                    sTemp = sTemp & "2) Converted record:" & moddata.smFeed
                    sTemp = sTemp & "     This field should be the record's " & saFName(26) & " as of the month preceding Alternate Begin Date." & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                    sTemp = sTemp & "3) Existing record:" & moddata.smFeed
                    If sAll = "A" Then
                        sTemp = sTemp & sNote1
                    Else
                        sTemp = sTemp & sNote2
                    End If
                    sTemp = sTemp & moddata.smFeed

                    ' The ACR manual steps speak of the total amount to accrue. The non-ACR branch
                    ' below gives the same three patterns as a credit, an extra disbursement and
                    ' an early write-off.
                    If sAll = "A" Then
                        sTemp = sTemp & "Or, to adjust these fields manually (not recommended):" & moddata.smFeed
                        sTemp = sTemp & "1. DECREASE the total amount to accrue:" & moddata.smFeed
                        sTemp = sTemp & "     Decrease " & saFName(4) & " by the reduction." & moddata.smFeed
                        sTemp = sTemp & "     Set Alternate Begin Date to 1st of current month or" & moddata.smFeed
                        sTemp = sTemp & "        if Monthly Posting has occurred, the 1st of next month." & moddata.smFeed
                        ' Worked case: a most recent saFName(26) of 5,000.00 and a decrease of
                        ' 1,000.00 give a saFName(19) of 4,000.00, with Amount reduced by the same
                        ' 1,000.00.
                        sTemp = sTemp & "        Set " & saFName(19) & " to most recent " & saFName(26) & " MINUS the decrease." & moddata.smFeed
                        sTemp = sTemp & "        Set Alternate Term to remaining months (Months To Go)." & moddata.smFeed
                        sTemp = sTemp & "     For Method 3 or 7, Review/Maturity Date needs to be reviewed and changed, if necessary." & moddata.smFeed
                        sTemp = sTemp & moddata.smFeed
                        sTemp = sTemp & "2. INCREASE the total amount to accrue:" & moddata.smFeed
                        sTemp = sTemp & "     Increase " & saFName(4) & " by the increase." & moddata.smFeed
                        sTemp = sTemp & "     Set Alternate Begin Date to 1st of current month or" & moddata.smFeed
                        sTemp = sTemp & "        if Monthly Posting has occurred, the 1st of next month." & moddata.smFeed
                        ' Worked case for an increase: a most recent balance of 5,000.00 plus an
                        ' increase of 1,000.00 gives 6,000.00.
                        sTemp = sTemp & "        Set " & saFName(19) & " to most recent " & saFName(26) & " PLUS the increase." & moddata.smFeed
                        sTemp = sTemp & "        Set Alternate Term to remaining months." & moddata.smFeed
                        sTemp = sTemp & "     For Method 3 or 7, Review/Maturity Date needs to be reviewed and changed, if necessary." & moddata.smFeed
                        sTemp = sTemp & moddata.smFeed
                        sTemp = sTemp & "3. Want to fully accrue sooner than anticipated:" & moddata.smFeed
                        sTemp = sTemp & "     Set Alternate Begin Date to 1st of current month or," & moddata.smFeed
                        sTemp = sTemp & "        if Monthly Posting has occurred, the 1st of next month." & moddata.smFeed
                        sTemp = sTemp & "     Set " & saFName(19) & " to most recent " & saFName(26) & "." & moddata.smFeed
                        ' An Alternate Term of 1 puts the whole remaining balance into the
                        ' Alternate Begin month. For Methods 3 and 7, a TO date one day later has
                        ' the same effect, matching field 12's Begin-month rule.
                        sTemp = sTemp & "     Set Alternate Term to 1 or, if Method 3 or 7, set Review/Maturity date to 1 day greater than Alternate Begin Date." & moddata.smFeed
                    End If

                Else
                    sTemp = sTemp & sNote & "Not valid for Methods 4,5." & moddata.smFeed
                    sTemp = sTemp & "To be honored, Alternate Begin Date must have a value." & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                    ' Non-ACR products describe a new record's value as blank rather than 0.00.
                    sTemp = sTemp & "1) New record: value = blank (no value)" & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                    sTemp = sTemp & "2) Converted record: This field should contain the record's " & saFName(26) & " as of the month preceding Alternate Begin Date." & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                    sTemp = sTemp & "3) Existing record:" & moddata.smFeed
                    If sAll = "A" Then
                        sTemp = sTemp & sNote1
                    Else
                        sTemp = sTemp & sNote2
                    End If
                    sTemp = sTemp & moddata.smFeed

                    If sAll = "A" Then
                        sTemp = sTemp & "Or, to adjust these fields manually (not recommended):" & moddata.smFeed
                        sTemp = sTemp & "1. Credit or refund received:" & moddata.smFeed
                        sTemp = sTemp & "     Reduce " & saFName(4) & " by the credit." & moddata.smFeed
                        sTemp = sTemp & "     Set Alternate Begin Date to 1st of current month or, if Monthly Posting has occurred, the 1st of next month." & moddata.smFeed
                        ' Worked case: a Monthly Posting balance of 8,000.00 and a credit of
                        ' 500.00 give 7,500.00 here, with Amount reduced by the same 500.00.
                        sTemp = sTemp & "     Set " & saFName(19) & " to most recent Monthly Posting " & saFName(26) & " MINUS the credit." & moddata.smFeed
                        sTemp = sTemp & "     Set Alternate Term to remaining months (Months To Go)." & moddata.smFeed
                        sTemp = sTemp & "     For Method 3 or 7, Review/Maturity Date is probably okay." & moddata.smFeed
                        sTemp = sTemp & moddata.smFeed
                        sTemp = sTemp & "2. Extra funds disbursed:" & moddata.smFeed
                        sTemp = sTemp & "     Increase " & saFName(4) & " by the disbursement." & moddata.smFeed
                        sTemp = sTemp & "     Set Alternate Begin Date to 1st of current month or, if Monthly Posting has occurred, the 1st of next month." & moddata.smFeed
                        ' Worked case for a disbursement: a balance of 8,000.00 plus 500.00
                        ' disbursed gives 8,500.00.
                        sTemp = sTemp & "     Set " & saFName(19) & " to most recent Monthly Posting " & saFName(26) & " PLUS the disbursement amount." & moddata.smFeed
                        sTemp = sTemp & "     Set Alternate Term to remaining months." & moddata.smFeed
                        sTemp = sTemp & "     For Method 3 or 7, Review/Maturity Date is probably okay." & moddata.smFeed
                        sTemp = sTemp & moddata.smFeed
                        sTemp = sTemp & "3. Want to write it off sooner than anticipated:" & moddata.smFeed
                        sTemp = sTemp & "     Set Alternate Begin Date to 1st of current month or, if Monthly Posting has occurred, the 1st of next month." & moddata.smFeed
                        sTemp = sTemp & "     Set " & saFName(19) & " to most recent Monthly Posting " & saFName(26) & "." & moddata.smFeed
                        sTemp = sTemp & "     Set Alternate Term to 1 or, if Method 3 or 7, set Review/Maturity date to 1 day greater than Alternate Begin Date." & moddata.smFeed
                    End If

                End If

            Case 20
                sTemp = sTemp & sNote & "Not valid for Methods 3,4,5." & moddata.smFeed
                sTemp = sTemp & moddata.smFeed
                ' The month rules listed in this branch are help text only. Nothing in this
                ' function computes Alternate Term.
                If bmSSAddNew Then
                    ' The import-mode help maps the spreadsheet's Remaining Term onto Alternate
                    ' Term and explains what happens when that column is left blank.
                    sTemp = sTemp & "In this system, Remaining Term is called Alternate Term." & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                    sTemp = sTemp & cmBold & "If " & saFName(26) & "s are being imported, either:" & moddata.smFeed
                    sTemp = sTemp & "     Enter a column Letter containing a Remaining Term value." & moddata.smFeed
                    sTemp = sTemp & cmBold & "       or" & moddata.smFeed
                    sTemp = sTemp & "     Leave this column blank." & moddata.smFeed
                    ' Worked reading of the blank-column rule: with a 12-month Term, saFName(3) in
                    ' January and Alternate Begin Date in October of the same year, nine months
                    ' have expired and Alternate Term becomes 3.
                    sTemp = sTemp & "        If blank, the system will compare " & saFName(3) & " to Alternate Begin Date and determine how many months of the Term have expired (Alternate Begin Date came from your " & saFName(26) & " Begin Date column or what you entered in the Default Record)." & moddata.smFeed
                    sTemp = sTemp & "            Whatever remains will become Alternate Term." & moddata.smFeed
                    ' With the same dates and a 6-month Term, no months remain, so Alternate Term
                    ' becomes 1 and the whole saFName(19) is recognized in October.
                    sTemp = sTemp & "            If zero (0) or fewer months remain, the system will insert one (1) month into the Alternate Term field:" & moddata.smFeed
                    sTemp = sTemp & "                The entire " & saFName(26) & " (" & saFName(19) & ") will be recognized during the Alternate Begin Month." & moddata.smFeed
                    ' A Term of zero or less is a separate case. Alternate Term becomes 0, which,
                    ' as field 7 also states, means no calculation at all.
                    sTemp = sTemp & "            If Term is less than or equal to zero (0), Alternate Term will become zero (0) which instructs the system to never calculate " & modAmoType & "." & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                Else
                    ' With sNote, the blank line above and this extra feed, the non-import text
                    ' has two blank lines before its first sentence.
                    sTemp = sTemp & moddata.smFeed
                    sTemp = sTemp & "This field's value is the term for an " & saFName(19) & " and, to be honored, Alternate Begin Date must have a value." & moddata.smFeed
                    ' The 1 to 999 range and the meaning of 0 repeat the Term rules stated in
                    ' field 7.
                    sTemp = sTemp & "     1 to 999 months." & moddata.smFeed
                    sTemp = sTemp & "     0 = do not perform any calculations." & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                    sTemp = sTemp & "1) New record: Value = 0" & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                    sTemp = sTemp & "2) Converted record: The remaining Term for the " & saFName(19) & " (" & saFName(26) & ")" & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                    sTemp = sTemp & "3) Existing record:" & moddata.smFeed
                    If sAll = "A" Then
                        sTemp = sTemp & sNote1
                    Else
                        sTemp = sTemp & sNote2
                    End If
                    sTemp = sTemp & moddata.smFeed

                    If sAll = "A" Then
                        sTemp = sTemp & "Or, to adjust these fields manually (not recommended):" & moddata.smFeed
                        ' In "A" mode this text says Alternate Term overrides Term once an
                        ' Alternate Date and saFName(19) exist. Fields 27 to 29 state the same
                        ' override for their month counts.
                        sTemp = sTemp & "This field should contain a new remaining term." & moddata.smFeed
                        sTemp = sTemp & "If an Alternate Date and " & saFName(19) & " exist:" & moddata.smFeed
                        sTemp = sTemp & "    The system uses the value in this field as a term." & moddata.smFeed
                        sTemp = sTemp & "    The original Term field becomes historical in nature only." & moddata.smFeed
                        sTemp = sTemp & "    Caution: Do not leave this field as '0' except to cease " & modAmoType & "." & moddata.smFeed
                        sTemp = sTemp & "       0=Do not perform any calculations." & moddata.smFeed
                        sTemp = sTemp & moddata.smFeed
                        sTemp = sTemp & "For Method 3 or 7:  The system calculates this value." & moddata.smFeed
                        sTemp = sTemp & "For Methods 4,5:  Any value is ignored." & moddata.smFeed
                    End If
                End If

            Case 21
                sTemp = sTemp & sNote & moddata.smFeed
                sTemp = sTemp & "The date an asset was sold or disposed." & moddata.smFeed
                sTemp = sTemp & "If this field contains a value:" & moddata.smFeed
                sTemp = sTemp & "     the record will no longer appear on the Trial Balance or other reports unless the Report Options screen Disposal Through Date filter has been set to a valid range." & moddata.smFeed
                sTemp = sTemp & "To create reports for Disposed records:" & moddata.smFeed
                sTemp = sTemp & "     From the System Menu, select" & moddata.smFeed
                sTemp = sTemp & "          Disposal Report (set Disposal Date filters)" & moddata.smFeed
                sTemp = sTemp & moddata.smFeed
                sTemp = sTemp & cmRed & "Note:" & moddata.smFeed
                sTemp = sTemp & "Entering a Disposal Date effectively removes the record from reports and further depreciation." & moddata.smFeed
                ' The disposal text speaks of depreciation and Salvage Value. It is shown for
                ' every product, since field 21 has no product test.
                sTemp = sTemp & "     The system will not recognize any remaining depreciation which (also taking into consideration any Salvage Value) must be handled manually." & moddata.smFeed
                sTemp = sTemp & "To have the software write-off and recognize remaining depreciation during Monthly Posting:" & moddata.smFeed
                sTemp = sTemp & "     On the Field Editing screen, select icon ""Adjustment *F8""." & moddata.smFeed
                sTemp = sTemp & "     Set remaining Term to 1 month (which the software will place into Alternate Term)." & moddata.smFeed
                sTemp = sTemp & "     After making the Adjustment, the software will set Alternate Amount Begin Date, Alternate Amount and Alternate Term" & moddata.smFeed
                ' Salvage moves into Alternate Amount so the final posting recognizes it too. For
                ' example, an Alternate Amount of 900.00 with a Salvage Value of 100.00 becomes
                ' 1,000.00, with Salvage set to 0.00.
                sTemp = sTemp & "           If the record has any Salvage Value, set Salvage Value to 0.00 and increase Alternate Amount by Salvage Value." & moddata.smFeed
                sTemp = sTemp & "     The software will recognize Alternate Amount when Monthly Posting is run for the current month." & moddata.smFeed
                sTemp = sTemp & "     Next month, the Disposal Date can be set to next month (see the following)." & moddata.smFeed
                sTemp = sTemp & "     However, it is recommended the Disposal Date not be used.  Instead, allow the asset to remain active and delete it after the end of the fiscal year.  An entry into the record's Notes file can log the disposal action." & moddata.smFeed
                ' The filter value 1 matches the one-month Alternate Term set by the write-off
                ' steps above.
                sTemp = sTemp & "          To create a list of assets which were ""written off"" during the year, run a report, select ""Alternate Term"" as a field filter and enter a filter value of ""1""." & moddata.smFeed

            Case 22
                sTemp = sTemp & sNote & moddata.smFeed
                ' A gain is written as a plain number and a loss with a leading minus, as the two
                ' sample lines show.
                sTemp = sTemp & "If the asset has been disposed, this value represents any gain or, if preceded by a '-' sign, loss." & moddata.smFeed
                sTemp = sTemp & "Example:" & moddata.smFeed
                sTemp = sTemp & "    Gain  1,234.56" & moddata.smFeed
                sTemp = sTemp & "    Loss  -1,234.56" & moddata.smFeed
                sTemp = sTemp & moddata.smFeed
                ' Field 22 depends on field 21: a gain or loss counts only once Disposal Date
                ' holds a value.
                sTemp = sTemp & "For a value in this field to be active, Disposal Date must contain a value." & moddata.smFeed
                sTemp = sTemp & "     See Disposal Date field documentation for creating reports." & moddata.smFeed

            Case 23
                ' Field 23 has no sNote and no import or product branch; only "A" mode adds the
                ' Adjustment remark below.
                sTemp = sTemp & "For all Methods, this date is set by the system during Monthly Posting and is the last day of the Calculation month for the most recently run Monthly Posting report." & moddata.smFeed
                If sAll = "A" Then
                    ' The Adjustment remark is shown only in "A" mode, in small italic type.
                    sTemp = sTemp & cmItalic & cmFont08 & "(An Adjustment temporarily changes this value to the 1st day of the calculation month)" & moddata.smFeed
                End If

            Case 24
                sTemp = sTemp & sNote
                ' Field 24 holds the month's recognized amount, field 25 the accumulated amount
                ' and field 26 the amount yet to be recognized. All three mention Adjustment *F8
                ' updates only in "A" mode.
                sTemp = sTemp & "Value = the amount recognized for the Monthly Posting Calculation month." & moddata.smFeed
                ' This blank line sits outside the If, so field 24 ends with a blank line in every
                ' mode. Fields 25 and 26 add their blank line only in "A" mode.
                sTemp = sTemp & moddata.smFeed

                If sAll = "A" Then
                    sTemp = sTemp & "This field is also updated by Adjustment *F8." & moddata.smFeed
                    sTemp = sTemp & moddata.smFeed
                End If

            Case 25
                sTemp = sTemp & sNote
                sTemp = sTemp & "Value = the accumulated amount through and including the last day of a report Calc Through Month or here, the Monthly Posting date." & moddata.smFeed

                If sAll = "A" Then
                    sTemp = sTemp & moddata.smFeed
                    sTemp = sTemp & "This field is also updated by Adjustment *F8." & moddata.smFeed
                End If

            Case 26
                sTemp = sTemp & sNote
                ' saFName(4) names what is being recognized, so this line reads as the part of the
                ' Amount still to come.
                sTemp = sTemp & "Value = " & saFName(4) & " yet to be recognized, as of (through) the latest Monthly Posting date." & moddata.smFeed
                sTemp = sTemp & "     (temporarily changed if the record was Adjusted)" & moddata.smFeed
                sTemp = sTemp & moddata.smFeed
                ' saFName(23) is the caption of field 23, the last Monthly Posting date. When it
                ' is blank, this value is projected to the end of last month.
                sTemp = sTemp & "If " & saFName(23) & " is blank, " & saFName(26) & " field will be calculated as of the end of last month during a projection or upon exiting." & moddata.smFeed

                If sAll = "A" Then
                    sTemp = sTemp & moddata.smFeed
                    sTemp = sTemp & "This field is also updated by Adjustment *F8." & moddata.smFeed
                End If

            Case 27
                sTemp = sTemp & sNote
                ' Months Taken, Months To Go and Months Past all start from Term and Begin Date,
                ' and all switch to Alternate Term and Alternate Date when those are set.
                sTemp = sTemp & "Value = number of months the record is into its term, based upon:" & moddata.smFeed
                sTemp = sTemp & "    [Term in Months] and [Begin Date]." & moddata.smFeed
                sTemp = sTemp & "       (temporarily changed if the record was Adjusted)" & moddata.smFeed
                sTemp = sTemp & "    Overridden by [Alternate Term] and [Alternate Date]." & moddata.smFeed
                sTemp = sTemp & "Months Taken = [Term] - ((Calc Thru month - [Date] month) + 1)" & moddata.smFeed
                sTemp = sTemp & "A negative result sets Months Taken = [Term]." & moddata.smFeed

            Case 28
                sTemp = sTemp & sNote
                sTemp = sTemp & "Value = number of months remaining, based upon:" & moddata.smFeed
                sTemp = sTemp & "     [Term in Months] and [Begin Date]." & moddata.smFeed
                sTemp = sTemp & "        (temporarily changed if the record was Adjusted)" & moddata.smFeed
                sTemp = sTemp & "     Overridden by [Alternate Term] and [Alternate Date]." & moddata.smFeed
                ' Worked case: a Term of 12 and 4 Months Taken give 8 Months To Go. A Months Taken
                ' above 12 would make the result negative, which the text says becomes 0.
                sTemp = sTemp & "Months To Go = [Term] - Months Taken." & moddata.smFeed
                sTemp = sTemp & "If result is negative, value is set to zero." & moddata.smFeed
                ' Field 7 weights terms by saFName(4), the Amount, while this line weights them by
                ' saFName(26), the amount still to be recognized.
                sTemp = sTemp & "The Trial Balance calculates $Weighted Terms To Go for Methods 1,2,3,6,7 at the Sub and Grand Total levels using " & saFName(26)
                ' Same mid-sentence FXQ insertion as field 7. The line feed comes only with the
                ' closing part below.
                If ss = "fxq" Then
                    sTemp = sTemp & " (minus any Salvage)"
                End If
                sTemp = sTemp & " and the value in this field." & moddata.smFeed

                ' Unlike fields 25 and 26, field 28 has no blank line before its "A" mode
                ' Adjustment sentence.
                If sAll = "A" Then
                    sTemp = sTemp & "This field is also updated by Adjustment *F8." & moddata.smFeed
                End If

            Case 29
                sTemp = sTemp & sNote
                sTemp = sTemp & "Value = number of months past the term's expiration, based upon:" & moddata.smFeed
                sTemp = sTemp & "     [Term in Months] and [Begin Date]." & moddata.smFeed
                sTemp = sTemp & "       (temporarily changed if the record was Adjusted)" & moddata.smFeed
                sTemp = sTemp & "     Overridden by [Alternate Term] and [Alternate Date]." & moddata.smFeed
                ' This formula text matches field 27's expression, but the negative-result rules
                ' differ. Field 27 sets Months Taken to Term, while this field sets the value to
                ' zero.
                sTemp = sTemp & "Months Past = [Term] - ((Calc Thru month - [Date] month) + 1)" & moddata.smFeed
                sTemp = sTemp & "     unless the result is negative, in which case value is set to zero." & moddata.smFeed

            Case 30
                ' Field 30 has no sNote and no mode or product test, so the same ID text appears
                ' in every case.
                sTemp = sTemp & "Length up to 12 (if imported from a spreadsheet, dashes (-) and periods (.) will be removed by system to create a pure number)." & moddata.smFeed
                sTemp = sTemp & "A sequentially incremented IDentification number." & moddata.smFeed
                sTemp = sTemp & "     Minimum value = 1" & moddata.smFeed
                ' 999999999999 is twelve nines, the largest number that fits the 12-position
                ' length stated on the first line.
                sTemp = sTemp & "     Maximum value = 999999999999 (12 positions)." & moddata.smFeed
                sTemp = sTemp & "     (999999999999 if imported)" & moddata.smFeed
                sTemp = sTemp & "Normally assigned by this system.  Unique numbers can be imported from a spreadsheet (a Fixed Asset record might import Tag Number into both Tag Number and ID fields)." & moddata.smFeed

            ' Any ifield outside 1 to 30, including 0 and negative numbers, lands here. The PPQ
            ' lookup above has already run for that value.
            Case Else
                ' ifield is turned into its decimal text by concatenation. In import mode this
                ' line follows the caption header and any PPQ header added above.
                sTemp = sTemp & "No Help on file for Field: " & ifield & moddata.smFeed
        End Select

        ' The result always ends with a smFeed line break, unless ifield fell into a case that
        ' appended nothing.
        Return sTemp

    End Function

End Module
