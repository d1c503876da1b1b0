' Sets up a bond effective-interest schedule form: the Load handler sizes and arranges controls,
' builds the function-key labels, menu and tooltips, relabels inputs from shared flags and
' samRecord slots, then initializes data and, when called from another screen, fills the list view
' straight away. The key, context-menu and mouse handlers all send the user's choice to the same
' btnfN_Click, pdf_Click, psubEscape or psubF1 routines. Load order matters: alMLVColumnNames and
' the labels must be ready before psubInitialize. The cross-app block needs psubInitialize to have
' run, and bIAmLoaded is set only after every setup step.
Imports System.IO
Imports System.ComponentModel
Imports System.Drawing.Printing

Partial Public Class FormVALREREL71Bonds
    Inherits MasterForm

    ''' <summary>
    ''' Runs once when the form loads; later steps depend on fields set earlier in this same
    ''' routine, so statements should not be reordered casually.
    ''' </summary>
    Private Sub FormVALREREL71Bonds_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = samCompanies(imCompanyNumber, 4)
        qsubSetFormSizes(Me)
        salPage = New ArrayList
        ' Every control now on the form is passed to ModForm.qsubSetControls in one ArrayList;
        ' salPage is replaced with an empty list afterwards so the page list starts empty.
        salPage.AddRange(Me.Controls)
        Call ModForm.qsubSetControls(salPage)
        salPage = New ArrayList
        ' Keeps a copy of the iMyFormHeight value as it stands after qsubSetFormSizes has run.
        iKeepMyFormHeight = iMyFormHeight

        psubMyMainMenu()

        '____________________
        Dim iMenuHeight As Integer = 0
        ' The vertical offset applies only when the 2019 menu strip is in use and ModForm reports
        ' no live thread; the extra 1 leaves a pixel gap. Example: a 24-pixel strip gives
        ' iMenuHeight 25, and RTB1 and the moved rows shift down by 25.
        If bmUse2019MenuStrip And Not ModForm.qfunIsEitherThreadAlive Then
            iMenuHeight = menustrip1.Height + 1
        End If
        '____________________

        RTB1.Top = RTB1.Top + iMenuHeight

        alMLVColumnNames = New ArrayList  'must initialize before Initialize

        ' Panel1 sits 2 pixels below RTB1 and fills the rest of iMyFormHeight less a 4-pixel
        ' margin. Example: RTB1 top 25, height 200 gives Panel1.Top 227, and with iMyFormHeight
        ' 700 its height is 700 - 231 = 469.
        With Panel1
            .Top = RTB1.Top + RTB1.Height + 2
            .Height = iMyFormHeight - (Panel1.Top + 4)
        End With

        ' Everything from here to the matching End If, including the row and menu-height shifts,
        ' runs only when qfunWin7 returns True; otherwise only RTB1 and Panel1 were moved above.
        If qfunWin7() Then
            ' Function-key labels are chained left to right with 10-pixel gaps. Example: with F1
            ' at left L, F2 lands at L+160, F3 at L+320, F6 at L+480 (width 110), and F5 at L+600.
            ' F9 and F8 are each 140 wide and placed flush, with no gap.
            LabelF1.Width = 150
            LabelF2.Width = LabelF1.Width
            LabelF2.Left = LabelF1.Left + LabelF1.Width + 10
            LabelF3.Width = LabelF1.Width
            LabelF3.Left = LabelF2.Left + LabelF2.Width + 10
            LabelF6.Width = 110
            LabelF6.Left = LabelF3.Left + LabelF3.Width + 10
            LabelF5.Width = LabelF6.Width
            LabelF5.Left = LabelF6.Left + LabelF6.Width + 10
            LabelF9.Width = LabelF5.Width + 30
            LabelF9.Top = LabelF5.Top
            LabelF9.Left = LabelF5.Left + LabelF5.Width
            LabelF8.Width = LabelF5.Width + 30
            LabelF8.Top = LabelF5.Top
            LabelF8.Left = LabelF9.Left + LabelF9.Width
            LabelF4.Width = LabelF1.Width

            ' Shared caption width for every input row, so all text boxes start in one column.
            Dim i2wide As Integer = 150

            LabelPrincipal.Width = i2wide
            LabelRate.Width = i2wide
            LabelPayment.Width = i2wide
            LabelTerm.Width = i2wide
            LabelIncome.Width = i2wide
            LblNewCallDate.Width = i2wide
            LblNewCallPrice.Width = i2wide
            LabelConvertibleDate.Width = i2wide
            LabelConvertibleRate.Width = i2wide
            LabelCallDate.Width = i2wide
            LabelAnyDueDate.Width = i2wide
            LabelPurchasedInterest.Width = i2wide
            LabelCalculated.Width = i2wide

            Label5.Width = i2wide
            Label6.Width = i2wide
            Label10.Width = i2wide
            Label11.Width = i2wide
            Label12.Width = i2wide
            Label13.Width = i2wide
            Label8.Width = i2wide
            Label9.Width = i2wide
            Label7.Width = i2wide

            ' Hint labels get plain English wording unless modCultureIsOurCulture is set.
            ' LabelAnyDueDate2 copies Label7, so it must be assigned after Label7.
            If Not modCultureIsOurCulture Then
                LabelCalculated.Text = "Required"
                Label5.Text = "Required or 0"
                Label6.Text = "Required Dollars or Percent"
                Label13.Text = "blank or Dollars or Percent"
                Label9.Text = "blank or new Rate"
                Label10.Text = "Date required"
                Label11.Text = "Date required"
                Label12.Text = "blank or Date"
                Label8.Text = "blank or Date"
                Label7.Text = "blank or Date"
                LabelAnyDueDate2.Text = Label7.Text
            End If

            ' Each row puts its caption at x 0, its text box i2left pixels to the right, and its
            ' hint label at LabelCalculated.Left. Example: a 120-wide TboxPrincipal gives text
            ' boxes at 154 and hints at 154 + 120 + 4 = 278.
            Dim i2left As Integer = 4

            LabelPrincipal.Left = 0
            TboxPrincipal.Left = LabelPrincipal.Left + LabelPrincipal.Width + i2left
            LabelInput.Left = TboxPrincipal.Left
            ' LabelCalculated.Left is the anchor that every later hint label copies, so this line
            ' must come before those rows.
            LabelCalculated.Left = TboxPrincipal.Left + TboxPrincipal.Width + i2left
            Label14.Left = LabelCalculated.Left

            LabelRate.Left = 0
            TboxRate.Left = LabelRate.Left + LabelRate.Width + i2left
            Label5.Left = LabelCalculated.Left

            LabelPayment.Left = 0
            TboxPayment.Left = LabelPayment.Left + LabelPayment.Width + i2left
            Label6.Left = LabelCalculated.Left

            LabelTerm.Left = 0
            TboxTerm.Left = LabelTerm.Left + LabelTerm.Width + i2left
            Label10.Left = LabelCalculated.Left

            LabelIncome.Left = 0
            TboxIncome.Left = LabelIncome.Left + LabelIncome.Width + i2left
            Label11.Left = LabelCalculated.Left

            LblNewCallDate.Left = 0
            TboxNewCallDate.Left = LblNewCallDate.Left + LblNewCallDate.Width + i2left
            Label12.Left = LabelCalculated.Left

            LblNewCallPrice.Left = 0
            TboxNewCallPrice.Left = LblNewCallPrice.Left + LblNewCallPrice.Width + i2left
            Label13.Left = LabelCalculated.Left

            LabelConvertibleDate.Left = 0
            TBoxConvertibleDate.Left = LabelConvertibleDate.Left + LabelConvertibleDate.Width + i2left
            Label8.Left = LabelCalculated.Left

            LabelConvertibleRate.Left = 0
            TBoxConvertibleRate.Left = LabelConvertibleRate.Left + LabelConvertibleRate.Width + i2left
            Label9.Left = LabelCalculated.Left

            LabelCallDate.Left = 0
            TBoxCallDate.Left = LabelCallDate.Left + LabelCallDate.Width + i2left
            Label7.Left = LabelCalculated.Left

            LabelAnyDueDate.Left = 0
            TBoxAnyDueDate.Left = LabelAnyDueDate.Left + LabelAnyDueDate.Width + i2left
            LabelAnyDueDate2.Left = LabelCalculated.Left
            ' The payments-per-year combo follows the due-date hint with a 2-pixel gap, and its
            ' caption follows the combo with 4 pixels.
            CBPaymentsPerYear.Left = LabelAnyDueDate2.Left + LabelAnyDueDate2.Width + 2
            LabelPaymentsPerYear.Left = CBPaymentsPerYear.Left + CBPaymentsPerYear.Width + 4

            LabelPurchasedInterest.Left = 0
            TBoxPurchasedInterest.Left = LabelPurchasedInterest.Left + LabelPurchasedInterest.Width + i2left
            LabelPurchasedinterest2.Left = LabelCalculated.Left

            ' Each row moves down by the menu height so the menu strip does not cover it. With
            ' iMenuHeight 0 these lines change nothing.
            LabelPrincipal.Top = LabelPrincipal.Top + iMenuHeight
            TboxPrincipal.Top = TboxPrincipal.Top + iMenuHeight
            LabelInput.Top = LabelInput.Top + iMenuHeight
            LabelCalculated.Top = LabelCalculated.Top + iMenuHeight
            Label14.Top = Label14.Top + iMenuHeight

            LabelRate.Top = LabelRate.Top + iMenuHeight
            TboxRate.Top = TboxRate.Top + iMenuHeight
            Label5.Top = Label5.Top + iMenuHeight

            LabelPayment.Top = LabelPayment.Top + iMenuHeight
            TboxPayment.Top = TboxPayment.Top + iMenuHeight
            Label6.Top = Label6.Top + iMenuHeight

            LabelTerm.Top = LabelTerm.Top + iMenuHeight
            TboxTerm.Top = TboxTerm.Top + iMenuHeight
            Label10.Top = Label10.Top + iMenuHeight

            LabelIncome.Top = LabelIncome.Top + iMenuHeight
            TboxIncome.Top = TboxIncome.Top + iMenuHeight
            Label11.Top = Label11.Top + iMenuHeight

            LblNewCallDate.Top = LblNewCallDate.Top + iMenuHeight
            TboxNewCallDate.Top = TboxNewCallDate.Top + iMenuHeight
            Label12.Top = Label12.Top + iMenuHeight

            LblNewCallPrice.Top = LblNewCallPrice.Top + iMenuHeight
            TboxNewCallPrice.Top = TboxNewCallPrice.Top + iMenuHeight
            Label13.Top = Label13.Top + iMenuHeight

            LabelConvertibleDate.Top = LabelConvertibleDate.Top + iMenuHeight
            TBoxConvertibleDate.Top = TBoxConvertibleDate.Top + iMenuHeight
            Label8.Top = Label8.Top + iMenuHeight

            LabelConvertibleRate.Top = LabelConvertibleRate.Top + iMenuHeight
            TBoxConvertibleRate.Top = TBoxConvertibleRate.Top + iMenuHeight
            Label9.Top = Label9.Top + iMenuHeight

            LabelCallDate.Top = LabelCallDate.Top + iMenuHeight
            TBoxCallDate.Top = TBoxCallDate.Top + iMenuHeight
            Label7.Top = Label7.Top + iMenuHeight

            LabelAnyDueDate.Top = LabelAnyDueDate.Top + iMenuHeight
            TBoxAnyDueDate.Top = TBoxAnyDueDate.Top + iMenuHeight
            LabelAnyDueDate2.Top = LabelAnyDueDate2.Top + iMenuHeight
            CBPaymentsPerYear.Top = CBPaymentsPerYear.Top + iMenuHeight
            LabelPaymentsPerYear.Top = LabelPaymentsPerYear.Top + iMenuHeight

            LabelPurchasedInterest.Top = LabelPurchasedInterest.Top + iMenuHeight
            TBoxPurchasedInterest.Top = TBoxPurchasedInterest.Top + iMenuHeight
            LabelPurchasedinterest2.Top = LabelPurchasedinterest2.Top + iMenuHeight

            ' In Par2 mode the purchased-interest row is hidden: caption, box and hint.
            If bmVALRERELPar2 Then
                LabelPurchasedInterest.Visible = False
                TBoxPurchasedInterest.Visible = False
                LabelPurchasedinterest2.Visible = False
            End If


            ' Right-hand controls move 100 pixels right to clear the wider caption column. RTB1
            ' moves right too, but its Top already took the menu offset above, so it is not
            ' shifted down again here.
            Dim iLeft2 As Integer = 100

            LabelClick.Left = LabelClick.Left + iLeft2
            BtnDisplay.Left = BtnDisplay.Left + iLeft2
            Label2.Left = Label2.Left + iLeft2
            TboxEIRC.Left = TboxEIRC.Left + iLeft2
            Label4.Left = Label4.Left + iLeft2
            TBoxOverride.Left = TBoxOverride.Left + iLeft2
            GroupBox2.Left = GroupBox2.Left + iLeft2
            GroupBoxTotals.Left = GroupBoxTotals.Left + iLeft2
            RTB1.Left = RTB1.Left + iLeft2

            LabelClick.Top = LabelClick.Top + iMenuHeight
            BtnDisplay.Top = BtnDisplay.Top + iMenuHeight
            Label2.Top = Label2.Top + iMenuHeight
            TboxEIRC.Top = TboxEIRC.Top + iMenuHeight
            Label4.Top = Label4.Top + iMenuHeight
            TBoxOverride.Top = TBoxOverride.Top + iMenuHeight
            GroupBox2.Top = GroupBox2.Top + iMenuHeight
            GroupBoxTotals.Top = GroupBoxTotals.Top + iMenuHeight


        End If

        ' Function-key labels in the order they are passed to modLabelInit and, at the end of
        ' Load, to ModForm.qsubMoveCursor. The list order is not their left-to-right screen order.
        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelF1)
            .Add(LabelF2)
            .Add(LabelF3)
            .Add(LabelF5)
            .Add(LabelF4)
            .Add(LabelF9)
            .Add(LabelF8)

            .Add(LabelF6)
        End With

        For i = 0 To alMoveCursorArray.Count - 1
            Dim obj As Label = alMoveCursorArray(i)
            ' Each label's own trimmed text is passed as the caption argument.
            modLabelInit(obj, 0, True, Trim(obj.Text), "", True)
        Next
        ' F6 is hidden after initialization; because KeyDown tests Visible, the F6 key does
        ' nothing while it stays hidden.
        LabelF6.Visible = False

        With ToolTip1
            .SetToolTip(LabelF1, " Opens the larger Help screen with option to print. ")
            .SetToolTip(TboxPrincipal, " The face value of the instrument. ")
            .SetToolTip(TboxRate, " The rate at which interest on Par is being paid. ")
            .SetToolTip(TboxPayment, " Price, as actual amount in dollars and cents or percentage of Par. ")
            .SetToolTip(TboxTerm, " Begin calculations.  Interest is calculated from and including this date. ")
            .SetToolTip(TboxIncome, " End calculations.  Interest is calculated TO, not through, this date. ")

            .SetToolTip(BtnEIR, " Click to calculate effective interest rate. ")
            .SetToolTip(BtnDisplay, " Click to calculate effective rate and update the schedule. ")
            .SetToolTip(GroupBox2, " Select days in year by clicking a button. ")

            .SetToolTip(LabelF2, " Click to print preview 2 schedules:  Premium and Discount schedule, then Coupon Interest schedule. ")
            .SetToolTip(LabelF3, " Click to copy the schedule for pasting elsewhere, such as Excel. ")
            ' smFeed joins the two parts of the tooltip text.
            .SetToolTip(LabelF8, " Click to generate .xlsx file and open for viewing in Excel. " & smFeed & " Do ""File, save as"" to retain file data. ")
            .SetToolTip(LabelF9, " Click to generate .pdf file and open for viewing in Adobe. " & smFeed & " Do ""File, save as"" to retain file data. ")

            .SetToolTip(TBoxCallDate, " Normally blank.  Otherwise, a date in this box terminates amortization or accretion earlier than the Maturity (or a Call) date. ")
            .SetToolTip(TBoxConvertibleDate, " If a Convertible bond, this is the date on which the new Convertible Rate will be used. ")
            .SetToolTip(TBoxConvertibleRate, " If a Convertible bond, enter a new rate to become effective on the Convertible Rate Date and be used to calculate a Column F Constant Rate. ")
            .SetToolTip(TboxNewCallDate, "Normally blank.  Otherwise, a date in this box overrides the Maturity date. ")
            .SetToolTip(TboxNewCallPrice, "Normally blank.  Otherwise, the schedule will retain the difference between Par and Call Price in Cost Basis. ")
            .SetToolTip(TBoxAnyDueDate, "Any known coupon payment due date. ")
            .SetToolTip(CBPaymentsPerYear, "Number of coupon payments each year.  If every 6 months, select 2. ")
            .SetToolTip(TBoxPurchasedInterest, "Not required.  If present will be included with the first coupon payment. ")

            .SetToolTip(LabelF4, " Click to close this screen. ")

            .SetToolTip(LabelF5, " Save input data for next time. ")
            .SetToolTip(LabelF6, " View data on a graph. ")
            .SetToolTip(TBoxOverride, " See documentation at the right side of screen. ")

            .SetToolTip(DP1, " Click dropdown to set Begin date. ")
            .SetToolTip(DP2, " Click dropdown to set Maturity date. ")

            .SetToolTip(CB1, " If checked, shedule provides Quarterly and Annual totals. ")
            .SetToolTip(CB2, " If checked, shedule provides Annual totals. ")
            .SetToolTip(LabelFiscal, " Click dropdown to set fiscal year ending month for Quarterly and Annual totals. ")
            ' The combo reuses the fiscal label's tooltip text, so the two stay identical; this
            ' line must follow the LabelFiscal line.
            .SetToolTip(CBFiscalMonth, ToolTip1.GetToolTip(LabelFiscal))

            .SetToolTip(CBTotalsOnly, " If checked, monthly rows will not be displayed ")

            .SetToolTip(Me, " For information about input values and other questions, " & smFeed & " view the white box in the upper right corner. " & smFeed & " Click or press F1 to expand the view. ")
            .SetToolTip(RTB1, " Click or press F1 to expand this area. ")

        End With

        ' F9 is hidden as well, so the F9 key and the Adobe menu item are both inactive until
        ' something makes it visible.
        LabelF9.Visible = False

        ' For "171" and "271" the payment row is relabeled, and SetToolTip overwrites the tooltips
        ' set above. Any other value keeps the default price wording.
        Select Case smUSCchoice
            Case Is = "171"
                LabelPayment.Text = "Issue costs"
                Label6.Text = "500   95.45"
                ToolTip1.SetToolTip(TboxPayment, " Issue costs in dollars and cents. ")
                LabelTerm.Text = "Issue date"
                ToolTip1.SetToolTip(TboxTerm, " Date to begin amortizing issue costs. ")
                LabelCallDate.Text = "Early Call date"
                ToolTip1.SetToolTip(TBoxCallDate, " An early call or redemption date. ")

            Case Is = "271"
                LabelPayment.Text = "Acquisition costs"
                Label6.Text = "500   95.45"
                ToolTip1.SetToolTip(TboxPayment, " Acquisition costs in dollars and cents. ")
        End Select

        ' A non-empty slot 53 chooses the import mode. A "COST" prefix is stripped (for example
        ' "COSTabc" becomes "abc") and marks issue costs, with slot 54 shown in the caption. Any
        ' other value marks an original-issue import.
        If samRecord(53) <> "" Then
            If samRecord(53).Substring(0, 4) = "COST" Then
                samRecord(53) = samRecord(53).Substring(4)
                LabelPayment.Text = "Par - Issue Cost of " & samRecord(54)
                LabelTerm.Text = "Issue Cost begin date"
                bImportRecordisIssueCosts = True
            Else
                LabelPayment.Text = "Originally Issued at"
                LabelTerm.Text = "Originally Issued on"
                bImportRecordisOID = True
            End If
        End If

        ' Called after the captions, flags and alMLVColumnNames above are set.
        Call psubInitialize()

        ' Straight-line and Par2 modes have no override: it is hidden and its text cleared so no
        ' stale value is read.
        If bmVALREREL72DoingStraightLine Or bmVALRERELPar2 Then
            Label4.Visible = False
            TBoxOverride.Text = ""
            TBoxOverride.Visible = False
        End If

        ' ListView1 is the only control registered before the font-size routine runs.
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        ' When opened from another screen, values are copied between samRecord slots, then parsed
        ' with CDbl, so each parsed slot must hold a number. The flag is cleared at the end, so
        ' this block runs once per request.
        If bmUSCcrossapp Then
            bDoingAConvertibleBond = False
            samRecord(37) = samRecord(71) 'new conv rate date
            samRecord(38) = samRecord(72) 'number of days
            ' A convertible bond is assumed only when the copied conversion date in slot 37 is
            ' non-empty.
            If samRecord(37) <> "" Then bDoingAConvertibleBond = True
            dConstantRate = CDbl(samRecord(39))
            samRecord(1) = samRecord(40) 'interest rate for EIR
            dnoterate = CDbl(samRecord(1))
            dprincipal = CDbl(samRecord(2))
            dincome = CDbl(samRecord(4))
            dexpense = CDbl(samRecord(5))
            ddeferral = CDbl(samRecord(8))

            ' Adjusted principal is principal plus expense minus income. Example: 100000 + 500 -
            ' 2000 = 98500, stored in slot 29 as "98,500.00".
            dadjustedprincipal = dprincipal + dexpense - dincome
            samRecord(29) = Format(dadjustedprincipal, "#,##0.00")
            samRecord(16) = samRecord(34) 'get original eir from the register
            dEIR = CDbl(samRecord(16))
            ' The override is zeroed so the register's original EIR in slot 16 is the rate used.
            dEIRoverride = 0
            bIWasCalledByReports = True
            ' In Par2 mode the rate is recalculated before the list view is filled.
            If bmVALRERELPar2 Then modfunFASBBondCalculateRate()
            psubFillListView()
            bmUSCcrossapp = False
        End If

        ' If alVALREREL72ReportViewBondKeys is Nothing, the exception is swallowed and the window keeps
        ' its designer state and size.
        Try
            ' An empty key list opens the window maximized; otherwise it opens at normal size, 830
            ' pixels wide.
            If alVALREREL72ReportViewBondKeys.Count = 0 Then
                Me.WindowState = FormWindowState.Maximized
            Else
                Me.WindowState = FormWindowState.Normal
                Me.Width = 830
            End If
        Catch ex As Exception

        End Try

        ' For a short file the principal is locked and focus starts on the rate box.
        If bShortFile Then
            TboxPrincipal.ReadOnly = True
            TboxRate.Focus()
        End If


        ' Set only after every setup step above has run.
        bIAmLoaded = True

        Me.Cursor = Cursors.Default

        ' Receives the label list built above, in the same order.
        Call ModForm.qsubMoveCursor(alMoveCursorArray)

    End Sub

    ''' <summary>
    ''' The pressed key is stored in smKeyDown. Each function key runs its handler only while the
    ''' matching label is visible; F7 checks BtnDisplay instead, and F9 calls pdf_Click.
    ''' </summary>
    Private Sub FormJournalPaste_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        smKeyDown = e.KeyCode

        Select Case smKeyDown

            Case Is = Keys.Escape
                psubEscape()

            Case Is = Keys.F1
                psubF1()

            Case Is = Keys.F2
                If LabelF2.Visible Then
                    Dim ea As New System.EventArgs
                    btnf2_Click(sender, ea)
                End If

            Case Is = Keys.F3
                If LabelF3.Visible Then
                    Dim ea As New System.EventArgs
                    btnf3_Click(sender, ea)
                End If

            Case Is = Keys.C
                ' Checks only that the Control bit is set, so Ctrl+Shift+C also copies. A plain C
                ' press without Control does nothing here.
                If (ModifierKeys And Keys.Control) = Keys.Control Then  ' <-- The "And" operator is a bitwise operator, too!

                    If LabelF3.Visible Then
                        Dim ea As New System.EventArgs
                        btnf3_Click(sender, ea)
                    End If

                End If

            Case Is = Keys.F4
                If LabelF4.Visible Then
                    Dim ea As New System.EventArgs
                    btnf4_Click(sender, ea)
                End If

            Case Is = Keys.F5
                If LabelF5.Visible Then
                    Dim ea As New System.EventArgs
                    btnf5_Click(sender, ea)
                End If

            Case Is = Keys.F6
                If LabelF6.Visible Then
                    Dim ea As New System.EventArgs
                    btnf6_Click(sender, ea)
                End If

            Case Is = Keys.F7
                If BtnDisplay.Visible Then
                    Dim ea As New System.EventArgs
                    btnf7_Click(sender, ea)
                End If
            Case Is = Keys.F8
                If LabelF8.Visible Then
                    Dim ea As New System.EventArgs
                    btnf8_Click(sender, ea)
                End If

            Case Is = Keys.F9
                If LabelF9.Visible Then
                    Dim ea As New System.EventArgs
                    pdf_Click(sender, ea)
                End If


        End Select
    End Sub

    ''' <summary>
    ''' The menu is rebuilt on each popup so its items reflect the current Enabled and Visible
    ''' state.
    ''' </summary>
    Private Sub ContextMenu1_Popup(sender As Object, e As EventArgs) Handles ContextMenu1.Popup

        Dim con As Control = ContextMenu1.SourceControl

        ' With no source control, or when RTB1 reports it was clicked, the menu is built as if
        ' RTB1 were the target.
        If con Is Nothing Then
            con = RTB1
        ElseIf qfunWasIClicked(RTB1) Then
            con = RTB1
        End If

        ' ContextMenu1 is emptied; a fresh con2 is filled, and both are then passed to
        ' qsubAreMenusIdentical.
        ContextMenu1.MenuItems.Clear()

        Dim con2 As New ContextMenu
        Dim bWasTextBox As Boolean = ModForm.qfunAmIABox(con)

        With con2.MenuItems
            ' The F1 caption is trimmed first and "F1" removed afterwards. Example: "F1 Help"
            ' becomes " Help".
            .Add(Trim(LabelF1.Text).Replace("F1", ""), AddressOf btnf1_Click)
            .Add("-")
            .Add(mMenuF2)
            .Add(mMenuF3)
            ' The Excel item's Enabled state copies mMenuF2.Enabled at the time of the popup.
            .Add("Populate Excel with schedule", AddressOf btnf8_Click).Enabled = mMenuF2.Enabled
            If LabelF9.Visible Then
                .Add("Populate Adobe with schedule", AddressOf pdf_Click)
            End If
            ' The graph item is left out in Par2 mode.
            If Not bmVALRERELPar2 Then
                .Add(mmenuF6)
            End If
            .Add("-")
            .Add(mMenuF5)

            If bWasTextBox Then       'must not do tmc for ListViews
                ' Any exception from adding the text-box items is swallowed, leaving the separator
                ' just added as the last item.
                Try
                    .Add("-")
                    QsubBoxMenuAddTo(con2)
                Catch
                End Try
            End If

        End With

        qsubAreMenusIdentical(ContextMenu1, con2)

    End Sub

    Private Sub LabelF4_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF4.MouseUp

        ' Only a left-button release closes the screen; right and middle releases are ignored.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim ea As New System.EventArgs
            btnf4_Click(sender, ea)
        End If
    End Sub
    ''' <summary>
    ''' F4, the F4 label and this handler all reach psubEscape, so closing behaviour lives in one
    ''' routine.
    ''' </summary>
    Private Sub btnf4_Click(sender As Object, e As EventArgs)
        psubEscape()
    End Sub

    Private Sub btnEscape_Click(sender As Object, e As EventArgs)

        psubEscape()

    End Sub
    ''' <summary>
    ''' Handler for the context menu's F1 entry; it takes the same psubF1 path as the F1 key.
    ''' </summary>
    Private Sub btnf1_Click(sender As Object, e As EventArgs)
        psubF1()
    End Sub
End Class
