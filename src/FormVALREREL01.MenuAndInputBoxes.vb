Partial Public Class FormVALREREL01
    Inherits MasterForm

    ''' <summary>
    ''' mMenu is built in full on every call, but only the Else branch below uses it. The
    ''' mMenuF2/F3/F5/F6 and mMenuRefresh fields all start disabled and are kept as fields so other
    ''' methods can set their Enabled state.
    ''' </summary>
    Private Sub psubMyMainMenu()

        Dim mMenu As New MainMenu
        With mMenu.MenuItems
            ' MenuItems.Add(String) makes a new item carrying only the caption of ModForm's first
            ' menu item, so the submenu below is built fresh rather than shared.
            .Add(ModForm.MainMenu1.MenuItems(0).Text) ' file; the only shared menu on the form
            ' .Item(.Count - 1) is the item just added; the same pattern is used to fill the View
            ' and Help submenus.
            With .Item(.Count - 1).MenuItems
                .Add("P&rint Preferences", AddressOf Me.btnPrintPrefs_Click)
                .Add("-")
                mMenuF2 = New MenuItem("&Print schedule", AddressOf Me.btnf2_Click)
                mMenuF2.Enabled = False
                .Add(mMenuF2)
                mMenuF3 = New MenuItem("&Copy schedule", AddressOf btnf3_Click)
                mMenuF3.Enabled = False
                .Add(mMenuF3)
                mmenuF6 = New MenuItem("&Graph schedule", AddressOf Me.btnf6_Click)
                mmenuF6.Enabled = False
                .Add(mmenuF6)
                .Add("-")
                mMenuF5 = New MenuItem("&Save Input data", AddressOf Me.btnf5_Click)
                mMenuF5.Enabled = False
                .Add(mMenuF5)
                .Add("-")
                mMenuRefresh = New MenuItem("Refresh &Input data", AddressOf Me.InputRefresh_Click)
                mMenuRefresh.Enabled = False
                .Add(mMenuRefresh)
                .Add("-")
                .Add("E&xit", AddressOf Me.btnEscape_Click)
                ' The marketing entries appear only when ModCustomer.bmMarketing is set;
                ' "Marketing ...." has no handler, so it works only as a caption.
                If ModCustomer.bmMarketing Then
                    .Add("-")
                    .Add("Marketing ....")
                    .Add("&Marketing Screen", AddressOf Me.psubShowMarketing_click)
                End If
            End With
            .Add(WBarEdit)

            .Add("&View")
            With .Item(.Count - 1).MenuItems
                .Add("&Font: Set display style and size", AddressOf Me.qsubmenuLVFontFamily_Click)
                Dim menuTemp As New MenuItem("Font: &Size only")
                ' RemoveAt(0) needs the helper to have put at least one entry into menuTemp; on an
                ' empty collection it would throw.
                ModColor.pfunModColorGetViewMenuFonts(menuTemp) ' get fonts menu, ex: capitals, small letters
                menuTemp.MenuItems.RemoveAt(0) ' and strip out font family for VALREREL screen
                .Add(menuTemp)
            End With
            .Add("&Help")
            With .Item(.Count - 1).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")

                .Add("&Enlarge Help display", AddressOf Me.btnf1_Click)
                .Add("-")
                .Add(WBarAbout)
            End With

        End With

        ' The menu strip is used only when the 2019 flag is on and ModForm reports no worker
        ' thread alive; in every other case the legacy menu is merged.
        If moddata.bmUse2019MenuStrip And Not ModForm.qfunIsEitherThreadAlive Then ' menustrip

            '    _________________
            '   Menu Strip Stuff
            '   |||||||||||||||||
            Try
                ' Any failure while disposing the old menu and help panel is caught, so building
                ' the strip still goes ahead.
                MainMenu1.Dispose()
                PanelHelp.Dispose()

            Catch ex As Exception
                Dim sMsg As String
                sMsg = ex.ToString & smFeed
            End Try
            Dim kk As ToolStripMenuItem
            ' Menu File
            ' ___
            menustrip1 = qfunInitializeMenuStrip("FEVH")

            kk = CType(menustrip1.Items("File"), ToolStripMenuItem)
            ' The fifth argument mirrors the legacy menu's starting Enabled state: False for
            ' print, graph, restore, save and copy, and True for printer settings and exit.
            menuFileOpen = qfunInitializeToolStripItem( _
                  kk, _
                  "MenuFileOpen", _
                  "&Print preview then amortization schedule", _
                  "printer", _
                  False, _
                  "Send schedule to printer", _
                  AddressOf btnf2_Click)

            menuFilePasteRecords = qfunInitializeToolStripItem( _
                  kk, _
                  "MenuFilePasteRecords", _
                  "&Graph schedule", _
                  "graph", _
                  False, _
                  "View a graph", _
                  AddressOf btnf6_Click)

            menuFilePrintPrefs = qfunInitializeToolStripItem( _
                  kk, _
                  "menuFilePrintPrefs", _
                  "P&rinter Settings", _
                  "PrintPrefs", _
                  True, _
                  "Set printer font style size", _
                  AddressOf btnPrintPrefs_Click)

            ' psubRefreshInput sets menuFileBondPrefs together with mMenuRefresh and
            ' menuFileReports together with mMenuF5, so these two fields stand for the restore and
            ' save commands whatever their names.
            menuFileBondPrefs = qfunInitializeToolStripItem( _
                  kk, _
                  "menuFileBondPrefs", _
                  "Restore original &Input data", _
                  "Undo", _
                  False, _
                  "Set parameters for how certain bonds should be handled", _
                  AddressOf InputRefresh_Click)
            menuFileReports = qfunInitializeToolStripItem( _
                  kk, _
                  "menuFileReports", _
                  "&Save Input data", _
                  "Reports", _
                  False, _
                  "Save current input data", _
                  AddressOf btnf5_Click)
            menuFileCopy = qfunInitializeToolStripItem( _
               kk, _
               "menuFileCopy", _
               "&Copy schedule", _
               "Copy", _
               False, _
               "Copy the schedule and paste elsewhere", _
               AddressOf btnf3_Click)
            If ModCustomer.bmMarketing Then
                menufileMarketingScreen = qfunInitializeToolStripItem( _
                      kk, _
                      "menufileMarketingscreen", _
                      "&Marketing Screen", _
                      "", _
                      True, _
                      "Open Marketing text box", _
                      AddressOf psubShowMarketing_click)
            End If
            ' In the strip, Exit is wired to btnf4_Click, while the legacy menu's Exit uses
            ' btnEscape_Click.
            menufileExit = qfunInitializeToolStripItem( _
                  kk, _
                  "menuFileexit", _
                  "E&xit", _
                  "Exit", _
                  True, _
                  "Close this screen", _
                  AddressOf btnf4_Click)

            ' Menu Edit
            ' ___
            kk = CType(menustrip1.Items("Edit"), ToolStripMenuItem)

            ' The Edit entries are ModColor's shared item objects, added directly rather than
            ' created for this form.
            With kk.DropDownItems
                .Add(ModColor.menuEditUndo)
                .Add(ModColor.menuEditCut)
                .Add(ModColor.menuEditCopy)
                .Add(ModColor.menuEditPaste)
                .Add(ModColor.menuEditDelete)
                .Add(ModColor.menuEditSelectAll)
            End With
            Call qsubEBarDisable()
            ' Menu View
            ' ___
            kk = CType(menustrip1.Items("View"), ToolStripMenuItem)
            menuViewListViewPrefs = qfunInitializeToolStripItem( _
                  kk, _
                  "menuViewListViewPrefs", _
                  "&Font: Set schedule display style and size", _
                  "Settings", _
                  True, _
                  "Change the look of the list", _
                  AddressOf qsubmenuLVFontFamily_Click)
            ' This item has no click handler; it is only the parent of the five size entries
            ' below. Their captions come from ModColor.msize6 to msize10, and the created items
            ' are stored back into ModColor's menuViewlistview fields.
            menuViewListViewFontSize = qfunInitializeToolStripItem( _
                  kk, _
                  "menuViewListViewPrefs", _
                  "Font: &Size only", _
                  "Settings", _
                  True, _
                  "Change font size only", _
                  Nothing)

            ' add font sizes to sub menu Font Size
            ModColor.menuViewlistview6 = qfunInitializeToolStripItem( _
                  menuViewListViewFontSize, _
                  "menuViewTemp6", _
                  ModColor.msize6.Text, _
                  "", _
                  True, _
                  "", _
                  AddressOf ModColor.ModColorFontSize6_Click)
            ModColor.menuViewlistview7 = qfunInitializeToolStripItem( _
                  menuViewListViewFontSize, _
                  "menuViewTemp7", _
                  ModColor.msize7.Text, _
                  "", _
                  True, _
                  "", _
                  AddressOf ModColor.ModColorFontSize7_Click)
            ModColor.menuViewlistview8 = qfunInitializeToolStripItem( _
                  menuViewListViewFontSize, _
                  "menuViewTemp8", _
                  ModColor.msize8.Text, _
                  "", _
                  True, _
                  "", _
                  AddressOf ModColor.ModColorFontSize8_Click)
            ModColor.menuViewlistview9 = qfunInitializeToolStripItem( _
                  menuViewListViewFontSize, _
                  "menuViewTemp9", _
                  ModColor.msize9.Text, _
                  "", _
                  True, _
                  "", _
                  AddressOf ModColor.ModColorFontSize9_Click)
            ModColor.menuViewlistview10 = qfunInitializeToolStripItem( _
                  menuViewListViewFontSize, _
                  "menuViewTemp10", _
                  ModColor.msize10.Text, _
                  "", _
                  True, _
                  "", _
                  AddressOf ModColor.ModColorFontSize10_Click)

            ' Menu Help
            ' ___
            kk = CType(menustrip1.Items("Help"), ToolStripMenuItem)
            menuHelpTopics = qfunInitializeToolStripItem( _
                  kk, _
                  "menuhelptopics", _
                  "&Help Topics", _
                  "Help", _
                  True, _
                  "View Help screens", _
                  AddressOf WBarHelpFiles_Click)

            menuHelpEnlarge = qfunInitializeToolStripItem( _
                  kk, _
                  "menuhelpenlarge", _
                  "&Enlarge this screen's Help section", _
                  "Tips", _
                  True, _
                  "View Help section in a larger viewing area", _
                  AddressOf btnf1_Click)

            ' The Prices, Email and Call entries are added only when smPricePageLink is non-blank
            ' after trimming, with a separator on each side. They and About all share
            ' qsubAboutHelp_Click, so any difference between them rests on the sender that handler
            ' receives.
            If Trim(moddata.smPricePageLink) <> "" Then
                kk.DropDownItems.Add("-")
                menuHelpPrices = qfunInitializeToolStripItem(kk, _
                                     "menuhelpprices", _
                                     "&Prices", _
                                     "prices", _
                                     True, _
                                     "View price page", _
                                     AddressOf qsubAboutHelp_Click)
                menuHelpEmail = qfunInitializeToolStripItem(kk, _
                                     "menuhelpemail", _
                                     "E&mail a question", _
                                     "email", _
                                     True, _
                                     "How to send an email", _
                                     AddressOf qsubAboutHelp_Click)
                menuHelpCall = qfunInitializeToolStripItem(kk, _
                                     "menuhelpecall", _
                                     "&Call us", _
                                     "phone", _
                                     True, _
                                     "How to call us", _
                                     AddressOf qsubAboutHelp_Click)
                kk.DropDownItems.Add("-")
            End If
            menuHelpAbout = qfunInitializeToolStripItem( _
                  kk, _
                  "menuhelpabout", _
                  "&About the software", _
                  "beltera", _
                  True, _
                  "Information about this software", _
                  AddressOf qsubAboutHelp_Click)

            ' Top = 0 plus BringToFront keep the strip at the top edge and above the other
            ' controls in z-order.
            Me.Controls.Add(menustrip1)
            menustrip1.Top = 0
            menustrip1.Visible = True
            menustrip1.BringToFront()

            ' recenter the panel to the top of the menu strip
            Dim iMsTop As Integer = menustrip1.Height + 1
            ' The panel starts one pixel below the strip. For example, a strip 24 pixels high
            ' gives PanelScreens.Top = 25.
            With PanelScreens
                .Top = iMsTop
                .Left = 0
            End With

            ModColor.psubModColorBlueFade(Me, PanelScreens)
        Else
            ' NOT using new menu strip
            '    ______________________

            ' Badly need to center this VALREREL screen, but dont know how.  Forced-thefore to hard code.
            With PanelScreens
                ' A legacy MainMenu sits outside the client area, so here the panel can start at
                ' the client origin.
                .Top = 0
                .Left = 0
            End With
            ModColor.psubModColorBlueFade(Me, PanelScreens)


            ' Clearing first leaves MainMenu1 holding only what the merge brings in from mMenu.
            Me.MainMenu1.MenuItems.Clear() ' as will add in view
            Me.MainMenu1.MergeMenu(mMenu)
        End If
    End Sub


    ''' <summary>
    ''' RB1 maps to 26 payments a year in psubSetSamRecord. When it is selected, the term box holds
    ''' a payment count and reprice points are payment numbers. Otherwise the stored default label
    ''' and tooltip texts are put back, and reprice points are months. Either way, RTB1's help text
    ''' is rebuilt from pfunRTB1Text afterwards.
    ''' </summary>
    Private Sub psubSetLabelTerm()
        If RB1.Checked Then
            LabelTerm.Text = "Payments (ex: 480)"
            Dim sTermMsg As String
            sTermMsg = " The total number of payments to be made (not term in months). " + moddata.smFeed + _
                " Note: The system will also calculate, and use that result " + moddata.smFeed + _
                " when calculating an Effective Rate and schedule. "
            ToolTip1.SetToolTip(LabelTerm, sTermMsg)
            ToolTip1.SetToolTip(TboxTerm, sTermMsg)
            LabelTermBalloon.Text = "BalloonPay (ex: 121)"
            BtnTerm.Text = "Calculate total Payments"

            sTermMsg = " The payment number AFTER which a rate change should occur. "
            ToolTip1.SetToolTip(LabelRepriceAt, sTermMsg)
            ToolTip1.SetToolTip(TBoxRepriceAt, sTermMsg)
        Else
            LabelTerm.Text = sLabelTermText
            ToolTip1.SetToolTip(LabelTerm, sLabelTermToolTipText)
            ToolTip1.SetToolTip(TboxTerm, sLabelTermToolTipText)
            LabelTermBalloon.Text = sBalloonLabelTermText
            BtnTerm.Text = "Calculate Term"
            Dim sTermMsg As String
            sTermMsg = " The month AFTER which a rate change should occur. "
            ToolTip1.SetToolTip(LabelRepriceAt, sTermMsg)
            ToolTip1.SetToolTip(TBoxRepriceAt, sTermMsg)
        End If

        ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text)
    End Sub

    ''' <summary>
    ''' The dialog opens only if qsubLock("P") leaves moddata.imError at 0. On that path Finally
    ''' always disposes the form and unlocks, and errors from the refresh or unlock are swallowed.
    ''' The cursor is moved and reset whether or not the lock succeeded.
    ''' </summary>
    Private Sub psubPrintPrefs()
        Me.Cursor = Cursors.WaitCursor
        Call qsubLock("P")
        If moddata.imError = 0 Then
            ' A new FormPrintPrefs is created for each call and disposed in Finally, so no
            ' instance outlives the call.
            Dim fPrintPreview As System.Windows.Forms.Form = New FormPrintPrefs
            Try
                fPrintPreview.ShowDialog(Me)
            Catch ex As Exception
                Dim sMsg, sMsgHeader As String
                sMsg = Err.Description & moddata.smFeed & moddata.smFeed & ex.ToString & moddata.smFeed
                ' fPrintPreview.Name can still be read here because Dispose only runs afterwards
                ' in Finally.
                sMsgHeader = "An error occurred trying to open (or while operating within) module: " & fPrintPreview.Name & moddata.smFeed
                Call qsubInternalError(sMsgHeader, sMsg)

            Finally
                fPrintPreview.Dispose()
                Try
                    Me.Refresh()
                    Call qsubUnLock("P")
                Catch
                End Try
            End Try
        End If
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' When VALREREL310 is active, or biweekly is not allowed, RB1 (26 a year) is hidden. A checked
    ''' RB1 is moved to RB2 so the stored frequency falls back to 12, and RB3/RB4 are shifted left
    ''' to close the gap.
    ''' </summary>
    Private Sub psubInitialize()

        If ModDocVALREREL.bmVALREREL310IsActive Or Not moddata.bmVALREREL10BiWeeklyIsOkay Then
            If RB1.Checked Then
                RB1.Checked = False
                RB2.Checked = True
            End If
            RB1.Visible = False
            RB3.Left = 150
            RB4.Left = 300
        End If

        If ModDocVALREREL.bmVALREREL310IsActive Then
            LabelRepriceAt.Visible = False
            LabelRepriceBy.Visible = False
            TBoxRepriceAt.Visible = False
            TBoxRepriceBy.Visible = False
        End If
        psubSetLV1ColumnNames()
        ' ensure each textbox responds to online help
        Dim i As Integer
        ' Only the form's direct child controls are scanned, and the exact-type test skips
        ' subclasses of TextBox. Textboxes nested inside panels or derived types get no KeyPress
        ' handler from this loop.
        For i = 0 To Me.Controls.Count - 1
            Dim oTempName As Object
            oTempName = Me.Controls(i)

            If oTempName.GetType() Is GetType(TextBox) Then
                Dim oTextBox As TextBox
                oTextBox = oTempName
                Try
                    AddHandler oTextBox.KeyPress, AddressOf Me.qsubWin7TextBoxKeyPress
                Catch : End Try

            End If
        Next

        ' Slot 0 holds a throwaway TextBox that is never placed on the form, so real boxes start
        ' at index 1; the handler loop and the navigation methods treat 1 as the first box. With
        ' the balloon box included there are 11 entries (last index 10); for smUSCchoice "1" or
        ' "9" it is left out, giving 10 entries, and the reprice boxes move down one index.
        alBoxes = New ArrayList

        Dim TbpClear As New TextBox()
        With alBoxes
            .Add(TbpClear)
            .Add(TboxPrincipal)
            .Add(TboxRate)
            .Add(TboxPayment)
            .Add(TboxTerm)
            .Add(TboxIncome)
            .Add(TboxExpense)
            Select Case smUSCchoice
                Case "1", "9" ' fixed rate one pmt
                    ' do not use
                Case Else
                    .Add(TBoxTermBalloon)
            End Select
            .Add(TBoxRepriceAt)
            .Add(TBoxRepriceBy)
            .Add(TBoxConstantPrincipal)
        End With


        ' for textbox enter event, call a method
        For i = 1 To alBoxes.Count - 1
            AddHandler DirectCast(alBoxes.Item(i), TextBox).Enter, AddressOf TB1_Enter
            AddHandler DirectCast(alBoxes.Item(i), TextBox).Enter, AddressOf TB1_Leave
            AddHandler DirectCast(alBoxes.Item(i), TextBox).KeyDown, AddressOf MyBoxes_KeyDown
        Next i

        ' The input is loaded last, after all handlers are attached.
        psubRefreshInput()

    End Sub
    ''' <summary>
    ''' iCurrentBox and moddata.imCurrent record the entered box and its alBoxes index, then all of
    ''' its text is selected. If the sender is not in the list, IndexOf gives -1, alBoxes(-1)
    ''' throws, and focus goes to RTB1 instead.
    ''' </summary>
    Private Sub TB1_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim iIndex As Integer
            iIndex = alBoxes.IndexOf(sender)
            iCurrentBox = alBoxes(iIndex)
            moddata.imCurrent = iIndex
            iCurrentBox.SelectionStart = 0
            iCurrentBox.SelectionLength = Len(iCurrentBox.Text)
        Catch
            RTB1.Focus()
        End Try
    End Sub
    Private Sub TB1_Leave(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' The key codes are the standard Keys values: 38 Up moves back, 13 Enter and 40 Down move
    ''' forward. Space, Left and Right are listed but do nothing.
    ''' </summary>
    Private Sub MyBoxes_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        moddata.smKeyDown = CInt(e.KeyCode)
        Select Case moddata.smKeyDown
            Case "32"  ' space does nothing
            Case "38" ' up arrow
                psubGetPriorBox()
            Case "37" ' left arrow
            Case "39" ' right arrow
            Case "13" ' carriage return
                psubGetNextBox()
            Case "40" ' down arrow
                psubGetNextBox()
        End Select
    End Sub
    ''' <summary>
    ''' Forward movement wraps: from the last index it goes back to 1. A box not found (-1) becomes
    ''' 0 and is then clamped to 1. For example, with 11 entries index 10 goes to 1 and index 3 goes
    ''' to 4. Focusing the box fires its Enter handler, which records it again.
    ''' </summary>
    Private Sub psubGetNextBox()
        Dim iIndex As Integer = alBoxes.IndexOf(iCurrentBox)

        Try
            If iIndex >= alBoxes.Count - 1 Then
                iIndex = 1
            Else
                iIndex = iIndex + 1
                If iIndex < 1 Then
                    iIndex = 1
                End If
            End If
        Catch
            RTB1.Focus()
        End Try

        Try
            iCurrentBox = alBoxes(iIndex)
            iCurrentBox.Focus()

        Catch
            RTB1.Focus()
        End Try
    End Sub
    ''' <summary>
    ''' Backward movement does not wrap. At index 1 the same box is focused again; at index 4 focus
    ''' moves to 3. A box not found (-1) stays -1, the lookup throws, and focus goes to RTB1.
    ''' </summary>
    Private Sub psubGetPriorBox()
        Dim iIndex As Integer = alBoxes.IndexOf(iCurrentBox)
        Try
            If iIndex <= 1 Then

            Else
                iIndex = iIndex - 1
            End If
        Catch
            RTB1.Focus()
        End Try
        Try
            iCurrentBox = alBoxes(iIndex)
            iCurrentBox.Focus()

        Catch
            RTB1.Focus()
        End Try
    End Sub
    ''' <summary>
    ''' The restore commands are disabled first and switched on only if both reading and unpacking
    ''' the presets file succeed. The cross-app flag skips loading altogether. A missing file, or
    ''' web mode, clears EIRC and Override, selects RB2 and writes the boxes into samRecord. In
    ''' every case the boxes are then reloaded from samRecord and the save command and LabelF5 start
    ''' off.
    ''' </summary>
    Private Sub psubRefreshInput()


        mMenuRefresh.Enabled = False
        menuFileBondPrefs.Enabled = mMenuRefresh.Enabled
        If Not ModDocVALREREL.bmUSCcrossapp Then
            If System.IO.File.Exists(ModDocVALREREL.smVALRERELPresets) And Not ModCustomer.bmWeb Then
                Try
                    moddata.modUnpack(moddata.modDataFunReadAnyFile(ModDocVALREREL.smVALRERELPresets, "Input Data")(0))
                    mMenuRefresh.Enabled = True
                    menuFileBondPrefs.Enabled = mMenuRefresh.Enabled
                Catch
                End Try
                ' This runs even when the unpack failed, putting the current principal box text
                ' back into slot 19 before psubSetBoxes reads it.
                If ModCustomer.bShortFile Then
                    moddata.samRecord(19) = TboxPrincipal.Text
                End If
            Else
                TboxEIRC.Text = ""
                TBoxOverride.Text = ""
                RB2.Checked = True

                Call psubSetSamRecord()

            End If
        End If
        Call psubSetBoxes()
        mMenuF5.Enabled = False
        LabelF5.Visible = False
        menuFileReports.Enabled = mMenuF5.Enabled

    End Sub
    ''' <summary>
    ''' Copies the same samRecord slots that psubSetSamRecord writes, so the two must change
    ''' together. Each box then shows blank for whitespace-only or zero values: "0.00" converts to 0
    ''' and is cleared. Text that CDbl cannot convert throws, is caught, and stays as it is.
    ''' </summary>
    Private Sub psubSetBoxes()
        TboxPrincipal.Text = moddata.samRecord(19)
        TboxRate.Text = moddata.samRecord(1)
        TboxPayment.Text = moddata.samRecord(2)
        TboxTerm.Text = moddata.samRecord(7)
        TboxIncome.Text = moddata.samRecord(4)
        TboxExpense.Text = moddata.samRecord(5)
        TBoxTermBalloon.Text = moddata.samRecord(17)
        TboxEIRC.Text = moddata.samRecord(16)
        TBoxOverride.Text = moddata.samRecord(15)
        TBoxRepriceAt.Text = moddata.samRecord(31)
        TBoxRepriceBy.Text = moddata.samRecord(32)
        TBoxConstantPrincipal.Text = moddata.samRecord(52)
        Dim i As Integer

        For i = 1 To 12
            Dim oTextBox As New TextBox
            Select Case i
                Case 1
                    oTextBox = TboxPrincipal
                Case 2
                    oTextBox = TboxRate
                Case 3
                    oTextBox = TboxPayment
                Case 4
                    oTextBox = TboxTerm
                Case 5
                    oTextBox = TboxIncome
                Case 6
                    oTextBox = TboxExpense
                Case 7
                    oTextBox = TBoxTermBalloon
                Case 8
                    oTextBox = TboxEIRC
                Case 9
                    oTextBox = TBoxOverride
                Case 10
                    oTextBox = TBoxRepriceAt
                Case 11
                    oTextBox = TBoxRepriceBy
                Case 12
                    oTextBox = TBoxConstantPrincipal
            End Select

            If Trim(oTextBox.Text) = "" Then
                oTextBox.Text = ""
            End If
            Select Case oTextBox.Text
                Case ""
                Case Else
                    Try
                        If CDbl(Trim(oTextBox.Text)) = 0 Then
                            oTextBox.Text = ""
                        End If
                    Catch
                    End Try
            End Select
        Next
        ' The frequency code picks the radio button: "26" gives RB1, "4" RB3, "2" RB4 and "1" RB5.
        ' Anything else, including "12" and blank, selects RB2.
        Select Case moddata.samRecord(20)
            Case "26"
                RB1.Checked = True
            Case "4"
                RB3.Checked = True
            Case "2"
                RB4.Checked = True
            Case "1"
                RB5.Checked = True
            Case Else
                RB2.Checked = True
        End Select

    End Sub
    ''' <summary>
    ''' Besides copying the boxes, this writes fixed values to slots 14, 21 and 29. Slot 20 starts
    ''' at "12" and is replaced by the checked radio's code, so with no radio checked it stays "12".
    ''' A blank constant-principal entry is stored as "0.00". Slot 30 is forced to "999" unless the
    ''' form was called by import.
    ''' </summary>
    Private Sub psubSetSamRecord()
        moddata.samRecord(14) = "1"
        moddata.samRecord(19) = TboxPrincipal.Text
        moddata.samRecord(1) = TboxRate.Text
        moddata.samRecord(2) = TboxPayment.Text
        moddata.samRecord(7) = TboxTerm.Text
        moddata.samRecord(17) = TBoxTermBalloon.Text
        moddata.samRecord(4) = TboxIncome.Text
        moddata.samRecord(5) = TboxExpense.Text
        moddata.samRecord(16) = TboxEIRC.Text
        moddata.samRecord(15) = TBoxOverride.Text
        moddata.samRecord(20) = "12"
        moddata.samRecord(21) = "360"
        moddata.samRecord(29) = "0.00"
        moddata.samRecord(52) = Trim(TBoxConstantPrincipal.Text)
        If moddata.samRecord(52) = "" Then
            moddata.samRecord(52) = "0.00"
        End If


        If Not bIWasCalledByImport Then
            moddata.samRecord(30) = "999"
        End If

        moddata.samRecord(31) = TBoxRepriceAt.Text
        moddata.samRecord(32) = TBoxRepriceBy.Text
        If RB1.Checked Then
            moddata.samRecord(20) = "26"
        End If
        If RB2.Checked Then
            moddata.samRecord(20) = "12"
        End If
        If RB3.Checked Then
            moddata.samRecord(20) = "4"
        End If
        If RB4.Checked Then
            moddata.samRecord(20) = "2"
        End If
        If RB5.Checked Then
            moddata.samRecord(20) = "1"
        End If
        '30=  30/360
        dpaymentsperyear = moddata.samRecord(20)
        ddaysinyear = moddata.samRecord(21)
    End Sub

End Class
