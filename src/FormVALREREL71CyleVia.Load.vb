' Sets up the bond schedule screen when it opens. It sizes and colours the form and lays out and
' labels the function keys, then adds the tooltips. Price and begin-date captions are reworded for
' issue-cost or original-issue imports, and psubInitialize is then called. When another part of
' the program hands over a register record (bmUSCcrossapp), its fields are copied into the working
' variables and the schedule is filled at once. The window state is chosen last, and the
' function-label list is passed to qsubMoveCursor.
Partial Public Class FormVALREREL71CyleVia

    ''' <summary>
    ''' Sets the screen up as its twin FormVALREREL71Bonds does: size and colours, the function
    ''' labels and their tips, the menus, then the input (psubInitialize fills the help and reads
    ''' the saved input or sets the defaults).
    ''' </summary>
    Private Sub FormVALREREL71CyleVia_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The caption comes from column 4 of the company table row for the current company.
        Me.Text = samCompanies(imCompanyNumber, 4)
        qsubSetFormSizes(Me)
        salPage = New ArrayList
        ' Every top-level control is passed through qsubSetControls. salPage is then replaced with
        ' an empty list, because the print and copy routines reuse it as their shared line buffer.
        salPage.AddRange(Me.Controls)
        Call ModForm.qsubSetControls(salPage)
        salPage = New ArrayList

        ' The screens panel is pinned to the form's top-left corner before the blue fade is
        ' painted across it.
        With PanelScreens
            .Top = 0
            .Left = 0
        End With
        psubModColorBlueFade(Me, PanelScreens)

        psubMyMainMenu()

        alMLVColumnNames = New ArrayList  'must initialize before Initialize
        ' The quarterly and annual totals choice and fiscal month are kept in this file.
        sQuarterFile = smVALRERELFilePath & "VALREREL-" & smUSCchoice & "More-" & imCompanyNumber & "Presets.txt"

        With Panel1
            ' Panel1 starts two pixels below the help box and stretches to four pixels above the
            ' form height set by qsubSetFormSizes.
            .Top = RTB1.Top + RTB1.Height + 2
            .Height = iMyFormHeight - (Panel1.Top + 4)
        End With

        ' Under qfunWin7 the labels are given fixed widths and placed left to right with 10-pixel
        ' gaps: F1, F2 and F3 at 150 pixels, then F6 and F5 at 110. F9 and F8 are 30 pixels wider
        ' than F5, sit on F5's row and butt directly against the label before them. LabelF4 only
        ' takes F1's width and keeps its designer position.
        If qfunWin7() Then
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
        End If

        ' This order is the order in which qsubMoveCursor receives the function labels, at the end
        ' of Load and after each action.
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

        Dim i As Integer
        ' Each function label is initialised through modLabelInit with its own trimmed text.
        For i = 0 To alMoveCursorArray.Count - 1
            Dim obj As Label = alMoveCursorArray(i)
            modLabelInit(obj, 0, True, Trim(obj.Text), "", True)
        Next
        ' Hiding F6 also disables the graph, because psubf6 returns at once while this label is
        ' not visible.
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

            .SetToolTip(LabelF2, " Click to preview and print the schedule. ")
            .SetToolTip(LabelF3, " Click to copy the schedule for pasting elsewhere, such as Excel. ")
            .SetToolTip(LabelF8, " Click to generate .xlsx file and open for viewing in Excel. " & smFeed & " Do ""File, save as"" to retain file data. ")
            .SetToolTip(LabelF9, " Click to generate .pdf file and open for viewing in Adobe. " & smFeed & " Do ""File, save as"" to retain file data. ")

            .SetToolTip(TBoxCallDate, " Normally blank.  Otherwise, a date in this box terminates amortization or accretion earlier than the Maturity (or a Call) date. ")
            .SetToolTip(TBoxConvertibleDate, " If a Convertible bond, this is the date on which the new Convertible Rate will be used. ")
            .SetToolTip(TBoxConvertibleRate, " If a Convertible bond, enter a new rate to become effective on the Convertible Rate Date and be used to calculate a Column F Constant Rate. ")
            .SetToolTip(TboxNewCallDate, "Normally blank.  Otherwise, a date in this box overrides the Maturity date. ")
            .SetToolTip(TboxNewCallPrice, "Normally blank.  Otherwise, the schedule will retain the difference between Par and Call Price in Cost Basis. ")

            .SetToolTip(LabelF4, " Click to close this screen. ")

            .SetToolTip(LabelF5, " Save input data for next time. ")
            .SetToolTip(LabelF6, " View data on a graph. ")
            .SetToolTip(TBoxOverride, " See documentation at the right side of screen. ")

            .SetToolTip(DP1, " Click dropdown to set Begin date. ")
            .SetToolTip(DP2, " Click dropdown to set Maturity date. ")

            .SetToolTip(CB1, " If checked, shedule provides Quarterly and Annual totals. ")
            .SetToolTip(CB2, " If checked, shedule provides Annual totals. ")
            .SetToolTip(LabelFiscal, " Click dropdown to set fiscal year ending month for Quarterly and Annual totals. ")
            .SetToolTip(CBFiscalMonth, ToolTip1.GetToolTip(LabelFiscal))

            .SetToolTip(CBTotalsOnly, " If checked, monthly rows will not be displayed ")

            .SetToolTip(Me, " For information about input values and other questions, " & smFeed & " view the white box in the upper right corner. " & smFeed & " Click or press F1 to expand the view. ")
            .SetToolTip(RTB1, " Click or press F1 to expand this area. ")

        End With

        LabelF9.Visible = False

        ' When this slot is non-empty, its first four characters choose between the issue-cost and
        ' originally-issued wording. Exactly one of the two import flags is set.
        If samRecord(53) <> "" Then
            If samRecord(53).Substring(0, 4) = "COST" Then
                ' The four-character prefix is stripped, so later reads of slot 53 see only what
                ' follows it; slot 54 supplies the cost amount shown in the caption.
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

        ' psubInitialize must run after alMLVColumnNames is created and after the import captions
        ' are set.
        Call psubInitialize()

        ' The override text is cleared as well as hidden, so no override value remains under
        ' straight-line.
        If bmVALREREL72DoingStraightLine Then
            Label4.Visible = False
            TBoxOverride.Text = ""
            TBoxOverride.Visible = False
        End If

        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        ' The register's fields are moved into the working slots: 71 and 72 into 37 and 38, and 40
        ' into the coupon rate. A non-empty slot 37 marks a convertible bond. The adjusted
        ' principal is par plus premium (slot 5) minus discount (slot 4); for example 100,000 par
        ' with a 1,660 discount gives 98,340.00. The register's original EIR is used with no
        ' override, and the list is filled straight away.
        If bmUSCcrossapp Then
            bDoingAConvertibleBond = False
            samRecord(37) = samRecord(71) 'new conv rate date
            samRecord(38) = samRecord(72) 'number of days
            If samRecord(37) <> "" Then bDoingAConvertibleBond = True
            dConstantRate = CDbl(samRecord(39))
            samRecord(1) = samRecord(40) 'interest rate for EIR
            dnoterate = CDbl(samRecord(1))
            dprincipal = CDbl(samRecord(2))
            dincome = CDbl(samRecord(4))
            dexpense = CDbl(samRecord(5))
            ddeferral = CDbl(samRecord(8))

            dadjustedprincipal = dprincipal + dexpense - dincome
            samRecord(29) = Format(dadjustedprincipal, "#,##0.00")
            samRecord(16) = samRecord(34) 'get original eir from the register
            dEIR = CDbl(samRecord(16))
            dEIRoverride = 0
            ' This flag also moves the print underline from row 1 to row 2 in psubPrintListView.
            bIWasCalledByReports = True
            psubFillListView()
            ' Clearing the flag keeps this import from running again for the same hand-over.
            bmUSCcrossapp = False
        End If

        ' If alVALREREL72ReportViewBondKeys is Nothing, the exception is swallowed and the window keeps
        ' its designer state and size.
        Try
            ' With no report keys the window is maximised; otherwise it opens normal-sized at 830
            ' pixels wide.
            If alVALREREL72ReportViewBondKeys.Count = 0 Then
                Me.WindowState = FormWindowState.Maximized
            Else
                Me.WindowState = FormWindowState.Normal
                Me.Width = 830
            End If
        Catch ex As Exception

        End Try

        ' In the short-file mode par cannot be edited, which matches the help note that every
        ' input except par may be changed.
        If bShortFile Then
            TboxPrincipal.ReadOnly = True
            TboxRate.Focus()
        End If

        ' The loaded flag is set only after all initialisation and any immediate list fill are
        ' done.
        bIAmLoaded = True

        Me.Cursor = Cursors.Default

        Call ModForm.qsubMoveCursor(alMoveCursorArray)

    End Sub

End Class
