' Keeps the colour, font and menu state shared by the program's forms and applies it to their
' controls. Colours come from sample controls on one FormTestColors instance (FColors).
' psubModColorSetColors copies them into the ModColor fields. psubModColorSetControlColors walks a
' form three levels deep and passes each child to psubModColorSetAControlColor, which picks a
' sample by tag or by type name. Printer and list-view fonts are read from binary-serialized
' files, or built from a size setting and saved when no file exists. The font-size menu handlers
' store the new size with the colour flag in the print-preferences record, then resize every
' registered control.
Imports System.IO
Imports System.IO.Stream
Imports System.DateTime
Imports System.Math
Imports System.Collections.ArrayList
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Drawing.Text.TextRenderingHint
Imports PdfSharp

Module ModColor

    ''' <summary>
    ''' Back colours filled by psubModColorSetColors; until that routine runs, each holds the
    ''' default empty Color.
    ''' </summary>
    Friend ModColorLV As System.Drawing.Color
    Friend ModColorST1 As System.Drawing.Color
    Friend ModColorST2 As System.Drawing.Color
    Friend ModColorST3 As System.Drawing.Color
    Friend ModColorST4 As System.Drawing.Color
    Friend ModColorST5 As System.Drawing.Color
    Friend ModColorST6 As System.Drawing.Color
    Friend ModColorST9 As System.Drawing.Color

    ''' <summary>
    ''' Matching fore colours, set in the same call; the ST9 pair comes from LabelSubtotal9 whether
    ''' colours are on or off.
    ''' </summary>
    Friend ModColorST9Font As System.Drawing.Color
    Friend ModColorLVFont As System.Drawing.Color
    Friend ModColorSt1Font As System.Drawing.Color
    Friend ModColorST2Font As System.Drawing.Color
    Friend ModColorST3Font As System.Drawing.Color
    Friend ModColorSt4Font As System.Drawing.Color
    Friend ModColorST5Font As System.Drawing.Color
    Friend ModColorST6Font As System.Drawing.Color

    ''' <summary>
    ''' FontPrinterFont is set by modColorSubGetPrinterFont and FontLVFont by modColorSubGetLVFont;
    ''' psubModColorSetFontSizes takes FontLVFont's family when it is not Nothing.
    ''' </summary>
    Friend FontPrinterFont As System.Drawing.Font
    Friend FontLVFont As System.Drawing.Font
    Friend FindListView As System.Windows.Forms.ListView

    ''' <summary>
    ''' These ToolStrip items mirror msize6 to msize10: psubModColorSetMenuSizeItems gives both sets
    ''' the same text and marks the current size on both.
    ''' </summary>
    Friend menuViewlistview6 As New ToolStripMenuItem
    Friend menuViewlistview7 As New ToolStripMenuItem
    Friend menuViewlistview8 As New ToolStripMenuItem
    Friend menuViewlistview9 As New ToolStripMenuItem
    Friend menuViewlistview10 As New ToolStripMenuItem
    Friend menuEditUndo As New ToolStripMenuItem
    Friend menuEditCut As New ToolStripMenuItem
    Friend menuEditCopy As New ToolStripMenuItem
    Friend menuEditPaste As New ToolStripMenuItem
    Friend menuEditDelete As New ToolStripMenuItem
    Friend menuEditSelectAll As New ToolStripMenuItem

    ''' <summary>
    ''' A zero imExtraPixalWidth makes modColorfunHowWideAmI return 0 at any form width;
    ''' imStandardPixalWidth is the width that extra pixels are measured from.
    ''' </summary>
    Friend imExtraPixalWidth As Integer = 0
    Friend imStandardPixalWidth As Integer = 820

    Friend mEditFind As New MenuItem("&Find")

    Friend smFindListViewValue As String = ""
    Friend smFindListViewCheckedBox As Boolean = False
    Friend imFindListViewColumnNumber As Integer = -1

    Friend bmOptionBoxIsForFindListView As Boolean = False
    Friend imOptionBoxIsForFindListViewColumn As Integer = -1 '' the intial column a list view was choses for a search box
    Friend smOptionBoxIsForFindListViewColumnName As String = "" '' the intial column a list view was choses for a search box

    ''' <summary>
    ''' psubModColorSetFontSizes casts each entry to Control, compares item 0 against the target
    ''' size, and replaces every entry's font.
    ''' </summary>
    Friend alModColorChangeFontsForTheseForms As New ArrayList

    ''' <summary>
    ''' Stored as the T or F before the slash in item 6 of the Print Preferences record, and passed
    ''' to psubModColorSetColors.
    ''' </summary>
    Friend bModUseColors As Boolean = True 'Use the 2019 Colors 
    ''' <summary>
    ''' One instance made with the module; its labels, buttons, grids and picture boxes act as the
    ''' colour, font and image samples read by nearly every routine here.
    ''' </summary>
    Friend FColors As New FormTestColors
    ''' <summary>
    ''' Chooses between the theme samples and the classic gray samples; psubModColorSaveXPTheme
    ''' writes it as T or F into item 7 of the Font Preferences record.
    ''' </summary>
    Friend bModUseXPThemes As Boolean = True
    ''' <summary>
    ''' Expected to hold "6" through "10"; any other value falls to the size-8 sample in
    ''' modColorFunResizePrinterFont and to the Medium mark in the menus.
    ''' </summary>
    Friend sModReportViewFontSize As String = "8"
    ''' <summary>
    ''' Each item's click handler sets sModReportViewFontSize; the captions are rewritten with an
    ''' indent or a marker by psubModColorSetMenuSizeItems.
    ''' </summary>
    Friend msize6 As New MenuItem("Smallest", New EventHandler(AddressOf ModColorFontSize6_Click))
    Friend msize7 As New MenuItem("Smaller", New EventHandler(AddressOf ModColorFontSize7_Click))
    Friend msize8 As New MenuItem("Medium", New EventHandler(AddressOf ModColorFontSize8_Click))
    Friend msize9 As New MenuItem("Larger", New EventHandler(AddressOf ModColorFontSize9_Click))
    Friend msize10 As New MenuItem("Largest", New EventHandler(AddressOf ModColorFontSize10_Click))

    Friend bUseFontDialog As Boolean = True

    ' only a saved font (and its style and unit) may be read back from a font file
    Private Class FontFileBinder
        Inherits SerializationBinder

        ''' <summary>
        ''' Builds an assembly-qualified name from the names in the stream, resolves it, and returns
        ''' it only when it is Font, FontStyle or GraphicsUnit. An unresolved name gives Nothing,
        ''' which matches none of the three. Either way SerializationException is thrown, which the
        ''' reading routines catch and report as a file error.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            Dim tType As Type = Type.GetType(typeName & ", " & assemblyName)
            If tType Is GetType(System.Drawing.Font) OrElse tType Is GetType(System.Drawing.FontStyle) OrElse tType Is GetType(System.Drawing.GraphicsUnit) Then
                Return tType
            End If
            Throw New SerializationException("Unexpected type in font file: " & typeName)
        End Function
    End Class

    ''' <summary>
    ''' First undoes minimizing: a minimized form other than FORMSYSTEM is maximized with an
    ''' explanation. Then it returns the pixels by which the form exceeds the standard width.
    ''' Example with imExtraPixalWidth = 1: a width of 1000 returns 180, and a width of 800 returns
    ''' 0.
    ''' </summary>
    Friend Function modColorfunHowWideAmI(ff As Form) As Integer

        If ff.WindowState = FormWindowState.Minimized Then
            If UCase(ff.Name) <> "FORMSYSTEM" Then ' FORMSYSTEM starts as a minimized form
                ff.WindowState = FormWindowState.Maximized
                MsgBox("This screen can not be Minimized." & smFeed &
                   smFeed _
                       & "The software builds one screen atop another and, in some cases, a previous screen may not have been displayed.  Minimizing this screen would only revert to a previous screen." & smFeed, MsgBoxStyle.Information)
            End If
        End If

        Dim ExtraWidth As Integer = 0
        If imExtraPixalWidth > 0 Then
            If ff.Width > imStandardPixalWidth Then ExtraWidth = ff.Width - imStandardPixalWidth
        End If
        Return ExtraWidth

    End Function

    ''' <summary>
    ''' Covers cControl with a new PictureBox of the same bounds, added to ff and named
    ''' cControl.Name &amp; "PB", and moves cControl's child controls into it. If no direct child of
    ''' ff has cControl's name, nothing happens.
    ''' </summary>
    Friend Sub psubModColorBlueFade(ByVal ff As System.Windows.Forms.Control, ByVal cControl As System.Windows.Forms.Control)

        ' 2019 Office Style will not work un XP Themes

        Dim imIsInc As Boolean = False
        Dim i As Integer = 0
        ' Only the direct children of ff are checked, and only by name.
        For i = 0 To ff.Controls.Count - 1
            If ff.Controls.Item(i).Name = cControl.Name Then
                imIsInc = True
                Exit For
            End If
        Next

        If imIsInc = True Then
            Dim Pb1 As New PictureBox
            With Pb1
                ' There are three looks: themes with the 2019 scheme give a flat colour, themes
                ' without it give the PB1 image, and no themes give the PB2 image.
                If bModUseXPThemes Then
                    If bmUse2019ColorScheme Then
                        .BackColor = FColors.Label2019Color.BackColor
                    Else
                        .Image = FColors.PB1.Image
                        .SizeMode = FColors.PB1.SizeMode
                        .BorderStyle = BorderStyle.Fixed3D
                    End If
                Else
                    .Image = FColors.PB2.Image
                    .SizeMode = FColors.PB2.SizeMode
                    .BorderStyle = BorderStyle.Fixed3D
                End If
                .Left = cControl.Left
                .Top = cControl.Top
                .Height = cControl.Height
                .Width = cControl.Width
                ' Widens wide bars to the form. Example: a width of 800 on a 1000-wide form
                ' becomes 1000. A width of 750 or less, or one already at least the form's width,
                ' is kept.
                If .Width > 750 And .Width < ff.Width Then .Width = ff.Width
            End With

            ' we moved the controls from an obsolete panel to a blue bar to form a border 
            Pb1.Name = cControl.Name & "PB"

            ' After adding, BringToFront puts the picture box over cControl, which stays in ff
            ' underneath it.
            ff.Controls.Add(Pb1)
            Pb1.BringToFront()

            If cControl.Controls.Count > 0 Then
                ' the controls in the old panel (e.g., group box]
                Pb1.Controls.Clear()
                ' Counts down because adding a control to Pb1 removes it from cControl.Controls,
                ' since a control has one parent. Counting up would shift the indexes and skip
                ' children.
                For i = cControl.Controls.Count - 1 To 0 Step -1
                    If bmUse2019ColorScheme Then
                        cControl.Controls.Item(i).ForeColor = FColors.Label2019Color.ForeColor
                    End If
                    Pb1.Controls.Add(cControl.Controls(i))
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' True takes the palette samples; False takes the control and caption samples, with a white
    ''' list view and black text. ST4 and ST5 come from the same samples in both branches.
    ''' </summary>
    Friend Sub psubModColorSetColors(ByVal bOnorOff As Boolean)

        ModColorST9 = FColors.LabelSubtotal9.BackColor
        ModColorST9Font = FColors.LabelSubtotal9.ForeColor

        If bOnorOff Then ' TRUE IS ON
            ' yellow title bar
            ModColorLV = FColors.ListViewNorm.BackColor
            ModColorLVFont = FColors.ListViewNorm.ForeColor
            ModColorST1 = FColors.LabelST12019Sep1.BackColor ''yellow label back of form that clears date for a selected record
            ModColorSt1Font = FColors.LblPaleYellow.ForeColor '' text on yellow label back of form that clears date for a selected record

            ''grayish blue
            ModColorST2 = FColors.LabelST22019Sep1.BackColor ''grayish blue label background Date selected record form
            ModColorST2Font = FColors.LabelSubtotalTwoNew.ForeColor '' text grayish blue label background Date selected record form

            ''Blue
            ModColorST3 = FColors.LabelSubtotalThreeNew.BackColor '' tax, total, booking, company selected record forms -- form selected bkg
            ModColorST3Font = FColors.LabelSubtotalThreeNew.ForeColor '' taxtext, total, booking, company selected record
            ModColorST4 = FColors.LabelSubtotalFour.BackColor
            ModColorSt4Font = FColors.LabelSubtotalFour.ForeColor
            ModColorST5 = FColors.LabelSubtotalFive.BackColor
            ModColorST5Font = FColors.LabelSubtotalFive.ForeColor
            ModColorST6 = FColors.lblYellow.BackColor
            ModColorST6Font = FColors.lblYellow.ForeColor
        Else
            ' ON X PRESS
            ' yellow title bar
            ModColorLV = Color.White
            ModColorLVFont = Color.Black
            ModColorST1 = FColors.LblControl.BackColor
            ModColorSt1Font = FColors.LblControl.ForeColor

            ''diabled colors (no data) for a row
            ModColorST2 = FColors.LblInactiveCaption.BackColor
            ModColorST2Font = FColors.LblInactiveCaption.ForeColor

            ''selected row
            ModColorST3 = FColors.LblActiveCaption.BackColor
            ModColorST3Font = FColors.LblActiveCaption.ForeColor
            ModColorST4 = FColors.LabelSubtotalFour.BackColor
            ModColorSt4Font = FColors.LabelSubtotalFour.ForeColor
            ModColorST5 = FColors.LabelSubtotalFive.BackColor
            ModColorST5Font = FColors.LabelSubtotalFive.ForeColor
            ModColorST6 = FColors.LabelSubtotalSix.BackColor
            ModColorST6Font = FColors.LabelSubtotalSix.ForeColor
        End If

    End Sub


    ''' <summary>
    ''' Sets the flag, writes it into item 6 with the current size, for example "T/8", and reapplies
    ''' the colours. A record with fewer than 7 items is not written, but the flag and the colours
    ''' still change.
    ''' </summary>
    Friend Sub psubModColorSaveModUseColors(ByVal bWhich As Boolean)

        ' record on print preferences 
        bModUseColors = bWhich

        ' Item 6 holds both the colour flag and the font size, which is why the font-size handlers
        ' also save through this routine.
        Dim sx As ArrayList = modDataFunReadAnyFileNew(smPrintPrefFile, "Print Preferences")

        If sx.Count >= 7 Then
            If bWhich Then
                sx.Item(6) = "T" & "/" & sModReportViewFontSize
            Else
                sx.Item(6) = "F" & "/" & sModReportViewFontSize
            End If
            Call modDatasubSaveAnyFileNew(smPrintPrefFile, "Print Preferences", sx, True)
        End If

        Call psubModColorSetColors(bModUseColors)
    End Sub

    ''' <summary>
    ''' Uses the same file under the "Font Preferences" name and needs at least 8 items, or nothing
    ''' is written.
    ''' </summary>
    Friend Sub psubModColorSaveXPTheme()

        ' record on print preferences 

        Dim sx As ArrayList = modDataFunReadAnyFileNew(smPrintPrefFile, "Font Preferences")

        If sx.Count >= 8 Then
            If bModUseXPThemes Then
                sx.Item(7) = "T"
            Else
                sx.Item(7) = "F"
            End If
            Call modDatasubSaveAnyFileNew(smPrintPrefFile, "Font Preferences", sx, True)
        End If

    End Sub


    ''' <summary>
    ''' Meant for a form. It sets the click wording for the mouse, colours the form unless its tag
    ''' is SKIP, logs it as the current form, then colours its descendants.
    ''' </summary>
    Friend Sub psubModColorSetControlColors(ByVal CControl As System.Windows.Forms.Control)

        Dim myForm As Form

        Try
            ' If CControl is not a Form, this conversion throws. The Catch then skips the wording,
            ' colouring and logging, but the child loop below still runs.
            myForm = CControl
            ' With swapped mouse buttons the wording is reversed, so on-screen instructions name
            ' the physical button the user presses.
            If Not SystemInformation.MouseButtonsSwapped Then
                smMouseLeftClick = "Left click"
                smMouseRightClick = "Right click"
            Else
                smMouseLeftClick = "Right click"
                smMouseRightClick = "Left click"
            End If

            ' An untagged control does not equal SKIP, so it is coloured.
            If UCase(CStr(CControl.Tag)) <> "SKIP" Then
                If bModUseXPThemes Then
                    CControl.BackColor = FColors.BackColor
                    CControl.ForeColor = FColors.ForeColor
                Else
                    CControl.BackColor = FColors.lblClassicGray.BackColor
                    CControl.ForeColor = FColors.lblClassicGray.ForeColor
                End If
            End If
            ModForm.qsubLogCurrentForm(myForm)
        Catch ex As Exception

        End Try

        ' Reaches three levels below CControl; psubModColorSetAControlColor does not recurse, so
        ' deeper controls keep their colours.
        If CControl.Controls.Count > 0 Then
            ' if the control contains other controls (radion buttons, picture boxes)
            For Each FormControl As Control In CControl.Controls
                ' for labels, pictureboxes, commandbutton, colorcombos, ect setup the color
                Call psubModColorSetAControlColor(FormControl, "")
                If FormControl.Controls.Count > 0 Then
                    For Each FormControlC As Control In FormControl.Controls
                        Call psubModColorSetAControlColor(FormControlC, "")
                        If FormControlC.Controls.Count > 0 Then
                            For Each FormControlD As Control In FormControlC.Controls
                                Call psubModColorSetAControlColor(FormControlD, "")
                            Next
                        End If
                    Next
                End If

            Next
        End If

    End Sub

    ''' <summary>
    ''' Chooses a sample control from FColors and a classic mode isub, then applies colours
    ''' according to the 2019 scheme and the themes flag. A non-blank sOverRideType forces the type
    ''' and ignores a SKIP tag.
    ''' </summary>
    Friend Sub psubModColorSetAControlColor(ByVal CC As System.Windows.Forms.Control, ByVal sOverRideType As String)

        Dim stag As String = UCase(CStr(CC.Tag))
        ' Only the first four letters count, so a tag such as "CONTAINER" becomes "CONT" and is
        ' coloured as a panel.
        If Len(stag) > 4 Then stag = stag.Substring(0, 4)

        Dim isub As Integer = 1
        If stag <> "SKIP" Or Trim(sOverRideType) <> "" Then

            Dim sControlName As String = UCase(CC.GetType.Name.ToString)

            ' The override replaces both the tag and the type name, so it can select a tag alias
            ' such as "HOT" or a type case such as "BUTTON".
            If Trim(sOverRideType) <> "" Then '
                sControlName = UCase(sOverRideType)
                stag = sControlName
            End If

            ' setup the color of the control based on the effective date passed

            Dim cControlChoice As Control = Nothing

            Dim SStag = UCase(stag)
            ' A tag renames the control's type for the choice below; for example, a Label tagged
            ' "TBOX" is coloured like a text box.
            Select Case SStag
                Case "CONT" ' found in modcolor and coded for xp themes
                    sControlName = "PANEL"
                Case "DARK"
                    sControlName = "DARK"
                Case "TBOX"
                    sControlName = "TEXTBOX"
                Case "INFO"
                    sControlName = "INFO"
                Case "HOT"
                    sControlName = "HOT"
                Case "BLUE"
                    sControlName = "BLUE"
            End Select

            ' isub applies only without themes: 1 gives classic gray, 2 black on white for lists
            ' and text entry, 3 the sample's fore colour on gray, and 99 the sample's own colours.
            Select Case sControlName

                ' most of these are not used any more because the form uses the backcolor of the surounding control
                Case "BUTTON"
                    cControlChoice = FColors.ButtonNorm
                    CType(CC, System.Windows.Forms.Button).FlatStyle = FColors.ButtonNorm.FlatStyle

                Case "CHECKBOX"
                    cControlChoice = FColors.CheckBoxNorm

                Case "COMBOBOX"

                    isub = 2
                    cControlChoice = FColors.ComboBoxNorm

                Case "DARK"

                    cControlChoice = FColors.LblDarkLight
                    isub = 99

                Case "DATAGRID"
                    cControlChoice = FColors.DataGridNorm

                    ' Grid-specific colours are copied here straight away, whichever theme or
                    ' scheme is active.
                    Dim xDg As System.Windows.Forms.DataGrid = CC
                    xDg.BackgroundColor = FColors.DataGridNorm.BackgroundColor
                    xDg.GridLineColor = FColors.DataGridNorm.GridLineColor
                    xDg.HeaderBackColor = FColors.DataGridNorm.HeaderBackColor
                    xDg.HeaderForeColor = FColors.DataGridNorm.HeaderForeColor
                    xDg.SelectionBackColor = FColors.DataGridNorm.SelectionBackColor
                    xDg.SelectionForeColor = FColors.DataGridNorm.SelectionForeColor

                Case "GROUPBOX"
                    cControlChoice = FColors.GroupBoxNorm
                Case "INFO"
                    cControlChoice = FColors.LblINFO
                    isub = 99

                Case "BLUE" ' put a white background & black type
                    cControlChoice = FColors.LabelBlue
                    CC.Font = FColors.LabelBlue.Font

                Case "HOT"
                    cControlChoice = FColors.LblTagHOT
                    isub = 3
                ' Labels get transparent and black with no sample chosen, so the sample block
                ' below leaves them alone; only the 2019 branch can change them afterwards.
                Case "LABEL", "LINKLABEL"
                    ' changing the color of labels causes all sorts of problems with password protect
                    CC.BackColor = Color.Transparent
                    CC.ForeColor = Color.Black


                Case "LISTBOX"
                    isub = 2
                    cControlChoice = FColors.ListBoxNorm
                Case "LISTVIEW"
                    isub = 2
                    cControlChoice = FColors.ListViewNorm
                Case "NOTIFY"
                    cControlChoice = FColors.LblNotify
                    isub = 99
                Case "NUMERICUPDOWN"
                    cControlChoice = FColors.NumericUpDownNorm
                    isub = 99

                Case "PANEL"

                    cControlChoice = FColors.PanelNorm

                Case "RADIOBUTTON"
                    cControlChoice = FColors.RadioButtonNorm
                Case "RICHTEXTBOX"
                    isub = 2
                    cControlChoice = FColors.RichTextBoxNorm
                Case "TEXTBOX"
                    isub = 2
                    cControlChoice = FColors.TextBoxNorm

            End Select

            ' A False value means the 2019 colours are already set and the theme sample must not
            ' overwrite them. Without themes, the isub block below still applies over them.
            Dim bDoAnyWay As Boolean = True
            If bmUse2019ColorScheme Then

                Select Case sControlName
                    Case "BUTTON"
                        CC.BackColor = FColors.Button2019.BackColor
                        CC.ForeColor = FColors.Button2019.ForeColor
                        bDoAnyWay = False
                    Case "CHECKBOX", "GROUPBOX", "PANEL", "LISTBOX"
                        CC.BackColor = FColors.Label2019Color.BackColor
                        CC.ForeColor = FColors.Label2019Color.ForeColor
                        bDoAnyWay = False
                    Case "LABEL", "LINKLABEL", "RADIOBUTTON"
                        CC.BackColor = FColors.Label2019Color.BackColor
                        CC.ForeColor = FColors.Label2019Color.ForeColor
                        bDoAnyWay = False
                    ' In the 2019 scheme a list view is set to owner draw, and bDoAnyWay stays
                    ' True, so the ListViewNorm colours still follow.
                    Case "LISTVIEW"

                        Try
                            Dim lv3 As ListView = CC
                            lv3 = ModForm.ListView1SetOwnerDraw(lv3)
                        Catch ex As Exception

                        End Try

                End Select
            End If

            If Not cControlChoice Is Nothing Then
                If bModUseXPThemes Then
                    If bDoAnyWay Then
                        CC.BackColor = cControlChoice.BackColor
                        CC.ForeColor = cControlChoice.ForeColor
                    End If
                Else
                    Select Case isub
                        Case 1
                            CC.BackColor = FColors.lblClassicGray.BackColor
                            CC.ForeColor = FColors.lblClassicGray.ForeColor
                        Case 2
                            CC.BackColor = FColors.LblClassicBlackOnWhite.BackColor
                            CC.ForeColor = FColors.LblClassicBlackOnWhite.ForeColor
                        Case 3
                            CC.ForeColor = cControlChoice.ForeColor
                            CC.BackColor = FColors.lblClassicGray.BackColor
                        Case Else
                            CC.BackColor = cControlChoice.BackColor
                            CC.ForeColor = cControlChoice.ForeColor
                    End Select
                End If
            End If

        End If

    End Sub


    ''' <summary>
    ''' GetType Is compares exact types, so only plain Label and Button controls are highlighted,
    ''' not derived controls.
    ''' </summary>
    Friend Sub psubModColorMouseEnter(ByVal cControl As System.Windows.Forms.Control)

        If cControl.GetType Is GetType(System.Windows.Forms.Label) Then
            If bmUse2019ColorScheme Then
                cControl.BackColor = FColors.LabelST22019Sep1.BackColor
                cControl.ForeColor = FColors.LabelST22019Sep1.ForeColor
            Else
                cControl.BackColor = FColors.LblHotTrack.BackColor
                cControl.ForeColor = FColors.LblHotTrack.ForeColor
            End If

        End If
        If cControl.GetType Is GetType(System.Windows.Forms.Button) Then
            cControl.BackColor = Color.White
        End If

    End Sub

    ''' <summary>
    ''' Only the blue channel changes; alpha, red and green are copied, so ChangeCC stays close to
    ''' FromCC's colour.
    ''' </summary>
    Friend Sub psubModColorContrast(ByVal FromCC As System.Windows.Forms.Control, ByVal ChangeCC As System.Windows.Forms.Control)

        Dim fcolor As System.Drawing.Color = FromCC.BackColor
        ' Adding 5 raises the blue byte, e.g. blue 200 becomes 205; it stops at 255.
        Dim iColor As Integer = fcolor.B

        If bModUseXPThemes Then
            iColor = iColor + 5
        Else
            iColor = iColor + 5
        End If

        Dim htmlcolor As System.Drawing.Color = Color.FromArgb(fcolor.A, fcolor.R, fcolor.G, Min(iColor, 255))
        ChangeCC.BackColor = htmlcolor

    End Sub


    ''' <summary>
    ''' Fills FontPrinterFont and modFontSize. In web mode no file is used. Otherwise the saved font
    ''' is read, or a default is built and saved when the file is missing.
    ''' </summary>
    Friend Sub modColorSubGetPrinterFont()


        If bmWeb Then
            ' modFontSize runs 3 above the sample number, so 9 to 13 select the samples 6 to 10;
            ' any other value resets to 11, the size-8 sample.
            If modFontSize < 9 Or modFontSize > 13 Then modFontSize = 11
            FontPrinterFont = modColorFunSetPrinterFont(FColors.LblFont6.Font.FontFamily.Name, 1)
            Return
        End If

        Dim sFileName As String = smPrinterFontFileName

        If File.Exists(sFileName) Then

            Dim bFormatter As New BinaryFormatter
            ' The binder is attached before Deserialize, so only font-related types are accepted
            ' from the file.
            bFormatter.Binder = New FontFileBinder
            Dim fFile As New FileStream(sFileName, FileMode.Open, FileAccess.Read, FileShare.Read)

            Try
                ' Deserialize returns Object, which is converted implicitly to Font.
                FontPrinterFont = bFormatter.Deserialize(fFile)
                fFile.Close()

                ' Example: a 12-point font gives 10 and then modFontSize 13, which
                ' modColorFunSetPrinterFont turns back into the size-10 sample.
                If FontPrinterFont.SizeInPoints > 9.5 Then
                    modFontSize = 10
                Else
                    modFontSize = modfunIntegerFromString(CStr(FontPrinterFont.SizeInPoints))
                End If
                modFontSize = modFontSize + 3

            Catch ex As Exception
                Try
                    fFile.Close()
                Catch
                End Try

                Dim sMsg As String = Err.Description & smFeed & ex.ToString & smFeed
                Dim sTitle As String = "Problem reading Printer Font file." & smFeed & smFeed
                sTitle = sTitle & sFileName & smFeed & smFeed & sMsg & smFeed
                ' On failure FontPrinterFont keeps its earlier value and modFontSize is unchanged.
                ModForm.qsubFileError(sTitle)
            End Try
        Else

            ' With no file, a default is built and written, so the next start reads the file.
            If modFontSize < 9 Or modFontSize > 13 Then modFontSize = 11
            FontPrinterFont = modColorFunSetPrinterFont(FColors.LblFont8.Font.FontFamily.Name, 1)
            modColorSubSavePrinterFont(FontPrinterFont)
        End If
    End Sub

    ''' <summary>
    ''' Subtracts 3 from modFontSize to pick a sample label's size; for example, 11 gives 8 and
    ''' LblFont8's size. iStyle 2 gives underline and any other value regular. Sizes outside 6 to 10
    ''' fall back to the size-8 sample.
    ''' </summary>
    Friend Function modColorFunSetPrinterFont(ByVal sFamilyName As String, ByVal iStyle As Integer) As System.Drawing.Font

        Dim FontStyleChoice As FontStyle = System.Drawing.FontStyle.Regular
        If iStyle = 2 Then FontStyleChoice = System.Drawing.FontStyle.Underline

        Dim ifont As Single = modFontSize - 3

        If ifont = 6 Then ' number 6 uses the new Fonts in FormTestColors.vb

            modColorFunSetPrinterFont = New Font(sFamilyName, FColors.LblFont6.Font.Size, FontStyleChoice)
        ElseIf ifont = 7 Then

            modColorFunSetPrinterFont = New Font(sFamilyName, FColors.LblFont7.Font.Size, FontStyleChoice)
        ElseIf ifont = 8 Then

            modColorFunSetPrinterFont = New Font(sFamilyName, FColors.LblFont8.Font.Size, FontStyleChoice)
        ElseIf ifont = 9 Then

            modColorFunSetPrinterFont = New Font(sFamilyName, FColors.LblFont9.Font.Size, FontStyleChoice)
        ElseIf ifont = 10 Then

            modColorFunSetPrinterFont = New Font(sFamilyName, FColors.LblFont10.Font.Size, FontStyleChoice)
        Else
            modColorFunSetPrinterFont = New Font(sFamilyName, FColors.LblFont8.Font.Size, FontStyleChoice)
        End If

    End Function

    ''' <summary>
    ''' Keeps fFont's family but takes the size from the sample named by snewsize, and the style
    ''' only from iStyle. A bold or italic input therefore comes back regular or underlined.
    ''' </summary>
    Friend Function modColorFunResizePrinterFont(ByVal fFont As System.Drawing.Font, ByVal snewsize As String, ByVal iStyle As Integer) As System.Drawing.Font

        Dim smToday As String = fFont.FontFamily.Name
        Dim FontStyleChoice As FontStyle = System.Drawing.FontStyle.Regular
        If iStyle = 2 Then FontStyleChoice = System.Drawing.FontStyle.Underline

        Select Case snewsize

            Case "6"
                fFont = New Font(smToday, FColors.LblFont6.Font.Size, FontStyleChoice)
            Case "7"
                fFont = New Font(smToday, FColors.LblFont7.Font.Size, FontStyleChoice)
            Case "8"
                fFont = New Font(smToday, FColors.LblFont8.Font.Size, FontStyleChoice)
            Case "9"
                fFont = New Font(smToday, FColors.LblFont9.Font.Size, FontStyleChoice)
            Case "10"
                fFont = New Font(smToday, FColors.LblFont10.Font.Size, FontStyleChoice)
            Case Else
                fFont = New Font(smToday, FColors.LblFont8.Font.Size, FontStyleChoice)
        End Select

        Return fFont

    End Function

    ''' <summary>
    ''' FileMode.Create replaces any existing file; the whole Font object is serialized, matching
    ''' what the binder accepts when it is read back.
    ''' </summary>
    Friend Sub modColorSubSavePrinterFont(ByVal fFont As System.Drawing.Font)

        If bmWeb Then Return
        Dim FontSerial As Object = fFont '  object type to save the font
        Dim isub As Single = fFont.SizeInPoints
        Dim sFileName As String = smPrinterFontFileName
        Dim fFormatter As New BinaryFormatter
        Dim fFile As New FileStream(sFileName, FileMode.Create, FileAccess.Write, FileShare.None)

        Try
            fFormatter.Serialize(fFile, FontSerial)
            fFile.Close()
        Catch ex As Exception

            Try
                fFile.Close()
            Catch
            End Try

            Dim sMsg As String = Err.Description & smFeed & ex.ToString & smFeed
            Dim sTitle As String = "Problem saving Printer Font selection." & smFeed & smFeed
            sTitle = sTitle & sFileName & smFeed & smFeed & sMsg & smFeed
            ModForm.qsubFileError(sTitle)
        End Try

    End Sub

    ''' <summary>
    ''' Follows the same pattern as modColorSubGetPrinterFont with its own file, but modFontSize is
    ''' not derived from the loaded font. The default uses LabelLVFont8's family.
    ''' </summary>
    Friend Sub modColorSubGetLVFont()


        If bmWeb Then
            If modFontSize < 9 Or modFontSize > 13 Then modFontSize = 11
            FontLVFont = modColorFunSetPrinterFont(FColors.LabelLVFont8.Font.FontFamily.Name, 1)
            Return
        End If
        Dim sFileName As String = smPrinterFontFileLV

        If File.Exists(sFileName) Then

            Dim bFormatter As New BinaryFormatter
            bFormatter.Binder = New FontFileBinder
            Dim fFile As New FileStream(sFileName, FileMode.Open, FileAccess.Read, FileShare.Read)

            Try
                FontLVFont = bFormatter.Deserialize(fFile)
                fFile.Close()
            Catch ex As Exception

                Try
                    fFile.Close()
                Catch
                End Try

                Dim sMsg As String = Err.Description & smFeed & ex.ToString & smFeed
                Dim sTitle As String = "Problem reading LV Font file." & smFeed & smFeed
                sTitle = sTitle & sFileName & smFeed & smFeed & sMsg & smFeed
                ModForm.qsubFileError(sTitle)
            End Try
        Else

            If modFontSize < 9 Or modFontSize > 13 Then modFontSize = 11
            FontLVFont = modColorFunSetPrinterFont(FColors.LabelLVFont8.Font.FontFamily.Name, 1)
            modColorSubSaveLVFont(FontLVFont)
        End If

    End Sub

    ''' <summary>
    ''' Saves the list-view font to its own file in the same way as modColorSubSavePrinterFont; web
    ''' mode writes nothing.
    ''' </summary>
    Friend Sub modColorSubSaveLVFont(ByVal fFont As System.Drawing.Font)

        If bmWeb Then Return

        Dim FontSerial As Object = fFont '  object type to save the font
        Dim isub As Single = fFont.SizeInPoints
        Dim sFileName As String = smPrinterFontFileLV
        Dim fFormatter As New BinaryFormatter
        Dim fFile As New FileStream(sFileName, FileMode.Create, FileAccess.Write, FileShare.None)

        Try
            fFormatter.Serialize(fFile, FontSerial)
            fFile.Close()
        Catch ex As Exception

            Try
                fFile.Close()
            Catch
            End Try

            Dim sMsg As String = Err.Description & smFeed & ex.ToString & smFeed
            Dim sTitle As String = "Problem saving LV Font selection." & smFeed & smFeed
            sTitle = sTitle & sFileName & smFeed & smFeed & sMsg & smFeed
            ModForm.qsubFileError(sTitle)
        End Try

    End Sub

    ''' <summary>
    ''' Appends a "Font size" heading and the five size items, largest first, after refreshing their
    ''' captions so the current size is marked.
    ''' </summary>
    Friend Function pfunModColorGetViewMenuFonts(ByVal AddtoMenu As MenuItem) As MenuItem

        Dim newItems As Menu.MenuItemCollection = AddtoMenu.MenuItems
        newItems.Add("Font size")

        Call psubModColorSetMenuSizeItems()

        newItems.Add(msize10)
        newItems.Add(msize9)
        newItems.Add(msize8)
        newItems.Add(msize7)
        newItems.Add(msize6)

        pfunModColorGetViewMenuFonts = AddtoMenu

    End Function

    ''' <summary>
    ''' Resets all ten captions with a three-space indent, then marks the current size. Example: "9"
    ''' turns msize9 and menuViewlistview9 into smdot, a space and "Larger"; any unlisted value
    ''' marks Medium.
    ''' </summary>
    Friend Sub psubModColorSetMenuSizeItems()

        msize6.Text = "   Smallest"
        msize7.Text = "   Smaller"
        msize8.Text = "   Medium"
        msize9.Text = "   Larger"
        msize10.Text = "   Largest"

        menuViewlistview6.Text = "   Smallest"
        menuViewlistview7.Text = "   Smaller"
        menuViewlistview8.Text = "   Medium"
        menuViewlistview9.Text = "   Larger"
        menuViewlistview10.Text = "   Largest"

        Dim mOneChoice As MenuItem

        ' The new item is replaced in every branch of the Select below.
        Dim menuOneChoice As New ToolStripMenuItem

        Dim sText As String

        Select Case sModReportViewFontSize

            Case "6"
                mOneChoice = msize6
                menuOneChoice = menuViewlistview6
            Case "7"
                mOneChoice = msize7
                menuOneChoice = menuViewlistview7
            Case "9"
                mOneChoice = msize9
                menuOneChoice = menuViewlistview9
            Case "10"
                mOneChoice = msize10
                menuOneChoice = menuViewlistview10

            Case Else
                mOneChoice = msize8
                menuOneChoice = menuViewlistview8

        End Select

        ' Trim removes the indent, so the marked caption carries only the marker and a single
        ' space.
        sText = Trim(mOneChoice.Text)

        mOneChoice.Text = smdot & " " & sText
        menuOneChoice.Text = smdot & " " & sText

    End Sub

    ''' <summary>
    ''' Does nothing when no controls are registered. It checks whether item 0's size differs from
    ''' the target, then gives each control a font of the target size, and finally refreshes the
    ''' menu marks. Errors are caught per control, so one bad entry does not stop the loop.
    ''' </summary>
    Friend Sub psubModColorSetFontSizes()

        If alModColorChangeFontsForTheseForms.Count > 0 Then

            Dim cControl As New Control
            Dim i As Integer
            Dim bPrecalc As Boolean = False

            Dim FontLV8 As Font
            Try ' if error here then assume not the same

                cControl = alModColorChangeFontsForTheseForms.Item(0)

                ' Only the resulting SizeInPoints is used, as the target to compare against.
                FontLV8 = FColors.lblBlue.Font
                FontLV8 = modColorFunResizePrinterFont(FontLV8, sModReportViewFontSize, 1)

                If cControl.Font.SizeInPoints <> FontLV8.SizeInPoints Then bPrecalc = True
            Catch
            End Try

            For i = 0 To alModColorChangeFontsForTheseForms.Count - 1

                cControl = alModColorChangeFontsForTheseForms.Item(i)

                Dim litem As Integer = -1
                Dim objListView As New ListView

                ' For a visible control, when the sizes differ, the entry is treated as a
                ' ListView. An entry of another type throws here and is caught, leaving litem at
                ' -1.
                Try

                    If bPrecalc = True Then ' careful that the font size nedds to be resized
                        If cControl.Visible Then ' Only do if Visible
                            objListView = cControl
                            If objListView.Items.Count > 0 Then
                                Dim iCurrentIndex As Integer = ModForm.qIndex
                            End If
                        End If
                    End If
                Catch
                    litem = -1
                End Try


                Try
                    ' FontLVFont is Nothing before modColorSubGetLVFont has loaded it; the
                    ' control's own family is kept then.
                    If FontLVFont Is Nothing Then
                        cControl.Font = modColorFunResizePrinterFont(cControl.Font, sModReportViewFontSize, 1)
                    Else
                        cControl.Font = modColorFunResizePrinterFont(FontLVFont, sModReportViewFontSize, 1)
                    End If


                    If litem > 0 Then
                        Try
                            objListView.Items.Item(litem).EnsureVisible()
                        Catch

                        End Try
                    End If
                Catch
                End Try
            Next

            Call psubModColorSetMenuSizeItems()
        End If
    End Sub

    ''' <summary>
    ''' The size must be set first, because both the save and the resize read
    ''' sModReportViewFontSize. The other four handlers follow the same order.
    ''' </summary>
    Friend Sub ModColorFontSize6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        sModReportViewFontSize = "6"
        Call psubModColorSaveModUseColors(bModUseColors)
        Call psubModColorSetFontSizes()
    End Sub

    Friend Sub ModColorFontSize7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        sModReportViewFontSize = "7"
        Call psubModColorSaveModUseColors(bModUseColors)
        Call psubModColorSetFontSizes()
    End Sub

    Friend Sub ModColorFontSize8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        sModReportViewFontSize = "8"
        Call psubModColorSaveModUseColors(bModUseColors)
        Call psubModColorSetFontSizes()
    End Sub

    Friend Sub ModColorFontSize9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        sModReportViewFontSize = "9"
        Call psubModColorSaveModUseColors(bModUseColors)
        Call psubModColorSetFontSizes()
    End Sub

    Friend Sub ModColorFontSize10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        sModReportViewFontSize = "10"
        Call psubModColorSaveModUseColors(bModUseColors)
        Call psubModColorSetFontSizes()
    End Sub

    ''' <summary>
    ''' The two bond settings of Print Preferences (lines 9 and 10 of the file) as they stand, for the
    ''' opening text of the bond screens.
    ''' </summary>
    Friend Function modfunPrintPrefsBondSettings() As String
        ' Each line carries the cmItalic and cmFont08 prefixes, and each flag chooses one of two
        ' sentences. For example, both flags False give "takes its deferral balance in the month
        ' sold" and "ends when called".
        Dim s As String = cmItalic & cmFont08 & "Print Preferences settings for bonds:" & smFeed
        If bmBondTakeFinalBalanceIfSold Then
            s &= cmItalic & cmFont08 & "     A sold bond does not take its deferral balance." & smFeed
        Else
            s &= cmItalic & cmFont08 & "     A sold bond takes its deferral balance in the month sold." & smFeed
        End If
        If bmACalledCallableBondRequiresASaleDate Then
            s &= cmItalic & cmFont08 & "     A called bond without a Redeemed Date keeps going." & smFeed
        Else
            s &= cmItalic & cmFont08 & "     A called bond ends when called." & smFeed
        End If
        ' The extra smFeed ends the block with a blank line.
        Return s & smFeed
    End Function

End Module
