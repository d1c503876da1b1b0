' Partial form class holding the calculation buttons, function-key labels and option controls that
' drive an amortization schedule. BtnEIR_Click reads the inputs and takes one of two paths: when
' TBoxDesired is blank it computes a rate through ModFASBbondAmortize, otherwise it computes a
' price from the desired value and fills the desired-price panel. BtnDisplay_Click runs
' BtnEIR_Click first and fills the list view only if that step succeeded and dterm is positive.
' Option handlers update shared fields such as dpaymentsperyear, ddaysinyear, the totals flags and
' iEndingFiscalMonth, show the F5 save label, and many of them rerun BtnDisplay_Click. bIAmLoaded
' is cleared around text the code sets itself, so handlers that check it ignore those edits.
Partial Public Class FormVALREREL71CyleVia
    Inherits RENLAVO.MasterForm

    Friend WithEvents LabelF3 As System.Windows.Forms.Label

    ''' <summary>
    ''' True only while pdf_Click is printing and exporting, and reset to False afterward even when
    ''' the export fails.
    ''' </summary>
    Dim bDoingPDF As Boolean
    Dim dConstantRate As Double
    ''' <summary>
    ''' BtnEIR_Click sets this to True on entry and clears it only after a rate or price is
    ''' produced, and BtnDisplay_Click reads it to decide whether to build the schedule.
    ''' </summary>
    Dim bErrorOccurred As Boolean
    ''' <summary>
    ''' BtnDisplay_Click builds the schedule only when this is above zero and otherwise reports
    ''' "Invalid term".
    ''' </summary>
    Dim dterm As Double
    Dim dEIR As Double
    Dim dadjustedprincipal As Double
    Dim ddeferral As Double
    ''' <summary>
    ''' A nonzero value replaces a failed rate calculation, is written to samRecord(16) and
    ''' samRecord(34) instead of the calculated rate, and is applied to dEIR only while the list
    ''' view is filled.
    ''' </summary>
    Dim dEIRoverride As Double

    ''' <summary>
    ''' Runs the rate or price calculation, updates the record slots and text boxes, and shows any
    ''' error through psubdisplayerror.
    ''' </summary>
    Private Sub BtnEIR_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnEIR.Click
        Me.Cursor = Cursors.WaitCursor
        Dim sError As String = pfunMoveTextToVariables()
        ' Results start in the failure state ("?", zero rate, error flag set), so every exit that
        ' does not succeed leaves them that way.
        dEIR = -1
        TboxEIRC.Text = "?"
        samRecord(16) = "0.00000"
        samRecord(34) = samRecord(16)
        bErrorOccurred = True
        Dim bShowProgressForm As Boolean = False
        If sError = "" Then
            Dim iErrorEncounteredNo As Integer = 0
            samRecord(20) = "12"
            If iErrorEncounteredNo = 0 Then
                If Trim(TBoxDesired.Text) = "" Then
                    If PanelDesired.Visible Then psubSetDesiredBlank()
                    ' The calculation signals failure by returning a value below -9999.
                    dEIR = ModFASBbondAmortize.modfunFASBBondCalculateRate()
                    ' The override is used only when the calculation fails. For example, a result
                    ' of -10000 with an override of 5.25 continues with 5.25.
                    If dEIRoverride <> 0 AndAlso dEIR < -9999 Then dEIR = dEIRoverride
                    If dEIR < -9999 Then
                        sError = sError & "Effective interest rate could not be calculated" & smFeed
                        psubdisplayerror(sError)
                    Else
                        ' With an override, TboxEIRC stays "?" and only the record slots receive
                        ' the override, formatted to five decimals.
                        If dEIRoverride = 0 Then
                            TboxEIRC.Text = Format(dEIR, "#0.00000")
                            TboxEIRC.Refresh()
                            samRecord(16) = TboxEIRC.Text
                        Else
                            samRecord(16) = Format(dEIRoverride, "#0.00000")
                        End If
                        samRecord(34) = samRecord(16)
                        bErrorOccurred = False
                        dConstantRate = samRecord(39)
                    End If
                Else
                    Dim dclosingprice As Double = 0
                    Dim sLastState As String
                    ' The packed state is restored by modUnpack if the price cannot be computed,
                    ' so a failed attempt does not leave partial changes in the record.
                    sLastState = modPack()
                    Try
                        ' Implicit conversion: non-numeric text throws, the Catch sets the price
                        ' to -1, and that is reported as "Price could not be calculated."
                        dclosingprice = TBoxDesired.Text
                        ' True only for exactly zero, so an entry of "0" is sent on as 0.00001.
                        If Not (dclosingprice > 0 Or dclosingprice < 0) Then
                            dclosingprice = 0.00001
                            psubdisplayerror("Internally, a rate of ""0"" is considered an error so the schedule will be prepared using ""0.00001"" which will provide comparable results.")
                        End If
                        ' A negative return means the price routine failed.
                        dclosingprice = ModFASBbondAmortize.pfunFASBBondGetPurchasePrice(dclosingprice)

                        If dclosingprice >= 0 Then
                            ' The flag is cleared so handlers that test bIAmLoaded ignore this
                            ' programmatic clear.
                            bIAmLoaded = False
                            TboxEIRC.Text = ""
                            bIAmLoaded = True
                            TBoxDesiredPriceDollars.Text = samRecord(29)
                            Try
                                ' Desired price as a percent of samRecord(2). For example, 980 /
                                ' 1000 * 100 gives "98.00000". If the conversion or division
                                ' throws, the percent box is left blank.
                                TBoxDesiredPricePercent.Text = Format(samRecord(29) / samRecord(2) * 100, "#0.00000")
                                samRecord(28) = TBoxDesiredPricePercent.Text
                            Catch
                                TBoxDesiredPricePercent.Text = ""
                            End Try
                            ' Equal values count as a premium.
                            If samRecord(29) >= samRecord(2) Then
                                LabelDDiscount.Text = "Premium"
                            Else
                                LabelDDiscount.Text = "Discount"
                            End If
                            TBoxDesiredDiscount.Text = samRecord(8)
                            PanelDesired.Visible = True
                            bErrorOccurred = False
                            ddeferral = samRecord(8)
                            dadjustedprincipal = samRecord(29)
                            ' dEIR takes the value samRecord(16) holds after the price call.
                            dEIR = samRecord(16)
                        End If
                    Catch
                        dclosingprice = -1
                    End Try
                    If dclosingprice < 0 Then
                        sError = "Price could not be calculated."
                        psubdisplayerror(sError)
                        modUnpack(sLastState)
                    End If
                End If
            End If
        Else
            psubdisplayerror(sError)
        End If
        If bShowProgressForm Then qsubDoing(False, "")
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Recomputes first so the schedule always reflects the current inputs. Later rate and price
    ''' work happens only if that step cleared bErrorOccurred.
    ''' </summary>
    Private Sub BtnDisplay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnDisplay.Click
        Dim eMine As New System.EventArgs
        BtnEIR_Click(sender, eMine)
        If bErrorOccurred = False Then
            If dterm > 0 Then
                ' The calculated rate is saved and restored after filling, so the override affects
                ' only the list view build.
                Dim dSavedEIR As Double = dEIR
                If dEIRoverride <> 0 Then
                    dEIR = dEIRoverride
                    samRecord(16) = Format(dEIR, "#0.00000")
                    samRecord(34) = samRecord(16)
                End If
                psubFillListView()
                ' A message left by the fill is shown once and then cleared.
                If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                    psubdisplayerror(Trim(smRecalculatingCostBasisEIRerrormessage))
                    smRecalculatingCostBasisEIRerrormessage = ""
                End If
                dEIR = dSavedEIR
                ' TboxEIRC is restored only in calculated-rate mode. In price mode and with an
                ' override it is left blank.
                If dEIRoverride = 0 Then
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
        End If
    End Sub

    ''' <summary>
    ''' Not wired by Handles here; LabelF2_MouseUp calls it.
    ''' </summary>
    Private Sub btnf2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubPrintListView()
    End Sub
    ''' <summary>
    ''' Only left-button releases act. The F3, F5, F6, F8 and F9 labels follow the same rule.
    ''' </summary>
    Private Sub LabelF2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF2.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Dim ee As New System.EventArgs
            btnF2_Click(sender, ee)
        End If
    End Sub
    Private Sub LabelF5_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF5.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Dim ee As New System.EventArgs
            btnF5_Click(sender, ee)
        End If
    End Sub
    Private Sub btnf5_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubSaveInputData()
    End Sub
    Private Sub LabelF8_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF8.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Dim ee As New System.EventArgs
            btnF8_Click(sender, ee)
        End If
    End Sub
    Private Sub LabelF9_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF9.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Dim ee As New System.EventArgs
            pdf_Click(sender, ee)
        End If
    End Sub
    Private Sub btnf8_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Does nothing while the F8 label is hidden. LabelF3_VisibleChanged keeps it hidden when
        ' Excel is not available.
        If LabelF8.Visible Then
            ' The eight comma-separated entries are passed to modLVfunPopulateExcel together with
            ' ListView1.
            Dim senumberformats As String = "A,M,M,M,M,M,M,M"
            smPopulateExcelWithColorColumnFormats = ""
            Dim excelfilename As String = modLVfunPopulateExcel(Me, samCompanies(0, 15), ListView1, True, 0, 0, senumberformats, lblDark)
            If excelfilename <> "" Then
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reruns the full calculate-and-display path.
    ''' </summary>
    Private Sub btnf7_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ee As New System.EventArgs
        BtnDisplay_Click(sender, ee)
    End Sub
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
            Dim ee As New System.EventArgs
            btnf3_Click(sender, ee)
        End If
    End Sub

    ''' <summary>
    ''' Any input edit after loading marks the data as unsaved: F5 and its menu are enabled, and F6
    ''' is hidden, which disables its menu through LabelF6_VisibleChanged.
    ''' </summary>
    Private Sub TboxPrincipal_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TboxPrincipal.TextChanged, TboxRate.TextChanged _
        , TboxPayment.TextChanged, TboxTerm.TextChanged, TboxIncome.TextChanged, TboxExpense.TextChanged, TBoxCallDate.TextChanged,
            TBoxConvertibleDate.TextChanged, TBoxConvertibleRate.TextChanged, TboxNewCallDate.TextChanged, TboxNewCallPrice.TextChanged
        If bIAmLoaded Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            LabelF6.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Editing the override also clears the desired value and its panel, so the next BtnEIR_Click
    ''' takes the calculated-rate path.
    ''' </summary>
    Private Sub Tboxoverride_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBoxOverride.TextChanged
        If bIAmLoaded Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            LabelF6.Visible = False
            If Trim(TBoxDesired.Text) <> "" Then
                TBoxDesired.Text = ""
            End If
            If PanelDesired.Visible Then psubSetDesiredBlank()
        End If
    End Sub
    Private Sub InputRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubRefreshInput()
    End Sub
    Private Sub psubShowMarketing_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim fHLP As New FormMarketingRTB
        ' Shown modally and disposed once closed.
        fHLP.ShowDialog(Me)
        fHLP.Dispose()
    End Sub

    Private Sub RB3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB3.CheckedChanged, RB5.CheckedChanged, RB4.CheckedChanged
        psubsetRB3text()
        If bIAmLoaded Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            LabelF6.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Starts at 2, so RB1 and RB2 leave it there. RB3 gives 4, RB4 gives 2 and RB5 gives 1.
    ''' </summary>
    Private Sub psubsetRB3text()
        dpaymentsperyear = 2
        If RB1.Checked Then
        End If
        If RB2.Checked Then
        End If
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
    Private Sub psubsetRB1text()
        ' RB1 gives 360, RB6 gives 365, and any other choice gives 366.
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
        ' The old day count is captured before the update, so the schedule is rebuilt only when
        ' the value actually changes. For example, 360 to 365 reruns it, while a repeated event
        ' with no change does not. Exceptions from the rebuild are discarded.
        Dim d As Double = ddaysinyear
        psubsetRB1text()
        If bIAmLoaded Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            If d <> CInt(Format(ddaysinyear, "#0")) Then
                Try
                    Dim ee As New System.EventArgs
                    BtnDisplay_Click(sender, ee)
                Catch
                End Try
            End If
        End If
    End Sub
    Private Sub DP1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DP1.ValueChanged
    End Sub
    Private Sub DP2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DP2.ValueChanged
    End Sub

    Private Sub LabelF6_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF6.VisibleChanged
        ' The F6 menu item stays enabled only while the label is visible.
        mmenuF6.Enabled = LabelF6.Visible
    End Sub
    ''' <summary>
    ''' Stores the totals-only flag and rebuilds the schedule once loaded.
    ''' </summary>
    Private Sub CBTotalsOnly_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBTotalsOnly.CheckedChanged
        If CBTotalsOnly.Checked Then
            bTotalsOnly = True
        Else
            bTotalsOnly = False
        End If
        If bIAmLoaded = True Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            Dim ee As New EventArgs
            BtnDisplay_Click(sender, ee)
        End If
    End Sub

    ''' <summary>
    ''' CB1 and CB2 exclude each other. Checking CB1 unchecks CB2, whose handler sees CB1 checked
    ''' and skips its rebuild, so the schedule is rebuilt once, here.
    ''' </summary>
    Private Sub CB1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB1.CheckedChanged
        If CB1.Checked Then
            bShowQuarterlyTotals = True
            CB2.Checked = False
        Else
            bShowQuarterlyTotals = False
        End If
        If bIAmLoaded = True Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            If CB2.Checked = False Then
                Dim ee As New EventArgs
                BtnDisplay_Click(sender, ee)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirrors CB1_CheckedChanged for annual totals. Checking CB2 unchecks CB1, and only this
    ''' handler rebuilds.
    ''' </summary>
    Private Sub CB2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB2.CheckedChanged
        If CB2.Checked Then
            CB1.Checked = False
            bShowAnnualTotals = True
        Else
            bShowAnnualTotals = False
        End If
        If bIAmLoaded = True Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            If CB1.Checked = False Then
                Dim ee As New EventArgs
                BtnDisplay_Click(sender, ee)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Non-numeric text fails CInt, and the Catch still calls psubFiscalMonthChanged so the box is
    ''' restored to a valid month.
    ''' </summary>
    Private Sub CBFiscalMonth_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBFiscalMonth.Leave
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
    Private Sub CBFiscalMonth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBFiscalMonth.TextChanged
        If bIAmLoaded Then
            psubFiscalMonthChanged()
            LabelF5.Visible = True
            mMenuF5.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Only 1 to 12 is accepted. For example, "13" or "abc" resets the box to the previous month,
    ''' with bIAmLoaded cleared so the TextChanged handler ignores the reset. A valid change such as
    ''' 6 to 9 stores 9 and rebuilds the schedule, and exceptions from the rebuild are discarded.
    ''' </summary>
    Private Sub psubFiscalMonthChanged()
        Dim i0 As Integer = iEndingFiscalMonth
        Dim icomboboxvalue As Integer
        Try
            icomboboxvalue = CInt(CBFiscalMonth.Text)
        Catch
            icomboboxvalue = 0
        End Try
        If icomboboxvalue < 1 Or icomboboxvalue > 12 Then
            bIAmLoaded = False
            CBFiscalMonth.Text = CStr(iEndingFiscalMonth)
            bIAmLoaded = True
        Else
            iEndingFiscalMonth = icomboboxvalue
            If bIAmLoaded Then
                LabelF5.Visible = True
                mMenuF5.Enabled = True
                If i0 <> iEndingFiscalMonth Then
                    Try
                        Dim mee As New System.EventArgs
                        Dim mobject As New Object
                        BtnDisplay_Click(mobject, mee)
                    Catch
                    End Try
                End If
            End If
        End If
    End Sub

    Private Sub TBoxDesired_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBoxDesired.TextChanged
        If bIAmLoaded Then
        End If
    End Sub

    ''' <summary>
    ''' In web mode the save label is hidden again whenever something makes it visible.
    ''' </summary>
    Private Sub LabelF5_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF5.VisibleChanged
        If bmWeb Then LabelF5.Visible = False
    End Sub

    ''' <summary>
    ''' F8 and F9 follow F3's visibility. F8 shows only when Excel is available, and in that case
    ''' marketing mode also hides F5.
    ''' </summary>
    Private Sub LabelF3_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF3.VisibleChanged
        If bmTheyHaveExcel Then
            LabelF8.Visible = LabelF3.Visible
            If bmMarketing Then LabelF5.Visible = False
        Else
            LabelF8.Visible = False
        End If
        LabelF9.Visible = LabelF3.Visible
    End Sub

    ''' <summary>
    ''' If printing or the PDF export throws, the exception text is shown in a message. In every
    ''' case salPage is replaced with an empty list, so the next export starts with no pages.
    ''' </summary>
    Private Sub pdf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            bDoingPDF = True
            psubPrintListView()
            ModFormPDF(Me, salPage)
        Catch ex As Exception
            qsubOK("The PDF could not be created." & smFeed & smFeed & ex.Message, "PDF")
        End Try
        bDoingPDF = False
        salPage = New ArrayList
    End Sub

End Class
