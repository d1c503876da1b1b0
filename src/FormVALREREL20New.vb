' Builds this form's own menu, loads and saves two per-company settings, and prepares the input
' controls and list view. The settings are the journal voucher debit/credit level and the
' SubTotals Only display flag. psubInitialize reads the settings file first, then fills the font
' size box, stretches RTB2 over RTB1, renders both rich text boxes, restores presets, builds the
' columns and names them from the two date pickers. Changing either setting in a dialog rewrites
' the file through psubSetJVOption. A changed journal level also replays the records held in
' alReDoArray through psubF6, but only when sWasDate is non-empty.
Imports System.Windows.Forms
Imports System.IO
Partial Public Class FormVALREREL20New
  Inherits MasterForm


  Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox

  Friend WithEvents DP1 As System.Windows.Forms.DateTimePicker
  Friend WithEvents DP2 As System.Windows.Forms.DateTimePicker
  Dim sJVChoice As String
  ''' <summary>
  ''' The company number in the name gives each company its own settings file. Line one holds the
  ''' journal level "1" to "4"; line two holds "1" for all records or "2" for SubTotals Only.
  ''' </summary>
  Dim sJVFileName As String = "JVFileChoices20-" & ModCustomer.imCompanyNumber & ".txt"






  Dim sWasDate As String

  Dim sCalcDate As String



  ''' <summary>
  ''' Stays disabled unless psubRefreshInput finds and unpacks the presets file without an
  ''' exception.
  ''' </summary>
  Private mMenuRefresh As New MenuItem("Assigned")
  Private mMenuF6 As System.Windows.Forms.MenuItem

  ''' <summary>
  ''' Builds a new MainMenu and then replaces MainMenu1's items with it through Clear and MergeMenu.
  ''' Reports and Copy schedule start disabled. The journal item's text, with "&amp;" removed, is
  ''' also used as the title of the option box in psubAskJVOption.
  ''' </summary>
  Private Sub psubMyMainMenu()

    Dim MyMainMenu As New MainMenu
    With MyMainMenu.MenuItems
      .Add(ModForm.MainMenu1.MenuItems(0).Text)  'File
      ' Each nested With targets the last top-level item, so its entries go under the heading just
      ' added.
      With MyMainMenu.MenuItems(MyMainMenu.MenuItems.Count - 1).MenuItems

        .Add("Open &Excel", New System.EventHandler(AddressOf btnf7_Click))
        .Add("-")
        .Add("&Print Preferences", New System.EventHandler(AddressOf btnPrintPrefs_Click))
        .Add("-")
        mMenuF2 = New MenuItem("&Reports", New System.EventHandler(AddressOf btnf2_Click))
        mMenuF2.Enabled = False
        .Add(mMenuF2)
        mMenuF3 = New MenuItem("&Copy schedule", New System.EventHandler(AddressOf btnf3_Click))
        mMenuF3.Enabled = False
        .Add(mMenuF3)
        .Add("-")
        mMenuF6 = New MenuItem("Set &Journal posting debit, credit level", New System.EventHandler(AddressOf SetJVChoice_Click))
        mMenuF6.Enabled = True
        .Add(mMenuF6)
        .Add("-")
        .Add("Set S&ubTotals Only display option", New System.EventHandler(AddressOf SetTotalsOnly_Click))
        .Add("-")
        .Add("E&xit", New System.EventHandler(AddressOf btnEscape_Click))
        If bmMarketing Then
          .Add("-")
          .Add("Marketing ....")
          .Add("&Marketing Screen", New System.EventHandler(AddressOf psubShowMarketing_click))
        End If
      End With

      .Add(WBarEdit)
      .Add("&PasteExcel")
      MyMainMenu.MenuItems(MyMainMenu.MenuItems.Count - 1).MenuItems.Add("&Paste worksheet records", New System.EventHandler(AddressOf btnf6_Click))

      .Add("&View")

      With MyMainMenu.MenuItems(MyMainMenu.MenuItems.Count - 1).MenuItems
        .Add("&Font: Set display style and size", New System.EventHandler(AddressOf qsubmenuLVFontFamily_Click))
        Dim MenuViewFontList As New Windows.Forms.MenuItem("Font: &Size only")
        pfunModColorGetViewMenuFonts(MenuViewFontList)
        ' Drops the first entry that pfunModColorGetViewMenuFonts added to the size-only list.
        MenuViewFontList.MenuItems.RemoveAt(0)
        .Add(MenuViewFontList)
      End With

      .Add("&Help")
      With MyMainMenu.MenuItems(MyMainMenu.MenuItems.Count - 1).MenuItems
        .Add(WBarHelpFiles)
        .Add("-")
        .Add("&Enlarge Help display", New System.EventHandler(AddressOf btnf1_Click))
        .Add("-")
        ' Prices, Email and Call appear only when smPricePageLink is not blank, and all three
        ' share the same handler.
        If Trim(smPricePageLink) <> "" Then
          .Add("&Prices", New System.EventHandler(AddressOf qsubAboutHelp_Click))
          .Add("-")
          .Add("&Email a question", New System.EventHandler(AddressOf qsubAboutHelp_Click))
          .Add("-")
          .Add("&Call us", New System.EventHandler(AddressOf qsubAboutHelp_Click))
          .Add("-")
        End If
        .Add(WBarAbout)
      End With

    End With

    MainMenu1.MenuItems.Clear()
    MainMenu1.MergeMenu(MyMainMenu)
  End Sub
  ''' <summary>
  ''' The dialog opens only if imError is 0 after locking with "P". The Finally block disposes the
  ''' dialog and unlocks even when the dialog throws. The cursor is moved and reset in every case.
  ''' </summary>
  Private Sub psubPrintPrefs()

    Me.Cursor = Cursors.WaitCursor
    qsubLock("P")
    If imError = 0 Then
      Dim X As System.Windows.Forms.Form = New FormPrintPrefs
      Try
        X.ShowDialog(Me)
      Catch ex As Exception
        Dim msg As String = Err.Description + smFeed + smFeed + ex.ToString + smFeed
        qsubInternalError("An error occurred trying to open (or while operating within) module: " _
         & X.Name + smFeed, msg)
      Finally
        X.Dispose()
        Try
          Me.Refresh()
          qsubUnLock("P")
        Catch
        End Try
      End Try
    End If
    ModForm.qsubMoveCursor(alMoveCursorArray)
    Me.Cursor = Cursors.Default

  End Sub

  ''' <summary>
  ''' icount is an imported record count. Above 25,000 the message adds advice, and above 250,000 it
  ''' also adds a caution; for example, 30,000 gets the advice but no caution. With a count of 0,
  ''' the note says the choice applies to the next import. Cancel, or choosing the current value,
  ''' returns without saving. A change saves the file and redraws RTB1.
  ''' </summary>
  Private Sub psubAskTotalsOnlyOption(icount As Integer)
    Dim imsg = smFeed
    If icount > 25000 Then
      imsg += "Imported records count is " + Format(icount, "#,##0") + smFeed
      imsg += "When importing a large number of records, " +
        "the system operates more efficiently when set to """ + "SubTotals Only" + """." + smFeed
      imsg += cmItalic + cmFont08 +
        "    The """ + "SubTotals Only" + """ setting can also be found and changed on the " +
        "File menu dropdown." + smFeed
      imsg += cmItalic + cmFont08 +
        "    Cancel button applies to this dialog.  " +
        "Any import in progress will continue under the current setting." + smFeed
      imsg += smFeed
      If icount > 250000 Then
        imsg += cmBold + cmRed + "Caution:" + smFeed
        imsg += "Importing more than 200,000 records without using " +
                """SubTotals Only"" could, depending upon your system " +
                "resources, the number of records imported and other factors, lead to computer memory issues." + smFeed
        imsg += smFeed
      End If
    End If
    imsg += "The current """ + "SubTotals Only" + """ setting is:"
    If bAlwaysDoTotalsOnly Then
      imsg += "     Yes"
    Else
      imsg += "     No"
    End If
    imsg += smFeed
    imsg += smFeed
    imsg += "Yes = General ledger SubTotal Rows only." + smFeed
    imsg += "      Records will not be displayed (a shorter list, faster to produce)." + smFeed
    imsg += "      Minimizes or eliminates computer memory issues for very large files." + smFeed
    imsg += "      All records will be accounted for.  They just won't clutter the list " +
             "with rows and rows of detail." + smFeed
    imsg += "      The system will still display the first record on the first row." + smFeed
    imsg += "      Auditing purposes:  Set this value to " + """No""," +
            " then import a single worksheet or copy/paste selected rows." + smFeed
    imsg += "           You'll be able to view these records and " +
            "display a detail schedule for any of them." + smFeed
    imsg += smFeed
    imsg += "No = Display all records and general ledger SubTotal rows." + smFeed
    imsg += smFeed
    imsg += "Please select a choice." + smFeed
    If icount = 0 Then
      imsg += cmItalic + cmFont08 +
        "    A new choice will be applicable for the next import." + smFeed
    End If

    Dim msg As String = qfunMsgBox(imsg + qfunPadForBiggerMsgBox(400),
                                    "Display options", "YNC", "C", "")
    If msg = "C" Then Exit Sub

    Select Case msg
      Case "Y"
        If bAlwaysDoTotalsOnly Then Exit Sub

        bAlwaysDoTotalsOnly = True
        psubSetJVOption()
        psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text)

      Case "N"
        If bAlwaysDoTotalsOnly = False Then Exit Sub

        bAlwaysDoTotalsOnly = False
        psubSetJVOption()
        psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text)
    End Select

  End Sub

  ''' <summary>
  ''' Offers the four levels through alFormOptionArray, where each entry is a tag and the choice
  ''' text joined by cmChar. The list is rebuilt empty after the dialog so later dialogs do not
  ''' inherit these options.
  ''' </summary>
  Private Sub psubAskJVOption()
    Dim imsg As String = "Set Debit and Credit creation level for" _
    + " Journal Voucher and posting file " + smFeed _
    + "Current level is " + sJVChoice + smFeed _
    + smFeed

    Dim sChoice1 As String = "1 = Create Debit at SD level.  " + "Create Credit at SC level."
    imsg += sChoice1 + smFeed _
    + "       Postings are at the SubTotal level.  " _
    + "Creates fewest number of transactions." + smFeed _
    + "Note:  The following choices are not recommended when importing" _
    + " thousands of records because the number of individual posting transactions will be significant:" + smFeed

    Dim sChoice2 As String = "2 = Create a Debit for each record.  " + "Create Credit at SC level."
    imsg += sChoice2 + smFeed

    Dim sChoice3 As String = "3 = Create Debit at SD level.  " + "Create a Credit for each record."
    imsg += sChoice3 + smFeed

    Dim sChoice4 As String = "4 = Create a Debit for each record.  " + "Create a Credit for each record."
    imsg += sChoice4 + smFeed _
    + "     Creates the most number of posting transactions, two for each record." + smFeed _
    + smFeed
    imsg += cmChar + "Transaction count" + cmChar + "150" + cmChar + "Display" + cmChar + "10"

    alFormOptionArray = New ArrayList
    alFormOptionArray.Add("Fewest" + cmChar + sChoice1)
    alFormOptionArray.Add("More" + cmChar + sChoice2)
    alFormOptionArray.Add("More" + cmChar + sChoice3)
    alFormOptionArray.Add("Most" + cmChar + sChoice4)

    Dim sOldJVChoice As String = sJVChoice

    Dim msg As String = ModForm.qfunOptionBox(Me, imsg,
                                              Me.mMenuF6.Text.Replace("&", ""), "C", "C", "", True)
    Me.Refresh()
    alFormOptionArray = New ArrayList

    If msg <> "C" Then

      Try
        ' qfunOptionBox leaves the selected row in smHelpDescription as a zero-based index. For
        ' example, picking the third row gives "2", which becomes choice "3". If that value does
        ' not convert, the old choice is kept.
        Dim iChoice As Integer = CInt(smHelpDescription)
        iChoice = iChoice + 1
        sJVChoice = CStr(iChoice)
      Catch
        sJVChoice = sOldJVChoice
      End Try

      ' If the choice changed, it is saved and the earlier records are replayed. The records move
      ' from alReDoArray into alPastedArray, and alReDoArray is emptied. psubF6 then runs with
      ' bTheyPasted False, after which bTheyPasted is set back to True.
      If sJVChoice <> sOldJVChoice Then
        psubSetJVOption()
        If sWasDate <> "" Then
          If alReDoArray.Count > 0 Then
            ' While bIAmLoaded is False, the font size box is reset to "1" and the second-period
            ' months and first-pass interest list are cleared.
            bIAmLoaded = False
            CBFontSize.Text = "1"
            iSecondPeriodMonths = 0

            alPass1Interest = New ArrayList
            bIAmLoaded = True

            alPastedArray = New ArrayList
            alPastedArray.AddRange(alReDoArray)
            alReDoArray = New ArrayList

            bTheyPasted = False
            psubF6()
            bTheyPasted = True

          End If
        End If

      End If

    End If
    alFormOptionArray = New ArrayList
  End Sub

  ''' <summary>
  ''' Starts from level "1" with SubTotals Only off, so these defaults remain if the read throws. A
  ''' missing or empty file is treated as the lines "1" and "1". Only a second line of exactly "2"
  ''' turns SubTotals Only on. The first line is used as read, without checking it.
  ''' </summary>
  Private Sub psubGetJVOption()
    Dim alTemp As New ArrayList
    sJVChoice = "1"
    bAlwaysDoTotalsOnly = False

    Try

      alTemp = modDataFunReadAnyFileNew(sJVFileName, "Journal Voucher Display")
      If alTemp.Count = 0 Then
        alTemp.Add("1")
        alTemp.Add("1")
      End If

      sJVChoice = CStr(alTemp.Item(0))

      Try
        If alTemp.Count > 1 Then
          If CStr(alTemp.Item(1)) = "2" Then
            bAlwaysDoTotalsOnly = True

          Else
            bAlwaysDoTotalsOnly = False

          End If
        End If
      Catch ex As Exception
      End Try

    Catch

    End Try

  End Sub

  ''' <summary>
  ''' Writes the same two-line layout that psubGetJVOption reads. Exceptions are ignored, so a
  ''' failed save leaves the in-memory values unchanged but not stored.
  ''' </summary>
  Private Sub psubSetJVOption()
    Try
      Dim alTemp As New ArrayList
      alTemp.Add(sJVChoice)
      If bAlwaysDoTotalsOnly = False Then
        alTemp.Add("1")
      Else
        alTemp.Add("2")
      End If

      modDatasubSaveAnyFile(sJVFileName, "Journal Voucher Display", alTemp, True)

    Catch
    End Try

  End Sub
  ''' <summary>
  ''' psubGetJVOption must run before RTB1 is rendered, because pfunRTB1Text is drawn with the
  ''' settings already loaded.
  ''' </summary>
  Private Sub psubInitialize()

    bmUpload = True
    psubGetJVOption()

    CBFontSize.Items.Clear()
    Dim ifor As Integer
    For ifor = 1 To 12
      CBFontSize.Items.Add(CStr(ifor))
    Next
    CBFontSize.Text = "1"


    DP1.Value = Date.Today

    Dim X As RichTextBox = RTB2
    ' Extends RTB2 so its bottom lines up with RTB1's bottom. For example, with RTB2.Top 100,
    ' RTB1.Top 300 and RTB1.Height 200, the height becomes 400.
    X.Height = RTB1.Top + RTB1.Height - RTB2.Top
    X.BringToFront()
    psubModDocCreateRichTextBox(RTB2, True, pfunRTB2TextOnOpening)

    psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text)

    psubRefreshInput()

    ' Eight named columns are followed by four blank 50-wide columns at indexes 8 to 11, whose
    ' headers psubSetLV1ColumnNames clears. Two more columns are added when multiple worksheets
    ' are allowed, and one trailing blank column is always added.
    ModInvokeListViewColumnsClear(ListView1)
    With ListView1.Columns
      .Add("Row", 100, HorizontalAlignment.Left)
      .Add("Description", 300, HorizontalAlignment.Left)
      .Add("Begin Date", 100, HorizontalAlignment.Right)
      .Add("Amount", 200, HorizontalAlignment.Right)
      .Add("Term", 100, HorizontalAlignment.Right)
      .Add("For Month", 200, HorizontalAlignment.Right)
      .Add("Accumulated", 200, HorizontalAlignment.Right)
      .Add("Balance", 200, HorizontalAlignment.Right)
    End With

    For ifor = 1 To 4
      ModInvokeListViewAddColumn(ListView1, "", 50, HorizontalAlignment.Left)
    Next

    If bmOkayToImportMultipleWorksheets Then
      ModInvokeListViewAddColumn(ListView1, "", 200, HorizontalAlignment.Left)
      ModInvokeListViewAddColumn(ListView1, "", 100, HorizontalAlignment.Right)
    End If
    ModInvokeListViewAddColumn(ListView1, "", 50, HorizontalAlignment.Left)

    ' Sizes samRecord to imMaxFields + 1 entries before the column names are set.
    ReDim samRecord(imMaxFields)
    samRecord(0) = " "
    psubSetLV1ColumnNames()

  End Sub
  ''' <summary>
  ''' When the presets file exists, its first stored line is unpacked and the refresh menu is
  ''' enabled. A read failure is ignored and leaves the menu disabled. Without the file,
  ''' samRecord(2) is set to "1", DP1 becomes today, and DP2 becomes smDate adjusted by
  ''' modAddTime(14, 3). The pickers are then loaded from samRecord(3) and samRecord(12); if either
  ''' conversion fails, the remaining picker values stay as they were.
  ''' </summary>
  Private Sub psubRefreshInput()
    mMenuRefresh.Enabled = False

    If System.IO.File.Exists(smVALRERELPresets) = True Then
      Try
        Dim alTemp As ArrayList = modDataFunReadAnyFile(smVALRERELPresets, "Input Data")
        modUnpack(CStr(alTemp.Item(0)))
        mMenuRefresh.Enabled = True

      Catch
      End Try
    Else
      samRecord(2) = "1"

      DP1.Value = Date.Today

      Dim X As Date = modGetDate(smDate, True)
      X = modAddTime(X, 14, 3)
      DP2.Value = X


    End If

    TboxCopyRow.Text = samRecord(2)

    Try
      DP1.Value = CDate(ShowAnyDate(samRecord(3)))
      DP2.Value = CDate(ShowAnyDate(samRecord(12)))
    Catch
    End Try

    pfunAssignDays()

  End Sub
  ''' <summary>
  ''' The substrings assume a ten-character mm/dd/yyyy string from ChangeToMDY. For example,
  ''' "03/05/2024" yields "3/5/24", so column 5 reads like "3/5/24To12/31/24". Column 4 gets
  ''' "CalcTO" in both branches. The list items and the headers of columns 8 to 11 are cleared.
  ''' Report widths are recomputed only when bIAmLoaded is False.
  ''' </summary>
  Private Sub psubSetLV1ColumnNames()
    Try
      sCalcDate = ChangeToMDY(DP1.Value.ToShortDateString)
    Catch
      sCalcDate = smDate
    End Try

    Dim sd1 As String = ChangeToMDY(DP1.Value.ToShortDateString)
    Dim sd2 As String = ChangeToMDY(DP2.Value.ToShortDateString)
    Dim iMonth1 As String = Format(CInt(sd1.Substring(0, 2)), "#0")
    Dim iMonth2 As String = Format(CInt(sd2.Substring(0, 2)), "#0")
    Dim iYear1 As String = Format(CInt(sd1.Substring(3, 2)), "#0")
    Dim iYear2 As String = Format(CInt(sd2.Substring(3, 2)), "#0")
    Dim sbeg As String = iMonth1 + "/" + iYear1 + "/" + sd1.Substring(8, 2)
    Dim send As String = iMonth2 + "/" + iYear2 + "/" + sd2.Substring(8, 2)
    pfunAssignDays()
    iCalcCounter = 0            'Initialize Counter for Form Clear

    bFASBZERORATEOKAY = False
    With ListView1
      .Columns(5).Text = sbeg + "To" + send

      Select Case smUSCchoice
        Case "20"
          .Columns(4).Text = "CalcTO"

        Case Else
          .Columns(4).Text = "CalcTO"

      End Select

    End With
    RTB2.Refresh()

    ListView1.Items.Clear()
    Dim i As Integer

    For i = 1 To 4
      ListView1.Columns(7 + i).Text = ""
    Next

    If bIAmLoaded = False Then
      imRVWidthReportNumber = 1
      modLVsubgetReportWidths(ListView1)
    End If

  End Sub
End Class
