' Handles entry, validation, coloring and help text for a form whose fields are numbered text
' boxes held in alBoxes. Entering a field (psubEnterAField) highlights it, may offer a picker of
' general ledger account sets, and builds rich-text help with psubFieldHelp. Leaving it
' (psubLeaveAField) validates through pfunTestAField, which stores an error code in column 3 of
' aDataTypeList. A valid value is then committed to aRestoreValues and dependent displays are
' recalculated. Shared state includes imCurrent, imError, aRestoreValues as the last accepted
' value per field, and iJustDidField, which stops help being rebuilt for the same field twice in a
' row.
Partial Public Class FieldsABC
    Inherits MasterForm


    ' Amortize Runner module variables


    ' and column 3 for any error indication (0 = none)



    ' Amortize Runner Procedures

    Private Sub psubFieldHelp(ByVal iDisplay As Integer)

        ' k collects rich-text markup (cmBold, cmRed, smFeed and similar codes) that is rendered
        ' into RTB1 near the end of the method.
        Dim k As String
        Dim bBoldLine As Boolean


        If Me.LV1.Visible Then
            PsubF5Clear()
        End If

        ' Leaving early when this field's help was the last one built keeps an error message
        ' already shown in RTB1 from being overwritten; psubEnterAField sets iJustDidField to 0
        ' for a field in error so its help is always rebuilt.
        If iDisplay = iJustDidField Then
            'User hits fld fld then Enter - covers up a previous error message - shows up 1. due to revert and 2. due to enter
            Exit Sub
        End If

        bBoldLine = False


        If aDataTypeList(iDisplay, 0) = 2 Then
            If (iDisplay <> 23) Then
                If iDisplay = 12 And Trim(tboxMethod.Text) < "3" Then
                    bBoldLine = False
                End If
            End If
        End If


        ' Field numbers outside 1 to iBoxCount leave the help panel as it was.
        If iDisplay < 1 Or iDisplay > iBoxCount Then
            Exit Sub 'try to prevent error thrown by VB
        End If


        k = ""

        ' The Monthly Posting caution is prepended only when tboxCalcDate has a value, the field
        ' has no error and the method is not 5, and then only for fields 3 to 8, 12 and 18 to 20.
        If Trim(tboxCalcDate.Text) = "" Then
        Else
            If aDataTypeList(iDisplay, 3) = 0 Then

                If tboxMethod.Text <> "5" Then
                    Select Case iDisplay
                        Case 3, 4, 5, 6, 7, 8, 12, 18, 19, 20  'Problems occur when record has been through Monthly Posting and had amo activity posted
                            k = cmRed & cmBold & "Caution:" & smFeed
                            k = k & "This record appears to have been through Monthly Posting and had some " & modAmoType & " posted to the general ledger." & smFeed

                            k = k & "Changing this field value will most likely affect prior " & modAmoType & " and current " & saFName(26) & ".  Certain field values need to be changed using ""Adjustment F8"" or after using ""Adjustment F8"" with a " & saFName(4) & " adjustment of ""0.00"" to bring the record current utilizing the Alternate fields." & smFeed
                            k = k & "Always verify the above " & modAmoType & " schedule is displaying the intended result and, if unsure, Escape from this screen." & smFeed

                            k = k & smFeed
                        Case Else

                    End Select
                End If
            End If
        End If

        ' The field title in large bold green follows any caution text.
        k = k & cmBold & cmFont12 & cmGreen & saFName(iDisplay) & smFeed

        If bBoldLine Then
            k = k & smFeed & smFeed & smFeed
        End If

        ' A nonzero error code picks its message from modErrorMessage; field 4 with code 3 also
        ' explains how to get negative amounts with a trailing "-" on the saFName(9) account
        ' number.
        If aDataTypeList(iDisplay, 3) > 0 Then
            k = k & cmBold & cmRed & "Error: " & modErrorMessage(aDataTypeList(iDisplay, 3)) & smFeed
            If iDisplay = 4 And aDataTypeList(iDisplay, 3) = 3 Then
                k = k & "Negative " & modAmoType & " can be accomplished utilizing " & saFName(9) & "." & smFeed
                k = k & "Set " & saFName(4) & " to a postive value." & smFeed
                k = k & "Place a trailing ""-"" sign at end of account number, such as 12345-" & smFeed
                k = k & "     After account number has been entered with the ""-"", amortization activity will be negative." & smFeed
                k = k & cmItalic & cmFont08 & "(the reason " & saFName(4) & " must be postive has to do when using ""F8 Adjustment Screen"" where it will be much easier to Increase or Decrease an amount after " & modAmoType & " has commenced if all values are presented as positive numbers)" & smFeed
                k = k & "For more on this, see Negative " & saFName(4) & " (below)." & smFeed
            End If
            k = k & cmBold & cmRed & "Please correct the value, then Tab to retest." & smFeed
            k = k & smFeed
        End If


        If bIAmDefault Then
            k = k & "     - Editing Default Record values -" & smFeed
            k = k & smFeed
        End If

        ' On the Default Record, field 1 discards the text built so far (k is reassigned, not
        ' appended to) and shows either general Default Record help or AutoPaste instructions,
        ' then adds the field title again.
        If bIAmDefault Then
            If iDisplay = 1 Then

                If Not bmSetupEditAutoPasteIsActive Then
                    'Don't overwrite the "Temporarily editing Default Record values for AutoPaste" information with this general info
                    k = cmBold & "Default Record and default field values:" & smFeed
                    k = k & "The Default Record stores new record field values.  In your operation, Term, General Ledger account numbers and other fields might frequently have the same value." & smFeed
                    k = k & "     When adding a new record using F6, field values in the new record are prefilled with the same values in the Default record.  Exceptions can then be edited accordingly." & smFeed
                Else

                    k = cmBold & "Temporarily editing Default Record values for AutoPaste" & smFeed
                    k = k & "To activate AutoPaste:" & smFeed
                    k = k & "Establish a value (blank or no value is valid) AND click field number row in above list." & smFeed
                    k = k & "To click multiple fields, hold down the Ctrl key." & smFeed
                    k = k & smFeed
                    k = k & "To deactivate AutoPaste:" & smFeed
                    k = k & "   Click ""None"" in the above list or" & smFeed
                    k = k & "   Close the Record Listing screen." & smFeed

                End If

                k = k & smFeed
                k = k & cmBold & cmFont12 & cmGreen & saFName(iDisplay) & smFeed



            End If
        End If


        Dim saveval As Boolean
        ' bmSSAddNew is cleared only for the ModCustomerFunFIeldHelp call and then restored, so
        ' the help text is built as if no record were being added, while later code still sees the
        ' original flag.
        saveval = bmSSAddNew
        bmSSAddNew = False
        k = k & ModDocumentation.ModCustomerFunFIeldHelp(iDisplay, "A")


        bmSSAddNew = saveval

        ' Only fields below 23 get the data-type description from moddataType.
        If iDisplay < 23 Then
            k = k & smFeed & moddataType(aDataTypeList(iDisplay, 0))
        End If


        k = k & "Short name: " & saShortFName(iDisplay) & smFeed


        ' sThisFieldHelp keeps the standard help text, so the demo note below changes only what
        ' RTB1 displays.
        sThisFieldHelp = k

        ' For field 1 in a short file with imWhat 1, the displayed text is rebuilt from scratch as
        ' a demo note.
        If iDisplay = 1 And bShortFile And imWhat = 1 Then


            k = cmBold & cmFont12 & cmGreen & saFName(iDisplay) & smFeed
            k = k & "Primary description for this record." & smFeed

            k = k & smFeed

            k = k & cmBold & cmFont12 & cmRed & "Demo Note" & smFeed
            k = k & saFName(26) & " for existing records can be recalculated from day one or preserved." & smFeed
            k = k & cmBold & "1)  Recalculate " & saFName(26) & ": " & cmSplit & "Enter " & saFName(3) & ", " & saFName(4) & " and " & saFName(7) & "." & smFeed
            k = k & "or" & smFeed
            k = k & cmBold & "2)  Preserve " & saFName(26) & ": " & cmSplit & "Same as the above.  Also enter Alternate Field values." & smFeed

            ' The example keeps the rule that the start date is the first of the month after the
            ' balance date: a balance as of May of smYear gives 6/1/smYear.
            k = k & cmBold & saFName(18) & cmSplit & " = the 1st of the month to begin new calculations.  If " & saFName(26) & " is as of May " & smYear & ", enter 6/1/" & smYear & "." & smFeed
            k = k & cmBold & saFName(19) & cmSplit & " = " & saFName(26) & "." & smFeed
            k = k & cmBold & saFName(20) & cmSplit & " = the remaining term." & smFeed

            k = k & smFeed

            k = k & "If you obtain this software:  When using the 1st option (Recalculate), any differences in " & saFName(25) & " between this system's Trial Balance and your general ledger will need to be booked to your general ledger as a reconciling entry." & smFeed
            k = k & cmItalic & cmFont08 & "(alternatively, one or more records could be established to write-off reconciling items over a period of time)" & smFeed
            k = k & smFeed

        End If

        ' Field 6 gets extra method help from the "F46" documentation entry, but only when the
        ' additional PPQ methods are in use.
        If bmMorePPQMethodsAreInUse Then
            If iDisplay = 6 Then


                k = k & smFeed
                k = k & PfunModDoc("F46")
            End If
        End If

        psubModDocCreateRichTextBox(RTB1, True, k)
        bBoldLine = False


        If bBoldLine Then
            With DP1
                .Left = RTB1.Left + 2
                .Top = RTB1.Top + 44
                Try
                    DP1.Value = modGetDate(Trim(CType(alBoxes(iDisplay), TextBox).Text), False)
                Catch
                    DP1.Value = DateTime.Today
                End Try
            End With


            With lblDP1
                .Width = DP1.Width - 2
                .Left = DP1.Left
                .Height = 20
                .Top = DP1.Top - lblDP1.Height

            End With

            lblDP1.BringToFront()
            DP1.BringToFront()
            lblDP1.Visible = LabelF1.Visible
            DP1.Visible = LabelF1.Visible
        Else
            DP1.Visible = False
            lblDP1.Visible = False
        End If



        ' Recording the field lets the early exit above skip the next rebuild for the same field.
        iJustDidField = iDisplay

    End Sub

    Private Sub psubHelpDouse()

    End Sub

    ''' <summary>
    ''' Offers the general ledger account sets that other records use (aGLArrayList) when field 9 is
    ''' blank, and copies the chosen set into fields 9, 10 and 11.
    ''' </summary>
    Private Sub psubAssignGLAccounts()

        Dim k As String

        If Not bAskAboutGLAccounts Then
            Exit Sub
        End If

        If aGLArrayList.Count <= 0 Then
            Exit Sub
        End If

        ' alFormOptionArray supplies the rows for the option box; it is emptied again at the end
        ' so later option boxes do not reuse these rows.
        alFormOptionArray = New ArrayList

        ' Without additional reporting the sets are passed on unchanged; with it each set is
        ' rebuilt as exactly three cmChar-separated parts, each nonblank part passed through
        ' qfunXApp(9, ...) and a missing part padded with a space. For example, "1000" & cmChar &
        ' "2000" becomes qfunXApp(9, "1000") & cmChar & qfunXApp(9, "2000") & cmChar & " ".
        If Not bmAdditionalReporting Then
            alFormOptionArray.AddRange(aGLArrayList)
        Else
            Dim j As Integer
            For j = 0 To aGLArrayList.Count - 1
                Dim a() As String
                Dim s As String
                a = Split(aGLArrayList(j), cmChar, -1, CompareMethod.Text)

                s = ""
                Dim i As Integer


                For i = 0 To 2
                    If i <= UBound(a) Then
                        If Trim(a(i)) <> "" Then
                            s = s & qfunXApp(9, a(i))
                        Else
                            s = s & ""
                        End If
                    Else
                        s = s & " "
                    End If
                    If i < 2 Then s = s & cmChar
                Next i

                alFormOptionArray.Add(s)

            Next


        End If


        k = saFName(9) & " field contains a blank value." & smFeed
        ' modfunPlural picks " set" for a count of 1 and " different sets" otherwise.
        k = k & "Other records use " & aGLArrayList.Count & modfunPlural(aGLArrayList.Count, " set", " different sets") & " of general ledger account number combinations." & smFeed
        k = k & smFeed
        k = k & "Choose a set of general ledger numbers for this record," & smFeed
        k = k & "   or Cancel to enter individually." & smFeed

        If imWhat = 2 Then
            k = k & "If a set is chosen, " & saFName(9) & " and " & saFName(10) & " and " & saFName(11) & " will be changed." & smFeed
        End If

        k = k & smFeed
        If bShortFile Then
            If Not bmAdditionalReporting Then

                'if  bmAdditionalReporting, the list displays name too
                k = k & "When the Additional Reporting Option is active, the list can also display general ledger names." & smFeed
                k = k & smFeed

            End If
        End If

        k = k & cmItalic & cmFont08 & "(This feature, choosing a set of general ledger account numbers when " & saFName(9) & " is blank can be suppressed for new records by entering an account number or any partial value into the Default Record field " & saFName(9) & ")" & smFeed

        k = k & smFeed

        ' The trailing cmChar-separated pairs set the option box columns, each a heading followed
        ' by a width: 200 for debit, 200 for credit and 10 for control account.
        k = k & cmChar
        k = k & "Debit Account" & cmChar
        k = k & "200" & cmChar
        k = k & "Credit Account" & cmChar
        k = k & "200" & cmChar
        k = k & "Control Account" & cmChar
        k = k & "10"


        Dim sChoice As String
        ' A return of "C" means Cancel; otherwise the chosen row index comes back through
        ' smHelpDescription, not through the return value.
        sChoice = moddata.ModForm.qfunOptionBox(Me, k, "Choose a set of general ledger accounts", "C", "C", "", True)
        Me.Refresh()

        If sChoice = "C" Then
        Else

            Dim i As Integer
            Try
                'The procedure for the option box is done like this to assign the resulting values


                i = CInt(smHelpDescription)
                ' A negative index leaves field 9 as it is, but fields 10 and 11 are still stored
                ' and looked up from their current text.
                If i >= 0 Then

                    Dim s() As String
                    s = Split(aGLArrayList(i), cmChar, -1, CompareMethod.Text)

                    ' tboxCurrent is field 9's box here, because psubEnterAField sets it before
                    ' calling this method.
                    tboxCurrent.Text = s(0)
                    aRestoreValues(9) = s(0)

                    Call psubGetXAPP(9, tboxCurrent.Text)

                    ' A set with fewer than three parts clears the credit or control box instead
                    ' of leaving an older value.
                    If UBound(s) > 0 Then
                        tboxGLCredit.Text = s(1)
                    Else
                        tboxGLCredit.Text = ""
                    End If


                    If UBound(s) > 1 Then
                        tboxGLGroup.Text = s(2)
                    Else
                        tboxGLGroup.Text = ""
                    End If


                End If


                aRestoreValues(10) = tboxGLCredit.Text
                Call psubGetXAPP(10, tboxGLCredit.Text)

                aRestoreValues(11) = tboxGLGroup.Text
                Call psubGetXAPP(11, tboxGLGroup.Text)

            Catch
                ' A non-numeric smHelpDescription or an index past the end of aGLArrayList ends
                ' here, leaving the boxes as far as they had been filled.
                i = 0
            End Try
        End If
        alFormOptionArray = New ArrayList

    End Sub

    ''' <summary>
    ''' Runs when focus moves into field ifld: it highlights the box, may offer the account set
    ''' picker, shows notices, then resets the text or selects it and builds help depending on the
    ''' field's error state.
    ''' </summary>
    Private Sub psubEnterAField(ByVal ifld As Integer)

        ' tboxCurrent becomes the shared reference used by psubAssignGLAccounts and by the rest of
        ' this method.
        tboxCurrent = alBoxes(ifld)


        tboxCurrent.BackColor = FColors.LblINFO.BackColor

        ' Only editable fields 1 to 22 get the 3D border; higher numbers are calculated fields.
        If ifld <= 22 Then
            tboxCurrent.BorderStyle = BorderStyle.Fixed3D
        End If


        ' The account set picker appears only for a blank field 9 while adding or editing (imWhat
        ' 1 or 2) a record other than the Default Record.
        If ifld = 9 Then


            If Trim(tboxCurrent.Text) = "" Then
                If imWhat = 1 Or imWhat = 2 Then
                    If Not bIAmDefault Then
                        psubAssignGLAccounts()


                    End If
                End If
            End If
        End If

        LabelF2.Visible = True
        LabelF7.Visible = True


        If bmAdditionalReporting Then
            'Additional reporting
            Select Case ifld
                Case 99 To 110

                Case 13
                    'iCAReportGroup
                    If samCompanies(0, 10) <> Nothing Then
                    End If

                Case 14
                    'iCAReportOtherGroup
                    If samCompanies(0, 11) <> Nothing Then
                    End If

                Case 15
                    'iCAReportScat
                    If samCompanies(0, 12) <> Nothing Then
                    End If
                Case 17
                    'iCAReportBusiness 
                    If samCompanies(0, 13) <> Nothing Then
                    End If
            End Select

        End If

        If Me.LV1.Visible Then
            Me.LV1.BringToFront()
            Me.LBar2.BringToFront()
        End If

        Dim bIsACalculatedDate As Boolean

        bIsACalculatedDate = False


        ' Field 12 counts as calculated for methods 1 and 2, field 23 always, and fields 24 to 29
        ' for every method except 5; these fields get the lblNoChanges notice.
        Select Case ifld
            Case 12
                If tboxMethod.Text = "1" Or tboxMethod.Text = "2" Then
                    bIsACalculatedDate = True
                End If
            Case 23 To 29
                If ifld = 23 Then
                    bIsACalculatedDate = True
                ElseIf tboxMethod.Text = "5" Then
                Else
                    bIsACalculatedDate = True
                End If
            Case Else
                bIsACalculatedDate = False
        End Select


        If bIsACalculatedDate = True Then

            lblNoChanges.Text = "Calculated by system for Methods 1 and 2.  A date will only be honored for Methods 3, 4, 5 and 7."
            lblNoChanges.Visible = True
            lblNoChanges.BringToFront()


        End If

        ' Entering the current field again while it has no error keeps the typed text and skips
        ' the help rebuild.
        If ifld = imCurrent Then
            If aDataTypeList(imCurrent, 3) = 0 Then Exit Sub
        End If

        imCurrent = ifld


        If Me.LV1.Visible Then
            PsubF5Clear()
        End If

        ' sOldValue holds the last accepted value so the box can be reset to it.
        sOldValue = aRestoreValues(imCurrent)


        ' For a valid field the box is reset to the cleaned stored value, which throws away
        ' uncommitted text; a field in error keeps the user's text and has it all selected for
        ' retyping.
        If aDataTypeList(imCurrent, 3) = 0 Then
            tboxCurrent.Text = modCleanUpData(sOldValue, aDataTypeList(imCurrent, 0))
            psubFieldHelp(imCurrent)


            Exit Sub
        End If


        ' Clearing iJustDidField makes psubFieldHelp build the help, error message included, even
        ' when this field's help was the last one built.
        iJustDidField = 0

        psubFieldHelp(imCurrent)

        Try
            tboxCurrent.SelectAll()
        Catch
        End Try


    End Sub


    ''' <summary>
    ''' Runs when focus leaves field ifld: it validates the field, commits a valid value, and when
    ''' the value changed or had an error, recalculates, refreshes the lookup labels and recolors
    ''' the box.
    ''' </summary>
    Private Sub psubLeaveAField(ByVal ifld As Integer)



        Dim sBox As TextBox
        Dim sData As String

        sBox = alBoxes(ifld)


        ' Both flags are cleared so that only pfunTestAField can set them for this field.
        bFieldValueChanged = False
        imError = 0

        sData = pfunTestAField(ifld)

        ' Only a valid value is written back; invalid text stays in the box while aRestoreValues
        ' keeps the previous good value.
        If aDataTypeList(ifld, 3) = 0 Then
            sData = Trim(modfunRemoveExcelCharacters(sData))
            sBox.Text = sData
            aRestoreValues(ifld) = Trim(sData)
        End If


        Dim iErrorField As Integer


        If bFieldValueChanged Then 'bmChanged is set if bFieldChanged is set

            ' If any field still has an error, all recalculation is skipped and LV1 is hidden.
            iErrorField = pfunAreThereAnyFieldErrors()
            If iErrorField = 0 Then

                psubShowBtnAdjust()

                ' For field 3 on a normal record whose calculation date was blank, the caution
                ' label shows when tboxAcquired's year and month come before those of smDate.
                If ifld = 3 Then
                    If Not bIAmDefault Then
                        If bCalcDateWasBlank Then
                            If modDateYYMM(ChangeToMDY(Trim(tboxAcquired.Text))) < modDateYYMM(smDate) Then
                                LblDateCaution.Visible = True
                            Else
                                LblDateCaution.Visible = False
                            End If
                        End If

                    End If
                End If

                If Not bIAmDefault Then

                    Select Case ifld

                        ' Fields that affect the schedule rerun the tboxMethod_TextChanged handler
                        ' directly, so the same test and adjust button logic runs as when the
                        ' method changes.
                        Case 3, 4, 5, 7, 8, 9, 12, 18, 19, 20
                            'post error thrown
                            Call tboxMethod_TextChanged(tboxMethod, System.EventArgs.Empty) 'runs test and shows adjust button
                    End Select

                    Select Case ifld
                        Case 3, 18
                            psubUpdateRTB6()
                    End Select

                End If


                ' Fields 6, 7 and 20 refresh RTB6 on the Default Record too; field 6 also calls
                ' PsubF5New when PanelCalculated is hidden.
                Select Case ifld
                    Case 6, 7, 20
                        psubUpdateRTB6()
                        If ifld = 6 Then
                            If PanelCalculated.Visible = False Then
                                Call PsubF5New()
                            End If
                        End If
                    Case Else
                End Select


            Else
                LV1.Visible = False
            End If


            psubGetXAPP(ifld, sData)

            ' Clearing the flag here means the block below runs only on the unchanged path, when
            ' bXAPPLabelWasUpdated was already True before this call.
            bXAPPLabelWasUpdated = False


            ' In delete mode (imWhat 3), a change while LabelF6 is visible switches the form from
            ' deleting to editing.
            If imWhat = 3 Then


                If LabelF6.Visible Then
                    psubChangingFromDeleteARecordToEdit()
                End If
            End If



        End If


        If bXAPPLabelWasUpdated Then

            psubGetXAPP(ifld, sData)

            bXAPPLabelWasUpdated = False

        End If


        ' The box color follows the error code pfunTestAField just stored.
        Call psubFieldColor(sBox, aDataTypeList(ifld, 3))


        lblNoChanges.Visible = False

        imError = 0


    End Sub


    ''' <summary>
    ''' Cleans and validates field ifld's text, returns the cleaned value, leaves the error code in
    ''' imError and aDataTypeList(ifld, 3), and sets the change flags.
    ''' </summary>
    Private Function pfunTestAField(ByVal ifld As Integer) As String

        Dim s As String
        Dim i As Integer 'borrow an integer

        Dim sBox As TextBox

        sBox = DirectCast(alBoxes(ifld), TextBox)

        s = Trim(sBox.Text)

        imError = 0


        ' The box's MaxLength is passed to modTestNumber as the length limit.
        i = sBox.MaxLength


        Select Case ifld

            ' Fields 4, 5 and 19 are amounts with 2 decimals from 0 to dmDollarMax; fields 22 and
            ' 24 to 26 may go down to dmDollarMin.
            Case 4, 5, 19

                s = Trim(modTestNumber(s, 2, i, 0D, dmDollarMax))


            Case 22, 24, 25, 26
                s = Trim(modTestNumber(s, 2, i, dmDollarMin, dmDollarMax))


            ' Field 6 takes a whole number from 1 to 8; methods 6 and 8 get error 1 unless their
            ' own PPQ flag is on, and always get it when the extra methods are not in use.
            Case 6

                Dim iMax As Integer
                iMax = 5
                iMax = 8
                s = Trim(modTestNumber(s, 0, i, 1D, CDec(iMax)))
                If bmMorePPQMethodsAreInUse Then
                    If imError = 0 Then
                        Select Case s
                            Case "6"
                                If Not bmPPQMethod6 Then imError = 1
                            Case "7XXXX"
                            Case "8"
                                If Not bmPPQMethod8 Then imError = 1
                        End Select
                    End If
                Else
                    If s = "6" OrElse s = "8" Then imError = 1 'not allowed to enter it because it's not active
                End If


            ' These fields take whole numbers from 0 to 999.
            Case 7, 20, 27, 28, 29
                s = Trim(modTestNumber(s, 0, i, 0D, CDec(999)))

            Case 3, 8, 12, 18, 21, 23
                s = Trim(modTestDate(s))
                'a date is OK to be blank
                Select Case ifld
                    ' Error code 9 from modTestDate is cleared for dates 8, 12, 18, 21 and 23; for
                    ' field 3 it is cleared on the Default Record and turned into code 8
                    ' otherwise.
                    Case 8, 12, 18, 21, 23
                        'these dates are blank when switching from DB
                        If imError = 9 Then
                            imError = 0
                        End If
                    Case 3
                        If imError = 9 Then
                            If bIAmDefault Then
                                imError = 0
                            Else
                                imError = 8
                            End If
                        End If
                End Select
        End Select


        ' A value counts as changed when it differs from the last accepted value or the field
        ' already had an error, so a field in error always triggers the caller's follow-up work.
        If s <> Trim(aRestoreValues(ifld)) Or aDataTypeList(ifld, 3) <> 0 Then
            bmChanged = True
            bFieldValueChanged = True
            ' Field 12 under methods 1 or 2 has its error cleared and its value blanked, because
            ' the system calculates that date for those methods.
            If ifld = 12 Then
                If imError > 0 Then
                    If Not bIAmDefault Then
                        If Trim(tboxMethod.Text) = "1" Or Trim(tboxMethod.Text) = "2" Then
                            imError = 0
                            s = ""
                        End If
                    End If
                End If
            End If
        End If

        ' The error code is stored before psubSetLabels so the labels see the current result.
        aDataTypeList(ifld, 3) = imError

        psubSetLabels()


        Return s

    End Function

    ''' <summary>
    ''' Sets a field box's background from its error status; i is the field number, taken from the
    ''' box's position in alBoxes.
    ''' </summary>
    Private Sub psubFieldColor(ByVal bBox As TextBox, ByVal iStatus As Integer)

        Dim i As Integer
        i = alBoxes.IndexOf(bBox)

        Select Case i
            Case 1, 2

                ' For fields 1 and 2 the caret is moved to the start by selecting the first
                ' character and then clearing the selection, with a repaint after each step.
                If Len(bBox.Text) > 0 Then
                    With bBox
                        .SelectionStart = 0
                        .SelectionLength = 1
                        .Refresh()
                        .SelectionLength = 0
                        .Refresh()
                    End With
                End If
            Case 3
            Case 4
            Case 5
            Case 6
            Case 7
            Case 8
            Case 9
            Case 10
            Case 11
            Case 12
            Case 13
            Case 14
            Case 15
            Case 16
            Case 17
            Case 18
            Case 19
            Case 20
            Case 21
            Case 22
            Case 23
            Case 24
            Case 25
            Case 26
            Case 27
            Case 28
            Case 29
            Case Else
        End Select

        ' A valid calculated field (above 22) takes PanelCalculated's background, a valid editable
        ' field takes the standard control color, and any error code gives the error color.
        If iStatus = 0 Then
            If i > 22 Then
                bBox.BackColor = PanelCalculated.BackColor
            Else
                psubModColorSetAControlColor(bBox, "")
            End If
        Else
            bBox.BackColor = FColors.LblError.BackColor 'Error Box
        End If
        bBox.Refresh()

    End Sub

    Private Sub psubTextBoxFocus(ByVal iFocus As Integer)
        Dim tbox As TextBox
        tbox = pfAssignBox(iFocus)
        ' imCurrent is zeroed before Focus, so no field matches it in psubEnterAField's same-field
        ' check.
        imCurrent = 0
        tbox.Focus()

    End Sub

    Private Function pfAssignBox(ByVal iAssignBox As Integer) As TextBox
        ' An index that alBoxes rejects falls back to field 1 and sets imCurrent to 1 to match.
        Try
            pfAssignBox = alBoxes(iAssignBox)
        Catch
            imCurrent = 1
            pfAssignBox = alBoxes(1)
        End Try
    End Function


    Private Function pfAssignLabel(ByVal iAssignLabel As Integer) As Label
        'if label not present in boxes, first label is returned.
        If iAssignLabel < 1 Or iAssignLabel > iBoxCount Then iAssignLabel = 1
        Return alLabels(iAssignLabel)
    End Function


    Private Function pfunAreThereAnyFieldErrors() As Integer
        Dim i As Integer

        ' Returns the lowest field number with a nonzero error code; 0 means no errors, which
        ' works because field numbers start at 1.
        For i = 1 To imMaxFields
            If aDataTypeList(i, 3) > 0 Then

                Return i
            End If
        Next i

        'No errors found
        Return 0
    End Function


End Class
