' A data-entry form that lays out its menus, fills a fixed set of input boxes and radio buttons
' from the shared samRecord array, and writes them back. It also labels a ListView schedule header
' from that record. psubInitialize gathers the input boxes into alBoxes so that Enter, Down and Up
' move focus through them in order. It then calls psubRefreshInput, which loads samRecord from the
' presets file or from defaults, reads the quarter/fiscal settings and pushes everything into the
' controls through psubSetBoxes. psubMyMainMenu must run before psubRefreshInput, because
' psubRefreshInput enables and disables mMenuRefresh and mMenuF5, which psubMyMainMenu creates.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Public Class FormVALREREL52
    Inherits RENLAVO.MasterForm

    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView

    ''' <summary>
    ''' Ordered navigation list: index 0 holds a TextBox that is never placed on the form, so the
    ''' real input boxes sit at indexes 1 to 6.
    ''' </summary>
    Private alBoxes As ArrayList
    ''' <summary>
    ''' The alBoxes entry that last received focus; psubGetNextBox and psubGetPriorBox step from it.
    ''' </summary>
    Private iCurrentBox As TextBox
    ''' <summary>
    ''' Ending fiscal month read from sQuarterFile; it is 12 when the file has no usable second
    ''' entry.
    ''' </summary>
    Private iEndingFiscalMonth As Integer
    Private bShowQuarterlyTotals As Boolean
    Private sQuarterFile As String
    Private bIWasCalledByReports As Boolean
    Private bIamAfile As Boolean
    Private mMenuF5 As MenuItem
    Private alMoveCursorArray As ArrayList
    Private bIAmLoaded As Boolean
    Private mMenuRefresh As MenuItem
    Private mMenuF2, mMenuF3 As MenuItem
    ''' <summary>
    ''' Starts as a standalone item but is replaced in psubMyMainMenu by the item that is actually
    ''' added to the menu.
    ''' </summary>
    Private mmenuF6 As New MenuItem("Assigned")
    ''' <summary>
    ''' dpaymentsperyear and ddaysinyear are set from samRecord(20) and samRecord(21) in
    ''' psubSetSamRecord. dEIR, dincome and dexpense choose the formula text in
    ''' psubSetLV1ColumnNames.
    ''' </summary>
    Private dEIR, dpaymentsperyear, ddaysinyear, dincome, dexpense As Double

    ''' <summary>
    ''' Builds a temporary MainMenu, then clears MainMenu1 and merges the temporary menu into it.
    ''' The first top-level caption is copied from the first item of ModForm.MainMenu1. Print, copy,
    ''' graph, save and refresh all start disabled, and the marketing entries appear only when
    ''' bmMarketing is True.
    ''' </summary>
    Private Sub psubMyMainMenu()
        Dim MainMenuTemp As New System.Windows.Forms.MainMenu
        Dim MIs As Menu.MenuItemCollection = MainMenuTemp.MenuItems
        MIs.Add(ModForm.MainMenu1.MenuItems(0).Text)

        Dim SMIs As Menu.MenuItemCollection = MainMenuTemp.MenuItems.Item(MainMenuTemp.MenuItems.Count - 1).MenuItems
        SMIs.Add("P&rint Preferences", AddressOf btnPrintPrefs_Click)
        SMIs.Add("-")
        mMenuF2 = New MenuItem("&Print schedule", AddressOf btnf2_Click)
        mMenuF2.Enabled = False
        SMIs.Add(mMenuF2)
        mMenuF3 = New MenuItem("&Copy schedule", AddressOf btnf3_Click)
        mMenuF3.Enabled = False
        SMIs.Add(mMenuF3)
        mmenuF6 = New MenuItem("&Graph schedule", AddressOf btnf6_Click)
        mmenuF6.Enabled = False
        SMIs.Add(mmenuF6)
        SMIs.Add("-")
        mMenuF5 = New MenuItem("&Save Input data", AddressOf btnf5_Click)
        mMenuF5.Enabled = False
        SMIs.Add(mMenuF5)
        SMIs.Add("-")
        mMenuRefresh = New MenuItem("Refresh &Input data", AddressOf InputRefresh_Click)
        mMenuRefresh.Enabled = False
        SMIs.Add(mMenuRefresh)
        SMIs.Add("-")
        SMIs.Add("E&xit", AddressOf btnEscape_Click)
        If bmMarketing = True Then 'marketing
            SMIs.Add("-")
            SMIs.Add("Marketing ....")
            SMIs.Add("&Marketing Screen", AddressOf psubShowMarketing_click)
        End If 'marketing
        SMIs = Nothing

        MIs.Add(WBarEdit)

        MIs.Add("&View")

        Dim VMIs As Menu.MenuItemCollection = MainMenuTemp.MenuItems.Item(MainMenuTemp.MenuItems.Count - 1).MenuItems
        VMIs.Add("&Font: Set display style and size", AddressOf qsubmenuLVFontFamily_Click)

        Dim VMI As New MenuItem("Font: &Size only")
        pfunModColorGetViewMenuFonts(VMI)
        ' The size-only submenu is filled by pfunModColorGetViewMenuFonts, and its first entry is
        ' then dropped.
        VMI.MenuItems.RemoveAt(0)
        VMIs.Add(VMI)
        MIs.Add("&Help")

        Dim vbitem7 As Menu.MenuItemCollection = MainMenuTemp.MenuItems.Item(MainMenuTemp.MenuItems.Count - 1).MenuItems
        vbitem7.Add(WBarHelpFiles)
        vbitem7.Add("-")
        vbitem7.Add("&Enlarge Help display", AddressOf btnf1_Click)
        vbitem7.Add("-")
        vbitem7.Add(WBarAbout)
        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(MainMenuTemp)
    End Sub

    ''' <summary>
    ''' Shows the print preferences dialog only when qsubLock("P") leaves imError at 0. Failures
    ''' inside the dialog go to qsubInternalError. The Finally block always disposes the dialog and
    ''' tries to unlock, ignoring any unlock error. The cursor is restored whether or not the dialog
    ''' ran.
    ''' </summary>
    Private Sub psubPrintPrefs()
        Cursor = Cursors.WaitCursor
        qsubLock("P")
        If imError = 0 Then
            Dim vbForm As Form = New FormPrintPrefs
            Try
                vbForm.ShowDialog(Me)
            Catch ex As Exception
                Dim sMess As String = (Err.Description + smFeed) & smFeed & ex.ToString() & smFeed
                Dim sModule As String = "An error occurred trying to open (or while operating within) module: " + vbForm.Name + smFeed
                qsubInternalError(sModule, sMess)
            Finally
                vbForm.Dispose()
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

    ''' <summary>
    ''' Sets up the screen once. When smUSCchoice is "4", RB6 (the 365-day choice in psubSetBoxes)
    ''' is hidden, and the "5" branch does nothing.
    ''' </summary>
    Private Sub psubInitialize()
        If smUSCchoice = "5" Then
        ElseIf smUSCchoice = "4" Then
            RB6.Visible = False
        End If
        ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text)
        psubSetLV1ColumnNames()
        psubSetDesiredBlank()
        TBoxDesired.Text = ""
        Dim iCount As Integer
        ' Only direct children of the form are scanned, and GetType Is requires exactly TextBox,
        ' so subclasses and boxes nested in containers get no KeyPress handler.
        For iCount = 0 To Me.Controls.Count - 1
            Dim vbControl As Object = Me.Controls(iCount)
            If vbControl.GetType Is GetType(TextBox) Then
                Try
                    AddHandler CType(vbControl, TextBox).KeyPress, AddressOf qsubWin7TextBoxKeyPress
                Catch
                End Try
            End If
        Next

        alBoxes = New ArrayList
        Dim tbWorkBox As TextBox = New TextBox
        With alBoxes
            .Add(tbWorkBox)
            .Add(TboxPrincipal)
            .Add(TboxRate)
            .Add(TboxPayment)
            .Add(TboxTerm)
            .Add(TboxIncome)
            .Add(TBoxCallDate)
        End With

        ' Starts at 1 so that the placeholder box at index 0 receives no handlers.
        For iCount = 1 To alBoxes.Count - 1
            AddHandler CType(alBoxes(iCount), TextBox).Enter, AddressOf Me.TB1_Enter
            AddHandler CType(alBoxes(iCount), TextBox).Enter, AddressOf Me.TB1_Leave
            AddHandler CType(alBoxes(iCount), TextBox).KeyDown, AddressOf Me.MyBoxes_KeyDown
        Next

        psubRefreshInput()
    End Sub

    ''' <summary>
    ''' Records the focused box in iCurrentBox and imCurrent and selects all of its text. A sender
    ''' that is not in alBoxes gives IndexOf = -1, indexing then throws, and focus moves to RTB1.
    ''' </summary>
    Private Sub TB1_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim index As Integer = alBoxes.IndexOf(sender)
            iCurrentBox = alBoxes(index)
            imCurrent = index
            iCurrentBox.SelectionStart = 0
            iCurrentBox.SelectionLength = Len(iCurrentBox.Text)
        Catch
            RTB1.Focus()
        End Try
    End Sub

    Private Sub TB1_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub MyBoxes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' With Option Strict Off the Keys value becomes its numeric string: 13 is Enter, 40 is
        ' Down and 38 is Up.
        smKeyDown = e.KeyCode
        Select Case smKeyDown
            Case "13", "40" : psubGetNextBox()
            Case "38" : psubGetPriorBox()
        End Select
    End Sub

    ''' <summary>
    ''' Moves forward with wrap-around. For example, from index 6 (TBoxCallDate) focus wraps to
    ''' index 1 (TboxPrincipal). If iCurrentBox is not in the list, IndexOf gives -1, which becomes
    ''' 0 and is then clamped to 1.
    ''' </summary>
    Private Sub psubGetNextBox()
        Dim iIndex As Integer = alBoxes.IndexOf(iCurrentBox)
        Try
            If iIndex < alBoxes.Count - 1 Then
                iIndex += 1
                If iIndex < 1 Then iIndex = 1
            Else
                iIndex = 1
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
    ''' Moves back without wrapping: at index 1 focus stays put. A -1 index makes alBoxes(-1) throw,
    ''' which sends focus to RTB1.
    ''' </summary>
    Private Sub psubGetPriorBox()
        Dim iIndex As Integer = alBoxes.IndexOf(iCurrentBox)
        Try
            If iIndex > 1 Then iIndex -= 1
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
    ''' Loads samRecord, skipping the file branches when bmUSCcrossapp is True. If the presets file
    ''' exists, its first "Input Data" entry is unpacked, and Refresh is enabled only if that
    ''' succeeds. Otherwise the boxes get defaults, which psubSetSamRecord copies into samRecord. In
    ''' either case psubSetBoxes finally redisplays samRecord.
    ''' </summary>
    Private Sub psubRefreshInput()
        mMenuRefresh.Enabled = False
        If ModDocVALREREL.bmUSCcrossapp = False Then
            If IO.File.Exists(ModDocVALREREL.smVALRERELPresets) = True Then
                Try
                    modUnpack(modDataFunReadAnyFile(ModDocVALREREL.smVALRERELPresets, "Input Data").Item(0))
                    mMenuRefresh.Enabled = True
                Catch
                End Try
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
                TboxTerm.Text = ShowAnyDate(smDate)
                ' Replaces the two characters at positions 3 and 4 of smDate with "15" and keeps
                ' the rest of the string unchanged.
                Dim sDate As String = smDate.Substring(0, 3) + "15" + smDate.Substring(5)
                TboxIncome.Text = ChangeDateToString(modAddTime(modGetDate(sDate, True), 39, 1), False)
                psubSetSamRecord()
            End If
        End If
        CB1.Checked = True
        bShowQuarterlyTotals = True
        Dim alQuarterFileInput As New ArrayList
        iEndingFiscalMonth = 12
        ' Quarterly totals default to on and the fiscal month to 12. A first entry of "F" turns
        ' totals off, and a second entry that is not an integer falls back to 12. If the file
        ' cannot be read at all, the defaults stay.
        Try
            alQuarterFileInput = modDataFunReadAnyFile(sQuarterFile, "Input Data")
            If alQuarterFileInput.Count > 0 Then
                If CStr(alQuarterFileInput(0)) = "F" Then
                    CB1.Checked = False
                    bShowQuarterlyTotals = False
                End If
            End If
            If alQuarterFileInput.Count > 1 Then
                Try
                    iEndingFiscalMonth = CInt(alQuarterFileInput(1))
                Catch
                    iEndingFiscalMonth = 12
                End Try
            End If
        Catch
        End Try
        CBFiscalMonth.Text = iEndingFiscalMonth
        psubSetBoxes()
        ' A fresh load leaves nothing unsaved, so the save item and its label are hidden.
        mMenuF5.Enabled = False
        LabelF5.Visible = False
        psubsetRB1text()
        psubsetRB3text()
    End Sub

    ''' <summary>
    ''' Copies samRecord into the controls. On the cross-app path, dates pass through ShowAnyDate
    ''' and the payment comes from index 28. Otherwise the payment comes from index 17 and the
    ''' override from index 15.
    ''' </summary>
    Private Sub psubSetBoxes()
        TboxPrincipal.Text = samRecord(2)
        TboxRate.Text = samRecord(1)
        If bmUSCcrossapp = True Then
            TboxTerm.Text = ShowAnyDate(samRecord(3))
            TboxIncome.Text = ShowAnyDate(samRecord(22))
            TBoxOverride.Text = ""
            TboxPayment.Text = Trim(samRecord(28))
            Try
                TBoxCallDate.Text = ShowAnyDate(samRecord(31))
            Catch
                TBoxCallDate.Text = ""
            End Try
        Else
            TboxTerm.Text = samRecord(3)
            TboxIncome.Text = samRecord(22)
            TBoxOverride.Text = Trim(samRecord(15))
            TboxPayment.Text = samRecord(17)
            TBoxCallDate.Text = samRecord(31)
        End If
        TboxExpense.Text = ""
        TboxEIRC.Text = samRecord(16)
        ' Day-count basis: "360" selects RB1, "365" selects RB6, "366" selects RB7, and any other
        ' value falls back to RB1.
        Select Case samRecord(21)
            Case "360" : RB1.Checked = True
            Case "365" : RB6.Checked = True
            Case "366" : RB7.Checked = True
            Case Else : RB1.Checked = True
        End Select

        ' Frequency: "26" leaves the radio buttons as they are, "4", "2" and "1" select RB3, RB4
        ' and RB5, and anything else selects RB2.
        Select Case samRecord(20)
            Case "26"
            Case "4" : RB3.Checked = True
            Case "2" : RB4.Checked = True
            Case "1" : RB5.Checked = True
            Case Else : RB2.Checked = True
        End Select
        ' A date text that cannot be converted sets the picker to today instead of failing.
        Try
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
    ''' Reverse of psubSetBoxes: writes the box texts back into the same samRecord slots. It also
    ''' fixes slot 14 at "1" and slot 5 at "0.00", then derives the two numeric rates from slots 20
    ''' and 21.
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
        samRecord(31) = TBoxCallDate.Text
        ' RB1 gives "360" and RB6 gives "365". Any other state, including none checked, gives
        ' "366".
        If RB1.Checked Then
            samRecord(21) = "360"
        ElseIf RB6.Checked Then
            samRecord(21) = "365"
        Else
            samRecord(21) = "366"
        End If

        If RB2.Checked = False Then RB2.Checked = True
        If RB2.Checked Then samRecord(20) = "12"
        If RB3.Checked Then samRecord(20) = "4"
        If RB4.Checked Then samRecord(20) = "2"
        If RB5.Checked Then samRecord(20) = "1"
        dpaymentsperyear = CDbl(samRecord(20))
        ddaysinyear = CDbl(samRecord(21))
    End Sub

    ''' <summary>
    ''' Clears ListView1 and writes formula captions into the column headers, then adds header rows.
    ''' When samRecord(5) is numerically greater than samRecord(4), for example 105 against 100, the
    ''' captions read "B=C-D" and "Premium". Otherwise they read "B=C+D" and "Discount", and a
    ''' conversion failure falls back to the neutral or discount text.
    ''' </summary>
    Private Sub psubSetLV1ColumnNames()
        samRecord(14) = "1"
        bFASBZERORATEOKAY = False

        ModInvokeListViewItemsClear(ListView1)
        With ListView1
            .Columns(0).Text = "Activity"
            .Columns(1).Text = "B=C+or-D"
            Try
                If CDbl(samRecord(5)) > CDbl(samRecord(4)) Then
                    .Columns(1).Text = "B=C-D"
                Else
                    .Columns(1).Text = "B=C+D"
                End If
            Catch
                .Columns(1).Text = "B=C+or-D"
            End Try
            ' Before the form is loaded, and when it is not working on a file, the headers show
            ' generic names. After that they show the entered rate, or dEIR to five decimals; for
            ' example, 0.0525 displays as "0.05250".
            If bIAmLoaded = False And bIamAfile = False Then
                .Columns(2).Text = "C=PriorF*Rate"
            Else
                .Columns(2).Text = "C=PriorF*" & Trim(TboxRate.Text)
            End If
            If dincome > dexpense Then
                .Columns(3).Text = "D=E-C"
            Else
                .Columns(3).Text = "D=C-E"
            End If
            If bIAmLoaded = False And bIamAfile = False Then
                .Columns(4).Text = "E=PriorH*EIR"
            Else
                .Columns(4).Text = "E=PriorH*" & Format(dEIR, "#0.00000")
            End If
            .Columns(5).Text = "F=PriorF-(B-C)"
            .Columns(6).Text = "G=PriorG-D"
            If dexpense > dincome Then
                .Columns(7).Text = "H=F+G"
            Else
                .Columns(7).Text = "H=F-G"
            End If
        End With
        Dim vLVitem As ListViewItem = New ListViewItem("Activity") : With vLVitem
            .SubItems.Add("Days---------------")
            .SubItems.Add("C")
            .SubItems.Add("D")
            .SubItems.Add("E")
            .SubItems.Add("F")
            .SubItems.Add("G")
            .SubItems.Add("H")
        End With
        Dim svm As String
        ' The extra ID row from samRecord(30) appears only when reports opened the form.
        If bIWasCalledByReports = True Then
            vLVitem = New ListViewItem("ID " & samRecord(30)) : With vLVitem
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
            End With
            ModInvokeListViewAddItem(ListView1, vLVitem)
        End If

        svm = "Discount"
        Try
            If CDbl(samRecord(5)) > CDbl(samRecord(4)) Then svm = "Premium"
        Catch
            svm = "Discount"
        End Try
        vLVitem = New ListViewItem("Accrual days,") : With vLVitem
            .SubItems.Add("Interest")
            .SubItems.Add("Interest at")
            .SubItems.Add(svm)
            .SubItems.Add("Interest at")
            .SubItems.Add("Remaining")
            .SubItems.Add(svm)
            .SubItems.Add("Book")
        End With
        ModInvokeListViewAddItem(ListView1, vLVitem)

        vLVitem = New ListViewItem("Month'Year") : With vLVitem
            Try
                If CDbl(samRecord(5)) > CDbl(samRecord(4)) Then
                    .SubItems.Add("minus Premium")
                Else
                    .SubItems.Add("plus Discount")
                End If
            Catch
                .SubItems.Add("")
            End Try
            .SubItems.Add("Coupon rate")
            .SubItems.Add("Amortization")
            .SubItems.Add("Effective rate")
            .SubItems.Add("Par")
            .SubItems.Add("Balance")
            .SubItems.Add("Value")
        End With
        ModInvokeListViewAddItem(ListView1, vLVitem)
        ' Report widths are computed only during the first setup, before bIAmLoaded is set.
        If bIAmLoaded = False Then
            imRVWidthReportNumber = 1
            modLVsubgetReportWidths(ListView1)
        End If
    End Sub

End Class
