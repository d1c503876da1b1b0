Option Strict Off
Option Explicit On

''' <summary>
''' The report view (key REPORTVIEW). It shows the report its caller built: the header text in
''' MLVText, the column headers in MLVColumns and the rows in MLV (ModListView.modListViewStepTwoNEW
''' lays them out), and prints the page lines of salPage (title lines imTitleLines) through the
''' print document of MasterForm. bmFormReportViewCanPrint = False hides printing. Copy and
''' Populate Excel hand the rows on view to the clipboard and to a workbook.
''' </summary>
Partial Class FormReportView
    Inherits MasterForm

    Private Sub FormReportView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The view has its own buttons below the rows: the base form's button bar, whose buttons
        ' answer no click, would lie over the report's title lines; it goes as on the menu-strip
        ' screens.
        PanelHelp.Dispose()
        If Trim(smReportViewBigTitle) <> "" Then
            Me.Text = smReportViewBigTitle
        ElseIf Trim(smReportTitle) <> "" Then
            Me.Text = smReportTitle
        End If
        btnPrint.Visible = bmFormReportViewCanPrint
        btnPDF.Visible = bmFormReportViewCanPrint And salPage.Count > 0
        ' A graph is offered when the caller named the graph columns, asked for the graph
        ' message, or left graph lines (a header line and at least one row) in alGraph.
        Dim bGraph As Boolean = Trim(smReportViewCreateGraph) <> "" Or bmFormReportViewShowOkayToGraphMessage
        If alGraph IsNot Nothing AndAlso alGraph.Count > 1 Then bGraph = True
        btnGraph.Visible = bGraph
        If bmFormReportViewShowOkayToGraphMessage Then
            btnGraph.Text = "Okay to Graph F6"
        End If
        If MLVColumns IsNot Nothing AndAlso MLVColumns.Count > 0 Then
            modListViewStepTwoNEW(RTB1, ListView1, GroupBoxReportView, PBarReportView)
        Else
            psubShowPageLines()
        End If
    End Sub

    ''' <summary>
    ''' Reports that build only page lines (no MLV columns) are shown from salPage: the title lines
    ''' go to the text box, every other line is split on cmChar into the columns, a colour prefix
    ''' ("n" and a row marker) is dropped and the printer markers ("&lt;Underline&gt;" ...) are
    ''' left out.
    ''' </summary>
    Private Sub psubShowPageLines()
        ListView1.BeginUpdate()
        ListView1.Columns.Clear()
        ListView1.Items.Clear()
        RTB1.Text = samCompanies(0, 4) & "     " & Trim(modfunTodayTime) & smFeed
        Dim i As Integer
        For i = 0 To salPage.Count - 1
            Dim sLine As String = CStr(salPage(i))
            If sLine.StartsWith("<") AndAlso sLine.EndsWith(">") Then Continue For
            Dim iMark As Integer = sLine.IndexOfAny(New Char() {cmHalfRow, cmfullRow})
            If iMark >= 0 Then sLine = sLine.Substring(iMark + 1)
            If i < imTitleLines Then
                RTB1.Text &= Replace(sLine, cmPageNumber, "") & smFeed
                Continue For
            End If
            Dim sa() As String = Split(sLine, cmChar)
            Do While ListView1.Columns.Count < sa.Length
                ListView1.Columns.Add("", 100, HorizontalAlignment.Left)
            Loop
            Dim item As New ListViewItem(sa(0))
            Dim c As Integer
            For c = 1 To UBound(sa)
                item.SubItems.Add(sa(c))
            Next
            ListView1.Items.Add(item)
        Next
        If ListView1.Columns.Count > 0 Then ListView1.Columns(0).Width = 250
        ListView1.EndUpdate()
    End Sub

    Private Sub FormReportView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F4, Keys.Escape
                Me.Close()
            Case Keys.F3
                btnCopy_Click(btnCopy, New System.EventArgs)
            Case Keys.F5
                btnExcel_Click(btnExcel, New System.EventArgs)
            Case Keys.F6
                If btnGraph.Visible Then btnGraph_Click(btnGraph, New System.EventArgs)
            Case Keys.F7
                If btnPDF.Visible Then btnPDF_Click(btnPDF, New System.EventArgs)
            Case Keys.F8
                If btnPrint.Visible Then btnPrint_Click(btnPrint, New System.EventArgs)
        End Select
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Prints the caller's page lines. salPage is copied first because printing draws from it
    ''' and may insert lines, so the report can be printed again from the same view.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        If Not bmFormReportViewCanPrint Then Exit Sub
        Dim alHold As New ArrayList
        alHold.AddRange(salPage)
        Try
            Me.Cursor = Cursors.WaitCursor
            qsubPrintDocument(imTitleLines, smReportTitle, bmReportPrinter)
        Finally
            Me.Cursor = Cursors.Default
            salPage = New ArrayList
            salPage.AddRange(alHold)
        End Try
    End Sub

    ''' <summary>
    ''' "Populate Adobe": the page lines go to the PDF writer (MasterForm.ModFormPDF), which writes
    ''' smPDFfilename in the VALREREL user folder.
    ''' </summary>
    Private Sub btnPDF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPDF.Click
        Dim alpdf As New ArrayList
        alpdf.AddRange(salPage)
        ModFormPDF(Me, alpdf)
    End Sub

    ''' <summary>
    ''' "Copy": the rows on view, headings first, go to the temporary copy file and from it to the
    ''' clipboard, as the listings copy; with one row highlighted the user picks it or all rows.
    ''' </summary>
    Private Sub btnCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        Dim bSelectedOnly As Boolean = False
        If ListView1.SelectedItems.Count = 1 Then
            Select Case qfunAskWhichRowsToCopy("copy")
                Case "C"
                    Exit Sub
                Case "N"
                    bSelectedOnly = True
            End Select
        End If
        Dim alLines As ArrayList = modfunListViewCopyRegular(ListView1, bSelectedOnly)
        Dim sCopyFile As String = modfungetVALRERELUserFolderpath() & msTempFile
        modDatasubSaveAnyFileNew(sCopyFile, "ReportView", alLines, True)
        qsubSetDataObjectFromAFile(sCopyFile)
        qsubOK(alLines.Count - 1 & modfunPlural(alLines.Count - 1, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet.", "Copy complete")
    End Sub

    ''' <summary>
    ''' "Populate Excel": the rows on view go to the export file and a workbook, which is opened.
    ''' </summary>
    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExcel.Click
        modLVfunPopulateExcel(Me, samCompanies(0, 15), ListView1, True, 0, 0, "", lblDark)
    End Sub

    ''' <summary>
    ''' Builds the graph lines from the rows on view when the caller left none, then opens the
    ''' graph input. smReportViewCreateGraph names the columns as "label,label2,count,amount"
    ''' (-1 = none), as the quick totals set it.
    ''' </summary>
    Private Sub btnGraph_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGraph.Click
        Dim alHold As New ArrayList
        If alGraph IsNot Nothing Then alHold.AddRange(alGraph)
        If alGraph Is Nothing OrElse alGraph.Count < 2 Then
            alGraph = pfunGraphLinesFromView()
        End If
        If alGraph.Count < 2 Then Exit Sub
        Dim GI As New FormGraphInput
        Try
            GI.ShowDialog(Me)
        Finally
            GI.Dispose()
            alGraph = New ArrayList
            alGraph.AddRange(alHold)
        End Try
    End Sub

    Friend Function pfunGraphLinesFromView() As ArrayList
        Dim alLines As New ArrayList
        Dim iCols() As Integer = {0, -1, -1, -1}
        If Trim(smReportViewCreateGraph) <> "" Then
            Dim sa() As String = Split(smReportViewCreateGraph, ",")
            Dim i As Integer
            For i = 0 To Math.Min(3, UBound(sa))
                iCols(i) = CInt(sa(i))
            Next
        End If
        If ListView1.Columns.Count = 0 Then Return alLines
        Dim sHeader As String = "C" & cmChar & ListView1.Columns(iCols(0)).Text & cmChar & "Desc" & cmChar & "Count"
        Dim iValueCols As New ArrayList
        If iCols(3) >= 0 Then
            iValueCols.Add(iCols(3))
        Else
            Dim c As Integer
            For c = 1 To ListView1.Columns.Count - 1
                If ListView1.Columns(c).TextAlign = HorizontalAlignment.Right Then iValueCols.Add(c)
            Next
        End If
        For Each c As Integer In iValueCols
            sHeader &= cmChar & ListView1.Columns(c).Text
        Next
        alLines.Add(sHeader)
        For Each item As ListViewItem In ListView1.Items
            Dim sLine As String = "1" & cmChar & item.SubItems(iCols(0)).Text
            If iCols(1) >= 0 AndAlso iCols(1) < item.SubItems.Count Then
                sLine &= cmChar & item.SubItems(iCols(1)).Text
            Else
                sLine &= cmChar & ""
            End If
            If iCols(2) >= 0 AndAlso iCols(2) < item.SubItems.Count Then
                sLine &= cmChar & item.SubItems(iCols(2)).Text
            Else
                sLine &= cmChar & "0"
            End If
            Dim bAnyValue As Boolean = False
            For Each c As Integer In iValueCols
                Dim sv As String = ""
                If c < item.SubItems.Count Then sv = Trim(item.SubItems(c).Text)
                If IsNumeric(sv) Then bAnyValue = True
                sLine &= cmChar & sv
            Next
            ' Blank, title and underline rows carry no amount and stay out of the graph.
            If bAnyValue Then alLines.Add(sLine)
        Next
        Return alLines
    End Function

    ''' <summary>
    ''' Sorts the rows on the clicked column. A double-click on a row hands its first cell to the
    ''' bond portfolio view (psubVALREREL72ReportViewClick acts only for that screen).
    ''' </summary>
    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        ListView1.ListViewItemSorter = New ModListView.ListViewItemComparer(e.Column)
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        psubVALREREL72ReportViewClick(Me, ListView1.SelectedItems(0).SubItems(0).Text)
    End Sub
End Class
