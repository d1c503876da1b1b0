' These are the input-option event handlers for the form: radio buttons choosing payments per year
' and days per year, checkboxes for quarterly or annual totals, the fiscal month box and the
' override text box. Each handler acts on the UI only once bIAmLoaded is True. It then shows
' LabelF5 and enables mMenuF5, and some handlers also call BtnDisplay_Click to redisplay. The
' choices are stored in shared fields (dpaymentsperyear, ddaysinyear, iEndingFiscalMonth and the
' two totals flags) for the rest of the form to read.
Imports System.Security.Cryptography
Imports system.IO
Imports PdfSharp.fonts
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing
Imports PdfSharp
Partial Public Class FormVALREREL76
    Inherits RENLAVO.MasterForm

    Friend WithEvents RB1 As System.Windows.Forms.RadioButton
    Friend WithEvents RB2 As System.Windows.Forms.RadioButton
    Friend WithEvents RB3 As System.Windows.Forms.RadioButton
    Friend WithEvents RB5 As System.Windows.Forms.RadioButton
    Friend WithEvents RB4 As System.Windows.Forms.RadioButton
    Friend WithEvents LabelF5 As System.Windows.Forms.Label
    Friend WithEvents RB6 As System.Windows.Forms.RadioButton
    Friend WithEvents LabelF6 As System.Windows.Forms.Label

    Dim bShowAnnualTotals As Boolean
    Dim iEndingFiscalMonth As Integer
    Dim bShowQuarterlyTotals As Boolean 'even up late payments on quarterly schedule showing quarterly totals
    Dim mMenuF5 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Every handler here checks this flag. psubFiscalMonthChanged clears it briefly so that its
    ''' own write to CBFiscalMonth.Text does not run the TextChanged logic again.
    ''' </summary>
    Dim bIAmLoaded As Boolean
    Dim mmenuF6 As System.Windows.Forms.MenuItem

    Dim dpaymentsperyear As Double
    Dim ddaysinyear As Double


    ''' <summary>
    ''' An override entry clears TBoxDesired and blanks the desired panel if it is visible.
    ''' TBoxDesired_TextChanged, which this triggers, does nothing.
    ''' </summary>
    Private Sub Tboxoverride_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBoxOverride.TextChanged


        If bIAmLoaded = True Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            LabelF6.Visible = False
            If Trim(TBoxDesired.Text) <> "" Then
                TBoxDesired.Text = ""
            End If
            If PanelDesired.Visible = True Then
                psubSetDesiredBlank()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Only refreshes dpaymentsperyear and flags the change. Unlike the days-per-year handler, it
    ''' never redisplays.
    ''' </summary>
    Private Sub RB3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB3.CheckedChanged, RB4.CheckedChanged, RB5.CheckedChanged

        psubsetRB3text()

        If bIAmLoaded = True Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            LabelF6.Visible = False
        End If

    End Sub


    Private Sub InputRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubRefreshInput()
    End Sub

    Private Sub psubShowMarketing_click(ByVal sender As Object, ByVal e As EventArgs)
        Dim ffind As New FormMarketingRTB
        ffind.ShowDialog(Me)
        ffind.Dispose()
    End Sub

    ''' <summary>
    ''' Checks run in order and the last match wins: RB3 gives 4, RB4 gives 2, RB5 gives 1, and 2 is
    ''' kept if none is checked.
    ''' </summary>
    Private Sub psubsetRB3text()
        '2982
        dpaymentsperyear = 2
        If RB3.Checked = True Then dpaymentsperyear = 4
        If RB4.Checked = True Then dpaymentsperyear = 2
        If RB5.Checked = True Then dpaymentsperyear = 1


    End Sub

    ''' <summary>
    ''' RB1 gives 360 and RB6 gives 365. Any other state, including none checked, gives 366.
    ''' </summary>
    Private Sub psubsetRB1text()
        '2982
        ddaysinyear = 360
        If RB1.Checked = True Then
            ddaysinyear = 360
        ElseIf RB6.Checked = True Then
            ddaysinyear = 365
        Else
            ddaysinyear = 366
        End If


    End Sub


    ''' <summary>
    ''' One handler serves all three day-count buttons. A switch fires CheckedChanged for both the
    ''' old and the new button, but the value comparison lets only a real change, such as 360 to
    ''' 365, trigger a redisplay.
    ''' </summary>
    Private Sub RB1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB1.CheckedChanged, RB6.CheckedChanged, RB7.CheckedChanged
        Dim dprevdays As Double
        dprevdays = ddaysinyear
        psubsetRB1text()

        'add code to change days/year for calculation
        If bIAmLoaded = True Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            ' The format rounds ddaysinyear to a whole number, for example 365, before comparing
            ' it with the saved value. Display errors are swallowed.
            If dprevdays <> CInt(Format(ddaysinyear, "#0")) Then

                Try
                    Dim ev As New System.EventArgs
                    Call BtnDisplay_Click(sender, ev)
                Catch
                End Try
            End If
        End If

    End Sub

    Private Sub DP1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub DP2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Keeps mmenuF6 enabled exactly when LabelF6 is visible.
    ''' </summary>
    Private Sub LabelF6_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        mmenuF6.Enabled = LabelF6.Visible
    End Sub

    ''' <summary>
    ''' CB1 and CB2 exclude each other. Checking CB1 while CB2 is on sets CB2 False, and CB2's
    ''' handler then clears bShowAnnualTotals without redisplaying because CB1 is already checked.
    ''' Control then returns here and redisplays once.
    ''' </summary>
    Private Sub CB1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB1.CheckedChanged
        If CB1.Checked = True Then
            bShowQuarterlyTotals = True
            CB2.Checked = False
        Else
            bShowQuarterlyTotals = False
        End If
        If bIAmLoaded = True Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            If CB2.Checked <> True Then
                Dim ev As New System.EventArgs
                Call BtnDisplay_Click(sender, ev)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Mirrors CB1_CheckedChanged. Checking CB2 unchecks CB1, which skips its own redisplay because
    ''' CB2 is checked, so the display runs once from here.
    ''' </summary>
    Private Sub CB2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB2.CheckedChanged
        If CB2.Checked = True Then
            CB1.Checked = False
            bShowAnnualTotals = True
        Else
            bShowAnnualTotals = False
        End If
        If bIAmLoaded = True Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            If CB1.Checked = False Then
                Dim ev As New System.EventArgs
                Call BtnDisplay_Click(sender, ev)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Runs when the box is left. Text that differs from the stored month, or that fails to parse,
    ''' is handed to psubFiscalMonthChanged, which stores a valid month or restores the old one.
    ''' </summary>
    Private Sub CBFiscalMonth_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBFiscalMonth.Leave
        If bIAmLoaded = True Then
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
    ''' <summary>
    ''' Runs on every edit. For example, with 6 stored, clearing the text parses as 0 and the text
    ''' is put back to "6".
    ''' </summary>
    Private Sub CBFiscalMonth_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBFiscalMonth.TextChanged
        If bIAmLoaded = True Then
            psubFiscalMonthChanged()
            LabelF5.Visible = True
            mMenuF5.Enabled = True
        End If


    End Sub

    ''' <summary>
    ''' Parses the text and treats a failure as 0. An invalid month restores the stored month with
    ''' the flag cleared and returns without redisplaying. A valid new month is stored and
    ''' redisplayed, and errors are ignored.
    ''' </summary>
    Private Sub psubFiscalMonthChanged()
        Dim dprev As Integer
        dprev = iEndingFiscalMonth
        Dim ifiscalmonth As Integer
        Try
            ifiscalmonth = CInt(CBFiscalMonth.Text)
        Catch
            ifiscalmonth = 0
        End Try

        If ifiscalmonth < 1 Or ifiscalmonth > 12 Then
            bIAmLoaded = False
            CBFiscalMonth.Text = CStr(iEndingFiscalMonth)
            bIAmLoaded = True
            Exit Sub
        Else
            iEndingFiscalMonth = ifiscalmonth
        End If

        If bIAmLoaded = True Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            If dprev <> iEndingFiscalMonth Then
                Try
                    Dim ev As New System.EventArgs
                    Dim o As New Object
                    Call BtnDisplay_Click(o, ev)
                Catch
                End Try
            End If
        End If


    End Sub

    Private Sub TBoxDesired_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBoxDesired.TextChanged
        If bIAmLoaded = True Then

        End If
    End Sub


End Class
