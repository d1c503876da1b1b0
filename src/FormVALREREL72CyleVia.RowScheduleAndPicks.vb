Partial Public Class FormVALREREL72CyleVia
    Inherits MasterForm

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LabelClick As System.Windows.Forms.Label

    Private bTheyWereRemindedAboutGoingBackInTime As Boolean   'To be displayed initially, just once per session.
    Private bOIDcolumnisIssueCosts As Boolean  'Whether or not we should assume this client uses column O to record Issue costs instead of OID

    'for issue costs schedules
    Private bThisIsSecondPass As Boolean         'Is this the second pass to calculate and include issue costs together with the bond itself?

    'DECLARE THE MENU ITEMS

    Private mMemuCouponAccrual As New MenuItem("Assigned")

    Private dEIR As Double

    Private Sub LabelF8_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF8.MouseUp
        ' Only the left button acts as a click on the F8 label.
        If (e.Button <> MouseButtons.Left) Then Return
        Dim e2 As System.EventArgs = New EventArgs()
        Me.btnf8_Click(sender, e2)
    End Sub


    Private Sub LabelF3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If (e.Button <> MouseButtons.Left) Then Return
        Dim e2 As System.EventArgs = New EventArgs()
        Me.btnf3_Click(sender, e2)
    End Sub
    Private Sub psubShowBiggerLV_click(ByVal sender As Object, ByVal e As System.EventArgs)
        'After hiding the side buttons, expand the list view
        'ONLY FOR VALREREL63 and VALREREL17 

        bListViewIsBigger = True

        RTB2.Visible = False
        RTB2.SendToBack()

        RTB1.Visible = False
        RTB1.SendToBack()

        ' Each control is placed relative to one positioned before it, so these steps must keep
        ' their order.
        GroupBoxBeginDate.Top = DP1.Top + DP1.Height + 6
        GroupBoxDisplayPremium.Top = GroupBoxBeginDate.Top
        LabelMaturedRecords.Top = GroupBoxBeginDate.Top
        Label1.Top = LabelMaturedRecords.Top + LabelMaturedRecords.Height

        LabelClick.Left = GroupBoxBeginDate.Left
        DP1.Width += 10
        DP1.Left = LabelClick.Left + LabelClick.Width + 2
        GroupBoxDisplayPremium.Left = DP1.Left
        LabelMonthsToCalculate.Width = 110
        LabelMonthsToCalculate.Left = DP1.Left + DP1.Width + 2
        CBFontSize.Left = LabelMonthsToCalculate.Left + LabelMonthsToCalculate.Width + 2
        CBQuickCalcs.Left = CBFontSize.Left + CBFontSize.Width + 4
        LabelMaturedRecords.Left = LabelMonthsToCalculate.Left + 10
        Label1.Left = LabelMaturedRecords.Left

        Panel1.Top = GroupBoxBeginDate.Top + GroupBoxBeginDate.Height + 4
        ' The panel fills the form below its top, less the caption, menu and scrollbar heights.
        ' Example: form 800, top 120, heights 23, 20 and 17 give 620.
        Panel1.Height = Me.Height - (Panel1.Top + SystemInformation.CaptionHeight + _
            SystemInformation.MenuHeight + SystemInformation.HorizontalScrollBarHeight)
        ' The list view then fills the panel below its own top offset.
        ListView1.Height = Panel1.Height - ListView1.Top
        Panel1.BringToFront()

    End Sub
    Private Sub psubShowMarketing_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim FM As New FormMarketingRTB
        FM.ShowDialog(Me)
        FM.Dispose()
    End Sub

    ''' <summary>
    ''' Double-clicking a row opens a schedule for that row's record. alIDindex maps listview rows
    ''' to positions in almRecords; any failed lookup or conversion just returns.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        qsubGetListViewIndex(ListView1)
        Dim i As Integer = qIndex
        Try
            ' "RH" and "Group" entries are not record positions, so double-clicking those rows
            ' does nothing.
            If CStr(alIDindex(i)) = "RH" Or CStr(alIDindex(i)) = "Group" Then
                Return
            End If
            Try
                ' A non-numeric entry cannot convert to Integer, and the inner Catch returns
                ' without a message.
                i = alIDindex(i)
            Catch
                Return
            End Try
        Catch
            Return
        End Try

        ' Bounds check on the mapped position, since almRecords is indexed directly next.
        If i < 0 Then Return
        If i >= almRecords.Count Then Return

        Try

            ' modUnpack fills samRecord from this record; everything below edits samRecord, not
            ' almRecords.
            modUnpack(almRecords(i))

            Dim bPurchaseBasis As Boolean = True
            Dim sPI As String = "Y"
            ' Only records carrying this value at index 53 are asked which schedule to prepare;
            ' all others go straight to the purchase basis.
            If samRecord(53) = "gobblygook" Then
                Dim sMsg As String = smFeed
                ' The wording depends on whether column O holds issue costs or original issue
                ' discount.
                If bOIDcolumnisIssueCosts = False Then
                    sMsg = sMsg & "This record has both Purchased Discount and OID Original Issue Discount." & smFeed
                    sMsg = sMsg & "     A schedule can be prepared for either one." & smFeed
                    sMsg = sMsg & smFeed
                    sMsg = sMsg & "Please select which schedule:" & smFeed
                    sMsg = sMsg & "  Purchase for purchased discount" & smFeed
                    sMsg = sMsg & "  Original for OID original issue discount" & smFeed
                    sMsg = sMsg & smFeed
                    'Purchased Discount shall be considered the default
                    sPI = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(400), "Which schedule", "YNC-Purchase-Original", "Y", "")
                Else
                    Dim sAt53 As String = "Premium"
                    If samRecord(6) = "D" Then
                        sAt53 = "Discount"
                    End If
                    sMsg = sMsg & "This record has a " & sAt53 & " and also has an Issuance Cost." & smFeed
                    sMsg = sMsg & "     A schedule can be prepared for either one." & smFeed
                    sMsg = sMsg & smFeed
                    sMsg = sMsg & "Please select which schedule:" & smFeed
                    sMsg = sMsg & "  " & sAt53 & " schedule" & smFeed
                    sMsg = sMsg & "  Issue Cost schedule" & smFeed
                    sMsg = sMsg & smFeed
                    sPI = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(400), "Which schedule", "YNC-" & sAt53 & "-Issue Cost", "Y", "")
                End If
                ' "C" abandons the double-click before anything has been changed or opened.
                If sPI = "C" Then Return 'tried to click Purchase or Purchased Premium but didn't
                If sPI = "Y" Then
                    ' Clearing index 53 makes the rest of this run ignore the second amount and
                    ' build the purchase or premium schedule.
                    samRecord(53) = ""
                End If
                If sPI = "N" Then
                    '***********************************************
                    'Calculate the original issue discount's effective interest rate 
                    '***********************************************
                    Dim sMessage As String = ""
                    ' The N path computes the OID, then derives an effective rate from it.
                    sMessage = pfunCalculateOID()
                    dEIR = ModFASBbondAmortize.modfunFASBBondCalculateRate()
                    ' A rate below -9999 is treated as a failure result; bPurchaseBasis turns
                    ' False and the method returns before any schedule opens.
                    If dEIR < -9999 Then
                        sMessage = sMessage & "Effective interest rate could not be calculated" & smFeed
                        bPurchaseBasis = False
                    Else
                        ' The rate is stored as text with five decimals, e.g. 0.0412345678 becomes
                        ' "0.04123". The beginning yield at index 34 is copied from it.
                        samRecord(16) = Format(dEIR, "#0.00000")  'recog
                        samRecord(34) = samRecord(16)  'beg yield
                        samRecord(45) = "0.00"
                        samRecord(46) = "0.00"
                        samRecord(36) = "0.00"
                        ' When column O holds issue costs, index 53 keeps its amount but gains a
                        ' "COST" prefix, e.g. "1500.00" becomes "COST1500.00".
                        If bOIDcolumnisIssueCosts AndAlso samRecord(53) <> "" Then
                            Dim sCOST As String = "COST" & samRecord(53)
                            samRecord(53) = sCOST
                        End If
                    End If
                End If
            End If

            If bPurchaseBasis = False Then Return

            'from here on we assume smUSCchoice can be converted to an INTEGER (this minimizes the amount of code writing required
            'Set up the columns available by this choice
            Select Case (smUSCchoice)
                ' For choices 9, 10 and 11, index 15 is cleared and index 19 takes the value at
                ' index 23 before the schedule is built.
                Case "9", "10", "11"
                    samRecord(15) = ""
                    samRecord(19) = samRecord(23)
            End Select
            ' smUSCchoice is swapped only while the schedule form runs. It and the working file
            ' names are put back afterwards, so this screen keeps its own choice.
            Dim sUSCchoiceWas As String = smUSCchoice
            Select Case (sUSCchoiceWas)
                Case "44"                                           '44  Beginning cost basis 
                    If bmUseCostBasis Then
                        samRecord(16) = samRecord(34)
                        samRecord(1) = samRecord(40)
                        samRecord(29) = samRecord(33)                                           'ideal cost basis
                        If sPI = "Y" Then
                            smUSCchoice = "71"
                        ElseIf sPI = "N" Then
                            smUSCchoice = "71"
                        End If
                    Else
                        smUSCchoice = "54"
                    End If
                    ' The title at index 30 is marked when issue costs are being scheduled and
                    ' VALREREL53 is not active.
                    If bmVALREREL53IsActive = False AndAlso bDoingIssueCosts Then
                        samRecord(30) = samRecord(30) & " for Column O Costs"
                    End If
                Case "13", "40"
                    smUSCchoice = "52" 'and then messy code will take place during the modFASBdiscount translate routine
            End Select

            modsetVALRERELWorkingFileNames(smUSCchoice)

            '*******************************************************************
            '************************ Generate the VALREREL file ********************
            'Generate the US63 or US 17 form 
            '*******************************************************************
            bmUSCcrossapp = True
            ' alGraph and ibShortCount are saved before opening the schedule form and restored
            ' once the call returns, so this screen's graph data and page count survive.
            Dim AlTempGraph As New ArrayList
            If alGraph.Count > 0 Then
                AlTempGraph.AddRange(alGraph)
                alGraph = New ArrayList
            End If
            Dim iTempPages As Integer = ibShortCount
            qfunOpenAForm(Me, "VALREREL")
            ibShortCount = iTempPages
            If AlTempGraph.Count > 0 Then
                alGraph = New ArrayList
                alGraph.AddRange(AlTempGraph)
            Else
                ' With nothing saved, alGraph still ends up as a new empty list.
                alGraph = New ArrayList
            End If

            smUSCchoice = sUSCchoiceWas
            modsetVALRERELWorkingFileNames(smUSCchoice)


            ' Font sizes are reapplied to ListView1 after returning from the schedule form.
            imRVWidthReportNumber = 1
            alModColorChangeFontsForTheseForms = New ArrayList
            alModColorChangeFontsForTheseForms.Add(ListView1)
            psubModColorSetFontSizes()
            ModForm.qsubMoveCursor(alMoveCursorArray)
            Me.Cursor = Cursors.Default
        Catch

        End Try

        ' Reached on the normal path and after any exception caught above. The early returns
        ' happen before the flag is set True.
        bmUSCcrossapp = False

    End Sub
    ''' <summary>
    ''' Shows a one-time reminder when the month is moved earlier. If a paste was processed before
    ''' and the year-month changed, the paste is replayed.
    ''' </summary>
    Private Sub DP1_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs)
        'Alert on 8/25/16

        If bTheyWereRemindedAboutGoingBackInTime = False Then
            Try
                ' Months are compared by year-month only, so moving within the current month never
                ' triggers the reminder.
                If modDateYYMM(ChangeToMDY(DP1.Value.ToShortDateString)) < modDateYYMM(smDate) Then
                    ' The flag is set before the message box, so the reminder appears once per
                    ' session.
                    bTheyWereRemindedAboutGoingBackInTime = True
                    Dim sMsgString As String = smFeed
                    sMsgString = sMsgString & "About ""going back"" in time." & smFeed
                    sMsgString = sMsgString & smFeed
                    sMsgString = sMsgString & "If bonds have been issued after the selected month and you do not want them to appear on the listing, refer to:" & smFeed
                    sMsgString = sMsgString & "    Future Begin Dates  (located just above the left side of the listing)" & smFeed
                    sMsgString = sMsgString & smFeed
                    sMsgString = sMsgString & "Click a different ""Future Begin Dates"" selection for a more thorough discussion." & smFeed
                    sMsgString = sMsgString & smFeed
                    sMsgString = sMsgString & cmItalic & cmFont08 & "This message will be displayed only once per session." & smFeed
                    qfunMsgBox(sMsgString, "About going back in time", "O", "O", "")
                End If
            Catch exc As Exception
            End Try
        End If
        ' A replay needs both a previous date and a saved pasted array; otherwise a date change
        ' only moves the picker.
        If sWasDate <> "" AndAlso alReDoArray.Count > 0 Then
            Dim sIsNewDate As String = ChangeToMDY(DP1.Value.ToShortDateString)
            ' A different day in the same month does not recalculate.
            If modDateYYMM(sWasDate) <> modDateYYMM(sIsNewDate) Then
                'Change in date means recalculation may be required of months to calculate and all prior months calculated
                'set current "qc" quick choice to last current month 
                'consider possibility that dateisahead was a quick choice before and now it's december but was november
                'changing the month to a quick choice that is already selected should NOT cause recalculation
                bIAmLoaded = False
                CBFontSize.Text = "1"
                iSecondPeriodMonths = 0
                alPass1Interest = New ArrayList
                bIAmLoaded = True
                ' The last paste is moved into alPastedArray and alReDoArray is emptied before
                ' btnf6 runs. bTheyPasted is False only during that call, which marks the paste as
                ' replayed.
                alPastedArray = New ArrayList
                alPastedArray.AddRange(alReDoArray)
                alReDoArray = New ArrayList
                bTheyPasted = False
                Dim e2 As System.EventArgs = New EventArgs()
                Me.btnf6_Click(sender, e2)
                bTheyPasted = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Replays the last paste like DP1_CloseUp does, with bThisIsSecondPass True during the btnf6
    ''' call only. alGraph is emptied afterwards.
    ''' </summary>
    Private Sub btnSecondPass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'simulates button f6 
        'Must save the pasted array in order to be recalculated
        bThisIsSecondPass = True
        alPastedArray = New ArrayList
        alPastedArray.AddRange(alReDoArray)

        alReDoArray = New ArrayList
        bTheyPasted = False
        Dim e2 As System.EventArgs = New EventArgs()
        Me.btnf6_Click(sender, e2)
        bTheyPasted = True

        bThisIsSecondPass = False
        alGraph = New ArrayList

    End Sub
    Private Sub LabelF8_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF8.VisibleChanged
        'ALSO UPDATES THE BUTTON F8
        mmenuF8.Enabled = LabelF8.Visible
    End Sub
    Private Sub LabelF11_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF11.VisibleChanged
        'ALSO UPDATES THE BUTTON F11
        mmenuF11.Enabled = LabelF11.Visible
    End Sub
    ''' <summary>
    ''' This combo's selection is used as a month count rather than a font size.
    ''' </summary>
    Private Sub CBFontSize_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBFontSize.SelectionChangeCommitted
        '2005.11.17
        'Font Size changed will be used as the number of months to add
        Try
            CBFontSize.DroppedDown = False
        Catch exc As Exception
        End Try
        psubCalculateMonths()
        ' Shows the month count actually used, e.g. selected index 2 displays 3.
        If iSecondPeriodMonths = 0 Then CBFontSize.Text = "1" Else CBFontSize.Text = iSecondPeriodMonths
        CBFontSize.Refresh()
    End Sub
    Private Sub psubCalculateMonths()
        If bIAmLoaded = False Then Return
        'Calculate the indicated number of months besides the built-in month
        Dim iTempSecond As Integer
        Try
            ' SelectedIndex is zero-based, so index 0 means one month.
            iTempSecond = CBFontSize.SelectedIndex
        Catch
            iTempSecond = 1
        End Try
        ' Index 0 with no second period already set means nothing to recalculate.
        If iSecondPeriodMonths = 0 And iTempSecond = 0 Then Return
        ' Converts index to month count: index 0 gives 1, index 2 gives 3.
        iTempSecond += 1
        iSecondPeriodMonths = iTempSecond
        'simulate pasting
        Dim e As New EventArgs
        Dim f As New Button
        btnSecondPass_Click(f, e)
    End Sub

    Private Sub RB1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Excluding future begin dates, if checked
        '2005.08.01
        If bIAmLoaded = False Then Return
        Dim sMsg As String = pfunModDocFASBDiscount()
        qsubOK(sMsg & qfunPadForBiggerMsgBox(200), Trim(GroupBox2.Text))
    End Sub

    Private Sub RB8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB8.CheckedChanged
        'Including future begin dates, if checked
        '2005.08.01
        If bIAmLoaded = False Then Return
        Dim sMsg As String = pfunModDocFASBIncludeFutureBegin()
        qsubOK(sMsg & qfunPadForBiggerMsgBox(200), Trim(GroupBoxBeginDate.Text))
    End Sub

    ''' <summary>
    ''' Quick picks set the picker to a month start and a month count. Picks 1 to 4 are this year's
    ''' quarter starts with 3 months, and 5 is this year's January with 12 months. Picks 6 to 9 and
    ''' 10 are the same for last year. Pick 12 takes its year and count from smDate. Anything else
    ''' uses smDate's month with 1 month.
    ''' </summary>
    Private Sub CBQuickCalcs_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBQuickCalcs.SelectionChangeCommitted
        '2007.02.03
        If bIAmLoaded = False Then Return
        Try
            'choose a quick choice
            Dim iQuickPick As Integer
            Try : iQuickPick = CBQuickCalcs.SelectedIndex
            Catch : iQuickPick = 0
            End Try
            Dim sQuickPickWording As String = CBQuickCalcs.Items(iQuickPick)
            Dim iQuickMonth As Integer = 1      '2016.06.08-1
            Select Case iQuickPick
                Case 5, 10
                    iQuickMonth = 12
                Case 1, 2, 3, 4, 6, 7, 8, 9
                    iQuickMonth = 3
                Case 12
                    'kluge since 6/20/2016
                    iQuickMonth = smDate.Substring(0, 2)
                Case Else
                    iQuickMonth = 0
            End Select
            Dim sYear As String
            Select Case iQuickPick
                Case 1, 2, 3, 4, 5 'This year
                    sYear = sThisYearQC
                Case 6, 7, 8, 9, 10  'last year
                    sYear = sLastYearQC
                Case 12
                    sYear = smDate.Substring(6, 4)
                Case Else
                    sYear = sThisYearQC
            End Select
            Dim sQuarter As String
            Select Case iQuickPick      '2005.10.06  '(ALSO ADDED JANUARY ABOVE)
                Case 1, 5, 6, 10  'Januarys
                    sQuarter = "01"
                Case 2, 7         'Aprils
                    sQuarter = "04"
                Case 3, 8         'July 
                    sQuarter = "07"
                Case 4, 9         'October
                    sQuarter = "10"
                Case 12
                    sQuarter = "01"
                Case Else
                    '2016.06.08-2
                    iQuickMonth = 1
                    sQuarter = smDate.Substring(0, 2)
            End Select

            'change the arraylists
            'chage the billing date to be in this month
            'plus and pop a msgbox
            'make a Q but make it back to before (because changing the date will recalculate twice
            Try
                ' Setting Value does not raise CloseUp, so the handler is called directly to apply
                ' the date change and any replay.
                DP1.Value = modGetDate(sQuarter & "/01/" & sYear, True)
                Dim etempobj As New System.Windows.Forms.DateTimePicker 'temp object since CLOSE UP is ALREADY active
                Dim eDummy As New EventArgs()
                DP1_CloseUp(etempobj, eDummy)
                ' The month count is applied after the date, because the date change resets the
                ' count to "1".
                CBFontSize.Text = iQuickMonth
                If iQuickMonth > 0 Then 'go doen the months that would be expected
                    Dim eFontSizeChange As System.EventArgs = New EventArgs()
                    Dim etempobj2 As New System.Windows.Forms.ComboBox 'temp object since CLOSE UP is ALREADY active
                    CBFontSize_SelectionChangeCommitted(etempobj2, eFontSizeChange)
                    ' The selection handler writes its own count back into the combo; for a
                    ' one-month pick the text is forced back to "1".
                    If iQuickMonth = 1 Then CBFontSize.Text = "1"
                End If

                ' Restores the wording of the pick after the handlers have run.
                CBQuickCalcs.Text = sQuickPickWording
            Catch
            End Try
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Opens a schedule for the record already in samRecord, using 71 with cost basis or 54
    ''' without. smUSCchoice and the file names are restored afterwards.
    ''' </summary>
    Private Sub CalculateOneBond_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sTemp As String = smUSCchoice
        If bmUseCostBasis Then
            smUSCchoice = "71"
        Else
            smUSCchoice = "54"
        End If

        modsetVALRERELWorkingFileNames(smUSCchoice)

        '*******************************************************************
        '************************ Generate the VALREREL file ********************
        'Generate the US63 or US 17 form 
        '*******************************************************************

        bmUSCcrossapp = False
        Dim AlTempGraph As New ArrayList
        If alGraph.Count > 0 Then
            AlTempGraph.AddRange(alGraph)
            alGraph = New ArrayList
        End If
        ' Same save and restore of ibShortCount and alGraph around the schedule form as on
        ' double-click.
        Dim iTempPages As Integer = ibShortCount
        qfunOpenAForm(Me, "VALREREL")
        ibShortCount = iTempPages
        If AlTempGraph.Count > 0 Then
            alGraph = New ArrayList
            alGraph.AddRange(AlTempGraph)
        Else
            alGraph = New ArrayList
        End If

        smUSCchoice = sTemp
        modsetVALRERELWorkingFileNames(smUSCchoice)

        imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default


        bmUSCcrossapp = False
    End Sub


    ''' <summary>
    ''' These menu items are enabled exactly while Label1 is visible.
    ''' </summary>
    Private Sub Label1_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        'menu items
        mMenuF2.Enabled = Label1.Visible
        mmenuF11.Enabled = Label1.Visible
        mMenuNETReport.Enabled = Label1.Visible
        mMenuNETReport2.Enabled = Label1.Visible
        mMenuF3.Enabled = Label1.Visible
        mMenuFP.Enabled = Label1.Visible
        mMemuCouponAccrual.Enabled = Label1.Visible
    End Sub

    Private Sub RBPremiumIsPlus_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBPremiumIsPlus.CheckedChanged
        If bIAmLoaded = False Then Return
        Dim sMsg As String = smFeed
        sMsg = sMsg & "The next time a file is imported, Premium recognition will be displayed as " & smFeed
        If RBPremiumIsPlus.Checked Then
            sMsg = sMsg & "a positive value." & smFeed
        Else
            sMsg = sMsg & "a negative value." & smFeed
        End If
        sMsg = sMsg & smFeed
        sMsg = sMsg & "Note:  Recap and total rows always show Recognition column amount as Discount minus Premium." & smFeed
        qsubOK(sMsg & qfunPadForBiggerMsgBox(300), "Premium recognition as positive or negative amount")
    End Sub

    ''' <summary>
    ''' LabelF5 follows LabelF3 only when Excel is available, and is always hidden in marketing
    ''' mode.
    ''' </summary>
    Private Sub LabelF3_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If bmTheyHaveExcel Then
            LabelF5.Visible = LabelF3.Visible 'if they have excel and can't print, they can't 
            If bmMarketing Then LabelF5.Visible = False 'no print screens for marketing 
        Else
            LabelF5.Visible = False
        End If
    End Sub
    Private Sub psubCreatePurchaserHeaders_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubCreateHeaders(True)
    End Sub
    Private Sub psubCreateIssuerHeaders_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubCreateHeaders(False)
    End Sub
    Private Sub psubAppendRowNumberTrue_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The setting is saved through psubSaveInputData before the confirmation appears.
        bAppendRowNumber = True
        psubSaveInputData()
        qsubOK(smFeed & "The spreadsheet row number will be appended to each column A description during import.", "Row numbers will be appended")

    End Sub
    Private Sub psubAppendRowNumberFalse_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        bAppendRowNumber = False
        psubSaveInputData()
        qsubOK(smFeed & "The spreadsheet row number will not be appended to each column A description during import.", "Row numbers will not be appended")
    End Sub
    '2008.06.06
    'To create "purchaser" and "issuer" minimal spreadsheet headers
    'To paste into a new spreadsheet so that someone can start keyboarding to that spreadsheet and have the headers already
    Private Sub psubCreateHeaders(ByVal bPurchaser As Boolean)
        'Reads a file and puts up an array list that will copy to the clipboard (instead of pasting)
        Dim alGotHeaders As New ArrayList
        Dim sFile As String = ""
        If bPurchaser Then
            sFile = ModdataFunGetOurFolderPathAndFileName("Header-Purchase.txt")
        Else
            sFile = ModdataFunGetOurFolderPathAndFileName("Header-Issue.txt")
        End If


        alGotHeaders = modDataFunReadAnyFileNew(sFile, "Header row")
        ' A usable template has the header row plus at least one sample row, so fewer than two
        ' lines is treated as a read failure.
        If alGotHeaders.Count < 2 Then
            'musta got an error message
            qsubOK(smFeed & "Unable to find/read header file: " & smFeed & sFile, "Header row problem")
            Return
        End If

        'copy the array lists to the clipboard, and include line feeds at the end of every member
        'scrub specific characters that cause pasting problems    
        ModForm.qfunCopyAnArrayToClipboard(alGotHeaders)
        Dim sMsg As String = smFeed
        sMsg = sMsg & "The system has copied spreadsheet Row 1 and a few sample bonds to the Clipboard." & smFeed
        sMsg = sMsg & smFeed
        sMsg = sMsg & "These rows can be pasted to Row 1, Column A of a clean spreadsheet." & smFeed
        sMsg = sMsg & "After pasting to a spreadsheet, you can:" & smFeed
        sMsg = sMsg & "     Add/insert more bonds" & smFeed
        sMsg = sMsg & "     Edit bonds" & smFeed
        sMsg = sMsg & "     Delete bonds (but always retain row 1, the Header row)" & smFeed
        sMsg = sMsg & "     Save the spreadsheet using your file name" & smFeed
        sMsg = sMsg & "     Copy spreadsheet bonds and paste to this software import screen:" & smFeed
        sMsg = sMsg & "          Highlight entire sheet, then copy or" & smFeed
        sMsg = sMsg & "          Select all rows and columns, then copy" & smFeed
        sMsg = sMsg & "     After copying spreadsheet bonds, click ""Paste  F6"" on this screen." & smFeed
        sMsg = sMsg & smFeed
        sMsg = sMsg & "If you want to paste rows to this screen right now, click ""Paste  F6""." & smFeed
        sMsg = sMsg & smFeed
        qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(300), "Copied for pasting elsewhere", "O", "O", "")

    End Sub

End Class
