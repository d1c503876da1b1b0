' Builds and drives an input form whose text boxes, radio buttons and date pickers are kept in
' step with the shared samRecord array, plus a two-row header for a schedule list view.
' psubInitialize wires keyboard navigation over an ordered box list and then calls
' psubRefreshInput, which loads presets or defaults, reads quarterly-total options and hands off
' to psubSetBoxes. psubSetBoxes copies samRecord into the controls and psubSetSamRecord copies
' them back, turning radio choices into day-count and frequency codes. psubSetLV1ColumnNames
' labels the list view as premium or discount by comparing samRecord(5) with samRecord(4).
Imports System.IO
Imports System.Math
Imports System.Drawing.Printing
Imports RENLAVO.ModDocumentation

Partial Public Class FormVALREREL48
    Inherits RENLAVO.MasterForm

    ''' <summary>
    ''' Ordered navigation list; slot 0 holds a placeholder TextBox that is not on the form, so real
    ''' boxes occupy indexes 1 to Count-1 and the up/down logic never moves below 1.
    ''' </summary>
    Private alBoxes As ArrayList
    ''' <summary>
    ''' Box last entered or moved to; psubGetNextBox and psubGetPriorBox locate it in alBoxes to
    ''' find their starting index.
    ''' </summary>
    Private iCurrentBox As TextBox
    ''' <summary>
    ''' Defaults to 12 in psubRefreshInput and is replaced by the second entry of sQuarterFile when
    ''' that entry parses as an integer.
    ''' </summary>
    Private iEndingFiscalMonth As Integer
    ''' <summary>
    ''' Mirrors CB1; it is cleared only when the first entry of sQuarterFile is "F".
    ''' </summary>
    Private bShowQuarterlyTotals As Boolean
    Private sQuarterFile As String
    Private bIWasCalledByReports As Boolean
    Private bIamAfile As Boolean
    ''' <summary>
    ''' The F2, F3, F5, F6 and refresh menu items are created disabled in psubMyMainMenu.
    ''' </summary>
    Private mMenuF5 As MenuItem
    Private alMoveCursorArray As ArrayList
    Private bIAmLoaded As Boolean
    Private mMenuF2 As MenuItem
    Private mMenuF3 As MenuItem
    Private mMenuRefresh As MenuItem
    Private mmenuF6 As MenuItem
    ''' <summary>
    ''' Set from samRecord(20) at the end of psubSetSamRecord, so it is one of 12, 4, 2 or 1.
    ''' </summary>
    Private dpaymentsperyear As Double
    ''' <summary>
    ''' Set from samRecord(21) at the end of psubSetSamRecord, so it is 360, 365 or 366.
    ''' </summary>
    Private ddaysinyear As Double
    ''' <summary>
    ''' dincome and dexpense are compared in psubSetLV1ColumnNames to choose the header of column 6.
    ''' </summary>
    Private dincome As Double
    Private dexpense As Double

    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView

    Private Sub psubMyMainMenu()
        Dim mm As New MainMenu
        Dim ddd As MenuItem

        With mm.MenuItems
            ' The first top-level menu copies its caption from the first item of the shared
            ' ModForm main menu.
            .Add(ModForm.MainMenu1.MenuItems(0).Text)
            With .Item(mm.MenuItems.Count - 1).MenuItems
                .Add("P&rint Preferences", AddressOf Me.btnPrintPrefs_Click)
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
                .Add("E&xit", AddressOf Me.btnEscape_Click)
                ' Marketing entries are appended only when the customer marketing flag is set.
                If ModCustomer.bmMarketing Then
                    .Add("-")
                    .Add("Marketing ....")
                    .Add("&Marketing Screen", AddressOf Me.psubShowMarketing_click)
                End If
            End With
            .Add(WBarEdit)
            With .Add("&View")
                With .MenuItems
                    .Add("&Font: Set display style and size", AddressOf Me.qsubmenuLVFontFamily_Click)
                    ddd = New MenuItem("Font: &Size only")
                    ' The size submenu is filled by the shared font helper and its first entry is
                    ' then removed.
                    pfunModColorGetViewMenuFonts(ddd)
                    ddd.MenuItems.RemoveAt(0)
                    .Add(ddd)
                End With
            End With

            With .Add("&Help")
                With .MenuItems
                    .Add(WBarHelpFiles)
                    .Add("-")
                    .Add("&Enlarge Help display", AddressOf Me.btnf1_Click)
                    .Add("-")
                    .Add(WBarAbout)
                End With
            End With
        End With
        ' The existing menu is emptied before merging, so only the items built here remain.
        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(mm)
    End Sub

    Private Sub psubPrintPrefs()
        Me.Cursor = Cursors.WaitCursor
        qsubLock("P")
        ' The dialog opens only when qsubLock leaves imError at 0; the cursor restore below runs
        ' either way.
        If imError = 0 Then
            Dim frmPrintPref As System.Windows.Forms.Form = New FormPrintPrefs
            Try
                frmPrintPref.ShowDialog(Me)
            Catch ex As Exception
                Dim smT As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                Dim smMsg2 As String = "An error occurred trying to open (or while operating within) module: " & frmPrintPref.Name & smFeed
                qsubInternalError(smMsg2, smT)
            Finally
                frmPrintPref.Dispose()
                ' Refresh and unlock failures are swallowed so disposal of the dialog always
                ' completes.
                Try
                    Me.Refresh()
                    qsubUnLock("P")
                Catch
                End Try
            End Try
        End If
        ModForm.qsubMoveCursor(alMoveCursorArray)

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub psubInitialize()
        ' A choice code of "4" hides the 365-day option.
        If smUSCchoice = "4" Then
            RB6.Visible = False
        End If
        psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text)

        psubSetLV1ColumnNames()
        psubSetDesiredBlank()
        TBoxDesired.Text = ""
        TBoxDesired.Visible = False
        Dim mycont As Control
        Dim iCon As Integer
        ' Only controls whose exact type is TextBox and that sit directly in Me.Controls get the
        ' KeyPress handler; boxes inside containers are not reached by this loop.
        For iCon = 0 To Me.Controls.Count - 1
            mycont = Me.Controls(iCon)
            If mycont.GetType Is GetType(TextBox) Then
                Try
                    AddHandler DirectCast(mycont, TextBox).KeyPress, AddressOf qsubWin7TextBoxKeyPress
                Catch
                End Try
            End If
        Next iCon
        alBoxes = New ArrayList
        Dim T1 As New TextBox
        With alBoxes
            .Add(T1)
            .Add(TboxPrincipal)
            .Add(TboxRate)
            .Add(TboxPayment)
            .Add(TboxTerm)
            .Add(TboxIncome)
            .Add(TBoxConvertibleDate)
            .Add(TBoxConvertibleRate)
            .Add(TBoxCallDate)
        End With
        ' Starts at 1 so the placeholder in slot 0 gets no handlers; each real box gets TB1_Enter
        ' and TB1_Leave on Enter and MyBoxes_KeyDown on KeyDown.
        For iCon = 1 To alBoxes.Count - 1
            AddHandler CType(alBoxes(iCon), TextBox).Enter, AddressOf TB1_Enter
            AddHandler CType(alBoxes(iCon), TextBox).Enter, AddressOf TB1_Leave
            AddHandler CType(alBoxes(iCon), TextBox).KeyDown, AddressOf MyBoxes_KeyDown
        Next iCon
        psubRefreshInput()
    End Sub

    Private Sub TB1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' A sender not in alBoxes gives -1, the indexer throws and focus falls back to RTB1.
            Dim index As Integer = alBoxes.IndexOf(sender)
            iCurrentBox = CType(alBoxes(index), TextBox)

            ' Publishes the box position to the shared imCurrent, then selects all text so typing
            ' replaces it.
            imCurrent = index
            iCurrentBox.SelectionStart = 0
            iCurrentBox.SelectionLength = Len(iCurrentBox.Text)

            Exit Sub
        Catch
            RTB1.Focus()
            Exit Sub
        End Try
    End Sub

    Private Sub TB1_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs)


    End Sub

    Private Sub MyBoxes_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' The key code is compared as its numeric text: 13 is Enter, 40 is Down and 38 is Up.
        smKeyDown = CStr(e.KeyCode)
        Select Case smKeyDown
            Case "13", "40"
                psubGetNextBox()
            Case "38"
                psubGetPriorBox()
        End Select
    End Sub

    Private Sub psubGetNextBox()
        Dim index As Integer = alBoxes.IndexOf(iCurrentBox)
        Try
            ' Wraps from the last box back to box 1; for example with nine entries, index 8
            ' becomes 1.
            If index < alBoxes.Count - 1 Then
                index += 1
                ' An unknown current box gives -1, which becomes 0 after the increment and is
                ' raised to 1, so focus lands on the first real box.
                If index < 1 Then
                    index = 1
                End If
            Else
                index = 1
            End If
        Catch x As Exception
            RTB1.Focus()
        End Try
        Try
            iCurrentBox = CType(alBoxes(index), TextBox)
            iCurrentBox.Focus()
        Catch
            RTB1.Focus()
            Exit Sub
        End Try
    End Sub

    Private Sub psubGetPriorBox()
        Dim index As Integer = alBoxes.IndexOf(iCurrentBox)
        Try
            ' Moves back without wrapping: index 1 stays 1; an unknown box keeps -1 and the
            ' indexer failure below sends focus to RTB1.
            If index > 1 Then
                index -= 1
            End If
        Catch x As Exception
            RTB1.Focus()
        End Try
        Try
            iCurrentBox = CType(alBoxes(index), TextBox)
            iCurrentBox.Focus()
        Catch
            RTB1.Focus()
            Exit Sub
        End Try
    End Sub
    Private Sub psubRefreshInput()
        mMenuRefresh.Enabled = False
        ' When the cross-application flag is set, samRecord is taken as already filled and no
        ' presets or defaults are loaded.
        If bmUSCcrossapp = False Then
            If File.Exists(smVALRERELPresets) Then

                Try
                    ' Only the first "Input Data" entry of the presets file is unpacked; any
                    ' failure leaves the refresh menu disabled and samRecord as it was.
                    modUnpack(CStr(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0)))
                    mMenuRefresh.Enabled = True
                    ' A stored convertible rate of "0.00000" is shown as blank.
                    If samRecord(38) = "0.00000" Then
                        samRecord(38) = ""
                    End If
                Catch
                End Try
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
                ' Keeps the first three and the last characters from position 5 of smDate and puts
                ' "15" between them, so a value shaped MM/DD/YYYY becomes MM/15/YYYY.
                Dim smDateT As String = smDate.Substring(0, 3) & "15" & smDate.Substring(5)
                TboxIncome.Text = ChangeDateToString(modAddTime(modGetDate(smDateT, True), 60, 1), False)
                TBoxConvertibleDate.Text = ChangeDateToString(modAddTime(modGetDate(smDateT, True), 24, 1), False)
                ' Pushes the defaults just written into the boxes back into samRecord before
                ' psubSetBoxes reads it.
                psubSetSamRecord()
            End If
        End If

        CB1.Checked = True
        bShowQuarterlyTotals = True
        Dim aloptions As New ArrayList
        iEndingFiscalMonth = 12
        ' Quarterly totals on and fiscal month 12 remain in force whenever the options file is
        ' missing, empty or unreadable.
        Try
            aloptions = modDataFunReadAnyFile(sQuarterFile, "Input Data")
            If aloptions.Count > 0 Then
                If CStr(aloptions(0)) = "F" Then
                    CB1.Checked = False
                    bShowQuarterlyTotals = False
                End If
            End If
            If aloptions.Count > 1 Then
                Try
                    iEndingFiscalMonth = CInt(aloptions(1))
                Catch
                    iEndingFiscalMonth = 12
                End Try
            End If
        Catch
        End Try
        CBFiscalMonth.Text = CStr(iEndingFiscalMonth)
        psubSetBoxes()
        ' Freshly loaded input counts as unchanged, so the save command and its label are turned
        ' off.
        mMenuF5.Enabled = False
        LabelF5.Visible = False
        psubsetRB1text()
        psubsetRB3text()
    End Sub

    Private Sub psubSetBoxes()
        TboxPrincipal.Text = samRecord(2)
        TboxRate.Text = samRecord(1)
        ' Cross-application records keep the rate in slot 40, the payment in slot 27 and dates
        ' that are reformatted through ShowAnyDate; otherwise the raw slots 1, 17, 3 and 22 are
        ' used.
        If bmUSCcrossapp Then
            TboxRate.Text = samRecord(40)
            TboxTerm.Text = ShowAnyDate(samRecord(3))
            TboxIncome.Text = ShowAnyDate(samRecord(22))
            TBoxOverride.Text = ""
            TboxPayment.Text = Trim(samRecord(27))
            Try
                TBoxCallDate.Text = ShowAnyDate(samRecord(31))
            Catch x As Exception
                TBoxCallDate.Text = ""
            End Try

            Try
                If Trim(samRecord(37)) <> "" Then
                    TBoxConvertibleDate.Text = ShowAnyDate(samRecord(37))
                Else
                    TBoxConvertibleDate.Text = ""
                End If
            Catch x As Exception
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
        TboxEIRC.Text = ""

        ' Day-count code maps 360 to RB1, 365 to RB6 and 366 to RB7; any other value falls back to
        ' RB1.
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
            ' A code of "26" leaves the frequency buttons as they are; any unlisted code,
            ' including "12", selects RB2.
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

        ' Date pickers follow the text boxes and show today when the text does not convert to a
        ' date.
        Try
            DP1.Value = CDate(TboxTerm.Text)
        Catch
            DP1.Value = Today
        End Try
        Try
            DP2.Value = CDate(TboxIncome.Text)
        Catch
            DP2.Value = Today
        End Try
        psubsetRB1text()
        psubsetRB3text()
    End Sub
    ''' <summary>
    ''' Reverse of psubSetBoxes, with fixed values written to slots 14 and 5 and the override and
    ''' EIRC boxes read back as well.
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

        ' Any state other than RB1 or RB6 checked, including none checked, is stored as 366.
        If RB1.Checked = True Then
            samRecord(21) = "360"
        ElseIf RB6.Checked = True Then
            samRecord(21) = "365"
        Else
            samRecord(21) = "366"
        End If

        ' Ensures one frequency is selected, so slot 20 always receives 12, 4, 2 or 1 and the CDbl
        ' below has a number to convert.
        If RB2.Checked = False And RB3.Checked = False And RB4.Checked = False And RB5.Checked = False Then
            RB2.Checked = True
        End If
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

        dpaymentsperyear = CDbl(samRecord(20))
        ddaysinyear = CDbl(samRecord(21))
    End Sub
    Private Sub psubSetLV1ColumnNames()
        ' Resets slot 14 and the shared zero-rate flag before the list view is cleared and
        ' relabelled.
        samRecord(14) = "1"
        bFASBZERORATEOKAY = False
        ModInvokeListViewItemsClear(ListView1)
        With ListView1
            .Columns(0).Text = "Activity"
            .Columns(1).Text = "B=C+or-D"
            Try
                ' samRecord(5) above samRecord(4) means premium; for example 102.00 against 100.00
                ' gives "B=C-D", while non-numeric values give the neutral "B=C+or-D".
                If CDbl(samRecord(5)) > CDbl(samRecord(4)) Then
                    .Columns(1).Text = "B=C-D"
                Else
                    .Columns(1).Text = "B=C+D"
                End If
            Catch
                .Columns(1).Text = "B=C+or-D"
            End Try

            ' The header shows the actual rate once the form is loaded or running from a file, and
            ' the placeholder "Coupon" before that.
            If (Not bIAmLoaded And Not bIamAfile) Then
                .Columns(2).Text = "C=Par*Coupon"
            Else
                .Columns(2).Text = "C=Par*" & Trim(TboxRate.Text)
            End If
            If dincome > dexpense Then
                .Columns(3).Text = "D"
            Else
                .Columns(3).Text = "D"
            End If
            If (Not bIAmLoaded And Not bIamAfile) Then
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

        Dim lvi As New ListViewItem("Activity")
        With lvi
            .SubItems.Add("Days---------------")
            .SubItems.Add("C")
            .SubItems.Add("D")
            .SubItems.Add("E")
            .SubItems.Add("F")
            .SubItems.Add("G")
        End With

        ' When opened from reports, a leading row shows the record ID from slot 30.
        If bIWasCalledByReports Then
            lvi = New ListViewItem("ID " & samRecord(30))
            With lvi
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                ModInvokeListViewAddItem(ListView1, lvi)
            End With
        End If

        Dim sText4 As String = "Discount"
        Dim sText5 As String = "Accretion"
        Try
            ' Uses the same premium test as the column headers, so both header rows agree on
            ' Premium/Amortization versus Discount/Accretion.
            If CDbl(samRecord(5)) > CDbl(samRecord(4)) Then
                sText4 = "Premium"
                sText5 = "Amortization"
            End If
        Catch
            sText4 = "Discount"
            sText5 = "Accretion"
        End Try

        lvi = New ListViewItem("Accrual days,")
        With lvi
            .SubItems.Add("Coupon Interest")
            .SubItems.Add("Interest at")
            .SubItems.Add(sText4)
            .SubItems.Add("Par")
            .SubItems.Add(sText4)
            .SubItems.Add("Book")
        End With
        ModInvokeListViewAddItem(ListView1, lvi)

        lvi = New ListViewItem("Month'Year")
        With lvi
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
            .SubItems.Add(sText5)
            .SubItems.Add(" ")
            .SubItems.Add("Balance")
            .SubItems.Add("Value")
        End With
        ModInvokeListViewAddItem(ListView1, lvi)
        ' Column widths are computed only before the form finishes loading, using report width
        ' number 1.
        If Not bIAmLoaded Then
            imRVWidthReportNumber = 1
            modLVsubgetReportWidths(ListView1)
        End If
    End Sub

End Class
