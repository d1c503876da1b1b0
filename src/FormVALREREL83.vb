' Drives a loan-schedule input form: it builds its own main menu, fills entry text boxes from a
' saved preset (or defaults), and copies the boxes back into the shared samRecord string array
' whose fixed indexes hold each input. psubInitialize runs the setup in order: list-view headers,
' the alBoxes navigation list with its Enter and KeyDown handlers, then psubRefreshInput, which
' loads samRecord and calls psubSetBoxes to display it. psubRefreshInput dereferences
' mMenuRefresh, which only psubMyMainMenu creates here, so the menu must be built first.
' psubSetSamRecord is the inverse of psubSetBoxes and also derives the payments-per-year and
' days-in-year numbers.
Partial Public Class FormVALREREL83
    Inherits MasterForm

    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents TboxPrincipal As System.Windows.Forms.TextBox
    Friend WithEvents TboxRate As System.Windows.Forms.TextBox
    Friend WithEvents TboxPayment As System.Windows.Forms.TextBox
    Friend WithEvents TboxTerm As System.Windows.Forms.TextBox
    Friend WithEvents TboxIncome As System.Windows.Forms.TextBox
    Friend WithEvents TboxExpense As System.Windows.Forms.TextBox
    Friend WithEvents TboxEIRC As System.Windows.Forms.TextBox
    Friend WithEvents RB1 As System.Windows.Forms.RadioButton
    Friend WithEvents RB2 As System.Windows.Forms.RadioButton
    Friend WithEvents RB3 As System.Windows.Forms.RadioButton
    Friend WithEvents RB5 As System.Windows.Forms.RadioButton
    Friend WithEvents RB4 As System.Windows.Forms.RadioButton
    Friend WithEvents LabelF5 As System.Windows.Forms.Label
    Friend WithEvents TBoxOverride As System.Windows.Forms.TextBox
    Friend WithEvents RB6 As System.Windows.Forms.RadioButton
    Friend WithEvents DP1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DP2 As System.Windows.Forms.DateTimePicker

    Dim bShowAnnualTotals As Boolean
    ''' <summary>
    ''' Index 0 holds a placeholder TextBox that is never on the form, so the real boxes sit at
    ''' indexes 1 and up and navigation keeps to that range.
    ''' </summary>
    Dim alBoxes As ArrayList
    ''' <summary>
    ''' The box last entered; psubGetNextBox and psubGetPriorBox look up its position in alBoxes to
    ''' pick the neighbour.
    ''' </summary>
    Dim iCurrentBox As TextBox
    ''' <summary>
    ''' Defaults to 12 and is overwritten from the second entry of sQuarterFile when that entry
    ''' parses as an integer.
    ''' </summary>
    Dim iEndingFiscalMonth As Integer
    Dim bShowQuarterlyTotals As Boolean
    ''' <summary>
    ''' Built once, when the form instance is constructed, so the module values it concatenates must
    ''' already be set by then.
    ''' </summary>
    Dim sQuarterFile As String = smVALRERELFilePath & "VALREREL-" & smUSCchoice & "More-" & imCompanyNumber & "Presets.txt" ' as FormVALREREL71 names it
    Dim bIWasCalledByReports As Boolean

    Dim alMoveCursorArray As ArrayList
    Dim bIAmLoaded As Boolean
    Private mMenuRefresh As MenuItem
    Private mmenuF6 As New MenuItem("Assigned")
    ''' <summary>
    ''' Both values are derived in psubSetSamRecord from samRecord(20) and samRecord(21) by CDbl.
    ''' </summary>
    Dim dpaymentsperyear As Double
    Dim ddaysinyear As Double

    ''' <summary>
    ''' Builds the menu on a separate MainMenu and then clears and merges it into MainMenu1, so
    ''' running it again replaces the menu rather than adding duplicates.
    ''' </summary>
    Private Sub psubMyMainMenu()
        Dim mainMM1 As MainMenu
        Dim Submenu As MenuItem
        Dim mitem As MenuItem
        Dim mBar As Menu.MenuItemCollection

        mainMM1 = New MainMenu
        mBar = mainMM1.MenuItems
        ' The first top-level item copies the caption of ModForm's first menu, keeping the file
        ' menu's title consistent across forms.
        mBar.Add(ModForm.MainMenu1.MenuItems(0).Text) 'makes the main menu item.

        Submenu = mainMM1.MenuItems(mainMM1.MenuItems.Count - 1) 'do last added
        mBar = Submenu.MenuItems
        mBar.Add("P&rint Preferences", New EventHandler(AddressOf btnPrintPrefs_Click))
        mBar.Add("-")

        ' The print, copy, graph, save and refresh items all start disabled; psubRefreshInput
        ' enables refresh only after a preset unpacks successfully.
        mMenuF2 = New MenuItem("&Print schedule", New EventHandler(AddressOf btnf2_Click))
        mMenuF2.Enabled = False
        mBar.Add(mMenuF2)

        mMenuF3 = New MenuItem("&Copy schedule", New EventHandler(AddressOf btnf3_Click))
        mMenuF3.Enabled = False
        mBar.Add(mMenuF3)

        mmenuF6 = New MenuItem("&Graph schedule", New EventHandler(AddressOf btnf6_Click))
        mmenuF6.Enabled = False
        mBar.Add(mmenuF6)
        mBar.Add("-")

        mMenuF5 = New MenuItem("&Save Input data", New EventHandler(AddressOf btnf5_Click))
        mMenuF5.Enabled = False
        mBar.Add(mMenuF5)
        mBar.Add("-")

        mMenuRefresh = New MenuItem("Refresh &Input data", New EventHandler(AddressOf InputRefresh_Click))
        mMenuRefresh.Enabled = False
        mBar.Add(mMenuRefresh)
        mBar.Add("-")

        mBar.Add("E&xit", New EventHandler(AddressOf btnEscape_Click))
        If bmMarketing = True Then
            mBar.Add("-")
            mBar.Add("Marketing ....")
            mBar.Add("&Marketing Screen", New EventHandler(AddressOf psubShowMarketing_click))
        End If
        mBar = Nothing

        mBar = mainMM1.MenuItems
        mBar.Add(WBarEdit)
        mBar.Add("&View")

        Submenu = mainMM1.MenuItems(mainMM1.MenuItems.Count - 1) 'do last added
        mBar = Submenu.MenuItems

        mBar.Add("&Font: Set display style and size", New EventHandler(AddressOf qsubmenuLVFontFamily_Click))

        mitem = New MenuItem("Font: &Size only")
        pfunModColorGetViewMenuFonts(mitem)
        ' Drops the first entry of the font submenu that pfunModColorGetViewMenuFonts fills,
        ' leaving only the size choices under this item.
        mitem.MenuItems.RemoveAt(0)
        mBar.Add(mitem)

        mBar = mainMM1.MenuItems
        mBar.Add("&Help")

        Submenu = mainMM1.MenuItems(mainMM1.MenuItems.Count - 1) 'do last added
        mBar = Submenu.MenuItems
        mBar.Add(WBarHelpFiles)

        mBar.Add("-")
        mBar.Add("&Enlarge Help display", New EventHandler(AddressOf btnf1_Click))

        mBar.Add("-")
        mBar.Add(WBarAbout)

        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(CType(mainMM1, Menu))

    End Sub

    ''' <summary>
    ''' Opens the print-preferences dialog only when qsubLock("P") leaves imError at 0; the Finally
    ''' block always disposes the dialog and releases the lock, swallowing any error from the
    ''' unlock.
    ''' </summary>
    Private Sub psubPrintPrefs()
        Cursor = Cursors.WaitCursor
        qsubLock("P")

        If imError = 0 Then
            Dim nextmodule As Form = New FormPrintPrefs()
            Try
                nextmodule.ShowDialog(Me)
            Catch ex As Exception
                Dim mstring As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                Dim Caption As String = "An error occurred trying to open (or while operating within) module: " & nextmodule.Name & smFeed
                Call qsubInternalError(Caption, mstring)
            Finally
                nextmodule.Dispose()
                Try
                    Refresh()
                    qsubUnLock("P")
                Catch
                End Try
            End Try
        End If

        ' Runs even when the lock failed and no dialog was shown.
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub


    Private Sub psubInitialize()

        Select Case smUSCchoice
            Case "5"
        End Select
        ' Choice "4" hides RB6, so that choice offers no 365-day option on screen.
        If smUSCchoice = "4" Then
            RB6.Visible = False
        End If

        psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())
        psubSetLV1ColumnNames()
        psubSetDesiredBlank()

        TBoxDesired.Text = ""
        TBoxDesired.Visible = False

        Dim c As Integer

        ' Walks only the form's direct child controls, and the exact type test skips TextBox
        ' subclasses, so boxes inside containers get no KeyPress handler from this loop.
        For c = 0 To Me.Controls.Count - 1
            Dim ctl As Object
            ctl = Me.Controls(c)
            If ctl.GetType Is GetType(TextBox) Then
                Try
                    AddHandler CType(ctl, System.Windows.Forms.TextBox).KeyPress, AddressOf qsubWin7TextBoxKeyPress
                Catch

                End Try
            End If
        Next c

        ' The order of this list is the Enter/Down/Up navigation order between the input boxes.
        alBoxes = New ArrayList
        Dim xbox As New TextBox
        With alBoxes
            .Add(xbox)
            .Add(TboxPrincipal)
            .Add(TboxRate)
            .Add(TboxPayment)
            .Add(TboxTerm)
            .Add(TboxIncome)
            .Add(TBoxCallDate)
        End With
        ' Starts at 1 so the placeholder at index 0 never receives handlers.
        For c = 1 To alBoxes.Count - 1
            AddHandler CType(alBoxes(c), TextBox).Enter, AddressOf TB1_Enter
            AddHandler CType(alBoxes(c), TextBox).Enter, AddressOf TB1_Leave
            AddHandler CType(alBoxes(c), TextBox).KeyDown, AddressOf MyBoxes_KeyDown
        Next c

        psubRefreshInput()
    End Sub
    ''' <summary>
    ''' If sender is not in alBoxes, IndexOf returns -1 and alBoxes(-1) throws; the Catch then moves
    ''' focus to RTB1. Otherwise imCurrent is set to the list index and the box's whole text is
    ''' selected so typing replaces it.
    ''' </summary>
    Private Sub TB1_Enter(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            Dim thisbox As Integer = alBoxes.IndexOf(sender)
            iCurrentBox = CType(alBoxes(thisbox), TextBox)
            imCurrent = thisbox
            iCurrentBox.SelectionStart = 0
            iCurrentBox.SelectionLength = Len(iCurrentBox.Text)
        Catch
            RTB1.Focus()
            Exit Sub
        Finally
        End Try
    End Sub
    Private Sub TB1_Leave(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub MyBoxes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        ' CStr of a Keys value yields its numeric code as text: "13" is Enter, "40" Down Arrow and
        ' "38" Up Arrow.
        smKeyDown = CStr(e.KeyCode)

        Select Case smKeyDown
            Case "13", "40"
                psubGetNextBox()
            Case "38"
                psubGetPriorBox()

        End Select
    End Sub

    ''' <summary>
    ''' Wraps forward through indexes 1 to Count-1. With seven entries (0 to 6), index 3 moves to 4
    ''' and index 6 wraps to 1; an unknown current box (-1) becomes 0 and is clamped to 1.
    ''' </summary>
    Private Sub psubGetNextBox()
        Dim thisbox As Integer = alBoxes.IndexOf(iCurrentBox)
        Try
            If thisbox < alBoxes.Count - 1 Then
                thisbox += 1
                If thisbox < 1 Then
                    thisbox = 1
                End If
            Else
                thisbox = 1
            End If
        Catch
            RTB1.Focus()
        End Try
        Try
            iCurrentBox = CType(alBoxes(thisbox), TextBox)
            iCurrentBox.Focus()
        Catch
            RTB1.Focus()
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Moves back without wrapping: index 1 stays at 1, and an unknown box (-1) stays at -1, so the
    ''' lookup throws and focus falls back to RTB1.
    ''' </summary>
    Private Sub psubGetPriorBox()
        Dim thisbox As Integer = alBoxes.IndexOf(iCurrentBox)
        Try
            If thisbox > 1 Then
                thisbox -= 1
            End If
        Catch
            RTB1.Focus()
        End Try
        Try
            iCurrentBox = CType(alBoxes(thisbox), TextBox)
            iCurrentBox.Focus()
        Catch
            RTB1.Focus()
            Exit Sub
        End Try

    End Sub

    Private Sub psubRefreshInput()
        Dim sdummy As String
        Dim adummy As ArrayList
        Dim ddummy As Double

        mMenuRefresh.Enabled = False
        ' Cross-application mode skips presets and defaults and uses samRecord as already filled,
        ' going straight to the display options.
        If bmUSCcrossapp = True Then GoTo CrossApp


        ddummy = 49200
        sdummy = "49,200.00"
        ' Outside the expected culture the default principal is re-rendered with the current
        ' culture's number format instead of the fixed text.
        If modCultureIsOurCulture = False Then
            sdummy = ddummy.ToString
            TboxPrincipal.Text = sdummy
        End If

        ' When a preset exists, its first "Input Data" entry is unpacked into samRecord; refresh
        ' is enabled only if the read and unpack did not throw.
        If System.IO.File.Exists(smVALRERELPresets) Then
            Try
                Call modUnpack(CStr(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0)))
                mMenuRefresh.Enabled = True
                ' A zero convertible rate is shown as blank rather than as "0.00000".
                If samRecord(38) = "0.00000" Then samRecord(38) = ""
            Catch
            End Try

            If bShortFile Then samRecord(2) = sdummy
            samRecord(48) = ""
            samRecord(49) = "0.00"
            samRecord(50) = ""
            ' Fields 51 and 52 both start as copies of field 22, the income date.
            samRecord(51) = samRecord(22)
            samRecord(52) = samRecord(22)
        Else
            ' No preset: defaults are written to the boxes and then pushed into samRecord by
            ' psubSetSamRecord, so both stay in step.
            If bShortFile Then TboxPrincipal.Text = sdummy
            Dim sIncomeDate As String
            Select Case smUSCchoice
                Case "171", "271"
                    TboxPayment.Text = "500.00"
            End Select
            TboxEIRC.Text = ""
            TBoxOverride.Text = ""

            RB2.Checked = True 'monthly
            TboxTerm.Text = ShowAnyDate(smDate)
            ' Replaces characters 3 and 4 of smDate with "15", which assumes a two-digit month, a
            ' separator, then the day, e.g. "MM/DD/YYYY" becomes "MM/15/YYYY".
            sIncomeDate = smDate.Substring(0, 3) & "15" & smDate.Substring(5)
            TboxIncome.Text = ChangeDateToString(modAddTime(modGetDate(sIncomeDate, True), 60, 1), False)
            Call psubSetSamRecord()
        End If
CrossApp:

        CB1.Checked = True
        CB2.Checked = False
        bShowQuarterlyTotals = False
        bShowAnnualTotals = True
        adummy = New ArrayList
        iEndingFiscalMonth = 12

        ' "F" turns on quarterly totals with CB1 unchecked, "A" checks both boxes with both totals
        ' on, and any other value keeps annual-only; a missing or unreadable file leaves these
        ' defaults because the outer Catch swallows the error.
        Try
            adummy = modDataFunReadAnyFile(sQuarterFile, "Input Data")
            If adummy.Count > 0 Then
                Select Case CStr(adummy(0))
                    Case "F"
                        CB1.Checked = False
                        bShowQuarterlyTotals = True
                        CB2.Checked = False
                        bShowAnnualTotals = True
                    Case "A"
                        CB1.Checked = True
                        bShowQuarterlyTotals = True
                        CB2.Checked = True
                        bShowAnnualTotals = True
                End Select
            End If
            If adummy.Count > 1 Then
                Try
                    ' A non-numeric second entry falls back to 12.
                    iEndingFiscalMonth = CInt(adummy(1))
                Catch
                    iEndingFiscalMonth = 12
                End Try
            End If
        Catch
        End Try

        CBFiscalMonth.Text = CStr(iEndingFiscalMonth)

        Call psubSetBoxes()
        ' Save is disabled because the boxes now match what was just loaded.
        mMenuF5.Enabled = False
        LabelF5.Visible = False

        Call psubsetRB1text()
        Call psubsetRB3text()

    End Sub

    ''' <summary>
    ''' Has two mappings. In cross-application mode the rate comes from field 40, the payment from
    ''' 27, and dates pass through ShowAnyDate, with a new call price of "100.00" or "0.00" shown
    ''' blank. Otherwise fields are copied as stored. The Try blocks leave a box blank when its
    ''' field is missing or cannot be formatted.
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
                If samRecord(44) = "0.00" Then
                    TboxNewCallPrice.Text = ""
                End If
            Catch
            End Try

        End If
        TboxExpense.Text = ""
        TboxEIRC.Text = samRecord(16)
        ' Unknown day counts fall back to the 360-day button.
        Select Case samRecord(21) 'days in year option
            Case "360"
                RB1.Checked = True
            Case "365"
                RB6.Checked = True
            Case "366"
                RB7.Checked = True
            Case "361"
                RB361.Checked = True
            Case Else
                RB1.Checked = True
        End Select

        Select Case samRecord(20) 'payments per year
            ' "26" selects no button and leaves the current choice; "12" and any other unlisted
            ' value select monthly.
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
        ' Each picker parses its box with CDate and falls back to today when the text is not a
        ' valid date.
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

        psubsetRB1text()
        psubsetRB3text()

    End Sub

    ''' <summary>
    ''' Writes the boxes back into the same indexes psubSetBoxes reads in non-cross-application
    ''' mode, also fixing field 14 at "1" and field 5 at "0.00".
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
        samRecord(37) = Trim(TBoxConvertibleDate.Text)
        samRecord(38) = Trim(TBoxConvertibleRate.Text)
        samRecord(43) = Trim(TboxNewCallDate.Text)
        samRecord(44) = Trim(TboxNewCallPrice.Text)

        ' RB1 gives 360, RB6 gives 365 and any other state gives 366; a checked RB361 then
        ' overrides the result with 361.
        If RB1.Checked Then
            samRecord(21) = "360"
        ElseIf RB6.Checked Then
            samRecord(21) = "365"
        Else
            samRecord(21) = "366"
        End If

        If RB361.Checked Then
            samRecord(21) = "361"
        End If


        If RB2.Checked = False Then RB2.Checked = True
        If RB2.Checked Then
            samRecord(20) = "12"
        End If
        If RB3.Checked Then
            samRecord(20) = "4"
        End If
        If RB4.Checked Then
            samRecord(20) = "2"
        End If
        If RB5.Checked Then
            samRecord(20) = "1"
        End If

        ' The stored strings convert directly, so "12" becomes 12.0 payments per year and "360"
        ' becomes 360.0 days.
        dpaymentsperyear = CDbl(samRecord(20))
        ddaysinyear = CDbl(samRecord(21))

    End Sub


    ''' <summary>
    ''' Clears the list view and relabels its first eight columns, so ListView1 must already have at
    ''' least eight columns.
    ''' </summary>
    Private Sub psubSetLV1ColumnNames()


        samRecord(14) = "1"
        bFASBZERORATEOKAY = False
        Call ModInvokeListViewItemsClear(ListView1)

        With ListView1
            .Columns(0).Text = "Activity"
            .Columns(1).Text = "Proceeds"
            .Columns(2).Text = "Payment"
            .Columns(3).Text = "Interest"
            .Columns(4).Text = "Principal"
            .Columns(5).Text = "Proceeds Balance"
            .Columns(6).Text = "Deferral Balance"
            .Columns(7).Text = "Face Value"
            ' When called from reports with a multiple-fees column configured, columns 1 and 5
            ' show the carry balance instead.
            If bIWasCalledByReports AndAlso imVALREREL10ImportMultipleFeesColumnNumber > 0 Then
                .Columns(1).Text = "Carry Balance"
                .Columns(5).Text = "Carry Balance"
            End If
        End With

        Dim lvi As New ListViewItem("Activity")
        ' Column widths are loaded, using report number 1, only while the form is not yet marked
        ' as loaded.
        If bIAmLoaded = False Then
            imRVWidthReportNumber = 1
            modLVsubgetReportWidths(ListView1)
        End If

    End Sub

End Class
