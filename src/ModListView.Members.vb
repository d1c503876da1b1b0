Imports System.IO

Partial Module ModListView

    ''' <summary>
    ''' Column formats of a print line ("L45", "R20": alignment and width), read with RD.
    ''' </summary>
    Friend RF() As String

    ' Graph input (FormGraphInput) settings that the screens set before opening the graph.
    Friend imGraphInputLV2Highlight As Integer = 0
    Friend bmGraphIsTHRIFTYPstuff As Boolean = False
    Friend bmGraphisFASBBondsLoans As Boolean = False
    Friend bmGraphCountIsZero As Boolean = False
    Friend imGraphMultipleMonths As Integer = 0

    ' Rows gathered by modLVStart / modLVAdd and put in the list view at once by modLVDone.
    Private alLVBatch As New ArrayList
    ' The column layout that psubmodListViewCreateICorD received with "I".
    Private alICorDLayout As New ArrayList

    ''' <summary>
    ''' Sorts a list view by one column: as numbers when both cells are numbers, otherwise as text.
    ''' </summary>
    Friend Class ListViewItemComparer
        Implements IComparer

        Private iColumn As Integer

        Public Sub New(ByVal column As Integer)
            iColumn = column
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim sX As String = pfunCell(CType(x, ListViewItem))
            Dim sY As String = pfunCell(CType(y, ListViewItem))
            Dim dX, dY As Decimal
            If Decimal.TryParse(sX, dX) AndAlso Decimal.TryParse(sY, dY) Then Return Decimal.Compare(dX, dY)
            Return String.Compare(sX, sY, StringComparison.CurrentCultureIgnoreCase)
        End Function

        Private Function pfunCell(ByVal lvi As ListViewItem) As String
            If iColumn < lvi.SubItems.Count Then Return lvi.SubItems(iColumn).Text
            Return ""
        End Function
    End Class

#Region " Rows "

    ''' <summary>
    ''' A new row in the list colours (white unless the colour scheme gives another), its cells
    ''' coloured one by one.
    ''' </summary>
    Friend Function pfunLVNewWHITEFiller(ByVal sText As String) As ListViewItem
        Dim lvi As New ListViewItem(sText)
        lvi.UseItemStyleForSubItems = False
        If bModUseColors Then
            lvi.BackColor = ModColorLV
            lvi.ForeColor = ModColorLVFont
        Else
            lvi.BackColor = Color.White
            lvi.ForeColor = Color.Black
        End If
        Return lvi
    End Function

    ''' <summary>
    ''' Colours the cells of a row from iFromColumn on in the subtotal colour sColor ("1" to "6",
    ''' the ModColorST colours); bBold makes them bold.
    ''' </summary>
    Friend Function pfunLVBlue(ByVal lvi As ListViewItem, ByVal iFromColumn As Integer, ByVal sColor As String, ByVal bBold As Boolean) As ListViewItem
        Dim cBack As Color, cFore As Color
        Select Case sColor
            Case "1" : cBack = ModColorST1 : cFore = ModColorSt1Font
            Case "2" : cBack = ModColorST2 : cFore = ModColorST2Font
            Case "4" : cBack = ModColorST4 : cFore = ModColorSt4Font
            Case "5" : cBack = ModColorST5 : cFore = ModColorST5Font
            Case "6" : cBack = ModColorST6 : cFore = ModColorST6Font
            Case Else : cBack = ModColorST3 : cFore = ModColorST3Font
        End Select
        lvi.UseItemStyleForSubItems = False
        For i As Integer = iFromColumn To lvi.SubItems.Count - 1
            lvi.SubItems(i).BackColor = cBack
            lvi.SubItems(i).ForeColor = cFore
            If bBold Then lvi.SubItems(i).Font = New Font(lvi.SubItems(i).Font, FontStyle.Bold)
        Next
        Return lvi
    End Function

    Friend Sub modLVStart()
        alLVBatch = New ArrayList
    End Sub

    Friend Sub modLVAdd(ByVal lv As ListView, ByVal lvi As ListViewItem)
        alLVBatch.Add(lvi)
    End Sub

    ''' <summary>
    ''' Puts the gathered rows into the list view (on its own thread) and starts a new batch.
    ''' </summary>
    Friend Sub modLVDone(ByVal lv As ListView)
        Dim aItems(alLVBatch.Count - 1) As ListViewItem
        alLVBatch.CopyTo(aItems)
        alLVBatch = New ArrayList
        If lv.InvokeRequired Then
            lv.Invoke(New Action(Sub() lv.Items.AddRange(aItems)))
        Else
            lv.Items.AddRange(aItems)
        End If
    End Sub

    ''' <summary>
    ''' Drops the gathered rows (a cancelled fill).
    ''' </summary>
    Friend Sub modLVKill()
        alLVBatch = New ArrayList
    End Sub

#End Region

#Region " Print lines and report view "

    Private Function pfunJoinRFRD(ByVal iFrom As Integer, ByVal iTo As Integer) As String
        Dim saLine((iTo - iFrom + 1) * 2 - 1) As String
        For i As Integer = iFrom To iTo
            saLine((i - iFrom) * 2) = RF(i)
            If RD IsNot Nothing AndAlso i <= UBound(RD) Then saLine((i - iFrom) * 2 + 1) = RD(i) Else saLine((i - iFrom) * 2 + 1) = ""
        Next
        Return Join(saLine, LB)
    End Function

    ''' <summary>
    ''' The print line of RF and RD. "C" also makes it the report view's column headings, "Y" also
    ''' adds RD as a report view row, "N" gives the print line only.
    ''' </summary>
    Friend Function modfunListViewJoin(ByVal sMLV As String) As String
        Dim sLine As String = pfunJoinRFRD(0, UBound(RF))
        Select Case UCase(sMLV)
            Case "C"
                If MLVColumns Is Nothing Then MLVColumns = New ArrayList
                MLVColumns.Add(sLine)
            Case "Y"
                If MLV Is Nothing Then MLV = New ArrayList
                Dim saRow(UBound(RF)) As String
                For i As Integer = 0 To UBound(RF)
                    If RD IsNot Nothing AndAlso i <= UBound(RD) Then saRow(i) = RD(i) Else saRow(i) = ""
                Next
                MLV.Add(Join(saRow, cmChar))
        End Select
        Return sLine
    End Function

    ''' <summary>
    ''' The print line of RF and RD from iFrom through iTo, for salPage only.
    ''' </summary>
    Friend Function modfunListViewJoinSalPageOnly(ByVal iFrom As Integer, ByVal iTo As Integer) As String
        Return pfunJoinRFRD(iFrom, iTo)
    End Function

    ''' <summary>
    ''' Builds the report view from a report: "I" the column layout ("R10", "L125"), "C" the
    ''' headings that go with it, "D" one row of values.
    ''' </summary>
    Friend Sub psubmodListViewCreateICorD(ByVal alValues As ArrayList, ByVal sICorD As String)
        Select Case UCase(sICorD)
            Case "I"
                alICorDLayout = New ArrayList(alValues)
                MLV = New ArrayList
                MLVColumns = New ArrayList
            Case "C"
                Dim saLine(alICorDLayout.Count * 2 - 1) As String
                For i As Integer = 0 To alICorDLayout.Count - 1
                    saLine(i * 2) = CStr(alICorDLayout(i))
                    If i < alValues.Count Then saLine(i * 2 + 1) = CStr(alValues(i)) Else saLine(i * 2 + 1) = ""
                Next
                MLVColumns.Add(Join(saLine, LB))
            Case "D"
                Dim saRow(alValues.Count - 1) As String
                For i As Integer = 0 To alValues.Count - 1
                    saRow(i) = CStr(alValues(i))
                Next
                MLV.Add(Join(saRow, cmChar))
        End Select
    End Sub

    ''' <summary>
    ''' The list as TAB-joined lines, headings first; bSelectedOnly copies the selected rows only.
    ''' </summary>
    Friend Function modfunListViewCopyRegular(ByVal lv As ListView, ByVal bSelectedOnly As Boolean) As ArrayList
        Dim alLines As New ArrayList
        Dim saCells(lv.Columns.Count - 1) As String
        For i As Integer = 0 To lv.Columns.Count - 1
            saCells(i) = Trim(lv.Columns(i).Text)
        Next
        alLines.Add(Join(saCells, cmChar))
        For Each lvi As ListViewItem In lv.Items
            If bSelectedOnly AndAlso Not lvi.Selected Then Continue For
            For i As Integer = 0 To lv.Columns.Count - 1
                If i < lvi.SubItems.Count Then saCells(i) = Trim(lvi.SubItems(i).Text) Else saCells(i) = ""
            Next
            alLines.Add(Join(saCells, cmChar))
        Next
        Return alLines
    End Function

    ''' <summary>
    ''' The list with columns and rows switched: each column from iFirstColumn on becomes a line,
    ''' its heading first; the cells of column 0 head the lines as the first line.
    ''' </summary>
    Friend Function modfunListViewCopySwitch(ByVal lv As ListView, ByVal iFirstColumn As Integer, ByVal bSelectedOnly As Boolean) As ArrayList
        Dim alItems As New ArrayList
        For Each lvi As ListViewItem In lv.Items
            If bSelectedOnly AndAlso Not lvi.Selected Then Continue For
            alItems.Add(lvi)
        Next
        Dim alLines As New ArrayList
        Dim saCells(alItems.Count) As String
        saCells(0) = Trim(lv.Columns(0).Text)
        For j As Integer = 0 To alItems.Count - 1
            saCells(j + 1) = Trim(CType(alItems(j), ListViewItem).Text)
        Next
        alLines.Add(Join(saCells, cmChar))
        For i As Integer = iFirstColumn To lv.Columns.Count - 1
            saCells(0) = Trim(lv.Columns(i).Text)
            For j As Integer = 0 To alItems.Count - 1
                Dim lvi As ListViewItem = CType(alItems(j), ListViewItem)
                If i < lvi.SubItems.Count Then saCells(j + 1) = Trim(lvi.SubItems(i).Text) Else saCells(j + 1) = ""
            Next
            alLines.Add(Join(saCells, cmChar))
        Next
        Return alLines
    End Function

#End Region

#Region " Horizontal bar and column widths "

    ''' <summary>
    ''' Lays the bar label along the bottom edge of the list, as wide as the list.
    ''' </summary>
    Friend Sub psubListViewSetHorizontalBar(ByVal lv As ListView, ByVal lBar As Label)
        lBar.Left = lv.Left
        lBar.Width = lv.Width
        lBar.Top = lv.Top + lv.Height
        lBar.BringToFront()
    End Sub

    ''' <summary>
    ''' Shows the bar under the list.
    ''' </summary>
    Friend Sub psubListViewAddHorizontalBar(ByVal lv As ListView, ByVal lBar As Label)
        psubListViewSetHorizontalBar(lv, lBar)
        lBar.Visible = lv.Visible
    End Sub

    Private Function pfunReportWidthsFile() As String
        Return "ReportWidths" & smAPPU & ".txt"
    End Function

    ''' <summary>
    ''' Column widths saved for report imRVWidthReportNumber are given to the list's columns.
    ''' </summary>
    Friend Sub modLVsubgetReportWidths(ByVal lv As ListView)
        Dim alWidths As ArrayList = modDataFunReadAnyFileNew(pfunReportWidthsFile(), "Report widths")
        For Each sLine As String In alWidths
            Dim saWidths() As String = Split(sLine, cmChar)
            If saWidths(0) = CStr(imRVWidthReportNumber) Then
                For i As Integer = 1 To UBound(saWidths)
                    If i - 1 < lv.Columns.Count AndAlso IsNumeric(saWidths(i)) Then lv.Columns(i - 1).Width = CInt(saWidths(i))
                Next
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Saves the list's column widths as those of report iReport.
    ''' </summary>
    Friend Sub modLVsubReopenAndSaveReportWidths(ByVal iReport As Integer, ByVal lv As ListView)
        Dim alWidths As ArrayList = modDataFunReadAnyFileNew(pfunReportWidthsFile(), "Report widths")
        Dim saWidths(lv.Columns.Count) As String
        saWidths(0) = CStr(iReport)
        For i As Integer = 0 To lv.Columns.Count - 1
            saWidths(i + 1) = CStr(lv.Columns(i).Width)
        Next
        For i As Integer = alWidths.Count - 1 To 0 Step -1
            If Split(CStr(alWidths(i)), cmChar)(0) = CStr(iReport) Then alWidths.RemoveAt(i)
        Next
        alWidths.Add(Join(saWidths, cmChar))
        modDatasubSaveAnyFileNew(pfunReportWidthsFile(), "Report widths", alWidths, True)
    End Sub

#End Region

    ''' <summary>
    ''' Saves the list to the export file sFileName (TAB-joined, headings first when
    ''' bIncludeHeaders) and populates Excel from it, starting at iStartColumn / iStartRow, with
    ''' sColumnFormats (A alpha, M money, ... per column). lblDark shows while it works. Returns
    ''' the full name of the export file, or "" when it failed.
    ''' </summary>
    Friend Function modLVfunPopulateExcel(ByVal fForm As Form, ByVal sFileName As String, ByVal lv As ListView, ByVal bIncludeHeaders As Boolean, ByVal iStartColumn As Integer, ByVal iStartRow As Integer, ByVal sColumnFormats As String, ByVal lblDark As Label) As String
        lblDark.Text = "Populating Excel ..."
        lblDark.Visible = True
        lblDark.BringToFront()
        lblDark.Refresh()
        Dim alLines As ArrayList = modfunListViewCopyRegular(lv, False)
        If Not bIncludeHeaders Then alLines.RemoveAt(0)
        modDatasubSaveAnyFile(sFileName, "Export file", alLines, True)
        ModForm.qsubFullFileName(sFileName)
        Dim sFullName As String = sqModFullFileName
        bmExcelPopulateIncludeColumnHeaders = bIncludeHeaders
        imExcelPopulateFormatStartColumn = iStartColumn
        imExcelPopulateFormatStartRow = iStartRow
        smPopulateExcelWithColorColumnFormats = sColumnFormats
        modFormatExcelFormatAndPopulate(fForm, lv)
        lblDark.Visible = False
        If bmPopulateExcelWithColorError Then Return ""
        Return sFullName
    End Function

End Module
