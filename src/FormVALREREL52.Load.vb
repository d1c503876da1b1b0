Partial Public Class FormVALREREL52

    ''' <summary>
    ''' Sets the screen up as its twin FormVALREREL41 does: size and colours, the function labels
    ''' and their tips, the menus, then the input (psubInitialize fills the help and reads the
    ''' saved input or sets the defaults). This screen has no new-rate boxes.
    ''' </summary>
    Private Sub FormVALREREL52_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Text = samCompanies(imCompanyNumber, 4)
        qsubSetFormSizes(Me)
        ' The list holds the form's controls only for qsubSetControls and is emptied again after.
        salPage = New ArrayList
        salPage.AddRange(Controls)
        ModForm.qsubSetControls(salPage)
        salPage = New ArrayList

        With PanelScreens
            .Top = 0
            .Left = 0
        End With
        psubModColorBlueFade(Me, PanelScreens)

        alMLVColumnNames = New ArrayList
        ' The quarterly-totals choice and fiscal month are kept in this file.
        sQuarterFile = smVALRERELFilePath & "VALREREL-" & smUSCchoice & "More-" & imCompanyNumber & "Presets.txt"

        With Panel1
            .Top = Label1.Top + Label1.Height + 2
            .Height = iMyFormHeight - (Panel1.Top + 4)
            If qfunWin7() = True Then
                LabelF1.Width = 150
                LabelF2.Width = LabelF1.Width
                LabelF2.Left = LabelF1.Left + LabelF1.Width + 10
                LabelF3.Width = LabelF1.Width
                LabelF3.Left = LabelF2.Left + LabelF2.Width + 10
                LabelF6.Width = LabelF1.Width
                LabelF6.Left = LabelF3.Left + LabelF3.Width + 10
                LabelF5.Width = LabelF1.Width
                LabelF5.Left = LabelF6.Left + LabelF6.Width + 10
                LabelF4.Width = 150
            End If
        End With
        Dim itemp As Integer
        Dim ltemp As Label

        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelF1)
            .Add(LabelF2)
            .Add(LabelF3)
            .Add(LabelF5)
            .Add(LabelF4)
            .Add(LabelF6)
            For itemp = 0 To alMoveCursorArray.Count - 1
                ltemp = CType(alMoveCursorArray(itemp), Label)
                modLabelInit(ltemp, 0, True, Trim(ltemp.Text), "", True)
            Next
        End With

        ' The graph label starts hidden.
        LabelF6.Visible = False

        With ToolTip1
            .SetToolTip(LabelF1, " Opens the larger Help screen with option to print. ")
            .SetToolTip(TboxPrincipal, " The dollar value due at maturity. ")
            .SetToolTip(TboxRate, " The rate at which interest on Par is being paid. ")
            .SetToolTip(TboxPayment, " Price paid in dollars such as 98,640.00, or as a percent of Par such as 98.64 ")
            .SetToolTip(TboxTerm, " Begin amortizing.  Interest is calculated from and including this date. ")
            .SetToolTip(TboxIncome, " End amortizing.  Interest is calculated TO, not through, this date. ")
            .SetToolTip(BtnEIR, " Click to calculate effective interest rate. ")
            .SetToolTip(BtnDisplay, " Click to calculate effective rate and update the schedule. ")
            .SetToolTip(GroupBox2, " Select days in year by clicking a button. ")
            .SetToolTip(LabelF2, " Click to preview and print the schedule. ")
            .SetToolTip(LabelF3, " Click to copy the schedule for pasting elsewhere, such as Excel. ")
            .SetToolTip(TBoxCallDate, " Normally blank.  Otherwise, a date in this box causes amortization to terminate earlier than the Maturity date. ")
            .SetToolTip(LabelF4, " Click to close this screen. ")
            .SetToolTip(LabelF5, " Save input data for next time. ")
            .SetToolTip(LabelF6, " View data on a graph. ")
            .SetToolTip(TBoxOverride, " See documentation at the right side of screen. ")
            .SetToolTip(DP1, " Click dropdown to set Begin date. ")
            .SetToolTip(DP2, " Click dropdown to set Maturity date. ")
            .SetToolTip(CB1, " If checked, shedule provides Quarterly and Annual totals. ")
            .SetToolTip(LabelFiscal, " Click dropdown to set fiscal year ending month for Quarterly and Annual totals. ")
            .SetToolTip(CBFiscalMonth, ToolTip1.GetToolTip(LabelFiscal))
        End With

        psubMyMainMenu()
        psubInitialize() 'help text, column names, saved input or defaults

        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        Try
            WindowState = FormWindowState.Maximized
        Catch ex As Exception
        End Try

        ' Opened from the bond import screen (FormVALREREL13) with a record: the schedule is
        ' filled from it at once, as FormVALREREL41 does.
        If bmUSCcrossapp Then
            ' Blank when the import kept no constant rate (013's records).
            dConstantRate = Val(samRecord(39))
            samRecord(1) = samRecord(40) 'set the rate from the summary file
            dnoterate = CDbl(samRecord(1))
            dprincipal = CDbl(samRecord(2))
            dincome = CDbl(samRecord(4))
            dexpense = CDbl(samRecord(5))
            ddeferral = CDbl(samRecord(8))
            dadjustedprincipal = dprincipal + dexpense - dincome
            samRecord(29) = Format(dadjustedprincipal, "#,##0.00")
            dEIR = CDbl(samRecord(16)) 'set the EIR from the summary file
            dEIRoverride = 0
            bIWasCalledByReports = True
            psubFillListView()
            ' The flag is cleared so that cross-app data is loaded only once.
            bmUSCcrossapp = False
        End If

        If bShortFile Then
            ' In the short file Par cannot be edited, so focus starts on the rate instead.
            TboxPrincipal.ReadOnly = True
            TboxRate.Focus()
        End If

        bIAmLoaded = True

        Me.Cursor = Cursors.Default
        ModForm.qsubMoveCursor(alMoveCursorArray)
    End Sub

End Class
