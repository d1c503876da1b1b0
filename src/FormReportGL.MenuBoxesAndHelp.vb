' Builds the report-options form's main menu, opens the print-preferences dialog, and manages the
' date/title text boxes, the field-filter list and the floating help panel. Entering a box clears
' its "Any Date" placeholder. Leaving it validates the value, marks failures through the box Tag
' and colour, and enables or disables the four print/display labels. Editing state is shared
' through form flags such as bUpdatingTBoxValues, bUpdatingFieldValues, bIHaveShownReportsInfo,
' bIJustDisplayedFieldValue and bLetMeThrough. psubHelpdouse and psubBoxAndFieldHelp take turns
' owning the qRTBTemp help panel. psubMyMainMenu must run before psubLeaveFields, because the
' latter indexes the menu through the iw positions recorded here.
Partial Public Class FormReportGL
    Inherits MasterForm

    ''' <summary>
    ''' Builds the menu in a temporary MainMenu, then clears MainMenu1 and merges the new items into
    ''' it, so calling this again replaces the menu rather than appending to it.
    ''' </summary>
    Private Sub psubMyMainMenu()
        Dim m As New MainMenu
        With m.MenuItems
            ' file
            sFileMenuText = ModForm.MainMenu1.MenuItems(0).Text
            .Add(sFileMenuText)
            ' Each With block targets the submenu of the top-level item just added, which is
            ' always the last one in the collection.
            With m.MenuItems(m.MenuItems.Count - 1).MenuItems
                ' The separator above Exit is added when bEOM is set or when the first character
                ' of smAPPU is not "U".
                If ModCustomer.bEOM Or smAPPU.Substring(0, 1) <> "U" Then
                    .Add("-")
                End If
                .Add("E&xit.  Close Report Options screen", AddressOf btnEscape_Click)
                If ModCustomer.bmMarketing Then
                    .Add("&Marketing Screen", AddressOf psubShowMarketing_click)
                End If
            End With

            .Add(WBarEdit)

            ' window
            .Add("&Window")
            With m.MenuItems(m.MenuItems.Count - 1).MenuItems
                ' iw(0,*) is captured before the F7 item is added, so its second index is one less
                ' than the F7 item's position.
                iw(0, 0) = m.MenuItems.Count - 1
                iw(0, 1) = m.MenuItems(iw(0, 0)).MenuItems.Count - 1
                ' The F7 entry takes the button caption with "F7" stripped and starts disabled.
                ' psubLeaveFields disables it again through iw(1,*).
                .Add("&" & Trim(BtnF7.Text.Replace("F7", "")), AddressOf BtnF7_Click).Enabled = False

                ' Captured after the add, iw(1,0) is the Window menu index and iw(1,1) is the
                ' index of the F7 item just created.
                iw(1, 0) = m.MenuItems.Count - 1
                iw(1, 1) = m.MenuItems(iw(1, 0)).MenuItems.Count - 1
            End With

            ' help
            .Add("&Help")
            With m.MenuItems(m.MenuItems.Count - 1).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")

                .Add("Report &Options - enlarge view", AddressOf lblnavigate_Click)
                .Add("-")

                If smAPPU.Substring(0, 1) <> "U" Then
                    .Add("Date and Field F&ilters", AddressOf lblDisposedThru_DoubleClick)
                End If
                If moddata.bmAllocate Then
                    ' The allocation-expansion entry needs both the allocation flag and report 97
                    ' or 99.
                    If ModCustomer.imReportNumber = 97 Or ModCustomer.imReportNumber = 99 Then
                        .Add("&Expand Allocation records", AddressOf lblReportFormat_Click)
                    End If
                End If
                If ModCustomer.imReportNumber = 97 Then
                    .Add("Future &Projections", AddressOf lblFutureText_Click)
                End If
                ' Report 99 reuses the same handler as report 97's projections entry, only with an
                ' export caption.
                If ModCustomer.imReportNumber = 99 Then
                    .Add("E&xport records", AddressOf lblFutureText_Click)

                End If
                .Add("-")
                .Add(WBarAbout)
            End With
        End With
        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(m)

    End Sub
    ''' <summary>
    ''' Shows FormPrintPrefs modally, but only when qsubLock("P") leaves imError at 0. The wait
    ''' cursor is reset at the end whether or not the dialog was opened.
    ''' </summary>
    Private Sub psubPrintPrefs()
        Dim bf As Form
        Me.Cursor = Cursors.WaitCursor

        qsubLock("P")
        If imError = 0 Then
            bf = New FormPrintPrefs
            Try
                bf.ShowDialog(Me)
            Catch ex As Exception
                ' A failure while opening or running the dialog is reported through
                ' qsubInternalError, combining Err.Description with the full exception text.
                Dim emsg As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                Dim smsg As String = "An error occurred trying to open (or while operating within) module: " & bf.Name & smFeed
                qsubInternalError(smsg, emsg)
            Finally
                ' The dialog is always disposed. Refresh and unlock run in their own Try, so an
                ' exception from either is swallowed and cannot skip the cursor reset.
                bf.Dispose()
                Try
                    Me.Refresh()
                    qsubUnLock("P")
                Catch
                End Try
            End Try
        End If

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Colours the box on entry and sets the F1 label. A box whose Tag is "Error" was marked by
    ''' psubleaveBoxes on a failed date, so date help and the DP1 picker open at once.
    ''' </summary>
    Private Sub psubEnterBox(ByVal bBox As TextBox)

        psubModColorSetAControlColor(bBox, "")
        '    note valid boxes are dates, report name and filter value display
        If CStr(bBox.Tag) = "Error" Then
            LabelF1.Text = modLabelSetText(LabelF1, "Date Help  F1")
            LabelF1.Visible = True

            ' Help is requested for iTbox, the form-level current box index, not for the bBox
            ' argument. Callers must have set iTbox to match.
            psubBoxAndFieldHelp(iTbox)
            lblDP1.Visible = True
            DP1.Visible = True

        Else
            Select Case bBox.Name
                Case "tboxReportName", "tboxValuesDisplay", "tboxValues"
                    LabelF1.Text = modLabelSetText(LabelF1, "Screen Help  F1")
                    LabelF1.Visible = True
                Case Else
                    LabelF1.Text = modLabelSetText(LabelF1, "Date Help  F1")
                    LabelF1.Visible = True
            End Select

        End If
    End Sub

    ''' <summary>
    ''' Empties the "Any Date" placeholder so the user starts typing into a blank box. The check is
    ''' case-sensitive here, while psubleaveBoxes compares in upper case.
    ''' </summary>
    Private Sub psubEnter(ByVal iTbox As Integer)
        Dim bBox As TextBox
        bBox = CType(balBoxes.Item(iTbox), TextBox)

        If bBox.Text = "Any Date" Then
            bBox.Text = Nothing
        End If

        psubEnterBox(bBox)
    End Sub
    ''' <summary>
    ''' Validates the box that iTbox points at, but only while bUpdatingTBoxValues is set. It clears
    ''' that flag at the end, so a second call without re-entering does nothing beyond restoring the
    ''' help display.
    ''' </summary>
    Private Sub psubleaveBoxes()

        lblError.Visible = False
        psubHelpdouse()
        LabelF1.Text = modLabelSetText(LabelF1, "Screen Help  F1")
        LabelF1.Visible = True
        If bUpdatingTBoxValues Then
            Dim bBox As TextBox
            bBox = CType(balBoxes.Item(iTbox), TextBox)

            Dim s As String = Trim(bBox.Text)
            If UCase(s) = "ANY DATE" Then
                s = ""
                bBox.Text = ""
            End If

            ' The last entry in balBoxes is the report-title box and skips all date handling.
            ' Indices 0 to 2 are never given the "Any Date" placeholder.
            If iTbox < balBoxes.Count - 1 Then

                ' Example: box 5 left blank becomes "Any Date" on the panel colour, while box 5
                ' holding a value turns light yellow.
                If Trim(s) = "" Then              ' turn background back to panel color
                    If iTbox > 2 Then
                        s = "Any Date"
                        psubModColorSetAControlColor(bBox, "PANEL")
                    End If
                Else
                    If iTbox > 2 Then
                        bBox.BackColor = Color.LightYellow
                    End If
                End If
            End If
            bBox.Text = s     ' show and process Any Date any case

            Dim c As TextBox
            Dim b As String
            c = CType(balBoxes.Item(iTbox), TextBox)

            If iTbox < balBoxes.Count - 1 Then
                b = UCase(Trim(c.Text))
                ' Only a real date string reaches modTestDate, which is expected to set imError.
                ' Blank boxes with index above 2 count as valid "Any Date"; blank boxes 0 to 2 set
                ' imError to 9.
                If b <> "ANY DATE" And b <> Nothing Then
                    b = modTestDate(c.Text)

                Else
                    If iTbox > 2 Then
                        imError = 0
                        b = "Any Date"
                    Else
                        imError = 9
                    End If
                End If
                ' A failure paints the box with the error colour and sets Tag to "Error" for
                ' psubEnterBox to detect. It also shows btnEscape so the user can leave the
                ' screen.
                If imError > 0 Then
                    c.BackColor = FColors.LblError.BackColor
                    c.Tag = "Error"

                    btnEscape.Visible = True
                Else
                    ' Only boxes above 2 take modTestDate's returned text. Boxes 0 to 2 keep what
                    ' was typed.
                    If iTbox > 2 Then
                        c.Text = b
                    End If
                    c.Tag = Nothing
                End If

            End If
            psubTestTag()
            ' imError is tested as psubTestTag leaves it, and that decides whether the four
            ' print/display labels are enabled.
            If imError > 0 Then
                bLetMeThrough = True
                modLabelEnable(LabelPrintRecords, False)
                modLabelEnable(LabelPrintTotals, False)
                modLabelEnable(LabelCRTRecords, False)
                modLabelEnable(LabelCRTTotals, False)
            Else

                modLabelEnable(LabelPrintRecords, True)
                modLabelEnable(LabelPrintTotals, True)
                modLabelEnable(LabelCRTRecords, True)
                modLabelEnable(LabelCRTTotals, True)
                lblError.Visible = False
                psubHelpdouse()

            End If
            bLetMeThrough = False

            bUpdatingTBoxValues = False
        End If
    End Sub

    ''' <summary>
    ''' Ends an edit of the field-filter value box. It hides F7 and disables its Window menu item
    ''' through the iw(1,*) indices recorded by psubMyMainMenu.
    ''' </summary>
    Private Sub psubLeaveFields()

        lblError.Visible = False
        psubHelpdouse()
        BtnF7.Visible = False
        MainMenu1.MenuItems(iw(1, 0)).MenuItems(iw(1, 1)).Enabled = False


        If bUpdatingFieldValues Then

            ' Row 0 of lboxFields holds the instruction text, so only rows 1 to Count-1 are saved
            ' as filters.
            If iLboxNumber > 0 And iLboxNumber < lboxFields.Items.Count Then

                Dim s As String = Nothing
                ' An empty value box passes Nothing, which psubDisplaySearchFields trims to an
                ' empty string and treats as no filter.
                If tboxValues.Text <> Nothing Then
                    s = modMakeNothing(tboxValues.Text)
                End If

                psubDisplaySearchFields(iFieldNumberValue, s)
                ' bLetMeThrough is held True while list contents are rewritten, as in the other
                ' routines here that change lboxFields.
                bLetMeThrough = True

                lboxFields.Items(0) = "(click and create/edit filter values for one or more fields)"
                bLetMeThrough = False

            End If

            tboxValues.Text = Nothing
            tboxValues.Enabled = False

        End If
        bUpdatingFieldValues = False
    End Sub
    ''' <summary>
    ''' Stores the trimmed filter for field ifld, counts active filters, and rewrites the list row
    ''' for that field with or without the filter marker. It also updates lblNoSearch to summarise
    ''' the count.
    ''' </summary>
    Private Sub psubDisplaySearchFields(ByVal ifld As Integer, ByVal st As String)

        bLetMeThrough = True
        saFValues(ifld) = Trim(st)
        Dim i As Integer
        Dim s, b As String
        Dim z As Integer

        ' lboxFieldsk maps a field number to its list row and is rebuilt on every call.
        Dim lboxFieldsk(imMaxFields + 1) As Integer

        iFieldsToSearch = 0
        For i = 1 To imMaxFields
            ' iFieldsToSearch counts every non-empty saFValues entry from 1 to imMaxFields, not
            ' just the field being changed.
            If saFValues(i) <> Nothing Then
                iFieldsToSearch += 1
            End If
            If i < lboxFields.Items.Count Then
                Try
                    ' Each row starts with a two-digit field number. Example: a row at index 3
                    ' reading "12 ..." sets lboxFieldsk(12) = 3. Rows without a numeric prefix
                    ' land in the Catch.
                    z = CInt(CType(lboxFields.Items(i), String).Substring(0, 2))
                    lboxFieldsk(z) = i
                Catch
                    lboxFieldsk(i) = 0
                End Try
            End If
        Next

        ' A field with no matching row maps to 0, so row 0 would be the one rewritten.
        s = CStr(lboxFields.Items(lboxFieldsk(ifld)))
        b = s
        z = 0

        ' Strips any existing marker before re-adding it. The marker is appended as four spaces
        ' then smdot, so for an 8-character base text smdot is found at position 13 and
        ' Substring(0, 8) restores the base.
        z = InStr(1, s, smdot, CompareMethod.Text)
        If z > 0 Then
            s = b.Substring(0, z - 5)
        End If


        If Trim(saFValues(ifld)) <> "" Then
            s = s & "    " & smdot & "  Filter  " & smdot
        End If
        bLetMeThrough = True
        lboxFields.Items(lboxFieldsk(ifld)) = s

        ' With no active filters the label blends into the panel. Otherwise it shows a count, for
        ' example 2 gives "2 fields have a Filter" with the dot markers.
        If iFieldsToSearch = 0 Then

            With lblNoSearch
                .BorderStyle = BorderStyle.None
                lboxFields.BackColor = PanelFields.BackColor
                .BackColor = lboxFields.BackColor
                .Text = "Field Filters are inactive."
            End With
        Else
            With lblNoSearch
                .BorderStyle = BorderStyle.FixedSingle
                psubModColorSetAControlColor(lblNoSearch, "INFO")
                Dim smsg As String = " field has"
                If iFieldsToSearch > 1 Then
                    smsg = " fields have"
                End If
                .Text = CStr(iFieldsToSearch) & smsg & " a  " & smdot & "  Filter  " & smdot
            End With
        End If
        bLetMeThrough = False
    End Sub
    Private Sub psubClose()

        Me.Close()
    End Sub

    ''' <summary>
    ''' Puts focus back on the box being edited and restores its caret. SelectionStart is read
    ''' before Focus and written back after, with any selected text dropped. Any exception falls
    ''' back to focusing the form.
    ''' </summary>
    Private Sub psubFocus()
        Try
            If bUpdatingTBoxValues Then
                Dim b As TextBox
                b = CType(balBoxes.Item(iTbox), TextBox)
                Dim i As Integer
                i = b.SelectionStart
                b.Focus()

                b.SelectionStart = i
                b.SelectionLength = 0
            ElseIf bUpdatingFieldValues Then
                Dim c As TextBox
                c = tboxValues
                Dim i As Integer
                i = c.SelectionStart
                c.Focus()

                c.SelectionStart = i
                c.SelectionLength = 0

            Else
                Me.Focus()
            End If

        Catch
            Me.Focus()
        End Try
    End Sub

    ''' <summary>
    ''' F1 handling depends on the current edit mode.
    ''' </summary>
    Private Sub psubF1()

        If bUpdatingFieldValues Then
            psubBoxAndFieldHelp(iLboxNumber)

        ElseIf bUpdatingTBoxValues Then
            If iTbox < balBoxes.Count - 1 Then
                ' In a date box F1 toggles the help. When the report info is showing, date help
                ' replaces it. Otherwise psubHelpdouse, now seeing bIHaveShownReportsInfo False,
                ' brings the report info back.
                If bIHaveShownReportsInfo = True Then
                    psubBoxAndFieldHelp(iTbox)
                    psubFocus()
                    LabelF1.Text = modLabelSetText(LabelF1, "Date Help  F1")
                    LabelF1.Visible = True
                Else
                    lblError.Visible = False
                    psubHelpdouse()
                    LabelF1.Text = modLabelSetText(LabelF1, "Date Help  F1")
                    LabelF1.Visible = True
                End If

            Else
                LabelF1.Text = modLabelSetText(LabelF1, "Screen Help  F1")
                LabelF1.Visible = True
                psubHelpdouse()
            End If
        Else
            ' Outside any edit, 99 sends psubBoxAndFieldHelp into its general-text branch, which
            ' sets bIJustDisplayedFieldValue. The following psubHelpdouse call then leaves that
            ' text showing.
            psubBoxAndFieldHelp(99)
            psubHelpdouse()
        End If
    End Sub
    ''' <summary>
    ''' Builds help text and geometry for a date box, the title box or the field-filter area, then
    ''' shows it through qsubRTBHelp. It first hides the report info panel if it is showing.
    ''' </summary>
    Private Sub psubBoxAndFieldHelp(ByVal iHelpbox As Integer)
        If bIHaveShownReportsInfo Then
            qRTBTemp.Visible = False
            qlblRTB.Visible = False
            Me.Refresh()
            bIHaveShownReportsInfo = False
        End If
        bDisplayingDateHelp = False


        Dim s As String = ""
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer
        Dim z As String = ""

        If bUpdatingTBoxValues Then
            bIJustDisplayedFieldValue = False

            Dim bBox As TextBox
            bBox = CType(balBoxes.Item(iHelpbox), TextBox)
            If iHelpbox < balBoxes.Count - 1 Then
                ' Indices 3 to 14 are From/Through date pairs. Each pair maps to one saFName
                ' entry, e.g. boxes 7 and 8 both use field 24. Any other index exits before
                ' showing anything.
                If iHelpbox >= 3 Then



                    ' The box and its selection are saved so focus and selection can be restored
                    ' after the help panel appears.
                    bTempHelpBox = bBox
                    iBoxSelectionStartHelp = bBox.SelectionStart
                    iboxSelectionLengthHelp = bBox.SelectionLength
                    '    note valid boxes are dates, report name, percents and filter value display
                    Dim sBox As String = ""
                    Dim iFname As Integer
                    Dim smPattern As String
                    Select Case iHelpbox
                        Case 3, 4
                            iFname = 12
                            sBox = saFName(iFname)
                        Case 5, 6
                            iFname = 19
                            sBox = saFName(iFname)
                        Case 7, 8
                            iFname = 24
                            sBox = saFName(iFname)
                        Case 9, 10
                            iFname = 34
                            sBox = saFName(iFname)
                        Case 11, 12
                            iFname = 37
                            sBox = saFName(iFname)

                        Case 13, 14
                            iFname = 58   'cash in checking record  from not yet to date
                            sBox = saFName(iFname)
                        Case Else
                            Exit Sub
                    End Select
                    ' DP1 is seeded from the box text. If that throws, odd (From) boxes use smDate
                    ' with the two characters at offset 3 replaced by "01", and even (Through)
                    ' boxes use smDate unchanged.
                    Try
                        DP1.Value = modGetDate(bTempHelpBox.Text, False)

                    Catch
                        Dim sd As String = ""
                        Select Case iHelpbox
                            Case 1, 3, 5, 7, 9, 11, 13
                                sd = smDate.Substring(0, 3) & "01" & smDate.Substring(5)
                            Case 2, 4, 6, 8, 10, 12, 14
                                sd = smDate
                        End Select
                        DP1.Value = modGetDate(sd, True)
                    End Try

                    Dim smsg As String = ""
                    ' The help body is built with formatting codes (cmBold, cmFont12 and others)
                    ' that qsubRTBHelp renders. smPattern is inserted wherever the expected date
                    ' format is described.
                    smPattern = modfunGetDatePattern()
                    smsg = smFeed & smFeed & smFeed
                    smsg = smsg & cmBold & cmFont12 & cmGreen & sBox & " Filter" & smFeed
                    smsg = smsg & smFeed
                    smsg = smsg & "Filters allow a report to only include certain records." & smFeed

                    smsg = smsg & "Inactive date filters display ""Any Date""." & smFeed
                    smsg = smsg & cmFont08 & cmItalic & "     To delete an active date filter, set value to blank.  Do not enter ""Any Date""." & smFeed

                    smsg = smsg & smFeed
                    smsg = smsg & cmBold & "From: Any Date    Through: Any Date" & smFeed
                    smsg = smsg & "Do not test " & sBox & "s." & smFeed
                    smsg = smsg & """Any Date"" means to bypass the Filter.  Records with any value in this field will be included." & smFeed
                    smsg = smsg & "     If all date Filters are ""Any Date"" and no other field Filters are in use, the report will be comprised of all records." & smFeed

                    smsg = smsg & smFeed
                    smsg = smsg & cmBold & "From: Any Date    Through: " & smPattern & smFeed
                    smsg = smsg & "Only include a record if its " & sBox & " is less than or equal to the Through date." & smFeed
                    smsg = smsg & "     A record with a blank field value will be included." & smFeed

                    smsg = smsg & smFeed
                    smsg = smsg & cmBold & "From: " & smPattern & "     Through: Any Date" & smFeed
                    smsg = smsg & "Only include a record if its " & sBox & " contains a " & smPattern & " date AND the date is equal to or greater than From date." & smFeed
                    smsg = smsg & "     A record with a blank field value will not be included." & smFeed

                    smsg = smsg & smFeed
                    smsg = smsg & cmBold & "From: " & smPattern & "     Through: " & smPattern & "." & smFeed
                    smsg = smsg & "Only include a record if its " & sBox & " contains a " & smPattern & " date within or equal to the test range dates." & smFeed
                    smsg = smsg & "     A record with a blank field value will not be included." & smFeed


                    smsg = smsg & smFeed
                    smsg = smsg & cmBold & "From: " & ShowAnyDate("01/01/1901") & "    Through: Any Date" & smFeed
                    smsg = smsg & "Only include a record if its " & sBox & " IS NOT blank." & smFeed

                    smsg = smsg & smFeed
                    smsg = smsg & cmBold & "From: Any Date     Through: " & ShowAnyDate("01/01/1901") & smFeed
                    smsg = smsg & "Only include a record if its " & sBox & " IS blank." & smFeed

                    smsg = smsg & smFeed
                    smsg = smsg & "For test purposes, the system sets" & smFeed
                    smsg = smsg & "     Filter date From Any Date to: 0/0/0000" & smFeed
                    smsg = smsg & "     Filter date Through Any Date to: " & ShowAnyDate("12/31/2199") & smFeed
                    smsg = smsg & "     Field value of blank to: 0/0/0000" & smFeed

                    smsg = smsg & "Filters can be used in multiple date fields, such as using a range for Begin Date AND Review/Maturity Date." & smFeed

                    smsg = smsg & smFeed
                    smsg = smsg & moddataType(2)
                    s = smsg
                End If

                ' Date help covers the report-name and field panels, with its height 20 less than
                ' the two panels combined.
                j = PanelReportName.Top
                i = PanelReportName.Width
                k = PanelReportName.Left
                m = PanelReportName.Height + PanelFields.Height - 20
                z = "F1 or click Help display to close"
                bDisplayingDateHelp = True
                ' If the panel took focus from the date box, focus goes back to the box and its
                ' saved selection is restored.
                If iHelpbox > 2 AndAlso ActiveControl.Name <> bTempHelpBox.Name Then
                    bTempHelpBox.Focus()
                    bTempHelpBox.SelectionStart = iBoxSelectionStartHelp
                    bTempHelpBox.SelectionLength = iboxSelectionLengthHelp
                    bIHaveShownReportsInfo = False
                End If
            Else
                ' The title box gets no date help. lblError is positioned just under it for the
                ' blank-title message.
                With lblError
                    .Top = PanelReportName.Top + PanelReportName.Height + 10
                    .Left = PanelReportName.Left + tboxReportName.Left
                    .Height = 16
                    .Width = tboxReportName.Width
                End With

                s = "Report title can not be blank."
            End If


        Else
            ' Field help sits over the value panel, widened by 100 to the left.
            j = PanelValues.Top + tboxValuesDisplay.Top - 10
            i = PanelValues.Width + 100
            k = PanelValues.Left - 100
            m = PanelValues.Height - tboxValuesDisplay.Top - 10


            bIJustDisplayedFieldValue = True
            ' BtnF7 is moved to the top-right corner of lboxFields, where it stays visible as the
            ' close control.
            With BtnF7
                .Top = PanelFields.Top + lboxFields.Top
                .Left = PanelFields.Left + lboxFields.Left + lboxFields.Width - BtnF7.Width
                z = "Field Filters (click here to close this display)"

            End With
            If bUpdatingFieldValues Then
                ' A positive index shows filter syntax for the field being edited. Field 30 gets
                ' ID-and-range examples; others are chosen by saFType (M, R, N, otherwise the
                ' alpha text).
                If iHelpbox > 0 Then
                    lblValues.Text = saFName(iFieldNumberValue) & ": Only include values matching:"
                    s = cmBold & "Filter1" & smFeed
                    s = s & cmBold & "Filter2 ...." & smFeed
                    s = s & "Enter one or more Filters to only include records with those values." & smFeed
                    s = s & cmBold & cmGreen & "Field " & iFieldNumberValue & " " & saFName(iFieldNumberValue) & smFeed
                    Select Case iFieldNumberValue
                        Case 30
                            s = s & "Randomly enter ID numbers and/or range(s)." & smFeed
                            s = s & "Filter values to only include one or more IDs:" & smFeed
                            s = s & "145" & smFeed
                            s = s & "268-379" & smFeed
                            s = s & "12" & smFeed
                            s = s & "10-20*" & smFeed
                            s = s & "    (*If above were all filters, ID 12 would be selected only once)" & smFeed

                        Case Else
                            Select Case saFType(iFieldNumberValue)
                                Case "M"
                                    s = s & pfunIncludeNumeric()
                                Case "R"
                                    s = s & pfunIncludeRate()
                                Case "N"
                                    s = s & pfunIncludeMonth()

                                Case Else
                                    s = s & pfunIncludeAlpha()
                            End Select

                    End Select
                    tboxValues.Focus()

                ElseIf iHelpbox = 0 Then
                    lblValues.Text = "Enter one or more filter values"
                    Exit Sub
                End If
            Else

                s = "Change values to suit your purpose." & smFeed

                If ModCustomer.bEOM = True Then

                    s = s & "Calculation Date range can be for one month only." & smFeed
                End If
            End If
        End If

        ' Arguments are passed as left, top, width, height, text and caption, the same order
        ' psubHelpdouse uses.
        qsubRTBHelp(k, j, i, m, s, z)
        BtnF7.BringToFront()                 ' to prevent label from being hidden behind helpboxes
        qRTBTemp.SelectionStart = 0
        qRTBTemp.ContextMenu = ContextMenu1
        ' For date boxes the DP1 picker and its label are placed in the top-left corner of the
        ' help panel and brought in front of it.
        If bUpdatingTBoxValues = True Then
            If iHelpbox < balBoxes.Count - 1 Then
                With lblDP1
                    .Top = qRTBTemp.Top + 4
                    .Left = qRTBTemp.Left + 4
                    .Height = 16
                    .Width = DP1.Width - 2
                    .BringToFront()
                    .Visible = True
                End With
                With DP1
                    .Top = lblDP1.Top + lblDP1.Height
                    .Left = lblDP1.Left
                    .BringToFront()
                    .Visible = True
                End With
            End If
        End If
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Shows the default report info panel over PanelValues. It does nothing while that panel is
    ''' already shown or while field help has just been displayed.
    ''' </summary>
    Private Sub psubHelpdouse()

        Dim ireport As Integer
        If bIHaveShownReportsInfo = False Then
            If bIJustDisplayedFieldValue = False Then

                lblDP1.Visible = False
                DP1.Visible = False
                qRTBTemp.Visible = False
                qlblRTB.Visible = False
                Me.Refresh()
                Dim smsg As String = ""
                ireport = ModCustomer.imReportNumber
                ' Reports 1 and 2 pass empty text and others pass "R70". The audit flags are
                ' checked last and override it, with bAuditRecap taking precedence over
                ' bAuditReport.
                Select Case ireport
                    Case 1, 2
                    Case Else
                        smsg = "R70"
                End Select
                If bAuditReport = True Then
                    smsg = "R40"
                End If
                If bAuditRecap = True Then
                    smsg = "R41"
                End If
                ' The height leaves room for the qlblRTB caption below the text panel.
                qsubRTBHelp(PanelValues.Left, PanelValues.Top, PanelValues.Width, PanelValues.Height + 1 - qlblRTB.Height, smsg, smMouseRightClick & " mouse for more Help")
                qRTBTemp.SelectionStart = 0
                qRTBTemp.ContextMenu = ContextMenu1
                bIHaveShownReportsInfo = True
                qRTBTemp.Visible = True
                qlblRTB.Visible = True
                bDisplayingDateHelp = False
                Me.Refresh()
            End If

        End If
    End Sub
End Class
