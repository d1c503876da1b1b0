' Builds this form's main menu at run time, loads saved input presets into the shared samRecord
' array, and prepares the help panels, font-size list and list view. psubInitialize sizes
' samRecord and fills the display controls, then calls psubRefreshInput and psubSetLV1ColumnNames
' in that order. psubMyMainMenu keeps the F2, F3, F5, F8 and F11 items in form fields, creates
' them disabled, and finally swaps the new menu into MainMenu1. psubPrintPrefs shows the print
' preferences dialog modally between qsubLock("P") and qsubUnLock("P").
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Public Class FormVALREREL12
	Inherits MasterForm
	
	Dim mMenuF5 As System.Windows.Forms.MenuItem
	Dim alMoveCursorArray As ArrayList
	
	''' <summary>
	''' While False, psubSetLV1ColumnNames reloads the list view's report widths each time it runs.
	''' </summary>
	Dim bIAmLoaded As Boolean
	Dim mMenuF2 As System.Windows.Forms.MenuItem
	Dim mmenuF8 As System.Windows.Forms.MenuItem
	Dim mmenuF11 As System.Windows.Forms.MenuItem
	Dim mMenuF3 As System.Windows.Forms.MenuItem
	''' <summary>
	''' Enabled only after the presets file has been read without error in psubRefreshInput.
	''' </summary>
	Dim mMenuRefresh As New MenuItem("Assigned")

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
	
	Private Sub psubMyMainMenu()
		
		Dim newMainMenu As New System.Windows.Forms.MainMenu
		
		Dim colMainMenuboxs As System.Windows.Forms.Menu.MenuItemCollection
		colMainMenuboxs = newMainMenu.MenuItems
		
		
		' The File menu takes its caption from the first top-level item of ModForm.MainMenu1.
		colMainMenuboxs.Add(ModForm.MainMenu1.MenuItems(0).Text)
		
		Dim colFileMenuItems As System.Windows.Forms.Menu.MenuItemCollection
		' Add(String) appends a new item, so the last item in the collection is the one just
		' added; its child collection receives the File entries. The Reports, View and Help menus
		' use the same pattern.
		colFileMenuItems = newMainMenu.MenuItems(newMainMenu.MenuItems.Count - 1).MenuItems
		'Add list of items on drop down menu for this menu option
		colFileMenuItems.Add("Open &Excel", AddressOf Me.btnf7_Click)
		colFileMenuItems.Add("-")

        colFileMenuItems.Add("P&rint Preferences", AddressOf Me.btnPrintPrefs_Click)

        colFileMenuItems.Add("-")

        ''''''''''''''''''''''''''''''
        ' F3 - Copy to master records
        ''''''''''''''''''''''''''''''
        mMenuF3 = New System.Windows.Forms.MenuItem("&Copy schedule", AddressOf Me.btnf3_Click)
        ' Created disabled and kept in a field so its Enabled state can be changed after the menu
        ' is built.
        mMenuF3.Enabled = False
        colFileMenuItems.Add(mMenuF3)

        colFileMenuItems.Add("-")

        ''''''''''''''''''
        ' F5 - Save
        ''''''''''''''''''
        mMenuF5 = New System.Windows.Forms.MenuItem("&Save Input data", AddressOf Me.btnf5_Click)
        mMenuF5.Enabled = False
        colFileMenuItems.Add("E&xit", AddressOf Me.btnEscape_Click)

        ' The "Marketing ...." entry has no handler, so clicking it does nothing; it sits above
        ' the Marketing Screen item.
        If bmMarketing Then
            colFileMenuItems.Add("-")
            colFileMenuItems.Add("Marketing ....")
            colFileMenuItems.Add("&Marketing Screen", AddressOf Me.psubShowMarketing_click)
        End If
        colFileMenuItems = Nothing

        colMainMenuboxs.Add(WBarEdit)
        colMainMenuboxs.Add("&PasteExcel")
        ' The PasteExcel menu holds a single entry wired to btnf6_Click.
        colMainMenuboxs(colMainMenuboxs.Count - 1).MenuItems.Add("&Paste worksheet records", AddressOf Me.btnf6_Click)

        ''''''''''''''''''''''''''
        ' F8 - Report Options
        ''''''''''''''''''''''''''
        Dim colReportMenuItems As System.Windows.Forms.Menu.MenuItemCollection
        ' When bmVALREREL53IsActive is False, the full Reports menu is built, with the Graph item only
        ' for choice "12"; otherwise the menu is "Reporting" and holds only the larger-screen
        ' view.
        Select Case bmVALREREL53IsActive
            Case False
                colMainMenuboxs.Add("&Reports")
                ' Both F8 and F2 start disabled in this branch.
                colReportMenuItems = colMainMenuboxs(colMainMenuboxs.Count - 1).MenuItems
                mmenuF8 = New System.Windows.Forms.MenuItem("&Accounting Reports List", AddressOf Me.btnf8_Click)
                mmenuF8.Enabled = False
                colReportMenuItems.Add(mmenuF8)

                mMenuF2 = New System.Windows.Forms.MenuItem("&View on larger screen, sort, print", AddressOf Me.btnf2_Click)
                mMenuF2.Enabled = False
                colReportMenuItems.Add(mMenuF2)

				'''''''''''''''''''''''''''''''
				' F11 - Graphing (when running VALREREL12)
				'''''''''''''''''''''''''''''''
				
				Select Case smUSCchoice
					' Only choice "12" gets the separator and the disabled Graph item; for other
					' choices mmenuF11 is not created here.
					Case "12" 
						colReportMenuItems.Add("-")
						mmenuF11 = New System.Windows.Forms.MenuItem("&Graph", AddressOf Me.btnf11_Click)
						mmenuF11.Enabled = False
						colReportMenuItems.Add(mmenuF11)
				End Select
				colReportMenuItems = Nothing

            Case Else

                colMainMenuboxs.Add("&Reporting")
                ' newMainMenu.MenuItems is the same collection as colMainMenuboxs, so this reaches
                ' the "Reporting" item just added.
                colReportMenuItems = newMainMenu.MenuItems(newMainMenu.MenuItems.Count - 1).MenuItems
                mMenuF2 = New System.Windows.Forms.MenuItem("&View on larger screen, sort, print", AddressOf Me.btnf2_Click)
                mMenuF2.Enabled = False
                colReportMenuItems.Add(mMenuF2)

        End Select


        colMainMenuboxs.Add("&View")
        '''''''''''''''''''''''''''''''
        ' View
        '''''''''''''''''''''''''''''''
        Dim colViewMenuItems As System.Windows.Forms.Menu.MenuItemCollection
        colViewMenuItems = newMainMenu.MenuItems(newMainMenu.MenuItems.Count - 1).MenuItems

        colViewMenuItems.Add("&Font: Set display style and size", AddressOf Me.qsubmenuLVFontFamily_Click)

        Dim menuViewChangeFontSize As System.Windows.Forms.MenuItem
        menuViewChangeFontSize = New System.Windows.Forms.MenuItem("Font: &Size only")
        ModColor.pfunModColorGetViewMenuFonts(menuViewChangeFontSize)
        ' Whatever first child pfunModColorGetViewMenuFonts places in the submenu is removed,
        ' leaving the rest as the size choices.
        menuViewChangeFontSize.MenuItems.RemoveAt(0)

        colViewMenuItems.Add(menuViewChangeFontSize)

        colMainMenuboxs.Add("&Help")

        'Obtain collection of drop down menu for this menu option
        Dim colHelpMenuItems As System.Windows.Forms.Menu.MenuItemCollection
        colHelpMenuItems = newMainMenu.MenuItems(newMainMenu.MenuItems.Count - 1).MenuItems
        colHelpMenuItems.Add(WBarHelpFiles)
        colHelpMenuItems.Add("-")
        colHelpMenuItems.Add("&Enlarge Help display", AddressOf Me.btnf1_Click)

        colHelpMenuItems.Add("-")

        colHelpMenuItems.Add(WBarAbout)


        colMainMenuboxs = Nothing


        ' Clearing before MergeMenu keeps a repeated call from stacking a second copy of each
        ' top-level menu onto MainMenu1.
        MainMenu1.MenuItems.Clear()   'Remove any previous main menu
        MainMenu1.MergeMenu(CType(newMainMenu, Menu)) 'Add new menu

    End Sub

    Private Sub psubPrintPrefs()

        Dim ApfmPrintPrefs As Form

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        qsubLock("P")

        ' The dialog opens only if imError is still 0 after the lock; qsubUnLock is then reached
        ' only on this path.
        If imError = 0 Then

            ApfmPrintPrefs = New FormPrintPrefs

            Try

                ApfmPrintPrefs.ShowDialog(Me)

            Catch ex As Exception

                qsubInternalError("An error occurred trying to open (or while operating within) module: " & ApfmPrintPrefs.Name & smFeed, Err.Description & smFeed & smFeed & ex.ToString & smFeed)

            Finally

                ' The dialog is disposed whether ShowDialog returns or throws; any error during
                ' refresh or unlock is swallowed.
                ApfmPrintPrefs.Dispose()

                Try
                    Me.Refresh()
                    qsubUnLock("P")
                Catch ex As Exception
                End Try
            End Try

        End If

        ' The cursor move and the restore to the default cursor run even when the lock set imError
        ' and no dialog was shown.
        ModForm.qsubMoveCursor((alMoveCursorArray))

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub psubInitialize()
		
		Dim mbyte As Integer
		
		
		'Resize fields on form
		
		CBFontSize.Items.Clear()
		
		' The font-size list holds "1" through "12", and "1" is selected by default.
		For mbyte = 1 To 12
			
			CBFontSize.Items.Add(CStr(mbyte))
			
		Next mbyte 
		
		CBFontSize.Text = "1"
		
		' ReDim without Preserve gives elements 0 to imMaxFields and discards earlier contents;
		' psubRefreshInput must run after this because it reads and writes samRecord.
		ReDim samRecord(imMaxFields)
		
		samRecord(0) = " "
		
		DP1.Value = System.DateTime.Today
		
		'RTB2 is used display general description for screen,
		'RTB1 displays detail on how to use screen.
		With RTB2
			' Aligns RTB2's bottom with RTB1's: with RTB1 at top 10, height 300 and RTB2 at top
			' 40, RTB2 gets height 270, so both end at 310.
			.Height = RTB1.Height - (RTB2.Top - RTB1.Top)
			
			.BringToFront()
		End With
		
		' With bShortFile, RTB2 holds only smFeed and the copy-row label and box are hidden.
		If ModCustomer.bShortFile Then
			
			psubModDocCreateRichTextBox(((RTB2)), True, smFeed)
			
			LabelCopyRow.Visible = False
			
			TboxCopyRow.Visible = False
		Else
			
			psubModDocCreateRichTextBox((RTB2), True, pfunRTB2TextOnOpening())
			
		End If
		
		psubModDocCreateRichTextBox((RTB1), True, pfunRTB1Text())
		
		' Presets load before the list view setup so samRecord and the radio buttons are set
		' before the columns are cleared.
		psubRefreshInput()
		psubSetLV1ColumnNames()

        ' The discount tooltips and GroupBox2 are shown only for choice "12" while bmVALREREL53IsActive
        ' is False.
        If smUSCchoice = "12" Then



            If bmVALREREL53IsActive = False Then
                Me.GroupBox2.Visible = True
                ' The same explanatory text is attached to the group box and to both radio
                ' buttons.
                With Me.ToolTip1
                    Dim mssapplytext As String

                    mssapplytext = " Income: If checked, the Journal Voucher will treat " & smFeed
                    mssapplytext = mssapplytext & " Discount recognition as income and credit the Column H account. " & smFeed
                    mssapplytext = mssapplytext & " For more about this, see ""Discounts are"" in the documentation panel, above. "
                    .SetToolTip(Me.GroupBox2, mssapplytext)
                    .SetToolTip(Me.RB1, mssapplytext)
                    .SetToolTip(Me.RB6, mssapplytext)
                End With
            End If
        End If

    End Sub

	
	Private Sub psubRefreshInput()

        If System.IO.File.Exists(smVALRERELPresets) Then
            Try
                ' The first value read from the presets file under "Input Data" is passed to
                ' modUnpack; afterwards samRecord(3) = "F" selects RB6, and any other value
                ' selects RB1.
                modUnpack((modDataFunReadAnyFile((smVALRERELPresets), "Input Data")(0)))
                mMenuRefresh.Enabled = True
                If samRecord(3) = "F" Then
                    RB6.Checked = True
                Else
                    RB1.Checked = True
                End If
            Catch
            End Try
		Else
			
			' With no presets file, the copy row defaults to "1" and RB1 is selected.
			samRecord(2) = "1"
			
			RB1.Checked = True
		End If
		
		' Whichever path ran, the copy-row box shows samRecord(2).
		TboxCopyRow.Text = samRecord(2)
		
	End Sub
	
	Private Sub psubSetLV1ColumnNames()
		
		' Reset to False on every call, before the list view is cleared.
		bFASBZERORATEOKAY = False
		
		ModInvokeListViewItemsClear(ListView1)
		
		If Not bIAmLoaded Then
			
			' Report number 1 is set before modLVsubgetReportWidths is called for ListView1.
			imRVWidthReportNumber = 1
			modLVsubgetReportWidths(ListView1)
			
		End If
		
	End Sub
End Class
