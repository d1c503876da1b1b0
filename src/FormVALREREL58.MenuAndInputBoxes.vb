' Builds this form's main menu, hooks the loan input text boxes for keyboard navigation, and moves
' loan inputs between those boxes and the shared ModData.samRecord array. psubInitialize attaches
' handlers and fills the alBoxes navigation list, then calls psubRefreshInput, which loads presets
' from a file or resets them before psubSetBoxes copies samRecord into the boxes. psubSetSamRecord
' copies the boxes back into samRecord, and psubSetVariables parses samRecord into the form's
' numeric fields, returning a list of validation messages that is empty when the input is valid.
' psubF8 either opens a chosen file through qsubShell or imports it and hands the rows to psubF9,
' and psubSetLabelTerm relabels the term inputs according to which radio button is checked.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf
Imports System.Runtime.InteropServices.Marshal
Imports System.ComponentModel
Partial Public Class FormVALREREL58
    Inherits MasterForm

    ''' <summary>
    ''' Builds a complete replacement menu in a local MainMenu, then clears MainMenu1 and merges the
    ''' new one in, so each call rebuilds the whole menu rather than adding to it; the first
    ''' top-level caption is copied from item 0 of ModForm.MainMenu1.
    ''' </summary>
    Private Sub psubMyMainMenu()

        Dim menuRENLAVO As New MainMenu
        Dim iFileOption As Menu.MenuItemCollection

        ' Copy top level menu from ModFormAll
        menuRENLAVO.MenuItems.Add(ModForm.MainMenu1.MenuItems.Item(0).Text())

        ' File

        With menuRENLAVO.MenuItems.Item(menuRENLAVO.MenuItems.Count - 1)
            ' iFileOption refers to the submenu collection of the item just appended, so every Add
            ' below lands under that first top-level entry.
            iFileOption = .MenuItems


            iFileOption.Add("Open &Excel", New System.EventHandler(AddressOf btnf8_Click))
            iFileOption.Add("-")
            iFileOption.Add("P&rint Preferences", New System.EventHandler(AddressOf btnPrintPrefs_Click))
            iFileOption.Add("-")
            ' The print, copy and save entries are kept in form fields so they can be toggled
            ' later, and all three start disabled; psubRefreshInput disables mMenuF5 again after
            ' each load.
            mMenuF2 = New MenuItem("&Print schedule", New System.EventHandler(AddressOf btnf2_Click))
            mMenuF2.Enabled = False
            iFileOption.Add(mMenuF2)
            mMenuF3 = New MenuItem("&Copy schedule", New System.EventHandler(AddressOf btnf3_Click))
            mMenuF3.Enabled = False
            iFileOption.Add(mMenuF3)
            mMenuF5 = New MenuItem("&Save Input data", New System.EventHandler(AddressOf btnf5_Click))
            mMenuF5.Enabled = False
            iFileOption.Add(mMenuF5)
            iFileOption.Add("-")
            ' psubRefreshInput enables this entry only after a presets file has been read and
            ' unpacked without an exception.
            mMenuRefresh = New MenuItem("Refresh &Input data", New System.EventHandler(AddressOf InputRefresh_Click))
            mMenuRefresh.Enabled = False
            iFileOption.Add(mMenuRefresh)
            iFileOption.Add("-")
            iFileOption.Add("E&xit", New System.EventHandler(AddressOf btnEscape_Click))
            ' The marketing entries exist only if bmMarketing is set when the menu is built; the
            ' "Marketing ...." entry has no handler, so it works only as a caption.
            If bmMarketing Then
                iFileOption.Add("-")
                iFileOption.Add("Marketing ....")
                iFileOption.Add("&Marketing Screen", New System.EventHandler(AddressOf psubShowMarketing_click))
            End If
        End With

        With menuRENLAVO
            .MenuItems.Add(WBarEdit)
            ' Each top-level Add is followed by Item(Count - 1) to reach the entry just appended,
            ' so changing the order of these Adds would attach child items to the wrong parent.
            .MenuItems.Add("&PasteExcel") 'Add a paste menu option inline for the COPY/PASTE
            With .MenuItems.Item(.MenuItems.Count - 1).MenuItems
                .Add("&Paste worksheet", New System.EventHandler(AddressOf btnf9_Click))
            End With


            .MenuItems.Add("&View")
            With .MenuItems.Item(.MenuItems.Count - 1).MenuItems
                .Add("&Font: Set display style and size", New EventHandler(AddressOf qsubmenuLVFontFamily_Click))

                ' The size submenu relies on pfunModColorGetViewMenuFonts having added at least
                ' one item, because RemoveAt(0) drops the first one unconditionally.
                Dim mLVSizeMenuItem As New MenuItem("Font: &Size only")
                pfunModColorGetViewMenuFonts(mLVSizeMenuItem)
                mLVSizeMenuItem.MenuItems.RemoveAt(0) ' remove the header value from the menuitem. (we already have one)
                .Add(mLVSizeMenuItem)

            End With

            ' Help
            .MenuItems.Add("&Help")
            With .MenuItems.Item(.MenuItems.Count - 1).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")
                .Add("&Enlarge Help display", New System.EventHandler(AddressOf btnf1_Click))
                .Add("-")
                .Add(WBarAbout)
            End With

        End With

        ' Finally, remove everything, and copy new stuff over
        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(menuRENLAVO)

    End Sub

    ''' <summary>
    ''' Switches the captions, button text and tool tips between two wordings. When RB1 is checked,
    ''' which psubSetSamRecord stores as "26" payments per year, the term box counts total payments
    ''' and repricing happens after a payment number. Otherwise the stored month-based captions and
    ''' tooltip text are restored. Either way RTB1 is then rebuilt from pfunRTB1Text, so its text
    ''' follows the current mode.
    ''' </summary>
    Private Sub psubSetLabelTerm()

        Dim st As String
        If RB1.Checked Then
            LabelTerm.Text = "Payments (ex: 480)"
            ' smFeed breaks the tooltip into separate lines.
            st = " The total number of payments to be made (not term in months). " & _
            smFeed & " Note: The system will also calculate, and use that result " & _
            smFeed & " when calculating an Effective Rate and schedule. "
            ToolTip1.SetToolTip(LabelTerm, st)
            ToolTip1.SetToolTip(TboxTerm, st)

            LabelTermBalloon.Text = "BalloonPay (ex: 121)"
            BtnTerm.Text = "Calculate total Payments"

            st = " The payment number AFTER which a rate change should occur. "
            ToolTip1.SetToolTip(LabelRepriceAt, st)
            ToolTip1.SetToolTip(TBoxRepriceAt, st)

        Else
            LabelTerm.Text = sLabelTermText

            ToolTip1.SetToolTip(LabelTerm, sLabelTermToolTipText)
            ToolTip1.SetToolTip(TboxTerm, sLabelTermToolTipText)

            LabelTermBalloon.Text = sBalloonLabelTermText
            BtnTerm.Text = "Calculate Term"

            st = " The month AFTER which a rate change should occur. "
            ToolTip1.SetToolTip(LabelRepriceAt, st)
            ToolTip1.SetToolTip(TBoxRepriceAt, st)

        End If
        psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text)

    End Sub

    ''' <summary>
    ''' Shows FormPrintPrefs modally while the form is locked with qsubLock("P"), but only when
    ''' ModData.imError is 0. The Finally block disposes the dialog and then refreshes and unlocks
    ''' inside its own Try, so a failure there cannot escape. The cursor is restored and
    ''' qsubMoveCursor runs whether or not the dialog was shown.
    ''' </summary>
    Private Sub psubPrintPrefs()

        Cursor = Cursors.WaitCursor
        qsubLock("P")

        If ModData.imError = 0 Then
            Dim iShowForm As Form = New FormPrintPrefs
            Try
                iShowForm.ShowDialog(Me)
            Catch ex As Exception
                ' The report combines Err.Description with the full exception text and names the
                ' dialog form that failed.
                Dim sErr As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                Dim sMsg As String = "An error occurred trying to open (or while operating within) module: " & iShowForm.Name & smFeed
                qsubInternalError(sMsg, sErr)
            Finally
                iShowForm.Dispose()
                Try
                    Me.Refresh()
                    qsubUnLock("P")
                Catch
                End Try
            End Try
        End If
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Only Me.Controls is walked, so only text boxes placed directly on the form get
    ''' qsubWin7TextBoxKeyPress; boxes inside containers are not visited. The navigation list is
    ''' then built and data is loaded.
    ''' </summary>
    Private Sub psubInitialize()


        psubSetLV1ColumnNames()
        Dim i As Integer
        For i = 0 To Me.Controls.Count - 1

            ' Type equality matches TextBox exactly, so controls derived from TextBox are not
            ' hooked.
            Select Case Controls(i).GetType

                Case GetType(TextBox)
                    Try
                        AddHandler CType(Me.Controls(i), TextBox).KeyPress, AddressOf qsubWin7TextBoxKeyPress
                    Catch
                    End Try

            End Select


        Next i

        ' Index 0 holds an unparented dummy TextBox so that the real boxes start at 1. The
        ' navigation methods treat 1 as the first box and never select 0, so imCurrent equals a
        ' box's position in alBoxes.
        alBoxes = New ArrayList
        Dim i_none As New TextBox
        With alBoxes
            .Add(i_none)
            .Add(TboxPrincipal)
            .Add(TboxRate)
            .Add(TboxPayment)
            .Add(TboxTerm)
            .Add(TboxIncome)
            .Add(TboxExpense)
            ' For choices "1" and "9" the balloon-term box is left out of the list, so Enter or
            ' Down on the expense box wraps straight back to principal.
            Select Case ModDocVALREREL.smUSCchoice
                Case "1", "9" ' Principal only
                Case Else
                    .Add(TBoxTermBalloon)
            End Select

        End With


        Dim i_cnt As Integer

        ' The loop starts at 1 so the dummy entry at index 0 never receives handlers.
        For i_cnt = 1 To alBoxes.Count - 1
            AddHandler CType(alBoxes(i_cnt), TextBox).Enter, AddressOf TB1_Enter
            AddHandler CType(alBoxes(i_cnt), TextBox).Enter, AddressOf TB1_Leave
            AddHandler CType(alBoxes(i_cnt), TextBox).KeyDown, AddressOf MyBoxes_KeyDown
        Next i_cnt

        psubRefreshInput() ' Get data, then complete Initialize

    End Sub

    ''' <summary>
    ''' Records the focused box in iCurrentBox and imCurrent, then selects all of its text so typing
    ''' replaces the old value. If the sender is not in alBoxes, IndexOf returns -1, indexing
    ''' throws, and focus moves to RTB1.
    ''' </summary>
    Private Sub TB1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
            Dim i As Integer = alBoxes.IndexOf(sender)
            iCurrentBox = alBoxes(i)
            imCurrent = i
            iCurrentBox.SelectionStart = 0
            iCurrentBox.SelectionLength = Len(iCurrentBox.Text)

        Catch
            RTB1.Focus()
        End Try

    End Sub

    Private Sub TB1_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' The key code is kept in smKeyDown; Return and Down move forward through alBoxes and Up moves
    ''' back.
    ''' </summary>
    Private Sub MyBoxes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        smKeyDown = e.KeyCode
        Select Case smKeyDown
            Case "13", "40" ' Return, Down
                psubGetNextBox()
            Case "38" ' Up
                psubGetPriorBox()
        End Select

    End Sub

    ''' <summary>
    ''' Moves forward from the current box's position and wraps from the last box to index 1.
    ''' Example with the balloon box present (Count 8): from TboxPayment at 3 it goes to 4; from
    ''' TBoxTermBalloon at 7 it goes to 1. If the current box is not in the list, -1 becomes 0 and
    ''' is raised to 1, so principal gets focus.
    ''' </summary>
    Private Sub psubGetNextBox()

        Dim iIndex As Integer = alBoxes.IndexOf(iCurrentBox)

        Try
            If iIndex < (alBoxes.Count - 1) Then
                iIndex = iIndex + 1
                If iIndex < 1 Then
                    iIndex = 1
                End If
            Else
                iIndex = 1
            End If
        Catch
            RTB1.Focus()
        End Try

        Try
            iCurrentBox = alBoxes(iIndex)
            iCurrentBox.Focus()
        Catch
            RTB1.Focus()
        End Try

    End Sub

    ''' <summary>
    ''' Moves back one position but stops at 1 instead of wrapping, so Up on principal stays on
    ''' principal. If the current box is not found, the index stays -1, alBoxes(-1) throws, and RTB1
    ''' takes focus instead.
    ''' </summary>
    Private Sub psubGetPriorBox()

        Dim iIndex As Integer = alBoxes.IndexOf(iCurrentBox)
        Try
            If iIndex > 1 Then
                iIndex = iIndex - 1
            End If
        Catch
            RTB1.Focus()
        End Try

        Try
            iCurrentBox = alBoxes(iIndex)
            iCurrentBox.Focus()
        Catch
            RTB1.Focus()
        End Try

    End Sub

    ''' <summary>
    ''' Acts only while LabelF8 is visible. If bmOkayToOpenAndImportAFile is False, the chosen file
    ''' is opened through qsubShell. Otherwise qfunOpenImport reads it into alPastedArray, and
    ''' psubF9 runs only when rows came back. bTheFileWasImported is True only during that psubF9
    ''' call and is reset on every exit path, including after errors.
    ''' </summary>
    Private Sub psubF8()

        If LabelF8.Visible Then
            Dim ofdOpen As New OpenFileDialog
            Dim st As String = ""
            bTheFileWasImported = False

            Try
                ' Reusing the form's OpenFileDialog1 keeps its filter, directory and file name
                ' between calls, which is what the check on sExcelReportFileNameOpened below
                ' depends on.
                ofdOpen = OpenFileDialog1

                ' When qfunTrialDemo returns True and no file has been opened yet, the dialog
                ' starts in the current directory with the sample file name. The note built here
                ' is shown before the dialog on the open path, or passed to qfunOpenImport on the
                ' import path.
                If qfunTrialDemo() Then
                    If sExcelReportFileNameOpened = "" Then
                        ofdOpen.InitialDirectory = System.IO.Directory.GetCurrentDirectory
                        ofdOpen.FileName = "Calculator-OneLoan.xls"
                    End If
                    st = cmBold & "Note:" & smFeed & "Multiple files might be listed." & smFeed & "For this program, a sample loan is in:" & smFeed _
                    & cmBold & ofdOpen.FileName & smFeed
                    st = st & smFeed
                    st = st & "To view the contents of a file, select " & Chr(34) & "Open a file" & Chr(34) & smFeed & smFeed
                End If

                If bmOkayToOpenAndImportAFile = False Then
                    If st <> "" Then
                        qsubOK(st, "Select a file")
                    End If
                    Dim oOpenAFile As New ClassOpenAFile
                    ' Each open of the plain path builds a new ClassOpenAFile just to get filter
                    ' set 2.
                    ofdOpen.Filter = oOpenAFile.ClassOpenAFileBrowseFilters(2)
                    ofdOpen.Title = "Open a file to launch Excel.exe"
                    Dim iDialogResult As DialogResult = ofdOpen.ShowDialog
                    If iDialogResult = Windows.Forms.DialogResult.OK Then
                        sExcelReportFileNameOpened = ofdOpen.FileName
                        Cursor = Cursors.AppStarting
                        Refresh()
                        qsubShell(ofdOpen.FileName, "", False)
                        bTheFileWasImported = False
                    End If
                Else
                    ' User indicated import process is allowed
                    Try
                        Try
                            Dim bForceOtherToParentDir As Boolean = True
                            Dim sUseThisFile As String = ""
                            ' The dialog and the last opened name are passed in, and the dialog's
                            ' chosen file name is recorded afterwards whether or not any rows were
                            ' returned.
                            alPastedArray = qfunOpenImport(Me, st, ofdOpen, sExcelReportFileNameOpened, bForceOtherToParentDir, sUseThisFile, iMaxImportColumns)
                            sExcelReportFileNameOpened = ofdOpen.FileName
                            If alPastedArray.Count > 0 Then
                                bTheFileWasImported = True
                                psubF9()
                                bTheFileWasImported = False
                            End If
                        Catch
                            bTheFileWasImported = False
                            Try
                                Me.Refresh()
                                qsubOK("Could not import the file.", "Error")
                            Catch

                            End Try
                        End Try
                    Finally
                        bTheFileWasImported = False
                    End Try


                End If


            Catch
                ' Any failure in the dialog, the demo note or the launch of the file ends up in
                ' this single message.
                Try
                    Me.Refresh()
                    qsubOK("Could not open the file.", "Error")
                Catch
                End Try
            End Try
        End If

        ' Repeated outside the If so the flag, the cursor and qsubMoveCursor are reset even when
        ' LabelF8 is hidden.
        bTheFileWasImported = False
        Cursor = Cursors.Default
        qsubMoveCursor(alMoveCursorArray)

    End Sub

    ''' <summary>
    ''' Fills samRecord and then pushes it to the boxes. When bmUSCcrossapp is True, samRecord is
    ''' used exactly as the caller left it. If the presets file exists, element 0 of what is read is
    ''' unpacked into samRecord, and an optional element 1 equal to "T" checks CBJumpTo. Any
    ''' exception is swallowed and leaves the refresh entry disabled. Without a file, override and
    ''' EIRC are cleared, RB2 is selected and the current boxes are written into samRecord.
    ''' </summary>
    Private Sub psubRefreshInput()

        mMenuRefresh.Enabled = False
        If ModDocVALREREL.bmUSCcrossapp = False Then
            ' input data was not put into variable by calling form
            If File.Exists(ModDocVALREREL.smVALRERELPresets) Then
                Try
                    ' Element 0 is expected to be the packed record; element 1, when present, is
                    ' the jump-to flag.
                    Dim alInputs As ArrayList = moddata.modDataFunReadAnyFile(ModDocVALREREL.smVALRERELPresets, "Input Data")
                    ModData.modUnpack(alInputs(0))
                    mMenuRefresh.Enabled = True
                    CBJumpTo.Checked = False
                    If alInputs.Count > 0 Then
                        Try
                            If CStr(alInputs(1)) = "T" Then
                                CBJumpTo.Checked = True
                            End If
                        Catch
                            CBJumpTo.Checked = False
                        End Try
                    End If
                Catch
                End Try

                ' With bShortFile set, slot 19 is overwritten with the principal currently typed,
                ' and because psubSetBoxes writes slot 19 back into TboxPrincipal, the typed
                ' principal survives the preset load.
                If bShortFile Then
                    ModData.samRecord(0 + 19) = TboxPrincipal.Text
                End If

            Else
                ' refresh presets because it is a new calculator for a new borrower
                TboxEIRC.Text = ""
                TBoxOverride.Text = ""
                ' RB2 is stored as "12" by psubSetSamRecord, so a new borrower starts with monthly
                ' payments.
                RB2.Checked = True
                psubSetSamRecord()
            End If

        End If
        psubSetBoxes()

        mMenuF5.Enabled = False
        LabelF5.Visible = False


    End Sub

    ''' <summary>
    ''' Copies samRecord into the boxes with this mapping: 19 principal, 1 rate, 2 payment, 7 term,
    ''' 4 income, 5 expense, 17 balloon term and 16 EIRC. psubSetSamRecord uses the same mapping in
    ''' reverse, so the two must change together. Override and reprice boxes are always cleared.
    ''' Blank and zero-valued boxes are then emptied, and slot 20 selects the radio button.
    ''' </summary>
    Private Sub psubSetBoxes()


        TboxPrincipal.Text = ModData.samRecord(0 + 19)
        TboxRate.Text = ModData.samRecord(1)
        TboxPayment.Text = ModData.samRecord(2)
        TboxTerm.Text = ModData.samRecord(7)
        TboxIncome.Text = ModData.samRecord(4)
        TboxExpense.Text = ModData.samRecord(5)
        TBoxTermBalloon.Text = ModData.samRecord(17)
        TboxEIRC.Text = ModData.samRecord(16)
        TBoxOverride.Text = ""

        TBoxRepriceAt.Text = ""
        TBoxRepriceBy.Text = ""


        ' now get rid of nulls
        Dim i As Integer
        Dim iTextBox As TextBox
        Dim t As String
        For i = 1 To 11
            iTextBox = New TextBox
            Select Case i
                Case 1
                    iTextBox = TboxPrincipal
                Case 2
                    iTextBox = TboxRate
                Case 3
                    iTextBox = TboxPayment
                Case 4
                    iTextBox = TboxTerm
                Case 5
                    iTextBox = TboxIncome
                Case 6
                    iTextBox = TboxExpense
                Case 7
                    iTextBox = TBoxTermBalloon
                Case 8
                    iTextBox = TboxEIRC
                Case 9
                    iTextBox = TBoxOverride
                Case 10
                    iTextBox = TBoxRepriceAt
                Case 11
                    iTextBox = TBoxRepriceBy
            End Select
            ' Whitespace-only text is emptied. Text that converts to zero, such as "0", "0.00" or
            ' " 0 ", is also emptied, while text CDbl cannot convert, such as "abc", stays because
            ' the exception is swallowed.
            If Trim(iTextBox.Text) = "" Then
                iTextBox.Text = ""
            End If
            t = iTextBox.Text
            If t <> "" Then
                t = Trim(iTextBox.Text)
                Try
                    If CDbl(t) = 0 Then
                        iTextBox.Text = ""
                    End If
                Catch
                End Try

            End If

        Next i


        ' Slot 20 holds payments per year: "26" selects RB1, "4" RB3, "2" RB4 and "1" RB5;
        ' anything else, including "12" or an empty string, selects RB2.
        Select Case ModData.samRecord(0 + 20)
            Case "26"
                RB1.Checked = True
            Case "4"
                RB3.Checked = True
            Case "2"
                RB4.Checked = True
            Case "1"
                RB5.Checked = True
            Case Else
                RB2.Checked = True
        End Select

    End Sub

    ''' <summary>
    ''' Besides copying the boxes, this resets several slots on every call: 14 to "1", override slot
    ''' 15 and reprice slots 31 and 32 to empty, 21 to "360" and 29 to "0.00". Slot 30 becomes "999"
    ''' unless bIWasCalledByImport is set.
    ''' </summary>
    Private Sub psubSetSamRecord()
        ' Set all samRecord values based on text in boxes and radio buttons
        ' allows for defaults

        ModData.samRecord(0 + 14) = "1"

        ModData.samRecord(0 + 19) = TboxPrincipal.Text
        ModData.samRecord(1) = TboxRate.Text
        ModData.samRecord(2) = TboxPayment.Text
        ModData.samRecord(7) = TboxTerm.Text
        ModData.samRecord(17) = TBoxTermBalloon.Text
        ModData.samRecord(4) = TboxIncome.Text
        ModData.samRecord(5) = TboxExpense.Text
        ModData.samRecord(16) = TboxEIRC.Text
        ModData.samRecord(15) = ""
        ModData.samRecord(20) = "12" ' default to monthly
        ModData.samRecord(21) = "360" '  360 day basis

        '   When selecting a rate change
        ModData.samRecord(29) = "0.00" ' force to defaults if omitted
        If Not bIWasCalledByImport Then
            ModData.samRecord(30) = "999" ' set default date to an invalid date to prevent Character long dates from showing as defaults

        End If

        ModData.samRecord(31) = ""
        ModData.samRecord(32) = ""

        ' These are five independent checks: if none is checked, slot 20 keeps "12" from above,
        ' and if several were checked, the last one, RB5, would win.
        Select Case True
            Case RB1.Checked
                ModData.samRecord(0 + 20) = "26"
        End Select

        Select Case True
            Case RB2.Checked
                ModData.samRecord(0 + 20) = "12"
        End Select

        Select Case True
            Case RB3.Checked
                ModData.samRecord(0 + 20) = "4"
        End Select

        Select Case True
            Case RB4.Checked
                ModData.samRecord(0 + 20) = "2"
        End Select

        Select Case True
            Case RB5.Checked
                ModData.samRecord(0 + 20) = "1"
        End Select

        ' Example: with RB3 checked, dpaymentsperyear is 4 and ddaysinyear is 360; CDbl would
        ' throw if slot 20 or 21 were not numeric, but both were just set to numeric strings.
        dpaymentsperyear = CDbl(ModData.samRecord(0 + 20))
        ddaysinyear = CDbl(ModData.samRecord(0 + 21))

    End Sub

    ''' <summary>
    ''' Parses samRecord into the form's numeric fields and appends one message line per invalid
    ''' field; an empty result means every checked field was valid. Case-insensitively, sskip "B"
    ''' skips principal, "R" rate, "T" term and "P" payment. Any non-blank sskip returns right after
    ''' those four checks and dTermForCalcs, so the balloon, income, expense, override and reprice
    ''' checks run only when sskip is blank. Each later stage runs only while no message has been
    ''' collected.
    ''' </summary>
    Private Function psubSetVariables(ByVal sskip As String) As String

        ' When not called across applications, the boxes are copied into samRecord first;
        ' otherwise samRecord is validated as supplied.
        If ModDocVALREREL.bmUSCcrossapp = False Then
            psubSetSamRecord()
        End If
        Dim st As String = ""
        bFASBisBalloon = False

        If UCase(sskip) <> "B" Then
            ' A field that fails modfunVALRERELTestField is set to 0 as well as reported, so later
            ' arithmetic never sees a stale value.
            If ModDocVALREREL.modfunVALRERELTestField(ModData.samRecord(0 + 19), 0 + 19, "#,##0.00") Then
                dprincipal = CDbl(ModData.samRecord(0 + 19))
            Else
                dprincipal = 0
                st = st & "Invalid Principal" & smFeed
            End If
        End If

        If UCase(sskip) <> "R" Then
            If ModDocVALREREL.modfunVALRERELTestField(ModData.samRecord(0 + 1), 0 + 1, "#0.00000") Then
                dnoterate = CDbl(ModData.samRecord(0 + 1))
            Else
                dnoterate = 0
                st = st & "Invalid Rate" & smFeed
            End If

        End If

        If UCase(sskip) <> "T" Then
            If ModDocVALREREL.modfunVALRERELTestField(ModData.samRecord(0 + 7), 0 + 7, "#0") Then
                dterm = CDbl(ModData.samRecord(0 + 7))
            Else
                dterm = 0
                ' The wording follows slot 20, matching the payment-count captions
                ' psubSetLabelTerm uses for RB1.
                If ModData.samRecord(0 + 20) = "26" Then
                    st = st & "Invalid number of Payments" & smFeed
                Else
                    st = st & "Invalid Term" & smFeed

                End If
            End If
        End If

        If UCase(sskip) <> "P" Then
            If ModDocVALREREL.modfunVALRERELTestField(ModData.samRecord(0 + 2), 0 + 2, "#,##0.00") Then
                dpayment = CDbl(ModData.samRecord(0 + 2))
            Else
                dpayment = 0
                st = st & "Invalid Payment" & smFeed
            End If
        End If

        ' set a safe default value for screen - this is ignored in MTG analysis
        dTermForCalcs = 1
        If RB3.Checked Then
            dTermForCalcs = 3
        End If
        If RB4.Checked Then
            dTermForCalcs = 6
        End If
        If RB5.Checked Then
            dTermForCalcs = 12
        End If
        If RB1.Checked Then
            dTermForCalcs = 1
        End If

        If Trim(sskip) <> "" Then
            psubSetVariables = st
            Exit Function
        End If

        dEIRoverride = 0

        If st = "" Then

            Try
                ' An EIR slot that cannot be converted, for example an empty one, falls back to
                ' the note rate.
                dEIR = CDbl(ModData.samRecord(0 + 16))
            Catch
                dEIR = dnoterate
            End Try

            dtermballoon = 0
            If ModDocVALREREL.modfunVALRERELTestField(ModData.samRecord(0 + 17), 0 + 17, "#0") Then
                dtermballoon = CDbl(ModData.samRecord(0 + 17))
            Else
                dtermballoon = 0
                st = st & "Invalid " & sballoon & " Term" & smFeed

            End If

            dadjustedprincipal = dprincipal

            dincome = 0
            If ModDocVALREREL.modfunVALRERELTestField(ModData.samRecord(0 + 4), 0 + 4, "#,##0.00") Then
                dincome = CDbl(ModData.samRecord(0 + 4))
            Else
                dincome = 0
                st = st & "Invalid Income" & smFeed
            End If

            dexpense = 0
            If ModDocVALREREL.modfunVALRERELTestField(ModData.samRecord(0 + 5), 0 + 5, "#,##0.00") Then
                dexpense = CDbl(ModData.samRecord(0 + 5))
            Else
                dexpense = 0
                st = st & "Invalid Expense" & smFeed
            End If


            If st = "" Then

                ' Example: principal 100,000, income 2,000 and expense 500 give an adjusted
                ' principal of 98,500 in slot 27 and a deferral of |2,000 - 500| = 1,500 in slot
                ' 8; with income 500 and expense 2,000 the deferral is still 1,500.
                dadjustedprincipal = dadjustedprincipal - dincome
                dadjustedprincipal = dadjustedprincipal + dexpense
                ModData.samRecord(0 + 27) = Format(dadjustedprincipal, "#,##0.00")

                ddeferral = dincome - dexpense
                If ddeferral < 0 Then
                    ddeferral = ddeferral * -1
                End If
                ModData.samRecord(0 + 8) = Format(ddeferral, "#,##0.00")


            End If


            If st = "" Then

                ' A negative override is made positive and stored with five decimals, so -0.25
                ' becomes "0.25000"; a value CDbl rejects is reported instead.
                If Trim(ModData.samRecord(0 + 15)) <> "" Then
                    Try
                        dEIRoverride = CDbl(ModData.samRecord(0 + 15))
                        If dEIRoverride < 0 Then
                            dEIRoverride = dEIRoverride * -1
                        End If
                        ModData.samRecord(0 + 15) = Format(dEIRoverride, "#0.00000")
                    Catch
                        dEIRoverride = 0
                        st = st & "Invalid OVERRIDE" & smFeed

                    End Try
                Else
                    dEIRoverride = 0
                End If

                ' If the balloon term exceeds the term and the term is 0, the term takes the
                ' balloon value (balloon 121, term 0 gives term 121) without setting
                ' bFASBisBalloon. A nonzero smaller term is an error. Otherwise a zero payment or
                ' any positive balloon sets bFASBisBalloon and copies the principal into slot 29.
                If dtermballoon > dterm Then
                    If dterm = 0 Then
                        dterm = dtermballoon
                    Else
                        If ModData.samRecord(0 + 20) = "26" Then
                            st = st & "If active, Balloon payments must be less than Total payments." & smFeed
                        Else
                            st = st & sballoon & " Term can not exceed Term." & smFeed
                        End If
                    End If
                Else
                    If dpayment = 0 Or dtermballoon > 0 Then
                        bFASBisBalloon = True
                        ModData.samRecord(29) = Format(dprincipal, "#,##0.00")
                    End If

                End If

                Dim sLabel As String = "Invalid REPRICE AFTER: "
                Dim sLabelRate As String = "Invalid REPRICE BY: "
                If st = "" Then
                    Dim dReprice As Double = 0
                    ' The reprice-after value must be at least 0, below the term, and below the
                    ' balloon term when one is set; each violation adds its own line. Example:
                    ' term 360, balloon 120 and reprice 120 fails only the balloon test. A blank
                    ' slot is stored as "0".
                    If Trim(ModData.samRecord(0 + 31)) <> "" Then
                        Try
                            dReprice = CDbl(ModData.samRecord(0 + 31))

                            If dReprice < 0 Then
                                st = st & sLabel & "Can't be negative" & smFeed
                            End If

                            If dReprice >= dterm Then
                                st = st & sLabel & "Must be less than Term" & smFeed
                            End If

                            If dtermballoon > 0 Then
                                If dReprice >= dtermballoon Then
                                    st = st & sLabel & "Must be less than Balloon Term" & smFeed
                                End If
                            End If

                            If st = "" Then
                                ModData.samRecord(0 + 31) = Format(dReprice, "#0")
                            End If


                        Catch
                            st = st & sLabel & "Can't be " & ModData.samRecord(0 + 31) & smFeed
                            dReprice = 0
                        End Try
                    Else
                        ModData.samRecord(0 + 31) = "0"
                    End If

                    ' The reprice-by slot is checked whenever dReprice is nonzero, even if the
                    ' after-value already produced a message. dReprice is reused for the rate
                    ' change, and note rate plus change must stay above 0: rate 5 with change -5
                    ' gives 0 and is reported. A blank slot becomes "0.00000".
                    If dReprice <> 0 Then
                        If Trim(ModData.samRecord(0 + 32)) <> "" Then
                            Try
                                dReprice = CDbl(ModData.samRecord(0 + 32))
                                ModData.samRecord(0 + 32) = Format(dReprice, "#0.00000")
                                If dnoterate + dReprice <= 0 Then
                                    st = st & sLabelRate & "Can not exceed note rate." & smFeed
                                End If
                            Catch
                                st = st & sLabelRate & "Can't be: " & ModData.samRecord(0 + 32) & smFeed
                            End Try

                        Else
                            ModData.samRecord(0 + 32) = Format(0, "#0.00000")
                        End If
                    End If

                End If

            End If

        End If

        ' The returned text holds one line per problem found, each ending with smFeed.
        psubSetVariables = st


    End Function


End Class
