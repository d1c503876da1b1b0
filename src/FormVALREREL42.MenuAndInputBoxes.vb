' Runs the input side of a bond or loan schedule form: it builds the form's menu bar, wires a
' fixed list of input text boxes for keyboard navigation, and moves values between the shared
' samRecord string array and the on-screen controls. psubInitialize sets up the rich text box and
' list view headings, registers handlers, builds alBoxes, then calls psubRefreshInput.
' psubRefreshInput fills samRecord from the presets file or from defaults, reads the quarter
' settings file, and ends with psubSetBoxes, which copies samRecord into the boxes, radio buttons
' and date pickers; psubSetSamRecord copies the other way. psubMyMainMenu must run before
' psubRefreshInput, because psubRefreshInput sets Enabled on mMenuRefresh and mMenuF5, which only
' the menu builder creates.
Partial Public Class FormVALREREL42
    Inherits MasterForm

    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView

    ''' <summary>
    ''' Navigation list; slot 0 holds a TextBox that is not on the form, so arrow and Enter movement
    ''' works only over slots 1 and up.
    ''' </summary>
    Dim alBoxes As ArrayList
    ''' <summary>
    ''' Box that last received focus; psubGetNextBox and psubGetPriorBox use its position in alBoxes
    ''' as their starting point.
    ''' </summary>
    Dim iCurrentBox As TextBox
    ''' <summary>
    ''' Fiscal year end month, 12 unless the second entry of the quarter settings file parses as an
    ''' integer.
    ''' </summary>
    Dim iEndingFiscalMonth As Integer
    Dim bShowQuarterlyTotals As Boolean
    Dim sQuarterFile As String
    Dim bIWasCalledByReports As Boolean
    Dim bIamAfile As Boolean
    Dim mMenuF5 As MenuItem
    ''' <summary>
    ''' Passed to ModForm.qsubMoveCursor after the print preferences dialog closes.
    ''' </summary>
    Dim alMoveCursorArray As ArrayList
    Dim bIAmLoaded As Boolean
    ''' <summary>
    ''' Set from samRecord(20) and samRecord(21) at the end of psubSetSamRecord, e.g. monthly gives
    ''' 12 and the 365 button gives 365.
    ''' </summary>
    Dim dpaymentsperyear As Double
    Dim ddaysinyear As Double
    ''' <summary>
    ''' Compared with dexpense only to choose the column 6 heading in psubSetLV1ColumnNames.
    ''' </summary>
    Dim dincome As Double
    Dim dexpense As Double
#Region " MenuBar Section "
    Dim mMenuF2 As MenuItem
    Dim mMenuF3 As MenuItem
    Dim mMenuRefresh As MenuItem
    Dim mmenuF6 As MenuItem
    ''' <summary>
    ''' Builds a complete menu bar in a local MainMenu, then swaps it in for the form's own menu, so
    ''' the form's previous items never remain alongside it.
    ''' </summary>
    Private Sub psubMyMainMenu()  'make main menubar for THIS form
        Dim MainMenu1 As New MainMenu()

        ' Copies only the heading text of the main form's first menu, not its items; this form's
        ' own items are added below.
        MainMenu1.MenuItems.Add(ModForm.MainMenu1.MenuItems(0).Text) 'copy "File" menu heading from the main form

        'make my "Presets" menu items and add to "File" menu:
        With MainMenu1.MenuItems(MainMenu1.MenuItems.Count - 1) 'the "File" menu entry
            With .MenuItems
                .Add("P&rint Preferences", AddressOf btnPrintPrefs_Click)
                .Add("-")

                ' The print, copy and graph items start disabled, so they cannot run against a
                ' schedule before one has been produced.
                mMenuF2 = New System.Windows.Forms.MenuItem("&Print schedule", AddressOf btnf2_Click)
                mMenuF2.Enabled = False
                .Add(mMenuF2)

                mMenuF3 = New System.Windows.Forms.MenuItem("&Copy schedule", AddressOf btnf3_Click)
                mMenuF3.Enabled = False
                .Add(mMenuF3)

                mmenuF6 = New System.Windows.Forms.MenuItem("&Graph schedule", AddressOf btnf6_Click)
                mmenuF6.Enabled = False
                .Add(mmenuF6)

                .Add("-")
                ' Save stays disabled here, and psubRefreshInput disables it again after every
                ' reload of the inputs.
                mMenuF5 = New System.Windows.Forms.MenuItem("&Save Input data", AddressOf btnf5_Click)
                mMenuF5.Enabled = False
                .Add(mMenuF5)

                .Add("-")
                ' psubRefreshInput enables this only after the presets file has been read and
                ' unpacked without an exception.
                mMenuRefresh = New System.Windows.Forms.MenuItem("Refresh &Input data", AddressOf InputRefresh_Click)
                mMenuRefresh.Enabled = False
                .Add(mMenuRefresh)

                .Add("-")
                .Add("E&xit", AddressOf btnEscape_Click)
                If bmMarketing Then
                    .Add("-")
                    ' Added without a handler, so clicking it does nothing; it only labels the
                    ' marketing entry below it.
                    .Add("Marketing ....")
                    .Add("&Marketing Screen", AddressOf psubShowMarketing_click)
                End If
            End With
        End With

        'put wbar on main menu (menu items entry ready, to accept popups):
        MainMenu1.MenuItems.Add(WBarEdit)
        'make (empty) "View" menu heading:
        MainMenu1.MenuItems.Add("&View")
        'make my "View" menu items and add to "View" menu:
        With MainMenu1.MenuItems(MainMenu1.MenuItems.Count - 1) 'the "View" menu entry
            With .MenuItems
                .Add("&Font: Set display style and size", AddressOf qsubmenuLVFontFamily_Click)
                Dim m As New MenuItem("Font: &Size only")
                ' The helper fills m with its font submenus; removing item 0 drops the style
                ' choice, which the first View item already covers.
                pfunModColorGetViewMenuFonts(m)
                'remove the Style entry (first item) from this menu and display it's submenu items directly:
                m.MenuItems.RemoveAt(0)
                .Add(m)
            End With
        End With

        'make (empty) "Help" menu heading:
        MainMenu1.MenuItems.Add("&Help")
        'make my "Help" menu items and add to "Help" menu:
        With MainMenu1.MenuItems(MainMenu1.MenuItems.Count - 1) 'the "Help" menu entry
            With .MenuItems
                .Add(WBarHelpFiles)
                .Add("-")
                .Add("&Enlarge Help display", AddressOf btnf1_Click)
                .Add("-")
                .Add(WBarAbout)
            End With
        End With

        'Now merge this new menubar with the form's menubar
        Me.MainMenu1.MenuItems.Clear()
        Me.MainMenu1.MergeMenu(MainMenu1)
    End Sub
#End Region
    ''' <summary>
    ''' Opens the print preferences dialog modally, but only after qsubLock("P") leaves imError at
    ''' 0; the cursor move and cursor reset at the end run either way.
    ''' </summary>
    Private Sub psubPrintPrefs()
        Cursor = Cursors.WaitCursor
        qsubLock("P")
        If imError = 0 Then
            Dim fnewform As Form = New FormPrintPrefs
            Try
                fnewform.ShowDialog(Me)
            Catch exc As Exception
                ' Any exception from the dialog is reported instead of propagating, and the
                ' Finally block still disposes the dialog.
                qsubInternalError("An error occurred trying to open (or while operating within) module: " & fnewform.Name & smFeed, _
                                   Err.Description & smFeed & smFeed & exc.ToString & smFeed)
            Finally
                fnewform.Dispose()
                ' The refresh and unlock are wrapped on their own so that a failure there cannot
                ' escape from the Finally block.
                Try
                    Me.Refresh()
                    qsubUnLock("P")
                Catch
                End Try
            End Try
        End If
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default

    End Sub
    Private Sub psubInitialize()

        If smUSCchoice = "5" Then
        ElseIf smUSCchoice = "4" Then
            RB6.Visible = False
        End If

        ' Creates the rich text box first, then sets the list view headings, before any input
        ' values are loaded.
        psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text) 'accepts rtb name
        psubSetLV1ColumnNames()
        psubSetDesiredBlank()

        TBoxDesired.Text = ""
        TBoxDesired.Visible = False

        ' set some properties on the form itself:
        Dim index As Integer
        For index = 0 To Controls.Count - 1
            Dim c As Control = Controls(index)
            ' The check is an exact type match, so only plain TextBox controls that sit directly
            ' on the form get the key press handler; subclasses and boxes inside containers do
            ' not.
            If c.GetType() Is GetType(TextBox) Then
                Try
                    AddHandler CType(c, TextBox).KeyPress, AddressOf qsubWin7TextBoxKeyPress
                Catch
                    'do nothing, means its a cstring in vb6 terms (lbl.caption) or maybe a vb6container.
                End Try
            End If
        Next

        Dim txt1 As TextBox

        ' do some specific stuff on these text boxes:
        alBoxes = New ArrayList
        ' Placeholder for slot 0 of alBoxes, a box that can later become visible.
        txt1 = New TextBox
        With alBoxes                        'note that optional desired box is first item, if it should become visible.
            .Add(txt1)
            .Add(TboxPrincipal)
            .Add(TboxRate)
            .Add(TboxPayment)
            .Add(TboxTerm)
            .Add(TboxIncome)
            .Add(TBoxConvertibleDate)
            .Add(TBoxConvertibleRate)
            .Add(TBoxCallDate)
        End With

        ' Starting at 1 leaves the placeholder in slot 0 without handlers.
        For index = 1 To alBoxes.Count - 1
            With CType(alBoxes(index), TextBox)
                AddHandler .Enter, AddressOf TB1_Enter
                AddHandler .Enter, AddressOf TB1_Leave
                AddHandler .KeyDown, AddressOf MyBoxes_KeyDown
            End With
        Next

        ' Runs last because it overwrites the boxes that were just wired, and their Enter handlers
        ' must already be attached.
        psubRefreshInput() 'get the user's last used values from the .ins file

    End Sub

    ''' <summary>
    ''' Records the focused box both here and in the shared imCurrent index, then selects its whole
    ''' text so typing replaces it.
    ''' </summary>
    Private Sub TB1_Enter(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' A sender that is not in alBoxes gives -1, and alBoxes(-1) throws, so focus moves to
            ' the rich text box instead.
            Dim i As Integer = alBoxes.IndexOf(sender)
            iCurrentBox = alBoxes(i)
            imCurrent = i
            iCurrentBox.SelectionStart = 0
            iCurrentBox.SelectionLength = Len(iCurrentBox.Text)
        Catch
            RTB1.Focus() 'get out of box if it ever loops back again around here array
        End Try
    End Sub
    Private Sub TB1_Leave(ByVal sender As Object, ByVal e As EventArgs)
        'no code needed now
    End Sub
    Private Sub MyBoxes_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' KeyCode is stored as its numeric string, e.g. Keys.Enter becomes "13", and the Select
        ' Case matches those numbers.
        smKeyDown = CStr(e.KeyCode)
        Select Case smKeyDown
            Case "13", "40" '13=enter key and 40=down arrow
                psubGetNextBox()
            Case "38" '38=up arrow
                psubGetPriorBox()
        End Select
    End Sub
    ''' <summary>
    ''' Moves forward through slots 1 to Count-1 and wraps at the end; e.g. from slot 8, the last
    ''' one, it goes to slot 1.
    ''' </summary>
    Private Sub psubGetNextBox()
        Dim index As Integer = alBoxes.IndexOf(iCurrentBox)
        Try
            If index < alBoxes.Count - 1 Then
                index += 1
                ' If iCurrentBox is not in the list, IndexOf gives -1, the increment makes 0, and
                ' this raises it to 1.
                If index < 1 Then index = 1 'don't let cursor land on Desired box, unless it's becoming visible
            Else
                index = 1 'don't let cursor land on Desired box, unless it's becoming visible
            End If
        Catch
            RTB1.Focus() 'get out of box if it ever loops back again around here array
        End Try
        Try
            iCurrentBox = alBoxes(index)
            iCurrentBox.Focus()
        Catch
            RTB1.Focus() 'get out of box if it ever loops back again around here array
        End Try
    End Sub
    ''' <summary>
    ''' Moves back but stops at slot 1; from slot 1 it stays there, and from -1 the lookup throws
    ''' and focus moves to the rich text box.
    ''' </summary>
    Private Sub psubGetPriorBox()
        'get prior box within visible range, or Desired box if visible:
        Dim index As Integer = alBoxes.IndexOf(iCurrentBox)
        Try
            If index > 1 Then index -= 1
        Catch
            RTB1.Focus()
        End Try
        Try
            iCurrentBox = alBoxes(index)
            iCurrentBox.Focus()
        Catch
            RTB1.Focus() 'get out of box if it ever loops back again around here array
        End Try
    End Sub

    Private Sub psubRefreshInput()
        mMenuRefresh.Enabled = False
        ' With cross-app data, samRecord is already filled by the caller, so neither the file nor
        ' the defaults are used and the boxes show samRecord as it is.
        If bmUSCcrossapp = False Then
            If IO.File.Exists(smVALRERELPresets) Then
                Try
                    ' Unpacks only the first entry of the file's "Input Data" section into
                    ' samRecord.
                    modUnpack(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0))
                    mMenuRefresh.Enabled = True
                    ' A stored zero convertible rate is blanked so that the convertible rate box
                    ' shows empty instead of "0.00000".
                    If samRecord(38) = "0.00000" Then
                        samRecord(38) = ""
                    End If
                Catch
                End Try
                ' In short-file mode the principal is forced to the fixed amount even when the
                ' presets file supplied a different one.
                If bShortFile = True Then
                    samRecord(2) = "149,200.00"
                End If
            Else
                If bShortFile = True Then
                    TboxPrincipal.Text = "149,200.00"
                End If
                TboxEIRC.Text = ""
                TBoxOverride.Text = ""
                RB2.Checked = True
                TboxTerm.Text = ShowAnyDate(smDate) 'default is today
                ' Replaces the two characters at positions 3 and 4 of smDate with "15", keeping
                ' the characters before and after them.
                Dim smMaturity As String = smDate.Substring(0, 3) & "15" & smDate.Substring(5) 'set maturity date 60 days out mid-month
                TboxIncome.Text = ChangeDateToString(modAddTime((modGetDate(smMaturity, True)), 60, 1), False)
                TBoxConvertibleDate.Text = ChangeDateToString(modAddTime((modGetDate(smMaturity, True)), 24, 1), False)
                ' Writes the defaults just placed in the boxes back into samRecord, so that
                ' psubSetBoxes below reads the same values.
                psubSetSamRecord()
            End If
        End If
        'note that changes there are made to samrecord do not get written until save...() is called:
        CB1.Checked = True          'default settings = show quarterly totals:
        bShowQuarterlyTotals = True
        Dim al As New System.Collections.ArrayList
        iEndingFiscalMonth = 12     'default Fiscal Year End:   Dec

        Try
            al = modDataFunReadAnyFile(sQuarterFile, "Input Data")
            If al.Count > 0 Then
                If CStr(al(0)) = "F" Then CB1.Checked = False : bShowQuarterlyTotals = False
            End If
            If al.Count > 1 Then
                Try
                    ' A non-numeric second entry falls back to 12; a missing or unreadable file
                    ' leaves both defaults unchanged.
                    iEndingFiscalMonth = CInt(al(1))
                Catch
                    iEndingFiscalMonth = 12
                End Try
            End If
        Catch
        End Try
        CBFiscalMonth.Text = CStr(iEndingFiscalMonth)
        ' Refills every box from samRecord, which overwrites any box text set earlier in this
        ' method.
        psubSetBoxes()
        mMenuF5.Enabled = False
        LabelF5.Visible = False
        psubsetRB1text()
        psubsetRB3text()
    End Sub

    ''' <summary>
    ''' Copies samRecord into the controls; the cross-app layout takes the rate from slot 40 and the
    ''' payment from slot 28, and formats dates through ShowAnyDate, while the other layout copies
    ''' slots 1, 17, 3, 22, 31 and 37 unchanged.
    ''' </summary>
    Private Sub psubSetBoxes()
        TboxPrincipal.Text = samRecord(2)
        TboxRate.Text = samRecord(1)

        If bmUSCcrossapp = True Then
            TboxRate.Text = samRecord(40)
            TboxTerm.Text = ShowAnyDate(samRecord(3))
            TboxIncome.Text = ShowAnyDate(samRecord(22))
            TBoxOverride.Text = ""
            TboxPayment.Text = Trim(samRecord(28))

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

            ' The convertible rate is shown only when a convertible date is present; a blank date
            ' blanks the rate.
            If Trim(samRecord(37)) = "" Then
                TBoxConvertibleRate.Text = ""
            Else
                TBoxConvertibleRate.Text = samRecord(38)
            End If
        Else
            TboxTerm.Text = samRecord(3)
            TboxIncome.Text = samRecord(22)
            TBoxOverride.Text = Trim(samRecord(15))
            TboxPayment.Text = samRecord(17)
            TBoxCallDate.Text = samRecord(31)
            TBoxConvertibleDate.Text = samRecord(37)
            TBoxConvertibleRate.Text = samRecord(38)
        End If

        TboxExpense.Text = ""
        TboxEIRC.Text = ""

        ' Slot 21 holds the day-count basis; any unrecognised value selects the 360-day button.
        Select Case samRecord(21)
            Case "360" : RB1.Checked = True
            Case "365" : RB6.Checked = True
            Case "366" : RB7.Checked = True
            Case Else : RB1.Checked = True
        End Select
        ' Slot 20 holds payments per year; "4", "2" and "1" pick their buttons, "26" changes no
        ' button, and anything else selects RB2, which psubSetSamRecord writes as "12".
        Select Case samRecord(20)
            Case "26"
            Case "4" : RB3.Checked = True
            Case "2" : RB4.Checked = True
            Case "1" : RB5.Checked = True
            Case Else : RB2.Checked = True
        End Select
        Try
            ' Box text that does not parse as a date sets the picker to today rather than failing.
            DP1.Value = CDate(TboxTerm.Text)
        Catch
            DP1.Value = Date.Today
        End Try
        Try
            DP2.Value = CDate(TboxIncome.Text)
        Catch
            DP2.Value = Date.Today
        End Try
        psubsetRB1text()
        psubsetRB3text()
    End Sub

    ''' <summary>
    ''' Reverse of psubSetBoxes: writes the trimmed box text into samRecord, fixes slot 5 at "0.00"
    ''' and slot 14 at "1", and encodes the radio buttons into slots 20 and 21.
    ''' </summary>
    Private Sub psubSetSamRecord()
        'ensure that entries (and tags in 14-49) are internally consistent:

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
        samRecord(37) = Trim(TBoxConvertibleDate.Text)
        samRecord(38) = Trim(TBoxConvertibleRate.Text)
        ' When neither RB1 nor RB6 is checked, the basis defaults to "366".
        If RB1.Checked Then
            samRecord(21) = "360"
        ElseIf RB6.Checked Then
            samRecord(21) = "365"
        Else
            samRecord(21) = "366"
        End If
        ' Forcing RB2 when no frequency button is checked guarantees that slot 20 is set before
        ' the conversion below.
        If RB2.Checked = False And RB3.Checked = False And RB4.Checked = False And RB5.Checked = False Then RB2.Checked = True
        If RB2.Checked Then samRecord(20) = "12"
        If RB3.Checked Then samRecord(20) = "4"
        If RB4.Checked Then samRecord(20) = "2"
        If RB5.Checked Then samRecord(20) = "1"
        ' Both slots are numeric strings at this point, e.g. "12" and "360" become 12.0 and 360.0.
        dpaymentsperyear = CType(samRecord(20), Double)
        ddaysinyear = CType(samRecord(21), Double)
    End Sub

    ''' <summary>
    ''' Clears the list view, then sets its column headings and adds the two or three header rows
    ''' that appear above the schedule lines.
    ''' </summary>
    Private Sub psubSetLV1ColumnNames()
        samRecord(14) = "1"
        bFASBZERORATEOKAY = False
        ModInvokeDelegates.ModInvokeListViewItemsClear(ListView1)

        Dim smPremiDisc, smAmortAccret As String
        With ListView1
            .Columns(0).Text = "Activity"
            .Columns(1).Text = "B=C+or-D"
            Try
                ' Compares slots 5 and 4 as numbers; e.g. slot 5 "0.00" against slot 4 "1,000.00"
                ' gives "B=C+D", and a slot that does not parse keeps the neutral heading.
                If CType(samRecord(5), Double) > CType(samRecord(4), Double) Then
                    .Columns(1).Text = "B=C-D"
                Else
                    .Columns(1).Text = "B=C+D"
                End If
            Catch
                .Columns(1).Text = "B=C+or-D"
            End Try
            ' Until the form is loaded, and when it is not working from a file, the heading shows
            ' the generic "Coupon" instead of the rate box text.
            If bIAmLoaded = False And bIamAfile = False Then
                .Columns(2).Text = "C=Par*Coupon"
            Else
                .Columns(2).Text = "C=Par*" & Trim(TboxRate.Text)
            End If
            If dincome > dexpense Then
                .Columns(3).Text = "D"
            Else
                .Columns(3).Text = "D"
            End If

            If bIAmLoaded = False And bIamAfile = False Then
                .Columns(4).Text = "E=Par"
            Else
                .Columns(4).Text = "E=Par"
            End If
            .Columns(5).Text = "F=PriorF-D"
            If dexpense > dincome Then
                .Columns(6).Text = "G=Par+F"
            Else
                .Columns(6).Text = "G=Par-F"
            End If
        End With

        Dim listviewitem1 As ListViewItem = New ListViewItem("Activity")
        With listviewitem1
            .SubItems.Add("Days---------------")
            .SubItems.Add("C")
            .SubItems.Add("D")
            .SubItems.Add("E")
            .SubItems.Add("F")
            .SubItems.Add("G")
        End With

        ' Report callers get an extra row carrying the record ID from slot 30.
        If bIWasCalledByReports = True Then
            listviewitem1 = New ListViewItem("ID " & samRecord(30))
            With listviewitem1
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
            End With
            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, listviewitem1)
        End If

        smPremiDisc = "Discount"
        smAmortAccret = "Accretion"
        Try
            ' Only a payment that parses as a positive number switches the labels to premium and
            ' amortization; zero, negative or unparsable text keeps discount and accretion.
            If CType(TboxPayment.Text, Double) > 0 Then smPremiDisc = "Premium" : smAmortAccret = "Amortization"
        Catch
            smPremiDisc = "Discount"
            smAmortAccret = "Accretion"
        End Try

        listviewitem1 = New ListViewItem("Accrual days,")
        With listviewitem1
            .SubItems.Add("Coupon Interest")
            .SubItems.Add("Interest at")
            .SubItems.Add(smPremiDisc)
            .SubItems.Add("Par")
            .SubItems.Add(smPremiDisc)
            .SubItems.Add("Book")
        End With
        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, listviewitem1)

        listviewitem1 = New ListViewItem("Month'Year")
        With listviewitem1
            Try
                ' The same slot 5 versus slot 4 test as the column 1 heading, so the second row's
                ' text agrees with that heading.
                If CType(samRecord(5), Double) > CType(samRecord(4), Double) Then
                    .SubItems.Add("minus Premium")
                Else
                    .SubItems.Add("plus Discount")
                End If
            Catch
                .SubItems.Add("")
            End Try
            .SubItems.Add("Coupon Rate")
            .SubItems.Add(smAmortAccret)
            .SubItems.Add(" ")
            .SubItems.Add("Balance")
            .SubItems.Add("Value")
        End With
        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, listviewitem1)
        ' Column widths are measured only while the form is still loading, using report width
        ' number 1.
        If bIAmLoaded = False Then
            imRVWidthReportNumber = 1
            ModListView.modLVsubgetReportWidths(ListView1)
        End If
    End Sub

End Class
