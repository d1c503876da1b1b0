' Builds this form's menu, shows the print-preferences dialog, and moves loan input data between
' the shared samRecord array and the on-screen text boxes, radio buttons and date pickers. It also
' sets ListView1's column headers and heading rows. psubInitialize drives setup: it labels the
' list view, wires key handlers, fills alBoxes (the ordered list used for Enter/arrow navigation),
' then calls psubRefreshInput. psubRefreshInput fills samRecord from a presets file or from
' defaults (via psubSetSamRecord), and psubSetBoxes copies samRecord back to the controls.
' psubRefreshInput enables and disables mMenuRefresh and mMenuF5, which psubMyMainMenu creates, so
' the menu must be built first.
Partial Public Class FormVALREREL70
    Inherits MasterForm

    ''' <summary>
    ''' Builds a new MainMenu, then clears MainMenu1 and merges the new one in. The first top-level
    ''' item copies the text of the first menu of moddata.ModForm.MainMenu1. The schedule, save and
    ''' refresh items start disabled and are kept in fields so that other code can enable them
    ''' later.
    ''' </summary>
    Private Sub psubMyMainMenu()
        Dim mynewmenu As New MainMenu
        With mynewmenu.MenuItems
            .Add(moddata.ModForm.MainMenu1.MenuItems(0).Text)
            ' Count - 1 addresses the item just added, so the following items become its submenu.
            With mynewmenu.MenuItems(mynewmenu.MenuItems.Count - 1).MenuItems
                .Add("P&rint Preferences", AddressOf btnPrintPrefs_Click)
                .Add("-")
                mMenuF2 = New MenuItem("&Print schedule", AddressOf Me.btnf2_Click)
                mMenuF2.Enabled = False
                .Add(mMenuF2)
                mMenuF3 = New MenuItem("&Copy schedule", AddressOf Me.btnf3_Click)
                mMenuF3.Enabled = False
                .Add(mMenuF3)
                mMenuF6 = New MenuItem("&Graph schedule", AddressOf Me.btnf6_Click)
                mMenuF6.Enabled = False
                .Add(mMenuF6)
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
                ' Marketing entries appear only when ModCustomer.bmMarketing is set; "Marketing
                ' ...." has no handler and serves only as a label.
                If ModCustomer.bmMarketing = True Then
                    .Add("-")
                    .Add("Marketing ....")
                    .Add("&Marketing Screen", AddressOf psubShowMarketing_click)
                End If
            End With
            .Add(WBarEdit)
            .Add("&View")
            With mynewmenu.MenuItems(mynewmenu.MenuItems.Count - 1).MenuItems
                .Add("&Font: Set display style and size", AddressOf Me.qsubmenuLVFontFamily_Click)
                Dim popupview As New System.Windows.Forms.MenuItem("Font: &Size only")
                pfunModColorGetViewMenuFonts(popupview)
                ' The first entry that pfunModColorGetViewMenuFonts put into popupview is removed
                ' before the submenu is attached.
                popupview.MenuItems.RemoveAt(0)
                .Add(popupview)
            End With
            .Add("&Help")
            With mynewmenu.MenuItems(mynewmenu.MenuItems.Count - 1).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")
                .Add("&Enlarge Help display", AddressOf btnf1_Click)
                .Add("-")
                .Add(WBarAbout)
            End With
        End With
        ' Clearing before the merge keeps repeated calls from stacking duplicate menus.
        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(mynewmenu)
    End Sub
    ''' <summary>
    ''' Shows FormPrintPrefs modally, but only when qsubLock("P") leaves imError at zero. Exceptions
    ''' raised inside the dialog go to qsubInternalError instead of propagating. The Finally block
    ''' always disposes the dialog and releases the "P" lock.
    ''' </summary>
    Private Sub psubPrintPrefs()
        ' pop up actual print button options where user can choose options for printing
        Me.Cursor = Cursors.WaitCursor
        qsubLock("P")
        If imError = 0 Then
            Dim newprintprefs As System.Windows.Forms.Form  'Forms.Form
            newprintprefs = New FormPrintPrefs()
            Try
                newprintprefs.ShowDialog(Me)
            Catch exc As Exception
                Dim sMsg As String = Err.Description & smFeed & smFeed &
                   exc.ToString & smFeed
                Dim sTitle As String = "An error occurred trying to open (" &
                   "or while operating within) module: " & newprintprefs.Name &
                   smFeed
                qsubInternalError(sTitle, sMsg)
            Finally
                newprintprefs.Dispose()
                ' Refresh and unlock have their own empty Try so that a failure here cannot escape
                ' the Finally block.
                Try
                    Me.Refresh()
                    qsubUnLock("P")
                Catch
                End Try
            End Try
        End If
        ' Runs whether or not the lock succeeded, so the cursor is always restored.
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' The order matters: list-view labels first, then handlers, then alBoxes, because
    ''' psubRefreshInput and the navigation handlers depend on alBoxes.
    ''' </summary>
    Private Sub psubInitialize()
        ' unique for each form
        If smUSCchoice = "5" Then
        ElseIf smUSCchoice = "4" Then
            RB6.Visible = False
        End If
        psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text)
        psubSetLV1ColumnNames()
        psubSetDesiredBlank()
        TBoxDesired.Text = ""
        TBoxDesired.Visible = False
        Dim iPtr As Integer
        Dim obj As Object
        Dim tb1 As TextBox
        ' Only direct children of the form are scanned, and the type test is an exact match. Text
        ' boxes inside containers and TextBox subclasses get no KeyPress handler.
        For iPtr = 0 To Controls.Count - 1
            obj = Controls(iPtr)
            If obj.GetType Is GetType(System.Windows.Forms.TextBox) Then
                Try
                    AddHandler CType(obj, TextBox).KeyPress, AddressOf qsubWin7TextBoxKeyPress
                Catch
                End Try
            End If
        Next iPtr
        alBoxes = New ArrayList
        ' Index 0 holds a placeholder TextBox that is not on the form. Real boxes occupy indexes 1
        ' to 10. The handler loop starts at 1, and navigation never lands on 0.
        tb1 = New TextBox
        With alBoxes
            .Add(tb1)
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
        For iPtr = 1 To alBoxes.Count - 1
            AddHandler CType(alBoxes(iPtr), TextBox).Enter, AddressOf TB1_Enter
            AddHandler CType(alBoxes(iPtr), TextBox).Enter, AddressOf TB1_Leave
            AddHandler CType(alBoxes(iPtr), TextBox).KeyDown, AddressOf MyBoxes_KeyDown
        Next iPtr
        psubRefreshInput()
    End Sub
    ''' <summary>
    ''' Records the entered box in iCurrentBox and its index in imCurrent, then selects all of its
    ''' text so that typing replaces it. If the sender is not in alBoxes, IndexOf gives -1, the
    ''' indexing throws, and focus moves to RTB1.
    ''' </summary>
    Private Sub TB1_Enter(ByVal sender As Object, ByVal e As EventArgs)
        '*** track current box
        Dim iPtr As Integer
        Try
            iPtr = alBoxes.IndexOf(sender)
            iCurrentBox = alBoxes(iPtr)
            imCurrent = iPtr
            iCurrentBox.SelectionStart = 0
            iCurrentBox.SelectionLength = Len(iCurrentBox.Text)
        Catch
            RTB1.Focus()
        End Try
    End Sub
    Private Sub TB1_Leave(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    ''' <summary>
    ''' KeyCode 13 (Enter) and 40 (down arrow) move forward through alBoxes; 38 (up arrow) moves
    ''' back.
    ''' </summary>
    Private Sub MyBoxes_KeyDown(ByVal sender As Object, ByVal e As  _
            System.Windows.Forms.KeyEventArgs)
        smKeyDown = e.KeyCode
        Select Case smKeyDown
            Case "13", "40"   ' "40" is down arrow
                psubGetNextBox()
            Case "38"   ' up arrow
                psubGetPriorBox()
        End Select
    End Sub
    ''' <summary>
    ''' Moves forward with wraparound. With 11 entries, index 3 goes to 4, and index 10
    ''' (TBoxCallDate) wraps to 1 (TboxPrincipal). If iCurrentBox is not found, -1 becomes 0 and is
    ''' raised to 1.
    ''' </summary>
    Private Sub psubGetNextBox()
        '*** tracks current box
        Dim iLoc As Integer
        iLoc = alBoxes.IndexOf(iCurrentBox)
        Try
            If iLoc < alBoxes.Count - 1 Then
                iLoc += 1
                ' Keeps navigation off the placeholder at index 0.
                If iLoc < 1 Then iLoc = 1
            Else
                iLoc = 1
            End If
        Catch
            RTB1.Focus()
        End Try
        Try
            iCurrentBox = alBoxes(iLoc)
            iCurrentBox.Focus()
        Catch
            RTB1.Focus()
        End Try
    End Sub
    ''' <summary>
    ''' Moves back with no wraparound: index 1 stays at 1. If iCurrentBox is not found, iLoc stays
    ''' -1, alBoxes(-1) throws, and focus goes to RTB1.
    ''' </summary>
    Private Sub psubGetPriorBox()
        '*** tracks current box
        Dim iLoc As Integer
        iLoc = alBoxes.IndexOf(iCurrentBox)
        Try
            If iLoc > 1 Then
                iLoc = iLoc - 1
            End If
        Catch
            RTB1.Focus()
        End Try
        Try
            iCurrentBox = alBoxes(iLoc)
            iCurrentBox.Focus()
        Catch
            RTB1.Focus()
        End Try
    End Sub
    ''' <summary>
    ''' Takes one of three paths. In cross-app mode, samRecord is used as it already is. If the
    ''' presets file exists, its first record is unpacked into samRecord and Refresh is enabled.
    ''' Otherwise, default values go into the boxes and are copied into samRecord. Every path then
    ''' reads the totals settings and calls psubSetBoxes, so the boxes always end up showing
    ''' samRecord.
    ''' </summary>
    Private Sub psubRefreshInput()
        mMenuRefresh.Enabled = False
        If Not bmUSCcrossapp Then
            Dim dPrincipal As Double = 49200
            Dim sPrincipal As String = "49,200.00"
            ' The literal uses comma grouping. In another culture, dPrincipal.ToString gives the
            ' culture's plain form, for example "49200".
            If Not modCultureIsOurCulture Then
                sPrincipal = dPrincipal.ToString
                TboxPrincipal.Text = sPrincipal
            End If
            If System.IO.File.Exists(smVALRERELPresets) Then
                Try
                    modUnpack(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0))
                    mMenuRefresh.Enabled = True
                    ' A stored convertible rate of "0.00000" is blanked so that the box shows
                    ' empty.
                    If samRecord(38) = "0.00000" Then samRecord(38) = ""
                Catch
                End Try
                ' When bShortFile is set, the loaded principal is replaced by the default
                ' principal string.
                If bShortFile Then
                    samRecord(2) = sPrincipal
                End If
            Else
                If bShortFile Then TboxPrincipal.Text = sPrincipal
                Dim sTermDate As String
                Select Case smUSCchoice
                    Case "170"
                        TboxPayment.Text = "500.00"
                    Case "270"
                        TboxPayment.Text = "500.00"
                End Select
                TboxEIRC.Text = ""
                TBoxOverride.Text = ""
                RB2.Checked = True
                TboxTerm.Text = ShowAnyDate(smDate)
                ' Replaces characters 3 and 4 of smDate with "15". For example, "07/04/2024"
                ' becomes "07/15/2024". That date goes through modAddTime with 60 and 1 to produce
                ' the income date.
                sTermDate = smDate.Substring(0, 3) & "15" & smDate.Substring(5)
                TboxIncome.Text = ChangeDateToString(modAddTime(modGetDate(sTermDate, True), 60, 1), False)
                ' Copies the default boxes into samRecord so that psubSetBoxes below reads them
                ' back unchanged.
                psubSetSamRecord()
            End If
        End If
        CB1.Checked = False
        CB2.Checked = True
        bShowQuarterlyTotals = False
        bShowAnnualTotals = True
        ' In the quarter file, a first entry of "F" turns off both totals and "A" shows annual
        ' totals only. Any other value, an empty file or a read failure keeps the defaults set
        ' above (annual on, quarterly off). A second entry sets the ending fiscal month, which
        ' falls back to 12 if it cannot be converted.
        Dim iQuarterDefaultFile As New ArrayList
        iEndingFiscalMonth = 12
        Try
            iQuarterDefaultFile = modDataFunReadAnyFile(sQuarterFile, "Input Data")
            If iQuarterDefaultFile.Count > 0 Then
                If CStr(iQuarterDefaultFile(0)) = "F" Then
                    CB1.Checked = False : bShowQuarterlyTotals = False
                    CB2.Checked = False : bShowAnnualTotals = False
                ElseIf CStr(iQuarterDefaultFile(0)) = "A" Then
                    CB1.Checked = False : bShowQuarterlyTotals = False
                    CB2.Checked = True : bShowAnnualTotals = True
                End If
            End If
            If iQuarterDefaultFile.Count > 1 Then
                Try
                    iEndingFiscalMonth = iQuarterDefaultFile(1)
                Catch
                    iEndingFiscalMonth = 12
                End Try
            End If
        Catch
        End Try
        CBFiscalMonth.Text = iEndingFiscalMonth

        psubSetBoxes()

        ' After a refresh the input counts as unchanged, so the save menu and the F5 label are
        ' hidden.
        mMenuF5.Enabled = False
        LabelF5.Visible = False
        psubsetRB1text()
        psubsetRB3text()
    End Sub
    ''' <summary>
    ''' Copies samRecord into the controls. In cross-app mode the rate comes from index 40, dates
    ''' are shown through ShowAnyDate, and a new call price of "100.00" or "0.00" is shown blank.
    ''' Each optional field is wrapped so that a bad date or a short array leaves the box empty.
    ''' Otherwise, raw strings are copied and only "0.00" blanks the call price.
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
                TBoxCallDate.Text = ShowAnyDate(samRecord(31))  ' CALL DATE
            Catch
                TBoxCallDate.Text = ""
            End Try
            Try
                If Trim(samRecord(37)) <> "" Then
                    TBoxConvertibleDate.Text = ShowAnyDate(samRecord(37))  ' Convertible DATE
                Else
                    TBoxConvertibleDate.Text = ""
                End If
            Catch
                TBoxConvertibleDate.Text = ""
            End Try
            If Trim(samRecord(37)) = "" Then
                TBoxConvertibleRate.Text = ""  ' Convertible Rate
            Else
                TBoxConvertibleRate.Text = samRecord(38)  ' Convertible Rate
            End If
            Try
                If Trim(samRecord(43)) <> "" Then
                    TboxNewCallDate.Text = ShowAnyDate(samRecord(43))  ' New CALL DATE
                Else
                    TboxNewCallDate.Text = ""
                End If
            Catch
                TboxNewCallDate.Text = ""
            End Try
            Try
                TboxNewCallPrice.Text = Trim(samRecord(44))  ' New CALL PRICE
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
                If samRecord(44) = "0.00" Then TboxNewCallPrice.Text = ""
            Catch
            End Try
        End If
        TboxExpense.Text = ""
        TboxEIRC.Text = samRecord(16)
        ' A days-in-year value of "360", or any unknown value, checks RB1; "365" checks RB6; "366"
        ' checks RB7.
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
        ' For frequency, "26" leaves the radio buttons untouched, and "4", "2" and "1" check RB3,
        ' RB4 and RB5. Anything else, including "12", checks RB2.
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
        ' The date pickers follow the box text. Text that cannot be converted to a Date sets the
        ' picker to Today.
        Try
            DP1.Value = CType(TboxTerm.Text, Date)
        Catch
            DP1.Value = Today
        End Try
        Try
            DP2.Value = CType(TboxIncome.Text, Date)
        Catch
            DP2.Value = Today
        End Try
        psubsetRB1text()
        psubsetRB3text()
    End Sub
    ''' <summary>
    ''' The inverse of psubSetBoxes: trimmed box text goes into samRecord, and indexes 14 and 5 get
    ''' fixed values. RB1 gives "360", RB6 gives "365", and anything else gives "366".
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
        samRecord(31) = Trim(TBoxCallDate.Text)       ' CALL DATE
        samRecord(37) = Trim(TBoxConvertibleDate.Text)     ' Convertible date
        samRecord(38) = Trim(TBoxConvertibleRate.Text)     ' Convertible Rate
        samRecord(43) = Trim(TboxNewCallDate.Text)     ' New CALL DATE
        samRecord(44) = Trim(TboxNewCallPrice.Text)     ' New CALL PRICE

        If RB1.Checked = True Then
            samRecord(21) = "360"
        ElseIf RB6.Checked = True Then
            samRecord(21) = "365"
        Else
            samRecord(21) = "366"
        End If
        ' RB2 is forced on first, so samRecord(20) becomes "12" unless one of RB3 to RB5 is still
        ' checked afterwards. The chosen strings then feed dpaymentsperyear and ddaysinyear.
        If RB2.Checked <> True Then RB2.Checked = True   ' set default value
        If RB2.Checked = True Then samRecord(20) = "12"
        If RB3.Checked = True Then samRecord(20) = "4"
        If RB4.Checked = True Then samRecord(20) = "2"
        If RB5.Checked = True Then samRecord(20) = "1"
        dpaymentsperyear = samRecord(20)
        ddaysinyear = samRecord(21)
    End Sub
    ''' <summary>
    ''' Clears ListView1 and titles columns A to K with their formulas. Once data is loaded from a
    ''' file (bIAmLoaded or bIamAfile), the actual coupon rate, dEIR and dConstantRate replace the
    ''' placeholders. It then adds an optional ID row for reports and two heading rows whose labels
    ''' depend on samRecord(5) versus samRecord(4).
    ''' </summary>
    Private Sub psubSetLV1ColumnNames()
        samRecord(14) = "1"
        bFASBZERORATEOKAY = False
        ModInvokeListViewItemsClear(ListView1)
        Dim lviX As ListViewItem
        Dim SCname As String
        Dim pname As String
        With ListView1
            .Columns(0).Text = "Activity"
            .Columns(1).Text = "B=C+or-D"
            Try
                ' Non-numeric values make CDbl throw, which leaves the generic "B=C+or-D" title.
                If CDbl(samRecord(5)) > CDbl(samRecord(4)) Then
                    .Columns(1).Text = "B=C-D"
                Else
                    .Columns(1).Text = "B=C+D"
                End If
            Catch
                .Columns(1).Text = "B=C+or-D"
            End Try
            If bIAmLoaded = False And bIamAfile = False Then
                .Columns(2).Text = "C=Par*Coupon"
            Else
                .Columns(2).Text = "C=Par*" & Trim(TboxRate.Text)
            End If
            If dincome > dexpense Then
                .Columns(3).Text = "D=E-F"
            Else
                .Columns(3).Text = "D=F-E"
            End If
            If bIAmLoaded = False And bIamAfile = False Then
                .Columns(4).Text = "E=PriorH*EIR"
            Else
                .Columns(4).Text = "E=PriorH*" & Format(dEIR, "#0.00000")
            End If
            If bIAmLoaded = False And bIamAfile = False Then
                .Columns(5).Text = "F=Par*Constant"
            Else
                .Columns(5).Text = "F=Par*" & Format(dConstantRate, "#0.00000")
            End If
            .Columns(6).Text = "G=D@S/L"
            If dexpense > dincome Then
                .Columns(7).Text = "H=D-G"
            Else
                .Columns(7).Text = "H=D-G"
            End If
            .Columns(8).Text = "I=Effective Value"
            .Columns(9).Text = "J=S/L Value"
            .Columns(10).Text = "K=I-J"
        End With
        lviX = New ListViewItem("Activity")
        ' When called by reports, an extra first row shows the record ID from samRecord(30).
        ' Column C reads "Earned(calculated)" only under cost-basis accounting.
        If bIWasCalledByReports Then
            lviX = New ListViewItem("ID " & samRecord(30))
            With lviX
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
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
            End With
            ModInvokeListViewAddItem(ListView1, lviX)
        End If
        ' The default labels are Discount and Accretion. Choice "270" switches both to Premium and
        ' Amortization, and "170" changes only pname. When data is loaded or in cross-app mode,
        ' the comparison below decides instead. For example, samRecord(5)="101.50" with
        ' samRecord(4)="100.00" gives Premium and Amortization, and a samRecord(44) of "102" makes
        ' rvn "Premium & CallGain".
        Dim rvn As String
        rvn = "Discount"
        SCname = rvn
        pname = "Accretion"
        If smUSCchoice = "270" Then
            rvn = "Premium"
            pname = "Amortization"
        End If
        If smUSCchoice = "170" Then pname = "Amortization"
        If bIAmLoaded = True Or bmUSCcrossapp Then
            Try
                If CDbl(samRecord(5)) > CDbl(samRecord(4)) Then   ' premium 
                    rvn = "Premium"
                    SCname = rvn
                    pname = "Amortization"
                    Try
                        ' If comparing samRecord(44) with 100 throws, the label keeps no CallGain
                        ' suffix.
                        If samRecord(44) = 100 Then
                        Else
                            rvn = "Premium & CallGain"
                        End If
                    Catch
                    End Try
                Else
                    rvn = "Discount"
                    SCname = rvn
                    Try
                        If samRecord(44) = 100 Then
                        Else
                            rvn = "Discount & CallGain"
                        End If
                    Catch
                    End Try
                End If
            Catch
                rvn = "Discount"
                SCname = rvn
                pname = "Accretion"
            End Try
        End If
        '********* ADD AN EXPENSE COLUMN CALL GAIN OR LOSS
        If CDbl(samRecord(5)) = CDbl(samRecord(4)) Then
            If samRecord(44) <> 100 Then
                If bIAmLoaded = True Or bmUSCcrossapp Then   'has value if loaded from file
                    rvn = "Call"
                    SCname = rvn
                    pname = "Recognition"
                    ListView1.Columns(6).Text = "G=D@S/L"
                    If samRecord(44) > 100 Then
                        ListView1.Columns(7).Text = "H=D-G"
                    Else
                        ListView1.Columns(7).Text = "H=D-G"
                    End If
                End If
            End If
        End If
        '********
        lviX = New ListViewItem("Accrual days,")
        With lviX
            .SubItems.Add("Coupon Interest")
            .SubItems.Add("Interest at")
            .SubItems.Add(rvn)
            .SubItems.Add("Interest at")
            .SubItems.Add("Interest at")
            .SubItems.Add(SCname)
            If Not bmUseCostBasis Then
                .SubItems.Add("Book")
            Else
                .SubItems.Add("Effective")
            End If
            .SubItems.Add("Effective")
            .SubItems.Add("StraightLine")
            .SubItems.Add("Effective Value")
        End With
        ModInvokeListViewAddItem(ListView1, lviX)
        ' In the second heading row, column B reads "minus Column D" for a premium and "plus
        ' Column D" otherwise, matching the column-B title chosen above.
        lviX = New ListViewItem("Month'Year")
        With lviX
            Try
                If CDbl(samRecord(5)) > CDbl(samRecord(4)) Then   ' premium minus
                    .SubItems.Add("minus Column D")
                Else
                    .SubItems.Add("plus Column D")
                End If
            Catch
                .SubItems.Add("")
            End Try
            .SubItems.Add("Coupon Rate")
            .SubItems.Add(pname)
            .SubItems.Add("Effective Rate")
            .SubItems.Add(saFName(39))
            .SubItems.Add(" ")
            If Not bmUseCostBasis Then
                .SubItems.Add("Value")
            Else
                .SubItems.Add("minus S/L")
            End If
            .SubItems.Add("Value")
            .SubItems.Add("Value")
            .SubItems.Add("minus S/L Value")
        End With
        ModInvokeListViewAddItem(ListView1, lviX)
        ' Report widths are computed only before data is loaded, using report number 1.
        If Not bIAmLoaded Then
            imRVWidthReportNumber = 1
            modLVsubgetReportWidths(ListView1)
        End If
    End Sub

End Class
