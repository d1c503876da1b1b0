' Sets up the menu strip when the form loads and custom-paints the column headers of ListView1.
' The load handler hides the Reports menu, adds new top-level items and adds a File item. Two of
' the new items share MenuStrip_Information_Click. Headers are painted with red fill and white
' text, while rows and subitems are painted by the control itself.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D

Public Class Form1
    Private Sub FileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileToolStripMenuItem.Click

    End Sub

    Private Sub ReportsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportsToolStripMenuItem.Click

    End Sub

    Private Sub EditToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem.Click

    End Sub

    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click

    End Sub

    Private Sub LoveMeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoveMeToolStripMenuItem.Click

    End Sub

    Private Sub LoveMeNotToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoveMeNotToolStripMenuItem.Click

    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        FileA.Text = "Hi, " & "Sam"
        Me.ReportsToolStripMenuItem.Visible = False

        ' Items.Add(String) returns the new item, so the beige colour applies to that added
        ' top-level entry.
        Me.MenuStrip1.Items.Add("Added this item").ForeColor = Color.Beige

        Dim ts As New ToolStripDropDownMenu

        Dim tsitem2 As New ToolStripDropDownMenu
        Dim tsitem As New ToolStripMenuItem

        tsitem.Name = "Charlie"
        tsitem.Text = "tsitem"
        tsitem.ForeColor = Color.Yellow
        ' A ToolStripItem belongs to only one collection at a time, so adding it somewhere else
        ' later moves it out of ts.
        ts.Items.Add(tsitem)

        Dim tsitem3 As New ToolStripMenuItem
        tsitem3.Text = "tsitem2"
        tsitem3.ForeColor = Color.Blue
        AddHandler tsitem3.Click, AddressOf MenuStrip_Information_Click
        ts.Items.Add(tsitem3)

        ' This Add moves tsitem3 out of ts, so it ends up only in tsitem's dropdown.
        tsitem.DropDownItems.Add(tsitem3)

        ' Index 2 makes tsitem the third top-level entry; the strip must already hold at least two
        ' items or Insert throws ArgumentOutOfRangeException.
        Me.MenuStrip1.Items.Insert(2, tsitem)

        Dim DynamicMenu As New ToolStripMenuItem
        DynamicMenu.Text = "I"
        DynamicMenu.ForeColor = Color.Green


        With DynamicMenu
            AddHandler DynamicMenu.Click, AddressOf MenuStrip_Information_Click
            ' Replaces the "I" text set above, so the menu shows "I Was I".
            .Text = "I Was I"
            .ToolTipText = "I am a tool tip"
        End With

        Me.FileToolStripMenuItem.DropDownItems.Add(DynamicMenu)
    End Sub
    ''' <summary>
    ''' The sender's ToString gives the item's Text, so clicking shows "I Was I" or "tsitem2".
    ''' </summary>
    Private Sub MenuStrip_Information_Click(ByVal sender As Object, ByVal e As EventArgs)
        MessageBox.Show(sender.ToString)
    End Sub

    Private Sub GToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GToolStripMenuItem.Click

    End Sub

    Private Sub MenuStrip1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles MenuStrip1.ItemClicked

    End Sub

    Private Sub FileA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileA.Click

    End Sub

    Private Sub FileAAToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileAAToolStripMenuItem.Click

    End Sub

    Private Sub FileAB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileAB.Click

    End Sub

    Private Sub ListView1_DrawColumnHeader(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewColumnHeaderEventArgs) Handles ListView1.DrawColumnHeader

        ' Both gradient stops are red, so the fill is solid red; Using disposes the brush after
        ' painting.
        Using stb As New System.Drawing.Drawing2D.LinearGradientBrush(Point.Empty, New Point(0, e.Bounds.Height), Color.Red, Color.Red)

            e.Graphics.FillRectangle(stb, e.Bounds)

        End Using

        ' LineAlignment centres the text only vertically, so horizontally it stays at the near
        ' edge of the header bounds.
        Using sf As New StringFormat With {.LineAlignment = StringAlignment.Center}
            Select Case e.Header.TextAlign
                Case HorizontalAlignment.Center
                Case HorizontalAlignment.Right
            End Select

            e.Graphics.DrawString(e.Header.Text, FColors.ListViewNorm.Font, Brushes.White, e.Bounds, sf)

        End Using

    End Sub


    Private Sub ListView1_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewItemEventArgs) Handles ListView1.DrawItem
        ' Paints the row background, then DrawDefault tells the ListView to draw the rest of the
        ' item itself.
        e.DrawBackground()
        e.DrawDefault = True
    End Sub

    Private Sub ListView1_DrawSubItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewSubItemEventArgs) Handles ListView1.DrawSubItem
        e.DrawBackground()
        e.DrawDefault = True
    End Sub
End Class
