' Runs a bond screen that takes pasted worksheet rows, lists the calculated records in ListView1,
' and offers function-key actions for help, printing, copying, reports, opening a file, a one-bond
' calculator and a graph. Keystrokes, F-key label clicks and menu items all lead into the
' btnf*_Click handlers, which call the psub routines. Printing, the accounting reports, the row
' double-click and the graph each set alGraph aside or copy it, and put it back when they finish.
' Input checks and record setup write into the shared samRecord array, deriving discount, premium,
' adjusted principal and amortization fields from par and price. Much state is shared through
' module fields such as almRecords, samRecord, alGraph and imRVWidthReportNumber; Load sets
' bIAmLoaded True only at its end, and that flag controls when saved widths are loaded and when
' month recalculation may run.
Option Strict Off
Option Explicit On

Imports System.Threading

Partial Public Class FormVALREREL72IssueCosts

    Public Sub New()
        MyBase.New()
        ' The bond captions, as FormVALREREL72Bonds sets them: sPD holds the premium code first,
        ' the discount code second.
        sPrincipal = "Par"
        sPD = "PD"
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Load builds the screen in a fixed order: control setup, layout, F-key labels and tooltips,
    ''' the menu, then psubInitialize. Only after all of these does it set bIAmLoaded True and hand
    ''' the cursor targets to qsubMoveCursor.
    ''' </summary>
    Private Sub FormVALREREL72IssueCosts_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The caption comes from column 4 of the samCompanies row for imCompanyNumber.
        Me.Text = samCompanies(imCompanyNumber, 4)
        qsubSetFormSizes(Me)

        ' salPage briefly carries every control on the form so qsubSetControls can process them,
        ' then is replaced with an empty list so later print paging starts with no lines.
        salPage = New ArrayList
        salPage.AddRange(Me.Controls)
        ModForm.qsubSetControls(salPage)
        salPage = New ArrayList

        With PanelScreens
            .Top = 0 : .Left = 0
        End With
        psubModColorBlueFade(Me, PanelScreens)

        alMLVColumnNames = New ArrayList
        With Panel1
            ' Panel1 stretches from its own top down to 4 pixels short of iMyFormHeight.
            .Height = iMyFormHeight - (Panel1.Top + 4)
        End With
        ' The F9 allocation label shows only when bmAllocate is set, and the F9 key acts only
        ' while the label shows.
        LabelF9.Visible = bmAllocate

        ' alMoveCursorArray holds the ten F-key labels in order, and qsubMoveCursor receives it
        ' each time a dialog or report hands control back to this screen.
        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelF1) : .Add(LabelF2) : .Add(LabelF3) : .Add(LabelF4) : .Add(LabelF5)
            .Add(LabelF6) : .Add(LabelF7) : .Add(LabelF8) : .Add(LabelF9) : .Add(LabelF11)
        End With
        ' F11 starts hidden, and both the key handler and btnf11_Click refuse to open the graph
        ' while it stays hidden.
        LabelF11.Visible = False
        Dim i As Integer, Lbl As Label
        ' Each label is initialised with its own trimmed caption as its text.
        For i = 0 To alMoveCursorArray.Count - 1
            Lbl = alMoveCursorArray.Item(i)
            modLabelInit(Lbl, 0, True, Trim(Lbl.Text), "", True)
        Next i
        With ToolTip1
            .SetToolTip(LabelF1, " Opens the larger Help screen with option to print. ")
            .SetToolTip(LabelF2, " Click to preview and print the schedule. ")
            .SetToolTip(LabelF3, " Click to copy the schedule for pasting elsewhere, such as Excel. ")
            .SetToolTip(LabelF4, " Click to close this screen. ")
            .SetToolTip(LabelF5, " Click to view required column layout and cell values. ")
            .SetToolTip(LabelF6, " Click when ready to paste data. ")
            .SetToolTip(LabelF7, " Click to open an Excel file. ")
            .SetToolTip(LabelF8, " Click to select from a list of available reports. ")
            .SetToolTip(LabelF9, " Click to edit Allocation Methods and cost/revenue centers. ")
            .SetToolTip(LabelF11, " Click to open the Graph screen. ")
            .SetToolTip(DP1, " Click dropdown to set Processing Month. ")
            .SetToolTip(TboxCopyRow, " Set to the first row number being copied from the spreadsheet. ")
            ' The copy-row label repeats the text box's tooltip, so hovering over either one shows
            ' the same hint.
            .SetToolTip(LabelCopyRow, ToolTip1.GetToolTip(TboxCopyRow))
        End With

        ' The menu is built before psubInitialize, which resets the ListView1 headers and, while
        ' bIAmLoaded is False, loads saved column widths for report 25.
        psubMyMainMenu()
        psubInitialize()

        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        ' Any failure to maximise is ignored, and the form keeps its designed size.
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
        End Try
        Label1.Visible = False
        ' From here on, psubCalculateMonths is allowed to recalculate and psubSetLV1ColumnNames no
        ' longer reloads saved widths.
        bIAmLoaded = True
        Me.Cursor = Cursors.Default

        ModForm.qsubMoveCursor(alMoveCursorArray)

    End Sub

    ''' <summary>
    ''' Each key code is compared as text against CStr of a Keys value. Apart from Escape and F1, an
    ''' action runs only while its F-key label is visible, so hiding a label also disables its key.
    ''' </summary>
    Private Sub FormJournalPaste_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        smKeyDown = e.KeyCode
        Select Case smKeyDown
            Case CStr(Keys.Escape) : psubEscape()
            Case CStr(Keys.F1) : psubF1()
            Case CStr(Keys.F2) : If LabelF2.Visible Then btnf2_Click(sender, New System.EventArgs)
            Case CStr(Keys.F3) : If LabelF3.Visible Then btnf3_Click(sender, New System.EventArgs)
            ' Ctrl+C acts like F3 and copies the list.
            Case CStr(Keys.C)
                ' ModifierKeys is read when the key arrives, so a plain C without Control does
                ' nothing.
                If (ModifierKeys And Keys.Control) = Keys.Control AndAlso LabelF3.Visible Then btnf3_Click(sender, New System.EventArgs)
            ' F4 closes the screen by the same path as Escape.
            Case CStr(Keys.F4) : If LabelF4.Visible Then btnEscape_Click(sender, New System.EventArgs)
            Case CStr(Keys.F5) : If LabelF5.Visible Then btnf5_Click(sender, New System.EventArgs)
            Case CStr(Keys.F6) : If LabelF6.Visible Then btnf6_Click(sender, New System.EventArgs)
            ' Ctrl+V acts like F6 and pastes.
            Case CStr(Keys.V)
                If (ModifierKeys And Keys.Control) = Keys.Control AndAlso LabelF6.Visible Then btnf6_Click(sender, New System.EventArgs)
            Case CStr(Keys.F7) : If LabelF7.Visible Then btnf7_Click(sender, New System.EventArgs)
            Case CStr(Keys.F8) : If LabelF8.Visible Then btnf8_Click(sender, New System.EventArgs)
            ' F9 goes straight to the allocation editor instead of through a click handler.
            Case CStr(Keys.F9) : If LabelF9.Visible Then psubF9LoadSetupEditPMethods()
            Case CStr(Keys.F11) : If LabelF11.Visible Then btnf11_Click(sender, New System.EventArgs)
        End Select
    End Sub

    ''' <summary>
    ''' Only a left-button release acts. Select Case True picks the branch whose label is the
    ''' sender, mirroring the key map so each label and its key run the same handler.
    ''' </summary>
    Private Sub LabelFKeys_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp, LabelF2.MouseUp, LabelF3.MouseUp, LabelF4.MouseUp, LabelF5.MouseUp, LabelF6.MouseUp, LabelF7.MouseUp, LabelF8.MouseUp, LabelF9.MouseUp, LabelF11.MouseUp
        If e.Button <> MouseButtons.Left Then Exit Sub
        Select Case True
            Case sender Is LabelF1 : btnf1_Click(sender, New System.EventArgs)
            Case sender Is LabelF2 : btnf2_Click(sender, New System.EventArgs)
            Case sender Is LabelF3 : btnf3_Click(sender, New System.EventArgs)
            Case sender Is LabelF4 : btnEscape_Click(sender, New System.EventArgs)
            Case sender Is LabelF5 : btnf5_Click(sender, New System.EventArgs)
            Case sender Is LabelF6 : btnf6_Click(sender, New System.EventArgs)
            Case sender Is LabelF7 : btnf7_Click(sender, New System.EventArgs)
            Case sender Is LabelF8 : btnf8_Click(sender, New System.EventArgs)
            Case sender Is LabelF9 : psubF9LoadSetupEditPMethods()
            Case sender Is LabelF11 : btnf11_Click(sender, New System.EventArgs)
        End Select
    End Sub

    Private Sub btnEscape_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubEscape()
    End Sub

    Private Sub btnf1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF1()
    End Sub

    Private Sub btnf7_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF7()
    End Sub

    Private Sub btnPrintPrefs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubPrintPrefs()
    End Sub

    Private Sub btnf2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' alGraph is set aside while the report prints and put back afterward.
        Dim alGraphSave As New ArrayList
        ' The saved copy is filled only when alGraph has rows, so an empty alGraph stays empty
        ' afterward.
        If alGraph.Count > 0 Then
            alGraphSave.AddRange(alGraph)
            alGraph = New ArrayList
        End If
        ' After printing, the width report number goes back to 1, the number this screen's own
        ' list uses in its other paths.
        psubPrintListView(True) : imRVWidthReportNumber = 1
        ' A fresh list drops anything the print left in alGraph before the saved rows are copied
        ' back.
        alGraph = New ArrayList
        If alGraphSave.Count > 0 Then alGraph.AddRange(alGraphSave)
    End Sub

    Private Sub btnf8_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim alGraphSave As New ArrayList
        If alGraph.Count > 0 Then
            alGraphSave.AddRange(alGraph)
            alGraph = New ArrayList
        End If
        ' Same save-and-restore of alGraph as F2, this time around the accounting reports list.
        psubF8PrintJournal() : imRVWidthReportNumber = 1
        ' The list takes the keyboard back from the closed reports, so F8 and F3 are heard again.
        ListView1.Focus()
        alGraph = New ArrayList
        If alGraphSave.Count > 0 Then alGraph.AddRange(alGraphSave)
    End Sub

    Private Sub btnf5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' F5 shows the pictures of the import column layouts.
        qfunOpenAForm(Me, "USCLAYOUTS") : ModForm.qsubMoveCursor(alMoveCursorArray) : Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnf6_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF6()
    End Sub

    Private Sub btnf11_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Menu items call this handler directly, so this visibility check is what keeps the graph
        ' closed while the F11 label is hidden.
        If LabelF11.Visible = True Then
            psubF11()
        End If
    End Sub

    Private Sub btnf3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubCopyListView()
    End Sub

    Private Sub psubShowMarketing_click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The marketing dialog is modal and is disposed as soon as it closes.
        Dim obj As New FormMarketingRTB
        obj.ShowDialog(Me)
        obj.Dispose()
    End Sub

    Private Sub FormVALREREL72IssueCosts_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' ListView1 widths are saved under report 1 before psubSaveInputData runs.
        imRVWidthReportNumber = 1
        modLVsubReopenAndSaveReportWidths(1, ListView1)
        psubSaveInputData()
        ' The shared lists are emptied so the next opening of this screen starts with no records.
        alMLVColumnNames = New ArrayList : almMethods = New ArrayList
        almRecords = New ArrayList : alFASBErrors = New ArrayList
    End Sub

    ''' <summary>
    ''' Double-click on a record row opens the one-bond calculator with that record (header and
    ''' blank rows are skipped); the screen's choice code is put back afterwards.
    ''' </summary>

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        ' qsubGetListViewIndex leaves the clicked row in qIndex. alIDindex maps that row either to
        ' a marker such as RH or Group, or to an almRecords index held as text.
        qsubGetListViewIndex(ListView1)
        Dim iIndex As Integer = qIndex
        Try
            ' Marker rows leave at once. A row with no alIDindex entry, or with a value CInt
            ' cannot convert, falls into the Catch and also leaves. For example, a row mapped to
            ' "7" unpacks almRecords(7).
            If CStr(alIDindex.Item(iIndex)) = "RH" Or CStr(alIDindex.Item(iIndex)) = "Group" Then Exit Sub
            iIndex = CInt(alIDindex.Item(iIndex))
        Catch
            Exit Sub
        End Try
        ' A converted index outside almRecords is also ignored, so only real record rows reach the
        ' calculator.
        If iIndex < 0 OrElse iIndex >= almRecords.Count Then Exit Sub
        Dim sPriorID As String = smUSCchoice
        Try
            ' modUnpack loads the record into samRecord. The choice code is then switched to 71
            ' with its working file names, and bmUSCcrossapp marks the call as coming from this
            ' screen.
            modUnpack(CStr(almRecords.Item(iIndex)))
            smUSCchoice = "71"
            modsetVALRERELWorkingFileNames(smUSCchoice)
            bmUSCcrossapp = True
            Dim alGraphSave As New ArrayList
            ' Both statements sit inside the single-line If, so alGraph is replaced only when it
            ' held rows.
            If alGraph.Count > 0 Then alGraphSave.AddRange(alGraph) : alGraph = New ArrayList
            qfunOpenAForm(Me, "VALREREL")
            ' The list takes the keyboard back from the closed schedule, so F8 and F3 are heard again.
            ListView1.Focus()
            alGraph = New ArrayList
            If alGraphSave.Count > 0 Then alGraph.AddRange(alGraphSave)
            ' Once the calculator closes, the prior choice code and its working file names are
            ' restored, and the list fonts and cursor targets are reapplied.
            smUSCchoice = sPriorID
            modsetVALRERELWorkingFileNames(smUSCchoice)
            imRVWidthReportNumber = 1
            alModColorChangeFontsForTheseForms = New ArrayList
            alModColorChangeFontsForTheseForms.Add(ListView1)
            psubModColorSetFontSizes()
            ModForm.qsubMoveCursor(alMoveCursorArray)
            Me.Cursor = Cursors.Default
        Catch
            ' On any failure the choice code and file names are still put back, and bmUSCcrossapp
            ' is cleared below on both paths.
            smUSCchoice = sPriorID
            modsetVALRERELWorkingFileNames(smUSCchoice)
        End Try
        bmUSCcrossapp = False
    End Sub


    Private Sub psubEscape()
        ' Closing raises the Closed handler, which saves widths and input data and empties the
        ' shared record lists.
        Me.Close()
    End Sub


    Private Sub psubF1()
        Me.Cursor = Cursors.WaitCursor
        ' The enlarged help shows the same text that pfunRTB1Text gives the RTB1 panel.
        ModForm.qsubQuickHelp(pfunRTB1Text())
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CBFontSize_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBFontSize.SelectionChangeCommitted
        '2005.11.17
        'Font Size changed will be used as the number of months to add
        Try
            ' Closing the dropdown first is allowed to fail silently.
            CBFontSize.DroppedDown = False
        Catch exc As Exception
        End Try
        ' psubCalculateMonths reads the selected index and may replay the last paste. Afterward
        ' the box shows iSecondPeriodMonths, or 1 when that is 0. Choosing item 6 (index 5) sets 6
        ' months and shows "6".
        psubCalculateMonths()
        If iSecondPeriodMonths = 0 Then CBFontSize.Text = "1" Else CBFontSize.Text = iSecondPeriodMonths
        CBFontSize.Refresh()
    End Sub

    Private Sub DP1_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs)
        'Alert on 8/25/16

        If bTheyWereRemindedAboutGoingBackInTime = False Then
            Try
                ' The picked date and smDate are compared through modDateYYMM. Only an earlier
                ' result for the picked date raises the message and sets the once-only flag.
                If modDateYYMM(ChangeToMDY(DP1.Value.ToShortDateString)) < modDateYYMM(smDate) Then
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
        ' A recalculation needs a prior date in sWasDate and retained rows in alReDoArray; without
        ' both there is nothing to replay.
        If sWasDate <> "" AndAlso alReDoArray.Count > 0 Then
            Dim sIsNewDate As String = ChangeToMDY(DP1.Value.ToShortDateString)
            ' Only a change in the modDateYYMM value leads to a recalculation, so another date
            ' giving the same value leaves the results as they are.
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
                ' The retained rows become the paste input, and F6 runs again with bTheyPasted
                ' False during the call and True after it. This is the same replay
                ' btnSecondPass_Click performs.
                alPastedArray = New ArrayList
                alPastedArray.AddRange(alReDoArray)
                alReDoArray = New ArrayList
                bTheyPasted = False
                Me.btnf6_Click(sender, New EventArgs())
                bTheyPasted = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads par from samRecord(2) and the field 54 value, and writes the adjusted principal,
    ''' discount code, cost basis and amortization fields. Returns an empty string on success, or
    ''' error text naming the failed portion.
    ''' </summary>
    Private Function pfunCalculateOID() As String
        'this routine also calculates issue costs.
        'in vb6 it was part of the oid filter even though it had a different menu option
        ' since this routine uses the SAM RECORD
        'run this on a loan by loan basis
        'returns an error message in case of trouble or a null string
        'samrecord(3) is set to samrecord(53), the closing date from the loan billing screen
        'principal is in samrecord(2)
        'OID in samrecord(54)


        Dim serrmessage As String = ""
        Try

            'set the dates the same here.


            Dim ddiscount As Double
            samRecord(3) = samRecord(53) ' set closing date same as last billing date that we have already updated for screen memory
            dprincipal = CDbl(samRecord(2))   'principal
            ' Field 54 is treated as a percent of par here: par 100,000 with 2 gives a discount of
            ' 2,000 dollars.
            ddiscount = dprincipal * CDbl(samRecord(54)) / 100 'dollar discount
            ' When column F holds issue costs, field 54 is taken as dollars instead, and field 44
            ' is forced to 100.00.
            If bOIDcolumnisIssueCosts Then
                ddiscount = CDbl(samRecord(54)) ' this is an issue cost.
                samRecord(44) = "100.00"
            Else
                ddiscount = dprincipal - ddiscount 'dollar adjusted principal
            End If
            samRecord(4) = Format(ddiscount, "#,##0.00") 'adjusted principal
            samRecord(5) = "0.00" 'adjusted principal expense
            samRecord(6) = "D" 'D


            ' The formatted strings convert back to numbers implicitly under Option Strict Off.
            ' With issue costs of 1,500 on par 100,000, field 4 is 1,500 and field 5 is 0, so
            ' fields 29, 33 and 27 become 98,500.00 and field 8 becomes 1,500.00.
            dincome = samRecord(4)  'adjusted principal
            dexpense = samRecord(5)      'adjusted principal expense
            dadjustedprincipal = dprincipal - dincome + dexpense
            samRecord(29) = Format(dadjustedprincipal, "#,##0.00")
            samRecord(33) = samRecord(29)
            samRecord(27) = samRecord(29)
            ' The difference is stored unsigned in field 8.
            ddiscount = dincome - dexpense 'reuse for OID amount always a debit
            If ddiscount < 0 Then ddiscount = ddiscount * -1
            samRecord(8) = Format(ddiscount, "#,##0.00") 'OID issue costs


        Catch ex As Exception

            ' The message names the OID portion or the issue-cost portion, using the same flag,
            ' and carries the full exception text.
            If bOIDcolumnisIssueCosts = False Then
                serrmessage &= "Error during attempt to create data for OID calculation portion" & smFeed

            Else
                serrmessage &= "Error during attempt to create data for Issue Cost calculation portion" & smFeed

            End If

            serrmessage &= ex.ToString & smFeed
        End Try

        Return serrmessage


    End Function

    ''' <summary>
    ''' Checks the five input boxes in turn (par, rate, begin date, maturity date, column F) and
    ''' writes each good value into samRecord. Returns all problems joined with smFeed, or an empty
    ''' string when every box passed.
    ''' </summary>
    Private Function pfuntesttextboxes() As String
        Dim sError As String = ""
        Dim iError As Integer

        dEIRoverride = 0

        Try
            ' The text converts to Double implicitly. Non-numeric text throws, dprincipal is set
            ' to 0, and the problem is reported as Invalid Par.
            dprincipal = TboxPrincipal.Text
            ' A negative par is made positive, and the box shows the corrected value through
            ' ModInvokeDelegates.
            If dprincipal < 0 Then
                dprincipal *= -1
                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPrincipal, Format(dprincipal, "#,##0.00"))
            End If
            samRecord(2) = Format(dprincipal, "#,##0.00")

            ' In a short file, non-omnibus par must lie from 76,000 to 84,000 or equal 5,000,000,
            ' 8,000,000 or 11,000,000; omnibus par must lie from 900,000 to 3,000,000. So 80,000
            ' and 8,000,000 pass, while 90,000 fails.
            If bShortFile Then
                If Not bmVALREREL72IsOmnibus Then
                    If dprincipal < 76000 Then
                        ' While ibShortCountOkayToImport is negative, the error is waived and the
                        ' counter rises by one. A starting value of -3 therefore lets three
                        ' out-of-range checks through.
                        If ibShortCountOkayToImport >= 0 Then
                            sError &= " For demo only, original Par can not be less than 76,000.00 or greater than 84,000.00 or must equal 5,000,000, 8,000,000 or 11,000,000" & smFeed
                        Else
                            ibShortCountOkayToImport += 1
                        End If
                    End If
                    If dprincipal > 84000 Then
                        If ibShortCountOkayToImport >= 0 Then
                            Dim bOkay As Boolean = True
                            ' The three exact amounts clear the error; any other amount above
                            ' 84,000 is reported.
                            If dprincipal = 5000000 Or dprincipal = 8000000 Or dprincipal = 11000000 Then
                                bOkay = False
                            End If
                            If bOkay Then
                                sError &= " For demo only, original Par can not be less than 76,000.00 or greater than 84,000.00 or must equal 5,000,000, 8,000,000 or 11,000,000" & smFeed
                            End If
                        Else
                            ibShortCountOkayToImport += 1
                        End If
                    End If
                Else
                    If dprincipal < 900000 Then
                        If ibShortCountOkayToImport >= 0 Then
                            sError &= " For demo only, Par can not be less than 900,000.00 or greater than 3,000,000.00" & smFeed
                        Else
                            ibShortCountOkayToImport += 1
                        End If
                    End If
                    If dprincipal > 3000000 Then
                        If ibShortCountOkayToImport >= 0 Then
                            sError &= " For demo only, Par can not be less than 900,000.00 or greater than 3,000,000.00" & smFeed
                        Else
                            ibShortCountOkayToImport += 1
                        End If
                    End If
                End If
            End If

        Catch
            dprincipal = 0
            sError &= "Invalid Par: " & TboxPrincipal.Text & smFeed
        End Try

        Try
            dnoterate = TboxRate.Text
            If dnoterate < 0 Then
                dnoterate *= -1
                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxRate, Format(dnoterate, "#0.00000"))
            End If
            ' The rate is stored with five decimals in fields 1 and 40 and is never negative here.
            samRecord(1) = Format(dnoterate, "#0.00000")
            samRecord(40) = samRecord(1)

            If bShortFile Then
                If dnoterate < 8 Or dnoterate > 10 Then
                End If
            End If
        Catch
            dnoterate = 0
            sError &= "Invalid Rate: " & TboxRate.Text & smFeed
        End Try

        ' After each date check, imError is copied for the message and cleared at once, so the
        ' maturity check starts from zero.
        samRecord(3) = ModDataTestImportDate(TboxTerm.Text)
        iError = imError
        If imError <> 0 Then
            imError = 0
            sError &= "Invalid Begin date: " & TboxTerm.Text & smFeed & "   " & modErrorMessage(iError) & smFeed
        End If
        samRecord(22) = ModDataTestImportDate(TboxIncome.Text)
        iError = imError
        If imError <> 0 Then
            imError = 0
            sError &= "Invalid Maturity date: " & TboxIncome.Text & smFeed & "   " & modErrorMessage(iError) & smFeed
        End If

        ' The date-order check runs only when every earlier box passed.
        If sError = "" Then
            If modDateYYYY(samRecord(3)) > modDateYYYY(samRecord(22)) Then
                sError &= "Maturity date must be greater than Begin date." & smFeed
                sError &= "   " & TboxTerm.Text & " TO " & TboxIncome.Text & smFeed
            Else
                ' The term comes from modCalcTime between the two dates, and adding one counts it
                ' inclusively.
                dterm = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(22), True), 1)
                dterm += 1
            End If
        End If

        Try
            ' Column F is read into dpayment. A negative value keeps its sign in issue-cost mode;
            ' in other modes it is flipped and shown corrected in the box.
            dpayment = TboxPayment.Text
            If dpayment < 0 Then
                If bColumnFisIssueCosts Then
                Else
                    dpayment *= -1
                    ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Format(dpayment, "##.00000"))
                End If
            End If

            If sError = "" Then

                ' In the cost modes, column F is a dollar cost turned into a price. Par 100,000
                ' with an issue cost of 2,000 gives 98,000 and a price of 98.00000; an acquisition
                ' cost of 2,000 gives 102,000 and 102.00000.
                If bColumnFisIssueCosts Or bColumnFisAcquisitionCosts Then
                    If bColumnFisIssueCosts Then
                        dpayment = dprincipal - dpayment
                    End If
                    If bColumnFisAcquisitionCosts Then
                        dpayment = dprincipal + dpayment
                    End If
                    samRecord(28) = Format(dpayment / dprincipal * 100, "#0.00000")
                Else
                    ' Otherwise, a value under 200 is a percent of par and a value of 200 or more
                    ' is dollars. So 101.5 on par 100,000 gives 101,500, while 99,000 gives
                    ' 99.00000 in field 28. Zero is rejected.
                    If dpayment < 200 Then
                        If dpayment = 0 Then
                            sError &= "Column F Price can not be zero.  If no premimum or discount, set Price as Par." & smFeed
                        Else
                            samRecord(28) = Format(dpayment, "#0.00000")
                            dpayment = dprincipal * (dpayment / 100)
                        End If
                    Else
                        Try
                            ' A zero par is thrown on purpose so that it lands in the Invalid
                            ' Price message instead of dividing.
                            If dprincipal = 0 Then Throw New DivideByZeroException()
                            samRecord(28) = Format(dpayment / dprincipal * 100, "#0.00000")
                        Catch
                            sError &= "Invalid Price " & TboxPayment.Text & smFeed
                            sError &= "   Can not determine a %" & smFeed
                        End Try
                    End If
                End If
                ' Field 27 keeps the dollar price. Field 4 gets the discount and field 5 the
                ' premium, with code D or P in field 6. When the price equals par, both stay 0.00
                ' and field 6 keeps its earlier value.
                samRecord(27) = Format(dpayment, "#,##0.00")
                samRecord(4) = "0.00"
                samRecord(5) = "0.00"
                If dprincipal > dpayment Then
                    samRecord(4) = Format(dprincipal - dpayment, "#,##0.00")
                    samRecord(6) = "D"
                End If
                If dpayment > dprincipal Then ' premium
                    samRecord(5) = Format(dpayment - dprincipal, "#,##0.00")
                    samRecord(6) = "P"
                End If
            End If
        Catch
            ' Any failure in this block zeroes dpayment and is reported under the name that
            ' matches the column F mode.
            dpayment = 0
            If bColumnFisIssueCosts Then
                sError &= "Invalid Column F Issue Cost: " & TboxPayment.Text & smFeed
            ElseIf bColumnFisAcquisitionCosts Then
                sError &= "Invalid Column F Acquisition Cost: " & TboxPayment.Text & smFeed
            Else
                sError &= "Invalid Column F Price: " & TboxPayment.Text & smFeed
            End If
        End Try

        ' With all boxes valid, adjusted principal is par minus discount plus premium, and field 8
        ' is their unsigned difference. Par 100,000 priced at 101,500 gives 101,500.00 in fields
        ' 29 and 33, and 1,500.00 in field 8.
        If sError = "" Then
            samRecord(14) = "1" ' get all the time fields set
            dincome = samRecord(4) ' discount
            dexpense = samRecord(5) ' premium
            dadjustedprincipal = dprincipal - dincome + dexpense
            samRecord(29) = Format(dadjustedprincipal, "#,##0.00")
            samRecord(33) = samRecord(29)
            ddeferral = dincome - dexpense ' ********* not really deferrals, amortization instead.
            If ddeferral < 0 Then
                ddeferral *= -1
            End If
            samRecord(8) = Format(ddeferral, "#,##0.00")
        End If

        Return sError
    End Function

    ''' <summary>
    ''' Builds graph rows in alGraph from almRecords only while alGraph is empty, then opens the
    ''' graph input screen and puts alGraph back afterward. Emptying alGraph, as btnSecondPass_Click
    ''' does, is therefore what forces a rebuild.
    ''' </summary>
    Private Sub psubF11()

        Me.Cursor = Cursors.WaitCursor

        Dim imRecord As Integer = 0
        Dim alGraphInput As ArrayList
        Dim FormGrInput As Form
        Dim i As Integer
        Dim j As Integer
        Dim imReportLine As Integer = 0
        Dim Group() As Double

        psubInitializealProgressBar()

        imGraphInputLV2Highlight = 4
        '   just set this so ctrl-F11 wont come up

        If alGraph.Count = 0 Then

            ' The progress bar runs from 0 to the record count and is advanced every 50 records.
            qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Initializing Graph data ....", 0, almRecords.Count)

            Dim smText As String = ""

            ' Rows are built only for choices 13, 40 and 44; for any other choice alGraph is still
            ' empty when the graph screen opens.
            Select Case smUSCchoice
                Case "13", "40", "44"

                    '   C  Maturity Month                       ml mm  aoCl Number 7  MMxxxxxxxxxllllllllllllllllllxxxxxxxxxxxxxxxxRRRRRRRRRRRRRRx
                    smText = "C"
                    smText = smText & cmChar & "Maturity Month"
                    smText = smText & "\" & "Begin Month"
                    smText = smText & "\" & "PD  Premium or Discount code"
                    ' With VALREREL53 active the ledger slots are still listed, labelled N/A, so
                    ' the slot count still matches the detail rows.
                    If bmVALREREL53IsActive = False Then
                        smText = smText & "\" & "GL Income Account"
                        smText = smText & "\" & "GL Expense Account"
                        smText = smText & "\" & "Net Income/Expense"
                        smText = smText & "\" & "GL Liability Account"
                        smText = smText & "\" & "GL Asset Account"
                        smText = smText & "\" & "Net Liability/Asset"
                    Else
                        smText = smText & "\" & "N/A - General ledger module Income Account"
                        smText = smText & "\" & "N/A - General ledger module Expense Account"
                        smText = smText & "\" & "N/A - General ledger module Net Income/Expense"
                        smText = smText & "\" & "N/A - General ledger module Liability Account"
                        smText = smText & "\" & "N/A - General ledger module Asset Account"
                        smText = smText & "\" & "N/A - General ledger module Net Liability/Asset"
                    End If
                    smText = smText & "\" & "ID Record"
                    smText = smText & "\" & "Coupon Rate"
                    smText = smText & "\" & "Effective (EIR) Rate"
                    smText = smText & "\" & "Coupon Rate, rounded .25"
                    smText = smText & "\" & "Effective (EIR) Rate, rounded .25"
                    '   us53. Schg rh group, then group. Need an input value, Maturity Year, for the group id of 4.
                    If bmVALREREL53IsActive = False Then
                        smText = smText & "\" & "RH-Row Headger Group"
                    Else
                        smText = smText & "\" & "N/A - General ledger module RH Group"
                    End If
                    smText = smText & "\" & "Group"
                    smText = smText & "\" & "Maturity year"
                    smText = smText & cmChar & "Desc" & cmChar & "Count"
                    smText = smText & cmChar & ListView1.Columns(2).Text
                    ' The first six characters of column 3's header prefix several captions. The
                    ' period caption uses the full header only when more than one month is
                    ' calculated.
                    Dim sPText As String = ListView1.Columns(3).Text.Substring(0, 6)
                    If iSecondPeriodMonths > 1 Then
                        smText = smText & cmChar & ListView1.Columns(3).Text
                    Else
                        smText = smText & cmChar & sPText & " Inc/Exp"
                    End If
                    smText = smText & cmChar & sPText & " Accumulated"
                    smText = smText & cmChar & sPText & saFName(26)
                    smText = smText & cmChar & ListView1.Columns(6).Text
                    smText = smText & cmChar & sPText & "CostBasis"
                    smText = smText & cmChar & "$Weighted Coupon Rate"
                    smText = smText & cmChar & "$Weighted EIR"

                    alGraph.Add(smText)

                    ' Group(1) to Group(8) total the eight value columns; index 0 is left unused.
                    ReDim Group(8)

                    Dim sText As String

                    For imRecord = 0 To almRecords.Count - 1

                        ' This loop runs once per record. Exit For below leaves only this inner
                        ' loop, so a skipped record moves straight on to the next one.
                        For imReportLine = 1 To 1

                            If ((imRecord + 1) Mod 50) = 0 Then
                                psubmodLVUpdatePbar(2, "", imRecord, 1)
                            End If

                            modUnpack(almRecords(imRecord))

                            ' With RB9 checked, records whose begin month is later than the
                            ' amortize-thru date are left out of the detail rows and of the T
                            ' line's count below.
                            If RB9.Checked AndAlso _
                                    modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then
                                Exit For
                            End If

                            smText = "1"

                            '   maturity month

                            sText = samRecord(22)
                            ' The maturity shown is field 22, replaced by field 43 when that is
                            ' filled, and then by trimmed field 31 when that is filled.
                            If Not Trim(samRecord(43)) = "" Then
                                sText = samRecord(43)
                            End If
                            If Not Trim(samRecord(31)) = "" Then
                                sText = Trim(samRecord(31))
                            End If
                            ' sText2 keeps the raw date for the Maturity year slot at the end of
                            ' the list.
                            Dim sText2 = sText
                            If Not sText = "" Then
                                ' Characters 6 to 9 give the year and 0 to 1 the month, so
                                ' MM/DD/YYYY text becomes YYYY-MM followed by
                                ' modFunGetAlphaMonth's month name.
                                sText = sText.Substring(6, 4) & "-" & sText.Substring(0, 2) & " " & modFunGetAlphaMonth(sText)
                            Else
                                sText = "<blank value>"
                            End If

                            smText = smText & cmChar & sText

                            '   begin month

                            sText = samRecord(3)
                            If Not sText = "" Then
                                sText = sText.Substring(6, 4) & "-" & sText.Substring(0, 2) & " " & modFunGetAlphaMonth(sText)
                            Else
                                sText = "<blank value>"
                            End If
                            smText = smText & "\" & sText '   begin month
                            ' Field 6, upper-cased, is the premium or discount code that decides
                            ' the account slots below.
                            smText = smText & "\" & UCase(samRecord(6))  '   PD

                            ' A D record fills the income and liability slots and marks the
                            ' expense and asset slots SKIP. Any other code does the reverse, using
                            ' fields 9 and 10.
                            If UCase(samRecord(6)) = "D" Then
                                smText = smText & "\" & samRecord(9)    '   gl income acct
                                smText = smText & "\" & "SKIP"
                                smText = smText & "\" & "Net Income"
                                smText = smText & "\" & samRecord(10)    '   gl asset
                                smText = smText & "\" & "SKIP"
                                smText = smText & "\" & "Net Liability"
                            Else
                                smText = smText & "\" & "SKIP"
                                smText = smText & "\" & samRecord(9)    '   gl income acct
                                smText = smText & "\" & "Net Expense"
                                smText = smText & "\" & "SKIP"
                                smText = smText & "\" & samRecord(10)    '   gl asset
                                smText = smText & "\" & "Net Asset"
                            End If

                            ' The remaining slots follow the header order: field 30, coupon field
                            ' 1, EIR field 16, two empty rounded-rate slots, field 32, field 41
                            ' and the maturity year.
                            smText = smText & "\" & samRecord(30)      '   group
                            '   row header group
                            smText = smText & "\" & samRecord(1)    '   rec
                            smText = smText & "\" & samRecord(16)    '   prm
                            smText = smText & "\" & ""    '   prm
                            smText = smText & "\" & ""    '   prm
                            smText = smText & "\" & samRecord(32)      '   group
                            smText = smText & "\" & samRecord(41)   '   YY
                            '   mat year
                            smText = smText & "\" & If(sText2 = "", "<blank value>", sText2.Substring(6, 4))

                            ' Desc is left empty, and Count is 1 on each detail row.
                            smText = smText & cmChar
                            smText = smText & cmChar & "1"

                            '   accumulate sum 
                            Dim c As Decimal = 1
                            If UCase(samRecord(6)) = "D" Then
                                c = -1
                            End If

                            Dim v As Integer

                            v = 0
                            ' Group slots map to samRecord fields 8, 24, 25, 26, 42, 29, 1 and 16.
                            ' Extension (42) and the two rates keep their sign; the others are
                            ' multiplied by c. A D record with field 8 of 1,200.00 writes
                            ' -1,200.00 and lowers Group(1) by 1,200.
                            For i = 1 To UBound(Group)
                                '   group amount fields
                                Dim DoMinusOne As Boolean = True
                                Select Case i

                                    Case 1
                                        '   income
                                        v = 8
                                    Case 2
                                        '   amort
                                        v = 24

                                    Case 3
                                        '   accrual
                                        v = 25

                                    Case 4
                                        '   accu amort
                                        v = 26

                                    Case 5
                                        '   extension
                                        v = 42
                                        DoMinusOne = False

                                    Case 6
                                        '   cost basis
                                        v = 29

                                    Case 7
                                        '   col rate%
                                        v = 1
                                        DoMinusOne = False

                                    Case 8
                                        '   eir rate%
                                        v = 16
                                        DoMinusOne = False

                                End Select

                                Select Case i
                                    '   col rate
                                    '   eir rate
                                    Case 7, 8
                                        ' Rates are copied as stored and added raw, so their
                                        ' totals are sums rather than averages.
                                        smText = smText & cmChar & samRecord(v)
                                        Group(i) = Group(i) + CDbl(samRecord(v))

                                    Case Else
                                        If DoMinusOne Then
                                            smText = smText & cmChar & Format(CDec(samRecord(v)) * c, "#,##0.00")
                                            Group(i) = Group(i) + CDbl(CDec(samRecord(v)) * c)
                                        Else
                                            smText = smText & cmChar & Format(CDec(samRecord(v)), "#,##0.00")
                                            Group(i) = Group(i) + CDbl(CDec(samRecord(v)))
                                        End If
                                End Select

                            Next

                            alGraph.Add(smText)

                        Next imReportLine

                    Next imRecord

                    ' The T row's count is the number of detail rows, leaving out the C row. With
                    ' 40 records and 3 skipped by RB9, it is 37.
                    smText = "T" & cmChar & cmChar & cmChar & (alGraph.Count - 1)

                    Dim Ubnd As Integer
                    Ubnd = UBound(Group)
                    ' Rate totals print with five decimals, and amounts with two.
                    For i = 1 To Ubnd
                        Select Case i
                            Case 7, 8
                                smText = smText & cmChar & Format(Group(i), "#0.00000")
                            Case Else
                                smText = smText & cmChar & Format(Group(i), "#,##0.00")
                        End Select
                    Next

                    alGraph.Add(smText)

                    imGraphInputLV2Highlight = 4

                    psubmodLVUpdatePbar(2, "", almRecords.Count, 1)

            End Select

        End If

        qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Opening Graph Input screen ....", 0, 50)

        '   even though we are leaving this alone (this data cannot
        '   have column headings in Excel mode), we preserve this data
        '   from being modified

        alGraphInput = New ArrayList
        alGraphInput.AddRange(alGraph)

        ' These flags tell the shared graph screen which kind of data it holds. Finally sets
        ' bmGraphisFASBBondsLoans back to False and bmGraphIsTHRIFTYPstuff to True.
        bmGraphIsTHRIFTYPstuff = False
        bmGraphisFASBBondsLoans = True

        bmGraphCountIsZero = False

        FormGrInput = New FormGraphInput()

        Try
            FormGrInput.ShowDialog(Me)
        Catch ex As Exception
            Dim i1 As Integer = alGraph.Count
            Dim s As String = ex.ToString & smFeed
        Finally
            ' Finally runs whether the dialog closes normally or throws. It disposes the form,
            ' finishes the progress bar, hides qBoxGraph, and restores the mode flags and alGraph.
            FormGrInput.Dispose()
            qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100)

            qBoxGraph.Visible = False
            bmGraphisFASBBondsLoans = False
            bmGraphIsTHRIFTYPstuff = True
            Try
                alGraph = New ArrayList
                alGraph.AddRange(alGraphInput)
                '   reset to original
            Catch ex As Exception
                ' If the rows cannot be copied back, the F6 label is hidden, which also stops the
                ' F6 key.
                LabelF6.Visible = False
            End Try
            smHelpDescription = ""
            imError = 0
        End Try

        Try
            ' Errors while closing the progress bar are ignored, and alProgressBar is emptied.
            psubmodLVUpdatePbar(3, "", 0, 0)
            alProgressBar = New ArrayList
        Catch ex As Exception
        End Try

        ' As on the other return paths, the width report number goes back to 1, and fonts and
        ' cursor targets are reapplied to ListView1.
        imRVWidthReportNumber = 1

        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub psubInitialize()

        ' The months box offers 1 to 60; its selected index plus one becomes iSecondPeriodMonths.
        CBFontSize.Items.Clear()
        Dim n As Integer
        For n = 1 To 60
            CBFontSize.Items.Add(CStr(n))
        Next
        CBFontSize.Text = "1"

        ' DP1 starts at today's date.
        DP1.Value = Date.Today
        LabelMaturedRecords.Text = ""

        ToolTip1.SetToolTip(CBQuickCalcs, " Click dropdown to calculate current, prior year quarter or yearly period. " & smFeed & " Selecting ""Quick Dates"" will return to current month and year. ")

        ' The year is characters 6 to 9 of smDate. The prior year is that value minus one, padded
        ' to four digits.
        sThisYearQC = smDate.Substring(6, 4)
        Dim iQ As Integer = CInt(sThisYearQC)
        sLastYearQC = Format(iQ - 1, "0000")

        ' The quick-date list order is fixed: Quick Dates, this year's four quarters and 12
        ' months, the same five for last year, then the current month and year-to-date.
        CBQuickCalcs.Items.Clear()
        With CBQuickCalcs.Items
            .Add("Quick Dates")
            .Add(sThisYearQC & "  Qtr 1")
            .Add(sThisYearQC & "  Qtr 2")
            .Add(sThisYearQC & "  Qtr 3")
            .Add(sThisYearQC & "  Qtr 4")
            .Add(sThisYearQC & "  12 months")
            .Add(sLastYearQC & "  Qtr 1")
            .Add(sLastYearQC & "  Qtr 2")
            .Add(sLastYearQC & "  Qtr 3")
            .Add(sLastYearQC & "  Qtr 4")
            .Add(sLastYearQC & "  12 months")
            .Add("Current month")
            .Add("Current Year-to-Date")
        End With

        LabelCopyRow.Visible = False
        TboxCopyRow.Visible = False

        ' RTB2's height is set so its bottom lines up with RTB1's bottom, and it is drawn on top.
        With RTB2
            .Height = RTB1.Height - (RTB2.Top - RTB1.Top)
            .BringToFront()

            Call psubModDocCreateRichTextBox(RTB2, True, pfunRTB2TextOnOpening())
        End With

        Call psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())

        ' psubRefreshInput may unpack the presets record into samRecord. The ReDim right after
        ' discards those values, leaving imMaxFields + 1 empty slots with a blank first field.
        Call psubRefreshInput()                          'in invo module-specific
        ReDim samRecord(imMaxFields)

        samRecord(0) = " "

        ' Resets ListView1 headers and items. It also sets samRecord(14) to 1, which the ReDim
        ' above would clear if the order were reversed.
        Call psubSetLV1ColumnNames()     'choice-specific   *** this sets Lv1 widths

        Select Case smUSCchoice
            ' The discount-treatment choice appears only for choices 13 and 44, and not when VALREREL53
            ' is active.
            Case "13", "44"
                If bmVALREREL53IsActive = False Then
                    GroupBox2.Visible = True

                    Dim sMsg As String
                    With ToolTip1
                        sMsg = " Income: If checked, the Journal Voucher will treat " & smFeed
                        sMsg = sMsg & " Discount recognition as income and credit the Column H account. " & smFeed
                        sMsg = sMsg & " For more about this, see ""Discounts are"" in the documentation panel, above. "

                        .SetToolTip(GroupBox2, sMsg)
                        .SetToolTip(RB1, sMsg)
                        .SetToolTip(RB6, sMsg)
                    End With
                End If
        End Select

        If bmCostBasisAccounting Then
            LabelCopyRow.Visible = False
            TboxCopyRow.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Builds a fresh MainMenu and merges it into MainMenu1 after clearing it, so each call leaves
    ''' only this menu in place.
    ''' </summary>
    Private Sub psubMyMainMenu()
        Dim MM2 As New MainMenu
        With MM2.MenuItems
            ' The first top-level menu takes its caption from the first item of ModForm.MainMenu1,
            ' and the file entries below are added under it.
            .Add(ModForm.MainMenu1.MenuItems(0).Text)

            mMenuNETReport = New MenuItem("Report - &NET recap: Interest +/- Discount, Premium", AddressOf btnf8_Click)
            mMenuNETReport.Enabled = False
            mMenuNETReport2 = New MenuItem("Report - &NET recap: Interest Earned +/- Discount, Premium", AddressOf btnf8_Click)
            mMenuNETReport2.Enabled = False

            With .Item(MM2.MenuItems.Count - 1).MenuItems
                ' File-opening entries appear only outside web mode, worded for Excel when
                ' bmTheyHaveExcel is set.
                If bmWeb = False Then
                    If bmTheyHaveExcel Then
                        .Add("Browse for and open &Excel file", AddressOf btnf7_Click)
                    Else
                        .Add("Brows&e for and open a file", AddressOf btnf7_Click)
                    End If
                    .Add("-")
                End If

                .Add("P&rint Preferences", AddressOf btnPrintPrefs_Click)
                ' Bond Settings opens the same print preferences dialog.
                .Add("Bond Settin&gs", AddressOf btnPrintPrefs_Click)

                .Add("-")
                .Add("Spreadsheet row &number:  Append to description", AddressOf psubAppendRowNumberTrue_click)
                .Add("Spreadsheet row n&umber:  Do not append to description", AddressOf psubAppendRowNumberFalse_click)

                .Add("-")
                mMenuFP = New MenuItem("Report - &Print, sort options for this screen", AddressOf btnf2_Click)
                mMenuFP.Enabled = False
                ' The copy entry starts disabled, as do the report entries below.
                mMenuF3 = New MenuItem("&Copy schedule", AddressOf btnf3_Click)
                mMenuF3.Enabled = False
                .Add(mMenuF3)

                .Add("-")
                mMenuF5 = New MenuItem("Calculator - Enter a &bond to calculate", AddressOf CalculateOneBond_Click)
                mMenuF5.Enabled = True
                .Add(mMenuF5)

                .Add("-")
                .Add("E&xit", AddressOf btnEscape_Click)

                If bmMarketing Then
                    .Add("-")
                    .Add("Marketing ....")
                    .Add("&Marketing Screen", AddressOf psubShowMarketing_click)
                    .Add("Bigger &ListView", AddressOf psubShowBiggerLV_click)
                End If
            End With

            .Add(WBarEdit)

            .Add("&Paste")
            With .Item(MM2.MenuItems.Count - 1).MenuItems
                .Add("&Paste worksheet records", AddressOf btnf6_Click)
            End With

            ' With VALREREL53 active, Reports holds only the print and sort entry; the accounting list
            ' and graph are left out.
            If bmVALREREL53IsActive = False Then
                .Add("&Reports")

                With .Item(MM2.MenuItems.Count - 1).MenuItems
                    mmenuF8 = New MenuItem("Report - &Accounting Reports List", AddressOf btnf8_Click)
                    mmenuF8.Enabled = False
                    .Add(mmenuF8)

                    mMenuF2 = New MenuItem("Report - &Print, sort options for this screen", AddressOf btnf2_Click)
                    mMenuF2.Enabled = False
                    .Add(mMenuF2)

                    ' The Graph entry exists only for choices 13, 40 and 44, the same choices
                    ' psubF11 builds rows for.
                    Select Case smUSCchoice
                        Case "13", "40", "44"
                            .Add("-")
                            mmenuF11 = New MenuItem("&Graph", AddressOf btnf11_Click)
                            mmenuF11.Enabled = False
                            .Add(mmenuF11)
                    End Select
                End With
            Else
                .Add("&Reports")

                With .Item(MM2.MenuItems.Count - 1).MenuItems
                    mMenuF2 = New MenuItem("Report - &Print, sort options for this screen", AddressOf btnf2_Click)
                    mMenuF2.Enabled = False
                    .Add(mMenuF2)
                End With
            End If

            .Add("&View")
            With .Item(MM2.MenuItems.Count - 1).MenuItems
                .Add("&Font: Set display style and size", AddressOf qsubmenuLVFontFamily_Click)
                Dim mMenuFont As New MenuItem("Font: &Size only")
                pfunModColorGetViewMenuFonts(mMenuFont)
                ' The first entry that pfunModColorGetViewMenuFonts places in the submenu is
                ' removed before the submenu is added.
                mMenuFont.MenuItems.RemoveAt(0)
                .Add(mMenuFont)
            End With

            .Add("&Help")
            With .Item(MM2.MenuItems.Count - 1).MenuItems
                .Add(WBarHelpFiles)

                .Add("-")
                .Add("&Enlarge Help display", AddressOf btnf1_Click)

                .Add("-")
                ' The Prices, email and call entries appear only when smPricePageLink is
                ' non-blank, and all of them go to qsubAboutHelp_Click.
                If Trim(smPricePageLink) <> "" Then
                    .Add("&Prices", AddressOf qsubAboutHelp_Click)
                    .Add("-")
                    .Add("&Email a question", AddressOf qsubAboutHelp_Click)
                    .Add("-")
                    .Add("&Call us", AddressOf qsubAboutHelp_Click)
                    .Add("-")
                End If

                .Add(WBarAbout)
            End With
        End With

        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(MM2)
    End Sub

    ''' <summary>
    ''' bUseReportView chooses between the on-screen report view and direct printing for
    ''' psubPrintListViewThread. The thread is created here and handed to qsubPBarStartoThread with
    ''' its caption.
    ''' </summary>
    Private Sub psubPrintListView(ByVal buseRV As Boolean)
        bUseReportView = buseRV
        Me.Cursor = Cursors.WaitCursor
        bmCancelPBar = False
        oThread = New Thread(AddressOf psubPrintListViewThreadStart)
        qsubPBarStartoThread(Me, "Print schedule")


        '11/16/17 set up colors for the listview
        imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        'header for listview
        salPage = New ArrayList

        bmCancelPBar = False
        qsubDoing(False, "")

        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The P lock is taken first. The dialog opens only when imError is 0 after qsubLock, and the
    ''' lock is released in Finally after the dialog closes or fails.
    ''' </summary>
    Private Sub psubPrintPrefs()
        Me.Cursor = Cursors.WaitCursor

        qsubLock("P")

        If imError = 0 Then
            Dim FormPP As Form = New FormPrintPrefs
            Try
                FormPP.ShowDialog(Me)

            Catch ex2 As Exception
                Dim sMsg As String = Err.Description & smFeed & smFeed & ex2.ToString & smFeed
                ' Errors inside the dialog are reported with the form name and the full exception
                ' text, not rethrown.
                qsubInternalError("An error occurred trying to open (or while operating within) module: " & FormPP.Name & smFeed, sMsg)
            Finally
                FormPP.Dispose()

                Try
                    Refresh()
                    qsubUnLock("P")
                Catch
                End Try
            End Try
        End If

        ModForm.qsubMoveCursor(alMoveCursorArray)

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Column 0 keeps its designer caption. Columns 1 to 11 get lettered captions whose formulas
    ''' refer to one another, such as C being D minus B and D being G times L, and column 12 is
    ''' blanked.
    ''' </summary>
    Private Sub psubSetLV1ColumnNames()
        samRecord(14) = "1"
        bFASBZERORATEOKAY = False

        With ListView1
            .Columns.Item(1).Text = "B=Par Interest(H*L)"
            .Columns.Item(2).Text = "C=D-B"
            .Columns.Item(3).Text = "D=(G*L)"
            .Columns.Item(4).Text = "E=To Add To G"
            .Columns.Item(5).Text = "F=Added to G"
            .Columns.Item(6).Text = "G=Par+Compounded"
            .Columns.Item(7).Text = "H=Par"
            .Columns.Item(8).Text = "I=Code"
            .Columns.Item(9).Text = "J=Begin"
            .Columns.Item(10).Text = "K=Maturity"
            .Columns.Item(11).Text = "L=Rate"
            .Columns.Item(12).Text = ""
            ModInvokeDelegates.ModInvokeListViewItemsClear(ListView1)
        End With

        ' Saved widths for report 25 are loaded only while bIAmLoaded is False; later calls keep
        ' the widths already in place.
        If bIAmLoaded = False Then
            imRVWidthReportNumber = 25
            Call modLVsubgetReportWidths(ListView1)
        End If

    End Sub

    ''' <summary>
    ''' Clears dGroupTotals rows 0 to 3 across columns 0 to 14, and dGroupTotalExtensions rows 1 to
    ''' 3 in columns 1 to 3. Row 0 and column 0 of the extensions are left as they are.
    ''' </summary>
    Private Sub psubZeroTheGroupTotals()
        'do all four group totals
        For iGroup As Integer = 0 To 3
            For icolume As Integer = 0 To 14
                dGroupTotals(iGroup, icolume) = 0
            Next
        Next


        For iy As Integer = 1 To 3
            dGroupTotalExtensions(iy, 1) = 0
            dGroupTotalExtensions(iy, 2) = 0
            dGroupTotalExtensions(iy, 3) = 0
        Next
    End Sub

    Private Sub psubCalculateMonths()
        ' Does nothing until Load has finished.
        If bIAmLoaded = False Then Return
        'Calculate the indicated number of months besides the built-in month
        Dim iTempSecond As Integer
        Try
            ' SelectedIndex is zero-based, so item 1 is index 0. A failed read falls back to index
            ' 1, which means 2 months.
            iTempSecond = CBFontSize.SelectedIndex
        Catch
            iTempSecond = 1
        End Try
        ' When no extra months are set and the first item is chosen, nothing is replayed.
        If iSecondPeriodMonths = 0 And iTempSecond = 0 Then Return
        iTempSecond += 1
        iSecondPeriodMonths = iTempSecond
        'simulate pasting
        Dim e As New EventArgs
        Dim f As New Button
        ' The replay goes through btnSecondPass_Click with a new Button as the sender.
        btnSecondPass_Click(f, e)
    End Sub

    Private Sub psubRefreshInput()
        ' Web mode applies fixed defaults and column widths. Otherwise, when smVALRERELPresets
        ' exists, its first Input Data record sets the radio buttons and bAppendRowNumber.
        If bmWeb Then
            samRecord(2) = "1"
            RB1.Checked = True
            TboxCopyRow.Text = "1"
            RB8.Checked = True
            RBPremiumIsMinus.Checked = True

            With ListView1
                .Columns(0).Width = 350
                .Columns(1).Width = 85
                .Columns(2).Width = 105
                .Columns(3).Width = 135
                .Columns(4).Width = 110
                .Columns(5).Width = 110
                .Columns(6).Width = 100
                .Columns(7).Width = 100
                .Columns(8).Width = 100
                .Columns(9).Width = 90
            End With
        Else

            If IO.File.Exists(smVALRERELPresets) Then
                Try
                    modUnpack(CStr(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0)))

                    mMenuRefresh.Enabled = True

                    ' Preset fields 3 to 5 each choose one of a pair of radio buttons by whether
                    ' they hold F; field 6 holds T to append the row number.
                    If samRecord(3) = "F" Then
                        RB6.Checked = True
                    Else
                        RB1.Checked = True
                    End If

                    If samRecord(4) = "F" Then
                        RB9.Checked = True
                    Else
                        RB8.Checked = True
                    End If

                    If samRecord(5) = "F" Then
                        RBPremiumIsPlus.Checked = True
                    Else
                        RBPremiumIsMinus.Checked = True
                    End If

                    If samRecord(6) = "T" Then
                        bAppendRowNumber = True
                    Else
                        bAppendRowNumber = False
                    End If

                Catch
                End Try
            Else
                ' With no presets file, only these defaults are set and the other buttons keep
                ' their designed state; a file that cannot be read or unpacked is skipped
                ' silently.
                samRecord(2) = "1"
                RB1.Checked = True
            End If
            TboxCopyRow.Text = "1"
        End If

    End Sub

    ''' <summary>
    ''' Hides both text panels and moves the date, months and quick-date controls into one row, so
    ''' Panel1 and ListView1 can take the freed height.
    ''' </summary>
    Private Sub psubShowBiggerLV_click(ByVal sender As Object, ByVal e As System.EventArgs)
        'After hiding the side buttons, expand the list view
        'ONLY FOR VALREREL63 and VALREREL17 

        bListViewIsBigger = True

        RTB2.Visible = False
        RTB2.SendToBack()

        RTB1.Visible = False
        RTB1.SendToBack()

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
        ' The panel height is the form height minus the panel's top and the caption, menu and
        ' horizontal scroll bar heights.
        Panel1.Height = Me.Height - (Panel1.Top + SystemInformation.CaptionHeight + _
            SystemInformation.MenuHeight + SystemInformation.HorizontalScrollBarHeight)
        ListView1.Height = Panel1.Height - ListView1.Top
        Panel1.BringToFront()

    End Sub

    ''' <summary>
    ''' bThisIsSecondPass is True only for the replayed F6 call. alGraph is emptied afterward so the
    ''' next F11 rebuilds its rows from the new results.
    ''' </summary>
    Private Sub btnSecondPass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'simulates button f6 
        'Must save the pasted array in order to be recalculated
        bThisIsSecondPass = True
        ' The retained rows are copied into alPastedArray before alReDoArray is emptied, and
        ' bTheyPasted is False during the call and True after it.
        alPastedArray = New ArrayList
        alPastedArray.AddRange(alReDoArray)

        alReDoArray = New ArrayList
        bTheyPasted = False
        Me.btnf6_Click(sender, New EventArgs())
        bTheyPasted = True

        bThisIsSecondPass = False
        alGraph = New ArrayList

    End Sub

    ''' <summary>
    ''' Runs on oThread: it opens the progress bar, clears imError and the cancel flag, formats and
    ''' prints, then closes the bar. Any exception goes to qsubThreadExError, and imError is cleared
    ''' on every exit.
    ''' </summary>
    Private Sub psubPrintListViewThreadStart()
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False

            psubPrintListViewThread()

            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
        End Try

        imError = 0
    End Sub

    Private Sub psubPrintListViewThread()

        ' i keeps the row count for the progress bar's range and for its final step.
        Dim i As Integer = ListView1.Items.Count

        qsubPBar(-1, i, "Formatting " & CStr(i) & " rows ....")

        ' The report buffers MLV, MLVColumns and alMLVColumnNames start empty and are emptied
        ' again at the end.
        alMLVColumnNames = New ArrayList()
        MLVColumns = New ArrayList()
        MLV = New ArrayList()

        MLVText = modfunUSCname(smUSCchoice) & smFeed

        ' The subtitle uses column 3's header as the as-of caption.
        MLVText = MLVText & "Calculation and Balances as of " & ListView1.Columns(3).Text & smFeed

        salPage = New ArrayList
        salPage.Add(cmLineOne)
        salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
        ' There are four title lines by default, and five when field 46 adds a second header row.
        imTitleLines = 4

        Dim bSaveReportPrinter As Boolean = bmReportPrinter
        Dim bSaveLandscape As Boolean = bmLandscape
        Try

            ' RF and RD hold one entry per printed column: 12 normally, 14 with field 46, and 16
            ' with fields 46 and 47.
            If bField46Active Then

                ReDim RF(13)
                ReDim RD(13)

                imTitleLines = imTitleLines + 1

                If bField47Active Then
                    ReDim RF(15)
                    ReDim RD(15)
                End If

            Else

                ReDim RF(11)
                ReDim RD(11)

            End If

            ' RF holds a format code for each column in column order, and the codes joined with
            ' cmChar begin smFormReportViewSortStuff.
            RF(0) = "L17"               '   Group desc
            RF(1) = "R07"               '   ttl cnt

            RF(2) = "R13"               '   eop $
            RF(3) = "R13"               '   amortization
            RF(4) = "R13"               '   accrual
            RF(5) = "R13"               '   accumulated amort
            RF(6) = "R14"               '   extension
            RF(7) = "R14"               '   cost basis

            RF(8) = "R08"               '   coupon rate
            RF(9) = "R08"               '   eir rate
            RF(10) = "R07"              '   gap

            RF(11) = "R02"              '   group number

            If bField46Active Then
                RF(12) = "R13"              '   eop $
                RF(13) = "R13"              '  amortization
                If bField47Active Then
                    RF(14) = "R13"              '   eop $
                    RF(15) = "R13"              '  amortization
                End If
            End If

            smFormReportViewSortStuff = ""

            Dim j As Integer
            Dim s As String
            Dim m As Integer

            ' This first pass fills RD with the column headers.
            For j = 0 To UBound(RD)
                RD(j) = Trim(ListView1.Columns(j).Text)
                smFormReportViewSortStuff = smFormReportViewSortStuff & RF(j) & cmChar
            Next

            ' With field 46, the header row is built from columns 0 to 11. A second row then
            ' carries headers 12 to 15, moved into slots 4 to 7, with every other slot blank.
            If bField46Active Then

                salPage.Add(modfunListViewJoin("C"))
                salPage.Add("<Underline>")
                salPage(salPage.Count - 2) = modfunListViewJoinSalPageOnly(0, 11)

                RD(0) = "  "
                RD(1) = " "
                RD(2) = " "
                RD(3) = " "
                RD(4) = ""
                RD(5) = ""
                RD(6) = ""
                RD(7) = ""
                RD(8) = ""
                RD(9) = ""
                RD(10) = ""
                RD(11) = ""

                If bField46Active Then
                    RD(4) = RD(12)
                    RD(5) = RD(13)
                    RD(12) = ""
                    RD(13) = ""
                    If bField47Active Then
                        RD(6) = RD(14)
                        RD(7) = RD(15)
                        RD(14) = ""
                        RD(15) = ""
                    End If
                End If

                salPage.Add(modfunListViewJoinSalPageOnly(0, 11))

            Else

                salPage.Add("<Underline>")
                salPage.Add(modfunListViewJoin("C"))

            End If

            ' This comma list, one number per column, follows the RF codes in
            ' smFormReportViewSortStuff, with a 4 added for each extra column.
            s = "9,4,5,8,24,25,26,27,3,22,29,10"

            If bField46Active Then
                s = s & ",4,4"
            End If

            If bField46Active AndAlso bField47Active Then
                s = s & ",4,4"
            End If

            smFormReportViewSortStuff = smFormReportViewSortStuff & s
            smFormReportViewTotals = sScheduleTotalLines

            ' Every 25 rows the progress bar moves on, and a cancel request leaves the Try, which
            ' skips the printing.
            For m = 0 To ListView1.Items.Count - 1

                If (m + 1) Mod 25 = 0 Then
                    qsubPBar((m + 1), 0, " ")
                    If bmCancelPBar = True Then
                        Exit Try
                    End If
                End If

                Dim k As Integer
                For k = 0 To UBound(RD)
                    ' Each row's cells refill RD before it is joined into salPage.
                    RD(k) = Trim(ListView1.Items(m).SubItems(k).Text)
                Next

                '   "U", "RECAP FOR    2020"
                If Not RD(0) = "" Then
                    ' Once a RECAP FOR row appears, the first five format codes change to these
                    ' values for that row, and they stay changed for the rows that follow.
                    If InStr(UCase(RD(0)), "RECAP FOR") > 0 Then
                        RF(0) = "L35"   '   Group desc
                        RF(1) = "R01"   '   eop date 
                        RF(2) = "R01"   '   eop date
                        RF(3) = "R13"   '   eop $
                        RF(4) = "R13"   '   extension
                    End If
                End If

                salPage.Add(modfunListViewJoin("Y"))

                ' With field 46, columns 0 to 11 form the row. A second line carries the values of
                ' columns 12 to 15 in slots 4 to 7, but only when one of them has text.
                If bField46Active Then
                    salPage(salPage.Count - 1) = modfunListViewJoinSalPageOnly(0, 11)
                    Dim bPrint As Boolean = False
                    If Trim(RD(12)) <> "" Or Trim(RD(13)) <> "" Then
                        bPrint = True
                    End If
                    If bField47Active Then
                        If Trim(RD(14)) <> "" Or Trim(RD(15)) <> "" Then
                            bPrint = True
                        End If
                    End If
                    If bPrint = True Then
                        RD(0) = ""
                        RD(1) = ""
                        RD(2) = ""
                        RD(3) = ""
                        RD(4) = ""
                        RD(5) = ""
                        RD(6) = ""
                        RD(7) = ""
                        RD(8) = ""
                        RD(9) = ""
                        RD(10) = ""
                        RD(11) = ""

                        If bField46Active Then
                            RD(4) = RD(12)
                            RD(5) = RD(13)
                            RD(12) = ""
                            RD(13) = ""
                            If bField47Active Then
                                RD(6) = RD(14)
                                RD(7) = RD(15)
                                RD(14) = ""
                                RD(15) = ""
                            End If
                        End If
                        salPage.Add(modfunListViewJoinSalPageOnly(0, 11))
                    End If
                End If

            Next

            Try
                ' The last iAmScheduleTotalLines entries of MLV are dropped when MLV holds more
                ' than that many; errors here are ignored.
                If iAmScheduleTotalLines > 0 Then
                    If MLV.Count > iAmScheduleTotalLines Then
                        For m = 0 To iAmScheduleTotalLines - 1
                            MLV.RemoveAt(MLV.Count - 1)
                        Next
                    End If
                End If

            Catch ex As Exception
                '   ok if error
            End Try

            ' The printer and landscape settings saved above are restored after printing or on an
            ' error.
            bmLandscape = True

            bmReportPrinter = False

            ' Without report view, the schedule prints directly. With it, the REPORTVIEW form
            ' opens titled Bond Listing with width report 10, and the title, width number and
            ' cancel flag are reset after it closes.
            If bUseReportView = False Then
                qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
            Else
                bmAllowFormListViewToRebuildSalPage = False
                imRVWidthReportNumber = 10
                bmAllowPBarToCancel = True
                smReportViewBigTitle = "Bond Listing"
                qfunOpenAForm(FPBarForm, "REPORTVIEW")
                smReportViewBigTitle = ""
                imRVWidthReportNumber = 1
                bmCancelPBar = False
            End If

            bmReportPrinter = bSaveReportPrinter
            bmLandscape = bSaveLandscape

        Catch ex As Exception
            bmReportPrinter = bSaveReportPrinter
            bmLandscape = bSaveLandscape

            qsubOK(Err.Description & smFeed & smFeed & ex.ToString & smFeed & qfunPadForBiggerMsgBox(100), "An error occurred")

        End Try

        ' These shared report settings are reset on every exit from the Try, including a cancel,
        ' so the next report starts from defaults.
        bmAllowPBarToCancel = False
        smFormReportViewSortStuff = ""
        smFormReportViewTotals = ""
        bmAllowFormListViewToRebuildSalPage = True
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        ' The final step moves the bar one past the row count.
        qsubPBar((i + 1), 0, " ")

        alMLVColumnNames = New ArrayList()
        MLVColumns = New ArrayList()
        MLV = New ArrayList()
        MLVText = MLVText & ""
        salPage = New ArrayList

    End Sub

End Class
