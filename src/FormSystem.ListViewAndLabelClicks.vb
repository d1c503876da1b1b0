' Handles clicks on the system form's report list, labels, rich text boxes and two help context
' menus. Selecting a report turns tags in its description into a print-option string and sets
' several module-level flags that later report code reads. Most labels and menu entries pass a
' numbered screen code to psubGoto or a topic code to ModLabel.ModLabelDoDoc. Some handlers set
' shared values such as smSSWhich or the graph settings before routing, so those values must be
' assigned before the call. Both context menus are rebuilt from scratch on every popup, following
' the company code and which labels are enabled.
Imports System.ComponentModel
Imports System.IO
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports RENLAVO.ModButtonBar
Imports RENLAVO.ModColor
Imports RENLAVO.ModCustomer
Imports RENLAVO.ModDeclares
Imports RENLAVO.ModDefaultListviewPrinter
Imports RENLAVO.ModDirectories
Imports RENLAVO.ModFormTablePayments
Imports RENLAVO.ModListView
Imports RENLAVO.ModReports
Imports RENLAVO.Modupdate
Partial Public Class FormSystem
    Inherits RENLAVO.MasterForm

    Private Sub ListView2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView2.SelectedIndexChanged

        ' qIndex is read right after this call, and a negative value ends the handler before any
        ' report state changes.
        qsubGetListViewIndex(ListView2)
        If qIndex < 0 Then Exit Sub

        ' Report numbers are one-based, so list row 0 becomes report 1, which is also the row read
        ' from samReports.
        iAmReport = qIndex + 1
        bmMultipleScreens = True

        With Me

            Dim r As Integer = iAmReport
            If r < 0 Then
                psubFocus()
                Exit Sub
            End If

            ' Slots 1 to 4 each start at 1 and are cleared by tags in the description; slot 0 is
            ' set but never copied into the option string.
            Dim q(4) As Integer

            q(0) = 0 : q(1) = 1 : q(2) = 1 : q(3) = 1 : q(4) = 1
            ' Tag tests use CompareMethod.Text, so "[detail" matches as well as "[Detail". Tags
            ' add up: a "[Detail]" tag clears slots 3 and 4, and a "[Print]" tag on the same
            ' report also clears slots 2 and 4.
            If InStr(samReports(r, 1), "[Detail", CompareMethod.Text) > 0 Then
                q(3) = 0 : q(4) = 0
                bDetailOnly = True
            Else
                bDetailOnly = False
            End If

            ' "[Total" clears slots 1 and 2, "[Print" clears 2 and 4, and "[Screen" clears 1 and
            ' 3. For "Aging [Detail] [Print]" the slots end as 1,0,0,0 for slots 1 to 4.
            If InStr(samReports(r, 1), "[Total", CompareMethod.Text) > 0 Then q(1) = 0 : q(2) = 0
            If InStr(samReports(r, 1), "[Print", CompareMethod.Text) > 0 Then q(2) = 0 : q(4) = 0
            If InStr(samReports(r, 1), "[Screen", CompareMethod.Text) > 0 Then q(1) = 0 : q(3) = 0
            sShellProgramName = samReports(r, 1)
            ' When the description names an .exe, only its last space-separated word is kept as
            ' the program to shell. The name must therefore be the final word with no spaces, and
            ' slots 1, 3 and 4 are cleared, so only slot 2 can stay set.
            If InStr(samReports(r, 1), ".exe", CompareMethod.Text) > 0 Then
                Dim sTemp() As String
                sTemp = Split(samReports(r, 1), " ", -1, CompareMethod.Text)
                Dim iOnePastEnd As Integer
                ' UBound gives the index of the last piece, so sTemp(iOnePastEnd) is the final
                ' word.
                iOnePastEnd = UBound(sTemp)
                sShellProgramName = Trim(sTemp(iOnePastEnd))
                q(1) = 0 : q(3) = 0 : q(4) = 0
            Else
                sShellProgramName = ""
            End If

            If InStr(samReports(r, 1), "[View out", CompareMethod.Text) > 0 Then
                bmViewOutFile = True
            Else
                bmViewOutFile = False
            End If

            ' Cleared on every selection so an end-of-month flag from the previously chosen report
            ' does not carry over.
            bEOMonth = False
            ' "[EOM" also matches "[EOMCRT", so any history-creating report is an end-of-month
            ' report as well.
            If InStr(UCase(samReports(r, 1)), "[EOM", CompareMethod.Text) > 0 Then
                bEOMonth = True
                ' The history branch is taken for an "[EOMCRT" tag, or for any "[EOM" report while
                ' bmCreateHistory is set.
                If InStr(UCase(samReports(r, 1)), "[EOMCRT", CompareMethod.Text) > 0 Or bmCreateHistory Then
                    'create a file of historical data
                    bmMultipleScreens = True

                    ' For the LSQ, GLQ and FDS application codes the flags stay as they are. For
                    ' other codes, report 2 loses slots 1 and 2.
                    Select Case smAPPU
                        Case "LSQ", "GLQ", "FDS"
                        Case Else
                            If iAmReport = 2 Then
                                q(1) = 0 : q(2) = 0
                            End If
                    End Select

                Else
                    ' A plain end-of-month report loses slots 2 and 4; report 2 also loses slot 1.
                    q(2) = 0 : q(4) = 0
                    If iAmReport = 2 Then
                        q(1) = 0 'no screen
                    End If
                End If
            End If

            ' The string is a leading space followed by slots 1, 3, 2 and 4, in that order. The
            ' "Aging [Detail] [Print]" example gives " 1000", and " 0000" means every option was
            ' cleared.
            smPrintOptions = " "
            smPrintOptions = smPrintOptions & q(1)
            smPrintOptions = smPrintOptions & q(3)
            smPrintOptions = smPrintOptions & q(2)
            smPrintOptions = smPrintOptions & q(4)

            ' Only when the 2019 menu strip is not in use, this MainMenu1 submenu item is enabled
            ' exactly when at least one option digit is 1.
            If bmUse2019MenuStrip = False Then
                If smPrintOptions <> " 0000" Then
                    MainMenu1.MenuItems(iW(2, 0)).MenuItems(iW(2, 1)).Enabled = True
                Else
                    MainMenu1.MenuItems(iW(2, 0)).MenuItems(iW(2, 1)).Enabled = False
                End If
            End If

        End With

    End Sub

    Private Sub ListView1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.Enter
        ' Focus is moved with psubFocus only after a report has been chosen, meaning iAmReport is
        ' above zero.
        If iAmReport > 0 Then
            psubFocus()
        End If
    End Sub

    ''' <summary>
    ''' A new ContextMenu is built on each popup and then handed, with ContextMenu1, to
    ''' qsubAreMenusIdentical.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        Dim ctlCIdw As System.Windows.Forms.Control = ContextMenu1.SourceControl
        Dim bAmIaBox As Boolean = False

        ' In both branches RTB1 becomes the source when it was clicked, and only then is the box
        ' test run. With no source control, RTB1 is still used so that reading Name below cannot
        ' fail.
        If ctlCIdw Is Nothing Then ' when a menu choice, screen has already been reset and I must reset w
            ctlCIdw = RTB1
            If qfunWasIClicked(RTB1) Then
                bAmIaBox = moddata.ModForm.qfunAmIABox(ctlCIdw)
            End If
        Else
            If qfunWasIClicked(RTB1) Then
                ctlCIdw = RTB1
                bAmIaBox = moddata.ModForm.qfunAmIABox(ctlCIdw)
            End If
        End If

        Dim sWhoWasClicked As String = UCase(ctlCIdw.Name)
        Dim ContextCMenu As New ContextMenu ' System.Windows.Forms.ContextMenu
        qX = ctlCIdw.Location.X
        qY = ctlCIdw.Location.Y

        With ContextCMenu.MenuItems
            ' The title entry is wired to this same handler, so choosing it rebuilds the menu
            ' instead of opening a topic.
            .Add("         - Quick Help menu -", AddressOf ContextMenu1_Popup)

            ' The company code is compared in upper case. ALQ, SAQ, SLQ, RTQ and FDS skip the
            ' master-file entries, and LSQ adds only the field listing before jumping to the
            ' shared tail.
            Select Case UCase(samCompanies(0, 1))
                Case "ALQ", "SAQ", "SLQ", "RTQ"
                    GoTo GoEndRadixthreefour

                Case "LSQ"
                    .Add("Records: Field listing", AddressOf lblclick7_Click)
                    GoTo GoEndRadixthreefour

                Case "FDS"
                    GoTo GoEndRadixthreefour

                Case Else
            End Select

            ' These entries appear only for other company codes, and only when a master file
            ' exists.
            If bHasMasterFile Then
                .Add("Reports: Report Options", AddressOf lblClick1_Click)
                .Add("Reports: Report Field filters", AddressOf lblClick2_Click)
                .Add("Records: Convert existing", AddressOf lblClick4_Click)
                ' The entry text takes its field name from saFName(26).
                .Add("Records: Adjust " & saFName(26) & " or Term", AddressOf lblClick5_Click)
                .Add("Records: Field listing", AddressOf lblclick7_Click)
            End If

GoEndRadixthreefour:
            .Add("System Menu Tips", AddressOf btnqtips_Click)
            .Add("-")
            ' The bond listing entry, padded with blank items, appears only when the FASB flag is
            ' set and smProgram equals RENLAVO.EXE in any letter case.
            If bFASBisforKen And UCase(smProgram) = "RENLAVO.EXE" Then
                .Add(" ")
                .Add(" ")
                .Add("Lee --->  FASB Bond listing", AddressOf FASBKEN1_Click)
                .Add(" ")
                .Add("-")
            End If

            ' This entry copies the options label's text and is present only while that label is
            ' enabled.
            If LabelOptions.Enabled Then
                .Add(Trim(LabelOptions.Text), AddressOf btnF3_Click)
                .Add("-")
            End If

            ' An enabled order label contributes only a separator here.
            If LabelOrder.Enabled Then
                .Add("-")
            End If
            ' Box entries are appended to the new menu. If that throws, ContextMenu1's items are
            ' cleared and the rest of the menu is still built.
            If bAmIaBox Then
                Try
                    qMenu = New System.Windows.Forms.ContextMenu
                    qMenu.MenuItems.Clear()
                    QsubBoxMenuAddTo(ContextCMenu)
                Catch
                    ContextMenu1.MenuItems.Clear()
                End Try
            End If

            ' The entry is always added, and its visibility follows whether the print-preferences
            ' label is enabled.
            .Add(Trim(LabelPrintPrefs.Text), AddressOf DoDocS22).Visible = LabelPrintPrefs.Enabled
            .Add("-")
            .Add(WBarAbout.Text, AddressOf btnCopyright_Click)
            .Add("-")
            .Add("Close.  Exit program", AddressOf btnF4_Click)
            ' The two extra entries exist only in marketing mode.
            If bmMarketing Then
                .Add("&Marketing Screen", AddressOf psubShowMarketing_click)
                .Add("Copy Reports Menu", AddressOf psubCopyReportsMenu_click)
            End If
        End With

        qsubAreMenusIdentical(ContextMenu1, ContextCMenu)
    End Sub

    Private Sub psubCopyReportsMenu_click(sender As Object, e As EventArgs)
        ' This does nothing outside marketing mode or when the report list is empty.
        If bmMarketing = False Then Exit Sub
        If ListView2.Items.Count <= 0 Then Exit Sub
        Dim X As Integer = 0 : salPage = New ArrayList
        ' The first-column text of every report row is collected in list order.
        For X = 0 To ListView2.Items.Count - 1
            salPage.Add(ListView2.Items(X).SubItems(0).Text)
        Next
        Dim s As String = "ReportMenuCopy.txt"
        ' The rows are saved under the "Schedule" argument to ReportMenuCopy.txt, and that same
        ' file is then passed to qsubSetDataObjectFromAFile.
        modDatasubSaveAnyFileNew(s, "Schedule", salPage, True)
        qsubSetDataObjectFromAFile(s)
        ' salPage is shared, so it is replaced with an empty list so that the copied rows do not
        ' linger for later users.
        salPage = New ArrayList
        MsgBox("Menu was copied and also save in " & s, MsgBoxStyle.Information)
    End Sub

    Private Sub FormSystem_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        ' Only a left click on the form background calls psubFocus.
        If e.Button = MouseButtons.Left Then
            psubFocus()
        End If
    End Sub

    Private Sub ListView2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.DoubleClick


    End Sub
    Private Sub ListView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseUp
        ' While the company is not accepted, any click on the company list is undone. The
        ' one-based imCompanyNumber is reselected as a zero-based row, so 3 selects row 2. The
        ' number must lie between 1 and the item count, or the indexer throws.
        If bCompanyOkay = False Then
            ListView1.Items.Item(imCompanyNumber - 1).Selected = True
            ListView1.Items(imCompanyNumber - 1).EnsureVisible()
        End If

    End Sub

    Private Sub lblClick1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Each of these handlers passes this form and a fixed topic code to
        ' ModLabel.ModLabelDoDoc. lblClick2 and lblClick3 open the same topic.
        ModLabel.ModLabelDoDoc(Me, "SYSTEM01")
    End Sub

    Private Sub lblClick2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ModLabel.ModLabelDoDoc(Me, "REPORT01")
    End Sub
    Private Sub lblClick3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ModLabel.ModLabelDoDoc(Me, "REPORT01")
    End Sub
    Private Sub lblClick4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ModLabel.ModLabelDoDoc(Me, "FIELDS01")
    End Sub
    ''' <summary>
    ''' This handler runs both from the label's Click event and from the context-menu entry that
    ''' names it.
    ''' </summary>
    Private Sub lblClick5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblClick5.Click
        ModLabel.ModLabelDoDoc(Me, "FORMADJUSTMENT01")
    End Sub
    Private Sub PanelReports_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelReports.DoubleClick
        ' smFeed and smdot supply the line break and bullet used in the message.
        Dim sMsg As String = "To create a report," & smFeed
        sMsg = sMsg & "  " & smdot & "  click the desired report."
        qsubOK(sMsg, "Creating a report")
        Me.Refresh()

    End Sub

    Private Sub lblDemo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Unlike the context menus, this test does not upper-case the code, so only an exact
        ' lowercase "dlr" opens the topic.
        Select Case samCompanies(0, 1)
            Case "dlr"
                ModLabel.ModLabelDoDoc(Me, "DEALERFEES")
        End Select

    End Sub
    ''' <summary>
    ''' These buttons reuse the same psubGoto codes as the matching labels; for example, "16" is
    ''' also sent by LabelAbout.
    ''' </summary>
    Private Sub btnqtips_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubGoto("1")
    End Sub

    Private Sub btnQuickTotals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubGoto("20")
    End Sub

    Private Sub btnCopyright_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubGoto("16")
    End Sub

    Private Sub btnSSOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubGoto("3")
    End Sub

    Private Sub btnAllocate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubGoto("6")
    End Sub

    Private Sub btnFuture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubGoto("7")
    End Sub

    Private Sub lblclick7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The wait cursor and the progress banner are set, and the form is refreshed, so the
        ' banner is painted before documentation assembly starts.
        Me.Cursor = Cursors.WaitCursor
        qsubDoing(True, "Assembling Documentation")
        Me.Refresh()
        Dim sDoDoc As String = "F99" ' setting this to blank picks up the menu first screen name
        ModLabel.ModLabelDoDoc(Me, sDoDoc)
        qsubDoing(False, " ")
    End Sub

    Private Sub lblclick8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The topic code comes from qfunTHRIFTYALLOCATE instead of a literal.
        ModLabel.ModLabelDoDoc(Me, qfunTHRIFTYALLOCATE)
    End Sub

    Private Sub RTB2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RTB2.MouseUp
        If e.Button = MouseButtons.Left Then
            Try
                Dim d As Integer
                ' The caret's line number indexes saScreen, so clicking the fourth line reads
                ' saScreen(3). Lines past the end of the list are ignored.
                d = RTB2.GetLineFromCharIndex(RTB2.SelectionStart)
                If d < saScreen.Count Then
                    Dim d0 As String = saScreen.Item(d)
                    ' "000" marks a line with no screen, so it is skipped; any other code goes to
                    ' psubGoto.
                    Select Case d0
                        Case "000"
                        Case Else
                            psubGoto(d0)
                    End Select
                End If
            Catch
            End Try
        ElseIf e.Button = MouseButtons.Right Then
            Try
                Dim d As Integer
                d = RTB2.GetLineFromCharIndex(RTB2.SelectionStart)
                ' A right click uses the parallel saHelp list, and a "000" entry falls back to the
                ' "S04" help topic.
                If d < saHelp.Count Then
                    Dim d0 As String = saHelp.Item(d)
                    If d0 = "000" Then d0 = "S04"
                    qsubQuickHelp(d0)
                End If
            Catch
            End Try
        End If

    End Sub

    Private Sub RTB1_mouseup(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RTB1.MouseUp
        If e.Button = MouseButtons.Left Then
            Try
                ' The caret position, the box and sRTBLinks go to qsubRTBOpenHelpLink. Any
                ' exception ends the handler without a message.
                moddata.ModForm.qsubRTBOpenHelpLink(RTB1.SelectionStart, RTB1, sRTBLinks)
            Catch
                Return
            End Try

        End If

    End Sub
    Private Sub RTB1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles RTB1.LinkClicked
        'OK to Email, :%0D%0A starts a new line.
        'email link swaps program name into subject line
        Dim d As String = e.LinkText
        ' The length check keeps Substring(0, 6) in range. A link of exactly "MAILTO" is passed on
        ' unchanged.
        If Len(d) > 6 Then
            ' Mail links are extended only when bShortFile is set, and the prefix test ignores
            ' case.
            If UCase(d.Substring(0, 6)) = "MAILTO" AndAlso bShortFile Then
                ' Replace is case-sensitive, so a program name ending in ".EXE" keeps its
                ' extension in the body text.
                Dim sProgram As String = smProgram.Replace(".exe", "")
                ' The subject is the company text from samCompanies(0, 2) plus " Demo", and the
                ' body names the program.
                d = d & "?subject=" & samCompanies(0, 2) & " Demo&body=I have installed the demo program " & sProgram & " and have a question:%0D%0A"
            End If
        End If

        ' Every link, changed or not, is handed to qsubShell.
        qsubShell(d, "", False)

    End Sub

    Private Sub ColorOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' These two handlers only set bModUseXPThemes; nothing here repaints the form.
        bModUseXPThemes = True
    End Sub
    Private Sub ColorOFF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        bModUseXPThemes = False
    End Sub

    Private Sub LabelRecords_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelRecords.MouseUp
        ' Each label handler below reacts only to the left button and sends its fixed screen code
        ' to psubGoto.
        If e.Button = MouseButtons.Left Then psubGoto("2")

    End Sub
    Private Sub LabelSSExport_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelSSExport.MouseUp
        If e.Button = MouseButtons.Left Then psubGoto("3")
    End Sub

    Private Sub LabelSSImport_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelSSImport.MouseUp
        If e.Button = MouseButtons.Left Then psubGoto("4")

    End Sub

    Private Sub Labelalfa_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelALFA.MouseUp
        If e.Button = MouseButtons.Left Then psubGoto("27")
    End Sub

    Private Sub LabelSSEditUsing_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelSSEditUsing.MouseUp
        If e.Button = MouseButtons.Left Then
            psubGoto("5") ' import spread sheet
        End If

    End Sub
    Private Sub LabelAllocations_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelAllocations.MouseUp
        If e.Button = MouseButtons.Left Then
            psubGoto("6")
        End If

    End Sub

    Private Sub LabelSSAllocate_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelSSAllocate.MouseUp
        If e.Button = MouseButtons.Left Then
            ' smSSWhich must be set before psubGoto("18"): "A" means allocate, "U" upload and "AU"
            ' both, matching the three labels. The DoDocA30 to A32 handlers set the same values
            ' before opening topic A30.
            smSSWhich = "A"
            psubGoto("18")
        End If
    End Sub
    Private Sub LabelSSUpload_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelSSUpload.MouseUp
        If e.Button = MouseButtons.Left Then
            smSSWhich = "U"
            psubGoto("18")
        End If
    End Sub
    Private Sub LabelSSBoth_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelSSBoth.MouseUp
        If e.Button = MouseButtons.Left Then
            smSSWhich = "AU"
            psubGoto("18")
        End If
    End Sub
    Private Sub LabelFuture_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelFuture.MouseUp
        If e.Button = MouseButtons.Left Then
            psubGoto("7")
        End If
    End Sub
    Private Sub LabelMyReports_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelMyReports.MouseUp
        If e.Button = MouseButtons.Left Then
            psubGoto("17")
        End If

    End Sub

    Private Sub MyReportsWasClicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubGoto("17")
    End Sub
    Private Sub HelpQuestionMarkWasClicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ModLabel.ModLabelDoDoc(Me, "S99")
    End Sub

    Private Sub ChangeName_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ModLabel.ModLabelDoDoc(Me, "S99")
    End Sub

    Private Sub LabelQuickTotals_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelQuickTotals.MouseUp
        If e.Button = MouseButtons.Left Then
            psubGoto("20")
        End If

    End Sub
    Private Sub Labelgraph_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelGraph.MouseUp
        If e.Button = MouseButtons.Left Then
            ' The graph settings are set only for the duration of the screen 20 call and cleared
            ' afterwards. A later open of screen 20 through LabelQuickTotals therefore runs
            ' without them.
            smReportViewCreateGraph = "ALLFIELDS"
            smCalculateGraphDate = smDate
            psubGoto("20")
            smReportViewCreateGraph = ""
            smCalculateGraphDate = ""
        End If
    End Sub
    Private Sub Labeljournal_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelJournal.MouseUp
        If e.Button = MouseButtons.Left Then
            psubGoto("28")
        End If

    End Sub
    Private Sub LabelGlNames_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelGlNames.MouseUp
        If e.Button = MouseButtons.Left Then
            psubGoto("8")
        End If

    End Sub
    ''' <summary>
    ''' This label and LabelLinkNames respond on MouseDown, while the other labels respond on
    ''' MouseUp.
    ''' </summary>
    Private Sub LabelTypeNames_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelTypeNames.MouseDown
        If e.Button = MouseButtons.Left Then
            psubGoto("9")
        End If

    End Sub

    Private Sub LabelLinkNames_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelLinkNames.MouseDown
        If e.Button = MouseButtons.Left Then
            psubGoto("10")
        End If

    End Sub

    Private Sub LabelVendorNames_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelVendorNames.MouseUp
        If e.Button = MouseButtons.Left Then
            psubGoto("11")
        End If

    End Sub
    Private Sub LabelLocationNames_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelLocationNames.MouseUp
        If e.Button = MouseButtons.Left Then
            psubGoto("12")
        End If

    End Sub
    Private Sub LabelPrintPrefs_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelPrintPrefs.MouseUp
        If e.Button = MouseButtons.Left Then
            psubGoto("13")
        End If

    End Sub

    Private Sub PrintPrefs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubGoto("13")
    End Sub
    Private Sub Tips_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubGoto("1")

    End Sub
    Private Sub LabelTips_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelTips.MouseUp
        If e.Button = MouseButtons.Left Then psubGoto("1")
    End Sub

    Private Sub LabelOptions_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelOptions.MouseUp
        If e.Button = MouseButtons.Left Then
            ' When bmWhatsNew is set, the options label opens topic S96 instead of screen 14.
            If bmWhatsNew = False Then
                psubGoto("14")
            Else
                ModLabel.ModLabelDoDoc(Me, "S96")
            End If
        End If

    End Sub

    Private Sub LabelAbout_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelAbout.MouseUp
        If e.Button = MouseButtons.Left Then
            psubGoto("16")
        End If

    End Sub

    ''' <summary>
    ''' The order label opens the same screen 14 as the options label.
    ''' </summary>
    Private Sub Labelorder_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelOrder.MouseUp
        If e.Button = MouseButtons.Left Then
            psubGoto("14")
        End If

    End Sub

    Private Sub DoDocC00(sender As Object, e As EventArgs)
        ModLabel.ModLabelDoDoc(Me, "C00")

    End Sub

    Private Sub DoDocE00(sender As Object, e As EventArgs)
        ModLabel.ModLabelDoDoc(Me, "E00")

    End Sub

    Private Sub DoDocI01(sender As Object, e As EventArgs)
        ModLabel.ModLabelDoDoc(Me, "I01")

    End Sub

    Private Sub DoDocI02(sender As Object, e As EventArgs)
        ModLabel.ModLabelDoDoc(Me, "I02")

    End Sub

    Private Sub DoDocA01(sender As Object, e As EventArgs)
        ModLabel.ModLabelDoDoc(Me, "A01")

    End Sub


    Private Sub DoDocA30(sender As Object, e As EventArgs)
        ' All three spreadsheet topics share the A30 document, and only smSSWhich tells them
        ' apart.
        smSSWhich = "A"
        ModLabel.ModLabelDoDoc(Me, "A30")

    End Sub


    Private Sub DoDocA31(sender As Object, e As EventArgs)
        smSSWhich = "U"
        ModLabel.ModLabelDoDoc(Me, "A30")

    End Sub


    Private Sub DoDocA32(sender As Object, e As EventArgs)
        smSSWhich = "AU"
        ModLabel.ModLabelDoDoc(Me, "A30")

    End Sub

    Private Sub DoDocP01(sender As Object, e As EventArgs)
        ModLabel.ModLabelDoDoc(Me, "P01")

    End Sub


    Private Sub DoDocM01(sender As Object, e As EventArgs)
        ModLabel.ModLabelDoDoc(Me, "M01")

    End Sub

    Private Sub DoDocS80(sender As Object, e As EventArgs)
        ModLabel.ModLabelDoDoc(Me, "S80")

    End Sub

    Private Sub DoDocS81(sender As Object, e As EventArgs)
        ModLabel.ModLabelDoDoc(Me, "S81")

    End Sub

    Private Sub DoDocS82(sender As Object, e As EventArgs)
        ModLabel.ModLabelDoDoc(Me, "S82")

    End Sub

    Private Sub DoDocS83(sender As Object, e As EventArgs)
        ModLabel.ModLabelDoDoc(Me, "S83")

    End Sub

    Private Sub DoDocS84(sender As Object, e As EventArgs)
        ModLabel.ModLabelDoDoc(Me, "S84")

    End Sub


    Private Sub DoDocS22(sender As Object, e As EventArgs)
        ModLabel.ModLabelDoDoc(Me, "S22")

    End Sub

    Private Sub DoDocS98(sender As Object, e As EventArgs)
        ModLabel.ModLabelDoDoc(Me, "S98")

    End Sub

    Private Sub DoDocS97(sender As Object, e As EventArgs)
        ModLabel.ModLabelDoDoc(Me, "S97")

    End Sub

    Private Sub ContextMenu2_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextMenu2.Popup

        Dim ContextCMenu As New ContextMenu

        With ContextCMenu.MenuItems

            ' This check includes ABQ, which the quick-help menu does not skip.
            Select Case UCase(samCompanies(0, 1))
                Case "ALQ", "ABQ", "SAQ", "SLQ", "RTQ"
                    GoTo GoEndRadixone
                Case Else

            End Select

            If bHasMasterFile Then

                ' Even with a master file, the LSQ, GLQ and FDS application codes jump straight to
                ' the shared tail.
                Select Case smAPPU
                    Case "LSQ", "GLQ", "FDS"
                        GoTo GoEndRadixone
                End Select

                .Add("          - Screen Help -", AddressOf ContextMenu2_Popup)
                .Add("Record Listing", AddressOf DoDocC00)
                ' Each help entry's visibility follows its label's Enabled state, so the menu
                ' offers help only for actions the screen currently allows.
                .Add("Export records to a spreadsheet", AddressOf DoDocE00).Visible = LabelSSExport.Enabled
                .Add("Import records from a spreadsheet", AddressOf DoDocI01).Visible = LabelSSImport.Enabled
                .Add("Edit records using a spreadsheet", AddressOf DoDocI02).Visible = LabelSSEditUsing.Enabled
                .Add("Allocation Methods", AddressOf DoDocA01).Visible = LabelAllocations.Enabled
                .Add("Allocate a spreadsheet", AddressOf DoDocA30).Visible = LabelSSAllocate.Enabled
                .Add("Upload a spreadsheet", AddressOf DoDocA31).Visible = LabelSSUpload.Enabled
                .Add("Allocate and upload a spreadsheet", AddressOf DoDocA32).Visible = LabelSSBoth.Enabled
                .Add("Future Projections report", AddressOf DoDocP01).Visible = LabelFuture.Enabled
                .Add("MyReports", AddressOf DoDocM01).Visible = LabelMyReports.Enabled
                ' The description-file entries appear only when MyReports is enabled, and each is
                ' further hidden if its own label is disabled.
                If LabelMyReports.Enabled Then
                    .Add("-")
                    .Add("            Description Files", AddressOf ContextMenu2_Popup)
                    .Add("      " & Trim(LabelGlNames.Text), AddressOf DoDocS80).Visible = LabelGlNames.Enabled
                    .Add("      " & Trim(LabelTypeNames.Text), AddressOf DoDocS81).Visible = LabelTypeNames.Enabled
                    .Add("      " & Trim(LabelLinkNames.Text), AddressOf DoDocS82).Visible = LabelLinkNames.Enabled
                    .Add("      " & Trim(LabelVendorNames.Text), AddressOf DoDocS83).Visible = LabelVendorNames.Enabled
                    .Add("      " & Trim(LabelLocationNames.Text), AddressOf DoDocS84).Visible = LabelLocationNames.Enabled
                    .Add("-")
                End If

            End If

GoEndRadixone:
            .Add("System Menu Tips", AddressOf btnqtips_Click)
            .Add("-")
            If bFASBisforKen And UCase(smProgram) = "RENLAVO.EXE" Then
                .Add(" ")
                .Add(" ")
                .Add("Lee --->  FASB Bond listing", AddressOf FASBKEN1_Click)
                .Add(" ")
                .Add("-")
            End If
            If LabelOptions.Enabled Then
                .Add(Trim(LabelOptions.Text), AddressOf btnF3_Click)
                .Add("-")
            End If
            If LabelOrder.Enabled Then
            End If

            ' Unlike the quick-help menu, this one has no About entry or marketing entries.
            .Add(Trim(LabelPrintPrefs.Text), AddressOf DoDocS22).Visible = LabelPrintPrefs.Enabled
            .Add("-")

            .Add("Close.  Exit program", AddressOf btnF4_Click)
        End With

        ' The new menu and ContextMenu2 are passed to qsubAreMenusIdentical, as in the other popup
        ' handler.
        qsubAreMenusIdentical(ContextMenu2, ContextCMenu)
    End Sub

    Private Sub RTB1_SizeChanged(sender As Object, e As EventArgs) Handles RTB1.SizeChanged
        ' PanelSystem keeps the same top and height as RTB1 whenever the box is resized.
        PanelSystem.Top = RTB1.Top
        PanelSystem.Height = RTB1.Height
    End Sub


    Private Sub AccountingPeriod_Click(sender As Object, e As EventArgs)
        ' The period dates are reloaded only after the form call returns.
        qfunOpenAForm(Me, "ACCOUNTINGPERIOD")
        psubGetCurrentAccountingPeriodDates()

    End Sub

    ''' <summary>
    ''' These RTQ handlers have no Handles clause, so they run only when attached with AddHandler.
    ''' </summary>
    Private Sub LabelRTQ1_MouseUp(sender As Object, e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then psubGoto("21")

    End Sub

    Private Sub LabelRTQ2_MouseUp(sender As Object, e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then psubGoto("22")

    End Sub

    Private Sub LabelRTQView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Left Then psubGoto("23")

    End Sub

    Private Sub LabelU_MouseUp(sender As Object, e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            Try
                ' Any exception from psubUstuff is reported in a message box instead of reaching
                ' the caller.
                psubUstuff()
            Catch
                MsgBox("Error opening form", MsgBoxStyle.Exclamation, "from LabelU-MouseUp in FormSystem")
            End Try
        End If

    End Sub
End Class
