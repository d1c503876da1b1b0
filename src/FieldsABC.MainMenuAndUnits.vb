' Builds the form's main menu and runs a monthly-units editor that is shown only when bmPPQMethod6
' is set. RTB6 holds one label line per month of the term, and RTB7 holds the total units followed
' by one units entry per month. Editing RTB7 leads to validation that sets bUnitsError, shows the
' remaining units and rebuilds sOutgoingUnits as backslash-separated text, which is later stamped
' into samRecord(6). psubSetLabels turns field errors and bUnitsError into function-key label
' visibility and mirrors it onto menu items. It finds the View and Window items through the iView
' and iW indexes recorded while the menu was built, so the menu must be built before labels are
' set.
Partial Public Class FieldsABC : Inherits MasterForm


    ''' <summary>
    ''' Builds a new MainMenu, then replaces MainMenu1's contents with it. The first top-level
    ''' caption is copied from the first menu item of moddata.ModForm.MainMenu1. Enabled states are
    ''' taken from label visibility at build time, and psubSetLabels refreshes only some of them
    ''' later.
    ''' </summary>
    Private Sub psubMyMainMenu()
        ' old menu code replaced by 09-22-2015
        Dim MyMainMenu As New System.Windows.Forms.MainMenu()
        With MyMainMenu.MenuItems
            .Add(moddata.ModForm.MainMenu1.MenuItems(0).Text)
            ' Count - 1 always addresses the top-level item just added, so each submenu is filled
            ' under the menu added before it; the same pattern repeats for View, Window and Help.
            With MyMainMenu.MenuItems(MyMainMenu.MenuItems.Count - 1).MenuItems
                ' This item's Enabled is set only here from LabelF9 and is not refreshed by
                ' psubSetLabels.
                .Add("&Print all fields", AddressOf btnF9_Click).Enabled = Me.LabelF9.Visible
                .Add("-")
                MenuFileCopy = New MenuItem("&Copy " & modAmoType & " schedule", AddressOf CopyAmoSchedule_click)
                MenuFileCopy.Enabled = True
                .Add(MenuFileCopy)
                .Add("-")
                .Add("&Escape", AddressOf btnEscape_Click)
                ' Both branches assign MenuF4, which psubSetLabels enables unconditionally, so
                ' MenuF4 always exists after this method. MenuF6 exists only when walking through
                ' fields.
                If bmWalkingThruFields = False Then
                    .Add("-")
                    MenuF4 = New System.Windows.Forms.MenuItem("&Finished with this record", AddressOf btnF4_Click)
                    .Add(MenuF4)
                Else
                    .Add("-")

                    MenuF4 = New System.Windows.Forms.MenuItem("&Finished, get next record", AddressOf btnF4_Click)
                    .Add(MenuF4)
                    .Add("-")

                    MenuF6 = New System.Windows.Forms.MenuItem("Finished, get &prior record", AddressOf btnF6_Click)
                    .Add(MenuF6)
                End If
                If bmMarketing Then
                    .Add("&Marketing Screen", AddressOf psubShowMarketing_click)
                End If
            End With
            ' WBarEdit is added as a single top-level item, so View lands at top-level index 2 and
            ' Window at 3.
            .Add(WBarEdit)

            .Add("&View")
            With MyMainMenu.MenuItems(MyMainMenu.MenuItems.Count - 1).MenuItems
                ' Monthly Projections starts disabled for the default record or when LabelF5 is
                ' hidden.
                Dim bViewEnabled As Boolean = True
                If bIAmDefault Then bViewEnabled = False
                If Me.LabelF5.Visible = False Then bViewEnabled = False
                .Add("Monthly &Projections", AddressOf Me.BtnF5Calc_Click).Enabled = bViewEnabled
                ' Records the position of Monthly Projections as (top-level index, submenu index)
                ' so psubSetLabels can reach it later. With File 0, WBarEdit 1 and View 2 as its
                ' first entry, iView(0,0) = 2 and iView(0,1) = 0.
                iView(0, 0) = MyMainMenu.MenuItems.Count - 1
                iView(0, 1) = MyMainMenu.MenuItems(iView(0, 0)).MenuItems.Count - 1
            End With

            .Add("&Window")
            With MyMainMenu.MenuItems(MyMainMenu.MenuItems.Count - 1).MenuItems
                Dim bWindowEnabled As Boolean = True
                If bIAmDefault Then bWindowEnabled = False
                If Me.LabelF8.Visible = False Then bWindowEnabled = False
                .Add("F8 &Adjustment", AddressOf Me.BtnAdjust_Click).Enabled = bWindowEnabled
                ' Same bookkeeping for F8 Adjustment: Window is the fourth top-level item and F8
                ' Adjustment its first entry, giving iW(0,0) = 3 and iW(0,1) = 0.
                iW(0, 0) = MyMainMenu.MenuItems.Count - 1
                iW(0, 1) = MyMainMenu.MenuItems(iW(0, 0)).MenuItems.Count - 1
                .Add("-")
                MenuF7 = New System.Windows.Forms.MenuItem("&Get a value", AddressOf btnF7_Click)
                .Add(MenuF7)
                ' MenuF12 is created only under bmAllocate; psubSetLabels checks the same flag
                ' before touching it.
                If bmAllocate Then
                    .Add("-")
                    MenuF12 = New System.Windows.Forms.MenuItem("Edit Allocation &Methods", AddressOf btnallocateEdit_Click)
                    .Add(MenuF12)
                End If
            End With

            .Add("&Help")
            With MyMainMenu.MenuItems(MyMainMenu.MenuItems.Count - 1).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")
                .Add("Screen &Tips", AddressOf btnqtips_Click)
                .Add("&Navigation keytops", AddressOf qMsgBoxNavigate_Click)
                .Add("-")
                ' The help topics are left out when imWhat is 3, the mode psubSetLabels treats as
                ' delete, and for the default record.
                If imWhat <> 3 Then
                    If bIAmDefault = False Then
                        .Add("Help: Ad&justment", AddressOf lblAltTerm_DoubleClick)
                        .Add("Help: &Convert existing records", AddressOf lblAltAmount_DoubleClick)
                        .Add("Help: Field &listing", AddressOf Me.lblClick1_Click)
                        .Add("Allocation &Overview", AddressOf lblclickHelpAlloc_Click)
                        .Add("-")
                    End If
                End If
                .Add(WBarAbout)
            End With

            ' Clearing first means MergeMenu leaves MainMenu1 holding only the freshly built
            ' items, so a rebuild does not stack a second copy of each menu.
            MainMenu1.MenuItems.Clear()
            MainMenu1.MergeMenu(MyMainMenu)
        End With
    End Sub

    ''' <summary>
    ''' Lays out the units editor under the disposal panel, or under the alternates panel when field
    ''' lengths 21 and 22 are both zero. RTB6 is 150 wide and RTB7 takes the rest of the panel
    ''' width, both running down to iMyFormHeight. Any exception hides both boxes; when bmPPQMethod6
    ''' is off, both are simply hidden.
    ''' </summary>
    Private Sub psubShowRTB7()
        LblRTB7RemainingUnits.Text = ""
        If bmPPQMethod6 = True Then
            Try
                If iaFLen(21) = 0 And iaFLen(22) = 0 Then
                    LblRTB7RemainingUnits.Top = PanelAlternates.Top + PanelAlternates.Height + 5
                Else
                    LblRTB7RemainingUnits.Top = PanelDisposal.Top + PanelDisposal.Height + 5
                End If
                LblRTB7RemainingUnits.Visible = True

                RTB6.Top = LblRTB7RemainingUnits.Top + LblRTB7RemainingUnits.Height + 2
                RTB6.Left = PanelDisposal.Left
                RTB6.Width = 150
                If Trim(samRecord(23)) <> "" Then
                    'dont show else da accountant will get confused
                End If
                RTB6.Height = iMyFormHeight - RTB6.Top
                With RTB7
                    .Top = RTB6.Top
                    .Height = RTB6.Height
                    .Left = RTB6.Left + RTB6.Width + 2
                    .Width = PanelDisposal.Width - (RTB6.Width + 2)
                End With
                With LblRTB7RemainingUnits
                    .Left = RTB6.Left
                    .Width = PanelDisposal.Width

                End With

                ' get initial text
                If sIncomingUnits = "" Then
                    sIncomingUnits = "100\0"
                Else
                    Try
                        Dim s() As String
                        ' 0 = total units, 1 = last month's units, 2 = units used, 3 = units left
                        s = Split(modDailyfunMethod6GetTotalandUsedandRemainingUnits(samRecord(6), samRecord(27), samRecord(28), samRecord(29)), "\", -1, CompareMethod.Text)
                        sIncomingUnitsTotal = Trim(s(0))
                        If UBound(s) > 1 Then sIncomingUnitsUsed = Trim(s(2))
                        If UBound(s) > 2 Then sincomingUnitsRemain = Trim(s(3))
                    Catch
                        ' An empty total suppresses the stored-units summary that psubUpdateRTB6
                        ' would otherwise print.
                        sIncomingUnitsTotal = ""
                    End Try
                End If
                ' Starts the outgoing text equal to the incoming text so it is defined even before
                ' validation rebuilds it.
                sOutgoingUnits = sIncomingUnits
                Call psubSetRTB7Months(samRecord(7), sIncomingUnits)
            Catch
                RTB6.Visible = False
                RTB7.Visible = False
            End Try
        Else
            RTB6.Visible = False
            RTB7.Visible = False

        End If
    End Sub

    Private Sub psubSetRTB7Months(ByVal imonths As Integer, ByVal srtb7text As String)
        If bmPPQMethod6 = True Then
            Try
                Dim s() As String
                s = Split(srtb7text, "\", -1, CompareMethod.Text)
                Call psubUpdateRTB6()
                RTB7.Text = s(0) & smFeed ' This is the total units, but a month of units exists for the totals as the first one, so for the first line we will use total units
                If UBound(s) > 0 Then
                    Dim i As Integer
                    For i = 1 To UBound(s)
                        RTB7.Text &= s(i) & smFeed
                    Next
                End If

                Call psubUpdateRemainingUnits()

            Catch
                RTB6.Text = "Error setting months"
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Validates RTB7 and computes the remaining units, setting bUnitsError, the label text and
    ''' sOutgoingUnits. It does nothing beyond zeroing dRemainingRTB7Units unless bmPPQMethod6 is
    ''' set and the method box holds 6. Its last step is psubSetLabels, so a units error hides the
    ''' finish labels.
    ''' </summary>
    Private Sub psubUpdateRemainingUnits()
        bUnitsError = False
        sUnitsErrorMessage = ""
        If bmPPQMethod6 = True Then
            ' good
        Else
            dRemainingRTB7Units = 0
            Exit Sub
        End If
        If Trim(tboxMethod.Text) <> "6" Then
            dRemainingRTB7Units = 0
            Exit Sub
        End If
        ' color it ok or error
        LblRTB7RemainingUnits.Text = " "

        Try
            Dim iTerm As Double = 0
            Try
                ' Implicit conversion of the text to Double throws on non-numeric input, and the
                ' catch turns that into an "Invalid Term" error.
                If Trim(tboxTerm.Text) <> "" Then iTerm = tboxTerm.Text
            Catch
                LblRTB7RemainingUnits.Text &= "Invalid Term"
                bUnitsError = True
            End Try

            Dim iaTerm As Double = 0
            Try
                ' A blank or non-numeric alternate term is not an error; it just leaves iaTerm at
                ' 0. A positive alternate term overrides the term.
                iaTerm = tboxAltTerm.Text
                If iaTerm > 0 Then iTerm = iaTerm
            Catch
                iaTerm = 0
            End Try

            If bUnitsError = False Then
                Dim s As String = RTB7.Text

                ' check for blank paragraphs at the end
                Dim iLen As Integer
                iLen = Len(s)
                If iLen > 1 Then
                    If s.Substring(0, 1) <> vbLf Then ' unless its the first character, then backspace over it
                        If s.Substring(iLen - 1, 1) = vbLf Then
                            While s.Substring(Len(s) - 1, 1) = vbLf
                                s = s.Substring(0, Len(s) - 1)
                            End While
                        End If
                    End If
                End If

                Dim srr() As String
                ' Carriage returns are dropped and lines are split on LF, so srr(0) is the total
                ' and UBound equals the month count. For "100\n5\n5", iLines is 2, which is an
                ' error when the term is 1.
                srr = Split(s.Replace(vbCr, ""), vbLf, -1, CompareMethod.Text)
                Dim iLines As Integer = UBound(srr)
                If iLines > iTerm Then
                    If iTerm > 0 Then
                        bUnitsError = True
                        Dim sTermLabel As String = "Term"
                        If iaTerm > 0 Then sTermLabel = "Alternate Term"

                        LblRTB7RemainingUnits.Text &= "The Number of monthly Unit entries exceeds " & sTermLabel
                    End If
                End If

                ' A non-numeric total throws here and reaches the outer catch, giving "Unable to
                ' calculate Units". Format followed by assignment back to Double rounds to five
                ' decimals.
                Dim dTotalUnits As Double = srr(0)
                dTotalUnits = Format(dTotalUnits, "#,##0.00000")
                sOutgoingUnits = srr(0)
                dRemainingRTB7Units = dTotalUnits
                Dim dUnitsThisMonth As Double = 0
                If dTotalUnits <= 0 Then
                    bUnitsError = True
                    LblRTB7RemainingUnits.Text &= " TotalUnits must be greater than zero"
                End If
                ' Months are subtracted from the total only when the term is positive. Total 100,
                ' months 30 and 50, term 12 gives 100 - 30 - 50 = 20, shown as "Remaining Units:
                ' 20 Will be taken in final month".
                If bUnitsError = False Then
                    If UBound(srr) > 0 Then
                        For iLines = 1 To UBound(srr)
                            ' A blank month counts as 0 and is written back as "0", so the
                            ' outgoing text never holds an empty month.
                            If Trim(srr(iLines)) = "" Then
                                srr(iLines) = "0"
                            End If
                            If Trim(srr(iLines)) <> "" Then
                                Try
                                    dUnitsThisMonth = srr(iLines)
                                    If iTerm > 0 Then
                                        dTotalUnits = dTotalUnits - dUnitsThisMonth
                                        dTotalUnits = Format(dTotalUnits, "#,##0.00000")
                                        dRemainingRTB7Units = dTotalUnits
                                    End If
                                Catch
                                    LblRTB7RemainingUnits.Text &= " Invalid Units for Month " & iLines
                                    bUnitsError = True
                                End Try
                            End If
                            ' Rebuilds sOutgoingUnits as total\month1\month2…, the layout that
                            ' psubSetRTB7Months and psubDoWeAddUnitsToMethod split on.
                            sOutgoingUnits &= "\" & srr(iLines)
                        Next
                    Else
                        ' A total with no month lines is an error; this assignment replaces any
                        ' earlier label text rather than appending.
                        bUnitsError = True
                        LblRTB7RemainingUnits.Text = "One or more Monthly Units is required"
                    End If
                End If
                If bUnitsError = False Then
                    LblRTB7RemainingUnits.Text &= " Remaining Units: " & dTotalUnits
                    ' A negative remainder means the months add up to more than the total.
                    If dTotalUnits < 0 Then
                        bUnitsError = True
                        LblRTB7RemainingUnits.Text &= " Must be zero or a positive number"
                    Else
                        If dTotalUnits > 0 Then
                            If iTerm > 0 Then
                                LblRTB7RemainingUnits.Text &= " Will be taken in final month"
                            End If
                        End If
                    End If
                End If
            End If
        Catch
            LblRTB7RemainingUnits.Text &= "Unable to calculate Units "

            bUnitsError = True
        End Try
        ' paint the box
        If bUnitsError = True Then
            LblRTB7RemainingUnits.BackColor = FColors.LblError.BackColor
        Else
            LblRTB7RemainingUnits.BackColor = Me.lblDesc.BackColor
        End If
        ' Runs last so label visibility reflects the bUnitsError just computed.
        psubSetLabels()
    End Sub

    Private Sub psubDisplayUnitsError()
        ' Shows whatever message psubUpdateRemainingUnits last left in the label, so it is only
        ' meaningful after that method has run.
        qsubOK(LblRTB7RemainingUnits.Text & smFeed, "Error with Units")
    End Sub

    ''' <summary>
    ''' Stamps the units into the method field. For method 6, an existing "|…" suffix is dropped by
    ''' resetting the field to "6", then the outgoing units are appended with feeds removed, e.g.
    ''' "6|100\30\50". dBeginningUnits takes the first value, the total. For method 8, only the
    ''' suffix is removed.
    ''' </summary>
    Private Sub psubDoWeAddUnitsToMethod()
        ' only show units if method is 6
        Dim sMethod As String = modGetSam6()
        Select Case sMethod
            Case "6"
                dBeginningUnits = 0
                If InStr(samRecord(6), "|") > 0 Then
                    samRecord(6) = "6"
                End If

                samRecord(6) &= "|" & sOutgoingUnits.Replace(smFeed, "").Replace(vbCr, "").Replace(vbLf, "")

                Try
                    Dim s() As String
                    s = Split(sOutgoingUnits, "\", -1, CompareMethod.Text) ' the first mont will be the incoming total units
                    dBeginningUnits = s(0) ' will hopefully always be the first monthly units entered
                Catch
                    dBeginningUnits = 0
                End Try


            Case "7XXXX" ' no longer used in DLT
                'once you have stamped a version (6 denotes a method and units)
                'you keep that version for the life of the disposal. It must remain
                'the same so on the sell screen the method will have to stay at 6//50 units
                If InStr(samRecord(6), "|") > 0 Then
                    samRecord(6) = "7"
                End If
            Case "8"
                If InStr(samRecord(6), "|") > 0 Then
                    samRecord(6) = "8"
                End If
            Case Else
                'N/A thing
        End Select

    End Sub

    ''' <summary>
    ''' Rebuilds RTB6 as a "TotalUnits" header, which lines up with RTB7's total line, then one line
    ''' per month of the term, so month i faces RTB7 line i. The alternate term overrides the term.
    ''' Any field error sets the term to 0, leaving only the header.
    ''' </summary>
    Private Sub psubUpdateRTB6()
        If bmPPQMethod6 = True Then ' then you can continue
            RTB6.Text = "TotalUnits" & smFeed
            Try
                'init amount
                Dim dt As String = ChangeToMDY(Trim(aRestoreValues(3)))
                Dim iterm As Integer = 0
                If Trim(tboxTerm.Text) <> "" Then
                    iterm = tboxTerm.Text
                End If
                If Trim(tboxAltTerm.Text) <> "" Then
                    Dim iaterm As Integer = tboxAltTerm.Text
                    If iaterm > 0 Then iterm = iaterm
                End If
                ' check for alternate begining date
                If tboxAltBegin.Text <> "" Then
                    ' A non-blank alternate beginning date switches the start date from restore
                    ' value 3 to restore value 18.
                    dt = ChangeToMDY(Trim(aRestoreValues(18)))
                End If
                If pfunAreThereAnyFieldErrors() > 0 Then iterm = 0
                If iterm > 0 Then
                    For i As Integer = 1 To iterm
                        Try
                            ' The year is taken from characters 6 to 9 of the date string. If
                            ' building the date text fails, only "Month n" is written for that
                            ' line and the date is not advanced.
                            Dim s As String = modFunGetAlphaMonth(dt) & " " & dt.Substring(6, 4) & "   "
                            RTB6.Text &= s
                            dt = ChangeDateToMDY(modAddTime(modGetDate(dt, True), 1, 1))
                        Catch
                            ' no action
                        End Try
                        RTB6.Text &= "Month " & i & smFeed
                    Next
                    ' The stored-units summary appears only when psubShowRTB7 read a total; used
                    ' and remaining units are nested so each prints only when the one before it
                    ' exists.
                    If sIncomingUnitsTotal <> "" Then
                        RTB6.Text &= smFeed
                        RTB6.Text &= "Initial Units prior" & smFeed
                        RTB6.Text &= "to any adjustments" & smFeed
                        RTB6.Text &= "Total Units " & sIncomingUnitsTotal & smFeed
                        If sIncomingUnitsUsed <> "" Then
                            RTB6.Text &= "Units Taken " & sIncomingUnitsUsed & smFeed
                            If sincomingUnitsRemain <> "" Then
                                RTB6.Text &= "Units Remain " & sincomingUnitsRemain & smFeed
                            End If
                        End If
                    End If

                End If
            Catch
                RTB6.Text = "Error updating with a term"
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Hiding LabelF6 is the signal psubSetLabels reads to treat delete mode as edit, so the record
    ''' can no longer be deleted from this screen.
    ''' </summary>
    Private Sub psubChangingFromDeleteARecordToEdit()
        LabelF6.Visible = False
        Dim s As String = "A field value has changed during the Delete process." & smFeed
        s &= "Because you opted to edit the record, the system will err on the safe side and place this screen into edit mode." & smFeed
        s &= "The record can no longer be deleted on this screen." & smFeed
        s &= smFeed
        s &= "    To delete the record, Escape and choose the delete function again." & smFeed
        s &= "    Or you may continue editing the record, then Finish." & smFeed
        s &= smFeed
        Call qfunMsgBox(s, "Switch from Delete to Edit", "O", "O", "1")
        psubSetLabels()
    End Sub

    Private Sub psubSetLabels()
        ' updated 1-14-2013
        Dim bNoError As Boolean = True
        ' Any field error or units error hides every finish and action label regardless of mode.
        If pfunAreThereAnyFieldErrors() > 0 Or bUnitsError = True Then bNoError = False
        If bNoError = False Then
            ' 1-20-2014 remove the allocate labels as well
            LabelF4.Visible = False
            LabelF5.Visible = False
            LabelF8.Visible = False
            LblF8Message.Visible = False
            LabelF11.Visible = False
            LabelF12.Visible = False
            ' if errors do not allow them to finish
        Else
            ' Works on a copy so imWhat stays 3 while the labels behave as edit.
            Dim bWhatsUp As Integer = imWhat
            If bWhatsUp = 3 Then
                If LabelF6.Visible = False Then ' delete a record has changed to delete a record and has turned into edit
                    bWhatsUp = 2 ' switch to edit
                End If
            End If
            Select Case bWhatsUp ' pg1
                Case 1 ' add
                    ' In add mode, Finish needs a non-blank description.
                    If Trim(tboxDesc.Text) <> "" Then
                        LabelF4.Visible = True
                    Else
                        LabelF4.Visible = False
                    End If
                    LabelF5.Visible = True
                    LabelF8.Visible = False
                    LblF8Message.Visible = False
                    LabelF11.Visible = bmAllocate
                    LabelF12.Visible = bmAllocate
                Case 2
                    LabelF4.Visible = True
                    If bIAmDefault = False Then
                        LabelF5.Visible = True
                        ' The F8 adjustment and its message appear only when the calculation date
                        ' box has a value.
                        If Trim(tboxCalcDate.Text) = "" Then ' i think only sold equipment that is in a second file can have a remaining amount (finc file amount is always positive) so we wont worry about having a negative amount here
                            LabelF8.Visible = False
                            LblF8Message.Visible = False
                        Else
                            LabelF8.Visible = True
                            LblF8Message.Visible = True
                            LblF8Message.BringToFront()
                        End If
                        LabelF11.Visible = bmAllocate
                        LabelF12.Visible = bmAllocate
                    Else
                        LabelF5.Visible = False
                        LabelF8.Visible = False
                        LblF8Message.Visible = False
                        LabelF11.Visible = False
                        LabelF12.Visible = bmAllocate
                    End If
                Case 3
                    ' delete
                    LabelF4.Visible = False
                    LabelF5.Visible = False
                    LabelF8.Visible = False
                    LblF8Message.Visible = False
                    LabelF11.Visible = False
                    LabelF12.Visible = False
            End Select
        End If
        ' MenuF12 exists only under bmAllocate, and MenuF4 must already be set by psubMyMainMenu,
        ' so the menu has to be built before this runs.
        If bmAllocate Then
            MenuF12.Enabled = Me.LabelF12.Visible
        End If
        MenuF4.Enabled = Me.LabelF4.Visible

        ' These stored positions address whatever item sits there, so reordering psubMyMainMenu
        ' without updating iView or iW would enable the wrong items.
        MainMenu1.MenuItems(iView(0, 0)).MenuItems(iView(0, 1)).Enabled = Me.LabelF5.Visible
        MainMenu1.MenuItems(iW(0, 0)).MenuItems(iW(0, 1)).Enabled = Me.LabelF8.Visible
        'Me.MenuF8 is replaced with a submenu on the menu bar "Windows"

    End Sub

    ''' <summary>
    ''' With additional reporting on, positions 9, 10, 11, 13, 14, 15 and 17 get a second label from
    ''' qfunXApp; positions 12 and 16 are ignored. The reply's leading characters, as many as the
    ''' input value has, are cut off. A reply of "ABC Main office" for "ABC" gives "Main office". A
    ''' reply no longer than the input clears the label. With reporting off, the matching second
    ''' label is hidden instead.
    ''' </summary>
    Private Sub psubGetXAPP(ByVal iGet As Integer, ByVal sFValue As String)
        ' if the value in the long description is a number, then get one, goes by placement
        If bmAdditionalReporting = True Then
            Dim slabel As String = Trim(sFValue)
            Select Case iGet
                Case 12, 16
                Case 9, 10, 11, 13, 14, 15, 17
                    If slabel <> "" Then
                        Dim s As String = qfunXApp(iGet, slabel)
                        If Len(s) > Len(slabel) Then
                            slabel = Trim(s.Substring(Len(slabel)))
                            If InStr(slabel, "&", CompareMethod.Text) > 0 Then slabel = qfunampersand(slabel)
                        Else
                            slabel = "" ' remove XAPP before updating 025
                        End If
                    End If
                    ' Set for every handled position even when the label ends up blank.
                    bXAPPLabelWasUpdated = True ' need this at the end of the screen, 025
                    Select Case iGet
                        Case 12, 16
                            ' nothing
                        Case 9
                            Me.lblGLDebit2.Text = slabel
                        Case 10
                            Me.lblGLCredit2.Text = slabel
                        Case 11
                            Me.lblGLGroup2.Text = slabel
                        Case 13
                            Me.lblType2.Text = slabel
                        Case 14
                            Me.lblLink2.Text = slabel
                        Case 15
                            Me.lblVendor2.Text = slabel
                        Case 17
                            Me.lblLocation2.Text = slabel
                    End Select
            End Select
        Else
            ' remove the label
            Select Case iGet
                Case 9
                    Me.lblGLDebit2.Visible = False
                Case 10
                    Me.lblGLCredit2.Visible = False
                Case 11
                    Me.lblGLGroup2.Visible = False
                Case 13
                    Me.lblType2.Visible = False
                Case 14
                    Me.lblLink2.Visible = False
                Case 15
                    Me.lblVendor2.Visible = False
                Case 17
                    Me.lblLocation2.Visible = False
                Case 12, 16
            End Select
        End If
    End Sub

End Class
