' The form builds its own main menu, shows a print-preferences dialog, and prepares its controls
' when it starts. psubMyMainMenu assembles a new MainMenu and then swaps it into this form's
' MainMenu1. psubInitialize fills the font-size combo and sizes RTB2 against RTB1. It then loads
' the document panels, restores presets through psubRefreshInput, resizes samRecord and sets the
' ListView1 column captions. Several menu items start disabled and are kept in fields so their
' Enabled state can be changed apart from menu building.
Imports System.IO
Partial Public Class FormVALREREL13
   Inherits MasterForm
    Private mMenuF5 As MenuItem
    Private alMoveCursorArray As ArrayList
    Private bIAmLoaded As Boolean
    Private mMenuF2 As MenuItem
    ''' <summary>
    ''' These start as throwaway items so they are never Nothing. psubMyMainMenu replaces mmenuF8
    ''' only when VALREREL53 is inactive, and replaces mmenuF11 only for choices "13" and "40".
    ''' </summary>
    Private mmenuF8 As New MenuItem("Assigned")
    Private mmenuF11 As New MenuItem("Assigned")
    Private mMenuF3 As MenuItem
    Private mMenuRefresh As New MenuItem("Assigned")

    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents RB1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RB6 As System.Windows.Forms.RadioButton
    Friend WithEvents DP1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents RTB2 As System.Windows.Forms.RichTextBox
    Friend WithEvents LabelCopyRow As System.Windows.Forms.Label
    Friend WithEvents TboxCopyRow As System.Windows.Forms.TextBox

#Region "Menus"
    Private Sub psubMyMainMenu()

        Dim mainMenu As New MainMenu
        With mainMenu.MenuItems
            ' Only the caption of the shared form's first top-level menu is copied, not its items.
            ' This form's own File entries are added beneath it.
            .Add(moddata.ModForm.MainMenu1.MenuItems(0).Text)
            '
            'NOW modify the File menu
            '
            With .Item(mainMenu.MenuItems.Count - 1).MenuItems
                .Add("Open &Excel", AddressOf btnf7_Click)
                .Add("-")
                .Add("P&rint Preferences", AddressOf btnPrintPrefs_Click) 'Printer Preferences
                .Add("-")
                mMenuF3 = New System.Windows.Forms.MenuItem("&Copy schedule", AddressOf Me.btnf3_Click)
                mMenuF3.Enabled = False
                .Add(mMenuF3)
                .Add("-")
                mMenuF5 = New System.Windows.Forms.MenuItem("&Save Input data", AddressOf Me.btnf5_Click)
                mMenuF5.Enabled = False
                .Add("E&xit", AddressOf btnEscape_Click) 'Exit app
                If bmMarketing Then
                    .Add("-")
                    .Add("Marketing ....")
                    .Add("&Marketing Screen", AddressOf psubShowMarketing_click) 'Show Marketing Form
                End If
            End With
            '
            'Add the next two ...
            '
            .Add(WBarEdit)
            .Add("&PasteExcel")

            With .Item(mainMenu.MenuItems.Count - 1).MenuItems
                .Add("&Paste worksheet records", AddressOf btnf6_Click)
            End With

            '   A separate Reports menu ...
            If bmVALREREL53IsActive = False Then
                .Add("&Reports")
                With .Item(mainMenu.MenuItems.Count - 1).MenuItems
                    mmenuF8 = New MenuItem("&Accounting Reports List", AddressOf Me.btnf8_Click) 'Show Reports List
                    mmenuF8.Enabled = False
                    .Add(mmenuF8)
                    mMenuF2 = New MenuItem("&View on larger screen, sort, print", AddressOf Me.btnf2_Click) 'View on larger screen
                    mMenuF2.Enabled = False
                    .Add(mMenuF2)

                    ' Graph is offered only for choices "13" and "40". It is never offered under
                    ' the VALREREL53 Reporting branch.
                    Select Case smUSCchoice
                        Case "13", "40"
                            .Add("-")
                            mmenuF11 = New MenuItem("&Graph", AddressOf Me.btnf11_Click)
                            mmenuF11.Enabled = False
                            .Add(mmenuF11)
                    End Select
                End With
            Else
                .Add("&Reporting")
                With .Item(mainMenu.MenuItems.Count - 1).MenuItems
                    mMenuF2 = New MenuItem("&View on larger screen, sort, print", AddressOf Me.btnf2_Click) 'View on larger screen
                    mMenuF2.Enabled = False
                    .Add(mMenuF2)
                End With
            End If
            '
            'Add the View menu...
            '
            .Add("&View")
            With .Item(mainMenu.MenuItems.Count - 1).MenuItems
                .Add("&Font: Set display style and size", AddressOf qsubmenuLVFontFamily_Click)
                Dim mm As New MenuItem("Font: &Size only")
                pfunModColorGetViewMenuFonts(mm)
                ' This drops the first entry that pfunModColorGetViewMenuFonts placed under mm,
                ' leaving the remaining entries under the size-only caption.
                mm.MenuItems.RemoveAt(0)
                .Add(mm)
            End With

            .Add("&Help")
            With .Item(mainMenu.MenuItems.Count - 1).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")
                .Add("&Enlarge Help display", AddressOf btnf1_Click)
                .Add("-")
                .Add(WBarAbout) ' & About Thrifty

            End With
        End With
        ' Clearing first means a repeated call replaces the menu instead of appending a second
        ' copy through MergeMenu.
        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(mainMenu)
    End Sub
    Private Sub psubPrintPrefs()
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' The dialog opens only if imError is 0 after the lock call. Otherwise the method goes
        ' straight to moving and restoring the cursor.
        qsubLock("P")
        Dim form1 As System.Windows.Forms.Form
        Dim ex As Exception
        If imError = 0 Then
            form1 = New FormPrintPrefs
            Try
                form1.ShowDialog(Me)
            Catch ex
                qsubInternalError("An error occurred trying to open (or while operating within) module: " & form1.Name & smFeed, "Err.Description: " & Err.Description & smFeed & smFeed & ex.ToString & smFeed)
            Finally
                ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
                ' here. The inner Try keeps a failing refresh or unlock from escaping the Finally
                ' block.
                form1.Dispose()
                Try
                    Me.Refresh()
                    qsubUnLock("P")
                Catch
                End Try
            End Try
        End If
        ' This runs whether or not the dialog was shown, so the cursor is always moved and reset.
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub
#End Region
#Region "Initialize"
    Private Sub psubInitialize()
        '
        ' Populate validated combo boxes
        '
        With CBFontSize.Items
            .Clear()
            Dim i As Integer
            ' The combo holds the strings "1" through "12", and the default selection is "1".
            For i = 1 To 12
                .Add(CStr(i))
            Next
        End With
        CBFontSize.Text = "1"
        DP1.Value = Today
        With RTB2
            ' RTB2's bottom edge is lined up with RTB1's. For example, RTB1 at top 10 with height
            ' 200 and RTB2 at top 50 gives RTB2 a height of 200 - 40 = 160, so both end at 210.
            .Height = RTB1.Height - (RTB2.Top - RTB1.Top)
            .BringToFront()
        End With
        '
        '
        If bShortFile Then
            psubModDocCreateRichTextBox(RTB2, True, smFeed)
            LabelCopyRow.Visible = False
            TboxCopyRow.Visible = False
        Else
            psubModDocCreateRichTextBox(RTB2, True, pfunRTB2TextOnOpening)
        End If
        psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text)
        psubRefreshInput()
        ReDim samRecord(imMaxFields)
        samRecord(0) = " "
        psubSetLV1ColumnNames()
        Select Case smUSCchoice
            Case "13"
                ' The income option and its tooltips appear only for choice "13" when VALREREL53 is not
                ' active.
                If bmVALREREL53IsActive = False Then
                    GroupBox2.Visible = True
                    With ToolTip1
                        Dim s As String = " Income: If checked, the Journal Voucher will treat " & smFeed
                        s &= " Discount recognition as income and credit the Column H account. " & smFeed
                        s &= " For more about this, see ""Discounts are"" in the documentation panel, above. "
                        .SetToolTip(GroupBox2, s)
                        .SetToolTip(RB1, s)
                        .SetToolTip(RB6, s)

                    End With
                End If
        End Select
    End Sub
    Private Sub psubRefreshInput()
        ' The first record of the "Input Data" section is unpacked into samRecord. samRecord(3)
        ' equal to "F" selects RB6, and any other value selects RB1. Any failure is swallowed, so
        ' the radio buttons and the refresh item keep their previous state.
        If File.Exists(smVALRERELPresets) Then
            Try
                moddata.modUnpack(CStr(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0)))
                mMenuRefresh.Enabled = True
                If samRecord(3) = "F" Then
                    RB6.Checked = True
                Else
                    RB1.Checked = True
                End If
            Catch
            End Try
        Else
            ' With no presets file, the copy row defaults to "1" and RB1 is checked.
            samRecord(2) = "1"
            RB1.Checked = True
        End If
        ' The copy-row box shows samRecord(2) on both paths.
        TboxCopyRow.Text = samRecord(2)
    End Sub
    Private Sub psubSetLV1ColumnNames()
        '
        'Very strange ... setting a 1-time global value ...
        '(we are probably using the wrong variable to hold this data)
        '
        samRecord(14) = "1"
        bFASBZERORATEOKAY = False
        '
        With ListView1
            ' Columns 6, 8, 9 and 11 take their captions from the string fields declared at the
            ' end of the class.
            .Columns.Item(6).Text = sPrincipal
            .Columns.Item(8).Text = sPurchase
            .Columns.Item(9).Text = sMature
            .Columns.Item(11).Text = sPD
        End With
        ModInvokeListViewItemsClear(ListView1)
        ' Report widths are loaded only while bIAmLoaded is False. Report number 1 is set first so
        ' modLVsubgetReportWidths reads that report's widths.
        If Not bIAmLoaded Then
            imRVWidthReportNumber = 1
            Call modLVsubgetReportWidths(ListView1)
        End If
    End Sub
#End Region
    Dim sPrincipal As String, sPurchase As String, sMature As String, sPD As String
End Class
