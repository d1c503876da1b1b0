' Edits a set of inputs such as principal, rate, payment and several dates, which round-trip
' through the shared samRecord array, and builds the header rows of the schedule list view.
' psubInitialize sets up the rich text box and list view captions, wires key handlers, fills
' alBoxes in navigation order, then calls psubRefreshInput. psubRefreshInput loads samRecord from
' the presets file or from defaults and pushes it to the controls through psubSetBoxes.
' psubSetSamRecord copies the controls back into samRecord and derives payments per year and days
' in year. psubMyMainMenu must run before psubRefreshInput, because that method sets mMenuRefresh
' and mMenuF5.
Imports System.IO

Partial Public Class FormVALREREL54
    Inherits RENLAVO.MasterForm

    ''' <summary>
    ''' Appears in the column F caption, formatted to five decimals, once the form is loaded or
    ''' working from a file.
    ''' </summary>
    Private dConstantRate As Double
    ''' <summary>
    ''' Keyboard navigation order. Slot 0 holds a TextBox that is not on the form, so the real boxes
    ''' start at index 1, and navigation wraps or clamps to 1 rather than 0.
    ''' </summary>
    Private alBoxes As ArrayList
    ''' <summary>
    ''' The box most recently entered, which is the starting point for psubGetNextBox and
    ''' psubGetPriorBox.
    ''' </summary>
    Private iCurrentBox As TextBox
    ''' <summary>
    ''' Defaults to 12 and is replaced by the second entry of the quarter file when that entry
    ''' parses as an integer.
    ''' </summary>
    Private iEndingFiscalMonth As Integer
    ''' <summary>
    ''' Mirrors CB1. It is false only when the quarter file's first entry is "F".
    ''' </summary>
    Private bShowQuarterlyTotals As Boolean
    Private sQuarterFile As String
    Private bIWasCalledByReports As Boolean
    Private bIamAfile As Boolean
    Private mMenuF5 As MenuItem
    ''' <summary>
    ''' Passed to ModForm.qsubMoveCursor after the print preferences dialog closes.
    ''' </summary>
    Private alMoveCursorArray As ArrayList
    Private bIAmLoaded As Boolean
    Private mMenuF2 As MenuItem
    Private mMenuF3 As MenuItem
    Private mMenuRefresh As MenuItem
    Private mmenuF6 As MenuItem
    ''' <summary>
    ''' Shown in the column E caption once the form is loaded or working from a file.
    ''' </summary>
    Private dEIR As Double
    ''' <summary>
    ''' Set, together with ddaysinyear, from samRecord(20) and samRecord(21) at the end of
    ''' psubSetSamRecord.
    ''' </summary>
    Private dpaymentsperyear As Double
    Private ddaysinyear As Double
    ''' <summary>
    ''' Compared with dexpense to choose the captions for columns D and H.
    ''' </summary>
    Private dincome As Double
    Private dexpense As Double

    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView

    ''' <summary>
    ''' Builds a new menu and merges it into MainMenu1. The first top-level entry takes its caption
    ''' from item 0 of ModForm.MainMenu1. The schedule, save and refresh items are held in fields
    ''' and start disabled so that other code can enable them.
    ''' </summary>
    Private Sub psubMyMainMenu()
        Dim mmenu As MainMenu = New System.Windows.Forms.MainMenu

        With mmenu.MenuItems

            .Add(ModForm.MainMenu1.MenuItems.Item(0).Text)

            ' Count - 1 addresses the top-level item just added, so each With block fills the
            ' submenu of the latest header.
            With mmenu.MenuItems.Item(mmenu.MenuItems.Count - 1).MenuItems
                .Add("P&rint Preferences", AddressOf btnPrintPrefs_Click)

                .Add("-")

                mMenuF2 = New MenuItem("&Print schedule", AddressOf Me.btnf2_Click)
                mMenuF2.Enabled = False
                .Add(mMenuF2)
                mMenuF3 = New MenuItem("&Copy schedule", AddressOf Me.btnf3_Click)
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

                .Add("E&xit", AddressOf btnEscape_Click)

                'add menu items specific to Marketing mode
                If bmMarketing Then
                    .Add("-")

                    ' Added without a handler, so it serves as a caption above the Marketing
                    ' Screen entry.
                    .Add("Marketing ....")
                    .Add("&Marketing Screen", AddressOf psubShowMarketing_click)
                End If

            End With   'mmenu.MenuItems.Item(mmenu.MenuItems.Count - 1).MenuItems

            .Add(WBarEdit)

            'v4.7.2  Add View Menu
            .Add("&View")

            'v4.7.2  Add View Menu  fonts
            With mmenu.MenuItems.Item(mmenu.MenuItems.Count - 1).MenuItems
                .Add("&Font: Set display style and size", AddressOf qsubmenuLVFontFamily_Click)
                Dim mfont As MenuItem = New MenuItem("Font: &Size only")

                pfunModColorGetViewMenuFonts(mfont)
                ' Get rid of unwanted items at the top of the menu

                mfont.MenuItems.RemoveAt(0)

                .Add(mfont)
            End With    'mmenu.MenuItems.Item(mmenu.MenuItems.Count - 1).MenuItems

            .Add("&Help")

            With mmenu.MenuItems.Item(mmenu.MenuItems.Count - 1).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")
                .Add("&Enlarge Help display", AddressOf Me.btnf1_Click)

                .Add("-")

                .Add(WBarAbout)
            End With    'mmenu.MenuItems.Item(mmenu.MenuItems.Count - 1).MenuItems

            ' Clearing first leaves MainMenu1 with only the items built here, so repeated calls do
            ' not stack copies of the menu.
            MainMenu1.MenuItems.Clear()
            MainMenu1.MergeMenu(mmenu)
        End With

    End Sub

    ''' <summary>
    ''' Shows FormPrintPrefs modally between qsubLock("P") and qsubUnLock("P"). The dialog opens
    ''' only when imError is 0 after locking. Errors raised inside the dialog go to
    ''' qsubInternalError, and the Finally block disposes the form and unlocks.
    ''' </summary>
    Private Sub psubPrintPrefs()
        Me.Cursor = Cursors.WaitCursor

        qsubLock("P")

        If imError = 0 Then
            Dim mForm As Form

            mForm = New FormPrintPrefs()

            Try


                mForm.ShowDialog(Me)

            Catch myException As Exception
                Dim sMsg, sMsgTitle As String

                ' Combines Err.Description with the full exception text, separated by smFeed line
                ' breaks.
                sMsg = Err.Description & smFeed & smFeed & myException.ToString() & smFeed
                sMsgTitle = "An error occurred trying to open (or while operating within) module: " & mForm.Name & smFeed

                qsubInternalError(sMsgTitle, sMsg)
            Finally

                mForm.Dispose()

                ' Swallows any error from the refresh or the unlock so that the Finally block
                ' itself cannot throw.
                Try
                    Me.Refresh()
                    qsubUnLock("P")
                Catch
                End Try

            End Try

        End If

        ' Runs whether or not the dialog was shown, restoring the cursor position from
        ' alMoveCursorArray.
        ModForm.qsubMoveCursor(alMoveCursorArray)

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub psubInitialize()
        If smUSCchoice = "5" Then
        End If
        ' RB6 is the 365-day choice (see psubSetSamRecord); it is hidden for choice "4".
        If smUSCchoice = "4" Then
            RB6.Visible = False
        End If
        psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())
        Call psubSetLV1ColumnNames()
        Call psubSetDesiredBlank()

        TBoxDesired.Text = ""
        TBoxDesired.Visible = False

        'set the KeyPress events
        For i As Integer = 0 To Me.Controls.Count - 1
            Dim CurrentControl As Object = Me.Controls.Item(i)
            ' The exact type comparison skips TextBox subclasses, and only direct children of the
            ' form are scanned, so boxes inside containers get no KeyPress handler here.
            If CurrentControl.GetType Is GetType(System.Windows.Forms.TextBox) Then
                Try
                    AddHandler DirectCast(CurrentControl, System.Windows.Forms.TextBox).KeyPress, AddressOf qsubWin7TextBoxKeyPress
                Catch
                End Try
            End If
        Next

        alBoxes = New ArrayList

        ' Placeholder for index 0, so that list positions of the real boxes start at 1.
        Dim T0 As New TextBox
        With alBoxes
            .Add(T0)
            .Add(TboxPrincipal)
            .Add(TboxRate)
            .Add(TboxPayment)
            .Add(TboxTerm)
            .Add(TboxIncome)
            .Add(TBoxConvertibleDate)
            .Add(TBoxConvertibleRate)
            .Add(TBoxCallDate)
        End With
        ' Starting at 1 keeps the placeholder without handlers. The order above (principal, rate,
        ' payment, term, income, convertible date, convertible rate, call date) is the Enter/arrow
        ' order.
        For i As Integer = 1 To alBoxes.Count - 1
            AddHandler DirectCast(alBoxes(i), TextBox).Enter, AddressOf TB1_Enter
            AddHandler DirectCast(alBoxes(i), TextBox).Enter, AddressOf TB1_Leave
            AddHandler DirectCast(alBoxes(i), TextBox).KeyDown, AddressOf MyBoxes_KeyDown

        Next

        psubRefreshInput()
    End Sub

    ''' <summary>
    ''' Records the entered box in iCurrentBox and its list index in imCurrent, then selects all its
    ''' text. A sender not in alBoxes gives IndexOf -1, the indexer throws, and focus moves to RTB1
    ''' instead.
    ''' </summary>
    Private Sub TB1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim iFoundNumber As Integer
        Try

            iFoundNumber = alBoxes.IndexOf(sender)

            iCurrentBox = DirectCast(alBoxes(iFoundNumber), TextBox)

            imCurrent = iFoundNumber

            'Select the text to make it easier to change
            iCurrentBox.SelectionStart = 0
            iCurrentBox.SelectionLength = Len(iCurrentBox.Text)
        Catch
            RTB1.Focus()
        End Try
    End Sub

    Private Sub TB1_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Compares the KeyCode as a string: 13 is Enter and 40 is Down (both move forward), 38 is Up
    ''' (moves back). The code is also left in the shared smKeyDown.
    ''' </summary>
    Private Sub MyBoxes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        smKeyDown = CStr(e.KeyCode)

        Select Case smKeyDown
            Case "13", "40"
                psubGetNextBox()
            Case "38"
                psubGetPriorBox()
        End Select

    End Sub

    ''' <summary>
    ''' Moves focus to the next box and wraps from the last to index 1. With nine entries (0 to 8),
    ''' leaving TBoxCallDate at 8 goes to TboxPrincipal at 1. When iCurrentBox is not in the list,
    ''' -1 becomes 0 and is then clamped to 1.
    ''' </summary>
    Private Sub psubGetNextBox()

        Dim iFoundNumber As Integer = alBoxes.IndexOf(iCurrentBox)

        Try
            If iFoundNumber >= alBoxes.Count - 1 Then
                iFoundNumber = 1
            Else
                iFoundNumber = iFoundNumber + 1
                If iFoundNumber < 1 Then iFoundNumber = 1
            End If
        Catch
            RTB1.Focus()
        End Try

        Try
            iCurrentBox = DirectCast(alBoxes(iFoundNumber), TextBox)
            iCurrentBox.Focus()
        Catch
            RTB1.Focus()
        End Try

    End Sub

    ''' <summary>
    ''' Moves focus back one box, stopping at index 1 without wrapping. When iCurrentBox is not in
    ''' the list, alBoxes(-1) throws and RTB1 receives focus.
    ''' </summary>
    Private Sub psubGetPriorBox()

        Dim iFoundNumber As Integer = alBoxes.IndexOf(iCurrentBox)

        Try

            If iFoundNumber > 1 Then iFoundNumber = iFoundNumber - 1
        Catch
            RTB1.Focus()
        End Try

        Try
            iCurrentBox = DirectCast(alBoxes(iFoundNumber), TextBox)
            iCurrentBox.Focus()
        Catch
            RTB1.Focus()
        End Try

    End Sub


    ''' <summary>
    ''' In cross-app mode samRecord is used as already filled. Otherwise the first "Input Data"
    ''' entry of the presets file is unpacked into samRecord, or, when there is no file, defaults
    ''' are typed into the controls and copied into samRecord. Either way psubSetBoxes then fills
    ''' the controls from samRecord.
    ''' </summary>
    Private Sub psubRefreshInput()


        mMenuRefresh.Enabled = False

        If bmUSCcrossapp Then
        Else

            If File.Exists(smVALRERELPresets) Then
                Try
                    modUnpack(CStr(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0)))
                    ' The refresh item is enabled only after the presets file was read and
                    ' unpacked without an exception.
                    mMenuRefresh.Enabled = True

                    ' A zero convertible rate is blanked, so TBoxConvertibleRate shows empty
                    ' instead of 0.00000.
                    If samRecord(38) = "0.00000" Then
                        samRecord(38) = ""
                    End If

                Catch
                End Try
                ' Runs even when unpacking failed, so the short-file principal overrides whatever
                ' the file held.
                If bShortFile Then
                    samRecord(2) = "149,200.00"
                End If
            Else
                If bShortFile Then
                    TboxPrincipal.Text = "149,200.00"
                End If
                TboxEIRC.Text = ""
                TBoxOverride.Text = ""
                RB2.Checked = True
                TboxTerm.Text = ShowAnyDate(smDate)
                ' Replaces the two characters at positions 3 and 4 with "15": a string shaped
                ' "ab/cd/rest" becomes "ab/15/rest".
                Dim sDatePror As String = smDate.Substring(0, 3) & "15" & smDate.Substring(5)
                TboxIncome.Text = ChangeDateToString(modAddTime(modGetDate(sDatePror, True), 60, 1), False)
                TBoxConvertibleDate.Text = ChangeDateToString(modAddTime(modGetDate(sDatePror, True), 24, 1), False)
                ' Copies the defaults into samRecord so that both branches reach psubSetBoxes with
                ' samRecord filled.
                psubSetSamRecord()

            End If
        End If

        ' Quarterly totals default to on and fiscal month to 12; the quarter file can override
        ' both, and any read failure keeps these defaults.
        CB1.Checked = True
        bShowQuarterlyTotals = True


        Dim alFile As ArrayList
        alFile = New ArrayList
        iEndingFiscalMonth = 12

        Try
            alFile = modDataFunReadAnyFile(sQuarterFile, "Input Data")

            If alFile.Count > 0 Then
                If CStr(alFile(0)) = "F" Then
                    CB1.Checked = False
                    bShowQuarterlyTotals = False
                End If
            End If

            If alFile.Count > 1 Then
                Try
                    ' A second entry that is not an integer falls back to 12.
                    iEndingFiscalMonth = CInt(alFile(1))
                Catch
                    iEndingFiscalMonth = 12
                End Try
            End If
        Catch
        End Try

        CBFiscalMonth.Text = CStr(iEndingFiscalMonth)
        psubSetBoxes()

        'no menu item F5
        mMenuF5.Enabled = False
        LabelF5.Visible = False

        'get the bank days/year and actual days/year phrases
        psubsetRB1text()
        ' Refreshes the radio button phrases after the data has been loaded.
        psubsetRB3text()
    End Sub

    ''' <summary>
    ''' Reads samRecord in one of two layouts. Cross-app mode takes the rate from index 40, payment
    ''' from 27, and formats dates through ShowAnyDate. Otherwise the raw strings at 1, 3, 22, 15,
    ''' 17, 31, 37 and 38 are used. Radio buttons follow the day-count code (21) and frequency code
    ''' (20), and the date pickers follow the term and income boxes.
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

            ' The convertible rate is shown only when a convertible date is present.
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
        TboxEIRC.Text = samRecord(16)

        ' Unknown day-count codes fall back to RB1, the 360 choice.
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

        Select Case samRecord(20)
            ' "26" checks no radio, so the frequency radio already checked stays as it is.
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

        ' If the term text is not a date, DP1 shows today; DP2 below does the same for the income
        ' box.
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

        'need to reset the RB1, RB3 phrases
        psubsetRB1text()
        psubsetRB3text()

    End Sub

    ''' <summary>
    ''' Copies the trimmed control texts back into samRecord, the reverse of psubSetBoxes'
    ''' non-cross-app mapping, and writes the lock number and codes. It then derives
    ''' dpaymentsperyear and ddaysinyear from the codes written.
    ''' </summary>
    Private Sub psubSetSamRecord()
        'Lock number
        samRecord(14) = "1"

        samRecord(2) = Trim(TboxPrincipal.Text)
        samRecord(1) = Trim(TboxRate.Text)
        samRecord(17) = Trim(TboxPayment.Text)
        samRecord(3) = Trim(TboxTerm.Text)
        samRecord(22) = Trim(TboxIncome.Text)
        ' With samRecord(5) at 0.00, the Premium and Amortization captions in
        ' psubSetLV1ColumnNames appear only if samRecord(4) is below zero.
        samRecord(5) = "0.00"
        samRecord(16) = Trim(TboxEIRC.Text)
        samRecord(15) = Trim(TBoxOverride.Text)
        samRecord(31) = Trim(TBoxCallDate.Text)
        samRecord(37) = Trim(TBoxConvertibleDate.Text)
        samRecord(38) = Trim(TBoxConvertibleRate.Text)

        ' RB1 writes 360, RB6 writes 365, and any other state writes 366.
        If RB1.Checked = True Then
            samRecord(21) = "360"
        ElseIf RB6.Checked = True Then
            samRecord(21) = "365"
        Else : samRecord(21) = "366"
        End If

        If RB2.Checked = False Then
            RB2.Checked = True
        End If


        ' These run in order, so a later checked radio overwrites an earlier one. RB2 gives 12,
        ' RB3 gives 4, RB4 gives 2 and RB5 gives 1.
        If RB2.Checked = True Then samRecord(20) = "12"
        If RB3.Checked = True Then samRecord(20) = "4"
        If RB4.Checked = True Then samRecord(20) = "2"
        If RB5.Checked = True Then samRecord(20) = "1"

        ' For example, "12" becomes 12.0 payments per year and "360" becomes 360.0 days in the
        ' year.
        dpaymentsperyear = CDbl(samRecord(20))
        ddaysinyear = CDbl(samRecord(21))
    End Sub

    ''' <summary>
    ''' Clears ListView1, captions columns B to H with their formulas, then adds the header rows: an
    ''' optional ID row and two caption rows. Before the form is loaded, and when not working from a
    ''' file, the captions are generic. Afterwards they embed the rate text, dEIR and dConstantRate.
    ''' </summary>
    Private Sub psubSetLV1ColumnNames()

        'Lock number
        samRecord(14) = "1"
        bFASBZERORATEOKAY = False

        ModInvokeDelegates.ModInvokeListViewItemsClear(ListView1)

        Dim LVitem As ListViewItem
        Dim sD, sA As String
        With ListView1
            .Columns(0).Text = "Activity"
            .Columns(1).Text = "B=C+or-D"

            Try
                ' When either value is not numeric, CDbl throws and the neutral "B=C+or-D" caption
                ' is kept.
                If CDbl(samRecord(5)) > CDbl(samRecord(4)) Then
                    .Columns(1).Text = "B=C-D"
                Else
                    .Columns(1).Text = "B=C+D"
                End If
            Catch
                .Columns(1).Text = "B=C+or-D"
            End Try

            If Not bIAmLoaded And Not bIamAfile Then
                .Columns(2).Text = "C=Par*Coupon"
            Else
                .Columns(2).Text = "C=Par*" & Trim(TboxRate.Text)
            End If

            ' Ties fall to the second branch in both tests: with dincome and dexpense both 0, D
            ' reads "D=F-E" and H reads "H=Par-G".
            If dincome > dexpense Then
                .Columns(3).Text = "D=E-F"
            Else
                .Columns(3).Text = "D=F-E"
            End If

            If Not bIAmLoaded And Not bIamAfile Then
                .Columns(4).Text = "E=PriorH*EIR"
            Else
                ' "#0.00000" gives five decimals, so a dEIR of 0.0525 shows as "0.05250".
                .Columns(4).Text = "E=PriorH*" & Format(dEIR, "#0.00000")
            End If

            If Not bIAmLoaded And Not bIamAfile Then
                .Columns(5).Text = "F=Par*Constant"
            Else
                .Columns(5).Text = "F=Par*" & Format(dConstantRate, "#0.00000")
            End If

            .Columns(6).Text = "G=PriorG-D"

            If dexpense > dincome Then
                .Columns(7).Text = "H=Par+G"
            Else
                .Columns(7).Text = "H=Par-G"
            End If

        End With

        LVitem = New ListViewItem("Activity")
        With LVitem
            .SubItems.Add("Days---------------")
            .SubItems.Add("C")
            .SubItems.Add("D")
            .SubItems.Add("E")
            .SubItems.Add("F")
            .SubItems.Add("G")
            .SubItems.Add("H")
        End With

        ' When opened from reports, a row carrying samRecord(30) precedes the captions, padded
        ' with blanks to the eight columns.
        If bIWasCalledByReports Then
            LVitem = New ListViewItem("ID " & samRecord(30))
            With LVitem
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, LVitem)
            End With
        End If

        sD = "Discount"
        sA = "Accretion"

        ' Uses the same samRecord(5) versus samRecord(4) test as the B column. Non-numeric values
        ' fall back to Discount and Accretion.
        Try
            If CDbl(samRecord(5)) > CDbl(samRecord(4)) Then
                sD = "Premium"
                sA = "Amortization"
            End If
        Catch
            sD = "Discount"
            sA = "Accretion"
        End Try


        LVitem = New ListViewItem("Accrual days,")
        With LVitem
            .SubItems.Add("Coupon Interest")
            .SubItems.Add("Interest at")
            .SubItems.Add(sD)
            .SubItems.Add("Interest at")
            .SubItems.Add("Interest at")
            .SubItems.Add(sD)
            .SubItems.Add("Book")
            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, LVitem)
        End With

        LVitem = New ListViewItem("Month'Year")
        With LVitem
            Try
                If CDbl(samRecord(5)) > CDbl(samRecord(4)) Then
                    .SubItems.Add("minus Premium")
                Else
                    .SubItems.Add("plus Discount")
                End If
            Catch
                .SubItems.Add("")
            End Try

            .SubItems.Add("Coupon Rate")
            .SubItems.Add(sA)
            .SubItems.Add("Effective Rate")
            ' The column F caption comes from saFName(39).
            .SubItems.Add(saFName(39))
            .SubItems.Add("Balance")
            .SubItems.Add("Value")
        End With
        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, LVitem)

        'Now set the Report widths
        If Not bIAmLoaded Then
            ' Report widths are computed only on the pass before bIAmLoaded is set, with
            ' imRVWidthReportNumber set to 1 first.
            imRVWidthReportNumber = 1
            modLVsubgetReportWidths(ListView1)
        End If

    End Sub

End Class
