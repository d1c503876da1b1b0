' Builds the help text shown on the file import screen, sets up the screen when it loads, and
' routes keys, context menus and label clicks to the actions behind the F-key labels. The help
' text in pfunRTB1Text is assembled line by line from formatting markers, smFeed breaks and
' settings flags, so what is shown depends on the flags at the moment it is called. psubF1 sets
' bExcludeF1enlarge before that text is built and resets it afterwards, so the enlarged help omits
' its own "click F1 to enlarge" hint. The load routine lays out the labels, fills
' alMoveCursorArray and sets tooltips, and both KeyDown and the F1 routine use that array
' afterwards.
Imports System.Windows.Forms.Keys
Imports System.Windows.Forms.MouseButtons

Imports System.Drawing.Color
Imports System.Windows.Forms.DialogResult

Imports System.Math
Imports System.IO
Imports RENLAVO.ModDocVALREREL
Imports RENLAVO.ModDocumentation

Partial Public Class FormVALREREL17
    Inherits MasterForm

#Region "Events"

#Region "Private Functions"


    ''' <summary>
    ''' Builds the rich text for the RTB1 help area by appending sections in a fixed order. Each
    ''' section begins with a cmBold heading, and optional sections depend on flags such as
    ''' bShortFile, bmOkayToOpenAndImportAFile, bmAllocate, sPercentFile and bTheyHaveTheTaxOption.
    ''' Three shared documentation blocks are appended at the end.
    ''' </summary>
    Private Function pfunRTB1Text() As String
        Dim sReturn As String
        sReturn = cmBold & cmGreen & "File import screen for " & modfunUSCname(smUSCchoice) & smFeed
        ' bExcludeF1enlarge is True only while psubF1 is building the enlarged copy, so the hint
        ' appears only in the normal on-screen help.
        If Not bExcludeF1enlarge Then
            sReturn = sReturn & cmItalic & cmFont08 & "(click F1 to enlarge this area)" & smFeed
        End If
        sReturn = sReturn & smFeed

        Select Case smUSCchoice
            Case "16"
        End Select

        If bShortFile Then
            If bShortFile Then
                sReturn = sReturn & cmBold & cmGreen & "Running the demo ...." & smFeed
                sReturn = sReturn & "     1) Press " & Chr(34) & "F7" & Chr(34) & " or click the " & Chr(34) & "Open Excel F7" & Chr(34) & " icon along top row." & smFeed
                ' When direct opening and importing is allowed, the demo steps describe
                ' Import/Open; otherwise they describe the open, copy and paste steps numbered 2
                ' to 4.
                If bmOkayToOpenAndImportAFile Then
                    sReturn = sReturn & "      You can Import a file or Open a file." & smFeed
                    sReturn = sReturn & "           Open:  If you Open the file, you can view the worksheet, highlight all records, copy records and paste to this software screen." & smFeed
                Else
                    sReturn = sReturn & "     2) Open worksheet file." & smFeed
                    sReturn = sReturn & "     3) Copy the entire worksheet." & smFeed
                    sReturn = sReturn & "     4) On this screen, press " & Chr(34) & "F6" & Chr(34) & " or click the " & Chr(34) & "Paste F6" & Chr(34) & " icon." & smFeed
                End If
                ' ibShortCount is inserted as-is, so the record limit shown here always matches
                ' the value in that variable.
                sReturn = sReturn & "          The demo is a live version of the software restricted to an import maximum of " & ibShortCount & " records." & smFeed
                If bmAllocate Then
                    sReturn = sReturn & "     To Allocate, place an Allocation Method anywhere in a general ledger account number Column." & smFeed
                End If
                sReturn = sReturn & smFeed

            End If
        End If


        ' The percentage file section appears only when a file name is set; the worksheet name is
        ' shown with it even if it is empty.
        If sPercentFile <> "" Then
            sReturn = sReturn & cmBold & "Percentage File name:" & smFeed
            sReturn = sReturn & "     " & sPercentFile & smFeed
            sReturn = sReturn & "     Worksheet: " & sPercentSheetName & smFeed
            sReturn = sReturn & smFeed
        End If

        If sCancellationsFile <> "" Then
            sReturn = sReturn & cmBold & "Cancellations File name:" & smFeed
            sReturn = sReturn & "     " & sCancellationsFile & smFeed
            sReturn = sReturn & smFeed
        End If

        ' Both branches print the same heading with Yes or No, so the SubTotals setting is always
        ' reported whatever its value.
        If bAlwaysDoTotalsOnly Then
            sReturn = sReturn & cmBold & "SubTotals Only = Yes  " & cmSplit & "(Do not display records)." & smFeed
        Else
            sReturn = sReturn & cmBold & "SubTotals Only = No  " & cmSplit & "(Display all records)." & smFeed
        End If


        sReturn = sReturn & cmItalic & cmFont08 & "   Change setting or find out more about " & Chr(34) & "SubTotals Only" & Chr(34) & " on the File menu dropdown" & smFeed
        sReturn = sReturn & smFeed

        sReturn = sReturn & cmBold & "Calendar Date" & smFeed
        sReturn = sReturn & "Set to the month for which deferral recognition, accumulated and balance should be calculated." & smFeed
        sReturn = sReturn & "     The dd portion of the selected month is ignored." & smFeed
        sReturn = sReturn & "     After importing, the date can be changed and records will be recalculated for the newly selected month." & smFeed
        ' The extra note about records with a Setup Date after the calendar date is shown only
        ' when that display option is on.
        If bShowFutureRecordsAsBlankIfCalculatingAPriorDate Then
            sReturn = sReturn & "     Note: When the calendar date is prior to the Setup Date for a record, the system will display " & Chr(34) & "Not Setup yet" & Chr(34) & " in the Setup Date column and display blanks in other columns." & "  Doing so allows you to determine values for prior months by basically eliminating the record from totals." & smFeed
        End If
        sReturn = sReturn & smFeed

        ' Headings for the F-key sections use the trimmed caption of the matching label, so
        ' renaming a label's text also renames its help heading.
        sReturn = sReturn & cmBold & Trim(LabelF7.Text) & smFeed
        sReturn = sReturn & "Click to browse for a file and open Excel or other file types." & smFeed
        ' The copy/paste and Import instructions appear only when opening and importing a file
        ' directly is permitted; the browse sentence above them is always shown.
        If bmOkayToOpenAndImportAFile Then
            sReturn = sReturn & "     Once opened, highlight and copy data, then paste to this screen." & smFeed
            sReturn = sReturn & "Import:" & smFeed
            sReturn = sReturn & "     You can also Import a file directly without using copy/paste." & smFeed
            sReturn = sReturn & "     If an Excel file contains multiple worksheets, you will be asked which worksheet to import." & smFeed
            sReturn = sReturn & "     Non Excel files (tab delimited), can also be imported.  Select a file name with an extension that doesn't begin with " & Chr(34) & "xl" & Chr(34) & ", such as " & Chr(34) & ".txt" & Chr(34) & " indicating a text file." & smFeed

        End If
        sReturn = sReturn & smFeed

        sReturn = sReturn & cmBold & Trim(LabelF6.Text) & smFeed
        sReturn = sReturn & "Importing records using copy/paste." & smFeed
        sReturn = sReturn & "     If you have highlighted and copied worksheet records, press " & Chr(34) & "F6" & Chr(34) & " or click " & Chr(34) & Trim(LabelF6.Text) & Chr(34) & " to paste them to the software import screen and populate the listing." & smFeed
        sReturn = sReturn & smFeed

        sReturn = sReturn & cmBold & "About worksheet records ...." & smFeed
        sReturn = sReturn & "     Dollar amount and date value cell formats need to match Regional Settings for Number and Short Date, respectively." & smFeed
        sReturn = sReturn & "     The system will provide a data row number for any cell value errors.  A blank row or one with insufficient column data will be retained but not reported as an error." & smFeed
        sReturn = sReturn & smFeed

        sReturn = sReturn & cmBold & "After importing records, results can be:" & smFeed
        sReturn = sReturn & "     Viewed" & smFeed
        sReturn = sReturn & "     Uploaded to a general ledger system" & smFeed
        sReturn = sReturn & "     Sent to a printer" & smFeed
        sReturn = sReturn & "     Graphed" & smFeed
        sReturn = sReturn & "     Copied to Excel" & smFeed
        sReturn = sReturn & "     Recalculated by changing the date" & smFeed
        sReturn = sReturn & "     Viewed for all months for a record by" & smFeed
        sReturn = sReturn & "         double clicking its row" & smFeed
        sReturn = sReturn & smFeed
        ' The "Number of months" section is left out when a cancellations file is expected.
        If Not bCancellationsFileShouldExist Then
            sReturn = sReturn & cmBold & "Number of months to calculate " & cmSplit & cmItalic & cmFont08 & "(appears after importing)" & smFeed
            sReturn = sReturn & "Normally a value of " & Chr(34) & "1" & Chr(34) & "." & smFeed
            sReturn = sReturn & "Change value to view recognition for multiple months, as well as Accumulated and Balances as of the end of the period." & smFeed
            sReturn = sReturn & "     Number of months will include the calendar date month." & smFeed
            sReturn = sReturn & "     Combine any calendar date and up to 12 months.  Examples:" & smFeed
            sReturn = sReturn & "         Entire year:  Set the calendar date to January and number of months to 12." & smFeed
            sReturn = sReturn & "         Third quarter:  Set the calendar date to July and number of months to 3." & smFeed
            sReturn = sReturn & smFeed
        End If


        sReturn = sReturn & cmBold & "LT (Long Term) Balance calculation" & smFeed
        sReturn = sReturn & "The system:" & smFeed
        ' iLongTermMonths is inserted directly; for example, a value of 12 reads "long term
        ' definition period of 12 months".
        sReturn = sReturn & "     Amortizes the Original Deferral for the long term definition period of " & iLongTermMonths & " months." & smFeed
        sReturn = sReturn & "     Determines the Book Deferral Balance at that point." & smFeed
        sReturn = sReturn & "     LT (Long Term) Balance = Original Deferral - Book Deferral Balance" & smFeed
        sReturn = sReturn & smFeed

        If sPercentFile <> "" Then
            sReturn = sReturn & pfunLTRecognitionExplanation(False)
        End If

        If bTheyHaveTheTaxOption Then
            sReturn = sReturn & cmBold & "BOOK or TAX check box" & smFeed
            sReturn = sReturn & "Book (unchecked)" & smFeed
            sReturn = sReturn & "     The system calculates book amortization using the values imported from the worksheet." & smFeed
            sReturn = sReturn & "Tax (checked)" & smFeed
            sReturn = sReturn & "     The system determines a Taxable amortization Term for records and calculates Taxable Income over the Taxable Term.  More about this can be found below under " & Chr(34) & "System Overview" & Chr(34) & "." & smFeed
        End If

        sReturn = sReturn & smFeed

        ' The allocation section is added only with the Allocation option, matching the load
        ' routine, which makes LabelF9 visible only when bmAllocate is set.
        If bmAllocate Then
            sReturn = sReturn & cmBold & Trim(LabelF9.Text) & smFeed
            sReturn = sReturn & "Will be visible only if you have the Allocation option." & smFeed
            sReturn = sReturn & "     Click to add, edit and delete Allocation Methods." & smFeed
            sReturn = sReturn & "     To allocate an Amount on a row, replace the cost or revenue center or revenue center portion of a SC or SD general ledger account number with an Allocation Method." & smFeed
            sReturn = sReturn & smFeed
        End If
        sReturn = sReturn & smFeed

        sReturn = sReturn & cmBold & Trim(LabelF3.Text) & " " & cmSplit & cmItalic & cmFont08 & "(appears after importing)" & smFeed
        sReturn = sReturn & "Click to copy the calculation results from this screen and paste them to a spreadsheet." & smFeed
        sReturn = sReturn & cmBold & "Tip!" & "  Using F3 to delete many records ...." & smFeed
        sReturn = sReturn & "     Eventually you will want to delete fully amortized records in your spreadsheet." & smFeed
        sReturn = sReturn & "     The easiest way to determine which records should be deleted is to copy records on this screen and paste them to Row 1, column L (or other first unused column).  Then delete applicable records (rows).  When done, delete the columns you copied and pasted." & smFeed
        sReturn = sReturn & smFeed

        sReturn = sReturn & cmBold & Trim(LabelF2.Text) & " " & cmSplit & cmItalic & cmFont08 & "(appears after importing)" & smFeed
        sReturn = sReturn & "Click to view and print reports." & smFeed
        sReturn = sReturn & smFeed

        sReturn = sReturn & cmBold & Trim(LabelF11.Text) & " " & cmSplit & cmItalic & cmFont08 & "(appears after importing)" & smFeed
        sReturn = sReturn & "Click to view pasted data and calculation results in a graph format." & smFeed
        sReturn = sReturn & smFeed

        ' Shared documentation blocks come last: two from the form's documentation module keyed
        ' "D10" and "D11", then the general block "D01".
        sReturn = sReturn & PfunModVALRERELDocD("D10")
        sReturn = sReturn & PfunModVALRERELDocD("D11")
        sReturn = sReturn & PfunModDoc("D01")
        sReturn = sReturn & smFeed
        Return sReturn
    End Function

    ''' <summary>
    ''' Clears RTB2 as a side effect and returns only the header line, so calling this discards
    ''' whatever RTB2 was showing.
    ''' </summary>
    Private Function pfunRTB2Text() As String
        RTB2.Clear()
        Return "Import results:" & smFeed
    End Function

    Private Function pfunLTRecognitionExplanation(ByVal bInclude As Boolean) As String
        Dim sReturn As String
        sReturn = ""
        Return sReturn
    End Function

    ''' <summary>
    ''' Builds the text RTB2 shows before any import: a fixed sentence followed by the shared
    ''' start-up text.
    ''' </summary>
    Private Function pfunRTB2TextOnOpening() As String
        Dim sReturn As String

        sReturn = "Import results will be displayed here." & smFeed
        sReturn = sReturn & qfunUSCRTB2StartUpText()

        ' When TboxCopyRow is visible, the copy-from-row text replaces everything built above
        ' rather than being appended to it.
        If TboxCopyRow.Visible Then
            sReturn = modfunVALRERELCopyFromRowText()
        End If

        Return sReturn
    End Function

#End Region


#Region "Subroutines"

    ''' <summary>
    ''' An empty message is replaced with a generic one so the error box never opens blank. serror
    ''' is ByVal, so the caller's variable is not changed.
    ''' </summary>
    Private Sub psubdisplayerror(ByVal serror As String)
        If serror = "" Then
            serror = "A result could not be obtained based on the Input data."
        End If
        qfunMsgBox(serror,
                     "Error", "O", "O", "")

    End Sub

    ''' <summary>
    ''' Escape, the F4 key, the F4 label and btnEscape all end up here, and each of them closes the
    ''' form.
    ''' </summary>
    Private Sub psubEscape()

        psubclose()

    End Sub

    Private Sub psubclose()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows a wait cursor while the enlarged help is built and displayed, then restores the
    ''' default cursor.
    ''' </summary>
    Private Sub psubF1()
        Me.Cursor = Cursors.WaitCursor

        ' The flag must be set before pfunRTB1Text runs. The function is evaluated as the argument
        ' to qsubQuickHelp, so the text is built while the flag is True, and the flag is reset
        ' straight after so the on-screen help keeps the enlarge hint.
        bExcludeF1enlarge = True
        ModForm.qsubQuickHelp(pfunRTB1Text)
        bExcludeF1enlarge = False

        ' The same label list that the load routine filled is passed here again once help has been
        ' shown.
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default


    End Sub
#End Region

#End Region


    ''' <summary>
    ''' Sets the title, sizes and colours, lays out the F-key labels, registers labels and tooltips,
    ''' and picks the layout file name. It then initializes the menu and screen and maximizes the
    ''' window. bIAmLoaded is set only after all of this has run.
    ''' </summary>
    Private Sub FormVALREREL17_Load(sender As Object, e As EventArgs)
        ' The caption comes from column 4 of the current company's row in samCompanies.
        Me.Text = samCompanies(imCompanyNumber, 4)

        qsubSetFormSizes(Me)
        ' salPage is filled with the form's top-level controls only for the qsubSetControls call,
        ' then replaced with a new empty list.
        salPage = New ArrayList
        salPage.AddRange(Me.Controls)

        ModForm.qsubSetControls(salPage)
        salPage = New ArrayList
        ' Saves iMyFormHeight as it stands after qsubSetFormSizes has run.
        iKeepMyFormHeight = iMyFormHeight
        With PanelScreens
            .Top = 0
            .Left = 0
        End With
        psubModColorBlueFade(Me, PanelScreens)

        alMLVColumnNames = New ArrayList 'Add Column numbers and sorted column number

        With Panel1
            ' Panel1 sits 2 pixels below Label1 and fills the rest of the form less 4 pixels. For
            ' example, Label1 Top 10 and Height 20 give Top 32, and with iMyFormHeight 700 the
            ' Height becomes 700 - 36 = 664. The Height line reads the Top value just assigned, so
            ' these two lines must stay in this order.
            .Top = Label1.Top + Label1.Height + 2
            .Height = iMyFormHeight - (Panel1.Top + 4)
        End With

        ' On this branch the F-key labels are given a width of 150 and chained left to right with
        ' 10-pixel gaps, in the order F1, F7, F6, F3, F11, F2, F9. With LabelF1.Left = L, F7
        ' starts at L+160, F6 at L+320 and F9 at L+960. Each Left depends on the previous label,
        ' so the order of these assignments matters.
        If qfunWin7() Then
            LabelF1.Width = 150
            LabelF7.Width = LabelF1.Width
            LabelF7.Left = LabelF1.Left + LabelF1.Width + 10

            LabelF6.Width = LabelF1.Width
            LabelF6.Left = LabelF7.Left + LabelF7.Width + 10

            LabelF3.Width = LabelF1.Width
            LabelF3.Left = LabelF6.Left + LabelF6.Width + 10
            LabelF11.Width = LabelF1.Width
            LabelF11.Left = LabelF3.Left + LabelF3.Width + 10
            LabelF2.Width = LabelF1.Width
            LabelF2.Left = LabelF11.Left + LabelF11.Width + 10
            LabelF9.Width = LabelF1.Width
            LabelF9.Left = LabelF2.Left + LabelF2.Width + 10
            LabelF4.Width = 150


            LabelCopyRow.Width = 150
            TboxCopyRow.Width += 10


            LabelClick.Width = 250
            DP1.Width = 300
            LabelCopyRow.Left = 0
            TboxCopyRow.Left = LabelCopyRow.Left + LabelCopyRow.Width + 4
            ' LabelClick is placed to end 2 pixels left of RTB1, and DP1 starts 2 pixels after
            ' LabelClick, so the date picker begins at RTB1.Left.
            LabelClick.Left = RTB1.Left - (LabelClick.Width + 2)
            DP1.Left = LabelClick.Left + LabelClick.Width + 2

            Label1.Width += 150

            ' CBFontSize follows the widened Label1, and CB1 follows CBFontSize with a 40-pixel
            ' gap, so Label1's width must be set before these lines run.
            CBFontSize.Left = Label1.Left + Label1.Width + 4
            CB1.Width += 100
            CB1.Left = CBFontSize.Left + CBFontSize.Width + 40

        End If

        ' LabelF8 is hidden when uploading is not enabled; nothing here makes it visible
        ' otherwise.
        If bmUpload = False Then
            LabelF8.Visible = False
        End If

        If bmAllocate Then
            LabelF9.Visible = True
        End If

        ' LabelF11 and CBFontSize start hidden; the help text describes both as appearing only
        ' after importing.
        LabelF11.Visible = False
        CBFontSize.Visible = False

        ' Nine labels are registered: F1 to F7, F9 and F11. LabelF8 is not in the list. Each label
        ' is initialized with its own trimmed caption, and the list is later passed to
        ' qsubMoveCursor here and in psubF1.
        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelF1)
            .Add(LabelF2)
            .Add(LabelF3)
            .Add(LabelF4)
            .Add(LabelF5)
            .Add(LabelF6)
            .Add(LabelF7)
            .Add(LabelF9)
            .Add(LabelF11)
        End With
        Dim iX As Int32
        For iX = 0 To alMoveCursorArray.Count - 1
            Dim lb1 As Label = alMoveCursorArray.Item(iX)
            modLabelInit(lb1, 0, True, Trim(lb1.Text), "", True)
        Next

        With ToolTip1
            .SetToolTip(LabelF1, " Opens the larger Help screen with option to print. ")
            .SetToolTip(LabelF2, " Click to preview and print the schedule. ")
            .SetToolTip(LabelF3, " Click to copy the schedule for pasting elsewhere, such as Excel. ")
            .SetToolTip(LabelF4, " Click to close this screen. ")
            .SetToolTip(LabelF5, " Click to view required column layout and cell values. ")
            .SetToolTip(LabelF6, " Click when ready to paste data. ")
            .SetToolTip(DP1, " Click dropdown to set Processing Month. ")
            .SetToolTip(TboxCopyRow, " Set to the first row number being copied from the spreadsheet. " & smFeed &
                                     " When doing column copies, set value to 1 ")
            ' The row-number label reuses the text box's tooltip, so the two always show the same
            ' text.
            .SetToolTip(LabelCopyRow, ToolTip1.GetToolTip(TboxCopyRow))
            .SetToolTip(LabelF9, " Click to edit Allocation Methods and cost/revenue centers. ")
            .SetToolTip(LabelF11, " Click to open the Graph screen. ")
            .SetToolTip(CBFontSize, " Click to change the number of months for which deferrals are " & smFeed &
                                    " being recognized, from and including the calendar month. ")
        End With


        ' The default is "1". Choices "14", "15", "16" and "17" map to "6", "7", "8" and "17", and
        ' every "#" in smVALRERELExcelLayoutFile is replaced by the chosen value.
        Dim sMonthsIfEnteredAsBlank As String
        sMonthsIfEnteredAsBlank = "1"

        Select Case smUSCchoice
            Case "14"
                sMonthsIfEnteredAsBlank = "6"
            Case "15"
                sMonthsIfEnteredAsBlank = "7"
            Case "16"
                sMonthsIfEnteredAsBlank = "8"
            Case "17"
                sMonthsIfEnteredAsBlank = "17"
        End Select

        sExcelFileName = smVALRERELExcelLayoutFile.Replace("#", sMonthsIfEnteredAsBlank)
        LabelF7.Visible = True


        bOurExcelFileExists = False
        sExcelFileName = ""
        ToolTip1.SetToolTip(LabelF7, " Click to open an Excel file. ")

        psubMyMainMenu()
        psubInitialize()


        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        ' Both Try blocks swallow exceptions, so a failure to maximize or focus the list does not
        ' stop the rest of the load.
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
        End Try

        Try
            ListView1.Focus()
        Catch ex As Exception
        End Try
        Label1.Visible = False

        bIAmLoaded = True

        Me.Cursor = Cursors.Default
        ModForm.qsubMoveCursor(alMoveCursorArray)
    End Sub

    ''' <summary>
    ''' Stores the key code in smKeyDown, then runs the matching action only when its label is
    ''' visible, so an action whose label is hidden cannot be reached from the keyboard.
    ''' </summary>
    Private Sub FormJournalPaste_KeyDown(sender As Object, e As KeyEventArgs)

        smKeyDown = e.KeyCode

        Select Case smKeyDown
            Case vbKeyEscape : psubEscape()
            Case vbKeyF1 : psubF1()

            Case vbKeyF2 : If LabelF2.Visible Then btnf2_Click(sender, New System.EventArgs)
            Case vbKeyF3 : If LabelF3.Visible Then btnf3_Click(sender, New System.EventArgs)
            ' Ctrl+C runs the same copy action as F3, and Ctrl+V runs the same paste action as F6,
            ' each under the same visibility check. ModifierKeys is read at the moment the key is
            ' pressed.
            Case vbKeyC : If (ModifierKeys And Keys.Control) = Keys.Control Then
                    If LabelF3.Visible Then btnf3_Click(sender, New System.EventArgs)
                End If
            Case vbKeyF4 : If LabelF4.Visible Then btnf4_Click(sender, New System.EventArgs)
            ' F5 and F8 are matched but do nothing here.
            Case vbKeyF5
            Case vbKeyF6 : If LabelF6.Visible Then btnf6_Click(sender, New System.EventArgs)
            Case vbKeyV : If (ModifierKeys And Keys.Control) = Keys.Control Then
                    If LabelF6.Visible Then btnf6_Click(sender, New System.EventArgs)
                End If
            Case vbKeyF7 : If LabelF7.Visible Then btnf7_Click(sender, New System.EventArgs)
            Case vbKeyF8
            Case vbKeyF9 : If LabelF9.Visible Then btnF9_Click(sender, New System.EventArgs)
            Case vbKeyF11 : If LabelF11.Visible Then btnf11_Click(sender, New System.EventArgs)


        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds the right-click menu each time it opens. If no source control is reported, RTB1 is
    ''' used, and RTB1 also wins when qfunWasIClicked reports it. The new menu is then passed with
    ''' ContextMenu1 to qsubAreMenusIdentical.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim bBoxIsCurrent As Boolean
        Dim ctrl1 As Control = ContextMenu1.SourceControl


        If ctrl1 Is Nothing Then
            ctrl1 = RTB1
        Else
            If qfunWasIClicked(RTB1) Then ctrl1 = RTB1
        End If

        ContextMenu1.MenuItems.Clear()
        Dim conmenu As New ContextMenu

        bBoxIsCurrent = ModForm.qfunAmIABox(ctrl1)


        With conmenu.MenuItems
            .Add(Trim(LabelF1.Text).Replace("F1", ""), AddressOf btnf1_Click)

            If LabelF6.Visible Then
                .Add("-")
                .Add("Paste rows copied from a worksheet", AddressOf btnf6_Click)
            End If
            ' The copy item is always listed but is enabled only when ListView1 holds at least one
            ' row.
            Dim bEnableCopyToExcel As Boolean = False
            If ListView1.Items.Count > 0 Then bEnableCopyToExcel = True
            .Add("-")
            .Add("Copy rows for pasting to a worksheet", AddressOf btnf3_Click).Enabled = bEnableCopyToExcel

            ' Box-specific entries are added only when the source control is a box. Any exception
            ' from adding them is swallowed, so the menu still opens with the standard items.
            If bBoxIsCurrent Then
                Try
                    .Add("-")
                    QsubBoxMenuAddTo(conmenu)
                Catch

                End Try
            End If

        End With
        qsubAreMenusIdentical(ContextMenu1, conmenu)
    End Sub

    ''' <summary>
    ''' Same pattern as ContextMenu1 but for RTB2. Its menu holds only the box entries, so it is
    ''' empty when the source control is not a box.
    ''' </summary>
    Private Sub ContextMenu2_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextMenu2.Popup
        Dim bBoxIsCurrent As Boolean
        Dim ctrl1 As Control = ContextMenu2.SourceControl


        If ctrl1 Is Nothing Then
            ctrl1 = RTB2
        Else
            If qfunWasIClicked(RTB2) Then ctrl1 = RTB2
        End If

        ContextMenu2.MenuItems.Clear()
        Dim conmenu As New ContextMenu

        bBoxIsCurrent = ModForm.qfunAmIABox(ctrl1)


        With conmenu.MenuItems

            If bBoxIsCurrent Then
                Try
                    QsubBoxMenuAddTo(conmenu)
                Catch

                End Try
            End If
        End With
        qsubAreMenusIdentical(ContextMenu2, conmenu)
    End Sub

    ''' <summary>
    ''' Only the left button triggers the close; other buttons are ignored.
    ''' </summary>
    Private Sub LabelF4_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF4.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            btnf4_Click(sender, New System.EventArgs)
        End If
    End Sub

    Private Sub btnf4_Click(sender As Object, e As EventArgs)
        psubEscape()
        Exit Sub
    End Sub

    Private Sub btnEscape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubEscape()
    End Sub

    Private Sub btnf1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubF1()
    End Sub

    Private Sub btnf7_Click(sender As Object, e As EventArgs)
        psubF7()
    End Sub

    ''' <summary>
    ''' A left-button release on LabelF7 runs the same psubF7 path as the F7 key.
    ''' </summary>
    Private Sub LabelF7_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF7.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            btnf7_Click(sender, New System.EventArgs)
        End If
    End Sub

    Private Sub btnPrintPrefs_Click(sender As Object, e As EventArgs)
        psubPrintPrefs()
    End Sub

End Class
