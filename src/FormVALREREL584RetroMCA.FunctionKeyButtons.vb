' Links the form's function-key labels to their actions. A left mouse-up on a label calls the
' matching button handler, and each handler passes the work to a shared routine for printing,
' journaling, opening the master file, setup editing, copying the list view or exporting to Excel.
' The F2 and F8 handlers set alGraph aside before printing and put its entries back afterwards.
Partial Public Class FormVALREREL584RetroMCA
    Inherits MasterForm

    Private Sub btnf2_Click(sender As Object, e As EventArgs)

        Dim SaveAlGraph As New ArrayList

        ' alGraph is swapped for a new empty list, so the print routine runs without the graph
        ' entries. Afterwards the saved entries are copied into another new list: three entries
        ' before means the same three after, in a different list object.
        If alGraph.Count > 0 Then 'Need to save the alGraph array, because the Printing and Journal programs use it. 

            SaveAlGraph.AddRange(alGraph) 'Copy alGraph ArrayList to Save one.
            alGraph = New ArrayList 'Clear the arraylist.

        End If

        psubPrintListView(True)

        ' Set back to 1 after every print run, whatever the print routine left in it.
        imRVWidthReportNumber = 1

        ' When nothing was saved, alGraph still gets a new empty list, so any entries the print
        ' routine added are dropped.
        If SaveAlGraph.Count > 0 Then

            alGraph = New ArrayList
            alGraph.AddRange(SaveAlGraph)

        Else

            alGraph = New ArrayList

        End If

    End Sub

    Private Sub btnf8_Click(sender As Object, e As EventArgs)

        Dim SaveAlGraph As New ArrayList

        ' Same save-and-restore of alGraph as the F2 handler, wrapped around the journal print.
        If alGraph.Count > 0 Then 'Need to save the alGraph array, because the Printing and Journal programs use it. 

            SaveAlGraph.AddRange(alGraph) 'Copy alGraph ArrayList to Save one.
            alGraph = New ArrayList 'Clear the arraylist.

        End If


        psubF8PrintJournal()
        imRVWidthReportNumber = 1

        If SaveAlGraph.Count > 0 Then

            alGraph = New ArrayList
            alGraph.AddRange(SaveAlGraph)

        Else

            alGraph = New ArrayList

        End If

    End Sub

    Private Sub LabelF9_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF9.MouseUp
        If e.Button = MouseButtons.Left Then
            ' The button handler takes plain EventArgs, so a new empty one is passed; other mouse
            ' buttons do nothing.
            Dim EmptyE As New EventArgs
            btnF9_Click(sender, EmptyE)
        End If
    End Sub

    Private Sub btnF9_Click(sender As Object, e As EventArgs)

        psubF9LoadSetupEditPMethods()

    End Sub

    Private Sub LabelF2_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF2.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim EmptyE As New EventArgs
            btnf2_Click(sender, EmptyE)
        End If
    End Sub

    Private Sub btnf6_Click(sender As Object, e As EventArgs)

        psubF6OpenMasterFile()

    End Sub

    Private Sub LabelF6_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF6.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim EmptyE As New EventArgs
            btnf6_Click(sender, EmptyE)
        End If
    End Sub

    Private Sub btnf3_Click(sender As Object, e As EventArgs)

        psubCopyListView()

    End Sub

    Private Sub LabelF8_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF8.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim EmptyE As New EventArgs
            btnf8_Click(sender, EmptyE)
        End If
    End Sub

    Private Sub LabelF5_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF5.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim EmptyE As New EventArgs
            btnf5_Click(sender, EmptyE)
        End If
    End Sub

    Private Sub btnf5_Click(sender As Object, e As EventArgs)

        If LabelF5.Visible Then
            ' Comma-separated format codes for the Excel export; the history-file variant has 14
            ' codes instead of 16.
            Dim smColorFormat As String = "A,R,M,M,M,M,M,M,D,D,A,N,M,M,M,M"

            If bmVALREREL584UseHistoryFiles Then

                smColorFormat = "A,R,M,M,M,M,M,M,M,D,D,A,A,M"

            End If


            ' Reset before each export, so this shared field starts empty on every run.
            smPopulateExcelWithColorColumnFormats = "" 'defined in modFormatExcel.vb.
            ' The returned file spec is only checked for being non-empty; the spreadsheet is not
            ' opened here.
            Dim sTempFileNameSpec As String = modLVfunPopulateExcel(Me, samCompanies(0, 15), ListView1, True, 0, 0, smColorFormat, lblDark)

            If sTempFileNameSpec <> "" Then

                'Do nothing - if they want to see the spreadsheet, they can open it up using explorer. 

            End If

        End If

    End Sub

    Private Sub LabelF3_MouseUp(sender As Object, e As MouseEventArgs) Handles LabelF3.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim EmptyE As New EventArgs
            btnf3_Click(sender, EmptyE)
        End If
    End Sub

    Private Sub psubShowMarketing_click(sender As Object, e As EventArgs)

        ' The dialog is modal with this form as owner, so Dispose runs only after it closes.
        Dim FormMarketingRef As New FormMarketingRTB
        FormMarketingRef.ShowDialog(Me)
        FormMarketingRef.Dispose()

    End Sub

End Class
