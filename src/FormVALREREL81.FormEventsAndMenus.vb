' Drives a loan and bond effective-interest screen: the Load handler lays out and captions the
' form, registers its function-key labels and, when entered from another application, fills the
' schedule at once from values already in samRecord. Keystrokes, context-menu items and label
' clicks all route to the same btnfN_Click handlers and psub routines. BtnEIR_Click either solves
' for the effective rate or, when a desired value is typed, solves for a purchase price. Both
' results are written back into samRecord, which the rest of the form and the closing logic read.
' Closing offers to save input and to clear the clipboard before the list view is released.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports System
Imports System.Drawing.Printing
Partial Public Class FormVALREREL81
    Inherits MasterForm


    ''' <summary>
    ''' Order matters here: sizing and control setup run first, captions and tooltips are set before
    ''' the platform-specific captions, and psubFillListView runs only after every field it reads
    ''' from samRecord has been loaded.
    ''' </summary>
    Private Sub FormVALREREL81_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Text = samCompanies(imCompanyNumber, 4)
        qsubSetFormSizes(Me)

        salPage = New ArrayList()

        ' salPage is filled only to hand the form's top-level controls to qsubSetControls, then
        ' replaced with an empty list so it holds no references afterwards.
        salPage.AddRange(Me.Controls)

        ModForm.qsubSetControls(salPage)

        salPage = New ArrayList()


        ' The height set by qsubSetFormSizes is kept in iKeepMyFormHeight before any layout below
        ' changes it.
        iKeepMyFormHeight = iMyFormHeight

        With PanelScreens
            .Top = 0
            .Left = 0
        End With

        psubModColorBlueFade(Me, PanelScreens)

        alMLVColumnNames = New ArrayList()


        With Panel1
            ' Panel1 starts 2 pixels below Label1 and stretches to 4 pixels short of the form
            ' height.
            .Top = Label1.Top + Label1.Height + 2
            .Height = iMyFormHeight - (Panel1.Top + 4)
        End With
        ' When qfunWin7 returns True, the function-key labels are laid out 150 wide with a
        ' 10-pixel gap. With LabelF1 at X, F2 lands at X+160, F3 at X+320, F6 at X+480 and F5 at
        ' X+640; LabelF4 only gets its width here and is placed in the Resize handler.
        If qfunWin7() Then
            'stack up the radio buttons
            'stack up the labels on the right side
            LabelF1.Width = 150
            LabelF2.Width = LabelF1.Width
            LabelF2.Left = LabelF1.Left + LabelF1.Width + 10
            LabelF3.Width = LabelF1.Width
            LabelF3.Left = LabelF2.Left + LabelF2.Width + 10
            LabelF6.Width = LabelF1.Width
            LabelF6.Left = LabelF3.Left + LabelF3.Width + 10
            LabelF5.Width = LabelF1.Width
            LabelF5.Left = LabelF6.Left + LabelF6.Width + 10
            LabelF4.Width = LabelF1.Width

            'space between labels and boxes at left
            Dim iWid As Integer = 150
            LabelPrincipal.Width = iWid
            LabelRate.Width = iWid
            LabelPayment.Width = iWid
            LabelTerm.Width = iWid
            LabelIncome.Width = iWid
            LblNewCallDate.Width = iWid
            LblNewCallPrice.Width = iWid
            LabelConvertibleDate.Width = iWid
            LabelConvertibleRate.Width = iWid
            LabelCallDate.Width = iWid
            LabelCalculated.Width = iWid
            Label5.Width = iWid
            Label6.Width = iWid
            Label10.Width = iWid
            Label11.Width = iWid
            Label12.Width = iWid
            Label13.Width = iWid
            Label8.Width = iWid
            Label9.Width = iWid
            Label7.Width = iWid

            ' The hint captions are replaced with fixed English text only when
            ' modCultureIsOurCulture is False.
            If Not modCultureIsOurCulture Then
                'these do not change from culture to culture
                LabelCalculated.Text = "Required"
                Label5.Text = "Required or 0"
                Label6.Text = "Required Dollars or Percent"
                Label13.Text = "blank or Dollars or Percent"
                Label9.Text = "blank or new Rate"
                Label10.Text = "Date required"
                Label11.Text = "Date required"
                Label12.Text = "blank or Date"
                Label8.Text = "blank or Date"
                Label7.Text = "blank or Date"
            End If

            ' Each row becomes label at 0, then a 4-pixel gap, then the box. With width 150 every
            ' box starts at 154, and the hint column starts 4 pixels past the right edge of
            ' TboxPrincipal.
            Dim iSpace As Integer = 4

            LabelPrincipal.Left = 0
            TboxPrincipal.Left = LabelPrincipal.Left + LabelPrincipal.Width + iSpace
            LabelInput.Left = TboxPrincipal.Left

            LabelCalculated.Left = TboxPrincipal.Left + TboxPrincipal.Width + iSpace
            Label14.Left = LabelCalculated.Left

            LabelRate.Left = 0
            TboxRate.Left = LabelRate.Left + LabelRate.Width + iSpace
            Label5.Left = LabelCalculated.Left

            LabelPayment.Left = 0
            TboxPayment.Left = LabelPayment.Left + LabelPayment.Width + iSpace
            Label6.Left = LabelCalculated.Left

            LabelTerm.Left = 0
            TboxTerm.Left = LabelTerm.Left + LabelTerm.Width + iSpace
            Label10.Left = LabelCalculated.Left

            LabelIncome.Left = 0
            TboxIncome.Left = LabelIncome.Left + LabelIncome.Width + iSpace
            Label11.Left = LabelCalculated.Left

            LblNewCallDate.Left = 0
            TboxNewCallDate.Left = LblNewCallDate.Left + LblNewCallDate.Width + iSpace
            Label12.Left = LabelCalculated.Left

            LblNewCallPrice.Left = 0
            TboxNewCallPrice.Left = LblNewCallPrice.Left + LblNewCallPrice.Width + iSpace
            Label13.Left = LabelCalculated.Left

            LabelConvertibleDate.Left = 0
            TBoxConvertibleDate.Left = LabelConvertibleDate.Left + LabelConvertibleDate.Width + iSpace
            Label8.Left = LabelCalculated.Left

            LabelConvertibleRate.Left = 0
            TBoxConvertibleRate.Left = LabelConvertibleRate.Left + LabelConvertibleRate.Width + iSpace
            Label9.Left = LabelCalculated.Left

            LabelCallDate.Left = 0
            TBoxCallDate.Left = LabelCallDate.Left + LabelCallDate.Width + iSpace
            Label7.Left = LabelCalculated.Left

            'bring in the buttons
            iWid = 100
            ' The buttons, instructions and the grouped controls on the right are all shifted 100
            ' pixels right by the same amount.
            LabelClick.Left = LabelClick.Left + iWid
            BtnDisplay.Left = BtnDisplay.Left + iWid

            'instructions on the right
            Label2.Left = Label2.Left + iWid
            TboxEIRC.Left = TboxEIRC.Left + iWid
            Label4.Left = Label4.Left + iWid
            TBoxOverride.Left = TBoxOverride.Left + iWid

            'and bring in all the green stuff
            GroupBox2.Left = GroupBox2.Left + iWid
            GroupBoxTotals.Left = GroupBoxTotals.Left + iWid
            RTB1.Left = RTB1.Left + iWid

        End If

        ' The list order is the order modLabelInit sees the labels and the order qsubMoveCursor
        ' receives them at the end of Load; F5 comes before F4.
        alMoveCursorArray = New ArrayList()
        With alMoveCursorArray

            .Add(LabelF1)
            .Add(LabelF2)
            .Add(LabelF3)
            .Add(LabelF5)
            .Add(LabelF4)
            .Add(LabelF6)

        End With

        Dim j As Integer
        For j = 0 To alMoveCursorArray.Count - 1
            Dim lbl As Label = alMoveCursorArray(j)
            ' Each label is initialised with its own trimmed caption, so captions must be final
            ' before this loop.
            modLabelInit(lbl, 0, True, Trim(lbl.Text), "", True)
        Next j

        ' LabelF6 is hidden after initialisation, so the F7 key handler for it does nothing while
        ' it stays hidden.
        LabelF6.Visible = False

        With ToolTip1
            .SetToolTip(LabelF1, " Opens the larger Help screen with option to print. ")

            .SetToolTip(TboxPrincipal, " The " & smVALREREL80FaceValue & " or total due for the instrument. ")
            .SetToolTip(TboxRate, " The rate at which interest on Par is being paid. ")
            .SetToolTip(TboxPayment, " " & smVALREREL80BookValue & ", as actual amount in dollars and cents or percentage of Par. ")
            .SetToolTip(TboxTerm, " Begin calculations.  Interest is calculated from and including this date. ")
            .SetToolTip(TboxIncome, " End calculations.  Interest is calculated TO, not through, this date. ")

            .SetToolTip(BtnEIR, " Click to calculate effective interest rate. ")
            .SetToolTip(BtnDisplay, " Click to calculate effective rate and update the schedule. ")

            .SetToolTip(GroupBox2, " Select days in year by clicking a button. ")

            .SetToolTip(LabelF2, " Click to preview and print the schedule. ")
            .SetToolTip(LabelF3, " Click to copy the schedule for pasting elsewhere, such as Excel. ")

            .SetToolTip(TBoxCallDate, " Normally blank.  Otherwise, a date in this box terminates amortization or accretion earlier than the Maturity (or a Call) date. ")
            .SetToolTip(TBoxConvertibleDate, " Normally blank.  Otherwise, this is the date on which the new Convertible Rate will be used. ")
            .SetToolTip(TBoxConvertibleRate, " Normally blank.  Otherwise, enter a new rate to become effective on the Convertible Rate Date. ")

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
            ' CBFiscalMonth copies LabelFiscal's tooltip, so this line must follow the LabelFiscal
            ' call above.
            .SetToolTip(CBFiscalMonth, .GetToolTip(LabelFiscal))

        End With
        ' Client-specific captions are chosen from smUSCchoice; any other value keeps the default
        ' captions.
        Dim sWhichClient As String = smUSCchoice
        Select Case sWhichClient
            Case "171"
                'Lessors
                LabelPayment.Text = "Issue costs"
                Label6.Text = "500   95.45"
                ToolTip1.SetToolTip(TboxPayment, " Issue costs in dollars and cents. ")
                LabelTerm.Text = "Issue date"
                ToolTip1.SetToolTip(TboxTerm, " Date to begin amortizing issue costs. ")
                LabelCallDate.Text = "Early Call date"
                ToolTip1.SetToolTip(TBoxCallDate, " An early call or redemption date. ")
            Case "271"
                'Lessees
                LabelPayment.Text = "Acquisition costs"
                Label6.Text = "500   95.45"
                ToolTip1.SetToolTip(TboxPayment, " Acquisition costs in dollars and cents. ")
        End Select

        psubMyMainMenu()
        psubInitialize()

        'initial value(s) of listview color change array
        alModColorChangeFontsForTheseForms = New ArrayList()
        'add each form's "listview"
        alModColorChangeFontsForTheseForms.Add(ListView1)
        'set sizes and, if necessary, fonts for the active form
        psubModColorSetFontSizes()

        ' A failure to maximise is caught and ignored, so Load continues.
        Try
            Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Catch exError As System.Exception
            Dim s As System.Exception = exError
        End Try
        ' Runs after the 171/271 captions, so LabelPayment always ends up showing
        ' smVALREREL80BookValue.
        LabelPrincipal.Text = smVALREREL80FaceValue
        LabelPayment.Text = smVALREREL80BookValue

        ' This test reads bmUSCcrossapp before the block below clears it.
        If Not bmVALREREL80isVALREREL82 Then
            RB361.Visible = False
            Label5.Text = "Zero for Add-on interest"
            TboxRate.Enabled = True
            LabelRate.Text = "Rate"
            If bmUSCcrossapp Then
                TboxIncome.Enabled = False
                Label11.Text = "(can not be changed)"
                LabelIncome.Text = "Original Maturity Date"
            End If
        End If
        ' When entered from another application, values come from samRecord instead of the text
        ' boxes. samRecord(1) is overwritten from samRecord(40) and samRecord(16) from
        ' samRecord(34) before they are read. ddeferral is the absolute income-expense difference.
        ' For example, principal 10000, expense 500 and income 300 give a deferral of 200 and an
        ' adjusted principal of 10200, stored in samRecord(29) as "10,200.00". Clearing
        ' bmUSCcrossapp afterwards makes this path run once.
        If bmUSCcrossapp Then
            dConstantRate = samRecord(39)
            samRecord(1) = samRecord(40)  'IF THE PAYMENT/RATE HAS NOT BEEN CHANGED OR OVERRIDDEN, THEN USE THE ORIGINAL RATE
            dnoterate = samRecord(1)
            dprincipal = samRecord(2)
            dincome = samRecord(4)
            dexpense = samRecord(5)
            ddeferral = samRecord(8)
            ddeferral = dincome - dexpense
            If ddeferral < 0 Then
                ddeferral *= -1
            End If
            dadjustedprincipal = dprincipal + dexpense - dincome
            samRecord(29) = Format(dadjustedprincipal, "#,##0.00")
            samRecord(16) = samRecord(34)   'IF EIRC HAS NOT BEEN CHANGED OR OVERRIDDEN, THEN USE THE ORIGINAL EIRC
            dEIR = samRecord(16)
            dEIRoverride = 0
            bIWasCalledByReports = True
            psubFillListView()
            bmUSCcrossapp = False
        Else
            ' In normal use samRecord(30) is stamped with the calculator's identifier instead.
            samRecord(30) = "CalculatorVALREREL81"
        End If

        If bShortFile Then
            TboxPrincipal.ReadOnly = True
            TboxRate.Focus()
        End If
        ' bIAmLoaded is raised only after all text and captions above are set.
        bIAmLoaded = True

        Cursor = Cursors.Default

        ModForm.qsubMoveCursor(alMoveCursorArray)
    End Sub


    Private Sub FormJournalPaste_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' The key code is stored in smKeyDown and matched against its decimal value written as
        ' text (27 Escape, 67 C, 112 to 118 being F1 to F7 in the Windows Keys enumeration). Each
        ' function key fires its handler only while the matching label or button is visible.
        Dim KeyCode As Integer = eventArgs.KeyCode
        smKeyDown = KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ &H10000

        Select Case smKeyDown
            Case "27" 'esc
                psubEscape()
            Case "112" 'this is a must
                psubF1() '112 = F1
            Case "113" ''q
                If LabelF2.Visible Then
                    Dim eventArgs2 As System.EventArgs = New System.EventArgs()
                    btnf2_Click(eventSender, eventArgs2)
                End If
            Case "114" ''r
                If LabelF3.Visible Then
                    Dim eventArgs3 As System.EventArgs = New System.EventArgs()
                    btnf3_Click(eventSender, eventArgs3)
                End If
            Case "67"  'c
                ' Ctrl+C triggers the same copy handler as F3, again only while LabelF3 is
                ' visible.
                If (ModifierKeys And Keys.Control) = Keys.Control AndAlso LabelF3.Visible Then
                    'copy shortcut is handled here
                    Dim eventArgs3 As System.EventArgs = New System.EventArgs()
                    btnf3_Click(eventSender, eventArgs3)
                End If
            Case "115" ''s
                If LabelF4.Visible Then
                    Dim eventArgs4 As System.EventArgs = New System.EventArgs()
                    btnf4_Click(eventSender, eventArgs4)
                End If
            Case "116" 't
                If LabelF5.Visible Then
                    Dim eventArgs5 As System.EventArgs = New System.EventArgs()
                    btnf5_Click(eventSender, eventArgs5)
                End If
            Case "117" 'u
                If LabelF6.Visible Then
                    Dim eventArgs6 As System.EventArgs = New System.EventArgs()
                    btnf6_Click(eventSender, eventArgs6)
                End If
            Case "118" 'v
                If BtnDisplay.Visible Then
                    Dim eventArgs7 As System.EventArgs = New System.EventArgs()
                    btnf7_Click(eventSender, eventArgs7)
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Rebuilds the menu on every popup. The target is the control that opened the menu, or RTB1
    ''' when there is none or when qfunWasIClicked reports RTB1.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal m_Sender As Object, ByVal m_event As EventArgs) Handles ContextMenu1.Popup
        Dim ctlMessageReceiver As System.Windows.Forms.Control
        Dim sText As String
        Dim menuTitle As New ContextMenu
        Dim mMenuText As String
        Dim bBoxMenuAdded As Boolean

        ctlMessageReceiver = ContextMenu1.SourceControl
        If ctlMessageReceiver Is Nothing Then
            ctlMessageReceiver = RTB1
        Else
            If qfunWasIClicked(RTB1) Then 'this is the mouse
                ctlMessageReceiver = RTB1
            End If
        End If


        ContextMenu1.MenuItems.Clear()

        Dim bIamaBox As Boolean
        bIamaBox = ModForm.qfunAmIABox(ctlMessageReceiver)

        'Let's add all the standard menu options

        With menuTitle.MenuItems
            sText = Trim(LabelF1.Text)
            ' The help item reuses LabelF1's caption minus "F1", so a caption of "F1 Help" gives
            ' the item " Help".
            mMenuText = sText.Replace("F1", "")
            .Add(mMenuText, AddressOf btnf1_Click)

            .Add("-")
            .Add(mMenuF2)
            .Add(mMenuF3)
            .Add("-")
            .Add(mMenuF5)


            'If the control is a box, add the box menu commands
            If bIamaBox Then
                ' Box commands are added only for controls qfunAmIABox accepts. Any exception
                ' while adding them is swallowed, leaving the standard items.
                Try
                    .Add("-")
                    QsubBoxMenuAddTo(menuTitle)
                    bBoxMenuAdded = True
                Catch
                    'menu item not added
                End Try
            End If

        End With

        'only change the contents of the ContextMenu if the two
        'ContextMenu objects, menuTitle and ContextMenu1, are different
        'or have different contents

        qsubAreMenusIdentical(ContextMenu1, menuTitle)


    End Sub


    Private Sub LabelF4_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles LabelF4.MouseUp
        'If the user is holding down the control or alt key when the mouse is clicked,
        'the click is passed through to MouseUp rather than to .Click
        'this code corrects that problem and from now on, if the mouse is clicked on
        'LblF4 the right thing to do is finally done
        If eventArgs.Button = MouseButtons.Left Then 'left button
            Dim eventArgs2 As System.EventArgs = New System.EventArgs()
            btnf4_Click(eventSender, eventArgs2)
        End If
    End Sub
    ''' <summary>
    ''' F4, the Escape key and this handler all end in psubEscape.
    ''' </summary>
    Private Sub btnf4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        psubEscape()

    End Sub
    Private Sub btnEscape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        psubEscape()
    End Sub
    Private Sub btnf1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        psubF1()
    End Sub
    Private Sub btnPrintPrefs_Click(sender As Object, e As EventArgs)
        psubPrintPrefs()
    End Sub

    Private Sub LabelF1_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp
        If eventArgs.Button = MouseButtons.Left Then 'left button
            psubF1()
        End If
    End Sub

    ''' <summary>
    ''' LabelF5 being visible is taken as unsaved input. Y saves and closes, C cancels the close,
    ''' and any other answer closes without saving.
    ''' </summary>
    Private Sub FormVALREREL81_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim sOut As String
        If LabelF5.Visible Then
            sOut = qfunMsgBox("Save this Input Data for next time?", "Input Data was changed", "YNC", "Y", "")
            Me.Refresh()

            Select Case sOut

                Case "Y"
                    psubSaveInputData()
                Case "C"
                    eventArgs.Cancel = True
            End Select

        End If
        ' After a copy of the list view, the close is also cancelled when
        ' qfunShouldClipboardbeCleared(False) returns False.
        If eventArgs.Cancel = False Then
            If bLVwasCopied AndAlso qfunShouldClipboardbeCleared(False) = False Then
                eventArgs.Cancel = True
                Me.Refresh()
            End If
        End If
    End Sub

    Private Sub FormJournalPaste_Closed(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Closed
        imGraphInputLV2Highlight = 0

        ' Column widths are saved from ListView1 before it is disposed at the end of this handler;
        ' reversing the order would read a disposed control.
        modLVsubReopenAndSaveReportWidths(1, ListView1)


        bFASBisBalloon = False

        alMLVColumnNames = New ArrayList()

        almMethods = New ArrayList()
        ListView1.Dispose()

    End Sub

    Private Sub RTB1_mouseup(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RTB1.MouseUp
        If e.Button = MouseButtons.Left Then
            ListView1.SelectedItems.Clear()
            ' The link under the caret in RTB1 is opened via sRTBLinks. Any error is ignored so a
            ' click elsewhere in the text does nothing.
            Try
                ModForm.qsubRTBOpenHelpLink(RTB1.SelectionStart, RTB1, sRTBLinks)
            Catch
            End Try


        End If

    End Sub

    Private Sub FormVALREREL81_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Widths are based on an 800-pixel design plus the extra width from modColorfunHowWideAmI.
        ' With 200 extra and RTB1.Left at 300, RTB1 becomes 700 wide, ending at 1000.
        Dim iHowMuchWider As Integer = modColorfunHowWideAmI(Me)

        Try
            With PanelScreens
                .Width = 800 + iHowMuchWider
            End With

            Dim oneControl As System.Windows.Forms.Control
            ' Only the first control named like PanelScreens plus "PB" (case-insensitive) is
            ' matched to the panel's width.
            For Each oneControl In Me.Controls
                If UCase(oneControl.Name) = UCase(PanelScreens.Name) & "PB" Then
                    oneControl.Width = PanelScreens.Width
                    Exit For
                End If
            Next

            If qfunWin7() Then
                LabelF4.Left = PanelScreens.Width - (LabelF4.Width + 10) 'had to be moved out of the way so that GBOX3 whose width is 879 would come through the right side of the graph panel
                LabelF4.BringToFront()
            End If

            RTB1.Width = 800 - RTB1.Left + iHowMuchWider
            Panel1.Width = 800 - Panel1.Left + iHowMuchWider
            ListView1.Width = Panel1.Width
            ' Panel1's height leaves room for the caption, menu and a horizontal scroll bar.
            ' ListView1 then fills the panel below its own top.
            Panel1.Height = Me.Height - (Panel1.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + SystemInformation.HorizontalScrollBarHeight)
            ListView1.Height = Panel1.Height - ListView1.Top
            psubListViewAddHorizontalBar(ListView1, LBar2)
            ' LBar2 is placed relative to ListView1, then offset by Panel1's position into form
            ' coordinates.
            LBar2.Top += Panel1.Top
            LBar2.Left += Panel1.Left
        Catch
            'form may not be loaded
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
    ''' <summary>
    ''' pfunMoveTextToVariables returns error text, and an empty result means the input is usable.
    ''' Before any calculation the rate display, samRecord(16) and samRecord(34) are set to failure
    ''' values and bErrorOccurred is set to True; each is replaced only on a successful path.
    ''' </summary>
    Private Sub BtnEIR_Click(sender As Object, e As EventArgs)
        Cursor = Cursors.WaitCursor
        Dim str As String
        str = pfunMoveTextToVariables()
        dEIR = -1
        TboxEIRC.Text = "?"

        samRecord(16) = "0.00000"
        samRecord(34) = samRecord(16)
        bErrorOccurred = True
        Dim bNeedToResetCursor As Boolean
        bNeedToResetCursor = False
        If str = "" Then
            Dim in1 As Integer

            in1 = 0
            samRecord(20) = "12"
            If in1 = 0 Then
                ' A blank TBoxDesired solves for the effective rate; otherwise the typed value is
                ' used to solve for a purchase price.
                If Trim(TBoxDesired.Text) = "" Then
                    If PanelDesired.Visible Then psubSetDesiredBlank()
                    dEIR = modfunFASBBondCalculateRate()
                    ' Results below -9999 count as failure. A nonzero dEIRoverride replaces the
                    ' rate only when the calculation fails.
                    If dEIRoverride <> 0 Then
                        If dEIR < -9999 Then
                            dEIR = dEIRoverride
                        End If
                    End If
                    If dEIR < -9999 Then
                        str = str & "Effective interest rate could not be calculated" & smFeed
                        psubdisplayerror(str)
                    Else
                        ' With an override in effect the override is stored in samRecord(16),
                        ' while TboxEIRC keeps its "?".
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
                    Dim dPurchasePrice As Double = 0
                    ' modPack saves the current state so modUnpack can restore it if the price
                    ' cannot be found.
                    Dim sPack As String = modPack()
                    Try

                        ' Text that cannot convert to Double throws, and the Catch turns it into
                        ' price -1, which reports the error.
                        dPurchasePrice = TBoxDesired.Text


                        ' Zero is replaced by 0.00001 with a notice; any other value passes
                        ' unchanged.
                        If dPurchasePrice > 0 Or dPurchasePrice < 0 Then

                        Else
                            dPurchasePrice = 0.00001
                            psubdisplayerror("Internally, a rate of ""0"" is considered an " & _
                                             "error so the schedule will be prepared using ""0.00001"" " & _
                                             "which will provide comparable results.")
                        End If
                        dPurchasePrice = pfunFASBBondGetPurchasePrice(dPurchasePrice)


                        ' A negative price from pfunFASBBondGetPurchasePrice means failure,
                        ' reported below.
                        If dPurchasePrice < 0 Then

                        Else

                            ' bIAmLoaded is lowered while TboxEIRC is cleared, so code testing
                            ' that flag sees the form as not loaded during the change.
                            bIAmLoaded = False
                            TboxEIRC.Text = ""
                            bIAmLoaded = True
                            TBoxDesiredPriceDollars.Text = samRecord(29)
                            Try
                                ' Price as a percent of samRecord(2): 9500 against 10000 gives
                                ' 95.00000. Division by zero or non-numeric values fall to the
                                ' Catch and leave the box blank.
                                TBoxDesiredPricePercent.Text = Format(samRecord(29) / samRecord(2) * 100, "#0.00000")
                                samRecord(28) = TBoxDesiredPricePercent.Text
                            Catch
                                TBoxDesiredPricePercent.Text = ""
                            End Try

                            ' A price equal to samRecord(2) counts as Premium.
                            If CDbl(samRecord(29)) >= CDbl(samRecord(2)) Then
                                LabelDDiscount.Text = "Premium"
                            Else
                                LabelDDiscount.Text = "Discount"
                            End If
                            TBoxDesiredDiscount.Text = samRecord(8)
                            PanelDesired.Visible = True
                            bErrorOccurred = False
                            ddeferral = samRecord(8)
                            dadjustedprincipal = samRecord(29)
                            dEIR = samRecord(16)
                        End If
                    Catch
                        dPurchasePrice = -1
                    End Try

                    ' The saved state is restored only on failure, undoing whatever the price
                    ' calculation changed.
                    If dPurchasePrice < 0 Then
                        str = "Price could not be calculated."
                        psubdisplayerror(str)
                        modUnpack(sPack)
                    End If
                End If
            End If
        Else

            psubdisplayerror(str)

        End If

        If bNeedToResetCursor Then
            qsubDoing(False, "")
        End If
        Cursor = Cursors.Default
    End Sub




End Class
