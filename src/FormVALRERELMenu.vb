' Shows a menu of calculation screens as a list view built from the three-character codes in
' smVALRERELGroups, with optional demo instructions, header rows read from a file, and licence or
' expiry rows, and opens the screen for the row the user picks. Load builds the main menu, then
' psubInitialize fills the list; a double click or Enter goes through psubOkayToView to
' psubOpenTheForm. psubOpenTheForm turns the row's number column into a screen choice plus many
' module-wide flags, calls qfunOpenAForm, and then puts those flags back. List column widths are
' read in psubInitialize and saved in the Closed handler under the same report number 1 and choice
' "0" pair. When the groups string holds exactly one code, Load opens that screen at once and then
' ends the application.
Imports System.Drawing.Color

''' <summary>
''' The menu form keeps little state of its own; most of what it reads and writes lives in
''' module-wide variables (smVALRERELGroups, ModDocVALREREL.smUSCchoice, the bm flags), so the order
''' in which Load, psubInitialize and psubOpenTheForm run matters.
''' </summary>
Public Class FormVALRERELMenu

    ''' <summary>
    ''' Menu item whose click runs psubUserPrefs; it is built with the form.
    ''' </summary>
    Dim mUserPrefs As New MenuItem("&User Preferences", New EventHandler(AddressOf psubUserPrefs))
    ''' <summary>
    ''' Captured from bmUseUserFiles when the form is constructed, so the Closed handler can put the
    ''' module-wide setting back however it changed while the form was open.
    ''' </summary>
    Dim bIWasUserPrefs As Boolean = bmUseUserFiles

    ''' <summary>
    ''' Copy of iMyFormHeight taken during Load.
    ''' </summary>
    Dim iKeepMyFormHeight As Integer
    ''' <summary>
    ''' Holds LabelF1 and LabelF4; built in Load and passed to ModForm.qsubMoveCursor after load,
    ''' after quick help and after each opened screen returns, so it must be built before any of
    ''' those run.
    ''' </summary>
    Dim alMoveCursorArray As ArrayList
#Disable Warning IDE0052 ' Remove unread private members
    ''' <summary>
    ''' Set True only at the end of Load, after the list has been filled and sized.
    ''' </summary>
    Private bIAmLoaded As Boolean = False
#Enable Warning IDE0052 ' Remove unread private members
    ''' <summary>
    ''' Three-character demo code taken from the front of smVALRERELGroups with letter O turned into
    ''' zero. It selects the demo instruction text, the extra F1 help line and the page
    ''' LinkLabel1_Click opens; the renewal branch of psubInitialize can overwrite it with
    ''' smRenewalPricePage.
    ''' </summary>
    Dim sDemoPriceCode As String = ""
#Disable Warning IDE0052 ' Remove unread private members
    ''' <summary>
    ''' Header file name carries the company number, so company 3 reads "USCmenulabels3.txt". It is
    ''' read in psubInitialize only when ModCustomer.bmWeb is False.
    ''' </summary>
    Dim sMenuHeaderFileName As String = "USCmenulabels" & imCompanyNumber & ".txt"
#Enable Warning IDE0052 ' Remove unread private members
    ''' <summary>
    ''' One entry per line of the header file; an "M" code with two digits nn shows entry nn - 1, so
    ''' "M01" shows the first line. Stays empty when the file is not read.
    ''' </summary>
    Dim alMenuHeaderArray As New ArrayList
    ''' <summary>
    ''' The list row currently being built; psubInitialize reuses it for every row, so each branch
    ''' must assign a new ListViewItem before the row is added.
    ''' </summary>
    Dim filler As ListViewItem
    ''' <summary>
    ''' Index of the chosen list row; -1 until psubOkayToView or the hot-key start sets it.
    ''' psubOpenTheForm reads the number column only when it is 0 or more.
    ''' </summary>
    Dim irow As Integer = -1

    Private bWasFileSorted As Boolean = False
    ''' <summary>
    ''' Cleared in psubInitialize and again when the form closes.
    ''' </summary>
    Private bIsSortingAllowed As Boolean = False

    Dim aSortFiller As ArrayList
    Dim sFN As String = ""

    Dim iWasLastSortColumn As Integer = -1
    Dim sWasSortUporDown As String = ""
    Dim iSortColumns As Integer = 0

    Dim alids As ArrayList


    ''' <summary>
    ''' Builds a new MainMenu with File, View and Help entries and swaps it into the form's
    ''' MainMenu1. The File caption is copied from the first item of ModForm.MainMenu1, while its
    ''' sub-items are created here with handlers bound to this form.
    ''' </summary>
    Private Sub psubMyMainMenu()
        Dim Main1 As New MainMenu()
        With Main1.MenuItems
            .Add(ModForm.MainMenu1.MenuItems(0).Text) 'tried usercontrols native main menu but could not get event handlers to reattach. 
            ' Count - 1 addresses the top-level item added just above, so the following sub-items
            ' land under File; the same pattern repeats for View and Help.
            With Main1.MenuItems(Main1.MenuItems.Count - 1).MenuItems
                .Add("&Print preferences", New EventHandler(AddressOf PrintPrefs_Click))
                .Add("-")
                .Add("E&xit", New EventHandler(AddressOf btnEscape_Click))
                ' The marketing entries appear only when bmMarketing is set; "Marketing ...." has
                ' no handler and acts as a caption above the clickable entry.
                If bmMarketing Then
                    .Add("-")
                    .Add("Marketing ....")
                    .Add("&Marketing Screen", New EventHandler(AddressOf psubShowMarketing_click))
                End If
            End With
            .Add("&View")
            With Main1.MenuItems(Main1.MenuItems.Count - 1).MenuItems
                .Add("&Font: Set display style and size", New EventHandler(AddressOf qsubmenuLVFontFamily_Click))
                Dim mSize As New MenuItem("Font: &Size only")
                ' ModColor fills mSize with the font size items; the first of them is then removed
                ' before mSize is added under View.
                ModColor.pfunModColorGetViewMenuFonts(mSize)
                mSize.MenuItems.RemoveAt(0)
                .Add(mSize)
            End With
            .Add("&Help")

            With Main1.MenuItems(Main1.MenuItems.Count - 1).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")
                .Add(WBarAbout)
            End With

        End With
        ' Clearing before the merge keeps the form from showing old and new entries side by side
        ' if the menu is rebuilt.
        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(Main1)

    End Sub

    ''' <summary>
    ''' Builds the menu rows from smVALRERELGroups, read as three-character codes. A leading "D" marks a
    ''' demo: its first three characters are the demo price code and are removed before the loop.
    ''' Example: "D72072472" gives demo code "D72", then rows for "072" and "472".
    ''' </summary>
    Private Sub psubInitialize()

        Dim numdocs As Integer = moddata.iaFLen(9)

        ' Slots 1 to 5 of smXAPPFileNames each get three fields joined by cmChar: a name, "90" and
        ' an S code. Slot 1 uses a fixed label and slots 2 to 5 take saFName entries 13, 14, 15
        ' and 17.
        smXAPPFileNames(1) = "General Ledger Number" & cmChar & "90" & cmChar & "S80"
        smXAPPFileNames(2) = saFName(13) & cmChar & "90" & cmChar & "S81"
        smXAPPFileNames(3) = saFName(14) & cmChar & "90" & cmChar & "S82"
        smXAPPFileNames(4) = saFName(15) & cmChar & "90" & cmChar & "S83"
        smXAPPFileNames(5) = saFName(17) & cmChar & "90" & cmChar & "S84"
        bmTakeOddAmountAtEnd = False
        ' Cleared before the header file is read so the width lookup below starts from a known
        ' choice.
        ModDocVALREREL.smUSCchoice = ""
        ' When bmWeb is True the header array stays empty, so any "M" row that follows gets no
        ' header text.
        If ModCustomer.bmWeb = False Then alMenuHeaderArray = modDataFunReadAnyFile(sMenuHeaderFileName, "VALREREL Menu Headers")

        ' Folder path kept in ModDocVALREREL for the screens opened later from this menu.
        ModDocVALREREL.smVALRERELFilePath = modfungetVALRERELUserFolderpath()
        bIsSortingAllowed = False
        ' The list is emptied through ModInvokeDelegates before any row is added, so a rebuild
        ' does not append to old rows.
        ModInvokeDelegates.ModInvokeListViewItemsClear(ListView1)
        imRVWidthReportNumber = 1
        ' Report number 1 with choice "0" makes modLVsubgetReportWidths work on this menu's own
        ' list widths. Both are reset right after so that no screen inherits them.
        ' FormVALRERELMenu_Closed saves the widths under the same pair.
        ModDocVALREREL.smUSCchoice = "0" 'no matter what it will adjust a  width to the current font size
        ModListView.modLVsubgetReportWidths(ListView1)
        imRVWidthReportNumber = 0

        ModDocVALREREL.smUSCchoice = ""

        Dim sDemoText As String = ""

        Dim i1 As Integer = 0
        Dim sVALRERELSectionName As String = ""
        Dim sDescription As String = ""
        Dim sMethod As String = ""

        Dim sVALRERELSectionNo As String = ""

        Dim bIChangedCase As Boolean = False

        Dim color1 As Color = White
        Dim bDemoCodeWasTaken As Boolean = True

        ' In upload mode a blank custom upload create setting defaults to "EXC" before any screen
        ' can read it.
        If bmUpload AndAlso Trim(ModCustomer.smSSJournalCustomUploadCreate) = "" Then ModCustomer.smSSJournalCustomUploadCreate = "EXC"

        ' smVALRERELGroups must not be empty here, because Substring(0, 1) throws on an empty string. A
        ' "D" prefix also needs at least three characters.
        If UCase(smVALRERELGroups.Substring(0, 1)) = "D" Then
            ' A "D99" prefix turns off bmVALREREL10BiWeeklyIsOkay; other prefixes leave it as it
            ' was.
            If UCase(smVALRERELGroups.Substring(0, 3)) = "D99" Then
                bmVALREREL10BiWeeklyIsOkay = False
            End If
            ' For a short-file build the demo code chooses which instruction text, position and
            ' size LblDemo gets. Codes not listed in the Select leave LblDemo untouched.
            If bShortFile Then
                ' Letter O is read as zero, so a prefix typed as "DO4" is treated as "D04".
                sDemoPriceCode = smVALRERELGroups.Substring(0, 3).Replace("O", "0")
                Select Case sDemoPriceCode
                    Case "D71"
                        LblDemo.Text = " Thank you for trying our Calculator software" & smFeed
                        LblDemo.Text += smFeed
                        LblDemo.Text += " Double click the above to open the Calculator screen." & smFeed
                        LblDemo.Text += smFeed
                        LblDemo.Text += "To order the Calculator, click the ""Prices, how to order"" page link in the upper left corner." & smFeed
                        With LblDemo
                            .Left = 100
                            .Top = 200
                            .Height = 120
                            .Width = 650
                            .Visible = True
                            .BringToFront()
                        End With
                    ' Each case below builds the label text line by line with smFeed between
                    ' lines, then places LblDemo by fixed pixel values and brings it in front of
                    ' the list.
                    Case "D72"
                        LblDemo.Text = " Thank you for trying our software" & smFeed
                        LblDemo.Text += smFeed
                        LblDemo.Text += " Double click one of the above to open a File Import screen." & smFeed
                        LblDemo.Text += " After opening:" & smFeed
                        LblDemo.Text += "      Click the ""Open Excel F7"" icon  (bonds can be imported from other types of spreadsheets, too)" & smFeed
                        LblDemo.Text += "           Import an Excel worksheet containing sample bonds (supports Excel 2003, 2007, 2010 ....)" & smFeed
                        LblDemo.Text += "                Fixed rate, convertible, callable, zero rate, variable rate, partial sales, early redemptions ...." & smFeed
                        LblDemo.Text += "           The same files are applicable for both Constant Yield Effective Interest Method and Straight Line Method)" & smFeed
                        LblDemo.Text += "           Double click a bond record to view a premium and discount amortization schedule." & smFeed
                        LblDemo.Text += smFeed
                        LblDemo.Text += " For an overview or answers to specific questions, please call Customer Support at 1-800-555-0100 (Eastern time) " & smFeed
                        With LblDemo
                            .Left = 100
                            .Top = 240
                            .Height = 220
                            .Width = 650
                            .Visible = True
                            .BringToFront()
                        End With
                    Case "D17", "XXXD10", "D18"
                        LblDemo.Text = " Thank you for trying our software   (click ""View"" at top of screen to change font size)" & smFeed
                        LblDemo.Text += smFeed
                        LblDemo.Text += " Double click the menu choice to open the File Import screen." & smFeed
                        LblDemo.Text += " After opening the File Import screen:" & smFeed
                        LblDemo.Text += "      Click the Excel icon to import the demo worksheet records." & smFeed
                        LblDemo.Text += "      Calculate records as of any month by changing the calendar month." & smFeed
                        LblDemo.Text += "           Double click a record to view a lifetime amortization schedule." & smFeed
                        LblDemo.Text += "      Run reports:" & smFeed
                        LblDemo.Text += "           Trial Balance subsidiary listing" & smFeed
                        LblDemo.Text += "           Journal Voucher debit and credit column posting source document" & smFeed
                        LblDemo.Text += "           General Ledger posting file - copy and paste to Excel (the software supports any upload format)" & smFeed
                        LblDemo.Text += smFeed
                        LblDemo.Text += " For an overview on how the software operates, please call Customer Support at 1-800-555-0100 (Eastern time) " & smFeed
                        With LblDemo
                            .Left = 100
                            .Top = 240
                            .Height = 220
                            .Width = 650
                            .Visible = True
                            .BringToFront()
                        End With
                    Case "D61", "D62", "D63"
                        LblDemo.Text = " Thank you for trying our software." & smFeed
                        LblDemo.Text += smFeed
                        LblDemo.Text += " Double click one of the above to open the File Import screen." & smFeed
                        LblDemo.Text += " After opening the File Import screen:" & smFeed
                        LblDemo.Text += "      Click the Excel icon." & smFeed
                        LblDemo.Text += "           Open the Excel worksheet containing demo records (supports Excel 2003, 2007, 2010 ....)." & smFeed
                        LblDemo.Text += "                Highlight entire worksheet by clicking the worksheet upper left corner." & smFeed
                        LblDemo.Text += "           Copy entire worksheet." & smFeed
                        LblDemo.Text += "           Click the Paste icon on the File import screen." & smFeed
                        LblDemo.Text += "      Calculate records as of any month by changing the calendar month." & smFeed
                        LblDemo.Text += "           Double click a record to view a lifetime amortization schedule." & smFeed
                        LblDemo.Text += smFeed
                        LblDemo.Text += " For an overview on how the software operates, please call Customer Support at 1-800-555-0100 " & smFeed
                        With LblDemo
                            .Left = 100
                            .Top = 240
                            .Height = 190
                            .Width = 650
                            .Visible = True
                            .BringToFront()
                        End With
                    Case "D40"
                        sDemoText = " Thank you for trying our software   (click ""View"" at top of screen to change font size)" & smFeed
                        sDemoText += "To operate:" & smFeed
                        sDemoText += "     Double click the menu item to open the file import screen." & smFeed
                        sDemoText += "     Then click the Excel icon to import a worksheet with sample demo records." & smFeed
                        sDemoText += "     After importing demo records, you can:" & smFeed
                        sDemoText += "          Double click a record to view a fee recognition schedule." & smFeed
                        sDemoText += "          Click the Reports icon to generate reports." & smFeed
                        sDemoText += smFeed
                        sDemoText += " You can then change data in a demo record or" & smFeed
                        sDemoText += "      add one of your records to Excel and repeat the process." & smFeed
                        sDemoText += smFeed
                        sDemoText += " For an overview on how the software operates, please call Customer Support at 1-800-555-0100 (Eastern time) " & smFeed
                        LblDemo.Text = sDemoText
                        With LblDemo
                            .Left = 90
                            .Top = 150
                            .Height = 260
                            .Width = 680
                            .Visible = True
                            .BringToFront()
                        End With

                    ' The three codes share one text; the label sits at Top 350, lower than the
                    ' other cases.
                    Case "D14", "D15", "D16"
                        LblDemo.Text = " Thank you for trying our software   (click ""View"" at top of screen to change font size)" & smFeed
                        LblDemo.Text += "     Import accounting records from Excel worksheets." & smFeed
                        LblDemo.Text += smFeed
                        LblDemo.Text += " To operate the demo, please" & smFeed
                        LblDemo.Text += " Double click an amortization method to open the import screen." & smFeed
                        LblDemo.Text += "      Then click the Excel icon to import and calculate records." & smFeed
                        LblDemo.Text += "      To calculate for a different accounting period, change the calendar." & smFeed
                        LblDemo.Text += "      Edit, add to Excel records and import a file again." & smFeed
                        LblDemo.Text += "      Run reports:" & smFeed
                        LblDemo.Text += "           Trial Balance subsidiary listing" & smFeed
                        LblDemo.Text += "           Journal Voucher debit and credit column posting source document" & smFeed
                        LblDemo.Text += "           General Ledger posting file - copy and paste to Excel" & smFeed
                        LblDemo.Text += smFeed
                        LblDemo.Text += " For an overview on how the software operates, please call Customer Support at 1-800-555-0100 (Eastern time) " & smFeed
                        LblDemo.Text += smFeed
                        With LblDemo
                            .Left = 90
                            .Top = 350
                            .Height = 260
                            .Width = 680
                            .Visible = True
                            .BringToFront()
                        End With

                    Case "DSL"
                        LblDemo.Text = " Thank you for trying our software   (click ""View"" at top of screen to change font size)" & smFeed
                        LblDemo.Text += "     Import accounting records from Excel worksheets." & smFeed
                        LblDemo.Text += "     The software amortizes accounting records for any month." & smFeed
                        LblDemo.Text += smFeed
                        LblDemo.Text += " To operate the demo, please" & smFeed
                        LblDemo.Text += " Double click the amortization method to open the import screen." & smFeed
                        LblDemo.Text += "      Then click the Excel icon to import and calculate records." & smFeed
                        LblDemo.Text += "      To calculate for a different accounting period, change the calendar date range." & smFeed
                        LblDemo.Text += "      Edit, add to Excel records and import a file again." & smFeed
                        LblDemo.Text += "      Run reports:" & smFeed
                        LblDemo.Text += "           Trial Balance subsidiary listing" & smFeed
                        LblDemo.Text += "           Journal Voucher debit and credit column posting source document" & smFeed
                        LblDemo.Text += "           General Ledger posting file - copy and paste to Excel" & smFeed
                        LblDemo.Text += smFeed
                        LblDemo.Text += smFeed
                        With LblDemo
                            .Left = 90
                            .Top = 300
                            .Height = 260
                            .Width = 580
                            .Visible = True
                            .BringToFront()
                        End With
                    Case "D20"
                        LblDemo.Text = " Thank you for trying our software   (click ""View"" at top of screen to change font size)" & smFeed
                        LblDemo.Text += "     Import accounting records from Excel worksheets." & smFeed
                        LblDemo.Text += "     The software amortizes accounting records from any date to a date." & smFeed
                        LblDemo.Text += smFeed
                        LblDemo.Text += " To operate the demo, please" & smFeed
                        LblDemo.Text += " Double click the amortization method to open the import screen." & smFeed
                        LblDemo.Text += "      Then click the Excel icon to import and calculate records." & smFeed
                        LblDemo.Text += "      To calculate for a different accounting period, change the calendar dates or days to calculate." & smFeed
                        LblDemo.Text += "      Add to Excel records and import a file again." & smFeed
                        LblDemo.Text += "      Run reports:" & smFeed
                        LblDemo.Text += "           Trial Balance subsidiary listing" & smFeed
                        LblDemo.Text += "           Journal Voucher debit and credit column posting source document" & smFeed
                        LblDemo.Text += "           General Ledger posting file - copy and paste to Excel" & smFeed
                        LblDemo.Text += smFeed
                        LblDemo.Text += smFeed

                        With LblDemo
                            .Left = 90
                            .Top = 300
                            .Height = 260
                            .Width = 580
                            .Visible = True
                            .BringToFront()
                        End With
                    Case "xxxxD10"
                        LblDemo.Text = " Thank you for trying our software." & smFeed
                        LblDemo.Text += smFeed
                        LblDemo.Text += " Double click one of the above to open the screen." & smFeed
                        LblDemo.Text += " After opening the File import screen:" & smFeed
                        LblDemo.Text += "      Click the Excel icon." & smFeed
                        LblDemo.Text += "           Open the Excel worksheet containing demo records." & smFeed
                        LblDemo.Text += "                View Excel comments by placing the cursor over a red triangle." & smFeed
                        LblDemo.Text += "           Copy the entire worksheet, then paste to this software." & smFeed
                        LblDemo.Text += "      Calculate records as of any month by changing the calendar month." & smFeed
                        LblDemo.Text += "           Double click a record to open Calculator screen and view lifetime amortization." & smFeed
                        With LblDemo
                            .Left = 100
                            .Top = 200
                            .Height = 160
                            .Width = 650
                            .Visible = True
                            .BringToFront()
                        End With
                        ' LabelOmnibus is placed 50 pixels below the bottom of LblDemo, so with
                        ' Top 200 and Height 160 its top is 410.
                        LabelOmnibus.Text = "If your portfolio consists of loans at a package level, such as syndicated loans, MBS, LSBO, purchased or grouped originations, you might instead want to evaluate our Omnibus software demo."
                        With LabelOmnibus
                            .Left = LblDemo.Left
                            .Top = LblDemo.Top + LblDemo.Height + 50
                            .Height = 60
                            .Width = 400
                            .Visible = True
                            .BringToFront()
                        End With
                    ' Shared by the three listed codes; the allocation lines are added only when
                    ' bmAllocate is set.
                    Case "DBD", "D12", "D04" 'private placement
                        LblDemo.Text = " Thank you for trying our software." & smFeed
                        LblDemo.Text += smFeed
                        LblDemo.Text += " Double click one of the above to open the screen." & smFeed
                        LblDemo.Text += " After opening a File import screen:" & smFeed
                        LblDemo.Text += "      Click the Excel icon." & smFeed
                        LblDemo.Text += "           Import one of several Excel worksheets containing sample bond records." & smFeed
                        LblDemo.Text += "           (the same files are applicable for both Effective Interest Method and Straight Line Method)" & smFeed
                        LblDemo.Text += smFeed
                        LblDemo.Text += "      Calculate records as of any month by changing the Calendar to a prior or future month." & smFeed
                        LblDemo.Text += "           Use the drop down ""Months"" box to span months and calculate a period that begins in the Calendar month:" & smFeed
                        LblDemo.Text += "                Select ""3"" to calculate a Quarter.  Or ""12"" to calculate an entire year." & smFeed
                        LblDemo.Text += "                Ex:  To calculate an entire year, set Calendar to ""Jan, yyyy"" (or any beginning month) and Months to ""12""" & smFeed
                        LblDemo.Text += "           Double click a bond record to view a lifetime amortization schedule." & smFeed
                        LblDemo.Text += smFeed
                        LblDemo.Text += " For an overview or answers to specific questions, please call Customer Support at 1-800-555-0100 (Eastern time) " & smFeed
                        ' Four extra lines about allocation methods are appended; the label height
                        ' grows by 80 further down to fit them, so 260 becomes 340.
                        If bmAllocate Then
                            LblDemo.Text += " To allocate monthly recognition to cost and revenue centers," & smFeed
                            LblDemo.Text += "      Place our sample Allocation Method ""EMP"" on a row in Excel column ""P&&L Accounts""." & smFeed
                            LblDemo.Text += "      Accounting reports will replace ""EMP"" with cost/revenue centers assigned to that Method." & smFeed
                            LblDemo.Text += "           Allocation Methods can also be edited from the opened screen." & smFeed
                        End If
                        With LblDemo
                            .Left = 100
                            .Top = 300
                            Select Case sDemoPriceCode
                                Case "D05"
                                    .Top = 400 'because of demo description tool seems to need it
                            End Select
                            .Height = 260
                            If bmAllocate Then .Height += 80
                            .Width = 650
                            .Visible = True
                            .BringToFront()
                        End With
                End Select
            ElseIf ModCustomer.smExpirationDate <> "12/31/2199" Then
                sDemoPriceCode = smVALRERELGroups.Substring(0, 3).Replace("O", "0")
                Select Case sDemoPriceCode
                    Case "D99", "DR8", "D05", "D12", "D04", "D72", "D10", "D40"
                        With LinkLabel1
                            LabelF1.Visible = False
                            .Left = LabelF1.Left
                            .Top = LabelF1.Top
                            .Visible = True
                            .BringToFront()
                        End With
                End Select
            End If
            ' An annual licence hides the link whichever branch above showed it.
            If bmThisIsAnAnnualLicense Then LinkLabel1.Visible = False


            ' The module-wide string itself is shortened, so from here on smVALRERELGroups holds
            ' only row codes and the demo prefix is gone for any later reader.
            sVALRERELSectionName = smVALRERELGroups.Substring(3)
            smVALRERELGroups = sVALRERELSectionName
            sVALRERELSectionName = ""
        End If

        ' A groups string that held only a demo prefix leaves nothing to list, and the method
        ' returns before the licence and expiry rows are added.
        If Trim(smVALRERELGroups) = "" Then Exit Sub
        Dim sImportT As String = "Import a file" 'Excel,Works,OtherPrograms, Open Excel F7

        ' Reads the string three characters at a time, so its length must be a multiple of 3; a
        ' shorter last piece makes Substring throw, and no handler surrounds the loop. For
        ' "072472", i1 takes the values 0 and 3.
        For i1 = 0 To Len(smVALRERELGroups) - 1 Step 3
            ' Every per-row value is reset at the top of each pass so nothing from the previous
            ' code leaks into the next row.
            sImportT = "Import a file"
            sVALRERELSectionNo = ""
            bIChangedCase = False

            sVALRERELSectionName = ""
            sVALRERELSectionNo = ""
            sDescription = ""
            sMethod = ""

            Dim sGroupCode As String = smVALRERELGroups.Substring(i1, 3)

            ' "SSS" adds a separator row whose four columns are all empty.
            If UCase(sGroupCode) = "SSS" Then
                filler = New ListViewItem(sVALRERELSectionName)
                With filler.SubItems
                    .Add(sDescription)
                    .Add(sMethod)
                    .Add(sVALRERELSectionNo)
                End With
            ElseIf UCase(sGroupCode.Substring(0, 1)) = "M" Then
                filler = New ListViewItem(sVALRERELSectionName)
                With filler.SubItems
                    .Add(sDescription)
                    .Add(sMethod)
                    .Add(sVALRERELSectionNo)
                End With

                Try
                    ' The two characters after "M" are the 1-based line number, so "M03" shows
                    ' alMenuHeaderArray(2). Non-digits such as "MAB" make CInt throw, and the
                    ' empty Catch keeps the blank four-column row.
                    Dim iHeaderNumber As Integer = CInt(sGroupCode.Substring(1, 2))
                    ' A number greater than the header count replaces the row with a bare item
                    ' that has no subitems. "M00" passes this test but index -1 throws, leaving
                    ' the blank four-column row.
                    If iHeaderNumber <= alMenuHeaderArray.Count Then
                        filler.SubItems(2).Text = CStr(alMenuHeaderArray(iHeaderNumber - 1))
                        sMethod = Trim(filler.SubItems(2).Text)
                        ' Header text longer than 10 characters that starts with "PRICE" is split
                        ' on colons across the first three columns. For "PRICE:Annual:Per user",
                        ' column 0 gets "PRICE", column 1 "Annual" and column 2 "Per user"; fewer
                        ' than three parts leaves the whole text in column 2.
                        If Len(sMethod) > 10 AndAlso UCase(sMethod).Substring(0, 5) = "PRICE" Then
                            Try
                                Dim saParts() As String = Split(sMethod, ":", -1, CompareMethod.Text)
                                If UBound(saParts, 1) > 1 Then
                                    filler.SubItems(0).Text = Trim(saParts(0))
                                    filler.SubItems(1).Text = Trim(saParts(1))
                                    filler.SubItems(2).Text = Trim(saParts(2))
                                End If
                            Catch
                            End Try
                        End If
                        ' Lets each subitem of the header row keep its own style instead of the
                        ' row's.
                        filler.UseItemStyleForSubItems = False
                    Else
                        filler = New ListViewItem(sVALRERELSectionName)
                    End If
                Catch
                End Try

            Else
                ' Default description for codes not listed below; their section name stays empty.
                sDescription = "Calculator"

                ' Maps the code to a section name and description; a code matching no case keeps
                ' "Calculator" and an empty section.
                Select Case UCase(sGroupCode)

                    Case "500"
                        sDescription = "Import Excel file"
                        sVALRERELSectionName = "FASB 91"

                    Case "501"
                        sDescription = "Import Excel file"
                        sVALRERELSectionName = "FASB"

                    Case "502", "584"
                        sDescription = "Import a file"
                        sVALRERELSectionName = "FASB"

                    Case "001", "002", "003"
                        sVALRERELSectionName = "FASB 91"
                        sDescription = "Loan calculator"

                    Case "005", "055", "056", "052", "054", "041", "071", "171", "271", "471"
                        sVALRERELSectionName = "Effective interest method"
                        sDescription = "Bond calculator"

                    Case "065"
                        sDescription = "Accounting tool"
                        sVALRERELSectionName = "Create posting file"

                    Case "081", "083"
                        sVALRERELSectionName = "FASB 91"
                        sDescription = "Calculator"

                    Case "058"
                        sVALRERELSectionName = "FASB 91"
                        sDescription = "Import a record"

                    Case "059"
                        sVALRERELSectionName = "FASB 91"
                        sDescription = "Import a record"
                    Case "009", "010", "011", "109", "110", "111", "209", "210", "211", "080", "082", "310", "311", "084", "141"
                        sVALRERELSectionName = "FASB 91"
                        sDescription = sImportT
                        ' Every code here ends with "Import Excel file" except "310" and "311",
                        ' which get "Import a file".
                        Select Case UCase(sGroupCode)
                            Case "009", "010", "011", "109", "110", "111", "209", "210", "211"
                                sDescription = "Import Excel file"
                            Case "080", "082"
                                sDescription = "Import Excel file"
                            Case "310", "311"
                                sDescription = "Import a file"
                            Case Else
                                sDescription = "Import Excel file"
                        End Select
                    Case "013", "053", "044", "045", "035", "072", "073", "074", "472", "572", "574", "473"
                        sVALRERELSectionName = "Effective interest method"
                        sDescription = sImportT
                    Case "573"
                        sVALRERELSectionName = "Compound interest"
                        sDescription = sImportT
                    Case "172"
                        sVALRERELSectionName = "Effective interest method"
                        sImportT = "Import a file"
                        sDescription = Trim(sImportT) & ", Cash Basis reporting"
                    Case "040", "140"
                        sVALRERELSectionName = "FASB 91"
                        sDescription = "Import Excel file"
                    Case "006"
                        sVALRERELSectionName = "SYD, rule 78's"
                        sDescription = "Accounting calculator"
                    Case "007", "060"
                        sVALRERELSectionName = "Straight line"
                        sDescription = "Accounting calculator"
                    Case "008"
                        sVALRERELSectionName = "Straight line"
                        sDescription = "Accounting calculator"
                    Case "004", "057", "051", "048", "042", "076", "176", "276"
                        sVALRERELSectionName = "Straight line"
                        sDescription = "Bond calculator"
                    Case "480", "481"
                        sVALRERELSectionName = "Straight line"
                        sDescription = "Bond calculator"
                    Case "482", "483", "484"
                        sVALRERELSectionName = "Straight line"
                        sImportT = "Import a file"
                        sDescription = sImportT
                    Case "070", "170", "270"
                        sVALRERELSectionName = "Effective method vs. Straight line"
                        sDescription = "Bond calculator"
                    Case "012", "047", "049", "043", "036", "077", "078", "079"
                        sVALRERELSectionName = "Straight line"
                        sImportT = "Import a file"
                        sDescription = sImportT
                    Case "179"
                        sVALRERELSectionName = "Straight line"
                        sImportT = "Import a file"
                        sDescription = Trim(sImportT) & ", Cash Basis reporting"
                    Case "014", "114"
                        sVALRERELSectionName = "SYD, rule 78's"
                        sDescription = sImportT
                    Case "018", "118"
                        sVALRERELSectionName = "Straight line and Percentages"
                        sDescription = sImportT
                    Case "015", "061", "017", "115"
                        sVALRERELSectionName = "Monthly Recognition - Terms are in months"
                        sDescription = sImportT
                    Case "016", "116", "216"
                        sVALRERELSectionName = "Monthly Recognition - Terms are Begin to End dates"
                        sDescription = sImportT
                    Case "020", "120"
                        sVALRERELSectionName = "Date to Date Recognition - Terms are Begin to End dates"
                        sDescription = sImportT
                    Case "030", "031"
                        sVALRERELSectionName = "Allocation"
                        sDescription = "Import data"
                End Select

                ' Runs after the first Select and overrides the description for the listed codes;
                ' "099" gets both its section and description only here.
                Select Case UCase(sGroupCode)
                    Case "099"
                        sDescription = "Compare"
                        sVALRERELSectionName = "For ME"
                    Case "035", "036"
                        sDescription = "Import file columns A thru G"
                    Case "049", "044"
                        sDescription = "Import all file columns A thru U"
                    Case "047", "045"
                        sDescription = "Import file columns A thru G and R thru U"
                End Select

                ' The numeric value of the code, without leading zeros, goes in column 3 and is
                ' what psubOpenTheForm reads back: "072" becomes "72", "009" becomes "9" and "500"
                ' stays "500". A code that is not a number makes CDbl throw here.
                sVALRERELSectionNo = Format(CDbl(sGroupCode), "#0")
                ' Method name looked up by the number without leading zeros.
                sMethod = ModDocVALREREL.modfunUSCname(sVALRERELSectionNo)


                ' Column order for these rows is description, section, method, number; header rows
                ' instead put their text in column 2 and leave column 3 empty, so selecting one
                ' opens nothing.
                filler = New ListViewItem(sDescription)
                With filler.SubItems
                    .Add(sVALRERELSectionName)
                    .Add(sMethod)
                    .Add(sVALRERELSectionNo)
                End With

            End If

            'List view rows are added here.
            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, filler)

        Next
        ' Expiry notice rows are added only when the screen is not opened directly by hot key, the
        ' build is not a short file, a renewal price page is set and there is no renewal code, and
        ' the expiration date differs from the fixed value compared here.
        If bmUSCisHotKeyStart = False Then
            If ModCustomer.smExpirationDate <> "12/31/2199" AndAlso bShortFile = False AndAlso smRenewalPricePage <> "" AndAlso smRenewalCode = "" Then
                ' The blank spacer row is added before the date is formatted, so if modGetDate
                ' throws the spacer stays in the list without the expiry row.
                Try
                    filler = New ListViewItem("")
                    With filler.SubItems
                        .Add("")
                        .Add("")
                        .Add("")
                    End With
                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, filler)
                    filler = New ListViewItem("")
                    With filler.SubItems
                        .Add("")
                        ' ToLongDateString gives the expiry date in the machine's long date
                        ' format.
                        .Add("Software expires (will not operate) on " + modGetDate(ModCustomer.smExpirationDate, True).ToLongDateString)
                        .Add("")
                    End With
                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, filler)
                Catch
                    'just means working with old Date Library data that has been passed without going through new Date Library.
                End Try
            End If
        End If

        If bmUSCisHotKeyStart = False Then

            ' Licence rows appear for non-short-file builds when the expiration equals the fixed
            ' value, a renewal code exists or the licence is annual.
            If bShortFile = False AndAlso (ModCustomer.smExpirationDate = "12/31/2199" Or smRenewalCode <> "" Or bmThisIsAnAnnualLicense) Then

                Try
                    Dim ix1 As Integer
                    ' Seven blank spacer rows separate the licence text from the menu rows, or
                    ' only one when a renewal code is present.
                    Dim ix2 As Integer = 7
                    If smRenewalCode <> "" Then ix2 = 1
                    For ix1 = 1 To ix2
                        filler = New ListViewItem("")
                        With filler.SubItems
                            .Add("")
                            .Add("")
                            .Add("")
                        End With
                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, filler)
                    Next
                    filler = New ListViewItem("")
                    With filler.SubItems
                        .Add("")
                        .Add("           " + Trim(ModCustomer.smLicenseDescription))
                        .Add("")
                    End With
                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, filler)
                    filler = New ListViewItem("")
                    With filler.SubItems
                        .Add("")
                        If ModCustomer.smRenewalCode = "" Then
                            .Add("           Licensed to and for use only by: " + ModCustomer.smLicensee)
                        Else
                            .Add("           Licensed to and for use only by: " + ModCustomer.smLicensee)
                        End If
                        .Add("")
                    End With
                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, filler)

                    ' The pointer to renewal information is added only for annual licences or when
                    ' a renewal code exists.
                    If ModCustomer.bmThisIsAnAnnualLicense Or ModCustomer.smRenewalCode <> "" Then
                        filler = New ListViewItem("")
                        With filler.SubItems
                            .Add("")
                            .Add("           License renewal information can be found on ""Help, About this software""")
                            .Add("")
                        End With
                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, filler)
                    End If
                    ' Only the one renewal code compared here gets the near-expiry warning and the
                    ' renewal link.
                    If ModCustomer.smRenewalCode = "JKDJFLDI*&RTYE" Then
                        Try
                            ' The warning rows and renewal link appear only while modCalcTime with
                            ' mode 3 between smDate and the expiration date returns less than 10.
                            If modCalcTime(modGetDate(smDate, True), modGetDate(ModCustomer.smExpirationDate, True), 3) < 10 Then
                                filler = New ListViewItem("")
                                With filler.SubItems
                                    .Add("")
                                    Dim sMsg As String = "           License expires (will not operate) on " + ShowAnyDate(ModCustomer.smExpirationDate) + "."
                                    ' LinkLabel1.Text is read here, before it is changed a few
                                    ' lines down, so the message quotes the link's earlier
                                    ' caption.
                                    sMsg += "   To renew your license beforehand, click the above link:  " + LinkLabel1.Text
                                    .Add(sMsg)
                                    .Add("")
                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, filler)
                                filler = New ListViewItem("")
                                With filler.SubItems
                                    .Add("")
                                    .Add("           You can also wait until the license has expired, afterwhich the software will direct you to the renewal page anytime you enter the software.")
                                    .Add("")
                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, filler)
                                ' The link is turned into the renewal link, and sDemoPriceCode
                                ' takes smRenewalPricePage so that LinkLabel1_Click picks its page
                                ' from that value.
                                LinkLabel1.Text = "Renewal price page"
                                sDemoPriceCode = ModCustomer.smRenewalPricePage
                                LinkLabel1.Visible = True
                            End If
                        Catch
                            'just means working with old Date Library data that has been passed without going through new Date Library.
                            filler = New ListViewItem("")
                            ' When the date arithmetic throws, a spacer row and an expiry row
                            ' formatted by ShowAnyDate are shown instead of the warning.
                            With filler.SubItems
                                .Add("")
                                .Add("")
                                .Add("")
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, filler)
                            filler = New ListViewItem("")
                            With filler.SubItems
                                .Add("")
                                .Add("Software expires (will not operate) on " + ShowAnyDate(ModCustomer.smExpirationDate))
                                .Add("")
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, filler)
                        End Try
                    End If
                Catch
                    'just means working with old Date Library data that has been passed without going through new Date Library.
                End Try

            End If

        End If

    End Sub

    ''' <summary>
    ''' Opens the print preferences dialog under lock "P". The dialog is shown only when qsubLock
    ''' leaves imError at 0; the wait cursor is reset on both paths.
    ''' </summary>
    Private Sub psubPrintPrefs()
        Dim Form3 As Form


        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        qsubLock("P")
        If imError = 0 Then


            ' A new dialog instance is created for each call and disposed in Finally, so no state
            ' survives between openings.
            Form3 = New FormPrintPrefs

            Try

                Form3.ShowDialog(Me)

            Catch ex As Exception

                ' The error text joins Err.Description with the full exception text, and the
                ' second message names the dialog form so qsubInternalError can say which module
                ' failed.
                Dim sText As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                Dim sText2 As String = "An error occurred trying to open (or while operating within) module: " & Form3.Name & smFeed
                qsubInternalError(sText2, sText)

            Finally

                ' Disposal and the unlock sit in Finally, so lock "P" is released whether the
                ' dialog closes normally or throws; the inner Try keeps an error in Refresh or the
                ' unlock from escaping.
                Form3.Dispose()

                Try

                    Refresh()
                    qsubUnLock("P")

                Catch

                End Try

            End Try

        End If

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Turns the code in the No. column into a screen number plus module-wide flags, opens the
    ''' "VALREREL" screen, then puts every flag back. Flags saved into local variables before being
    ''' overridden are restored after qfunOpenAForm returns, so the next menu choice starts from the
    ''' same state.
    ''' </summary>
    Private Sub psubOpenTheForm()
        ' Every flag and list the screens read is reset before the choice is examined, so the
        ' settings of the previously opened screen cannot carry into this one.
        bmBondsAreCompoundInterest = False
        bmVALREREL15EarlyWriteOffTerm = False
        bmVALREREL584Retro = False
        alVALREREL502RecordNames = New ArrayList
        alVALREREL502RecordDates = New ArrayList
        bmVALREREL502Retro = False
        bmOnlyCalculatingInterestOnPartialCall = False
        bmVALREREL72DoingIssueCosts = False
        bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly = False
        bmVALREREL84IsActive = False
        bmOmnibusPaydownsAreBalances = False
        bmVALREREL72isVALREREL72 = False
        bmVALREREL16isMethod7 = False
        bmVALREREL10CreateMultipleRecordsForMultipleFees = False
        smVALREREL310BrowseFileTypes = ".txt"
        smVALREREL310ServiceBureauImportFolder = "ImportFiles"
        smVALREREL310ExcelMasterFilesFolder = "MasterFiles"
        smVALREREL310ServiceBureauImportFileSheetName = "Sheet1"
        bmVALREREL310IsActive = False
        alVALREREL80MerchantRenewalKeys = New ArrayList
        alVALREREL80MerchantRenewalData = New ArrayList
        alVALREREL80MerchantMaturityDateKeys = New ArrayList
        alVALREREL80MerchantMaturityDateData = New ArrayList
        bmVALREREL80isVALREREL82 = False
        ReDim smVALREREL10GeneralLedgerColumnHeaderNames(1)
        ' Saved here because it is forced True after the screen returns and then set back to this
        ' value.
        Dim bWasAllOkay As Boolean = bmOkayToImportMultipleWorksheets
        smBookValueOrCostBasis = "BookValue"
        bmCostBasisAccounting = False
        alFASBPaymentChangeNumbers = New ArrayList
        alFASBPaymentChangeAmounts = New ArrayList
        alFASBLoanPaydownNumbers = New ArrayList
        alFASBLoanPaydownAmounts = New ArrayList
        alFASBLoanRateChangeNumbers = New ArrayList
        alFASBLoanRateChangeRates = New ArrayList
        alFASBLoanIncreaseNumbers = New ArrayList
        alFASBLoanIncreaseAmounts = New ArrayList

        bmodU04CalculateActualDays = False
        bmodU04IncludeThruDate = False
        bFASBDiscountIsIncome = True
        alGraph = New ArrayList
        ModDocVALREREL.smUSCchoice = ""
        Try
            ' Column 3 holds the number written by psubInitialize. An exception, such as irow
            ' pointing past the rows, gives an empty choice, and an empty choice skips the whole
            ' open block below while the final resets still run.
            If irow >= 0 Then ModDocVALREREL.smUSCchoice = Trim(ListView1.Items(irow).SubItems(3).Text)
        Catch
            ModDocVALREREL.smUSCchoice = ""
        End Try

        ' Saved so the value can be put back after the screen returns, whatever the 574 path sets.
        Dim bWas472PartialSales As Boolean = bmVALRERELPar2

        If ModDocVALREREL.smUSCchoice = "572" Then
            bmVALRERELPar2 = False
        Else
            bmVALRERELPar2 = False
        End If

        ' These two bond settings are changed only on the 574 path and are restored from these
        ' copies after the screen returns.
        Dim bWasCallableRequiresSaleDate As Boolean = bmACalledCallableBondRequiresASaleDate
        Dim bWasTakeFinalBalIfSold As Boolean = bmBondTakeFinalBalanceIfSold

        ' "574" runs the 572 screen with partial sales, the 574 flag, no sale date required for
        ' called callable bonds and the final balance taken when sold.
        If ModDocVALREREL.smUSCchoice = "574" Then
            bmVALRERELPar2 = True
            ModDocVALREREL.smUSCchoice = "572"
            bmVALREREL574 = True
            bmACalledCallableBondRequiresASaleDate = False
            bmBondTakeFinalBalanceIfSold = True
            Dim al1 As ArrayList = modDataFunReadAnyFile("DEBTname.txt", "Debt name")
            Dim i1 As Integer = al1.Count
        End If

        ' "311" runs the 310 screen with fees imported from Excel; the flag is cleared after the
        ' screen returns.
        If ModDocVALREREL.smUSCchoice = "311" Then
            bmVALREREL310ImportFeesFromExcel = True
            ModDocVALREREL.smUSCchoice = "310"
        End If

        ' "502" and "501" both run screen 10, each with its own retro flag set; "584" is mapped to
        ' 10 later, only for its sample record.
        Select Case ModDocVALREREL.smUSCchoice
            Case "502"
                bmVALREREL502Retro = True
                ModDocVALREREL.smUSCchoice = "10"

        End Select

        Select Case ModDocVALREREL.smUSCchoice
            Case "501"
                bmVALREREL501Retro = True
                ModDocVALREREL.smUSCchoice = "10"

        End Select


        ' Saved so the 473 path can switch these settings on and have them restored afterwards.
        Dim WasBondsCanHaveCHANGES As Boolean
        Dim bWas72BondMarketQuotesAllowed As Boolean
        WasBondsCanHaveCHANGES = bmBondsCanHaveCHANGES
        bWas72BondMarketQuotesAllowed = bmVALREREL72BondMarketQuotesAllowed
        ' "473" runs as 472 with changes, market quotes and omnibus mode on; the later 72-family
        ' case then turns 472 into 72 with the business version set.
        Select Case UCase(ModDocVALREREL.smUSCchoice)
            Case "473"
                bmBondsCanHaveCHANGES = True
                bmVALREREL72BondMarketQuotesAllowed = True
                bmVALREREL72IsOmnibus = True
                ModDocVALREREL.smUSCchoice = "472"
        End Select
        ' Cleared on every call so only the straight-line codes below turn it on.
        bmVALREREL72DoingStraightLine = False

        ' Straight-line menu codes reuse the effective-interest screens with
        ' bmVALREREL72DoingStraightLine set. 480 → 71, 481 → 471, 482 → 72, 483 → 472, 484 → 572. This
        ' must run after the 574 and 473 translations and before the 72-family case below, which
        ' turns 472 and 572 into 72.
        Select Case UCase(ModDocVALREREL.smUSCchoice)
            Case "480", "481", "482", "483", "484"
                bmVALREREL72DoingStraightLine = True
                Select Case UCase(ModDocVALREREL.smUSCchoice)
                    Case "480"
                        ModDocVALREREL.smUSCchoice = "71"
                    Case "481"
                        ModDocVALREREL.smUSCchoice = "471"
                    Case "482"
                        ModDocVALREREL.smUSCchoice = "72"
                    Case "483"
                        ModDocVALREREL.smUSCchoice = "472"
                    Case "484"
                        ModDocVALREREL.smUSCchoice = "572"
                End Select
        End Select

        ' Saved outside the open block so they are restored even when the choice turns out empty.
        Dim bWasDoingAllocations As Boolean = bmAllocate
        Dim bWasFASBDoPaydowns As Boolean = bAllowFASBLoanPaydown

        If Trim(ModDocVALREREL.smUSCchoice) <> "" Then
            ' Demo order is cleared and then set only for the codes listed: "12" gives "4", "14"
            ' and "114" give "6", "15" and "115" give "7", "16" and "116" give "8", "20" and "120"
            ' give "20".
            ModDocVALREREL.smVALRERELFileDemoHiOrder = ""

            Select Case ModDocVALREREL.smUSCchoice
                Case "12"
                    ModDocVALREREL.smVALRERELFileDemoHiOrder = "4"
                Case "14", "114"
                    ModDocVALREREL.smVALRERELFileDemoHiOrder = "6"
                Case "15", "115"
                    ModDocVALREREL.smVALRERELFileDemoHiOrder = "7"
                Case "16", "116"
                    ModDocVALREREL.smVALRERELFileDemoHiOrder = "8"
                Case "20", "120"
                    ModDocVALREREL.smVALRERELFileDemoHiOrder = "20"
                ' Allocation is turned on for these codes; bmAllocate returns to its saved value
                ' after the screen closes.
                Case "30", "31" 'Aloc
                    bmAllocate = True
                ' "172" and "179" switch to cost basis; both values are reset to BookValue and
                ' False after the screen returns.
                Case "172", "179"
                    smBookValueOrCostBasis = "CostBasis"
                    bmCostBasisAccounting = True
            End Select

            ' Working file names are set from the choice as it stands after the translations
            ' above, before any sample record is loaded.
            ModDocVALREREL.modsetVALRERELWorkingFileNames(ModDocVALREREL.smUSCchoice)
            ' Saved and restored after the screen returns, so a change made by the opened screen
            ' does not carry to the next choice.
            Dim iSaveMaxFields As Integer = imMaxFields
            bFASBDiscountIsIncome = True
            ModDocVALREREL.modsubUSCsetSamRecord(ModDocVALREREL.smUSCchoice)
            bmGraphIsTHRIFTYPstuff = False
            bmGraphisFASBBondsLoans = False
            alGraph = New ArrayList
            ' Several codes borrow another code's sample record: the file names come from the code
            ' itself, smUSCchoice is switched to the donor code for modsubUSCsetSamRecord, then
            ' switched back. For "76", the files are those of 76, the sample record that of 48,
            ' and the screen opens with "76".
            Select Case ModDocVALREREL.smUSCchoice
                Case "500"
                    ModDocVALREREL.modsubUSCsetSamRecord(ModDocVALREREL.smUSCchoice) 'any menu choice shows 500s option. This gives the sample record dates but does not reload for a new file import. (file had 500s and 501s)
                    bmVALREREL72BusinessVersion = True
                    bmVALREREL72IsOmnibus = True
                Case "584"
                    ModDocVALREREL.smUSCchoice = "10"
                    ModDocVALREREL.modsubUSCsetSamRecord(ModDocVALREREL.smUSCchoice) 'any menu choice shows 500s option. This gives the sample record dates but does not reload for a new file import. (file had 500s and 501s)
                    ModDocVALREREL.smUSCchoice = "584"

                Case "140"
                    ModDocVALREREL.smUSCchoice = "40"
                    ModDocVALREREL.modsubUSCsetSamRecord(ModDocVALREREL.smUSCchoice) 'any menu choice shows 500s option. This gives the sample record dates but does not reload for a new file import. (file had 500s and 501s)
                    ModDocVALREREL.smUSCchoice = "140"

                Case "76" 'runs 48
                    ModDocVALREREL.modsetVALRERELWorkingFileNames(ModDocVALREREL.smUSCchoice)
                    ModDocVALREREL.smUSCchoice = "48"
                    ModDocVALREREL.modsubUSCsetSamRecord(ModDocVALREREL.smUSCchoice)

                    ModDocVALREREL.smUSCchoice = "76"
                Case "77" 'runs 49
                    ModDocVALREREL.modsetVALRERELWorkingFileNames(ModDocVALREREL.smUSCchoice)
                    ModDocVALREREL.smUSCchoice = "49"
                    ModDocVALREREL.modsubUSCsetSamRecord(ModDocVALREREL.smUSCchoice)
                    ModDocVALREREL.smUSCchoice = "77"
                Case "79", "179" 'runs 49
                    ModDocVALREREL.modsetVALRERELWorkingFileNames(ModDocVALREREL.smUSCchoice)
                    ModDocVALREREL.smUSCchoice = "49"
                    ModDocVALREREL.modsubUSCsetSamRecord(ModDocVALREREL.smUSCchoice)
                    ModDocVALREREL.smUSCchoice = "79"
                Case "78" 'runs 49
                    ModDocVALREREL.modsetVALRERELWorkingFileNames(ModDocVALREREL.smUSCchoice)
                    ModDocVALREREL.smUSCchoice = "49"
                    ModDocVALREREL.modsubUSCsetSamRecord(ModDocVALREREL.smUSCchoice)
                    ModDocVALREREL.smUSCchoice = "78"
                Case "71" 'runs 54
                    ModDocVALREREL.modsetVALRERELWorkingFileNames(ModDocVALREREL.smUSCchoice)
                    ModDocVALREREL.smUSCchoice = "54"
                    ModDocVALREREL.modsubUSCsetSamRecord(ModDocVALREREL.smUSCchoice)
                    ModDocVALREREL.smUSCchoice = "71"
                ' Flag order matters here. "472" sets the business version and becomes 72; for
                ' "572" the Else first clears it, then the next test sets it again with issue
                ' costs; "572" and "72" then get isVALREREL72. "573" becomes 72 only after that
                ' test, so it gets those flags only through the client-code branch. "172" keeps
                ' its code through the file-name call, borrows 44's sample record and opens as 72.
                Case "72", "172", "472", "572", "573"
                    If ModDocVALREREL.smUSCchoice = "472" Then
                        bmVALREREL72BusinessVersion = True
                        ModDocVALREREL.smUSCchoice = "72"
                    Else
                        bmVALREREL72BusinessVersion = False
                    End If
                    If ModDocVALREREL.smUSCchoice = "572" Then
                        bmVALREREL72BusinessVersion = True
                        bmVALREREL72DoingIssueCosts = True 'This will cause trial balance reports to show the start date cost basis instead of par value.
                        ModDocVALREREL.smUSCchoice = "72"
                    End If
                    If ModDocVALREREL.smUSCchoice = "72" Then
                        bmVALREREL72isVALREREL72 = True 'will allow to import columns K thru O cost basis column data.
                    End If

                    If ModDocVALREREL.smUSCchoice = "573" Then
                        ModDocVALREREL.smUSCchoice = "72"
                        If UCase(ModFASBClients.sFASBClientCode) = "SAMPLECLIENT" Then
                            bmVALREREL72BusinessVersion = True
                            bmBondsAreCompoundInterest = True
                            bmVALREREL72DoingIssueCosts = True
                            bmVALREREL72isVALREREL72 = True 'will allow to import columns K thru O cost basis column data.
                        End If
                    End If

                    ModDocVALREREL.modsetVALRERELWorkingFileNames(ModDocVALREREL.smUSCchoice)
                    ModDocVALREREL.smUSCchoice = "44"
                    ModDocVALREREL.modsubUSCsetSamRecord(ModDocVALREREL.smUSCchoice)
                    ModDocVALREREL.smUSCchoice = "72"
                Case "74"
                    ModDocVALREREL.modsetVALRERELWorkingFileNames(ModDocVALREREL.smUSCchoice)
                    ModDocVALREREL.smUSCchoice = "44"
                    ModDocVALREREL.modsubUSCsetSamRecord(ModDocVALREREL.smUSCchoice)
                    ModDocVALREREL.smUSCchoice = "74"
                ' Unlike its neighbours, this branch does not switch back, so smUSCchoice is still
                ' "44" when qfunOpenAForm runs.
                Case "73" 'runs 44, has iOhio variable.
                    ModDocVALREREL.modsetVALRERELWorkingFileNames(ModDocVALREREL.smUSCchoice)
                    ModDocVALREREL.smUSCchoice = "44"
                    ModDocVALREREL.modsubUSCsetSamRecord(ModDocVALREREL.smUSCchoice)

                ' The choice is saved in a local before borrowing 44's sample record, so one
                ' branch serves all four codes.
                Case "80", "82", "83", "84" 'runs 44, has iOhio variable.
                    ModDocVALREREL.modsetVALRERELWorkingFileNames(ModDocVALREREL.smUSCchoice)
                    Dim sWasSmVALRERELChoce As String = ModDocVALREREL.smUSCchoice
                    ModDocVALREREL.smUSCchoice = "44"
                    ModDocVALREREL.modsubUSCsetSamRecord(ModDocVALREREL.smUSCchoice)
                    ModDocVALREREL.smUSCchoice = sWasSmVALRERELChoce
                Case "81" 'runs 44, has iOhio variable.
                    ModDocVALREREL.modsetVALRERELWorkingFileNames(ModDocVALREREL.smUSCchoice)
                    Dim sWasSmVALRERELChoce As String = ModDocVALREREL.smUSCchoice
                    ModDocVALREREL.smUSCchoice = "44"
                    ModDocVALREREL.modsubUSCsetSamRecord(ModDocVALREREL.smUSCchoice)
                    ModDocVALREREL.smUSCchoice = sWasSmVALRERELChoce
            End Select


            ibShortCount = 0

            alVALREREL80InvestorSam = New ArrayList
            alVALREREL80InvestorRenewals = New ArrayList

            ' Opens the VALREREL screen with this form as owner; every restore below runs once
            ' qfunOpenAForm returns.
            qfunOpenAForm(Me, "VALREREL")

            ' From here every flag set for the chosen screen is either cleared or given back its
            ' saved value, so the next menu choice starts from the same state.
            bmVALREREL574 = False
            bmACalledCallableBondRequiresASaleDate = bWasCallableRequiresSaleDate
            bmBondTakeFinalBalanceIfSold = bWasTakeFinalBalIfSold
            bmVALRERELPar2 = bWas472PartialSales
            bmBondsAreCompoundInterest = False
            bmVALREREL15EarlyWriteOffTerm = False
            bmVALREREL310ImportFeesFromExcel = False
            bmVALREREL584Retro = False
            alVALREREL502RecordNames = New ArrayList
            alVALREREL502RecordDates = New ArrayList
            bmVALREREL502Retro = False
            bmVALREREL501Retro = False
            bmOnlyCalculatingInterestOnPartialCall = False
            bmBondsCanHaveCHANGES = WasBondsCanHaveCHANGES
            bmVALREREL72BondMarketQuotesAllowed = bWas72BondMarketQuotesAllowed
            bmVALREREL72IsOmnibus = False
            bmVALREREL72DoingStraightLine = False
            bmVALREREL72DoingIssueCosts = False
            bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly = False
            bmVALREREL72BusinessVersion = False
            bmVALREREL84IsActive = False
            bmOmnibusPaydownsAreBalances = False
            bmVALREREL72isVALREREL72 = False
            bmVALREREL16isMethod7 = False
            bmVALREREL10CreateMultipleRecordsForMultipleFees = False

            alVALREREL80InvestorSam = New ArrayList
            alVALREREL80InvestorRenewals = New ArrayList
            ' Forced True and then, further down, put back to the value saved at the top; the net
            ' result is the saved value.
            bmOkayToImportMultipleWorksheets = True
            bmImportFileReplaceQuotes = False
            smVALREREL310BrowseFileTypes = ""
            smVALREREL310ServiceBureauImportFolder = ""
            smVALREREL310ExcelMasterFilesFolder = ""
            smVALREREL310ServiceBureauImportFileSheetName = ""
            bmVALREREL310IsActive = False
            alVALREREL80MerchantRenewalKeys = New ArrayList
            alVALREREL80MerchantRenewalData = New ArrayList
            alVALREREL80MerchantMaturityDateKeys = New ArrayList
            alVALREREL80MerchantMaturityDateData = New ArrayList
            bmVALREREL80isVALREREL82 = False
            bmVALREREL10ImportMultipleFees = False
            imVALREREL10ImportMultipleFeesColumnNumber = 0
            smVALREREL10ImportMultipleFeesTheirColumnHeaders = ""
            ReDim smVALREREL10GeneralLedgerColumnHeaderNames(1)
            smVALREREL10DeferralDescription = ""

            bmMorePPQMethodsAreInUse = False
            smPricePageLink = ""
            bmOkayToImportMultipleWorksheets = bWasAllOkay
            alExcelFileNamesAndSheets = New ArrayList()
            smBookValueOrCostBasis = "BookValue"
            bmCostBasisAccounting = False
            bmCostBasisRateChangeOkay = False
            bmUseCostBasis = False
            smWorksheetImportedName = ""
            alVALREREL17Percentages = New ArrayList()

            alFASBPaymentChangeNumbers = New ArrayList
            alFASBPaymentChangeAmounts = New ArrayList
            alFASBLoanPaydownNumbers = New ArrayList
            alFASBLoanPaydownAmounts = New ArrayList
            alFASBLoanRateChangeNumbers = New ArrayList
            alFASBLoanRateChangeRates = New ArrayList
            alFASBLoanIncreaseNumbers = New ArrayList
            alFASBLoanIncreaseAmounts = New ArrayList
            bmTakeOddAmountAtEnd = False
            sUSCcallingMenu = ""

            imMaxFields = iSaveMaxFields
            ' Left True after the screen returns, unlike the other graph flag, which is cleared.
            bmGraphIsTHRIFTYPstuff = True  'some info needs to go into a global variable array for drawing graph.
            bmGraphisFASBBondsLoans = False
            ' The list's font sizes are reapplied after the screen returns, using the same
            ' list-plus-call pattern as Load.
            alModColorChangeFontsForTheseForms = New ArrayList
            alModColorChangeFontsForTheseForms.Add(ListView1)
            ModColor.psubModColorSetFontSizes()
        End If

        ' These run whether or not a screen was opened, so an empty choice still leaves the flags,
        ' graph lists and progress bar list reset.
        bmVALREREL53IsActive = False
        bmVALREREL53ColumnsAthruGonlyIsActive = False
        bmAllocate = bWasDoingAllocations
        bAllowFASBLoanPaydown = bWasFASBDoPaydowns
        imGraphInputLV2Highlight = 0
        bmGraphCountIsZero = False
        alGraph = New ArrayList
        alProgressBar = New ArrayList
        imGraphMultipleMonths = 0
        imRVWidthReportNumber = 0
        ' Cleared last so no later code sees the translated choice of the screen that just closed.
        ModDocVALREREL.smUSCchoice = ""

        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default

        bmodU04CalculateActualDays = False
        bmodU04IncludeThruDate = False

    End Sub

    Private Sub psubEscape()
        psubclose()
    End Sub

    ''' <summary>
    ''' Builds the quick help text with the bold, font and colour markers at the front and shows it
    ''' through qsubQuickHelp.
    ''' </summary>
    Private Sub psubF1()

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        Dim smHelp As String = cmBold & cmFont12 & cmGreen & "Accounting Functions" & smFeed
        smHelp += smFeed
        Dim sTopic As String = "Select a Function"
        smHelp += cmBold & sTopic & smFeed
        smHelp += "The software is available for many different purposes and, in its entirety, is comprised of several different screens for date input and file importing." & smFeed
        smHelp += "     Depending upon this configuration, one screen or multiple screens may be listed." & smFeed
        smHelp += smFeed
        smHelp += "To open a screen, double click the row." & smFeed
        ' Only short-file demos with code "D12" or "D13" get the extra line about Help topics;
        ' every other case adds just a blank line.
        If bShortFile Then
            Select Case UCase(sDemoPriceCode)
                Case "D12", "D13"
                    smHelp += "     Once a screen has been opened, additional and applicable Help Topics become available." & smFeed
                    smHelp += smFeed
                Case Else
                    smHelp += smFeed
            End Select
        Else
            smHelp += smFeed
        End If

        qsubQuickHelp(smHelp)
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub psubclose()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sets up the form in a fixed order: title, sizes, control setup, colours, labels and links,
    ''' then the main menu and the list rows, then fonts and the window state; a single-code groups
    ''' string then opens its screen directly.
    ''' </summary>
    Private Sub FormVALRERELMenu_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' With more than one company the title is the company's name from column 4 of
        ' samCompanies; with one company a fixed product prefix is put before it.
        If imCompanyCount > 1 Then
            Me.Text = samCompanies(imCompanyNumber, 4)
        Else
            Me.Text = "BELTERA RENLAVO " + " " + samCompanies(imCompanyNumber, 4)
        End If

        qsubSetFormSizes(Me)

        '''SET CONTROLS IN TEXTBOXES AND SUCH
        salPage = New ArrayList
        ' Every control of the form is handed to qsubSetControls through salPage, which is then
        ' replaced by a new empty list.
        salPage.AddRange(Controls)
        ModForm.qsubSetControls(salPage)
        salPage = New ArrayList

        ' Under the 2019 colour scheme both links use Azure for their normal and active colours.
        If bmUse2019ColorScheme Then
            With Me.LinkLabel1
                .LinkColor = Azure
                .ActiveLinkColor = Azure
            End With
            With Me.LinkLabel2
                .LinkColor = Azure
                .ActiveLinkColor = Azure
            End With

        End If

        Try
            If imCompanyCount <= 1 Then
                'doesn't work on XP, but WIN 7 shows company name in task bar.
                Dim i As Integer = Me.ShowInTaskbar
            End If
        Catch
        End Try

        iKeepMyFormHeight = iMyFormHeight
        With Me.PanelScreens
            .Top = 0
            .Left = 0
        End With
        ' The panel is pinned to the top-left corner before the blue fade is applied to it.
        ModColor.psubModColorBlueFade(Me, Me.PanelScreens)

        'reinitialize the arrays everytime so method arrays are regenerated and uptodate 
        alMLVColumnNames = New ArrayList

        ' Must be built before psubInitialize and before any help or screen opening, since those
        ' pass it to qsubMoveCursor.
        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(Me.LabelF1)
            .Add(Me.LabelF4)
        End With

        LabelEsc.Visible = False
        ' Short-file builds show the price link in LabelF1's place and the email link just below
        ' it; other builds hide both links here, though psubInitialize may show LinkLabel1 again.
        If bShortFile Then
            With LinkLabel1
                LabelF1.Visible = False
                .Left = LabelF1.Left
                .Top = LabelF1.Top
                .Visible = True
                .BringToFront()
            End With
            With LinkLabel2
                .Left = LinkLabel1.Left
                .Top = LinkLabel1.Top + LinkLabel1.Height
                .Visible = True
                .BringToFront()
            End With
        Else
            LinkLabel1.Visible = False
            LinkLabel2.Visible = False
        End If

        Dim i1 As Integer

        ' Each label in alMoveCursorArray is initialised through modLabelInit with its own trimmed
        ' text.
        For i1 = 0 To alMoveCursorArray.Count - 1
            Dim Lbl As Label = alMoveCursorArray.Item(i1)
            ModLabel.modLabelInit(Lbl, 0, True, Trim(Lbl.Text), "", True)
        Next

        With Me.ToolTip1

            .SetToolTip(Me.LabelF1, " Opens the larger Help screen with option to print. ")
            .SetToolTip(Me.LabelF4, " Click when finished. ")
            ' Tooltips for the two links are set only when they are shown.
            If bShortFile Then
                .SetToolTip(Me.LinkLabel1, " Click to open our webpage for prices and how to order. ")
                .SetToolTip(Me.LinkLabel2, " Click to send us an email. ")
            End If
        End With
        ' A groups string of exactly three characters counts as a single screen code: the
        ' direct-start flag is set and the demo label hidden. The flag must be set before
        ' psubInitialize, which skips the licence and expiry rows when it is on.
        If Len(smVALRERELGroups) = 3 Then
            bmUSCisHotKeyStart = True
            LblDemo.Visible = False
        End If
        ' The menu is built before the list is filled, and psubInitialize runs after the labels
        ' and links are placed, because it may move LinkLabel1 to LabelF1's spot.
        psubMyMainMenu()

        psubInitialize()


        ' The list starts one pixel above the bottom of the panel and runs to the form height.
        With Me.ListView1
            .Top = PanelScreens.Top + PanelScreens.Height - 1
            .Height = iMyFormHeight - .Top
        End With


        ' The font size routine works on whatever controls are in this module-wide list, so it is
        ' refilled with ListView1 just before the call.
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        ModColor.psubModColorSetFontSizes()

        bIAmLoaded = True
        Me.Cursor = System.Windows.Forms.Cursors.Default

        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Label1.Focus()

        Dim iCount As Integer = Me.ListView1.Items.Count

        Try
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
            'no icon on taskbar will result
        End Try

        qsubCanWeWriteToDisk()
        ' The price page link is set only for a direct start of a trial that is not an annual
        ' licence, and it is cleared again once that start is done.
        smPricePageLink = ""
        If bmUSCisHotKeyStart Then
            Try
                If qfunTrialDemo() Then
                    If bmThisIsAnAnnualLicense = False Then
                        ' The link is chosen from the single three-character code; a code not
                        ' listed leaves it empty.
                        Select Case UCase(ModFASBClients.smVALRERELGroups)
                            Case "574"
                                smPricePageLink = "https://www.vendor.example/prices/pricesusc574.html"
                            Case "584"
                                smPricePageLink = "https://www.vendor.example/prices/pricesusc584.html"
                            Case "065"
                                smPricePageLink = "https://www.vendor.example/prices/pricesusc65.html"
                            Case "501", "502"
                                smPricePageLink = "https://www.vendor.example/prices/pricesusc501.html"
                            Case "009", "010", "011", "109", "110", "111", "209", "210", "211", "310", "311"
                                smPricePageLink = "https://www.vendor.example/prices/pricesusc10.html"
                            Case "040", "140", "141"
                                smPricePageLink = "https://www.vendor.example/prices/pricesusc-omni.html"
                            Case "017"
                                smPricePageLink = "https://www.vendor.example/prices/pricesusc17.html"
                            Case "015", "115", "014", "114"
                                smPricePageLink = "https://www.vendor.example/prices/pricesusc15.html"
                            Case "016", "116"
                                smPricePageLink = "https://www.vendor.example/prices/pricesusc16.html"
                            Case "020", "120"
                                smPricePageLink = "https://www.vendor.example/prices/pricesusc20.html"
                            Case "018", "118"
                                smPricePageLink = "https://www.vendor.example/prices/pricesusc18.html"
                            Case "071", "471"
                                smPricePageLink = "https://www.vendor.example/prices/pricesusc05.html"
                            Case "072", "074", "472"
                                smPricePageLink = "https://www.vendor.example/prices/pricesusc40.html"
                            Case "482", "483"
                                smPricePageLink = "https://www.vendor.example/prices/pricesusc12.html"
                            Case "484"
                                smPricePageLink = "https://www.vendor.example/prices/pricesuscbondissuecosts.html"
                            Case "572"
                                smPricePageLink = "https://www.vendor.example/prices/pricesuscbondissuecosts.html"
                            Case "078", "079"
                                smPricePageLink = "https://www.vendor.example/prices/pricesusc12.html"
                            Case "080"
                                smPricePageLink = "https://www.vendor.example/prices/pricesusc80.html"
                            Case "082"
                                smPricePageLink = "https://www.vendor.example/prices/pricesusc82.html"
                        End Select
                    End If
                End If

                ' A direct start opens row 0, the only code in the list, and the End statement
                ' after the call stops the application once that screen returns.
                irow = 0
                psubOpenTheForm()
                bmUSCisHotKeyStart = False
                End
            Catch

            Finally
                bmUSCisHotKeyStart = False
            End Try
        End If
        smPricePageLink = ""


    End Sub

    ''' <summary>
    ''' Enter (13) opens the selected row as a double click does, F1 (112) shows quick help and F4
    ''' (115) closes the form only while LabelF4 is visible; Escape and F5 do nothing here.
    ''' </summary>
    Private Sub FormImportSRQ_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        smKeyDown = e.KeyCode

        Select Case smKeyDown

            Case "13" 'enter 
                psubOkayToView()
            Case "27" 'escape 

            Case "112" 'F1 
                psubF1()

            Case "115" 'F4 
                If LabelF4.Visible Then
                    Dim e1 As New EventArgs
                    btnf4_Click(sender, e1)
                End If

            Case "116" 'F5

            Case Else

        End Select


    End Sub

    Private Sub btnEscape_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubEscape()
    End Sub

    Private Sub btnf1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF1()
    End Sub

    ''' <summary>
    ''' F4 closes the menu through the same path as Exit.
    ''' </summary>
    Private Sub btnf4_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubEscape()
    End Sub


    Private Sub PrintPrefs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubPrintPrefs()
    End Sub

    ''' <summary>
    ''' Only a left-button release on the F4 label closes the form.
    ''' </summary>
    Private Sub LabelF4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF4.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim e1 As New EventArgs
            btnf4_Click(sender, e1)
        End If
    End Sub

    Private Sub LabelEsc_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelEsc.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim e1 As New EventArgs
        End If
    End Sub

    Private Sub LabelF1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp
        If e.Button = MouseButtons.Left Then
            psubF1()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the context menu each time it opens, with the F1 label's text as the help caption
    ''' and an Exit entry; the new menu is then passed with ContextMenu1 to qsubAreMenusIdentical.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup

        Dim ctlSource As Control = ContextMenu1.SourceControl

        ContextMenu1.MenuItems.Clear()

        Dim ContextMenu2 As New ContextMenu

        Dim i As Integer = 0
        With ContextMenu2.MenuItems

            ' Removing "F1" from a caption such as "F1 Help" leaves " Help" with its leading
            ' space.
            .Add(Trim(Me.LabelF1.Text).Replace("F1", ""), New EventHandler(AddressOf btnf1_Click))
            .Add("-")
            .Add("Exit", New EventHandler(AddressOf btnEscape_Click))

            If i <> 0 Then
                Try
                    .Add("-")
                    QsubBoxMenuAddTo(ContextMenu2)
                Catch
                End Try
            End If
        End With
        qsubAreMenusIdentical(Me.ContextMenu1, ContextMenu2)

    End Sub


    ''' <summary>
    ''' Saves the list widths under the same report number 1 and choice "0" pair psubInitialize read
    ''' them with, then clears the shared state this form used.
    ''' </summary>
    Private Sub FormVALRERELMenu_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        imRVWidthReportNumber = 1
        ModDocVALREREL.smUSCchoice = "0"
        ModListView.modLVsubReopenAndSaveReportWidths(1, ListView1)
        ModDocVALREREL.smUSCchoice = ""
        imRVWidthReportNumber = 0
        ' The widths are saved before the list is disposed, since the save reads ListView1.
        ListView1.Dispose()

        alModColorChangeFontsForTheseForms = New ArrayList
        almRecords = New ArrayList
        iSortColumns = 0
        bIsSortingAllowed = False
        sFN = ""
        ' Puts back the setting captured when the form was constructed.
        bmUseUserFiles = bIWasUserPrefs
        bmodU04CalculateActualDays = False
        bmodU04IncludeThruDate = False
        ModDocVALREREL.smUSCchoice = ""
    End Sub

    Private Sub ListView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseUp
        If e.Button = MouseButtons.Left Then

        End If

    End Sub
    Private Sub ListView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.Click

    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        psubOkayToView()
    End Sub
    ''' <summary>
    ''' qsubGetListViewIndex leaves the selected index in qIndex; a screen opens only when that
    ''' index is 0 or more and below the row count, so a click with no selection does nothing.
    ''' </summary>
    Private Sub psubOkayToView()
        qsubGetListViewIndex(Me.ListView1)
        irow = qIndex
        If irow >= 0 Then
            If irow < Me.ListView1.Items.Count Then psubOpenTheForm()
        End If
    End Sub


    ''' <summary>
    ''' The marketing dialog is shown modally over this form and disposed when it closes.
    ''' </summary>
    Private Sub psubShowMarketing_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim form As New FormMarketingRTB
        form.ShowDialog(Me)
        form.Dispose()
    End Sub

    Private Sub psubUserPrefs(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim form1 As FormOPTwarn
        Dim iReturn As Integer

        Dim bWasWasColorChange As Boolean = False

        Dim bIReopenColorForm As Boolean = False

        Dim bIWasXpOn As Boolean = bModUseXPThemes
        Dim sIAmUserName As String = Environment.UserName().ToString
        Dim sUserServerLocationPath As String = "Users\" + sIAmUserName
        Dim smHeader As String = "Change where settings are maintained"
        Dim smMsg As String = cmBold & "Settings for User Name: " + sIAmUserName + smFeed
    End Sub

    ''' <summary>
    ''' Sizes the panel, labels and list from a base width of 800 plus the extra width ModColor
    ''' reports for the current window.
    ''' </summary>
    Private Sub FormVALRERELMenu_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim iIsWide As Integer = ModColor.modColorfunHowWideAmI(Me)
        Try
            PanelScreens.Width = 800 + iIsWide
            ' The first control named like the panel plus "PB" is given the panel's width; the
            ' loop stops at that first match.
            For Each ctl As Control In Me.Controls
                If UCase(ctl.Name) = UCase(PanelScreens.Name) & "PB" Then
                    ctl.Width = PanelScreens.Width
                    Exit For
                End If
            Next

            ' On the platform qfunWin7 reports, LabelF4 is 200 wide and sits 10 pixels in from the
            ' panel's right edge, and Label1 and Label2 stretch from Label1's left edge up to it.
            If qfunWin7() Then
                LabelF4.Width = 200
                LabelF4.Left = PanelScreens.Width - (LabelF4.Width + 10)
                LabelF4.BringToFront()
                Dim iii As Integer = LabelF4.Left - Label1.Left
                Label1.Width = iii
                Label2.Width = Label1.Width
            End If

            ' The list is 800 wide less a margin on both sides, plus the extra width: with Left 5
            ' and extra 200 that gives 990. Column 2 becomes 700 plus the extra width.
            ListView1.Width = 800 - (ListView1.Left + ListView1.Left) + iIsWide
            ListView1.Columns(2).Width = 700 + iIsWide
            ' The height subtracts caption, menu and horizontal scroll bar heights from the form
            ' height. Any exception in this block, such as the list having fewer than three
            ' columns, is swallowed and leaves the rest of the sizes as they were.
            ListView1.Height = Me.Height - (ListView1.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + SystemInformation.HorizontalScrollBarHeight)
            ModListView.psubListViewAddHorizontalBar(ListView1, LBar2)
        Catch
        End Try
    End Sub



    ''' <summary>
    ''' Opens a price page chosen by sDemoPriceCode; a value matching no case, including a renewal
    ''' page value set by psubInitialize, opens the general home page.
    ''' </summary>
    Private Sub LinkLabel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkLabel1.Click
        Try
            Dim myurl As String = "https://www.vendor.example/prices/pricesusc.html"

            Select Case UCase(sDemoPriceCode)
                Case "D71"
                    myurl = "https://www.vendor.example/prices/pricesuscD71.html"
                Case "D72"
                    myurl = "https://www.vendor.example/prices/pricesuscD72.html"
                Case "DSL"
                    myurl = "https://www.vendor.example/prices/pricesusc-exceldata.html"
                Case "D99"
                    myurl = "https://www.vendor.example/prices/pricesusc.html"
                Case "D98"
                    myurl = "https://www.vendor.example/prices/pricesusc07-schedules.html"
                Case "D01"
                    myurl = "https://www.vendor.example/prices/pricesusc01.html"
                Case "501"
                    myurl = "https://www.vendor.example/prices/pricesusc501.html"
                Case "D10"
                    myurl = "https://www.vendor.example/prices/pricesusc10.html"
                Case "D17"
                    myurl = "https://www.vendor.example/prices/pricesusc17.html"
                Case "D18"
                    myurl = "https://www.vendor.example/prices/pricesusc18.html"
                Case "D03"
                    myurl = "https://www.vendor.example/prices/pricesusc03.html"
                Case "D05", "DBD"
                    myurl = "https://www.vendor.example/prices/pricesusc05.html"
                Case "D04"
                    myurl = "https://www.vendor.example/prices/pricesusc04.html"
                Case "D12"
                    myurl = "https://www.vendor.example/prices/pricesusc12.html"
                Case "D13"
                    myurl = "https://www.vendor.example/prices/pricesusc05.html"
                Case "D14"
                    myurl = "https://www.vendor.example/prices/pricesusc14.html"
                Case "D15"
                    myurl = "https://www.vendor.example/prices/pricesusc15.html"
                Case "D16"
                    myurl = "https://www.vendor.example/prices/pricesusc16.html"
                Case "D20"
                    myurl = "https://www.vendor.example/prices/pricesusc20.html"
                Case "D30" 'Aloc
                    myurl = "https://www.vendor.example/prices/pricesusc-Allocate.html"
                Case "D40"
                    myurl = "https://www.vendor.example/prices/pricesusc-omni.html"
                Case "D61"
                    myurl = "https://www.vendor.example/prices/pricesusc61.html"
                Case "D62"
                    myurl = "https://www.vendor.example/prices/pricesusc62.html"
                Case "D63"
                    myurl = "https://www.vendor.example/prices/pricesusc63.html"
                Case Else
                    myurl = "https://www.vendor.example/fasbHome.html"
            End Select


            Dim sAnswer As String = "Y"

            If sAnswer = "Y" Then
                qsubShell(myurl, "", False)
                ' When a renewal code exists, the application ends right after the page is opened.
                If smRenewalCode <> "" Then
                    End
                End If
            End If
        Catch
            ' Any failure while opening the page is reported to the user instead of being thrown.
            qsubOK("Could not open the web page", "Error")
        End Try
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Opens the default mail program with a prefilled subject and a body that names the running
    ''' program without its ".exe" ending; %0D%0A is an encoded line break that starts the question
    ''' on a new line.
    ''' </summary>
    Private Sub LinkLabel2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkLabel2.Click
        Try
            Dim myurl As String = "mailto:support@vendor.example"
            Dim sProgramName As String = ModRENLAVO.smProgram.Replace(".exe", "")
            myurl += "?subject=Accounting Software Demo&body=I have installed the demo program " & sProgramName & " and have a question:%0D%0A"
            qsubShell(myurl, "", False)
        Catch
            qsubOK("Could not open email", "Error")
        End Try
        Me.Refresh()
    End Sub

End Class
