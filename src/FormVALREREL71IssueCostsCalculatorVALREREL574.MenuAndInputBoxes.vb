' Builds this screen's menus, orders its input text boxes for arrow and Enter navigation, and
' fills those boxes with default or stored values. psubMyMainMenu builds either a classic MainMenu
' merged into MainMenu1 or, when bmUse2019MenuStrip is true and no ModForm thread is alive, a
' MenuStrip that replaces MainMenu1 and PanelHelp. psubInitialize prepares the rich text box, list
' columns and key handlers, fills alBoxes, then calls psubRefreshInput. psubRefreshInput uses
' mMenuRefresh and mMenuF5, which only psubMyMainMenu creates, so the menu must be built before
' psubInitialize runs. The totals options come from the presets file named by sQuarterFile, or
' from the web defaults.
Imports System.Drawing.Printing
Partial Public Class FormVALREREL71IssueCostsCalculatorVALREREL574


    Inherits MasterForm

    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents TboxIncome As System.Windows.Forms.TextBox
    Friend WithEvents TboxEIRC As System.Windows.Forms.TextBox

    Private menustrip1 As System.Windows.Forms.MenuStrip
    Private menuFileOpen As System.Windows.Forms.ToolStripMenuItem
    Private menuFilePrintPrefs As System.Windows.Forms.ToolStripMenuItem
    Private menuFileCopy As System.Windows.Forms.ToolStripMenuItem
    Private menufileExit As System.Windows.Forms.ToolStripMenuItem
    Private menufileMarketingScreen As System.Windows.Forms.ToolStripMenuItem
    Private menuViewListViewPrefs As System.Windows.Forms.ToolStripMenuItem
    Private menuViewListViewFontSize As System.Windows.Forms.ToolStripMenuItem
    Private menuHelpTopics As System.Windows.Forms.ToolStripMenuItem
    Private menuHelpEnlarge As System.Windows.Forms.ToolStripMenuItem
    Private menuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Private menuHelpPrices As System.Windows.Forms.ToolStripMenuItem
    Private menuHelpEmail As System.Windows.Forms.ToolStripMenuItem
    Private menuHelpCall As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Set only in psubRefreshInput, from the presets file or from the web default.
    ''' </summary>
    Private bShowAnnualTotals As Boolean
    ''' <summary>
    ''' Input boxes in navigation order; index 0 holds a dummy box that is never shown, so the real
    ''' boxes sit at indexes 1 through Count - 1.
    ''' </summary>
    Private alBoxes As ArrayList
    Private iEndingFiscalMonth As Integer
    Private bShowQuarterlyTotals As Boolean
    ''' <summary>
    ''' Built once when the form object is created, so it uses the path, choice and company number
    ''' current at that moment.
    ''' </summary>
    Private sQuarterFile As String = smVALRERELFilePath & "VALREREL-" & smUSCchoice & "More-" & imCompanyNumber & "Presets.txt" ' as FormVALREREL71 names it
    Private mMenuF5 As MenuItem
    Private alMoveCursorArray As ArrayList
    Private mMenuF2 As MenuItem
    Private mMenuF3 As MenuItem
    Private mMenuRefresh As MenuItem
    ''' <summary>
    ''' Replaced by a new item in psubMyMainMenu, so this initial text is never shown in the built
    ''' menu.
    ''' </summary>
    Private mmenuF6 As New MenuItem("Assigned")

#Region " Methods"

    ''' <summary>
    ''' Kept equal to CBTotalsOnly.Checked by psubRefreshInput.
    ''' </summary>
    Dim bTotalsOnly As Boolean
    Friend WithEvents RTB1 As RichTextBox



    ''' <summary>
    ''' Builds the File, Edit, View and Help menus; the File items for preview, copy, graph, save
    ''' and refresh start disabled and are switched on elsewhere.
    ''' </summary>
    Private Sub psubMyMainMenu()
        Dim mm2 As New MainMenu
        Dim mnuCollection As Menu.MenuItemCollection

        mnuCollection = mm2.MenuItems
        ' The first top-level item takes its text from the first item of ModForm's own main menu.
        mnuCollection.Add(ModForm.MainMenu1.MenuItems.Item(0).Text)
        ' Count - 1 selects the item just added, so the following entries become its submenu.
        mnuCollection = mm2.MenuItems.Item(mm2.MenuItems.Count - 1).MenuItems
        mnuCollection.Add("P&rint Preferences", AddressOf Me.btnPrintPrefs_Click)
        mnuCollection.Add("-")


        mMenuF2 = New MenuItem("&Print preview", AddressOf Me.btnf2_Click)
        mMenuF2.Enabled = False
        mnuCollection.Add(mMenuF2)


        mMenuF3 = New MenuItem("&Copy schedule", AddressOf Me.btnf3_Click)
        mMenuF3.Enabled = False
        mnuCollection.Add(mMenuF3)

        mmenuF6 = New MenuItem("&Graph schedule", AddressOf Me.btnf6_Click)
        mmenuF6.Enabled = False
        mnuCollection.Add(mmenuF6)
        mnuCollection.Add("-")

        mMenuF5 = New MenuItem("&Save Input data", AddressOf Me.btnf5_Click)
        mMenuF5.Enabled = False
        mnuCollection.Add(mMenuF5)

        mnuCollection.Add("-")
        'new, 3/24/05
        mMenuRefresh = New MenuItem("Refresh &Input data", AddressOf Me.InputRefresh_Click)
        mMenuRefresh.Enabled = False
        mnuCollection.Add(mMenuRefresh)

        mnuCollection.Add("-")
        mnuCollection.Add("E&xit", AddressOf Me.btnEscape_Click)

        If bmMarketing = True Then
            mnuCollection.Add("-")
            mnuCollection.Add("Marketing ....")
            mnuCollection.Add("&Marketing Screen", AddressOf psubShowMarketing_click)
        End If
        mnuCollection = Nothing

        mnuCollection = mm2.MenuItems
        ' WBarEdit is added whole as the Edit menu.
        mnuCollection.Add(WBarEdit)

        mnuCollection.Add("&View")
        mnuCollection = mm2.MenuItems.Item(mm2.MenuItems.Count - 1).MenuItems
        mnuCollection.Add("&Font: Set display style and size", AddressOf qsubmenuLVFontFamily_Click)
        Dim miViewSizeOnly As New MenuItem("Font: &Size only")
        ' The helper fills the submenu of miViewSizeOnly, and its first entry is then removed so
        ' only the size choices remain.
        pfunModColorGetViewMenuFonts(miViewSizeOnly)
        miViewSizeOnly.MenuItems.RemoveAt(0)
        mnuCollection.Add(miViewSizeOnly)

        mnuCollection = mm2.MenuItems
        mnuCollection.Add("&Help")
        mnuCollection = mm2.MenuItems.Item(mm2.MenuItems.Count - 1).MenuItems
        mnuCollection.Add(WBarHelpFiles)
        mnuCollection.Add("-")
        mnuCollection.Add("&Enlarge Help display", AddressOf btnf1_Click)
        mnuCollection.Add("-")
        ' The Price entry and its separator appear only when a price page link is set.
        If Trim(smPricePageLink) <> "" Then
            mnuCollection.Add("&Price", AddressOf qsubAboutHelp_Click)
            mnuCollection.Add("-")
        End If
        mnuCollection.Add(WBarAbout)
        mnuCollection = Nothing

        ' The MenuStrip path runs only when the flag is set and neither ModForm thread is alive;
        ' otherwise the classic menu built above is merged.
        If bmUse2019MenuStrip = True And ModForm.qfunIsEitherThreadAlive() = False Then
            'does not currently work if file scope
            Dim mnuToolStripItemActive As ToolStripMenuItem
            Dim i4 As Integer
            ' Failures while disposing the old menu and help panel are caught and the message is
            ' only kept in a local string, so setup continues.
            Try
                Me.MainMenu1.Dispose()
                Me.PanelHelp.Dispose()
            Catch exc As Exception
                Dim sErrorMessage = exc.ToString() & smFeed
            End Try


            ' The strip must contain items named File, Edit, View and Help, since each is looked
            ' up by name below.
            menustrip1 = qfunInitializeMenuStrip("FEVH")

            mnuToolStripItemActive = menustrip1.Items.Item("File")
            ' Despite its name, menuFileOpen holds the Print preview entry and starts disabled
            ' like the classic menu's version.
            menuFileOpen = qfunInitializeToolStripItem(mnuToolStripItemActive, "MenuFileOpen", _
            "&Print preview", "printer", False, "Send schedule to printer", _
             AddressOf Me.btnf2_Click)

            menuFilePrintPrefs = qfunInitializeToolStripItem(mnuToolStripItemActive, "menuFilePrintPrefs", _
           "P&rinter Settings", "PrintPrefs", True, "Set printer font style size", AddressOf Me.btnPrintPrefs_Click)

            menuFileCopy = qfunInitializeToolStripItem(mnuToolStripItemActive, "menuFileCopy", _
            "&Copy schedule", "Copy", False, "Copy the schedule and paste elsewhere", _
            AddressOf Me.btnf3_Click)

            If bmMarketing = True Then
                menufileMarketingScreen = qfunInitializeToolStripItem(mnuToolStripItemActive, "menufileMarketingscreen", _
             "&Marketing Screen", "", True, "Open Marketing text box", AddressOf psubShowMarketing_click)
            End If


            ' In the strip, Exit calls btnf4_Click, whereas the classic menu's Exit calls
            ' btnEscape_Click.
            menufileExit = qfunInitializeToolStripItem(mnuToolStripItemActive, "menuFileexit", _
            "E&xit", "Exit", True, "Close this screen", AddressOf Me.btnf4_Click)

            mnuToolStripItemActive = menustrip1.Items.Item("Edit")
            mnuToolStripItemActive.DropDownItems.Add(menuEditUndo)
            mnuToolStripItemActive.DropDownItems.Add(menuEditCut)
            mnuToolStripItemActive.DropDownItems.Add(menuEditCopy)
            mnuToolStripItemActive.DropDownItems.Add(menuEditPaste)
            mnuToolStripItemActive.DropDownItems.Add(menuEditDelete)
            mnuToolStripItemActive.DropDownItems.Add(menuEditSelectAll)
            qsubEBarDisable()

            mnuToolStripItemActive = menustrip1.Items.Item("View")
            menuViewListViewPrefs = qfunInitializeToolStripItem(mnuToolStripItemActive, "menuViewListViewPrefs", _
           "&Font: Set schedule display style and size", "Settings", True, "Change the look of the list", AddressOf qsubmenuLVFontFamily_Click)

            ' Passing Nothing as handler makes this item only a parent for the five font-size
            ' entries added below.
            menuViewListViewFontSize = qfunInitializeToolStripItem(mnuToolStripItemActive, "menuViewListViewPrefs", _
           "Font: &Size only", "Settings", True, "Change font size only", Nothing)
            menuViewlistview6 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp6", _
         msize6.Text, "", True, "", AddressOf ModColorFontSize6_Click)
            menuViewlistview7 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp7", _
                        msize7.Text, "", True, "", AddressOf ModColorFontSize7_Click)
            menuViewlistview8 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp8", _
                        msize8.Text, "", True, "", AddressOf ModColorFontSize8_Click)
            menuViewlistview9 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp9", _
                        msize9.Text, "", True, "", AddressOf ModColorFontSize9_Click)
            menuViewlistview10 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp10", _
                        msize10.Text, "", True, "", AddressOf ModColorFontSize10_Click)

            mnuToolStripItemActive = menustrip1.Items.Item("Help")
            menuHelpTopics = qfunInitializeToolStripItem(mnuToolStripItemActive, "menuhelptopics", _
    "&Help Topics", "Help", True, "View Help screens", AddressOf WBarHelpFiles_Click)

            menuHelpEnlarge = qfunInitializeToolStripItem(mnuToolStripItemActive, "menuhelpenlarge", _
"&Enlarge this screen's Help section", "Tips", True, "View Help section in a larger viewing area", AddressOf btnf1_Click)
            ' Prices, Email and Call are added only when a price page link is set, and all three
            ' share qsubAboutHelp_Click.
            If Trim(smPricePageLink) <> "" Then
                mnuToolStripItemActive.DropDownItems.Add("-") 'new, 9/10/2012
                menuHelpPrices = qfunInitializeToolStripItem(mnuToolStripItemActive, "menuhelpprices", _
                   "&Prices", "prices", True, "View price page", AddressOf qsubAboutHelp_Click)

                menuHelpEmail = qfunInitializeToolStripItem(mnuToolStripItemActive, "menuhelpemail", _
                   "E&mail a question", "email", True, "How to send an email", AddressOf qsubAboutHelp_Click)
                menuHelpCall = qfunInitializeToolStripItem(mnuToolStripItemActive, "menuhelpecall", _
                       "&Call us", "phone", True, "How to call us", AddressOf qsubAboutHelp_Click)
                mnuToolStripItemActive.DropDownItems.Add("-")

            End If

            menuHelpAbout = qfunInitializeToolStripItem(mnuToolStripItemActive, "menuhelpabout", _
                   "&About the software", "beltera", True, "Information about this software", AddressOf qsubAboutHelp_Click)

            Me.Controls.Add(menustrip1)
            menustrip1.Top = 0
            menustrip1.Visible = True
            menustrip1.BringToFront()

            ' PanelScreens is placed one pixel below the strip so the strip does not cover it.
            i4 = menustrip1.Height + 1
            With PanelScreens 'docscreen
                .Top = i4
                .Left = 0

            End With
            psubModColorBlueFade(Me, PanelScreens)

        Else
            ' A classic MainMenu sits outside the client area, so the panel can start at the top.
            With Me.PanelScreens
                .Top = 0
                .Left = 0

            End With
            psubModColorBlueFade(Me, PanelScreens)
            ' Clearing first keeps repeated calls from merging the same items twice.
            MainMenu1.MenuItems.Clear()
            MainMenu1.MergeMenu(mm2)
        End If
    End Sub
    ''' <summary>
    ''' Opens the print preferences dialog only when qsubLock("P") leaves imError at 0; the dialog
    ''' is always disposed and the lock released afterwards, with any unlock failure ignored.
    ''' </summary>
    Private Sub psubPrintPrefs()
        Dim f5a As Form

        Me.Cursor = Cursors.WaitCursor

        qsubLock("P")
        If imError = 0 Then
            f5a = New FormPrintPrefs
            Try
                f5a.ShowDialog(Me)
            Catch ex As Exception
                Dim sEX As String = Err.Description & smFeed & smFeed & _
                ex.ToString & smFeed
                Dim sModuleName As String = "An error occurred trying to open (" & _
                "or while operating within) module: " & f5a.Name & smFeed
                qsubInternalError(sModuleName, sEX)

            Finally
                f5a.Dispose()
                Try
                    qsubUnLock("P") 'm should already have a lock flag??
                Catch
                End Try

            End Try
        End If
        ' Runs whether or not the dialog was opened, and before the wait cursor is reset.
        ModForm.qsubMoveCursor(alMoveCursorArray)


        Me.Cursor = Cursors.Default
    End Sub

    Private Sub psubInitialize()

        ' When field 64 of the record is "D", the payment box is hidden.
        If samRecord(64) = "D" Then
            TboxPayment.Visible = False
        End If
        Select Case smUSCchoice
            Case "5"
        End Select

        If smUSCchoice = "4" Then
            RB6.Visible = False
        End If
        Dim sRTB1 As String
        sRTB1 = pfunRTB1Text()
        psubModDocCreateRichTextBox(RTB1, True, sRTB1)

        psubSetLV1ColumnNames()


        psubSetDesiredBlank()
        TBoxDesired.Text = ""
        TBoxDesired.Visible = False

        Dim i As Integer
        ' Only controls placed directly on the form get the key-press handler; text boxes inside
        ' panels are not reached by this loop.
        For i = 0 To Me.Controls.Count - 1

            Dim c1 As Object
            c1 = Me.Controls.Item(i)
            Dim ty As Type = c1.GetType
            If ty Is GetType(TextBox) Then
                Try
                    AddHandler CType(c1, TextBox).KeyPress, AddressOf qsubWin7TextBoxKeyPress
                Catch
                End Try

            End If

        Next
        alBoxes = New ArrayList
        Dim boxDummy As New TextBox
        'IMPORTANT!!! Order in array is order entered
        alBoxes.Add(boxDummy)
        alBoxes.Add(TboxPrincipal)
        alBoxes.Add(TboxRate)
        alBoxes.Add(TboxPayment)
        alBoxes.Add(TboxTerm)
        alBoxes.Add(TboxIncome)

        alBoxes.Add(TBoxCallDate)
        alBoxes.Add(TBoxAnyDueDate)
        alBoxes.Add(TBoxPurchasedInterest)
        Dim BoxesCount As Integer = alBoxes.Count - 1
        ' Starting at 1 leaves the dummy box at index 0 without handlers.
        For i = 1 To BoxesCount
            AddHandler CType(alBoxes.Item(i), TextBox).Enter, AddressOf TB1_Enter
            AddHandler CType(alBoxes.Item(i), TextBox).Enter, AddressOf TB1_Leave
            AddHandler CType(alBoxes.Item(i), TextBox).KeyDown, AddressOf MyBoxes_KeyDown
        Next

        'new, for reading input files
        psubRefreshInput()
    End Sub

    ''' <summary>
    ''' Last input box entered; the next and prior moves start from it.
    ''' </summary>
    Dim iCurrentBox As Windows.Forms.TextBox
    Private Sub TB1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            ' When the sender is not in alBoxes, IndexOf gives -1, the item lookup throws, and
            ' focus goes to RTB1.
            Dim iBox As Integer = alBoxes.IndexOf(sender)
            iCurrentBox = CType(alBoxes.Item(iBox), TextBox)
            'moddata
            imCurrent = iBox
            ' Selecting all text lets a new entry replace the old value.
            iCurrentBox.SelectionStart = 0
            iCurrentBox.SelectionLength = Len(iCurrentBox.Text)

        Catch
            RTB1.Focus()
        End Try
    End Sub

    Private Sub TB1_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub MyBoxes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        ' Key codes 13 (Enter) and 40 (Down arrow) move to the next box, and 38 (Up arrow) moves
        ' to the previous one.
        smKeyDown = e.KeyCode
        Select Case smKeyDown
                Case "13", "40"
                    Me.psubGetNextBox()
                Case "38"
                    psubGetPriorBox()

            End Select

    End Sub
    ''' <summary>
    ''' Moves forward and wraps: with the dummy plus eight boxes, Count is 9, so from index 8
    ''' (purchased interest) the next index is 1 (principal). If iCurrentBox is not in the list,
    ''' IndexOf gives -1, which becomes 0 and is then raised to 1.
    ''' </summary>
    Private Sub psubGetNextBox()
        Dim iBox As Integer
        iBox = alBoxes.IndexOf(iCurrentBox)
        Try

            If iBox < alBoxes.Count - 1 Then
                iBox += 1
                If iBox < 1 Then
                    iBox = 1
                End If
            Else
                iBox = 1
            End If
        Catch
            RTB1.Focus()
        End Try

        Try
            iCurrentBox = CType(alBoxes.Item(iBox), TextBox)
            iCurrentBox.Focus()

        Catch
            RTB1.Focus()
        End Try
    End Sub

    ''' <summary>
    ''' Moves back without wrapping: at index 1 the focus stays on the principal box. If iCurrentBox
    ''' is not found, index -1 makes the lookup throw and focus goes to RTB1.
    ''' </summary>
    Private Sub psubGetPriorBox()
        Dim iBox As Integer
        iBox = alBoxes.IndexOf(iCurrentBox)
        Try
            If iBox > 1 Then
                iBox -= 1
            End If
        Catch
            RTB1.Focus()
        End Try

        Try
            iCurrentBox = CType(alBoxes.Item(iBox), TextBox)
            iCurrentBox.Focus()
        Catch
            RTB1.Focus()
        End Try
    End Sub
    ''' <summary>
    ''' Resets the inputs and totals options, then reads the stored options; it disables the refresh
    ''' and save menu items, so these must already exist.
    ''' </summary>
    Private Sub psubRefreshInput()

        mMenuRefresh.Enabled = False

         ' Sample defaults are filled only when this is not a cross-application run; otherwise the
         ' boxes keep the record's values.
         If bmUSCcrossapp = False Then
            Dim n As Double = 10000000.0
            Dim smPrin As String = "10,000,000.00"

            ' Outside the home culture, the principal is shown as the plain number text of n
            ' instead of the formatted string.
            If ModCultureNumbers.modCultureIsOurCulture = False Then
                smPrin = n.ToString
                TboxPrincipal.Text = smPrin
            End If

            'initial default Values
            psubModDocUSCzeroSam()
            samRecord(70) = "Not a record"
            If bShortFile = True Then
                TboxPrincipal.Text = smPrin
            End If
            Dim sTotalsOnly As String
            Select Case smUSCchoice
                Case "171", "271" 'total numbers (below) cause bovfl
                    TboxPayment.Text = "500.00"
            End Select
            ' This short-file payment is applied after the Select, so it replaces the "500.00" set
            ' for choices 171 and 271.
            If bShortFile = True Then TboxPayment.Text = "10,025,000.00"

            TboxEIRC.Text = ""
            TBoxOverride.Text = ""
            RB2.Checked = True
            TboxTerm.Text = ShowAnyDate(smDate)

            ' The characters at indexes 3 and 4 of smDate are replaced with "15", so "abcXYdef"
            ' becomes "abc15def"; the result goes through modAddTime with 60 and 1, and its date
            ' is shown in the income box.
            sTotalsOnly = smDate.Substring(0, 3) & "15" & smDate.Substring(5)
            TboxIncome.Text = ChangeDateToString _
            (modAddTime(modGetDate(sTotalsOnly, True), 60, 1), False)

            psubSetSamRecord()

        End If


        ' All totals options are reset first, so a missing or unreadable presets file leaves them
        ' off with a December year-end.
        bTotalsOnly = False
        CBTotalsOnly.Checked = False
        CB1.Checked = False 'fiscal
        CB2.Checked = False
        bShowQuarterlyTotals = False
        bShowAnnualTotals = False
        Dim arrySamOut As New ArrayList
        iEndingFiscalMonth = 12
        ' In web mode the presets file is not read and annual totals are always turned on.
        If bmWeb = True Then
            CB1.Checked = False 'fiscal
            bShowQuarterlyTotals = False
            CB2.Checked = True
            bShowAnnualTotals = True
        Else


            Try
                ' Element 0 picks the totals mode: F gives none, A gives annual, T turns quarterly
                ' on. Element 1 is the fiscal year-end month. Element 2 is a totals-only flag.
                ' Any failure while reading leaves the defaults above in place.
                arrySamOut = modDataFunReadAnyFile(sQuarterFile, "Input Data")
                If arrySamOut.Count > 0 Then
                    Select Case arrySamOut(0)
                        Case "F"
                            CB1.Checked = False
                            bShowQuarterlyTotals = False
                            CB2.Checked = False
                            bShowAnnualTotals = False

                        Case "A"
                            CB1.Checked = False
                            bShowQuarterlyTotals = False
                            CB2.Checked = True
                            bShowAnnualTotals = True
                        ' Case "T" leaves the annual box and flag off from the reset above; any
                        ' other value changes nothing.
                        Case "T"
                            CB1.Checked = True
                            bShowQuarterlyTotals = True

                    End Select
                End If
                If arrySamOut.Count > 1 Then
                    Try
                        ' The stored value is converted implicitly with no range check; text that
                        ' does not convert falls back to 12.
                        iEndingFiscalMonth = arrySamOut(1)
                    Catch
                        iEndingFiscalMonth = 12
                    End Try
                End If
                If arrySamOut.Count > 2 Then
                    If arrySamOut(2) = "T" Then
                        CBTotalsOnly.Checked = True
                        bTotalsOnly = True

                    End If
                End If


            Catch
            End Try
        End If

        CBFiscalMonth.Text = iEndingFiscalMonth

        '****************
        '45 tPurchasedInterest   0
        TBoxPurchasedInterest.Text = "0.00"

        Try
            ' A stored purchased interest of zero blanks the box; a value that does not convert to
            ' Double throws and leaves "0.00".
            Dim dPurchasedInt As Double = samRecord(45)
            If dPurchasedInt = 0 Then TBoxPurchasedInterest.Text = ""
        Catch exc As Exception
            Dim sErrortemp As String = exc.ToString & smFeed
        End Try


        '****************

        'New, 50.8 Yearly interest conversio = Monthly
        '57 tFrequency           ,2
        Try
            Dim iFrequency As String = samRecord(57)
            If bmUSCcrossapp Then
                iFrequency = pfunModReportSwitchVALREREL72CouponFrequency(iFrequency)
            End If

            ' An empty frequency is shown as "0" so the combo box never receives empty text.
            If iFrequency = "" Then
                iFrequency = "0"
            End If

            CBPaymentsPerYear.Text = iFrequency

            TBoxAnyDueDate.Text = ""

            ' A due date containing an S (either case) keeps only the part before the first S,
            ' shows it as a date and adds "S" back, so "dS" shows as the formatted d followed by
            ' "S". If formatting fails, the raw stored text is shown.
            If Not (samRecord(56) = "") Then
                Try
                    If InStr(UCase(samRecord(56)), "S") > 0 Then
                        Dim quarters() As String = Split(samRecord(56), "S", , vbTextCompare)
                        TBoxAnyDueDate.Text = ShowAnyDate(quarters(0)) & "S"
                    Else
                        TBoxAnyDueDate.Text = ShowAnyDate(samRecord(56))
                    End If

                Catch ex As Exception
                    TBoxAnyDueDate.Text = samRecord(56)
                End Try

            End If
        Catch exc As Exception
            Dim sErrorMessage = exc.ToString() & smFeed
        End Try
        '****************
        psubSetBoxes()

        ' The save item and its label are hidden after each refresh until something enables them
        ' again.
        mMenuF5.Enabled = False
        LabelF5.Visible = False
        psubsetRB1text()
        psubsetRB3text()

    End Sub

#End Region

    Friend WithEvents TboxPrincipal As System.Windows.Forms.TextBox
    Friend WithEvents TboxRate As System.Windows.Forms.TextBox
    Friend WithEvents TboxPayment As System.Windows.Forms.TextBox
    Friend WithEvents TboxTerm As System.Windows.Forms.TextBox

End Class
