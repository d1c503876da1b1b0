' Connects the form's function-key labels, menu buttons and list and date controls to the routines
' that print, export, copy, paste and recalculate the bond listing. Most label MouseUp handlers
' act only on the left button and forward to a btn handler, which calls a psub routine. Print
' handlers set alGraph aside before printing and put it back afterward. Double-clicking a row
' unpacks its almRecords entry and may ask which schedule to build. It then switches smUSCchoice
' and the working file names, opens the VALREREL form, and restores the saved choice, graph and
' ibShortCount. Date, months and quick-calculation changes move alReDoArray into alPastedArray and
' rerun the F6 routine. Closing can be cancelled after a copy; otherwise it saves widths and input
' data and resets the shared module lists.
Partial Public Class FormVALREREL72Bonds
    Inherits MasterForm

    ''' <summary>
    ''' A left-button release on the F4 label runs the same escape path as the F4 button; other
    ''' mouse buttons are ignored.
    ''' </summary>
    Private Sub LabelF4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF4.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim eventArgs As EventArgs = New EventArgs
            btnf4_Click(sender, eventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Both F4 and btnEscape end in psubEscape, so any change to escape behaviour belongs in that
    ''' routine.
    ''' </summary>
    Private Sub btnf4_Click(ByVal sender As Object, ByVal e As EventArgs) 'f4
        psubEscape()
    End Sub

    Private Sub btnEscape_Click(sender As Object, e As EventArgs)
        psubEscape()
    End Sub

    Private Sub btnf1_Click(sender As Object, e As EventArgs)
        psubF1()
    End Sub

    Private Sub btnf7_Click(sender As Object, e As EventArgs)
        psubF7()
    End Sub

    Private Sub LabelF7_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF7.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim eventArgs As EventArgs = New EventArgs
            btnf7_Click(sender, eventArgs)
        End If
    End Sub

    Private Sub btnPrintPrefs_Click(sender As Object, e As EventArgs)
        psubPrintPrefs()
    End Sub

    ''' <summary>
    ''' Unlike the other labels, F1 calls psubF1 directly instead of going through btnf1_Click.
    ''' </summary>
    Private Sub LabelF1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then psubF1()
    End Sub

    ''' <summary>
    ''' The clipboard question is asked only when bLVwasCopied is set. A False answer from
    ''' qfunShouldClipboardbeCleared cancels the close, and any other answer lets it go on. When
    ''' nothing was copied the close is never blocked.
    ''' </summary>
    Private Sub FormVALREREL72Bonds_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If bLVwasCopied Then
            If False = qfunShouldClipboardbeCleared(False) Then
                e.Cancel = True
            End If
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Runs only after Closing was not cancelled. Column widths for report number 1 are saved from
    ''' ListView1 here, before ListView1 is disposed at the end, so these steps must stay in this
    ''' order.
    ''' </summary>
    Private Sub FormJournalPaste_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ModListView.imRVWidthReportNumber = 1
        ModListView.modLVsubReopenAndSaveReportWidths(1, ListView1)

        modFASB.bFASBisBalloon = False

        ' Input data is saved before the shared lists below are replaced with empty ones.
        psubSaveInputData()
        'VALREREL change
        'arraylist
        modFASBClients.alFASBLoanPaydownNumbers = New ArrayList
        ' The paydown, rate-change and increase lists in modFASBClients are replaced with new
        ' empty ArrayLists. The column names, methods, records and errors lists are replaced the
        ' same way, so none of this form's rows stay in the shared lists.
        modFASBClients.alFASBLoanPaydownAmounts = New ArrayList
        modFASBClients.alFASBLoanRateChangeNumbers = New ArrayList
        modFASBClients.alFASBLoanRateChangeRates = New ArrayList
        modFASBClients.alFASBLoanIncreaseNumbers = New ArrayList
        modFASBClients.alFASBLoanIncreaseAmounts = New ArrayList
        ModListView.alMLVColumnNames = New ArrayList
        almMethods = New ArrayList
        almRecords = New ArrayList 'This contains the amortization of a leased asset that is resulting in a close out Disposal
        alFASBErrors = New ArrayList

        ' Disposed last, after its column widths were saved above.
        ListView1.Dispose()
    End Sub

    ''' <summary>
    ''' A left click in RTB1 clears the list selection and passes the caret position and sRTBLinks
    ''' to qsubRTBOpenHelpLink. Any exception from that call is swallowed, so a click never raises
    ''' an error.
    ''' </summary>
    Private Sub RTB1_mouseup(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RTB1.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ListView1.SelectedItems.Clear()
            Try
                ModForm.qsubRTBOpenHelpLink(RTB1.SelectionStart, RTB1, sRTBLinks)
            Catch
                'noop
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Widths grow from an 800-pixel base by the amount modColorfunHowWideAmI returns. Example: a
    ''' return of 200 makes PanelScreens 1000 wide, and with RTB1.Left at 10, RTB1 becomes 990 wide.
    ''' </summary>
    Private Sub FormVALREREL72Bonds_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim iAddWideAmt As Integer = modColorfunHowWideAmI(Me)

        ' Any exception silently skips the remaining layout steps, because the Catch below is
        ' empty.
        Try
            PanelScreens.Width = 800 + iAddWideAmt

            Dim ctl As Control
            For Each ctl In Me.Controls
                ' The companion control is the one named like PanelScreens with "PB" appended,
                ' compared case-insensitively. Only the first match is widened.
                If UCase(ctl.Name) = UCase(PanelScreens.Name) + "PB" Then
                    ctl.Width = PanelScreens.Width
                    Exit For
                End If
            Next

            ' When qfunWin7 is true, the F4 label is pinned 10 pixels inside the panel's right
            ' edge and brought to the front.
            If qfunWin7() Then
                LabelF4.Left = PanelScreens.Width - (LabelF4.Width + 10)
                LabelF4.BringToFront()
            End If

            Dim bMarketing As Boolean = ModCustomer.bmMarketing

            RTB1.Width = 800 - RTB1.Left + iAddWideAmt
            Panel1.Width = 800 - Panel1.Left + iAddWideAmt

            ListView1.Width = Panel1.Width

            ' Panel height is the form height minus the panel's top and the caption, menu and
            ' horizontal scroll bar heights. Example: with a height of 700, a top of 120 and bars
            ' of 23, 20 and 17, the result is 700 - 180 = 520. The 2019 menu strip's height is
            ' then added back.
            Panel1.Height = Me.Height - (Panel1.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + SystemInformation.HorizontalScrollBarHeight)
            If bmUse2019MenuStrip Then Panel1.Height = Panel1.Height + menustrip1.Height
            ListView1.Height = Panel1.Height - ListView1.Top

            ModListView.psubListViewAddHorizontalBar(ListView1, LBar2)

            ' After psubListViewAddHorizontalBar has positioned LBar2, its top and left are each
            ' increased by Panel1's offset.
            LBar2.Top += Panel1.Top
            LBar2.Left += Panel1.Left
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' alGraph is copied aside and emptied, so the list print runs without chart data, then the
    ''' copy is put back. alGraph is a new ArrayList afterwards either way.
    ''' </summary>
    Private Sub btnf2_Click(sender As Object, e As EventArgs)
        Dim alChartArgument As New ArrayList
        If alGraph.Count > 0 Then
            alChartArgument.AddRange(alGraph)
            alGraph = New ArrayList
        End If

        psubPrintListView(True)
        ModListView.imRVWidthReportNumber = 1

        If alChartArgument.Count > 0 Then
            alGraph = New ArrayList
            alGraph.AddRange(alChartArgument)
        Else
            alGraph = New ArrayList
        End If
    End Sub

    ''' <summary>
    ''' Uses the same alGraph save and restore as F2, but sets iSelectedReport to 6 before calling
    ''' psubF8PrintJournal.
    ''' </summary>
    Private Sub btnAccrual_Click(sender As Object, e As EventArgs)
        Dim alChartArgument As New ArrayList
        If alGraph.Count > 0 Then
            alChartArgument.AddRange(alGraph)
            alGraph = New ArrayList
        End If

        iSelectedReport = 6  'pfunPrintListViewACCOUNTINGDATE
        psubF8PrintJournal()
        ModListView.imRVWidthReportNumber = 1

        If alChartArgument.Count > 0 Then
            alGraph = New ArrayList
            alGraph.AddRange(alChartArgument)
        Else
            alGraph = New ArrayList
        End If
    End Sub

    ''' <summary>
    ''' F8 sets iSelectedReport to 0 before calling psubF8PrintJournal, while the accrual button
    ''' uses 6 for the same routine.
    ''' </summary>
    Private Sub btnf8_Click(sender As Object, e As EventArgs)
        Dim alChartArgument As New ArrayList
        If alGraph.Count > 0 Then
            alChartArgument.AddRange(alGraph)
            alGraph = New ArrayList
        End If

        iSelectedReport = 0
        psubF8PrintJournal()
        ' The list takes the keyboard back from the closed reports, so F8 and F3 are heard again.
        ListView1.Focus()
        ' The width report number is set back to 1 after every print, as in the other print
        ' handlers.
        ModListView.imRVWidthReportNumber = 1

        If alChartArgument.Count > 0 Then
            alGraph = New ArrayList
            alGraph.AddRange(alChartArgument)
        Else
            alGraph = New ArrayList
        End If
    End Sub

    Private Sub LabelF9_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF9.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim eventArgs As EventArgs = New EventArgs
            btnF9_Click(sender, eventArgs)
        End If
    End Sub

    Private Sub btnF9_Click(sender As Object, e As EventArgs)
        psubF9LoadSetupEditPMethods()
    End Sub

    Private Sub LabelF2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF2.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim eventArgs As EventArgs = New EventArgs
            btnf2_Click(sender, eventArgs)
        End If
    End Sub

    Private Sub LabelF5_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF5.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim eventArgs As EventArgs = New EventArgs
            btnf5_Click(sender, eventArgs)
        End If
    End Sub

    ''' <summary>
    ''' The export is refused whenever LabelF5 is hidden, whichever control called this handler.
    ''' </summary>
    Private Sub btnf5_Click(sender As Object, e As EventArgs)
        If LabelF5.Visible = False Then Exit Sub

        ' Holds one code per exported column, in list order. With bOIDcolumnisIssueCosts set, only
        ' the thirteenth code changes, from M to D.
        Dim sColumns As String = "A,R,M,M,M,M,M,M,D,D,R,A,M,M,M,M"
        If bOIDcolumnisIssueCosts Then sColumns = "A,R,M,M,M,M,M,M,D,D,R,A,D,M,M,M"


        ' The color-format string is cleared before the export, so no earlier color formats are
        ' applied.
        modFormatExcel.smPopulateExcelWithColorColumnFormats = "" 'at this point in the program there is no color information available
        ' Exports ListView1 with the column codes above, using samCompanies(0, 15) for the
        ' company.
        Dim sError As String = modListview.modLVfunPopulateExcel(Me, samCompanies(0, 15), ListView1, True, 0, 0, sColumns, lblDark)
    End Sub

    Private Sub btnf6_Click(sender As Object, e As EventArgs)
        psubF6()
    End Sub

    Private Sub LabelF6_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF6.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim eventArgs As EventArgs = New EventArgs
            btnf6_Click(sender, eventArgs)
        End If
    End Sub

    ''' <summary>
    ''' F11 does nothing while LabelF11 is hidden, which keeps menu and key routes in step with the
    ''' label.
    ''' </summary>
    Private Sub btnf11_Click(sender As Object, e As EventArgs)
        If LabelF11.Visible = False Then Exit Sub
        psubF11()
    End Sub

    Private Sub LabelF11_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF11.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim eventArgs As EventArgs = New EventArgs
            btnf11_Click(sender, eventArgs)
        End If
    End Sub

    Private Sub btnf3_Click(sender As Object, e As EventArgs)
        psubCopyListView()
    End Sub

    Private Sub LabelF8_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF8.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim eventArgs As EventArgs = New EventArgs
            btnf8_Click(sender, eventArgs)
        End If
    End Sub

    Private Sub LabelF3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF3.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim eventArgs As EventArgs = New EventArgs
            btnf3_Click(sender, eventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Switches to the larger list layout. Both rich text boxes are hidden. The date and premium
    ''' controls are moved into one row under DP1. Panel1 is placed 4 pixels below GroupBoxBeginDate
    ''' and sized with the same formula as Resize.
    ''' </summary>
    Private Sub psubShowBiggerLV_click(sender As Object, e As EventArgs)
        bListViewIsBigger = True


        RTB2.Visible = False
        RTB2.SendToBack()
        RTB1.Visible = False
        RTB1.SendToBack()

        ' The new row sits 6 pixels below DP1, and the matured-records labels stack below their
        ' shared top.
        GroupBoxBeginDate.Top = DP1.Top + DP1.Height + 6
        GroupBoxDisplayPremium.Top = GroupBoxBeginDate.Top
        LabelMaturedRecords.Top = GroupBoxBeginDate.Top
        Label1.Top = LabelMaturedRecords.Top + LabelMaturedRecords.Height


        ' Each control's Left is the previous control's right edge plus a 2 or 4 pixel gap, so
        ' changing one width shifts every control after it.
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
        Panel1.Height = Me.Height - (Panel1.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + SystemInformation.HorizontalScrollBarHeight)
        If bmUse2019MenuStrip Then Panel1.Height = Panel1.Height + menustrip1.Height
        ListView1.Height = Panel1.Height - ListView1.Top
        Panel1.BringToFront()

    End Sub

    ''' <summary>
    ''' Shown modally, then disposed after it closes.
    ''' </summary>
    Private Sub psubShowMarketing_click(sender As Object, e As EventArgs)
        Dim frm As New FormMarketingRTB
        frm.ShowDialog(Me)
        frm.Dispose()
    End Sub

#Region "cost amortization methods to deal with Issue Cost File"
    ''' <summary>
    ''' qsubGetListViewIndex sets qIndex, and alIDindex maps that row to a record number in
    ''' almRecords. Rows marked "RH" or "Group", non-numeric entries, and indexes outside either
    ''' list all leave without action.
    ''' </summary>
    Private Sub ListView1_DoubleClick(sender As Object, e As System.EventArgs) Handles ListView1.DoubleClick
        qsubGetListViewIndex(ListView1)

        Dim iLineNumber As Integer = qIndex
        ' Cleared on entry and again after the schedule closes, so a begin date set for one OID
        ' schedule never carries into the next.
        smOIDscheduleActualBeginDate = ""   'to override all other actual dates

        Try
            ' The outer Try exits when qIndex is beyond alIDindex; the inner Try exits when the
            ' entry is not an integer.
            If CStr(alIDindex(iLineNumber)) = "RH" Or CStr(alIDindex(iLineNumber)) = "Group" Then Exit Sub
            Try
                iLineNumber = CInt(alIDindex(iLineNumber))
            Catch ex As Exception
                Exit Sub
            End Try
        Catch
            Exit Sub
        End Try

        ' Only indexes 0 through Count - 1 of almRecords are accepted; with five records, for
        ' example, that is 0 to 4.
        If iLineNumber < 0 Then Exit Sub
        If iLineNumber >= almRecords.Count Then Exit Sub

        Try
            ' modUnpack fills samRecord from the stored record, and every step below reads or
            ' edits samRecord.
            modUnpack(CStr(almRecords.Item(iLineNumber)))

            Dim bDoesOIDhaveaschedule As Boolean = True
            Dim sPN_ As String = "Y"
            ' A non-empty field 53 means a second schedule is possible, so the user chooses. Y is
            ' the first button (Purchase, or Premium/Discount), N is the second (Original or Issue
            ' Cost) and C cancels. With field 53 empty, sPN_ stays "Y".
            If samRecord(53) <> "" Then
                Dim sMsg As String = smFeed
                If bOIDcolumnisIssueCosts = False Then
                    sMsg &= "This record has both Purchased Discount and OID Original Issue Discount." & smFeed
                    sMsg &= "     A schedule can be prepared for either one." & smFeed
                    sMsg &= smFeed
                    sMsg &= "Please select which schedule:" & smFeed
                    sMsg &= "  Purchase for purchased discount" & smFeed
                    sMsg &= "  Original for OID original issue discount" & smFeed
                    sMsg &= smFeed
                    sPN_ = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(400), "Which schedule", "YNC-Purchase-Original", "Y", "")
                Else
                    Dim sCostType As String = "Premium"
                    ' Field 6 equal to "D" labels the record Discount; any other value labels it
                    ' Premium.
                    If samRecord(6) = "D" Then sCostType = "Discount"
                    sMsg &= "This record has a " & sCostType & " and also has an Issuance Cost." & smFeed
                    sMsg &= "     A schedule can be prepared for either one." & smFeed
                    sMsg &= smFeed
                    sMsg &= "Please select which schedule:" & smFeed
                    sMsg &= "  " & sCostType & " schedule" & smFeed
                    sMsg &= "  Issue Cost schedule" & smFeed
                    sMsg &= smFeed
                    sPN_ = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(400), "Which schedule", "YNC-" & sCostType & "-Issue Cost", "Y", "")

                End If

                If sPN_ = "C" Then Exit Sub
                ' Choosing Y blanks field 53, so the schedule is built without the second cost.
                If sPN_ = "Y" Then samRecord(53) = ""
                ' For N, field 3 becomes the schedule's actual begin date, pfunCalculateOID runs
                ' and the rate is computed. The rate goes into fields 16 and 34, and the OID
                ' accrual, disposal and transaction fields are zeroed.
                If sPN_ = "N" Then
                    '                                                      Effective interest rate calculations
                    smOIDscheduleActualBeginDate = samRecord(3)
                    Dim sEIRerror As String = pfunCalculateOID()
                    dEIR = modFASBbondAmortize.modfunFASBBondCalculateRate()   'returns value up to -9999.00
                    ' A result below -9999 means no effective rate was found, so the method exits
                    ' before bmUSCcrossapp is set and before any VALREREL form opens.
                    If dEIR < -9999 Then
                        sEIRerror &= "Effective interest rate could not be calculated" & smFeed
                        bDoesOIDhaveaschedule = False
                        Exit Sub
                    End If
                    ' Five decimals are kept; for example, 5.5 is stored as "5.50000" and 4.123456
                    ' as "4.12346".
                    samRecord(16) = Format(dEIR, "#0.00000")
                    samRecord(34) = samRecord(16)
                    samRecord(45) = "0.00"  'OID accrual
                    samRecord(46) = "0.00"  'OID disposal
                    samRecord(36) = "0.00"  'total transaction amt for OID record

                    ' In issue-cost mode, "COST" is prefixed to field 53; for example, "1200.00"
                    ' becomes "COST1200.00".
                    If bOIDcolumnisIssueCosts Then
                        If samRecord(53) <> "" Then
                            Dim sIsc As String = "COST" & samRecord(53)
                            samRecord(53) = sIsc
                        End If
                    End If
                    '            end of EIR code


                End If
            End If

            If bDoesOIDhaveaschedule Then
                ' For choices 9, 10 and 11, field 15 is cleared and field 19 is copied from field
                ' 23.
                Select Case modDocVALREREL.smUSCchoice
                    Case "9", "10", "11"  '9=fasb106leased  10=fasbfees 11=leaserent
                        samRecord(15) = "" 'clear up the lease name incase some garbage was left in this field
                        samRecord(19) = samRecord(23)
                End Select

                ' smUSCchoice is switched only for the child form and restored after qfunOpenAForm
                ' returns. Any new Case here must also rely on that restore and on the second
                ' modsetVALRERELWorkingFileNames call.
                Dim sSaveUSCchoice As String = smUSCchoice
                ' Choice 44 with cost basis copies fields 34, 40 and 33 into 16, 1 and 29. It then
                ' switches to 471 for Y or 71 for N; without cost basis it switches to 54. Choices
                ' 13 and 40 switch to 52, and all other choices are left as they are.
                Select Case sSaveUSCchoice
                    Case "44"

                        If bmUseCostBasis Then

                            samRecord(16) = samRecord(34)
                            samRecord(1) = samRecord(40)
                            samRecord(29) = samRecord(33)
                            Dim sYN As String = sPN_  'need to preserve the original answer to "Do you want the OID or the COST additional amortiuzation schedule?
                            Select Case sYN
                                Case "Y"

                                    'temportariy set the report number so that valrerel knows what format to use
                                    smUSCchoice = "471"
                                Case "N"
                                    'temportariy set the report number so that valrerel knows what format to use
                                    smUSCchoice = "71"
                            End Select
                        Else
                            smUSCchoice = "54"       'Professional Version new format FASB Bonds
                        End If

                        ' When VALREREL53 is not active and issue costs are being processed, " for
                        ' Column O Costs" is appended to field 30.
                        If bmVALREREL53IsActive = False AndAlso bDoingIssueCosts Then samRecord(30) &= " for Column O Costs"

                    Case "13", "40" 'bmnt; quickcard
                        '   'temportariy set the report number so that valrerel knows what format to use
                        smUSCchoice = "52"
                    Case Else
                End Select

                ' Working file names follow the temporary choice, so the child form uses that
                ' format's files.
                modsetVALRERELWorkingFileNames(smUSCchoice)

                ' Set only around the child form. Every earlier exit happens before this line, and
                ' the end of the method clears it again.
                bmUSCcrossapp = True
                Dim alTempGraph As New ArrayList
                ' alGraph is set aside while the child form is open, in the same way the print
                ' handlers do it.
                If alGraph.Count > 0 Then
                    alTempGraph.AddRange(alGraph)
                    alGraph = New ArrayList
                End If

                ' ibShortCount is saved and put back because the VALREREL form can change it while
                ' open.
                Dim iLines As Integer = ibShortCount
                qfunOpenAForm(Me, "VALREREL")
                ' The list takes the keyboard back from the closed schedule, so F8 and F3 are heard again.
                ListView1.Focus()
                ibShortCount = iLines
                smOIDscheduleActualBeginDate = ""   'to override all other actual dates


                If alTempGraph.Count > 0 Then
                    alGraph = New ArrayList
                    alGraph.AddRange(alTempGraph)
                Else
                    alGraph = New ArrayList
                End If

                ' Restores the choice and its file names, so later reports and schedules from this
                ' list use this form's format again.
                smUSCchoice = sSaveUSCchoice
                modsetVALRERELWorkingFileNames(smUSCchoice)

                ' Fonts are reapplied to ListView1 alone through
                ' alModColorChangeFontsForTheseForms. The cursor is then moved by
                ' alMoveCursorArray and set back to the default.
                ModListView.imRVWidthReportNumber = 1
                alModColorChangeFontsForTheseForms = New ArrayList
                alModColorChangeFontsForTheseForms.Add(ListView1)
                psubModColorSetFontSizes()
                ModForm.qsubMoveCursor(alMoveCursorArray)
                Me.Cursor = Cursors.Default
            End If

        Catch

        End Try

        ' Cleared on the normal path and after any swallowed exception alike.
        bmUSCcrossapp = False
    End Sub
#End Region

#Region "optional re-paste from bottom grid"
    ''' <summary>
    ''' Shows a one-time warning when the picked month is earlier than smDate's month;
    ''' bTheyWereRemindedAboutGoingBackInTime keeps it to once per session. The rest of the handler
    ''' re-pastes the saved rows for the new date.
    ''' </summary>
    Private Sub DP1_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles DP1.CloseUp
        If bTheyWereRemindedAboutGoingBackInTime = False Then
            Try
                If modDateYYMM(ChangeToMDY(DP1.Value.ToShortDateString)) < modDateYYMM(smDate) Then
                    bTheyWereRemindedAboutGoingBackInTime = True
                    Dim sMsg As String = smFeed
                    sMsg &= "About ""going back"" in time." & smFeed
                    sMsg &= smFeed
                    sMsg &= "If bonds have been purchased after the selected month and you do not want them to appear on the listing, refer to:" & smFeed
                    sMsg &= "    Future Begin Dates  (located just above the left side of the listing)" & smFeed
                    sMsg &= smFeed
                    sMsg &= "Click a different ""Future Begin Dates"" selection for a more thorough discussion." & smFeed
                    sMsg &= smFeed
                    sMsg &= cmItalic & cmFont08 & "This message will be displayed only once per session." & smFeed
                    qfunMsgBox(sMsg, "About going back in time", "O", "O", "")
                End If
            Catch ex As Exception

            End Try
        End If

        ' sWasDate is empty during the initial load, so no re-paste happens then.
        If sWasDate = "" Then Exit Sub 'happens during initial load of screen
        If alReDoArray.Count = 0 Then Exit Sub 'there are no row to re-paste

        Dim sNow As String = ChangeToMDY(DP1.Value.ToShortDateString)

        ' Only year and month are compared, so picking another day in the same month does not
        ' recalculate.
        If modDateYYMM(sWasDate) = modDateYYMM(sNow) Then Exit Sub 'no need to re-paste, no change in date

        ' bIAmLoaded is False only while the months combo is reset to 1, the second-period months
        ' to 0 and the first-pass interest list is cleared. Handlers guarded by bIAmLoaded return
        ' early during that window.
        bIAmLoaded = False
        CBFontSize.Text = "1"
        iSecondPeriodMonths = 0
        alPass1Interest = New ArrayList
        bIAmLoaded = True

        ' The saved rows become the paste input, and alReDoArray is emptied after the copy.
        alPastedArray = New ArrayList
        alPastedArray.AddRange(alReDoArray)
        alReDoArray = New ArrayList

        ' bTheyPasted is False only while the F6 routine runs, then set True again.
        bTheyPasted = False

        Dim empty As EventArgs = New EventArgs()

        btnf6_Click(sender, empty)
        bTheyPasted = True
    End Sub

    ''' <summary>
    ''' Does the same re-paste as a date change, but with bThisIsSecondPass True during the F6 run,
    ''' and alGraph is emptied afterward instead of restored.
    ''' </summary>
    Private Sub btnSecondPass_Click(sender As Object, e As EventArgs)
        bThisIsSecondPass = True

        alPastedArray = New ArrayList
        alPastedArray.AddRange(alReDoArray)
        alReDoArray = New ArrayList

        bTheyPasted = False

        Dim empty As EventArgs = New EventArgs()
        btnf6_Click(sender, empty)

        bTheyPasted = True
        bThisIsSecondPass = False

        alGraph = New ArrayList
    End Sub

    ''' <summary>
    ''' The F8 menu items follow LabelF8's visibility. With bmNoBondReports set and Label1 visible,
    ''' This Screen stays enabled even while the label is hidden.
    ''' </summary>
    Private Sub LabelF8_VisibleChanged(sender As Object, e As EventArgs) Handles LabelF8.VisibleChanged
        mmenuF8.Enabled = LabelF8.Visible
        menuFileReports.Enabled = LabelF8.Visible
        menuReportsReportList.Enabled = LabelF8.Visible
        menuReportsThisScreen.Enabled = LabelF8.Visible

        If bmNoBondReports AndAlso Label1.Visible Then
            menuReportsThisScreen.Enabled = True
        End If
    End Sub

    Private Sub LabelF11_VisibleChanged(sender As Object, e As EventArgs) Handles LabelF11.VisibleChanged
        mmenuF11.Enabled = LabelF11.Visible
    End Sub

    ''' <summary>
    ''' Closes the drop-down, recalculates, then shows iSecondPeriodMonths in the combo. Example:
    ''' picking index 2 runs a 3-month second pass and displays "3".
    ''' </summary>
    Private Sub CBFontSize_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles CBFontSize.SelectionChangeCommitted
        Try
            CBFontSize.DroppedDown = False
        Catch ex As Exception
            'noop
        End Try

        psubCalculateMonths()

        CBFontSize.Text = CStr(iSecondPeriodMonths)
        CBFontSize.Refresh()

    End Sub

    ''' <summary>
    ''' Does nothing until the form is loaded. Index 0 with no second period yet (0 months) is
    ''' ignored. Otherwise the months become the index plus 1 and btnSecondPass_Click runs with a
    ''' throwaway Button as sender. If SelectedIndex throws, index 1 is assumed, giving 2 months.
    ''' </summary>
    Private Sub psubCalculateMonths()
        If bIAmLoaded = False Then Exit Sub
        Dim itCalc As Integer
        Try
            itCalc = CBFontSize.SelectedIndex
        Catch
            itCalc = 1
        End Try

        If iSecondPeriodMonths = 0 And itCalc = 0 Then Exit Sub

        itCalc = itCalc + 1
        iSecondPeriodMonths = itCalc
        Dim empty As EventArgs = New EventArgs()
        Dim b As New Button
        btnSecondPass_Click(b, empty)

    End Sub

    ''' <summary>
    ''' Only after loading, a change to RB1 shows the pfunModDocFASBDiscount text, titled with
    ''' GroupBox2's trimmed caption.
    ''' </summary>
    Private Sub RB1_CheckedChanged(sender As Object, e As EventArgs) Handles RB1.CheckedChanged
        If bIAmLoaded = False Then Exit Sub
        Dim sMsg As String = pfunModDocFASBDiscount()
        qsubOK(sMsg & qfunPadForBiggerMsgBox(200), Trim(GroupBox2.Text))
    End Sub

    ''' <summary>
    ''' Only after loading, a change to RB8 shows the future-begin-date text, titled with
    ''' GroupBoxBeginDate's trimmed caption.
    ''' </summary>
    Private Sub RB8_CheckedChanged(sender As Object, e As EventArgs) Handles RB8.CheckedChanged
        If bIAmLoaded = False Then Exit Sub
        Dim sMsg As String = pfunModDocFASBIncludeFutureBegin()
        qsubOK(sMsg & qfunPadForBiggerMsgBox(200), Trim(GroupBoxBeginDate.Text))
    End Sub

    ''' <summary>
    ''' Picks 1 to 4 start the quarters of sThisYearQC, and picks 6 to 9 those of sLastYearQC, each
    ''' for 3 months. Picks 5 and 10 start January of those years for 12 months. Pick 12 starts
    ''' January of smDate's year, with smDate's month as the month count. Any other pick uses
    ''' smDate's month in sThisYearQC for 1 month.
    ''' </summary>
    Private Sub CBQuickCalcs_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles CBQuickCalcs.SelectionChangeCommitted
        If bIAmLoaded = False Then Exit Sub

        Try
            Dim i As Integer 'going to be used to set (1)the dp1.value, (2)months selection in the other CB
            Try
                i = CBQuickCalcs.SelectedIndex
            Catch
                i = 0 'assume the calculation date quickselection
            End Try

            ' Example: pick 7 gives "04/01/" plus sLastYearQC with 3 months.
            Dim sThis As String = CStr(CBQuickCalcs.Items.Item(i))
            Dim imMonths As Integer = 1
            Select Case i
                Case 5, 10
                    imMonths = 12
                Case 1, 2, 3, 4, 6, 7, 8, 9

                    imMonths = 3
                Case 12
                    ' smDate is read as the month in characters 0-1 and the year in characters
                    ' 6-9.
                    imMonths = CInt(smDate.Substring(0, 2))
                Case Else
                    imMonths = 0
            End Select

            Dim sYR As String
            Select Case i
                Case 1, 2, 3, 4, 5
                    sYR = sThisYearQC
                Case 6, 7, 8, 9, 10
                    sYR = sLastYearQC
                Case 12

                    sYR = smDate.Substring(6, 4)
                Case Else
                    sYR = sThisYearQC
            End Select

            Dim sMD As String
            Select Case i
                Case 1, 5, 6, 10
                    sMD = "01"

                Case 2, 7
                    sMD = "04"

                Case 3, 8
                    sMD = "07"

                Case 4, 9
                    sMD = "10"

                Case 12
                    sMD = "01"
                Case Else
                    imMonths = 1
                    sMD = smDate.Substring(0, 2)    'assume the normal calculation date selection

            End Select
            Try
                ' Setting DP1.Value in code does not raise CloseUp, so the handler is called
                ' directly to run the warning and the re-paste.
                DP1.Value = modGetDate(sMD & "/01/" & sYR, True)
                Dim sender1 As New Windows.Forms.DateTimePicker
                Dim sender2 As New System.EventArgs
                DP1_CloseUp(sender1, sender2)
                CBFontSize.Text = CStr(imMonths)
                ' The months handler reads CBFontSize.SelectedIndex, not the text just written,
                ' and then overwrites the text with iSecondPeriodMonths.
                If imMonths > 0 Then
                    Dim sender2a As New System.EventArgs
                    Dim sender3 As New Windows.Forms.ComboBox
                    CBFontSize_SelectionChangeCommitted(sender3, sender2a)
                    ' For a one-month pick, the text is forced back to "1" after that handler
                    ' runs.
                    If imMonths = 1 Then CBFontSize.Text = "1"
                End If
                ' The quick-calc combo is left showing the pick that was chosen.
                CBQuickCalcs.Text = sThis
            Catch
            End Try
        Catch
        End Try
    End Sub

#End Region


End Class
