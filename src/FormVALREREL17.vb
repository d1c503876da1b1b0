' Sets up the long-term deferral form. It builds the form's menus and asks the user for the
' journal voucher level, the SubTotals Only option and the Graphs option. Those options are read
' and written as up to three lines in the file named by sJVFileName. It also parses the company's
' default codes into accounts, periods and flags. psubInitialize drives start-up: it loads the
' saved options, then the company defaults, then prepares the date picker, rich text panels and
' list view. The dialogs share form-level fields such as bAlwaysDoTotalsOnly, bDoGraphs and
' sJVChoice with the load and save routines, and a changed answer is written back at once through
' psubSetJVOption.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices.Marshal
Imports System.IO
Imports Microsoft.Win32
Imports System.Reflection
Imports System.Net.Mail
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing

Partial Public Class FormVALREREL17
    Inherits MasterForm

#Region " ~~~  Menus "
    ' Menu
    Private Sub psubMyMainMenu()

        '   Menus

        Dim j As Integer

        ' The menu is assembled in a fresh MainMenu and merged into MainMenu1 only at the end, so
        ' the form's menu is replaced in one step rather than edited item by item.
        Dim MyMainMenu As New MainMenu
        With MyMainMenu

            ' The File caption is copied from the first top-level item of ModForm.MainMenu1 so it
            ' matches the main form; j then indexes the item just added, a pattern repeated for
            ' each top-level menu.
            .MenuItems.Add(ModForm.MainMenu1.MenuItems(0).Text)   '	File
            j = .MenuItems.Count - 1
            With .MenuItems(j).MenuItems
                .Add("Open &Excel", New System.EventHandler(AddressOf Me.btnf7_Click))
                .Add("-")
                .Add("P&rint Preferences", New System.EventHandler(AddressOf Me.btnPrintPrefs_Click))
                .Add("-")
                ' mMenuF2 and mMenuF3 are kept in fields and start disabled, so other code can
                ' enable report printing and schedule copying once there is something to print or
                ' copy.
                mMenuF2 = New MenuItem("&Print/view a report", New System.EventHandler(AddressOf Me.btnf2_Click))
                mMenuF2.Enabled = False
                .Add(mMenuF2)
                mMenuF3 = New MenuItem("&Copy schedule", New System.EventHandler(AddressOf Me.btnf3_Click))
                mMenuF3.Enabled = False
                .Add(mMenuF3)
                .Add("-")

                ' mMenuF6 keeps the caption that psubAskJVOption strips of its ampersand and uses
                ' as the option dialog title.
                mMenuF6 = New MenuItem("&Journal Voucher:  Set posting debit, credit level", New System.EventHandler(AddressOf Me.SetJVChoice_Click))
                mMenuF6.Enabled = True
                .Add("S&ubTotals Only:  Set option to display or not display records", New System.EventHandler(AddressOf Me.SetTotalsOnly_Click))

                .Add("-")
                .Add("Create &Graphs:  Set option to create or not create a Graphs file", New System.EventHandler(AddressOf Me.SetGraphsOption_Click))

                .Add("-")
                mMenuF5 = New MenuItem("&Save Input data", New System.EventHandler(AddressOf Me.btnf5_Click))
                mMenuF5.Enabled = False
                .Add("E&xit", New System.EventHandler(AddressOf Me.btnEscape_Click))

                ' Marketing entries appear only when bmMarketing is set; the bare "Marketing ...."
                ' item has no handler and serves as a caption.
                If bmMarketing Then
                    .Add("-")
                    .Add("Marketing ....")
                    .Add("&Marketing Screen", New System.EventHandler(AddressOf psubShowMarketing_click))
                End If

            End With

            ' WBarEdit, WBarHelpFiles and WBarAbout are shared menu items inserted whole, submenus
            ' included.
            .MenuItems.Add(WBarEdit)

            .MenuItems.Add("&PasteExcel")
            j = .MenuItems.Count - 1
            With .MenuItems(j).MenuItems
                .Add("&Paste worksheet records", New System.EventHandler(AddressOf Me.btnf6_Click))
            End With

            .MenuItems.Add("&View")       '	View
            j = .MenuItems.Count - 1
            With .MenuItems(j).MenuItems
                .Add("&Font: Set display style and size", New System.EventHandler(AddressOf qsubmenuLVFontFamily_Click))

                ' Font sizes come from pfunModColorGetViewMenuFonts; its first generated entry is
                ' removed so this submenu offers sizes only, the family being set by the item
                ' above.
                Dim MV1 As New MenuItem("Font: &Size only")
                pfunModColorGetViewMenuFonts(MV1)
                MV1.MenuItems.RemoveAt(0)
                .Add(MV1)
            End With

            .MenuItems.Add("&Help")       '	Help
            j = .MenuItems.Count - 1
            With .MenuItems(j).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")
                .Add("&Enlarge Help display", New System.EventHandler(AddressOf Me.btnf1_Click))
                .Add("-")

                ' The Prices, Email and Call entries are added only when a price page link is
                ' configured, and all three share qsubAboutHelp_Click.
                If Trim(smPricePageLink) <> "" Then
                    .Add("&Prices", New System.EventHandler(AddressOf Me.qsubAboutHelp_Click))
                    .Add("-")
                    .Add("&Email a question", New System.EventHandler(AddressOf Me.qsubAboutHelp_Click))
                    .Add("-")
                    .Add("&Call us", New System.EventHandler(AddressOf Me.qsubAboutHelp_Click))
                    .Add("-")
                End If

                .Add(WBarAbout)
            End With

        End With

        ' Clearing before merging stops items from an earlier call from being duplicated when the
        ' menu is rebuilt.
        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(MyMainMenu)

    End Sub

    Private Sub psubPrintPrefs()

        Dim FormX As Form

        ' The form is locked with code "P" while the dialog is open; the dialog is shown only when
        ' qsubLock leaves imError at zero.
        Me.Cursor = Cursors.WaitCursor
        qsubLock("P")

        If imError = 0 Then
            FormX = New FormPrintPrefs
            Try
                FormX.ShowDialog(Me)
            Catch ex As Exception
                ' Any exception from the dialog is reported with its full text through
                ' qsubInternalError rather than passed up to the caller.
                Dim SErr As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                Dim SMess As String

                SMess = "An error occurred trying to open (or while operating within) module: " & FormX.Name & smFeed
                qsubInternalError(SMess, SErr)

            Finally
                ' Disposal, refresh and unlock run whether or not the dialog failed; failures in
                ' refresh or unlock are swallowed so they do not replace the reported error.
                FormX.Dispose()
                Try
                    Me.Refresh()
                    qsubUnLock("P")
                Catch
                End Try
            End Try
        End If

        ' The cursor is moved and restored even when the lock failed and the dialog was skipped.
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub psubAskTotalsOnlyOption(ByVal icount As Integer)

        Dim SMess As String = smFeed
        Dim SAnswer As String

        ' The count line appears only for a positive count, so passing zero asks the question
        ' without import details.
        If icount > 0 Then
            SMess = SMess & "Imported records count is " & Format(icount, "#,##0") & smFeed
            SMess = SMess & smFeed
        End If

        ' The advice appears only above dSubtotalsOnlyThresholdCount, and the 200,000 caution is
        ' nested inside it. With a threshold of 100,000, for example, 250,000 records get both
        ' paragraphs while 150,000 get only the advice.
        If icount > dSubtotalsOnlyThresholdCount Then
            SMess = SMess & "When importing a large number of records, the system operates more efficiently when set to ""SubTotals Only""." & smFeed
            SMess = SMess & cmItalic & cmFont08 & "    The ""SubTotals Only"" setting can also be found and changed on the File menu dropdown." & smFeed
            SMess = SMess & cmItalic & cmFont08 & "    Cancel button applies to this dialog.  Any import in progress will continue under the current setting." & smFeed
            SMess = SMess & smFeed

            If icount > 200000 Then
                SMess = SMess & cmBold & cmRed & "Caution:" & smFeed
                SMess = SMess & "Importing more than 200,000 records without using ""SubTotals Only"" could, depending upon your system resources, the number of records imported and other factors, lead to computer memory issues." & smFeed
                SMess = SMess & smFeed
            End If

        End If

        SMess = SMess & "The current ""SubTotals Only"" setting is:"
        If bAlwaysDoTotalsOnly Then
            SMess = SMess & "     Yes" & smFeed
        Else
            SMess = SMess & "     No" & smFeed
        End If

        SMess = SMess & smFeed
        SMess = SMess & "Yes = General ledger SubTotal Rows only." & smFeed
        SMess = SMess & "      Records will not be displayed (a shorter list, faster to produce)." & smFeed
        SMess = SMess & "           Also minimizes or eliminates computer memory issues for very large files." & smFeed
        SMess = SMess & "      All records will be accounted for.  They just won't clutter the list with rows and rows of detail." & smFeed
        SMess = SMess & "           The system will still display the first record as a sample on the first row." & smFeed
        SMess = SMess & "           (if no records have begun amortizing, the sample will not be displayed)" & smFeed
        SMess = SMess & "      Auditing purposes:  Set this value to ""No"", then import a single worksheet." & smFeed
        SMess = SMess & "           You'll be able to view these records and display a detail schedule for any of them." & smFeed
        SMess = SMess & smFeed
        SMess = SMess & "No = Not SubTotals only.  Display all records plus the general ledger SubTotal rows." & smFeed
        SMess = SMess & smFeed
        SMess = SMess & "Please select a choice." & smFeed

        ' Cancel is the default button. Yes and No act only when they change the setting; a change
        ' is saved at once through psubSetJVOption and RTB1 is rebuilt. Choosing the current value
        ' does nothing.
        SAnswer = qfunMsgBox(SMess & qfunPadForBiggerMsgBox(400), "Display options", "YNC", "C", "")
        Select Case SAnswer

            Case "C"

            Case "Y"
                If bAlwaysDoTotalsOnly = False Then
                    bAlwaysDoTotalsOnly = True
                    psubSetJVOption()
                    ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())
                End If

            Case "N"
                If bAlwaysDoTotalsOnly = True Then
                    bAlwaysDoTotalsOnly = False
                    psubSetJVOption()
                    ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())
                End If

            Case Else

        End Select

    End Sub

    Private Sub psubAskAboutGraphs()

        Dim SMess As String = smFeed
        Dim SAnswer As String

        SMess = SMess & "Do you want the system to take the time during an Import to create a Graphs file?" & smFeed
        SMess = SMess & "Current setting is "
        If bDoGraphs Then
            SMess = SMess & " Yes" & smFeed
        Else
            SMess = SMess & " No" & smFeed
        End If

        SMess = SMess & cmItalic & "     A change will become active during the next import" & smFeed
        SMess = SMess & smFeed
        ' No is the default button. Yes turns graphs on, and any answer other than Yes or Cancel,
        ' No included, turns them off. Both paths save through psubSetJVOption even when the value
        ' did not change.
        SAnswer = ModForm.qfunMsgBox(SMess, "Create Graphs file", "YNC", "N", "")
        Select Case SAnswer

            Case "C"

            Case "Y"
                bDoGraphs = True
                psubSetJVOption()

            Case Else
                bDoGraphs = False
                psubSetJVOption()

        End Select

    End Sub

    Private Sub psubAskJVOption()

        Dim SMess As String = ""
        Dim SLine2 As String = ""
        Dim SLine3 As String = ""
        Dim SanswerX As String = ""
        Dim SLastAnswer As String = ""

        SMess = "Set Debit and Credit creation level for Journal Voucher and posting file " & smFeed
        SMess = SMess & "     Note:  Long Term transfer debits and credits are also created for each SD entry." & smFeed
        SMess = SMess & smFeed

        ' sJVChoice stores level 2 as "3" (psubGetJVOption maps a saved "2" to "3"), so the value
        ' is mapped back to "2" before it is shown to the user.
        SLastAnswer = sJVChoice
        If SLastAnswer = "3" Then
            SLastAnswer = "2"
        End If

        SMess = SMess & "Current level is " & SLastAnswer & smFeed
        SMess = SMess & smFeed

        SLine2 = "1 = Create Debit at SD level.  Create Credit at SC level."
        SMess = SMess & SLine2 & smFeed
        SMess = SMess & "     Creates fewest number of posting transactions." & smFeed
        SMess = SMess & smFeed

        SLine3 = "2 = Create Debit at SD level.  Create a Credit for each record."
        SMess = SMess & SLine3 & smFeed
        SMess = SMess & "     Creates more posting transactions, one for each record." & smFeed
        SMess = SMess & smFeed

        ' The text after cmChar is a series of cmChar-separated label and value pairs passed to
        ' qfunOptionBox along with the message.
        SMess = SMess & cmChar

        SMess = SMess & "Transaction count" & cmChar
        SMess = SMess & "150" & cmChar

        SMess = SMess & "Display" & cmChar
        SMess = SMess & "10"

        ' alFormOptionArray is a shared field holding the option box choices, each a short label
        ' and its description joined by cmChar.
        alFormOptionArray = New ArrayList
        alFormOptionArray.Add("Fewest" & cmChar & SLine2)
        alFormOptionArray.Add("More" & cmChar & SLine3)

        ' SLastAnswer is reloaded with the stored form of the level, so it can be compared with
        ' the new stored value below.
        SLastAnswer = sJVChoice
        SanswerX = ModForm.qfunOptionBox(Me, SMess, mMenuF6.Text.Replace("&", ""), "C", "C", "", True)
        Me.Refresh()

        ' The choice list is emptied right after the dialog and again at the end, so it does not
        ' carry over into later dialogs.
        alFormOptionArray = New ArrayList
        Select Case SanswerX

            Case "C"

            Case Else

                Try
                    ' The selected option's position is read from smHelpDescription and turned
                    ' into the stored code: 0 becomes "1", and 1 becomes 2 and then "3". If
                    ' smHelpDescription does not convert to an integer, the previous level is
                    ' kept.
                    Dim iDisplay As Integer = smHelpDescription
                    iDisplay += 1
                    If iDisplay = 2 Then
                        iDisplay = 3
                    End If
                    sJVChoice = iDisplay
                Catch
                    sJVChoice = SLastAnswer
                End Try

                ' Only a changed level saves settings. When a prior calculation exists (sWasDate
                ' not blank) and alReDoArray still holds rows, those rows are run through psubF6
                ' again.
                If sJVChoice <> SLastAnswer Then
                    psubSetJVOption()
                    If sWasDate <> "" Then
                        If alReDoArray.Count > 0 Then
                            ' bIAmLoaded is held False while the font-size box is reset to 1 and
                            ' the second-period months and interest list are cleared.
                            bIAmLoaded = False
                            CBFontSize.Text = "1"
                            iSecondPeriodMonths = 0
                            alPass1Interest = New ArrayList
                            bIAmLoaded = True

                            ' The saved rows are copied into a new alPastedArray and alReDoArray
                            ' is replaced with an empty list. bTheyPasted is False during psubF6
                            ' and set True afterwards.
                            alPastedArray = New ArrayList
                            alPastedArray.AddRange(alReDoArray)
                            alReDoArray = New ArrayList
                            bTheyPasted = False

                            psubF6()
                            bTheyPasted = True
                        End If
                    End If
                End If

        End Select

        alFormOptionArray = New ArrayList

    End Sub

    Private Sub psubGetJVOption()

        ' Defaults are set first, so a missing line, an unreadable file or any exception leaves
        ' level 1 with SubTotals Only and Graphs both off.
        sJVChoice = "1"
        Dim alInput As New ArrayList

        bAlwaysDoTotalsOnly = False
        bDoGraphs = False

        Try
            ' The file holds up to three lines in the order psubSetJVOption writes them: level,
            ' SubTotals Only flag and Graphs flag. An empty result is treated as a single "1".
            alInput = modDataFunReadAnyFileNew(sJVFileName, "Journal Voucher Display")
            If alInput.Count = 0 Then
                alInput.Add("1")
            End If

            sJVChoice = alInput(0)
            ' A saved "2" is kept in memory as "3".
            If sJVChoice = "2" Then
                sJVChoice = "3"
            End If

            Try
                If alInput.Count > 1 Then
                    ' The two flags use opposite codes: "2" on the second line means SubTotals
                    ' Only, while "1" on the third line means Graphs on. Any other value turns the
                    ' flag off.
                    If CStr(alInput(1)) = "2" Then
                        bAlwaysDoTotalsOnly = True
                    Else
                        bAlwaysDoTotalsOnly = False
                    End If
                End If
            Catch ex As Exception
            End Try

            Try
                If alInput.Count > 2 Then
                    If CStr(alInput(2)) = "1" Then
                        bDoGraphs = True
                    Else
                        bDoGraphs = False
                    End If
                End If
            Catch ex As Exception
            End Try

        Catch
        End Try

        sJVChoice = "1"

    End Sub

    Private Sub psubSetJVOption()

        sJVChoice = "1"

        Try
            Dim alInput As New ArrayList

            ' Writes the same three lines psubGetJVOption reads. SubTotals Only is saved as "2"
            ' for Yes and "1" for No, and Graphs as "1" for Yes and "2" for No; for example,
            ' SubTotals Only on and Graphs off gives "1", "2", "2".
            alInput.Add(sJVChoice)
            If bAlwaysDoTotalsOnly = False Then
                alInput.Add("1")
            Else
                alInput.Add("2")
            End If

            If bDoGraphs = True Then
                alInput.Add("1")
            Else
                alInput.Add("2")
            End If

            ' Save errors are swallowed, so a failed write leaves the in-memory settings changed
            ' but unsaved.
            modDatasubSaveAnyFile(sJVFileName, "Journal Voucher Display", alInput, True)

        Catch
        End Try

    End Sub

#End Region

    Private Sub psubGetLongTermDefaultValues()

        ' Defaults are set before parsing so that codes absent from the company record keep these
        ' values.
        bTheyHaveTheTaxOption = False
        bCheatTheTaxMan = False
        sLDAccount = "LongTermAccount"
        sLDName = ""
        sTCAccount = "TaxCreditAccount"
        sTCName = ""
        sTDAccount = "TaxDebitAccount"
        sTDName = ""

        iLongTermMonths = 12    '	LT transfer period in months
        iFiscalYearMonth = 12   '	fiscal year ending

        bmTakeOddAmountAtEnd = True
        bShowFutureRecordsAsBlankIfCalculatingAPriorDate = True
        bLTDeferralRecognitionEqualsThisMonths = True

        Try
            ' Company column 13 holds backslash-separated codes. Blank entries are skipped, TAXOK
            ' enables the tax option, and every other entry goes to pfunGetOneDefaultValue. For
            ' example, "TAXOK\LD 2100/Deferred\XM 24" turns on the tax option, sets the long-term
            ' account to 2100 named Deferred, and sets 24 transfer months. Any exception stops
            ' parsing and keeps what was set so far.
            Dim saDefault() As String = Split(samCompanies(0, 13), "\", , CompareMethod.Text)

            For i = 0 To UBound(saDefault)
                If Trim(saDefault(i)) <> "" Then
                    If saDefault(i) = "TAXOK" Then
                        bTheyHaveTheTaxOption = True

                    Else
                        pfunGetOneDefaultValue(saDefault(i))
                    End If
                End If
            Next

        Catch
        End Try

        ' These fields are copied only after all codes are applied, so they hold the parsed months
        ' and fiscal year end.
        iLongTermMonthsOriginal = iLongTermMonths
        iOriginalLTDefinition = iLongTermMonths
        iOriginalFiscalYear = iFiscalYearMonth
        sParametersChanged = ""

    End Sub

    Private Function pfunGetOneDefaultValue(ByVal Srow As String) As String

        Dim SOut As String = ""

        ' Entries shorter than two characters are ignored, and the first two characters,
        ' upper-cased, pick the setting. For longer entries, text from the fourth character on is
        ' split at "/" into account and name, so the third character acts as a separator. "LD
        ' 2100/Deferred" gives account 2100 and name Deferred; "LD" alone gives an empty account
        ' that replaces the default.
        If Len(Srow) > 1 Then
            Try
                Dim sCodeValue As String = UCase(Srow.Substring(0, 2))
                Dim sFirstAccount As String = ""
                Dim sFirstName As String = ""
                If Len(Srow) > 2 Then
                    Dim saDefault() As String = Split(Srow.Substring(3), "/", , CompareMethod.Text)
                    sFirstAccount = Trim(saDefault(0))

                    sFirstName = ""
                    If UBound(saDefault) > 0 Then
                        sFirstName = Trim(saDefault(1))
                    End If
                End If

                Select Case sCodeValue

                    Case "%W"   '  Part of a Purchase, Write off
                        If Len(Srow) > 2 Then
                            ' %W keeps everything after the two-character code, the third
                            ' character included.
                            sWashAccountNumber = Srow.Substring(2)
                        End If

                    Case "%F"   '	Percent file to create logic percents from
                        ' The file name starts at the sixth character. The first line of that file
                        ' names the workbook, optionally followed by a backslash and a sheet name;
                        ' without a backslash the whole line is the workbook and the sheet name is
                        ' unchanged. An empty file or a too-short entry falls back to
                        ' LTPercents.xlsx and Sheet1. bTermCouldBeExcelColumnLetter is set only
                        ' when that first line was read.
                        If Len(Srow) > 5 Then
                            sPercentFile = Srow.Substring(5)
                            Dim alFile As New ArrayList
                            alFile = modDataFunReadAnyFile(sPercentFile, "Getting Percents file")
                            If alFile.Count > 0 Then
                                sPercentFile = alFile(0)
                                bTermCouldBeExcelColumnLetter = True
                                Try
                                    Dim saFile() As String = Split(sPercentFile, "\", , CompareMethod.Text)
                                    If UBound(saFile) > 0 Then
                                        sPercentFile = Trim(saFile(0))
                                        sPercentSheetName = Trim(saFile(1))
                                    End If
                                Catch
                                    sPercentFile = "LTPercents.xlsx"
                                    sPercentSheetName = "Sheet1"
                                End Try
                            Else
                                sPercentFile = "LTPercents.xlsx"
                                sPercentSheetName = "Sheet1"
                            End If
                        Else
                            sPercentFile = "LTPercents.xlsx"
                            sPercentSheetName = "Sheet1"
                        End If

                    Case "%C"   '	Do Cancellation routine
                        ' %C hides the font-size box and rewrites Label1's hint, and the label is
                        ' narrowed by 40 pixels each time a %C code is processed.
                        bCancellationsFileShouldExist = True
                        CBFontSize.Visible = False
                        ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, Label1, " Double click a row to view all months.                              Change the date to calculate for a different month.")
                        With Label1
                            .Width = .Width - 40
                        End With
                        If Len(Srow) > 5 Then
                            ' Text from the seventh character names a file whose first line, up to
                            ' any backslash, becomes the cancellations workbook. An empty file or
                            ' a too-short entry gives LTCancellations.xlsx.
                            sCancellationsFile = Srow.Substring(6)
                            Dim alFile As New ArrayList
                            alFile = modDataFunReadAnyFile(sCancellationsFile, "Getting Cancellations File")
                            If alFile.Count > 0 Then
                                sCancellationsFile = alFile(0)
                                Try
                                    Dim saFile() As String = Split(sCancellationsFile, "\", , CompareMethod.Text)
                                    If UBound(saFile) > 0 Then
                                        sCancellationsFile = Trim(saFile(0))
                                    End If
                                Catch
                                    sCancellationsFile = "LTCancellations.xlsx"
                                End Try
                            Else
                                sCancellationsFile = "LTCancellations.xlsx"
                            End If
                        Else
                            sCancellationsFile = "LTCancellations.xlsx"
                        End If

                    Case "XX"
                        bCheatTheTaxMan = True
                        sParametersChanged = sParametersChanged & "XX CatchUp amortization (column I has a negative value) spanning a prior fiscal year still has a Taxable Income period of 24 months." & smFeed

                    Case "LD"   '	Long Term  Deferred account number
                        ' Only LD, TC and TD return their code; every other entry returns an empty
                        ' string.
                        sLDAccount = sFirstAccount
                        sLDName = sFirstName
                        SOut = sCodeValue

                    Case "TC"   '	Long Term  Tax Credit account number
                        sTCAccount = sFirstAccount
                        sTCName = sFirstName
                        SOut = sCodeValue

                    Case "TD"   '	Long Term  Tax Debit account number
                        sTDAccount = sFirstAccount
                        sTDName = sFirstName
                        SOut = sCodeValue

                    Case "XM"   '	LT transfer period in months
                        Dim iTemp As Integer = iLongTermMonths
                        Try
                            ' The account text converts implicitly to Integer. A non-numeric value
                            ' throws and the previous count is restored, so "XM ab" leaves the
                            ' default of 12. Only a real change is noted in sParametersChanged.
                            iLongTermMonths = sFirstAccount
                            If iLongTermMonths <> iTemp Then
                                sParametersChanged = sParametersChanged & "XM Long Term Months definition changed to: " & iLongTermMonths & smFeed
                            End If
                        Catch
                            iLongTermMonths = iTemp
                        End Try
                        SOut = ""

                    Case "XF"   '	fiscal year ending
                        Dim iTemp As Integer = iFiscalYearMonth
                        Try
                            iFiscalYearMonth = sFirstAccount
                            If iFiscalYearMonth <> iTemp Then
                                sParametersChanged = sParametersChanged & "XF Fiscal year ending month changed to: " & iFiscalYearMonth & smFeed
                            End If
                        Catch
                            iFiscalYearMonth = iTemp
                        End Try
                        SOut = ""

                    Case "XE"   '	Put all the oddage at the end
                        ' XE, XI and XC only switch their flag off. The note is added only while
                        ' the flag is still True, so a repeated code is noted once.
                        If bmTakeOddAmountAtEnd = True Then
                            sParametersChanged = sParametersChanged & "XE Take Odd Amount at End was changed to False" & smFeed
                        End If
                        bmTakeOddAmountAtEnd = False

                    Case "XI"   '	Show 0.00 amounts during prior dates
                        If bShowFutureRecordsAsBlankIfCalculatingAPriorDate = True Then
                            sParametersChanged = sParametersChanged & "XI Do not Show 0.00 amounts during prior dates changed to False" & smFeed
                        End If
                        bShowFutureRecordsAsBlankIfCalculatingAPriorDate = False

                    Case "XC"   '	This month roll recognition
                        If bLTDeferralRecognitionEqualsThisMonths = True Then
                            sParametersChanged = sParametersChanged & "XC This month roll recognition equal amortized amount changed to False" & smFeed
                        End If
                        bLTDeferralRecognitionEqualsThisMonths = False

                End Select

            Catch
            End Try
        End If

        ' Once a percents file has been read, this check runs at the end of every later call. An
        ' XE after %F is therefore undone: XE sets bmTakeOddAmountAtEnd False and this line sets
        ' it back to True in the same call.
        If bTermCouldBeExcelColumnLetter Then
            bmTakeOddAmountAtEnd = True
        End If
        Return SOut

    End Function

    Private Function pfunGetOriginalOrCurrentParameters() As String

        ' Joins documentation sections D10 and D11 from ModDocVALREREL into one text.
        Return "" & ModDocVALREREL.PfunModVALRERELDocD("D10") & ModDocVALREREL.PfunModVALRERELDocD("D11")

    End Function

    Private Sub psubInitialize()

        ' The percentages list is emptied on each start, and the saved SubTotals Only and Graphs
        ' settings are loaded before RTB1 is built below.
        moddata.alVALREREL17Percentages = New ArrayList

        psubGetJVOption()

        ' The Book and Tax toggle stays hidden and tax mode stays off unless the company defaults
        ' contain TAXOK.
        CB1.Visible = False
        bCalculateTaxes = False
        psubGetLongTermDefaultValues()
        If bTheyHaveTheTaxOption = True Then
            CB1.Visible = True
            ToolTip1.SetToolTip(CB1, " Click to toggle back and forth between Book and Tax calculations. ")
        End If

        ' The size box offers 1 to 12 and starts at 1; a %C default will already have hidden it.
        With CBFontSize
            .Items.Clear()
            For i = 1 To 12
                .Items.Add(CStr(i))
            Next
            .Text = "1"
        End With

        DP1.Value = Date.Today
        LabelCopyRow.Visible = False
        TboxCopyRow.Visible = False

        ' RTB2 is stretched to end where RTB1 ends and brought to the front, so it covers RTB1
        ' with the opening text. Trial users get an extra hint to open Excel.
        With RTB2
            .Height = RTB1.Top + RTB1.Height - RTB2.Top
            .BringToFront()
        End With

        ModDocumentation.psubModDocCreateRichTextBox(RTB2, True, pfunRTB2TextOnOpening())

        If qfunTrialDemo() Then
            With RTB2
                .Text = .Text & smFeed
                .Text = .Text & "Please click the ""Open Excel"" icon, above, to get started" & smFeed
            End With
        End If

        ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())
        psubRefreshInput()

        ' Four blank 50-pixel columns are added before psubSetLV1ColumnNames runs.
        For i = 1 To 4
            ModInvokeDelegates.ModInvokeListViewAddColumn(ListView1, "", 50, HorizontalAlignment.Left)
        Next
        ' ReDim gives samRecord imMaxFields + 1 elements, indexes 0 through imMaxFields, and
        ' element 0 is set to a single space.
        ReDim moddata.samRecord(moddata.imMaxFields)
        moddata.samRecord(0) = " "
        psubSetLV1ColumnNames()

    End Sub

End Class
