' Runs a paste-based import of loan rows. It resets the per-import state and trims the pasted rows
' at a STOP marker. It decides whether to ask how to amortize amounts found in the fifteenth
' pasted column, then hands the work to psubF6ThreadForBonds through the progress-bar helper.
' Afterwards it reads the flags and controls that the import changed (Label1, mMenuF2, the error
' and cancel flags, the month counts) to restore the screen, show messages that appear once per
' session, and reapply the previous month count. Several fields outlive one run:
' iWasNumberOfCalendarMonthsToCalculate is saved at the end and read by the next run, and the
' bIShowed/bITold flags keep their messages to one showing.
Partial Public Class FormVALREREL500RetroLoans
  Inherits RENLAVO.MasterForm
  Dim alIDNumbers As ArrayList
  Dim bListViewIsBigger As Boolean
  Dim bFirstRowPastedOkay As Boolean
  Dim bThereWereErrors As Boolean
  Dim bErrorWithImport As Boolean
  ''' <summary>
  ''' Kept True only after the checks in psubF6 pass. In that case the calendar is moved to January
  ''' before the import, and the month dropdown is afterwards set to span from January to the
  ''' original month.
  ''' </summary>
  Dim bCostBasisInitialFileImportGenerateYTD As Boolean
  ''' <summary>
  ''' Month count left by the previous run, copied from iSecondPeriodMonths at the end of psubF6. A
  ''' value above 1 is reapplied to the month dropdown after the next successful import.
  ''' </summary>
  Dim iWasNumberOfCalendarMonthsToCalculate As Integer
  Dim dFileNetInterestYTD As Double
  Dim bOkayToDisplayNetYTDMessage As Boolean
  Dim bExcelColumnHeaderError As Boolean
  Dim bIToldThemAboutExcludedRecords As Boolean
  Dim iTotalRecordsExcluded As Integer
  Dim sImportHeader As String
  Dim iMatured As Integer
  Dim iMaturedEarly As Integer
  Dim bDoingIssueCosts As Boolean
  Dim bIShowedDemoMessage As Boolean
  Dim iSecondPeriodMonths As Integer
  Dim sExcelReportFileName As String
  Dim sExcelReportFileNameOpened As String
  ''' <summary>
  ''' Pasted rows, each one a line split on cmChar. Row 0 is treated as the header, and data rows
  ''' start at index 1.
  ''' </summary>
  Dim alPastedArray As ArrayList
  Dim sWasDate As String
  ''' <summary>
  ''' Starts True and gates the whole paste path of psubF6. Nothing in this file changes it.
  ''' </summary>
  Dim bTheyPasted As Boolean = True
  Private Sub psubF6()
    alIDindex = New ArrayList
    alIDNumbers = New ArrayList
    bFirstRowPastedOkay = False
    almRecords = New ArrayList
    sImportHeader = ""
    iMatured = 0
    iMaturedEarly = 0
    If bTheyPasted Then
      bErrorWithImport = False
      If bmCostBasisAccounting Then
        If bCostBasisInitialFileImportGenerateYTD Then
          ' smDate is read as MM/DD/YYYY through substrings. The YTD flag survives only if it was
          ' already set, cost basis accounting is on, the month is not January, and both the year
          ' and the month match DP1. For example, month 06 in DP1's own year and month moves DP1
          ' to 01/01 of that year. Any other case clears the flag.
          If CInt(smDate.Substring(0, 2)) <> 1 Then
            If CInt(smDate.Substring(6, 4)) = DP1.Value.Year Then
              If CInt(smDate.Substring(0, 2)) = DP1.Value.Month Then
                Dim sWorking As String = "01/01/" & smDate.Substring(6, 4)
                DP1.Value = modGetDate(sWorking, True)
              Else
                bCostBasisInitialFileImportGenerateYTD = False
              End If
            Else
              bCostBasisInitialFileImportGenerateYTD = False
            End If
          Else
            bCostBasisInitialFileImportGenerateYTD = False
          End If
        Else
          bCostBasisInitialFileImportGenerateYTD = False
        End If
      Else
        bCostBasisInitialFileImportGenerateYTD = False
      End If
      alFASBLoanPaydownNumbers = New ArrayList
      alFASBLoanPaydownAmounts = New ArrayList
      alFASBLoanRateChangeNumbers = New ArrayList
      alFASBLoanRateChangeRates = New ArrayList
      alFASBLoanIncreaseNumbers = New ArrayList
      alFASBLoanIncreaseAmounts = New ArrayList
      bDoingIssueCosts = False
      alReDoArray = New ArrayList
      ' bIAmLoaded is False only while CBFontSize.Text and the period fields are reset, so code
      ' that reads the flag during this window sees it unset.
      bIAmLoaded = False
      CBFontSize.Text = "1"
      iSecondPeriodMonths = 0
      alPass1Interest = New ArrayList
      bIAmLoaded = True
    End If
    ' Label1 and mMenuF2 are hidden and disabled here. The checks after the import treat their
    ' being visible or enabled again as a sign that the import produced results.
    Label1.Visible = False
    Cursor = Cursors.WaitCursor
    LabelF2.Visible = False
    LabelF8.Visible = False
    LabelF3.Visible = False
    LabelF11.Visible = False
    mMenuFP.Enabled = False
    mMenuF2.Enabled = False
    mMenuF3.Enabled = False
    mMenuNETReport.Enabled = False
    mMenuNETReport2.Enabled = False
    CBFontSize.Visible = False
    CBQuickCalcs.Visible = False
    LabelMonthsToCalculate.Visible = False
    RTB2.Text = pfunRTB2Text()
    psubSetLV1ColumnNames()
    Dim sLastMsg As String = ""
    Dim sMsg As String = ""
    Dim bForCostBasisAskAboutAnnualYN As Boolean = False
    If Me.pfunPasteData Then
      Dim iCt As Integer = 0
      Dim sParts() As String
      If bTheyPasted Then
        ' Cuts the pasted rows at the first row whose trimmed first field begins with STOP in any
        ' case. The For bound was fixed at the original count, so after a cut the next index past
        ' the new end throws, and the empty Catch ends the scan. For example, with rows header, A,
        ' B, STOP, C, the cut at index 3 keeps three rows, and index 4 then throws.
        If alPastedArray.Count > 1 Then
          Try
            For iCt = 0 To alPastedArray.Count - 1
              sParts = Split(alPastedArray(iCt), cmChar, -1, CompareMethod.Text)
              If Trim(sParts(0)) = "" Then
              Else
                Dim sWork As String = Trim(sParts(0))
                If Len(sWork) > 3 Then
                  If UCase(sWork.Substring(0, 4)) = "STOP" Then
                    Dim al As New ArrayList
                    For iX = 0 To iCt - 1
                      al.Add(alPastedArray(iX))
                    Next
                    alPastedArray = New ArrayList
                    alPastedArray.AddRange(al)
                    al = New ArrayList
                  End If
                End If
              End If
            Next
          Catch
          End Try
        End If
      End If
      Dim bAskAboutQtrYr As Boolean = False
      bmCancelPBar = False
      If Not bmVALREREL53IsActive Then
        If bTheyPasted Then
          If alPastedArray.Count > 1 Then
            Try
              sParts = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text)
              ' The question is asked only when the header row has a non-blank column at index 14
              ' and some data row holds a nonzero number there. A value that CDbl cannot convert
              ' is skipped by the inner Catch, and the scan goes on to the next row.
              If UBound(sParts) > 13 Then
                If Trim(sParts(14)) <> "" Then
                  Try
                    iCt = 0
                    For iCt = 1 To alPastedArray.Count - 1
                      sParts = Split(alPastedArray(iCt), cmChar, -1, CompareMethod.Text)
                      If UBound(sParts) > 13 Then
                        If sParts(14) <> "" Then
                          Try
                            If CDbl(sParts(14)) <> 0 Then
                              bAskAboutQtrYr = True
                              Exit For
                            End If
                          Catch
                          End Try
                        End If
                      End If
                    Next
                  Catch
                    bAskAboutQtrYr = False
                    bDoingIssueCosts = False
                  End Try
                End If
              End If
            Catch
              bAskAboutQtrYr = False
              bDoingIssueCosts = False
            End Try
          End If
        End If
      End If
      If bAskAboutQtrYr Then
        sMsg = ModDocVALREREL.pfunModDocFASBPasteCost()
        ' The dialog offers YNC. C cancels the import and marks the cancel as coming from this
        ' dialog, so no cancel message follows. N turns on issue-cost amortization. Y or any other
        ' answer leaves it off.
        sLastMsg = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(150), "Amortize which?", "YNC-P-O", "Y", "")
        Me.Refresh()
        If sLastMsg = "C" Then
          bmCancelPBar = True
          bForCostBasisAskAboutAnnualYN = True
        ElseIf sLastMsg = "N" Then
          bDoingIssueCosts = True
        Else
          bDoingIssueCosts = False
        End If
      End If
      If bmCancelPBar = False Then
        ' The import runs in psubF6ThreadForBonds. It is handed over through oThread to
        ' qsubPBarStartoThread with the caption Importing, and the Excel formula variables are
        ' closed afterwards.
        oThread = New Threading.Thread(AddressOf psubF6ThreadForBonds)
        qsubPBarStartoThread(Me, "Importing")
        ModExcelFormulas.modExcelCloseVariables()
      End If
    End If
    '- - - - - - - - - - - - - - - - - - - - - - - - -
    If mMenuF2.Enabled Then
      ' mMenuF2 was disabled at the start of this method, so this block runs only when the import
      ' enabled it again.
      LabelF8.Visible = True
      mmenuF8.Enabled = True
      LabelF3.Visible = True
      CBFontSize.Visible = True
      CBQuickCalcs.Visible = True
      LabelMonthsToCalculate.Visible = True
      LabelF11.Visible = False
      If almRecords.Count > 1 Then
        Select Case smUSCchoice
          Case "13", "40", "44"
            LabelF11.Visible = False 'not enough room
        End Select
      End If
      sExcelReportFileName = sExcelReportFileNameOpened
    End If
    ' The Income or Expense group shows only for choices 13 and 44, and only when VALREREL53 is
    ' inactive and issue costs are not being amortized.
    If bDoingIssueCosts = True Then
      GroupBox2.Visible = False
    Else
      Select Case ModDocVALREREL.smUSCchoice
        Case "13", "44"
          If Not bmVALREREL53IsActive Then
            GroupBox2.Visible = True
          Else
            GroupBox2.Visible = False
          End If
        Case Else
          GroupBox2.Visible = False
      End Select
    End If
    '- - - - - - - - - - - - - - - - - - - - - - - - -
    alPastedArray = New ArrayList 'must re-do if paste incorrectly
    Try
      If Not bListViewIsBigger Then
        ' With TextLength 0 the selection start becomes -1, which throws, and the empty Catch
        ' skips the rest. If there were no errors, the box scrolls to the last character. If there
        ' were errors, the selection goes back to the top so they are seen first.
        RTB2.SelectionStart = RTB2.TextLength - 1
        RTB2.SelectionLength = 1
        If Not bThereWereErrors Then
          RTB2.ScrollToCaret()
        Else
          RTB2.SelectionStart = 0
        End If
        RTB2.Focus()
        RTB2.SelectionLength = 0
      Else
        RTB2.Visible = False
        RTB2.SendToBack()
      End If
    Catch
    Finally
      ' Runs in every case, so ListView1 ends up with focus even after RTB2.Focus above.
      ListView1.Focus()
    End Try
    ' The cancel flag is copied before it is reset, because the messages and the month restore
    ' below must still know whether this run was canceled.
    Dim bWasCanceled As Boolean = bmCancelPBar
    If bmCancelPBar Then
      bmCancelPBar = False
      ' A cancel chosen in the amortize dialog shows nothing. Other cancels explain either the
      ' general failure or the missing worksheet columns.
      If Not bForCostBasisAskAboutAnnualYN Then
        If Not bExcelColumnHeaderError Then
          qsubOK("Operation was canceled or errors occurred." & smFeed & "All records may not be accounted for.", "Operation canceled")
        Else
          Dim sMsg2 As String = smFeed & "Could not find required Cash Basis column(s) in worksheet." & smFeed & smFeed
          sMsg2 = sMsg2 & "If Calendar is incorrect, please change Calendar date Year and import again." & smFeed
          sMsg2 = sMsg2 & smFeed
          sMsg2 = sMsg2 & "Otherwise, please import a file having these two header columns on Row 1:" & smFeed
          ' The required header names end in the four-digit year cut from sWasDate at position 6.
          ' For example, year YYYY requires the headers CashInterestYYYY and
          ' PurchasedInterestYYYY.
          sMsg2 = sMsg2 & "     CashInterest" & sWasDate.Substring(6, 4) & smFeed
          sMsg2 = sMsg2 & "     PurchasedInterest" & sWasDate.Substring(6, 4) & smFeed
          sMsg2 = sMsg2 & cmItalic & cmFont08 & "     (other rows do not have to contain values but columns must exist for selected Calendar date Year)" & smFeed
          qsubOK(sMsg2 & qfunPadForBiggerMsgBox(300), "Column(s) missing")
          Try
            alReDoArray = New ArrayList
            alPastedArray = New ArrayList
          Catch
          End Try
        End If
      End If
    Else
      ' Reset to False at the start, so this warning appears only when the import set the flag for
      ' this run.
      If bFirstRowPastedOkay Then
        Dim sMsg2 As String = ModDocVALREREL.modfunVALRERELFirstPastedRow()
        qsubOK(sMsg2, "First row appears to be a record")
      End If
      ' The follow-up messages and month settings apply only when the import made Label1 visible
      ' again.
      If Label1.Visible Then
        If qfunTrialDemo() Then
          ' Shown once per session, and only for trial demos that are not using cost basis
          ' accounting.
          If Not bIShowedDemoMessage And Not bmCostBasisAccounting Then
            sMsg = "Note ...." & smFeed
            sMsg = sMsg & "The system has:" & smFeed
            sMsg = sMsg & "     Imported records" & smFeed
            sMsg = sMsg & "     Generated an Excel worksheet for each record" & smFeed
            sMsg = sMsg & "     Calculated recognition and balances for the selected calendar month" & smFeed
            sMsg = sMsg & smFeed
            sMsg = sMsg & "You can now" & smFeed
            sMsg = sMsg & "Double click a row to view an Excel schedule for a record." & smFeed
            sMsg = sMsg & "Change the calendar date and calculate ""as of"" a different month." & smFeed
            sMsg = sMsg & "     Set to the end of your fiscal year for a projection." & smFeed
            If bmVALREREL53IsActive Then
              sMsg = sMsg & "Click """ & Trim(LabelF8.Text) & """ and generate reports." & smFeed
              If GroupBox2.Visible Then
                sMsg = sMsg & "     First verify the correct """ & Trim(GroupBox2.Text) & """ Income or Expense button is selected." & smFeed
                sMsg = sMsg & "     (located above the schedule, to the right)" & smFeed
              End If
            End If
            sMsg = sMsg & "Set ""Number of Months to Calculate"" (to the right of the Calendar) to span multiple months (a period)." & smFeed
            sMsg = sMsg & "Export screen contents:" & smFeed
            sMsg = sMsg & "     Click """ & Trim(LabelF3.Text) & """ and paste the calculated file elsewhere." & smFeed
            If bmTheyHaveExcel Then
              sMsg = sMsg & "     Click """ & Trim(LabelF5.Text) & """ and automatically populate an Excel worskheet with results." & smFeed
            End If
            sMsg = sMsg & smFeed
            sMsg = sMsg & "To calculate a quarter, year-to-date or an entire year:" & smFeed
            sMsg = sMsg & "     Select a period from the Quick Dates dropdown box" & smFeed
            sMsg = sMsg & "     or" & smFeed
            sMsg = sMsg & "     Set the Calendar Month date to the beginning of a future or prior period and" & smFeed
            sMsg = sMsg & "          set ""Months to Calculate"" to 3 or 12 or ...." & smFeed
            sMsg = sMsg & smFeed
            sLastMsg = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(400), "Done with import", "O", "O", "")
            Me.Refresh()
            bIShowedDemoMessage = True
          End If
        End If
        Dim bDidIt As Boolean = False
        If Not bErrorWithImport Then
          If Not bWasCanceled Then
            If bTheyPasted Then
              If Label1.Visible Then
                If iWasNumberOfCalendarMonthsToCalculate > 1 Then
                  Try
                    ' Index 0 means one month, so a previous count of 3 selects index 2. Setting
                    ' SelectedIndex in code does not raise SelectionChangeCommitted, so the
                    ' handler is called directly to recalculate.
                    CBFontSize.SelectedIndex = iWasNumberOfCalendarMonthsToCalculate - 1
                    Dim e As New EventArgs
                    Me.CBFontSize_SelectionChangeCommitted(CBFontSize, e)
                    bDidIt = True
                  Catch
                  End Try
                End If
                ' With the same mapping, index iX - 1 selects the January date set earlier through
                ' the calendar month. If both blocks run, this selection comes last and wins. A failure
                ' clears the flag so the later message does not claim year-to-date results.
                If bCostBasisInitialFileImportGenerateYTD Then
                  ' For example, a month of 05 selects index 4, which gives five months from the
                  ' January date set earlier. An index the dropdown does not have throws, and the
                  ' Catch clears the flag.
                  Dim iX As Integer = CInt(smDate.Substring(0, 2))
                  Try
                    CBFontSize.SelectedIndex = iX - 1
                    Dim e As New EventArgs
                    Me.CBFontSize_SelectionChangeCommitted(CBFontSize, e)
                  Catch
                    bCostBasisInitialFileImportGenerateYTD = False
                  End Try
                Else
                  bCostBasisInitialFileImportGenerateYTD = False
                End If
              End If
            End If
          End If
        End If
        ' Cost basis accounting shows this note even when the net YTD interest is zero. The note
        ' is skipped for failed, canceled or non-pasted imports, and it needs
        ' bOkayToDisplayNetYTDMessage to be set.
        If (dFileNetInterestYTD <> 0 Or bmCostBasisAccounting) And bOkayToDisplayNetYTDMessage And bTheyPasted And Not bErrorWithImport And Not bWasCanceled Then
          sMsg = ""
          If Not bmCostBasisAccounting Then
            ' Only the non-cost-basis path clears the flag, so cost basis users see the note after
            ' every qualifying import.
            bOkayToDisplayNetYTDMessage = False
            sMsg = cmItalic & cmFont08 & "This message will be displayed only once per session." & smFeed
          End If
          sMsg = sMsg & smFeed
          sMsg = sMsg & cmBold & "About importing  ""CashInterestYYYY""  from a worksheet, where YYYY = a calendar year ...." & smFeed
          sMsg = sMsg & "Worksheet columns  ""CashInterestYYYY""  typically contain coupon interest as received during the applicable year." & smFeed
          sMsg = sMsg & "     But the system does not know ""how much"" of the year you may have entered into the worksheet." & smFeed
          sMsg = sMsg & cmItalic & cmFont08 & "       Many people enter CashInterest received off their annual statements (for a static file, you could simply enter a total for all bonds in one cell)." & smFeed
          If bCostBasisInitialFileImportGenerateYTD Then
            sMsg = sMsg & cmItalic & cmRed & "     For this initial import, the system set Calendar date to January and calculated the file "
            ' The wording depends on iSecondPeriodMonths. A value of 5 yields "for 5 months,
            ' Year-to-Date.", 1 yields just " Year-to-Date.", and 12 yields "for 12 months, the
            ' entire year." with the demo note added when bShortFile is set.
            If iSecondPeriodMonths > 1 Then
              sMsg = sMsg & "for " & iSecondPeriodMonths & " months,"
            End If
            If iSecondPeriodMonths < 12 Then
              sMsg = sMsg & " Year-to-Date." & smFeed
            ElseIf iSecondPeriodMonths = 12 Then
              sMsg = sMsg & " the entire year." & smFeed
              If bShortFile Then
                sMsg = sMsg & cmItalic & cmRed & "     Demo worksheets exemplify year end reporting, after annual coupon CashInterest has been entered (even if not entered until the following year)." & smFeed
              End If
            End If
          End If
          ' bDidIt is True only when the previous month count was reapplied without throwing.
          If bDidIt Then
            sMsg = sMsg & cmItalic & cmRed & "     (for this import, the system has retained the Calendar month and performed calculations for " & iWasNumberOfCalendarMonthsToCalculate & " months)" & smFeed
          End If
          sMsg = sMsg & smFeed
          sMsg = sMsg & "For accurate reporting, the premium, discount Calculation period must coincide with the period for which CashInterest has been entered." & smFeed
          sMsg = sMsg & smFeed
          sMsg = sMsg & cmBold & "About Calculation periods ...." & smFeed
          sMsg = sMsg & "The Quick Dates dropdown box in the upper right section of the screen help define calculation periods." & smFeed
          sMsg = sMsg & "     To obtain Year-to-Date premium and discount recognition, click" & smFeed
          sMsg = sMsg & "          Quick Dates dropdown box" & smFeed
          sMsg = sMsg & "          Select: Current Year-to-Date  (or other applicable period coinciding with the worksheet  ""CashInterestYYYY""  period)." & smFeed
          sMsg = sMsg & cmItalic & cmFont08 & "     The dropdown Calendar and dropdown ""Months to Calculate"" will also establish a period." & smFeed
          sMsg = sMsg & smFeed
          sMsg = sMsg & cmItalic & cmFont08 & "Some people maintain multiple worksheets (or files) for each YYYY and import the applicable YYYY worksheet for reporting." & smFeed
          sMsg = sMsg & cmItalic & cmFont08 & "Others maintain multiple worksheets having the same YYYY, wherein CashInterest in each might be 6 months only.  Or 3 months." & smFeed
          sMsg = sMsg & cmItalic & cmFont08 & "   Tip!  Worksheet CashInterestYYYY cell can be a calculated sum of multiple interest entries.  For a bond on row 25, the cell might be" & smFeed
          sMsg = sMsg & cmItalic & cmFont08 & "         ""=Sum(W25:X25)"" where ""W25"" might be interest received during first 6 months and ""X25"" is interest during final 6 months." & smFeed
          sMsg = sMsg & cmItalic & cmFont08 & "         or ""=Sum(W25:AH25)"" where each of the 12 columns is interest received by month." & smFeed
          sMsg = sMsg & smFeed
          sMsg = sMsg & cmBold & "About importing  ""PurchasedInterestYYYY""  from a worksheet, where YYYY = a calendar year ...." & smFeed
          sMsg = sMsg & "Worksheet columns ""PurchasedInterestYYYY"" generally contain Purchased Interest for bonds obtained during the YYYY year." & smFeed
          sMsg = sMsg & "     The schedule will display Purchased Interest totals as a ""Receivable Amount""." & smFeed
          sMsg = sMsg & "If CashInterest is imported for the same YYYY," & smFeed
          sMsg = sMsg & "     the schedule will display Purchased Interest as a negative amount, signifying it has been received (as a portion of CashInterest) and" & smFeed
          sMsg = sMsg & "     will be excluded from Purchased Interest column ""Receivable Amount"" totals." & smFeed
          sMsg = sMsg & "If no CashInterest is received during the YYYY year, Purchased Interest should be entered into worksheet column next year's PurchasedInterest YYYY column so as to carry over the receivable into the next year." & smFeed
          sMsg = sMsg & smFeed
          sMsg = sMsg & "CashInterestYYYY and PurchasedInterestYYYY can be any column to the right of ""SaleProceeds"" (maximum rightmost column is ""EZ"")." & smFeed
          sMsg = sMsg & smFeed
          qsubOK(sMsg & qfunPadForBiggerMsgBox(2000), "CashInterestYYYY")
        End If
      End If
      LabelMaturedRecords.Text = ""
      ' The normal and early matured counts are added together. For example, 2 and 1 give "* = 3"
      ' followed by the wording modfunPlural picks for 3.
      If iMatured > 0 Or iMaturedEarly > 0 Then
        LabelMaturedRecords.Text = "* = " & iMatured + iMaturedEarly & modfunPlural(iMatured + iMaturedEarly, " Finalized record", " Finalized records")
      End If
      ToolTip1.SetToolTip(LabelMaturedRecords, " See Help Topics about Matured records. ")
      If Label1.Visible Then
        ' Told once per session, and only after an import that produced results.
        If iTotalRecordsExcluded > 0 Then
          If Not bIToldThemAboutExcludedRecords Then
            qsubOK(ModDocVALREREL.pfunModDocBondRecordsWereExcluded() & qfunPadForBiggerMsgBox(200), "About records that appear to be missing")
            bIToldThemAboutExcludedRecords = True
            Me.Refresh()
          End If
        End If
      End If
      Try
        ' Puts Quick Dates back on its first entry. An empty item list throws, and the empty Catch
        ' ignores it.
        Me.CBQuickCalcs.Text = Me.CBQuickCalcs.Items(0)
      Catch
      End Try
    End If
    ' Saved for the next call to psubF6, which reapplies this count when it is above 1.
    iWasNumberOfCalendarMonthsToCalculate = iSecondPeriodMonths
    ModForm.qsubMoveCursor(alMoveCursorArray)
    Cursor = Cursors.Default
  End Sub
   ''' <summary>
   ''' The text of LabelF3, LabelF5 and LabelF8 is inserted into the demo message, so renaming these
   ''' labels changes that message.
   ''' </summary>
   Friend WithEvents LabelF3 As System.Windows.Forms.Label
   Friend WithEvents LabelF2 As System.Windows.Forms.Label
   Friend WithEvents Label1 As System.Windows.Forms.Label
   Friend WithEvents LabelF5 As System.Windows.Forms.Label
End Class
