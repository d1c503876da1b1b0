' Routes the form's function keys, labels, buttons and context menu to shared routines, and runs
' the rate or price calculation that feeds the schedule list view. Each key or label is a trigger
' that calls a psub routine, and F2 to F7 fire from the keyboard only when their on-screen label
' or button is visible. BtnEIR_Click either derives the effective rate or, when a desired rate is
' typed, derives a purchase price, and writes results into both text boxes and samRecord slots;
' BtnDisplay_Click reruns it before filling the list view. Input change handlers show F5 and hide
' F6 to mark unsaved data, and bIAmLoaded is cleared around programmatic text changes so those
' handlers skip them. Closing asks about saving and the clipboard, and Closed resets shared module
' state.
Imports System.ComponentModel

Partial Public Class FormVALREREL52
    Inherits RENLAVO.MasterForm

    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents LabelF3 As System.Windows.Forms.Label
    Friend WithEvents LabelF2 As System.Windows.Forms.Label
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu

    ''' <summary>
    ''' Read only at closing: when True, the close goes through qfunShouldClipboardbeCleared, which
    ''' can cancel it.
    ''' </summary>
    Dim bLVwasCopied As Boolean

    ''' <summary>
    ''' Set True at the start of every BtnEIR_Click run and cleared only on a successful rate or
    ''' price, so BtnDisplay_Click can tell whether to build the schedule.
    ''' </summary>
    Dim bErrorOccurred As Boolean
    ''' <summary>
    ''' Passed with the click position to qsubRTBOpenHelpLink when RTB1 is left-clicked.
    ''' </summary>
    Private sRTBLinks() As String
    ''' <summary>
    ''' BtnDisplay_Click builds the schedule only when this is above zero.
    ''' </summary>
    Dim dterm As Double
    ''' <summary>
    ''' Taken from samRecord(29) after a successful price calculation.
    ''' </summary>
    Dim dadjustedprincipal As Double
    ''' <summary>
    ''' Taken from samRecord(8) after a successful price calculation.
    ''' </summary>
    Dim ddeferral As Double
    ''' <summary>
    ''' When nonzero, BtnDisplay_Click fills the list view with this rate in place of the computed
    ''' dEIR.
    ''' </summary>
    Dim dEIRoverride As Double

    ''' <summary>
    ''' Escape and F1 always act; F2 to F6 act only while their label is visible, and F7 only while
    ''' BtnDisplay is visible, so the keyboard offers exactly what the screen offers.
    ''' </summary>
    Private Sub FormJournalPaste_KeyDown( _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.KeyEventArgs _
        ) Handles MyBase.KeyDown

        smKeyDown = e.KeyCode
        Select Case smKeyDown

            ' 27 is the Escape key code; 112 to 118 are F1 to F7.
            Case "27"
                psubEscape()

            Case "112" 'F1 
                psubF1()

            Case "113" 'F2
                If LabelF2.Visible = True Then btnf2_Click(sender, New System.EventArgs)


            Case "114" 'F3
                If LabelF3.Visible = True Then btnf3_Click(sender, New System.EventArgs)

            ' 67 is the C key, so Ctrl+C runs the same copy as F3, still gated on LabelF3 being
            ' visible.
            Case "67" 'F3 with Control
                If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                    If LabelF3.Visible = True Then btnf3_Click(sender, New System.EventArgs)
                End If

            Case "115" 'F4
                If LabelF4.Visible = True Then btnf4_Click(sender, New System.EventArgs)

            Case "116" 'F5
                If LabelF5.Visible = True Then btnf5_Click(sender, New System.EventArgs)

            Case "117" 'F6
                If LabelF6.Visible = True Then btnf6_Click(sender, New System.EventArgs)

            Case "118" 'F7
                If BtnDisplay.Visible = True Then btnf7_Click(sender, New System.EventArgs)


        End Select

    End Sub
    ''' <summary>
    ''' Rebuilds the menu on each popup; the source control falls back to RTB1 when none is reported
    ''' or when qfunWasIClicked says RTB1 was clicked.
    ''' </summary>
    Private Sub ContextMenu1_Popup(sender As Object, e As EventArgs) Handles ContextMenu1.Popup
        Dim oControl As System.Windows.Forms.Control

        oControl = ContextMenu1.SourceControl
        If IsNothing(oControl) Then
            oControl = RTB1
        Else
            If qfunWasIClicked(RTB1) Then
                oControl = RTB1
            End If
        End If
        ' New items are assembled in a separate ContextMenu and then handed, with ContextMenu1, to
        ' qsubAreMenusIdentical.
        ContextMenu1.MenuItems.Clear()
        Dim oTempMenu As New ContextMenu


        Dim bBoxes As Boolean
        bBoxes = ModForm.qfunAmIABox(oControl)
        With oTempMenu.MenuItems
            ' The item text is the F1 label with "F1" removed, so "F1 Help" gives " Help".
            .Add(Trim(LabelF1.Text).Replace("F1", ""), New System.EventHandler(AddressOf btnf1_Click))
            .Add("-")
            .Add(mMenuF2)
            .Add(mMenuF3)
            .Add(mmenuF6)
            .Add("-")
            .Add(mMenuF5)
            ' Box-specific items are added only for box controls, and any exception while adding
            ' them is swallowed so the rest of the menu still appears.
            If bBoxes Then
                Try
                    .Add("-")
                    QsubBoxMenuAddTo(oTempMenu)
                Catch
                End Try
            End If
        End With
        qsubAreMenusIdentical(ContextMenu1, oTempMenu)
    End Sub

    ''' <summary>
    ''' Only the left button triggers the label; other buttons do nothing here.
    ''' </summary>
    Private Sub LabelF4_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF4.MouseUp

        If e.Button = MouseButtons.Left Then btnf4_Click(sender, New System.EventArgs)

    End Sub
    ''' <summary>
    ''' F4 is the same action as Escape.
    ''' </summary>
    Private Sub btnf4_Click(sender As Object, e As EventArgs)
        psubEscape()
    End Sub
    Private Sub btnEscape_Click(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs)
        psubEscape()
    End Sub
    Private Sub btnf1_Click(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs)
        psubF1()
    End Sub

    Private Sub btnPrintPrefs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubPrintPrefs()
    End Sub
    Private Sub LabelF1_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF1.MouseUp

        If e.Button = MouseButtons.Left Then psubF1()

    End Sub

    ''' <summary>
    ''' LabelF5 being visible means input changed since the last save. Y saves and continues, C
    ''' cancels the close, and any other answer closes without saving.
    ''' </summary>
    Private Sub FormVALREREL52_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Dim ans As String

        If LabelF5.Visible = True Then
            ans = qfunMsgBox("Save this Input Data for next time?", "Input Data was changed", "YNC", "Y", "")
            Me.Refresh()
            Select Case ans
                Case "Y"
                    psubSaveInputData()
                Case "C"
                    e.Cancel = True
            End Select


        End If

        ' The clipboard question is asked only when the save prompt did not already cancel the
        ' close.
        If e.Cancel = False Then
            If bLVwasCopied = True Then
                If Not qfunShouldClipboardbeCleared(False) Then
                    e.Cancel = True
                    Me.Refresh()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Column widths are saved from ListView1 before it is disposed; the shared highlight, balloon
    ''' flag and column-name and method lists are reset so the next form starts empty.
    ''' </summary>
    Private Sub FormJournalPaste_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ModListView.imGraphInputLV2Highlight = 0
        modLVsubReopenAndSaveReportWidths(1, ListView1)
        bFASBisBalloon = False
        alMLVColumnNames = New ArrayList

        almMethods = New ArrayList

        ListView1.Dispose()
    End Sub

    ''' <summary>
    ''' A left click clears the list selection and opens any help link at the caret; errors while
    ''' opening the link are ignored.
    ''' </summary>
    Private Sub RTB1_mouseup(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RTB1.MouseUp
        If e.Button = MouseButtons.Left Then
            ListView1.SelectedItems.Clear()
            Try
                ModForm.qsubRTBOpenHelpLink(RTB1.SelectionStart, RTB1, sRTBLinks)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Widths are 800 plus the extra width from modColorfunHowWideAmI: with 200 extra, PanelScreens
    ''' becomes 1000 wide and RTB1 becomes 1000 minus its Left. Any exception stops the remaining
    ''' layout silently.
    ''' </summary>
    Private Sub FormVALREREL52_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Dim iX As Integer
        iX = ModColor.modColorfunHowWideAmI(Me)
        Try
            PanelScreens.Width = 800 + iX
            For Each Control1 As Control In Me.Controls
                ' The companion control is found by name, PanelScreens plus "PB", compared
                ' case-insensitively, and only the first match is resized.
                If UCase(Control1.Name) = UCase(PanelScreens.Name) + "PB" Then
                    Control1.Width = PanelScreens.Width
                    Exit For
                End If
            Next
            If qfunWin7() Then
                LabelF4.Left = PanelScreens.Width - (LabelF4.Width + 10)
                LabelF4.BringToFront()
            End If
            RTB1.Width = 800 - RTB1.Left + iX
            Panel1.Width = 800 - Panel1.Left + iX
            ListView1.Width = Panel1.Width
            ' Panel1 fills the form height below its top after subtracting caption, menu and
            ' horizontal scroll bar heights.
            Panel1.Height = Me.Height - (Panel1.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + SystemInformation.HorizontalScrollBarHeight)
            ListView1.Height = Panel1.Height - ListView1.Top
            ModListView.psubListViewAddHorizontalBar(ListView1, LBar2)
            ' After psubListViewAddHorizontalBar places LBar2, it is shifted by Panel1's top and
            ' left.
            With LBar2
                .Top += Panel1.Top
                .Left += Panel1.Left
            End With
        Catch
        End Try

    End Sub

    Private Sub BtnPrincipal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrincipal.Click
    End Sub

    Private Sub BtnRate_Click(sender As Object, e As EventArgs) Handles BtnRate.Click
    End Sub

    Private Sub BtnPayment_Click(sender As Object, e As EventArgs) Handles BtnPayment.Click
    End Sub

    Private Sub BtnTerm_Click(sender As Object, e As EventArgs) Handles BtnTerm.Click
    End Sub

    ''' <summary>
    ''' A blank TBoxDesired means compute the effective rate; otherwise its text is a desired rate
    ''' and a purchase price is computed. Results are reset first (dEIR -1, "?" shown, samRecord(16)
    ''' zeroed, error flag set), so every failure path leaves them in that state.
    ''' </summary>
    Private Sub BtnEIR_Click(sender As Object, e As EventArgs) Handles BtnEIR.Click
        Dim sErrorString As String
        Dim bTooMany As Boolean
        Dim bFailedCheck As Boolean


        Dim iPaymentsInYear As Integer

        Me.Cursor = Cursors.WaitCursor

        ' A non-empty return is the validation message; the calculation is skipped and the message
        ' shown.
        sErrorString = pfunMoveTextToVariables()
        dEIR = -1

        TboxEIRC.Text = "?"
        samRecord(16) = "0.00000"
        bErrorOccurred = True
        bFailedCheck = False

        If sErrorString = "" Then

            Dim i As Integer
            i = 0

            iPaymentsInYear = 12
            ' Payments per year is fixed at 12 for this calculation.
            samRecord(20) = CStr(iPaymentsInYear)
            If i = 0 Then


                If Trim(TBoxDesired.Text) = "" Then 'Computing Price
                    If PanelDesired.Visible Then psubSetDesiredBlank()
                    dEIR = modfunFASBBondCalculateRate()

                    ' A result below -9999 signals that the rate could not be found.
                    If dEIR < -9999 Then
                        sErrorString = sErrorString & "Effective interest rate could not be calculated" & smFeed
                        psubdisplayerror(sErrorString)
                    Else
                        ' Five decimals, so 5.123456 shows as "5.12346"; the same text is stored
                        ' in samRecord(16).
                        TboxEIRC.Text = Format(dEIR, "#0.00000")
                        TboxEIRC.Refresh()
                        samRecord(16) = TboxEIRC.Text
                        bErrorOccurred = False
                    End If
                Else 'computing rate
                    Dim d As Double
                    Dim sSave As String

                    d = 0

                    ' Snapshot of the record, restored by modUnpack if the price cannot be
                    ' calculated.
                    sSave = modPack()
                    Try

                        d = CDbl(TBoxDesired.Text)
                        'Ticket FASB11-2
                        If d > 0 Or d < 0 Then
                            'it's Valid
                        Else
                            ' d > 0 Or d < 0 is false only for zero, so a desired rate of 0
                            ' becomes 0.00001 and the user is told.
                            d = 0.00001
                            psubdisplayerror("Internally, a rate of " & Chr(34) & "0" & Chr(34) & " is considered an error so the schedule will be prepared using " & Chr(34) & "0.00001" & Chr(34) & " which will provide comparable results.")
                        End If

                        ' A negative price means failure and falls through to the restore below.
                        d = pfunFASBBondGetPurchasePrice(d)
                        'validity check
                        If d < 0 Then
                        Else
                            ' bIAmLoaded is cleared around the programmatic clear so handlers that
                            ' test it treat the change as not from the user.
                            bIAmLoaded = False
                            TboxEIRC.Text = ""
                            bIAmLoaded = True
                            TBoxDesiredPriceDollars.Text = samRecord(29)
                            Try
                                ' Price as a percent of samRecord(2): 9800 against 10000 gives
                                ' "98.00000"; a conversion error blanks the box.
                                TBoxDesiredPricePercent.Text = Format((CDbl(samRecord(29)) / CDbl(samRecord(2))) * 100, "#0.00000")
                                samRecord(28) = TBoxDesiredPricePercent.Text
                            Catch
                                TBoxDesiredPricePercent.Text = ""
                            End Try
                            ' A price equal to samRecord(2) counts as a premium.
                            If CDbl(samRecord(29)) >= CDbl(samRecord(2)) Then
                                LabelDDiscount.Text = "Premium"
                            Else
                                LabelDDiscount.Text = "Discount"
                            End If
                            TBoxDesiredDiscount.Text = samRecord(8)
                            PanelDesired.Visible = True
                            bErrorOccurred = False
                            ddeferral = CDbl(samRecord(8))
                            dadjustedprincipal = CDbl(samRecord(29))
                            dEIR = CDbl(samRecord(16))
                        End If
                    Catch
                        ' Any exception in this block, including non-numeric desired text, becomes
                        ' a failure that restores the snapshot.
                        d = -1
                    End Try
                    If d < 0 Then
                        sErrorString = "Price could not be calculated."
                        psubdisplayerror(sErrorString)
                        modUnpack(sSave)
                    End If
                End If
            End If
        Else
            psubdisplayerror(sErrorString)
        End If

        If bFailedCheck = True Then qsubDoing(False, "")

        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Reruns BtnEIR_Click so the schedule always uses freshly validated input. With an override of
    ''' 4.5, samRecord(16) becomes "4.50000" and dEIR is 4.5 only while psubFillListView runs, then
    ''' dEIR gets the computed rate back.
    ''' </summary>
    Private Sub BtnDisplay_Click(sender As Object, e As EventArgs) Handles BtnDisplay.Click
        Dim dLocalEIR As Double
        BtnEIR_Click(sender, New System.EventArgs)
        If Not bErrorOccurred Then
            If dterm > 0 Then
                dLocalEIR = dEIR
                If dEIRoverride <> 0 Then
                    dEIR = dEIRoverride
                    samRecord(16) = Format(dEIR, "#0.00000")
                End If
                psubFillListView()
                dEIR = dLocalEIR
                ' TboxEIRC shows the computed rate only when there is no override and no desired
                ' rate; otherwise it is left blank.
                If (dEIRoverride = 0) Then
                    If Trim(TBoxDesired.Text) = "" Then
                        TboxEIRC.Text = samRecord(16)
                    Else
                        bIAmLoaded = False
                        TboxEIRC.Text = ""
                        bIAmLoaded = True
                    End If

                Else
                    TboxEIRC.Text = ""
                End If
            Else
                psubdisplayerror("Invalid term")
            End If
        End If

    End Sub
    Private Sub btnf2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubPrintListView()
    End Sub

    Private Sub LabelF2_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF2.MouseUp

        If e.Button = MouseButtons.Left Then btnf2_Click(sender, New System.EventArgs)

    End Sub

    Private Sub LabelF5_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF5.MouseUp

        If e.Button = MouseButtons.Left Then btnf5_Click(sender, New System.EventArgs)

    End Sub
    Private Sub btnf5_Click(sender As Object, e As EventArgs)
        psubSaveInputData()
    End Sub

    Private Sub btnf7_Click(sender As Object, e As System.EventArgs)
        BtnDisplay_Click(sender, New System.EventArgs)
    End Sub

    Private Sub btnf6_Click(sender As Object, e As EventArgs)
        If LabelF6.Visible Then psubf6()
    End Sub

    Private Sub LabelF6_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF6.MouseUp
        If e.Button = MouseButtons.Left Then psubf6()
    End Sub
    Private Sub btnf3_Click(sender As Object, e As EventArgs)
        psubCopyListView()
    End Sub

    Private Sub LabelF3_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF3.MouseUp

        If e.Button = MouseButtons.Left Then btnf3_Click(sender, New System.EventArgs)

    End Sub
    ''' <summary>
    ''' After loading, any edit to these inputs marks data unsaved by showing F5 and enabling its
    ''' menu item, and hides F6. DP1 and DP2 write into TboxTerm and TboxIncome, so picking a date
    ''' lands here too.
    ''' </summary>
    Private Sub TboxPrincipal_TextChanged(sender As Object, e As EventArgs) Handles TboxPrincipal.TextChanged, TboxRate.TextChanged, _
    TboxPayment.TextChanged, TboxTerm.TextChanged, TboxIncome.TextChanged, TboxExpense.TextChanged, TBoxCallDate.TextChanged
        If bIAmLoaded Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            LabelF6.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Override and desired rate are mutually exclusive: editing the override clears the desired
    ''' rate and blanks the desired-price panel.
    ''' </summary>
    Private Sub Tboxoverride_TextChanged(sender As Object, e As EventArgs) Handles TBoxOverride.TextChanged
        If bIAmLoaded Then
            LabelF5.Visible = True

            mMenuF5.Enabled = True
            LabelF6.Visible = False

            If Trim(TBoxDesired.Text) <> "" Then
                bIAmLoaded = False
                TBoxDesired.Text = ""
                bIAmLoaded = True
            End If
            If PanelDesired.Visible Then psubSetDesiredBlank()

        End If

    End Sub

    Private Sub RB3_CheckedChanged(sender As Object, e As EventArgs) Handles RB3.CheckedChanged, RB5.CheckedChanged, RB4.CheckedChanged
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
        Dim form35 As New FormMarketingRTB
        form35.ShowDialog(Me)
        form35.Dispose()

    End Sub
    ''' <summary>
    ''' Defaults to 2 payments per year; RB3 gives 4, RB4 2 and RB5 1, and a later check wins if
    ''' several are set.
    ''' </summary>
    Private Sub psubsetRB3text()
        dpaymentsperyear = 2
        If RB1.Checked Then
        End If
        If RB2.Checked Then
        End If
        If RB3.Checked Then dpaymentsperyear = 4
        If RB4.Checked Then dpaymentsperyear = 2
        If RB5.Checked Then dpaymentsperyear = 1

    End Sub
    ''' <summary>
    ''' RB1 gives 360 days, RB6 365, and anything else 366.
    ''' </summary>
    Private Sub psubsetRB1text()
        ddaysinyear = 360

        If RB1.Checked Then
            ddaysinyear = 360
        Else
            If RB6.Checked Then
                ddaysinyear = 365
            Else
                ddaysinyear = 366
            End If
        End If
    End Sub
    Private Sub RB1_CheckedChanged(sender As Object, e As EventArgs) Handles RB1.CheckedChanged, RB6.CheckedChanged, RB7.CheckedChanged
        psubsetRB1text()
        If bIAmLoaded Then
            LabelF5.Visible = True

            mMenuF5.Enabled = True
            LabelF6.Visible = False
        End If

    End Sub

    Private Sub DP1_ValueChanged(sender As Object, e As EventArgs) Handles DP1.ValueChanged
        TboxTerm.Text = DP1.Value.ToShortDateString
    End Sub

    Private Sub DP2_ValueChanged(sender As Object, e As EventArgs) Handles DP2.ValueChanged
        TboxIncome.Text = DP2.Value.ToShortDateString
    End Sub

    ''' <summary>
    ''' Keeps the F6 menu item in step with its label, so hiding the label also disables the menu.
    ''' </summary>
    Private Sub LabelF6_VisibleChanged(sender As Object, e As EventArgs) Handles LabelF6.VisibleChanged
        mmenuF6.Enabled = LabelF6.Visible
    End Sub


    ''' <summary>
    ''' Marks data unsaved but, unlike the other input handlers, leaves F6 visible.
    ''' </summary>
    Private Sub CB1_CheckedChanged(sender As Object, e As EventArgs) Handles CB1.CheckedChanged
        'Ticket 113 
        If CB1.Checked Then
            bShowQuarterlyTotals = True
        Else
            bShowQuarterlyTotals = False
        End If
        If bIAmLoaded Then
            LabelF5.Visible = True

            mMenuF5.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Acts only when the typed month differs from iEndingFiscalMonth; text that CInt cannot
    ''' convert goes to the Catch path, where psubFiscalMonthChanged reverts it.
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
            psubFiscalMonthChanged()
            LabelF5.Visible = True

            mMenuF5.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Text outside 1 to 12 or not numeric, such as "13", is replaced by the current
    ''' iEndingFiscalMonth with bIAmLoaded cleared so the TextChanged handler does not rerun; "3" is
    ''' accepted and stored.
    ''' </summary>
    Private Sub psubFiscalMonthChanged()
        Dim i As Integer
        Try
            i = CInt(CBFiscalMonth.Text)
        Catch
            i = 0
        End Try

        If i < 1 Or i > 12 Then
            bIAmLoaded = False
            CBFiscalMonth.Text = CStr(iEndingFiscalMonth)
            bIAmLoaded = True
        Else
            iEndingFiscalMonth = i
            If bIAmLoaded Then
                LabelF5.Visible = True

                mMenuF5.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Typing a desired rate clears any override; clearing the desired rate blanks the
    ''' desired-price panel if it is showing.
    ''' </summary>
    Private Sub TBoxDesired_TextChanged(sender As Object, e As EventArgs) Handles TBoxDesired.TextChanged
        If bIAmLoaded Then
            If Trim(TBoxOverride.Text) <> "" Then
                bIAmLoaded = False
                TBoxOverride.Text = ""
                bIAmLoaded = True
            End If
            If Trim(TBoxDesired.Text) = "" Then
                If PanelDesired.Visible Then psubSetDesiredBlank()
            End If
        End If

    End Sub

End Class
