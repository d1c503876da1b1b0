' Handles the events of a bond schedule form: its buttons, F-key labels, option boxes, closing and
' resizing. Most input edits mark data as unsaved by showing LabelF5 and enabling mMenuF5, and
' several option changes rerun BtnDisplay_Click. BtnDisplay_Click first runs BtnEIR_Click, which
' either calculates an effective rate or, when TBoxDesired holds a value, derives a price. It
' continues only if that left bErrorOccurred False. Results pass between these methods through
' samrecord entries and form fields such as dEIR, and left clicks on the F labels forward to the
' matching btnf routines.
Imports System.ComponentModel
Partial Public Class FormVALREREL71Bonds
    Inherits MasterForm

    ''' <summary>
    ''' Its height is added back to Panel1 during resize when bmUse2019MenuStrip is set and
    ''' qfunIsEitherThreadAlive returns False.
    ''' </summary>
    Private menustrip1 As MenuStrip
#Disable Warning IDE1006 ' Naming Styles
    Private SalPageTwo As ArrayList       'page 2 of report, printed after device specific grid page
    ''' <summary>
    ''' True only while pdf_Click runs its two print passes.
    ''' </summary>
    Private bDoingPDF As Boolean
    ''' <summary>
    ''' Mirrors CBTotalsOnly; changing the box also reruns the display once the form is loaded.
    ''' </summary>
    Private bTotalsOnly As Boolean
    ''' <summary>
    ''' Set from CB2; checking CB2 unchecks CB1, so checking either box clears the other's flag.
    ''' </summary>
    Private bShowAnnualTotals As Boolean
    ''' <summary>
    ''' Here it is assigned only by psubFiscalMonthChanged, which accepts whole numbers 1 through 12
    ''' and otherwise puts this value back into CBFiscalMonth.
    ''' </summary>
    Private iEndingFiscalMonth As Integer 'holds the current fiscal year ending month
    Private bShowQuarterlyTotals As Boolean
    ''' <summary>
    ''' When bmVALRERELPar2 is set, chooses 5 rather than 4 Excel header rows in btnf8_Click.
    ''' </summary>
    Private bIWasCalledByReports As Boolean
#Enable Warning IDE1006 ' Naming Styles
    Private mMenuF5 As MenuItem
    ''' <summary>
    ''' When True, closing asks qfunShouldClipboardbeCleared and stays open if it returns False.
    ''' </summary>
    Private bLVwasCopied As Boolean
    ''' <summary>
    ''' BtnEIR_Click sets it True before calculating and clears it only on a successful rate or
    ''' price, and BtnDisplay_Click reads it to decide whether to fill the list.
    ''' </summary>
    Private bErrorOccurred As Boolean 'set to indicate new parameters should not be saved
    ''' <summary>
    ''' Passed with the caret position to qsubRTBOpenHelpLink when RTB1 is clicked.
    ''' </summary>
    Private sRTBLinks() As String
    ''' <summary>
    ''' Gates the change handlers; code sets it False around its own text changes so those edits do
    ''' not mark data as unsaved or start a recalculation.
    ''' </summary>
    Private bIAmLoaded As Boolean
    ''' <summary>
    ''' Its Enabled state follows LabelF6.Visible through LabelF6_VisibleChanged.
    ''' </summary>
    Private mmenuF6 As New MenuItem("Assigned")
    ''' <summary>
    ''' BtnEIR_Click resets it to -1; a value of -9999 or below from modfunFASBBondCalculateRate is
    ''' treated as a failed calculation.
    ''' </summary>
    Private dEIR As Double
    ''' <summary>
    ''' Set by psubsetRB3text to 4, 2 or 1, defaulting to 2.
    ''' </summary>
    Private dpaymentsperyear As Double
    ''' <summary>
    ''' Set by psubsetRB1text to 360, 365 or 366.
    ''' </summary>
    Private ddaysinyear As Double

    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents LabelF3 As System.Windows.Forms.Label
    Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TboxEIRC As System.Windows.Forms.TextBox

    Private Sub btnPrintPrefs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubPrintPrefs()
    End Sub

    Private Sub LabelF1_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF1.MouseUp
        If e.Button = MouseButtons.Left Then psubF1()
    End Sub

    ''' <summary>
    ''' Two checks in order: a save prompt while LabelF5 shows unsaved changes ("Y" saves then
    ''' closes, "C" cancels, anything else closes), then, only if still closing, the clipboard check
    ''' for a copied list.
    ''' </summary>
    Private Sub FormVALREREL71Bonds_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        If LabelF5.Visible = True Then
            Select Case qfunMsgBox("Save input and display options?", "Input or Display Data was changed", "YNC", "Y", "")
                Case "Y"
                    psubSaveInputData()
                Case "C"
                    e.Cancel = True
            End Select
        End If
        If e.Cancel = False Then
            If bLVwasCopied = True Then 'see if ok to close
                If qfunShouldClipboardbeCleared(False) = False Then
                    e.Cancel = True
                    Me.Refresh()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resets shared state used by other forms and saves column widths; the width save runs before
    ''' Dispose because it is handed ListView1.
    ''' </summary>
    Private Sub FormJournalPaste_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        imGraphInputLV2Highlight = 0
        modLVsubReopenAndSaveReportWidths(10, ListView1)
        bFASBisBalloon = False
        alMLVColumnNames = New ArrayList
        almMethods = New ArrayList
        ListView1.Dispose()
    End Sub

    ''' <summary>
    ''' Clears the list selection, then opens any link at the click position; errors from the link
    ''' lookup are ignored.
    ''' </summary>
    Private Sub RTB1_mouseup(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RTB1.MouseUp
        If e.Button = MouseButtons.Left Then
            ListView1.SelectedItems.Clear()
            Try
                ModForm.qsubRTBOpenHelpLink(RTB1.SelectionStart, RTB1, sRTBLinks)
            Catch : End Try
        End If

    End Sub

    ''' <summary>
    ''' Layout is computed against an 800-pixel design width plus the extra width from
    ''' modColorfunHowWideAmI; with an iOffset of 100, PanelScreens becomes 900 wide and RTB1 900
    ''' minus its Left. Any exception during layout is ignored.
    ''' </summary>
    Private Sub FormVALREREL71Bonds_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim iOffset As Integer = modColorfunHowWideAmI(Me)
        Try
        Catch ex As Exception : End Try

        'All sizing parameters for the screen PNG's must be in the 800 width 

        Try
            PanelScreens.Width = 800 + iOffset
            ' Finds the first control whose name is PanelScreens' name followed by "PB", compared
            ' case-insensitively, and gives it the panel's width.
            For Each c As Control In Me.Controls
                If UCase(c.Name) = UCase(PanelScreens.Name) & "PB" Then
                    c.Width = PanelScreens.Width
                    Exit For
                End If
            Next

            ' On the Win7 path LabelF4 is pinned 10 pixels inside the panel's right edge and
            ' brought in front of it.
            If qfunWin7() = True Then
                LabelF4.Left = PanelScreens.Width - (LabelF4.Width + 10)
                LabelF4.BringToFront()
            End If

            If iOffset <= 0 Then
                If Me.Width > 200 Then
                    If Me.Width < 800 Then
                        Dim x As Integer = Me.Width
                    End If
                End If
            End If

            RTB1.Width = 800 - RTB1.Left + iOffset
            Panel1.Width = 800 - Panel1.Left + iOffset
            ListView1.Width = Panel1.Width

            ' Panel1 fills the height left below its Top after subtracting caption, menu and
            ' horizontal scrollbar heights, so the ListView below it never runs past the window.
            Panel1.Height = Me.Height - (Panel1.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + SystemInformation.HorizontalScrollBarHeight)
            If bmUse2019MenuStrip = True And ModForm.qfunIsEitherThreadAlive() = False Then
                Panel1.Height += menustrip1.Height
            End If

            ListView1.Height = Panel1.Height - ListView1.Top
            ' LBar2 is positioned against ListView1 first, then shifted by Panel1's Top and Left.
            psubListViewAddHorizontalBar(ListView1, LBar2)
            With LBar2
                .Top += Panel1.Top
                .Left += Panel1.Left
            End With
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BtnPrincipal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub BtnRate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub BtnPayment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub BtnTerm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Works in one of two modes: a blank TBoxDesired calculates the effective rate, and any other
    ''' value is passed to pfunFASBBondGetPurchasePrice to derive a price.
    ''' </summary>
    Private Sub BtnEIR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Me.Cursor = Cursors.WaitCursor
        Dim sMsg As String = pfunMoveTextToVariables()

        ' Failure values are set up front, so any path that does not succeed leaves dEIR at -1,
        ' "?" in TboxEIRC and a zero rate in samrecord(16) and samrecord(34).
        dEIR = -1
        TboxEIRC.Text = "?"
        samrecord(16) = "0.00000"
        samrecord(34) = samrecord(16) 'see 34 as integrity check later fpr subfillistview
        bErrorOccurred = True
        Dim bWasRectengularCostBasis As Boolean = False
        If sMsg = "" Then
            Dim iError As Integer = 0
            ' samrecord(20) is forced to "12" before any rate or price calculation.
            samrecord(20) = "12" 'no mid period transactions with this application
            If iError = 0 Then 'This is a little patchwork here but, seems reasonable way to deal
                If Trim(TBoxDesired.Text) = "" Then
                    If PanelDesired.Visible = True Then
                        psubSetDesiredBlank()
                    End If
                    dEIR = modfunFASBBondCalculateRate()
                    ' The override replaces dEIR only when the calculation fails; with a
                    ' successful 5.12345 and an override of 6, dEIR stays 5.12345, but
                    ' samrecord(16) gets "6.00000" and TboxEIRC keeps "?".
                    If dEIRoverride <> 0 Then
                        If dEIR <= -9999 Then
                            dEIR = dEIRoverride
                        End If
                    End If
                    If dEIR <= -9999 Then
                        sMsg = sMsg & "Effective interest rate could not be calculated" & smFeed
                        psubdisplayerror(sMsg)
                    Else
                        If dEIRoverride = 0 Then
                            TboxEIRC.Text = Format(dEIR, "#0.00000")
                            TboxEIRC.Refresh()
                            samrecord(16) = TboxEIRC.Text
                        Else
                            samrecord(16) = Format(dEIRoverride, "#0.00000")
                        End If
                        samrecord(34) = samrecord(16)
                        bErrorOccurred = False
                        ' dConstantRate is refreshed from samrecord(39) only after a successful
                        ' rate.
                        dConstantRate = CDbl(samrecord(39))
                    End If
                Else 'get the desired discount
                    Dim dPrice As Double = 0
                    ' The modPack string is handed to modUnpack on every path through this branch,
                    ' even after a caught error, so the results are copied out to controls and
                    ' fields before that call.
                    Dim smToSave As String = modPack()
                    Try
                        dPrice = CDbl(TBoxDesired.Text)
                        ' Catches an exact zero, and also NaN, which fails both comparisons; "0"
                        ' is replaced by 0.00001 before pricing.
                        If Not (dPrice > 0 Or dPrice < 0) Then 'this is because dEIR will return -1 error here and we want a rate of 0% to work.
                            dPrice = 0.00001
                            psubdisplayerror("Internally, a rate of ""0"" is considered an error so the schedule will be prepared using ""0.00001"" which will provide comparable results.")
                        End If
                        ' A negative return means the price failed; a conversion error in the Try
                        ' is mapped to -1 so both reach the same error message.
                        dPrice = pfunFASBBondGetPurchasePrice(dPrice)
                        If dPrice >= 0 Then
                            bIAmLoaded = False
                            TboxEIRC.Text = ""
                            bIAmLoaded = True
                            TBoxDesiredPriceDollars.Text = samrecord(29)
                            Try
                                ' Percent of par is samrecord(29) divided by samrecord(2) times
                                ' 100, so 980 against 1000 gives 98.00000; a conversion failure
                                ' leaves the box blank.
                                TBoxDesiredPricePercent.Text = Format(CDbl(samrecord(29)) / CDbl(samrecord(2)) * 100, "#0.00000")
                                samrecord(28) = TBoxDesiredPricePercent.Text
                            Catch
                                TBoxDesiredPricePercent.Text = ""
                            End Try
                            ' An equal price counts as a premium: 1000 against 1000 is labelled
                            ' "Premium".
                            If CDbl(samrecord(29)) >= CDbl(samrecord(2)) Then 'Label that will appear later in subfillistview
                                LabelDDiscount.Text = "Premium"
                            Else
                                LabelDDiscount.Text = "Discount"
                            End If
                            TBoxDesiredDiscount.Text = samrecord(8)
                            PanelDesired.Visible = True
                            bErrorOccurred = False
                            ddeferral = CDbl(samrecord(8))  'We need this near future
                            dadjustedprincipal = CDbl(samrecord(29))
                            dEIR = CDbl(samrecord(16))
                        End If
                    Catch
                        dPrice = -1
                    End Try
                    If dPrice < 0 Then 'Desired discount is in tboxdesireed
                        sMsg = "Price could not be calculated."
                        psubdisplayerror(sMsg)
                    End If
                    modUnpack(smToSave)
                End If
            End If
        Else
            psubdisplayerror(smFeed & sMsg)
        End If
        If bWasRectengularCostBasis Then
            qsubDoing(False, "")
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Reruns BtnEIR_Click and, only when it succeeded and dterm is positive, fills the list with
    ''' the full schedule.
    ''' </summary>
    Private Sub BtnDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDisplay.Click

        Dim e2 As New EventArgs
        BtnEIR_Click(sender, e2)
        If bErrorOccurred = False Then 'see prior routine
            'I do this here in case display works in iterative mode (there is no good breakpoint to do it there.
            'dterm, samrecord(16) and so on are all set.
            If dterm > 0 Then 'calculate and display whole schedule
                ' An override is used only for filling the list: dEIR and samrecord(16) and (34)
                ' take the override, and dEIR gets its calculated value back afterwards.
                Dim dTempEIR As Double = dEIR
                If dEIRoverride <> 0 Then
                    dEIR = dEIRoverride
                    samrecord(16) = Format(dEIR, "#0.00000")
                    samrecord(34) = samrecord(16)
                End If
                psubFillListView()
                ' A message left by psubFillListView is shown once and then cleared, so the next
                ' display does not repeat it.
                If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                    Call psubdisplayerror(Trim(smRecalculatingCostBasisEIRerrormessage))
                    smRecalculatingCostBasisEIRerrormessage = ""
                End If
                dEIR = dTempEIR
                ' After filling, TboxEIRC shows samrecord(34) only for a calculated rate with no
                ' override; in desired-price or override mode it is blanked.
                If dEIRoverride = 0 Then
                    If Trim(TBoxDesired.Text) = "" Then 'not priced on a desired rate of return
                        TboxEIRC.Text = samrecord(34)
                    Else
                        bIAmLoaded = False 'don't trigger a change of font color a red.
                        TboxEIRC.Text = ""
                        bIAmLoaded = True
                    End If
                Else
                    TboxEIRC.Text = ""
                End If
            Else 'the error would already have been handled
                ' Reached when the rate or price succeeded but dterm is zero or negative.
                psubdisplayerror("Invalid term")
            End If

        End If
    End Sub

    Private Sub btnf2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubPrintListView(True) 'Call the report generation subroutine.
        ' A second print pass runs only when samrecord(57) is not blank.
        If Trim(samrecord(57)) <> "" Then
            psubPrintListView(False)
        End If
    End Sub
    Private Sub LabelF2_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF2.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim e2 As New EventArgs
            btnf2_Click(sender, e2)
        End If
    End Sub
    Private Sub LabelF5_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF5.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim e2 As New EventArgs
            btnf5_Click(sender, e2)
        End If
    End Sub

    Private Sub LabelF9_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF9.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim e2 As New EventArgs
            pdf_Click(sender, e2)
        End If
    End Sub

    Private Sub btnf5_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubSaveInputData()
    End Sub


    Private Sub LabelF8_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF8.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim e2 As New EventArgs
            btnf8_Click(sender, e2)
        End If
    End Sub

    Private Sub btnf8_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Export is only possible while LabelF8 is shown, which LabelF3_VisibleChanged ties to
        ' Excel being available.
        If LabelF8.Visible = False Then Exit Sub
        ' One format entry per exported column: 14 normally, 18 when bmVALRERELPar2 is set.
        Dim sPassA As String = "A,M,M,M,M,M,M,M,M,M,M,M,D,M"
        ' The shared header-row count is saved here and put back after the export, so the 4- or
        ' 5-row setting applies only to this call; the column colour formats are cleared before
        ' each export.
        Dim iOldLines As Integer = imPopulateExcelWithThisManyHeaderRows

        smPopulateExcelWithColorColumnFormats = ""
        If bmVALRERELPar2 = True Then
            sPassA = "A,M,M,M,M,M,M,M,M,%,%,%,M,M,M,M,D,M"
            If bIWasCalledByReports = True Then
                imPopulateExcelWithThisManyHeaderRows = 5
            Else
                imPopulateExcelWithThisManyHeaderRows = 4
            End If
        End If
        Dim sMsg As String = modLVfunPopulateExcel(Me, samCompanies(0, 15), ListView1, True, 0, 0, sPassA, lblDark)
        imPopulateExcelWithThisManyHeaderRows = iOldLines
        If sMsg <> "" Then
        End If
    End Sub
    Private Sub btnf7_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim e2 As New EventArgs
        ' Reruns the whole rate calculation and display.
        BtnDisplay_Click(sender, e2)
    End Sub

    Private Sub btnf6_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If LabelF6.Visible Then psubf6()
    End Sub
    Private Sub LabelF6_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF6.MouseUp
        If e.Button = MouseButtons.Left Then psubf6()
    End Sub
    Private Sub btnf3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubCopyListView() 'Call the invisible list view

    End Sub

    Private Sub LabelF3_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF3.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim e2 As New EventArgs
            btnf3_Click(sender, e2)
        End If
    End Sub

    ''' <summary>
    ''' Any of these input edits marks data as unsaved and hides LabelF6, whose action depends on
    ''' saved input.
    ''' </summary>
    Private Sub TboxPrincipal_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
            TBoxCallDate.TextChanged, TBoxConvertibleDate.TextChanged, TBoxConvertibleRate.TextChanged, _
            TboxNewCallDate.TextChanged, TboxNewCallPrice.TextChanged, TBoxAnyDueDate.TextChanged, _
            CBPaymentsPerYear.TextChanged, TBoxPurchasedInterest.TextChanged
        If bIAmLoaded Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            LabelF6.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' An override edit also clears TBoxDesired and blanks the desired-price panel, so BtnEIR_Click
    ''' switches to the rate calculation instead of pricing.
    ''' </summary>
    Private Sub Tboxoverride_TextChanged(sender As Object, e As EventArgs) Handles TBoxOverride.TextChanged
        If bIAmLoaded Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            LabelF6.Visible = False
            If Trim(TBoxDesired.Text) = "" Then
            Else
                TBoxDesired.Text = ""
            End If
            If PanelDesired.Visible Then psubSetDesiredBlank()
        End If
    End Sub
    ''' <summary>
    ''' Payment frequency is recomputed on every change, but data is marked as unsaved only once the
    ''' form is loaded.
    ''' </summary>
    Private Sub RB3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB3.CheckedChanged, RB5.CheckedChanged, RB4.CheckedChanged

        psubsetRB3text()
        If bIAmLoaded Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            LabelF6.Visible = False
        End If

    End Sub

    Private Sub InputRefresh_Click(sender As Object, e As EventArgs)
        psubRefreshInput()
    End Sub

    Private Sub psubShowMarketing_click(sender As Object, e As EventArgs)
        Dim frmMarketing = New FormMarketingRTB
        frmMarketing.ShowDialog(Me)
        frmMarketing.Dispose()
    End Sub

    ''' <summary>
    ''' Starts at 2 and lets each checked option overwrite it: RB3 gives 4, RB4 gives 2, RB5 gives
    ''' 1; RB1 and RB2 leave the value unchanged.
    ''' </summary>
    Private Sub psubsetRB3text()
        dpaymentsperyear = 2
        If RB1.Checked = True Then

        End If
        If RB2.Checked = True Then

        End If
        If RB3.Checked = True Then
            dpaymentsperyear = 4
        End If
        If RB4.Checked = True Then
            dpaymentsperyear = 2
        End If
        If RB5.Checked = True Then
            dpaymentsperyear = 1
        End If
    End Sub

    ''' <summary>
    ''' RB1 gives 360 and RB6 gives 365; any other state, including neither being checked, gives
    ''' 366.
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

    ''' <summary>
    ''' The display is rerun only when the day count actually changes, for example 360 to 365;
    ''' errors from that rerun are ignored.
    ''' </summary>
    Private Sub RB1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB1.CheckedChanged, RB6.CheckedChanged, RB7.CheckedChanged
        Dim dPrior As Double = ddaysinyear
        psubsetRB1text()
        If bIAmLoaded Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            If CInt(Format(ddaysinyear, "#0")) <> dPrior Then
                'The rates will change so, recalculate
                Try
                    Dim e2 As New EventArgs
                    BtnDisplay_Click(sender, e2)
                Catch : End Try
            End If
        End If
    End Sub

    Private Sub DP1_ValueChanged(sender As Object, e As EventArgs) Handles DP1.ValueChanged

    End Sub

    Private Sub DP2_ValueChanged(sender As Object, e As EventArgs) Handles DP2.ValueChanged

    End Sub

    Private Sub LabelF6_VisibleChanged(sender As Object, e As EventArgs) Handles LabelF6.VisibleChanged
        ' Keeps the menu item's Enabled state in step with the label.
        mmenuF6.Enabled = LabelF6.Visible
    End Sub

    Private Sub CBTotalsOnly_CheckedChanged(sender As Object, e As EventArgs) Handles CBTotalsOnly.CheckedChanged
        If CBTotalsOnly.Checked Then
            bTotalsOnly = True
        Else
            bTotalsOnly = False
        End If
        If bIAmLoaded Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            Dim e2 As New EventArgs
            ' Totals-only changes the listed rows, so the schedule is rebuilt at once.
            BtnDisplay_Click(sender, e2)
        End If
    End Sub

    ''' <summary>
    ''' Checking CB1 while CB2 is checked unchecks CB2, whose handler skips the display because CB1
    ''' is checked; control then returns here, CB2 is clear, and the display runs once.
    ''' </summary>
    Private Sub CB1_CheckedChanged(sender As Object, e As EventArgs) Handles CB1.CheckedChanged
        If CB1.Checked Then
            bShowQuarterlyTotals = True
            CB2.Checked = False
        Else
            bShowQuarterlyTotals = False
        End If
        If bIAmLoaded Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            If CB2.Checked = False Then
                Dim e2 As New EventArgs
                BtnDisplay_Click(sender, e2)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirror image of CB1_CheckedChanged; unchecking the other box and the checks around the
    ''' display keep it to one rebuild per click.
    ''' </summary>
    Private Sub CB2_CheckedChanged(sender As Object, e As EventArgs) Handles CB2.CheckedChanged
        If CB2.Checked Then
            CB1.Checked = False
            bShowAnnualTotals = True
        Else
            bShowAnnualTotals = False
        End If
        If bIAmLoaded Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            If CB1.Checked = False Then
                Dim e2 As New EventArgs
                BtnDisplay_Click(sender, e2)
            End If
        End If

    End Sub
    ''' <summary>
    ''' On leaving the box, a value that differs from iEndingFiscalMonth or cannot be read as a
    ''' number is sent to psubFiscalMonthChanged for checking.
    ''' </summary>
    Private Sub CBFiscalMonth_Leave(sender As Object, e As EventArgs) Handles CBFiscalMonth.Leave
        If bIAmLoaded Then
            Try
                If CInt(CBFiscalMonth.Text) <> iEndingFiscalMonth Then
                    psubFiscalMonthChanged()
                    LabelF5.Visible = True
                    mMenuF5.Enabled = True
                End If
            Catch
                psubFiscalMonthChanged()
                LabelF5.Visible = True
                mMenuF5.Enabled = True
            End Try
        End If

    End Sub
    Private Sub CBFiscalMonth_TextChanged(sender As Object, e As EventArgs) Handles CBFiscalMonth.TextChanged
        If bIAmLoaded Then
            ' Checks on every edit, so by the time the box is left the value usually already
            ' matches iEndingFiscalMonth.
            psubFiscalMonthChanged()
            LabelF5.Visible = True
            mMenuF5.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Validates the month: anything outside 1 to 12, or text that is not a number, puts the
    ''' previous month back with bIAmLoaded False so the reset does not re-enter this routine. "13"
    ''' reverts to the stored month; a valid new month is stored and reruns the display.
    ''' </summary>
    Private Sub psubFiscalMonthChanged()
        Dim iNewMonth As Integer
        Dim iOldMonth As Integer = iEndingFiscalMonth
        Try
            iNewMonth = CInt(CBFiscalMonth.Text)
        Catch
            iNewMonth = 0
        End Try
        If iNewMonth < 1 Or iNewMonth > 12 Then
            bIAmLoaded = False
            CBFiscalMonth.Text = CStr(iEndingFiscalMonth)
            bIAmLoaded = True
        Else
            iEndingFiscalMonth = iNewMonth
            If bIAmLoaded Then
                LabelF5.Visible = True
                mMenuF5.Enabled = True
                If iOldMonth <> iEndingFiscalMonth Then
                    Try
                        Dim E2 As New EventArgs
                        Dim sender As Object = New Object
                        BtnDisplay_Click(sender, E2)
                    Catch : End Try
                End If
            End If
        End If
    End Sub

    Private Sub TBoxDesired_TextChanged(sender As Object, e As EventArgs) Handles TBoxDesired.TextChanged
        If bIAmLoaded Then
        End If
    End Sub

    Private Sub LabelF5_VisibleChanged(sender As Object, e As EventArgs) Handles LabelF5.VisibleChanged
        ' In web mode LabelF5 is always hidden, so the save prompt on closing never appears.
        If bmWeb Then LabelF5.Visible = False

    End Sub
    Private Sub LabelF3_VisibleChanged(sender As Object, e As EventArgs) Handles LabelF3.VisibleChanged
        ' The Excel label shows and hides with LabelF3 only when Excel is available, and the PDF
        ' label only when smPDFExists is set.
        If bmTheyHaveExcel Then
            LabelF8.Visible = LabelF3.Visible
            If bmMarketing Then
            End If
        Else
            LabelF8.Visible = False
        End If

        If smPDFExists Then
            LabelF9.Visible = LabelF3.Visible
        Else
            LabelF9.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Prints the first pass, a marker string, then the second pass into SalPageTwo while bDoingPDF
    ''' is True, and passes the collected list to ModFormPDF; any error is reported with its
    ''' message.
    ''' </summary>
    Private Sub pdf_Click(sender As Object, e As EventArgs)
        'TEMPORARY creates a pdf of page 2 for testing
        Try
            'TESTING assume it is page 2, Tell is to start a new page on the PDF
            SalPageTwo = New ArrayList
            bDoingPDF = True
            Call psubPrintListView(True)
            SalPageTwo.Add("JUMP TO NEW DOCUMENT")
            Call psubPrintListView(False)
            ModFormPDF(Me, SalPageTwo)
        Catch ex As Exception
            qsubOK("The PDF could not be created." & smFeed & smFeed & ex.Message, "PDF")
        End Try
        ' Reset after the export even when it throws.
        bDoingPDF = False
        SalPageTwo = New ArrayList
    End Sub
End Class
