' Checks one row of bond input typed or pasted into the form's text boxes and turns it into
' formatted values in the shared samRecord array and module-level amounts, returning all error
' text at once. It also lays out the form on load, routes function keys to the same click handlers
' the labels use, and rebuilds the two right-click menus each time they pop up. pfuntesttextboxes
' runs in a fixed order: par, rate, the two dates, then column F. The date-order check, the price
' and premium/discount work, and the final derived amounts only run while the error text is still
' empty, because they divide by or build on par.
Imports System.IO

Partial Public Class FormVALREREL72Bonds
    Inherits MasterForm

    ''' <summary>
    ''' Returns an empty string when every check passes. Each failure appends its own message ending
    ''' in smFeed, so one call can report par, rate and date problems together. dEIRoverride is
    ''' reset on every call.
    ''' </summary>
    Private Function pfuntesttextboxes() As String
        Dim sError As String = ""
        Dim iError As Integer

        dEIRoverride = 0

        Try
            ' Non-numeric text fails the implicit conversion and lands in the Catch. The Catch
            ' zeroes dprincipal and records the entry as an invalid par.
            dprincipal = TboxPrincipal.Text
            ' A negative par is accepted by flipping its sign and writing the positive value back
            ' into the box, so -80000 becomes 80,000.00.
            If dprincipal < 0 Then
                dprincipal *= -1
                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPrincipal, Format(dprincipal, "#,##0.00"))
            End If
            samRecord(2) = Format(dprincipal, "#,##0.00")

            ' Demo limits: non-omnibus par must be 76,000–84,000 or exactly 5, 8 or 11 million,
            ' and omnibus par 900,000–3,000,000. While ibShortCountOkayToImport is negative, an
            ' out-of-range value raises no error and only increments the counter. Starting at -2,
            ' two out-of-range rows pass and the third is rejected.
            If bShortFile Then
                If Not bmVALREREL72IsOmnibus Then
                    If dprincipal < 76000 Then
                        If ibShortCountOkayToImport >= 0 Then
                            sError &= " For demo only, original Par can not be less than 76,000.00 or greater than 84,000.00 or must equal 5,000,000, 8,000,000 or 11,000,000" & smFeed
                        Else
                            ibShortCountOkayToImport += 1
                        End If
                    End If
                    If dprincipal > 84000 Then
                        If ibShortCountOkayToImport >= 0 Then
                            Dim bOkay As Boolean = True
                            ' For example, 8,000,000 is above 84,000 but clears bOkay, so no error
                            ' is added, while 9,000,000 is reported.
                            If dprincipal = 5000000 Or dprincipal = 8000000 Or dprincipal = 11000000 Then
                                bOkay = False
                            End If
                            If bOkay Then
                                sError &= " For demo only, original Par can not be less than 76,000.00 or greater than 84,000.00 or must equal 5,000,000, 8,000,000 or 11,000,000" & smFeed
                            End If
                        Else
                            ibShortCountOkayToImport += 1
                        End If
                    End If
                Else
                    If dprincipal < 900000 Then
                        If ibShortCountOkayToImport >= 0 Then
                            sError &= " For demo only, Par can not be less than 900,000.00 or greater than 3,000,000.00" & smFeed
                        Else
                            ibShortCountOkayToImport += 1
                        End If
                    End If
                    If dprincipal > 3000000 Then
                        If ibShortCountOkayToImport >= 0 Then
                            sError &= " For demo only, Par can not be less than 900,000.00 or greater than 3,000,000.00" & smFeed
                        Else
                            ibShortCountOkayToImport += 1
                        End If
                    End If
                End If
            End If

        Catch
            dprincipal = 0
            sError &= "Invalid Par: " & TboxPrincipal.Text & smFeed
        End Try

        Try
            ' The rate follows the same pattern as par. It is formatted to five decimals and
            ' stored in both slot 1 and slot 40.
            dnoterate = TboxRate.Text
            If dnoterate < 0 Then
                dnoterate *= -1
                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxRate, Format(dnoterate, "#0.00000"))
            End If
            samRecord(1) = Format(dnoterate, "#0.00000")
            samRecord(40) = samRecord(1)

            If bShortFile Then
                If dnoterate < 8 Or dnoterate > 10 Then
                End If
            End If
        Catch
            dnoterate = 0
            sError &= "Invalid Rate: " & TboxRate.Text & smFeed
        End Try

        ' ModDataTestImportDate signals failure through the shared imError rather than an
        ' exception. The code copies it to iError for the message and resets it to 0, so the
        ' maturity date check does not inherit the begin date's error.
        samRecord(3) = ModDataTestImportDate(TboxTerm.Text)
        iError = imError
        If imError <> 0 Then
            imError = 0
            sError &= "Invalid Begin date: " & TboxTerm.Text & smFeed & "   " & modErrorMessage(iError) & smFeed
        End If
        samRecord(22) = ModDataTestImportDate(TboxIncome.Text)
        iError = imError
        If imError <> 0 Then
            imError = 0
            sError &= "Invalid Maturity date: " & TboxIncome.Text & smFeed & "   " & modErrorMessage(iError) & smFeed
        End If

        ' This runs only when every field so far is valid, so both dates can be read here.
        ' modDateYYYY gives yyyymmdd, so a maturity earlier than the begin date fails this check.
        If sError = "" Then
            If modDateYYYY(samRecord(3)) > modDateYYYY(samRecord(22)) Then
                sError &= "Maturity date must be greater than Begin date." & smFeed
                sError &= "   " & TboxTerm.Text & " TO " & TboxIncome.Text & smFeed
            Else
                ' dterm is set only when the dates are in order, as the modCalcTime result plus
                ' one.
                dterm = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(22), True), 1)
                dterm += 1
            End If
        End If

        Try
            ' Column F holds an issue cost, an acquisition cost or a price, depending on the two
            ' flags. A negative entry is made positive except in issue-cost mode, where the sign
            ' is kept.
            dpayment = TboxPayment.Text
            If dpayment < 0 Then
                If bColumnFisIssueCosts Then
                Else
                    dpayment *= -1
                    ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Format(dpayment, "##.00000"))
                End If
            End If

            ' Skipped when anything earlier failed, because every branch below uses dprincipal as
            ' a base or divisor.
            If sError = "" Then

                ' Cost modes turn column F into a dollar price before the percentage is taken.
                ' With par 80,000 and an issue cost of 1,000, dpayment becomes 79,000 and slot 28
                ' becomes 98.75000. If both flags are set, the acquisition step adds to the
                ' already-reduced amount.
                If bColumnFisIssueCosts Or bColumnFisAcquisitionCosts Then
                    If bColumnFisIssueCosts Then
                        dpayment = dprincipal - dpayment
                    End If
                    If bColumnFisAcquisitionCosts Then
                        dpayment = dprincipal + dpayment
                    End If
                    samRecord(28) = Format(dpayment / dprincipal * 100, "#0.00000")
                Else
                    ' Values under 200 are read as a percent of par; 200 and above are read as a
                    ' dollar price. With par 80,000, an entry of 101.5 gives slot 28 101.50000 and
                    ' dpayment 81,200. Zero is rejected outright.
                    If dpayment < 200 Then
                        If dpayment = 0 Then
                            sError &= "Column F Price can not be zero.  If no premimum or discount, set Price as Par." & smFeed
                        Else
                            samRecord(28) = Format(dpayment, "#0.00000")
                            dpayment = dprincipal * (dpayment / 100)
                        End If
                    Else
                        Try
                            ' Zero par is turned into an explicit exception so the Catch reports
                            ' that no percentage can be derived.
                            If dprincipal = 0 Then Throw New DivideByZeroException()
                            samRecord(28) = Format(dpayment / dprincipal * 100, "#0.00000")
                        Catch
                            sError &= "Invalid Price " & TboxPayment.Text & smFeed
                            sError &= "   Can not determine a %" & smFeed
                        End Try
                    End If
                End If
                ' Slot 27 holds the dollar price. Slots 4 and 5 start at 0.00, and only the side
                ' that applies gets the difference, with slot 6 set to D or P. When the price
                ' equals par, slot 6 is left untouched. Par 80,000 at 81,200 gives slot 5 1,200.00
                ' and "P".
                samRecord(27) = Format(dpayment, "#,##0.00")
                samRecord(4) = "0.00"
                samRecord(5) = "0.00"
                If dprincipal > dpayment Then
                    samRecord(4) = Format(dprincipal - dpayment, "#,##0.00")
                    samRecord(6) = "D"
                End If
                If dpayment > dprincipal Then ' premium
                    samRecord(5) = Format(dpayment - dprincipal, "#,##0.00")
                    samRecord(6) = "P"
                End If
            End If
        Catch
            ' The message names whichever meaning column F has under the current flags.
            dpayment = 0
            If bColumnFisIssueCosts Then
                sError &= "Invalid Column F Issue Cost: " & TboxPayment.Text & smFeed
            ElseIf bColumnFisAcquisitionCosts Then
                sError &= "Invalid Column F Acquisition Cost: " & TboxPayment.Text & smFeed
            Else
                sError &= "Invalid Column F Price: " & TboxPayment.Text & smFeed
            End If
        End Try

        If sError = "" Then
            samRecord(14) = "1" ' get all the time fields set
            ' The discount and premium are read back from the formatted text in slots 4 and 5. The
            ' adjusted principal is par minus discount plus premium: 80,000 - 0 + 1,200 = 81,200.
            ' This equals dpayment in the price cases.
            dincome = samRecord(4) ' discount
            dexpense = samRecord(5) ' premium
            dadjustedprincipal = dprincipal - dincome + dexpense
            samRecord(29) = Format(dadjustedprincipal, "#,##0.00")
            samRecord(33) = samRecord(29)
            ' ddeferral is the absolute gap between discount and premium, 1,200 in the example
            ' above, stored in slot 8.
            ddeferral = dincome - dexpense ' ********* not really deferrals, amortization instead.
            If ddeferral < 0 Then
                ddeferral *= -1
            End If
            samRecord(8) = Format(ddeferral, "#,##0.00")
        End If

        Return sError
    End Function
    ''' <summary>
    ''' An empty message is replaced with a generic one, so the box never opens blank.
    ''' </summary>
    Private Sub psubdisplayerror(ByVal serror As String)
        If serror = "" Then
            serror = "A result could not be obtained based on the Input data."
        End If
        qfunMsgBox(serror, "Error", "O", "O", "")
    End Sub
    ''' <summary>
    ''' Escape closes the form through psubclose.
    ''' </summary>
    Private Sub psubEscape()

        psubclose()

    End Sub
    Private Sub psubclose()

        Me.Close()

    End Sub
    ''' <summary>
    ''' Shows quick help built from pfunRTB1Text under a wait cursor, then reapplies qsubMoveCursor
    ''' to the label list built during Load.
    ''' </summary>
    Private Sub psubF1()

        Cursor = Cursors.WaitCursor

        ModForm.qsubQuickHelp(pfunRTB1Text())
        ModForm.qsubMoveCursor(alMoveCursorArray)

        Cursor = Cursors.Default

    End Sub
    Private Sub FormVALREREL72Bonds_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The title comes from column 4 of the current company's row in samCompanies.
        Text = samCompanies(imCompanyNumber, 4)

        qsubSetFormSizes(Me)

        ' salPage briefly holds the form's top-level controls for qsubSetControls, then is
        ' replaced with an empty list.
        salPage = New ArrayList
        salPage.AddRange(Controls)
        ModForm.qsubSetControls(salPage)
        salPage = New ArrayList

        bmCostBasisAccounting = False

        iKeepMyFormHeight = iMyFormHeight

        ' On qfunWin7 the function-key labels are placed left to right, 150 wide with 10 between,
        ' in the order F1, F7, F6, F3, F11, F5, F8, F9. F1 sits at 10, F7 at 170 and F6 at 330.
        If qfunWin7() Then
            LabelF1.Left = 10
            LabelF1.Width = 150
            LabelF7.Width = LabelF1.Width
            LabelF7.Left = LabelF1.Left + LabelF1.Width + 10
            LabelF6.Width = LabelF1.Width
            LabelF6.Left = LabelF7.Left + LabelF7.Width + 10
            LabelF3.Width = LabelF1.Width
            LabelF3.Left = LabelF6.Left + LabelF6.Width + 10
            LabelF11.Width = LabelF1.Width
            LabelF11.Left = LabelF3.Left + LabelF3.Width + 10
            LabelF5.Width = LabelF1.Width
            LabelF5.Left = LabelF11.Left + LabelF11.Width + 10
            LabelF8.Width = LabelF5.Width
            LabelF8.Left = LabelF5.Left + LabelF5.Width + 10
            LabelF9.Width = LabelF1.Width
            LabelF9.Left = LabelF8.Left + LabelF8.Width + 10
            LabelF4.Width = 150

            LabelCopyRow.Left = 0
            LabelCopyRow.Width = 120
            TboxCopyRow.Left = LabelCopyRow.Left + LabelCopyRow.Width + 2

            If Not bmMarketing Then
                DP1.Width = 300
                LabelClick.Width = 200
                CBFontSize.Width = 60
                CBQuickCalcs.Width += 50
            End If
            DP1.Left = RTB1.Left
            LabelClick.Left = DP1.Left - (LabelClick.Width + 2)

            LabelMonthsToCalculate.Width = 160
            LabelMonthsToCalculate.Left = DP1.Left + DP1.Width + 10
            CBFontSize.Left = LabelMonthsToCalculate.Left + LabelMonthsToCalculate.Width + 2

            CBQuickCalcs.Left = CBFontSize.Left + CBFontSize.Width + 10

            LabelMaturedRecords.Width += 50
            ' Label1 is placed right of the widened LabelMaturedRecords, then LabelMaturedRecords
            ' is moved to share Label1's left edge.
            Label1.Left = LabelMaturedRecords.Left + LabelMaturedRecords.Width + 5
            LabelMaturedRecords.Left = Label1.Left
            Label1.Width += 100

            GroupBox2.Left = Label1.Left + Label1.Width + 5

        End If

        alMLVColumnNames = New ArrayList

        ' Panel1 fills the space from just below GroupBoxBeginDate to four pixels above the
        ' recorded form height.
        With Panel1
            .Top = GroupBoxBeginDate.Top + GroupBoxBeginDate.Height + 6
            .Height = iMyFormHeight - (Panel1.Top + 4)
        End With

        If bmAllocate Then
            LabelF9.Visible = True
        End If

        Dim iCounter As Integer

        alMoveCursorArray = New ArrayList

        ' The list order is the order handed to qsubMoveCursor. LabelF5 is hidden and moved onto
        ' the F1 row before it is added. Each listed label is then set up by modLabelInit with its
        ' trimmed caption.
        With alMoveCursorArray
            .Add(LabelF1)
            .Add(LabelF2)
            .Add(LabelF3)
            .Add(LabelF4)
            LabelF5.Visible = False
            LabelF5.Top = LabelF1.Top
            .Add(LabelF5)
            .Add(LabelF6)
            .Add(LabelF7)
            .Add(LabelF8)
            .Add(LabelF9)
            .Add(LabelF11)
        End With
        LabelF11.Visible = False : CBFontSize.Visible = False : CBQuickCalcs.Visible = False : LabelMonthsToCalculate.Visible = False

        For iCounter = 0 To alMoveCursorArray.Count - 1
            With CType(alMoveCursorArray(iCounter), Label)
                ModLabel.modLabelInit(CType(alMoveCursorArray(iCounter), Label), 0, True, Trim(.Text), "", True)
            End With
        Next

        Dim sKey As String

        ' tool tip
        sKey = ""

        With ToolTip1
            .SetToolTip(LabelF1, " Opens the larger Help screen with option to print. ") ' F1
            .SetToolTip(LabelF2, " Click to preview and print the schedule. ") ' F2
            .SetToolTip(LabelF3, " Click to copy the schedule for pasting elsewhere, such as Excel or another spreadsheet. " & smFeed & " Do NOT paste this schedule to your bond spreadsheet ") ' F3
            .SetToolTip(LabelF4, " Click to close this screen. ") ' F4
            .SetToolTip(LabelF5, " Click to automatically populate Excel with the list, then open Excel. ") ' F5
            .SetToolTip(LabelF6, " Click when ready to paste data. ") ' F6
            .SetToolTip(LabelF8, " Click to select from a list of available reports. ") ' F8
            .SetToolTip(LabelF9, " Click to edit Allocation Methods and cost/revenue centers. ") ' F9
            .SetToolTip(LabelF11, " Click to open the Graph screen. ")
            .SetToolTip(TBoxOverride, " See documentation at the right side of screen. ") ' override rate
            .SetToolTip(DP1, " Click dropdown to set Processing Month. ")
            .SetToolTip(TboxCopyRow, " Set to the first row number being copied from the spreadsheet. " & smFeed & " When copy/pasting an entire worksheet, value should always be 1 ")
            .SetToolTip(LabelCopyRow, ToolTip1.GetToolTip(TboxCopyRow))
            .SetToolTip(CBFontSize, " Click to change the number of months being recognized (including calendar date month). " & smFeed & " Balances will be ""as of"" ending period. " & smFeed & " Use this feature for budgeting/forecasting purposes. ")
            .SetToolTip(LabelMonthsToCalculate, ToolTip1.GetToolTip(CBFontSize))
            .SetToolTip(GroupBoxBeginDate, " Please view the documentation, above right, for what ""Future Begin Date"" buttons do. ")
            .SetToolTip(RB8, ToolTip1.GetToolTip(GroupBoxBeginDate))
            .SetToolTip(RB9, ToolTip1.GetToolTip(GroupBoxBeginDate))

        End With

        'KEEP this AFTER 'ToolTip1.SetToolTip' lines above
        Select Case smUSCchoice
            ' Choices 9, 10 and 11 share one set of captions; other choices leave these variables
            ' as they were.
            Case "9", "10", "11"
                sExpense = "Expense"
                sIncome = "Income"
                sPrincipal = "Principal"
                sPurchase = "1stPayment"
                sMature = "Term"
                sPD = "EI"
        End Select

        Dim smNumber As String = "1"

        ' smNumber replaces "#" in the layout file name: 9 gives 1, 10 gives 2, 11 gives 3, and
        ' 13, 40 or 44 give 5. Any other choice keeps the default 1. Each GoTo targets the
        ' statement right after the Select, so it acts like leaving the Select normally.
        Select Case smUSCchoice
            Case "9"
                smNumber = "1" : GoTo TryThis
            Case "10"
                smNumber = "2" : GoTo TryThis
            Case "11"
                smNumber = "3" : GoTo TryThis
            Case "13", "40", "44"
                smNumber = "5" : GoTo TryThis
        End Select

TryThis:
        sExcelFileName = smVALRERELExcelLayoutFile.Replace("#", smNumber)

        ' On the web LabelF7 is hidden. Otherwise its tooltip says whether the layout file was
        ' found, and a missing file clears sExcelFileName.
        If bmWeb Then
            LabelF7.Visible = False
        Else
            LabelF7.Visible = True
            If Not File.Exists(sExcelFileName) Then
                bOurExcelFileExists = False
                sExcelFileName = ""
                ToolTip1.SetToolTip(LabelF7, " Click to browse for and open an Excel file. ")
            Else
                bOurExcelFileExists = True
                ToolTip1.SetToolTip(LabelF7, " Click to open a file " & sExcelFileName & ". ")
            End If
        End If

        bmTheyHaveExcel = ModFormatExcel.modfunDoesExcelExist()
        ' Without Excel, this tooltip replaces whichever text was set above.
        If Not bmTheyHaveExcel Then
            ToolTip1.SetToolTip(LabelF7, " Click to browse for and open a file. ")
        End If

        If bmMarketing Then
        End If

        psubMyMainMenu() : psubInitialize()

        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        ModColor.psubModColorSetFontSizes()

        ' Any failure to maximize is ignored, so loading continues.
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
        End Try

        ' Trial demo users see the S41 overview text, padded to a wider message box.
        If qfunTrialDemo() Then
            sKey = ""
            sKey = PfunModVALRERELDocS("S41")
            qfunMsgBox(sKey & qfunPadForBiggerMsgBox(500), "Overview", "O", "O", "")
        End If

        Label1.Visible = False

        ' bIAmLoaded is set only after all setup above has run.
        bIAmLoaded = True
        Cursor = Cursors.Default
        ModForm.qsubMoveCursor(alMoveCursorArray)

    End Sub
    Private Sub FormJournalPaste_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' KeyCode is stored in the string smKeyDown, so cases compare numeric text. 27 is Escape,
        ' 112–122 are F1–F11, and 67 and 86 are C and V, acted on only with Control held. Each
        ' action fires only while its label is visible, so hiding a label also disables its key.
        smKeyDown = e.KeyCode

        Select Case smKeyDown
            Case "27"
                psubEscape()
            Case "112"
                psubF1()
            Case "113"
                If LabelF2.Visible Then
                End If
            Case "114"
                If LabelF3.Visible Then
                    btnf3_Click(sender, New System.EventArgs)
                End If
            Case "67" ' Ctrl C
                If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                    If LabelF3.Visible Then
                        btnf3_Click(sender, New System.EventArgs)
                    End If
                End If
            Case "115"
                If LabelF4.Visible Then
                    btnf4_Click(sender, New System.EventArgs)
                End If
            Case "116"
                If LabelF5.Visible Then
                    btnf5_Click(sender, New System.EventArgs)
                End If
            Case "117"
                If LabelF6.Visible Then
                    btnf6_Click(sender, New System.EventArgs)
                End If
            Case "86" ' Ctrl V
                If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                    If LabelF6.Visible Then
                        btnf6_Click(sender, New System.EventArgs)
                    End If
                End If
            Case "118"
                If LabelF7.Visible Then
                    btnf7_Click(sender, New System.EventArgs)
                End If
            Case "119"
                If LabelF8.Visible Then
                    btnf8_Click(sender, New System.EventArgs)
                End If
            Case "120"
                If LabelF9.Visible Then
                    btnF9_Click(sender, New System.EventArgs)
                End If
            Case "122"
                If LabelF11.Visible Then
                    btnf11_Click(sender, New System.EventArgs)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Uses the control that opened the menu, falling back to RTB1 when there is none or when RTB1
    ''' was clicked. ContextMenu1 is emptied, a fresh menu is built, and both are handed to
    ''' qsubAreMenusIdentical.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup

        Dim ctl As Control = ContextMenu1.SourceControl
        If ctl Is Nothing Then
            ctl = RTB1
        Else
            If qfunWasIClicked(RTB1) Then ctl = RTB1
        End If

        ContextMenu1.MenuItems.Clear()

        Dim cMenu As ContextMenu = New ContextMenu()

        Dim bAmIABox As Boolean = ModForm.qfunAmIABox(ctl)

        With cMenu.MenuItems
            .Add(Trim(LabelF1.Text).Replace("F1", ""), New System.EventHandler(AddressOf btnf1_Click))
            If LabelF6.Visible Then
                .Add("-")
                .Add("Paste spreadsheet records", New System.EventHandler(AddressOf btnf6_Click))
            End If
            ' There are two layouts. Without VALREREL53 the menu shows reports, print and the
            ' graph for choices 13 and 44. With it, bond reports appear only when bmNoBondReports
            ' is off.
            If Not bmVALREREL53IsActive Then
                .Add("-")
                .Add(mmenuF8)

                .Add(mMenuF2)

                Select Case smUSCchoice
                    Case "13", "44"
                        .Add("-")
                        .Add(mmenuF11)
                End Select
            Else
                .Add("-")
                .Add(mMenuF2)
                If Not bmNoBondReports Then
                    .Add(mMenuNETReport)
                    .Add(mmenuF8)
                End If
            End If

            .Add("-")
            ' The Excel item is enabled exactly when the print item is.
            .Add("Populate Excel with schedule", New System.EventHandler(AddressOf btnf5_Click)).Enabled = mMenuF2.Enabled

            .Add(mMenuF5)

            ' Box-specific items are appended only for box controls. If adding them throws, the
            ' menu is shown without them.
            If bAmIABox Then
                Try
                    If Not bmVALREREL53IsActive Then
                        .Add("-")
                    End If
                    QsubBoxMenuAddTo(cMenu)
                Catch
                End Try
            End If

        End With

        qsubAreMenusIdentical(ContextMenu1, cMenu)

    End Sub
    ''' <summary>
    ''' Mirrors ContextMenu1 for RTB2, but has no help or paste items. It always lists the NET
    ''' report without VALREREL53, and also offers the graph for choice 40.
    ''' </summary>
    Private Sub ContextMenu2_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextMenu2.Popup

        Dim ctl As Control = ContextMenu2.SourceControl
        If ctl Is Nothing Then
            ctl = RTB2
        Else
            If qfunWasIClicked(RTB2) Then ctl = RTB2
        End If

        ContextMenu2.MenuItems.Clear()

        Dim cMenu2 As ContextMenu = New ContextMenu()

        Dim bAmIABox As Boolean = ModForm.qfunAmIABox(ctl)

        With cMenu2.MenuItems
            If Not bmVALREREL53IsActive Then
                .Add(mmenuF8)

                .Add(mMenuF2)
                .Add(mMenuNETReport)

                Select Case smUSCchoice
                    Case "13", "40", "44"
                        .Add("-")
                        .Add(mmenuF11)
                End Select
            Else
                .Add(mMenuF2)
                If Not bmNoBondReports Then
                    .Add(mMenuNETReport)
                    .Add(mmenuF8)
                End If
                .Add("-")
            End If

            .Add(mMenuF5)

            If bAmIABox Then
                Try
                    If Not bmVALREREL53IsActive Then
                        .Add("-")
                    End If
                    QsubBoxMenuAddTo(cMenu2)
                Catch
                End Try
            End If

        End With

        qsubAreMenusIdentical(ContextMenu2, cMenu2)

    End Sub

End Class
