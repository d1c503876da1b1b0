' Lays out the asset-field editing form and loads the current record into its text boxes. Panels
' and labels are first moved and resized: a fixed 20-pixel shift, a wider two-column arrangement
' when qfunWin7 is true, and an extra-wide variant when the form is over 1800 pixels. Next,
' alBoxes and alLabels are filled in matching order so that index i refers to the same field in
' samRecord, saFName, iaFLen, aDataTypeList and aRestoreValues; index 0 is a placeholder in both
' lists. The per-field loop then formats each value by its index group, sets colors, borders and
' handlers, and hides fields whose length is zero. It also optionally lists fields in LV2, keeps
' each displayed value in aRestoreValues, and finally calls psubShowRTB7.
Partial Public Class FieldsABC
    Inherits MasterForm

    Private Sub psubInitializeFormControls()

        Select Case smAPPU
            Case "PPQ"
            Case "DEQ"
        End Select

        ' Panels are listed in display order; PanelNotes is not in this list, although it is still
        ' shifted down with the others below.
        alPanels = New ArrayList
        With alPanels
            .Add(PanelBasicInfo)
            .Add(PanelCalcInfo)
            .Add(PanelGL)
            .Add(PanelGroup)
            .Add(PanelAlternates)
            .Add(PanelDisposal)
            .Add(PanelCalculated)
        End With

        ' Every panel and header control moves down by the same 20 pixels, so their relative
        ' positions hold before the specific placements that follow.
        Dim ipanelspacing As Integer = 20
        PanelGL.Top += ipanelspacing
        PanelCalcInfo.Top += ipanelspacing
        PanelBasicInfo.Top += ipanelspacing

        tboxAdditDesc.Top += ipanelspacing
        tboxAdditDesc.Width = tboxDesc.Width
        lblAdditDesc.Top += ipanelspacing
        lblNavigate.Top += ipanelspacing
        lblDesc.Top += ipanelspacing
        tboxDesc.Top += ipanelspacing
        lblBasicInfo.Top += ipanelspacing
        PanelGroup.Top += ipanelspacing
        PanelAlternates.Top += ipanelspacing
        PanelDisposal.Top += ipanelspacing
        PanelCalculated.Top += ipanelspacing
        PanelNotes.Top += ipanelspacing

        lblNavigate.Left = lblDesc.Left
        ' Puts the navigate label directly above lblDesc with a 2-pixel gap; for example,
        ' lblDesc.Top 60 and a label height of 13 give Top 45.
        lblNavigate.Top = lblDesc.Top - (lblNavigate.Height + 2)

        ' Stacks the right-hand column: Group starts level with BasicInfo, and Alternates and
        ' Disposal follow with no gap, each starting at the previous panel's bottom.
        PanelGroup.Top = PanelBasicInfo.Top
        PanelAlternates.Top = PanelGroup.Top + PanelGroup.Height
        PanelDisposal.Top = PanelAlternates.Top + PanelAlternates.Height

        If qfunWin7() Then
            Dim addWidth As Integer = 80

            ' Each left panel grows by 80, and every child moves right by 80 so its position
            ' relative to the right edge stays the same.
            PanelBasicInfo.Width += addWidth
            PanelCalcInfo.Width += addWidth
            PanelGL.Width += addWidth

            For Each aControl As Control In PanelBasicInfo.Controls
                aControl.Left += addWidth
            Next

            For Each aControl As Control In PanelCalcInfo.Controls
                aControl.Left += addWidth
            Next

            For Each aControl As Control In PanelGL.Controls
                aControl.Left += addWidth
            Next

            ' Widening the GL boxes by 80 and moving them back left by 80 returns their Left to
            ' the original value, so their right edge lines up with the panel's new right edge.
            tboxGLDebit.Width += 80
            tboxGLCredit.Width = tboxGLDebit.Width
            tboxGLGroup.Width = tboxGLDebit.Width
            tboxGLDebit.Left -= 80
            tboxGLCredit.Left = tboxGLDebit.Left
            tboxGLGroup.Left = tboxGLDebit.Left

            lblGLDebit.Left = 0
            lblGLCredit.Left = 0
            lblGLGroup.Left = 0
            ' The labels start at 0 and take the width that remains beside the box, less 10; with
            ' PanelGL 300 wide and boxes 180 wide, each label is 110.
            lblGLDebit.Width = PanelGL.Width - (tboxGLDebit.Width + 10)
            lblGLCredit.Width = lblGLDebit.Width
            lblGLGroup.Width = lblGLDebit.Width

            lblAcquired2.Left = 0
            lblAcquired2.Width = PanelBasicInfo.Width - 4
            lblTakePrior2.Left = 0
            lblTakePrior2.Width = PanelBasicInfo.Width
            lblReviewCalculated.Left = 0
            lblReviewCalculated.Width = PanelBasicInfo.Width - 4
            LblF8Message.Left = 2
            LblDateCaution.Left = 2

            addWidth = 120
            ' The second column starts where BasicInfo ends and is 120 wider, so its children
            ' shift right by 120 for the same reason as in the left panels.
            PanelGroup.Left = PanelBasicInfo.Width
            PanelAlternates.Left = PanelBasicInfo.Width
            PanelDisposal.Left = PanelBasicInfo.Width
            PanelGroup.Width += addWidth
            PanelAlternates.Width = PanelGroup.Width
            PanelDisposal.Width = PanelGroup.Width

            ' The description spans both columns, less an 8-pixel margin, and the additional
            ' description is matched to it.
            tboxDesc.Width = PanelBasicInfo.Width + PanelGroup.Width - 8
            tboxAdditDesc.Left = tboxDesc.Left
            tboxAdditDesc.Width = tboxDesc.Width

            For Each aControl As Control In PanelGroup.Controls
                aControl.Left += addWidth
            Next

            tboxType.Width += 15
            tboxLink.Width = tboxType.Width
            tboxVendor.Width = tboxType.Width
            tboxTag.Width = tboxType.Width
            tboxLocation.Width = tboxType.Width
            ' The grouping boxes gain 15 pixels on their left side only, which keeps their right
            ' edges fixed after the 120 shift.
            tboxType.Left -= 15
            tboxLink.Left = tboxType.Left
            tboxVendor.Left = tboxType.Left
            tboxTag.Left = tboxType.Left
            tboxLocation.Left = tboxType.Left

            lblType.Left = 0
            lblLink.Left = 0
            lblVendor.Left = 0
            lblTag.Left = 0
            lblLocation.Left = 0
            lblType.Width = PanelGroup.Width - (tboxType.Width + 10)
            lblLink.Width = lblType.Width
            lblVendor.Width = lblType.Width
            lblTag.Width = lblType.Width
            lblLocation.Width = lblType.Width

            lblType2.Width = PanelGroup.Width - 4
            lblLink2.Width = PanelGroup.Width - 4
            lblVendor2.Width = PanelGroup.Width - 4
            lblLocation2.Width = PanelGroup.Width - 4
            lblType2.Left = 0
            lblLink2.Left = 0
            lblVendor2.Left = 0
            lblLocation2.Left = 0

            LabelGroup.Left = 0
            LabelGroup.Width = PanelGroup.Width - 7

            For Each aControl As Control In PanelAlternates.Controls
                aControl.Left += addWidth
            Next

            LabelAlt.Left = 0
            LabelAlt.Width = PanelAlternates.Width - 7
            lblAltBegin.Left = 0
            lblAltBegin.Width = PanelAlternates.Width - (tboxAltBegin.Width + 10)
            lblAltAmount.Left = 0
            lblAltAmount.Width = PanelAlternates.Width - (tboxAltAmount.Width + 10)
            lblAltTerm.Left = 0
            lblAltTerm.Width = PanelAlternates.Width - (tboxAltTerm.Width + 10)
            lblAltBegin2.Left = 0
            lblAltBegin2.Width = PanelAlternates.Width - 4
            ' "modamotype" is a placeholder token in the designer text, replaced here with the
            ' modAmoType value.
            Dim sHoldText As String = lblAltBegin2.Text.Replace("modamotype", modAmoType)
            lblAltBegin2.Text = sHoldText
            lblAltBegin3.Left = 0
            lblAltBegin3.Width = PanelAlternates.Width - 4
            lblAltAmount2.Left = 0
            lblAltAmount2.Width = PanelAlternates.Width - 4
            lblAltTerm2.Left = 0
            lblAltTerm2.Width = PanelAlternates.Width - 4

            For Each aControl As Control In PanelDisposal.Controls
                aControl.Left += addWidth
            Next

            LblDisposal.Left = 0
            LblDisposal.Width = PanelDisposal.Width - 7
            lblDisposedAmount.Left = 0
            lblDisposedAmount.Width = PanelDisposal.Width - (tboxDisposedAmount.Width + 10)

            ' On very wide forms, the grouping column gets 250 more pixels. Its labels are fixed
            ' at 95, and the boxes fill the rest: PanelGroup.Width minus 105, starting at Left 97.
            If Me.Width > 1800 Then
                addWidth = 250
                PanelGroup.Width += addWidth
                PanelAlternates.Width = PanelGroup.Width
                PanelDisposal.Width = PanelGroup.Width
                PanelAlternates.Top += 10
                PanelDisposal.Top += 20

                lblType.Width = 95
                lblLink.Width = lblType.Width
                lblVendor.Width = lblType.Width
                lblTag.Width = lblType.Width
                lblLocation.Width = lblType.Width
                tboxType.Left = lblType.Width + 2
                tboxLink.Left = tboxType.Left
                tboxVendor.Left = tboxType.Left
                tboxTag.Left = tboxType.Left
                tboxLocation.Left = tboxType.Left
                tboxType.Width = PanelGroup.Width - (lblType.Width + 10)
                tboxLink.Width = tboxType.Width
                tboxVendor.Width = tboxType.Width
                tboxTag.Width = tboxType.Width
                tboxLocation.Width = tboxType.Width

                'Format the apparent fields.
                lblType2.Width = tboxType.Width
                lblLink2.Width = lblType2.Width
                lblVendor2.Width = lblType2.Width
                lblLocation2.Width = lblType2.Width
                lblType2.Left = tboxType.Left
                lblLink2.Left = lblType2.Left
                lblVendor2.Left = lblType2.Left
                lblLocation2.Left = lblType2.Left
                lblType2.TextAlign = lblDesc.TextAlign
                lblLink2.TextAlign = lblType2.TextAlign
                lblVendor2.TextAlign = lblType2.TextAlign
                lblLocation2.TextAlign = lblType2.TextAlign

                tboxDesc.Width += addWidth
                tboxAdditDesc.Width = tboxDesc.Width

                ' Moving the Alternates and Disposal children left by 120 cancels the +120 shift
                ' applied above, so these two panels grow to the right without their contents
                ' moving.
                addWidth = 120
                For Each aControl As Control In PanelAlternates.Controls
                    aControl.Left -= addWidth
                Next

                For Each aControl As Control In PanelDisposal.Controls
                    aControl.Left -= addWidth
                Next

                LabelGroup.Width = PanelGroup.Width - 7
                LabelAlt.Width = LabelGroup.Width
                LblDisposal.Width = LabelGroup.Width
                LabelAlt.Left = 0
                LblDisposal.Left = 0
                LabelAlt.Text = "Alternates: defer " & modAmoType & " to a future month, conversion, Adjustment"

            End If

            ' PanelCalculated is placed to the right of the grouping column; this placement
            ' happens only on the qfunWin7 path.
            PanelCalculated.Left = PanelGroup.Left + PanelGroup.Width

            ' Each LV1 column gains 20 here, and the later block adds 40 more, so on this path
            ' each column is 60 wider in total. Any error from the list view is caught and
            ' ignored.
            Try
                If qfunWin7() Then
                    For addWidth = 0 To LV1.Columns.Count - 1
                        LV1.Columns(addWidth).Width += 20
                    Next
                End If
            Catch
            End Try
        End If
        ' RTB1 sits 1 pixel below PanelCalculated and runs to iMyFormHeight. With a form height of
        ' 700 and the panel at Top 40, Height 400, RTB1 gets Top 441 and Height 259.
        With RTB1
            .Left = PanelCalculated.Left + 2
            .Top = PanelCalculated.Top + PanelCalculated.Height + 1
            .Width = PanelCalculated.Width
            .Height = iMyFormHeight - (PanelCalculated.Top + PanelCalculated.Height + 1)
        End With

        ' alBoxes is created here but filled only after the layout work, further down.
        alBoxes = New ArrayList
        ' Label captions are built from saFName entries, so they follow the configured field names
        ' rather than fixed text.
        lblAltAmount2.Text = "Converted " & saFName(26) & " or result of an Adjustment"
        lblAltTerm2.Text = "A Term for any " & saFName(19)
        lblVendor.Text = saFName(15)
        lblType.Text = saFName(13)
        lblLink.Text = saFName(14)

        lblNoChanges.Width = PanelCalculated.Width
        lblNoChanges.Height = 34

        Dim iTotalHeight As Integer = PanelBasicInfo.Height + PanelCalcInfo.Height + PanelGL.Height
        LblF8Message.Text = LblF8Message.Text.Replace("modamotype", modAmoType)

        ' When field 17 has no length, BasicInfo shrinks by 24. The panels below move up by the
        ' same 24, and PanelGL grows by 24 to keep its bottom edge in place.
        If iaFLen(17) = 0 Then
            PanelBasicInfo.Height -= 24
            PanelCalcInfo.Top -= 24
            PanelGL.Top -= 24
            PanelGL.Height += 24
            PanelAlternates.Top = PanelGroup.Top + tboxTag.Top + 4
            LblAcquireAmount.Top += 4
            tboxAmount.Top += 4
        End If
        LblAcquireAmount.Text = saFName(4)
        lblAltAmount.Text = saFName(19)
        lblAltBegin3.Text = "or a start date for any " & saFName(19)
        lblBalance.Text = saFName(26)

        ' Without additional reporting, the grouping panel is hidden, Alternates moves up into its
        ' spot, and Disposal follows directly under it.
        If Not bmAdditionalReporting Then
            PanelGroup.Visible = False
            PanelAlternates.Top = PanelGroup.Top
            PanelDisposal.Top = PanelAlternates.Top + PanelAlternates.Height
        End If
        Dim iPanelHeight As Integer = iTotalHeight
        iPanelHeight -= 1
        ' PanelGL is stretched from its current Top down to iMyFormHeight. This overrides the
        ' height set in the field-17 adjustment above.
        PanelGL.Height = iMyFormHeight - PanelGL.Top
        ' lblAcquired2 is hidden only when samCompanies(0, 1) is "acr".
        If Not samCompanies(0, 1) = "fxq" Then
            If samCompanies(0, 1) = "acr" Then
                lblAcquired2.Visible = False
            End If
        End If

        ' LabelDark1 acts as a 2-pixel vertical divider at BasicInfo's right edge, painted in the
        ' grouping header's color and brought in front of the panels.
        With LabelDark1
            .Top = PanelBasicInfo.Top
            .Left = PanelBasicInfo.Left + PanelBasicInfo.Width
            .Width = 2
            .Height = PanelCalculated.Height + RTB1.Height - (PanelGroup.Top - PanelCalculated.Top)
            .BackColor = LabelGroup.BackColor
            .BringToFront()
        End With

        ' LabelDark2 is positioned one grouping-column width to the right of LabelDark1 but is
        ' left hidden.
        With LabelDark2
            .Top = PanelCalculated.Top
            .Width = LabelDark1.Width
            .Left = LabelDark1.Left + PanelGroup.Width
            .Height = PanelCalculated.Height + RTB1.Height
            .BackColor = LabelDark1.BackColor
            .BringToFront()
            .Visible = False
        End With

        ' The Disposal panel is hidden only when both disposal fields (indexes 21 and 22 in
        ' alLabels order) have zero length.
        If iaFLen(21) = 0 And iaFLen(22) = 0 Then
            PanelDisposal.Visible = False
        End If

        '-----------------------

        Dim atext As New TextBox
        ' The unparented TextBox fills index 0, so the box for field i sits at alBoxes(i). This
        ' matches samRecord(i), saFName(i) and iaFLen(i), which the loop below reads from index 1.
        alBoxes.Add(atext)
        alBoxes.Add(tboxDesc)
        alBoxes.Add(tboxAdditDesc)
        alBoxes.Add(tboxAcquired)
        alBoxes.Add(tboxAmount)
        alBoxes.Add(tboxSalvage)
        alBoxes.Add(tboxMethod)

        alBoxes.Add(tboxTerm)
        alBoxes.Add(tboxTakePrior)
        alBoxes.Add(tboxGLDebit)
        alBoxes.Add(tboxGLCredit)
        alBoxes.Add(tboxGLGroup)
        alBoxes.Add(tboxReview)

        alBoxes.Add(tboxType)
        alBoxes.Add(tboxLink)
        alBoxes.Add(tboxVendor)
        alBoxes.Add(tboxTag)
        alBoxes.Add(tboxLocation)

        alBoxes.Add(tboxAltBegin)
        alBoxes.Add(tboxAltAmount)
        alBoxes.Add(tboxAltTerm)

        alBoxes.Add(tboxDisposed)
        alBoxes.Add(tboxDisposedAmount)

        alBoxes.Add(tboxCalcDate)
        alBoxes.Add(tboxThisPeriod)
        alBoxes.Add(tboxAccumulated)
        alBoxes.Add(tboxBalance)
        alBoxes.Add(tboxMonthsTaken)
        alBoxes.Add(tboxMonthsToGo)
        alBoxes.Add(tboxMonthsPast)
        ' With 30 entries, iBoxCount is 29, which is the highest field index the loop visits.
        iBoxCount = alBoxes.Count - 1

        '-----------------------

        alLabels = New ArrayList
        ' lblDesc is added twice so that index 0 is a placeholder and index 1 matches tboxDesc;
        ' alLabels(i) is cast to Label inside the loop, so both lists must stay the same length
        ' and order.
        With alLabels
            .Add(lblDesc)
            .Add(lblDesc)
            .Add(lblAdditDesc)
            .Add(lblAcquired)
            .Add(LblAcquireAmount)
            .Add(lblSalvage)
            .Add(LblMethod)
            .Add(lblTerm)
            .Add(lblTakePrior)
            .Add(lblGLDebit)
            .Add(lblGLCredit)
            .Add(lblGLGroup)
            .Add(lblReview)
            .Add(lblType)
            .Add(lblLink)
            .Add(lblVendor)
            .Add(lblTag)
            .Add(lblLocation)
            .Add(lblAltBegin)
            .Add(lblAltAmount)
            .Add(lblAltTerm)
            .Add(lblDisposed)
            .Add(lblDisposedAmount)
            .Add(lblCalcDate)
            .Add(lblThisPeriod)
            .Add(lblAccumulated)
            .Add(lblBalance)
            .Add(lblMonthsTaken)
            .Add(lblMonthsToGo)
            .Add(lblMonthsPast)
        End With

        '-----------------------

        ReDim aDataTypeList(iBoxCount + 1, 3)
        Dim sTemp As String = ""
        Dim sStart As String = samCompanies(0, 7)
        Dim sLength As String = samCompanies(0, 8)
        Dim i As Integer
        ' For row i, this reads one digit of ModsFieldType and two-digit groups from
        ' samCompanies(0, 7) and (0, 8); for example, row 3 reads characters 6–7. Those strings
        ' must hold at least iBoxCount+1 digits and pairs, or Substring throws. Column 3 starts at
        ' 0 and is later set to the field's imError.
        For i = 0 To UBound(aDataTypeList) - 1
            aDataTypeList(i, 0) = CInt(ModsFieldType.Substring(i, 1))
            aDataTypeList(i, 1) = CInt(sStart.Substring(i * 2, 2))
            aDataTypeList(i, 2) = CInt(sLength.Substring(i * 2, 2))
            aDataTypeList(i, 3) = 0
        Next

        'Create a relationship between the array index, box and fname.

        If imWhat = 1 Then
            If Not ModDaily.modGetSam6() = "5" Then
                For i = 23 To 29
                    samRecord(i) = ""
                Next
            End If
        End If

        ' Blankness is tested after the clearing above, so a value cleared there also counts as
        ' blank.
        If Trim(samRecord(23)) = "" Then
            bCalcDateWasBlank = True
        Else
            bCalcDateWasBlank = False
        End If

        ReDim aRestoreValues(iBoxCount)
        ' Slot 0 is filled so the array index matches field numbers; each real slot gets its
        ' field's displayed text at the end of each loop pass.
        aRestoreValues(0) = "Row 0 contains me."
        Dim afont As Font = tboxDesc.Font
        Dim soldtext As New TextBox
        ' When imWhat is 1, a blank field 12 defaults to smDate before the loop formats it as a
        ' date.
        If imWhat = 1 Then
            If Trim(samRecord(12)) = "" Then
                samRecord(12) = smDate
            End If
        End If
        ' For ACR, samRecord(10) is replaced before the loop reads it, so box 10 shows the fetched
        ' value.
        If smAPPU = "ACR" Then   'sets sACRNotes array
            sACRNotes = ModDaily.ModGetACRSam10Fundings()
            samRecord(10) = ModDaily.ModGetACRSam10()
        End If

        For i = 1 To iBoxCount '   Add a box to our arraylist

            tboxCurrent = pfAssignBox(i)
            ' The configured field length becomes the box's input limit; field 6 later overrides
            ' this with 1.
            tboxCurrent.MaxLength = iaFLen(i)

            Select Case i
                Case 9, 10, 11, 13, 14, 15, 17
                    If Not bmAdditionalReporting Then
                    End If
                Case Else
            End Select

            sTemp = Trim$(samRecord(i))
            Dim iplaces As Integer = tboxCurrent.MaxLength
            ' imError is reset on each pass, so a nonzero value later in the same pass comes from
            ' a call made during this pass.
            imError = 0

            Select Case i
                ' These indexes are the date fields in alLabels order. The displayed text is
                ' rebuilt from samRecord(i) by ShowAnyDate, so a blank field 3 shows smDate
                ' because that value was written into samRecord(3) first.
                Case 3, 8, 12, 18, 21, 23
                    tboxCurrent.TextAlign = HorizontalAlignment.Right
                    If i = 3 And sTemp = vbNullString And imWhat = 1 Then
                        samRecord(3) = smDate
                        sTemp = Trim(ChangeDateToString(modGetDate(smDate, True), False))
                    End If

                    sTemp = ShowAnyDate(samRecord(i))

                ' Amount fields are right-aligned, and a blank amount shows as "0.00".
                Case 4, 5, 19, 22, 24, 25, 26
                    tboxCurrent.TextAlign = HorizontalAlignment.Right
                    If sTemp = "" Then
                        sTemp = "0.00"
                    End If
                ' The method field holds a single character. When bmMorePPQMethodsAreInUse is set,
                ' a stored value such as "3|12" is split: the box shows "3" and sIncomingUnits
                ' gets "12".
                Case 6
                    tboxCurrent.MaxLength = 1
                    iplaces = tboxCurrent.MaxLength

                    Dim iHighestDEQMethodNumber = "5"
                    sIncomingUnits = ""
                    If bmMorePPQMethodsAreInUse Then
                        iHighestDEQMethodNumber = "8"
                        If InStr(sTemp, "|") > 0 Then
                            Try
                                Dim sHoldTemp() As String = Split(sTemp, "|", -1, CompareMethod.Text)
                                sTemp = sHoldTemp(0)
                                If UBound(sHoldTemp) > 0 Then
                                    sIncomingUnits = sHoldTemp(1)
                                End If
                            Catch
                                sIncomingUnits = ""
                            End Try
                        End If
                    End If

                    ' This is a string comparison. "7" is always kept; otherwise, blank or
                    ' out-of-range values become "1". For example, "6" becomes "1" when the top is
                    ' "5" but stays when it is "8".
                    If Not sTemp = "7" AndAlso (sTemp = "" Or sTemp < "1" Or sTemp > iHighestDEQMethodNumber) Then
                        sTemp = "1"
                    End If

                ' Term and month-count fields default to "0" when blank.
                Case 7, 20, 27, 28, 29
                    tboxCurrent.TextAlign = HorizontalAlignment.Right
                    If sTemp = "" Then
                        sTemp = "0"
                    End If

            End Select
            With tboxCurrent
                .Text = Trim(sTemp)
                .ForeColor = Color.Black
                AddHandler .MouseEnter, AddressOf MouseEnterTextBox
                AddHandler .DoubleClick, AddressOf tboxGLDebit_DoubleClick 'This should be the same for all boxes 
                AddHandler .KeyPress, AddressOf qsubWin7TextBoxKeyPress

                ' Fields above 22 form the calculated section, which gets a flat border and
                ' PanelCalculated's background, unless the field is in error.
                If i > 22 Then
                    .BorderStyle = BorderStyle.FixedSingle
                Else
                    .BorderStyle = BorderStyle.Fixed3D
                End If

                .Font = afont
                If imError > 0 Then
                    ' The error code is recorded in the field's aDataTypeList row, and the box is
                    ' painted in the error color.
                    aDataTypeList(i, 3) = imError
                    .BackColor = FColors.LblError.BackColor
                Else
                    If i > 22 Then

                        .BackColor = PanelCalculated.BackColor
                    Else
                        ModColor.psubModColorSetAControlColor(tboxCurrent, "")
                    End If

                End If
            End With
            ' Each label gets its configured field name. A zero-length field hides both its label
            ' and its box.
            With CType(alLabels.Item(i), Label)
                .Text = saFName(i)
                If iaFLen(i) = 0 Then
                    tboxCurrent.Visible = False
                    .Visible = False
                End If
            End With
            If Not bIAmDefault And Not bmMarketing Then
                Select Case i
                    Case 1
                    Case 3
                    Case 4
                    Case 6
                    Case 7
                    Case 9
                    Case 10
                End Select
            End If

            ' In default setup with auto-paste active, each visible field from 1 to 22 becomes an
            ' LV2 row holding its index and label. The first time, a "None" hint row is inserted
            ' at the top, and LV2 is laid over PanelCalculated below a 15-pixel strip.
            If bIAmDefault And bmSetupEditAutoPasteIsActive And i < 23 And iaFLen(i) > 0 Then
                Dim sItem As String = CType(alLabels(i), Label).Text
                Dim lvi As New ListViewItem(CStr(i))
                lvi.SubItems.Add(sItem)
                ModInvokeDelegates.ModInvokeListViewAddItem(LV2, lvi)  'Multi-threaded call to LV2
                If LV2.Visible = False Then
                    lvi = New ListViewItem("None")
                    lvi.SubItems.Add("To activate MULTIPLE fields, hold down Ctrl")
                    lvi.UseItemStyleForSubItems = False
                    lvi.SubItems(1).BackColor = FColors.LblPaleYellow.BackColor
                    LV2.Items.Insert(0, lvi)
                    With LV2
                        .Top = PanelCalculated.Top + 15
                        .Left = PanelCalculated.Left
                        .Width = PanelCalculated.Width
                        .Height = PanelCalculated.Height - 15
                        .Scrollable = True
                        .GridLines = True
                        LV2.Visible = True
                        LV2.BringToFront()
                        LV2.Refresh()
                    End With
                End If
                Try
                    ' Each saved auto-paste entry is split on cmChar, and the row just added is
                    ' selected when the entry's first part equals i. A bad entry that CInt cannot
                    ' parse ends the scan for this field without an error.
                    If alSetupEditAutoPasteFields.Count > 0 Then
                        For j As Integer = 0 To alSetupEditAutoPasteFields.Count - 1
                            Dim myvalue() As String = Split(CStr(alSetupEditAutoPasteFields(j)), CStr(cmChar), -1, CompareMethod.Text)
                            Dim sshowinfo As String = myvalue(0)
                            If UBound(myvalue) > 0 Then
                                sshowinfo = sshowinfo & " *  " & myvalue(1)
                            End If
                            If i = CInt(myvalue(0)) Then
                                LV2.Items(LV2.Items.Count - 1).Selected = True
                            End If
                        Next
                    End If
                Catch
                End Try

            End If

            soldtext = Nothing

            ' The final formatted text is kept per field, so aRestoreValues reflects defaults and
            ' normalization, not the raw samRecord values.
            aRestoreValues(i) = tboxCurrent.Text

            psubGetXAPP(i, tboxCurrent.Text)

        Next i

        ' The date caution appears when the record is not a default, imWhat is not 3, the
        ' calculation date is blank, and field 3's year-month is earlier than smDate's.
        If Not bIAmDefault And imWhat <> 3 AndAlso Trim(samRecord(23)) = "" _
            AndAlso modDateYYMM(samRecord(3)) < modDateYYMM(smDate) Then
            LblDateCaution.Visible = True
        End If

        ' amCR is allocated with eight elements, indexes 0 to 7.
        amCR = New Decimal(7) {}

        Try
            If qfunWin7() Then
                For i = 0 To LV1.Columns.Count - 1
                    LV1.Columns(i).Width += 40
                Next
            End If
        Catch
        End Try

        ' The RTB display is refreshed last, after every box has been filled.
        psubShowRTB7()
    End Sub
End Class
