Imports System.IO, System.Drawing.Printing
Imports PdfSharp
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing


Partial Public Class FormVALREREL81
    Inherits MasterForm

    Private bShowAnnualTotals As Boolean
    Private iEndingFiscalMonth As Int32
    Private bShowQuarterlyTotals As Boolean
    Dim mMenuF5 As MenuItem
    Dim bErrorOccurred, bIAmLoaded As Boolean
    Dim mmenuF6 As MenuItem
    Dim dpaymentsperyear As Double

    Friend WithEvents RB1 As System.Windows.Forms.RadioButton
    Friend WithEvents RB2 As System.Windows.Forms.RadioButton
    Friend WithEvents RB3 As System.Windows.Forms.RadioButton
    Friend WithEvents RB5 As System.Windows.Forms.RadioButton
    Friend WithEvents RB4 As System.Windows.Forms.RadioButton
    Friend WithEvents LabelF5 As System.Windows.Forms.Label
    Friend WithEvents RB6 As System.Windows.Forms.RadioButton
    Friend WithEvents LabelF6 As System.Windows.Forms.Label

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    Private Sub BtnDisplay_Click(sender As Object, e As EventArgs) Handles BtnDisplay.Click
        'This is just a rename of the BtnEIR Click procedure contained in mastermodule


        'ok the only way I can do this is as follows.

        'First - the EIL report - cash based on income/expense is not EIR driven

        'so we'll save the EIR as is until we need it and
        'set the EIL to the override number

        'but what if we recalculating  because someone input a new desired bond price or MSRP rate or EIL.

        'in that case we will test to see if error message is not blank.
        'if error message is blank then use EIL number from BtnEIR
        'else display the message
        'next branch off of desired is blank

        'error message not blank use override number
        'error message is blank then use EIL number from BtnEIR

        Dim ee As New System.EventArgs
        'for some reason we are doing this twice and the call events do not get fired with the code below.
        'instedad mapped the call even handlers onto the individual references
        BtnEIR_Click(sender, ee)

        If bErrorOccurred = False Then

            ' A term of zero or less skips the schedule entirely and only reports "Invalid term".
            If dterm > 0 Then
                Dim dSaveEir As Double = dEIR
                ' A nonzero override replaces the computed rate only while the list view is
                ' filled. It is also written into samRecord(16) and samRecord(34) so the schedule
                ' uses it. The computed rate is restored afterwards.
                If dEIRoverride <> 0 Then
                    dEIR = dEIRoverride
                    samRecord(16) = Format(dEIR, "#0.00000")
                    samRecord(34) = samRecord(16)
                End If

                psubFillListView()

                ' The message is shown once and then cleared, so a later recalculation with no new
                ' error does not display it again.
                If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                    psubdisplayerror(Trim(smRecalculatingCostBasisEIRerrormessage))
                    smRecalculatingCostBasisEIRerrormessage = ""

                End If
                ' Restoring the saved rate here keeps the override from leaking into the next
                ' recalculation. Without it, later runs would start from the override instead of
                ' the rate BtnEIR_Click computed.
                dEIR = dSaveEir

                If dEIRoverride = 0 Then
                    If Trim(TBoxDesired.Text) = "" Then
                        'no override input and the input was not cleared (so there is no msg in desired entry box


                        TboxEIRC.Text = samRecord(34)

                    Else
                        'the input was cleared by user -- so reset blank so it will trigger event handler
                        bIAmLoaded = False
                        TboxEIRC.Text = ""
                        bIAmLoaded = True

                    End If
                Else
                    ' When an override is in effect the computed-rate box is left empty.
                    TboxEIRC.Text = ""

                End If

            Else
                psubdisplayerror("Invalid term")

            End If
        End If
    End Sub
    Private Sub btnf2_Click(sender As Object, e As EventArgs)
        'this routine prints whatever is in the listview (win32 print spooler - default printer)
        psubPrintListView()
    End Sub
    Private Sub LabelF2_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles LabelF2.MouseUp
        ' Only the left mouse button triggers the action.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim ee As New System.EventArgs
            btnf2_Click(sender, ee)
        End If
    End Sub

    Private Sub LabelF5_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles LabelF5.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim ee As New System.EventArgs
            btnf5_Click(sender, ee)
        End If
    End Sub
    Private Sub btnf5_Click(sender As Object, e As EventArgs)
        psubSaveInputData()

    End Sub
    Private Sub btnf7_Click(sender As Object, e As EventArgs)
        Dim ee As New System.EventArgs
        BtnDisplay_Click(sender, ee)

    End Sub
    Private Sub btnf6_Click(sender As Object, e As EventArgs)
        ' F6 does nothing while its label is hidden, which happens after unsaved changes.
        If LabelF6.Visible Then
            psubf6()
        End If


    End Sub
    Private Sub LabelF6_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles LabelF6.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            psubf6()
        End If

    End Sub
    Private Sub btnf3_Click(sender As Object, e As EventArgs)
        'copies listview to clipboard

        psubCopyListView()

    End Sub
    Private Sub LabelF3_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles LabelF3.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim ee As New System.EventArgs
            btnf3_Click(sender, ee)
        End If
    End Sub
    Private Sub TboxPrincipal_TextChanged(sender As Object, e As EventArgs) Handles TBoxCallDate.TextChanged, TBoxConvertibleDate.TextChanged, TBoxConvertibleRate.TextChanged, TboxNewCallDate.TextChanged, TboxNewCallPrice.TextChanged
        'added the convertibles 6/5/2020 (not used yet)
        If bIAmLoaded = True Then
            ' Any input change shows the save option (F5) and hides F6 until the input is saved.
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            LabelF6.Visible = False
        End If
    End Sub
    Private Sub Tboxoverride_TextChanged(sender As Object, e As EventArgs) Handles TBoxOverride.TextChanged
        If bIAmLoaded = True Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            LabelF6.Visible = False

            'changes 12/16/2015
            If Trim(TBoxDesired.Text) <> "" Then
                'blank the desired bond price entry
                TBoxDesired.Text = ""
            End If

            ' Entering an override clears the desired-price input so that only one of the two
            ' drives the calculation.
            If PanelDesired.Visible = True Then
                'blank the override entry
                psubSetDesiredBlank()
            End If
            '=========================
        End If
    End Sub
    Private Sub RB3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        psubsetRB3text()
        If bIAmLoaded = True Then
            'changes to input 4/15/2010
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            LabelF6.Visible = False
            '==============================
        End If
    End Sub
    Private Sub InputRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubRefreshInput()
    End Sub

    Private Sub psubShowMarketing_click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim X As New FormMarketingRTB
        X.ShowDialog(Me)
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        X.Dispose()

    End Sub

    Private Sub psubsetRB3text()

        ' The default is 2 payments per year. RB3 sets 4, RB4 sets 2 and RB5 sets 1.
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

        ' The default is 360. RB6 gives 365, and any choice other than RB1 or RB6 gives 366.
        ddaysinyear = 360
        If RB1.Checked = True Then
            ddaysinyear = 360

        ElseIf RB6.Checked = True Then
            ddaysinyear = 365
        Else
            ddaysinyear = 366
        End If
        ' This check runs last, so RB361 overrides whichever of the other choices is checked.
        If RB361.Checked = True Then
            ddaysinyear = 361

        End If

    End Sub
    Private Sub RB1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB361.CheckedChanged
        'this is the 30 day - 365 day (actual) option
        Dim dbefore As Double
        dbefore = ddaysinyear

        psubsetRB1text()

        'changed order of if 5/15/2020
        If bIAmLoaded = True Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True

            ' ddaysinyear is rounded before the comparison. The schedule is recalculated only when
            ' the day basis really changed, and errors from that recalculation are displayed.
            If dbefore <> CInt(Format(ddaysinyear, "#0")) Then
                'if there is no change in radiobutton settings then dont recalc end date
                Try
                    Dim ee As New System.EventArgs
                    BtnDisplay_Click(sender, ee)
                Catch ex As Exception
                    psubdisplayerror(ex.Message)
                End Try
                'recalc end date
            End If

        End If

    End Sub

    Private Sub DP1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub DP2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub LabelF6_VisibleChanged(sender As Object, e As EventArgs)
        ' The F6 menu item follows the label's visibility, so both are enabled or disabled
        ' together.
        mmenuF6.Enabled = LabelF6.Visible


    End Sub

    Private Sub CB1_CheckedChanged(sender As Object, e As EventArgs) Handles CB1.CheckedChanged
        'added 12/21/2012
        'Quarterly entry amounts

        If CB1.Checked = True Then
            bShowQuarterlyTotals = True
            ' Quarterly and annual totals are mutually exclusive. Clearing CB2 runs its handler,
            ' which does not recalculate while CB1 is checked, so only this handler recalculates.
            CB2.Checked = False
        Else
            bShowQuarterlyTotals = False
        End If
        If bIAmLoaded = True Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True

            ' No recalculation here while CB2 is checked, so a switch between the two options
            ' produces a single recalculation.
            If CB2.Checked = False Then
                Dim ee As New System.EventArgs
                BtnDisplay_Click(sender, ee)
            End If


        End If


    End Sub


    Private Sub CB2_CheckedChanged(sender As Object, e As EventArgs) Handles CB2.CheckedChanged
        'added 12/21/2012
        'Annual entry amounts
        If CB2.Checked = True Then
            ' Clearing CB1 runs its handler, which skips recalculation while CB2 is checked. The
            ' recalculation below then happens once.
            CB1.Checked = False
            bShowAnnualTotals = True
        Else
            bShowAnnualTotals = False
        End If
        If bIAmLoaded = True Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            If CB1.Checked = False Then
                Dim ee As New System.EventArgs
                BtnDisplay_Click(sender, ee)
            End If
        End If

    End Sub


    Private Sub CBFiscalMonth_Leave(sender As Object, e As EventArgs) Handles CBFiscalMonth.Leave
        'changed 7.26.2011 to check for blank from text changed event
        'loaded to avoid exception errors during form load

        Dim iFiscalMonth As Int32
        If bIAmLoaded = True Then
            Try
                iFiscalMonth = CType(CBFiscalMonth.Text, Int32)
                If iFiscalMonth <> iEndingFiscalMonth Then
                    psubFiscalMonthChanged()
                    LabelF5.Visible = True
                    mMenuF5.Enabled = True

                End If
            Catch
                ' Unparseable text also goes through psubFiscalMonthChanged, which puts the
                ' previous valid month back.
                psubFiscalMonthChanged()
                LabelF5.Visible = True
                mMenuF5.Enabled = True
            End Try


        End If
    End Sub

    Private Sub CBFiscalMonth_TextChanged(sender As Object, e As EventArgs) Handles CBFiscalMonth.TextChanged
        'changed the .leave to .text changed event since an invalid month number entry
        'in the listview causes it to change to an invalid entry if we dont tirgger a manual leave
        'loaded to avoid exception errors during form load


        If bIAmLoaded = True Then
            psubFiscalMonthChanged()
            LabelF5.Visible = True
            mMenuF5.Enabled = True
        End If
    End Sub
    Private Sub psubFiscalMonthChanged()

        Dim iFiscalMonth As Int32
        Dim iSaveFiscalMonth As Int32

        iSaveFiscalMonth = iEndingFiscalMonth

        Try
            iFiscalMonth = CType(CBFiscalMonth.Text, Int32)
        Catch
            iFiscalMonth = 0
        End Try

        ' Non-numeric text fails the conversion above and becomes 0, so only months 1 to 12 are
        ' accepted.
        If iFiscalMonth < 1 Or iFiscalMonth > 12 Then
            ' The invalid entry is replaced by the last valid month. bIAmLoaded is off meanwhile,
            ' so CBFiscalMonth_TextChanged does not call back into this routine.
            bIAmLoaded = False
            CBFiscalMonth.Text = iEndingFiscalMonth
            bIAmLoaded = True
        Else
            iEndingFiscalMonth = iFiscalMonth

            If bIAmLoaded = True Then
                LabelF5.Visible = True
                mMenuF5.Enabled = True

                ' The schedule is recalculated only when the month actually changed. Any exception
                ' from the recalculation is displayed.
                If iSaveFiscalMonth <> iEndingFiscalMonth Then
                    Try

                        Dim ee As New System.EventArgs
                        ' A plain new Object stands in as sender, since the recalculation is not
                        ' tied to a control here.
                        Dim se As New Object

                        BtnDisplay_Click(se, ee)


                    Catch ex As Exception
                        psubdisplayerror(ex.Message)
                    End Try
                End If


            End If

        End If


    End Sub
    Private Sub TBoxDesired_TextChanged(sender As Object, e As EventArgs) Handles TBoxDesired.TextChanged
        If bIAmLoaded = True Then
        End If

    End Sub
End Class
