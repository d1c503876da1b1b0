' Drives the issue-costs calculator form: its function-key labels, context menu, option boxes,
' resize layout and open/close events. Label clicks and menu items route to shared psub routines;
' most input edits hide LabelF5 and LabelF6 and disable mMenuF5, and several option changes rerun
' BtnDisplay_Click. BtnDisplay_Click first runs BtnEIR_Click, which writes the rate or price
' results into moddata.samRecord and form variables and reports success through bErrorOccurred,
' and then fills ListView1 and RTB1. Code that sets control text itself clears bIAmLoaded around
' the change so that change handlers gated on that flag ignore it.
Option Strict Off
Option Explicit On
Imports System.ComponentModel
Partial Public Class FormVALREREL71IssueCostsCalculatorVALREREL574
	Inherits MasterForm
	Friend WithEvents LabelF3 As System.Windows.Forms.Label
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
	Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
	''' <summary>
	''' Shared with psubPrintListView and ModFormPDF during pdf_Click; it is replaced with a new,
	''' empty list before and after every PDF run.
	''' </summary>
	Dim SalPageTwo As ArrayList
	''' <summary>
	''' True only while pdf_Click is running; it is cleared even when PDF creation throws.
	''' </summary>
	Dim bDoingPDF As Boolean
	''' <summary>
	''' Read on closing: when set, qfunShouldClipboardbeCleared decides whether the close goes
	''' ahead.
	''' </summary>
	Dim bLVwasCopied As Boolean
	''' <summary>
	''' BtnEIR_Click sets this True at its start and clears it only when a rate or price was
	''' produced; BtnDisplay_Click reads it straight after that call.
	''' </summary>
	Dim bErrorOccurred As Boolean
	''' <summary>
	''' Passed with the click position to qsubRTBOpenHelpLink when RTB1 is left-clicked.
	''' </summary>
	Dim sRTBLinks() As String

    ''' <summary>
    ''' Rebuilds the menu on every popup, so items follow current label visibility and enabled
    ''' states. The source control falls back to RTB1 when none is reported, or when RTB1 was the
    ''' one clicked.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        Dim ctlClicked As System.Windows.Forms.Control = ContextMenu1.SourceControl
        If ctlClicked Is Nothing Then
            ctlClicked = RTB1
        ElseIf qfunWasIClicked(RTB1) Then
            ctlClicked = RTB1
        End If
        ContextMenu1.MenuItems.Clear()
        Dim cmNew As New System.Windows.Forms.ContextMenu
        Dim bIsBox As Boolean = moddata.ModForm.qfunAmIABox(ctlClicked)
        With cmNew.MenuItems
            ' Trim runs before Replace, so a caption such as "F1 Help" yields " Help" with its
            ' leading space kept.
            .Add(Trim(LabelF1.Text).Replace("F1", ""), New System.EventHandler(AddressOf btnf1_Click))
            .Add("-")
            .Add(mMenuF2)
            .Add(mMenuF3)
            ' The Excel item is enabled exactly when the F2 menu item is.
            .Add("Populate Excel with schedule", New System.EventHandler(AddressOf btnf8_Click)).Enabled = mMenuF2.Enabled
            If LabelF9.Visible Then
                ' LabelF9 is visible only when a PDF route exists and LabelF3 is visible (see
                ' LabelF3_VisibleChanged).
                .Add("Populate Adobe with schedule", New System.EventHandler(AddressOf pdf_Click))
            End If
            ' The F6 item is left out of the menu in the bmVALRERELPar2 layout.
            If Not ModFASB.bmVALRERELPar2 Then
                .Add(mmenuF6)
            End If
            .Add("-")
            .Add(mMenuF5)
            If bIsBox Then
                ' Box-specific items are appended last; any failure while adding them is ignored
                ' so the rest of the menu still appears.
                Try
                    .Add("-")
                    QsubBoxMenuAddTo(cmNew)
                Catch ex As Exception
                End Try
            End If
        End With
        ' cmNew is built here and passed only to this call, together with the ContextMenu1 that
        ' was emptied above.
        qsubAreMenusIdentical(ContextMenu1, cmNew)
    End Sub

    ''' <summary>
    ''' Only left clicks act; the label forwards to the same escape routine as btnEscape_Click.
    ''' </summary>
    Private Sub LabelF4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF4.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Dim eArgs As New System.EventArgs
            btnf4_Click(sender, eArgs)
        End If
    End Sub

    Private Sub btnf4_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubEscape()
    End Sub

    Private Sub btnEscape_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubEscape()
    End Sub

    Private Sub btnf1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF1()
    End Sub

    Private Sub btnPrintPrefs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubPrintPrefs()
    End Sub

    Private Sub LabelF1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            psubF1()
        End If
    End Sub

    ''' <summary>
    ''' Input is saved first, even when the close ends up cancelled. The close is cancelled only if
    ''' the list was copied and qfunShouldClipboardbeCleared(False) returns False.
    ''' </summary>
    Private Sub FormVALREREL71IssueCostsCalculatorVALREREL574_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        psubSaveInputData()
        If Not e.Cancel AndAlso bLVwasCopied AndAlso Not qfunShouldClipboardbeCleared(False) Then
            e.Cancel = True
            Me.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Resets module-level state shared with other forms so the next form starts clean. Column
    ''' widths are saved from ListView1 before it is disposed; reversing that order would read a
    ''' disposed control.
    ''' </summary>
    Private Sub FormJournalPaste_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ModListView.imGraphInputLV2Highlight = 0
        ModListView.modLVsubReopenAndSaveReportWidths(iListViewColumnDisplay, ListView1)
        ModFASB.bFASBisBalloon = False
        ModListView.alMLVColumnNames = New ArrayList
        ModAllocate.almMethods = New ArrayList
        ListView1.Dispose()
    End Sub

    ''' <summary>
    ''' A left click clears the list selection and opens any help link at the caret position; errors
    ''' from the link lookup are ignored.
    ''' </summary>
    Private Sub RTB1_mouseup(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RTB1.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ListView1.SelectedItems.Clear()
            Try
                moddata.ModForm.qsubRTBOpenHelpLink(RTB1.SelectionStart, RTB1, sRTBLinks)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Lays the form out on a base width of 800 plus the extra width reported for this form.
    ''' Example: iExtraWidth 200 makes PanelScreens 1000 wide and RTB1 1000 minus its Left.
    ''' </summary>
    Private Sub FormVALREREL71IssueCostsCalculatorVALREREL574_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim iExtraWidth As Integer = ModColor.modColorfunHowWideAmI(Me)
        Dim ctl As System.Windows.Forms.Control
        Try
            PanelScreens.Width = 800 + iExtraWidth
            ' Finds the first control named as PanelScreens plus "PB", ignoring case, and gives it
            ' the panel's width.
            For Each ctl In Me.Controls
                If UCase(ctl.Name) = UCase(PanelScreens.Name) & "PB" Then
                    ctl.Width = PanelScreens.Width
                    Exit For
                End If
            Next
            ' On Windows 7 the F4 label is right-aligned 10 pixels inside the panel and brought to
            ' the front so nothing covers it.
            If qfunWin7() Then
                LabelF4.Left = PanelScreens.Width - (LabelF4.Width + 10)
                LabelF4.BringToFront()
            End If
            RTB1.Width = 800 - RTB1.Left + iExtraWidth
            Panel1.Width = 800 - Panel1.Left + iExtraWidth
            ListView1.Width = Panel1.Width
            ' The list panel fills the form's height below its top, less the caption, menu and
            ' horizontal scroll bar heights.
            Panel1.Height = Me.Height - (Panel1.Top + System.Windows.Forms.SystemInformation.CaptionHeight + System.Windows.Forms.SystemInformation.MenuHeight + System.Windows.Forms.SystemInformation.HorizontalScrollBarHeight)
            ' With the 2019 menu strip and no worker thread alive, the strip's height is given
            ' back to the panel.
            If moddata.bmUse2019MenuStrip And Not moddata.ModForm.qfunIsEitherThreadAlive() Then
                Panel1.Height += menustrip1.Height
            End If
            ListView1.Height = Panel1.Height - ListView1.Top
            ModListView.psubListViewAddHorizontalBar(ListView1, LBar2)
            ' Shifts LBar2 by Panel1's offset after the helper has placed it, so its placement
            ' relative to ListView1 carries over to where Panel1 sits on the form.
            With LBar2
                .Top += Panel1.Top
                .Left += Panel1.Left
            End With
        Catch ex As Exception
            ' Layout errors are swallowed so a resize never raises.
            ex.ToString()
        End Try
    End Sub

    Private Sub BtnPrincipal_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub BtnRate_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub BtnPayment_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub BtnTerm_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Two modes. With TBoxDesired blank it calculates the effective rate; otherwise it calculates
    ''' a purchase price from the desired rate on a snapshot of samRecord. Failure values (dEIR -1,
    ''' "?" in TboxEIRC, "0.00000" in slots 16 and 34, bErrorOccurred True) are set before any work,
    ''' so every failed path leaves them in place.
    ''' </summary>
    Private Sub BtnEIR_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Slot 53 keeps its value only when the form was opened from reports; slot 55 then becomes
        ' "SL" when slot 53 is non-blank and blank otherwise.
        If Not bIWasCalledByReports Then
            moddata.samRecord(53) = ""
        End If
        If moddata.samRecord(53) <> "" Then
            moddata.samRecord(55) = "SL"
        Else
            moddata.samRecord(55) = ""
        End If
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' A blank return means the inputs were accepted; otherwise the text lists the problems and
        ' is shown at the end.
        Dim sError As String = pfunMoveTextToVariables()
        dEIR = -1
        TboxEIRC.Text = "?"
        moddata.samRecord(16) = "0.00000"
        moddata.samRecord(34) = moddata.samRecord(16)
        bErrorOccurred = True
        If sError = "" Then
            ' Slot 20 is set to "12" before either calculation runs.
            moddata.samRecord(20) = "12"
            If Trim(TBoxDesired.Text) = "" Then
                If PanelDesired.Visible Then
                    psubSetDesiredBlank()
                End If
                ' Results at or below -9999 mean failure. An override replaces only a failed
                ' result; for example, -9999 with an override of 5.25 gives dEIR 5.25.
                dEIR = ModFASBbondAmortize.modfunFASBBondCalculateRate()
                If dEIRoverride <> 0 AndAlso dEIR <= -9999 Then
                    dEIR = dEIRoverride
                End If
                If dEIR <= -9999 Then
                    sError = sError & "Effective interest rate could not be calculated" & moddata.smFeed
                    psubdisplayerror(sError)
                Else
                    ' With an override, TboxEIRC is left alone and slot 16 takes the formatted
                    ' override, e.g. 5.25 becomes "5.25000".
                    If dEIRoverride = 0 Then
                        TboxEIRC.Text = Format(dEIR, "#0.00000")
                        TboxEIRC.Refresh()
                        moddata.samRecord(16) = TboxEIRC.Text
                    Else
                        moddata.samRecord(16) = Format(dEIRoverride, "#0.00000")
                    End If
                    moddata.samRecord(34) = moddata.samRecord(16)
                    bErrorOccurred = False
                    dConstantRate = CDbl(moddata.samRecord(39))
                End If
            Else
                Dim dDesired As Double = 0
                ' Snapshot of samRecord, restored once the price work is done so the desired-rate
                ' run leaves no values behind. Slots 29, 8 and 16 are copied into controls and
                ' variables before the restore.
                Dim sPacked As String = moddata.modPack()
                Try
                    dDesired = CDbl(TBoxDesired.Text)
                    ' A desired rate of zero is replaced by 0.00001, and the user is told why.
                    If Not (dDesired > 0 Or dDesired < 0) Then
                        dDesired = 0.00001
                        psubdisplayerror("Internally, a rate of ""0"" is considered an error so the schedule will be prepared using ""0.00001"" which will provide comparable results.")
                    End If
                    ' The same variable now holds the price result; a negative value means the
                    ' price could not be found.
                    dDesired = ModFASBbondAmortize.pfunFASBBondGetPurchasePrice(dDesired)
                    If dDesired >= 0 Then
                        ' bIAmLoaded is cleared so that handlers gated on it ignore this
                        ' programmatic clear.
                        bIAmLoaded = False
                        TboxEIRC.Text = ""
                        bIAmLoaded = True
                        TBoxDesiredPriceDollars.Text = moddata.samRecord(29)
                        Try
                            ' Percent is slot 29 over slot 2 times 100; e.g. 98500 and 100000 give
                            ' "98.50000". If either slot is not numeric the percent box is
                            ' blanked.
                            TBoxDesiredPricePercent.Text = Format(CDbl(moddata.samRecord(29)) / CDbl(moddata.samRecord(2)) * 100, "#0.00000")
                            moddata.samRecord(28) = TBoxDesiredPricePercent.Text
                        Catch exPercent As Exception
                            TBoxDesiredPricePercent.Text = ""
                        End Try
                        ' Equal values count as Premium.
                        If CDbl(moddata.samRecord(29)) >= CDbl(moddata.samRecord(2)) Then
                            LabelDDiscount.Text = "Premium"
                        Else
                            LabelDDiscount.Text = "Discount"
                        End If
                        TBoxDesiredDiscount.Text = moddata.samRecord(8)
                        PanelDesired.Visible = True
                        bErrorOccurred = False
                        ddeferral = CDbl(moddata.samRecord(8))
                        dadjustedprincipal = CDbl(moddata.samRecord(29))
                        dEIR = CDbl(moddata.samRecord(16))
                    End If
                Catch ex As Exception
                    ' Any exception in the price path is treated as a failure and reported below.
                    dDesired = -1
                End Try
                If dDesired < 0 Then
                    sError = "Price could not be calculated."
                    psubdisplayerror(sError)
                End If
                moddata.modUnpack(sPacked)
            End If
        Else
            ' Validation problems are shown with a leading line feed.
            psubdisplayerror(moddata.smFeed & sError)
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds the schedule only when BtnEIR_Click succeeded and dterm is positive. An override is
    ''' applied to dEIR and slots 16 and 34 only while the list and text are filled; dEIR is then
    ''' restored.
    ''' </summary>
    Private Sub BtnDisplay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnDisplay.Click
        Dim eArgs As New System.EventArgs
        BtnEIR_Click(sender, eArgs)
        If Not bErrorOccurred Then
            If dterm > 0 Then
                Dim dSavedEIR As Double = dEIR
                If dEIRoverride <> 0 Then
                    dEIR = dEIRoverride
                    moddata.samRecord(16) = Format(dEIR, "#0.00000")
                    moddata.samRecord(34) = moddata.samRecord(16)
                End If
                psubFillListView()
                ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())
                ' A message left by the cost-basis module is shown once and cleared so it does not
                ' repeat on the next display.
                If Trim(ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage) <> "" Then
                    psubdisplayerror(Trim(ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage))
                    ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage = ""
                End If
                dEIR = dSavedEIR
                ' Restores the rate box. Calculated mode shows slot 34; desired mode blanks it
                ' with handlers muted; override mode blanks it.
                If dEIRoverride = 0 Then
                    If Trim(TBoxDesired.Text) = "" Then
                        TboxEIRC.Text = moddata.samRecord(34)
                    Else
                        bIAmLoaded = False
                        TboxEIRC.Text = ""
                        bIAmLoaded = True
                    End If
                Else
                    TboxEIRC.Text = ""
                End If
            Else
                ' Reached for a term of zero or less.
                psubdisplayerror("Invalid term")
            End If
        End If
    End Sub

    Private Sub btnf2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubPrintListView(True)
    End Sub

    Private Sub LabelF2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF2.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Dim eArgs As New System.EventArgs
            btnf2_Click(sender, eArgs)
        End If
    End Sub

    Private Sub LabelF5_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF5.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Dim eArgs As New System.EventArgs
            btnf5_Click(sender, eArgs)
        End If
    End Sub

    Private Sub LabelF9_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF9.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Dim eArgs As New System.EventArgs
            pdf_Click(sender, eArgs)
        End If
    End Sub

    Private Sub btnf5_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubSaveInputData()
    End Sub

    Private Sub LabelF8_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF8.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Dim eArgs As New System.EventArgs
            btnf8_Click(sender, eArgs)
        End If
    End Sub

    ''' <summary>
    ''' Runs only while LabelF8 is visible, which requires Excel. Each code in sColumnFormats
    ''' describes one list column in order. The module's header-row count is saved and put back
    ''' after the export, and the color column formats are cleared first.
    ''' </summary>
    Private Sub btnf8_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If LabelF8.Visible Then
            Dim sColumnFormats As String = "A,M,M,M,M,M,M,M,M,M,M,M,D,M"
            Dim iSavedHeaderRows As Integer = ModFormatExcel.imPopulateExcelWithThisManyHeaderRows
            ModFormatExcel.smPopulateExcelWithColorColumnFormats = ""
            If ModFASB.bmVALRERELPar2 Then
                ' The bmVALRERELPar2 layout has three percent columns. It uses 5 header rows when
                ' opened from reports and 4 otherwise.
                sColumnFormats = "A,M,M,M,M,M,M,M,M,%,%,%,M,M,M,M,D,M"
                If bIWasCalledByReports Then
                    ModFormatExcel.imPopulateExcelWithThisManyHeaderRows = 5
                Else
                    ModFormatExcel.imPopulateExcelWithThisManyHeaderRows = 4
                End If
            End If
            ' A record 64 value of "D" replaces the format string, even when bmVALRERELPar2 chose its
            ' own.
            If moddata.samRecord(64) = "D" Then
                ' Slot 64 equal to "D" takes priority over both earlier format strings.
                sColumnFormats = "A,M,M,M,M,%,M,M,M,M,D,M"
            End If
            ' The workbook name is stored on the module before the export call reads it.
            ModFormatExcel.smAlternateExcelPopulateName = "BELTERA-SchedulePopulate.xlsx"
            ModListView.modLVfunPopulateExcel(Me, ModFormatExcel.smAlternateExcelPopulateName, ListView1, True, 0, 0, sColumnFormats, lblDark)
            ModFormatExcel.imPopulateExcelWithThisManyHeaderRows = iSavedHeaderRows
        End If
    End Sub

    ''' <summary>
    ''' F7 recalculates and redisplays.
    ''' </summary>
    Private Sub btnf7_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim eArgs As New System.EventArgs
        BtnDisplay_Click(sender, eArgs)
    End Sub

    ''' <summary>
    ''' The menu path checks LabelF6's visibility; the label path needs no check because a hidden
    ''' label cannot be clicked.
    ''' </summary>
    Private Sub btnf6_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If LabelF6.Visible Then
            psubf6()
        End If
    End Sub

    Private Sub LabelF6_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF6.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            psubf6()
        End If
    End Sub

    Private Sub btnf3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubCopyListView()
    End Sub

    Private Sub LabelF3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF3.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Dim eArgs As New System.EventArgs
            btnf3_Click(sender, eArgs)
        End If
    End Sub

    ''' <summary>
    ''' After load, editing any of these inputs hides the F5 and F6 labels and disables the F5 menu
    ''' item, so results are not saved or used while inputs differ from the last display.
    ''' </summary>
    Private Sub TboxPrincipal_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBoxCallDate.TextChanged, TBoxConvertibleDate.TextChanged, TBoxConvertibleRate.TextChanged, TboxNewCallDate.TextChanged, TboxNewCallPrice.TextChanged, TBoxAnyDueDate.TextChanged, CBPaymentsPerYear.TextChanged, TBoxPurchasedInterest.TextChanged
        If bIAmLoaded Then
            LabelF5.Visible = False
            mMenuF5.Enabled = False
            LabelF6.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' An override edit also clears the desired rate and the desired panel, so override and
    ''' desired-rate modes never remain active together.
    ''' </summary>
    Private Sub Tboxoverride_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBoxOverride.TextChanged
        If bIAmLoaded Then
            LabelF5.Visible = False
            mMenuF5.Enabled = False
            LabelF6.Visible = False
            If Trim(TBoxDesired.Text) <> "" Then
                TBoxDesired.Text = ""
            End If
            If PanelDesired.Visible Then
                psubSetDesiredBlank()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The payments-per-year value is updated even during load; only the label hiding waits for
    ''' bIAmLoaded.
    ''' </summary>
    Private Sub RB3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB3.CheckedChanged, RB5.CheckedChanged, RB4.CheckedChanged
        psubsetRB3text()
        If bIAmLoaded Then
            LabelF5.Visible = False
            mMenuF5.Enabled = False
            LabelF6.Visible = False
        End If
    End Sub

    Private Sub InputRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubRefreshInput()
    End Sub

    Private Sub psubShowMarketing_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frmMarketing As New FormMarketingRTB
        frmMarketing.ShowDialog(Me)
        frmMarketing.Dispose()
    End Sub

    ''' <summary>
    ''' The value starts at 2. RB3 gives 4, RB4 gives 2 and RB5 gives 1; if several were checked,
    ''' the later check wins.
    ''' </summary>
    Private Sub psubsetRB3text()
        dpaymentsperyear = 2
        If RB3.Checked Then
            dpaymentsperyear = 4
        End If
        If RB4.Checked Then
            dpaymentsperyear = 2
        End If
        If RB5.Checked Then
            dpaymentsperyear = 1
        End If
    End Sub

    ''' <summary>
    ''' RB1 gives 360, RB6 gives 365, and any other case gives 366.
    ''' </summary>
    Private Sub psubsetRB1text()
        ddaysinyear = 360
        If RB1.Checked Then
            ddaysinyear = 360
        ElseIf RB6.Checked Then
            ddaysinyear = 365
        Else
            ddaysinyear = 366
        End If
    End Sub

    Private Sub RB1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB1.CheckedChanged, RB6.CheckedChanged, RB7.CheckedChanged
        Dim dOldDaysInYear As Double = ddaysinyear
        psubsetRB1text()
        If bIAmLoaded Then
            LabelF5.Visible = False
            mMenuF5.Enabled = False
            ' Redisplays only when the day count actually changed, e.g. 360 to 365; reselecting
            ' the same basis does nothing.
            If dOldDaysInYear <> CInt(Format(ddaysinyear, "#0")) Then
                Try
                    Dim eArgs As New System.EventArgs
                    BtnDisplay_Click(sender, eArgs)
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    Private Sub DP1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DP1.ValueChanged
    End Sub

    Private Sub DP2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DP2.ValueChanged
    End Sub

    ''' <summary>
    ''' Keeps the F6 menu item enabled exactly while its label is visible.
    ''' </summary>
    Private Sub LabelF6_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF6.VisibleChanged
        mmenuF6.Enabled = LabelF6.Visible
    End Sub

    ''' <summary>
    ''' Switching totals-only always triggers a redisplay once the form is loaded.
    ''' </summary>
    Private Sub CBTotalsOnly_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBTotalsOnly.CheckedChanged
        If CBTotalsOnly.Checked Then
            bTotalsOnly = True
        Else
            bTotalsOnly = False
        End If
        If bIAmLoaded Then
            LabelF5.Visible = False
            mMenuF5.Enabled = False
            Dim eArgs As New System.EventArgs
            BtnDisplay_Click(sender, eArgs)
        End If
    End Sub

    ''' <summary>
    ''' CB1 and CB2 exclude each other. Checking CB1 unchecks CB2; CB2's handler skips redisplay
    ''' because CB1 is checked, then this handler redisplays. That gives one refresh per click.
    ''' </summary>
    Private Sub CB1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB1.CheckedChanged
        If CB1.Checked Then
            bShowQuarterlyTotals = True
            CB2.Checked = False
        Else
            bShowQuarterlyTotals = False
        End If
        If bIAmLoaded Then
            LabelF5.Visible = False
            mMenuF5.Enabled = False
            If Not CB2.Checked Then
                Dim eArgs As New System.EventArgs
                BtnDisplay_Click(sender, eArgs)
            End If
        End If
    End Sub

    Private Sub CB2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB2.CheckedChanged
        If CB2.Checked Then
            CB1.Checked = False
            bShowAnnualTotals = True
        Else
            bShowAnnualTotals = False
        End If
        If bIAmLoaded Then
            LabelF5.Visible = False
            mMenuF5.Enabled = False
            If Not CB1.Checked Then
                Dim eArgs As New System.EventArgs
                BtnDisplay_Click(sender, eArgs)
            End If
        End If
    End Sub

    ''' <summary>
    ''' On leaving the box, the month is reapplied when it differs from the current one or is not a
    ''' number.
    ''' </summary>
    Private Sub CBFiscalMonth_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBFiscalMonth.Leave
        If bIAmLoaded Then
            Try
                If CInt(CBFiscalMonth.Text) <> iEndingFiscalMonth Then
                    psubFiscalMonthChanged()
                    LabelF5.Visible = False
                    mMenuF5.Enabled = False
                End If
            Catch ex As Exception
                psubFiscalMonthChanged()
                LabelF5.Visible = False
                mMenuF5.Enabled = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Every keystroke also runs the month check, so an invalid entry is reverted immediately.
    ''' </summary>
    Private Sub CBFiscalMonth_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBFiscalMonth.TextChanged
        If bIAmLoaded Then
            psubFiscalMonthChanged()
            LabelF5.Visible = False
            mMenuF5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Months outside 1 to 12 revert the box to the previous month; a non-numeric entry counts as
    ''' 0. Example: "13" restores the old text with bIAmLoaded cleared so the revert does not
    ''' re-enter. A valid new month triggers a redisplay with a placeholder sender.
    ''' </summary>
    Private Sub psubFiscalMonthChanged()
        Dim iNewMonth As Integer
        Dim iOldMonth As Integer = iEndingFiscalMonth
        Try
            iNewMonth = CInt(CBFiscalMonth.Text)
        Catch ex As Exception
            iNewMonth = 0
        End Try
        If iNewMonth < 1 Or iNewMonth > 12 Then
            bIAmLoaded = False
            CBFiscalMonth.Text = CStr(iEndingFiscalMonth)
            bIAmLoaded = True
            Exit Sub
        End If
        iEndingFiscalMonth = iNewMonth
        If bIAmLoaded Then
            LabelF5.Visible = False
            mMenuF5.Enabled = False
            If iOldMonth <> iEndingFiscalMonth Then
                Try
                    Dim eArgs As New System.EventArgs
                    Dim oSender As Object = New Object
                    BtnDisplay_Click(oSender, eArgs)
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    Private Sub TBoxDesired_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBoxDesired.TextChanged
    End Sub

    ''' <summary>
    ''' In web mode F5 stays hidden whenever something tries to show it.
    ''' </summary>
    Private Sub LabelF5_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF5.VisibleChanged
        If ModCustomer.bmWeb Then
            LabelF5.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' F8 and F9 follow F3's visibility only when Excel or a PDF route exists; otherwise they stay
    ''' hidden.
    ''' </summary>
    Private Sub LabelF3_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF3.VisibleChanged
        If ModFormatExcel.bmTheyHaveExcel Then
            LabelF8.Visible = LabelF3.Visible
        Else
            LabelF8.Visible = False
        End If
        If moddata.smPDFExists Then
            LabelF9.Visible = LabelF3.Visible
        Else
            LabelF9.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Prints the list with SalPageTwo freshly emptied and bDoingPDF set, then hands both to
    ''' ModFormPDF. Errors are shown to the user, and the flag and list are reset whether or not the
    ''' PDF was made.
    ''' </summary>
    Private Sub pdf_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            SalPageTwo = New ArrayList
            bDoingPDF = True
            psubPrintListView(True)
            ModFormPDF(Me, SalPageTwo)
        Catch ex As Exception
            qsubOK("The PDF could not be created." & smFeed & smFeed & ex.Message, "PDF")
        End Try
        bDoingPDF = False
        SalPageTwo = New ArrayList
    End Sub
End Class
