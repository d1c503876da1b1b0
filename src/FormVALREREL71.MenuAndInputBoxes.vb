' Handles the input side of a form that collects loan or bond parameters: it builds the form's
' main menu, opens the print preferences dialog, wires Enter and arrow-key navigation across an
' indexed list of text boxes, and moves values between those boxes and the shared samRecord string
' array. psubInitialize builds alBoxes and then calls psubRefreshInput. That routine fills
' samRecord from a presets file or from defaults and loads the totals options. psubSetBoxes copies
' samRecord onto the screen, and psubSetSamRecord copies the screen back, so samRecord is the
' state all of these routines share.
Imports System.Drawing.Printing
Imports System.IO
Imports System.Drawing

Partial Public Class FormVALREREL71
    Inherits MasterForm



    ''' <summary>
    ''' Builds a new MainMenu from scratch, then clears MainMenu1 and merges the new menu into it.
    ''' The schedule, save and refresh items are kept in fields so that their Enabled state can be
    ''' changed after the menu is built.
    ''' </summary>
    Private Sub psubMyMainMenu()
        Dim nwTtry As New MainMenu
        With nwTtry
            ' The first top-level menu takes its caption from the first menu of moddata.ModForm's
            ' MainMenu1, so it matches that form.
            .MenuItems.Add(moddata.ModForm.MainMenu1.MenuItems(0).Text)
            With .MenuItems(.MenuItems.Count - 1).MenuItems
                ' The Print Preferences and Bond Settings entries both call btnPrintPrefs_Click.
                .Add("P&rint Preferences", New EventHandler(AddressOf btnPrintPrefs_Click))


                'TFS 8089
                .Add("Bond Settin&gs", New EventHandler(AddressOf btnPrintPrefs_Click))
                .Add("-")

                ' Print, Copy and Graph start disabled here. This routine never enables them.
                mMenuF2 = New MenuItem("&Print schedule", New EventHandler(AddressOf btnf2_Click))
                mMenuF2.Enabled = False
                .Add(mMenuF2)

                mMenuF3 = New MenuItem("&Copy schedule", New EventHandler(AddressOf btnf3_Click))
                mMenuF3.Enabled = False
                .Add(mMenuF3)

                mmenuF6 = New MenuItem("&Graph schedule", New EventHandler(AddressOf btnf6_Click))
                mmenuF6.Enabled = False
                .Add(mmenuF6)
                .Add("-")

                mMenuF5 = New MenuItem("&Save Input data", New EventHandler(AddressOf btnf5_Click))
                mMenuF5.Enabled = False
                .Add(mMenuF5)
                .Add("-")
                ' Starts disabled. psubRefreshInput enables it only after a presets file has been
                ' read successfully.
                mMenuRefresh = New MenuItem("Refresh &Input data", New EventHandler(AddressOf InputRefresh_Click))
                mMenuRefresh.Enabled = False
                .Add(mMenuRefresh)

                .Add("-")
                .Add("E&xit", New EventHandler(AddressOf btnEscape_Click))
                If bmMarketing = True Then
                    .Add("-")
                    ' This entry has no handler, so it acts only as a caption above the Marketing
                    ' Screen item.
                    .Add("Marketing ....")
                    .Add("&Marketing Screen", New EventHandler(AddressOf psubShowMarketing_click))
                End If
            End With

            ' WBarEdit, WBarHelpFiles and WBarAbout are existing MenuItem objects inserted as they
            ' are, not built here.
            .MenuItems.Add(WBarEdit)


            .MenuItems.Add("&View")
            With .MenuItems(.MenuItems.Count - 1).MenuItems
                .Add("&Font: Set display style and size", New EventHandler(AddressOf qsubmenuLVFontFamily_Click))    '10/21/12 -new sub

                Dim mMenu1 As New MenuItem("Font: &Size only")
                ' Drops the first entry that pfunModColorGetViewMenuFonts leaves in the submenu.
                ' RemoveAt throws if that helper leaves the submenu empty.
                pfunModColorGetViewMenuFonts(mMenu1)
                mMenu1.MenuItems.RemoveAt(0)
                .Add(mMenu1)
            End With

            .MenuItems.Add("&Help")
            With .MenuItems(.MenuItems.Count - 1).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")

                .Add("&Enlarge Help display", New EventHandler(AddressOf btnf1_Click))
                .Add("-")

                'Add web site
                If Trim(moddata.smPricePageLink) <> "" Then
                    ' The Price entry is added only when the price page link is not blank.
                    .Add("&Price", New EventHandler(AddressOf qsubAboutHelp_Click))
                    .Add("-")
                End If

                .Add(WBarAbout)
            End With

            MainMenu1.MenuItems.Clear()
            ' MergeMenu copies the items of nwTtry into MainMenu1 after the Clear, so each call
            ' replaces the menu rather than appending to it.
            MainMenu1.MergeMenu(nwTtry)

        End With
    End Sub

    ''' <summary>
    ''' Shows FormPrintPrefs as a modal dialog, but only while imError is 0. The cursor-move call
    ''' and the cursor reset run on every path.
    ''' </summary>
    Private Sub psubPrintPrefs()
        'print preference dialog
        Me.Cursor = Cursors.WaitCursor  '8/2/05
        ' Locks the "P" area before the dialog opens. The matching qsubUnLock runs in the Finally
        ' block, after the dialog is disposed.
        qsubLock("P") '10/9/06 - to eliminate text refresh problem if click on print icon

        If imError = 0 Then
            Dim Ftemp As Form = New FormPrintPrefs
            Try
                Ftemp.ShowDialog(Me)    '4/7/04 changed to modal

            Catch ex As Exception 'added *** 4/5/09 because of possible bug on this form (?) requiring debug

                ' Builds a two-part report from the VB Err description and the full exception
                ' text, separated by smFeed line breaks, and passes it to qsubInternalError.
                Dim outstr As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                Dim outstr0 As String = "An error occurred trying to open (or while operating within) module: " & Ftemp.Name & smFeed
                qsubInternalError(outstr0, outstr)

            Finally
                ' The dialog is disposed whether ShowDialog returns normally or throws.
                Ftemp.Dispose()


                ' Refresh and unlock have their own Try, so a failure here is swallowed instead of
                ' escaping the Finally block.
                Try
                    Me.Refresh()
                    qsubUnLock("P") '10/9/06 added to eliminate text refresh problem when return to form
                Catch
                End Try


            End Try
        End If

        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default 'added 4/15/10

    End Sub

    Private Sub psubInitialize()
        'format screen components appropriately.
        If smUSCchoice = "5" Then
            'change label text
        End If


        ' Choice "4" hides RB6, which psubSetSamRecord maps to the 365-day year.
        If smUSCchoice = "4" Then   '7/5/11
            RB6.Visible = False
        End If

        psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())

        psubSetLV1ColumnNames() 'Set the names for lv1
        psubSetDesiredBlank()   'set initial values (blank) for lvDesired

        TBoxDesired.Text = ""
        TBoxDesired.Visible = False

        Dim i As Integer
        ' Attaches the KeyPress handler only to controls whose type is exactly TextBox and that
        ' sit directly in Me.Controls. Subclassed boxes and boxes inside containers are skipped.
        For i = 0 To Me.Controls.Count - 1  '11/3/2019
            Dim obj As Object = Me.Controls.Item(i)
            If obj.GetType Is GetType(System.Windows.Forms.TextBox) Then
                Dim tBox As TextBox = DirectCast(obj, TextBox)
                Try
                    AddHandler tBox.KeyPress, AddressOf qsubWin7TextBoxKeyPress  '7/26/2021
                Catch
                End Try
            End If
        Next
        ' Index 0 holds an unused placeholder box, so the real input boxes start at index 1. That
        ' index is what TB1_Enter stores in imCurrent.
        alBoxes = New ArrayList
        Dim ttexte As New TextBox
        With alBoxes
            .Add(ttexte)    '1/21/02 done so boxes & index numbers are same
            .Add(TboxPrincipal)
            .Add(TboxRate)
            .Add(TboxPayment)
            .Add(TboxTerm)
            .Add(TboxIncome)

            .Add(TboxNewCallDate)
            .Add(TboxNewCallPrice)

            .Add(TBoxConvertibleDate)
            .Add(TBoxConvertibleRate)
            .Add(TBoxCallDate)

        End With

        ' Starts at 1 so the placeholder gets no handlers. Adding a box means appending it to
        ' alBoxes above.
        For i = 1 To alBoxes.Count - 1 '11/3/2019
            AddHandler CType(alBoxes(i), TextBox).Enter, AddressOf TB1_Enter
            AddHandler CType(alBoxes(i), TextBox).Enter, AddressOf TB1_Leave
            AddHandler CType(alBoxes(i), TextBox).KeyDown, AddressOf MyBoxes_KeyDown
        Next

        psubRefreshInput()


    End Sub
    ''' <summary>
    ''' Records which box gained focus, both as the control and as its alBoxes index, and selects
    ''' all of its text. A sender that is not in the list gives IndexOf -1, the indexer throws, and
    ''' focus moves to RTB1.
    ''' </summary>
    Private Sub TB1_Enter(ByVal sender As Object, ByVal e As EventArgs)

        Try
            Dim i As Integer = alBoxes.IndexOf(sender)
            iCurrentBox = CType(alBoxes(i), TextBox)
            imCurrent = i

            iCurrentBox.SelectionStart = 0                   '1/21/02
            iCurrentBox.SelectionLength = Len(iCurrentBox.Text)
        Catch
            RTB1.Focus()
        End Try
    End Sub

    Private Sub TB1_Leave(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    ''' <summary>
    ''' CStr on the Keys enum gives its numeric value, so the cases compare codes: "13" is Enter,
    ''' "40" is Down and "38" is Up.
    ''' </summary>
    Private Sub MyBoxes_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        smKeyDown = CStr(e.KeyCode)
        Select Case smKeyDown
            Case "13", "40" 'enter, down arrow
                psubGetNextBox()
            Case "38" 'up arrow
                psubGetPriorBox()
            Case Else
        End Select
    End Sub
    ''' <summary>
    ''' Moves focus forward and wraps around. With 11 entries (indexes 0 to 10), leaving box 10 goes
    ''' to box 1. A current box that is not in the list gives -1, which becomes 0 and is then raised
    ''' to 1, so the placeholder is never targeted.
    ''' </summary>
    Private Sub psubGetNextBox()
        Dim i As Integer = alBoxes.IndexOf(iCurrentBox)
        Try
            If i < alBoxes.Count - 1 Then
                i = i + 1
                If i < 1 Then i = 1
            Else
                i = 1
            End If

        Catch
            RTB1.Focus()
        End Try

        Try
            iCurrentBox = CType(alBoxes(i), TextBox)

            iCurrentBox.Focus()
        Catch
            RTB1.Focus()
        End Try

    End Sub
    ''' <summary>
    ''' Moves focus back without wrapping, so box 1 stays on box 1. An index of -1 makes the lookup
    ''' throw, and focus goes to RTB1.
    ''' </summary>
    Private Sub psubGetPriorBox()
        Dim i As Integer = alBoxes.IndexOf(iCurrentBox)
        Try
            If i > 1 Then
                i = i - 1
            End If
        Catch
            RTB1.Focus()
        End Try

        Try
            iCurrentBox = CType(alBoxes(i), TextBox)

            iCurrentBox.Focus()
        Catch
            RTB1.Focus()
        End Try

    End Sub

    Private Sub psubRefreshInput()
        'pull in data/refresh input screen
        mMenuRefresh.Enabled = False


        ' Cross-app mode skips all preset and default loading and relies on samRecord as it
        ' already is.
        If bmUSCcrossapp = False Then
            Dim drincipal As Double = 49200
            Dim spri As String = "49,200.00"
            ' Outside the home culture, the principal is written with the current culture's
            ' formatting of 49200 instead of the fixed "49,200.00" text.
            If modCultureIsOurCulture = False Then
                spri = drincipal.ToString
                TboxPrincipal.Text = spri
            End If

            If File.Exists(smVALRERELPresets) And bmWeb = False Then  '10/21/09  -added '*** 12/13/07 
                Try
                    ' Unpacks only the first "Input Data" entry of the presets file. Any failure
                    ' is swallowed and leaves the refresh item disabled.
                    modUnpack(CStr(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0)))
                    mMenuRefresh.Enabled = True

                    ' A stored convertible rate of "0.00000" is treated as blank.
                    If samRecord(38) = "0.00000" Then samRecord(38) = ""    '9/2/2014 - (Note: Fortunately, because qsubCopyNewFileSpecificRecordOnly doesn't store blank value in index 38, so it didn't get tainted)
                Catch

                End Try

                ' In short-file mode, the loaded principal is replaced with the default principal.
                If bShortFile = True Then

                    samRecord(2) = spri
                Else
                    'preset path is fine

                End If

            Else        'no presets - set standard defaults

                If bShortFile = True Then
                    TboxPrincipal.Text = spri
                Else
                    'no files for VALREREL2 crossapp -2/24/2019
                End If
                Dim sd As String

                Select Case smUSCchoice
                    Case "171"  '7/27/09
                        TboxPayment.Text = "500.00"
                    Case "271"
                        TboxPayment.Text = "500.00"
                End Select

                TboxEIRC.Text = ""

                TBoxOverride.Text = ""
                RB2.Checked = True

                TboxTerm.Text = ShowAnyDate(smDate)

                ' Keeps the first three and the last characters from index 5 of smDate and puts
                ' "15" in between. For a value shaped MM/DD/YYYY, this replaces the day with 15
                ' before modAddTime adjusts it.
                sd = smDate.Substring(0, 3) & "15" & smDate.Substring(5)
                TboxIncome.Text = ChangeDateToString(modAddTime(modGetDate(sd, True), 60, 1), False)
                ' Copies the defaults just placed in the boxes into samRecord, so that
                ' psubSetBoxes later shows them.
                psubSetSamRecord()

            End If
        End If
        ' Defaults: annual totals on, quarterly off, full detail, fiscal year ending in month 12.
        ' These values stay in place whenever the file read below fails.
        bTotalsOnly = False
        CBTotalsOnly.Checked = False

        CB1.Checked = False
        CB2.Checked = True
        bShowQuarterlyTotals = False
        bShowAnnualTotals = True

        Dim alTemp As New ArrayList

        iEndingFiscalMonth = 12     '1/7/05
        ' Web mode always uses annual-only totals and does not read the quarter file.
        If bmWeb = True Then
            CB1.Checked = False
            bShowQuarterlyTotals = False

            CB2.Checked = True
            bShowAnnualTotals = True
        Else
            Try

                alTemp = modDataFunReadAnyFile(sQuarterFile, "Input Data")    '1/7/05
                If alTemp.Count > 0 Then
                    ' In the first entry, "F" turns both totals off, "A" means annual only, and
                    ' "T" turns quarterly on while leaving annual as it was, which is on.
                    If CStr(alTemp(0)) = "F" Then
                        CB1.Checked = False
                        bShowQuarterlyTotals = False

                        CB2.Checked = False
                        bShowAnnualTotals = False

                    ElseIf CStr(alTemp(0)) = "A" Then   'added for annual only totals option
                        CB1.Checked = False
                        bShowQuarterlyTotals = False

                        CB2.Checked = True
                        bShowAnnualTotals = True

                    ElseIf CStr(alTemp(0)) = "T" Then
                        CB1.Checked = True
                        bShowQuarterlyTotals = True
                    End If
                End If
                If alTemp.Count > 1 Then    '1/7/05
                    Try
                        ' A second entry that does not convert to an integer falls back to month
                        ' 12.
                        iEndingFiscalMonth = CInt(alTemp(1))
                    Catch
                        iEndingFiscalMonth = 12
                    End Try
                End If
                If alTemp.Count > 2 Then
                    ' A third entry of "T" turns on totals-only output.
                    If CStr(alTemp(2)) = "T" Then
                        CBTotalsOnly.Checked = True
                        bTotalsOnly = True
                    End If
                End If
            Catch
            End Try
        End If

        CBFiscalMonth.Text = CStr(iEndingFiscalMonth)
        psubSetBoxes()
        ' Save starts disabled after every refresh.
        mMenuF5.Enabled = False
        LabelF5.Visible = False
        psubsetRB1text()
        psubsetRB3text()
    End Sub
    ''' <summary>
    ''' Shows samRecord on screen. Cross-app records use other slots: rate from 40 instead of 1, and
    ''' payment from 27 instead of 17. They also pass dates through ShowAnyDate and always blank the
    ''' override. Other records copy the stored strings as they are.
    ''' </summary>
    Private Sub psubSetBoxes()
        'set all data on screen
        TboxPrincipal.Text = samRecord(2)
        TboxRate.Text = samRecord(1)

        If bmUSCcrossapp Then
            TboxRate.Text = samRecord(40)

            TboxTerm.Text = ShowAnyDate(samRecord(3))
            TboxIncome.Text = ShowAnyDate(samRecord(22))

            TBoxOverride.Text = ""

            TboxPayment.Text = Trim(samRecord(27))


            Try
                TBoxCallDate.Text = ShowAnyDate(samRecord(31))
            Catch
                TBoxCallDate.Text = ""
            End Try

            Try
                If Trim(samRecord(37)) <> "" Then
                    TBoxConvertibleDate.Text = ShowAnyDate(samRecord(37))
                Else
                    TBoxConvertibleDate.Text = ""

                End If

            Catch
                TBoxConvertibleDate.Text = ""
            End Try

            ' The convertible rate is shown only when a convertible date exists.
            If Trim(samRecord(37)) = "" Then
                TBoxConvertibleRate.Text = ""
            Else
                TBoxConvertibleRate.Text = samRecord(38)
            End If

            Try
                If Trim(samRecord(43)) <> "" Then
                    TboxNewCallDate.Text = ShowAnyDate(samRecord(43))
                Else
                    TboxNewCallDate.Text = ""
                End If
            Catch
                TboxNewCallDate.Text = ""
            End Try

            Try
                TboxNewCallPrice.Text = Trim(samRecord(44))
                ' A new call price of "100.00" or "0.00" is shown as blank.
                If samRecord(44) = "100.00" Or samRecord(44) = "0.00" Then TboxNewCallPrice.Text = ""

            Catch
                TboxNewCallPrice.Text = ""

            End Try

        Else

            TboxTerm.Text = samRecord(3)
            TboxIncome.Text = samRecord(22)


            TBoxOverride.Text = Trim(samRecord(15))


            TboxPayment.Text = samRecord(17)

            TBoxCallDate.Text = samRecord(31)
            TBoxConvertibleDate.Text = samRecord(37)    '6/14/2021
            TBoxConvertibleRate.Text = samRecord(38)
            TboxNewCallDate.Text = ""
            TboxNewCallPrice.Text = ""
            Try
                TboxNewCallDate.Text = samRecord(43)
                TboxNewCallPrice.Text = samRecord(44)
                If samRecord(44) = "0.00" Then TboxNewCallPrice.Text = ""
            Catch

            End Try
        End If
        TboxExpense.Text = ""
        TboxEIRC.Text = samRecord(16)

        ' Day-count slot 21: "360", "365" and "366" select RB1, RB6 and RB7. Any other value falls
        ' back to RB1.
        Select Case samRecord(21)
            Case "360"
                RB1.Checked = True
            Case "365"
                RB6.Checked = True
            Case "366"  '2/10/2023
                RB7.Checked = True
            Case Else
                RB1.Checked = True

        End Select

        ' Payment-frequency slot 20: "26" leaves the buttons unchanged, "4", "2" and "1" pick RB3
        ' to RB5, and everything else, including "12", picks RB2.
        Select Case samRecord(20)
            Case "26"
            Case "4"
                RB3.Checked = True
            Case "2"
                RB4.Checked = True
            Case "1"
                RB5.Checked = True
            Case Else
                RB2.Checked = True

        End Select

        ' Each date picker takes the date from its text box, or today's date if the text does not
        ' parse.
        Try
            DP1.Value = CDate(TboxTerm.Text)
        Catch
            DP1.Value = Date.Today
        End Try
        Try
            DP2.Value = CDate(TboxIncome.Text)
        Catch
            DP2.Value = Date.Today
        End Try
        'triggers on radiobuttons take care of everything else
        psubsetRB1text()
        psubsetRB3text()
    End Sub

    ''' <summary>
    ''' Writes the screen back into samRecord using the same slots as the non-cross-app branch of
    ''' psubSetBoxes. Slot 14 is always set to "1" and slot 5 to "0.00".
    ''' </summary>
    Private Sub psubSetSamRecord()
        samRecord(14) = "1"
        samRecord(2) = Trim(TboxPrincipal.Text)
        samRecord(1) = Trim(TboxRate.Text)
        samRecord(17) = Trim(TboxPayment.Text)
        samRecord(3) = Trim(TboxTerm.Text)
        samRecord(22) = Trim(TboxIncome.Text)
        samRecord(5) = "0.00"
        samRecord(16) = Trim(TboxEIRC.Text)
        samRecord(15) = Trim(TBoxOverride.Text)
        samRecord(31) = Trim(TBoxCallDate.Text)
        samRecord(37) = Trim(TBoxConvertibleDate.Text)  '6/14/2021
        samRecord(38) = Trim(TBoxConvertibleRate.Text)  '6/14/2021


        samRecord(43) = Trim(TboxNewCallDate.Text)
        samRecord(44) = Trim(TboxNewCallPrice.Text)

        ' Day count: RB1 gives 360 and RB6 gives 365. Any other state, including no button
        ' checked, gives 366.
        If RB1.Checked = True Then
            samRecord(21) = "360"
        ElseIf RB6.Checked = True Then
            samRecord(21) = "365"
        Else
            samRecord(21) = "366"   '2/10/2023
        End If


        If RB2.Checked = False Then RB2.Checked = True      'default to monthly 12 compounded payments per year

        ' The checks run in order, so if more than one button were checked, the last matching one
        ' would set slot 20.
        If RB2.Checked = True Then
            samRecord(20) = "12"
        End If
        If RB3.Checked = True Then
            samRecord(20) = "4"
        End If
        If RB4.Checked = True Then
            samRecord(20) = "2"
        End If
        If RB5.Checked = True Then
            samRecord(20) = "1"
        End If
        'only invertible code needing this 
        dpaymentsperyear = CDbl(samRecord(20))
        ddaysinyear = CDbl(samRecord(21))

    End Sub

End Class
