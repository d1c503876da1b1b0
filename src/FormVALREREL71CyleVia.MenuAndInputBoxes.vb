' Builds this form's menu, loads the input text boxes and sets up the two-row header of the
' schedule list. psubInitialize hooks keyboard handlers onto the input boxes and then calls
' psubRefreshInput. psubRefreshInput fills the shared samRecord array from a presets file or from
' defaults and reads the totals and fiscal-month options from a second file. psubSetBoxes copies
' samRecord into the boxes and psubSetSamRecord copies the boxes back into it. psubMyMainMenu must
' run before psubRefreshInput, because that routine changes the menu items it creates.
#Region "Imports"
Imports System.Math
Imports System.Drawing.Color
Imports System.IO
#End Region

Partial Public Class FormVALREREL71CyleVia
    Inherits MasterForm
#Region "Variables Basic to this Form"
    Private bTotalsOnly As Boolean
    Private bImportRecordisOID As Boolean
    Private bImportRecordisIssueCosts As Boolean
    Private bShowAnnualTotals As Boolean
    ''' <summary>
    ''' Input boxes in the order Enter and the arrow keys move through them; slot 0 holds a
    ''' placeholder box that is never shown, so real boxes start at index 1.
    ''' </summary>
    Private alBoxes As ArrayList
    ''' <summary>
    ''' The box that last received focus, which psubGetNextBox and psubGetPriorBox use as their
    ''' starting point.
    ''' </summary>
    Private iCurrentBox As TextBox
    ''' <summary>
    ''' Month that ends the fiscal year; 12 unless the quarter settings file gives a number that
    ''' parses.
    ''' </summary>
    Private iEndingFiscalMonth As Integer
    Private bShowQuarterlyTotals As Boolean
    ''' <summary>
    ''' Path of the settings file that holds the totals option letter, the ending fiscal month and
    ''' the totals-only flag, in that order.
    ''' </summary>
    Private sQuarterFile As String
    Private bIWasCalledByReports As Boolean
    Private bIamAfile As Boolean
    Private mMenuF5 As MenuItem
    Private alMoveCursorArray As ArrayList
    Private bIAmLoaded As Boolean
    Private mMenuF2 As MenuItem
    Private mMenuF3 As MenuItem
    Private mMenuRefresh As MenuItem 'Refresh Input Data 
    Private mmenuF6 As New MenuItem("Assigned")
    ''' <summary>
    ''' Both are parsed from samRecord(20) and samRecord(21) at the end of psubSetSamRecord, for
    ''' example 12 payments and 360 days.
    ''' </summary>
    Private dpaymentsperyear As Double
    Private ddaysinyear As Double

    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
#End Region

#Region "Subs and Functions of this Form"

    ''' <summary>
    ''' Builds a new menu and then replaces MainMenu1's items with it; the first top-level entry
    ''' takes its caption from the first item of ModForm's main menu.
    ''' </summary>
    Private Sub psubMyMainMenu()
        Dim mymenu As New MainMenu
        With mymenu.MenuItems
            .Add(ModForm.MainMenu1.MenuItems.Item(0).Text) 'file, save, etc
            With mymenu.MenuItems(mymenu.MenuItems.Count - 1).MenuItems
                .Add("P&rint Preferences", AddressOf btnPrintPrefs_Click)
                .Add("Bond Settin&gs", AddressOf btnPrintPrefs_Click)
                .Add("-")
                ' Print, copy, graph, save and refresh start disabled; psubRefreshInput enables
                ' refresh only after a presets file is read without error, and it keeps save
                ' disabled.
                mMenuF2 = New MenuItem("&Print schedule", AddressOf btnf2_Click)
                mMenuF2.Enabled = False
                .Add(mMenuF2)
                mMenuF3 = New MenuItem("&Copy schedule", AddressOf btnf3_Click)
                mMenuF3.Enabled = False
                .Add(mMenuF3)
                mmenuF6 = New MenuItem("&Graph schedule", AddressOf btnf6_Click)
                mmenuF6.Enabled = False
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
                ' The marketing entries are added only when bmMarketing is set.
                If bmMarketing Then
                    .Add("-")
                    .Add("Marketing ....")
                    .Add("&Marketing Screen", AddressOf psubShowMarketing_click)
                End If
            End With
            .Add(WBarEdit)
            .Add("&View")
            With mymenu.MenuItems(mymenu.MenuItems.Count - 1).MenuItems
                .Add("&Font: Set display style and size", AddressOf qsubmenuLVFontFamily_Click)
                Dim q2 As New MenuItem("Font: &Size only")
                ' pfunModColorGetViewMenuFonts fills q2 with font entries, and its first entry is
                ' removed so that only the size choices remain.
                pfunModColorGetViewMenuFonts(q2)
                q2.MenuItems.RemoveAt(0)
                .Add(q2)
            End With
            .Add("&Help")
            With mymenu.MenuItems(mymenu.MenuItems.Count - 1).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")
                .Add("&Enlarge Help display", AddressOf btnf1_Click)
                .Add("-")
                ' The price entry appears only when the price link holds more than blanks.
                If Trim(smPricePageLink) <> "" Then
                    .Add("&Price", AddressOf qsubAboutHelp_Click)
                    .Add("-")
                End If
                .Add(WBarAbout)
            End With
        End With
        ' Clearing before the merge stops the new items from being added beside the old ones.
        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(mymenu)
    End Sub

    ''' <summary>
    ''' Opens the print preferences dialog under the "P" lock, and only when imError is 0 after
    ''' locking; the wait cursor is restored and the cursor moved whether or not the dialog opened.
    ''' </summary>
    Private Sub psubPrintPrefs()
        Cursor = Cursors.WaitCursor
        qsubLock("P")
        If imError = 0 Then
            Dim b2 As Form = New FormPrintPrefs
            Try
                b2.ShowDialog(Me)
            Catch ex As Exception
                ' The report carries both the error description and the full exception text,
                ' including its stack trace.
                Dim s As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                Dim s1 As String = "An error occurred trying to open " & _
                                   "(or while operating within) module: " & b2.Name & smFeed
                qsubInternalError(s1, s)
            Finally
                ' The dialog is disposed and the lock released even when the dialog throws; a
                ' failure during the refresh or unlock is swallowed so cleanup cannot raise a
                ' second error.
                b2.Dispose()
                Try
                    Refresh()
                    qsubUnLock("P")
                Catch
                End Try
            End Try
        End If
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sets up the form's display and keyboard navigation and then loads the input values; the list
    ''' headers are written before psubRefreshInput fills the boxes.
    ''' </summary>
    Private Sub psubInitialize()

        If smUSCchoice = "5" Then
        End If

        If smUSCchoice = "4" Then
            ' When smUSCchoice is "4", RB6 is hidden; it is the radio button that psubSetBoxes
            ' checks for a 365-day basis.
            RB6.Visible = False
        End If

        psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())

        psubSetLV1ColumnNames()
        psubSetDesiredBlank()
        TBoxDesired.Text = ""
        TBoxDesired.Visible = False

        Dim i1 As Integer
        Dim t1 As TextBox

        ' Only direct children of the form are scanned, and the type test matches TextBox exactly,
        ' so boxes inside containers and subclasses of TextBox get no KeyPress handler.
        For i1 = 0 To Controls.Count - 1
            Dim o As Object = Controls.Item(i1)
            If o.GetType() Is GetType(System.Windows.Forms.TextBox) Then
                Try
                    AddHandler DirectCast(o, TextBox).KeyPress, AddressOf qsubWin7TextBoxKeyPress
                Catch
                End Try
            End If
        Next

        alBoxes = New ArrayList
        ' The placeholder at index 0 lets box positions match imCurrent, which TB1_Enter sets from
        ' the list index.
        t1 = New TextBox
        With alBoxes
            .Add(t1)
            .Add(TboxPrincipal)
            .Add(TboxRate)
            .Add(TboxTerm)
            .Add(TboxIncome)
            .Add(TboxNewCallDate)
            .Add(TboxNewCallPrice)
            .Add(TBoxConvertibleDate)
            .Add(TBoxConvertibleRate)
            .Add(TBoxCallDate)
        End With

        ' Handlers start at index 1, so the placeholder box never takes part in navigation.
        For i1 = 1 To alBoxes.Count - 1
            AddHandler DirectCast(alBoxes.Item(i1), TextBox).Enter, AddressOf TB1_Enter
            AddHandler DirectCast(alBoxes.Item(i1), TextBox).Enter, AddressOf TB1_Leave
            AddHandler DirectCast(alBoxes.Item(i1), TextBox).KeyDown, AddressOf MyBoxes_KeyDown
        Next

        ' Runs last because it writes to the boxes and menu items set up above.
        psubRefreshInput()

    End Sub

    ''' <summary>
    ''' Records the entered box as current and selects all its text so typing replaces the old
    ''' value; a sender that is not in alBoxes gives index -1, the lookup throws, and focus moves to
    ''' RTB1.
    ''' </summary>
    Private Sub TB1_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            Dim i As Integer = alBoxes.IndexOf(sender)

            iCurrentBox = alBoxes.Item(i)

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
    ''' Key codes 13, 40 and 38 are the values of Enter, Down and Up in the Keys enumeration.
    ''' </summary>
    Private Sub MyBoxes_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        smKeyDown = e.KeyCode
        Select Case smKeyDown
            Case "13", "40"    'enter, downarrow
                psubGetNextBox()
            Case "38"   'uparrow
                psubGetPriorBox()
        End Select
    End Sub

    ''' <summary>
    ''' Moves focus forward with wrap-around: from index 9 (TBoxCallDate) it goes back to 1, and a
    ''' current box not in the list (index -1) becomes 0 and is then raised to 1.
    ''' </summary>
    Private Sub psubGetNextBox()
        Dim i As Integer = alBoxes.IndexOf(iCurrentBox)
        Try
            If i < alBoxes.Count - 1 Then
                i = i + 1
                If i < 1 Then i = 1
            Else
                i = 1
            End If
        Catch
            RTB1.Focus()
        End Try
        Try
            iCurrentBox = alBoxes.Item(i)
            iCurrentBox.Focus()
        Catch
            RTB1.Focus()
        End Try
    End Sub

    ''' <summary>
    ''' Moves focus back one box but stops at index 1 instead of wrapping; if the current box is not
    ''' in the list, index -1 throws on lookup and focus goes to RTB1.
    ''' </summary>
    Private Sub psubGetPriorBox()
        Dim i As Integer = alBoxes.IndexOf(iCurrentBox)
        Try
            If i > 1 Then
                i = i - 1
            End If
        Catch
            RTB1.Focus()
        End Try
        Try
            iCurrentBox = alBoxes.Item(i)
            iCurrentBox.Focus()
        Catch
            RTB1.Focus()
        End Try
    End Sub

    ''' <summary>
    ''' Restores inputs from the presets file, or from defaults when there is none, then applies the
    ''' display options from the quarter settings file before pushing everything into the boxes.
    ''' </summary>
    Private Sub psubRefreshInput()
        mMenuRefresh.Enabled = False

        If Not bmUSCcrossapp Then
            Dim dSPRINCIPAL As Double = 49200
            Dim sPRINCIPAL As String = "49,200.00"
            ' Outside the form's own culture the principal is shown as the plain number text of
            ' 49200, with no group separator, rather than "49,200.00".
            If modCultureIsOurCulture = False Then
                sPRINCIPAL = dSPRINCIPAL.ToString
                TboxPrincipal.Text = sPRINCIPAL
            End If

            ' Presets are not read when running on the web; refresh is enabled only if reading and
            ' unpacking finish without throwing.
            If File.Exists(smVALRERELPresets) And Not bmWeb Then
                Try
                    modUnpack(modDataFunReadAnyFile(smVALRERELPresets, "Input Data").Item(0))
                    mMenuRefresh.Enabled = True
                    ' A convertible rate of exactly "0.00000" is treated as empty so that it shows
                    ' as a blank box.
                    If samRecord(38) = "0.00000" Then samRecord(38) = ""
                Catch

                End Try
                If bShortFile Then samRecord(2) = sPRINCIPAL
            Else
                If bShortFile Then TboxPrincipal.Text = sPRINCIPAL
                Select Case smUSCchoice
                    Case "171"
                        TboxPayment.Text = "500.00"
                    Case "271"
                        TboxPayment.Text = "500.00"
                End Select
                TboxEIRC.Text = ""
                TBoxOverride.Text = ""

                RB2.Checked = True

                TboxTerm.Text = ShowAnyDate(smDate)

                'set date forward
                Dim sDay15 As String = smDate.Substring(0, 3) & "15" & smDate.Substring(5)
                TboxIncome.Text = ChangeDateToString(modAddTime(modGetDate(sDay15, True), 60, 1), False)

                ' Writes the defaults just placed in the boxes into samRecord, because
                ' psubSetBoxes below reads the boxes back from samRecord.
                psubSetSamRecord()

            End If
        End If

        ' These defaults (annual totals on, quarterly and totals-only off) remain whenever the
        ' settings file is missing, empty or fails to read.
        bTotalsOnly = False
        CBTotalsOnly.Checked = False
        CB1.Checked = False
        CB2.Checked = True
        bShowQuarterlyTotals = False
        bShowAnnualTotals = True

        Dim v As New ArrayList
        iEndingFiscalMonth = 12
        If bmWeb Then
            CB1.Checked = False
            bShowQuarterlyTotals = False
            CB2.Checked = True
            bShowAnnualTotals = True
        Else
            Try
                v = modDataFunReadAnyFile(sQuarterFile, "Input Data")
                If v.Count > 0 Then
                    ' "F" turns both quarterly and annual totals off, "A" shows annual only, and
                    ' "T" turns quarterly on while leaving annual as already set.
                    If CStr(v.Item(0)) = "F" Then
                        CB1.Checked = False
                        bShowQuarterlyTotals = False
                        CB2.Checked = False
                        bShowAnnualTotals = False
                    ElseIf CStr(v.Item(0)) = "A" Then
                        CB1.Checked = False
                        bShowQuarterlyTotals = False
                        CB2.Checked = True
                        bShowAnnualTotals = True
                    ElseIf CStr(v.Item(0)) = "T" Then
                        CB1.Checked = True
                        bShowQuarterlyTotals = True
                    End If
                End If
                If v.Count > 1 Then
                    Try
                        ' A second value that cannot be converted to an integer falls back to
                        ' month 12.
                        iEndingFiscalMonth = CInt(v.Item(1))
                    Catch
                        iEndingFiscalMonth = 12
                    End Try
                End If
                If v.Count > 2 Then
                    If CStr(v.Item(2)) = "T" Then
                        CBTotalsOnly.Checked = True
                        bTotalsOnly = True
                    End If
                End If

            Catch
            End Try
        End If
        CBFiscalMonth.Text = iEndingFiscalMonth
        psubSetBoxes()

        mMenuF5.Enabled = False
        LabelF5.Visible = False

        psubsetRB1text()
        psubsetRB3text()
    End Sub

    ''' <summary>
    ''' Copies samRecord into the input boxes; in cross-application mode the rate comes from slot 40
    ''' and the payment from slot 27, and dates pass through ShowAnyDate, while otherwise the raw
    ''' slots 1, 17 and so on are shown as stored.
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
            ' The convertible rate is shown only when a convertible date exists.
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
                ' A call price of 100.00 or 0.00 is shown as a blank box.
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
            ' If reading slot 43 or 44 throws, both new-call boxes stay blank from the lines
            ' above.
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

        ' The day basis "360" or anything unrecognised checks RB1, "365" checks RB6 and "366"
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

        ' For frequency "26" no radio button is changed; "4", "2" and "1" check RB3, RB4 and RB5,
        ' and any other value checks RB2.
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
            ' Each picker follows its box's text, or today's date when the text does not parse as
            ' a date.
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
    ''' Writes the boxes back to samRecord in the non-cross layout, using slots 1, 17 and 22, and
    ''' sets slots 14 and 5 to fixed values "1" and "0.00".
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
        ' Anything other than RB1 or RB6 is stored as a 366-day basis.
        If RB1.Checked = True Then
            samRecord(21) = "360"
        ElseIf RB6.Checked = True Then
            samRecord(21) = "365"
        Else
            samRecord(21) = "366"
        End If
        ' RB2 is forced on before the frequency is read, so slot 20 becomes "12" unless RB3, RB4
        ' or RB5 is also checked; later tests override earlier ones.
        If RB2.Checked = False Then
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

        ' Both conversions throw if the slots are not numeric; with RB2 and RB1 checked they give
        ' 12 and 360.
        dpaymentsperyear = CDbl(samRecord(20))
        ddaysinyear = CDbl(samRecord(21))
    End Sub

    ''' <summary>
    ''' Clears the list and writes its eight column captions, plus an optional report description
    ''' row and two header rows that together spell out what each column holds.
    ''' </summary>
    Private Sub psubSetLV1ColumnNames()

        samRecord(14) = "1" 'a coupon bond
        bFASBZERORATEOKAY = False
        ModInvokeListViewItemsClear(ListView1)

        With ListView1
            .Columns.Item(0).Text = "Activity"
            .Columns.Item(1).Text = "N/A"
            Try
                Dim dRate As Double = CDbl(samRecord(5))
                Dim dBasis As Double = CDbl(samRecord(4))
            Catch
            End Try
            ' Before loading, and when not reading a file, the formulas say "Coupon"; after that
            ' they show the rate text currently in TboxRate.
            If Not bIAmLoaded And Not bIamAfile Then
                .Columns.Item(2).Text = "C=Par*Coupon"
            Else
                .Columns.Item(2).Text = "C=Par*" & Trim(TboxRate.Text)
            End If
            .Columns.Item(3).Text = "D=E-C"
            If Not bIAmLoaded And Not bIamAfile Then
                .Columns.Item(4).Text = "E=PriorH*Coupon"
            Else
                .Columns.Item(4).Text = "E=PriorH*" & Trim(TboxRate.Text)
            End If

            .Columns.Item(5).Text = "F=Running E"
            .Columns.Item(6).Text = "G=Compounded"
            .Columns.Item(7).Text = "H=Prior H + G"
        End With

        Dim lvItem1 As ListViewItem
        lvItem1 = pfunLVNewWHITEFiller("")
        ' When called from reports, a row with the description from slot 30 and the code from slot
        ' 66 comes first, padded with seven blank subitems to fill all eight columns.
        If bIWasCalledByReports Then
            Dim sDescription As String = samRecord(30) & "  Code:" & samRecord(66)
            If bImportRecordisOID Then

            End If
            If bImportRecordisIssueCosts Then

            End If
            lvItem1 = pfunLVNewWHITEFiller(sDescription)
            With lvItem1
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
            End With

            ModInvokeListViewAddItem(ListView1, lvItem1)
        End If

        If smUSCchoice = "271" Then

        End If

        If smUSCchoice = "171" Then

        End If

        If bIAmLoaded Or bmUSCcrossapp Then  'can overwrite the set data from cross application

            Try
                If CDbl(samRecord(5)) > CDbl(samRecord(4)) Then
                    Try
                        Dim dCalled As Double = CDbl(samRecord(44))
                    Catch
                    End Try
                Else
                    Try
                        Dim dCalled As Double = CDbl(samRecord(44))
                    Catch
                    End Try
                End If
            Catch
            End Try

        End If

        Try
            If CDbl(samRecord(5)) = CDbl(samRecord(4)) AndAlso CDbl(samRecord(44)) <> 100 Then
                If bIAmLoaded Or bmUSCcrossapp Then
                    Dim dPercentCalled As Double = CDbl(samRecord(44))
                End If
            End If
        Catch
        End Try

        ' These two rows form a two-line caption under each column, for example "Interest on" over
        ' "Compounded Par".
        lvItem1 = pfunLVNewWHITEFiller("Accrual days,")
        With lvItem1
            .SubItems.Add("")
            .SubItems.Add("Coupon Interest")
            .SubItems.Add("Compound")
            .SubItems.Add("Interest on")
            .SubItems.Add("To Be")
            .SubItems.Add("Compounded")
            .SubItems.Add("Par +")

            If bmVALREREL72DoingStraightLine Then
            End If
        End With
        ModInvokeListViewAddItem(ListView1, lvItem1)

        lvItem1 = pfunLVNewWHITEFiller("Month'Year")
        With lvItem1
            .SubItems.Add("")
            .SubItems.Add("on Par")
            .SubItems.Add("Minus Coupon")
            .SubItems.Add("Compounded Par")
            .SubItems.Add("Compounded")
            .SubItems.Add("This Month")
            .SubItems.Add("Compounded")
        End With
        ModInvokeListViewAddItem(ListView1, lvItem1)

        ' Column widths are worked out under report number 26 only before the form has loaded, so
        ' later calls keep any widths already in use.
        If bIAmLoaded = False Then
            imRVWidthReportNumber = 26
            modLVsubgetReportWidths(ListView1)
        End If

    End Sub

#End Region

End Class
