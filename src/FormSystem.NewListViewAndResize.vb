' Handles list view clicks, label clicks and resizing for the system form. A mouse-up on a list
' view joins the current row's cells and hands them to ModRTQ, and refills the reports box when
' that changes the report code file name. Label handlers either jump to a numbered section through
' psubGoto or let the user pick an import table from an option box fed by the shared
' alFormOptionArray. Resize applies one width offset to the panels, list views and rich text
' boxes.
Imports PdfSharp.Drawing
Imports System.Drawing.Printing
Partial Public Class FormSystem
    Inherits MasterForm
#Region " Windows Form Designer generated code "

#End Region
#Region "  Dynamic form item resizing variables"
#End Region
    Private Sub LVNew_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim LV As ListView = sender
        Dim i As Integer 'Counter variable.

        ' The row index is read from qIndex after this call, and a negative value is handled
        ' below.
        qsubGetListViewIndex(LV)
        ' Falls back to the first row when nothing is selected; an empty list leaves nothing to
        ' do here.
        If LV.Items.Count = 0 Then Exit Sub
        If qIndex < 0 Then LV.Items(0).Selected = True : qIndex = 0 : LV.Items(0).EnsureVisible()

        Dim sShortCoName As String 'format variable.
        sShortCoName = LV.Items(qIndex).SubItems(0).Text
        ' Joins every column's text with cmChar, so a row of three cells "A","B","C" becomes "A" &
        ' cmChar & "B" & cmChar & "C".
        For i = 1 To (LV.Columns.Count - 1) ' add the stuff together
            sShortCoName = sShortCoName & cmChar & LV.Items(qIndex).SubItems(i).Text
        Next

        ' The report code file name is saved first so a change made by the assignment below can be
        ' detected and the reports box refilled only then.
        Dim sHoldme As String = ModSLQ.smSLQReportCodeFileName
        ModRTQ.modsubRTQAssignGLStuff(sShortCoName) 'go do it
        If sHoldme <> ModSLQ.smSLQReportCodeFileName Then psubFillReportsBox()
    End Sub
    Private Sub LVNew_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        ' Each click installs a new comparer for the clicked column, and assigning
        ' ListViewItemSorter makes the ListView re-sort at once.
        DirectCast(sender, System.Windows.Forms.ListView).ListViewItemSorter = New ModListView.ListViewItemComparer(e.Column)
    End Sub
    Private Sub LabelSRQ2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Only a left click is forwarded to the click handler.
        If e.Button = MouseButtons.Left Then
            Dim eArgs As System.EventArgs = New System.EventArgs()
            lblSRQ2_Click(sender, eArgs)
        End If
    End Sub
    Private Sub lblSRQ2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubGoto("25")
    End Sub
    Private Sub FASBKEN1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubGoto("26")
    End Sub
    Private Sub MyLabel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button <> MouseButtons.Left Then Exit Sub
        Dim sTypeChoice As String = ""
        sTypeChoice = "Current choice: " & ModFASB.sFASBImportTableName & smFeed
        sTypeChoice = sTypeChoice & smFeed
        sTypeChoice = sTypeChoice & "Double click another choice." & smFeed
        ' The cmChar-separated tail carries the column headings and widths for the option box.
        sTypeChoice = sTypeChoice & smFeed & smFeed & cmChar & "Import Name" & cmChar & "100" & cmChar & "Description" & cmChar & "10"

        Dim alStmtTypes As ArrayList = ModFASBClients.psubFASBcurrentTables()
        ' The option box takes its choices from alFormOptionArray, so it is filled just before the
        ' call and emptied afterwards.
        alFormOptionArray = New ArrayList
        alFormOptionArray.AddRange(alStmtTypes)
        sTypeChoice = ModForm.qfunOptionBox(Me, sTypeChoice, "Journal Voucher display option", "C", "C", "", True) 'present the choices and hope they pick one
        alFormOptionArray = New ArrayList
        ' "C" is also the default passed in, so any other result means a choice was made, and its
        ' index is then read from smHelpDescription.
        If sTypeChoice <> "C" Then
            Try
                Dim i As Integer = CInt(smHelpDescription)
                ' The table name is the first cmChar field of the chosen entry, upper-cased, and a
                ' bad index or conversion leaves the old name unchanged.
                ModFASB.sFASBImportTableName = UCase(Split(CStr(alStmtTypes.Item(i)), CStr(cmChar), -1, CompareMethod.Text)(0))
            Catch
            End Try
        End If
        smHelpDescription = ""
        alFormOptionArray = New ArrayList
        Dim lbl As System.Windows.Forms.Label = sender
        ' The label is updated even when nothing was chosen.
        lbl.Text = "        = " & ModFASB.sFASBImportTableName
        lbl.Refresh()
    End Sub
    Private Sub psubShowMarketing_click(sender As Object, e As EventArgs)
        Dim fm As New FormMarketingRTB
        fm.ShowDialog(Me)
        fm.Dispose()
    End Sub

    Private Sub FormSystem_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim iExtraWidth As Integer = ModColor.modColorfunHowWideAmI(Me)

        Try

            'Report
            PanelReports.Width = 620 - iFormIncreaser + iExtraWidth 'keep the same
            ListView2.Width = 615 - iFormIncreaser + iExtraWidth
            iOriginalListView2Width = 615 - iFormIncreaser + iExtraWidth

            RTB3.Width = ListView2.Width + 1
            RTB1.Width = 440 - iFormIncreaser + iExtraWidth
            RTB1.Refresh()

            ' PanelSystem sits directly to the right of RTB1, so it moves whenever RTB1 is
            ' resized.
            PanelSystem.Left = RTB1.Left + RTB1.Width
            RTB4.Width = 616 - iFormIncreaser + iExtraWidth
            RTB4.Refresh()

            For Each ctlPB As Control In Me.Controls
                ' Only the control named after PanelSystem with "PB" appended is aligned to it,
                ' and the loop stops at the first match.
                If UCase(ctlPB.Name) <> UCase(PanelSystem.Name) & "PB" Then Continue For
                ctlPB.Left = PanelSystem.Left
                ctlPB.Height = PanelSystem.Height
                Exit For
            Next


            'Companies
            PanelCompanies.Width = 620 - iFormIncreaser + iExtraWidth 'keep the same
            ListView1.Width = 615 - iFormIncreaser + iExtraWidth
            RTB5.Width = ListView1.Width + 1
            RTB5.Refresh()

        Catch ex As Exception
        End Try
    End Sub


End Class
