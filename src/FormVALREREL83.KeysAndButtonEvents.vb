' Routes keyboard shortcuts, function-key labels, the context menu and input-control changes on an
' amortization-style form to shared routines, and drives the rate-then-schedule calculation.
' BtnDisplay_Click always runs BtnEIR_Click first, which loads the input text into samRecord and
' computes dEIR, and reports failure through bErrorOccurred; only then is the list view filled.
' Input handlers mark the data as changed by showing LabelF5 and enabling mMenuF5, and the Closing
' handler reads that label to decide whether to offer a save. bIAmLoaded is turned off around
' programmatic text changes so the change handlers exit early instead of re-triggering themselves.
Imports System.ComponentModel
Imports vb = Microsoft.VisualBasic

Partial Public Class FormVALREREL83
    Inherits MasterForm

    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents LabelF3 As System.Windows.Forms.Label
    Friend WithEvents LabelF2 As System.Windows.Forms.Label
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents LabelF4 As System.Windows.Forms.Label

    <CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2213:DisposableFieldsShouldBeDisposed", Justification:="<Pending>")>
    Private mMenuF5 As MenuItem
    ''' <summary>
    ''' Set by BtnEIR_Click (True until a rate or price is produced) and read by BtnDisplay_Click to
    ''' skip building the schedule.
    ''' </summary>
    Private bErrorOccurred As Boolean
    ''' <summary>
    ''' Link table handed to qsubRTBOpenHelpLink when RTB1 is clicked.
    ''' </summary>
    Private sRTBLinks() As String
    <CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2213:DisposableFieldsShouldBeDisposed", Justification:="<Pending>")>
    Private mMenuF2 As MenuItem
    <CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2213:DisposableFieldsShouldBeDisposed", Justification:="<Pending>")>
    Private mMenuF3 As MenuItem

    Private dterm As Double ' years times payments per year
    ''' <summary>
    ''' Filled from samRecord(29) when a desired price is accepted in BtnEIR_Click.
    ''' </summary>
    Private dadjustedprincipal As Double
    ''' <summary>
    ''' Filled from samRecord(8) on the same desired-price path as dadjustedprincipal.
    ''' </summary>
    Private ddeferral As Double

    Private Sub FormJournalPaste_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' CStr of a Keys value yields its numeric code, so the cases match on numbers: 27 is
        ' Escape, 67 is C, and 112 to 120 are F1 to F9.
        smKeyDown = CStr(e.KeyCode)
        Select Case smKeyDown
            Case "27"
                'escape
                psubEscape()
            Case "112"
                psubF1()
            Case "113"
                ' Each function key fires only while its label is visible, so a hidden command
                ' can't be reached from the keyboard either.
                If LabelF2.Visible = True Then btnf2_Click(sender, New System.EventArgs)
            Case "114"
                If LabelF3.Visible = True Then btnf3_Click(sender, New System.EventArgs)
            Case "67"
                'ctrl-C
                If (Control.ModifierKeys And Keys.Control) = Keys.Control AndAlso LabelF3.Visible = True Then btnf3_Click(sender, New System.EventArgs)
            Case "115"
                If LabelF4.Visible = True Then btnf4_Click(sender, New System.EventArgs)
            Case "116"
                If LabelF5.Visible = True Then btnf5_Click(sender, New System.EventArgs)
            Case "117"
                If LabelF6.Visible = True Then btnf6_Click(sender, New System.EventArgs)
            Case "118"
                ' F7 is gated on BtnDisplay rather than a label and runs the same recalculation as
                ' that button.
                If BtnDisplay.Visible = True Then btnf7_Click(sender, New System.EventArgs)
            Case "119"
                If LabelF8.Visible = True Then btnf8_Click(sender, New System.EventArgs)
            Case "120"
                If LabelF9.Visible = True Then btnf9_Click(sender, New System.EventArgs)
        End Select
    End Sub

    Private Sub ContextMenu1_Popup(sender As Object, e As EventArgs) Handles ContextMenu1.Popup
        'For BOXES..
        'copy, recalculate, unlock, reset
        Dim C1 As Control = ContextMenu1.SourceControl
        If C1 Is Nothing Then
            C1 = RTB1
        ElseIf qfunWasIClicked(RTB1) Then
            C1 = RTB1
        End If
        ' The live menu is emptied and a new one is assembled from scratch on each popup, then
        ' both are passed to qsubAreMenusIdentical.
        ContextMenu1.MenuItems.Clear()
        Dim mnuNEW As New ContextMenu
        Dim bAmIABox As Boolean = moddata.ModForm.qfunAmIABox(C1)
        With mnuNEW.MenuItems
            'F-1
            .Add(vb.Trim(LabelF1.Text).Replace("F1", ""), AddressOf btnf1_Click)
            .Add("-")
            .Add(mMenuF2)
            .Add(mMenuF3)
            .Add("-")
            .Add(mMenuF5)
            ' Box-specific entries are appended only for controls qfunAmIABox accepts; any error
            ' while adding them is swallowed so the rest of the menu still shows.
            If bAmIABox = True Then
                Try
                    .Add("-")
                    QsubBoxMenuAddTo(mnuNEW)
                Catch
                End Try
            End If
        End With
        qsubAreMenusIdentical(ContextMenu1, mnuNEW)
    End Sub

    Private Sub LabelF4_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF4.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then btnf4_Click(sender, New System.EventArgs)
    End Sub
    Private Sub btnf4_Click(sender As Object, e As EventArgs)
        psubEscape()
    End Sub

    Private Sub btnEscape_Click(sender As Object, e As EventArgs)
        psubEscape()
    End Sub
    Private Sub btnf1_Click(sender As Object, e As EventArgs)
        psubF1()
    End Sub
    Private Sub btnPrintPrefs_Click(sender As Object, e As EventArgs)
        psubPrintPrefs()
    End Sub
    Private Sub LabelF1_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF1.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then psubF1()
    End Sub


    ''' <summary>
    ''' LabelF5 being visible is the changed-data marker set by the input handlers. Answer "Y"
    ''' saves, "C" keeps the form open, and "N" closes without saving.
    ''' </summary>
    Private Sub FormVALREREL83_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        If LabelF5.Visible = True Then
            Dim sAnswer As String = qfunMsgBox("Save this Input Data for next time?", "Input Data was changed", "YNC", "Y", "")
            Refresh()
            Select Case sAnswer
                Case "Y"
                    psubSaveInputData()
                Case "C"
                    e.Cancel = True
            End Select
        End If
        ' When the list view was copied and qfunShouldClipboardbeCleared(False) returns False, the
        ' close is cancelled.
        If e.Cancel = False AndAlso bLVwasCopied = True AndAlso qfunShouldClipboardbeCleared(False) = False Then
            e.Cancel = True
            Refresh()
        End If
    End Sub

    Private Sub FormJournalPaste_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        imGraphInputLV2Highlight = 0

        ' Column widths are saved while ListView1 still exists, before it is disposed below; the
        ' shared lists and flags are reset so the next form starts fresh.
        modLVsubReopenAndSaveReportWidths(1, ListView1)
        ModFASB.bFASBisBalloon = False
        alMLVColumnNames = New ArrayList
        almMethods = New ArrayList
        ListView1.Dispose()
    End Sub

    Private Sub RTB1_mouseup(sender As Object, e As MouseEventArgs) Handles RTB1.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            'don't allow this to mess with listview selected items
            ListView1.SelectedItems.Clear()
            Try
                moddata.ModForm.qsubRTBOpenHelpLink(RTB1.SelectionStart, RTB1, sRTBLinks)
            Catch
            End Try
        End If
    End Sub

    Private Sub FormVALREREL83_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Widths are laid out for an 800-pixel base plus the extra width modColorfunHowWideAmI
        ' reports; with 200 extra, PanelScreens becomes 1000 and RTB1 at Left 10 becomes 990.
        Dim dwidth As Integer = modColorfunHowWideAmI(Me)
        Try
            PanelScreens.Width = 800 + dwidth
            For Each cControl As Control In Me.Controls
                ' Finds the companion control whose name is PanelScreens' name plus "PB", ignoring
                ' case, and gives it the same width.
                If UCase(cControl.Name) = UCase(PanelScreens.Name) & "PB" Then
                    cControl.Width = PanelScreens.Width
                    Exit For
                End If
            Next
            If qfunWin7() Then
                LabelF4.Left = PanelScreens.Width - (LabelF4.Width + 10)
                LabelF4.BringToFront()
            End If
            RTB1.Width = 800 - RTB1.Left + dwidth
            Panel1.Width = 800 - Panel1.Left + dwidth
            ListView1.Width = Panel1.Width
            ' Panel height is the form height less the panel's top and the caption, menu and
            ' horizontal scroll bar heights.
            Panel1.Height = Me.Height - (Panel1.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + SystemInformation.HorizontalScrollBarHeight)
            ListView1.Height = Panel1.Height - ListView1.Top
            psubListViewAddHorizontalBar(ListView1, LBar2)
            ' Adds Panel1's origin to the position the helper gave LBar2, so the bar lines up with
            ' the list view inside the panel.
            LBar2.Top += Panel1.Top
            LBar2.Left += Panel1.Left
        Catch
            'at load time - errors
        End Try
    End Sub

    Private Sub BtnPrincipal_Click(sender As Object, e As EventArgs)
    End Sub
    Private Sub BtnRate_Click(sender As Object, e As EventArgs)
    End Sub
    Private Sub BtnPayment_Click(sender As Object, e As EventArgs)
    End Sub
    Private Sub BtnTerm_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub BtnEIR_Click(sender As Object, e As EventArgs)
        'calculate a rate
        'input data is required only
        Me.Cursor = Cursors.WaitCursor
        ' pfunMoveTextToVariables copies the inputs into samRecord and returns an empty string
        ' when they are valid.
        Dim sError As String = pfunMoveTextToVariables()
        Dim bImBusy As Boolean
        ' Results start in a failed state: dEIR -1, "?" in the box and a zero rate in
        ' samRecord(16) and (34), so a later error leaves no stale value behind.
        dEIR = -1
        TboxEIRC.Text = "?"
        samRecord(16) = "0.00000"
        samRecord(34) = samRecord(16)
        bErrorOccurred = True
        bImBusy = False 'don't need to set Doing in this form
        If sError = "" Then
            Dim iLoopCount As Integer = 0
LoopThroughDesired:
            'everything is good to go...all input is in the array
            samRecord(20) = "12"
            If iLoopCount = 0 Then

                'instead of calculating our price..
                'do we have a desired price in the box?...
                TBoxDesired.Text = ""
                If Trim(TBoxDesired.Text) = "" Then
                    'clear discount out here like we do with the rest of theinput
                    'is it empty
                    If PanelDesired.Visible = True Then psubSetDesiredBlank()
                    'no, we are calculating EIR
                    dEIR = pfunModVALREREL84CalculateARate(samRecord(3), samRecord(22), CDbl(samRecord(2)), CDbl(samRecord(29)), True, 0)
                    modExcelCloseVariables()
                    If dEIR <= -9999 Then sError = "Unable to calculate a daily rate"

                    If sError = "" Then
                        ' The rate is stored as a percentage with ten decimals: 0.0525 becomes
                        ' "5.2500000000".
                        samRecord(16) = Format(dEIR * 100, "#0.0000000000")
                        TboxEIRC.Text = samRecord(16)
                        bErrorOccurred = False
                    Else
                        'error
                        psubdisplayerror(sError)
                    End If
                Else
                    'desired price is full of something..use the something
                    Dim dDesire As Double = 0
                    ' The packed state is taken before trying the desired price and passed back to
                    ' modUnpack if that attempt fails.
                    Dim sPack As String = modPack()
                    Try
                        dDesire = CDbl(TBoxDesired.Text)
                        If dDesire > 0 Or dDesire < 0 Then
                            'positive or negative is ok
                        Else
                            'can't be zero
                            dDesire = 0.00001
                            psubdisplayerror("Internally, a rate of ""0"" is considered an error so the schedule will be prepared using ""0.00001"" which will provide comparable results.")
                        End If
                        ' A negative result from pfunFASBBondGetPurchasePrice means no price; the
                        ' Catch also forces -1, so both failures reach the error report below.
                        dDesire = pfunFASBBondGetPurchasePrice(dDesire)
                        If dDesire < 0 Then
                            'oops
                        Else
                            'it took
                            bIAmLoaded = False
                            TboxEIRC.Text = ""
                            bIAmLoaded = True
                            TBoxDesiredPriceDollars.Text = samRecord(29)
                            Try
                                ' Price as a percent of principal: 98500 against 100000 gives
                                ' "98.50000"; a failed conversion or division leaves the percent
                                ' box empty.
                                TBoxDesiredPricePercent.Text = Format(CDbl(samRecord(29)) / CDbl(samRecord(2)) * 100, "#0.00000")
                                samRecord(28) = TBoxDesiredPricePercent.Text
                            Catch
                                TBoxDesiredPricePercent.Text = ""
                            End Try
                            ' A price equal to the principal is labelled Premium, not Discount.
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
                        dDesire = -1
                    End Try
                    If dDesire < 0 Then
                        sError = "Price could not be calculated."
                        psubdisplayerror(sError)
                        modUnpack(sPack)
                    End If

                End If
            End If
        Else
                psubdisplayerror(sError)

        End If
        If bImBusy = True Then qsubDoing(False, "")
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub BtnDisplay_Click(sender As Object, e As EventArgs) Handles BtnDisplay.Click
        Dim kEvent As New EventArgs
        BtnEIR_Click(sender, kEvent)
        If bErrorOccurred = True Then Exit Sub

        ' dterm must be positive; otherwise only "Invalid term" is reported and no schedule is
        ' built.
        If dterm > 0 Then
            'recalc eir
            Dim dsaved As Double = dEIR
            ' A nonzero override replaces dEIR only while the schedule is filled, and is written
            ' to samRecord with five decimals and no scaling by 100; dEIR is restored afterwards.
            If dEIRoverride <> 0 Then 'override 0 eir option if we want too 
                dEIR = dEIRoverride
                samRecord(16) = Format(dEIR, "#0.00000")
                samRecord(34) = samRecord(16)
            End If

            psubFillListView()
            modExcelCloseVariables()

            ' A message left by the silent rate recalculation inside psubFillListView is shown
            ' once, then cleared so it isn't reported again.
            If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                'eir error took place (silent recalcualtion of eir) - error on ballon option on midsized bonds with only 15 of 16 payments til due
                psubdisplayerror(Trim(smRecalculatingCostBasisEIRerrormessage))
                smRecalculatingCostBasisEIRerrormessage = ""
            End If


            dEIR = dsaved
            ' The computed rate is shown only when no override is set and no desired price was
            ' entered; otherwise the box is cleared with handlers suppressed.
            If dEIRoverride = 0 Then 'we want to output the eir
                If Trim(TBoxDesired.Text) = "" Then
                    TboxEIRC.Text = samRecord(34)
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

    End Sub

    Private Sub btnf2_Click(sender As Object, e As EventArgs)
        psubPrintListView()
    End Sub

    Private Sub LabelF2_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF2.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then btnf2_Click(sender, New System.EventArgs)
    End Sub

    Private Sub LabelF5_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF5.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then btnf5_Click(sender, New System.EventArgs)
    End Sub

    Private Sub btnf5_Click(sender As Object, e As EventArgs)
        psubSaveInputData()
    End Sub
    Private Sub btnf7_Click(sender As Object, e As EventArgs)
        BtnDisplay_Click(sender, New EventArgs)
    End Sub
    Private Sub btnf6_Click(sender As Object, e As EventArgs)
        ' Visibility is checked here as well, since the context menu can call this directly.
        If LabelF6.Visible = False Then Exit Sub
        psubf6()
    End Sub

    Private Sub LabelF6_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF6.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then psubf6()
    End Sub

    Private Sub btnf3_Click(sender As Object, e As EventArgs)
        psubCopyListView()
    End Sub

    Private Sub LabelF3_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF3.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then btnf3_Click(sender, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' Shared by several input boxes: after load, any edit shows the save command (F5) and hides
    ''' F6.
    ''' </summary>
    Private Sub TboxPrincipal_TextChanged(sender As Object, e As EventArgs) Handles TBoxCallDate.TextChanged, TBoxConvertibleDate.TextChanged, TBoxConvertibleRate.TextChanged, TboxNewCallDate.TextChanged, TboxNewCallPrice.TextChanged
        If bIAmLoaded = False Then Exit Sub
        LabelF5.Visible = True
        mMenuF5.Enabled = True
        LabelF6.Visible = False
    End Sub

    Private Sub Tboxoverride_TextChanged(sender As Object, e As EventArgs) Handles TBoxOverride.TextChanged
        If bIAmLoaded = False Then Exit Sub
        LabelF5.Visible = True
        mMenuF5.Enabled = True
        LabelF6.Visible = False
        ' A new override invalidates a desired price, so both the entry and its result panel are
        ' cleared.
        If Trim(TBoxDesired.Text) <> "" Then TBoxDesired.Text = ""
        If PanelDesired.Visible = True Then psubSetDesiredBlank()

    End Sub

    Private Sub RB3_CheckedChanged(sender As Object, e As EventArgs)
        psubsetRB3text()
        If bIAmLoaded = False Then Exit Sub
        LabelF5.Visible = True
        mMenuF5.Enabled = True
        LabelF6.Visible = False
    End Sub

    Private Sub InputRefresh_Click(sender As Object, e As EventArgs)
        psubRefreshInput()
    End Sub
    Private Sub psubShowMarketing_click(sender As Object, e As EventArgs)
        Dim FMRTB As New FormMarketingRTB
        FMRTB.ShowDialog(Me)
        FMRTB.Dispose()
    End Sub

    Private Sub psubsetRB3text()
        ' Payments per year start at 2; RB3 gives 4, RB4 2 and RB5 1. Later checks win, so RB5
        ' takes precedence if several are checked.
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
    Private Sub psubsetRB1text()
        ' Days in year: RB1 gives 360, RB6 365, anything else 366, and RB361 overrides all of them
        ' with 361.
        ddaysinyear = 360
        If RB1.Checked = True Then
            ddaysinyear = 360
        ElseIf RB6.Checked = True Then
            ddaysinyear = 365
        Else
            ddaysinyear = 366
        End If
        If RB361.Checked = True Then
            ddaysinyear = 361
        End If
    End Sub

    Private Sub RB1_CheckedChanged(sender As Object, e As EventArgs) Handles RB7.CheckedChanged, RB361.CheckedChanged
        Dim dsaved As Double = ddaysinyear
        psubsetRB1text()
        If bIAmLoaded = False Then Exit Sub
        LabelF5.Visible = True
        mMenuF5.Enabled = True
        ' The new value is rounded to a whole number before comparing, and the schedule is rebuilt
        ' only when the day count really changed; errors from the rebuild are ignored.
        If dsaved = CInt(Format(ddaysinyear, "#0")) Then
            'no need to recalculate
        Else
            'recalculate and display
            Try
                BtnDisplay_Click(sender, New System.EventArgs)
            Catch
            End Try

        End If

    End Sub

    Private Sub DP1_ValueChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub DP2_ValueChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub LabelF6_VisibleChanged(sender As Object, e As EventArgs) Handles LabelF6.VisibleChanged
        ' Keeps the menu entry's enabled state in step with the F6 label.
        mmenuF6.Enabled = LabelF6.Visible
    End Sub

    Private Sub CB1_CheckedChanged(sender As Object, e As EventArgs) Handles CB1.CheckedChanged
        ' CB1 and CB2 act as a pair: setting the other box here raises its handler. Checking CB1
        ' unchecks CB2, whose handler skips recalculation because CB1 is checked, so only this
        ' handler recalculates. Unchecking CB1 checks CB2, and CB2's handler does it instead. Each
        ' toggle rebuilds the schedule once.
        If CB1.Checked = True Then
            bShowQuarterlyTotals = True
            CB2.Checked = False
        Else
            bShowQuarterlyTotals = False
            CB2.Checked = True
        End If
        If bIAmLoaded = False Then Exit Sub
        LabelF5.Visible = True
        mMenuF5.Enabled = True
        If CB2.Checked = False Then
            'recalculate and display
            BtnDisplay_Click(sender, New System.EventArgs)
        End If

    End Sub

    Private Sub CB2_CheckedChanged(sender As Object, e As EventArgs) Handles CB2.CheckedChanged
        ' Mirror of CB1_CheckedChanged. Assigning a box its current value raises no event, so the
        ' pair never loops.
        If CB2.Checked = True Then
            CB1.Checked = False
            bShowAnnualTotals = True
        Else
            bShowAnnualTotals = False
            CB1.Checked = True
        End If
        If bIAmLoaded = False Then Exit Sub
        LabelF5.Visible = True
        mMenuF5.Enabled = True
        If CB1.Checked = False Then
            'recalculate and display
            BtnDisplay_Click(sender, New System.EventArgs)
        End If

    End Sub

    Private Sub CBFiscalMonth_Leave(sender As Object, e As EventArgs) Handles CBFiscalMonth.Leave
        'test in case they are widget changes
        If bIAmLoaded = False Then Exit Sub
        Try
            ' Leaving with the month unchanged does nothing. Non-numeric text makes CInt throw,
            ' and the Catch sends it to psubFiscalMonthChanged, which restores the stored month.
            If CInt(CBFiscalMonth.Text) = iEndingFiscalMonth Then Exit Sub
            psubFiscalMonthChanged()
            LabelF5.Visible = True
            mMenuF5.Enabled = True
        Catch
            psubFiscalMonthChanged()
            LabelF5.Visible = True
            mMenuF5.Enabled = True
        End Try
    End Sub

    Private Sub CBFiscalMonth_TextChanged(sender As Object, e As EventArgs) Handles CBFiscalMonth.TextChanged
        If bIAmLoaded = False Then Exit Sub
        psubFiscalMonthChanged()
        LabelF5.Visible = True
        mMenuF5.Enabled = True

    End Sub
    Private Sub psubFiscalMonthChanged()
        'verify
        Dim kX As Integer
        Dim dsaved As Integer = iEndingFiscalMonth
        Try
            kX = CInt(CBFiscalMonth.Text)
        Catch
            kX = 0
        End Try

        ' Only months 1 to 12 are accepted; "13" or empty text puts the stored month back, with
        ' bIAmLoaded off so the TextChanged handler doesn't run again.
        If kX < 1 Or kX > 12 Then
            bIAmLoaded = False
            CBFiscalMonth.Text = CStr(iEndingFiscalMonth)
            bIAmLoaded = True
        Else
            iEndingFiscalMonth = kX
            If bIAmLoaded = True Then
                LabelF5.Visible = True
                mMenuF5.Enabled = True
                ' The schedule is rebuilt only when the accepted month differs from the previous
                ' one, using a placeholder sender; any error from the rebuild is ignored.
                If dsaved = iEndingFiscalMonth Then
                    'no need to recalculate
                Else
                    'recalculate and display
                    Try
                        Dim Event1 As New System.EventArgs()
                        Dim s As New Object
                        BtnDisplay_Click(s, Event1)
                    Catch
                    End Try

                End If
            End If
        End If
    End Sub

    Private Sub TBoxDesired_TextChanged(sender As Object, e As EventArgs) Handles TBoxDesired.TextChanged

        If bIAmLoaded = False Then Exit Sub

    End Sub

    Private Sub LabelF3_VisibleChanged(sender As Object, e As EventArgs) Handles LabelF3.VisibleChanged
        ' The Excel (F8) and PDF (F9) commands follow F3's visibility only when Excel is
        ' available; in marketing mode F5 is hidden as well.
        If bmTheyHaveExcel = True Then
            LabelF8.Visible = LabelF3.Visible
            LabelF9.Visible = LabelF3.Visible
            If ModCustomer.bmMarketing Then LabelF5.Visible = False
        Else
            LabelF8.Visible = False
            LabelF9.Visible = False
        End If
    End Sub
    Private Sub LabelF8_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF8.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then btnf8_Click(sender, New System.EventArgs)
    End Sub
    Private Sub btnf8_Click(sender As Object, e As EventArgs)
        'excel output
        If LabelF8.Visible = False Then Exit Sub
        Dim sDatacodes As String = "A,M,M,M,M,M,M,M"
        smPopulateExcelWithColorColumnFormats = ""

        ' The list view is exported with the company name from samCompanies(0, 15) and the column
        ' codes in sDatacodes, after clearing the shared color-format string.
        Dim cb1text As String = modLVfunPopulateExcel(Me, samCompanies(0, 15), ListView1, True, 0, 0, sDatacodes, lblDark)
        If cb1text <> "" Then
            'error?
        End If
    End Sub
    Private Sub LabelF9_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF9.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then btnf9_Click(sender, New System.EventArgs)
    End Sub
    Private Sub btnf9_Click(sender As Object, e As EventArgs)
        'PDF
        'assume landscape do graphs have to be portrait
        Try
            ' bDoingPDF is set while psubPrintListView runs so its pages are collected in the
            ' fresh SalPageTwo list for ModFormPDF.
            SalPageTwo = New ArrayList
            bDoingPDF = True
            psubPrintListView()
            ModFormPDF(Me, SalPageTwo)
        Catch ex As Exception
            qsubOK("The PDF could not be created." & smFeed & smFeed & ex.Message, "PDF")
        End Try
        ' Reset after the Try, so the flag and page list are cleared whether or not the PDF was
        ' created.
        bDoingPDF = False
        SalPageTwo = New ArrayList

    End Sub

    Private Sub FormVALREREL83_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        Try
            ' Excel variables are released when the form closes; any error from that is ignored.
            modExcelCloseVariables()
        Catch ex As Exception

        End Try

    End Sub
End Class
