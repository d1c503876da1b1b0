''' <summary>
''' Lets the user edit print and report preferences (printer font and size, line spacing, extra
''' spacing after subtotals, landscape, default printer, report view format and two bond options),
''' preview a 150-line sample report, and write the choices to a preferences file. Several choices
''' are written to shared module variables as soon as a control changes. The form therefore
''' snapshots their starting values when it is created and copies them back when it closes without
''' saving. The flag bOkayToLeave records whether anything was edited: the change handlers clear it,
''' and psubClose uses it to decide whether to ask about saving. The F1, F3, F4 and Esc keys, and
''' the matching labels, route to help, the sample preview, close and escape.
''' </summary>
Public Class FormPrintPrefs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' FFam is the loop variable of the font-family scan in psubInitialize, held as a field.
    ''' </summary>
    Dim FFam As Drawing.FontFamily
    ''' <summary>
    ''' These snapshots of shared settings are taken when the form is created. psubClose copies them
    ''' back when edits are discarded or the form closes unedited.
    ''' </summary>
    Dim OldFont As Drawing.Font = FontPrinterFont
    Dim OldmodFontSize As Single = modFontSize
    ''' <summary>
    ''' Holds the label's design-time text, captured in Load, so psubDisplayFontChoice rebuilds the
    ''' caption each time instead of appending the landscape note again.
    ''' </summary>
    Dim sFontDisplaytext As String
    ''' <summary>
    ''' Filled in Load in the order F1, F3, Esc, F4, and passed to ModForm.qsubMoveCursor after
    ''' load, help and the sample preview.
    ''' </summary>
    Dim alMoveCursorArray As ArrayList
    ''' <summary>
    ''' True means there are no pending edits. The change handlers set it False; Load, psubSave,
    ''' psubEscape and psubClose set it True.
    ''' </summary>
    Dim bOkayToLeave As Boolean = True
    ''' <summary>
    ''' Holds the pending darker/lighter choice from the radio buttons. It is copied to bmDarker
    ''' only by psubSave, and temporarily by psubViewSample.
    ''' </summary>
    Dim bDark As Boolean = bmDarker
    Dim bOriginalLandscape As Boolean = bmLandscape
    Dim bOriginalAlwaysUseDefaultPrinter As Boolean = bmAlwaysUseDefaultPrinter
    Dim boriginalreportview As Boolean = bmUseReportView

    Private Sub psubInitialize()

        ' i holds a marker for the step reached, so the error box can report where initialization
        ' stopped.
        Dim i As Int32 = 553
        Try
            For Each FFam In Drawing.FontFamily.Families
                i = 556
                ' A family that throws while its styles are checked is skipped, and the scan goes
                ' on with the next one.
                Try
                    If FFam.IsStyleAvailable(Drawing.FontStyle.Regular) Then
                        i = 559
                        CBFont.Items.Add(FFam.Name)
                    End If
                Catch
                End Try

            Next

            i = 566
            CBFont.Text = FontPrinterFont.Name.ToString
            i = 569
            ' The size list holds 6 to 10, which is three below the stored size range of 9 to 13.
            For ii As Int32 = 6 To 10
                i = 572
                CBFontSize.Items.Add(CStr(ii))
            Next
            i = 575
            ' Converts the stored size to a list value: modFontSize 11 shows as "8".
            CBFontSize.Text = modFontSize - 3
            i = 577
            psubDisplayFontChoice()


        Catch ex As Exception
            Dim s As String = "Error Initializing FontFamilies in FormPrintPrefs: Line " & CStr(i)
            ModForm.qfunMsgBox(s & smFeed & smFeed & ex.ToString, "FontFamily Initialize error", "K", "K", "2")

        End Try

    End Sub
    Private Sub psubDisplayFontChoice()
        ' Rebuilding from sFontDisplaytext means the note appears at most once. It is added for
        ' modFontSize 12 or 13, which are list values 9 and 10.
        With LblFontDisplay
            .Font = FontPrinterFont
            .Text = sFontDisplaytext
            If modFontSize > 11 Then
                .Text &= "  (Landscape recommended)"
            End If
            .Refresh()
        End With
    End Sub

    ''' <summary>
    ''' Each entry in salSave is one value, in a fixed order: UD3, UD2, font size, landscape,
    ''' default printer, report view, colors/report font size, themes and the two bond flags.
    ''' Reordering the Add calls changes which value lands where in the saved file.
    ''' </summary>
    Private Sub psubSave()

        If bUseFontDialog Then
            ' When the font group is in use, the printer font is saved separately through
            ' modColorSubSavePrinterFont and is not part of the list.
            modColorSubSavePrinterFont(FontPrinterFont)
        End If
        Dim sline As String = Nothing

        Dim salSave As New ArrayList 'holds the values to save

        ' The UD3 and UD2 values go both into the list and into the shared imSTPixels and
        ' imPixels.
        salSave.Add(UD3.Text)
        imSTPixels = UD3.Text

        salSave.Add(UD2.Text)
        imPixels = UD2.Text

        sline = UpDown1.Text
        salSave.Add(sline)

        ' Without the font group, UpDown1 supplies the size. If its text does not convert, the
        ' error is swallowed and modFontSize keeps its earlier value.
        If bUseFontDialog = False Then
            Try
                modFontSize = sline
            Catch
            End Try
        End If

        ' Flags are stored as "T" or "F". bmLandscape, bmAlwaysUseDefaultPrinter and
        ' bmUseReportView already hold the edited values, because the checkbox handlers write them
        ' directly.
        sline = "F"
        If bmLandscape Then sline = "T"
        salSave.Add(sline)

        sline = "T"
        If bmAlwaysUseDefaultPrinter = False Then sline = "F"
        salSave.Add(sline)

        sline = "T"
        If bmUseReportView = False Then sline = "F"
        salSave.Add(sline)

        ' This one entry packs two values: the colors flag, a slash, then sModReportViewFontSize.
        sline = "T"
        If bModUseColors = False Then sline = "F"
        sline &= "/" & sModReportViewFontSize
        salSave.Add(sline)

        sline = "T"
        bModUseXPThemes = True
        If bModUseXPThemes = False Then sline = "F"
        salSave.Add(sline)

        ' Each bond checkbox updates its shared flag and its file entry together. They are saved
        ' even when their group boxes stayed hidden.
        If CBFinalMonthBond.Checked Then
            bmBondTakeFinalBalanceIfSold = True
            salSave.Add("T")
        Else
            bmBondTakeFinalBalanceIfSold = False
            salSave.Add("F")
        End If

        If CBKeepaCallableBondGoing.Checked Then
            bmACalledCallableBondRequiresASaleDate = True
            salSave.Add("T")
        Else
            bmACalledCallableBondRequiresASaleDate = False
            salSave.Add("F")
        End If


        modDatasubSaveAnyFileNew(smPrintPrefFile, "Print Preferences", salSave, True)

        ' bmDarker takes the pending choice only after the file write; it is not in salSave.
        bmDarker = bDark

        ' Marks the preferences as saved, so the Closed handler does not call psubClose again.
        bOkayToLeave = True

    End Sub
    ''' <summary>
    ''' Accepts a name only if it already appears in the font list; otherwise the box reverts to the
    ''' current printer font name. Either way the sample caption is refreshed and the form counts as
    ''' edited.
    ''' </summary>
    Private Sub psubTestCBFont(ByVal svalue As String)

        If CBFont.Items.IndexOf(svalue) >= 0 Then
            'all good
            CBFont.Text = svalue
            ' FontPrinterFont is rebuilt from the accepted face name.
            FontPrinterFont = modColorFunSetPrinterFont(svalue, 1)
        Else
            CBFont.Text = FontPrinterFont.Name.ToString
        End If

        CBFont.Refresh()
        psubDisplayFontChoice()

        GBoxFont.Focus()

        bOkayToLeave = False

    End Sub

    ''' <summary>
    ''' Out-of-range values fall back to the current size. For example, 12 with modFontSize 10
    ''' becomes 7, and 7 + 3 gives 10 again, so the size is unchanged.
    ''' </summary>
    Private Sub psubTestCBFontSize(ByVal ivalue As Integer)

        '6-10

        If ivalue < 6 Or ivalue > 10 Then ivalue = CInt(modFontSize) - 3
        CBFontSize.Text = ivalue
        modFontSize = ivalue + 3 'bc modfontsize is 9 to 13
        ' The printer font is rebuilt with the current face name after modFontSize changes.
        FontPrinterFont = modColorFunSetPrinterFont(FontPrinterFont.Name.ToString, 1)

        CBFontSize.Refresh()
        psubDisplayFontChoice()

        GBoxFont.Focus()

        bOkayToLeave = False

    End Sub
    ''' <summary>
    ''' Sets the label text of both checkboxes from the shared flags. Load and both checkbox click
    ''' handlers call it.
    ''' </summary>
    Private Sub psubsetlandscapetext()
        'bmLandscape as true: Always use landscape
        'bmAlwaysUseDefaultPrinter as True, directly to default printer(unattended)

        If bmLandscape = False Then
            CBLandscape.Text = "= Use default printer's Portrait/Landscape setting"
        Else
            CBLandscape.Text = "= Always use Landscape"
        End If

        If bmAlwaysUseDefaultPrinter = True Then
            CBUseDefault.Text = "= A printed report is sent directly to default printer"
        Else
            CBUseDefault.Text = "= A printed report asks which printer to use"
        End If

    End Sub
    Private Sub psubsetReportViewText()

        If bmUseReportView Then
            CBReportView.Text = "= Spreadsheet format for screen displayed reports"
        Else
            CBReportView.Text = "= Print preview format for screen displayed reports"
        End If

    End Sub
    ''' <summary>
    ''' Uses the same "S22" key that Load passes when it fills RTB1.
    ''' </summary>
    Private Sub psubHelp()
        ModForm.qsubQuickHelp("S22")
        ModForm.qsubMoveCursor(alMoveCursorArray)
    End Sub

    ''' <summary>
    ''' Setting the flag first makes psubClose skip the save question and restore the snapshots,
    ''' discarding the edits.
    ''' </summary>
    Private Sub psubEscape()
        bOkayToLeave = True
        psubClose()
    End Sub

    Private Sub psubClose()

        ' There are three outcomes. Edited and Yes saves and keeps the new values. Edited and No
        ' restores the snapshots. Unedited also restores the snapshots.
        If Not bOkayToLeave Then
            'make sure they want to kill changes
            Dim xlRes As String = ModForm.qfunMsgBox("Save changes?", "Print Preferences have been edited", "YN", "Y", "")
            If xlRes = "Y" Then
                psubSave()
                'psubSave sets bOkayToLeave at the end
            Else
                bmLandscape = bOriginalLandscape
                bmAlwaysUseDefaultPrinter = bOriginalAlwaysUseDefaultPrinter
                FontPrinterFont = OldFont
                modFontSize = OldmodFontSize
                bmUseReportView = boriginalreportview

            End If

        Else

            bmLandscape = bOriginalLandscape
            bmAlwaysUseDefaultPrinter = bOriginalAlwaysUseDefaultPrinter
            FontPrinterFont = OldFont
            modFontSize = OldmodFontSize
            bmUseReportView = boriginalreportview

        End If
        ' Whatever branch ran, company code "SLQ" in samCompanies(0, 1) forces report view on,
        ' like the lender codes in Load.
        If UCase(samCompanies(0, 1)) = "SLQ" Then
            bmUseReportView = True
        End If

        ' Set before closing so that FormDescriptions_Closed does not run psubClose a second time.
        bOkayToLeave = True

        ' When the form is shown modally, setting DialogResult closes it.
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    ''' <summary>
    ''' The preview applies unsaved control values to the shared settings, builds a sample page
    ''' list, hands it to ModForm.qsubPrintDocument, then puts the shared values back.
    ''' </summary>
    Private Sub psubViewSample()

        GBox1.Focus()
        bmReportPrinter = False

        'send the sample to the printer
        'get any corrections to the controls values

        'there's a problem: Trying to print the sample
        'prints nothing unless you change another print pref value
        'this data resets the values just before printing
        Dim bSaveDarker As Boolean = bmDarker
        ' The shared values are kept here so they can be restored once the preview returns.
        Dim iSavePixels As Integer = imPixels
        Dim iSaveStPixels As Integer = imSTPixels


        bmDarker = bDark
        imPixels = UD2.Text
        imSTPixels = UD3.Text
        Dim fsave As Single = modFontSize


        'end of code to fix the problem of printing nothing

        Try
            imPixels = UD2.Text
            If bUseFontDialog = False Then

                ' Non-numeric text throws and is ignored, which keeps the earlier size.
                modFontSize = UpDown1.Text 'choice from Arial 9 to 13

            End If

        Catch
        End Try

        'now set up the sample page
        salPage = New ArrayList
        ' The page list holds a header, an "<Underline>" marker, the title with cmPageNumber, then
        ' 150 detail lines, then "Finished".
        salPage.Add(cmLineOne)
        salPage.Add("<Underline>")
        salPage.Add("Print Preferences sample" & cmPageNumber)

        ModForm.PrintPreviewDialog1 = New PrintPreviewDialog 'must initialize preview

        Dim i As Integer = 0
        For i = 1 To 150
            Dim sline As String = "Line " & modZeroFill(CStr(i), 3) & ": The quick red fox jumped over the lazy brown dog."
            Dim slm61 As String = "L56"
            Dim slm122 As String = "R12"
            Dim sAmt As String = "19,086.41"
            ' The first matching test wins. i = 12 matches Mod 6 and gives "67.89"; i = 11 gives
            ' "567.42"; i = 9 gives "4,567.17"; i = 7 matches nothing and keeps "19,086.41".
            If i Mod 6 = 0 Then
                sAmt = "67.89"
            ElseIf i Mod 2 = 0 Or i Mod 11 = 0 Then
                sAmt = "567.42"
            ElseIf i Mod 3 = 0 Or i Mod 12 = 0 Then
                sAmt = "4,567.17"
            ElseIf i Mod 4 = 0 Or i Mod 13 = 0 Then
                sAmt = "34,567.05"
            ElseIf i Mod 5 = 0 Or i Mod 14 = 0 Then
                sAmt = "234,567.22"
            End If


            ' Worked case i = 1: 19,086.41 + 123 + 1/84 gives "19,209.42". Adding 71.01 gives
            ' "19,280.43". Adding 3 + 1/37 gives "19,283.46".
            Dim ddtot As Decimal = CDec(sAmt) + CDec(i) * 123 + CDec(i) / 84
            Dim stot1 As String = Format(ddtot, "#,##0.00")
            Dim ddtot2 As Decimal = ddtot + (CDec(i) * 71 + CDec(i) / 100)
            Dim stot2 As String = Format(ddtot2, "#,##0.00")
            Dim ddtot3 As Decimal = ddtot2 + (CDec(i) * 3 + CDec(i) / 37)
            Dim stot3 As String = Format(ddtot3, "#,##0.00")
            ' Each detail line alternates layout codes (L56, R8, R12, R4) with values, joined by
            ' LB. The values are the text, a date, the amount, three running totals, i + 40, i +
            ' 319 and the date again.
            Dim sfull As String = slm61 & LB & sline & LB & "R8" & LB & ShowAnyDate(smDate) & LB & slm122 & LB & Trim(sAmt) & LB & slm122 & LB & Trim(stot1) & LB & slm122 & LB & Trim(stot2) & LB & slm122 & LB & Trim(stot3) & LB & "R4" & LB & i + 40 & LB & "R4" & LB & i + 319 & LB & "R8" & LB & ShowAnyDate(smDate)
            salPage.Add(sfull)

            ' Every 30th line adds a boxed label line and a "<STPixels>" marker, so the sample
            ' shows the subtotal spacing from UD3 five times.
            If i Mod 30 = 0 Then
                salPage.Add("1" & cmBox & "Extra pixels after a Subtotal start here:" & cmBox & "61")
                salPage.Add("<STPixels>")
            End If

        Next

        salPage.Add("Finished") 'force the last detail line to print




        ' bShortFile is forced False only for the print call and then restored; smReportTitle
        ' keeps the new title.
        Dim bSave As Boolean = bShortFile
        bShortFile = False
        smReportTitle = "System Print Preferences"
        ModForm.qsubPrintDocument(3, "PrintPrefs", False)
        bShortFile = bSave

        ' After the call returns, the page list is replaced and the four shared values are
        ' restored, so unsaved control values do not outlive the preview.
        salPage = New ArrayList 'clear them after ending preview
        bmDarker = bSaveDarker
        imPixels = iSavePixels
        imSTPixels = iSaveStPixels
        modFontSize = fsave
        ModForm.qsubMoveCursor(alMoveCursorArray)

    End Sub

    ''' <summary>
    ''' Sizes the form, builds the cursor label list, fills the font lists when the font group is
    ''' used, and sets tooltips and control states from the shared settings. It then hides groups by
    ''' application code and finally clears the edit flag.
    ''' </summary>
    Private Sub FormPrintPrefs_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ModForm.qsubSetFormSizes(Me)

        ' The form moves up and grows by the menu height, and RTB1 is stretched down to the new
        ' bottom.
        iMyFormTop -= SystemInformation.MenuHeight
        iMyFormHeight = iMyFormHeight + SystemInformation.MenuHeight
        Me.Height = iMyFormHeight

        RTB1.Height = iMyFormHeight - RTB1.Top

        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelF1)
            .Add(LabelF3)
            .Add(LabelEsc)
            .Add(LabelF4)

        End With

        psubModColorBlueFade(Me, PanelScreens)

        Dim i As Integer = 0
        ' Each label in the cursor list is initialized with its own trimmed text.
        For i = 0 To alMoveCursorArray.Count - 1
            With CType(alMoveCursorArray.Item(i), Label)
                modLabelInit(CType(alMoveCursorArray.Item(i), Label), 0, True, Trim(.Text), "", True)
            End With
        Next


        ' Captured before psubInitialize calls psubDisplayFontChoice.
        sFontDisplaytext = LblFontDisplay.Text
        ' bUseFontDialog selects the size input: CBFontSize inside the font group, or UpDown1.
        ' psubSave and psubViewSample read UpDown1 only when it is False.
        If bUseFontDialog = False Then

            GBoxFont.Visible = False
        Else
            psubInitialize()
        End If

        Dim s As String
        With ToolTip1

            .SetToolTip(CBFont, _
            " Click dropdown arrow to select font face for printer output. ")

            .SetToolTip(CBFontSize, _
            " Click dropdown arrow to select font size for printer output. ")

            .SetToolTip(LblFontDisplay, _
            " A sample of how output will be printed by the printer using selected font face and size. ")

            .SetToolTip(LabelF1, _
            " Opens Help display on a larger screen. ")

            .SetToolTip(LabelF3, _
            " View a sample output which includes line count per page, with option to print.")

            .SetToolTip(LabelEsc, _
            " Exit without saving any changes. ")

            .SetToolTip(LabelF4, _
            " Ask if any changes should be saved, then close this screen.")

            s = " Determines print font size: 9=smallest, 13=largest. "
            .SetToolTip(GBox3, s)
            .SetToolTip(lblFontSize1, s)
            .SetToolTip(lblFontSize2, s)
            .SetToolTip(lblFontSize3, s)
            .SetToolTip(Label1, s)
            .SetToolTip(UpDown1, s)

            s = " Click white boxes to change or Help for more info. "
            .SetToolTip(GBox1, s)
            s = " Click white box to change or Help for more info. " & smFeed & _
            " Landscape will override default printer settings. " & smFeed & _
             " Landscape recommended for fonts 12 and 13 if individual record Amounts are in the millions. "
            .SetToolTip(CBLandscape, s)

            s = " Click white box to change or Help for more info." & smFeed & _
            " Send directly to default printer will print reports in unattended mode (the normal response). "
            .SetToolTip(CBUseDefault, s)


            s = " Determines vertical spacing between lines in pixels. 1 vertical inch = 100 pixels. " & _
            smFeed & " To leave room to write on pages, set to 20 or so"

            .SetToolTip(GBox2, s)
            .SetToolTip(Label2, s)
            .SetToolTip(Label3, s)
            .SetToolTip(Label6, s)
            .SetToolTip(UD2, s)

            s = " Print extra pixels following a subtotal.  1 vertical inch = 100 pixels. "
            .SetToolTip(GBox4, s)
            .SetToolTip(Label4, s)
            .SetToolTip(Label5, s)
            .SetToolTip(Label7, s)
            .SetToolTip(UD3, s)

            'groupboxreportview Checkbox CBReportView

            CBLandscape.Checked = bmLandscape
            ' Setting Checked in code does not raise Click, so only the label texts need
            ' refreshing here.
            CBUseDefault.Checked = bmAlwaysUseDefaultPrinter

            psubsetlandscapetext()

            s = " Determines whether reports on the screen are viewed in " & _
            smFeed & " Print Preview or Spreadsheet format. "

            .SetToolTip(GroupBoxReportView, s)
            .SetToolTip(CBReportView, s)
            ' When the value differs, this raises CheckedChanged, which writes bmUseReportView and
            ' clears the edit flag; the flag is reset near the end of Load.
            CBReportView.Checked = bmUseReportView
            psubsetReportViewText()

        End With
        ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, "S22")

        ' The lender codes hide the report view choice and force bmUseReportView on.
        Select Case smAPPU 'application is different for VALREREL, Lenders
            Case "SLQ", "U01", "U02", "U04", "U05", "U06", "U07" 'lenders software
                GroupBoxReportView.Visible = False
                bmUseReportView = True

            Case "VALREREL" 'hide Pixels between lines and Extra pixels after a subtotal
                GroupBoxReportView.Visible = False
                bmUseReportView = True
                GBox2.Visible = False
                GBox4.Visible = False
                Select Case smUSCchoice
                    ' The bond codes repeat the outer hiding, then show or hide the two bond boxes
                    ' depending on bmVALREREL574.
                    Case "72", "172", "73", "74", "71", "271", "171", "44", "49" 'bond software
                        GroupBoxReportView.Visible = False
                        bmUseReportView = True
                        GBox2.Visible = False
                        GBox4.Visible = False
                        ' When bmVALREREL574 is off, the two bond boxes are stacked under GBox1 at its
                        ' width.
                        If bmVALREREL574 Then
                            GroupBoxBondQuestion.Visible = False
                            GroupBoxKeepCallableBondGoing.Visible = False
                        Else
                            With GroupBoxBondQuestion
                                .Top = GBox1.Top + GBox1.Height
                                .Left = GBox1.Left
                                .Width = GBox1.Width
                                .Visible = True
                                CBFinalMonthBond.Visible = True
                                s = "Bond software takes/recognizes any deferral balance in a sold or early redemption month"
                                CBFinalMonthBond.Checked = bmBondTakeFinalBalanceIfSold
                                ToolTip1.SetToolTip(GroupBoxBondQuestion, s)
                                ToolTip1.SetToolTip(CBFinalMonthBond, s)
                            End With
                            With GroupBoxKeepCallableBondGoing
                                .Top = GroupBoxBondQuestion.Top + GroupBoxBondQuestion.Height
                                .Left = GroupBoxBondQuestion.Left
                                .Width = GroupBoxBondQuestion.Width
                                .Visible = True
                                CBKeepaCallableBondGoing.Visible = True
                                s = "A callable bond is finalized in call month.  If checked, a callable bond keeps going to maturity unless a Sale/Early Redemption date of the call month is also present"
                                CBKeepaCallableBondGoing.Checked = bmACalledCallableBondRequiresASaleDate
                                ToolTip1.SetToolTip(GroupBoxKeepCallableBondGoing, s)
                                ToolTip1.SetToolTip(CBKeepaCallableBondGoing, s)
                            End With
                        End If
                End Select
        End Select

        ' UpDown1 shows the stored size of 9 to 13 directly, unlike CBFontSize, which shows it
        ' less three.
        UpDown1.Text = modFontSize
        UD2.Text = imPixels
        UD3.Text = imSTPixels

        ' The control assignments above can raise change handlers that clear the flag, so it is
        ' reset after them.
        bOkayToLeave = True

        Try
            ' Any exception from maximizing is ignored.
            WindowState = FormWindowState.Maximized
        Catch ex As Exception
        End Try

        Me.Cursor = System.Windows.Forms.Cursors.Default

        ModForm.qsubMoveCursor(alMoveCursorArray)

    End Sub


    ''' <summary>
    ''' When the window closes by other means with edits pending, this still runs psubClose, which
    ''' asks about saving.
    ''' </summary>
    Private Sub FormDescriptions_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        If bOkayToLeave = False Then psubClose()


    End Sub
    Private Sub FormPrintPrefs_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        ' KeyCode values are compared as text: 112 is F1, 114 is F3, 115 is F4 and 27 is Escape.
        smKeyDown = e.KeyCode

        Select Case smKeyDown
            Case "112" : psubHelp()
            Case "114" : psubViewSample()
            Case "115" : psubClose()
            Case "27" : psubEscape()
        End Select


    End Sub

    ''' <summary>
    ''' Has no Handles clause; ContextMenu1_Popup wires it to the "Finished" menu item, as it does
    ''' BtnF3_Click.
    ''' </summary>
    Private Sub btnFinished_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        psubClose()

    End Sub


    Private Sub RBLighter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBLighter.CheckedChanged

        ' Both radio handlers run when the selection moves, and each derives bDark from its own
        ' state, so they agree.
        If RBLighter.Checked Then bDark = False Else bDark = True

        bOkayToLeave = False

    End Sub

    Private Sub RBDarker_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBDarker.CheckedChanged

        If RBDarker.Checked Then bDark = True Else bDark = False

        bOkayToLeave = False

    End Sub

    Private Sub BtnF3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubViewSample()
        GBox3.Focus()
    End Sub

    Private Sub UpDown1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpDown1.ValueChanged
        bOkayToLeave = False
    End Sub

    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        ' Builds a menu with a sample item, a separator and a finish item, then passes it with
        ' ContextMenu1 to ModForm.qsubAreMenusIdentical.
        ModForm.qfunAmIABox(ContextMenu1.SourceControl)
        Dim conmenu As New System.Windows.Forms.ContextMenu
        With conmenu.MenuItems
            .Add("View sample page", New System.EventHandler(AddressOf Me.BtnF3_Click))
            .Add("-")
            .Add("Finished. Close screen.", New System.EventHandler(AddressOf Me.btnFinished_Click))
        End With

        ModForm.qsubAreMenusIdentical(ContextMenu1, conmenu)


    End Sub
    Private Sub UD2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UD2.ValueChanged
        bOkayToLeave = False
    End Sub


    Private Sub UD3_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UD3.ValueChanged
        bOkayToLeave = False
    End Sub


    Private Sub CBLandscape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBLandscape.Click

        ' The click writes the shared flag at once, so discarding depends on the snapshots
        ' restored in psubClose.
        bmLandscape = CBLandscape.Checked
        psubsetlandscapetext()
        bOkayToLeave = False
    End Sub

    Private Sub CBusedefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBUseDefault.Click
        bmAlwaysUseDefaultPrinter = CBUseDefault.Checked
        psubsetlandscapetext()
        bOkayToLeave = False
    End Sub

    Private Sub BtnF1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubHelp()
        GBox3.Focus()
    End Sub
    Private Sub LabelF1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp
        If e.Button = MouseButtons.Left Then
            psubHelp()
        End If
    End Sub
    Private Sub LabelF3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF3.MouseUp
        If e.Button = MouseButtons.Left Then
            psubViewSample()
        End If
    End Sub
    Private Sub LabelEsc_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelEsc.MouseUp
        If e.Button = MouseButtons.Left Then
            psubEscape()

        End If
    End Sub
    Private Sub LabelF4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF4.MouseUp
        If e.Button = MouseButtons.Left Then
            psubClose()
        End If
    End Sub
    Private Sub CBReportView_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBReportView.CheckedChanged
        ' The report view choice reaches bmUseReportView immediately, before any save.
        bmUseReportView = CBReportView.Checked
        bOkayToLeave = False
        psubsetReportViewText()
    End Sub

    Private Sub CBFont_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBFont.SelectionChangeCommitted

        Try
            Dim i As Integer = CBFont.SelectedIndex
            If i >= 0 Then
                psubTestCBFont(CStr(CBFont.Items.Item(i)))
            End If
        Catch
            ' On any error, the current printer font name is reapplied.
            psubTestCBFont(FontPrinterFont.Name.ToString)
        End Try

    End Sub

    Private Sub CBFont_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBFont.Leave
        ' Runs on every exit from the box, so even leaving it unchanged marks the form as edited.
        ' A typed name that is not in the list reverts.
        psubTestCBFont(CBFont.Text)
    End Sub

    Private Sub CBFontSize_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBFontSize.SelectionChangeCommitted

        Try
            Dim i As Integer = CBFontSize.SelectedIndex
            If i >= 0 Then
                Dim s As Integer = CInt(CBFontSize.Items.Item(i))
                psubTestCBFontSize(s)
            End If
        Catch
            psubTestCBFontSize(CInt(modFontSize) - 3)
        End Try

    End Sub

    Private Sub CBFontSize_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBFontSize.Leave
        Try
            ' Text is converted to Integer. Non-numeric text throws, and the current size is used
            ' instead.
            Dim s As Integer = CBFontSize.Text
            psubTestCBFontSize(s)
        Catch
            psubTestCBFontSize(CInt(modFontSize) - 3)

        End Try

    End Sub

    ''' <summary>
    ''' One handler serves the size text and both bond checkboxes.
    ''' </summary>
    Private Sub CBFontSize_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBFontSize.TextChanged, CBFinalMonthBond.CheckedChanged, CBKeepaCallableBondGoing.CheckedChanged
        bOkayToLeave = False
    End Sub
    Private Sub CBFont_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBFont.TextChanged
        bOkayToLeave = False
    End Sub
    Private Sub FormPrintPrefs_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        ' ichg is added to the base widths 800 and 407; any exception while resizing is swallowed.
        Dim ichg As Integer = ModColor.modColorfunHowWideAmI(Me)
        Try

            PanelScreens.Width = 800 + ichg
            For Each con As Windows.Forms.Control In Me.Controls
                ' The companion control is the one named like PanelScreens plus "PB", matched
                ' case-insensitively; only the first match is resized.
                If UCase(con.Name) = UCase(PanelScreens.Name) & "PB" Then
                    con.Width = PanelScreens.Width
                    Exit For
                End If
            Next
            ' The F4 label sits 10 pixels inside the panel's right edge, and the Esc label sits 10
            ' pixels left of it.
            LabelF4.Left = PanelScreens.Width - (LabelF4.Width + 10)
            LabelF4.BringToFront()
            LabelEsc.Left = LabelF4.Left - (LabelEsc.Width + 10)

            RTB1.Width = 407 + ichg
            RTB1.Height = Me.Height - (RTB1.Top + SystemInformation.CaptionHeight + 10)

        Catch
        End Try
    End Sub
    Private Sub MyOctober2014_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Dim ex As New EventArgs
        ' Forwards the Closed event with a new empty EventArgs rather than the original e.
        ModForm.New22October2014_Closed(sender, ex)
    End Sub


End Class
