' Builds the form's menu bar, wires the input text boxes for keyboard navigation, moves input
' values between the shared samRecord array and the controls, and writes the schedule list's
' formula headers. psubInitialize sets the column headers, registers handlers on the input boxes
' in a fixed navigation order, and then calls psubRefreshInput. psubRefreshInput fills samRecord
' from the presets file or from defaults, reads the quarterly settings file, and calls
' psubSetBoxes to push samRecord into the controls. psubSetSamRecord does the reverse copy and
' also sets the payments-per-year and days-in-year values. Several menu items start disabled and
' are kept in fields so they can be switched on later.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Class FormVALREREL41
    Inherits MasterForm

    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView

    ''' <summary>
    ''' Rate shown in the F column header once the form is loaded or working from a file, formatted
    ''' to five decimals.
    ''' </summary>
    Dim dConstantRate As Double

    ''' <summary>
    ''' Input boxes in navigation order; slot 0 holds a placeholder TextBox, so the real boxes start
    ''' at index 1, which is also the value range written to imCurrent.
    ''' </summary>
    Dim alBoxes As ArrayList
    ''' <summary>
    ''' Box that last received focus; the navigation routines step from its position in alBoxes.
    ''' </summary>
    Dim iCurrentBox As TextBox

    ''' <summary>
    ''' Fiscal year-end month; 12 when the quarter settings file is missing, short or unparsable.
    ''' </summary>
    Dim iEndingFiscalMonth As Integer
    Dim bShowQuarterlyTotals As Boolean
    ''' <summary>
    ''' A field initializer, so the path is built once when the form instance is constructed, from
    ''' the path, choice and company number current at that moment.
    ''' </summary>
    Dim sQuarterFile As String = smVALRERELFilePath & "VALREREL-" & smUSCchoice & "More-" & imCompanyNumber & "Presets.txt" ' as FormVALREREL71 names it
    Dim bIWasCalledByReports As Boolean

    Dim bIamAfile As Boolean
    ''' <summary>
    ''' Menu items created disabled in psubMyMainMenu and held here so their Enabled state can
    ''' change later; every input refresh turns F5 off again.
    ''' </summary>
    Private mMenuF5 As System.Windows.Forms.MenuItem
    Dim alMoveCursorArray As ArrayList
    Dim bIAmLoaded As Boolean
    Private mMenuF2 As System.Windows.Forms.MenuItem
    Private mMenuF3 As System.Windows.Forms.MenuItem
    Private mMenuRefresh As MenuItem
    Private mmenuF6 As MenuItem

    Private Sub psubMyMainMenu()
        Dim MainMenu As New MainMenu
        With MainMenu.MenuItems
            ' The first top-level entry copies its caption from the first item of the shared
            ' form's menu, and the items below attach to this newly added last entry.
            .Add(moddata.ModForm.MainMenu1.MenuItems(0).Text)

            With MainMenu.MenuItems(MainMenu.MenuItems.Count - 1).MenuItems
                .Add("P&rint Preferences", AddressOf btnPrintPrefs_Click)
                .Add("-")
                mMenuF2 = New MenuItem("&Print schedule", AddressOf btnf2_Click)
                mMenuF2.Enabled = False
                .Add(mMenuF2)
                mMenuF3 = New MenuItem("&Copy schedule", AddressOf btnf3_Click)
                mMenuF3.Enabled = False
                .Add(mMenuF3)
                mmenuF6 = New MenuItem("&Graph schedule", AddressOf btnf6_Click)
                mmenuF6.Enabled = False
                .Add(mmenuF6)
                .Add("-")
                mMenuF5 = New MenuItem("&Save Input data", AddressOf btnf5_Click)
                mMenuF5.Enabled = False
                .Add(mMenuF5)
                .Add("-")
                mMenuRefresh = New MenuItem("Refresh &Input data", AddressOf InputRefresh_Click)
                mMenuRefresh.Enabled = False
                .Add(mMenuRefresh)
                .Add("-")
                .Add("E&xit", AddressOf btnEscape_Click)
                ' The "Marketing ...." item has no click handler, so it only serves as a label
                ' above the real entry.
                If ModCustomer.bmMarketing Then
                    .Add("-")
                    .Add("Marketing ....")
                    .Add("&Marketing Screen", AddressOf psubShowMarketing_click)
                End If
            End With

            .Add(WBarEdit)

            .Add("&View")
            With MainMenu.MenuItems(MainMenu.MenuItems.Count - 1).MenuItems
                .Add("&Font: Set display style and size", AddressOf Me.qsubmenuLVFontFamily_Click)
                Dim MenuF As New System.Windows.Forms.MenuItem("Font: &Size only")
                ModColor.pfunModColorGetViewMenuFonts(MenuF)
                MenuF.MenuItems.RemoveAt(0) 'remove the options... you can only change size here.
                .Add(MenuF)
            End With

            .Add("&Help")
            With MainMenu.MenuItems(MainMenu.MenuItems.Count - 1).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")
                .Add("&Enlarge Help display", AddressOf Me.btnf1_Click)
                .Add("-")
                .Add(WBarAbout)
            End With
        End With

        ' Clearing before MergeMenu keeps a repeated call from appending a second copy of every
        ' entry.
        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(MainMenu)

    End Sub

    ''' <summary>
    ''' The dialog is shown only when qsubLock leaves imError at 0, but the cursor move and reset
    ''' below run either way.
    ''' </summary>
    Private Sub psubPrintPrefs()
        Me.Cursor = Cursors.WaitCursor
        qsubLock("P")
        If imError = 0 Then
            Dim c As Form = New FormPrintPrefs
            Try
                c.ShowDialog(Me)
            Catch exc As Exception
                Dim sMess As String = Err.Description & smFeed & smFeed _
                                   & exc.ToString & smFeed
                Dim sProcedureName As String = "An error occurred trying to open (or while operating within) module: " & c.Name & smFeed
                qsubInternalError(sProcedureName, sMess)
            Finally
                ' Dispose runs whether the dialog closed normally or failed; the refresh and
                ' unlock are wrapped so an error there cannot escape the Finally block.
                c.Dispose()
                Try
                    Me.Refresh()
                    qsubUnLock("P")
                Catch e As Exception
                End Try
            End Try
        End If
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub psubInitialize()

        ' Choice "5" changes nothing; choice "4" hides RB6, the button psubSetBoxes checks for a
        ' 365-day basis.
        If smUSCchoice = "5" Then
        ElseIf smUSCchoice = "4" Then
            RB6.Visible = False
        End If

        psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())

        psubSetLV1ColumnNames()
        psubSetDesiredBlank()

        TBoxDesired.Text = ""
        TBoxDesired.Visible = False

        ' Only direct children of the form are scanned, and the exact-type test skips subclasses,
        ' so boxes inside panels or group boxes get no KeyPress handler here.
        For I As Integer = 0 To Me.Controls.Count - 1
            Dim c As Object = Me.Controls(I)
            If c.GetType Is GetType(TextBox) Then
                Try
                    AddHandler DirectCast(c, TextBox).KeyPress, AddressOf qsubWin7TextBoxKeyPress
                Catch
                End Try
            End If
        Next

        ' Slot 0 is a box that is never placed on the form and gets no handlers, because the loop
        ' below starts at 1.
        alBoxes = New ArrayList
        Dim tb0 As New TextBox
        With alBoxes
            .Add(tb0)
            .Add(TboxPrincipal)
            .Add(TboxRate)
            .Add(TboxPayment)
            .Add(TboxTerm)
            .Add(TboxIncome)
            .Add(TBoxConvertibleDate)
            .Add(TBoxConvertibleRate)
            .Add(TBoxCallDate)
        End With

        For I As Integer = 1 To alBoxes.Count - 1
            AddHandler DirectCast(alBoxes.Item(I), TextBox).Enter, AddressOf TB1_Enter
            AddHandler DirectCast(alBoxes.Item(I), TextBox).Enter, AddressOf TB1_Leave
            AddHandler DirectCast(alBoxes.Item(I), TextBox).KeyDown, AddressOf MyBoxes_KeyDown
        Next

        ' Relies on psubMyMainMenu having run first, since psubRefreshInput sets mMenuRefresh and
        ' mMenuF5.
        psubRefreshInput()

    End Sub

    ''' <summary>
    ''' Selects the whole text so typing replaces it. A sender not in alBoxes gives index -1;
    ''' Item(-1) throws, and focus goes to RTB1 instead.
    ''' </summary>
    Private Sub TB1_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim I As Integer = alBoxes.IndexOf(sender)
            iCurrentBox = DirectCast(alBoxes.Item(I), TextBox)
            imCurrent = I
            iCurrentBox.SelectionStart = 0
            iCurrentBox.SelectionLength = Len(iCurrentBox.Text)
        Catch
            RTB1.Focus()
        End Try
    End Sub

    Private Sub TB1_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub MyBoxes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Key codes 13 is Enter and 40 is Down arrow, which both move forward; 38 is Up arrow,
        ' which moves back.
        smKeyDown = e.KeyCode
        Select Case smKeyDown
            Case Is = "13", "40"
                psubGetNextBox()
            Case Is = "38"
                psubGetPriorBox()
        End Select
    End Sub

    ''' <summary>
    ''' Moves forward and wraps. With 9 entries, index 3 goes to 4, and index 8 (TBoxCallDate) wraps
    ''' to 1 (TboxPrincipal); a box not in the list gives -1, which becomes 0 and is then raised to
    ''' 1.
    ''' </summary>
    Private Sub psubGetNextBox()
        Dim ii As Integer = alBoxes.IndexOf(iCurrentBox)

        Try
            If ii < alBoxes.Count - 1 Then
                ii += 1
                If ii < 1 Then ii = 1
            Else
                ii = 1
            End If
        Catch
            RTB1.Focus()
        End Try

        Try
            iCurrentBox = alBoxes.Item(ii)
            iCurrentBox.Focus()
        Catch
            RTB1.Focus()
        End Try

    End Sub

    ''' <summary>
    ''' Moves back and stops at index 1 without wrapping. A box not in the list keeps index -1,
    ''' alBoxes.Item throws, and focus falls back to RTB1.
    ''' </summary>
    Private Sub psubGetPriorBox()
        Dim ii As Integer = alBoxes.IndexOf(iCurrentBox)
        Try
            If ii > 1 Then
                ii -= 1
            End If
        Catch
            RTB1.Focus()
        End Try
        Try
            iCurrentBox = alBoxes.Item(ii)
            iCurrentBox.Focus()
        Catch
            RTB1.Focus()
        End Try
    End Sub

    ''' <summary>
    ''' In cross-app mode samRecord is used as it already stands; otherwise it comes from the
    ''' presets file if one exists, or from the defaults below.
    ''' </summary>
    Private Sub psubRefreshInput()


        mMenuRefresh.Enabled = False
        If bmUSCcrossapp = False Then

            If File.Exists(smVALRERELPresets) Then
                Try
                    ' Only the first record read is unpacked. Errors are swallowed, and if one
                    ' happens before the next line, the refresh item stays disabled.
                    modUnpack(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0))
                    mMenuRefresh.Enabled = True
                    ' A stored rate of exactly "0.00000" is blanked so the convertible rate box
                    ' shows empty.
                    If samRecord(38) = "0.00000" Then samRecord(38) = ""
                Catch
                End Try
                ' Here bShortFile overwrites the unpacked principal, while the default branch sets
                ' the box directly, before psubSetSamRecord copies it.
                If bShortFile Then samRecord(2) = "149,200.00"
            Else
                If bShortFile Then TboxPrincipal.Text = "149,200.00"
                TboxEIRC.Text = ""
                TBoxOverride.Text = ""
                RB2.Checked = True
                TboxTerm.Text = ShowAnyDate(smDate)
                ' Replaces the two characters at positions 3 and 4 of smDate with "15", and the
                ' income and convertible dates are derived from that adjusted date.
                Dim sd As String = smDate.Substring(0, 3) + "15" + smDate.Substring(5)
                TboxIncome.Text = ChangeDateToString(modAddTime(modGetDate(sd, True), 60, 1), False)
                TBoxConvertibleDate.Text = ChangeDateToString(modAddTime(modGetDate(sd, True), 24, 1), False)
                ' Copies the defaults just placed in the controls into samRecord; psubSetBoxes
                ' below then writes them back.
                psubSetSamRecord()
            End If
        End If

        ' Totals default to on and the month to 12; a first entry of "F" turns totals off, a
        ' numeric second entry sets the month, and any read failure keeps the defaults.
        CB1.Checked = True
        bShowQuarterlyTotals = True
        Dim alQuarters As New ArrayList
        iEndingFiscalMonth = 12
        Try
            alQuarters = modDataFunReadAnyFile(sQuarterFile, "Input Data")
            If alQuarters.Count > 0 AndAlso CStr(alQuarters(0)) = "F" Then CB1.Checked = False : bShowQuarterlyTotals = False
            If alQuarters.Count > 1 Then
                Try
                    iEndingFiscalMonth = CInt(alQuarters(1))
                Catch
                    iEndingFiscalMonth = 12
                End Try
            End If
        Catch
        End Try
        CBFiscalMonth.Text = iEndingFiscalMonth

        psubSetBoxes()

        ' Save starts disabled, with its label hidden, after every refresh.
        mMenuF5.Enabled = False
        LabelF5.Visible = False

        psubsetRB1text()
        psubsetRB3text()

    End Sub

    ''' <summary>
    ''' In cross-app mode the rate and payment come from slots 40 and 28 instead of 1 and 17, dates
    ''' pass through ShowAnyDate, and the override is cleared; otherwise the stored strings go in
    ''' unchanged.
    ''' </summary>
    Private Sub psubSetBoxes()
        TboxPrincipal.Text = samRecord(2)
        TboxRate.Text = samRecord(1)
        If bmUSCcrossapp Then
            TboxRate.Text = samRecord(40)
            TboxTerm.Text = ShowAnyDate(samRecord(3))
            TboxIncome.Text = ShowAnyDate(samRecord(22))
            TBoxOverride.Text = ""
            TboxPayment.Text = Trim(samRecord(28))

            Try : TBoxCallDate.Text = ShowAnyDate(samRecord(31))
            Catch : TBoxCallDate.Text = "" : End Try
            Try : If Trim(samRecord(37)) <> "" Then TBoxConvertibleDate.Text = ShowAnyDate(samRecord(37)) Else TBoxConvertibleDate.Text = ""
            Catch : TBoxConvertibleDate.Text = "" : End Try
            ' A blank convertible date also blanks the convertible rate.
            If Trim(samRecord(37)) = "" Then TBoxConvertibleRate.Text = "" Else TBoxConvertibleRate.Text = samRecord(38)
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

        ' Any value other than "360", "365" or "366", blank included, falls back to RB1.
        Select Case samRecord(21)
            Case Is = "360" : RB1.Checked = True
            Case Is = "365" : RB6.Checked = True
            Case Is = "366" : RB7.Checked = True
            Case Else : RB1.Checked = True
        End Select

        ' "26" leaves the current selection untouched; any unlisted value, "12" included, checks
        ' RB2.
        Select Case samRecord(20)
            Case Is = "26"
            Case Is = "4" : RB3.Checked = True
            Case Is = "2" : RB4.Checked = True
            Case Is = "1" : RB5.Checked = True
            Case Else : RB2.Checked = True
        End Select

        ' Text that CDate cannot parse, such as an empty box, sets the picker to today.
        Try

            DP1.Value = CDate(TboxTerm.Text)
        Catch
            DP1.Value = Date.Today()
        End Try
        Try
            DP2.Value = CDate(TboxIncome.Text)
        Catch
            DP2.Value = Date.Today()
        End Try

        psubsetRB1text()
        psubsetRB3text()
    End Sub

    ''' <summary>
    ''' Slot 14 is always set to "1", and slot 5 is reset to "0.00" on every call.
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

        ' Only RB1 and RB6 are tested, so any other state, none checked included, is stored as
        ' 366.
        If RB1.Checked = True Then
            samRecord(21) = "360"
        ElseIf RB6.Checked = True Then
            samRecord(21) = "365"
        Else
            samRecord(21) = "366"
        End If

        ' RB2 is forced on first, so samRecord(20) is "12" unless one of RB3 to RB5 is still
        ' checked afterwards, in which case the last matching test wins.
        If RB2.Checked = False Then RB2.Checked = True
        If RB2.Checked = True Then samRecord(20) = "12"
        If RB3.Checked = True Then samRecord(20) = "4"
        If RB4.Checked = True Then samRecord(20) = "2"
        If RB5.Checked = True Then samRecord(20) = "1"

        ' For example, "12" and "360" give 12.0 and 360.0; non-numeric text here throws, since
        ' there is no handler.
        dpaymentsperyear = CDbl(samRecord(20))
        ddaysinyear = CDbl(samRecord(21))

    End Sub

    ''' <summary>
    ''' Effective rate shown in the E header at five decimals; for example, 0.0525 displays as
    ''' "0.05250".
    ''' </summary>
    Dim dEIR As Double
    Dim dpaymentsperyear As Double
    Dim ddaysinyear As Double
    Dim dincome As Double
    Dim dexpense As Double

    ''' <summary>
    ''' Clears the list and rewrites the eight column headers as formulas, then adds two caption
    ''' rows, or three when called from reports.
    ''' </summary>
    Private Sub psubSetLV1ColumnNames()

        samRecord(14) = "1"

        bFASBZERORATEOKAY = False
        ModInvokeListViewItemsClear(ListView1)

        With ListView1
            .Columns(0).Text = "Activity"
            .Columns(1).Text = "B=C+or-D"
            Try
                ' Slot 5 above slot 4 gives "B=C-D", otherwise "B=C+D"; if either is non-numeric,
                ' CDbl throws and the neutral text is restored.
                If CDbl(samRecord(5)) > CDbl(samRecord(4)) Then _
                     .Columns(1).Text = "B=C-D" Else .Columns(1).Text = "B=C+D"

            Catch
                .Columns(1).Text = "B=C+or-D"
            End Try

            ' Before loading, and with no file involved, the headers show placeholder names;
            ' afterwards they embed the current rate text, dEIR and dConstantRate.
            If (bIAmLoaded = False) And (bIamAfile = False) Then
                .Columns(2).Text = "C=Par*Coupon"
            Else
                .Columns(2).Text = "C=Par*" & Trim(TboxRate.Text)
            End If

            ' Equal income and expense give "D=F-E" here but "H=Par-G" below, because the two
            ' tests are reversed.
            If dincome > dexpense Then .Columns(3).Text = "D=E-F" Else .Columns(3).Text = "D=F-E"

            If (bIAmLoaded = False) And (bIamAfile = False) Then
                .Columns(4).Text = "E=PriorH*EIR"
            Else
                .Columns(4).Text = "E=PriorH*" & Format(dEIR, "#0.00000")
            End If

            If (bIAmLoaded = False) And (bIamAfile = False) Then
                .Columns(5).Text = "F=Par*Constant"
            Else
                .Columns(5).Text = "F=Par*" & Format(dConstantRate, "#0.00000")
            End If

            .Columns(6).Text = "G=PriorG-D"

            If dexpense > dincome Then .Columns(7).Text = "H=Par+G" Else .Columns(7).Text = "H=Par-G"


        End With

        Dim lvA As New ListViewItem("Activity")
        With lvA
            .SubItems.Add("Days---------------")
            .SubItems.Add("C")
            .SubItems.Add("D")
            .SubItems.Add("E")
            .SubItems.Add("F")
            .SubItems.Add("G")
            .SubItems.Add("H")
        End With

        ' The first row identifies the record by samRecord(30) and is padded with blank sub-items
        ' across all columns.
        If bIWasCalledByReports Then
            lvA = New ListViewItem("ID " & samRecord(30))
            With lvA
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
            End With
            ModInvokeListViewAddItem(ListView1, lvA)
        End If

        Dim sDiscount As String = "Discount"
        Dim sAccretion As String = "Accretion"
        Try
            ' A payment that parses above zero switches the labels to Premium and Amortization;
            ' zero, negative or unparsable text keeps Discount and Accretion.
            If CDbl(TboxPayment.Text) > 0 Then
                sDiscount = "Premium"
                sAccretion = "Amortization"
            End If
        Catch
            sDiscount = "Discount"
            sAccretion = "Accretion"
        End Try

        lvA = New ListViewItem("Accrual days,")
        With lvA
            .SubItems.Add("Coupon Interest")
            .SubItems.Add("Interest at")
            .SubItems.Add(sDiscount)

            .SubItems.Add("Interest at")
            .SubItems.Add("Interest at")
            .SubItems.Add(sDiscount)
            .SubItems.Add("Book")
        End With
        ModInvokeListViewAddItem(ListView1, lvA)


        lvA = New ListViewItem("Month'Year")
        With lvA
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

            .SubItems.Add(sAccretion)

            .SubItems.Add("Effective Rate")
            .SubItems.Add(saFName(39))
            .SubItems.Add("Balance")
            .SubItems.Add("Value")
        End With
        ModInvokeListViewAddItem(ListView1, lvA)

        ' Widths are computed only before the form is marked loaded; later header rewrites leave
        ' widths alone.
        If Not bIAmLoaded Then
            imRVWidthReportNumber = 1

            modLVsubgetReportWidths(ListView1)


        End If


    End Sub

End Class
