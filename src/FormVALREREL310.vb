' Sets up a loan-import screen: it builds the screen's menus, loads saved settings into the form
' and prepares the two rich text boxes and the list view. The menus are built either as a classic
' MainMenu merged into MainMenu1 or as a ToolStrip menu strip, depending on bmUse2019MenuStrip. A
' "SubTotals Only" flag (bAlwaysDoTotalsOnly) is read from sJVFileName by psubGetJVOption and
' written back by psubSetJVOption whenever the import-size dialog changes it. psubInitialize runs
' the setup in order: it sets master-file visibility, loads the option, fills the font-size list
' and date, builds the RTB texts, loads presets into samRecord, then resets samRecord and sets the
' list headers.
Imports System.IO
Imports System.Data.OleDb
Imports System.Globalization.CultureInfo
Partial Public Class FormVALREREL310

    Inherits MasterForm

    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LabelClick As System.Windows.Forms.Label
    Friend WithEvents RB1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RB6 As System.Windows.Forms.RadioButton
    Friend WithEvents DP1 As System.Windows.Forms.DateTimePicker
    Private menustrip1 As System.Windows.Forms.MenuStrip
    Private menuFileOpen As System.Windows.Forms.ToolStripMenuItem
    Private menuFilePasteRecords As System.Windows.Forms.ToolStripMenuItem
    Private menuFilePrintPrefs As System.Windows.Forms.ToolStripMenuItem
    Private menuFileBondPrefs As System.Windows.Forms.ToolStripMenuItem
    Private menuFileAppendA As New System.Windows.Forms.ToolStripMenuItem
    Private menuFileAppendB As New System.Windows.Forms.ToolStripMenuItem
    Private menuFileCopy As New System.Windows.Forms.ToolStripMenuItem
    Private menuFileCalculator As System.Windows.Forms.ToolStripMenuItem
    Private menufileExit As System.Windows.Forms.ToolStripMenuItem
    Private menufileMarketingScreen As System.Windows.Forms.ToolStripMenuItem
    Private menufileFind As System.Windows.Forms.ToolStripMenuItem
    Private menuViewListViewPrefs As System.Windows.Forms.ToolStripMenuItem
    Private menuViewListViewFontSize As System.Windows.Forms.ToolStripMenuItem
    Private menuReportsReportList As New System.Windows.Forms.ToolStripMenuItem
    Private menuReportsThisScreen As New System.Windows.Forms.ToolStripMenuItem
    Private menuHelpTopics As System.Windows.Forms.ToolStripMenuItem
    Private menuHelpEnlarge As System.Windows.Forms.ToolStripMenuItem
    Private menuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Private menuHelpPrices As System.Windows.Forms.ToolStripMenuItem
    Private menuHelpEmail As System.Windows.Forms.ToolStripMenuItem
    Private menuHelpCall As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Read back from presets element 4 in psubRefreshInput; any value other than "F" makes it
    ''' True.
    ''' </summary>
    Private bDisplayExpenseAsNegative As Boolean    'when TRUE - parameter setting as of the date of import
    ''' <summary>
    ''' Classic-menu item bound to DisplayExpenseNegative_Click; psubMyMainMenu adds it directly to
    ''' the File menu.
    ''' </summary>
    Private mMenuDisplayExpenseAsNegative As New MenuItem("With next import, &display expense as (negative)", AddressOf DisplayExpenseNegative_Click)
    Private mMenuDoNotDisplayExpenseAsNegative As New MenuItem("With next import, d&o not display expense as (negative)", AddressOf DoNotDisplayExpenseNegative_Click)
    ''' <summary>
    ''' Not read or written by any code in this file.
    ''' </summary>
    Private sVALREREL310ParamFile As String

    ''' <summary>
    ''' When True, the list shows only general ledger subtotal rows. It is saved to sJVFileName as
    ''' "2" (True) or "1" (False).
    ''' </summary>
    Private bAlwaysDoTotalsOnly As Boolean
    ''' <summary>
    ''' Import count above which psubAskTotalsOnlyOption adds its efficiency advice. No code here
    ''' assigns it.
    ''' </summary>
    Private dSubtotalsOnlyThresholdCount As Integer
    ''' <summary>
    ''' Every path in this file sets this to "1"; it is saved as the first element of the SubTotals
    ''' list.
    ''' </summary>
    Private sJVChoice As String
    ''' <summary>
    ''' Parameter file that holds the "SubTotals Only" section, used by both psubGetJVOption and
    ''' psubSetJVOption.
    ''' </summary>
    Private sJVFileName As String
    Private mMenuF5 As MenuItem
    ''' <summary>
    ''' Passed to ModForm.qsubMoveCursor after the print preferences dialog closes.
    ''' </summary>
    Private alMoveCursorArray As ArrayList
    ''' <summary>
    ''' While False, psubSetLV1ColumnNames also loads report column widths for ListView1.
    ''' </summary>
    Private bIAmLoaded As Boolean
    ''' <summary>
    ''' Starts as an empty item; psubMyMainMenu replaces it with a disabled "Print, sort options"
    ''' item in either reports-menu layout.
    ''' </summary>
    Private mMenuF2 As New MenuItem
    ''' <summary>
    ''' Replaced with the Accounting Reports item only when bmVALREREL53IsActive is False; otherwise
    ''' it stays the empty item created here.
    ''' </summary>
    Private mmenuF8 As New MenuItem
    ''' <summary>
    ''' Kept in a field so the "Copy this screen" item can be enabled after it is added disabled.
    ''' </summary>
    Private mMenuF3 As MenuItem
    Private mMenuRefresh As New MenuItem("Assigned")
    ''' <summary>
    ''' Header texts for ListView1 columns 6, 8, 9 and 11, applied in psubSetLV1ColumnNames.
    ''' </summary>
    Private sPrincipal As String
    Private sPurchase As String
    Private sMature As String
    Private sPD As String

    ''' <summary>
    ''' Builds the File, Edit, Reports, View and Help menus in one of two forms. With
    ''' bmUse2019MenuStrip it replaces the old menu with a ToolStrip and moves controls down under
    ''' it. Otherwise it merges a new MainMenu into MainMenu1.
    ''' </summary>
    Private Sub psubMyMainMenu()

        Dim mmMainMen = New System.Windows.Forms.MainMenu
        With mmMainMen.MenuItems
            ' The first top-level caption is copied from the first item of ModForm.MainMenu1, so
            ' the File menu keeps the shared caption.
            .Add(ModForm.MainMenu1.MenuItems(0).Text)
            ' Items go under the top-level item added most recently, found as Count - 1.
            With mmMainMen.MenuItems(mmMainMen.MenuItems.Count - 1).MenuItems
                .Add("&Import a loan file", New EventHandler(AddressOf btnf7_Click))
                ' Enablement reflects LabelF6.Visible at call time, which psubInitialize sets from
                ' whether the master files folder exists.
                .Add("Import a Master &File", New EventHandler(AddressOf btnf6_Click)).Enabled = LabelF6.Visible
                .Add("-")
                .Add("P&rint Preferences", New EventHandler(AddressOf btnPrintPrefs_Click))
                .Add("-")
                mMenuF3 = New System.Windows.Forms.MenuItem("&Copy this screen", New EventHandler(AddressOf btnf3_Click))
                mMenuF3.Enabled = False
                .Add(mMenuF3)
                .Add("-")
                .Add("S&ubTotals Only:  Set option to display or not display records", New EventHandler(AddressOf SetTotalsOnly_Click))
                .Add("-")
                mMenuF5 = New System.Windows.Forms.MenuItem("Calculator - Enter a &loan to calculate", New EventHandler(AddressOf CalculateOneLoan_Click))
                mMenuF5.Enabled = True
                .Add(mMenuF5)
                .Add("-")
                .Add(mMenuDisplayExpenseAsNegative)
                .Add(mMenuDoNotDisplayExpenseAsNegative)
                .Add("-")
                .Add("E&xit", New EventHandler(AddressOf btnEscape_Click))
                If ModCustomer.bmMarketing Then
                    .Add("-")
                    .Add("Marketing ....")
                    .Add("&Marketing Screen", New EventHandler(AddressOf psubShowMarketing_click))
                End If
            End With

            .Add(WBarEdit)

            ' When bmVALREREL53IsActive is True, the menu is captioned "Reporting" and holds only
            ' the print/sort item. mmenuF8 then keeps its initial empty item.
            If ModDocVALREREL.bmVALREREL53IsActive = False Then
                .Add("&Reports")
                With mmMainMen.MenuItems(mmMainMen.MenuItems.Count - 1).MenuItems

                    mmenuF8 = New System.Windows.Forms.MenuItem("Reports - &Accounting Reports List", New EventHandler(AddressOf btnf8_Click))
                    mmenuF8.Enabled = False
                    .Add(mmenuF8)

                    mMenuF2 = New System.Windows.Forms.MenuItem("Report - &Print, sort options for this screen", New EventHandler(AddressOf btnf2_Click))
                    mMenuF2.Enabled = False
                    .Add(mMenuF2)
                End With
            Else
                .Add("&Reporting")
                With mmMainMen.MenuItems(mmMainMen.MenuItems.Count - 1).MenuItems
                    mMenuF2 = New System.Windows.Forms.MenuItem("Report - &Print, sort options for this screen", New EventHandler(AddressOf btnf2_Click))
                    mMenuF2.Enabled = False
                    .Add(mMenuF2)
                End With

            End If

            .Add("&View")
            With mmMainMen.MenuItems(mmMainMen.MenuItems.Count - 1).MenuItems
                .Add("&Font: Set display style and size", New EventHandler(AddressOf qsubmenuLVFontFamily_Click))

                ' pfunModColorGetViewMenuFonts fills mm10 with font entries. The first entry is
                ' removed before the submenu is added.
                Dim mm10 As New MenuItem("Font: &Size only")
                ModColor.pfunModColorGetViewMenuFonts(mm10)
                mm10.MenuItems.RemoveAt(0)
                .Add(mm10)
            End With

            .Add("&Help")
            With mmMainMen.MenuItems(mmMainMen.MenuItems.Count - 1).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")
                .Add("&Enlarge Help display", New EventHandler(AddressOf btnf1_Click))
                .Add("-")
                If Trim(smPricePageLink) <> "" Then
                    .Add("&Prices", New EventHandler(AddressOf qsubAboutHelp_Click))
                    .Add("-")
                    .Add("&Email a question", New EventHandler(AddressOf qsubAboutHelp_Click))
                    .Add("-")
                    .Add("&Call us", New EventHandler(AddressOf qsubAboutHelp_Click))
                    .Add("-")
                End If
                .Add(WBarAbout)
            End With
        End With

        ' The ToolStrip path disposes MainMenu1 and PanelHelp first; a failure there is caught and
        ' does not stop the strip from being built.
        If bmUse2019MenuStrip Then
            Try
                MainMenu1.Dispose()
                PanelHelp.Dispose()
            Catch ex As Exception
                Dim emsg As String = ex.ToString & smFeed

            End Try
            menustrip1 = qfunInitializeMenuStrip("FEVRH")

            ' Top-level strip items are looked up by key ("File", "Edit", "View", "Reports",
            ' "Help"), so qfunInitializeMenuStrip must create items with those names.
            Dim tsmi As ToolStripMenuItem = CType(menustrip1.Items("File"), ToolStripMenuItem)
            menuFileCalculator = qfunInitializeToolStripItem(tsmi, "menuFileCalculator", "Calculator screen - Enter a &loan to calculate", "Calculator", True, "Open a screen and enter loan data to generate a schedule", AddressOf CalculateOneLoan_Click)
            menuFileOpen = qfunInitializeToolStripItem(tsmi, "MenuFileOpen", "&Import a loan file", "FileOpen", True, "Browse for a file to open", AddressOf btnf7_Click)
            menuFilePasteRecords = qfunInitializeToolStripItem(tsmi, "MenuFilePasteRecords", "Import a Master &File", "FileOpen", True, "Browse for and import a Master File from the Master folder", AddressOf btnf6_Click)
            menuFilePrintPrefs = qfunInitializeToolStripItem(tsmi, "menuFilePrintPrefs", "P&rinter Settings", "PrintPrefs", True, "Set printer font style size", AddressOf btnPrintPrefs_Click)
            menuFileBondPrefs = qfunInitializeToolStripItem(tsmi, "menuFileBondPrefs", "S&ubTotals Only:  Set option to display or not display records", "Settings", True, "Set a parameter whether or not to show records", AddressOf SetTotalsOnly_Click)
            tsmi.DropDownItems.Add("-")
            menuFileAppendA = qfunInitializeToolStripItem(tsmi, "menuFileAppendA", "With next import, &display expense as (negative)", "Settings", True, "Set the display option", AddressOf DisplayExpenseNegative_Click)
            menuFileAppendB = qfunInitializeToolStripItem(tsmi, "menuFileAppendB", "With next import, d&o not display expense as (negative)", "Settings", True, "Set the display option", AddressOf DoNotDisplayExpenseNegative_Click)
            tsmi.DropDownItems.Add("-")
            ' Added disabled, like the classic "Copy this screen" item, until there is a list to
            ' copy.
            menuFileCopy = qfunInitializeToolStripItem(tsmi, "menuFileCopy", "&Copy the list", "Copy", False, "Copy the list and paste elsewhere", AddressOf btnf3_Click)
            If bmMarketing Then
                menufileMarketingScreen = qfunInitializeToolStripItem(tsmi, "menufileMarketingscreen", "&Marketing Screen", "", True, "Open Marketing text box", AddressOf psubShowMarketing_click)
            End If
            menufileExit = qfunInitializeToolStripItem(tsmi, "menuFileexit", "E&xit", "Exit", True, "Close this screen", AddressOf btnf4_Click)

            tsmi = CType(menustrip1.Items("Edit"), ToolStripMenuItem)
            With tsmi.DropDownItems
                .Add(menuEditUndo)
                .Add(menuEditCut)
                .Add(menuEditCopy)
                .Add(menuEditPaste)
                .Add(menuEditDelete)
                .Add(menuEditSelectAll)
            End With
            ' The edit-bar items are disabled right after being placed, before the Find item is
            ' appended.
            qsubEBarDisable()
            menufileFind = qfunInitializeToolStripItem(tsmi, "find", "&Find a value", "Find", True, "Find a value in a column when more than one record is listed", AddressOf mEditFind_click)

            tsmi = CType(menustrip1.Items("View"), ToolStripMenuItem)
            menuViewListViewPrefs = qfunInitializeToolStripItem(tsmi, "menuViewListViewPrefs", "&Font: Set list display style and size", "Settings", True, "Change the look of the list", AddressOf qsubmenuLVFontFamily_Click)
            ' Created with no handler; it serves as the parent of the five size items added below
            ' it.
            menuViewListViewFontSize = qfunInitializeToolStripItem(tsmi, "menuViewListViewPrefs", "Font: &Size only", "Settings", True, "Change font size only", Nothing)
            menuViewlistview6 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp6", msize6.Text, "", True, "", AddressOf ModColorFontSize6_Click)
            menuViewlistview7 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp7", msize7.Text, "", True, "", AddressOf ModColorFontSize7_Click)
            menuViewlistview8 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp8", msize8.Text, "", True, "", AddressOf ModColorFontSize8_Click)
            menuViewlistview9 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp9", msize9.Text, "", True, "", AddressOf ModColorFontSize9_Click)
            menuViewlistview10 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp10", msize10.Text, "", True, "", AddressOf ModColorFontSize10_Click)

            tsmi = CType(menustrip1.Items("Reports"), ToolStripMenuItem)
            menuReportsThisScreen = qfunInitializeToolStripItem(tsmi, "menuReportsThisScreen", "Report - &Print, sort options for this screen", "Reports", False, "Display the list for print and sort options", AddressOf btnf2_Click)
            menuReportsReportList = qfunInitializeToolStripItem(tsmi, "menuReportsReportList", "Reports - &Accounting Reports Listing", "Reports", False, "View a list of available reports for selecting", AddressOf btnf8_Click)
            ' When bmFASBGrossFees is set, menuReportsReportList is reassigned to the enabled Fees
            ' Distribution item. The Accounting Reports item added just before it stays in the
            ' dropdown.
            If bmFASBGrossFees Then
                menuReportsReportList = qfunInitializeToolStripItem(tsmi, "menuReportsReportList", "Reports - &Fees Distribution Report", "Reports", True, "Generate Fees Distribution Report as of Calendar Month", AddressOf btnFeesReport_Click)
            End If

            tsmi = CType(menustrip1.Items("Help"), ToolStripMenuItem)

            menuHelpTopics = qfunInitializeToolStripItem(tsmi, "menuhelptopics", "&Help Topics", "Help", True, "View Help screens", AddressOf WBarHelpFiles_Click)
            menuHelpEnlarge = qfunInitializeToolStripItem(tsmi, "menuhelpenlarge", "&Enlarge this screen's Help section", "Tips", True, "View Help section in a larger viewing area", AddressOf btnf1_Click)
            If Trim(smPricePageLink) <> "" Then
                tsmi.DropDownItems.Add("-")
                menuHelpPrices = qfunInitializeToolStripItem(tsmi, "menuhelpprices", "&Prices", "prices", True, "View price page", AddressOf qsubAboutHelp_Click)
                menuHelpEmail = qfunInitializeToolStripItem(tsmi, "menuhelpemail", "E&mail a question", "email", True, "How to send an email", AddressOf qsubAboutHelp_Click)
                menuHelpCall = qfunInitializeToolStripItem(tsmi, "menuhelpecall", "&Call us", "phone", True, "How to call us", AddressOf qsubAboutHelp_Click)
                tsmi.DropDownItems.Add("-")
            End If
            menuHelpAbout = qfunInitializeToolStripItem(tsmi, "menuhelpabout", "&About the software", "beltera", True, "Information about this software", AddressOf qsubAboutHelp_Click)

            ' The strip is added to the form's controls at the top, and the following layout is
            ' measured from its height.
            Me.Controls.Add(menustrip1)
            menustrip1.Top = 0
            menustrip1.Visible = True
            menustrip1.BringToFront()

            ' Offset equals strip height plus one; for example, a 24-pixel strip gives a 25-pixel
            ' offset.
            Dim iTopStart As Integer = menustrip1.Height + 1

            ' PanelScreens is placed absolutely below the strip, while the controls after it are
            ' shifted relative to their current Top.
            With PanelScreens
                .Top = iTopStart
                .Left = 0
            End With

            psubModColorBlueFade(Me, PanelScreens)

            ' Each control's Top is increased rather than set, so running this block a second time
            ' would push the controls down again.
            With Label8
                .Top += iTopStart
            End With
            With CBFontSize
                .Top += iTopStart
            End With
            With LabelFileName
                .Top += iTopStart
            End With
            With RTB1
                .Top += iTopStart
            End With
            With RTB2
                .Top += iTopStart
            End With
            With LabelClick
                .Top += iTopStart
            End With
            With DP1
                .Top += iTopStart
            End With
            With Label1
                .Top += iTopStart
            End With
            With Panel1
                .Top += iTopStart
            End With
        Else
            ' Without the strip, PanelScreens sits at the top-left corner and no controls are
            ' shifted.
            With PanelScreens
                .Top = 0
                .Left = 0
            End With

            psubModColorBlueFade(Me, PanelScreens)

            ' MainMenu1 is cleared before the merge, so only the menus built above remain.
            MainMenu1.MenuItems.Clear()
            MainMenu1.MergeMenu(mmMainMen)
        End If
    End Sub
    ''' <summary>
    ''' Builds a message around the import count and asks whether to show subtotals only. It saves
    ''' and redraws only when the answer changes the current setting. With a threshold of 100,000, a
    ''' count of 150,000 gets the advice but no caution, while 250,000 gets both.
    ''' </summary>
    Private Sub psubAskTotalsOnlyOption(ByVal icount As Integer)

        Dim smsg As String = smFeed
        ' The count line appears only for a positive count, so a call with 0 shows just the
        ' current setting and explanation.
        If icount > 0 Then
            smsg = smsg & _
                "Imported records count is " & Format(icount, "#,##0") & smFeed
            smsg += smFeed
        End If
        ' Advice is added only when the count exceeds dSubtotalsOnlyThresholdCount.
        If icount > dSubtotalsOnlyThresholdCount Then
            smsg = smsg & _
            "When importing a large number of records, the system operates more efficiently when set to ""SubTotals Only""." & smFeed

            smsg = smsg & _
                cmItalic & cmFont08 & "    The ""SubTotals Only"" setting can also be found and changed on the File menu dropdown." & smFeed
            smsg = smsg & _
            cmItalic & cmFont08 & "    Cancel button applies to this dialog.  Any import in progress will continue under the current setting." & smFeed
            smsg += smFeed

            ' The red caution is nested inside the threshold test, so it appears only when the
            ' count is above both the threshold and 200,000.
            If icount > 200000 Then
                smsg = smsg & _
                    cmBold & cmRed & "Caution:" & smFeed
                smsg = smsg & _
             "Importing more than 200,000 records without using ""SubTotals Only"" could, depending upon your system resources, the number of records imported and other factors, lead to computer memory issues." & smFeed
                smsg += smFeed
            End If

        End If
        smsg = smsg & _
            "The current ""SubTotals Only"" setting is:"
        If bAlwaysDoTotalsOnly = True Then
            smsg = smsg & _
                "     Yes" & smFeed
        Else
            smsg = smsg & _
                "     No" & smFeed
        End If
        smsg += smFeed

        smsg = smsg & "Yes = SubTotal Rows only." & smFeed         'dont show any records, just subtotals
        smsg = smsg & "      Records will not be displayed (a shorter list, faster to produce)." & smFeed
        smsg = smsg & "           Also minimizes or eliminates computer memory issues for very large files." & smFeed
        smsg = smsg & "      All records will be accounted for.  They just won't clutter the list with rows and rows of detail." & smFeed
        smsg = smsg & "           The system will still display the first record as a sample on the first row." & smFeed
        smsg += smFeed

        smsg = smsg & "      Auditing purposes:  Set this value to ""No""." & smFeed
        smsg = smsg & "           You'll be able to view these records and display a detail schedule for any of them." & smFeed
        smsg += smFeed

        smsg = smsg & "No = Not SubTotals only.  Display all records plus the general ledger SubTotal rows." & smFeed       'show all records
        smsg += smFeed
        smsg = smsg & "Please select a choice." & smFeed


        ' qfunMsgBox is given Yes/No/Cancel choices and returns "Y", "N" or "C". The padding
        ' widens the dialog.
        Dim sSubtotalsOnly As String =
            qfunMsgBox(smsg & qfunPadForBiggerMsgBox(400), "Display options", "YNC", "C", "")

        ' Cancel changes nothing; any import in progress keeps the current setting, as the message
        ' states.
        If sSubtotalsOnly = "C" Then Exit Sub
        'now branch on each option
        If sSubtotalsOnly = "Y" Then        'set not to display records, one row per general ledger
            ' Choosing Yes when already Yes returns without saving or redrawing RTB1.
            If bAlwaysDoTotalsOnly = True Then Exit Sub
            bAlwaysDoTotalsOnly = True
            ' The flag is saved before RTB1 is rebuilt, so the file and the displayed text agree.
            psubSetJVOption()
            psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text)
            Exit Sub
        ElseIf sSubtotalsOnly = "N" Then     'reset so individual rows of data are displayed
            ' No has an effect only when the current setting is Yes; otherwise it just returns.
            If bAlwaysDoTotalsOnly = True Then
                bAlwaysDoTotalsOnly = False
                psubSetJVOption()
                psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text)
            End If
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Opens FormPrintPrefs modally under a wait cursor, guarded by qsubLock("P"). The dialog is
    ''' shown only when imError is 0 after locking.
    ''' </summary>
    Private Sub psubPrintPrefs()
        Me.Cursor = Cursors.WaitCursor
        qsubLock("P")
        If imError = 0 Then
            ' The dialog is always disposed in Finally. The unlock and refresh run there too, each
            ' inside their own empty Catch.
            With New FormPrintPrefs
                Try
                    .ShowDialog(Me)
                Catch ex As System.Exception
                    Dim sError As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                    Dim source As String = "An error occurred trying to open (or while operating within) module: " & .Name & smFeed
                    ' Errors from showing or running the dialog are reported through
                    ' qsubInternalError, with the dialog's name included in the source text.
                    qsubInternalError(source, sError)
                Finally
                    .Dispose()
                    Try
                        Me.Refresh()
                        qsubUnLock("P")
                    Catch
                    End Try
                End Try
            End With
        End If
        ' Cursor movement and resetting the cursor run whether or not the dialog was shown.
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Prepares the screen's state in a fixed order. The SubTotals option is loaded before RTB1 is
    ''' built, and presets are loaded before samRecord is reallocated.
    ''' </summary>
    Private Sub psubInitialize()

        ' A blank custom code falls back to sFASBClientCode when that code is not blank.
        If smVALREREL310CustomCode = "" AndAlso sFASBClientCode <> "" Then
            smVALREREL310CustomCode = sFASBClientCode
        End If

        ' LabelF6 visibility follows the existence of the master files folder under the program's
        ' working folder. psubMyMainMenu reads this to enable "Import a Master File".
        Dim iM As String = qfunGetWorkingFolder(ModRENLAVO.smProgram) & "\" & smVALREREL310ExcelMasterFilesFolder
        If Directory.Exists(iM) Then
            LabelF6.Visible = True
        Else
            LabelF6.Visible = False
        End If

        ' Loads bAlwaysDoTotalsOnly before pfunRTB1Text is used for RTB1 below.
        psubGetJVOption()
        CBFontSize.Items.Clear()
        ' Offers font sizes "1" through "12", with "1" selected.
        For i As Integer = 1 To 12
            CBFontSize.Items.Add(CStr(i))
        Next i
        CBFontSize.Text = "1"

        DP1.Value = ModsetDP1toEndofMonth()

        LabelCopyRow.Visible = False
        TboxCopyRow.Visible = False

        ' Sizes RTB2 so its bottom lines up with RTB1's bottom. For example, RTB1 at top 50 with
        ' height 400 and RTB2 at top 80 gives RTB2 a height of 370, ending at 450.
        With RTB2
            .Height = RTB1.Height - (RTB2.Top - RTB1.Top)
            .BringToFront()
        End With

        psubModDocCreateRichTextBox(RTB2, True, pfunRTB2TextOnOpening)

        psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text)

        psubRefreshInput()

        ' ReDim without Preserve allocates a new array of imMaxFields + 1 elements, all Nothing;
        ' only element 0 is then set to a space.
        ReDim samRecord(imMaxFields)
        samRecord(0) = " "

        ' Runs after the ReDim, so the samRecord(14) it sets goes into the new array.
        psubSetLV1ColumnNames()
    End Sub
    ''' <summary>
    ''' Reads the "SubTotals only" section of sJVFileName. bAlwaysDoTotalsOnly becomes True only
    ''' when element 1 is "2". A missing file, a short list or any exception leaves it False.
    ''' </summary>
    Private Sub psubGetJVOption()

        Dim a As New ArrayList
        sJVChoice = "1"

        a = New ArrayList
        bAlwaysDoTotalsOnly = False
        Try
            a = modDataFunReadAnyFileNew(sJVFileName, "SubTotals only")
            ' An empty result is replaced with a single "1", so Count is 1 and the element 1 test
            ' is skipped.
            If a.Count = 0 Then
                a.Add("1")
            End If
            sJVChoice = "1"

            Try
                If a.Count > 1 Then
                    If CStr(a(1)) = "2" Then
                        bAlwaysDoTotalsOnly = True
                    Else
                        bAlwaysDoTotalsOnly = False
                    End If
                End If
            Catch ex As System.Exception

            End Try
        Catch
        End Try

        sJVChoice = "1"

    End Sub
    ''' <summary>
    ''' Writes a two-element list: sJVChoice ("1"), then "1" for all detail or "2" for subtotals
    ''' only. Element 1 is what psubGetJVOption reads back; failures to save are ignored.
    ''' </summary>
    Private Sub psubSetJVOption()
        sJVChoice = "1"
        Try
            Dim a As New ArrayList
            a.Add(sJVChoice)
            If bAlwaysDoTotalsOnly = False Then
                a.Add("1")      'original setting, all detail is displayed, no summary
            Else
                a.Add("2")      'just summary info, no detail listings
            End If
            modDatasubSaveAnyFile(sJVFileName, "SubTotals Only", a, True)
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Loads the saved input presets when the presets file exists. It sets the radio buttons and
    ''' the expense sign flag, then shows samRecord(2) in TboxCopyRow.
    ''' </summary>
    Private Sub psubRefreshInput()

        If File.Exists(smVALRERELPresets) Then
            Try
                ' Only the first entry of the "Input Data" section is unpacked. samRecord elements
                ' 3 and 4 are read after modUnpack runs.
                modUnpack(CStr(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0)))
                mMenuRefresh.Enabled = True
                ' "F" in element 3 selects RB6; any other value selects RB1.
                If samRecord(3) = "F" Then
                    RB6.Checked = True
                Else
                    RB1.Checked = True
                End If
                ' Only "F" turns negative display off, so a blank or missing value leaves it True.
                If samRecord(4) = "F" Then  'default is True
                    bDisplayExpenseAsNegative = False
                Else
                    bDisplayExpenseAsNegative = True
                End If
            Catch
            End Try
        Else
            ' With no presets file, element 2 defaults to "1" and RB1 is selected;
            ' bDisplayExpenseAsNegative keeps its current value.
            samRecord(2) = "1"
            RB1.Checked = True
        End If

        ' Called in both branches, once the expense flag has been decided.
        psubIsExpenseNegative()

        TboxCopyRow.Text = samRecord(2)

    End Sub
    ''' <summary>
    ''' Sets ListView1 headers from the stored header strings, clears the list, and loads report
    ''' widths only before the form is marked loaded. It also sets samRecord(14) to "1" and clears
    ''' bFASBZERORATEOKAY.
    ''' </summary>
    Private Sub psubSetLV1ColumnNames()

        'headers here
        samRecord(14) = "1"
        bFASBZERORATEOKAY = False

        ' Requires ListView1 to have at least 12 columns, since index 11 is assigned.
        With ListView1
            .Columns(6).Text = sPrincipal
            .Columns(8).Text = sPurchase
            .Columns(9).Text = sMature
            .Columns(11).Text = sPD
        End With
        ' When loan fees replace principal, columns 6 and 7 become "Payment" and "Interest",
        ' overriding the column 6 text just set.
        If ModFASB.bmFASBLoanFeesAreInsteadPrincipal Then
            ListView1.Columns(6).Text = "Payment"
            ListView1.Columns(7).Text = "Interest"
        End If

        ' Items are cleared through the invoke helper, leaving only the headers.
        ModInvokeDelegates.ModInvokeListViewItemsClear(ListView1)

        ' Width loading uses report number 1 and is skipped once bIAmLoaded is True.
        If bIAmLoaded = False Then
            imRVWidthReportNumber = 1
            modLVsubgetReportWidths(ListView1)
        End If

    End Sub


End Class
