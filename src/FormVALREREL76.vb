' Runs an input form for a schedule. It builds the form's menu bar, sets up keyboard movement
' across a fixed list of input text boxes, and moves values between those boxes and the shared
' samRecord string array. psubInitialize sets things up in order: help text, list view headings,
' key handlers and the navigation list. It ends with psubRefreshInput, which loads saved presets
' or fills defaults, reads the totals settings, and calls psubSetBoxes to show samRecord in the
' boxes. psubSetSamRecord goes the other way, writing box and radio-button state back into
' samRecord. psubSetLV1ColumnNames derives the list view headings from samRecord entries 4, 5 and
' 44 and the app choice. The Save and Refresh menu items are kept in fields so psubRefreshInput
' can switch them on and off.
Partial Public Class FormVALREREL76
    Inherits MasterForm

    ''' <summary>
    ''' Builds a fresh MainMenu and then swaps it into MainMenu1, so calling this again replaces the
    ''' whole menu bar rather than adding to it. mMenuFile, mMenuTools, mMenuView and mMenuHelp all
    ''' point at the same top-level collection, so the top-level order is simply the order of the
    ''' Add calls: File, the WBarEdit item, View, then Help.
    ''' </summary>
    Private Sub psubMyMainMenu()

        Dim MySubMenu As System.Windows.Forms.Menu.MenuItemCollection
        Dim mainMenu12 As System.Windows.Forms.MainMenu
        Dim mMenuFile As System.Windows.Forms.Menu.MenuItemCollection
        Dim MyCustomMenuFile As System.Windows.Forms.Menu.MenuItemCollection
        Dim mMenuTools As System.Windows.Forms.Menu.MenuItemCollection
        Dim mMenuView As System.Windows.Forms.Menu.MenuItemCollection
        Dim mMenuHelp As System.Windows.Forms.Menu.MenuItemCollection


        mainMenu12 = New MainMenu

        'Fill in the included menu items collections with what you want
        'to see under the main menu headings for this screen.


        'FILE menu if you wish to add to this line, just use the structure
        'that appears below, or simply add anything else - like F2 or F3 - function
        'for printing or copying the screen you see here on the screen.

        mMenuFile = mainMenu12.MenuItems
        ' The File heading is copied by its text from the first top-level item of ModForm's menu,
        ' so the caption matches that form's; only the caption is copied, not its submenu.
        mMenuFile.Add(moddata.ModForm.MainMenu1.MenuItems(0).Text)
        ' The item just added is the last one in the collection, so Count - 1 picks it, and its
        ' submenu collection receives the File commands below.
        MyCustomMenuFile = mainMenu12.MenuItems(mainMenu12.MenuItems.Count - 1).MenuItems

        'This is the place to add additional commands to the FILE MENU
        'as appropriate.

        MyCustomMenuFile.Add("P&rint Preferences", New System.EventHandler(AddressOf btnPrintPrefs_Click))
        MyCustomMenuFile.Add("-")
        ' The print, copy, graph, save and refresh items are kept in fields and start disabled.
        ' psubRefreshInput enables Refresh only after a presets file unpacks, and it disables Save
        ' at its end.
        mMenuF2 = New MenuItem("&Print schedule", New System.EventHandler(AddressOf btnf2_Click))
        mMenuF2.Enabled = False
        MyCustomMenuFile.Add(mMenuF2)
        mMenuF3 = New MenuItem("&Copy schedule", New EventHandler(AddressOf btnf3_Click))
        mMenuF3.Enabled = False
        MyCustomMenuFile.Add(mMenuF3)
        mmenuF6 = New MenuItem("&Graph schedule", New System.EventHandler(AddressOf btnf6_Click))
        mmenuF6.Enabled = False
        MyCustomMenuFile.Add(mmenuF6)


        MyCustomMenuFile.Add("-")
        mMenuF5 = New MenuItem("&Save Input data", New System.EventHandler(AddressOf btnf5_Click))
        mMenuF5.Enabled = False
        MyCustomMenuFile.Add(mMenuF5)


        MyCustomMenuFile.Add("-")
        mMenuRefresh = New MenuItem("Refresh &Input data", New System.EventHandler(AddressOf InputRefresh_Click))
        mMenuRefresh.Enabled = False
        MyCustomMenuFile.Add(mMenuRefresh)
        MyCustomMenuFile.Add("-")

        MyCustomMenuFile.Add("E&xit", New System.EventHandler(AddressOf btnEscape_Click))

        ' The marketing entries appear only when bmMarketing is set; the plain "Marketing ...."
        ' line has no handler and acts as a caption.
        If bmMarketing Then
            MyCustomMenuFile.Add("-")
            MyCustomMenuFile.Add("Marketing ....")
            MyCustomMenuFile.Add("&Marketing Screen", New System.EventHandler(AddressOf psubShowMarketing_click))
        End If


        ' Only clears the local reference; the items stay in mainMenu12.
        MyCustomMenuFile = Nothing


        'TOOLS MENU ITEMS

        mMenuTools = mainMenu12.MenuItems

        ' WBarEdit is added as a whole menu item, so it becomes a top-level heading with whatever
        ' submenu it already carries.
        mMenuTools.Add(WBarEdit)


        'VIEW MENU ITEMS
        'Use this menu for setting fonts and size.
        'Use the menuitem method "Add" to add more to what you see here.

        mMenuView = mainMenu12.MenuItems
        mMenuView.Add("&View")
        MySubMenu = mainMenu12.MenuItems(mainMenu12.MenuItems.Count - 1).MenuItems
        MySubMenu.Add("&Font: Set display style and size", New System.EventHandler(AddressOf qsubmenuLVFontFamily_Click))

        Dim mMenu As System.Windows.Forms.MenuItem

        mMenu = New MenuItem("Font: &Size only")
        ' pfunModColorGetViewMenuFonts fills mMenu with sub-items; the first of them is removed
        ' before the menu is attached, so this submenu keeps only the entries after it.
        pfunModColorGetViewMenuFonts(mMenu)

        mMenu.MenuItems.RemoveAt(0)

        MySubMenu.Add(mMenu)


        'HELP MENU ITEMS
        'Use the menuitem method "Add" to add more to what you see here.

        mMenuHelp = mainMenu12.MenuItems
        mMenuHelp.Add("&Help")

        'This is the help menu: help files, enlarged help and the about box.

        MySubMenu = mainMenu12.MenuItems(mainMenu12.MenuItems.Count - 1).MenuItems
        MySubMenu.Add(WBarHelpFiles)
        MySubMenu.Add("-")

        MySubMenu.Add("&Enlarge Help display", New System.EventHandler(AddressOf btnf1_Click))
        MySubMenu.Add("-")


        MySubMenu.Add(WBarAbout)

        ' MainMenu1 is emptied first so the merge does not leave earlier items beside the new
        ' ones.
        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(mainMenu12)

    End Sub
    ''' <summary>
    ''' Shows the print preferences dialog modally under the "P" lock; the dialog opens only when
    ''' imError is 0 after qsubLock.
    ''' </summary>
    Private Sub psubPrintPrefs()
        Dim myform As System.Windows.Forms.Form
        Me.Cursor = Cursors.WaitCursor

        qsubLock("P")

        If imError = 0 Then
            myform = New FormPrintPrefs()


            Try
                myform.ShowDialog(Me)

            Catch exc As Exception
                Dim msgstr As String
                Dim msgTitle As String
                ' The message joins the VB Err description with the full exception text, separated
                ' by smFeed.
                msgstr = Err.Description + smFeed + smFeed + exc.ToString() + smFeed
                msgTitle = "An error occurred trying to open (or while operating within) module: " + myform.Name + smFeed
                qsubInternalError(msgTitle, msgstr)
            Finally

                ' Disposal, refresh and release of the "P" lock sit in Finally, so they run
                ' whether the dialog closes normally or throws; errors from refresh or unlock are
                ' swallowed.
                myform.Dispose()
                Try
                    Me.Refresh()
                    qsubUnLock("P")
                Catch
                End Try

            End Try
        End If

        ' The cursor is restored on both paths, including when imError was non-zero and no dialog
        ' was shown.
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Setup that runs once the form's controls exist. It ends in psubRefreshInput, so the headings
    ''' set here by psubSetLV1ColumnNames reflect samRecord as it stood before presets are loaded.
    ''' </summary>
    Private Sub psubInitialize()

        Select Case ModDocVALREREL.smUSCchoice
            Case "5"
            ' With choice "4", RB6 is hidden; psubSetSamRecord maps RB6 to a 365-day year. Choice
            ' "5" and any other value leave it visible.
            Case "4"
                RB6.Visible = False
        End Select

        ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text)

        psubSetLV1ColumnNames()
        psubSetDesiredBlank()

        TBoxDesired.Text = ""
        TBoxDesired.Visible = False


        Dim i As Integer
        Dim mobject As Object
        ' Only direct children of the form are scanned, and the exact-type test skips any type
        ' other than TextBox itself. Boxes inside containers, or of derived types, get no
        ' qsubWin7TextBoxKeyPress handler.
        For i = 0 To Me.Controls.Count - 1 Step 1
            mobject = Me.Controls(i)
            If mobject.GetType() Is GetType(System.Windows.Forms.TextBox) Then
                Try
                    AddHandler CType(mobject, System.Windows.Forms.TextBox).KeyPress, AddressOf qsubWin7TextBoxKeyPress
                Catch
                End Try
            End If
        Next

        'Set array for up and down movement between the text boxes.
        'DONT SET MOVEMENT FOR RICHTEXTBOXES.

        alBoxes = New ArrayList()
        ' A throwaway box that is never placed on the form fills slot 0, so the real boxes start
        ' at index 1. The navigation routines treat 1 as the first box and never step down to slot
        ' 0.
        Dim aBox As New TextBox()


        With alBoxes
            .Add(aBox)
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
        ' Handlers are attached from index 1, skipping the placeholder; the list order is the
        ' order in which Enter, Down and Up move through the boxes.
        For i = 1 To alBoxes.Count - 1
            AddHandler CType(alBoxes.Item(i), System.Windows.Forms.TextBox).Enter, AddressOf TB1_Enter
            AddHandler CType(alBoxes.Item(i), System.Windows.Forms.TextBox).Enter, AddressOf TB1_Leave
            AddHandler CType(alBoxes.Item(i), System.Windows.Forms.TextBox).KeyDown, AddressOf MyBoxes_KeyDown
        Next

        psubRefreshInput()

    End Sub
    ''' <summary>
    ''' Records which box has focus for the navigation routines, and selects its whole text so
    ''' typing replaces it.
    ''' </summary>
    Private Sub TB1_Enter(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            Dim i As Integer
            ' For a sender not in alBoxes, IndexOf gives -1, Item(-1) throws, and focus goes to
            ' RTB1 instead.
            i = alBoxes.IndexOf(sender)
            iCurrentBox = CType(alBoxes.Item(i), System.Windows.Forms.TextBox)

            imCurrent = i
            iCurrentBox.SelectionStart = 0
            iCurrentBox.SelectionLength = Len(iCurrentBox.Text)

        Catch
            RTB1.Focus()
        End Try


    End Sub

    Private Sub TB1_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Key codes 13, 40 and 38 are Enter, Down arrow and Up arrow in the Keys enumeration; other
    ''' keys fall through untouched.
    ''' </summary>
    Private Sub MyBoxes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        smKeyDown = e.KeyCode

        Select Case smKeyDown
            Case "13", "40"
                psubGetNextBox()
            Case "38"
                psubGetPriorBox()
        End Select


    End Sub
    ''' <summary>
    ''' Moves focus to the box after iCurrentBox, wrapping from the last box to the first. With the
    ''' eleven entries of alBoxes, Count - 1 is 10, so leaving TBoxCallDate at index 10 jumps back
    ''' to TboxPrincipal at index 1.
    ''' </summary>
    Private Sub psubGetNextBox()

        Dim mipointer As Integer

        mipointer = alBoxes.IndexOf(iCurrentBox)

        Try
            If mipointer < (alBoxes.Count - 1) Then
                mipointer = mipointer + 1
                ' A current box that is not in the list gives -1, which becomes 0 here and is
                ' raised to 1, so navigation restarts at the first real box.
                If mipointer < 1 Then mipointer = 1
            Else
                mipointer = 1
            End If

        Catch
            RTB1.Focus()
        End Try

        Try
            iCurrentBox = CType(alBoxes.Item(mipointer), System.Windows.Forms.TextBox)
            iCurrentBox.Focus()
        Catch
            RTB1.Focus()
        End Try

    End Sub
    ''' <summary>
    ''' Moves to the previous box but does not wrap: at index 1 the pointer stays, so Up on
    ''' TboxPrincipal refocuses the same box. If iCurrentBox is not in the list, the pointer stays
    ''' -1, Item throws, and RTB1 takes focus.
    ''' </summary>
    Private Sub psubGetPriorBox()

        Dim mipointer As Integer

        mipointer = alBoxes.IndexOf(iCurrentBox)

        Try
            If mipointer > 1 Then
                mipointer = mipointer - 1
            End If

        Catch
            RTB1.Focus()
        End Try


        Try
            iCurrentBox = CType(alBoxes.Item(mipointer), System.Windows.Forms.TextBox)
            iCurrentBox.Focus()
        Catch
            RTB1.Focus()
        End Try


    End Sub
    Private Sub psubRefreshInput()
        mMenuRefresh.Enabled = False

        If bmUSCcrossapp = False Then

            Dim msngdefault As Double
            ' Default principal. When the culture check fails, ToString formats 49200 by the
            ' current culture instead of using the fixed "49,200.00" text.
            msngdefault = 49200
            Dim msamdefault As String = "49,200.00"

            If modCultureIsOurCulture = False Then
                msamdefault = msngdefault.ToString
                TboxPrincipal.Text = msamdefault
            End If


            If System.IO.File.Exists(smVALRERELPresets) = True Then

                Try
                    ' The first "Input Data" entry of the presets file is passed to modUnpack. The
                    ' refresh item is enabled only if that call returns without error, and any
                    ' failure is swallowed.
                    modUnpack(CStr(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0)))
                    mMenuRefresh.Enabled = True

                    ' An all-zero convertible rate from the presets is blanked, so the box shows
                    ' empty.
                    If samRecord(38) = "0.00000" Then
                        samRecord(38) = ""
                    End If
                Catch
                End Try


                ' With bShortFile set, the principal from the presets is replaced by the default.
                If bShortFile Then samRecord(2) = msamdefault
            Else
                'if no inputs have been saved, this will set all of these to nothing.
                If bShortFile Then TboxPrincipal.Text = msamdefault


                Select Case ModDocVALREREL.smUSCchoice
                    Case "176"
                        TboxPayment.Text = "500.00"
                    Case "276"
                        TboxPayment.Text = "500.00"
                    Case Else
                End Select


                TboxEIRC.Text = ""
                TBoxOverride.Text = ""

                RB2.Checked = True
                TboxTerm.Text = ShowAnyDate(smDate)
                Dim mstrxdatestring As String
                ' Replaces the two characters at positions 3 and 4 of smDate with "15" and keeps
                ' the rest, so text shaped MM/DD/YYYY becomes MM/15/YYYY before modAddTime is
                ' applied.
                mstrxdatestring = smDate.Substring(0, 3) & "15" & smDate.Substring(5)
                TboxIncome.Text = ChangeDateToString(modAddTime(modGetDate(mstrxdatestring, True), 60, 1), False)

                ' Writes these defaults into samRecord so that psubSetBoxes below reads them back
                ' instead of stale values.
                psubSetSamRecord()
            End If


        End If

        Dim myAL As ArrayList

        ' Defaults are annual totals on, quarterly off, and a fiscal year ending in month 12;
        ' these stand when sQuarterFile is missing, unreadable or empty.
        CB1.Checked = False
        CB2.Checked = True
        bShowQuarterlyTotals = False
        bShowAnnualTotals = True
        myAL = New ArrayList()
        iEndingFiscalMonth = 12
        Try

            myAL = modDataFunReadAnyFile(sQuarterFile, "Input Data")
            If myAL.Count > 0 Then

                ' A first entry of "F" turns both totals off, and "A" keeps annual only; any other
                ' value leaves the defaults, which match "A".
                If CType(myAL.Item(0), String) = "F" Then
                    CB1.Checked = False
                    bShowQuarterlyTotals = False
                    CB2.Checked = False
                    bShowAnnualTotals = False
                Else
                    If CType(myAL.Item(0), String) = "A" Then
                        CB1.Checked = False
                        bShowQuarterlyTotals = False
                        CB2.Checked = True
                        bShowAnnualTotals = True
                    End If
                End If
            End If


            If myAL.Count > 1 Then
                Try

                    ' The second entry is the fiscal year's ending month; a value that cannot
                    ' convert to Integer falls back to 12.
                    iEndingFiscalMonth = CType(myAL.Item(1), Integer)

                Catch
                    iEndingFiscalMonth = 12
                End Try
            End If

        Catch

        End Try

        CBFiscalMonth.Text = iEndingFiscalMonth

        ' The boxes are filled last so they show samRecord after the presets or defaults; Save is
        ' turned off and its label hidden after every refresh.
        psubSetBoxes()
        mMenuF5.Enabled = False
        LabelF5.Visible = False

        psubsetRB1text()
        psubsetRB3text()

    End Sub
    ''' <summary>
    ''' Copies samRecord into the input boxes and radio buttons. With bmUSCcrossapp set, the rate
    ''' comes from entry 40 and the payment from entry 27, and dates pass through ShowAnyDate;
    ''' otherwise entries are copied as raw text.
    ''' </summary>
    Private Sub psubSetBoxes()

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

            ' The convertible rate (entry 38) is shown only when a convertible date exists; with a
            ' blank date the rate box is cleared even if entry 38 holds a value.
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

                ' A call price of "100.00" or "0.00" is shown as blank.
                If samRecord(44) = "100.00" Or samRecord(44) = "0.00" Then
                    TboxNewCallPrice.Text = ""
                End If

            Catch
                TboxNewCallPrice.Text = ""
            End Try


        Else

            TboxTerm.Text = samRecord(3)
            TboxIncome.Text = samRecord(22)

            TBoxOverride.Text = Trim(samRecord(15))
            TboxPayment.Text = samRecord(17)
            TBoxCallDate.Text = samRecord(31)
            TBoxConvertibleDate.Text = samRecord(37)
            TBoxConvertibleRate.Text = samRecord(38)
            TboxNewCallDate.Text = ""
            TboxNewCallPrice.Text = ""

            Try
                TboxNewCallDate.Text = samRecord(43)
                TboxNewCallPrice.Text = samRecord(44)

                ' Here only "0.00" is blanked; "100.00" stays visible, unlike in the
                ' cross-application branch.
                If samRecord(44) = "0.00" Then
                    TboxNewCallPrice.Text = ""
                End If
            Catch
            End Try
        End If

        TboxExpense.Text = ""
        TboxEIRC.Text = ""


        ' Entry 21 is the day-count basis: 360, 365 and 366 pick RB1, RB6 and RB7, and anything
        ' else falls back to RB1.
        Select Case samRecord(21)
            Case "360"
                RB1.Checked = True
            Case "365"
                RB6.Checked = True
            Case "366"
                RB7.Checked = True
            Case Else
                RB1.Checked = True
        End Select


        ' Entry 20 is payments per year: 4, 2 and 1 pick RB3, RB4 and RB5, "26" leaves the current
        ' choice untouched, and any other value, including "12", selects RB2.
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

        Try
            ' The date text is converted implicitly; text that will not parse sets today's date.
            DP1.Value = TboxTerm.Text
        Catch
            DP1.Value = Date.Today
        End Try

        Try
            DP2.Value = TboxIncome.Text
        Catch
            DP2.Value = Date.Today
        End Try


        psubsetRB1text()
        psubsetRB3text()

    End Sub
    ''' <summary>
    ''' The reverse of psubSetBoxes: trims each box into its samRecord slot and derives the
    ''' day-count and frequency entries. Entry 5 is reset to "0.00" and entry 14 to "1" on every
    ''' call.
    ''' </summary>
    Private Sub psubSetSamRecord()

        samRecord(14) = "1"

        samRecord(2) = Trim(Me.TboxPrincipal.Text)
        samRecord(1) = Trim(Me.TboxRate.Text)
        samRecord(17) = Trim(Me.TboxPayment.Text)
        samRecord(3) = Trim(Me.TboxTerm.Text)

        samRecord(22) = Trim(Me.TboxIncome.Text)

        samRecord(5) = "0.00"
        samRecord(16) = Trim(Me.TboxEIRC.Text)
        samRecord(15) = Trim(Me.TBoxOverride.Text)
        samRecord(31) = Trim(Me.TBoxCallDate.Text)
        samRecord(37) = Trim(Me.TBoxConvertibleDate.Text)
        samRecord(38) = Trim(Me.TBoxConvertibleRate.Text)

        samRecord(43) = Trim(TboxNewCallDate.Text)
        samRecord(44) = Trim(TboxNewCallPrice.Text)

        ' RB1 gives 360 and RB6 gives 365; any other state, including none checked, writes 366.
        If Me.RB1.Checked = True Then
            samRecord(21) = "360"
        ElseIf Me.RB6.Checked = True Then
            samRecord(21) = "365"
        Else
            samRecord(21) = "366"
        End If

        ' RB2 is forced on, so entry 20 starts as "12"; the lines after it overwrite that only if
        ' RB3, RB4 or RB5 is still checked as well.
        If Me.RB2.Checked = False Then Me.RB2.Checked = True
        If Me.RB2.Checked = True Then samRecord(20) = "12"
        If Me.RB3.Checked = True Then samRecord(20) = "4"
        If Me.RB4.Checked = True Then samRecord(20) = "2"
        If Me.RB5.Checked = True Then samRecord(20) = "1"

        ' CDbl turns "12" into 12.0 for dpaymentsperyear; ddaysinyear takes the day-count string
        ' through implicit conversion.
        dpaymentsperyear = CDbl(samRecord(20))
        ddaysinyear = samRecord(21)

    End Sub
    ''' <summary>
    ''' Clears ListView1 and writes its column headings plus two heading rows. Their wording depends
    ''' on samRecord entries 4, 5 and 44, the app choice, and the loaded and file flags. It also
    ''' sets bShowColumn4, which the heading rows read.
    ''' </summary>
    Private Sub psubSetLV1ColumnNames()
        'Changes Column names on listbox and sets data size.

        samRecord(14) = "1"
        bFASBZERORATEOKAY = False
        bShowColumn4 = True


        ModInvokeDelegates.ModInvokeListViewItemsClear(ListView1)


        With ListView1
            .Columns(0).Text = "Activity"
            .Columns(1).Text = "B=C+or-D"
            'MM40
            Try
                ' Entries 5 and 4 are compared as Doubles, and a larger entry 5 selects the minus
                ' form. Non-numeric or blank entries throw and keep the neutral "B=C+or-D".
                If CType(samRecord(5), Double) > CType(samRecord(4), Double) Then
                    .Columns(1).Text = "B=C-D"
                Else
                    .Columns(1).Text = "B=C+D"
                End If
            Catch
                .Columns(1).Text = "B=C+or-D"
            End Try


            ' Before anything is loaded or opened from file, the heading says "Coupon"; afterwards
            ' it shows the rate box text, for example "C=Par*5.25".
            If Not bIAmLoaded And Not bIamAfile Then
                .Columns(2).Text = "C=Par*Coupon"
            Else
                .Columns(2).Text = "C=Par*" & Trim(TboxRate.Text)
            End If
            If dincome > dexpense Then
                .Columns(3).Text = "D"
            Else
                .Columns(3).Text = "D"
            End If
            If Not bIAmLoaded And Not bIamAfile Then
                .Columns(4).Text = "E=PriorE-D"
            Else
                .Columns(4).Text = "E=PriorE-D"
            End If
            .Columns(5).Text = "F=PriorF-D"
            ' dexpense and dincome decide whether G is par plus or minus F.
            If dexpense > dincome Then
                .Columns(6).Text = "G=Par+F"
            Else
                .Columns(6).Text = "G=Par-F"
            End If
        End With

        Dim lvi As System.Windows.Forms.ListViewItem
        lvi = New ListViewItem("Activity")


        With lvi
            .SubItems.Add("Days---------------")
            .SubItems.Add("C")
            .SubItems.Add("D")
            .SubItems.Add("E")
            .SubItems.Add("F")
            .SubItems.Add("G")
        End With
        ' When called by reports, an extra first row shows the record ID from entry 30, with
        ' "Earned(calculated)" in column 2 only under cost-basis accounting.
        If bIWasCalledByReports Then

            lvi = New ListViewItem("ID " & samRecord(30))
            With lvi
                .SubItems.Add(" ")
                If bmCostBasisAccounting Then
                    .SubItems.Add("Earned(calculated)")
                Else
                    .SubItems.Add(" ")
                End If

                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
            End With
            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
        End If

        Dim smdisc As String = "Discount"
        Dim smdisc1 As String = smdisc
        Dim smaccretion As String = "Accretion"
        Dim smbalance As String = "Balance"

        ' Choice 276 starts with Premium and Amortization, and 176 with Amortization; the
        ' comparison below then resets smdisc. For example, with choice 276 and entry 5 not above
        ' entry 4, smdisc becomes "Discount" again while smaccretion stays "Amortization".
        If ModDocVALREREL.smUSCchoice = "276" Then
            smdisc = "Premium"
            smaccretion = "Amortization"

        End If
        If ModDocVALREREL.smUSCchoice = "176" Then
            smaccretion = "Amortization"

        End If

        Try
            'MM40
            If CType(samRecord(5), Double) > CType(samRecord(4), Double) Then
                smdisc = "Premium"
                smdisc1 = smdisc
                smaccretion = "Amortization"
                Try
                    ' A call price other than 100 adds "& CallGain" to smdisc but not to smdisc1;
                    ' a blank price throws and keeps the plain label.
                    If CType(samRecord(44), Double) <> 100 Then
                        smdisc = "Premium & CallGain"
                    End If
                Catch
                End Try
            Else
                smdisc = "Discount"
                smdisc1 = smdisc
                Try
                    If CType(samRecord(44), Double) <> 100 Then smdisc = "Discount & CallGain"
                Catch
                End Try

            End If
        Catch
            'MM40
            smdisc = "Discount"
            ' Reached when entry 4 or 5 is not numeric: the labels fall back to Discount and
            ' Accretion, discarding the 276 and 176 wording.
            smdisc1 = smdisc
            smaccretion = "Accretion"

        End Try

        ' A call price of exactly 100 hides column 4 and replaces its heading text.
        ' A blank call price (none entered) throws here and leaves the headings as they are.
        Try
            If CType(samRecord(44), Double) = 100 Then
                bShowColumn4 = False
                ListView1.Columns(4).Text = "E"
            End If

            ' When entries 5 and 4 are equal, the call price is not 100, and the record is loaded
            ' or cross-application, the headings switch to call recognition. For example, entries
            ' 4 and 5 both at 0.00 with a call price of 102 give "Call", "Recognition",
            ' "F=PriorF+D" and "G=Par+F".
            If CType(samRecord(5), Double) = CType(samRecord(4), Double) AndAlso CType(samRecord(44), Double) <> 100 AndAlso (bIAmLoaded Or bmUSCcrossapp) Then
                smdisc = "Call"
                smdisc1 = smdisc
                smaccretion = "Recognition"
                smbalance = "Recognized"
                ListView1.Columns(5).Text = "F=PriorF+D"
                If CType(samRecord(44), Double) > 100 Then
                    ListView1.Columns(6).Text = "G=Par+F"
                Else
                    ListView1.Columns(6).Text = "G=Par-F"
                End If
            End If
        Catch
        End Try


        ' First heading row; with column 4 hidden, its cell reads "Activated by", pairing with "a
        ' Call Price" in the second row.
        lvi = New ListViewItem("Accrual days,")

        With lvi
            .SubItems.Add("Coupon Interest")
            .SubItems.Add("Interest at")
            .SubItems.Add(smdisc)
            If bShowColumn4 Then
                .SubItems.Add(smdisc)
            Else
                .SubItems.Add("Activated by")
            End If
            .SubItems.Add(smdisc1)

            If Not bmUseCostBasis Then
                .SubItems.Add("Book")
            Else
                .SubItems.Add("Cost Basis")
            End If

        End With

        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)

        ' The second heading row completes each label of the first; in the default case, column 3
        ' reads "Discount" over "Accretion".
        lvi = New ListViewItem("Month'Year")
        With lvi
            'MM40
            Try
                If CType(samRecord(5), Double) > CType(samRecord(4), Double) Then
                    .SubItems.Add("minus Premium")
                Else
                    .SubItems.Add("plus Discount")
                End If
            Catch
                .SubItems.Add("")
            End Try

            .SubItems.Add("Coupon Rate")
            .SubItems.Add(smaccretion)
            'MM40
            If bShowColumn4 Then
                .SubItems.Add("Balance")
            Else
                .SubItems.Add("a Call Price")
            End If

            .SubItems.Add(smbalance)
            If Not bmUseCostBasis Then
                .SubItems.Add("Value")

            Else
                .SubItems.Add("Book Value")

            End If
        End With


        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)

        ' Column widths are recalculated only when bIAmLoaded is false, using report width set 1.
        If bIAmLoaded = False Then
            imRVWidthReportNumber = 1
            modLVsubgetReportWidths(ListView1)
        End If

    End Sub

End Class
