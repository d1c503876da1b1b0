' Sets up the schedule screen, routes function keys, label clicks and context-menu items to shared
' handlers, and clears shared state on close. Load lays out the F-key labels, builds
' alMoveCursorArray in a fixed order, picks an Excel layout file from smUSCchoice, then runs
' psubMyMainMenu and psubInitialize before setting bIAmLoaded. Keys and left mouse clicks both go
' through the btnfN_Click handlers, which call the psub routines, so both paths behave the same.
' The F2 and F8 handlers set alGraph aside while printing and put it back afterwards. Closing can
' be cancelled over the clipboard, and Closed saves column widths and input data before replacing
' the module lists.
Imports System.Data.SqlClient
Imports System.Math
Imports System.IO.Path
Imports System.IO
Partial Public Class FormVALREREL44
   Inherits MasterForm


   Private Sub FormVALREREL44_Load(sender As System.Object, e As System.EventArgs)

      Me.Text = samCompanies(imCompanyNumber, 4)
      qsubSetFormSizes(Me)
      ' salPage only carries the form's controls into qsubSetControls; it is left as an empty list
      ' afterwards.
      salPage = New ArrayList()
      salPage.AddRange((Controls))
      moddata.ModForm.qsubSetControls(salPage)
      salPage = New ArrayList()
      iKeepMyFormHeight = iMyFormHeight 'Need to do this before expanding the other panels'height for all-purpose uses
      With PanelScreens
         .Top = 0
         .Left = 0
      End With
      psubModColorBlueFade(Me, PanelScreens)
      Dim i As Integer
      ' Labels are chained left to right as F1, F7, F6, F3, F11, F8, F9, each 150 wide with a 10
      ' gap: with F1 at Left 0, F7 starts at 160, F6 at 320 and F3 at 480.
      If qfunWin7() = True Then
         LabelF1.Width = 150
         LabelF7.Width = LabelF1.Width
         LabelF7.Left = LabelF1.Left + LabelF1.Width + 10
         LabelF6.Width = LabelF1.Width
         LabelF6.Left = LabelF7.Left + LabelF7.Width + 10
         LabelF3.Width = LabelF1.Width
         LabelF3.Left = LabelF6.Left + LabelF6.Width + 10
         LabelF11.Width = LabelF1.Width
         LabelF11.Left = LabelF3.Left + LabelF3.Width + 10
         LabelF8.Width = LabelF1.Width
         LabelF8.Left = LabelF11.Left + LabelF11.Width + 10
         LabelF9.Width = LabelF1.Width
         LabelF9.Left = LabelF8.Left + LabelF8.Width + 10
         LabelF4.Width = 150
         LabelCopyRow.Left = 0
         LabelCopyRow.Width = 120
         TboxCopyRow.Left = LabelCopyRow.Left + LabelCopyRow.Width + 2
         ' Only the widths depend on bmMarketing; the Left chain below runs either way, so in
         ' marketing mode it is built from the designer widths.
         If bmMarketing = False Then
            DP1.Width = 300
            LabelClick.Width = 200
            CBFontSize.Width = 60
            With CBQuickCalcs
               .Width = .Width + 50
            End With
         End If
         DP1.Left = RTB1.Left
         ' LabelClick ends 2 pixels before DP1: with DP1.Left 400 and LabelClick width 200,
         ' LabelClick.Left is 198.
         LabelClick.Left = DP1.Left - (LabelClick.Width + 2)
         LabelMonthsToCalculate.Width = 160
         LabelMonthsToCalculate.Left = DP1.Left + DP1.Width + 10
         CBFontSize.Left = LabelMonthsToCalculate.Left + LabelMonthsToCalculate.Width + 2
         CBQuickCalcs.Left = CBFontSize.Left + CBFontSize.Width + 10
         LabelMaturedRecords.Width = LabelMaturedRecords.Width + 50
         Label1.Left = LabelMaturedRecords.Left + LabelMaturedRecords.Width + 5
         Label1.Width = Label1.Width + 100
         GroupBox2.Left = Label1.Left + Label1.Width + 5
      End If
      alMLVColumnNames = New ArrayList()
      ' Panel1 starts 4 pixels below the begin-date group and reaches to 4 pixels short of
      ' iMyFormHeight; Resize later recomputes its height from the real form height.
      With Panel1
         .Top = GroupBoxBeginDate.Top + GroupBoxBeginDate.Height + 4
         .Height = iMyFormHeight - (Panel1.Top + 4)
      End With
      ' Without allocation, F9 is hidden and F3 is moved onto F4's row and brought in front.
      If bmAllocate = False Then
         LabelF9.Visible = False
         LabelF3.Top = LabelF4.Top
         LabelF3.BringToFront()
      Else
         LabelF9.Visible = True
      End If
      ' The order of this list drives the label initialisation loop below and qsubMoveCursor at
      ' the end of Load; for choice "40", F5 is hidden, left out of the list and never
      ' initialised, and F1 is moved to F7's row.
      alMoveCursorArray = New ArrayList()
      With alMoveCursorArray
         .Add(LabelF1)
         .Add(LabelF2)
         .Add(LabelF3)
         .Add(LabelF4)
         Select Case smUSCchoice
            Case "40"
               LabelF5.Visible = False
               LabelF1.Top = LabelF7.Top
            Case Else
               .Add(LabelF5)
               ToolTip1.SetToolTip(LabelF5, " Click to view required column layout and cell values. ")
         End Select
         .Add(LabelF6)
         .Add(LabelF7)
         .Add(LabelF8)
         .Add(LabelF9)
         .Add(LabelF11)
      End With
      LabelF11.Visible = False  'we put up the labels in load.
      CBFontSize.Visible = False  'we put up cboxes in cbox Leave
      CBQuickCalcs.Visible = False
      LabelMonthsToCalculate.Visible = False   'This applies to all screens
      With alMoveCursorArray
         Dim lbl As Label
         ' Runs after F11 and the combo boxes are hidden, and passes each label its trimmed
         ' caption.
         For i = 0 To .Count - 1   'We set function numbers
            lbl = .Item(i)
            modLabelInit(lbl, 0, True, Trim(lbl.Text))
         Next i
      End With
      With ToolTip1
         .SetToolTip(LabelF1, " Opens the larger Help screen with option to print. ")
         .SetToolTip(LabelF2, " Click to preview and print the schedule. ")
         .SetToolTip(LabelF3, " Click to copy the schedule for pasting elsewhere, such as Excel. ")
         .SetToolTip(LabelF4, " Click to close this screen. ")
         .SetToolTip(LabelF6, " Click when ready to paste data. ")
         .SetToolTip(LabelF8, " Click to select from a list of available reports. ")
         .SetToolTip(LabelF9, " Click to edit Allocation Methods and cost/revenue centers. ")
         .SetToolTip(LabelF11, " Click to open the Graph screen. ")
         .SetToolTip(TBoxOverride, " See documentation at the right side of screen. ")
         .SetToolTip(DP1, " Click dropdown to set Processing Month. ")
         .SetToolTip(TboxCopyRow, " Set to the first row number being copied from the spreadsheet. " +
                     smFeed + " When doing column copies, set value to 1 ")
         ' GetToolTip reads the text set on the line before, so TboxCopyRow must get its tip
         ' before LabelCopyRow copies it; the same holds for CBFontSize and GroupBoxBeginDate
         ' below.
         .SetToolTip(LabelCopyRow, ToolTip1.GetToolTip(TboxCopyRow))
         .SetToolTip(CBFontSize, " Click to change the number of months being recognized (including calendar date month). " +
                     smFeed + " Accumulated and balances will be ""as of"" ending period. " +
                     smFeed + " Use this feature for budgeting/forecasting purposes. ")
         .SetToolTip(LabelMonthsToCalculate, ToolTip1.GetToolTip(CBFontSize))
         .SetToolTip(GroupBoxBeginDate, " Please view the documentation, above right, for what ""Future Begin Date"" buttons do. ")
         .SetToolTip(RB8, ToolTip1.GetToolTip(GroupBoxBeginDate))
         .SetToolTip(RB9, ToolTip1.GetToolTip(GroupBoxBeginDate))
      End With
      ' Only choices 9, 10 and 11 set these caption fields; any other choice keeps the values they
      ' already hold.
      Select Case smUSCchoice
         Case "9", "10", "11"
            sExpense = "Expense"
            sIncome = "Income"
            sPrincipal = "Principal"
            sPurchase = "1stPayment"
            sMature = "Term"
            sPD = "EI"
      End Select
      ' Any choice not listed keeps template "1"; choice "44" gives "5", and every "#" in
      ' smVALRERELExcelLayoutFile is replaced with it.
      Dim sTemplateNumber As String = "1"
      Select Case smUSCchoice
         Case "9"
            sTemplateNumber = "1"
         Case "10"
            sTemplateNumber = "2"
         Case "11"
            sTemplateNumber = "3"
         Case "13", "40", "44"
            sTemplateNumber = "5"
      End Select
      sExcelFileName = smVALRERELExcelLayoutFile.Replace("#", sTemplateNumber)
      LabelF7.Visible = True
      ' F7 stays visible either way; with no layout file, sExcelFileName is cleared and the
      ' tooltip offers to open any Excel file.
      If System.IO.File.Exists(sExcelFileName) = False Then
         bOurExcelFileExists = False
         sExcelFileName = ""
         ToolTip1.SetToolTip(LabelF7, " Click to open an Excel file. ")
      Else
         bOurExcelFileExists = True
         ToolTip1.SetToolTip(LabelF7, " Click to open Excel file " + sExcelFileName + ". ")
      End If
      psubMyMainMenu()
      psubInitialize()
      ' ListView1 is the only control registered before psubModColorSetFontSizes applies the font
      ' sizes.
      alModColorChangeFontsForTheseForms = New ArrayList()
      alModColorChangeFontsForTheseForms.Add(Me.ListView1)
      psubModColorSetFontSizes()
      Try
         ' this catches when the Windows button was clicked, as Windows is slow to answer back - sometimes.
         Me.WindowState = Windows.Forms.FormWindowState.Maximized
      Catch ex As Exception
      End Try
      Label1.Visible = False 'This belongs to LabelWhichButton - we are done setting up the first menu button and view listview; button in memory
      ' Set only after all setup above, including the maximize attempt, has run.
      bIAmLoaded = True

      'Cursor off, definitively
      Me.Cursor = System.Windows.Forms.Cursors.Default

      moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
   End Sub
   ''' <summary>
   ''' Escape and F1 always act; every other F key, and Ctrl+C and Ctrl+V, fire only while the
   ''' matching label is visible, so a hidden button cannot be reached from the keyboard.
   ''' </summary>
   Private Sub FormJournalPaste_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs)

      smKeyDown = e.KeyCode
      Select Case smKeyDown
         Case Keys.Escape
            psubEscape()
         Case Keys.F1
            psubF1()
         Case Keys.F2
            If LabelF2.Visible = True Then
               btnf2_Click(sender, New System.EventArgs)
            End If
         Case Keys.F3
            If LabelF3.Visible = True Then
               btnf3_Click(sender, New System.EventArgs)
            End If
         Case Keys.C
            ' The Ctrl state comes from Control.ModifierKeys at the time of the event; Ctrl+C runs
            ' the same copy as F3, and Ctrl+V below the same paste as F6.
            If (Windows.Forms.Control.ModifierKeys And Keys.Control) = Keys.Control Then
               If LabelF3.Visible = True Then
                  btnf3_Click(sender, New System.EventArgs)
               End If

            End If
         Case Keys.F4
            If LabelF4.Visible = True Then
               btnf4_Click(sender, New System.EventArgs)
            End If
         Case Keys.F5
            If LabelF5.Visible = True Then
               btnf5_Click(sender, New System.EventArgs)
            End If
         Case Keys.F6
            If LabelF6.Visible = True Then
               btnf6_Click(sender, New System.EventArgs)
            End If
         Case Keys.V
            If (Windows.Forms.Control.ModifierKeys And Keys.Control) = Keys.Control Then
               If LabelF6.Visible = True Then
                  btnf6_Click(sender, New System.EventArgs)
               End If

            End If
         Case Keys.F7
            If LabelF7.Visible = True Then
               btnf7_Click(sender, New System.EventArgs)
            End If
         Case Keys.F8
            If LabelF8.Visible = True Then
               btnf8_Click(sender, New System.EventArgs)
            End If
         Case Keys.F9
            If LabelF9.Visible = True Then
               btnF9_Click(sender, New System.EventArgs)
            End If
         Case Keys.F11
            If LabelF11.Visible = True Then
               btnf11_Click(sender, New System.EventArgs)
            End If

      End Select
   End Sub
   ''' <summary>
   ''' A fresh menu is built on every popup and passed with the cleared ContextMenu1 to
   ''' qsubAreMenusIdentical; the target box falls back to RTB1 when there is no source control or
   ''' RTB1 was clicked.
   ''' </summary>
   Private Sub ContextMenu1_Popup(sender As Object, e As System.EventArgs) Handles ContextMenu1.Popup
      Dim box As Windows.Forms.Control = ContextMenu1.SourceControl
      If box Is Nothing Then
         box = RTB1
      ElseIf qfunWasIClicked(RTB1) = True Then
         box = RTB1
      End If
      ContextMenu1.MenuItems.Clear()
      Dim menu1 As New ContextMenu
      Dim bIAmaBox As Boolean = moddata.ModForm.qfunAmIABox(box)
      With menu1.MenuItems
         ' Trim runs before Replace, so a caption " F1 Help " becomes " Help".
         .Add(Trim(LabelF1.Text).Replace("F1", ""), New System.EventHandler(AddressOf btnf1_Click))
         If LabelF6.Visible = True Then
            .Add("-")
            .Add("Paste Excel data", New System.EventHandler(AddressOf btnf6_Click))
         End If
         ' Without bmVALREREL53IsActive the menu offers F8 and F2, plus F11 for choices 13 and 44;
         ' with it, F2 and the NET report.
         If bmVALREREL53IsActive = False Then
            .Add("-")
            .Add(mmenuF8)
            .Add(mMenuF2)
            Select Case smUSCchoice
               Case "13", "44"
                  .Add("-")
                  .Add(mmenuF11)
            End Select

         Else
            ' With bmVALREREL53IsActive set, the separator is added here, before the box check, so box
            ' items still get exactly one separator above them.
            .Add("-")
            .Add(mMenuF2)
            .Add(mMenuNETReport)
            If bIAmaBox = True Then
               .Add("-")
            End If
         End If


         ' An exception from QsubBoxMenuAddTo is swallowed, and the menu keeps the items added
         ' before it.
         If bIAmaBox = True Then
            Try
               If bmVALREREL53IsActive = False Then
                  .Add("-")
               End If
               QsubBoxMenuAddTo(menu1)
            Catch
            End Try
         End If
      End With
      qsubAreMenusIdentical(ContextMenu1, menu1)
   End Sub
   ''' <summary>
   ''' Same build as ContextMenu1 but without the help and paste items, with RTB2 as the fallback
   ''' box and F11 also offered for choice "40".
   ''' </summary>
   Private Sub ContextMenu2_Popup(sender As Object, e As System.EventArgs) Handles ContextMenu2.Popup
      Dim box As Windows.Forms.Control = ContextMenu2.SourceControl
      If box Is Nothing Then
         box = RTB2
      ElseIf qfunWasIClicked(RTB2) = True Then
         box = RTB2
      End If
      ContextMenu2.MenuItems.Clear()
      Dim menu1 As New ContextMenu
      Dim bIAmaBox As Boolean = moddata.ModForm.qfunAmIABox(box)
      With menu1.MenuItems
         If bmVALREREL53IsActive = False Then
            .Add(mmenuF8)
         End If
         .Add(mMenuF2)
         .Add(mMenuNETReport)
         If bmVALREREL53IsActive = False Then
            Select Case smUSCchoice
               Case "13", "40", "44"
                  .Add("-")
                  .Add(mmenuF11)
            End Select
         Else
            .Add("-")
         End If
         If bIAmaBox = True Then
            Try
               If bmVALREREL53IsActive = False Then
                  .Add("-")
               End If
               QsubBoxMenuAddTo(menu1)
            Catch
            End Try
         End If
      End With
      qsubAreMenusIdentical(ContextMenu2, menu1)
   End Sub
   ''' <summary>
   ''' Only the left button acts; right and middle clicks on the label do nothing here.
   ''' </summary>
   Private Sub LabelF4_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles LabelF4.MouseUp
      If e.Button = Windows.Forms.MouseButtons.Left Then
         btnf4_Click(sender, New System.EventArgs)
      End If

   End Sub
   ''' <summary>
   ''' btnf4 and btnEscape both end in psubEscape, the same routine the Escape key calls.
   ''' </summary>
   Private Sub btnf4_Click(sender As System.Object, e As System.EventArgs)
      psubEscape()
   End Sub
   Private Sub btnEscape_Click(sender As System.Object, e As System.EventArgs)
      psubEscape()
   End Sub
   Private Sub btnf1_Click(sender As System.Object, e As System.EventArgs)
      psubF1()
   End Sub
   Private Sub btnf7_Click(sender As System.Object, e As System.EventArgs)
      psubF7()
   End Sub
   Private Sub LabelF7_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles LabelF7.MouseUp
      If e.Button = Windows.Forms.MouseButtons.Left Then
         btnf7_Click(sender, New System.EventArgs)
      End If

   End Sub
   Private Sub btnPrintPrefs_Click(sender As System.Object, e As System.EventArgs)
      psubPrintPrefs()
   End Sub

   ''' <summary>
   ''' Calls psubF1 directly rather than through btnf1_Click; the result is the same.
   ''' </summary>
   Private Sub LabelF1_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs)
      If e.Button = Windows.Forms.MouseButtons.Left Then
         psubF1()
      End If

   End Sub

   ''' <summary>
   ''' The prompt comes only after the list was copied; if qfunShouldClipboardbeCleared returns
   ''' False, the close is cancelled and the form redrawn.
   ''' </summary>
   Private Sub FormVALREREL44_Closing(sender As System.Object, e As System.ComponentModel.CancelEventArgs)
      If bLVwasCopied = True Then
         If qfunShouldClipboardbeCleared(False) = False Then
            e.Cancel = True
            Me.Refresh()
         End If
      End If
   End Sub

   ''' <summary>
   ''' Column widths for report 1 are saved from ListView1 before it is disposed at the end, and
   ''' psubSaveInputData runs before the shared lists are replaced with empty ones.
   ''' </summary>
   Private Sub FormJournalPaste_Closed(ByVal sender As Object, ByVal e As System.EventArgs)
      imRVWidthReportNumber = 1
      modLVsubReopenAndSaveReportWidths(1, ListView1)
      bFASBisBalloon = False
      psubSaveInputData()
      alFASBLoanPaydownNumbers = New ArrayList
      alFASBLoanPaydownAmounts = New ArrayList
      alMLVColumnNames = New ArrayList()   'This is emptied at the very end in our tiny menu screen
      almMethods = New ArrayList()
      almRecords = New ArrayList()
      alFASBErrors = New ArrayList()
      ListView1.Dispose()
   End Sub
   ''' <summary>
   ''' A left click clears the list selection, then opens any help link at the caret position in
   ''' RTB1; failures are ignored.
   ''' </summary>
   Private Sub RTB1_mouseup(sender As Object, e As System.Windows.Forms.MouseEventArgs)
      If e.Button = Windows.Forms.MouseButtons.Left Then
         ListView1.SelectedItems.Clear()
         Try
            moddata.ModForm.qsubRTBOpenHelpLink(RTB1.SelectionStart, RTB1, sRTBLinks)
         Catch
         End Try
      End If
   End Sub
   ''' <summary>
   ''' Widths are a base of 800 plus modColorfunHowWideAmI: with iAdd 200, PanelScreens is 1000 wide
   ''' and RTB1 reaches 1000 minus its Left.
   ''' </summary>
   Private Sub FormVALREREL44_Resize(sender As Object, e As System.EventArgs)
      Dim iAdd As Integer = modColorfunHowWideAmI(Me)
      Try
         PanelScreens.Width = 800 + iAdd
         Dim c As Control
         For Each c In Me.Controls
            ' The first control named like PanelScreens plus "PB", in any case, gets the same
            ' width.
            If UCase(c.Name) = UCase(PanelScreens.Name) & "PB" Then
               c.Width = PanelScreens.Width
               Exit For
            End If
         Next
         If qfunWin7() = True Then
            LabelF4.Left = PanelScreens.Width - (LabelF4.Width + 10)
            LabelF4.BringToFront()
         End If
         ' Any exception ends the resize at once, and the remaining steps are skipped.
         RTB1.Width = 800 - RTB1.Left + iAdd
         Panel1.Width = 800 - Panel1.Left + iAdd
         ListView1.Width = Panel1.Width
         ' Panel1's height leaves room for the caption, menu and horizontal scroll bar heights.
         Panel1.Height = Me.Height - (Panel1.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + SystemInformation.HorizontalScrollBarHeight)
         ListView1.Height = Panel1.Height - ListView1.Top
         psubListViewAddHorizontalBar(ListView1, LBar2)
         With LBar2
            ' psubListViewAddHorizontalBar places LBar2 first, and it is then shifted by Panel1's
            ' offset within the form.
            .Top += Panel1.Top
            .Left += Panel1.Left
         End With
      Catch
      End Try
   End Sub
   ''' <summary>
   ''' alGraph is empty while printing; alMem holds its items and refills a new list afterwards, so
   ''' alGraph is always a fresh list on return, empty if it was empty before.
   ''' </summary>
   Private Sub btnf2_Click(sender As System.Object, e As System.EventArgs)
      'lists
      Dim alMem As New ArrayList
      If alGraph.Count > 0 Then
         alMem.AddRange(alGraph)
         alGraph = New ArrayList
      End If
      psubPrintListView(True)
      ' Reset after printing so the report width number is 1 again.
      imRVWidthReportNumber = 1
      If alMem.Count > 0 Then
         alGraph = New ArrayList
         alGraph.AddRange(alMem)
      Else
         alGraph = New ArrayList
      End If

   End Sub
   ''' <summary>
   ''' Uses the same set-aside and restore of alGraph as btnf2 around the journal reports.
   ''' </summary>
   Private Sub btnf8_Click(sender As System.Object, e As System.EventArgs)
      Dim alMem As New ArrayList
      If alGraph.Count > 0 Then
         alMem.AddRange(alGraph)
         alGraph = New ArrayList
      End If
      psubF8PrintJournal()
      ' The list takes the keyboard back from the closed reports, so F8 and F3 are heard again.
      ListView1.Focus()
      imRVWidthReportNumber = 1
      If alMem.Count > 0 Then
         alGraph = New ArrayList
         alGraph.AddRange(alMem)
      Else
         alGraph = New ArrayList
      End If
   End Sub

   Private Sub LabelF9_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles LabelF9.MouseUp
      If e.Button = Windows.Forms.MouseButtons.Left Then
         btnF9_Click(sender, New System.EventArgs)
      End If

   End Sub

   Private Sub btnF9_Click(sender As System.Object, e As System.EventArgs)
      psubF9LoadSetupEditPMethods()
   End Sub
   Private Sub LabelF2_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs)
      If e.Button = Windows.Forms.MouseButtons.Left Then
         btnf2_Click(sender, New System.EventArgs)
      End If

   End Sub
   Private Sub LabelF5_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles LabelF5.MouseUp
      If e.Button = Windows.Forms.MouseButtons.Left Then
         btnf5_Click(sender, New System.EventArgs)
      End If

   End Sub

   ''' <summary>
   ''' After qfunOpenAForm returns, the cursor is moved back over the labels and reset to default.
   ''' </summary>
   Private Sub btnf5_Click(sender As System.Object, e As System.EventArgs)
      qfunOpenAForm(Me, "USCLAYOUTS")
      moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
      Me.Cursor = System.Windows.Forms.Cursors.Default
   End Sub


   Private Sub btnf6_Click(sender As System.Object, e As System.EventArgs)
      psubF6()
      Try
         ' Resets the quick-calc box to its first entry after pasting; an empty combo box throws,
         ' and that is ignored.
         CBQuickCalcs.Text = CBQuickCalcs.Items(0)
      Catch
      End Try
   End Sub
   Private Sub LabelF6_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles LabelF6.MouseUp
      If e.Button = Windows.Forms.MouseButtons.Left Then
         btnf6_Click(sender, New System.EventArgs)
      End If

   End Sub
   ''' <summary>
   ''' Visibility is checked here too, so a call from any path does nothing while F11 is hidden, as
   ''' Load leaves it.
   ''' </summary>
   Private Sub btnf11_Click(sender As System.Object, e As System.EventArgs)
      If LabelF11.Visible = True Then
         psubF11()
      End If
   End Sub

   Private Sub LabelF11_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles LabelF11.MouseUp
      If e.Button = Windows.Forms.MouseButtons.Left Then
         btnf11_Click(sender, New System.EventArgs)
      End If

   End Sub
   Private Sub btnf3_Click(sender As System.Object, e As System.EventArgs)
      psubCopyListView()
   End Sub

   Private Sub LabelF8_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles LabelF8.MouseUp
      If e.Button = Windows.Forms.MouseButtons.Left Then
         btnf8_Click(sender, New System.EventArgs)
      End If

   End Sub

   Private Sub LabelF3_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs)
      If e.Button = Windows.Forms.MouseButtons.Left Then
         btnf3_Click(sender, New System.EventArgs)
      End If

   End Sub
   Private Sub psubShowMarketing_click(sender As System.Object, e As System.EventArgs)
      ' The marketing text is shown as a modal dialog and disposed once it closes.
      Dim frm4 As New FormMarketingRTB
      frm4.ShowDialog(Me)
      frm4.Dispose()
   End Sub

End Class
