Option Strict Off
Option Explicit On

''' <summary>
''' Graph input screen. Callers leave the graph lines in alGraph: the first line is the header,
''' "C" then the category names (more than one split by "\"), "Desc", "Count" and the names of
''' the amount columns; every other line holds a level, the category value(s), a description, a
''' count and the amounts, all split by cmChar ("T" marks a total line). Lines of subtotals carry
''' their level (1 = first category) and one value; lines of records carry level 1 and a value
''' for every category. imGraphInputLV2Highlight names the amount column offered first. Called
''' from Quick Totals (bmGraphWasCalledbyQuickTotals), the screen builds the lines from the master
''' records in almRecords: totals of one amount field by the values of the field chosen.
''' </summary>
Partial Class FormGraphInput
    Inherits System.Windows.Forms.Form

    Private bBuildFromRecords As Boolean = False
    ' The bars on view: category value, count and amount.
    Private alBarKeys As New ArrayList
    Private alBarCounts As New ArrayList
    Private alBarAmounts As New ArrayList

    Private Sub FormGraphInput_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If alGraph Is Nothing Then alGraph = New ArrayList
        bBuildFromRecords = bmGraphWasCalledbyQuickTotals
        LabelAmount.Visible = bBuildFromRecords
        ComboBoxAmount.Visible = bBuildFromRecords
        If bBuildFromRecords Then
            Dim i As Integer
            For i = 1 To imMaxFields
                If iaFLen(i) > 0 Then
                    ListBoxFields.Items.Add(Format(i, "00") & " " & saFName(i))
                    If saFType(i) = "M" Or saFType(i) = "N" Then
                        ComboBoxAmount.Items.Add(Format(i, "00") & " " & saFName(i))
                    End If
                End If
            Next
            If ComboBoxAmount.Items.Count > 0 Then ComboBoxAmount.SelectedIndex = 0
            If bmGraphRecordsHaveNotBeenCalculated Then
                Me.Text = "Graph Input  (records as last calculated)"
            End If
        Else
            LabelFields.Text = "Graph by:"
            psubShowGraphChoices()
        End If
    End Sub

    Private Sub FormGraphInput_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F4, Keys.Escape
                Me.Close()
            Case Keys.F6
                btnGraph_Click(btnGraph, New System.EventArgs)
        End Select
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnGraph_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGraph.Click
        If bBuildFromRecords Then
            If ListBoxFields.SelectedIndex < 0 Or ComboBoxAmount.SelectedIndex < 0 Then Exit Sub
            Dim iField As Integer = CInt(CStr(ListBoxFields.SelectedItem).Substring(0, 2))
            Dim iAmount As Integer = CInt(CStr(ComboBoxAmount.SelectedItem).Substring(0, 2))
            alGraph = pfunGraphLinesFromRecords(almRecords, iField, iAmount)
            psubShowGraphChoices()
        End If
        psubDrawGraph()
    End Sub

    Private Sub ComboBoxColumn_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxColumn.SelectedIndexChanged, ListBoxFields.SelectedIndexChanged
        If Not bBuildFromRecords Then psubDrawGraph()
    End Sub

    ''' <summary>
    ''' Totals of the amount field by the values of the chosen field. Record 0 of the master file
    ''' is not a record, so the count starts at 1. Categories come out in sorted order.
    ''' </summary>
    Friend Function pfunGraphLinesFromRecords(ByVal alRecords As ArrayList, ByVal iField As Integer, ByVal iAmount As Integer) As ArrayList
        Dim alLines As New ArrayList
        Dim slTotals As New SortedList
        Dim slCounts As New SortedList
        Dim i As Integer
        bmGraphDidNegativeAmountsExist = False
        For i = 1 To alRecords.Count - 1
            modUnpack(alRecords(i))
            Dim sKey As String = Trim(samRecord(iField))
            If sKey = "" Then sKey = "<blank value>"
            Dim dAmount As Decimal = 0
            If IsNumeric(samRecord(iAmount)) Then dAmount = CDec(samRecord(iAmount))
            If slTotals.ContainsKey(sKey) Then
                slTotals(sKey) = CDec(slTotals(sKey)) + dAmount
                slCounts(sKey) = CInt(slCounts(sKey)) + 1
            Else
                slTotals.Add(sKey, dAmount)
                slCounts.Add(sKey, 1)
            End If
        Next
        alLines.Add("C" & cmChar & saFName(iField) & cmChar & "Desc" & cmChar & "Count" & cmChar & saFName(iAmount))
        For i = 0 To slTotals.Count - 1
            Dim dTotal As Decimal = CDec(slTotals.GetByIndex(i))
            If dTotal < 0 Then bmGraphDidNegativeAmountsExist = True
            alLines.Add("1" & cmChar & CStr(slTotals.GetKey(i)) & cmChar & "" & cmChar & CStr(slCounts.GetByIndex(i)) & cmChar & Format(dTotal, "#,##0.00"))
        Next
        imGraphInputLV2Highlight = 4
        Return alLines
    End Function

    ''' <summary>
    ''' The categories of the header in the list and its amount columns in the column box, the
    ''' one imGraphInputLV2Highlight names chosen.
    ''' </summary>
    Private Sub psubShowGraphChoices()
        ComboBoxColumn.Items.Clear()
        If Not bBuildFromRecords Then ListBoxFields.Items.Clear()
        If alGraph.Count = 0 Then Exit Sub
        Dim saHeader() As String = Split(CStr(alGraph(0)), cmChar)
        Dim i As Integer
        If Not bBuildFromRecords AndAlso UBound(saHeader) >= 1 Then
            For Each sCategory As String In Split(saHeader(1), "\")
                ListBoxFields.Items.Add(sCategory)
            Next
            If ListBoxFields.Items.Count > 0 Then ListBoxFields.SelectedIndex = 0
        End If
        For i = 4 To UBound(saHeader)
            ComboBoxColumn.Items.Add(saHeader(i))
        Next
        If ComboBoxColumn.Items.Count > 0 Then
            If imGraphInputLV2Highlight >= 4 AndAlso imGraphInputLV2Highlight - 4 < ComboBoxColumn.Items.Count Then
                ComboBoxColumn.SelectedIndex = imGraphInputLV2Highlight - 4
            Else
                ComboBoxColumn.SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' The bars for category iCategory (1 = first) and amount column iColumn of the graph lines:
    ''' lines of that level with one value, or record lines (level 1) with a value for every
    ''' category, summed by value in the order they first come. Total lines and "SKIP" values are
    ''' left out.
    ''' </summary>
    Private Sub psubGraphBars(ByVal iCategory As Integer, ByVal iColumn As Integer)
        alBarKeys = New ArrayList
        alBarCounts = New ArrayList
        alBarAmounts = New ArrayList
        Dim r As Integer
        For r = 1 To alGraph.Count - 1
            Dim sa() As String = Split(CStr(alGraph(r)), cmChar)
            If UBound(sa) < iColumn OrElse Not IsNumeric(sa(0)) Then Continue For
            Dim sKey As String
            If InStr(sa(1), "\") > 0 Then
                Dim saValues() As String = Split(sa(1), "\")
                If CInt(sa(0)) <> 1 Or iCategory - 1 > UBound(saValues) Then Continue For
                sKey = saValues(iCategory - 1)
            Else
                If CInt(sa(0)) <> iCategory Then Continue For
                sKey = sa(1)
            End If
            If sKey = "SKIP" Then Continue For
            Dim sv As String = Replace(Replace(Replace(Trim(sa(iColumn)), "(", "-"), ")", ""), ",", "")
            If Not IsNumeric(sv) Then Continue For
            Dim iCount As Integer = 1
            If UBound(sa) >= 3 AndAlso IsNumeric(Replace(sa(3), ",", "")) Then iCount = CInt(Replace(sa(3), ",", ""))
            Dim iBar As Integer = alBarKeys.IndexOf(sKey)
            If iBar < 0 Then
                alBarKeys.Add(sKey)
                alBarCounts.Add(iCount)
                alBarAmounts.Add(CDbl(sv))
            Else
                alBarCounts(iBar) = CInt(alBarCounts(iBar)) + iCount
                alBarAmounts(iBar) = CDbl(alBarAmounts(iBar)) + CDbl(sv)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lists the bars of the chosen category and amount column and draws them, negative amounts
    ''' below the zero line.
    ''' </summary>
    Private Sub psubDrawGraph()
        If ComboBoxColumn.SelectedIndex < 0 Then Exit Sub
        Dim iCategory As Integer = 1
        If Not bBuildFromRecords AndAlso ListBoxFields.SelectedIndex > 0 Then iCategory = ListBoxFields.SelectedIndex + 1
        psubGraphBars(iCategory, ComboBoxColumn.SelectedIndex + 4)
        Dim sCategory As String = ""
        If Not bBuildFromRecords AndAlso ListBoxFields.SelectedIndex >= 0 Then sCategory = CStr(ListBoxFields.SelectedItem)
        ListView2.BeginUpdate()
        ListView2.Columns.Clear()
        ListView2.Items.Clear()
        ListView2.Columns.Add(sCategory, 200, HorizontalAlignment.Left)
        ListView2.Columns.Add("Count", 80, HorizontalAlignment.Right)
        ListView2.Columns.Add(CStr(ComboBoxColumn.SelectedItem), 140, HorizontalAlignment.Right)
        Dim i As Integer
        For i = 0 To alBarKeys.Count - 1
            Dim item As New ListViewItem(CStr(alBarKeys(i)))
            item.SubItems.Add(Format(CInt(alBarCounts(i)), "#,##0"))
            item.SubItems.Add(Format(CDbl(alBarAmounts(i)), "#,##0.00"))
            ListView2.Items.Add(item)
        Next
        ListView2.EndUpdate()

        Dim w As Integer = Math.Max(PictureBox1.ClientSize.Width, 200)
        Dim h As Integer = Math.Max(PictureBox1.ClientSize.Height, 150)
        Dim bmp As New Bitmap(w, h)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            Dim f As New Font("Microsoft Sans Serif", 8)
            g.DrawString(CStr(ComboBoxColumn.SelectedItem), f, Brushes.Black, 10, 4)
            If alBarAmounts.Count > 0 Then
                Dim dMax As Double = 0
                Dim dMin As Double = 0
                For Each d As Double In alBarAmounts
                    dMax = Math.Max(dMax, d)
                    dMin = Math.Min(dMin, d)
                Next
                Dim dRange As Double = dMax - dMin
                If dRange = 0 Then dRange = 1
                Dim iTop As Integer = 24
                Dim iBottom As Integer = h - 40
                Dim iZero As Integer = iTop + CInt((dMax / dRange) * (iBottom - iTop))
                g.DrawLine(Pens.Black, 40, iZero, w - 10, iZero)
                Dim fBar As Single = CSng(w - 50) / alBarAmounts.Count
                For i = 0 To alBarAmounts.Count - 1
                    Dim d As Double = CDbl(alBarAmounts(i))
                    Dim iHeight As Integer = CInt(Math.Abs(d) / dRange * (iBottom - iTop))
                    Dim x As Single = 45 + i * fBar
                    Dim y As Integer = iZero - iHeight
                    If d < 0 Then y = iZero
                    g.FillRectangle(Brushes.SteelBlue, x, y, Math.Max(fBar - 4, 1), iHeight)
                    g.DrawString(CStr(alBarKeys(i)), f, Brushes.Black, x, iBottom + 4)
                Next
            End If
            f.Dispose()
        End Using
        If PictureBox1.Image IsNot Nothing Then PictureBox1.Image.Dispose()
        PictureBox1.Image = bmp
    End Sub
End Class
